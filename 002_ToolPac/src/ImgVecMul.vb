''' <summary>
''' Batch-converts raster images into DWG drawings. The user adds image files as grid rows and picks
''' a vectorize settings file, which defaults to Data\default.tvs when the form loads. Accept runs
''' the external imagvect.exe for each image to write a temporary vector file, then reads that file
''' back, draws it into a new drawing database's model space and saves it beside the image. Grid
''' columns 1 and 2 show the status of these two stages, and the progress label and bar track how
''' many rows are done.
''' </summary>
Public Class ImgVecMul
    ''' <summary>
    ''' Key passed to ShowHelp to choose the help topic for this form.
    ''' </summary>
    Dim ObjKey As String = "ImgVecMul"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If PrcGrd.RowCount > 0 Then
            Dim TvsNam As String = TvsFil.Text
            If IO.File.Exists(TvsNam) Then

                Me.Cursor = Cursors.WaitCursor
                ' Rows whose image file no longer exists are skipped without a status or progress
                ' update.
                For i As Int16 = 0 To PrcGrd.RowCount - 1
                    Dim RastNam As String = PrcGrd.Item(0, i).Value
                    If IO.File.Exists(RastNam) Then
                        PrcGrd.FirstDisplayedScrollingRowIndex = i
                        PrcGrd.Rows(i).Selected = True
                        PrcGrd.Item(1, i).Value = "Pending ..."
                        ' The loop runs on the UI thread, so DoEvents is what lets the grid
                        ' repaint and show each status change.
                        DoEvents()

                        ' The same temporary path is used for every image. It is deleted once
                        ' read, so the next image writes a fresh file there.
                        Dim TempVect As String = IO.Path.GetTempPath() + "\tempvect.ivo"
                        Dim Progres As Int16

                        Dim prc As New Diagnostics.Process()
                        prc.StartInfo.UseShellExecute = False
                        prc.StartInfo.RedirectStandardOutput = True
                        prc.StartInfo.CreateNoWindow = True
                        prc.StartInfo.Arguments = RastNam.InQuotes("""") + " " + TempVect.InQuotes("""") + " " + TvsNam.InQuotes("""")
                        prc.StartInfo.FileName = "imagvect.exe"
                        prc.Start()
                        ' Blocking until the converter exits ensures the vector file is fully
                        ' written before ReadVectFile opens it.
                        prc.WaitForExit()
                        prc.Dispose()
                        prc = Nothing

                        PrcGrd.Item(1, i).Value = "Complete"
                        DoEvents()

                        PrcGrd.Item(2, i).Value = "Pending ..."
                        DoEvents()

                        ' Replaces the last three characters, so "C:\maps\plan.tif" becomes
                        ' "C:\maps\plan.dwg". This only works for three-letter extensions.
                        Dim DwgNam As String = RastNam.Substring(0, RastNam.Length - 3) + "dwg"

                        Using db As Teigha.DatabaseServices.Database = New Teigha.DatabaseServices.Database(True, True)
                            Dim Vect = ReadVectFile(TempVect)
                            DbDrawObjects(db, "Model", Vect, "DSMW_XDATA")
                            IO.File.Delete(TempVect)
                            DbZoomExtents(db)
                            db.SaveAs(DwgNam, Teigha.DatabaseServices.DwgVersion.Current)
                        End Using

                        PrcGrd.Item(2, i).Value = "Complete"
                        ' Row index 1 of 4 rows gives 2 / 4 * 100 = 50; CShort rounds non-whole
                        ' results such as 33.33 to 33.
                        Progres = CShort((i + 1) / PrcGrd.RowCount * 100)
                        ProLbl.Text = Progres.ToString + "%"
                        ProBar.Value = Progres
                        DoEvents()
                    End If
                Next
                Me.Cursor = Cursors.Default
                ' The form closes by itself once the whole batch has been processed.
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
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub ImgVectMul_Load(sender As Object, e As EventArgs) Handles Me.Load
        TvsFil.Text = My.Application.Info.DirectoryPath + "\Data\default.tvs"
    End Sub

    Private Sub PrcAdd_Click(sender As Object, e As EventArgs) Handles PrcAdd.Click
        Dim FileOpen As OpenFileDialog = New OpenFileDialog()
        FileOpen.Filter = "All Supported Formats|*.bmp;*.emf;*.gif;*.ico;*.jpg;*.png;*.tif;*.wmf|Windows Bitmap (*.bmp)|*.bmp|Enhanced Metafile (*.emf)|*.emf|CompuServe Gif (*.gif)|*.gif|Windows Icon (*.ico)|*.ico|Joint Photographic Experts Group (*.jpg)|*.jpg|Portable Network Graphics (*.png)|*.png|Tagged Image File (*.tif)|*.tif|Windows Metafile (*.wmf)|*.wmf"
        FileOpen.Title = "Select Image File"
        FileOpen.Multiselect = True

        If FileOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
            For Each File As String In FileOpen.FileNames
                ' The two status columns start blank and are filled in by Accept.
                PrcGrd.Rows.Add(New Object() {File, "", ""})
            Next
        End If
    End Sub

    Private Sub PrcClr_Click(sender As Object, e As EventArgs) Handles PrcClr.Click
        PrcGrd.Rows.Clear()
    End Sub

    Private Sub TbrNew_Click(sender As Object, e As EventArgs) Handles TbrNew.Click
        ' Same as PrcClr, starting a new batch by emptying the grid.
        PrcGrd.Rows.Clear()
    End Sub

    Private Sub TvsSel_Click(sender As Object, e As EventArgs) Handles TvsSel.Click
        Dim FileOpen As OpenFileDialog = New OpenFileDialog()
        FileOpen.Filter = "ToolPac Vectorize Settings (*.tvs)|*.tvs"
        FileOpen.Title = "Select Settings File"
        FileOpen.InitialDirectory = My.Application.Info.DirectoryPath + "\Data"
        FileOpen.RestoreDirectory = True
        If FileOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TvsFil.Text = FileOpen.FileName
        End If
    End Sub
End Class
