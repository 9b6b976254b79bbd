Imports System.IO
Imports System.Net
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Module SupExtImage

    ''' <summary>
    ''' The file is read fully into memory first, so its handle is closed before decoding starts.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function LoadByStream(ImgFil As String) As Bitmap

        Dim ImgByt As Byte()
        Dim NewBmp As Bitmap = Nothing

        'ACAD or ObjectARX Direct Draw conversion to BMP is known to hollow/empty masked areas

        'For: Savebmp PNG scanline error
        '  If SaveBmp() gives running GDI errors, try changing backgrounds to white by one command,
        '  of [#]Script Refset
        '  AccelBatch Core 19.0
        'end paste------------------------------------------------------------------
        'Only: ImageMagick lts release
        'http://www.imagemagick.org/download/binaries/ImageMagick-6.9.2-5-Q16-x64-dll.exe
        'http://stackoverflow.com/questions/5102094/change-background-color-for-transparent-pngs
        'http://www.imagemagick.org/script/legacy.php
        'http://www.imagemagick.org/script/convert.php
        'Batch Example: %\ImageMagick-6.9.2-5-Q16\convert.exe " & ImgFil & " -quiet -background white -extent 120x30 " & StrImg 'ImgFil can have spaces
        'end paste------------------------------------------------------------------

        ImgByt = File.ReadAllBytes(ImgFil)
        NewBmp = Image.FromStream(New MemoryStream(ImgByt))

        Return NewBmp

    End Function

    ''' <summary>
    ''' The extension is matched case-insensitively. Any extension other than these five, such as
    ''' .JPEG or .TIFF, writes nothing and raises no error.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SaveAs(SrcBmp As Bitmap, ImgFil As String, Optional JpgQty As Byte = 100)

        Select Case Path.GetExtension(ImgFil).ToUpper
            Case ".BMP"
                SrcBmp.Save(ImgFil, System.Drawing.Imaging.ImageFormat.Bmp)
            Case ".GIF"
                SrcBmp.Save(ImgFil, System.Drawing.Imaging.ImageFormat.Gif)
            Case ".JPG", ".JPEG"
                'https://www.wiki.sharedcode.net/DotNet2D/3_TransformBitmapToBitmap#JPEG_quality_and_image_file_size
                Dim JpgQtyEstimate As Long
                Dim JpgParameter As Imaging.EncoderParameter
                Dim JpgEncoderParameters As Imaging.EncoderParameters
                Dim ProcessEncoder As ImageCodecInfo
                Dim ImgEncoder As Imaging.Encoder

                JpgQtyEstimate = JpgQty
                ' ProcessEncoder is Nothing if no installed codec matches JPEG.
                ProcessEncoder = GetEncoder(ImageFormat.Jpeg)
                ImgEncoder = Imaging.Encoder.Quality
                JpgParameter = New EncoderParameter(ImgEncoder, JpgQtyEstimate)
                ' The collection is sized 1, so the single quality parameter fills slot 0.
                JpgEncoderParameters = New EncoderParameters(1)
                JpgEncoderParameters.Param(0) = JpgParameter
                SrcBmp.Save(ImgFil, ProcessEncoder, JpgEncoderParameters)
            Case ".PNG"
                SrcBmp.Save(ImgFil, System.Drawing.Imaging.ImageFormat.Png)
            Case ".TIF", ".TIFF"
                SrcBmp.Save(ImgFil, System.Drawing.Imaging.ImageFormat.Tiff)
        End Select

    End Sub

    ''' <summary>
    ''' The image is encoded in memory before the file is opened, so an encoding failure leaves an
    ''' existing file untouched. FileMode.Create truncates it otherwise.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SaveByStream(SrcBmp As Bitmap, ImgFil As String)

        Using MemStr = New MemoryStream
            SrcBmp.Save(MemStr, FormatByExt(Path.GetExtension(ImgFil)))
            Using FilStr As New FileStream(ImgFil, FileMode.Create, FileAccess.Write)
                MemStr.WriteTo(FilStr)
                FilStr.Close()
            End Using
            MemStr.Close()
        End Using

    End Sub

    ''' <summary>
    ''' Always encodes as BMP, so the text decodes to an uncompressed bitmap whatever the source
    ''' format.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToBase64(BmpObj As Bitmap) As String

        Using StrImg As New MemoryStream
            BmpObj.Save(StrImg, System.Drawing.Imaging.ImageFormat.Bmp)
            ToBase64 = Convert.ToBase64String(StrImg.ToArray)
            StrImg.Close()
        End Using

    End Function

    ''' <summary>
    ''' The whole response is held in memory before decoding, and WebClient failures reach the
    ''' caller.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ImageDownload(ImgUrl As String) As Bitmap

        Dim FilDat As Byte()
        Dim MemStr As MemoryStream

        Using WebCnt As New WebClient
            FilDat = WebCnt.DownloadData(ImgUrl)
        End Using
        MemStr = New MemoryStream(FilDat)
        Return New Bitmap(MemStr)

    End Function

    ''' <summary>
    ''' A new list is built on each call, in upper case without dots.
    ''' </summary>
    Public Function ImageExtensions() As List(Of String)

        'Probably this kind of information could be retrieved from Microsoft machine's internet,
        '  instead of being hard stored, that would require
        'Quick search at: https://msdn.microsoft.com/en-us/library/system.drawing.aspx
        'Error return or complete List(Of String) will be always returned by this function

        Return New List(Of String)({"BMP", "EMF", "GIF", "JPG", "PNG", "TIF", "TIFF", "WMF"})

    End Function

    ''' <summary>
    ''' Description and pattern pairs are separated by "|" with none after the last pair. The first
    ''' entry lists the five extensions SaveAs writes.
    ''' </summary>
    Public Function ImageFilters() As String

        Dim UseStr As String = ""

        UseStr &= "All Supported Formats|*.bmp;*.gif;*.jpg;*.png;*.tif|"
        UseStr &= "Windows Bitmap (*.bmp)|*.bmp|"
        UseStr &= "CompuServe Gif (*.gif)|*.gif|"
        UseStr &= "Joint Photographic Experts Group (*.jpg)|*.jpg|"
        UseStr &= "Portable Network Graphics (*.png)|*.png|"
        UseStr &= "Tagged Image File (*.tif)|*.tif"

        Return UseStr

    End Function

    ''' <summary>
    ''' The image is fully decoded just to read its width and height in pixels.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ImageSize(ImgFil As String) As Size

        Dim ImgByt As Byte()
        Dim ImgBmp As Bitmap

        ImageSize = Nothing
        ImgByt = File.ReadAllBytes(ImgFil)
        Using StrImg As New MemoryStream(ImgByt)
            ImgBmp = Image.FromStream(StrImg)
            ImageSize = New Size(ImgBmp.Width, ImgBmp.Height)
            ImgBmp.Dispose()
        End Using

    End Function

    ''' <summary>
    ''' Accepts an extension with or without its dot, in any case, or a file name. Input longer than
    ''' 4 characters is reduced with GetExtension, so "photo.png" becomes ".png". Unrecognised input
    ''' returns Nothing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function FormatByExt(UseExt As String) As System.Drawing.Imaging.ImageFormat
        'https://msdn.microsoft.com/en-us/library/system.drawing.imaging.imageformat(v=vs.100).aspx
        'BMP PNG EMF WMF JPG TIF TIFF GIF PNG
        '.bmp           Bmp,           image/bmp
        '.emf           Emf,           image/x-emf
        '.gif           Gif,           image/gif
        '.jpg , .jpeg   Jpeg,          image/jpeg
        '.png           Png,           image/png
        '.tif , .tiff   Tiff,          image/tiff
        '.wmf           Wmf,           image/x-wmf

        If UseExt.Length > 4 Then
            UseExt = Path.GetExtension(UseExt)
        End If

        FormatByExt = Nothing

        Select Case UseExt.ToUpper
            Case "BMP", ".BMP"
                FormatByExt = Imaging.ImageFormat.Bmp
            Case "EMF", ".EMF"
                FormatByExt = Imaging.ImageFormat.Emf
            Case "GIF", ".GIF"
                FormatByExt = Imaging.ImageFormat.Gif
            Case "JPG", ".JPG", "JPEG", ".JPEG"
                FormatByExt = Imaging.ImageFormat.Jpeg
            Case "PNG", ".PNG"
                FormatByExt = Imaging.ImageFormat.Png
            Case "TIF", ".TIF", "TIFF", ".TIFF"
                FormatByExt = Imaging.ImageFormat.Tiff
            Case "WMF", ".WMF"
                FormatByExt = Imaging.ImageFormat.Wmf
        End Select

    End Function

    ''' <summary>
    ''' Each 8 bytes hold an Int32 numerator then an Int32 denominator, in machine byte order.
    ''' Trailing bytes that do not fill 8 are ignored, so 10 bytes give one value.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function RationalDoubles(SrcDat As Byte()) As List(Of Double)

        'Given a Byte array of Int32 numerator and denominator Int32
        '  divide to Double(s).

        Dim IntVal, IntTot, IntOft, Num, Den As Integer

        RationalDoubles = New List(Of Double)
        IntVal = SrcDat.Length \ 8
        IntOft = 0

        For IntTot = 0 To IntVal - 1
            Num = BitConverter.ToInt32(SrcDat, IntOft + 0)
            Den = BitConverter.ToInt32(SrcDat, IntOft + 4)
            ' Division is floating point, so a zero denominator gives Infinity or NaN rather than
            ' an exception.
            RationalDoubles.Add(Num / Den)
            IntOft += 8
        Next IntTot

    End Function

    ''' <summary>
    ''' The decimal count comes from ToString. Under a culture whose separator is not ".", Idx stays
    ''' 0 and the denominator is 10.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub RationalEstimate(SrcDbl As Double, ByRef SetNum As Integer, ByRef SetDen As Integer)

        'Overkill function for the problem of estimating Int32 numerator and
        '  denominator from a Double.
        '  Trouble shooting doubles may stem from floating point math errors.

        Dim Num, Den, Idx As Integer
        Dim Dat As String

        Num = 0
        Den = 0
        Idx = 0

        Dat = SrcDbl.ToString
        If Dat.Contains(".") Then
            Idx = Dat.Substring(Dat.IndexOf(".") + 1).Length
        End If

        ' 2.5 gives 25/10 and 0.25 gives 25/100. With 3 or more decimals, 3.14159 gives Den of
        ' about 683,565,851, so Num stays inside Int32. Values of size 1 or less get Integer.MaxValue.
        Select Case Idx
            Case 0, 1
                Den = 10
                ' Assigning the Double product to Integer rounds to nearest. Only Case Else is
                ' inside Try, so an out-of-range product throws from here.
                Num = SrcDbl * Den
            Case 2
                Den = 100
                Num = SrcDbl * Den
            Case Else
                ' If the conversion throws, the outputs keep the values reached so far, and Den
                ' may be set while Num is still 0.
                Try
                    If Math.Abs(SrcDbl) > 1 Then
                        Den = (Integer.MaxValue / Math.Abs(SrcDbl)) - 1
                    Else
                        Den = Integer.MaxValue
                    End If
                    Num = SrcDbl * Den
                Catch ex As Exception
                End Try
        End Select

        SetNum = Num
        SetDen = Den

    End Sub

    ''' <summary>
    ''' Reads 8 bytes starting at BegInd, so BegInd + 8 must not exceed the value length.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToDouble(PrpItm As Imaging.PropertyItem, Optional BegInd As Integer = 0) As Double
        Return BitConverter.ToDouble(PrpItm.Value, BegInd)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToDoubleList(PrpItm As Imaging.PropertyItem) As List(Of Double)
        ToDoubleList = New List(Of Double)
        ' Len must be a multiple of 8. A partial trailing block makes BitConverter throw.
        For BegInd As Integer = 0 To PrpItm.Len - 1 Step 8
            ToDoubleList.Add(BitConverter.ToDouble(PrpItm.Value, BegInd))
        Next BegInd
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToInt16(PrpItm As Imaging.PropertyItem, Optional BegInd As Integer = 0) As Integer
        Return BitConverter.ToInt16(PrpItm.Value, BegInd)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToInt16List(PrpItm As Imaging.PropertyItem) As List(Of Short)
        ToInt16List = New List(Of Short)
        ' Len must be a multiple of 2, or the last read throws.
        For BegInd As Integer = 0 To PrpItm.Len - 1 Step 2
            ToInt16List.Add(BitConverter.ToInt16(PrpItm.Value, BegInd))
        Next BegInd
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToInt32List(PrpItm As Imaging.PropertyItem) As List(Of Integer)
        ToInt32List = New List(Of Integer)
        ' Len must be a multiple of 4, or the last read throws.
        For BegInd As Integer = 0 To PrpItm.Len - 1 Step 4
            ToInt32List.Add(BitConverter.ToInt32(PrpItm.Value, BegInd))
        Next BegInd
    End Function

    ''' <summary>
    ''' Nulls are trimmed from both ends, and bytes above 127 decode as "?".
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToStringX(PrpItm As Imaging.PropertyItem) As String
        'ToStringUnembed
        '  Strip X'Bytes after ASCII conversion.
        Return System.Text.Encoding.ASCII.GetString(PrpItm.Value).Trim(ControlChars.NullChar)
    End Function

    ''' <summary>
    ''' Matches on the format GUID and returns Nothing when no installed codec matches.
    ''' </summary>
    Private Function GetEncoder(ByVal format As System.Drawing.Imaging.ImageFormat) As ImageCodecInfo
        'Code Project - Save Jpeg w/ specific encoding
        'http://stackoverflow.com/questions/22771083/create-a-bitmap-from-images-with-rotations
        Dim codecs As ImageCodecInfo() = ImageCodecInfo.GetImageDecoders()
        Dim codec As ImageCodecInfo
        For Each codec In codecs
            If codec.FormatID = format.Guid Then
                Return codec
            End If
        Next codec
        Return Nothing
    End Function

End Module
