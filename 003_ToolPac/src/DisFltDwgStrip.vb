' Keeps a tab strip in step with the drawings open in AutoCAD. Each drawing gets one tab, keyed by
' its file name without extension, with the full path as tooltip and image 1 when it has unsaved
' changes. Load hooks the document manager and the active drawing, new drawings are hooked as they
' are created, and every hook is dropped on dispose. Paint fills the strip from the editor's
' document list when it is empty and, in automatic mode, places the tabs by where the form sits.
' Command events track renames and modified flags, LISP runs pause that tracking, and clicking a
' tab activates its drawing.
Imports System.IO

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows

Public Class DisFltDwgStrip
    ''' <summary>
    ''' Zero lets Paint choose the alignment on every repaint; the alignment buttons store a nonzero
    ''' value that turns this off.
    ''' </summary>
    Private TabAli As Int16
    ''' <summary>
    ''' Button and position of the last mouse press on the tab strip, read by TabStr_Click to tell a
    ''' right click from a left one.
    ''' </summary>
    Private LstPnt As Point
    Private LstBtn As Integer
    ''' <summary>
    ''' DWGNAME captured when a command starts, compared after the command ends to see whether the
    ''' command changed the drawing's name.
    ''' </summary>
    Private OldDwg$ = ""
    ''' <summary>
    ''' True between LispWillStart and LispEnded or LispCancelled; while it is set, AppCommandEnded
    ''' does nothing.
    ''' </summary>
    Private LspAct As Boolean = False
    Private Const IsFree As Boolean = False
    Private IsInit As Boolean = False
    ''' <summary>
    ''' Hooks only the document active when the form loads; drawings opened later are hooked in
    ''' DocCreated.
    ''' </summary>
    Private Sub AddDocEvents()
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.CommandWillStart, AddressOf AppCommandStarted
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.CommandEnded, AddressOf AppCommandEnded
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LispWillStart, AddressOf LspStarted
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LispCancelled, AddressOf LspEnded
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LispEnded, AddressOf LspEnded
    End Sub
    Private Sub AliAut_Click(sender As Object, e As EventArgs) Handles AliAut.Click
        ' Zero restores automatic placement, applied on the next Paint.
        TabAli = 0
    End Sub
    Private Sub AliLft_Click(sender As Object, e As EventArgs) Handles AliLft.Click
        TabAli = 9
        TabStr.Alignment = TabAlignment.Left
        DoEvents()
    End Sub
    Private Sub AliRgt_Click(sender As Object, e As EventArgs) Handles AliRgt.Click
        TabAli = 3
        TabStr.Alignment = TabAlignment.Right
        DoEvents()
    End Sub
    Private Sub AliTop_Click(sender As Object, e As EventArgs) Handles AliTop.Click
        TabAli = 12
        TabStr.Alignment = TabAlignment.Top
        DoEvents()
    End Sub
    Private Sub AliBot_Click(sender As Object, e As EventArgs) Handles AliBot.Click
        TabAli = 6
        TabStr.Alignment = TabAlignment.Bottom
        DoEvents()
    End Sub
    Private Sub AppCommandStarted(sender As Object, e As CommandEventArgs)
        OldDwg = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME")
    End Sub
    Private Sub AppCommandEnded(sender As Object, e As CommandEventArgs)
        If LspAct Then Return

        ' Until Paint has filled the strip there are no tabs to update.
        If TabStr.TabPages.Count = 0 Then Return
        Dim Nam$, Dwg$
        Dim Val As Int16
        Dwg = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME")
        Val = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DBMOD")

        Nam = Path.GetFileNameWithoutExtension(Dwg)
        ' An unchanged name needs only the modified image refreshed. Otherwise, after a save under
        ' a new name for example, the tab of the old name is removed and one for the new path is
        ' added.
        If Dwg = OldDwg Then GoTo CHGHTA
        If TabStr.TabPages.ContainsKey(Path.GetFileNameWithoutExtension(OldDwg)) Then TabStr.TabPages.Remove(TabStr.TabPages(Path.GetFileNameWithoutExtension(OldDwg)))
        Dim Pre$, Str$, Tit$
        Dim Ral As Int16
        Pre = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX")
        Str = Pre & Dwg
        Tit = Path.GetFileNameWithoutExtension(Str)
        ' Image 1 marks unsaved changes, read for the full path through AcdApp.GetVariableX; a
        ' positive DBMOD gives 1, zero gives 0.
        Ral = IIf(AcdApp.GetVariableX(Str, "DBMOD") > 0, 1, 0)
        TabStr.TabPages.Add(Tit, Tit, Ral)
        TabStr.TabPages(Tit).ToolTipText = Str
CHGHTA:
        If TabStr.TabPages.ContainsKey(Nam) Then
            Dim Val2 As Int16
            ' Any nonzero DBMOD, say 4, shows image 1; after a save DBMOD is 0 and the tab returns
            ' to image 0.
            Val2 = IIf(Val > 0, 1, 0)
            TabStr.TabPages(Path.GetFileNameWithoutExtension(Dwg)).ImageIndex = Val2
        End If
    End Sub
    Private Sub DocActivated(sender As Object, e As DocumentCollectionEventArgs)
        Dim Tit$
        Tit = Path.GetFileNameWithoutExtension(e.Document.Name)
        ' The key indexer returns Nothing for an unknown key, so drawings without a tab are
        ' ignored.
        If TabStr.TabPages(Tit) IsNot Nothing Then
            IsInit = True
            TabStr.SelectedTab = TabStr.TabPages(Tit)
            IsInit = False
        End If
    End Sub
    Private Sub DocDestroyed(sender As Object, e As DocumentCollectionEventArgs)
        Dim Tit$
        Tit = Path.GetFileNameWithoutExtension(e.Document.Name)
        If TabStr.TabPages(Tit) IsNot Nothing Then
            TabStr.TabPages.Remove(TabStr.TabPages(Tit))
        End If
    End Sub
    Private Sub DocCreated(sender As Object, e As DocumentCollectionEventArgs)
        Dim Pat$, Tit$
        Dim Ral As Int16
        Pat = e.Document.Name
        Tit = Path.GetFileNameWithoutExtension(Pat)
        Ral = IIf(AcdApp.GetVariableX(Pat, "DBMOD") > 0, 1, 0)
        ' The key is the file name without extension, so two drawings of the same name in
        ' different folders share a key and keyed lookups reach the first such tab.
        TabStr.TabPages.Add(Tit, Tit, Ral)
        TabStr.TabPages(Tit).ToolTipText = Pat
        ' Each new drawing is hooked here so its commands and LISP runs are tracked like the
        ' drawing hooked at load.
        AddHandler e.Document.CommandWillStart, AddressOf AppCommandStarted
        AddHandler e.Document.CommandEnded, AddressOf AppCommandEnded
        AddHandler e.Document.LispWillStart, AddressOf LspStarted
        AddHandler e.Document.LispCancelled, AddressOf LspEnded
        AddHandler e.Document.LispEnded, AddressOf LspEnded
    End Sub
    Private Sub MainForm_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed
        ' Removing a handler that was never added does nothing, so every open drawing can be
        ' unhooked whichever way it was hooked.
        For Each Doc As Document In Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
            RemoveHandler Doc.CommandWillStart, AddressOf AppCommandStarted
            RemoveHandler Doc.CommandEnded, AddressOf AppCommandEnded
            RemoveHandler Doc.LispWillStart, AddressOf LspStarted
            RemoveHandler Doc.LispCancelled, AddressOf LspEnded
            RemoveHandler Doc.LispEnded, AddressOf LspEnded
        Next
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed
        AddDocEvents()
    End Sub
    Private Sub MainForm_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        If TabAli = 0 Then
            Dim Sor As Rectangle
            Dim Pnt As Point
            Dim Rap As Single
            Sor = WindowsRect(ActEdt)
            Pnt = PointToScreen(New Point(0, 0))
            ' A narrow, tall form is treated as a vertical strip. For example, 100 by 800 gives
            ' 0.125, below 0.25, and a left edge 120 pixels right of the editor's left edge is
            ' under 250, so the tabs go on the left.
            Rap = Me.Width / Me.Height
            If Rap < 0.25 Then
                If CInt(Pnt.X - Sor.Left) < 250 Then
                    TabStr.Alignment = TabAlignment.Left
                Else
                    TabStr.Alignment = TabAlignment.Right
                End If
            Else
                If CInt(Pnt.Y - Sor.Top) < 250 Then
                    TabStr.Alignment = TabAlignment.Top
                Else
                    TabStr.Alignment = TabAlignment.Bottom
                End If
            End If
            DoEvents()
        End If
        ' Tabs built here all start with image 0; a drawing's modified state is shown only after a
        ' command ends in it.
        If TabStr.TabPages.Count = 0 Then
            TabStr.SuspendLayout()
            Dim Lst As List(Of String)
            Dim Fil As String
            Dim Tit$
            Lst = Documents(ActEdt)
            For Each Fil In Lst
                If Not IsValid(Fil) Then Continue For
                Tit = Path.GetFileNameWithoutExtension(Fil)
                TabStr.TabPages.Add(Tit, Tit, 0)
                TabStr.TabPages(Tit).ToolTipText = Fil
            Next
            TabStr.ResumeLayout()
            TabStr.ShowToolTips = True
        End If
    End Sub
    Private Sub LspEnded(sender As Object, e As EventArgs)
        LspAct = False
    End Sub
    Private Sub LspStarted(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.LispWillStartEventArgs)
        LspAct = True
    End Sub
    Private Sub TabStr_Click(sender As Object, e As EventArgs) Handles TabStr.Click
        ' &H200000 is MouseButtons.Right: a right press opens the context menu at the pressed
        ' point instead of switching drawings.
        If LstBtn = &H200000 Then
            StrMnu.Show(TabStr, LstPnt)
            Exit Sub
        End If

        Dim Pat As String = ""
        Dim Fil As String = ""

        Fil = TabStr.SelectedTab.Text
        Pat = TabStr.SelectedTab.ToolTipText

        ' The tab's stored path is compared with the active document's name. On a mismatch, the
        ' first open document whose file name without extension equals the tab text becomes
        ' active.
        If Pat <> Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Name Then
            For Each Doc As Document In Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
                If Path.GetFileNameWithoutExtension(Doc.Name) = Fil Then
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument = Doc
                    Exit For
                End If
            Next
        End If

    End Sub
    Private Sub TabStr_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TabStr.MouseDown
        LstBtn = e.Button
        LstPnt = e.Location
    End Sub
End Class
