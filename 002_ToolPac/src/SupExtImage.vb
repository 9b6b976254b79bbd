Imports System.Collections.Generic
Imports System.Drawing.Imaging
Imports System.Runtime.CompilerServices
Imports IntelliCAD.ApplicationServices
Imports System.IO
Imports System.Net

Public Module SupExtImage

#Region "Load"
    ''' <summary>
    ''' The file is read fully into a byte array first, so the returned bitmap does not hold the
    ''' file itself open. A missing or unreadable file throws from ReadAllBytes, and bytes that are
    ''' not an image throw from FromStream.
    ''' </summary>
    Public Function LoadByStream(ByVal ImgFil As String) As Bitmap

        'read all bytes from the file
        '------------------------------
        LoadByStream = Nothing
        Dim ImgDat() As Byte = IO.File.ReadAllBytes(ImgFil)

        'load the bytes into a stream
        '-------------------------------
        Dim ImgStm As New IO.MemoryStream(ImgDat)

        'convert the stream to a bitmap
        '-----------------------------------
        LoadByStream = Bitmap.FromStream(ImgStm)
    End Function
#End Region

#Region "Save"
    ''' <summary>
    ''' The extension match ignores case. Only .BMP, .GIF, .JPG, .PNG and .TIF are written. Any
    ''' other extension, such as .JPEG or .TIFF, falls through the Select and nothing is saved, with
    ''' no error. The default quality of 100 is the top of the JPEG quality scale.
    ''' </summary>
    <Extension()>
    Public Sub SaveAs(ByVal SrcBmp As System.Drawing.Bitmap, ByVal ImgFil As String, Optional ByVal JpgQty As Byte = 100)
        Dim UseExt As String = IO.Path.GetExtension(ImgFil).ToUpper()
        Select Case UseExt
            Case ".BMP" : SrcBmp.Save(ImgFil, System.Drawing.Imaging.ImageFormat.Bmp)
            Case ".GIF" : SrcBmp.Save(ImgFil, System.Drawing.Imaging.ImageFormat.Gif)
            ' The Quality encoder takes a 64-bit value, so the Byte is widened first.
            ' EncoderParameters(1) holds exactly this one parameter, at index 0.
            Case ".JPG", ".JPEG"

                'create a 64 bit integer as the quality
                '----------------------------------------
                Dim JpgInt As Int64 = JpgQty

                'declare an image encoder
                '--------------------------
                Dim JpgEnc As ImageCodecInfo = GetEncoder(System.Drawing.Imaging.ImageFormat.Jpeg)

                'declare the quality encoder
                '-----------------------------
                Dim QtyEnc As System.Drawing.Imaging.Encoder = System.Drawing.Imaging.Encoder.Quality

                'declare the encoder parameter
                '--------------------------------
                Dim EncPrm As New EncoderParameter(QtyEnc, JpgInt)

                'declare the array of parameters
                '----------------------------------
                Dim PrmArr As New EncoderParameters(1)
                PrmArr.Param(0) = EncPrm

                'save the image file
                '-----------------------
                SrcBmp.Save(ImgFil, JpgEnc, PrmArr)
            Case ".PNG" : SrcBmp.Save(ImgFil, System.Drawing.Imaging.ImageFormat.Png)
            Case ".TIF", ".TIFF" : SrcBmp.Save(ImgFil, System.Drawing.Imaging.ImageFormat.Tiff)
        End Select
    End Sub

    ''' <summary>
    ''' The image is encoded into memory before the file is opened. FileMode.Create then replaces
    ''' any existing file with the same name. The format comes from FormatByExt, so the same
    ''' extension rules apply.
    ''' </summary>
    <Extension()>
    Public Sub SaveByStream(ByVal SrcBmp As Bitmap, ByVal ImgFil As String)
        Using BmpStm As New IO.MemoryStream
            SrcBmp.Save(BmpStm, FormatByExt(IO.Path.GetExtension(ImgFil)))
            Using FilStm As New IO.FileStream(ImgFil, IO.FileMode.Create, IO.FileAccess.Write)
                BmpStm.WriteTo(FilStm)
                FilStm.Close()
            End Using
            BmpStm.Close()
        End Using
    End Sub
#End Region

#Region "Utilities"

    ''' <summary>
    ''' The image is always encoded as BMP, whatever its source format, so the result is
    ''' uncompressed and large. Base64 adds 4 characters per 3 bytes, rounded up: a 30,000-byte BMP
    ''' becomes a 40,000-character string.
    ''' </summary>
    Public Function ToBase64(ByVal BmpObj As Bitmap) As String

        'attempt to create a stream
        '-------------------
        Using MemStm As New IO.MemoryStream

            'write the bitmap to the stream
            '----------------------------------------
            BmpObj.Save(MemStm, ImageFormat.Bmp)

            'convert the stream to a string
            '-----------------------------------
            ToBase64 = Convert.ToBase64String(MemStm.ToArray)

            'close the stream
            '-------------------
            MemStm.Close()
        End Using
    End Function

    ''' <summary>
    ''' Download and network failures surface as exceptions from DownloadData. Bytes that are not an
    ''' image throw from the Bitmap constructor. The method does no retry, timeout handling or
    ''' caching.
    ''' </summary>
    Public Function ImageDownload(ByVal ImgUrl As String) As Bitmap

        'declare the web client
        '---------------------------
        Dim ImgDat() As Byte
        Using WebClt As New System.Net.WebClient

            'declare and load downloaded bytes into the array
            '--------------------------------------------------
            ImgDat = WebClt.DownloadData(ImgUrl)
        End Using

        'read bytes into a stream
        '---------------------------
        Dim ImgStm As New MemoryStream(ImgDat)

        'convert the stream to an image
        '---------------------------------
        Return New Bitmap(ImgStm)

    End Function

#End Region

#Region "Filtering"

    ''' <summary>
    ''' list of image file extensions
    ''' </summary>
    ''' <returns></returns>
    Public Function ImageExtensions() As List(Of String)
        ' The entries are upper case with no leading dot. Callers must strip the dot and
        ' upper-case an extension before comparing. The list includes EMF, TIFF and WMF, which
        ' SaveAs does not write and ImageFilters does not offer.
        ImageExtensions = New List(Of String)({"BMP", "EMF", "GIF", "JPG", "PNG",
                                               "TIF", "TIFF", "WMF"})
    End Function

    ''' <summary>
    ''' filter for supported image types
    ''' </summary>
    ''' <returns></returns>
    Public Function ImageFilters() As String
        ' The dialog filter alternates "description|patterns" entries, all joined by "|" with no
        ' pipe after the last one. Patterns within one entry are separated by ";". "All Supported
        ' Formats" is the first entry, which is FilterIndex 1.
        ImageFilters = ""
        ImageFilters &= "All Supported Formats|*.bmp;*.gif;*.jpg;*.png;*.tif|"
        ImageFilters &= "Windows Bitmap (*.bmp)|*.bmp|"
        ImageFilters &= "CompuServe Gif (*.gif)|*.gif|"
        ImageFilters &= "Joint Photographic Experts Group (*.jpg)|*.jpg|"
        ImageFilters &= "Portable Network Graphics (*.png)|*.png|"
        ImageFilters &= "Tagged Image File (*.tif)|*.tif"
    End Function

#End Region

#Region "Metrics"

    ''' <summary>
    ''' The whole image is decoded just to read its width and height. Read or decode failures
    ''' propagate as exceptions rather than returning an empty Size.
    ''' </summary>
    Public Function ImageSize(ByVal ImgFil As String) As Size
        'read all bytes from the file
        '------------------------------
        ImageSize = New Size
        Dim ImgDat() As Byte = IO.File.ReadAllBytes(ImgFil)

        'load the bytes into a stream
        '-------------------------------
        Using ImgStm As New IO.MemoryStream(ImgDat)

            'convert the stream to a bitmap
            '-----------------------------------
            Using tmpImg As Bitmap = Bitmap.FromStream(ImgStm)

                'assign the width and height
                '--------------------------
                ImageSize = New Size(tmpImg.Width, tmpImg.Height)
            End Using
        End Using
    End Function
#End Region

#Region "Types"

    ''' <summary>
    ''' This accepts a bare extension with or without a dot, or a longer name, which GetExtension
    ''' reduces. For example, "photo.png" becomes ".png". ".tiff" and ".jpeg" are 5 characters, stay
    ''' unchanged and match nothing, so the result is Nothing.
    ''' </summary>
    Public Function FormatByExt(ByVal UseExt As String) As ImageFormat
        '---------------------------------------------------
        'Purpose: identify the image format by its extension
        'Inputs: UseExt
        'Outputs: returns Nothing or an ImageFormat
        '----------------------------------------------------


        'validate image extension
        '---------------------------------
        If (UseExt.Length > 4) Then UseExt = IO.Path.GetExtension(UseExt)
        FormatByExt = Nothing
        Select Case UseExt.ToUpper
            Case ".BMP", "BMP" : Return ImageFormat.Bmp
            Case ".EMF", "EMF" : Return ImageFormat.Emf
            Case ".GIF", "GIF" : Return ImageFormat.Gif
            Case ".JPG", "JPG", ".JPEG", "JPEG" : Return ImageFormat.Jpeg
            Case ".PNG", "PNG" : Return ImageFormat.Png
            Case ".TIF", "TIF", ".TIFF", "TIFF" : Return ImageFormat.Tiff
            Case ".WMF", "WMF" : Return ImageFormat.Wmf
        End Select

    End Function

    ''' <summary>
    ''' Codecs are matched on FormatID against the format's Guid. If no codec matches, the result is
    ''' Nothing.
    ''' </summary>
    Private Function GetEncoder(ByVal format As ImageFormat) As ImageCodecInfo
        '-----------------------------------------------------------
        'Purpose: load a codec for a particular image type
        'Inputs: format
        'Outputs: returns an Encoder
        '------------------------------------------------------------

        Dim codecs As ImageCodecInfo() = ImageCodecInfo.GetImageDecoders()

        Dim codec As ImageCodecInfo
        For Each codec In codecs
            If codec.FormatID = format.Guid Then Return codec
        Next codec
        Return Nothing
    End Function
#End Region

#Region "Rational"

    ''' <summary>
    ''' Each value takes 8 bytes: a signed 32-bit numerator, then a signed 32-bit denominator, in
    ''' the machine's byte order. Trailing bytes beyond a multiple of 8 are ignored, so 20 bytes
    ''' give 2 values. For example, bytes 72,0,0,0,1,0,0,0 give 72/1 = 72.0.
    ''' </summary>
    Public Function RationalDoubles(ByVal SrcDat() As Byte) As List(Of Double)

        'initialize the list of rational doubles
        '------------------------------------------
        RationalDoubles = New List(Of Double)

        'determine the total number of doubles to read
        '-------------------------------------------------
        Dim ValCnt As Integer = SrcDat.Length \ 8

        'loop through the values and get the numerator and denominator
        '-----------------------------------------------------------
        Dim BegInd As Integer = 0
        For VllInd As Integer = 0 To ValCnt - 1

            'convert the first four bytes to the numerator
            ' and the last four bytes into the denominator
            '---------------------------------------------
            Dim ValNum As Integer = BitConverter.ToInt32(SrcDat, BegInd + 0)
            Dim ValDen As Integer = BitConverter.ToInt32(SrcDat, BegInd + 4)

            'add the rational value to the list
            '--------------------------------------
            RationalDoubles.Add(ValNum / ValDen)
            BegInd += 8
        Next
    End Function

    ''' <summary>
    ''' The denominator depends on how many digits follow "." in the default ToString. With 0 or 1
    ''' digit it is 10 (2.5 gives 25/10); with 2 digits it is 100 (0.75 gives 75/100). The fraction
    ''' is never reduced. A culture whose decimal separator is not "." always takes the 10 branch.
    ''' </summary>
    Public Sub RationalEstimate(ByVal SrcDbl As Double,
                                ByRef SetNum As Integer,
                                ByRef SetDen As Integer)

        Dim NumVal As Integer = 0
        Dim DenVal As Integer = 0
        Dim DblSts As Integer = 0
        Dim DelPrc As String = SrcDbl.ToString
        If DelPrc.Contains(".") Then DblSts = DelPrc.Substring(DelPrc.IndexOf(".") + 1).Length
        Select Case DblSts
            Case 0, 1
                DenVal = 10
                ' Large inputs overflow the Integer conversion here and throw, since only the last
                ' branch catches.
                NumVal = SrcDbl * DenVal
            Case 2
                DenVal = 100
                NumVal = SrcDbl * DenVal
            ' With 3 or more digits, the denominator is as large as fits: for 3.14159 it is about
            ' 683.5 million, which keeps the numerator near Integer.MaxValue. If the multiply
            ' overflows, the exception is swallowed and the numerator stays 0.
            Case Else
                Try
                    If Math.Abs(SrcDbl) > 1 Then
                        DenVal = ((Integer.MaxValue / Math.Abs(SrcDbl)) - 1)
                    Else
                        DenVal = Integer.MaxValue
                    End If
                    NumVal = SrcDbl * DenVal
                Catch ex As Exception

                End Try
        End Select
        SetNum = NumVal
        SetDen = DenVal
    End Sub

#End Region

#Region "Imaging"

    ''' <summary>
    ''' BegInd is a byte offset, not an index of doubles. Value needs at least BegInd + 8 bytes.
    ''' </summary>
    <Extension()>
    Public Function ToDouble(ByVal PrpItm As PropertyItem, Optional ByVal BegInd As Integer = 0) As Double
        Return BitConverter.ToDouble(PrpItm.Value, BegInd)
    End Function

    ''' <summary>
    ''' If Len is not a multiple of 8, the last read runs short and throws. For example, with Len 12
    ''' the read at offset 8 needs bytes up to 16.
    ''' </summary>
    <Extension()>
    Public Function ToDoubleList(ByVal PrpItm As PropertyItem) As List(Of Double)

        'initialize the list
        '-------------------------
        ToDoubleList = New List(Of Double)

        'loop through the data in the property item, incrementing every eight
        ' bytes to get the next double
        '------------------------------------------
        For IntInd As Integer = 0 To PrpItm.Len - 1 Step 8
            ToDoubleList.Add(BitConverter.ToDouble(PrpItm.Value, IntInd))
        Next
    End Function

    ''' <summary>
    ''' The value is read as signed and widened with its sign, so bytes FF FF give -1, not 65535.
    ''' </summary>
    <Extension()>
    Public Function ToInt16(ByVal PrpItm As PropertyItem, Optional ByVal BegInd As Integer = 0) As Integer
        Return BitConverter.ToInt16(PrpItm.Value, BegInd)
    End Function

    ''' <summary>
    ''' An odd Len makes the last two-byte read run short and throw.
    ''' </summary>
    <Extension()>
    Public Function ToInt16List(ByVal PrpItm As PropertyItem) As List(Of Int16)

        'initialize the list of 16 bit integers
        '---------------------------------------------
        ToInt16List = New List(Of Short)

        'loop through the data in the property item incrementing every
        ' two bytes to get the next 16 bit integer
        '-----------------------------------------------------------
        For IntInd As Integer = 0 To PrpItm.Len - 1 Step 2
            ToInt16List.Add(BitConverter.ToInt16(PrpItm.Value, IntInd))
        Next
    End Function

    ''' <summary>
    ''' If Len is not a multiple of 4, the last read throws. For example, Len 6 fails at offset 4.
    ''' </summary>
    <Extension()>
    Public Function ToInt32List(ByVal PrpItm As PropertyItem) As List(Of Integer)

        'initialize the list of integers
        '-----------------------------------------
        ToInt32List = New List(Of Integer)

        'loop through the data in the property item, incrementing every four
        ' bytes to get the next integer
        '------------------------------------------
        For IntInd As Integer = 0 To PrpItm.Len - 1 Step 4
            ToInt32List.Add(BitConverter.ToInt32(PrpItm.Value, IntInd))
        Next
    End Function

    ''' <summary>
    ''' ASCII decoding turns bytes above 127 into "?". Trim removes NULs only from the ends, so NULs
    ''' inside the text stay.
    ''' </summary>
    <Extension()>
    Public Function ToStringX(ByVal PrpItm As PropertyItem) As String
        Return Text.ASCIIEncoding.ASCII.GetString(PrpItm.Value).Trim(vbNullChar)
    End Function
#End Region


End Module
