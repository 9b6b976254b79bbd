''' <summary>
''' Batch-converts a grid of image files into DWG drawings. For each listed image that still exists,
''' Accept_Click runs the external imagvect.exe with the image path, a temporary vector file path
''' and the chosen settings file. It then reads that vector file into a new drawing database,
''' deletes it, zooms to extents and saves a .dwg beside the image. Grid columns 1 and 2 show the
''' two stages per row, while the label and bar show overall progress. The remaining handlers fill
''' or clear the grid and pick the settings file, whose default path is set on load.
''' </summary>
Public Class ImgVecMul
    Private ObjKey As String = "ImgVecMul" ' Form Name
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' Nothing runs unless the grid has rows and the settings file exists; each failed check
        ' only shows a message.
        If PrcGrd.RowCount > 0 Then
            Dim TvsVar As String = TvsFil.Text
            If IO.File.Exists(TvsVar) Then
                Me.Cursor = Cursors.WaitCursor
                Dim I As Short = 0
                With PrcGrd
                    For I = 0 To CShort(.RowCount - 1)
                        Dim StrVar As String = .Item(0, I).Value
                        ' Rows whose image file is gone are skipped, so their status cells stay
                        ' blank and progress is not updated for them.
                        If IO.File.Exists(StrVar) Then  ' AŞağıdaki bir vektörleştirme için önişlemdir. o yüzden kontrol edilmesi gerekli.
                            .FirstDisplayedScrollingRowIndex = I
                            .Rows(I).Selected = True
                            .Item(1, I).Value = "Pending ..."
                            ' DoEvents lets the grid repaint between the blocking steps so each
                            ' row's status is seen live.
                            Call DoEvents()
                            ' Every row reuses the same temporary file, which is deleted after it
                            ' is read, before the next row writes it again.
                            Dim ExpVar As String = IO.Path.GetTempPath & "/" & "tempvect.ivo"
                            Using NPrc As New Process
                            With NPrc
                                .StartInfo.UseShellExecute = False  'bunun kapatılması çıktının alınabilmesi için gerekli.
                                .StartInfo.RedirectStandardOutput = True
                                .StartInfo.CreateNoWindow = True
                                ' The argument order is source image, output vector file, then
                                ' settings file, each wrapped in double quotes.
                                .StartInfo.Arguments = InQuotes(StrVar, """") & " " & InQuotes(ExpVar, """") & " " & InQuotes(TvsVar, """")
                                .StartInfo.FileName = "imagvect.exe"
                                .Start()  ' Bu harekeyt işlemi imagvect.exe programını çalıştırmaktadır.
                                ' Reading all of standard output before WaitForExit keeps the
                                ' child process from stalling on a full output pipe.
                                .StandardOutput.ReadToEnd()
                                .WaitForExit()
                            End With
                            End Using
                            .Item(1, I).Value = "Complete"
                            Call DoEvents()
                            .Item(2, I).Value = "Pending ..."
                            Call DoEvents() ' Bu komutu bulunduran işlemlerin on-line izlemeye imkan vermesi bakımından tavsiye edilir.
                            ' The last three characters are replaced, so scan.png becomes scan.dwg
                            ' in the same folder.
                            Dim DwgVar As String = StrVar.Substring(0, StrVar.Length - 3) & "dwg" ' Model Çizim için gerekli format ismi belirleme kısmı.
                            Using Doc As New Teigha.DatabaseServices.Database(True, True)
                                ' The vector file is read here, before the next line deletes it.
                                DbDrawObjects(Doc, "Model", ReadVectFile(ExpVar), "DSMW_XDATA")
                                IO.File.Delete(ExpVar)
                                DbZoomExtents(Doc)
                                Doc.SaveAs(DwgVar, Teigha.DatabaseServices.DwgVersion.Newest)
                            End Using
                            .Item(2, I).Value = "Complete"
                            ' The percentage uses the 1-based row position: with 8 rows, index 2
                            ' gives 3/8*100 = 37.5, which CShort rounds to 38.
                            Dim Prg As Int16 = CShort(CDbl(I + 1) / CDbl(.RowCount) * 100.0#)
                            ProLbl.Text = Prg.ToString & "%"
                            ProBar.Value = Prg
                            Call DoEvents()
                        End If
                    Next I
                End With
                Me.Cursor = Cursors.Default
                ' The form closes as soon as the last row finishes.
                Me.Close()
            Else
                MsgBox("Style File Missing!", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        ' ObjKey identifies this form to the help lookup.
        ShowHelp(ActEdt(), ObjKey)
    End Sub

    Private Sub ImgVectMul_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The default settings file is expected under the application's Data folder.
        TvsFil.Text = My.Application.Info.DirectoryPath & "/Data/default.tvs"
    End Sub

    Private Sub PrcAdd_Click(sender As Object, e As EventArgs) Handles PrcAdd.Click
        Dim OptFrm As New OpenFileDialog
        With OptFrm
            .Filter = "All Supported Formats|*.bmp;*.emf;*.gif;*.ico;*.jpg;*.png;*.tif;*.wmf" _
                      & "|Windows Bitmap (*.bmp)|*.bmp|Enhanced Metafile (*.emf)|*.emf|CompuServe Gif (*.gif)|*.gif|" _
                      & "Windows Icon (*.ico)|*.ico|Joint Photographic Experts Group (*.jpg)|*.jpg|" _
                      & "Portable Network Graphics (*.png)|*.png|Tagged Image File (*.tif)|*.tif|" _
                      & "Windows Metafile (*.wmf)|*.wmf"
            .Title = "Select Image File"
            .Multiselect = True
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                For Each File As String In .FileNames
                    ' Each chosen file becomes a row with empty status cells; picking the same
                    ' file again adds another row.
                    PrcGrd.Rows.Add(File, "", "")
                Next
            End If
        End With
    End Sub

    Private Sub PrcClr_Click(sender As Object, e As EventArgs) Handles PrcClr.Click
        PrcGrd.Rows.Clear()
    End Sub

    Private Sub TbrNew_Click(sender As Object, e As EventArgs) Handles TbrNew.Click
        PrcGrd.Rows.Clear()
    End Sub

    Private Sub TvsSel_Click(sender As Object, e As EventArgs) Handles TvsSel.Click
        Dim OpnFrm As New OpenFileDialog
        With OpnFrm
            .Filter = "ToolPac Vectorize Settings (*.tvs)|*.tvs"
            .Title = "Select Settings File"
            .InitialDirectory = My.Application.Info.DirectoryPath & "/Data"
            .RestoreDirectory = True
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                TvsFil.Text = .FileName
            End If
        End With
    End Sub
End Class
