Imports System.Drawing.Imaging
Imports System.IO
Public Class ImgFax

    Private FaxFil As String                                            ' Fax image file name
    Private IsInit As Boolean                                           ' Initialization indicator
    Private ObjKey As String = "ImgFaxIns"
    Private ImgTxt As String                                            ' Image frame base caption

    Private Sub FilLod_Click(sender As Object, e As EventArgs) Handles FilLod.Click

        Dim DlgOpn As New OpenFileDialog                                ' Open file dialog box

        DlgOpn.Filter = "Tagged Image File (*.tif)|*.tif"               ' Filter
        DlgOpn.Title = "Select Image File"                              ' Title

        If DlgOpn.ShowDialog() <> DialogResult.OK Then Exit Sub         ' Load drawing file, exit if cancel selected
        PagLst.Items.Clear()                                            ' Clear pages list
        FaxFil = DlgOpn.FileName                                        ' Get file name
        If ImgTxt Is Nothing Then ImgTxt = ImgFrm.Text                  ' Keep base caption
        ImgFrm.Text = ImgTxt & " [" & FaxFil & "]"                      ' Set image file name

        Using FaxBmp As New Bitmap(FaxFil)                              ' File bitmap

            Dim FrmDim = New FrameDimension(FaxBmp.FrameDimensionsList(0)) ' Frames Dimenion
            Dim FrmCnt As Integer = FaxBmp.GetFrameCount(FrmDim)        ' Get number of frames
            PagFrm.Text = "(" & FrmCnt & ") Pages"                      ' Number of pages
            For Ind As Integer = 0 To FrmCnt - 1                        ' Loop through frames
                FaxBmp.SelectActiveFrame(FrmDim, Ind)                   ' Select frame
                PagLst.Items.Add(Format(Ind + 1, "00") & ": " &         ' Add to pages list
                                 FaxBmp.Width.ToString & " x " &
                                 FaxBmp.Height.ToString)
            Next Ind                                                    ' Loop thru frames

        End Using                                                       ' Done with bitmap file

        ' This runs before IsInit is set, so page 1 is previewed; the flag then keeps the preview
        ' from reloading while every page gets selected.
        PagLst.SelectedIndex = 0                                        ' Select "Page 1"
        IsInit = True                                                   ' Inititalizing
        SelectAll(PagLst) : IsInit = False                              ' Select all pages

    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click

        ShowHelp(ActEdt(), ObjKey)

    End Sub

    Private Sub ImgFax_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' This releases the preview image and its lock on the temp file.
        If PreImg.Image Is Nothing = False Then PreImg.Image.Dispose() : PreImg.Image = Nothing

    End Sub

    Private Sub InsPik_Click(sender As Object, e As EventArgs) Handles InsPik.Click

        Dim UsrPntORC As PointXYZ                                       ' Initial point

        ' The dialog is hidden so the point can be picked in the drawing; the fields change only
        ' if the pick succeeds.
        Me.Hide()                                                       ' Hide dialog
        If PmtGetPoint("DS> Pick Initial Point (Upper Left Corner): ", Nothing, UsrPntORC, False, False) Then
            InsHor.Text = UsrPntORC.X.ToString.Trim : InsVer.Text = UsrPntORC.Y.ToString.Trim
        End If
        Me.Show()                                                       ' Redisplay

    End Sub

    Private Sub InsSelected_Click(sender As Object, e As EventArgs) Handles InsSelected.Click

        Dim ImgDat As DsImageX                                          ' Image data
        Dim FaxFilNam As String                                         ' Fax file name

        If PagLst.Items.Count <= 0 Then Exit Sub                        ' Exit if no pages to process
        Me.Cursor = Cursors.WaitCursor                                  ' Show wait cursor
        FaxFilNam = Path.GetDirectoryName(FaxFil) & "\" & Path.GetFileNameWithoutExtension(FaxFil) ' Build path to fax file
        ProgressInit(ActEdt(), "Processing", PagLst.Items.Count)        ' Initialize progress bar
        Try

        Using FaxBmp As New Bitmap(FaxFil)                              ' File bitmap

            ImgDat = New DsImageX                                       ' Create new image data
            With ImgDat                                                 ' With image insertion data
                ' CDbl uses the current culture and throws on non-numeric text.
                .InsPnt.X = CDbl(InsHor.Text)                           ' X Point
                .InsPnt.Y = CDbl(InsVer.Text)                           ' Y Point
            End With                                                    ' Done with insertion insert data

            Dim FrmDim = New FrameDimension(FaxBmp.FrameDimensionsList(0)) ' Frames Dimensions
            Dim ImgFil As String                                        ' Image file name

            For PagIdx As Int16 = 0 To PagLst.Items.Count - 1           ' Loop through selected pages

                If PagLst.GetSelected(PagIdx) = True Then               ' Insert figure if selected
                    ' Each page is written beside the fax file, for example "fax-03.png" for page
                    ' 3, replacing any file with that name.
                    ImgFil = FaxFilNam & "-" & Format(PagIdx + 1, "00") & ".png" ' Temp image files
                    FaxBmp.SelectActiveFrame(FrmDim, PagIdx)            ' Select frame
                    FaxBmp.Save(ImgFil, ImageFormat.Png)                ' Save to file
                    ImgDat.ImgFil = ImgFil                              ' Image file
                    ' The size is the pixel count times the scale; for example, 1728 px at a scale
                    ' of 0.5 gives 864 drawing units.
                    ImgDat.Width = FaxBmp.Width * CDbl(InsScl.Text)     ' Width
                    ImgDat.Height = FaxBmp.Height * CDbl(InsScl.Text)   ' Height
                    If ImageAddX("Current", ImgDat) > -1 Then
                        ' The insertion point is the upper-left corner, so "Across" moves right by
                        ' the width and "Down" moves down by the height. The point moves only when
                        ' ImageAddX returns a value above -1, so a page that fails leaves no gap.
                        If ArrAcr.Checked = True Then                   ' Increment insertion point by width
                            ImgDat.InsPnt.X += ImgDat.Width
                        Else                                            ' Increment insertion point by height
                            ImgDat.InsPnt.Y -= ImgDat.Height
                        End If
                    End If
                End If
                ' The progress bar is bumped for every list item, selected or not, to match the
                ' count given to ProgressInit.
                ProgressBump(ActEdt())                                  ' Bump progress bar

            Next PagIdx                                                 ' Next page

        End Using                                                       ' Done with bitmap file
        Finally
            ProgressStop(ActEdt())                                      ' Close progress bar
            Me.Cursor = Cursors.Default                                 ' Reset cursor
        End Try
        EchoString(ActEdt, "DS> Fax pages inserted, zoom extents may be necessary.", True)

    End Sub

    Private Sub PagLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PagLst.SelectedIndexChanged

        If IsInit = True Then Exit Sub                                  ' If initializing
        ' The preview only loads when exactly one page is selected; with none or several, the last
        ' preview stays.
        If PagLst.SelectedItems.Count <> 1 Then Exit Sub                ' Exit if more than one selected

        Using FaxBmp As New Bitmap(FaxFil)                              ' File bitmap

            ' The page number comes from the two-digit prefix written into each list item when the
            ' file is loaded, so that format must not change.
            Dim PagIdx As Int16 = CInt(Mid(PagLst.Text, 1, 2)) - 1      ' Page index
            Dim FrmDim = New FrameDimension(FaxBmp.FrameDimensionsList(0)) ' Frames Dimenion
            Dim ImgFil As String = Path.GetTempPath() + "tempfile.png"  ' Temporary image file

            If PreImg.Image Is Nothing = False Then PreImg.Image.Dispose() : PreImg.Image = Nothing
            FaxBmp.SelectActiveFrame(FrmDim, PagIdx)
            FaxBmp.Save(ImgFil, ImageFormat.Png)
            ' Image.FromFile keeps the temp file locked until the image is disposed, so the
            ' previous preview is disposed above before the same file is overwritten.
            PreImg.Image = Image.FromFile(ImgFil)

        End Using                                                       ' Done with bitmap file

    End Sub

End Class
