' Reads and formats system-variable values for the settings form's variable grid, flags grid
' edits, sorts or prints the grid, and fills the image path box from a file dialog. The grid keeps
' variable names in column 0 and their values in column 1.
Imports Bricscad.ApplicationServices
Partial Public Class AppSettings
    Inherits System.Windows.Forms.Form

    Private Sub VarGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VarGet.Click
        If VarGrd.RowCount > 0 Then
            ' Commits any pending cell edit, so the name read from column 0 is what was typed.
            VarGrd.EndEdit()
            Dim rwix As Integer = VarGrd.CurrentRow.Index
            Dim clitm As String
            Dim clval As String = ""
            clitm = VarGrd(0, rwix).Value
            Dim vltp As Object = Application.GetSystemVariable(clitm)
            ' VarType chooses the formatting, and Double values keep 16 significant digits.
            Select Case VarType(vltp)
                Case vbDouble
                    clval = FormatSig(vltp, 16)
                Case vbInteger, vbLong, vbString, VariantType.Short
                    clval = vltp
                ' 8197 is vbArray plus vbDouble, a point whose coordinates are comma-joined, with
                ' a third only when the upper bound is 2.
                Case 8197
                    clval = FormatSig(vltp(0), 16) & "," & FormatSig(vltp(1), 16)
                    If UBound(vltp) = 2 Then
                        clval &= "," & FormatSig(vltp(2), 16)
                    End If
                Case Else
                    MsgBox("Unrecognized Variable Type - Contact AlreMex!", MsgBoxStyle.Exclamation)
            End Select
            ' After an unrecognized type, the cell is cleared to an empty string.
            VarGrd(1, rwix).Value = clval
        End If
    End Sub

    Private Sub VarGrd_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles VarGrd.CellValueChanged
        ' This also fires when VarGet_Click writes a value, so fetching a value also sets VarChg.
        VarChg = True
    End Sub

    Private Sub VarPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VarPrt.Click
        SupExtDataGrid.SendToBrowser(VarGrd)
    End Sub

    Private Sub VarSrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VarSrt.Click
        SupExtDataGrid.Sort(VarGrd, 0, "A")
    End Sub

    Private Sub WipSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WipSel.Click
        Dim FleDlg As OpenFileDialog = New OpenFileDialog()
        FleDlg.Filter = SupExtImage.ImageFilters()
        FleDlg.Title = "Select Image File"
        If FleDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            WipImg.Text = FleDlg.FileName
        End If
    End Sub
End Class
