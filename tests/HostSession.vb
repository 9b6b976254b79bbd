Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices

''' Runs plug-in code as the host does: a stand-in drawing written from the test's own lines,
''' prompt answers on standard input, and the printed output captured.
Public Class HostSession
    Implements IDisposable
    Private ReadOnly mOut As New StringWriter()
    Private ReadOnly mOldOut As TextWriter = Console.Out
    Private ReadOnly mOldIn As TextReader = Console.In
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "toolpac-test-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Document As Document

    ''' drawingLines: objects in the stand-in's drawing form (Type|Handle|Owner|Name=Value...); answers: prompt answers, one a line.
    Public Sub New(drawingLines As String(), ParamArray answers As String())
        Directory.CreateDirectory(Folder)
        Dim dwg = Path.Combine(Folder, "test.dwg")
        File.WriteAllLines(dwg, drawingLines)
        Console.SetOut(mOut)
        Console.SetIn(New StringReader(String.Join(vbLf, answers) & vbLf))
        Document = HostProgram.OpenDrawing(dwg)
    End Sub

    Public ReadOnly Property Database As Database
        Get
            Return Document.Database
        End Get
    End Property

    Public ReadOnly Property Output As String
        Get
            Return mOut.ToString()
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Lines the job sent to the command line and nobody read go with the session.
        Console.SetIn(New StringReader(""))
        While HostInput.ReadLine() IsNot Nothing
        End While
        Console.SetOut(mOldOut)
        Console.SetIn(mOldIn)
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

''' Standard input of a user who types each line after a pause, while the host answers its windows; then the input ends.
Public Class TypedLater
    Inherits TextReader
    Private ReadOnly mPause As Integer
    Private ReadOnly mLines As Queue(Of String)

    Public Sub New(pauseMilliseconds As Integer, ParamArray lines As String())
        mPause = pauseMilliseconds
        mLines = New Queue(Of String)(lines)
    End Sub

    Public Overrides Function ReadLine() As String
        Threading.Thread.Sleep(mPause)
        Return If(mLines.Count > 0, mLines.Dequeue(), Nothing)
    End Function
End Class

''' Answers the windows that the code opens while a job runs, as a user would: a file dialog takes the next
''' answer (several files separated by "|"; "type>file" picks that file type first) and OK, a folder dialog takes it as
''' the folder and OK; any other window but the host's main window is recorded (its title, a message box's text and the
''' texts of its controls) and closed, or handed to `onForm` when given.
Public Module DialogAnswers
    Private ReadOnly Hidden As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
    Private ReadOnly DialogFormType As Type = GetType(CommonDialog).Assembly.GetType("System.Windows.Forms.CommonDialog+DialogForm")

    Public Function RunAnswering(job As Action, ParamArray answers As String()) As List(Of String)
        Return RunAnswering(job, Nothing, answers)
    End Function

    Public Function RunAnswering(job As Action, onForm As Action(Of Form), ParamArray answers As String()) As List(Of String)
        Dim seen As New List(Of String), nextAnswer As Integer = 0
        Using t As New Timer() With {.Interval = 300}
            AddHandler t.Tick, Sub()
                                   For Each f In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
                                       If f.Handle = Bricscad.ApplicationServices.Application.MainWindow.Handle Then Continue For
                                       If DialogFormType.IsInstanceOfType(f) Then
                                           ' A dialog that was answered and is still closing takes no further answer.
                                           If f.DialogResult <> DialogResult.None Then Continue For
                                           Dim dialog = DialogFormType.GetField("owner", Hidden).GetValue(f)
                                           Dim answer = If(nextAnswer < answers.Length, answers(nextAnswer), Nothing)
                                           nextAnswer += 1
                                           seen.Add(f.Text & ": " & answer)
                                           If TypeOf dialog Is FileDialog AndAlso answer IsNot Nothing AndAlso answer.Contains(">") Then
                                               ' "type>file": the file type picked in the dialog's list, the name typed and the dialog's button pressed
                                               Dim boxes = AllControls(f).OfType(Of ComboBox)().ToList()
                                               boxes.First(Function(b) b.Items.Contains(answer.Split(">"c)(0))).SelectedItem = answer.Split(">"c)(0)
                                               boxes.First(Function(b) b.DropDownStyle = ComboBoxStyle.DropDown).Text = answer.Split(">"c)(1)
                                               f.AcceptButton.PerformClick()
                                           ElseIf TypeOf dialog Is FileDialog AndAlso answer IsNot Nothing Then
                                               GetType(FileDialog).GetField("fileNames", Hidden).SetValue(dialog, answer.Split("|"c))
                                               GetType(FileDialog).GetField("disable_form_closed_event", Hidden).SetValue(dialog, True)
                                           ElseIf answer IsNot Nothing Then
                                               GetType(FolderBrowserDialog).GetField("selectedPath", Hidden).SetValue(dialog, answer)
                                           End If
                                           f.DialogResult = If(answer Is Nothing, DialogResult.Cancel, DialogResult.OK)
                                       ElseIf onForm IsNot Nothing Then
                                           onForm(f)
                                       Else
                                           Dim message = f.GetType().GetField("msgbox_text", Hidden)
                                           seen.Add(f.Text & ": " & If(message Is Nothing, "", message.GetValue(f) & " ") & String.Join(" ", Texts(f)))
                                           f.Close()
                                       End If
                                   Next
                               End Sub
            t.Start()
            job()
        End Using
        Return seen
    End Function

    ''' A control of a form by name: its designer member (tool strip items too), else a control of that name inside it
    ''' (the controls of a palette's user control).
    Public Function Ctl(Of T)(form As Object, name As String) As T
        Dim member = form.GetType().GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
        If member IsNot Nothing Then Return DirectCast(member.GetValue(form), T)
        Return DirectCast(CObj(DirectCast(form, Control).Controls.Find(name, True).First()), T)
    End Function

    Public Iterator Function AllControls(c As Control) As IEnumerable(Of Control)
        For Each child As Control In c.Controls
            Yield child
            For Each grandChild In AllControls(child)
                Yield grandChild
            Next
        Next
    End Function

    Public Iterator Function Texts(c As Control) As IEnumerable(Of String)
        For Each child As Control In c.Controls
            If child.Text <> "" Then Yield child.Text
            For Each s In Texts(child)
                Yield s
            Next
        Next
    End Function
End Module

''' A command body run as AppCommands runs it, and the objects of a test's drawing: one by its handle, and the entities of model space.
Public Module DrawingObjects
    ''' Runs a command body of a module that the plug-in keeps Friend, as AppCommands calls it.
    Public Sub Run(moduleName As String, method As String)
        GetType(ToolPac.AppCommands).Assembly.GetType("ToolPac." & moduleName).GetMethod(method).Invoke(Nothing, Nothing)
    End Sub

    Public Function Obj(Of T As DBObject)(db As Database, handle As Long) As T
        Using tr = db.TransactionManager.StartTransaction()
            Return DirectCast(tr.GetObject(db.GetObjectId(False, New Handle(handle), 0), OpenMode.ForRead, True), T)
        End Using
    End Function

    Public Function ModelSpace(db As Database) As List(Of Entity)
        Using tr = db.TransactionManager.StartTransaction()
            Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForRead), BlockTableRecord)
            Return ms.Cast(Of ObjectId)().Select(Function(i) DirectCast(tr.GetObject(i, OpenMode.ForRead), Entity)).ToList()
        End Using
    End Function
End Module
