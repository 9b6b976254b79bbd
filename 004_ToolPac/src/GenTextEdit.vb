' Both buttons close the dialog, but Cancel first empties TxtBox, so a caller reading it
' afterwards gets no text.
Imports System.Windows.Forms

Public Class GenTextEdit

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.TxtBox.Text = ""
        Me.Close()
    End Sub


End Class
