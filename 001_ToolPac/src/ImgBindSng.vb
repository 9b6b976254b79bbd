' Turns a raster image, either a file or the clipboard, into a drawing block in which every
' non-white pixel becomes a coloured filled square. The image is kept in WrkBmp once ViewLoad or
' ViewClip loads it, and ViewPrep checks its size and fits the preview. Accept_Click then builds
' the block inside one transaction, reusing or creating a shared one-unit pixel cell. Colour
' tolerance, the insert toggle and the build method are saved to the registry under ObjKey when
' the form closes and read back when it loads.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports System.IO

Public Class ImgBindSng
    ''' <summary>
    ''' Marker stored in the Comments of the anonymous pixel-cell block, so a later run finds and
    ''' reuses that cell instead of adding another one.
    ''' </summary>
    Const SolSig As String = "ToolPac ImageBind Pixel"
    ''' <summary>
    ''' The loaded image, shared by the preview, the pixel count and the block build; it is the same
    ''' object as PicBox.Image.
    ''' </summary>
    Dim WrkBmp As System.Drawing.Bitmap
    Dim CurPos As System.Drawing.Point
    Dim ObjKey As String
    ''' <summary>
    ''' Public fields kept in step by the BlkFld and InsTog handlers, so they hold the block name
    ''' and the insert choice after the form closes.
    ''' </summary>
    Public BlkNam As String
    Public InsBlk As Boolean

    ''' <summary>
    ''' Builds the block named in BlkFld from WrkBmp, and closes the form only when the block was
    ''' actually created.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        Dim PosOff As Boolean = False

        If WrkBmp IsNot Nothing Then

            Dim acCurDb As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            Dim acTrx As Transaction = acCurDb.TransactionManager.StartTransaction
            Using (acTrx)
                Dim acBlkTbl As BlockTable = acCurDb.BlockTableId.GetObject(OpenMode.ForRead)
                ' An existing name is refused here, not overwritten; that branch only shows a
                ' message and commits an unchanged transaction.
                If Not acBlkTbl.Has(BlkFld.Text) Then

                    Dim AsmID As ObjectId = ObjectId.Null

                    ' Looks for an earlier pixel cell by scanning the anonymous blocks for the
                    ' SolSig comment.
                    For Each BtrId As ObjectId In acBlkTbl
                        Dim ScnBlk As BlockTableRecord = acTrx.GetObject(BtrId, OpenMode.ForRead)
                        If (ScnBlk.IsAnonymous) Then
                            If ScnBlk.Comments = SolSig Then
                                AsmID = ScnBlk.ObjectId
                                Exit For
                            End If
                        End If
                    Next

                    If AsmID = ObjectId.Null Then

                        ' The "*U" name makes the record anonymous. It holds one unit square from
                        ' (0,0) to (1,-1), which inserts later scale to cover a run of pixels.
                        Using CelBTR As New BlockTableRecord
                            CelBTR.Name = "*U"
                            CelBTR.Comments = SolSig
                            acBlkTbl.Add(CelBTR)
                            acTrx.AddNewlyCreatedDBObject(CelBTR, True)

                            AsmID = CelBTR.ObjectId

                            Dim Pt1 As New Point3d(0.0, 0.0, 0.0)
                            Dim Pt2 As New Point3d(1.0, 0.0, 0.0)
                            Dim Pt3 As New Point3d(0.0, -1.0, 0.0)
                            Dim Pt4 As New Point3d(1.0, -1.0, 0.0)

                            Dim CelSol As New Solid(Pt1, Pt2, Pt3, Pt4)
                            ' Colour index 0 is ByBlock, so the square takes the colour set on
                            ' each insert.
                            CelSol.Color = Teigha.Colors.Color.FromColorIndex(ColorMethod.ByAci, 0)
                            CelBTR.AppendEntity(CelSol)
                            acTrx.AddNewlyCreatedDBObject(CelSol, True)
                        End Using

                    End If

                    Dim TimBeg As Date = Now
                    Dim ObjCnt As New UInteger
                    Dim ColFzz As Byte
                    ' ColTol offers 0 to 128, so the value fits in a Byte; it is the allowed
                    ' distance from white below which a pixel is skipped.
                    ColFzz = CType(ColTol.Text, Byte)

                    Using acInsBtr As New BlockTableRecord

                        acInsBtr.Name = BlkFld.Text
                        acBlkTbl.Add(acInsBtr)
                        acTrx.AddNewlyCreatedDBObject(acInsBtr, True)

                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Building Block: ", WrkBmp.Height)

                        ' The loops below whiten pixels as they consume them, so they work on a
                        ' copy and leave WrkBmp and the preview unchanged.
                        Dim ImgWrk As New System.Drawing.Bitmap(WrkBmp)

                        For intY As Integer = 0 To ImgWrk.Height - 1
                            For intX As Integer = 0 To ImgWrk.Width - 1
                                ' Fully transparent pixels are turned white first, so the white
                                ' test below skips them.
                                If ImgWrk.GetPixel(intX, intY).A = 0 Then
                                    ImgWrk.SetPixel(intX, intY, System.Drawing.Color.White)
                                End If
                            Next
                        Next

                        For intY As Integer = 0 To ImgWrk.Height - 1
                            For intX As Integer = 0 To ImgWrk.Width - 1
                                Dim PixClr As System.Drawing.Color = ImgWrk.GetPixel(intX, intY)
                                If Not SupExtColorSys.IsSimilar(PixClr, System.Drawing.Color.White, ColFzz) Then

                                    ' Size of the rectangle one entity covers, in pixels; it stays
                                    ' 1x1 unless lateral optimisation merges neighbours.
                                    Dim RunY As Integer = 1
                                    Dim RunX As Integer = 1

                                    ' Index 0 merges runs of the exact same colour into one scaled
                                    ' insert, index 1 inserts one cell per pixel, and any higher
                                    ' index draws one Solid per pixel.
                                    If OptMth.SelectedIndex = 0 Then     'Lateral Optimize

                                        If intX < ImgWrk.Width - 1 Then
                                            ' Runs match colours exactly, not within ColFzz.
                                            ' Matched pixels are whitened so the outer scan skips
                                            ' them later.
                                            If ImgWrk.GetPixel(intX + 1, intY) = PixClr Then
                                                For intZ As Integer = intX + 1 To ImgWrk.Width - 1
                                                    If ImgWrk.GetPixel(intZ, intY) = PixClr Then
                                                        ImgWrk.SetPixel(intZ, intY, System.Drawing.Color.White)
                                                        RunX += 1
                                                    Else
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        End If

                                        ' Grows the run downwards while a whole row below matches
                                        ' across the same span. Example: red at x=2..5 in rows 0
                                        ' to 2 gives RunX=4 and RunY=3, so one insert at (2,0)
                                        ' scaled 4x3 covers all 12 pixels.
                                        If RunX > 1 Then
                                            If intY < ImgWrk.Height - 1 Then

                                                For intZ As Integer = intY + 1 To ImgWrk.Height - 1
                                                    Dim RunLen As Integer = 0
                                                    ' Stops at the first mismatch, so RunLen equals RunX
                                                    ' only when the full span matches.
                                                    For intM As Integer = intX To intX + RunX - 1
                                                        If ImgWrk.GetPixel(intM, intZ) = PixClr Then
                                                            RunLen += 1
                                                        Else
                                                            Exit For
                                                        End If
                                                    Next

                                                    If RunLen = RunX Then
                                                        For intM As Integer = intX To intX + RunX - 1
                                                            ImgWrk.SetPixel(intM, intZ, System.Drawing.Color.White)
                                                        Next
                                                        RunY += 1
                                                    Else
                                                        Exit For
                                                    End If
                                                Next

                                            End If
                                        End If

                                    End If

                                    If OptMth.SelectedIndex <= 1 Then
                                        ' Image row intY is placed at Y = -intY, so row 0 lands on
                                        ' top and the picture is upright, matching the cell's
                                        ' downward extent.
                                        Dim CurPos As New Point3d(intX, -intY, 0.0)
                                        Using BlkTbr As New BlockReference(CurPos, AsmID)
                                            BlkTbr.Color = Teigha.Colors.Color.FromRgb(PixClr.R, PixClr.G, PixClr.B)
                                            ' Scaling the unit cell by the run size stretches it
                                            ' over the merged rectangle.
                                            BlkTbr.ScaleFactors = New Scale3d(RunX, RunY, 1.0)

                                            acInsBtr.AppendEntity(BlkTbr)
                                            acTrx.AddNewlyCreatedDBObject(BlkTbr, True)
                                            ObjCnt += 1
                                        End Using

                                    Else
                                        ' Corners run top-left, top-right, bottom-left,
                                        ' bottom-right. This is the crossed order a Solid uses to
                                        ' fill a square rather than a bow-tie.
                                        Dim Pt4 As New Point3d(CDbl(intX) + 0.0, CDbl(-intY) + 0.0, 0.0)
                                        Dim Pt3 As New Point3d(CDbl(intX) + 1.0, CDbl(-intY) + 0.0, 0.0)
                                        Dim Pt2 As New Point3d(CDbl(intX) + 0.0, CDbl(-intY) - 1.0, 0.0)
                                        Dim Pt1 As New Point3d(CDbl(intX) + 1.0, CDbl(-intY) - 1.0, 0.0)
                                        Dim PixSol As New Solid(Pt4, Pt3, Pt2, Pt1)

                                        PixSol.Color = Teigha.Colors.Color.FromRgb(PixClr.R, PixClr.G, PixClr.B)
                                        acInsBtr.AppendEntity(PixSol)
                                        acTrx.AddNewlyCreatedDBObject(PixSol, True)
                                        ObjCnt += 1

                                    End If

                                End If
                            Next

                            ' The progress bar was set up with the image height, so it advances
                            ' once per row.
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                        Next

                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                        ImgWrk.Dispose()

                        ' Set only after every row is built, so a refused name leaves the form
                        ' open.
                        PosOff = True

                    End Using

                    Dim TimEnd As Date = Now
                    ' The time covers the block build only; the commit below is not included.
                    Dim AsmTim As TimeSpan = TimEnd.Subtract(TimBeg)
                    Dim OutMsg As String

                    OutMsg = "Block Complete: " & ObjCnt.ToString _
                           & " Objects in " & AsmTim.TotalSeconds.ToString("0.00") & " Seconds " & vbLf
                    Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(OutMsg)


                Else
                    MsgBox("Block Name Already Exists!")
                End If

                ' DoEvents lets the message show before a commit that can take long on large
                ' blocks.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... ", False) : SupGenSystem.DoEvents()
                acTrx.Commit()
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... Done.", True) : SupGenSystem.DoEvents()

            End Using

            If PosOff = True Then

                Me.Close()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Keeps the public BlkNam equal to the text box, including names set by ViewLoad and ViewClip.
    ''' </summary>
    Private Sub BlkFld_TextChanged(sender As Object, e As EventArgs) Handles BlkFld.TextChanged
        BlkNam = BlkFld.Text
    End Sub

    Private Sub ImgOpn_Click(sender As Object, e As EventArgs) Handles ImgOpn.Click

        Using OpnDlg As New OpenFileDialog
            OpnDlg.Filter = SupExtImage.ImageFilters
            OpnDlg.Title = "Select Image File"
            If OpnDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                ViewLoad(OpnDlg.FileName)
            End If
        End Using

    End Sub

    Private Sub ImgPst_Click(sender As Object, e As EventArgs) Handles ImgPst.Click
        ViewClip()
    End Sub

    Private Sub InsTog_Click(sender As Object, e As EventArgs) Handles InsTog.Click
        InsBlk = InsTog.Checked
    End Sub

    ''' <summary>
    ''' Persists the toolbar settings under ObjKey and releases the working bitmap, unless OK closes
    ''' the form: Mono raises FormClosing before the OK button's Click, which still reads it.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saved under ObjKey and read back by MainForm_Load the next time the form opens.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ColTol", ColTol.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "InsTog", InsTog.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "OptMth", OptMth.SelectedIndex)

        If WrkBmp IsNot Nothing AndAlso DialogResult <> Windows.Forms.DialogResult.OK Then
            WrkBmp.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' The preview box starts at zero size until ViewPrep sizes it for a loaded image.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        PicBox.Width = 0
        PicBox.Height = 0

        ' Fills the tolerance list with 0 to 128 inclusive.
        Dim i As Integer = 0
        Do
            ColTol.Items.Add(i)
            i += 1
        Loop Until i > 128

        ColTol.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ColTol", "0")
        InsTog.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "InsTog", True)
        OptMth.SelectedIndex = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "OptMth", 0)

        ' Setting Checked from code does not raise Click, so the handler is called directly to
        ' sync InsBlk with the restored value.
        InsTog_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Picks up a clipboard image as soon as the form appears; if the clipboard holds none, nothing
    ''' is loaded.
    ''' </summary>
    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ViewClip()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Counts the pixels that fall outside the white tolerance, the number of entities a per-pixel
    ''' build would create.
    ''' </summary>
    Private Sub TbrInf_Click(sender As Object, e As EventArgs) Handles TbrInf.Click

        If WrkBmp IsNot Nothing Then

            Dim PixCnt As UInteger = 0

            Dim PixPct As Single
            Dim ImgSiz As UInteger
            Dim ColFzz As Byte

            Dim intX As Integer
            Dim intY As Integer

            ColFzz = CType(ColTol.Text, Byte)

            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", WrkBmp.Height)
            For intY = 0 To WrkBmp.Height - 1
                For intX = 0 To WrkBmp.Width - 1
                    If Not SupExtColorSys.IsSimilar(WrkBmp.GetPixel(intX, intY), System.Drawing.Color.White, ColFzz) Then
                        PixCnt += 1
                    End If
                Next

                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

            ' Example: 100 counted pixels in a 20x20 image give ImgSiz 400 and PixPct 25.0.
            ImgSiz = CType((WrkBmp.Width * WrkBmp.Height), UInteger)
            PixPct = CType((PixCnt / ImgSiz) * 100, Single)

            MsgBox(PixCnt.ToString & " of " & ImgSiz.ToString & " pixels would be created, or " & PixPct.ToString("0.0") & "%", MsgBoxStyle.Information, "Optimization")

        End If

    End Sub

    ''' <summary>
    ''' Loads an image file into WrkBmp, names the block after the file and refreshes the preview. A
    ''' read failure resets the cursor and is rethrown.
    ''' </summary>
    Private Sub ViewLoad(FilNam As String)

        Me.Cursor = Cursors.WaitCursor
        SupGenSystem.DoEvents()

        ' The old PicBox.Image is the previous WrkBmp, so disposing it frees the earlier bitmap.
        If PicBox.Image IsNot Nothing Then
            PicBox.Image.Dispose()
            PicBox.Image = Nothing
        End If

        Try
            ' FileShare.ReadWrite lets a file another program holds open still be read. Copying
            ' into a new Bitmap detaches the image from the stream, which is closed right away.
            Using FilStr As New FileStream(FilNam, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using SrcImg As System.Drawing.Image = System.Drawing.Image.FromStream(FilStr)
                    WrkBmp = New System.Drawing.Bitmap(SrcImg)
                End Using
            End Using
        Catch
            Me.Cursor = Cursors.Default
            Throw
        End Try

        ' The block name defaults to the file name without folder or extension.
        BlkFld.Text = Path.GetFileNameWithoutExtension(FilNam)

        PicBox.Image = WrkBmp
        ViewPrep()

        Me.Cursor = Cursors.Default
        SupGenSystem.DoEvents()
        ' ViewPrep sets WrkBmp to Nothing when the user declines a large image, so this also turns
        ' Accept off in that case.
        Accept.Enabled = WrkBmp IsNot Nothing

    End Sub

    ''' <summary>
    ''' Loads a clipboard image in the same way as ViewLoad; it does nothing when the clipboard
    ''' holds no image.
    ''' </summary>
    Private Sub ViewClip()

        If My.Computer.Clipboard.ContainsImage Then

            Me.Cursor = Cursors.WaitCursor
            SupGenSystem.DoEvents()

            If PicBox.Image IsNot Nothing Then
                PicBox.Image.Dispose()
                PicBox.Image = Nothing
            End If

            WrkBmp = CType(My.Computer.Clipboard.GetImage, System.Drawing.Bitmap)
            ' Clipboard images have no file name, so the block name is "CLIP" followed by a
            ' date-time key.
            BlkFld.Text = "CLIP" & SupExtDateTime.DateTimeKey(Nothing)
            PicBox.Image = WrkBmp

            Accept.Enabled = ViewPrep()

            Me.Cursor = Cursors.Default
            SupGenSystem.DoEvents()

        End If

    End Sub

    ''' <summary>
    ''' Confirms large images and sizes the preview. It returns False and drops WrkBmp when the user
    ''' declines.
    ''' </summary>
    Private Function ViewPrep() As Boolean

        Dim RetFlg As Boolean = True

        ' The limit is 62500 pixels, for example 250x250. A 300x300 image (90000) asks first,
        ' while 200x300 (60000) does not.
        If (WrkBmp.Width * WrkBmp.Height) > 62500 Then
            Dim Rslt As DialogResult = CType(MsgBox("Large Image Detected!" & vbNewLine & vbNewLine & _
                                    "Continuing could cause AutoCAD to hang," & vbNewLine & _
                                    "possibly leading to drawing data loss!" & vbNewLine & vbNewLine & _
                                    "It is recommended you process this file" & vbNewLine & _
                                    "in a new session with an empty drawing." & vbNewLine & vbNewLine & _
                                    "Do you want to continue?", MsgBoxStyle.YesNo, Me.Text), DialogResult)
            If Rslt = Windows.Forms.DialogResult.No Then
                RetFlg = False
            End If
        End If

        If RetFlg = True Then
            ' Shows width, height and pixel count, for example "300x200=60000".
            DimLab.Text = WrkBmp.Width.ToString & "x" & WrkBmp.Height.ToString & "=" & Format(WrkBmp.Height * WrkBmp.Width, "")
            ' An image that fits the panel fills it without scrollbars. A larger one keeps its
            ' natural size and the panel scrolls.
            If WrkBmp.Width <= PicPan.Width AndAlso WrkBmp.Height <= PicPan.Height Then
                PicBox.SizeMode = PictureBoxSizeMode.Normal
                PicBox.Dock = DockStyle.Fill
                PicPan.AutoScroll = False
            Else
                PicBox.SizeMode = PictureBoxSizeMode.AutoSize
                PicBox.Dock = DockStyle.None
                PicPan.AutoScroll = True
            End If
        Else
            ' PicBox.Image and WrkBmp are the same bitmap, so this frees both before the field is
            ' cleared.
            PicBox.Image.Dispose()
            PicBox.Image = Nothing
            Accept.Enabled = False
            WrkBmp = Nothing
        End If

        Return RetFlg

    End Function

End Class
