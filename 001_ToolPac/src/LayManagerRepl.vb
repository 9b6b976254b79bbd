' Modal dialog whose Accept and Cancel buttons each set the form's DialogResult to OK or Cancel
' and then close it, so the caller of ShowDialog can tell which button was pressed.
Option Strict Off
Option Explicit On
Public Class LayManagerRepl
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

    End Sub
End Class
