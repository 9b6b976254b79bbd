''' <summary>
''' Modal dialog whose Accept and Cancel buttons close it, reporting the choice through
''' DialogResult.
''' </summary>
Public Class LayManagerRepl

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' Set before Close so the ShowDialog caller sees OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
    End Sub


End Class
