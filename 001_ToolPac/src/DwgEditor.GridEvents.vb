' Shared event handlers for nine grids whose column 0 holds a "|"-separated tag that starts with a
' 1-based index into DwgCol. Clicking a row shows that DwgCol entry in StaLab, pending edits are
' committed as soon as a cell turns dirty, and each finished edit colours its cell red and tags
' the row's first cell with "*". ClearGrids empties every grid's rows.
Partial Public Class DwgEditor
    Inherits System.Windows.Forms.Form

#Region "CellClick"
    Private Sub CellClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrpGrd.CellClick, InsGrd.CellClick,
    ArcGrd.CellClick, CirGrd.CellClick, PntGrd.CellClick, LinGrd.CellClick, PlnGrd.CellClick, TxtGrd.CellClick, MtxGrd.CellClick
        Dim tag As String
        ' Header clicks give RowIndex -1 and are skipped.
        If e.RowIndex > -1 Then
            tag = sender.item(0, e.RowIndex).Value.ToString()
            Dim parts As String() = tag.Split("|")
            ' A tag "3|x" splits to "3", which converts implicitly to 3, so DwgCol(2) is shown.
            StaLab.Text = DwgCol(parts(0) - 1)
        End If
    End Sub

#End Region

#Region "CellEndEdit"
    Private Sub CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles PrpGrd.CurrentCellDirtyStateChanged, InsGrd.CurrentCellDirtyStateChanged, ArcGrd.CurrentCellDirtyStateChanged, CirGrd.CurrentCellDirtyStateChanged, PntGrd.CurrentCellDirtyStateChanged, LinGrd.CurrentCellDirtyStateChanged, PlnGrd.CurrentCellDirtyStateChanged, TxtGrd.CurrentCellDirtyStateChanged, MtxGrd.CurrentCellDirtyStateChanged
        ' Commits the edit to the cell value at once, instead of waiting for the cell to lose
        ' focus.
        If sender.IsCurrentCellDirty = True Then
            sender.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
    Private Sub CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrpGrd.CellEndEdit, InsGrd.CellEndEdit, ArcGrd.CellEndEdit, CirGrd.CellEndEdit, PntGrd.CellEndEdit, LinGrd.CellEndEdit, PlnGrd.CellEndEdit, TxtGrd.CellEndEdit, MtxGrd.CellEndEdit
        sender.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
        ' The "*" tag on column 0 flags the whole row as edited.
        sender.Item(0, e.RowIndex).Tag = "*"

    End Sub


#End Region

    ''' <summary>
    ''' Removes rows only; the grids' columns stay in place.
    ''' </summary>
    Private Sub ClearGrids()
        Me.PrpGrd.Rows.Clear()
        Me.ArcGrd.Rows.Clear()
        Me.CirGrd.Rows.Clear()
        Me.InsGrd.Rows.Clear()
        Me.LinGrd.Rows.Clear()
        Me.MtxGrd.Rows.Clear()
        Me.PntGrd.Rows.Clear()
        Me.PlnGrd.Rows.Clear()
        Me.TxtGrd.Rows.Clear()
    End Sub

End Class
