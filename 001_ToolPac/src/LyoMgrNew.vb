Public Class LyoMgrNew

#Region "Form Events"

    Private Sub Accept_Click(ByVal sender As System.Object,
                             ByVal e As System.EventArgs) Handles Accept.Click
        ' The button's DialogResult is OK, so ShowDialog returns OK to the caller after this
        ' close.
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object,
                             ByVal e As System.EventArgs) Handles Cancel.Click
        ' NO Error Checking...
        Me.Close()
    End Sub

    Private Sub LayoutMgrNew_Load(ByVal sender As Object,
                                  ByVal e As System.EventArgs) Handles MyBase.Load
        Dim x As Integer

        ' Fill the number of copies combo-box
        For x = 1 To 100
            MakCnt.Items.Add(x.ToString)
        Next
        ' Starts on the first item, "1", so one layout is the default; item index n holds count
        ' n+1.
        MakCnt.SelectedIndex = 0

    End Sub

    Private Sub TmpSel_Click(sender As System.Object,
                             e As System.EventArgs) Handles TmpSel.Click

        ' Select a title block dwt
        Dim Pickdwt = New OpenFileDialog

        ' Set the filter and title
        Pickdwt.Filter = "AutoCAD Drawing Templates (*.dwt)|*.dwt"
        Pickdwt.Title = "Select File"

        ' If the user selects a file, return it to the text box
        If Pickdwt.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Cancelling the picker keeps any earlier path.
            TmpFil.Text = Pickdwt.FileName
        End If

    End Sub

#End Region

End Class
