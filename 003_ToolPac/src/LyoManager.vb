' Drives a layout manager form for the active drawing. A grid, PrcGrd, lists every paper-space
' layout with a check box in column 0, a zero-padded tab order in column 1, the name in column 2
' and a thumbnail, and most commands act on the checked rows. ListFill rebuilds the grid from the
' layout dictionary and recounts SelCnt, which SetButtons uses to enable or disable commands.
' Layout and document events feed back into ListFill through LyoChanged, so any loop that renames,
' deletes, switches or reorders layouts raises IsInit first to keep the grid from being cleared
' under it. Check boxes mirror each layout's TabSelected flag: CellMouseUp and SetTabControl write
' that flag, and ListFill and GetTabControl read it back.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Runtime.InteropServices

Partial Public Class LyoManager
    '******************************************************
    'Comments..: Layout manager utility
    '******************************************************
    Private SelCnt As Integer = 0
    ''' <summary>
    ''' OldNam holds the name most recently read from column 2. CellBeginEdit sets it and
    ''' CellEndEdit reads it back, but many loops overwrite it, so a value lasts only until the next
    ''' grid operation.
    ''' </summary>
    Private OldNam As String = ""
    ''' <summary>
    ''' IsInit starts True so LyoChanged and ShoPre_Click ignore events before the first grid fill;
    ''' ListFill and MainForm_Load both leave it False. Loops set it True while they change layouts,
    ''' because a LyoChanged refill would clear PrcGrd.Rows and break the row index they are
    ''' walking.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' LyoObj is shared scratch storage for UpdFld_Click, LyoGrdOrder and VptProcess. Each of them
    ''' assigns it before reading it, so it carries no state from one call to the next.
    ''' </summary>
    Private LyoObj As Layout = Nothing
    ''' <summary>
    ''' KeyLst records the FingerprintGuid of each database whose document has CommandEnded
    ''' attached. DocCreated uses it to avoid attaching twice, and the Disposed handler uses it to
    ''' find the documents to detach.
    ''' </summary>
    Private KeyLst As New List(Of String)
    ''' <summary>
    ''' ObjKey names this form's registry section for the ShoPre and PreScl settings, and it is also
    ''' the help topic key passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "LyoMgrDia"
    '******************************************************
    Private Sub CreCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreCpy.Click
        '******************************************************
        Dim Howmany = GenInputMod.InputWindow("Enter the number of layout copies to create:", Text, "1")
        ' SetButtons enables this button only when SelCnt is above zero, so the first checked name
        ' is taken as the seed. Copy numbers start at 2: with seed "Plan" and a count of 2, the
        ' loop makes "Plan (2)" and "Plan (3)".
        If Howmany.IsValid Then
            Dim SelCol = LyoGrdSelected()
            Dim SeedNam As String = SelCol(0)
            Dim NewNam As String
            ' LyoGrdSelected leaves IsInit False, so each LayoutCreated event during this loop
            ' refills the grid. The seed name is captured before any of that happens.
            For I = 1 To Howmany.ToInteger
                NewNam = SeedNam + " (" + (I + 1).ToString + ")"
                Try
                    ' Each copy takes its own document lock. A failure is echoed to the command
                    ' line with the proposed name, and the loop goes on with the next number.
                    Using NewDocumentLock As DocumentLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                        LayoutManager.Current.CopyLayout(SeedNam, NewNam)
                    End Using
                Catch ex As Exception
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable to create layout " & NewNam, True)
                End Try
            Next
            ' The regen refreshes the editor before ListFill rebuilds the rows from the layout
            ' dictionary.
            SupExtEditor.ActEdt.Regen()
            ' force the layout manager to reload.
            ListFill()
        End If
    End Sub

    ''' <summary>
    ''' Asks LyoMgrNew for a base name, a start number and a count, then creates the missing
    ''' layouts, each named with the base plus a number in brackets, all under one lock and
    ''' transaction.
    ''' </summary>
    Private Sub CreNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreNew.Click
        '******************************************************
        Using LyoMak As New LyoMgrNew
            Dim R As DialogResult = Application.ShowModalDialog(LyoMak)
            If R = DialogResult.OK Then
                Using docLock = SupExtEditor.ActDoc.LockDocument()
                    Using Trans = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        If LyoMak.BasNam.Text.IsValid Then
                            Dim BegNum = LyoMak.BegNum.Text.ToInteger
                            ' The range is inclusive and the label is I + 1. BegNum 1 with MakCnt
                            ' 2 runs I = 1, 2, 3 and proposes "Sheet (2)", "Sheet (3)" and "Sheet
                            ' (4)".
                            For I = BegNum To BegNum + LyoMak.MakCnt.Text.ToInteger
                                Dim NewNam = LyoMak.BasNam.Text & " (" & (I + 1).ToString & ")"
                                ' Names already returned by LayoutList are skipped without any
                                ' message.
                                If Not SupExtEditor.LayoutList(SupExtEditor.ActEdt).Contains(NewNam) Then
                                    Using NewLayoutId As LayoutManager = LayoutManager.Current
                                        NewLayoutId.CreateLayout(NewNam)
                                    End Using
                                End If
                            Next
                        End If
                        ' The transaction is committed on every OK path, including when the base
                        ' name failed IsValid and nothing was created.
                        Trans.Commit()
                    End Using
                End Using
                SupExtEditor.ActEdt.Regen()
                ' force the layout manager to reload.
                ListFill()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Builds a DataGridView that is never placed on the form, with one row per checked layout. It
    ''' turns that grid into HTML and shows it in a GenReport dialog; the scratch grid is disposed
    ''' once the dialog closes.
    ''' </summary>
    Private Sub DetRep_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DetRep.Click
        '******************************************************
        Using docLock As DocumentLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
            ' The Using blocks end without Commit, so the transaction is aborted when it is
            ' disposed.
            Using LyoTrs = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                ' PreScl gives the thumbnail scale factor; exactly 1.0 keeps each thumbnail at its
                ' own size.
                Dim Scale = PreScl.Text.ToDouble
                Dim LyoMgr As LayoutManager = LayoutManager.Current
                Using NewGrid As New DataGridView
                    NewGrid.RowHeadersVisible = False
                    NewGrid.AllowUserToAddRows = False
                    ' The preview column exists only when ShoPre is checked, so the LyoPre cell
                    ' below is written only under the same test.
                    If ShoPre.Checked Then
                        NewGrid.Columns.Add(New DataGridViewImageColumn)
                        NewGrid.Columns(0).Name = "LyoPre"
                        NewGrid.Columns(0).HeaderText = "Preview"
                    End If
                    NewGrid.Columns.Add("LyoTab", "Tab")
                    NewGrid.Columns.Add("LyoNam", "Layout")
                    NewGrid.Columns.Add("LyoMed", "Media")
                    NewGrid.Columns.Add("LyoCfg", "Config")
                    NewGrid.Columns.Add("LyoUni", "Units")
                    NewGrid.Columns.Add("LyoOrg", "Origin")
                    NewGrid.Columns.Add("LyoRot", "Rotation")
                    NewGrid.Columns.Add("LyoTyp", "Type")
                    ' IsInit suppresses grid refills while the loop walks PrcGrd by index.
                    IsInit = True
                    For I = 0 To PrcGrd.RowCount - 1
                        If PrcGrd(0, I).Value = True Then
                            OldNam = PrcGrd(2, I).Value
                            Dim LyoID As ObjectId = LyoMgr.GetLayoutId(OldNam)
                            Dim LyoUse As Layout = LyoTrs.GetObject(LyoID, OpenMode.ForWrite)
                            ' Rows.Add() returns the new row's index, and indexing Rows with it
                            ' gives the row to fill.
                            Dim NewRow As DataGridViewRow = NewGrid.Rows(NewGrid.Rows.Add())
                            If ShoPre.Checked Then
                                Dim NewBit As Bitmap = Nothing
                                Try
                                    NewBit = LyoUse.Thumbnail
                                    ' Scaling example: a 200 by 150 thumbnail with PreScl 0.5 is
                                    ' redrawn into a 100 by 75 bitmap, with CInt rounding each
                                    ' side.
                                    If Not Scale.Equals(1.0) Then
                                        Dim BitMapToDraw As New Bitmap(CInt(NewBit.Width * Scale), CInt(NewBit.Height * Scale))
                                        Using g As Graphics = Graphics.FromImage(BitMapToDraw)
                                            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
                                            g.DrawImage(NewBit,
                                                        New Rectangle(0, 0, BitMapToDraw.Width, BitMapToDraw.Height),
                                                        0,
                                                        0,
                                                        NewBit.Width,
                                                        NewBit.Height,
                                                        GraphicsUnit.Pixel)
                                        End Using
                                        ' The unscaled thumbnail is disposed after drawing, so
                                        ' only the scaled copy goes into the cell.
                                        NewBit.Dispose()
                                        NewBit = BitMapToDraw
                                    End If
                                Catch ex As Exception
                                End Try
                                ' If reading or scaling threw, NewBit keeps whatever it held at
                                ' that moment, possibly Nothing, and the cell gets that value.
                                NewRow.Cells("LyoPre").Value = NewBit
                            End If
                            NewRow.Cells("LyoTab").Value = LyoUse.TabOrder.ToString
                            NewRow.Cells("LyoNam").Value = LyoUse.LayoutName
                            NewRow.Cells("LyoMed").Value = LyoUse.CanonicalMediaName
                            NewRow.Cells("LyoCfg").Value = LyoUse.PlotConfigurationName
                            ' Units, origin, rotation and type are stored as their raw property
                            ' values rather than as preformatted strings.
                            NewRow.Cells("LyoUni").Value = LyoUse.PlotPaperUnits
                            NewRow.Cells("LyoOrg").Value = LyoUse.PlotOrigin
                            NewRow.Cells("LyoRot").Value = LyoUse.PlotRotation
                            NewRow.Cells("LyoTyp").Value = LyoUse.PlotType
                        End If
                    Next
                    IsInit = False
                    Dim RepStr As String = "Layout Report "
                    ' WebHeader starts the HTML with the title and the grid's font. The drawing
                    ' name, the long date and time, the table and the footer are then appended in
                    ' that order.
                    RepStr = SupExtWebBrowser.WebHeader(RepStr + Now.ToString, NewGrid.DefaultCellStyle.Font.Name, CInt(NewGrid.DefaultCellStyle.Font.Size))
                    RepStr = RepStr + "<b>" + SupExtEditor.FullName(SupExtEditor.ActEdt) + "</b><br>"
                    RepStr = RepStr & Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & "<br>"
                    RepStr = RepStr + "<br>"
                    RepStr = RepStr + SupExtDataGrid.GridToHtml(NewGrid, "", 0, Nothing)
                    RepStr = RepStr + SupExtWebBrowser.WebFooter()
                    Dim ShoRep As New GenReport
                    ShoRep.SetContents(RepStr)
                    ShoRep.ShowDialog()
                    ' DoEvents runs after the modal report closes, before the grid, transaction
                    ' and lock are released.
                    SupGenSystem.DoEvents()
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The four case buttons differ only in the option letter they hand to EdtCasProcess: U for
    ''' upper, L for lower, S for sentence and T for title.
    ''' </summary>
    Private Sub EdtCau_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EdtCau.Click
        '******************************************************
        EdtCasProcess("U")
    End Sub

    Private Sub EdtCal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EdtCal.Click
        '******************************************************
        EdtCasProcess("L")
    End Sub

    Private Sub EdtCas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EdtCas.Click
        '******************************************************
        EdtCasProcess("S")
    End Sub

    Private Sub EdtCat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EdtCat.Click
        '******************************************************
        EdtCasProcess("T")
    End Sub

    ''' <summary>
    ''' Deletes every checked layout. The SelCnt test requires at least one unchecked row, matching
    ''' the message below: with 5 rows and all 5 checked, the message box appears instead.
    ''' </summary>
    Private Sub EdtDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EdtDel.Click
        '******************************************************
        If SelCnt < PrcGrd.RowCount Then
            Dim DidIt As Boolean = False
            ' IsInit stops each LayoutRemoved event from clearing PrcGrd while the loop still
            ' reads it by index; ListFill runs once at the end instead.
            IsInit = True
            For I = 0 To PrcGrd.RowCount - 1
                If PrcGrd(0, I).Value = True Then
                    OldNam = PrcGrd(2, I).Value
                    Using docLock As DocumentLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                        LayoutManager.Current.DeleteLayout(OldNam)
                        DidIt = True
                    End Using
                End If
            Next
            IsInit = False
            ' DidIt is set by the first delete, so the refill and regen run only if some row was
            ' checked.
            If DidIt Then
                ListFill()
                SupExtEditor.ActEdt.Regen()
            End If
        Else
            MsgBox("You cannot delete all layouts, remove one from the list", vbExclamation, Text)
        End If
    End Sub

    ''' <summary>
    ''' Adds the prefix and suffix from LyoMgrPreSuf to every checked name. Any result that matches
    ''' an existing layout, ignoring case, is skipped.
    ''' </summary>
    Private Sub EdtPre_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EdtPre.Click
        '******************************************************
        Using LyoRen As New LyoMgrPreSuf
            Dim R As DialogResult = Application.ShowModalDialog(LyoRen)
            If R = Windows.Forms.DialogResult.OK Then
                Dim DidIt As Boolean = False
                Using docLock = SupExtEditor.ActDoc.LockDocument()
                    Using Trans = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        IsInit = True
                        For I = 0 To PrcGrd.RowCount - 1
                            If PrcGrd(0, I).Value = True Then
                                Dim CurNam As String = PrcGrd(2, I).Value
                                ' Example: prefix "A-" and suffix "-01" turn "Plan" into
                                ' "A-Plan-01".
                                Dim newNam As String = LyoRen.PreStr.Text + CurNam + LyoRen.SufStr.Text
                                Dim Exists As Boolean = False
                                ' The collision test compares upper-cased names against
                                ' LayoutList, so "PLAN" and "plan" count as the same name.
                                For Each Ltm As String In SupExtEditor.LayoutList(SupExtEditor.ActEdt)
                                    If Ltm.ToUpper = newNam.ToUpper Then
                                        Exists = True
                                        ' Here DidIt means a collision was found. It only triggers
                                        ' the warning below; the refresh runs either way.
                                        DidIt = True
                                        Exit For
                                    End If
                                Next
                                If Not Exists Then
                                    Using LyoMgr As LayoutManager = LayoutManager.Current
                                        LyoMgr.RenameLayout(CurNam, newNam)
                                    End Using
                                End If
                            End If
                        Next
                        IsInit = False
                        Trans.Commit()
                    End Using
                End Using
                ' fix selection count
                SelCnt = 0
                ' force the layout manager to reload.
                ListFill()
                ' ListFill refills the rows and recounts the checked layouts from TabSelected
                ' before SetButtons reads SelCnt.
                SetButtons()
                SupExtEditor.ActEdt.Regen()
                If DidIt Then MsgBox("One or more Layouts were not" & vbCrLf & _
                                    "renamed because the proposed" & vbCrLf & _
                                    "name already existed.", vbExclamation)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Renames one layout through an input box; SetButtons enables this button only when exactly
    ''' one row is checked.
    ''' </summary>
    Private Sub EdtRen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EdtRen.Click
        '******************************************************
        Dim CurRow As Integer = -1
        For I = 0 To PrcGrd.RowCount - 1
            ' Without Exit For, the last checked row wins if more than one is checked.
            If PrcGrd(0, I).Value = True Then CurRow = I
        Next
        If CurRow > -1 Then
            OldNam = PrcGrd(2, CurRow).Value
            Dim NewVal = GenInputMod.InputWindow("Enter the new name for this layout:", Text, OldNam)
            ' The row is unchecked in the grid only. RenProcess then ignores a name that fails
            ' IsValid or differs only in case.
            PrcGrd(0, CurRow).Value = False
            RenProcess(OldNam, NewVal)
            SupExtEditor.ActEdt.Regen()
        End If
    End Sub

    Private Sub EdtRep_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EdtRep.Click
        '******************************************************
        Using LyoRen As New LyoMgrFndRep
            Dim R As DialogResult = Application.ShowModalDialog(LyoRen)
            If R = DialogResult.OK Then
                Dim DidIt As Boolean = False
                Using docLock = SupExtEditor.ActDoc.LockDocument()
                    Using Trans = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        IsInit = True
                        For I = 0 To PrcGrd.RowCount - 1
                            If PrcGrd(0, I).Value = True Then
                                Dim CurNam As String = PrcGrd(2, I).Value
                                ' VB Replace replaces every occurrence and, with the default
                                ' binary compare, matches case exactly. Find "-" with replacement
                                ' "_" turns "A-1-B" into "A_1_B".
                                Dim newNam As String = Replace(CurNam, LyoRen.FndStr.Text, LyoRen.RepStr.Text)
                                Dim Exists As Boolean = False
                                For Each Ltm As String In SupExtEditor.LayoutList(SupExtEditor.ActEdt)
                                    If Ltm.ToUpper = newNam.ToUpper Then
                                        Exists = True
                                        DidIt = True
                                        Exit For
                                    End If
                                Next
                                If Not Exists Then
                                    Using LyoMgr As LayoutManager = LayoutManager.Current
                                        LyoMgr.RenameLayout(CurNam, newNam)
                                    End Using
                                End If
                            End If
                        Next
                        IsInit = False
                        Trans.Commit()
                    End Using
                End Using
                ' fix selection count
                SelCnt = 0
                ' force the layout manager to reload.
                ListFill()
                SetButtons()
                SupExtEditor.ActEdt.Regen()
                If DidIt Then MsgBox("One or more Layouts were not" & vbCrLf & _
                                    "renamed because the proposed" & vbCrLf & _
                                    "name already existed.", vbExclamation)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Renames the checked rows, in grid order, to prefix plus base name plus zero-padded number
    ''' plus suffix.
    ''' </summary>
    Private Sub EdtSeq_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EdtSeq.Click
        '******************************************************
        Using LyoRen As New LyoMgrRenSeq
            Dim R As DialogResult = Application.ShowModalDialog(LyoRen)
            If R = Windows.Forms.DialogResult.OK Then
                Dim DidIt As Boolean = False
                Dim NumBeg As Integer = LyoRen.BegVal.Text.ToInteger
                Dim NumInc As Integer = LyoRen.IncVal.Text.ToInteger
                ' The digit count is the dropdown index plus one: index 2 gives format "000", so 7
                ' prints as "007".
                Dim FmtStr As String = StrDup(LyoRen.RgtSet.SelectedIndex + 1, "0")
                Using docLock = SupExtEditor.ActDoc.LockDocument()
                    Using Trans = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        IsInit = True
                        For I = 0 To PrcGrd.RowCount - 1
                            If PrcGrd(0, I).Value = True Then
                                Dim Exists As Boolean = False
                                Dim CurNam As String = PrcGrd(2, I).Value
                                ' A format string of zeros pads but never truncates, so 1234 under
                                ' "000" stays "1234".
                                Dim newNam As String = LyoRen.PreStr.Text + LyoRen.BasNam.Text + Format(NumBeg, FmtStr) + LyoRen.SufStr.Text
                                For Each Ltm As String In SupExtEditor.LayoutList(SupExtEditor.ActEdt)
                                    If Ltm.ToUpper = newNam.ToUpper Then
                                        Exists = True
                                        DidIt = True
                                        Exit For
                                    End If
                                Next
                                If Not Exists Then
                                    Using LyoMgr As LayoutManager = LayoutManager.Current
                                        LyoMgr.RenameLayout(CurNam, newNam)
                                    End Using
                                End If
                                ' The number advances for every checked row, even one whose name
                                ' collided. Start 1 with step 10 gives 001, 011 and 021 for three
                                ' rows.
                                NumBeg += NumInc
                            End If
                        Next
                        IsInit = False
                        Trans.Commit()
                    End Using
                End Using
                ' fix selection count
                SelCnt = 0
                ' force the layout manager to reload.
                ListFill()
                SetButtons()
                SupExtEditor.ActEdt.Regen()
                If DidIt Then MsgBox("One or more Layouts were not" & vbCrLf & _
                                    "renamed because the proposed" & vbCrLf & _
                                    "name already existed.", vbExclamation)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Refresh first writes the grid's check boxes into each layout's TabSelected. ListFill
    ''' rebuilds the checks from TabSelected, so this order keeps the user's choices.
    ''' </summary>
    Private Sub GrdRef_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrdRef.Click
        '******************************************************
        SelCnt = 0
        SetTabControl()
        ListFill()
        SetButtons()
    End Sub

    ''' <summary>
    ''' Clears the check boxes in the grid only. TabSelected is unchanged until SetTabControl or a
    ''' check-box click writes it.
    ''' </summary>
    Private Sub LstClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LstClr.Click
        '******************************************************
        For I = 0 To PrcGrd.RowCount - 1
            PrcGrd(0, I).Value = False
        Next
        SelCnt = 0
        SetButtons()
    End Sub

    ''' <summary>
    ''' Checks every row in the grid only, and sets SelCnt to the row count directly instead of
    ''' recounting.
    ''' </summary>
    Private Sub LstSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LstSel.Click
        '******************************************************
        For I = 0 To PrcGrd.RowCount - 1
            PrcGrd(0, I).Value = True
        Next
        SelCnt = PrcGrd.RowCount
        SetButtons()
    End Sub

    ''' <summary>
    ''' Saves the preview settings and detaches the handlers that MainForm_Load and DocCreated
    ''' attached, so the application stops calling into the disposed form.
    ''' </summary>
    Private Sub MainForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        '******************************************************
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoPre", ShoPre.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PreScl", PreScl.Text)
        Dim DocMgr As DocumentCollection = Core.Application.DocumentManager
        RemoveHandler DocMgr.DocumentBecameCurrent, AddressOf DocActivated
        RemoveHandler DocMgr.DocumentCreated, AddressOf DocCreated
        RemoveHandler DocMgr.DocumentToBeDestroyed, AddressOf DocDestroyed
        Dim LyoMgr As LayoutManager = LayoutManager.Current
        RemoveHandler LyoMgr.LayoutCreated, AddressOf LyoChanged
        RemoveHandler LyoMgr.LayoutRenamed, AddressOf LyoRenamed
        RemoveHandler LyoMgr.LayoutRemoved, AddressOf LyoChanged
        RemoveHandler LyoMgr.LayoutSwitched, AddressOf LyoChanged
        RemoveHandler LyoMgr.LayoutsReordered, AddressOf LyoReordered
        ' Only documents whose database fingerprint is in KeyLst had CommandEnded attached by
        ' DocCreated.
        For Each Doc As Document In DocMgr
            If KeyLst.Contains(Doc.Database.FingerprintGuid) Then RemoveHandler Doc.CommandEnded, AddressOf CommandEnded
        Next
    End Sub

    ''' <summary>
    ''' Restores the saved settings, subscribes to document and layout events, then registers the
    ''' active document and fills the grid for it.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '******************************************************
        ShoPre.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoPre", False)
        PreScl.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PreScl", "1.0")
        AddHandler Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        AddHandler Core.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        AddHandler Core.Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed
        Dim LyoMgr As LayoutManager = LayoutManager.Current
        ' LayoutCreated, LayoutRemoved and LayoutSwitched share one LayoutEventHandler, and all of
        ' them are routed to LyoChanged.
        Dim LyoEvt As New LayoutEventHandler(AddressOf LyoChanged)
        AddHandler LyoMgr.LayoutCreated, LyoEvt
        Dim RenEvt As New LayoutRenamedEventHandler(AddressOf LyoRenamed)
        AddHandler LyoMgr.LayoutRenamed, RenEvt
        AddHandler LyoMgr.LayoutRemoved, LyoEvt
        AddHandler LyoMgr.LayoutSwitched, LyoEvt
        Dim OrdEvt As New EventHandler(AddressOf LyoReordered)
        AddHandler LyoMgr.LayoutsReordered, OrdEvt
        ' Passing Nothing works because neither handler reads its arguments. DocCreated registers
        ' the active document and DocActivated fills the grid and sets the buttons.
        DocCreated(Nothing, Nothing)
        DocActivated(Nothing, Nothing)
        IsInit = False
    End Sub

    Private Sub MnuRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRef.Click
        GrdRef_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Each ordering button rearranges PrcGrd rows with a SupExtDataGrid helper. LyoGrdOrder then
    ''' writes the new row positions to the layouts as their tab order.
    ''' </summary>
    Private Sub OrdBot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdBot.Click
        '******************************************************
        SupExtDataGrid.MoveRowsToBottom(PrcGrd)
        LyoGrdOrder()
    End Sub

    Private Sub OrdMdn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdMdn.Click
        '******************************************************
        SupExtDataGrid.MoveRowsDown(PrcGrd)
        LyoGrdOrder()
    End Sub

    Private Sub OrdMup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdMup.Click
        '******************************************************
        SupExtDataGrid.MoveRowsUp(PrcGrd)
        LyoGrdOrder()
    End Sub

    Private Sub OrdTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrdTop.Click
        '******************************************************
        SupExtDataGrid.MoveRowsToTop(PrcGrd)
        LyoGrdOrder()
    End Sub

    Private Sub OrdRev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdRev.Click
        '******************************************************
        SupExtDataGrid.Reverse(PrcGrd)
        LyoGrdOrder()
    End Sub

    ''' <summary>
    ''' The sort uses name column 2 as text, so "Sheet 10" comes before "Sheet 2".
    ''' </summary>
    Private Sub OrdSrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdSrt.Click
        '******************************************************
        PrcGrd.Sort(PrcGrd.Columns(2), System.ComponentModel.ListSortDirection.Ascending)
        LyoGrdOrder()
    End Sub

    ''' <summary>
    ''' PlsOff passes 0 and PlsOnn passes 1 to PlsProcess, which stores the value in PSLTSCALE.
    ''' </summary>
    Private Sub PlsOff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlsOff.Click
        '******************************************************
        PlsProcess(0)
    End Sub

    Private Sub PlsOnn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlsOnn.Click
        '******************************************************
        PlsProcess(1)
    End Sub

    ''' <summary>
    ''' Remembers the name before a column 2 edit so that CellEndEdit can rename from it.
    ''' </summary>
    Private Sub PrcGrd_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles PrcGrd.CellBeginEdit
        '******************************************************
        If e.ColumnIndex = 2 Then OldNam = PrcGrd(2, e.RowIndex).Value
    End Sub

    Private Sub PrcGrd_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit
        '******************************************************
        ' get the text out of the cell he edited, and rename the layout from there.
        If e.ColumnIndex = 2 Then
            ' By now the cell holds the typed text. RenProcess compares it with the name saved at
            ' CellBeginEdit.
            Dim NewNam = PrcGrd(2, e.RowIndex).Value
            RenProcess(OldNam, CStr(NewNam))
            SupExtEditor.ActEdt.Regen()
        End If
    End Sub

    ''' <summary>
    ''' Only clicks on the check-box column of a data row count; RowIndex is -1 on the header row.
    ''' </summary>
    Private Sub PrcGrd_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles PrcGrd.CellMouseUp
        '******************************************************
        If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
            SelCnt = 0
            ' EndEdit commits the pending check-box edit, so each Value reflects this click before
            ' counting.
            PrcGrd.EndEdit()
            For I = 0 To PrcGrd.RowCount - 1
                If PrcGrd(0, I).Value = True Then SelCnt += 1
            Next
            Using docLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                    ' The row Tag holds the layout ObjectId stored by ListFill. ObjectId.GetObject
                    ' works through the transaction just started, which is the top transaction.
                    Dim LyoId As ObjectId = CType(PrcGrd.Rows(e.RowIndex).Tag, ObjectId)
                    Dim MyLyo As Layout = CType(LyoId.GetObject(OpenMode.ForWrite), Layout)
                    ' Writing TabSelected keeps the drawing's selected tabs in step with the check
                    ' box.
                    MyLyo.TabSelected = PrcGrd(0, e.RowIndex).Value
                    Trans.Commit()
                End Using
            End Using
            SetButtons()
        End If
    End Sub

    ''' <summary>
    ''' Makes each checked layout current in turn and opens the plot preview through the
    ''' application's COM object, then restores the layout that was current at the start.
    ''' </summary>
    Private Sub PltPre_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PltPre.Click
        '******************************************************
        Using docLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
            Using LyoGrd As LayoutManager = LayoutManager.Current()
                Dim CurLyo As String = LyoGrd.CurrentLayout
                IsInit = True
                For I = 0 To PrcGrd.RowCount - 1
                    If PrcGrd(0, I).Value = True Then
                        OldNam = PrcGrd(2, I).Value
                        LyoGrd.CurrentLayout = OldNam
                        ' GetActiveObject finds the running application by the string from
                        ' ComAppString; the call that follows is late bound.
                        Dim acadActive = Marshal.GetActiveObject(SupExtEditor.ComAppString(SupExtEditor.ActEdt))
                        acadActive.ActiveDocument.Plot.DisplayPlotPreview(1)
                        acadActive = Nothing
                    End If
                Next
                IsInit = False
                LyoGrd.CurrentLayout = CurLyo
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Follows the same walk as PltPre but plots each layout to its device. A failure is echoed
    ''' with the layout name, and the loop moves on.
    ''' </summary>
    Private Sub PltPlt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PltPlt.Click
        '******************************************************
        Using docLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
            Using LyoGrd As LayoutManager = LayoutManager.Current()
                Dim CurLyo As String = LyoGrd.CurrentLayout
                IsInit = True
                For I = 0 To PrcGrd.RowCount - 1
                    If PrcGrd(0, I).Value = True Then
                        OldNam = PrcGrd(2, I).Value
                        LyoGrd.CurrentLayout = OldNam
                        Try
                            ' DoEvents before and after each plot gives pending window messages a
                            ' chance to run between layouts.
                            SupGenSystem.DoEvents()
                            Dim acadActive = Marshal.GetActiveObject(SupExtEditor.ComAppString(SupExtEditor.ActEdt))
                            acadActive.ActiveDocument.Plot.PlotToDevice()
                            acadActive = Nothing
                            SupGenSystem.DoEvents()
                        Catch ex As Exception
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Plotting Layout [" & OldNam & "]", True)
                        End Try
                    End If
                Next
                IsInit = False
                LyoGrd.CurrentLayout = CurLyo
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Lists the plot setups from the plot settings dictionary, lets the user pick one, and copies
    ''' it onto every checked layout with CopyFrom.
    ''' </summary>
    Private Sub PltSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PltSet.Click
        '**********************************************************************************
        Dim SetLis As New List(Of String)
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' Open the plot settings objects
            Dim SetDic As DBDictionary = SupExtDatabase.ActDbs.PlotSettingsDictionaryId.GetObject(OpenMode.ForRead)
            ' Dump plot settings names
            For Each NewEnt As DictionaryEntry In SetDic
                Dim SetObj As PlotSettings = CType(Trans.GetObject(NewEnt.Value, OpenMode.ForRead), PlotSettings)
                ' The pick list holds PlotConfigurationName values, sorted, so setups that share a
                ' device name appear as the same entry.
                SetLis.Add(SetObj.PlotConfigurationName)
            Next
            If SetLis.Count > 0 Then
                SetLis.Sort()
                Dim NewSet = GenSelectMod.SelectItem("Select Setup", SupExtStrings.ToDictionary(SetLis, ""), False)
                If NewSet.IsValid Then
                    For Each NewEnt As DictionaryEntry In SetDic
                        Dim SetObj As PlotSettings = CType(Trans.GetObject(NewEnt.Value, OpenMode.ForRead), PlotSettings)
                        ' The first setup in dictionary order whose PlotConfigurationName equals
                        ' the choice is copied; Exit For stops after it.
                        If SetObj.PlotConfigurationName = NewSet Then
                            Using docLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                                Using LyoMgr As LayoutManager = LayoutManager.Current
                                    IsInit = True
                                    For I = 0 To PrcGrd.RowCount - 1
                                        If PrcGrd(0, I).Value = True Then
                                            OldNam = PrcGrd(2, I).Value
                                            Dim LyoID As ObjectId = LyoMgr.GetLayoutId(OldNam)
                                            ' This local LyoObj hides the field of the same name.
                                            Dim LyoObj As Layout = Trans.GetObject(LyoID, OpenMode.ForWrite)
                                            LyoObj.CopyFrom(SetObj)
                                        End If
                                    Next
                                    IsInit = False
                                    Exit For
                                End Using
                            End Using
                        End If
                    Next
                End If
            Else
                MsgBox("No Plot Setups Found!", vbExclamation, "ToolPac Layout Manager")
            End If
            ' Commit runs on every path, including when nothing was chosen or copied.
            Trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Uses the grid's current-cell row, not the check boxes, to pick the layout to make current.
    ''' </summary>
    Private Sub SetCur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetCur.Click
        '******************************************************
        If PrcGrd.CurrentCell IsNot Nothing Then
            OldNam = PrcGrd(2, PrcGrd.CurrentCell.RowIndex).Value
            Using docLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                LayoutManager.Current.CurrentLayout = OldNam
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides ColPre and refills, because ListFill sizes that column and the row heights
    ''' from the thumbnails only when ShoPre is checked.
    ''' </summary>
    Private Sub ShoPre_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoPre.Click
        '******************************************************
        If Not IsInit Then
            PrcGrd.Columns("ColPre").Visible = ShoPre.Checked
            ListFill()
        End If
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        '******************************************************
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Re-evaluates the field on each field-bearing entity in the block table record of each
    ''' checked layout.
    ''' </summary>
    Private Sub UpdFld_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpdFld.Click
        '******************************************************
        ' iterate through the layouts and update the fields as needed.
        Using docLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
            Using LyoTrs = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim LyoDic As DBDictionary = CType(LyoTrs.GetObject(SupExtDatabase.ActDbs.LayoutDictionaryId, OpenMode.ForRead), DBDictionary)
                IsInit = True
                For I = 0 To PrcGrd.RowCount - 1
                    If PrcGrd(0, I).Value = True Then
                        OldNam = PrcGrd(2, I).Value
                        LyoObj = CType(LyoTrs.GetObject(LyoDic(OldNam), OpenMode.ForRead), Layout)
                        Dim LyoRec As BlockTableRecord = CType(LyoTrs.GetObject(LyoObj.BlockTableRecordId, OpenMode.ForRead), BlockTableRecord)
                        For Each NewId As ObjectId In LyoRec
                            ' Opening with openErased False and forceOpenOnLockedLayer True lets
                            ' entities on locked layers be opened for write.
                            Dim NewObj As Entity = CType(LyoTrs.GetObject(NewId, OpenMode.ForWrite, False, True), Entity)
                            If NewObj.HasFields Then
                                Dim FldDic As DBDictionary = CType(LyoTrs.GetObject(NewObj.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
                                ' The field is reached through the entity's extension dictionary,
                                ' first ACAD_FIELD and then the entry keyed TEXT; only that one
                                ' field is evaluated per entity.
                                Dim FldSet As DBDictionary = CType(LyoTrs.GetObject(FldDic.GetAt("ACAD_FIELD"), OpenMode.ForRead), DBDictionary)
                                Dim DatFld As Field = CType(LyoTrs.GetObject(FldSet.GetAt("TEXT"), OpenMode.ForWrite), Field)
                                NewObj.Visible = False
                                DatFld.Evaluate()      ' this does the work of updating the fields
                                NewObj.Visible = True
                            End If
                        Next
                    End If
                Next
                IsInit = False
                LyoTrs.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' VptLok and VptUnl pass True or False to VptProcess, which sets the Locked flag of the
    ''' viewports.
    ''' </summary>
    Private Sub VptLok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VptLok.Click
        '******************************************************
        VptProcess(True)
    End Sub

    Private Sub VptUnl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VptUnl.Click
        '******************************************************
        VptProcess(False)
    End Sub

    ''' <summary>
    ''' ZomAll and ZomExt choose zoom all or zoom extents by the letter passed to ZomProcess.
    ''' </summary>
    Private Sub ZomAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZomAll.Click
        '******************************************************
        ZomProcess("A")
    End Sub

    Private Sub ZomExt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZomExt.Click
        '******************************************************
        ZomProcess("E")
    End Sub

    ''' <summary>
    ''' DocCreated attaches this handler per document. After the LAYOUT_CONTROL command,
    ''' GetTabControl copies each layout's TabSelected into the grid.
    ''' </summary>
    Private Sub CommandEnded(ByVal sender As Object, ByVal e As CommandEventArgs)
        '******************************************************
        If e.GlobalCommandName = "LAYOUT_CONTROL" Then GetTabControl()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid for whichever document became current, so the form always lists the active
    ''' drawing's layouts.
    ''' </summary>
    Private Sub DocActivated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        '******************************************************
        ListFill()
        SetButtons()
    End Sub

    ''' <summary>
    ''' Works on the active document's database: if its fingerprint is recorded, CommandEnded is
    ''' detached and the key is removed.
    ''' </summary>
    Private Sub DocDestroyed(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        '******************************************************
        If KeyLst.Contains(SupExtDatabase.ActDbs.FingerprintGuid) Then
            RemoveHandler SupExtEditor.ActDoc().CommandEnded, AddressOf CommandEnded
            KeyLst.Remove(SupExtDatabase.ActDbs.FingerprintGuid)
        End If
    End Sub

    ''' <summary>
    ''' Attaches CommandEnded to the active document once per database fingerprint; a second call
    ''' with the same fingerprint does nothing.
    ''' </summary>
    Private Sub DocCreated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        '******************************************************
        If Not KeyLst.Contains(SupExtDatabase.ActDbs.FingerprintGuid) Then
            AddHandler SupExtEditor.ActDoc().CommandEnded, AddressOf CommandEnded
            KeyLst.Add(SupExtDatabase.ActDbs.FingerprintGuid)
        End If
    End Sub

    ''' <summary>
    ''' Changes the case of each checked name and renames the layout. It then writes the new name
    ''' straight into column 2, so later rows stay valid without a refill.
    ''' </summary>
    Private Sub EdtCasProcess(ByVal CasOpt As String)
        '******************************************************
        Dim DidIt As Boolean = False
        IsInit = True
        For I = 0 To PrcGrd.RowCount - 1
            If PrcGrd(0, I).Value = True Then
                Dim newNam As String = ""
                Dim CurNam As String = PrcGrd(2, I).Value
                Select Case CasOpt
                    ' Example for "plan VIEW": U gives "PLAN VIEW", L gives "plan view", S gives
                    ' "Plan view" and T gives "Plan View".
                    Case "U" : newNam = StrConv(CurNam, VbStrConv.Uppercase)
                    Case "L" : newNam = StrConv(CurNam, VbStrConv.Lowercase)
                    ' S needs at least one character, because Substring(0, 1) throws on an empty
                    ' name.
                    Case "S" : newNam = CurNam.Substring(0, 1).ToUpper + CurNam.Substring(1).ToLower
                    Case "T" : newNam = StrConv(CurNam, VbStrConv.ProperCase)
                End Select
                ' Each rename takes its own document lock. IsInit keeps the resulting
                ' LayoutRenamed events from refilling the grid in the middle of the loop.
                Using docLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                    LayoutManager.Current.RenameLayout(CurNam, newNam)
                    DidIt = True
                End Using
                PrcGrd(2, I).Value = newNam
            End If
        Next
        IsInit = False
        If DidIt Then SupExtEditor.ActEdt.Regen()
    End Sub

    ''' <summary>
    ''' Copies each paper-space layout's TabSelected into the check box of the row with exactly the
    ''' same name. The transaction is only read from and is never committed.
    ''' </summary>
    Private Sub GetTabControl()
        '******************************************************
        Using Trans = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim LyoDic As DBDictionary = CType(SupExtDatabase.ActDbs.LayoutDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)
            For Each LyoEnt As DictionaryEntry In LyoDic
                Dim Lyt As Layout = CType(Trans.GetObject(CType(LyoEnt.Value, ObjectId), OpenMode.ForRead), Layout)
                If Lyt.LayoutName.ToUpper <> "MODEL" Then
                    IsInit = True
                    For I = 0 To PrcGrd.RowCount - 1
                        If PrcGrd(2, I).Value = Lyt.LayoutName Then
                            PrcGrd(0, I).Value = Lyt.TabSelected
                            Exit For
                        End If
                    Next
                    IsInit = False
                End If
            Next
        End Using
        ' DoEvents lets pending messages, such as the grid repainting its new check states, run.
        SupGenSystem.DoEvents()
    End Sub

    ''' <summary>
    ''' Clears and rebuilds PrcGrd from the layout dictionary, sorts it by tab order, and selects
    ''' the row of the current layout.
    ''' </summary>
    Private Sub ListFill()
        '**********************************************************************************
        PrcGrd.Rows.Clear()
        SelCnt = 0
        Dim Scale = PreScl.Text.ToDouble
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            ' Open the layout objects
            Dim LayoutDic As DBDictionary = CType(SupExtDatabase.ActDbs.LayoutDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)

            ' Dump layout names and test for "MODEL"
            For Each NewEnt As DictionaryEntry In LayoutDic
                Dim Lyout As Layout = CType(Trans.GetObject(CType(NewEnt.Value, ObjectId), OpenMode.ForRead), Layout)
                ' Model space is also in the layout dictionary; the upper-case test drops it
                ' whatever case its name has.
                If Lyout.LayoutName.ToUpper <> "MODEL" Then
                    Dim NewBit As Bitmap = Nothing
                    Try
                        ' Thumbnails are loaded and scaled whatever ShoPre says; the ColPre
                        ' column's visibility decides whether they show.
                        NewBit = Lyout.Thumbnail

                        ' Example: PreScl "2" doubles a 120 by 90 thumbnail to 240 by 180, while
                        ' exactly 1.0 skips the redraw.
                        If Not Scale.Equals(1.0) Then
                            Dim BitMapToDraw As New Bitmap(CInt(NewBit.Width * Scale), CInt(NewBit.Height * Scale))
                            Using g As Graphics = Graphics.FromImage(BitMapToDraw)
                                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
                                g.DrawImage(NewBit,
                                            New Rectangle(0, 0, BitMapToDraw.Width, BitMapToDraw.Height),
                                            0,
                                            0,
                                            NewBit.Width,
                                            NewBit.Height,
                                            GraphicsUnit.Pixel)
                            End Using
                            ' The scaled bitmap replaces the thumbnail in the row.
                            NewBit.Dispose()
                            NewBit = BitMapToDraw
                        End If
                    Catch ex As Exception
                    End Try
                    ' Column 1 gets TabOrder as three digits so that a text sort matches numeric
                    ' order: "009" sorts before "010", whereas "9" would sort after "10".
                    Dim NewRow As Integer = PrcGrd.Rows.Add(Lyout.TabSelected, Format(Lyout.TabOrder, "000"), Lyout.LayoutName, NewBit)
                    ' SelCnt is zeroed at the top of ListFill and counts the checked layouts
                    ' here.
                    SelCnt += IIf(Lyout.TabSelected, 1, 0)
                    ' The Tag lets CellMouseUp reach the layout without looking it up by name.
                    PrcGrd.Rows(NewRow).Tag = Lyout.ObjectId

                    ' now adjust to fit
                    If ShoPre.Checked AndAlso NewBit IsNot Nothing Then
                        ' The column grows to the widest thumbnail seen and never shrinks during a
                        ' fill, while each row takes its own thumbnail's height.
                        PrcGrd.Columns("ColPre").Width = Math.Max(PrcGrd.Columns("ColPre").Width, NewBit.Width)
                        PrcGrd.Rows(NewRow).Height = NewBit.Height
                    End If
                End If
            Next
        End Using

        ' sort in tab order
        PrcGrd.Sort(PrcGrd.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        PrcGrd.CurrentCell = Nothing

        ' highlight the current layout
        Using LyoMgr As LayoutManager = LayoutManager.Current
            IsInit = True
            For I = 0 To PrcGrd.RowCount - 1
                ' The row whose name equals the current layout is selected; when Model is current,
                ' no row matches.
                If PrcGrd(2, I).Value = LyoMgr.CurrentLayout Then
                    PrcGrd.Rows(I).Selected = True
                    PrcGrd.FirstDisplayedCell = PrcGrd.CurrentCell
                    Exit For
                End If
            Next
            IsInit = False
        End Using
    End Sub

    ''' <summary>
    ''' Shared by every layout event. It refills the grid and resets the buttons unless IsInit marks
    ''' an operation in progress.
    ''' </summary>
    Private Sub LyoChanged(ByVal sender As System.Object, ByVal e As Autodesk.AutoCAD.DatabaseServices.LayoutEventArgs)
        '**********************************************************************************
        If Not IsInit Then
            ListFill()
            SetButtons()
        End If
    End Sub

    Private Sub LyoRenamed(ByVal sender As System.Object, ByVal e As Autodesk.AutoCAD.DatabaseServices.LayoutRenamedEventArgs)
        '**********************************************************************************
        LyoChanged(Nothing, Nothing)
    End Sub

    Private Sub LyoReordered(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '**********************************************************************************
        LyoChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Returns the names of the checked rows in grid order, or an empty list when none are checked.
    ''' </summary>
    Private Function LyoGrdSelected() As List(Of String)
        '**********************************************************************************
        LyoGrdSelected = New List(Of String)
        IsInit = True
        For I = 0 To PrcGrd.RowCount - 1
            If PrcGrd(0, I).Value = True Then LyoGrdSelected.Add(PrcGrd(2, I).Value)
        Next
        IsInit = False
    End Function

    ''' <summary>
    ''' Returns the index of the first checked row, or -1 when none is checked.
    ''' </summary>
    Private Function LyoGrdChecked() As Integer
        '**********************************************************************************
        LyoGrdChecked = -1
        IsInit = True
        For I = 0 To PrcGrd.RowCount - 1
            If PrcGrd(0, I).Value = True Then
                LyoGrdChecked = I
                Exit For
            End If
        Next
        IsInit = False
    End Function

    ''' <summary>
    ''' Writes tab orders 1 to n from the current row positions to every layout and renumbers column
    ''' 1 to match. It also clears all check boxes in the grid.
    ''' </summary>
    Private Sub LyoGrdOrder()
        '**********************************************************************************
        Using docLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
            Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim LyoDic As DBDictionary = CType(SupExtDatabase.ActDbs.LayoutDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)
                IsInit = True
                For I = 0 To PrcGrd.RowCount - 1
                    PrcGrd(0, I).Value = False
                    PrcGrd(1, I).Value = Format((I + 1), "000")
                    OldNam = PrcGrd(2, I).Value
                    LyoObj = CType(Trans.GetObject(LyoDic(OldNam), OpenMode.ForWrite), Layout)
                    ' Example: after rows are moved, the layout now in the third row gets TabOrder
                    ' 3, and column 1 shows "003".
                    LyoObj.TabOrder = I + 1
                Next
                IsInit = False
                Trans.Commit()
                SupExtEditor.ActEdt.Regen()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Sets PSLTSCALE once for each checked layout while that layout is current, then restores the
    ''' layout that was current at the start.
    ''' </summary>
    Private Sub PlsProcess(ByVal SetVal As Integer)
        '******************************************************
        Using docLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
            Using LyoGrd As LayoutManager = LayoutManager.Current()
                Dim CurLyo As String = LyoGrd.CurrentLayout
                IsInit = True
                For I = 0 To PrcGrd.RowCount - 1
                    If PrcGrd(0, I).Value = True Then
                        OldNam = PrcGrd(2, I).Value
                        LyoGrd.CurrentLayout = OldNam
                        Core.Application.SetSystemVariable("PSLTSCALE", CStr(SetVal))
                    End If
                Next
                IsInit = False
                LyoGrd.CurrentLayout = CurLyo
            End Using
        End Using
    End Sub
    Private Sub PreScl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreScl.Click
        '******************************************************
    End Sub

    ''' <summary>
    ''' Renames only when both names pass IsValid and differ by more than case, so "Plan" to "PLAN"
    ''' is skipped. The OldNam parameter hides the field, and a failed rename shows a message box
    ''' instead of throwing.
    ''' </summary>
    Private Sub RenProcess(ByVal OldNam As String, ByVal NewNam As String)
        '***************************************************************************
        If OldNam.IsValid AndAlso NewNam.IsValid AndAlso NewNam.ToUpper <> OldNam.ToUpper Then
            Using lyotmr As LayoutManager = LayoutManager.Current()
                Using docLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                    Try
                        lyotmr.RenameLayout(OldNam, NewNam)
                    Catch ex As Exception
                        MsgBox("Error Renaming Layout", vbExclamation, "ToolPac")
                    End Try
                End Using
            End Using
        End If
    End Sub

    ''' <summary>
    ''' With no checked rows, every command that needs a selection is disabled, and Rename also
    ''' needs exactly one checked row. The ordering buttons other than OrdRev are not touched here.
    ''' </summary>
    Private Sub SetButtons()
        '******************************************************
        If SelCnt = 0 Then
            CreCpy.Enabled = False
            EdtRen.Enabled = False
            EdtCas.Enabled = False
            EdtRep.Enabled = False
            EdtPre.Enabled = False
            EdtSeq.Enabled = False
            PltSet.Enabled = False
            PltPre.Enabled = False
            PltPlt.Enabled = False
            VptLok.Enabled = False
            VptUnl.Enabled = False
            EdtDel.Enabled = False
            PlsOnn.Enabled = False
            PlsOff.Enabled = False
            ZomAll.Enabled = False
            ZomExt.Enabled = False
        Else
            If SelCnt = 1 Then
                EdtRen.Enabled = True
            Else
                EdtRen.Enabled = False
            End If
            CreCpy.Enabled = True
            EdtCas.Enabled = True
            EdtRep.Enabled = True
            EdtPre.Enabled = True
            EdtSeq.Enabled = True
            OrdRev.Enabled = True
            PltSet.Enabled = True
            PltPre.Enabled = True
            PltPlt.Enabled = True
            VptLok.Enabled = True
            VptUnl.Enabled = True
            EdtDel.Enabled = True
            PlsOnn.Enabled = True
            PlsOff.Enabled = True
            ZomAll.Enabled = True
            ZomExt.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Works in the reverse direction to GetTabControl: it copies each row's check box into its
    ''' layout's TabSelected. A layout is upgraded from read to write only when a matching row
    ''' exists.
    ''' </summary>
    Private Sub SetTabControl()
        '******************************************************
        ' We need to set the layout state.
        Using Trans = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim LyoDic As DBDictionary = CType(SupExtDatabase.ActDbs.LayoutDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)
            For Each LyoEnt As DictionaryEntry In LyoDic
                Dim Lyt As Layout = CType(Trans.GetObject(CType(LyoEnt.Value, ObjectId), OpenMode.ForRead), Layout)
                If Lyt.LayoutName.ToUpper <> "MODEL" Then
                    IsInit = True
                    For I = 0 To PrcGrd.RowCount - 1
                        If PrcGrd(2, I).Value = Lyt.LayoutName Then
                            Lyt.UpgradeOpen()
                            Lyt.TabSelected = PrcGrd(0, I).Value
                            Exit For
                        End If
                    Next
                    IsInit = False
                End If
            Next
            Trans.Commit()
        End Using
        ' Let the status bar update.
        SupExtEditor.ActEdt.Regen()
    End Sub

    ''' <summary>
    ''' Sets Locked on every Viewport entity in the block table record of each checked layout.
    ''' </summary>
    Private Sub VptProcess(ByVal LokVal As Boolean)
        '******************************************************
        Using docLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
            Dim Lydb As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
            Using LyoTrs As Transaction = Lydb.TransactionManager.StartTransaction()
                Dim LyoDic As DBDictionary = CType(LyoTrs.GetObject(Lydb.LayoutDictionaryId, OpenMode.ForRead), DBDictionary)
                IsInit = True
                For I = 0 To PrcGrd.RowCount - 1
                    If PrcGrd(0, I).Value = True Then
                        OldNam = PrcGrd(2, I).Value
                        LyoObj = CType(LyoTrs.GetObject(LyoDic(OldNam), OpenMode.ForRead), Layout)
                        Dim LyoRec As BlockTableRecord = CType(LyoTrs.GetObject(LyoObj.BlockTableRecordId, OpenMode.ForRead), BlockTableRecord)
                        For Each NewId As ObjectId In LyoRec
                            ' forceOpenOnLockedLayer lets the open for write succeed on any layer;
                            ' the check below decides whether anything is changed.
                            Dim NewEnt As Entity = CType(LyoTrs.GetObject(NewId, OpenMode.ForWrite, False, True), Entity)
                            If TypeOf NewEnt Is Viewport Then
                                Dim NewVpt As Viewport = CType(NewEnt, Viewport)
                                ' A viewport on a layer that GenOther.LayerLockedX reports as
                                ' locked is left as it is and reported on the command line.
                                If Not GenOther.LayerLockedX(NewVpt.Layer) Then
                                    NewVpt.Locked = LokVal
                                Else
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Cannot change viewport, layer " & NewVpt.Layer & " is locked!", True)
                                End If
                            End If
                        Next
                    End If
                Next
                IsInit = False
                LyoTrs.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Makes each checked layout current and zooms it, then returns to the layout that was current
    ''' at the start. IsInit keeps the LayoutSwitched events from refilling the grid during the
    ''' loop.
    ''' </summary>
    Private Sub ZomProcess(ByVal ZomTyp As String)
        '******************************************************
        Using docLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
            Using LyoMgr As LayoutManager = LayoutManager.Current()
                Dim CurLyo As String = LyoMgr.CurrentLayout
                IsInit = True
                For I = 0 To PrcGrd.RowCount - 1
                    If PrcGrd(0, I).Value = True Then
                        OldNam = PrcGrd(2, I).Value
                        LyoMgr.CurrentLayout = OldNam
                        ' Letters other than A and E switch to each layout without zooming.
                        Select Case ZomTyp
                            Case "A" : SupExtEditor.ZoomAll(SupExtEditor.ActEdt)
                            Case "E" : SupExtEditor.ZoomExtents(SupExtEditor.ActEdt)
                        End Select
                    End If
                Next
                IsInit = False
                LyoMgr.CurrentLayout = CurLyo
            End Using
        End Using
    End Sub

End Class
