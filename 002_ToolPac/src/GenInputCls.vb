' Modal text-input dialog in which Accept and Cancel set the matching DialogResult and close the
' form, so the caller can tell which button ended it.
Imports IntelliCAD.ApplicationServices

Public Class GenInputCls

    Dim IsInit As Boolean = True

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        DialogResult = DialogResult.OK
        Close()
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' IsInit stays true only until the form first appears on screen.
        IsInit = False
        SupGenSystem.DoEvents()
    End Sub
End Class
