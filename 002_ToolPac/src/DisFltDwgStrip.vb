' Keeps a tab strip in step with the CAD application's open drawings. There is one tab per
' drawing, keyed and labelled by the file name without extension, with the full path as tooltip
' and image index 1 when the drawing has unsaved changes (otherwise 0). Load hooks the document
' manager's create, activate and destroy events plus the active drawing's command and lisp events,
' and Disposed unhooks them. Paint fills the strip while it is empty and, in automatic mode, picks
' the side the tabs sit on. Command start records DWGNAME so that command end can spot a rename
' and refresh the tab and its modified image, except while a lisp program runs.
Imports System.IO
Imports CadApp = IntelliCAD.ApplicationServices.Core.Application

Public Class DisFltDwgStrip

#Region "Declarations"

   ''' <summary>
   ''' Alignment mode: only zero is tested, and it means Paint chooses the side; each alignment
   ''' button stores its own nonzero value to fix a side.
   ''' </summary>
   Private TabAli As Int16
   ''' <summary>
   ''' Press location and button, stored by MouseDown so that Click can tell a right click and place
   ''' the menu there.
   ''' </summary>
   Private LstPnt As Drawing.Point
   Private LstBtn As Integer
   ''' <summary>
   ''' DWGNAME captured when a command starts, compared against DWGNAME when the command ends.
   ''' </summary>
   Private OldDwg As String = ""
   ''' <summary>
   ''' True from a lisp start until that lisp ends or is cancelled; command-end updates are skipped
   ''' meanwhile.
   ''' </summary>
   Private LspAct As Boolean = False
   ''' <summary>
   ''' Raised only while DocActivated changes the selected tab.
   ''' </summary>
   Private IsInit As Boolean = False
   Private Const IsFree As Boolean = False

#End Region

#Region "Event Handlers"

#Region "Alignment Events"

   Private Sub AliAut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliAut.Click

       ' Zero hands alignment back to Paint, which recomputes it on each repaint.
       TabAli = 0

   End Sub

   Private Sub AliLft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliLft.Click

       TabAli = 9
       TabStr.Alignment = TabAlignment.Left
       ' DoEvents processes pending window messages so the strip redraws on its new side before
       ' the handler returns.
       DoEvents()

   End Sub

   Private Sub AliRgt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliRgt.Click

       TabAli = 3
       TabStr.Alignment = TabAlignment.Right
       DoEvents()

   End Sub

   Private Sub AliTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliTop.Click

       TabAli = 12
       TabStr.Alignment = TabAlignment.Top
       DoEvents()

   End Sub

   Private Sub AliBot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliBot.Click

       TabAli = 6
       TabStr.Alignment = TabAlignment.Bottom
       DoEvents()

   End Sub

#End Region

   Private Sub DocActivated(ByVal sender As Object, ByVal e As IntelliCAD.ApplicationServices.DocumentCollectionEventArgs)

       'Called when a document becomes current.
       Dim TabNam As String = IO.Path.GetFileNameWithoutExtension(e.Document.Name)
       ' TabPages returns Nothing for an unknown key, so a drawing without a tab leaves the
       ' selection unchanged.
       If TabStr.TabPages(TabNam) Is Nothing = False Then
           IsInit = True
           TabStr.SelectedTab = TabStr.TabPages(TabNam)
           IsInit = False
       End If

   End Sub

   Private Sub DocDestroyed(ByVal sender As Object, ByVal e As IntelliCAD.ApplicationServices.DocumentCollectionEventArgs)

       Dim TabNam As String = IO.Path.GetFileNameWithoutExtension(e.Document.Name)
       If TabStr.TabPages(TabNam) Is Nothing = False Then
           TabStr.TabPages.Remove(TabStr.TabPages(TabNam))
       End If
       ' Detaching the per-drawing handlers stops further command and lisp callbacks from the
       ' closing drawing.
       RemoveDocEvents(e.Document)

   End Sub

   Private Sub DocCreated(ByVal sender As Object, ByVal e As IntelliCAD.ApplicationServices.DocumentCollectionEventArgs)

       'Called when a document is created.
       Dim Thisdocument As String = e.Document.Name
       Dim TabNam As String = IO.Path.GetFileNameWithoutExtension(Thisdocument)
       ' DBMOD read for this drawing through AcdApp.GetVariableX selects the image, e.g. DBMOD 4
       ' gives image 1 and DBMOD 0 gives image 0.
       Dim ImgInd As Short = CShort(IIf(AcdApp.GetVariableX(Thisdocument, "DBMOD") > 0, 1, 0))
       TabStr.TabPages.Add(TabNam, TabNam, ImgInd)
       TabStr.TabPages(TabNam).ToolTipText = Thisdocument
       ' Same five handlers as AddDocEvents, but attached to the new drawing rather than the
       ' active one; RemoveDocEvents detaches this same set.
       AddHandler e.Document.CommandWillStart, AddressOf Me.AppCommandStarted
       AddHandler e.Document.CommandEnded, AddressOf Me.AppCommandEnded
       AddHandler e.Document.LispWillStart, AddressOf Me.LspStarted
       AddHandler e.Document.LispCancelled, AddressOf Me.LspEnded
       AddHandler e.Document.LispEnded, AddressOf Me.LspEnded

   End Sub

   Private Sub MainForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed

       RemoveHandler CadApp.DocumentManager.DocumentCreated, AddressOf Me.DocCreated
       RemoveHandler CadApp.DocumentManager.DocumentBecameCurrent, AddressOf Me.DocActivated
       RemoveHandler CadApp.DocumentManager.DocumentToBeDestroyed, AddressOf Me.DocDestroyed
       ' Every open drawing is visited, so per-drawing handlers are released wherever they were
       ' attached.
       For Each Doc As IntelliCAD.ApplicationServices.Document In CadApp.DocumentManager
           RemoveDocEvents(Doc)
       Next

   End Sub

   Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

       AddHandler CadApp.DocumentManager.DocumentCreated, AddressOf Me.DocCreated
       AddHandler CadApp.DocumentManager.DocumentBecameCurrent, AddressOf Me.DocActivated
       AddHandler CadApp.DocumentManager.DocumentToBeDestroyed, AddressOf Me.DocDestroyed
       ' At load only the drawing active at that moment gets command and lisp handlers; later
       ' drawings get them in DocCreated.
       AddDocEvents()

   End Sub

   Private Sub MainForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

       If TabAli = 0 Then
           ' The form's screen origin is measured against the editor window's rectangle from
           ' ToolPac.
           Dim EdtRct As Rectangle = ToolPac.WindowsRect(ToolPac.ActEdt)
           Dim ZeroPnt As Point = Me.PointToScreen(New Point(0, 0))
           ' A tall narrow form docks tabs left or right, otherwise top or bottom; e.g. 100 by 500
           ' gives 0.2, and an origin X of 1300 against an editor left of 1200 is 100, under 250,
           ' so Left.
           If CSng(Me.Width / Me.Height) < 0.25 Then
               If (ZeroPnt.X - EdtRct.Left) < 250 Then
                   TabStr.Alignment = TabAlignment.Left
               Else
                   TabStr.Alignment = TabAlignment.Right
               End If
           Else
               If ZeroPnt.Y - EdtRct.Top < 250 Then
                   TabStr.Alignment = TabAlignment.Top
               Else
                   TabStr.Alignment = TabAlignment.Bottom
               End If
           End If
           DoEvents()
       End If
       ' The strip is built only while empty, from ToolPac.Documents filtered by IsValid, with
       ' every tab starting at image 0.
       If TabStr.TabPages.Count = 0 Then
           TabStr.SuspendLayout()
           Dim Lindocs As List(Of String) = ToolPac.Documents(ToolPac.ActEdt)
           For Each Lindoc As String In Lindocs
               If IsValid(Lindoc) Then
                   Dim Tabnam As String = IO.Path.GetFileNameWithoutExtension(Lindoc)
                   TabStr.TabPages.Add(Tabnam, Tabnam, 0)
                   TabStr.TabPages(Tabnam).ToolTipText = Lindoc
               End If
           Next
           TabStr.ResumeLayout()
           TabStr.ShowToolTips = True
       End If

   End Sub

   Private Sub LspEnded(ByVal sender As Object, ByVal e As System.EventArgs)

       'Called when a lisp program ends.
       LspAct = False

   End Sub

   Private Sub LspStarted(ByVal sender As Object, ByVal e As IntelliCAD.ApplicationServices.LispWillStartEventArgs)

       'Called when a lisp program begins.
       LspAct = True

   End Sub

   Private Sub TabStr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabStr.Click

       ' A right press recorded in MouseDown opens StrMnu at the press point instead of switching
       ' drawings.
       If LstBtn = MouseButtons.Right Then
           StrMnu.Show(TabStr, LstPnt)
           Exit Sub
       End If
       Dim DimNam As String = TabStr.SelectedTab.Text
       ' Tabs are matched to drawings by file name without extension, and the first drawing whose
       ' name matches becomes active.
       If TabStr.SelectedTab.ToolTipText <> CadApp.DocumentManager.MdiActiveDocument.Name Then
           For Each Doc As IntelliCAD.ApplicationServices.Document In CadApp.DocumentManager
               If IO.Path.GetFileNameWithoutExtension(Doc.Name) = DimNam Then
                   CadApp.DocumentManager.MdiActiveDocument = Doc
                   Exit Sub
               End If
           Next
       End If

   End Sub

   Private Sub TabStr_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabStr.MouseDown

       LstBtn = e.Button
       LstPnt = e.Location

   End Sub

#End Region

#Region "Subroutines"

   ''' <summary>
   ''' Handlers go on the active drawing only.
   ''' </summary>
   Private Sub AddDocEvents()

       'When a new document is created we add the event handler
       'for when the drawing values are being modified.
       AddHandler CadApp.DocumentManager.MdiActiveDocument.CommandWillStart, AddressOf Me.AppCommandStarted
       AddHandler CadApp.DocumentManager.MdiActiveDocument.CommandEnded, AddressOf Me.AppCommandEnded
       AddHandler CadApp.DocumentManager.MdiActiveDocument.LispWillStart, AddressOf Me.LspStarted
       AddHandler CadApp.DocumentManager.MdiActiveDocument.LispCancelled, AddressOf Me.LspEnded
       AddHandler CadApp.DocumentManager.MdiActiveDocument.LispEnded, AddressOf Me.LspEnded

   End Sub

   Private Sub RemoveDocEvents(ByVal Doc As IntelliCAD.ApplicationServices.Document)

       RemoveHandler Doc.CommandWillStart, AddressOf Me.AppCommandStarted
       RemoveHandler Doc.CommandEnded, AddressOf Me.AppCommandEnded
       RemoveHandler Doc.LispWillStart, AddressOf Me.LspStarted
       RemoveHandler Doc.LispCancelled, AddressOf Me.LspEnded
       RemoveHandler Doc.LispEnded, AddressOf Me.LspEnded

   End Sub

#End Region

#Region "Commands Events"

   Private Sub AppCommandStarted(ByVal sender As Object, ByVal e As IntelliCAD.ApplicationServices.CommandEventArgs)

       'Called when a command begins.
       'Needed to catch the dwg name change
       OldDwg = CStr(CadApp.GetSystemVariable("DWGNAME"))

   End Sub

   ''' <summary>
   ''' Updates tab names and modified images after each command, but only once the strip has tabs
   ''' and no lisp is running.
   ''' </summary>
   Private Sub AppCommandEnded(ByVal sender As Object, ByVal e As IntelliCAD.ApplicationServices.CommandEventArgs)

       'Called when a command ends.
       If Not LspAct Then
           If Not TabStr.TabPages.Count = 0 Then
               Dim DwgNam As String = CStr(CadApp.GetSystemVariable("DWGNAME"))
               Dim DbMod As Short = CShort(CadApp.GetSystemVariable("DBMOD"))
               Dim DocNam As String = IO.Path.GetFileNameWithoutExtension(DwgNam)
               ' A changed DWGNAME means the command renamed the drawing, e.g. OldDwg A.dwg and
               ' new B.dwg remove tab A and add tab B with DWGPREFIX plus B.dwg as tooltip.
               If DwgNam <> OldDwg Then
                   'The file name has changed
                   'Update both graphics and tab name text
                   Dim TabNam As String = IO.Path.GetFileNameWithoutExtension(OldDwg)
                   TabStr.TabPages.Remove(TabStr.TabPages(TabNam))
                   Dim Thisdocument As String = CStr(CadApp.GetSystemVariable("DWGPREFIX")) & DwgNam
                   TabNam = IO.Path.GetFileNameWithoutExtension(Thisdocument)
                   Dim ImgInd As Short = CShort(IIf(AcdApp.GetVariableX(Thisdocument, "DBMOD") > 0, 1, 0))
                   TabStr.TabPages.Add(TabNam, TabNam, ImgInd)
                   TabStr.TabPages(TabNam).ToolTipText = Thisdocument
               End If
               ' ContainsKey guards drawings without a tab; DBMOD above zero sets image 1,
               ' otherwise 0.
               If TabStr.TabPages.ContainsKey(DocNam) Then
                   Dim NamInd As Int16 = CShort(IIf(DbMod > 0, 1, 0))
                   TabStr.TabPages(IO.Path.GetFileNameWithoutExtension(DwgNam)).ImageIndex = NamInd
               End If
           End If
       End If

   End Sub

#End Region

End Class
