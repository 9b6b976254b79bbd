Public Class PolyVtxEditDia
  ''' <summary>
  ''' Key passed with the active editor to SupExtEditor.ShowHelp when the help button is clicked.
  ''' </summary>
  Private ObjKey As String = "PlnVtxEdt"
  Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
    ' Setting DialogResult before Close lets a caller that opened the form with ShowDialog get OK
    ' back as the return value.
    DialogResult = System.Windows.Forms.DialogResult.OK
    Close()
  End Sub
  Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
    DialogResult = System.Windows.Forms.DialogResult.Cancel
    Close()
  End Sub
  Private Sub HelpShow_Click(sender As Object, e As EventArgs) Handles HelpShow.Click
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
  End Sub
  Private Sub VtxNor_GotFocus(sender As Object, e As EventArgs) Handles VtxNor.GotFocus
    ' Selecting the whole text on focus means typing replaces the current value instead of
    ' inserting into it.
    VtxNor.SelectionStart = 0
    VtxNor.SelectionLength = Len(VtxNor.Text)
  End Sub

  Private Sub VtxEas_GotFocus(sender As Object, e As EventArgs) Handles VtxEas.GotFocus
    ' Same select-all on focus as VtxNor.
    VtxEas.SelectionStart = 0
    VtxEas.SelectionLength = Len(VtxEas.Text)

  End Sub

  Private Sub VtxElv_GotFocus(sender As Object, e As EventArgs) Handles VtxElv.GotFocus
    VtxElv.SelectionStart = 0
    VtxElv.SelectionLength = Len(VtxElv.Text)
  End Sub

End Class
