' Helpers for loading, saving, downloading, measuring and encoding System.Drawing bitmaps, and for
' reading raw image property bytes as numbers or text. FormatByExt maps a file extension to an
' ImageFormat, and SaveByStream relies on it to pick the encoder, while SaveAs has its own
' extension switch and uses GetEncoder to set JPEG quality. LoadByStream and ImageDownload build
' bitmaps over in-memory copies of the bytes, so no file or network handle stays attached to the
' image. The Rationals region decodes PropertyItem byte arrays as rationals, doubles, 16-bit or
' 32-bit integers, or ASCII, and RationalEstimate goes the other way, turning a Double into a
' numerator and denominator.
Imports System.Drawing.Imaging
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports System.Net

Public Module SupExtImage

#Region "Encoders &=> Streams"
    ''' <summary>
    ''' Matches the ImageFormat's Guid against each codec's FormatID and returns the first match, or
    ''' Nothing when no codec has that format.
    ''' </summary>
    Private Function GetEncoder(ByVal format As ImageFormat) As ImageCodecInfo

        Dim codecs As ImageCodecInfo() = ImageCodecInfo.GetImageDecoders()

        Dim codec As ImageCodecInfo
        For Each codec In codecs
            If codec.FormatID = format.Guid Then
                Return codec
            End If
        Next codec
        Return Nothing

    End Function

    Public Function LoadByStream(ImgFil As String) As Bitmap
        LoadByStream = Nothing
        Dim imgdat As Byte() = IO.File.ReadAllBytes(ImgFil)
        ' The bitmap keeps reading from this stream, so it stays open for the bitmap's lifetime.
        Dim Stream As New IO.MemoryStream(imgdat)
        LoadByStream = CType(Bitmap.FromStream(Stream), Bitmap)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub SaveAs(SrcBmp As Bitmap, ImgFil As String, Optional JpgQty As Byte = 100)
        ' Upper-casing the extension lets mixed-case names such as "photo.Jpg" reach the matching
        ' case.
        Dim filext As String = Path.GetExtension(ImgFil).ToUpper
        ' Only these five formats are written. Any other extension saves nothing, without error.
        Select Case filext
            Case ".BMP" : SrcBmp.Save(ImgFil, ImageFormat.Bmp)
            Case ".GIF" : SrcBmp.Save(ImgFil, ImageFormat.Gif)
            Case ".JPG", ".JPEG"
                ' Quality is passed as a Long because the Quality encoder parameter takes a 64-bit
                ' value; the default of 100 asks for the highest quality.
                Dim qty As Long = JpgQty
                Dim myImageCodecInfo As ImageCodecInfo = GetEncoder(ImageFormat.Jpeg)
                Dim myEncoder As Encoder = Encoder.Quality
                Dim myEncoderParameter As New EncoderParameter(myEncoder, qty)
                Dim myEncoderParameters As New EncoderParameters(1)
                myEncoderParameters.Param(0) = myEncoderParameter
                SrcBmp.Save(ImgFil, myImageCodecInfo, myEncoderParameters)
            Case ".PNG" : SrcBmp.Save(ImgFil, ImageFormat.Png)
            Case ".TIF", ".TIFF" : SrcBmp.Save(ImgFil, ImageFormat.Tiff)
        End Select
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub SaveByStream(SrcBmp As Bitmap, ImgFil As String)
        ' The image is encoded into memory first, so an encoding failure throws before the
        ' FileStream opens, and an existing file at ImgFil is then neither created nor truncated.
        ' The format comes from FormatByExt, so this accepts that function's extension set rather
        ' than the one in SaveAs.
        Using Stream As New IO.MemoryStream
            SrcBmp.Save(Stream, FormatByExt(Path.GetExtension(ImgFil)))
            Using SavStrm As New FileStream(ImgFil, FileMode.Create, FileAccess.Write)
                Stream.WriteTo(SavStrm)
                SavStrm.Close()
            End Using
            Stream.Close()
        End Using
    End Sub

    ''' <summary>Used to save an Image into a Web Friendly Format</summary>
    ''' <param name="BmpObj">Source Image that will be Converted</param>
    ''' <returns>Converted String Format for the Web</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ToBase64(BmpObj As Bitmap) As String
        Using Stream As New IO.MemoryStream
            ' The bytes are always BMP-encoded, so the result is the Base64 text of an
            ' uncompressed bitmap file, whatever format the source was loaded from.
            BmpObj.Save(Stream, ImageFormat.Bmp)
            ToBase64 = Convert.ToBase64String(Stream.ToArray)
            Stream.Close()
        End Using
    End Function

    Public Function ImageDownload(ImgUrl As String) As Bitmap
        Dim bytes As Byte()
        Using wc As New Net.WebClient
            bytes = wc.DownloadData(ImgUrl)
        End Using
        ' As in LoadByStream, this stream is left undisposed because the bitmap reads from it for
        ' its whole lifetime.
        Dim ms As New MemoryStream(bytes)
        ImageDownload = New System.Drawing.Bitmap(ms)
    End Function

    ''' <returns>Returns List(Of String) of Image Extensions</returns>
    Public Function ImageExtensions() As List(Of String)
        ImageExtensions = New List(Of String) From {"BMP", "EMF", "GIF", "JPG", "PNG", "TIF", "TIFF", "WMF"}
    End Function

    Public Function ImageFilters() As String
        ImageFilters = ""
        ' Dialog filter pairs take the form "description|pattern", with pairs joined by "|" and no
        ' pipe after the last one. The first pair combines five patterns, so EMF and WMF, though
        ' listed by ImageExtensions, are not offered here.
        ImageFilters &= "All Supported Formats|*.bmp;*.gif;*.jpg;*.png;*.tif|"
        ImageFilters &= "Windows Bitmap (*.bmp)|*.bmp|"
        ImageFilters &= "CompuServe Gif (*.gif)|*.gif|"
        ImageFilters &= "Joint Photographic Experts Group (*.jpg)|*.jpg|"
        ImageFilters &= "Portable Network Graphics (*.png)|*.png|"
        ImageFilters &= "Tagged Image File (*.tif)|*.tif"

    End Function

    Public Function ImageSize(ImgFil As String) As Size
        ImageSize = Nothing
        ' Both the stream and the bitmap are disposed once the width and height are copied out, so
        ' nothing stays attached to the data read from the file.
        Dim imgdat As Byte() = IO.File.ReadAllBytes(ImgFil)
        Using Stream As New IO.MemoryStream(imgdat)
            Using bmp As Bitmap = CType(Bitmap.FromStream(Stream), Bitmap)
                ImageSize = New Size(bmp.Width, bmp.Height)
            End Using
        End Using
    End Function

    ''' <param name="UseExt">Full Extension</param>
    ''' <returns>Returns check for matching ImageFormat</returns>
    Public Function FormatByExt(UseExt As String) As ImageFormat
        FormatByExt = Nothing
        ' Inputs over 4 characters are treated as a file name and reduced to the extension, so
        ' "a.png" becomes ".png". Unknown extensions return Nothing.
        If UseExt.Length > 4 Then
            UseExt = IO.Path.GetExtension(UseExt)
        End If
        ' Dotted and undotted forms are both matched, so "png", ".PNG" and "a.png" all give
        ' ImageFormat.Png.
        Select Case UseExt.ToUpper
            Case "BMP", ".BMP" : FormatByExt = ImageFormat.Bmp
            Case "EMF", ".EMF" : FormatByExt = ImageFormat.Emf
            Case "GIF", ".GIF" : FormatByExt = ImageFormat.Gif
            Case "JPG", ".JPG", "JPEG", ".JPEG" : FormatByExt = ImageFormat.Jpeg
            Case "PNG", ".PNG" : FormatByExt = ImageFormat.Png
            Case "TIF", ".TIF", "TIFF", ".TIFF" : FormatByExt = ImageFormat.Tiff
            Case "WMF", ".WMF" : FormatByExt = ImageFormat.Wmf
        End Select
    End Function
#End Region
#Region "Rationals"
    Public Function RationalDoubles(SrcDat As Byte()) As List(Of Double)
        RationalDoubles = New List(Of Double)
        ' Each rational is an 8-byte pair: an Int32 numerator followed by an Int32 denominator.
        ' Any trailing bytes short of a full pair are ignored, so 20 bytes give two values.
        ' Because "/" divides as Double, a zero denominator gives infinity or NaN rather than an
        ' exception.
        Dim datlen As Integer = SrcDat.Length \ 8
        Dim bytind As Integer = 0
        For ind As Integer = 0 To datlen - 1
            Dim numval As Integer = BitConverter.ToInt32(SrcDat, bytind + 0)
            Dim denval As Integer = BitConverter.ToInt32(SrcDat, bytind + 4)
            RationalDoubles.Add(numval / denval)
            bytind += 8
        Next
    End Function

    ''' <returns>Returns Numerator and Denominator</returns>
    Public Sub RationalEstimate(SrcDbl As Double, ByRef SetNum As Integer, ByRef SetDen As Integer)
        Dim numval As Integer = 0
        Dim denom As Integer = 0
        Dim precit As Integer = 0
        ' Precision is the number of characters after the first "." in the Double's text. For
        ' example, 2.5 gives 25/10, 0.25 gives 25/100, and a whole number such as 7 gives 70/10.
        ' Fractions are never reduced.
        Dim sdcstr As String = SrcDbl.ToString
        If sdcstr.Contains(".") Then
            Dim tmpstr As String = sdcstr.Substring(sdcstr.IndexOf(".") + 1)
            precit = tmpstr.Length
        End If
        Select Case precit
            Case 0, 1
                denom = 10
                numval = CInt(SrcDbl * denom)
            Case 2
                denom = 100
                numval = CInt(SrcDbl * denom)
            Case Else
                Try
                    ' For three or more decimals, the denominator is as large as possible while
                    ' keeping the numerator within Int32. For example, 3.14159 gives a denominator
                    ' of about 683.6 million and a numerator near Int32.MaxValue. Any exception is
                    ' swallowed, and the values set so far, starting at 0 and 0, are returned.
                    If Math.Abs(SrcDbl) > 1.0 Then
                        denom = CInt(System.Int32.MaxValue / Math.Abs(SrcDbl) - 1)
                    Else
                        denom = Int32.MaxValue
                    End If
                    ' Scaling by the magnitude keeps this product within Int32 range for
                    ' negative values as well.
                    numval = CInt(SrcDbl * denom)
                Catch Exc As Exception
                End Try
        End Select
        SetNum = numval
        SetDen = denom
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Function ToDouble(PrpItm As PropertyItem, Optional BegInd As Integer = 0) As Double
        ' Reads the eight bytes at BegInd as an IEEE double, not as a numerator and denominator
        ' pair.
        ToDouble = BitConverter.ToDouble(PrpItm.Value, BegInd)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ToDoubleList(PrpItm As PropertyItem) As List(Of Double)
        ToDoubleList = New List(Of Double)
        ' Steps through the value eight bytes at a time. If Len is not a multiple of 8, the final
        ' BitConverter call has too few bytes left and throws.
        For ind As Integer = 0 To PrpItm.Len - 1 Step 8
            ToDoubleList.Add(BitConverter.ToDouble(PrpItm.Value, ind))
        Next
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ToInt16(PrpItm As PropertyItem, Optional BegInd As Integer = 0) As Integer
        ToInt16 = BitConverter.ToInt16(PrpItm.Value, BegInd)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ToInt16List(PrpItm As PropertyItem) As List(Of Short)
        ToInt16List = New List(Of Short)
        ' Steps two bytes at a time, so an odd Len throws on the last read.
        For ind As Integer = 0 To PrpItm.Len - 1 Step 2
            ToInt16List.Add(BitConverter.ToInt16(PrpItm.Value, ind))
        Next
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ToInt32List(PrpItm As PropertyItem) As List(Of Integer)
        ToInt32List = New List(Of Integer)
        ' Steps four bytes at a time, so a Len that is not a multiple of 4 throws on the last
        ' read.
        For ind As Integer = 0 To PrpItm.Len - 1 Step 4
            ToInt32List.Add(BitConverter.ToInt32(PrpItm.Value, ind))
        Next
    End Function

    ''' <summary>Character Array where ToStringX is CharArray into a String Variable</summary>
    <Runtime.CompilerServices.Extension()>
    Public Function ToStringX(PrpItm As PropertyItem) As String
        ' Any bytes outside the ASCII range decode as "?". Trim removes null characters from both
        ' ends, which drops the terminator that ASCII property values end with.
        ToStringX = System.Text.Encoding.ASCII.GetString(PrpItm.Value).Trim(ControlChars.NullChar)
    End Function
#End Region

End Module
