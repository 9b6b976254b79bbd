' Interactive bitmap editor form: an image comes from a file, the clipboard or an IMAGE object
' picked in the active drawing, and is shown in PicBox, edited through menu commands and mouse
' tools, then saved to disk. DisMod switches between zoom-to-fit viewing and actual-size editing.
' In actual-size mode the Pan, Point, Line and Rectangle tools work because control coordinates
' equal pixel coordinates. Each editing command first pushes a full Bitmap copy onto BakCol;
' TbrUnd pops it for undo, and ClearBackups empties it on load and on close. CurPos is refreshed
' on every mouse move and gives the location for the fill and transparency commands.
Imports Microsoft.VisualBasic.Constants
Imports System.IO
Imports System.Drawing.Imaging
Public Class ImgEditor

    ''' <summary>
    ''' Mouse position, in PicBox coordinates, where a pan drag started; MouseMove measures the drag
    ''' from it.
    ''' </summary>
    Private PanBeg As New Point
    ''' <summary>
    ''' Path of the current image; empty after a clipboard paste, which leaves the Save dialog
    ''' without a preset name.
    ''' </summary>
    Private FilNam As String = ""

    ''' <summary>
    ''' Undo stack of full bitmap copies, newest last; this form owns them and must dispose each
    ''' one.
    ''' </summary>
    Private BakCol As New List(Of Bitmap)

    ''' <summary>
    ''' Set on MouseDown and cleared on MouseUp while a line or rectangle is being rubber-banded.
    ''' </summary>
    Private LinAct As Boolean = False
    Private RecAct As Boolean = False
    ''' <summary>
    ''' BegScr/EndScr are screen coordinates for ControlPaint's reversible drawing; BegPic/EndPic
    ''' are the PicBox coordinates of the same points, used to draw into the image.
    ''' </summary>
    Private BegScr As Point
    Private EndScr As Point
    Private BegPic As Point
    Private EndPic As Point
    ''' <summary>
    ''' Frame last drawn on screen, kept so MouseUp can erase exactly that frame.
    ''' </summary>
    Private ScrRec As New Rectangle

    ''' <summary>
    ''' Image pixel under the pointer, mapped through ToImagePoint, so the fill and transparency
    ''' menu commands can be used in zoom mode too.
    ''' </summary>
    Private CurPos As New Point(0, 0)
    Private CurCol As Color = Color.Black
    Private CurWid As Single = 1.0F

    Private ObjKey As String = "ImgPikEdt"

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Walks backwards so each RemoveAt index stays valid while bitmaps are disposed.
    ''' </summary>
    Private Sub ClearBackups()
        For X As Integer = BakCol.Count - 1 To 0 Step -1
            BakCol(X).Dispose()
            BakCol.RemoveAt(X)
        Next
        BakCol.Clear()
    End Sub

    ''' <summary>
    ''' Puts a new image into PicBox and disposes the replaced one, unless both are the same object.
    ''' </summary>
    Private Sub SwapImage(nu As Image)
        Dim old As Image = PicBox.Image
        PicBox.Image = nu
        If old IsNot Nothing AndAlso old IsNot nu Then old.Dispose()
    End Sub

    ''' <summary>
    ''' Maps a PicBox point to an image pixel under Zoom. Example: client 400x300, image 200x200
    ''' gives scl = min(2, 1.5) = 1.5, offX = 50, offY = 0, so (125,60) maps to (50,40). Floor keeps
    ''' points left of or above the image negative, so bounds checks reject them. In other size
    ''' modes the point is returned unchanged.
    ''' </summary>
    Private Function ToImagePoint(p As Point) As Point
        If PicBox.Image Is Nothing OrElse PicBox.SizeMode <> PictureBoxSizeMode.Zoom Then Return p
        Dim img As Image = PicBox.Image
        Dim scl As Single = Math.Min(CSng(PicBox.ClientSize.Width) / img.Width, CSng(PicBox.ClientSize.Height) / img.Height)
        If scl <= 0 Then Return p
        Dim offX As Single = (PicBox.ClientSize.Width - img.Width * scl) / 2
        Dim offY As Single = (PicBox.ClientSize.Height - img.Height * scl) / 2
        Return New Point(CInt(Math.Floor((p.X - offX) / scl)), CInt(Math.Floor((p.Y - offY) / scl)))
    End Function

    Private Sub ClpPst_Click(sender As Object, e As EventArgs) Handles ClpPst.Click
        If My.Computer.Clipboard.ContainsImage() Then
            Me.Cursor = Cursors.WaitCursor
            DoEvents()
            ' Pasting keeps the undo history and saves the previous image, so the paste itself can
            ' be undone.
            If PicBox.Image IsNot Nothing Then BakCol.Add(New Bitmap(PicBox.Image))
            PicBox.Image = My.Computer.Clipboard.GetImage()
            ShowImgInfo()
            ' Called with no sender only to reapply the layout for DisMod's current checked state
            ' to the new image.
            DisMod_Click(Nothing, Nothing)
            FilNam = ""
            ImgSav.Enabled = True
            Me.Cursor = Cursors.Default
            DoEvents()
        Else
            MsgBox("Clipboard Does Not Contain Image", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub DisMod_Click(sender As Object, e As EventArgs) Handles DisMod.Click
        ' Checked means actual size: PicBox sizes itself to the image at the panel origin, and the
        ' panel scrolls. A control pixel is then an image pixel, which is what the mouse tools
        ' assume.
        If DisMod.Checked Then
            PicBox.SizeMode = PictureBoxSizeMode.AutoSize
            PicBox.Dock = DockStyle.None
            PicBox.Left = 0
            PicBox.Top = 0
            PicPan.AutoScroll = True
            ModPan.Enabled = True
            ModPan.Checked = True
            ModPnt.Enabled = True
            ModPnt.Checked = False
            ModLin.Enabled = True
            ModLin.Checked = False
            ModRec.Enabled = True
            ModRec.Checked = False
            PicBox.Cursor = Cursors.Hand

        Else
            ' Unchecked means fit to window: the drawing tools are disabled, leaving only hover
            ' tracking and the menu commands.
            PicBox.SizeMode = PictureBoxSizeMode.Zoom
            PicBox.Dock = DockStyle.Fill
            PicPan.AutoScroll = False
            ModPan.Enabled = False
            ModPan.Checked = False
            ModPnt.Enabled = False
            ModPnt.Checked = False
            ModLin.Enabled = False
            ModLin.Checked = False
            ModRec.Enabled = False
            ModRec.Checked = False
            PicBox.Cursor = Cursors.Cross
        End If

    End Sub

    Private Sub DrwCol_Click(sender As Object, e As EventArgs) Handles DrwCol.Click
        Using CulDlg As New ColorDialog
            CulDlg.ShowHelp = False
            CulDlg.Color = CurCol
            If CulDlg.ShowDialog() = DialogResult.OK Then
                CurCol = CulDlg.Color
                DrwCol.BackColor = CurCol
            End If
        End Using
    End Sub

    Private Sub DrwWid_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DrwWid.SelectedIndexChanged
        ' The width list holds numbers as text, converted to the pen width used for lines and
        ' rectangles.
        CurWid = CType(DrwWid.Text, Single)
    End Sub

    Private Sub ImgOpn_Click(sender As Object, e As EventArgs) Handles ImgOpn.Click
        Using ImgDlg As New OpenFileDialog
            ImgDlg.Filter = ImageFilters()
            ImgDlg.Title = "Select Image File"
            If ImgDlg.ShowDialog = DialogResult.OK Then
                FilNam = ImgDlg.FileName
                Me.Text = "ToolPac Image Editor [" & FilNam & "]"
                Me.Cursor = Cursors.WaitCursor
                DoEvents()
                ' The file is copied into a MemoryStream before decoding. GDI+ needs a stream to
                ' stay open for the image's lifetime, so this lets the file stream close. Position
                ' is reset because CopyTo leaves it at the end.
                Using strm As New IO.FileStream(FilNam, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    Dim mem As New MemoryStream()
                    strm.CopyTo(mem)
                    mem.Position = 0
                    PicBox.Image = Image.FromStream(mem)
                    strm.Close()
                End Using
                ShowImgInfo()
                DisMod_Click(Nothing, Nothing)
                Me.Cursor = Cursors.Default
                DoEvents()
                ' A newly loaded file starts a fresh undo history.
                ClearBackups()
                ImgSav.Enabled = True
            End If
        End Using
    End Sub

    Private Sub ImgPik_Click(sender As Object, e As EventArgs) Handles ImgPik.Click
        If HasImages(ActEdt()) Then
            ' The form hides while the user picks an IMAGE object in the active drawing, and is
            ' shown again whatever the outcome.
            Me.Hide()
            Dim id As Long = 0
            Dim loc As New PointXYZ
            If PmtGetObject("DS> Select Image: ", id, loc, "IMAGE", "") Then
                Dim rc As Dictionary(Of String, String) = ObjPropertiesX(id)
                ' Only object types found in ImageExtensions are loaded; the file path comes from
                ' the object's SourceFile property.
                If ImageExtensions.Contains(rc.Item("FileType")) Then
                    FilNam = rc.Item("SourceFile")
                    Me.Text = "ToolPac Image Editor [" & FilNam & "]"
                    Me.Cursor = Cursors.WaitCursor
                    DoEvents()
                    Using strm As New IO.FileStream(FilNam, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                        PicBox.Image = Image.FromStream(strm)
                        strm.Close()
                    End Using
                    ShowImgInfo()
                    DisMod_Click(Nothing, Nothing)
                    Me.Cursor = Cursors.Default
                    DoEvents()
                    ClearBackups()
                    ImgSav.Enabled = True
                Else
                    MsgBox("Unsupported Image Type [" & rc.Item("FileType") & "]", MsgBoxStyle.Exclamation, "ToolPac Imaging")
                End If
            End If
            Me.Show()
        Else
            MsgBox("Current Drawing Contains No Images!", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub ImgSav_Click(sender As Object, e As EventArgs) Handles ImgSav.Click
        Using ImgDlg As New SaveFileDialog
            ImgDlg.Filter = ImageFilters()
            ImgDlg.Title = "Specify Image File"
            ' Offers the current path as the default name when there is one.
            ImgDlg.FileName = IIf(IsValid(FilNam), FilNam, "")
            If ImgDlg.ShowDialog() = DialogResult.OK Then
                Me.Cursor = Cursors.WaitCursor
                DoEvents()
                FilNam = ImgDlg.FileName
                ' RasterUnloadX and RasterReloadX bracket the write to the chosen path.
                RasterUnloadX(FilNam)
                Dim bak As String = FilNam & ".bak"
                ' Any older .bak is removed, then the existing file is copied to .bak before being
                ' overwritten. File.Delete does not fail when the file is absent.
                File.Delete(bak)
                If File.Exists(FilNam) Then File.Copy(FilNam, bak)
                ' The save format is chosen from the target file's extension, not from the image's
                ' original format.
                PicBox.Image.Save(FilNam, FormatByExt(Path.GetExtension(FilNam)))
                RasterReloadX(FilNam)
                Me.Text = "ToolPac Image Editor [" & FilNam & "]"
                Me.Cursor = Cursors.Default
                DoEvents()
            End If
        End Using
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If BakCol.Count > 0 Then
            ClearBackups()
        End If
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' PicBox starts empty and zero-sized; Save stays disabled until an image is loaded or
        ' pasted.
        PicBox.Width = 0
        PicBox.Height = 0
        ModPan_Click(Nothing, Nothing)
        ImgSav.Enabled = False
        DrwWid.Text = "1"
    End Sub

    Private Sub MnuAng_Click(sender As Object, e As EventArgs) Handles MnuAng.Click
        Dim hf As String = InputWindow("Enter (CounterClockwise) Rotation Angle Value (0-360)", "Image Rotate", "0")
        ' Empty, non-numeric and "0" inputs leave the image and the undo stack untouched.
        If IsValid(hf) AndAlso Not hf = "0" AndAlso IsNumeric(hf) Then
            BakCol.Add(New Bitmap(PicBox.Image))
            Using dst As Bitmap = RotateCenter(PicBox.Image, CType(hf, Single), Color.White)
                ' RotateCenter returns a new bitmap with White in the uncovered corners. Since the
                ' Using block disposes dst, a clone is what goes into PicBox.
                SwapImage(dst.Clone)
            End Using
            ShowImgInfo()
        End If
    End Sub

    Private Sub MnuClk_Click(sender As Object, e As EventArgs) Handles MnuClk.Click
        BakCol.Add(New Bitmap(PicBox.Image))
        ' RotateFlip changes the image in place, so PicBox is refreshed by hand. Width and height
        ' swap, so the status bar is updated.
        PicBox.Image.RotateFlip(RotateFlipType.Rotate90FlipNone)
        PicBox.Refresh()
        ShowImgInfo()
    End Sub

    Private Sub MnuCcw_Click(sender As Object, e As EventArgs) Handles MnuCcw.Click
        BakCol.Add(New Bitmap(PicBox.Image))
        PicBox.Image.RotateFlip(RotateFlipType.Rotate270FlipNone)
        PicBox.Refresh()
        ShowImgInfo()
    End Sub

    Private Sub MnuCrp_Click(sender As Object, e As EventArgs) Handles MnuCrp.Click
        BakCol.Add(New Bitmap(PicBox.Image))
        ' AutoCrop gets the displayed image. A clone of bmp becomes the new image, and leaving the
        ' Using block disposes the old one. GrayScale and Negative below follow the same pattern.
        Using bmp As Bitmap = PicBox.Image
            AutoCrop(bmp)
            PicBox.Image = bmp.Clone
        End Using
        ShowImgInfo()
    End Sub

    Private Sub MnuFil_Click(sender As Object, e As EventArgs) Handles MnuFil.Click
        ' Runs only when the crosshair was last inside the image; the fill colour dialog opens on
        ' white.
        If CurPos.X >= 0 AndAlso CurPos.Y >= 0 AndAlso CurPos.X < PicBox.Image.Width AndAlso CurPos.Y < PicBox.Image.Height Then
            Using CulDlg As New ColorDialog
                CulDlg.ShowHelp = False
                CulDlg.Color = Color.White
                If CulDlg.ShowDialog() = DialogResult.OK Then
                    BakCol.Add(New Bitmap(PicBox.Image))
                    With PicBox
                        ' FloodFill starts at CurPos in the image currently displayed.
                        FloodFill(.Image, CulDlg.Color, CurPos)
                    End With
                End If
            End Using
        End If
    End Sub

    Private Sub MnuGra_Click(sender As Object, e As EventArgs) Handles MnuGra.Click
        BakCol.Add(New Bitmap(PicBox.Image))
        Using bmp As Bitmap = PicBox.Image
            GrayScale(bmp)
            PicBox.Image = bmp.Clone
        End Using
    End Sub

    Private Sub MnuInv_Click(sender As Object, e As EventArgs) Handles MnuInv.Click
        BakCol.Add(New Bitmap(PicBox.Image))
        Using bmp As Bitmap = PicBox.Image
            Negative(bmp)
            PicBox.Image = bmp.Clone
        End Using
    End Sub

    Private Sub MnuScl_Click(sender As Object, e As EventArgs) Handles MnuScl.Click
        Dim w As New ImgEditorScale
        ' The scale dialog is seeded with the current size; on OK its absolute width and height in
        ' pixels are passed to ScaleRelative.
        w.OrgWid.Text = PicBox.Image.Width.ToString
        w.OrgHgt.Text = PicBox.Image.Height.ToString
        w.ShowDialog()
        If w.DialogResult = DialogResult.OK Then
            BakCol.Add(New Bitmap(PicBox.Image))
            Using nuImg As Bitmap = ScaleRelative(PicBox.Image, CInt(w.AbsWid.Text), CInt(w.AbsHgt.Text))
                SwapImage(nuImg.Clone)
            End Using
            ShowImgInfo()
        End If
    End Sub

    Private Sub MnuTrn_Click(sender As Object, e As EventArgs) Handles MnuTrn.Click
        ' The pixel colour is read from a copy, and that copy is also the source for
        ' ReplacePixels.
        Using MyDup As New Bitmap(PicBox.Image)
            If CurPos.X >= 0 AndAlso CurPos.Y >= 0 AndAlso CurPos.X < PicBox.Image.Width AndAlso CurPos.Y < PicBox.Image.Height Then
                Dim PckCol As Color = MyDup.GetPixel(CurPos.X, CurPos.Y)
                ' The tolerance from the last run is stored in the registry under ObjKey, with "0"
                ' as the default.
                Dim OldCol As String = CStr(RegGetValue("ToolPac", ObjKey, "ColTol", "0"))
                Dim Swatch As String = InputWindow("Color Tolerance Value (0-255)", "Make Transparent", OldCol)
                If IsValid(Swatch) AndAlso IsNumeric(Swatch) Then
                    ' The backup is pushed and the tolerance saved only after valid input, so a
                    ' cancelled prompt leaves the undo stack unchanged.
                    BakCol.Add(New Bitmap(PicBox.Image))
                    Dim Tolerance As Integer = CInt(Swatch)
                    RegPutValue("ToolPac", ObjKey, "ColTol", Swatch)
                    ' Pixels are matched against the picked colour with the given tolerance and
                    ' replaced by Color.Transparent in a new bitmap, which is cloned into PicBox.
                    Using nuImg As Bitmap = ReplacePixels(MyDup, PckCol, Color.Transparent, Tolerance)
                        PicBox.Image = nuImg.Clone
                    End Using
                End If
            End If
        End Using
    End Sub

    Private Sub ModPan_Click(sender As Object, e As EventArgs) Handles ModPan.Click
        ' The four tool items act as a radio group: each handler checks one tool, clears the
        ' others and sets the cursor.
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
                PanBeg = New Point(e.X, e.Y)
            ElseIf ModPnt.Checked Then
                BakCol.Add(New Bitmap(PicBox.Image))
                Using bmp As New Bitmap(PicBox.Image)
                    ' e.X and e.Y are used as pixel indices directly, which holds only in
                    ' actual-size mode, the only mode where tools are enabled.
                    bmp.SetPixel(e.X, e.Y, CurCol)
                    SwapImage(bmp.Clone)
                End Using
            ElseIf ModLin.Checked Then
                LinAct = True
                ' Screen coordinates drive the XOR rubber band, and control coordinates drive the
                ' final drawing. The end starts equal to the start, so the first erase in
                ' MouseMove is on a zero-length shape.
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
        ' Coordinates and colour readout appear only in actual-size mode with the pointer over the
        ' image; otherwise the status fields are blanked.
        If PicBox.SizeMode = PictureBoxSizeMode.AutoSize AndAlso New Rectangle(Point.Empty, PicBox.Image.Size).Contains(e.Location) Then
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
                ' AutoScrollPosition reads back negative but is set with positive values. Example:
                ' scrolled to 100 (reads -100), PanBeg.X = 50, e.X = 30 gives NewX = 20, so the
                ' new position is 120 and the view moves with the drag.
                Dim NewX As Integer = PanBeg.X - e.X
                Dim NewY As Integer = PanBeg.Y - e.Y
                PicPan.AutoScrollPosition =
                    New Point(NewX - PicPan.AutoScrollPosition.X, NewY - PicPan.AutoScrollPosition.Y)
            End If
        ElseIf ModPnt.Checked Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' Dragging paints one pixel per move event, and each pixel pushes its own backup,
                ' so each one is a separate undo step.
                If e.X >= 0 AndAlso e.Y >= 0 AndAlso e.X < PicBox.Image.Width AndAlso e.Y < PicBox.Image.Height Then
                    BakCol.Add(New Bitmap(PicBox.Image))
                    Using bmp As New Bitmap(PicBox.Image)
                        bmp.SetPixel(e.X, e.Y, CurCol)
                        SwapImage(bmp.Clone)
                    End Using
                End If
            End If
        ElseIf ModLin.Checked Then
            If LinAct Then
                ' The reversible line is XOR-drawn: redrawing the old line erases it before the
                ' line to the new end point is drawn.
                ControlPaint.DrawReversibleLine(BegScr, EndScr, PicBox.BackColor)
                EndScr = MousePosition
                ControlPaint.DrawReversibleLine(BegScr, EndScr, PicBox.BackColor)
                EndPic = New Point(e.Location)
            End If
        ElseIf ModRec.Checked Then
            If RecAct Then
                ' The frame last drawn is rebuilt from the old end to erase it. Width and height
                ' go negative when dragging up or left.
                ScrRec = New Rectangle(BegScr.X, BegScr.Y, EndScr.X - BegScr.X, EndScr.Y - BegScr.Y)
                ControlPaint.DrawReversibleFrame(ScrRec, PicBox.BackColor, FrameStyle.Dashed)
                EndScr = MousePosition
                ScrRec = New Rectangle(BegScr.X, BegScr.Y, EndScr.X - BegScr.X, EndScr.Y - BegScr.Y)
                ControlPaint.DrawReversibleFrame(ScrRec, PicBox.BackColor, FrameStyle.Dashed)
                EndPic = New Point(e.Location)
            End If
        End If
        ' CurPos is updated on every move, in every mode, for the fill and transparency commands.
        CurPos = ToImagePoint(e.Location)
    End Sub

    Private Sub PicBox_MouseUp(sender As Object, e As MouseEventArgs) Handles PicBox.MouseUp
        If Not ModPan.Checked AndAlso Not ModPnt.Checked Then
            If ModLin.Checked Then
                If LinAct Then
                    BakCol.Add(New Bitmap(PicBox.Image))
                    ' The rubber band is erased before the real line is drawn into the image, so
                    ' no XOR trace remains on screen.
                    ControlPaint.DrawReversibleLine(BegScr, EndScr, PicBox.BackColor)
                    ' The line is drawn straight onto the displayed bitmap, which needs the manual
                    ' Refresh below to show.
                    Using gx As Graphics = Graphics.FromImage(PicBox.Image)
                        Using pen0 As New Pen(CurCol, CurWid)
                            gx.DrawLine(pen0, BegPic, EndPic)
                        End Using
                    End Using
                    PicBox.Refresh()
                    LinAct = False
                End If
            ElseIf ModRec.Checked Then
                If RecAct Then
                    BakCol.Add(New Bitmap(PicBox.Image))
                    ControlPaint.DrawReversibleFrame(ScrRec, PicBox.BackColor, FrameStyle.Dashed)
                    Using gx As Graphics = Graphics.FromImage(PicBox.Image)
                        Using pen0 As New Pen(CurCol, CurWid)
                            Dim x0 As Single = BegPic.X
                            Dim y0 As Single = BegPic.Y
                            Dim w0 As Single = EndPic.X - BegPic.X
                            Dim h0 As Single = EndPic.Y - BegPic.Y
                            ' Negative sizes are flipped so the rectangle starts at its top-left.
                            ' Example: Beg (50,40), End (20,10) gives w0 = 30, x0 = 20, h0 = 30,
                            ' y0 = 10.
                            If w0 < 0 Then
                                w0 = -w0
                                x0 = x0 - w0
                            End If
                            If h0 < 0 Then
                                h0 = -h0
                                y0 = y0 - h0
                            End If
                            Dim CrvRec As New Rectangle(x0, y0, w0, h0)
                            gx.DrawRectangle(pen0, CrvRec)
                        End Using
                    End Using
                    PicBox.Refresh()
                    RecAct = False
                End If
            End If
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub

    Private Sub ShowImgInfo()
        StaDim.Text = PicBox.Image.Width.ToString & "x" & PicBox.Image.Height.ToString
        ' Total number of pixels, width times height.
        StaTot.Text = Format(PicBox.Image.Height * PicBox.Image.Width)
        ' The bit-depth label comes from the PixelFormat enum name: the first matching "Nbpp"
        ' substring in this order gives the label, and "??bit" is used otherwise.
        Dim BitRat As String = PicBox.Image.PixelFormat.ToString
        If BitRat.Contains("1bpp") Then
            StaBpp.Text = "1bit"
        ElseIf BitRat.Contains("4bpp") Then
            StaBpp.Text = "4bit"
        ElseIf BitRat.Contains("8bpp") Then
            StaBpp.Text = "8bit"
        ElseIf BitRat.Contains("16bpp") Then
            StaBpp.Text = "16bit"
        ElseIf BitRat.Contains("24bpp") Then
            StaBpp.Text = "24bit"
        ElseIf BitRat.Contains("32bpp") Then
            StaBpp.Text = "32bit"
        ElseIf BitRat.Contains("64bpp") Then
            StaBpp.Text = "64bit"
        Else
            StaBpp.Text = "??bit"
        End If
    End Sub

    Private Sub TbrClk_Click(sender As Object, e As EventArgs) Handles TbrClk.Click
        MsgBox("Processing functionality is available on the right click menu," & vbCrLf &
            "position crosshair over location/color before initializing.", MsgBoxStyle.Information, Text)
    End Sub

    Private Sub TbrUnd_Click(sender As Object, e As EventArgs) Handles TbrUnd.Click
        If BakCol.Count > 0 Then
            ' The newest backup is cloned into PicBox, then the stored copy is disposed and
            ' popped. An empty stack only shows a message.
            SwapImage(BakCol(BakCol.Count - 1).Clone)
            BakCol(BakCol.Count - 1).Dispose()
            BakCol.RemoveAt(BakCol.Count - 1)
        Else
            MsgBox("Undo Stack Empty", MsgBoxStyle.Information, Text)
        End If

    End Sub

End Class
