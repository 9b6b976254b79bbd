' Lets the user select block inserts in the drawing and edit their attribute values in a grid,
' with one row per insert and one column per attribute tag of the chosen block. SelPik_Click fills
' OidCol and the block-name list, and choosing a name or a sort mode rebuilds the grid. Each row's
' Tag holds the insert's ObjectId, which links the grid back to the drawing. Edited cells are
' coloured red, and Accept_Click writes back the rows that RowHasRed reports, all within one
' transaction. The sort choice is saved to the registry under ObjKey when the form closes and read
' back when it loads.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Imports Teigha.Geometry
Imports Teigha.DatabaseServices

Imports ToolPac.SupExtDatabase
Imports ToolPac.SupExtEditor
Imports ToolPac.SupExtDataGrid
Imports ToolPac.SupExtStrings
Imports ToolPac.SupExtRegistry
Imports ToolPac.SupExtBlockRec
Imports ToolPac.SupGenSystem
Imports ToolPac.SupExtBlockRef

Public Class AttGridEdit

    '''<summary>List of Block Insert in Drawing</summary>
    Private OidCol As List(Of ObjectId) = New List(Of ObjectId)
    ''' <summary>
    ''' Serves as both the registry key for saved settings and the help topic key.
    ''' </summary>
    Private ObjKey As String = "BlkAttGrd"

    Public Sub New()
        InitializeComponent()
    End Sub

    '''<summary>Update Attribute in Grid- Start Transaction</summary>
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
        ' All attribute writes share this transaction, so they are committed together; leaving the
        ' Using block without Commit would discard them.
        Using ATrx As Transaction = ActDbs.TransactionManager.StartTransaction
            For R As Integer = 0 To PrcGrd.Rows.Count - 1
                If RowHasRed(PrcGrd, R) Then
                    Dim TgtOid As ObjectId = PrcGrd.Rows(R).Tag
                    Dim AttNam As String
                    Dim AttLst As Dictionary(Of String, String) = New Dictionary(Of String, String)
                    Dim TgtBrf As BlockReference = TgtOid.GetObject(OpenMode.ForRead)
                    For C As Integer = 0 To PrcGrd.ColumnCount - 1
                        ' Grid column names are "_" plus the tag, so Substring(1) recovers the
                        ' tag; if two columns give the same tag, the first value is kept.
                        AttNam = PrcGrd.Columns(C).Name.Substring(1)
                        If Not AttLst.ContainsKey(AttNam) Then
                            AttLst.Add(AttNam, System.Convert.ToString(PrcGrd.Item(C, R).Value))
                        End If
                    Next
                    SetAttributes(TgtBrf, AttLst)
                End If
            Next
            '--- Commit Attribute Update
            ATrx.Commit()
        End Using
        '--- Done
        Me.Close()
    End Sub

    '''<summary>Build Grid List of Attributes</summary>
    Private Sub BlkNam_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles BlkNam.SelectedIndexChanged
        ' Setting DefSrt in MainForm_Load reaches this method through DefSrt_Click before any
        ' selection has been made, and this guard stops it there.
        If OidCol.Count <= 0 Then
            Exit Sub
        End If
        Me.PrcGrd.SuspendLayout()
        Me.PrcGrd.Rows.Clear()
        ' Columns are cleared as well as rows because another block name can have a different set
        ' of tags.
        Me.PrcGrd.Columns.Clear()
        Dim ShwCnt As Integer = 0
        Using ATrx As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim BtrObj As BlockTableRecord = BlockRecByName(ActDbs, BlkNam.Text, OpenMode.ForRead)
            ' Columns come from the block definition's tags, so the grid shows no attribute that
            ' the definition lacks.
            Dim AttLst As List(Of String) = TagList(BtrObj)
            '--- Build Grid List of Block Attributes
            For Each ADef As String In AttLst
                Me.PrcGrd.Columns.Add("_" & ADef, ADef)
            Next
            For Each AOid As ObjectId In OidCol
                Dim TgtBrf As BlockReference = AOid.GetObject(OpenMode.ForRead)
                ' Names are compared case-insensitively; skipped inserts still count toward
                ' OidCol.Count in the status text.
                If Not TgtBrf.Name.ToUpper = BlkNam.Text.ToUpper Then Continue For
                Dim AList As Dictionary(Of String, String) = GetAttributes(TgtBrf)
                Dim NewRow As Integer = Me.PrcGrd.Rows.Add()
                '--- Add row
                Dim NewHed As String = ""
                ' The sort key is 9999999.99 minus the coordinate, at fixed width, so higher
                ' coordinates give lower text: Y=100 gives "9999899.99" and Y=50 gives
                ' "9999949.99", which puts Y=100 first in an ascending text order. Index 0 leaves
                ' the header empty.
                Select Case DefSrt.SelectedIndex
                    Case 1
                        NewHed = Format$((9999999.99 - TgtBrf.Position.Y), "0000000.00")
                    Case 2
                        NewHed = Format$((9999999.99 - TgtBrf.Position.X), "0000000.00")
                End Select
                Me.PrcGrd.Rows.Item(NewRow).HeaderCell.Value = NewHed
                Me.PrcGrd.Rows.Item(NewRow).Tag = AOid
                For Each TmpStr As String In AttLst
                    ' Tags missing on this insert get "" so that every cell in the row holds a
                    ' value.
                    If AList.ContainsKey(TmpStr) Then
                        Me.PrcGrd.Item("_" & TmpStr, PrcGrd.RowCount - 1).Value = AList(TmpStr)
                    Else
                        Me.PrcGrd.Item("_" & TmpStr, PrcGrd.RowCount - 1).Value = ""
                    End If
                Next
                ShwCnt += 1
            Next
            '--- Commit Transaction
            ATrx.Commit()
        End Using
        '--- Sort Data
        If DefSrt.SelectedIndex > 0 Then Me.PrcGrd.Sort(New RowHeaderComparer)
        '--- Show Count
        Me.StaLab.Text = "Showing (" & ShwCnt & ") of (" & OidCol.Count & ") Inserts"
        ' Places the current cell at the top-left of the grid after the rebuild.
        Me.PrcGrd.CurrentCell = Me.PrcGrd.Item(0, 0)
        '--- Done
        Me.PrcGrd.ResumeLayout()
        DoEvents()
    End Sub

    '''<summary>Close Form Without Ticking AcceptChanges</summary>
    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        ' Closes without writing anything, so edits held only in the grid are lost.
        Me.Close()
    End Sub

    '''<summary>Clipboard Copy Command</summary>
    Private Sub ClpCpy_Click(sender As System.Object, e As System.EventArgs) Handles ClpCpy.Click, MnuCpy.Click
        SupExtDataGrid.Copy(Me.PrcGrd)
        ' The count is the number of cells still selected after the helper has run.
        Me.StaLab.Text = "Total of (" & PrcGrd.SelectedCells.Count & ") Cells Copied"
    End Sub

    '''<summary>Clipboard Cut Command</summary>
    Private Sub ClpCut_Click(sender As System.Object, e As System.EventArgs) Handles ClpCut.Click
        SupExtDataGrid.Cut(Me.PrcGrd)
        Me.StaLab.Text = "Total of (" & PrcGrd.SelectedCells.Count & ") Cells Cut"
    End Sub

    '''<summary>Clipboard Paste Command</summary>
    Private Sub ClpPst_Click(sender As System.Object, e As System.EventArgs) Handles ClpPst.Click, MnuPst.Click
        ' Paste returns the number of cells it filled, which is then shown in the status bar.
        Dim TotCel As Integer = SupExtDataGrid.Paste(Me.PrcGrd)
        Me.StaLab.Text = "Total of (" & TotCel & ") Cells Pasted"
    End Sub

    Private Sub DefSrt_Click(sender As System.Object, e As System.EventArgs) Handles DefSrt.SelectedIndexChanged
        ' Changing the sort mode rebuilds the grid from the drawing, which discards any unaccepted
        ' edits and their red marks.
        BlkNam_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    '''<summary>Save Registration Data</summary>
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Stores the sort index that MainForm_Load reads back next time, with 0 as the default.
        RegPutValue("ToolPac", ObjKey, "DefSrt", DefSrt.SelectedIndex)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Works because KeyPreview, set in MainForm_Load, routes keys to the form before they
        ' reach its controls.
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then Me.Close()
    End Sub

    '''<summary>Get Registration Settings</summary>
    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Accept stays disabled until a selection has produced at least one block name.
        DefSrt.SelectedIndex = RegGetValue("ToolPac", ObjKey, "DefSrt", 0)
        '--- Initialize Default Values 
        Accept.Enabled = False
        '--- Enable Recording KeyDown Keys
        Me.KeyPreview = True
    End Sub

    Private Sub MnuAll_Click(sender As System.Object, e As System.EventArgs) Handles MnuAll.Click
        Me.PrcGrd.SelectAll()
    End Sub

    '''<summary>Turn Cell Edit Back RED</summary>
    Private Sub PrcGrd_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit
        ' The red fore colour is the edit marker that Accept_Click checks; it is set even when the
        ' value did not change.
        Me.PrcGrd.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = Drawing.Color.Red
        Me.StaLab.Text = "Cell R:" & CStr(e.RowIndex) & " C:" & CStr(e.ColumnIndex) & " Marked as Edited!"
    End Sub

    '''<summary>Perform Update with Single Click</summary>
    Private Sub PrcGrd_CurrentCellDirtyStateChanged(sender As Object, e As System.EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged
        If PrcGrd.IsCurrentCellDirty Then
            ' Commits the value while the cell is still dirty, so a change takes effect with a
            ' single click and no need to leave the cell.
            PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    '''<summary>Create List of Blocks with Attributes</summary>
    Private Sub SelPik_Click(sender As System.Object, e As System.EventArgs) Handles SelPik.Click
        '--- Hide Form
        SupExtEditor.FormHide(ActEdt, Me, False)
        '--- Initialize Block & Attribute Selection Filter
        Dim ValBuf As List(Of TypedValue) = New List(Of TypedValue)
        ' The filter admits only INSERT entities, which is why each selected id can be opened as a
        ' BlockReference.
        ValBuf.Add(New TypedValue(DxfCode.Start, "INSERT"))
        '--- Use Filter to Select Blocks
        EchoString(ActEdt, "DS> Select Blocks w/Attributes ...", True)
        Dim SelFlt As SelectionFilter = New SelectionFilter(ValBuf.ToArray)
        Dim EdtRes As PromptSelectionResult = ActEdt.GetSelection(SelFlt)
        If EdtRes.Status = PromptStatus.OK Then
            '--- Create Block List
            Dim BlkLst As List(Of String) = New List(Of String)
            '--- Build DropDown List
            Using ATrx As Transaction = ActDbs.TransactionManager.StartTransaction
                ' OidCol is reset only after a successful selection, so a cancelled pick keeps the
                ' previous inserts and grid.
                OidCol.Clear()
                For Each TgtId As ObjectId In EdtRes.Value.GetObjectIds
                    Dim TgtBrf As BlockReference = TgtId.GetObject(OpenMode.ForRead)
                    ' Inserts without attributes go into neither the name list nor OidCol.
                    If TgtBrf.AttributeCollection.Count <= 0 Then Continue For
                    SupExtStrings.CheckAdd(BlkLst, TgtBrf.Name)
                    OidCol.Add(TgtId)
                Next
                ATrx.Commit()
            End Using
            '--- Add to Combobox
            If BlkLst.Count > 0 Then
                Me.BlkNam.Items.Clear()
                Me.BlkNam.Items.AddRange(BlkLst.ToArray)
                ' Clearing the items resets the index, so setting it to 0 always raises
                ' SelectedIndexChanged and builds the grid.
                BlkNam.SelectedIndex = 0
                Accept.Enabled = True
            End If
        Else
            EchoString(ActEdt, "DS> No Blocks w/Attributes Selected!", True)
        End If
        '--- Show Form
        SupExtEditor.FormShow(ActEdt, Me, False)
    End Sub

    '''<summary>Load Help Hyperlink for Programmer</summary>
    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(ActEdt, Me.ObjKey)
    End Sub

    '''<summary>Sort Data in Grid</summary>
    Private Sub SrtAsc_Click(sender As System.Object, e As System.EventArgs) Handles SrtAsc.Click
        ' With sort mode 0 every header is empty, so this sort has no key to work with.
        Me.PrcGrd.Sort(New RowHeaderComparer)
    End Sub

    '''<summary>Copy to Excel</summary>
    Private Sub TbrExl_Click(sender As System.Object, e As System.EventArgs) Handles TbrExl.Click
        ' Sends the grid contents to Excel through the shared grid helper.
        SupExtDataGrid.SendToExcel(Me.PrcGrd, False)
    End Sub

    '''<summary>Print Data-Sheet</summary>
    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        ' The print view is produced by sending the grid to the browser.
        SupExtDataGrid.SendToBrowser(Me.PrcGrd)
    End Sub

    '''<summary>Copy to Word</summary>
    Private Sub TbrWrd_Click(sender As System.Object, e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(Me.PrcGrd, False)
    End Sub

End Class
