' Lets the user pick attributed block inserts in the drawing, then view and edit their attribute
' values in a grid, one block name at a time, and write the edited rows back. SelPik appends the
' picked insert ids to OidCol and fills the block-name list. Choosing a name (or a sort mode)
' rebuilds the grid: one column per attribute tag, one row per matching insert, with the ObjectId
' kept in the row Tag. Editing a cell turns it red, and Accept writes back only rows that contain
' red cells. Accept stays disabled until a pick has found attributed blocks.
Imports Teigha
Imports Teigha.Runtime
Imports IntelliCAD
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices

Public Class AttGridEdit
    ''' <summary>
    ''' Insert ids gathered by every pick. The grid only shows the entries whose block name matches
    ''' BlkNam.
    ''' </summary>
    Private OidCol As List(Of ObjectId) = New List(Of ObjectId)
    ''' <summary>
    ''' Key used both for the registry section that holds settings and for the help topic.
    ''' </summary>
    Private ObjKey As String = "BlkAttGrd"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        'Test for valid entry
        Dim Oid As ObjectId
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Rows are chosen by the red marking that PrcGrd_CellEndEdit applies. Every column of
            ' a chosen row is written, not only the edited cells.
            For Row As Integer = 0 To PrcGrd.Rows.Count - 1
                If RowHasRed(PrcGrd, Row) Then
                    Oid = CType(PrcGrd.Rows(Row).Tag, ObjectId)
                    Dim AttDic As New Dictionary(Of String, String)
                    Dim Blk As BlockReference = CType(Oid.GetObject(OpenMode.ForRead), BlockReference)
                    For Col As Integer = 0 To PrcGrd.ColumnCount - 1
                        ' Columns are named "_" plus the tag, so dropping the first character
                        ' gives back the tag. For example, "_PART" becomes "PART".
                        Dim HedNam As String = PrcGrd.Columns(Col).Name.Substring(1)
                        ' If a tag appears twice, the value from its first column is the one kept.
                        If Not AttDic.ContainsKey(HedNam) Then
                            AttDic.Add(HedNam, Convert.ToString(PrcGrd(Col, Row).Value))
                        End If
                    Next Col
                    SetAttributes(Blk, AttDic)
                End If
            Next Row
            Trans.Commit()
        End Using
        Me.Close()
    End Sub

    Private Sub BlkNam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BlkNam.SelectedIndexChanged

        ' Check if there are any Blocks
        If OidCol.Count > 0 Then

            'Set processing
            PrcGrd.SuspendLayout()

            ' Clear the Grid
            PrcGrd.Rows.Clear()
            PrcGrd.Columns.Clear()
            ' Add new Block Att as Columns

            ' Loop thru Blocks & Load Att Values
            Dim Count As Integer = 0
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                ' The columns come from the block definition's tag list rather than from each
                ' insert. Inserts that lack a tag get an empty cell.
                Dim TagList As List(Of String) = SupExtBlockRec.TagList(BlockRecByName(ActDbs, BlkNam.Text, OpenMode.ForRead))
                For Each Str As String In TagList
                    PrcGrd.Columns.Add("_" & Str, Str)
                Next
                ' Add contents to columns
                Dim OidRow As Integer = 0
                For Each Oid As ObjectId In OidCol
                    Dim Blk As BlockReference = CType(Oid.GetObject(OpenMode.ForRead), BlockReference)
                    ' The name match ignores case.
                    If Blk.Name.ToUpper = BlkNam.Text.ToUpper Then
                        Dim AttDic As Dictionary(Of String, String) = GetAttributes(Blk)
                        ' Add Col to sort up or down
                        Dim Row As Integer = PrcGrd.Rows.Add
                        Dim Srt As String = ""
                        ' The sort key is stored in the row header. Index 0 leaves it empty, and
                        ' no sort runs.
                        Select Case DefSrt.SelectedIndex
                            Case 1
                                ' The value is subtracted from 9999999.99 and padded to a fixed
                                ' width, so text order follows number order reversed. For example,
                                ' Y=100 gives "9999899.99" and Y=200 gives "9999799.99", so the
                                ' higher insert gets the smaller key.
                                Srt = Format(9999999.99 - Blk.Position.Y, "0000000.00")
                            Case 2
                                Srt = Format(9999999.99 - Blk.Position.X, "0000000.00")
                        End Select
                        PrcGrd.Rows(Row).HeaderCell.Value = Srt
                        PrcGrd.Rows(Row).Tag = Oid
                        For Each Str As String In TagList
                            If AttDic.ContainsKey(Str) Then
                                PrcGrd("_" & Str, PrcGrd.RowCount - 1).Value = AttDic(Str)
                            Else
                                PrcGrd("_" & Str, PrcGrd.RowCount - 1).Value = ""
                            End If
                        Next
                        Count += 1
                    End If
                    OidRow += 1
                Next Oid
                Trans.Commit()
            End Using

            ' Now sort this puppy
            If DefSrt.SelectedIndex > 0 Then
                ' RowHeaderComparer orders rows by the header keys set above.
                PrcGrd.Sort(New RowHeaderComparer)
            End If
            ' Update Labels
            StaLab.Text = "Showing (" & Count & ") of (" & OidCol.Count & ") Inserts"
            ' Set the current cell
            PrcGrd.CurrentCell = PrcGrd(0, 0)

            ' SetProcssing
            PrcGrd.ResumeLayout()
            DoEvents()

        End If

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ClpCpy_Click(sender As Object, e As EventArgs) Handles ClpCpy.Click, MnuCpy.Click
        Copy(PrcGrd)
        ' The count shown is the current selection size.
        StaLab.Text = "Total of (" & PrcGrd.SelectedCells.Count & ") Cells Copied"
    End Sub

    Private Sub ClpCut_Click(sender As Object, e As EventArgs) Handles ClpCut.Click
        Cut(PrcGrd)
        StaLab.Text = "Total of (" & PrcGrd.SelectedCells.Count & ") Cells Cut"
    End Sub

    Private Sub ClpPst_Click(sender As Object, e As EventArgs) Handles ClpPst.Click, MnuPst.Click
        ' Paste returns the number of cells it filled, and that number is shown in the status
        ' label.
        Dim Tot As Integer = Paste(PrcGrd)
        StaLab.Text = "Total of (" & Tot & ") Cells Pasted"
    End Sub

    ''' <summary>
    ''' A change of sort mode rebuilds the whole grid, which recomputes the header keys. When
    ''' MainForm_Load sets the index, this runs with OidCol still empty and does nothing.
    ''' </summary>
    Private Sub DefSrt_Click(sender As Object, e As EventArgs) Handles DefSrt.SelectedIndexChanged
        ' Load it up
        BlkNam_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Save Setting
        RegPutValue("ToolPac", ObjKey, "DefSrt", DefSrt.SelectedIndex)
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Set keys
        DefSrt.SelectedIndex = CInt(RegGetValue("ToolPac", ObjKey, "DefSrt", 0))
        Accept.Enabled = False
        ' Does the form need this
        Me.KeyPreview = True
    End Sub

    Private Sub MnuAll_Click(sender As Object, e As EventArgs) Handles MnuAll.Click
        PrcGrd.SelectAll()
    End Sub

    Private Sub PrcGrd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit
        ' Aw shit, we got changes so turn the press on
        PrcGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
        StaLab.Text = "Cell R:" & e.RowIndex & " C:" & e.ColumnIndex & " Marked as Edited!"
    End Sub

    Private Sub PrcGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged
        ' To eliminate ComboX issue with one click
        If PrcGrd.IsCurrentCellDirty Then
            ' The edit is committed as soon as the cell is dirty, so a combo-box choice takes
            ' effect on the first click instead of waiting for focus to leave the cell.
            PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub SelPik_Click(sender As Object, e As EventArgs) Handles SelPik.Click

        ' Hide the form
        FormHide(ActEdt, Me, False)

        'Pick stuff
        Dim AtbCol As New List(Of TypedValue)
        ' DXF start code "INSERT" limits the selection to block references.
        AtbCol.Add(New TypedValue(DxfCode.Start, "INSERT"))
        'Ask User to pick an Object...
        EchoString(ActEdt, "DS> Select Blocks w/Attributes ...", True)
        Dim fil As New IntelliCAD.EditorInput.SelectionFilter(AtbCol.ToArray)
        Dim res As PromptSelectionResult = ActEdt.GetSelection(fil)
        'test status of selection process
        If res.Status = PromptStatus.OK Then
            Dim BlkNamCol As New List(Of String)
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each Oid As ObjectId In res.Value.GetObjectIds
                    Dim Blk As BlockReference = CType(Oid.GetObject(OpenMode.ForRead), BlockReference)
                    ' Inserts without attributes are dropped, so neither their names nor their ids
                    ' are kept.
                    If Blk.AttributeCollection.Count > 0 Then
                        CheckAdd(BlkNamCol, Blk.Name)
                        OidCol.Add(Oid)
                    End If
                Next Oid
                Trans.Commit()
            End Using
            ' Load up blocks
            If BlkNamCol.Count > 0 Then
                ' Add it to the form
                BlkNam.Items.Clear()
                BlkNam.Items.AddRange(BlkNamCol.ToArray)
                ' Setting index 0 after clearing the list fires BlkNam_SelectedIndexChanged, which
                ' builds the grid for the first name.
                BlkNam.SelectedIndex = 0
                Accept.Enabled = True
            End If
        Else
            EchoString(ActEdt, "DS> No Blocks w/Attributes Selected!", True)
        End If

        ' SHow the form
        FormShow(ActEdt, Me, False)

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub SrtAsc_Click(sender As Object, e As EventArgs) Handles SrtAsc.Click
        ' This re-sorts by the existing header keys without reloading the grid.
        PrcGrd.Sort(New RowHeaderComparer)
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SendToExcel(PrcGrd, False)
    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        SendToBrowser(PrcGrd)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SendToWord(PrcGrd, False)
    End Sub

End Class
