''' <summary>
''' Closes itself and reports OK or Cancel to the caller through DialogResult; three text boxes
''' select all their text on focus, and the help button passes this form's help key and the active
''' editor to SupExtEditor.ShowHelp.
''' </summary>
Public Class PolyVtxEditDia
    Private ObjKey As String = "PlnVtxEdt"             'Key for the help topic to be shown

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' DialogResult is set before Close so the caller still reads OK once the form has closed.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        DialogResult = DialogResult.Cancel         'Cancel...Return with Cancel code
        Close()
    End Sub

    Private Sub HelpShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpShow.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub

    Private Sub VtxNor_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles VtxNor.GotFocus
        ' Selecting from 0 over the whole text length lets the first keystroke replace the old
        ' value rather than insert into it.
        VtxNor.SelectionStart = 0
        VtxNor.SelectionLength = Len(VtxNor.Text)
    End Sub

    Private Sub VtxEas_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles VtxEas.GotFocus
        VtxEas.SelectionStart = 0
        VtxEas.SelectionLength = Len(VtxEas.Text)
    End Sub

    Private Sub VtxElv_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles VtxElv.GotFocus
        VtxElv.SelectionStart = 0
        VtxElv.SelectionLength = Len(VtxElv.Text)
    End Sub
End Class
