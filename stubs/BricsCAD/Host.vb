' Stand-in for the host program: shows its main window, loads the plug-in named on its command line, runs its
' IExtensionApplication, opens the drawing named after it, then reads command names and (lisp-function args) from
' standard input.
Imports System.Reflection
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Runtime

''' What the command line reads: lines queued by SendStringToExecute first, then standard input.
Public Module HostInput
    Private ReadOnly Pending As New Queue(Of String)
    ''' Text sent to the command line without a line end yet: it waits there, as typed, for CR or LF.
    Private Typed As String = ""

    ''' Types the text on the command line: CR or LF submits what is typed as a line, a backspace takes the last
    ''' character off, Esc clears it and goes as a line of its own.
    Friend Sub Queue(text As String)
        For Each c In text
            Select Case c
                Case ChrW(13), ChrW(10)
                    If Typed.Trim() <> "" Then Pending.Enqueue(Typed.Trim())
                    Typed = ""
                Case ChrW(8)
                    If Typed <> "" Then Typed = Typed.Remove(Typed.Length - 1)
                Case ChrW(27)
                    Typed = ""
                    Pending.Enqueue(c)
                Case Else
                    Typed &= c
            End Select
        Next
    End Sub

    ''' The line that standard input is being read for, on a worker thread.
    Private Reading As Threading.Tasks.Task(Of String)

    ''' The next answer, or Nothing at the end of input. While it waits for a line, the host's windows go on
    ''' answering (a palette's click), as on the host's command line. A line that starts with ' runs that
    ''' command transparently, and the answer that it queues (or else the next line) answers in its place.
    Public Function ReadLine() As String
        Do
            If Pending.Count > 0 Then Return Pending.Dequeue()
            If Reading Is Nothing Then
                Dim input = Console.In
                Reading = Threading.Tasks.Task.Run(Function() input.ReadLine())
            End If
            If Reading.Wait(20) Then
                Dim line = Reading.Result
                Reading = Nothing
                If line IsNot Nothing AndAlso Console.IsInputRedirected Then Console.WriteLine(line)
                ' A line typed after text that waits on the command line ends that text; the end of input clears it.
                If line IsNot Nothing Then line = Typed & line
                Typed = ""
                If line Is Nothing OrElse Not line.TrimStart().StartsWith("'") Then Return line
                HostProgram.RunCommand(line.Trim())
            Else
                System.Windows.Forms.Application.AddMessageFilter(PaletteKeys)
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.RemoveMessageFilter(PaletteKeys)
            End If
        Loop
    End Function

    Private ReadOnly PaletteKeys As New KeyPreTranslator()

    ''' The host's message loop pre-translates a palette's keys, so Tab, Enter and Esc act there as in a dialog. Mono's
    ''' DoEvents dispatches key messages without pre-processing them (only the loops of Application.Run and ShowDialog
    ''' do), so while the command line pumps, this filter hands each key to the control's PreProcessControlMessage.
    ''' A dialog's own loop, run from a palette's click, pre-processes its keys itself.
    Private Class KeyPreTranslator
        Implements System.Windows.Forms.IMessageFilter
        Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
            ' WM_KEYDOWN, WM_CHAR, WM_SYSKEYDOWN, WM_SYSCHAR
            If System.Windows.Forms.Application.MessageLoop OrElse Not {&H100, &H102, &H104, &H106}.Contains(m.Msg) Then Return False
            Dim c = System.Windows.Forms.Control.FromHandle(m.HWnd)
            ' An error in the key's handler goes where a click's goes (Application.ThreadException), not out of DoEvents.
            Try
                Return c IsNot Nothing AndAlso c.PreProcessControlMessage(m) = System.Windows.Forms.PreProcessControlState.MessageProcessed
            Catch ex As System.Exception
                System.Windows.Forms.Application.OnThreadException(ex)
                Return True
            End Try
        End Function
    End Class
End Module

Public Module HostProgram
    Private ReadOnly Commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly LispFunctions As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly Instances As New Dictionary(Of Type, Object)
    Private Apps As New List(Of IExtensionApplication)

    Public Function Main(args As String()) As Integer
        ' The real host is a native program, so a plug-in finds no managed entry assembly (My.Application.Info
        ' then describes the plug-in). Running in an application domain of its own gives the plug-in the same view.
        If AppDomain.CurrentDomain.IsDefaultAppDomain() Then
            Dim domain = AppDomain.CreateDomain("BricsCAD", Nothing, AppDomain.CurrentDomain.SetupInformation)
            domain.SetData("args", args)
            domain.DoCallBack(AddressOf RunInDomain)
            Dim rc = CInt(domain.GetData("rc"))
            ' Mono writes the registry keys that a domain changed (the palettes' settings, as Quit closes them) when that
            ' domain is unloaded, or seconds later; at the process's exit it writes only the default domain's.
            AppDomain.Unload(domain)
            Return rc
        End If
        Return Run(args)
    End Function

    Private Sub RunInDomain()
        AppDomain.CurrentDomain.SetData("rc", Run(DirectCast(AppDomain.CurrentDomain.GetData("args"), String())))
    End Sub

    Private Function Run(args As String()) As Integer
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: BricsCAD.exe <plug-in.dll> [drawing file]")
            Return 2
        End If
        OpenDrawing(If(args.Length > 1, args(1), Nothing))
        LoadPlugin(args(0))
        RunCommandLine()
        Quit()
        Return 0
    End Function

    ''' The host's exit: it closes each open drawing without saving, then its main window and the palettes over it (Mono's
    ''' Form leaves the windows that it owns open as it closes; .NET closes them with it), then unloads the plug-in.
    Public Sub Quit()
        For Each doc As Document In Application.DocumentManager
            Application.DocumentManager.Close(doc)
        Next
        For Each palette In Application.MainWindow.HostForm.OwnedForms
            palette.Dispose()
        Next
        Application.MainWindow.HostForm.Dispose()
        Unload()
    End Sub

    ''' Opens the drawing (or a new one) as the current document.
    Public Function OpenDrawing(path As String) As Document
        If String.IsNullOrEmpty(path) Then Return Application.DocumentManager.Add("")
        Return Application.DocumentManager.Open(path, False)
    End Function

    ''' Loads the plug-in, collects its commands and LISP functions, and runs its Initialize.
    Public Sub LoadPlugin(path As String)
        Dim asm = Assembly.LoadFrom(IO.Path.GetFullPath(path))
        Dim types As Type()
        Try
            types = asm.GetTypes()
        Catch ex As ReflectionTypeLoadException
            types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
        End Try
        For Each t In types
            For Each m In t.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                For Each c In m.GetCustomAttributes(GetType(CommandMethodAttribute), False).Cast(Of CommandMethodAttribute)()
                    Commands(c.GlobalName) = m
                Next
                For Each l In m.GetCustomAttributes(GetType(LispFunctionAttribute), False).Cast(Of LispFunctionAttribute)()
                    LispFunctions(l.GlobalName) = m
                Next
            Next
        Next
        For Each t In types
            If GetType(IExtensionApplication).IsAssignableFrom(t) AndAlso Not t.IsAbstract AndAlso Not t.IsInterface Then
                Dim app = DirectCast(Activator.CreateInstance(t), IExtensionApplication)
                Apps.Add(app)
                app.Initialize()
            End If
        Next
    End Sub

    Public Sub Unload()
        For Each app In Apps
            app.Terminate()
        Next
        Apps.Clear()
    End Sub

    Private Function Target(m As MethodInfo) As Object
        If m.IsStatic Then Return Nothing
        If Not Instances.ContainsKey(m.DeclaringType) Then Instances(m.DeclaringType) = Activator.CreateInstance(m.DeclaringType, True)
        Return Instances(m.DeclaringType)
    End Function

    Private Sub RunCommandLine()
        Do
            Console.Write(vbLf & "Command: ")
            Dim line = HostInput.ReadLine()
            If line Is Nothing Then Exit Do
            line = line.Trim()
            ' Esc (ChrW(27)), which the plug-in sends to bring the prompt back, cancels nothing at the command line.
            If line = "" OrElse line = ChrW(27) Then Continue Do
            If line.StartsWith("(") Then
                Console.WriteLine(RunLisp(line))
            Else
                RunCommand(line)
            End If
        Loop
        Console.WriteLine()
    End Sub

    ''' Runs one command line: a command name, QSAVE, or SAVEAS with its path.
    Public Sub RunCommand(line As String)
        Dim parts = line.Split(New Char() {" "c}, 2)
        Dim name = parts(0).TrimStart("_"c, "."c, "'"c)
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Select Case name.ToUpperInvariant()
            Case "QSAVE", "SAVE"
                Dim path = doc.Database.Filename
                If path = "" Then path = AskPath("Save drawing as: ", parts)
                If path <> "" Then doc.Database.SaveAs(path, DwgVersion.Current)
                Return
            Case "SAVEAS"
                Dim path = AskPath("Save drawing as: ", parts)
                If path <> "" Then doc.Database.SaveAs(path, DwgVersion.Current)
                Return
        End Select
        Dim m As MethodInfo = Nothing
        If Not Commands.TryGetValue(name, m) Then
            Console.WriteLine("Unknown command """ & name.ToUpperInvariant() & """.  Press F1 for help.")
            Return
        End If
        doc.RaiseCommandWillStart(name.ToUpperInvariant())
        Try
            m.Invoke(Target(m), Nothing)
            doc.RaiseCommandEnded(name.ToUpperInvariant())
        Catch ex As TargetInvocationException
            Console.WriteLine(vbLf & "; error: " & ex.InnerException.Message)
            doc.RaiseCommandFailed(name.ToUpperInvariant())
        End Try
    End Sub

    Private Function AskPath(prompt As String, parts As String()) As String
        If parts.Length > 1 Then Return parts(1).Trim().Trim(""""c)
        Console.Write(prompt)
        Return If(HostInput.ReadLine(), "").Trim().Trim(""""c)
    End Function

    ''' Calls a LISP function: "(name arg ...)" with strings in quotes and numbers; returns what it gives, as LISP prints it.
    Public Function RunLisp(line As String) As String
        Dim body = line.Trim().TrimStart("("c).TrimEnd(")"c).Trim()
        Dim tokens = Tokenize(body)
        If tokens.Count = 0 Then Return "nil"
        Dim m As MethodInfo = Nothing
        If Not LispFunctions.TryGetValue(tokens(0), m) Then Return "; error: no function definition: " & tokens(0).ToUpperInvariant()
        Dim args As ResultBuffer = Nothing
        If tokens.Count > 1 Then
            args = New ResultBuffer()
            For Each t In tokens.Skip(1)
                Dim d As Double
                If t.StartsWith("""") Then
                    args.Add(New TypedValue(LispDataType.Text, t.Substring(1, t.Length - 2)))
                ElseIf Integer.TryParse(t, d) Then
                    args.Add(New TypedValue(LispDataType.Int16, CShort(t)))
                ElseIf Double.TryParse(t, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then
                    args.Add(New TypedValue(LispDataType.Double, d))
                ElseIf t.ToUpperInvariant() = "NIL" Then
                    args.Add(New TypedValue(LispDataType.Nil))
                Else
                    args.Add(New TypedValue(LispDataType.T_atom))
                End If
            Next
        End If
        Dim doc = Application.DocumentManager.MdiActiveDocument
        doc.RaiseLispWillStart(line)
        Try
            Dim params = If(m.GetParameters().Length = 0, Nothing, New Object() {args})
            Return LispText(m.Invoke(Target(m), params))
        Catch ex As TargetInvocationException
            Return "; error: " & ex.InnerException.Message
        Finally
            doc.RaiseLispEnded()
        End Try
    End Function

    Private Function Tokenize(s As String) As List(Of String)
        Dim list As New List(Of String)
        Dim i = 0
        While i < s.Length
            If Char.IsWhiteSpace(s(i)) Then
                i += 1
            ElseIf s(i) = """"c Then
                Dim j = s.IndexOf(""""c, i + 1)
                If j < 0 Then j = s.Length - 1
                list.Add(s.Substring(i, j - i + 1))
                i = j + 1
            Else
                Dim j = i
                While j < s.Length AndAlso Not Char.IsWhiteSpace(s(j))
                    j += 1
                End While
                list.Add(s.Substring(i, j - i))
                i = j
            End If
        End While
        Return list
    End Function

    Private Function LispText(value As Object) As String
        If value Is Nothing Then Return "nil"
        If TypeOf value Is Boolean Then Return If(CBool(value), "T", "nil")
        If TypeOf value Is String Then Return """" & CStr(value) & """"
        If TypeOf value Is Double Then Return CDbl(value).ToString("0.0#####", Globalization.CultureInfo.InvariantCulture)
        If TypeOf value Is TypedValue Then Return TypedText(DirectCast(value, TypedValue))
        If TypeOf value Is ResultBuffer Then
            Dim items = DirectCast(value, ResultBuffer).AsArray()
            If items.Length = 1 Then Return TypedText(items(0))
            Dim sb As New Text.StringBuilder("(")
            For Each tv In items
                Select Case CType(tv.TypeCode, LispDataType)
                    Case LispDataType.ListBegin : sb.Append("(")
                    Case LispDataType.ListEnd : sb.Append(") ")
                    Case Else : sb.Append(TypedText(tv)).Append(" ")
                End Select
            Next
            Return sb.ToString().Replace(" )", ")").TrimEnd() & ")"
        End If
        Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function TypedText(tv As TypedValue) As String
        Select Case CType(tv.TypeCode, LispDataType)
            Case LispDataType.Nil, LispDataType.None : Return "nil"
            Case LispDataType.T_atom : Return "T"
        End Select
        Return LispText(tv.Value)
    End Function
End Module
