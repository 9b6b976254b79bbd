Public Class LyoMgrPreSuf
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' Accepting is refused only when both boxes are empty; a prefix alone or a suffix alone is
        ' enough.
        If PreStr.Text = "" And SufStr.Text = "" Then
            MsgBox("Nothing To Do", MsgBoxStyle.Exclamation)
            ' Clearing DialogResult keeps a modal dialog open, so the user can fill in a box.
            Me.DialogResult = DialogResult.None : Exit Sub
        Else
            Me.Close()
        End If
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub LayoutMgrPreSuf_Load(sender As Object, e As EventArgs) Handles Me.Load
        PreStr.Focus()
    End Sub
End Class
