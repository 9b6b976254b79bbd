''' <summary>
''' Splits an image into a grid of tiles and saves each tile as its own file beside the source.
''' Loading a file keeps the untouched pixels in WrkBmp and shows a preview copy, TmpBmp, in PreImg.
''' SplLst holds split positions as "H:00000" (row boundaries) and "V:00000" (column boundaries)
''' strings, which the even-spacing, nudge and delete buttons edit, each followed by DrawLines
''' repainting red guide lines on the preview. Accept_Click turns the list into row and column spans
''' and cuts WrkBmp into rows × columns files. Closing the form disposes both bitmaps.
''' </summary>
Public Class ImgSplit
    ''' <summary>
    ''' TmpBmp carries the guide lines; WrkBmp stays clean and is the only bitmap cut and saved.
    ''' </summary>
    Dim TmpBmp As Bitmap
    Dim WrkBmp As Bitmap
    Dim FilNam As String
    ''' <summary>
    ''' Key handed to ShowHelp by Help_Click.
    ''' </summary>
    Dim ObjKey As String = "ImgSplMul"

#Region "Buttons"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If SplLst.Items.Count > 0 Then
            ' Prepare lists
            Dim HorStr As Integer = 0
            Dim VerStr As Integer = 0
            Dim HorLst As New List(Of String)
            Dim VerLst As New List(Of String)

            ' Spans follow list order, so each kind's positions are expected ascending, as
            ' AppSpl_Click adds them.
            For Each ItmVal As String In SplLst.Items
                Dim ItmPar() = ItmVal.Split(New Char() {":"c})
                Dim ItmEnd As Integer = CType(ItmPar(1), Integer)

                If ItmPar(0) = "H" Then
                    HorLst.Add(HorStr.ToString + "," + ItmEnd.ToString)
                    HorStr = ItmEnd + 1
                Else
                    VerLst.Add(VerStr.ToString + "," + ItmEnd.ToString)
                    VerStr = ItmEnd + 1
                End If
            Next

            ' Closes the final span at the last pixel row or column; with no H entries the single
            ' row span covers the whole height.
            HorLst.Add(HorStr.ToString + "," + (WrkBmp.Height - 1).ToString)
            VerLst.Add(VerStr.ToString + "," + (WrkBmp.Width - 1).ToString)

            ' Get file path info
            Dim SplDir As String = IO.Path.GetDirectoryName(FilNam)
            Dim BasNam As String = IO.Path.GetFileNameWithoutExtension(FilNam)
            Dim ExtNam As String = IO.Path.GetExtension(FilNam)

            ' One progress step per tile, rows times columns.
            ProgressInit(ActEdt(), "Processing: ", HorLst.Count * VerLst.Count)

            For HorCt As Int16 = 0 To (HorLst.Count - 1)
                Dim HorPar() = HorLst(HorCt).Split(New Char() {","c})
                Dim HorBeg As Integer = CType(HorPar(0), Integer)
                Dim HorEnd As Integer = CType(HorPar(1), Integer)

                For VerCt As Int16 = 0 To (VerLst.Count - 1)
                    Dim VerPar() = VerLst(VerCt).Split(New Char() {","c})
                    Dim VerBeg As Integer = CType(VerPar(0), Integer)
                    Dim VerEnd As Integer = CType(VerPar(1), Integer)

                    ' Get bitmap
                    Dim SplRct As Rectangle = New Rectangle(VerBeg, HorBeg, VerEnd - VerBeg + 1, HorEnd - HorBeg + 1)
                    Using SplImg As Bitmap = WrkBmp.Clone(SplRct, WrkBmp.PixelFormat)
                        ' Tiles are named by one-based row and column, such as "photo
                        ' (R01-C02).jpg", with the extension lower-cased.
                        Dim SplFil As String = SplDir + "\" + BasNam + " (R" + Format(HorCt + 1, "00") + "-C" + Format(VerCt + 1, "00") + ")" + ExtNam.ToLower
                        ' Saved in the source's own format rather than by the file extension.
                        SplImg.Save(SplFil, WrkBmp.RawFormat)
                    End Using

                    ProgressBump(ActEdt())
                Next
            Next

            ProgressStop(ActEdt())
            Close()
        Else
            MsgBox("Nothing to do!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Text)
        End If
    End Sub

    Private Sub AppSpl_Click(sender As Object, e As EventArgs) Handles AppSpl.Click
        If WrkBmp Is Nothing Then Exit Sub

        SplLst.Items.Clear()

        ' Text converts implicitly and CInt rounds; height 100 with 3 rows gives 33, so the loop
        ' tries 33, 66 and 99.
        Dim RowLen As Integer = CInt(WrkBmp.Height / RowPop.Text)
        Dim ColLen As Integer = CInt(WrkBmp.Width / ColPop.Text)

        For SplVal = RowLen To WrkBmp.Height Step RowLen
            ' Positions within two pixels of the edge are skipped, so 99 is dropped above and two
            ' splits make three rows.
            If SplVal < (WrkBmp.Height - 2) Then
                SplLst.Items.Add("H:" & Format(SplVal, "00000"))
            End If
        Next

        For SplVal = ColLen To WrkBmp.Width Step ColLen
            If SplVal < (WrkBmp.Width - 2) Then
                SplLst.Items.Add("V:" & Format(SplVal, "00000"))
            End If
        Next

        DrawLines()
    End Sub

    Private Sub FilOpn_Click(sender As Object, e As EventArgs) Handles FilOpn.Click
        Using FilDlg As OpenFileDialog = New OpenFileDialog
            FilDlg.Filter = SupExtImage.ImageFilters()
            FilDlg.Title = "Select Image File"

            If FilDlg.ShowDialog = DialogResult.OK Then
                FilNam = FilDlg.FileName
                ' The old bitmap is disposed only after the new one loads, so a failed load leaves
                ' WrkBmp as it was.
                Dim OldBmp As Bitmap = WrkBmp
                WrkBmp = New Bitmap(FilNam)
                If OldBmp IsNot Nothing Then OldBmp.Dispose()

                ' Clear the old stuff
                If PreImg.Image IsNot Nothing Then
                    PreImg.Image.Dispose()
                    PreImg.Image = Nothing
                End If
                SplLst.Items.Clear()

                ' Draw the work bitmap
                TmpBmp = New Bitmap(WrkBmp.Width, WrkBmp.Height)
                Using Grf As Graphics = Graphics.FromImage(TmpBmp)
                    Grf.DrawImage(WrkBmp, 0, 0)
                End Using
                PreImg.Image = TmpBmp

                ' Show file name and size
                PreFrm.Text = " " + IO.Path.GetFileNameWithoutExtension(FilNam) + " (" + WrkBmp.Width.ToString + "x" + WrkBmp.Height.ToString + ")"
            End If
        End Using
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub

#End Region

    Private Sub DrawLines()
        If TmpBmp IsNot Nothing Then
            ' Line width is 0.25% of the image width, at least 1; a 2000 pixel wide image gets 5.
            Using LinPen As New Pen(Color.Red, Math.Max(1, (WrkBmp.Width * 0.0025)))

            Using Grf As Graphics = Graphics.FromImage(TmpBmp)
                ' Repainting the source first erases lines from the previous call.
                Grf.DrawImage(WrkBmp, 0, 0)
                For Each ItmVal As String In SplLst.Items
                    Dim ItmPar() = ItmVal.Split(New Char() {":"c})
                    If ItmPar(0) = "H" Then
                        Dim LinPos As Single = CType(ItmPar(1), Single)
                        Grf.DrawLine(LinPen, 0, LinPos, TmpBmp.Width, LinPos)
                    Else
                        Dim LinPos As Single = CType(ItmPar(1), Single)
                        Grf.DrawLine(LinPen, LinPos, 0, LinPos, TmpBmp.Height)
                    End If
                Next
            End Using
            End Using
        End If

        PreImg.Refresh()
    End Sub

    Private Sub ImgSplit_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If TmpBmp IsNot Nothing Then
            TmpBmp.Dispose()
            TmpBmp = Nothing
        End If

        If WrkBmp IsNot Nothing Then
            WrkBmp.Dispose()
            WrkBmp = Nothing
        End If
    End Sub

    Private Sub ImgSplit_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Offers 1 to 99 rows and columns, defaulting to 2 each.
        For ItmCnt As Int16 = 1 To 99
            RowPop.Items.Add(ItmCnt.ToString)
            ColPop.Items.Add(ItmCnt.ToString)
        Next

        RowPop.Text = 2
        ColPop.Text = 2
    End Sub

    Private Sub ValDel_Click(sender As Object, e As EventArgs) Handles ValDel.Click
        If SplLst.SelectedIndex > -1 Then
            ' Removing a split merges the two tiles on either side of it.
            SplLst.Items.RemoveAt(SplLst.SelectedIndex)
            DrawLines()
        End If
    End Sub

    Private Sub ValDec_Click(sender As Object, e As EventArgs) Handles ValDec.Click
        ValChange(-1)
    End Sub

    Private Sub ValInc_Click(sender As Object, e As EventArgs) Handles ValInc.Click
        ValChange(1)
    End Sub

    ''' <summary>
    ''' Moves the selected split by ChgAmt pixels; the new value is kept only if it lies more than
    ''' 10 pixels from both edges, so with height 500 H:00489 plus 1 stays unchanged, though the
    ''' preview is still redrawn.
    ''' </summary>
    Private Sub ValChange(ChgAmt As Int16)
        If SplLst.SelectedIndex > -1 Then
            Dim ItmPar() = SplLst.Text.Split(New Char() {":"c})
            Dim ItmVal As Integer = CInt(CType(ItmPar(1), Single)) + ChgAmt
            If ItmPar(0) = "H" Then
                If ItmVal > 10 And ItmVal < WrkBmp.Height - 10 Then SplLst.Items(SplLst.SelectedIndex) = "H:" & Format(ItmVal, "00000")
            Else
                If ItmVal > 10 And ItmVal < WrkBmp.Width - 10 Then SplLst.Items(SplLst.SelectedIndex) = "V:" & Format(ItmVal, "00000")
            End If

            DrawLines()
        End If
    End Sub
End Class
