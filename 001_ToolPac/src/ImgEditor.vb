' Runs a raster image editor form that loads a picture from a file, the clipboard or an image
' picked in the current drawing, edits it, and writes it back to disk. Under the BRXAPP symbol it
' imports one CAD platform's namespaces and otherwise the AutoCAD ones. Menu, toolbar and mouse
' handlers all work on the bitmap held by PicBox. Before every change they push a copy onto the
' BakCol stack, which undo pops and which is cleared when a new file or drawing image is loaded.
' The DisMod toggle picks between zoom-to-fit viewing and actual-size editing with pan, point,
' line and rectangle tools.
#If BRXAPP Then
Imports BrxMgd
Imports BrxApp
Imports Teigha.Runtime
#Else
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
#End If
Imports System.IO

''' <summary>
''' Undo copies in BakCol are owned by this form, so every path that drops them has to dispose them
''' as well.
''' </summary>
Public Class ImgEditor
    ''' <summary>
    ''' Picture box point where a pan drag began; MouseMove measures the drag distance from here.
    ''' </summary>
    Private PanBeg As Point
    Private FilNam As String
    ''' <summary>
    ''' Undo stack: each editing handler adds a full copy of the image before it changes anything,
    ''' and the last entry is the most recent state.
    ''' </summary>
    Private BakCol As New List(Of Bitmap)

    ''' <summary>
    ''' True between MouseDown and MouseUp in line mode, while a rubber-band line is shown on
    ''' screen.
    ''' </summary>
    Private LinAct As Boolean
    ''' <summary>
    ''' True between MouseDown and MouseUp in rectangle mode, while a dashed rubber-band frame is
    ''' shown.
    ''' </summary>
    Private RecAct As Boolean

    Private BegScr As Point 'start up/rt screen coordinates
    Private EndScr As Point 'end down/dn screen coordinates

    Private BegPic As Point 'start up/rt picturebox coordinates
    Private EndPic As Point 'end down/dn picturebox coordinates

    Private ScrRec As Rectangle 'screen rectangle for user input drawing

    ''' <summary>
    ''' Last mouse position in image pixels, from ToImagePoint; fill and make-transparent act on
    ''' this pixel.
    ''' </summary>
    Private CurPos As Point 'current cursor position
    Private CurCol As Color = Color.Black 'current color
    Private CurWid As Single 'current line width

    ''' <summary>
    ''' Passed as the registry subkey for the stored color tolerance and as the key for the help
    ''' topic.
    ''' </summary>
    Private ObjKey As String

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub ClearBackups()
        ' Walks from the end so RemoveAt never shifts an entry that has not been visited yet; each
        ' bitmap is disposed before its reference is dropped.
        For idx As Integer = BakCol.Count - 1 To 0 Step -1
            BakCol(idx).Dispose()
            BakCol.RemoveAt(idx)
        Next
        BakCol.Clear()
    End Sub

    ''' <summary>
    ''' Shows nImg in place of the current image and disposes the one it replaces.
    ''' </summary>
    Private Sub SwapImage(nImg As Image)
        Dim oImg As Image = PicBox.Image
        PicBox.Image = nImg
        If oImg IsNot Nothing AndAlso oImg IsNot nImg Then oImg.Dispose()
    End Sub

    ''' <summary>
    ''' Maps a picture box point to a bitmap pixel. At actual size they are the same; zoomed to fit,
    ''' the image is scaled and centred in the box.
    ''' </summary>
    Private Function ToImagePoint(p As Point) As Point
        If PicBox.Image Is Nothing OrElse PicBox.SizeMode <> PictureBoxSizeMode.Zoom Then Return p
        ' The fit scale is the smaller of the two ratios, so the whole image fits. For a 400x300
        ' client area and an 800x400 image, scl is min(0.5, 0.75) = 0.5.
        Dim scl As Single = Math.Min(CSng(PicBox.ClientSize.Width) / PicBox.Image.Width, CSng(PicBox.ClientSize.Height) / PicBox.Image.Height)
        If scl <= 0 Then Return p
        ' The letterbox margin is half the unused space. In the example, offX = (400-400)/2 = 0
        ' and offY = (300-200)/2 = 50, so box point (100,150) maps to pixel (200,200). Points in
        ' the margin map outside the image, and callers reject them with their bounds checks.
        Dim offX As Single = (PicBox.ClientSize.Width - PicBox.Image.Width * scl) / 2
        Dim offY As Single = (PicBox.ClientSize.Height - PicBox.Image.Height * scl) / 2
        Return New Point(CInt(Math.Floor((p.X - offX) / scl)), CInt(Math.Floor((p.Y - offY) / scl)))
    End Function

    Private Sub ClpPst_Click(sender As Object, e As EventArgs) Handles ClpPst.Click
        If My.Computer.Clipboard.ContainsImage Then
            Cursor = Cursors.WaitCursor : DoEvents()
            ' The image being replaced goes on the undo stack first, so undo can bring it back;
            ' the stack is not cleared as it is when a file is loaded.
            BakCol.Add(New Bitmap(PicBox.Image))
            PicBox.Image = My.Computer.Clipboard.GetImage
            ShowImgInfo()
            ' Called with Nothing only to reapply the layout for the current DisMod state to the
            ' new image.
            DisMod_Click(Nothing, Nothing)
            ' Blank file name, so the save dialog opens with no suggested name.
            FilNam = "" : ImgSav.Enabled = True
            Cursor = Cursors.Default : DoEvents()
        Else
            MsgBox("Clipboard Does Not Contain Image", vbOKOnly + vbExclamation, Me.Text)
        End If
    End Sub

    Private Sub DisMod_Click(sender As Object, e As EventArgs) Handles DisMod.Click
        If DisMod.Checked Then
            ' Actual-size mode: the box takes the image's size inside the scrolling panel, so
            ' mouse coordinates equal pixel coordinates and the drawing tools can be used. Pan is
            ' selected again each time.
            PicBox.SizeMode = PictureBoxSizeMode.AutoSize
            PicBox.Dock = DockStyle.None
            PicBox.Left = 0
            PicBox.Top = 0
            PicPan.AutoScroll = True
            ModPan.Enabled = True : ModPan.Checked = True
            ModPnt.Enabled = True : ModPnt.Checked = False
            ModLin.Enabled = True : ModLin.Checked = False
            ModRec.Enabled = True : ModRec.Checked = False
            PicBox.Cursor = Cursors.Hand
        Else
            ' Fit mode: the image is zoomed to fill the panel, and the drawing tools are disabled
            ' because box coordinates no longer equal pixels.
            PicBox.SizeMode = PictureBoxSizeMode.Zoom
            PicBox.Dock = DockStyle.Fill
            PicPan.AutoScroll = False
            ModPan.Enabled = False : ModPan.Checked = False
            ModPnt.Enabled = False : ModPnt.Checked = False
            ModLin.Enabled = False : ModLin.Checked = False
            ModRec.Enabled = False : ModRec.Checked = False
            PicBox.Cursor = Cursors.Cross
        End If
    End Sub

    Private Sub DrwCol_Click(sender As Object, e As EventArgs) Handles DrwCol.Click
        Using colDlg As New ColorDialog
            colDlg.ShowHelp = False
            colDlg.Color = CurCol
            If colDlg.ShowDialog = DialogResult.OK Then
                CurCol = colDlg.Color
                DrwCol.BackColor = CurCol
            End If
        End Using
    End Sub

    Private Sub DrwWid_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DrwWid.SelectedIndexChanged
        ' The width list holds numbers; the value becomes the pen width for line and rectangle
        ' drawing.
        CurWid = CSng(DrwWid.Text)
    End Sub

    Private Sub ImgOpn_Click(sender As Object, e As EventArgs) Handles ImgOpn.Click
        Using fDlg As New OpenFileDialog
            fDlg.Filter = ImageFilters()
            fDlg.Title = "Select Image File"
#If ZCAD Then
            SetZcadStyles(fDlg)
#End If
            If fDlg.ShowDialog = DialogResult.OK Then
                FilNam = fDlg.FileName
                Text = "ToolPac Image Editor [" & FilNam & "]"
                Cursor = Cursors.WaitCursor : DoEvents()
                ' The file is copied into a memory stream, so the file handle is released when the
                ' Using block ends. The memory stream is kept open because GDI+ needs the source
                ' stream for as long as the image exists. ReadWrite sharing lets the file be read
                ' even when another process has it open for writing.
                Using fStr As New FileStream(FilNam, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    Dim MemStr As New MemoryStream : fStr.CopyTo(MemStr) : PicBox.Image = Image.FromStream(MemStr)
                    fStr.Close()
                End Using
                ShowImgInfo()
                DisMod_Click(Nothing, Nothing)
                Cursor = Cursors.Default : DoEvents()
                ' A new document starts with an empty undo stack, so undo cannot return to the
                ' previous file.
                ClearBackups() : ImgSav.Enabled = True
            End If
        End Using
    End Sub

    Private Sub ImgPik_Click(sender As Object, e As EventArgs) Handles ImgPik.Click

        'ensure that there is at least one image in current drawing
        If HasImages(ActEdt()) Then
            ' The form is hidden while the user picks an image object in the drawing, and shown
            ' again afterwards whether or not the pick succeeded.
            Me.Hide()

            Dim retVal As Long = 0 : Dim objPnt As New PointXYZ
            Dim msgStr As String = "DS> Select Image: "
            Dim kwdStr As String = "IMAGE" : Dim selKey As String = ""

            If AcdApp.PmtGetObject(msgStr, retVal, objPnt, kwdStr, selKey) Then
                Dim objPrp As Dictionary(Of String, String) = ObjPropertiesX(retVal)
                ' Only raster types listed in ImageExtensions are loaded from the image's source
                ' file; anything else is reported by its type.
                If ImageExtensions().Contains(objPrp("FileType")) Then
                    FilNam = objPrp("SourceFile")
                    Text = "ToolPac Image Editor [" & FilNam & "]"
                    Cursor = Cursors.WaitCursor : DoEvents()
                    Using fStr As New FileStream(FilNam, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                        Dim MemStr As New MemoryStream : fStr.CopyTo(MemStr) : PicBox.Image = Image.FromStream(MemStr)
                        fStr.Close()
                    End Using
                    ShowImgInfo()
                    DisMod_Click(Nothing, Nothing)
                    Cursor = Cursors.Default : DoEvents()
                    ClearBackups() : ImgSav.Enabled = True
                Else
                    MsgBox("Unsupported Image Type [" & objPrp("FileType") & "]", vbOKOnly + vbExclamation, "ToolPac Imaging")
                End If
            End If
            Me.Show()
        Else
            MsgBox("Current Drawing Contains No Images!", vbOKOnly + vbExclamation, Text)
        End If
    End Sub

    Private Sub ImgSav_Click(sender As Object, e As EventArgs) Handles ImgSav.Click
        Using fDlg As New SaveFileDialog
            fDlg.Filter = ImageFilters()
            fDlg.Title = "Specify Image File"
#If ZCAD Then
            SetZcadStyles(fDlg)
#End If
            ' The current name is offered only when one is known, for example not after a paste.
            fDlg.FileName = IIf(SupExtStrings.IsValid(FilNam), FilNam, "")
            If fDlg.ShowDialog = DialogResult.OK Then
                Cursor = Cursors.WaitCursor : DoEvents()
                FilNam = fDlg.FileName
                ' The image is unloaded from the drawing before its file is overwritten and
                ' reloaded afterwards, so the drawing shows the new contents.
                RasterUnloadX(FilNam)
                Dim bakFil As String = FilNam & ".bak"
                ' Any earlier backup is removed first because File.Copy will not overwrite;
                ' File.Delete does not fail when the file is missing. The previous file contents
                ' become the .bak copy.
                IO.File.Delete(bakFil)
                If IO.File.Exists(FilNam) Then
                    IO.File.Copy(FilNam, bakFil)
                End If
                ' The encoder is chosen from the extension of the chosen name, not from the format
                ' the image was loaded in.
                PicBox.Image.Save(FilNam, FormatByExt(IO.Path.GetExtension(FilNam)))
                RasterReloadX(FilNam)
                Text = "ToolPac Image Editor [" & FilNam & "]"
                Cursor = Cursors.Default : DoEvents()
            End If
        End Using
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If BakCol.Count > 0 Then
            ClearBackups()
        End If
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The box starts empty and zero-sized until an image is loaded; pan mode is the initial
        ' tool.
        PicBox.Width = 0 : PicBox.Height = 0
        ModPan_Click(Nothing, Nothing)
        ImgSav.Enabled = False
        DrwWid.Text = "1"
    End Sub

    Private Sub MnuAng_Click(sender As Object, e As EventArgs) Handles MnuAng.Click
        Dim retVal As String = InputWindow("Enter (CounterClockwise) Rotation Angle Value (0-360)", "Image Rotate", "0")
        If SupExtStrings.IsValid(retVal) Then
            ' A value of "0" changes nothing, so no undo copy is made for it.
            If retVal <> "0" AndAlso IsNumeric(retVal) Then
                BakCol.Add(New Bitmap(PicBox.Image))
                ' RotateCenter returns a new bitmap with the corners filled white. A clone is
                ' shown because nBmp is disposed when the Using block ends, and SwapImage disposes
                ' the previous image.
                Using nBmp As Bitmap = RotateCenter(DirectCast(PicBox.Image, Bitmap), CSng(retVal), Color.White)
                    SwapImage(DirectCast(nBmp.Clone, Image))
                End Using
                ShowImgInfo()
            End If
        End If
    End Sub

    Private Sub MnuClk_Click(sender As Object, e As EventArgs) Handles MnuClk.Click
        BakCol.Add(New Bitmap(PicBox.Image))
        ' RotateFlip works on the displayed image in place, so the box is refreshed by hand, and
        ' the width and height shown in the status bar are swapped.
        PicBox.Image.RotateFlip(RotateFlipType.Rotate90FlipNone)
        PicBox.Refresh() : ShowImgInfo()
    End Sub

    Private Sub MnuCcw_Click(sender As Object, e As EventArgs) Handles MnuCcw.Click
        BakCol.Add(New Bitmap(PicBox.Image))
        PicBox.Image.RotateFlip(RotateFlipType.Rotate270FlipNone)
        PicBox.Refresh() : ShowImgInfo()
    End Sub

    Private Sub MnuCrp_Click(sender As Object, e As EventArgs) Handles MnuCrp.Click
        BakCol.Add(New Bitmap(PicBox.Image))
        ' The Using disposes the old displayed image after its cropped clone has taken its place
        ' in the box.
        Using cBmp As Bitmap = DirectCast(PicBox.Image, Bitmap)
            AutoCrop(cBmp) : PicBox.Image = DirectCast(cBmp.Clone, Image)
        End Using
        ShowImgInfo()
    End Sub

    Private Sub MnuFil_Click(sender As Object, e As EventArgs) Handles MnuFil.Click
        'only active inside current image dimensions
        If CurPos.X >= 0 AndAlso CurPos.Y >= 0 AndAlso CurPos.X < PicBox.Image.Width AndAlso CurPos.Y < PicBox.Image.Height Then
            Using colDlg As New ColorDialog
                colDlg.ShowHelp = False
                colDlg.Color = Color.White
                If colDlg.ShowDialog = DialogResult.OK Then
                    BakCol.Add(New Bitmap(PicBox.Image))
                    With PicBox
                        ' FloodFill changes the displayed image in place, starting at CurPos.
                        FloodFill(.Image, colDlg.Color, CurPos)
                    End With
                End If
            End Using
        End If
    End Sub

    Private Sub MnuGra_Click(sender As Object, e As EventArgs) Handles MnuGra.Click
        BakCol.Add(New Bitmap(PicBox.Image))
        Using cBmp As Bitmap = DirectCast(PicBox.Image, Bitmap)
            GrayScale(cBmp) : PicBox.Image = DirectCast(cBmp.Clone, Image)
        End Using
    End Sub

    Private Sub MnuInv_Click(sender As Object, e As EventArgs) Handles MnuInv.Click
        BakCol.Add(New Bitmap(PicBox.Image))
        Using cBmp As Bitmap = DirectCast(PicBox.Image, Bitmap)
            ' Same pattern as grayscale: the filter runs on the displayed bitmap, a clone replaces
            ' it, and the original is disposed.
            SupGenImage.Negative(cBmp) : PicBox.Image = DirectCast(cBmp.Clone, Image)
        End Using
    End Sub

    Private Sub MnuScl_Click(sender As Object, e As EventArgs) Handles MnuScl.Click
        Dim nDlg As New ImgEditorScale
        nDlg.OrgWid.Text = PicBox.Image.Width.ToString
        nDlg.OrgHgt.Text = PicBox.Image.Height.ToString
        nDlg.ShowDialog()
        ' Scaling goes ahead only if the dialog returns OK; the new width and height are read from
        ' its absolute-size fields.
        If nDlg.DialogResult = DialogResult.OK Then
            BakCol.Add(New Bitmap(PicBox.Image))
            Using nBmp As Bitmap = ScaleRelative(DirectCast(PicBox.Image, Bitmap),
                                                 CInt(nDlg.AbsWid.Text), CInt(nDlg.AbsHgt.Text))
                SwapImage(DirectCast(nBmp.Clone, Image))
            End Using
            ShowImgInfo()
        End If
    End Sub

    Private Sub MnuTrn_Click(sender As Object, e As EventArgs) Handles MnuTrn.Click
        ' The target color is read from a copy, so the picked color is taken before any change is
        ' made.
        Using cBmp As New Bitmap(PicBox.Image)
            If CurPos.X >= 0 AndAlso CurPos.Y >= 0 AndAlso CurPos.X < PicBox.Image.Width AndAlso CurPos.Y < PicBox.Image.Height Then
                Dim chgCol As Color = cBmp.GetPixel(CurPos.X, CurPos.Y)

                'pre-populate with default tolerance from registry
                Dim colTol As String = CStr(RegGetValue("ToolPac", ObjKey, "ColTol", "0"))

                ' The last tolerance used is offered as the default and saved again when a valid
                ' value is entered.
                Dim retVal As String = InputWindow("Color Tolerance Value (0-255)", "Make Transparent", colTol)
                If SupExtStrings.IsValid(retVal) AndAlso IsNumeric(retVal) Then
                    BakCol.Add(New Bitmap(PicBox.Image))
                    Dim colValue As Integer = CInt(retVal)
                    'save value to registry
                    RegPutValue("ToolPac", ObjKey, "ColTol", retVal)
                    ' Pixels whose color is within the tolerance of the picked color are made
                    ' transparent in a new bitmap; a clone of it is shown.
                    Using rBmp As Bitmap = ReplacePixels(cBmp, chgCol, Color.Transparent, colValue)
                        PicBox.Image = DirectCast(rBmp.Clone, Image)
                    End Using
                End If
            End If
        End Using
    End Sub

    Private Sub ModPan_Click(sender As Object, e As EventArgs) Handles ModPan.Click
        ModPan.Checked = True
        ModPnt.Checked = False
        ModLin.Checked = False
        ModRec.Checked = False
        PicBox.Cursor = Cursors.Hand
    End Sub

    Private Sub ModPnt_Click(sender As Object, e As EventArgs) Handles ModPnt.Click
        ModPan.Checked = False
        ModPnt.Checked = True
        ModLin.Checked = False
        ModRec.Checked = False
        PicBox.Cursor = Cursors.Cross
    End Sub

    Private Sub ModLin_Click(sender As Object, e As EventArgs) Handles ModLin.Click
        ModPan.Checked = False
        ModPnt.Checked = False
        ModLin.Checked = True
        ModRec.Checked = False
        PicBox.Cursor = Cursors.Cross
    End Sub

    Private Sub ModRec_Click(sender As Object, e As EventArgs) Handles ModRec.Click
        ModPan.Checked = False
        ModPnt.Checked = False
        ModLin.Checked = False
        ModRec.Checked = True
        PicBox.Cursor = Cursors.Cross
    End Sub

    Private Sub PicBox_MouseDown(sender As Object, e As MouseEventArgs) Handles PicBox.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If ModPan.Checked Then
                ' Only the start point is stored; scrolling happens in MouseMove while the left
                ' button stays down.
                PanBeg = New Point(e.X, e.Y)
            ElseIf ModPnt.Checked Then
                BakCol.Add(New Bitmap(PicBox.Image))
                Using bmp As New Bitmap(PicBox.Image)
                    ' SetPixel takes e.X and e.Y as pixel coordinates, which holds because point
                    ' mode is only enabled in actual-size mode.
                    bmp.SetPixel(e.X, e.Y, CurCol)
                    SwapImage(bmp.Clone)
                End Using
            ElseIf ModLin.Checked Then
                LinAct = True
                ' Screen coordinates are kept for the reversible rubber band, which ControlPaint
                ' draws on screen, and box coordinates for drawing into the bitmap. Start and end
                ' begin equal so the first erase in MouseMove only covers a zero-length line.
                BegScr = MousePosition
                EndScr = BegScr
                BegPic = New Point(e.Location)
                EndPic = BegPic
            ElseIf ModRec.Checked Then
                RecAct = True
                BegScr = MousePosition
                EndScr = BegScr
                BegPic = New Point(e.Location)
                EndPic = BegPic
            End If
        End If
    End Sub

    Private Sub PicBox_MouseMove(sender As Object, e As MouseEventArgs) Handles PicBox.MouseMove
        ' The status readout is only shown in actual-size mode, where the mouse position is a real
        ' pixel; a copy of the image is made on each move to read that pixel's color.
        If PicBox.SizeMode = PictureBoxSizeMode.AutoSize AndAlso New Rectangle(0, 0, PicBox.Image.Width, PicBox.Image.Height).Contains(e.Location) Then
            StaCrd.Text = e.X.ToString & "," & e.Y.ToString
            Using MyDup As New Bitmap(PicBox.Image)
                Dim PckCol As Color = MyDup.GetPixel(e.X, e.Y)
                StaCol.BackColor = PckCol
                StaRgb.Text = PckCol.R.ToString & "," & PckCol.G.ToString & "," & PckCol.B.ToString
            End Using
        Else
            StaCrd.Text = ""
            StaCol.BackColor = ImgSta.BackColor
            StaRgb.Text = ""
        End If
        If ModPan.Checked Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim NewX As Integer = PanBeg.X - e.X
                Dim NewY As Integer = PanBeg.Y - e.Y
                ' AutoScrollPosition is read as negative offsets but set with positive ones, so
                ' subtracting adds the drag to the current scroll. With a scroll of 100 (read as
                ' -100), PanBeg.X 50 and e.X 30, NewX is 20 and the new scroll is 120.
                PicPan.AutoScrollPosition =
                    New Point(NewX - PicPan.AutoScrollPosition.X, NewY - PicPan.AutoScrollPosition.Y)
            End If
        ElseIf ModPnt.Checked Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' A snapshot is pushed on every move event while the button is down, so undo steps
                ' back one pixel at a time. Drags past the picture's edge draw nothing.
                If New Rectangle(0, 0, PicBox.Image.Width, PicBox.Image.Height).Contains(e.Location) Then
                    BakCol.Add(New Bitmap(PicBox.Image))
                    Using bmp As New Bitmap(PicBox.Image)
                        bmp.SetPixel(e.X, e.Y, CurCol)
                        SwapImage(bmp.Clone)
                    End Using
                End If
            End If
        ElseIf ModLin.Checked Then
            If LinAct Then
                ' Reversible drawing inverts the screen, so drawing the old line again erases it
                ' before the new one is drawn.
                ControlPaint.DrawReversibleLine(BegScr, EndScr, PicBox.BackColor)
                EndScr = MousePosition
                ControlPaint.DrawReversibleLine(BegScr, EndScr, PicBox.BackColor)
                EndPic = New Point(e.Location)
            End If
        ElseIf ModRec.Checked Then
            If RecAct Then
                ' The previous frame is rebuilt and drawn again to erase it, then a frame to the
                ' new mouse position is drawn.
                ScrRec = New Rectangle(BegScr.X, BegScr.Y, EndScr.X - BegScr.X, EndScr.Y - BegScr.Y)
                ControlPaint.DrawReversibleFrame(ScrRec, PicBox.BackColor, FrameStyle.Dashed)
                EndScr = MousePosition
                ScrRec = New Rectangle(BegScr.X, BegScr.Y, EndScr.X - BegScr.X, EndScr.Y - BegScr.Y)
                ControlPaint.DrawReversibleFrame(ScrRec, PicBox.BackColor, FrameStyle.Dashed)
                EndPic = New Point(e.Location)
            End If
        End If
        ' Updated for every move in either display mode, so context menu actions know the pixel
        ' under the cursor.
        CurPos = ToImagePoint(e.Location)
    End Sub
    Private Sub PicBox_MouseUp(sender As Object, e As MouseEventArgs) Handles PicBox.MouseUp
        If ModPan.Checked Then
            'do nothing here
        ElseIf ModPnt.Checked Then
            'do nothing here
        ElseIf ModLin.Checked Then
            If LinAct Then

                'add copy to undo stack
                BakCol.Add(New Bitmap(PicBox.Image))

                'erase old line frame
                ControlPaint.DrawReversibleLine(BegScr, EndScr, PicBox.BackColor)

                'draw new line upon image
                Using gImg As Graphics = Graphics.FromImage(PicBox.Image)
                    Using dPen As New Pen(CurCol, CurWid)
                        ' Drawing goes straight into the displayed image, so the refresh below is
                        ' needed to show it.
                        gImg.DrawLine(dPen, BegPic, EndPic)
                    End Using
                End Using
                ' Clearing the flag stops later mouse moves from drawing rubber bands until the
                ' next MouseDown.
                PicBox.Refresh() : LinAct = False
            End If
        ElseIf ModRec.Checked Then
            If RecAct Then

                'add copy to undo stack
                BakCol.Add(New Bitmap(PicBox.Image))

                'erase old rectangle frame
                ControlPaint.DrawReversibleFrame(ScrRec, PicBox.BackColor, FrameStyle.Dashed)

                'draw new rectangle upon image
                Using gImg As Graphics = Graphics.FromImage(PicBox.Image)
                    Using dPen As New Pen(CurCol, CurWid)
                        'draw new
                        Dim picX, picY As Single : Dim picW, picH As Single
                        picX = BegPic.X : picY = BegPic.Y
                        ' A drag up or left gives a negative width or height, which DrawRectangle
                        ' does not draw.
                        picW = EndPic.X - BegPic.X : picH = EndPic.Y - BegPic.Y
                        'corrections
                        If picW < 0 Then : picW = -picW : picX -= picW : End If
                        ' Negative sizes are flipped and the corner moved back. Start (50,80) to
                        ' end (20,30) gives a width of -30 and a height of -50, which become the
                        ' rectangle (20,30,30,50).
                        If picH < 0 Then : picH = -picH : picY -= picH : End If
                        Dim drwRec As New Rectangle(picX, picY, picW, picH)
                        gImg.DrawRectangle(dPen, drwRec)
                    End Using
                End Using
                PicBox.Refresh() : RecAct = False
            End If
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub

    Private Sub ShowImgInfo()

        'show dimensions
        StaDim.Text = PicBox.Image.Width.ToString & "x" & PicBox.Image.Height.ToString

        'show total pixels
        StaTot.Text = Format((PicBox.Image.Height * PicBox.Image.Width))

        'show pixel format
        Dim pxlVal As String = PicBox.Image.PixelFormat.ToString
        ' The tests are ordered and specific: "Format4bpp" is used rather than "4bpp" because
        ' "Format64bppArgb" also contains "4bpp" and would otherwise show as 4bit.
        If pxlVal.Contains("1bpp") Then
            StaBpp.Text = "1bit"
        ElseIf pxlVal.Contains("Format4bpp") Then
            StaBpp.Text = "4bit"
        ElseIf pxlVal.Contains("8bpp") Then
            StaBpp.Text = "8bit"
        ElseIf pxlVal.Contains("16bpp") Then
            StaBpp.Text = "16bit"
        ElseIf pxlVal.Contains("24bpp") Then
            StaBpp.Text = "24bit"
        ElseIf pxlVal.Contains("32bpp") Then
            StaBpp.Text = "32bit"
        ElseIf pxlVal.Contains("64bpp") Then
            StaBpp.Text = "64bit"
        Else
            ' Any pixel format that matches none of the listed depths is shown with a placeholder.
            StaBpp.Text = "??bit"
        End If
    End Sub

    Private Sub TbrClk_Click(sender As Object, e As EventArgs) Handles TbrClk.Click
        MsgBox("Processing functionality is available on the right click menu," &
               Chr(13) & Chr(10) & "position crosshair over location/color before initializing.", vbOKOnly + vbInformation, Me.Text)
    End Sub

    Private Sub TbrUnd_Click(sender As Object, e As EventArgs) Handles TbrUnd.Click
        If BakCol.Count > 0 Then
            ' A clone of the top copy is shown, SwapImage disposes the current image, and then the
            ' stored copy is disposed and removed, so each undo steps back one edit.
            SwapImage(DirectCast(BakCol.Item(BakCol.Count - 1).Clone, Image))
            BakCol.Item(BakCol.Count - 1).Dispose()
            BakCol.RemoveAt(BakCol.Count - 1)
        Else
            MsgBox("Undo Stack Empty", vbOKOnly + vbInformation, Me.Text)
        End If
    End Sub
End Class
