''' <summary>
''' Dialog where Accept just closes the form and Cancel clears TxtBox first, so a cancel reads back
''' as empty text.
''' </summary>
Public Class GenTextEdit

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.TxtBox.Text = ""
        Me.Close()
    End Sub

End Class
