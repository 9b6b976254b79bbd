''' <summary>
''' Dialog collecting a base name, start value, increment and padding choice, which closes on Accept
''' only when IsInvalid rejects none of the three text fields.
''' </summary>
Public Class LyoMgrRenSeq

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' Plain Or runs all three IsInvalid checks, and any single rejection keeps the dialog
        ' open.
        If IsInvalid(BasNam.Text) Or IsInvalid(BegVal.Text) Or IsInvalid(IncVal.Text) Then
            MsgBox("Nothing To Do", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub LayoutMgrRenSeq_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RgtSet.Items.Add("0 (1)")
        RgtSet.Items.Add("1 (01)")
        RgtSet.Items.Add("2 (001)")
        ' Starts on the first padding entry, with start and increment both 1.
        RgtSet.Text = "0 (1)"
        BegVal.Text = "1"
        IncVal.Text = "1"
        BegVal.Focus()
    End Sub
End Class
