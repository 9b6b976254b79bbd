Option Explicit On

Imports BCAD = Bricscad.ApplicationServices.Application

Public Class GenInputCls

    ''' <summary>
    ''' Cleared only by the Shown handler below.
    ''' </summary>
    Dim IsInit As Boolean = True

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' The result is set before Close so a caller that opened this form with ShowDialog reads
        ' OK once the form closes.
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        ' Cancel is returned the same way, so the caller can tell it apart from Accept.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' IsInit stays True from construction until the form is first shown.
        Me.IsInit = False
        DoEvents()

    End Sub

End Class
