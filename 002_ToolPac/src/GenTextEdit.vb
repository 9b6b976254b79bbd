' Closes a text-editing form, where Cancel empties TxtBox before closing and Accept leaves the
' text as entered.
#Region "GenTextEdit Form"

Public Class GenTextEdit

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        TxtBox.Text = ""
        Close()
    End Sub

End Class
#End Region
