' A form for reloading block definitions into the active drawing database from external drawing
' files, driven by a two-column grid of block name and drawing path. Rows are filled by typing,
' picking block names already in the drawing, browsing for drawing files, or opening a saved .red
' list, and can be saved back to that comma-separated format. Accept walks the grid inside one
' transaction on ActDbs, calls BlockLoad for each row and writes any failure to ActEdt. The
' remaining toolbar buttons edit, sort or export the grid through the shared grid helpers.
Imports System.IO
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Class BlkRedefine

    ''' <summary>
    ''' Key passed to ShowHelp to select this command's help entry.
    ''' </summary>
    Private ObjKey As String = "BlkRedPro"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' An empty grid leaves the form open and starts no transaction.
        If PrcGrd.RowCount > 0 Then
            Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction()
                Dim BlkNme As String
                Dim DwgPath As String
                Dim BlkList As List(Of String) = BlockList(ActDbs, False, False)
                ' The loop stops one short of RowCount, so the last grid row is never processed;
                ' with three rows only rows 0 and 1 are loaded.
                For Mbr = 0 To PrcGrd.RowCount - 2
                    ' Convert.ToString turns an empty cell's Nothing into an empty string, so Trim
                    ' never sees a null value.
                    BlkNme = System.Convert.ToString(PrcGrd.Item(0, Mbr).Value).Trim
                    DwgPath = System.Convert.ToString(PrcGrd.Item(1, Mbr).Value).Trim
                    ' A missing drawing is reported and the loop goes on, so one bad path does not
                    ' stop the other rows.
                    If IO.File.Exists(DwgPath) Then
                        If Not BlockLoad(ActDbs, DwgPath, BlkNme) Then
                            EchoString(ActEdt, "DS> Error Processing [" & BlkNme & "] !!!", True)
                        End If
                    Else
                        EchoString(ActEdt, "DS> File [" & DwgPath & "] Doesn't Exist !!!", True)
                    End If
                Next
                ' All rows share this single commit, after which the form closes even when some
                ' rows failed.
                Tx.Commit()
            End Using
            Me.Close()
        End If

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Commits each edit as soon as the cell turns dirty, so Accept and Save read the current text
    ''' without the user first leaving the cell.
    ''' </summary>
    Private Sub PrcGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged

        If PrcGrd.IsCurrentCellDirty Then
            PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If

    End Sub
    Private Sub RowAdd_Click(sender As Object, e As EventArgs) Handles RowAdd.Click

        Call SupExtDataGrid.RowAdd(PrcGrd)
        PrcGrd.Focus()

    End Sub

    Private Sub RowDel_Click(sender As Object, e As EventArgs) Handles RowDel.Click

        Call RowDelete(PrcGrd)

    End Sub
    Private Sub RowDnn_Click(sender As Object, e As EventArgs) Handles RowDnn.Click

        Call MoveRowsDown(PrcGrd)

    End Sub
    Private Sub RowIns_Click(sender As Object, e As EventArgs) Handles RowIns.Click

        Call RowInsert(PrcGrd)

    End Sub
    Private Sub RowUpp_Click(sender As Object, e As EventArgs) Handles RowUpp.Click

        Call MoveRowsUp(PrcGrd)

    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    ''' <summary>
    ''' Block names are read inside a short transaction that is committed before the selection
    ''' dialog opens.
    ''' </summary>
    Private Sub TbrBlk_Click(sender As Object, e As EventArgs) Handles TbrBlk.Click

        Dim BlkDic As Dictionary(Of String, String)
        Dim BlkNme As String
        Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction()
            BlkDic = BlockDictionary(ActDbs, False, False)
            Tx.Commit()
        End Using
        If BlkDic.Count > 0 Then
            BlkNme = GenSelectMod.SelectItem("Select Blocks", BlkDic, False)
            If SupExtStrings.IsValid(BlkNme) Then
                ' The chosen name goes through the clipboard so the shared Paste helper can write
                ' it into the current cell, replacing whatever the clipboard held.
                Clipboard.SetText(BlkNme)
                Call Paste(PrcGrd)
                ' Raising the dirty state runs the handler above, which commits the pasted value.
                PrcGrd.NotifyCurrentCellDirty(True)
            End If
        Else
            EchoString(ActEdt, "DS> No Blocks Defined !!!", True)
        End If

    End Sub
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click

        Clipboard.SetDataObject(PrcGrd.GetClipboardContent)

    End Sub

    Private Sub TbrCut_Click(sender As Object, e As EventArgs) Handles TbrCut.Click

        Call Cut(PrcGrd)

    End Sub

    Private Sub TbrDwg_Click(sender As Object, e As EventArgs) Handles TbrDwg.Click
        Using DwgFil = New OpenFileDialog
            DwgFil.Filter = "CAD Drawing Files (*.dwg)|*.dwg"
            DwgFil.Title = "Select Drawing File"
            ' Without a current cell the chosen file is ignored; otherwise it fills column 1 of
            ' the current row, whatever column is selected.
            If DwgFil.ShowDialog = DialogResult.OK AndAlso PrcGrd.CurrentCell IsNot Nothing Then
                PrcGrd.Item(1, PrcGrd.CurrentCell.RowIndex).Value = DwgFil.FileName
                PrcGrd.NotifyCurrentCellDirty(True)
            End If
        End Using
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click

        Call SupExtDataGrid.SendToExcel(PrcGrd, False)

    End Sub
    Private Sub TbrLod_Click(sender As Object, e As EventArgs) Handles TbrLod.Click

        Dim FilPth As New OpenFileDialog
        FilPth.Filter = "Block Redefine File (*.red)|*.red"
        FilPth.Title = "Select File to Open"
        If FilPth.ShowDialog() = DialogResult.OK Then
            ' The loaded file replaces the grid's contents rather than adding to them.
            PrcGrd.Rows.Clear()
            Using CadFil As New StreamReader(FilPth.FileName, System.Text.Encoding.Default)
                Do While CadFil.Peek >= 0
                    Dim CadRcd As String = CadFil.ReadLine()
                    ' Each line is "block,drawing" in the system default encoding, as written by
                    ' Save; the first comma ends the block name and the rest is the drawing path.
                    Dim LinArr As New List(Of String)(CadRcd.Split(New Char() {","c}, 2))
                    ' A blank line or one with no comma holds no entry and is skipped.
                    If LinArr.Count > 1 Then PrcGrd.Rows.Add(LinArr(0), LinArr(1))
                Loop
                CadFil.Close()
            End Using
        End If
        ' Focus moves to Accept even when the dialog was cancelled.
        Accept.Focus()

    End Sub

    Private Sub TbrNew_Click(sender As Object, e As EventArgs) Handles TbrNew.Click

        PrcGrd.Rows.Clear()

    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click

        Call SupExtDataGrid.SendToBrowser(PrcGrd)

    End Sub

    Private Sub TbrPst_Click(sender As Object, e As EventArgs) Handles TbrPst.Click

        Call Paste(PrcGrd)

    End Sub

    Private Sub TbrSav_Click_1(sender As Object, e As EventArgs) Handles TbrSav.Click

        Using FilPth As New SaveFileDialog
            FilPth.Filter = "Block Redefine File (*.red)|*.red"
            FilPth.Title = "Specify File to Save"
            If FilPth.ShowDialog() = DialogResult.OK Then
                ' The append flag is False, so an existing file is overwritten.
                Using CadFil As New StreamWriter(FilPth.FileName, False, System.Text.Encoding.Default)
                    For Mbr = 0 To PrcGrd.RowCount - 1
                        ' Writes one "block,drawing" line per grid row except the blank new-entry
                        ' row, in the format Open reads back.
                        If Not PrcGrd.Rows(Mbr).IsNewRow Then
                            ' Open splits each line at its first comma, so a block name must
                            ' contain no comma to read back unchanged.
                            CadFil.WriteLine(PrcGrd.Item(0, Mbr).Value & "," & PrcGrd.Item(1, Mbr).Value)
                        End If
                    Next
                    CadFil.Close()
                End Using
            End If
        End Using

    End Sub

    Private Sub TbrSrt_Click(sender As Object, e As EventArgs) Handles TbrSrt.Click

        ' Sorts the rows on column 0, the block-name column.
        Call Sort(PrcGrd, 0, "A")

    End Sub
    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click

        Call SendToTable(PrcGrd)

    End Sub
    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click

        Call SupExtDataGrid.SendToWord(PrcGrd, False)

    End Sub

End Class
