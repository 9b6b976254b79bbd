' Keeps a strip of tabs, one per open drawing, in step with the BricsCAD document manager, and
' makes a drawing current when its tab is clicked. Load subscribes to the manager's created,
' became-current and to-be-destroyed events and hooks command and Lisp events on the active
' document; DocCreated hooks each later document, and Disposed removes every handler. Each tab is
' keyed by the file name without extension, holds the full path as its tooltip, and uses image 1
' or 0 to show whether DBMOD reports changes. Paint fills an empty strip and, in automatic mode,
' chooses the tab side.
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Public Class DisFltDwgStrip
    ''' <summary>
    ''' Zero means automatic placement in Paint; the nonzero values from the menu items only matter
    ''' because Paint skips placement unless this is zero.
    ''' </summary>
    Dim TabAli As Short
    ''' <summary>
    ''' Button and location of the last mouse-down on the strip, kept so Click can detect a right
    ''' click and place the menu there.
    ''' </summary>
    Dim LstPnt As System.Drawing.Point
    Dim LstBtn As Integer
    ''' <summary>
    ''' DWGNAME at command start, compared at command end to catch a command that changed the
    ''' current drawing's name.
    ''' </summary>
    Dim OldDwg As String = ""
    ''' <summary>
    ''' True between Lisp start and its end or cancel, so commands run inside Lisp do not touch the
    ''' tabs.
    ''' </summary>
    Private LspAct As Boolean = False
    Private IsInit As Boolean = False
#If DCFREE Then
    Const IsFree As Boolean = True
#Else
    Const IsFree As Boolean = False
#End If
    Private Sub AddDocEvents()
        HookDoc(Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument)
    End Sub
    ''' <summary>
    ''' Cancelled and ended Lisp both go to LspEnded, so LspAct is cleared either way.
    ''' </summary>
    Private Sub HookDoc(ByVal Doc As Bricscad.ApplicationServices.Document)
        AddHandler Doc.CommandWillStart, AddressOf AppCommandStarted
        AddHandler Doc.CommandEnded, AddressOf AppCommandEnded
        AddHandler Doc.LispWillStart, AddressOf LspStarted
        AddHandler Doc.LispCancelled, AddressOf LspEnded
        AddHandler Doc.LispEnded, AddressOf LspEnded
    End Sub
    ''' <summary>
    ''' Must name the same handlers as HookDoc, since RemoveHandler only detaches a matching
    ''' delegate.
    ''' </summary>
    Private Sub UnhookDoc(ByVal Doc As Bricscad.ApplicationServices.Document)
        RemoveHandler Doc.CommandWillStart, AddressOf AppCommandStarted
        RemoveHandler Doc.CommandEnded, AddressOf AppCommandEnded
        RemoveHandler Doc.LispWillStart, AddressOf LspStarted
        RemoveHandler Doc.LispCancelled, AddressOf LspEnded
        RemoveHandler Doc.LispEnded, AddressOf LspEnded
    End Sub
    Private Sub AliAut_Click(sender As Object, e As EventArgs) Handles AliAut.Click
        ' Alignment is left as is until the next Paint re-evaluates it.
        TabAli = 0
    End Sub
    Private Sub AliLft_Click(sender As Object, e As EventArgs) Handles AliLft.Click
        TabAli = 9
        TabStr.Alignment = TabAlignment.Left
        ' Processes pending messages so the strip relays out at once.
        Call DoEvents()
    End Sub
    Private Sub AliRgt_Click(sender As Object, e As EventArgs) Handles AliRgt.Click
        TabAli = 3
        TabStr.Alignment = TabAlignment.Right
        Call DoEvents()
    End Sub
    Private Sub AliTop_Click(sender As Object, e As EventArgs) Handles AliTop.Click
        TabAli = 12
        TabStr.Alignment = TabAlignment.Top
        Call DoEvents()
    End Sub
    Private Sub AliBot_Click(sender As Object, e As EventArgs) Handles AliBot.Click
        TabAli = 6
        TabStr.Alignment = TabAlignment.Bottom
        Call DoEvents()
    End Sub
    Private Sub AppCommandStarted(sender As Object, e As CommandEventArgs)
        OldDwg = Bricscad.ApplicationServices.Application.GetSystemVariable("DWGNAME")
    End Sub
    ''' <summary>
    ''' Example: after saving A.dwg as B.dwg, OldDwg is A.dwg, so tab "A" is removed and tab "B" is
    ''' added with path DWGPREFIX plus DWGNAME; then B's image follows DBMOD, 0 giving image 0 and
    ''' any positive value image 1.
    ''' </summary>
    Private Sub AppCommandEnded(sender As Object, e As CommandEventArgs)
        If LspAct Then Exit Sub
        ' Nothing to update before Paint has filled the strip.
        If TabStr.TabPages.Count <= 0 Then Exit Sub
        Dim DwgNme As String = Bricscad.ApplicationServices.Application.GetSystemVariable("DWGNAME")
        Dim DtbStt As Short = Bricscad.ApplicationServices.Application.GetSystemVariable("DBMOD")
        Dim NewTag As String = IO.Path.GetFileNameWithoutExtension(DwgNme)
        If DwgNme <> OldDwg Then
            Dim OldTag As String = IO.Path.GetFileNameWithoutExtension(OldDwg)
            If TabStr.TabPages.ContainsKey(OldTag) Then TabStr.TabPages.Remove(TabStr.TabPages.Item(OldTag))
            Dim DwgPrf As String = Bricscad.ApplicationServices.Application.GetSystemVariable("DWGPREFIX")
            Dim DwgPth As String = DwgPrf & DwgNme
            Dim FilNme As String = IO.Path.GetFileNameWithoutExtension(DwgPth)
            Dim StaImg As Short = IIf(AcdApp.GetVariableX(DwgPth, "DBMOD") > 0, 1, 0)
            TabStr.TabPages.Add(FilNme, FilNme, StaImg)
            TabStr.TabPages(FilNme).ToolTipText = DwgPth
        End If
        ' Also covers the tab just added, because NewTag is its key.
        If TabStr.TabPages.ContainsKey(NewTag) Then
            Dim StaImg As Short = IIf(DtbStt > 0, 1, 0)
            TabStr.TabPages.Item(IO.Path.GetFileNameWithoutExtension(DwgNme)).ImageIndex = StaImg
        End If
    End Sub
    Private Sub DocActivated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        Dim DwgNme As String = IO.Path.GetFileNameWithoutExtension(e.Document.Name)
        If TabStr.TabPages.Item(DwgNme) Is Nothing Then Exit Sub
        ' Raised only while the tab is selected in code.
        IsInit = True
        TabStr.SelectedTab = TabStr.TabPages.Item(DwgNme)
        IsInit = False
    End Sub
    Private Sub DocDestroyed(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        ' Unhooks before the tab check, so a drawing without a tab is still unhooked.
        UnhookDoc(e.Document)
        Dim DwgNme As String = IO.Path.GetFileNameWithoutExtension(e.Document.Name)
        If TabStr.TabPages.Item(DwgNme) Is Nothing Then Exit Sub
        TabStr.TabPages.Remove(TabStr.TabPages.Item(DwgNme))
    End Sub
    Private Sub DocCreated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        Dim DwgPth As String = e.Document.Name
        Dim DwgNme As String = IO.Path.GetFileNameWithoutExtension(DwgPth)
        ' Image 1 when DBMOD for this path is positive, otherwise 0.
        Dim IniImg As Short = IIf(AcdApp.GetVariableX(DwgPth, "DBMOD") > 0, 1, 0)
        TabStr.TabPages.Add(DwgNme, DwgNme, IniImg)
        TabStr.TabPages(DwgNme).ToolTipText = DwgPth
        ' Hooks command and Lisp events of the new document.
        HookDoc(e.Document)
    End Sub
    Private Sub MainForm_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler Bricscad.ApplicationServices.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        RemoveHandler Bricscad.ApplicationServices.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        RemoveHandler Bricscad.ApplicationServices.Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed
        ' Unhooks every open document.
        For Each CurDwg As Bricscad.ApplicationServices.Document In Bricscad.ApplicationServices.Application.DocumentManager
            UnhookDoc(CurDwg)
        Next
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        AddHandler Bricscad.ApplicationServices.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        AddHandler Bricscad.ApplicationServices.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        AddHandler Bricscad.ApplicationServices.Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed
        ' Hooks only the document active at load; later ones are hooked in DocCreated.
        AddDocEvents()
    End Sub
    Private Sub MainForm_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' A width/height ratio below 0.25 is treated as a tall strip: tabs go left if the form's
        ' screen X is within 250 pixels of the editor window's left edge, else right. Example: a
        ' 100 by 500 form gives 0.2; at X offset 100 the tabs go left. Wider forms use the same
        ' test on Y for top or bottom.
        If TabAli = 0 Then
            Dim WinRct As Rectangle = SupExtEditor.WindowsRect(SupExtEditor.ActEdt())
            Dim ScrPnt As System.Drawing.Point = PointToScreen(New System.Drawing.Point(0, 0))
            Dim WinPct As Single = Width / Height
            If WinPct < 0.25 Then
                If ScrPnt.X - WinRct.Left < 250 Then
                    TabStr.Alignment = TabAlignment.Left
                Else
                    TabStr.Alignment = TabAlignment.Right
                End If
            Else
                If ScrPnt.Y - WinRct.Top < 250 Then
                    TabStr.Alignment = TabAlignment.Top
                Else
                    TabStr.Alignment = TabAlignment.Bottom
                End If
            End If
            Call DoEvents()
        End If
        ' Runs when no tabs exist, such as the first paint; paths failing IsValid are skipped and
        ' every tab starts with image 0.
        If TabStr.TabPages.Count = 0 Then
            ' Suspending layout batches the tab additions into one layout pass.
            TabStr.SuspendLayout()
            Dim FltFil As List(Of String) = SupExtEditor.Documents(SupExtEditor.ActEdt())
            For Each PthFil As String In FltFil
                If SupExtStrings.IsValid(PthFil) Then
                    Dim NmeFil As String = IO.Path.GetFileNameWithoutExtension(PthFil)
                    TabStr.TabPages.Add(NmeFil, NmeFil, 0)
                    TabStr.TabPages(NmeFil).ToolTipText = PthFil
                End If
            Next
            TabStr.ResumeLayout()
            TabStr.ShowToolTips = True
        End If
    End Sub
    Private Sub LspEnded(ByVal sender As Object, ByVal e As EventArgs)
        LspAct = False
    End Sub
    Private Sub LspStarted(ByVal sender As Object, ByVal e As LispWillStartEventArgs)
        LspAct = True
    End Sub
    Private Sub TabStr_Click(sender As Object, e As EventArgs) Handles TabStr.Click
        ' A right click shows the menu at the mouse-down point instead of switching drawings.
        If LstBtn = System.Windows.Forms.MouseButtons.Right Then
            StrMnu.Show(TabStr, LstPnt)
            Exit Sub
        End If
        Dim NmeDwg As String = TabStr.SelectedTab.Text
        Dim PthDwg As String = TabStr.SelectedTab.ToolTipText
        ' Leaves early when the tab already holds the active drawing's path.
        If PthDwg = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Name Then Exit Sub
        Dim AllDwg As Bricscad.ApplicationServices.DocumentCollection = Bricscad.ApplicationServices.Application.DocumentManager
        ' Activates the first document whose file name without extension equals the tab text.
        For Each CurDwg As Bricscad.ApplicationServices.Document In AllDwg
            Dim CurOwn As String = IO.Path.GetFileNameWithoutExtension(CurDwg.Name)
            If CurOwn = NmeDwg Then
                Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = CurDwg
                Exit Sub
            End If
        Next
    End Sub
    Private Sub TabStr_MouseDown(sender As Object, e As MouseEventArgs) Handles TabStr.MouseDown
        ' MouseDown fires before Click, so these are set when Click reads them.
        LstBtn = e.Button
        LstPnt = e.Location
    End Sub
End Class
