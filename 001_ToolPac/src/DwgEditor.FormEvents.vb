' Handles the editor window's user events and ties each tab index to one grid and one toggle. On
' load, the status text shows the active editor's save format, and key preview is turned on so
' that Escape closes the window from any control. Printing sends the selected tab's grid to the
' browser. Moving to a tab is cancelled when its toggle is unchecked.
Partial Public Class DwgEditor
    Inherits System.Windows.Forms.Form

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        StaLab.Text = "Important: All drawings are saved in " & SupExtEditor.SaveFormat(SupExtEditor.ActEdt()) & " format!"
        ' Without key preview, KeyDown reaches only the focused control, and Escape would not
        ' close the form.
        KeyPreview = True
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub
    Private Sub TblPrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TblPrt.Click
        ' Cases follow the tab order from PrpGrd at 0 to TxtGrd at 8, and any other index prints
        ' nothing.
        Select Case TabCon.SelectedIndex
            Case 0
                SupExtDataGrid.SendToBrowser(PrpGrd)
            Case 1
                SupExtDataGrid.SendToBrowser(ArcGrd)
            Case 2
                SupExtDataGrid.SendToBrowser(CirGrd)
            Case 3
                SupExtDataGrid.SendToBrowser(InsGrd)
            Case 4
                SupExtDataGrid.SendToBrowser(LinGrd)
            Case 5
                SupExtDataGrid.SendToBrowser(MtxGrd)
            Case 6
                SupExtDataGrid.SendToBrowser(PntGrd)
            Case 7
                SupExtDataGrid.SendToBrowser(PlnGrd)
            Case 8
                SupExtDataGrid.SendToBrowser(TxtGrd)
        End Select
    End Sub
    Private Sub TabCon_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles TabCon.Selecting
        ' Tab 0 has no case, so it is never blocked; for example, an unchecked TogCir cancels any
        ' move to tab 2.
        Select Case e.TabPageIndex
            Case 1
                e.Cancel = Not TogArc.Checked
            Case 2
                e.Cancel = Not TogCir.Checked
            Case 3
                e.Cancel = Not TogIns.Checked
            Case 4
                e.Cancel = Not TogLin.Checked
            Case 5
                e.Cancel = Not TogMtx.Checked
            Case 6
                e.Cancel = Not TogPnt.Checked
            Case 7
                e.Cancel = Not TogPln.Checked
            Case 8
                e.Cancel = Not TogTxt.Checked
        End Select
    End Sub
End Class
