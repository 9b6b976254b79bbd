''' <summary>
''' Dialog collecting PreStr and SufStr text; Accept won't close while both are empty, and Cancel
''' just closes.
''' </summary>
Public Class LyoMgrPreSuf
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' Resetting DialogResult to None stops a button-assigned result from closing the form
        ' after the warning.
        If (PreStr.Text = "") And (SufStr.Text = "") Then _
            MsgBox("Nothing To Do", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly) : Me.DialogResult = System.Windows.Forms.DialogResult.None : Exit Sub
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub LayoutMgrPreSuf_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PreStr.Focus()
    End Sub
End Class
