' Loads a multi-page TIFF fax, lists its frames with their pixel sizes, and shows a preview of
' whichever single page is selected. The preview saves that frame to a temporary PNG and loads it
' from there. Insertion saves each selected frame as its own PNG beside the TIFF and adds it to
' the current drawing, starting at a picked upper-left point. Each successful insert moves that
' point across or down for the next page. FaxFil is shared state set by loading, so preview and
' insertion both need a file to have been loaded first.
Imports System.Drawing.Imaging

Public Class ImgFax
    '
    Dim FaxFil As String
    ''' <summary>
    ''' Set only while the list is being selected after loading, so the preview handler skips
    ''' selection changes raised during that call.
    ''' </summary>
    Dim IsInit As Boolean
    ''' <summary>
    ''' The caption is captured on the first load only, so later loads replace the bracketed file
    ''' name rather than appending another one.
    ''' </summary>
    Dim ImgCap As String
    Dim ObjKey As String = "ImgFaxIns"
    '
    Private Sub FilLod_Click(sender As Object, e As EventArgs) Handles FilLod.Click
        '
        Dim FilDlg As OpenFileDialog = New OpenFileDialog
        '
        FilDlg.Filter = "Tagged Image File (*.tif)|*.tif"
        FilDlg.Title = "Select Image File"
        If FilDlg.ShowDialog = DialogResult.OK Then
            PagLst.Items.Clear()
            FaxFil = FilDlg.FileName
            If ImgCap Is Nothing Then ImgCap = ImgFrm.Text
            ImgFrm.Text = ImgCap & " [" & FaxFil & "]"
            Using Src As New Bitmap(FaxFil)
                Dim FraDim As New FrameDimension(Src.FrameDimensionsList(0))
                Dim FraTot As Integer = Src.GetFrameCount(FraDim)
                PagFrm.Text = "(" & FraTot & ") " & "Pages"
                For Fra As Integer = 0 To FraTot - 1
                    Src.SelectActiveFrame(FraDim, Fra)
                    ' The two-digit prefix is parsed back into a frame index by the preview
                    ' handler, e.g. "03: 1728 x 2200" maps to frame 2.
                    PagLst.Items.Add(Format(Fra + 1, "00") & ": " & Src.Width.ToString() & " x " & Src.Height.ToString())
                Next
            End Using
            ' Setting the index to 0 triggers a preview of page one while IsInit is still False.
            PagLst.SelectedIndex = 0
            IsInit = True
            SupGenForms.SelectAll(PagLst)
            IsInit = False
        End If
        '
    End Sub
    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub
    Private Sub ImgFax_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        '
        If Not PreImg.Image Is Nothing Then
            ' The preview image is loaded from a file, so disposing it here releases that file's
            ' lock.
            PreImg.Image.Dispose()
            PreImg.Image = Nothing
        End If
        '
    End Sub
    Private Sub InsPik_Click(sender As Object, e As EventArgs) Handles InsPik.Click
        '
        Dim CurWrk As GenTypeDef.PointXYZ
        Dim RefWrk As GenTypeDef.PointXYZ
        '
        Me.Hide()
        If AcdApp.PmtGetPoint("DS> Pick Initial Point (Upper Left Corner): " _
                                       , RefWrk, CurWrk, False, False) = True Then
            InsHor.Text = CurWrk.X.ToString().Trim
            InsVer.Text = CurWrk.Y.ToString().Trim
        End If
        Me.Show()
        '
    End Sub
    Private Sub InsSelected_Click(sender As Object, e As EventArgs) Handles InsSelected.Click
        '
        If PagLst.Items.Count > 0 Then
            '
            Dim AllFil As String
            Dim AllImg As Long
            Dim AllNme As String
            Dim AllPag As Short
            '
            Me.Cursor = Cursors.WaitCursor
            ' Page files take this base name plus a page suffix, e.g. scan.tif gives scan-01.png,
            ' scan-02.png in the same folder.
            AllNme = System.IO.Path.GetDirectoryName(FaxFil) & System.IO.Path.DirectorySeparatorChar & System.IO.Path.GetFileNameWithoutExtension(FaxFil)
            '   
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing", PagLst.Items.Count)
            Try
            Using Src As New Bitmap(FaxFil)
                Dim AllFra As GenTypeDef.DsImageX = New GenTypeDef.DsImageX
                ' The text boxes are converted implicitly, so non-numeric input throws here and
                ' the Finally block still resets the progress and cursor.
                AllFra.InsPnt.X = InsHor.Text
                AllFra.InsPnt.Y = InsVer.Text
                Dim FraDim As New FrameDimension(Src.FrameDimensionsList(0))
                '
                For AllPag = 0 To PagLst.Items.Count - 1
                    If PagLst.GetSelected(AllPag) = True Then
                        '
                        AllFil = AllNme & "-" & Format(AllPag + 1, "00") & ".png"
                        Src.SelectActiveFrame(FraDim, AllPag)
                        Src.Save(AllFil, System.Drawing.Imaging.ImageFormat.Png)
                        '
                        AllFra.ImgFil = AllFil
                        '           
                        AllFra.Width = Src.Width * InsScl.Text
                        AllFra.Height = Src.Height * InsScl.Text
                        AllImg = ZalvaVio.GenOther.ImageAddX("Current", AllFra)
                        ' The insertion point advances only after a successful add: rightward by
                        ' the width, or else downward by the height so pages stack below one
                        ' another.
                        If AllImg > -1 Then
                            If ArrAcr.Checked = True Then
                                AllFra.InsPnt.X += AllFra.Width
                            Else
                                AllFra.InsPnt.Y -= AllFra.Height
                            End If
                        End If
                    End If
                    ' Every list item bumps the progress, selected or not, matching the item count
                    ' given to ProgressInit.
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                Next
            End Using
            Finally
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
                Me.Cursor = Cursors.Default
            End Try
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Fax pages inserted, zoom extents may be necessary.", True)
        End If
        '
    End Sub
    Private Sub PagLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PagLst.SelectedIndexChanged
        '
        If IsInit = False AndAlso PagLst.SelectedItems.Count = 1 Then
            Using Src As New Bitmap(FaxFil)
                Dim Cur As Short = CInt(Mid(PagLst.Text, 1, 2)) - 1
                Dim FraDim As New FrameDimension(Src.FrameDimensionsList(0))
                ' One fixed temp file is reused for every preview. Disposing the previous image
                ' first frees the file lock so the save can overwrite it.
                Dim LodTst As String = System.IO.Path.GetTempPath() & "tempfile.png"
                '
                If Not PreImg.Image Is Nothing Then
                    PreImg.Image.Dispose()
                    PreImg.Image = Nothing
                End If
                '
                Src.SelectActiveFrame(FraDim, Cur)
                Src.Save(LodTst, System.Drawing.Imaging.ImageFormat.Png)
                PreImg.Image = Image.FromFile(LodTst)
            End Using
        End If
    End Sub
 
End Class
