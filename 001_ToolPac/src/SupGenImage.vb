''' <summary>
''' Image-processing helpers that take a System.Drawing Bitmap and recolour, crop, rotate, scale,
''' edge-detect or flood-fill it. They work in four ways. Colour-matrix effects draw the source
''' through ImageAttributes onto a new bitmap and hand a clone back through the ByRef argument.
''' Per-pixel effects lock the bits and rewrite a managed copy of the buffer in place. Crop and
''' replace routines walk pixels with GetPixel. FloodFill copies the image into a GDI DIB section
''' and fills it there. RotateCenter and RotCenBoundBox must receive the same centring-and-rotation
''' matrix so that the output bitmap is sized to fit the rotated image.
''' </summary>
Public Module SupGenImage
    ''' <summary>
    ''' GDI raster-operation code for BitBlt that copies source pixels straight to the destination.
    ''' </summary>
    Const SRCCOPY = &HCC0020
    Private Declare Function CreateCompatibleDC Lib "gdi32" (ByVal hdc As IntPtr) As IntPtr
    ''' <summary>
    ''' hdc is the device context, un is the colour-usage flag, and the section handle and offset
    ''' are passed as 0, so GDI allocates the DIB memory itself and returns its address through
    ''' lplpVoid.
    ''' </summary>
    Private Declare Function CreateDIBSection Lib "gdi32" (ByVal hdc As IntPtr, ByRef pBitmapInfo As BITMAPINFOHEADER, ByVal un As Integer, ByRef lplpVoid As IntPtr, ByVal handle As Integer, ByVal dw As Integer) As IntPtr
    Private Declare Function BitBlt Lib "gdi32" (ByVal hDestDC As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hSrcDC As IntPtr, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal dwRop As Integer) As Integer
    Private Declare Function ExtFloodFill Lib "gdi32" (ByVal hdc As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal crColor As Integer, ByVal wFillType As Integer) As Integer
    Private Declare Function CreateSolidBrush Lib "gdi32" (ByVal crColor As Integer) As IntPtr
    Private Declare Function GetPixel Lib "gdi32" (ByVal hdc As IntPtr, ByVal X As Integer, ByVal Y As Integer) As Integer
    Private Declare Function SelectObject Lib "gdi32" (ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
    Private Declare Function DeleteObject Lib "gdi32" (ByVal hObject As IntPtr) As Integer
    Private Declare Function DeleteDC Lib "gdi32" (ByVal hdc As IntPtr) As Integer
    Private Declare Function GdiFlush Lib "gdi32" () As Integer
    ''' <summary>
    ''' Marshalled by field order into CreateDIBSection, so the fields must keep the Win32 header's
    ''' order and sizes; FloodFill fills in biSize from Marshal.SizeOf so the header reports its own
    ''' length.
    ''' </summary>
    Private Structure BITMAPINFOHEADER
        Public biSize As Integer
        Public biWidth As Integer
        Public biHeight As Integer
        Public biPlanes As Short
        Public biBitCount As Short
        Public biCompression As Integer
        Public biSizeImage As Integer
        Public biXPelsPerMeter As Integer
        Public biYPelsPerMeter As Integer
        Public biClrUsed As Integer
        Public biClrImportant As Integer
    End Structure
    ''' <summary>
    ''' Returns the coordinates of every pixel that SupExtColorSys.IsBlack accepts, in row-major
    ''' order (top row first, left to right); the list is empty if none match.
    ''' </summary>
    Public Function ScanMono(SrcBmp As System.Drawing.Bitmap) As List(Of System.Drawing.Point)
        Dim OutPnts As New List(Of System.Drawing.Point)
        Using ImgPrc As New LockedBitmap(SrcBmp)
            For PrcRow = 0 To ImgPrc.Height - 1
                For PrcCol = 0 To ImgPrc.Width - 1
                    If SupExtColorSys.IsBlack(ImgPrc.GetPixel(PrcCol, PrcRow)) Then OutPnts.Add(New System.Drawing.Point(PrcCol, PrcRow))
                Next
            Next
        End Using
        Return OutPnts
    End Function
    '---------------------------------------------------------------------
    ' RETURN BITMAP BIT STRING
    '---------------------------------------------------------------------
    Public Function BitString(ByVal ChkBmp As System.Drawing.Bitmap) As String
        ' The result comes from substrings of the PixelFormat enum name, and anything unmatched
        ' stays "?bit". For example, Format24bppRgb and Format48bppRgb both return "?bit", while
        ' Format32bppArgb returns "32bit".
        Dim CheckStr As String = "?bit"
        Dim PixelStr As String = ChkBmp.PixelFormat.ToString
        If PixelStr.Contains("1bpp") Then
            CheckStr = "1bit"
        ElseIf PixelStr.Contains("4bpp") Then
            CheckStr = "4bit"
        ElseIf PixelStr.Contains("8bpp") Then
            CheckStr = "8bit"
        ElseIf PixelStr.Contains("16bpp") Then
            CheckStr = "16bit"
        ElseIf PixelStr.Contains("32bpp") Then
            CheckStr = "32bit"
        ElseIf PixelStr.Contains("64bpp") Then
            CheckStr = "64bit"
        End If
        Return CheckStr
    End Function
    '---------------------------------------------------------------------
    ' CONVERT IMAGE TO BLACK AND WHITE
    '---------------------------------------------------------------------
    Public Sub BlackWhite(ByRef SrcBmp As System.Drawing.Bitmap, Optional ByVal AppThr As Double = 0.5)
        ' Every output channel gets the same luminance sum (0.299 R + 0.587 G + 0.114 B), and the
        ' threshold then pushes each channel to 0 or full. Because the three channels are equal,
        ' every pixel ends up pure black or pure white. With AppThr 0.5, pure red gives 0.299 and
        ' turns black, while pure green gives 0.587 and turns white.
        Dim colorMatrix As New System.Drawing.Imaging.ColorMatrix(New Single()() {
            New Single() {0.299, 0.299, 0.299, 0, 0},
            New Single() {0.587, 0.587, 0.587, 0, 0},
            New Single() {0.114, 0.114, 0.114, 0, 0},
            New Single() {0, 0, 0, 1, 0},
            New Single() {0, 0, 0, 0, 1}
        })
        ' Target canvas of the same size; drawing the source through ImgAtt onto it applies the
        ' matrix and threshold.
        Dim ImgTup As New Bitmap(SrcBmp.Width, SrcBmp.Height)
        Dim GrpPrc As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(ImgTup)
        Using GrpPrc
            Dim ImgAtt As New System.Drawing.Imaging.ImageAttributes()
            ImgAtt.SetColorMatrix(colorMatrix)
            ImgAtt.SetThreshold(CSng(AppThr))
            Dim DrwRec As New System.Drawing.Rectangle(0, 0, SrcBmp.Width, SrcBmp.Height)
            GrpPrc.DrawImage(SrcBmp, DrwRec, 0, 0, SrcBmp.Width, SrcBmp.Height, System.Drawing.GraphicsUnit.Pixel, ImgAtt)
            ' The caller's variable now points to an independent clone; the bitmap that was passed
            ' in is not disposed here.
            SrcBmp = CType(ImgTup.Clone, System.Drawing.Bitmap)
        End Using
        ' Safe to release because SrcBmp now refers to the clone, not to ImgTup.
        ImgTup.Dispose()
    End Sub
    '---------------------------------------------------------------------
    ' MODIFY BITMAP BRIGHTNESS (POSITIVE VALUE INCREASES BRIGHTNESS)
    '---------------------------------------------------------------------
    Public Sub Brightness(ByRef SrcBmp As System.Drawing.Bitmap, UseLev As Integer)
        ' The buffer is locked as 32bpp ARGB, where the stride is exactly Width*4, so Width*Height
        ' Int32 values cover the image row by row. The same level is added to R, G and B, and each
        ' is clamped to 0..255. Example: (250,10,128) with UseLev 20 becomes (255,30,148). The
        ' result is always written fully opaque.
        Dim alpha, red, green, blue As Integer
        Dim DrwRec As Rectangle = New Rectangle(0, 0, SrcBmp.Width, SrcBmp.Height)
        Dim bmpData As Drawing.Imaging.BitmapData = SrcBmp.LockBits(DrwRec, Drawing.Imaging.ImageLockMode.ReadWrite, Drawing.Imaging.PixelFormat.Format32bppArgb)
        Dim ptr As IntPtr = bmpData.Scan0
        Dim pixels As Int32() = New Int32(SrcBmp.Width * SrcBmp.Height - 1) {}
        Runtime.InteropServices.Marshal.Copy(ptr, pixels, 0, pixels.Length)
        For ctr As Integer = 0 To pixels.Length() - 1 Step 1
            alpha = (pixels(ctr) >> 24) And &HFF
            red = (pixels(ctr) >> 16) And &HFF
            green = (pixels(ctr) >> 8) And &HFF
            blue = pixels(ctr) And &HFF
            blue = blue + UseLev
            green = green + UseLev
            red = red + UseLev
            If (blue < 0) Then blue = 0
            If (blue > 255) Then blue = 255
            If (green < 0) Then green = 0
            If (green > 255) Then green = 255
            If (red < 0) Then red = 0
            If (red > 255) Then red = 255
            ' &HFF000000 is an Integer literal, so the Or keeps the packed ARGB value within Int32
            ' with alpha forced to 255.
            pixels(ctr) = &HFF000000 Or (red << 16) Or (green << 8) Or blue
        Next
        ' Writing back before UnlockBits is what commits the changes to the bitmap.
        Runtime.InteropServices.Marshal.Copy(pixels, 0, ptr, pixels.Length)
        SrcBmp.UnlockBits(bmpData)
    End Sub
    '---------------------------------------------------------------------
    ' EXTRACT COLOR FROM BITMAP
    '---------------------------------------------------------------------
    Public Sub ColorExtract(ByRef SrcBmp As System.Drawing.Bitmap, FndCol As Color, TolVal As Integer)
        ' Keeps the pixels whose colour lies within TolVal, as a Euclidean distance in RGB, of
        ' FndCol and paints them exactly FndCol; every other pixel becomes black. Example: FndCol
        ' (200,0,0) and pixel (190,5,0) gives sqrt(100+25) ≈ 11. With TolVal 10 the pixel turns
        ' black, and with 12 it becomes (200,0,0). The alpha byte is never touched.
        Dim PrmRed, PrmGrn, PrmBlu As Integer
        Dim DifRed, DifGrn, DifBlu, DifClr As Integer
        Dim DrwRec As Rectangle = New Rectangle(0, 0, SrcBmp.Width, SrcBmp.Height)
        Dim bmpData As Drawing.Imaging.BitmapData = SrcBmp.LockBits(DrwRec, Drawing.Imaging.ImageLockMode.ReadWrite, Drawing.Imaging.PixelFormat.Format32bppArgb)
        Dim ptr As IntPtr = bmpData.Scan0
        Dim PixCnt As Integer
        ' Works on bytes with the real stride, so each row starts at PtRow*Stride.
        Dim ByteCnt As Integer = ((bmpData.Stride * SrcBmp.Height) - 1)
        Dim pixels(ByteCnt) As Byte
        Runtime.InteropServices.Marshal.Copy(ptr, pixels, 0, pixels.Length)
        Dim PtRow, PtCol, ImgWid, ImgHgt, LinWid As Integer
        PrmRed = FndCol.R
        PrmGrn = FndCol.G
        PrmBlu = FndCol.B
        ImgHgt = SrcBmp.Height
        ImgWid = SrcBmp.Width
        LinWid = bmpData.Stride
        For PtRow = 0 To ImgHgt - 1
            For PtCol = 0 To ImgWid - 1
                ' Locked 32bpp pixels sit in memory as B, G, R, A, which is why offset 0 is blue
                ' and offset 2 is red.
                PixCnt = (PtRow * LinWid) + (PtCol * 4)   '32 BIT DEPTH
                DifBlu = pixels((PixCnt + 0))
                DifGrn = pixels((PixCnt + 1))
                DifRed = pixels((PixCnt + 2))
                DifClr = CInt(System.Math.Sqrt(((DifRed - PrmRed) ^ 2) + ((DifGrn - PrmGrn) ^ 2) + ((DifBlu - PrmBlu) ^ 2)))
                If DifClr <= TolVal Then
                    pixels((PixCnt + 0)) = System.Convert.ToByte(PrmBlu)
                    pixels((PixCnt + 1)) = System.Convert.ToByte(PrmGrn)
                    pixels((PixCnt + 2)) = System.Convert.ToByte(PrmRed)
                Else
                    pixels((PixCnt + 0)) = System.Convert.ToByte(0)
                    pixels((PixCnt + 1)) = System.Convert.ToByte(0)
                    pixels((PixCnt + 2)) = System.Convert.ToByte(0)
                End If
            Next
        Next
        Runtime.InteropServices.Marshal.Copy(pixels, 0, ptr, pixels.Length)
        SrcBmp.UnlockBits(bmpData)
    End Sub
    '---------------------------------------------------------------------
    ' MODIFY BITMAP FILTER
    '---------------------------------------------------------------------
    Public Sub ColorFilter(SrcBmp As System.Drawing.Bitmap, RedLev As Integer, GrnLev As Integer, BluLev As Integer)
        ' Same packed-Int32 walk as Brightness, but each channel has its own offset. Example:
        ' RedLev -50 on a red of 30 clamps to 0. The bitmap is changed in place, and the output
        ' alpha is always 255.
        Dim alpha, red, green, blue As Integer
        Dim DrwRec As Rectangle = New Rectangle(0, 0, SrcBmp.Width, SrcBmp.Height)
        Dim bmpData As Drawing.Imaging.BitmapData = SrcBmp.LockBits(DrwRec, Drawing.Imaging.ImageLockMode.ReadWrite, Drawing.Imaging.PixelFormat.Format32bppArgb)
        Dim ptr As IntPtr = bmpData.Scan0
        Dim pixels As Int32() = New Int32(SrcBmp.Width * SrcBmp.Height - 1) {}
        Runtime.InteropServices.Marshal.Copy(ptr, pixels, 0, pixels.Length)
        For ctr As Integer = 0 To pixels.Length() - 1 Step 1
            alpha = (pixels(ctr) >> 24) And &HFF
            red = (pixels(ctr) >> 16) And &HFF
            green = (pixels(ctr) >> 8) And &HFF
            blue = pixels(ctr) And &HFF
            red = red + RedLev
            green = green + GrnLev
            blue = blue + BluLev
            ' check values for color range
            red = Math.Max(0, red)
            red = Math.Min(255, red)
            green = Math.Max(0, green)
            green = Math.Min(255, green)
            blue = Math.Max(0, blue)
            blue = Math.Min(255, blue)
            pixels(ctr) = &HFF000000 Or (red << 16) Or (green << 8) Or blue
        Next
        Runtime.InteropServices.Marshal.Copy(pixels, 0, ptr, pixels.Length)
        SrcBmp.UnlockBits(bmpData)
    End Sub
    '-------------------------------------------------------------------------
    ' CONVERT IMAGE TO GRAY SCALE
    '-------------------------------------------------------------------------
    Public Sub GrayScale(ByRef SrcBmp As System.Drawing.Bitmap)
        'GRAY SCALE CONVERSION MATRIX
        '------------------------------------------
        'Row 0:    0.299  0.299  0.299    0   0 
        'Row 1:    0.587  0.587  0.587    0   0
        'Row 2:    0.114  0.114  0.114    0   0
        'Row 3:        0      0      0    1   0
        'Row 4:        0      0      0    0   1
        '-------------------------------------------------------------------------
        Dim colorMatrix As New System.Drawing.Imaging.ColorMatrix(New Single()() {
            New Single() {0.299, 0.299, 0.299, 0, 0},
            New Single() {0.587, 0.587, 0.587, 0, 0},
            New Single() {0.114, 0.114, 0.114, 0, 0},
            New Single() {0, 0, 0, 1, 0},
            New Single() {0, 0, 0, 0, 1}
        })
        ' The matrix gives each channel the same weighted sum, so pure red (255,0,0) becomes gray
        ' 76 and pure blue becomes gray 29.
        Dim ImgTup As New Bitmap(SrcBmp.Width, SrcBmp.Height)
        Dim GrpPrc As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(ImgTup)
        Using GrpPrc
            Dim ImgAtt As New System.Drawing.Imaging.ImageAttributes()
            ImgAtt.SetColorMatrix(colorMatrix)
            GrpPrc.DrawImage(SrcBmp, New Rectangle(0, 0, SrcBmp.Width, SrcBmp.Height), 0, 0, SrcBmp.Width, SrcBmp.Height, GraphicsUnit.Pixel, ImgAtt)
            SrcBmp = CType(ImgTup.Clone, System.Drawing.Bitmap)
        End Using
        ImgTup.Dispose()
    End Sub
    '---------------------------------------------------------------------
    ' CONVERT IMAGE TO A NEGATIVE IMAGE
    '---------------------------------------------------------------------
    Public Sub Negative(ByRef SrcBmp As System.Drawing.Bitmap)
        ' The -1 diagonal flips each colour channel, and the last row adds 1, so each channel c
        ' becomes 1 - c. Example: (200,50,0) becomes (55,205,255). Alpha becomes a + 1, which GDI+
        ' clamps to fully opaque.
        Dim colorMatrix As New System.Drawing.Imaging.ColorMatrix(New Single()() {
            New Single() {-1, 0, 0, 0, 0},
            New Single() {0, -1, 0, 0, 0},
            New Single() {0, 0, -1, 0, 0},
            New Single() {0, 0, 0, 1, 0},
            New Single() {1, 1, 1, 1, 1}
        })
        Dim ImgTup As New Bitmap(SrcBmp.Width, SrcBmp.Height)
        Dim GrpPrc As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(ImgTup)
        Using GrpPrc
            Dim ImgAtt As New System.Drawing.Imaging.ImageAttributes()
            ImgAtt.SetColorMatrix(colorMatrix)
            GrpPrc.DrawImage(SrcBmp, New Rectangle(0, 0, SrcBmp.Width, SrcBmp.Height), 0, 0, SrcBmp.Width, SrcBmp.Height, GraphicsUnit.Pixel, ImgAtt)
            SrcBmp = CType(ImgTup.Clone, System.Drawing.Bitmap)
        End Using
        ImgTup.Dispose()
    End Sub
    '---------------------------------------------------------------------
    ' CONVERT IMAGE TO SEPIA TONE
    '---------------------------------------------------------------------
    Public Sub SepiaTone(ByRef SrcBmp As System.Drawing.Bitmap)
        ' Rows are the input channels and columns the output channels, so output R = 0.393R +
        ' 0.769G + 0.189B, and so on. Sums above 1 clamp, so white (255,255,255) becomes about
        ' (255,255,239).
        Dim colorMatrix As New System.Drawing.Imaging.ColorMatrix(New Single()() {
            New Single() {0.393, 0.349, 0.272, 0, 0},
            New Single() {0.769, 0.686, 0.534, 0, 0},
            New Single() {0.189, 0.168, 0.131, 0, 0},
            New Single() {0, 0, 0, 1, 0},
            New Single() {0, 0, 0, 0, 1}
        })
        Dim ImgTup As New Bitmap(SrcBmp.Width, SrcBmp.Height)
        Dim GrpPrc As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(ImgTup)
        Using GrpPrc
            Dim ImgAtt As New System.Drawing.Imaging.ImageAttributes()
            ImgAtt.SetColorMatrix(colorMatrix)
            GrpPrc.DrawImage(SrcBmp, New Rectangle(0, 0, SrcBmp.Width, SrcBmp.Height), 0, 0, SrcBmp.Width, SrcBmp.Height, GraphicsUnit.Pixel, ImgAtt)
            SrcBmp = CType(ImgTup.Clone, System.Drawing.Bitmap)
        End Using
        ImgTup.Dispose()
    End Sub
    '---------------------------------------------------------------------
    ' CONVERT IMAGE TO TRANSPARENT IMAGE
    '---------------------------------------------------------------------
    Public Sub Transparent(ByRef SrcBmp As System.Drawing.Bitmap)
        ' Colours pass through unchanged and only alpha is scaled by 0.3, so an opaque pixel
        ' (alpha 255) ends up with alpha about 77.
        Dim colorMatrix As New System.Drawing.Imaging.ColorMatrix(New Single()() {
            New Single() {1, 0, 0, 0.0, 0.0},
            New Single() {0, 1, 0, 0.0, 0.0},
            New Single() {0, 0, 1, 0.0, 0.0},
            New Single() {0.0, 0.0, 0.0, 0.3, 0.0},
            New Single() {0.0, 0.0, 0.0, 0.0, 1}
        })
        Dim ImgTup As New Bitmap(SrcBmp.Width, SrcBmp.Height)
        Dim GrpPrc As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(ImgTup)
        Using GrpPrc
            Dim ImgAtt As New System.Drawing.Imaging.ImageAttributes()
            ImgAtt.SetColorMatrix(colorMatrix)
            GrpPrc.DrawImage(SrcBmp, New Rectangle(0, 0, SrcBmp.Width, SrcBmp.Height), 0, 0, SrcBmp.Width, SrcBmp.Height, GraphicsUnit.Pixel, ImgAtt)
            SrcBmp = CType(ImgTup.Clone, System.Drawing.Bitmap)
        End Using
        ImgTup.Dispose()
    End Sub
    '---------------------------------------------------------------------
    ' AUTO CROP IMAGE - REMOVE WHITE BORDERS
    '---------------------------------------------------------------------
    Public Sub AutoCrop(ByRef SrcBmp As System.Drawing.Bitmap)
        ' A null bitmap is left as it is and nothing is done.
        If SrcBmp IsNot Nothing Then
            SupGenSystem.DoEvents()
            ' The minimum bounds start at the full height and width and the maximum bounds start
            ' at 0, so the first non-white pixel found sets all four.
            Dim PrvRow As Integer = SrcBmp.Height
            Dim PrvCol As Integer = SrcBmp.Width
            Dim CurRow As Integer = 0
            Dim CurCol As Integer = 0
            Dim WthImg As Integer = SrcBmp.Width
            Dim HgtImg As Integer = SrcBmp.Height
            For PrcRow As Integer = 0 To HgtImg - 1
                For PrcCol As Integer = 0 To WthImg - 1
                    If Not SupExtColorSys.IsWhite(SrcBmp.GetPixel(PrcCol, PrcRow)) Then
                        ' Example: in a 10x10 image whose only non-white pixels are at column 3,
                        ' row 2 and column 6, row 7, the bounds become columns 3..6 and rows 2..7,
                        ' giving a 4x6 result.
                        PrvRow = System.Math.Min(PrvRow, PrcRow)
                        CurRow = System.Math.Max(CurRow, PrcRow)
                        PrvCol = System.Math.Min(PrvCol, PrcCol)
                        CurCol = System.Math.Max(CurCol, PrcCol)
                    End If
                Next
            Next
            ' If no pixel is non-white, the bounds stay inverted (PrvCol equals the width and
            ' CurCol is 0), the size is not positive, and the Bitmap constructor throws.
            Dim OutWth As Integer = CurCol - PrvCol + 1
            Dim OutHgt As Integer = CurRow - PrvRow + 1
            Using OutBmp As New System.Drawing.Bitmap(OutWth, OutHgt)
                Using GrpTmp As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(OutBmp)
                    ' Copies the source rectangle that starts at the top-left non-white pixel into
                    ' the output at its origin, pixel for pixel with no scaling.
                    GrpTmp.DrawImage(SrcBmp, New System.Drawing.RectangleF(0, 0, OutWth, OutHgt), New System.Drawing.RectangleF(PrvCol, PrvRow, OutWth, OutHgt), System.Drawing.GraphicsUnit.Pixel)
                End Using
                ' The clone outlives the Using block that disposes OutBmp, and it replaces the
                ' caller's reference.
                SrcBmp = CType(OutBmp.Clone, System.Drawing.Bitmap)
            End Using
        End If
    End Sub
    '----------------------------------------------------------------------------------------------------
    ' CODE TO EDGE DETECT AN IMAGE
    '----------------------------------------------------------------------------------------------------
    Public Sub EdgeDetect(ByRef PrcImg As System.Drawing.Bitmap)
        ' Reduces each pixel to a gray level equal to (max + min) \ 2 of its RGB values. A 3x3
        ' gradient kernel pair is applied to every interior pixel, using |sumX| + |sumY| clamped
        ' to 255 and then inverted. Flat areas therefore come out white and strong edges dark. The
        ' bitmap is rewritten in place.
        Dim BluPix, GrnPix, RedPix As Integer
        Dim Hsl, HghHsl As Integer
        Dim Pixels() As Integer
        Dim ImgWth, ImgHgt, ImgArr As Integer
        ImgWth = PrcImg.Width
        ImgHgt = PrcImg.Height
        ImgArr = ImgWth * ImgHgt
        ReDim Pixels(ImgArr - 1)
        Dim BrtLev(,) As Integer    'GRAY PIXELS - Initialization of first array
        Dim gx(,) As Integer = New Integer(,) {{-1, 0, 1}, {-2, 0, 2}, {-1, 0, 1}}   'Initialization of second array
        Dim gy(,) As Integer = New Integer(,) {{1, 2, 1}, {0, 0, 0}, {-1, -2, -1}}  'Initialization of third array
        Dim sumX, sumY As Integer
        Dim Sum As Integer
        Dim modifX, modifY, X, Y As Integer
        Dim ModImg(,) As Integer
        Dim DrwRec As Rectangle = New Rectangle(0, 0, ImgWth, ImgHgt)
        ' Locked as 32bpp RGB, so Width*Height Int32 values cover the buffer exactly and the top
        ' byte carries no alpha.
        Dim bmpData As Drawing.Imaging.BitmapData = PrcImg.LockBits(DrwRec, Drawing.Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format32bppRgb)
        Runtime.InteropServices.Marshal.Copy(bmpData.Scan0, Pixels, 0, ImgArr)
        'For all pixels of image
        ReDim BrtLev(ImgHgt - 1, ImgWth - 1)    'Calculation of GRAY of every pixel of image
        For Y = 0 To ImgHgt - 1
            For X = 0 To ImgWth - 1
                BluPix = Pixels(Y * ImgWth + X)
                RedPix = (BluPix >> 16) And &HFF
                GrnPix = (BluPix >> 8) And &HFF
                BluPix = (BluPix) And &HFF
                Hsl = System.Math.Max(RedPix, System.Math.Max(GrnPix, BluPix))
                HghHsl = System.Math.Min(RedPix, System.Math.Min(GrnPix, BluPix))
                BrtLev(Y, X) = (Hsl + HghHsl) \ 2
            Next
        Next
        ReDim ModImg(ImgHgt - 1, ImgWth - 1)
        For Y = 0 To ImgHgt - 1
            For X = 0 To ImgWth - 1
                sumX = 0
                sumY = 0
                ' Pixels on the outer rows and columns lack a full 3x3 neighbourhood. This branch
                ' never assigns ModImg for them, so they keep the array's default 0 and are
                ' written back black.
                If (Y = 0 Or Y = ImgHgt - 1) Then
                    Sum = 0
                ElseIf (X = 0 Or X = ImgWth - 1) Then
                    Sum = 0
                Else
                    'For every pixel in the image calculate
                    For modifX = -1 To 1
                        'Subarray of GRAYS
                        For modifY = -1 To 1
                            ' The first kernel index follows the horizontal offset modifX and the
                            ' second the vertical offset modifY, which is the order the gx and gy
                            ' literals are read in.
                            sumX += BrtLev(Y + modifY, X + modifX) * gx(modifX + 1, modifY + 1)
                            sumY += BrtLev(Y + modifY, X + modifX) * gy(modifX + 1, modifY + 1)
                        Next
                    Next
                    'Clamping between 0 and 255
                    Sum = System.Math.Abs(sumX) + System.Math.Abs(sumY)
                    If (Sum < 0) Then
                        Sum = 0
                    ElseIf (Sum > 255) Then
                        Sum = 255
                    End If
                    'MAKING SUM INVERTED
                    Sum = 255 - Sum
                    ' Packs the same gray into the blue, green and red bytes.
                    ModImg(Y, X) = Sum + (Sum << 8) + (Sum << 16)
                End If
            Next
        Next
        For Y = 0 To ImgHgt - 1
            For X = 0 To ImgWth - 1
                Pixels(Y * ImgWth + X) = ModImg(Y, X)
            Next
        Next
        ' Copies the edge image back into the locked bits before unlocking, which is what makes
        ' the change visible in PrcImg.
        Runtime.InteropServices.Marshal.Copy(Pixels, 0, bmpData.Scan0, ImgArr)
        PrcImg.UnlockBits(bmpData)
        bmpData = Nothing
        ReDim Pixels(0)
    End Sub
    '---------------------------------------------------------------------
    ' REPLACE IMAGE COLORS WITH A SOLID COLOR FILL
    '---------------------------------------------------------------------
    Public Function ReplacePixels(SrcBmp As System.Drawing.Bitmap, FndCol As Color, RepCol As Color, TolVal As Integer) As System.Drawing.Bitmap
        ' Comparisons read from SrcBmp while writes go to this separate copy, so the source stays
        ' unchanged.
        Dim OutImg As New System.Drawing.Bitmap(SrcBmp)
        Dim CurCol As System.Drawing.Color
        For Y As Integer = 0 To SrcBmp.Height - 1
            For X As Integer = 0 To SrcBmp.Width - 1
                CurCol = SrcBmp.GetPixel(X, Y)
                ' Uses a per-channel tolerance box rather than the Euclidean distance of
                ' ColorExtract, and alpha is not compared. Example: FndCol (100,100,100) with
                ' TolVal 10 replaces (108,95,110) but not (111,100,100).
                If Math.Abs(CInt(FndCol.R) - CInt(CurCol.R)) <= TolVal AndAlso Math.Abs(CInt(FndCol.G) - CInt(CurCol.G)) <= TolVal AndAlso Math.Abs(CInt(FndCol.B) - CInt(CurCol.B)) <= TolVal Then
                    OutImg.SetPixel(X, Y, RepCol)
                End If
            Next
        Next
        Return OutImg
    End Function
    '---------------------------------------------------------------------
    ' PERFORMS A ROTATION OF A BITMAP IMAGE ABOUT ITS CENTER (NOT ORIGIN)
    ' AND RETURNS THE ROTATED BITMAP
    '---------------------------------------------------------------------
    Public Function RotateCenter(SrcBmp As System.Drawing.Bitmap, RotAng As Single, FilCol As System.Drawing.Color) As System.Drawing.Bitmap
        ' Center the image on the origin
        Dim MovMat As New System.Drawing.Drawing2D.Matrix
        ' Appended order means the image is first moved so that its centre sits at the origin and
        ' then rotated about that origin, which turns it about its own centre.
        MovMat.Translate(CSng(-SrcBmp.Width / 2), CSng(-SrcBmp.Height / 2), System.Drawing.Drawing2D.MatrixOrder.Append)
        ' Turn around the origin to which it was previously aligned
        MovMat.RotateAt(RotAng, (New Point(0, 0)), System.Drawing.Drawing2D.MatrixOrder.Append)
        ' Define Bitmap as GraphicsPath and Rotate
        Using PthImg As New System.Drawing.Drawing2D.GraphicsPath()
            ' The three points are the destination top-left, top-right and bottom-left corners
            ' that DrawImage(Image, PointF()) expects. Transforming them with MovMat gives the
            ' rotated, centred parallelogram.
            PthImg.AddPolygon(New Point() {New Point(0, 0), New Point(SrcBmp.Width, 0), New Point(0, SrcBmp.Height)})
            PthImg.Transform(MovMat)
            Dim FndPnt As PointF() = PthImg.PathPoints()
            ' Calculate Bounding Box w.r.t. bitmap origin
            Dim SizRct As System.Drawing.Rectangle = RotCenBoundBox(SrcBmp, MovMat)
            ' Example: a 100x50 bitmap rotated 90 degrees gives a 50x100 box, so the output is
            ' 50x100.
            Dim OutBmp As New System.Drawing.Bitmap(SizRct.Width, SizRct.Height)
            ' Mapping the portion of Image to the output bitmap
            Using PrmGrp As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(OutBmp)
                ' Areas of the box that the rotated image does not cover keep FilCol.
                PrmGrp.Clear(FilCol)
                Dim MovCor As New System.Drawing.Drawing2D.Matrix
                ' Compensation Translation w.r.t Bounding Box (SHIFT TO CENTER OF IMAGE)
                MovCor.Translate(CSng(OutBmp.Width / 2), CSng(OutBmp.Height / 2), System.Drawing.Drawing2D.MatrixOrder.Append)
                ' The rotated points are centred on (0,0), so shifting by half the output size
                ' places the image centre at the output centre.
                PrmGrp.Transform = MovCor
                ' Draw the image on its new center
                PrmGrp.DrawImage(SrcBmp, FndPnt)
                ' The Graphics is disposed on the way out, and OutBmp passes to the caller.
                Return OutBmp
            End Using
        End Using
    End Function
    '---------------------------------------------------------------------
    ' DETERMINE THE ROTATED BOUNDING BOX AROUND THE CENTER ROTATION IMAGE
    '---------------------------------------------------------------------
    Private Function RotCenBoundBox(SrcImg As System.Drawing.Bitmap, UseMat As System.Drawing.Drawing2D.Matrix) As System.Drawing.Rectangle
        ' Create Path for Rectangular Bitmap
        Dim ImgUnt As New System.Drawing.GraphicsUnit()
        ' GetBounds in pixel units gives the rectangle (0,0,Width,Height), whose four corners
        ' become a closed path below.
        Dim ImgRct As System.Drawing.Rectangle = System.Drawing.Rectangle.Round(SrcImg.GetBounds(ImgUnt))
        Dim TL As New System.Drawing.Point(ImgRct.Left, ImgRct.Top)
        Dim TR As New System.Drawing.Point(ImgRct.Right, ImgRct.Top)
        Dim BR As New System.Drawing.Point(ImgRct.Right, ImgRct.Bottom)
        Dim BL As New System.Drawing.Point(ImgRct.Left, ImgRct.Bottom)
        Dim CrdPnt() As System.Drawing.Point = New Point() {TL, TR, BR, BL}
        Dim CrdTyp() As Byte = New Byte() {CType(System.Drawing.Drawing2D.PathPointType.Start, Byte), CType(System.Drawing.Drawing2D.PathPointType.Line, Byte), CType(System.Drawing.Drawing2D.PathPointType.Line, Byte), CType(System.Drawing.Drawing2D.PathPointType.Line, Byte)}
        ' Transform the path and Return Bounds
        Using RctPth As New System.Drawing.Drawing2D.GraphicsPath(CrdPnt, CrdTyp)
            RctPth.Transform(UseMat)
            ' Because the matrix centres the image on the origin, the rounded bounds have negative
            ' X and Y; their size is the extent of the rotated image.
            Return System.Drawing.Rectangle.Round(RctPth.GetBounds())
        End Using
    End Function
    '---------------------------------------------------------------------
    ' GET NEW BITMAP SCALED TO THE GIVEN SIZE
    '---------------------------------------------------------------------
    Public Function ScaleRelative(SrcBmp As System.Drawing.Bitmap, NewWid As Int32, NewHgt As Int32) As System.Drawing.Bitmap
        ' The source is stretched to the requested size with no aspect ratio kept. For example,
        ' 200x100 scaled to 100x100 halves the width only.
        Dim outbmp As New System.Drawing.Bitmap(NewWid, NewHgt)
        Using Graphic As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(outbmp)
            Graphic.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBilinear
            Graphic.DrawImage(SrcBmp, New System.Drawing.Rectangle(0, 0, outbmp.Width, outbmp.Height), 0, 0, SrcBmp.Width, SrcBmp.Height, System.Drawing.GraphicsUnit.Pixel)
        End Using
        Return outbmp
    End Function
    '---------------------------------------------------------------------
    ' PERFORMS FLOOD FILL BASED ON PASSED IMAGE AND LOCATION
    '---------------------------------------------------------------------
    Public Sub FloodFill(ByRef PrcBmp As System.Drawing.Bitmap, FilCol As Color, FilPnt As System.Drawing.Point)
        Dim BmpInf As IntPtr
        Dim BmgInf As New BITMAPINFOHEADER
        ' A null bitmap is left untouched.
        If Not PrcBmp Is Nothing Then
            Dim GetDc As IntPtr = CreateCompatibleDC(IntPtr.Zero)
            Dim FdcCrn As IntPtr = CreateCompatibleDC(IntPtr.Zero)
            ' A 24-bit BI_RGB header (biCompression stays 0) of the image's size with a positive
            ' height. The work copy therefore has no alpha channel.
            BmgInf.biBitCount = 24
            BmgInf.biHeight = PrcBmp.Height
            BmgInf.biSize = Runtime.InteropServices.Marshal.SizeOf(BmgInf)
            BmgInf.biWidth = PrcBmp.Width
            BmgInf.biPlanes = 1
            ' GetHbitmap gives a GDI bitmap of the image, and selecting it into GetDc lets BitBlt
            ' read from it.
            Dim HdcImg As IntPtr = PrcBmp.GetHbitmap()
            Dim HbmpOld As IntPtr = SelectObject(GetDc, HdcImg)
            Dim Hmap As IntPtr = CreateDIBSection(FdcCrn, BmgInf, 0, BmpInf, 0, 0)
            Dim HbmpCor As IntPtr = SelectObject(FdcCrn, Hmap)
            ' Copies the image into the DIB section so that GDI can fill it. GdiFlush then makes
            ' sure the queued drawing has finished before pixels are read.
            BitBlt(FdcCrn, 0, 0, PrcBmp.Width, PrcBmp.Height, GetDc, 0, 0, SRCCOPY)
            GdiFlush()
            ' ToOle converts the Color into the 0x00BBGGRR value that GDI brushes expect.
            ' ExtFloodFill paints with the brush currently selected into the DC.
            Dim PrcBrc As IntPtr = CreateSolidBrush(System.Drawing.ColorTranslator.ToOle(FilCol))
            Dim BrcCrn As IntPtr = SelectObject(FdcCrn, PrcBrc)
            ' Fill type 1 fills outward from FilPnt across the contiguous pixels whose colour
            ' equals the given one. Reading that colour at the seed fills the seed's own colour
            ' region.
            ExtFloodFill(FdcCrn, FilPnt.X, FilPnt.Y, GetPixel(FdcCrn, FilPnt.X, FilPnt.Y), 1)
            ' The result bitmap is built from Hmap before Hmap is deleted below, so this line must
            ' stay ahead of the cleanup.
            PrcBmp = System.Drawing.Image.FromHbitmap(Hmap)
            ' The original objects go back into each DC before the brush and bitmaps are deleted,
            ' because GDI objects still selected into a DC should not be deleted.
            SelectObject(FdcCrn, BrcCrn)
            SelectObject(FdcCrn, HbmpCor)
            SelectObject(GetDc, HbmpOld)
            DeleteObject(PrcBrc)
            DeleteObject(Hmap)
            DeleteObject(HdcImg)
            DeleteDC(FdcCrn)
            DeleteDC(GetDc)
            HdcImg = CType(0, IntPtr)
            BrcCrn = CType(0, IntPtr)
            BmpInf = CType(0, IntPtr)
            HbmpCor = CType(0, IntPtr)
            HbmpOld = CType(0, IntPtr)
            Hmap = CType(0, IntPtr)
            FdcCrn = CType(0, IntPtr)
            GetDc = CType(0, IntPtr)
            BmgInf = Nothing
        End If
    End Sub

End Module
