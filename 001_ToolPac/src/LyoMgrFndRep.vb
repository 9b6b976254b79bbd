Public Class LyoMgrFndRep
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' An empty search string is rejected and the dialog stays open for another try.
        If FndStr.Text = "" Then
            MsgBox("Nothing to Find", MsgBoxStyle.Exclamation)
            ' Setting DialogResult back to None keeps a modal dialog from closing on this click.
            Me.DialogResult = DialogResult.None
        Else
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Puts input focus in the search box when the form opens.
        FndStr.Focus()
    End Sub
End Class
