''' <summary>
''' Edits table content in a DataGridView and exchanges it with drawing tables in BricsCAD. Most
''' toolbar handlers pass the grid to SupExtDataGrid. The alignment buttons act on the column that
''' holds the current cell. Loading the form fills the style list and runs the same reset as the New
''' button, which gives a blank three-by-three grid set to the current table style. Making a table
''' copies the title into the grid's Tag and makes the chosen style current before the grid is sent
''' out, while picking a table hides the form, fills the grid from the selected drawing table and
''' shows the form again.
''' </summary>
Public Class TblCreateNew
    ''' <summary>
    ''' Help key passed to SupExtEditor.ShowHelp together with the active editor.
    ''' </summary>
    Private ObjKey As String = "TblMakNew"
    Private Sub AliCen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliCen.Click
        ' Alignment is set on the column's default style, so every cell in the current cell's
        ' column changes, not just that cell.
        PrcGrd.Columns(PrcGrd.CurrentCell.ColumnIndex).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
    End Sub
    Private Sub AliLft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliLft.Click
        PrcGrd.Columns(PrcGrd.CurrentCell.ColumnIndex).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
    End Sub
    Private Sub AliRgt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliRgt.Click
        PrcGrd.Columns(PrcGrd.CurrentCell.ColumnIndex).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
    End Sub
    Private Sub ColAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColAdd.Click
        SupExtDataGrid.ColumnAdd(PrcGrd)
    End Sub
    Private Sub ColDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColDel.Click
        SupExtDataGrid.ColumnDelete(PrcGrd)
    End Sub
    Private Sub ColIns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColIns.Click
        SupExtDataGrid.ColumnInsert(PrcGrd)
    End Sub
    Private Sub ClpCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpCpy.Click
        SupExtDataGrid.Copy(PrcGrd)
    End Sub
    Private Sub ClpCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpCut.Click
        SupExtDataGrid.Cut(PrcGrd)
    End Sub
    Private Sub ClpPst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpPst.Click
        SupExtDataGrid.Paste(PrcGrd)
    End Sub
    Private Sub FilLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilLod.Click
        SupExtDataGrid.FileLoad(PrcGrd, "Comma Separated Ascii (*.csv)", "")
    End Sub
    Private Sub FilSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSav.Click
        SupExtDataGrid.SendToFile(PrcGrd)
    End Sub
    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub
    Private Sub PrcGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged
        ' Commits the pending value as soon as the cell turns dirty, so the new value reaches the
        ' grid without the user leaving the cell.
        If PrcGrd.IsCurrentCellDirty = True Then PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub
    Private Sub RowAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowAdd.Click
        SupExtDataGrid.RowAdd(PrcGrd)
    End Sub
    Private Sub RowDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowDel.Click
        SupExtDataGrid.RowDelete(PrcGrd)
    End Sub
    Private Sub RowIns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowIns.Click
        SupExtDataGrid.RowInsert(PrcGrd)
    End Sub
    Private Sub SrtAsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrtAsc.Click
        SupExtDataGrid.Sort(PrcGrd, 0, "A")
    End Sub

    Private Sub SrtDes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrtDes.Click
        ' Descending order is built from the ascending sort call followed by a reversal of the
        ' rows.
        SupExtDataGrid.Sort(PrcGrd, 0, "A")
        SupExtDataGrid.Reverse(PrcGrd)
    End Sub
    Private Sub TblCreateNew_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TblSty.Items.AddRange(GenOther.TableStyleListX(False).ToArray)
        ' Reuses the New handler with empty arguments, which it ignores, so loading starts from
        ' the same blank state as pressing New.
        TblNew_Click(Nothing, Nothing)
    End Sub
    Private Sub TblMak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblMak.Click
        ' The title travels in the grid's Tag when the grid is sent to a table.
        PrcGrd.Tag = TblTit.Text
        ' The table takes the current table style, so the chosen style is made current first.
        Bricscad.ApplicationServices.Application.SetSystemVariable("CTABLESTYLE", TblSty.Text)
        SupExtDataGrid.SendToTable(PrcGrd)
    End Sub
    Private Sub TblNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblNew.Click
        TblTit.Text = ""
        ' The style box starts from the drawing's current table style, read back as text.
        TblSty.Text = CStr(Bricscad.ApplicationServices.Application.GetSystemVariable("CTABLESTYLE"))
        PrcGrd.Rows.Clear()
        PrcGrd.Columns.Clear()
        ' Three added columns plus the three rows below make the default empty table.
        SupExtDataGrid.ColumnAdd(PrcGrd)
        SupExtDataGrid.ColumnAdd(PrcGrd)
        SupExtDataGrid.ColumnAdd(PrcGrd)
        PrcGrd.Rows.Add(3)
        ' Puts the current cell into edit mode without selecting its text, ready for typing.
        PrcGrd.BeginEdit(False)
    End Sub
    Private Sub TblPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblPik.Click
        Dim Ent As Bricscad.EditorInput.PromptEntityResult
        Dim EntOptions As Bricscad.EditorInput.PromptEntityOptions
        ' The form is hidden so the user can pick in the drawing, and it is shown again below
        ' whatever the prompt returns, including a cancel.
        SupExtEditor.FormHide(SupExtEditor.ActEdt(), Me, False)
        EntOptions = New Bricscad.EditorInput.PromptEntityOptions(vbLf + "DS> Select Table:")
        EntOptions.SetRejectMessage(vbLf + "DS> Selection Error !")
        ' True asks for an exact class match, so only Table entities pass and anything else gets
        ' the reject message.
        EntOptions.AddAllowedClass(GetType(Teigha.DatabaseServices.Table), True)
        Ent = SupExtEditor.ActEdt().GetEntity(EntOptions)
        If Ent.Status = Bricscad.EditorInput.PromptStatus.OK Then
            ' The table is opened read-only inside a transaction, which stays open while the grid
            ' is filled from it and is committed afterwards.
            Using EntTrn As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                Dim Tbl As Teigha.DatabaseServices.Table = Ent.ObjectId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
                SupExtDataGrid.FillFromTable(PrcGrd, Tbl)
                EntTrn.Commit()
            End Using
        End If
        SupExtEditor.FormShow(SupExtEditor.ActEdt(), Me, False)
    End Sub
    Private Sub TblPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblPrt.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub
    Private Sub TblSty_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblSty.SelectedIndexChanged
        ' The title box is enabled only when GenOther.TableStyleHasTitleX returns True for the
        ' chosen style name.
        TblTit.Enabled = GenOther.TableStyleHasTitleX(TblSty.Text)
    End Sub
End Class
