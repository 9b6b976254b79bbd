''' <summary>
''' A small find dialog: Accept and Cancel both close it, but Accept first requires text in the find
''' box.
''' </summary>
Public Class LyoMgrFndRep
    Inherits System.Windows.Forms.Form
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' Empty text shows a warning and returns early, so the dialog stays open for input.
        If FndStr.Text = "" Then
            MsgBox("Nothing to Find", MsgBoxStyle.Exclamation)
            Return
        End If
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FndStr.Focus()
    End Sub
End Class
