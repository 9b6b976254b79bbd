' Batch-processes a list of image files on a form: the user adds paths to PrcLst, ticks the
' operations, and presses StartStop. StartStop_Click sets PrcAct and runs ProcessData. For each
' file, ProcessData loads the image into memory, then scales, rotates and grayscales it in that
' order, and saves it by the target extension. PrcAct is the only state shared between the button
' and the loop: clearing it makes ProcessData return at its next check. The CheckedChanged
' handlers only enable or disable the option controls, and the Load handler calls them once so the
' form starts consistent.
Option Strict Off
Option Explicit On
Imports System.IO
Partial Public Class ImgProcessor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True only while StartStop_Click is running ProcessData; the loop reads it to know whether to
    ''' stop.
    ''' </summary>
    Dim PrcAct As Boolean
    ''' <summary>
    ''' Key passed to ShowHelp to pick this form's help entry.
    ''' </summary>
    Dim ObjKey As String = "ImgBatPrc"

    Private Sub ConApp_CheckedChanged(sender As Object, e As EventArgs) Handles ConApp.CheckedChanged
        If ConApp.Checked = False Then
            ConPNG.Enabled = False
            ConTIF.Enabled = False
            ConBMP.Enabled = False
            ConJPG.Enabled = False
        Else
            ConPNG.Enabled = True
            ConTIF.Enabled = True
            ConBMP.Enabled = True
            ConJPG.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Builds a new bitmap of the same size with each pixel set to 0.3R + 0.59G + 0.11B, e.g. (200,
    ''' 100, 0) gives 60 + 59 + 0 = 119. The weights sum to 1, so the level stays within 0 to 255.
    ''' The three-argument Color.FromArgb makes every output pixel fully opaque.
    ''' </summary>
    Private Function GrayScale(SrcBmp As Bitmap) As Bitmap
        Dim RetBmp As New Bitmap(SrcBmp.Width, SrcBmp.Height)
        Dim X As UInteger, Y As UInteger, GrayLvl As Integer
        Dim SrcPix As Color

        ' The progress count is the row count, matching the single ProgressBump per row below.
        ProgressInit(ActEdt, "Processing: ", SrcBmp.Height)

        For Y = 0 To CUInt(SrcBmp.Height - 1)
            For X = 0 To CUInt(SrcBmp.Width - 1)
                SrcPix = SrcBmp.GetPixel(CInt(X), CInt(Y))
                GrayLvl = CInt(SrcPix.R * 0.3 + SrcPix.G * 0.59 + SrcPix.B * 0.11)
                RetBmp.SetPixel(CInt(X), CInt(Y), Color.FromArgb(GrayLvl, GrayLvl, GrayLvl))
            Next X
            ProgressBump(ActEdt)
            DoEvents()
        Next Y

        ProgressStop(ActEdt)
        Return RetBmp
    End Function

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' The handlers ignore sender and e, so passing Nothing just syncs the controls to the
    ''' designer's initial check states.
    ''' </summary>
    Private Sub ImgProcessor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SclApp_CheckedChanged(Nothing, Nothing)
        RotApp_CheckedChanged(Nothing, Nothing)
        ConApp_CheckedChanged(Nothing, Nothing)
        ' Runs after SclApp_CheckedChanged so it narrows the scale inputs that the earlier call
        ' enabled.
        SclRel_CheckedChanged(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Appends each chosen path with no duplicate check, so a file added twice is processed twice.
    ''' </summary>
    Private Sub PrcAdd_Click(sender As Object, e As EventArgs) Handles PrcAdd.Click
        Dim NamFile As String
        Dim OpnDlg As New OpenFileDialog

        OpnDlg.Filter = "All Supported Formats|*.bmp;*.emf;*.gif;*.ico;*.jpg;*.png;*.tif;*.wmf|Windows Bitmap (*.bmp)|*.bmp|Enhanced Metafile (*.emf)|*.emf|CompuServe Gif (*.gif)|*.gif|Windows Icon (*.ico)|*.ico|Joint Photographic Experts Group (*.jpg)|*.jpg|Portable Network Graphics (*.png)|*.png|Tagged Image File (*.tif)|*.tif|Windows Metafile (*.wmf)|*.wmf"
        OpnDlg.Title = "Select Image File"
        OpnDlg.Multiselect = True

        If OpnDlg.ShowDialog() = DialogResult.OK Then
            For Each NamFile In OpnDlg.FileNames
                PrcLst.Items.Add(NamFile)
            Next
        End If
    End Sub
    Private Sub PrcClr_Click(sender As Object, e As EventArgs) Handles PrcClr.Click
        PrcLst.Items.Clear()
    End Sub
    Private Sub ProcessData()
        Dim NamFrmFil As String, NamToDir As String, NamToFil As String = ""
        Dim NamToBak As String, ImgToWid As Integer, ImgToHgt As Integer
        Dim ImgDat As FileStream, ImgTmpBmp As Bitmap, ImgOrg As Bitmap, ImgFmT As String
        Dim ImgAdd As Integer, ExtAsc As Short
        Dim ImgGrf As Graphics
        Dim DegVal As Double
        Dim Rot0 As Point, RotDst As Point
        Dim ImgPts As Point(), ImgGrw As Graphics
        Dim MapBmp As Bitmap, MapPnt1 As Point, MapPnt2 As Point

        Cursor = Cursors.WaitCursor
        For ImgAdd = 0 To PrcLst.Items.Count - 1
            ' PrcAct can be cleared by a Stop click during a run, and the list can change, so both
            ' are re-checked each pass.
            If Not PrcAct OrElse ImgAdd >= PrcLst.Items.Count Then Return
            PrcLst.SetSelected(ImgAdd, True)
            NamFrmFil = CStr(PrcLst.Items.Item(ImgAdd))
            ' The full path minus its extension, which the conversion branch extends with the new
            ' one.
            NamToDir = Path.GetDirectoryName(NamFrmFil) + "/" + Path.GetFileNameWithoutExtension(NamFrmFil)
            ' The first checked format wins in the order PNG, TIF, BMP, JPG; without conversion
            ' the source file is overwritten.
            If ConApp.Checked = True Then
                If ConPNG.Checked = True Then
                    NamToFil = NamToDir + ".png"
                ElseIf ConTIF.Checked = True Then
                    NamToFil = NamToDir + ".tif"
                ElseIf ConBMP.Checked = True Then
                    NamToFil = NamToDir + ".bmp"
                ElseIf ConJPG.Checked = True Then
                    NamToFil = NamToDir + ".jpg"
                End If
            Else
                NamToFil = NamFrmFil
            End If

            ' Percent of files finished before this one, truncated: with 4 files, index 1 shows
            ' 25%.
            ExtAsc = CShort(Int(CDbl(ImgAdd) / CDbl(PrcLst.Items.Count) * 100))
            ProLbl.Text = ExtAsc.ToString() & "%"
            ProBar.Value = ExtAsc
            DoEvents()
            ' A backup is made only when the output would overwrite the input, compared
            ' case-insensitively. Any older .bak with the same base name is replaced.
            If BakImg.Checked = True Then
                If NamFrmFil.ToUpper = NamToFil.ToUpper Then
                    NamToBak = Path.GetDirectoryName(NamFrmFil) + "/" + Path.GetFileNameWithoutExtension(NamFrmFil) + ".bak"
                    File.Delete(NamToBak)
                    File.Copy(NamFrmFil, NamToBak)
                    DoEvents()
                End If
            End If

            If Not PrcAct Then Return
            ' The file is copied into memory and closed at once, so it is not held open when the
            ' result is saved over the same path.
            ImgDat = New FileStream(NamFrmFil, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim ImgMem As New MemoryStream : ImgDat.CopyTo(ImgMem)
            ImgDat.Close()
            ImgDat.Dispose()
            ' A metafile loads as a Metafile, not a Bitmap, so it is drawn into a bitmap.
            Dim ImgLod As Image = System.Drawing.Image.FromStream(ImgMem)
            ImgOrg = TryCast(ImgLod, Bitmap)
            If ImgOrg Is Nothing Then ImgOrg = New Bitmap(ImgLod) : ImgLod.Dispose()
            ' The clone keeps the working image independent of ImgOrg, which is disposed below.
            ImgTmpBmp = CType(ImgOrg.Clone, Bitmap)
            If SclApp.Checked = True Then
                If SclRel.Checked = True Then
                    ' Relative scale multiplies both sides by one factor, e.g. 640x480 with 0.5
                    ' gives 320x240. CDbl parses the text with the current culture.
                    ImgToWid = CInt(ImgOrg.Width * CDbl(SclVal.Text))
                    ImgToHgt = CInt(ImgOrg.Height * CDbl(SclVal.Text))
                Else
                    ImgToWid = CInt(SclWid.Text)
                    ImgToHgt = CInt(SclHgt.Text)
                End If
                ' Redrawing is skipped when the size is unchanged, leaving the clone as is.
                If (ImgToWid <> ImgOrg.Width) Or (ImgToHgt <> ImgOrg.Height) Then
                    ImgTmpBmp.Dispose()
                    ImgTmpBmp = New Bitmap(ImgToWid, ImgToHgt)
                    ImgGrf = Graphics.FromImage(ImgTmpBmp)
                    ImgGrf.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
                    ImgGrf.DrawImage(ImgOrg, New Rectangle(0, 0, ImgTmpBmp.Width, ImgTmpBmp.Height), 0, 0, ImgOrg.Width, ImgOrg.Height, GraphicsUnit.Pixel)
                    ImgGrf.Dispose()
                End If
            End If
            ImgOrg.Dispose()

            ' DrawImage with three points maps the source's upper-left, upper-right and lower-left
            ' corners. Each corner is taken relative to the centre, rotated, and shifted back. For
            ' 100x100 at 90 degrees, upper-left (-50,-50) becomes (0,100) and upper-right becomes
            ' (0,0), a counter-clockwise turn. The canvas keeps the input size, so corners that
            ' leave it are cropped and uncovered areas stay transparent.
            If RotApp.Checked = True Then
                DegVal = CDbl(RotVal.Text)
                If DegVal <> 0 Then
                    MapBmp = New Bitmap(ImgTmpBmp.Width, ImgTmpBmp.Height)
                    Rot0 = New Point(CInt(ImgTmpBmp.Width / 2), CInt(ImgTmpBmp.Height / 2))
                    MapPnt1 = RotatePoint(New Point(CInt((0 - ImgTmpBmp.Width) / 2), CInt((0 - ImgTmpBmp.Height) / 2)), DegVal)
                    MapPnt2 = RotatePoint(New Point(CInt(ImgTmpBmp.Width / 2), CInt((0 - ImgTmpBmp.Height) / 2)), DegVal)
                    RotDst = RotatePoint(New Point(CInt((0 - ImgTmpBmp.Width) / 2), CInt(ImgTmpBmp.Height / 2)), DegVal)
                    ImgPts = New Point(2) {}
                    ImgPts(0) = MapPnt1 + CType(Rot0, Size)
                    ImgPts(1) = MapPnt2 + CType(Rot0, Size)
                    ImgPts(2) = RotDst + CType(Rot0, Size)
                    ImgGrw = Graphics.FromImage(MapBmp)
                    ImgGrw.DrawImage(ImgTmpBmp, ImgPts)
                    ImgGrw.Dispose()
                    ImgTmpBmp = MapBmp
                End If
            End If

            ' Grayscale runs last, so it also covers the transparent areas left by rotation.
            If GraScl.Checked = True Then
                MapBmp = GrayScale(ImgTmpBmp)
                ImgTmpBmp.Dispose()
                ImgTmpBmp = MapBmp
            End If

            ' Only these four extensions are written; any other target extension, such as an
            ' unconverted .gif, is left unsaved.
            ImgFmT = Path.GetExtension(NamToFil).ToUpper()
            Select Case ImgFmT
                Case ".PNG"
                    ImgTmpBmp.Save(NamToFil, Imaging.ImageFormat.Png)
                Case ".TIF"
                    ImgTmpBmp.Save(NamToFil, Imaging.ImageFormat.Tiff)
                Case ".BMP"
                    ImgTmpBmp.Save(NamToFil, Imaging.ImageFormat.Bmp)
                Case ".JPG"
                    ImgTmpBmp.Save(NamToFil, Imaging.ImageFormat.Jpeg)
            End Select
            ImgTmpBmp.Dispose()
        Next
        ProLbl.Text = "100%"
        ProBar.Value = 100
        Cursor = Cursors.Default
    End Sub

    Private Sub RotApp_CheckedChanged(sender As Object, e As EventArgs) Handles RotApp.CheckedChanged
        If RotApp.Checked = False Then
            RotLbl.Enabled = False
            RotVal.Enabled = False
            RotVal.BackColor = BackColor
        Else
            RotVal.Enabled = True
            RotLbl.Enabled = True
            RotVal.BackColor = Color.Wheat
        End If
    End Sub
    ''' <summary>
    ''' CInt rounds each coordinate, so rotated corners can move by up to half a pixel.
    ''' </summary>
    Private Function RotatePoint(p As Point, NewAng As Double) As Point
        'PURPOSE: Returns the coordinates of points rotated around the 0,0 point
        Dim X As Integer, Y As Integer, RetPnt As Point

        ' NewAng is in degrees; Math.Cos and Math.Sin take radians. For example, p = (10, 0) at
        ' NewAng = 90 gives (0, -10).
        NewAng *= Math.PI / 180
        X = CInt(p.X * Math.Cos(NewAng) + p.Y * Math.Sin(NewAng))
        Y = CInt((0 - p.X) * Math.Sin(NewAng) + p.Y * Math.Cos(NewAng))
        RetPnt = New Point(X, Y)

        Return RetPnt
    End Function

    ''' <summary>
    ''' Enables or disables every scaling control together; SclRel and SclAbs then decide which
    ''' inputs stay active.
    ''' </summary>
    Private Sub SclApp_CheckedChanged(sender As Object, e As EventArgs) Handles SclApp.CheckedChanged
        If SclApp.Checked = False Then
            SclRel.Enabled = False
            SclVal.Enabled = False
            SclVal.BackColor = BackColor
            SclAbs.Enabled = False
            SclHgt.Enabled = False
            SclHgt.BackColor = BackColor
            SclWid.Enabled = False
            SclWid.BackColor = BackColor
            ScaleLabelHgt.Enabled = False
            ScaleLabelWid.Enabled = False
        Else
            SclRel.Enabled = True
            SclVal.Enabled = True
            SclVal.BackColor = Color.White
            SclAbs.Enabled = True
            SclHgt.Enabled = True
            SclHgt.BackColor = Color.White
            SclWid.Enabled = True
            SclWid.BackColor = Color.White
            ScaleLabelHgt.Enabled = True
            ScaleLabelWid.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' ProcessData runs inside this handler, so the button text and PrcAct reset only after the
    ''' loop ends or returns. A click during a run takes the Else branch and only clears PrcAct.
    ''' </summary>
    Private Sub StartStop_Click(sender As Object, e As EventArgs) Handles StartStop.Click
        If PrcAct = False Then
            If (SclApp.Checked = True) Or (RotApp.Checked = True) Or (ConApp.Checked = True) Or (GraScl.Checked = True) Then
                StartStop.Text = "Stop"
                PrcAct = True
                ProcessData()
                StartStop.Text = "Start"
                PrcAct = False
            Else
                MsgBox("Nothing To Do!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Text)
            End If
        Else
            PrcAct = False
            StartStop.Text = "Start"
        End If
    End Sub
    ''' <summary>
    ''' Relative mode uses the factor box; absolute mode uses the width and height boxes.
    ''' </summary>
    Private Sub SclRel_CheckedChanged(sender As Object, e As EventArgs) Handles SclRel.CheckedChanged
        SclVal.Enabled = SclRel.Checked
        SclHgt.Enabled = Not SclRel.Checked
        SclWid.Enabled = Not SclRel.Checked
    End Sub
    ''' <summary>
    ''' Mirror of SclRel_CheckedChanged, so either radio button leaves the same inputs enabled.
    ''' </summary>
    Private Sub SclAbs_CheckedChanged(sender As Object, e As EventArgs) Handles SclAbs.CheckedChanged
        SclVal.Enabled = Not SclAbs.Checked
        SclHgt.Enabled = SclAbs.Checked
        SclWid.Enabled = SclAbs.Checked
    End Sub
End Class
