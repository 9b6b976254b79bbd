' A Windows Forms dialog where the user builds a table in a grid and then turns it into a drawing
' table, or loads an existing drawing table into the grid to edit it. Nearly every button passes
' the grid PrcGrd to the shared SupExtDataGrid helper, which does the editing, clipboard, file,
' sort and output work. On load, the style list is filled and the grid is reset to a blank table.
' Making a table stores the title in the grid's Tag and sets CTABLESTYLE before the helper builds
' the table.
Option Explicit On
Option Strict Off

Imports System.Linq
Imports System.Drawing
Imports System.Windows.Forms

Imports IntelliCAD.ApplicationServices.Core.Application
Imports Teigha.DatabaseServices
Imports IntelliCAD.EditorInput
Imports Teigha.Colors


Public Class TblCreateNew
    ''' <summary>
    ''' Key passed to ShowHelp to choose the help topic for this dialog.
    ''' </summary>
    Const ObjKey = "TblMakNew"

#Region " Aligment functions "

    ''' <summary>
    ''' Alignment goes on the column's default style, so every cell in the current cell's column
    ''' takes it, not only the selected cell.
    ''' </summary>
    Private Sub AliCen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AliCen.Click
        PrcGrd.Columns(PrcGrd.CurrentCell.ColumnIndex).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
    End Sub
    Private Sub AliLft_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AliLft.Click
        PrcGrd.Columns(PrcGrd.CurrentCell.ColumnIndex).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
    End Sub
    Private Sub AliRgt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AliRgt.Click
        PrcGrd.Columns(PrcGrd.CurrentCell.ColumnIndex).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
    End Sub

#End Region

#Region " Grid, Row and Column functions "

    Private Sub ColAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ColAdd.Click
        Call SupExtDataGrid.ColumnAdd(PrcGrd)
    End Sub
    Private Sub ColDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ColDel.Click
        Call SupExtDataGrid.ColumnDelete(PrcGrd)
    End Sub
    Private Sub ColIns_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ColIns.Click
        Call SupExtDataGrid.ColumnInsert(PrcGrd)
    End Sub
    Private Sub ClpCpy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClpCpy.Click
        Call SupExtDataGrid.Copy(PrcGrd)
    End Sub
    Private Sub ClpCut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClpCut.Click
        Call SupExtDataGrid.Cut(PrcGrd)
    End Sub
    Private Sub ClpPst_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClpPst.Click
        Call SupExtDataGrid.Paste(PrcGrd)
    End Sub
    Private Sub FilLod_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FilLod.Click
        Call SupExtDataGrid.FileLoad(PrcGrd, "Comma Separated Ascii (*.csv)", "")
    End Sub
    Private Sub FilSav_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FilSav.Click
        Call SupExtDataGrid.SendToFile(PrcGrd)
    End Sub

    Private Sub Help_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Help.Click
        Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Committing as soon as the cell becomes dirty stores the edited value in the cell at once, so
    ''' helper calls see it without the user leaving the cell.
    ''' </summary>
    Private Sub PrcGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged
        If PrcGrd.IsCurrentCellDirty Then
            PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
    Private Sub RowAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RowAdd.Click
        Call SupExtDataGrid.RowAdd(PrcGrd)
    End Sub
    Private Sub RowDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RowDel.Click
        Call SupExtDataGrid.RowDelete(PrcGrd)
    End Sub
    Private Sub RowIns_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RowIns.Click
        Call SupExtDataGrid.RowInsert(PrcGrd)
    End Sub

    Private Sub SrtAsc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SrtAsc.Click
        ' Sorting always uses the first column (index 0), whatever cell is selected.
        Call SupExtDataGrid.Sort(PrcGrd, 0, "A")
    End Sub
    Private Sub SrtDes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SrtDes.Click
        ' Descending order comes from an ascending sort on column 0 followed by reversing the row
        ' order.
        Call SupExtDataGrid.Sort(PrcGrd, 0, "A")
        Call SupExtDataGrid.Reverse(PrcGrd)
    End Sub

#End Region

#Region " Main Functions "

    Private Sub TblCreateNew_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' After the style names are loaded, the New handler is reused with Nothing arguments,
        ' which it ignores, to start a blank table.
        TblSty.Items.AddRange(GenOther.TableStyleListX(False).ToArray)
        TblNew_Click(Nothing, Nothing)
    End Sub

    Private Sub TblMak_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TblMak.Click
        ' The title reaches SendToTable through the grid's Tag.
        PrcGrd.Tag = TblTit.Text
        ' The table takes the current table style, so the chosen style is made current first.
        SetSystemVariable("CTABLESTYLE", TblSty.Text)
        Call SupExtDataGrid.SendToTable(PrcGrd)
    End Sub
    Private Sub TblNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TblNew.Click
        TblTit.Text = ""
        ' The style box starts at whatever table style is current in the drawing.
        TblSty.Text = GetSystemVariable("CTABLESTYLE")
        ' Rows are cleared before columns; three ColumnAdd calls and Rows.Add(3) then give a blank
        ' 3 by 3 grid, with the current cell put into edit mode.
        PrcGrd.Rows.Clear()
        PrcGrd.Columns.Clear()
        Call SupExtDataGrid.ColumnAdd(PrcGrd)
        Call SupExtDataGrid.ColumnAdd(PrcGrd)
        Call SupExtDataGrid.ColumnAdd(PrcGrd)
        PrcGrd.Rows.Add(3)
        PrcGrd.BeginEdit(False)
    End Sub
    Private Sub TblPik_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TblPik.Click
        ' The form is hidden so the user can pick in the drawing, and it is shown again after the
        ' prompt whether or not a table was picked.
        Call SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim InpOpt As New PromptEntityOptions(vbLf & "DS> Select Table:")
        Call InpOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Only Table entities are accepted; any other pick shows the reject message.
        Call InpOpt.AddAllowedClass(GetType(Table), True)
        Dim InpRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(InpOpt)
        If InpRes.Status = PromptStatus.OK Then
            ' GetObject needs an open transaction; the table is only read, then the transaction is
            ' committed.
            Using ObjTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim ObjTbl As Table = InpRes.ObjectId.GetObject(OpenMode.ForRead)
                Call SupExtDataGrid.FillFromTable(PrcGrd, ObjTbl)
                Call ObjTrn.Commit()
            End Using
        End If
        Call SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub
    Private Sub TblPrt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TblPrt.Click
        ' Output for printing goes through the helper's browser export.
        Call SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

    Private Sub TblSty_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TblSty.SelectedIndexChanged
        ' The title box is enabled only when the chosen style has a title row.
        TblTit.Enabled = GenOther.TableStyleHasTitleX(TblSty.Text)
    End Sub

#End Region

End Class
