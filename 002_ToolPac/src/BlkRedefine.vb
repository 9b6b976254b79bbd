' A Windows form that builds a list of block names paired with drawing file paths, then loads each
' listed drawing's block into the active drawing database when Accept is pressed. All handlers
' work on PrcGrd, where column 0 holds the block name and column 1 holds the drawing path. Rows
' can be typed in, loaded from a comma-separated .red file, picked from the blocks already in the
' active database, or given a path through a file dialog. The grid can be saved back to .red or
' handed to the export helpers. A missing file or a failed load is reported to the editor and
' skipped, and the other rows are still processed.
Imports System.IO
Imports Teigha.DatabaseServices
Imports System.Windows.Forms
Public Class BlkRedefine
    '
    Private ObjKey As String = "BlkRedPro"
    '
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        '
        If Me.PrcGrd.RowCount > 0 Then
            '
            Using CurTrs As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                SupExtDatabase.BlockList(SupExtDatabase.ActDbs, False, False)
                ' The upper bound stops before the grid's last row, the empty new-row placeholder,
                ' whose cells hold Nothing. With only that row present,
                ' the loop runs zero times.
                For I = 0 To Me.PrcGrd.RowCount - 2
                    ' Convert.ToString turns a Nothing cell value into an empty string, so Trim
                    ' does not throw on a blank cell.
                    Dim BlkNme As String = Convert.ToString(Me.PrcGrd.Item(0, I).Value).Trim
                    Dim BlkDwg As String = Convert.ToString(Me.PrcGrd.Item(1, I).Value).Trim
                    ' A blank path becomes an empty string, which File.Exists rejects, so that row
                    ' is reported as missing and the loop goes on to the next row.
                    If File.Exists(BlkDwg) Then
                        ' A False result from BlockLoad only prints a message. The later rows
                        ' still run and the transaction is still committed, so any loads that
                        ' succeeded are kept.
                        If Not SupExtDatabase.BlockLoad(SupExtDatabase.ActDbs, BlkDwg, BlkNme) Then
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Processing [" & BlkNme & "] !!!", True)
                        End If
                    Else
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> File [" & BlkDwg & "] Doesn't Exist !!!", True)
                    End If
                Next
                ' Commit makes every load in this batch permanent together. Without it, leaving
                ' the Using block disposes the transaction uncommitted.
                CurTrs.Commit()
            End Using
            ' The form closes only after a run with at least one grid row. With zero rows, Accept
            ' does nothing and the form stays open.
            Me.Close()
        End If
    End Sub
    '
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        '
        Me.Close()
        '
    End Sub
    '
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
    End Sub
    '
    Private Sub PrcGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged
        ' Committing as soon as the cell turns dirty moves the typed or pasted text into the
        ' cell's Value at once, so Accept and Save read current values even while a cell is still
        ' being edited.
        If Me.PrcGrd.IsCurrentCellDirty Then
            Me.PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
    '
    Private Sub RowAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RowAdd.Click
        '
        SupExtDataGrid.RowAdd(Me.PrcGrd)
        ' Focus returns to the grid so the user can type into the new row straight away.
        Me.PrcGrd.Focus()
        '
    End Sub
    '
    Private Sub RowDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowDel.Click
        '
        SupExtDataGrid.RowDelete(Me.PrcGrd)
        '
    End Sub
    '
    Private Sub RowDnn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowDnn.Click
        '
        SupExtDataGrid.MoveRowsDown(Me.PrcGrd)
        '
    End Sub
    '
    Private Sub RowIns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowIns.Click
        '
        SupExtDataGrid.RowInsert(Me.PrcGrd)
        '
    End Sub
    '
    Private Sub RowUpp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowUpp.Click
        '
        SupExtDataGrid.MoveRowsUp(Me.PrcGrd)
        '
    End Sub
    '
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' ObjKey is the key passed to the help routine for this form.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    '

    Private Sub TbrBlk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBlk.Click
        '
        Dim BlkLst As Dictionary(Of String, String)
        ' The block list is read in its own short transaction, which is committed before the
        ' selection dialog opens, so no transaction is held while the user chooses.
        Using CurTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            BlkLst = SupExtDatabase.BlockDictionary(SupExtDatabase.ActDbs, False, False)
            CurTrs.Commit()
        End Using
        If BlkLst.Count > 0 Then
            Dim PckVal As String = GenSelectMod.SelectItem("Select Blocks", BlkLst, False)
            ' The picked text is used only when IsValid accepts it. Otherwise the grid and the
            ' clipboard are left unchanged.
            If SupExtStrings.IsValid(PckVal) Then
                ' The choice reaches the grid through the system clipboard, where it replaces
                ' whatever the clipboard held, and the grid's Paste routine then reads it from
                ' there.
                Clipboard.SetText(PckVal)
                SupExtDataGrid.Paste(Me.PrcGrd)
                ' Marking the cell dirty fires the dirty-state handler above, which commits the
                ' pasted value.
                Me.PrcGrd.NotifyCurrentCellDirty(True)
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Blocks Defined !!!", True)
        End If
        '
    End Sub
    '
    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        '
        Clipboard.SetDataObject(Me.PrcGrd.GetClipboardContent)
        '
    End Sub
    '
    Private Sub TbrCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCut.Click
        '
        SupExtDataGrid.Cut(Me.PrcGrd)
        '
    End Sub
    '
    Private Sub TbrDwg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrDwg.Click
        '
        Using OpnDlg As New OpenFileDialog()
            OpnDlg.Filter = "CAD Drawing Files (*.dwg)|*.dwg"
            OpnDlg.Title = "Select Drawing File"
            If OpnDlg.ShowDialog() = DialogResult.OK Then
                ' The chosen path always goes into column 1 of the current row, whichever column
                ' is selected.
                Me.PrcGrd.Item(1, PrcGrd.CurrentCell.RowIndex).Value = OpnDlg.FileName
                ' As in the block picker, this lets the dirty-state handler commit the new value.
                Me.PrcGrd.NotifyCurrentCellDirty(True)
            End If
        End Using
        '
    End Sub
    '
    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(Me.PrcGrd, False)
    End Sub
    '
    Private Sub TbrLod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrLod.Click
        '
        Dim OpnDlg As New OpenFileDialog()
        With OpnDlg
            .Filter = "Block Redefine File (*.red)|*.red"
            .Title = "Select File to Open"
            If .ShowDialog() = DialogResult.OK Then
                ' Loading replaces the grid's rows instead of appending to them.
                Me.PrcGrd.Rows.Clear()
                ' Encoding.Default matches the encoding used when saving, so names written by this
                ' form read back with the same characters.
                Using Fle As New StreamReader(.FileName, System.Text.Encoding.Default)
                    While Fle.Peek >= 0
                        Dim Lne As String = Fle.ReadLine
                        ' Each line is a block name, a comma, then the drawing path. Text after a
                        ' second comma is dropped, and a line with no comma has no second item and
                        ' is skipped.
                        Dim Prm As New List(Of String)(Lne.Split(","c))
                        ' Values are stored untrimmed, because Accept trims them later. For
                        ' example, the line "DOOR, door.dwg" gives a path cell of " door.dwg",
                        ' which becomes "door.dwg" at Accept.
                        If Prm.Count > 1 Then Me.PrcGrd.Rows.Add(Prm(0), Prm(1))
                    End While
                    Fle.Close()
                End Using
            End If
        End With
        ' Focus moves to Accept even when the dialog was cancelled.
        Me.Accept.Focus()
        '
    End Sub
    '
    Private Sub TbrNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrNew.Click
        '
        Me.PrcGrd.Rows.Clear()
        '
    End Sub
    '
    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        '
        SupExtDataGrid.SendToBrowser(Me.PrcGrd)
        '
    End Sub
    '
    Private Sub TbrPst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPst.Click
        '
        SupExtDataGrid.Paste(Me.PrcGrd)
        '
    End Sub
    '
    Private Sub TbrSav_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        '
        Using SavDlg As New SaveFileDialog()
            SavDlg.Filter = "Block Redefine File (*.red)|*.red"
            SavDlg.Title = "Specify File to Save"
            If SavDlg.ShowDialog() = DialogResult.OK Then
                ' False overwrites an existing file instead of appending to it.
                Using Fle As New StreamWriter(SavDlg.FileName, False, System.Text.Encoding.Default)
                    ' This range stops before the new-row placeholder, so no line holding only a
                    ' comma is written for it.
                    For I = 0 To Me.PrcGrd.RowCount - 2
                        ' Each row is written as name, comma, path, which is the format the load
                        ' handler parses. A name that contains a comma, such as "A,B" with path
                        ' "p.dwg", is written as "A,B,p.dwg" and reloads as name "A" and path "B".
                        Fle.WriteLine(Me.PrcGrd.Item(0, I).Value & "," & Me.PrcGrd.Item(1, I).Value)
                    Next
                    Fle.Close()
                End Using
            End If
        End Using
        '
    End Sub
    '
    Private Sub TbrSrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSrt.Click
        '
        SupExtDataGrid.Sort(Me.PrcGrd, 0, "A")
        '
    End Sub
    '
    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(Me.PrcGrd)
    End Sub
    '
    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(Me.PrcGrd, False)
    End Sub
    '
End Class
