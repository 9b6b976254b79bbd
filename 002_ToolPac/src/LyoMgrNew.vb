Public Class LyoMgrNew
    ''' <summary>
    ''' The designer gives this button DialogResult OK, so the caller's ShowDialog returns OK.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' ********************************************************************************************
        ' Purpose:        Accepts layout manager files selection and closes me
        ' ********************************************************************************************
        Me.Close()
    End Sub

    ''' <summary>
    ''' Escape also lands here, because this button is the form's CancelButton.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        ' ********************************************************************************************
        ' Purpose:        Close this form with no parameters selected
        ' ********************************************************************************************
        Me.Close()
    End Sub

    Private Sub LayoutMgrNew_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' ********************************************************************************************
        ' Objective:      Initialize this form.
        ' ********************************************************************************************
        For I As Integer = 1 To 100
            ' Items are strings, so the caller must parse the selected text to get the count.
            Me.MakCnt.Items.Add(I.ToString)
        Next
        ' Index 0 holds "1", so the count defaults to one; index n holds the count n+1.
        Me.MakCnt.SelectedIndex = 0
    End Sub

    Private Sub TmpSel_Click(sender As Object, e As EventArgs) Handles TmpSel.Click
        ' ********************************************************************************************
        ' Purpose:   Selects the title file
        ' ********************************************************************************************

        Dim OFD As New OpenFileDialog
        ' Restrict to dwt file.
        With OFD

            ' Configure to show dwt files.
            .Filter = "AutoCAD Drawing Templates (*.dwt)|*.dwt"
            ' On cancel the existing path text is kept.
            .Title = "Select File"

            ' Call the dialog - if success then set.
            If .ShowDialog = Windows.Forms.DialogResult.OK Then TmpFil.Text = .FileName
        End With
    End Sub


End Class
