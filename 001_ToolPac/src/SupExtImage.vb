Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

''' <summary>
''' Bmp class supplemental methods
''' </summary>
Public Module SupExtImage

#Region "SaveByStream - Save using ... creation of bmp using stream avoids file lock."

    ''' <summary>
    ''' Load bmp using stream to allow deletion or overwrite of source file... 
    ''' </summary>
    ''' <param name="ImgFil">Path to image file</param>
    ''' <remarks>Image file format is determined by file extension.</remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function LoadByStream(ImgFil As String) As Bitmap

        ' The whole file is read into memory first so no file handle stays open on the source, and
        ' the caller can overwrite or delete the file right after loading.
        Dim objBmp As Bitmap = Nothing
        Dim bmpDat() As Byte = System.IO.File.ReadAllBytes(ImgFil)
        Dim ms As New MemoryStream(bmpDat)
        objBmp = System.Drawing.Image.FromStream(ms)
        LoadByStream = objBmp

    End Function

    ''' <summary>
    ''' Saves bmp image path, but using stream, thus avoiding lock...
    ''' </summary>
    ''' <param name="SrcBmp">Source Bitmap object</param>
    ''' <param name="ImgFil">Save image file path</param>
    ''' <remarks>Format is determined by file name extension.</remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Sub SaveByStream(SrcBmp As Bitmap, ImgFil As String)

        Using ms As New IO.MemoryStream()
            ' Encoding goes to memory first and the file is opened only afterwards with
            ' FileMode.Create, so an encoding failure never truncates an existing file. The format
            ' comes from the extension of ImgFil; an extension FormatByExt does not recognise
            ' yields Nothing.
            SrcBmp.Save(ms, FormatByExt(Path.GetExtension(ImgFil))) : Using fs As New IO.FileStream(ImgFil, IO.FileMode.Create, IO.FileAccess.Write)
                ms.WriteTo(fs) : fs.Close() : End Using : ms.Close()
        End Using

    End Sub

#End Region

#Region "Save - using thumbprint format detection"


    ''' <summary>
    ''' Save with a specified filename
    ''' </summary>
    ''' <param name="SrcBmp">Bmp Object</param>
    ''' <param name="ImgFil">Filename to save to</param>
    <System.Runtime.CompilerServices.Extension>
    Public Sub SaveAs(SrcBmp As Bitmap, ImgFil As String, Optional JpgQty As Byte = 100)
        'Now identify the format to save to the image file to:
        Dim EncParam As EncoderParameter
        Dim EncParams As EncoderParameters
        Dim Info As ImageCodecInfo
        Dim Qty As Long
        Dim Myenc As [Encoder]
        ' Only the extension decides the format. Anything other than the five formats below
        ' falls through the Select and nothing is written.
        Dim Ext As String = Path.GetExtension(ImgFil).ToUpper
        Select Case Ext
            Case ".BMP" : SrcBmp.Save(ImgFil, Imaging.ImageFormat.Bmp)
            Case ".GIF" : SrcBmp.Save(ImgFil, Imaging.ImageFormat.Gif)
            Case ".JPG", ".JPEG"
                Qty = JpgQty
                ' JPEG goes through the codec overload so that an EncoderParameters holding one
                ' Quality entry can be passed. The other formats use the codec's defaults.
                Info = GetEncoder(Imaging.ImageFormat.Jpeg)
                Myenc = Encoder.Quality
                EncParam = New EncoderParameter(Myenc, Qty)
                EncParams = New EncoderParameters(1)
                EncParams.Param(0) = EncParam
                SrcBmp.Save(ImgFil, Info, EncParams)
            Case ".PNG" : SrcBmp.Save(ImgFil, Imaging.ImageFormat.Png)
            Case ".TIF", ".TIFF" : SrcBmp.Save(ImgFil, Imaging.ImageFormat.Tiff)
        End Select
    End Sub


#End Region

#Region "Conversions to Other Types"

    ''' <summary>
    ''' Provides a Base64-formatted string used for common formatting in many applications...
    ''' </summary>
    ''' <param name="BmpObj">Bitmap Object to convert to a Base64 string.</param>
    ''' <returns>Base-64 Formatted String.</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToBase64(BmpObj As Bitmap) As String

        ' The output is always BMP-encoded, whatever format the bitmap was loaded from. The Base64
        ' text is therefore an uncompressed image and can be much larger than the source file.
        Using ms As New IO.MemoryStream() : BmpObj.Save(ms, Imaging.ImageFormat.Bmp)
            ToBase64 = System.Convert.ToBase64String(ms.ToArray) : ms.Close() : End Using

    End Function

    ''' <summary>
    ''' Downloads an image from the given address.
    ''' </summary>
    ''' <param name="ImgUrl">Address of the image.</param>
    ''' <returns>Downloaded Bitmap.</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function ImageDownload(ImgUrl As String) As Bitmap

        Dim ImgDat() As Byte
        Dim ms As IO.MemoryStream
        Using wc As New WebClient()
            ImgDat = wc.DownloadData(ImgUrl)
        End Using
        ' The stream is not disposed because a Bitmap built from a stream needs that stream for
        ' the whole life of the bitmap.
        ms = New IO.MemoryStream(ImgDat)
        Return New Bitmap(ms)

    End Function


#End Region

#Region "Image Formats"

    ''' <summary>
    ''' List of supported image extensions.
    ''' </summary>
    ''' <returns>List of extensions without dot.</returns>
    Public Function ImageExtensions() As List(Of String)

        ' Entries are upper case and have no leading dot. Callers comparing against
        ' Path.GetExtension must strip the dot and upper-case the value first.
        ImageExtensions = New List(Of String)({"BMP", "EMF", "GIF", "JPG", "PNG", "TIF", "TIFF", "WMF"})

    End Function

    ''' <summary>
    ''' Information for "Image Filters" based on extensions.
    ''' </summary>
    ''' <returns>Filters string for dialog boxes.</returns>
    Public Function ImageFilters() As String

        Dim Resp As String = ""
        ' Entries alternate between a description and a pattern, separated by '|'. The first pair
        ' is the combined filter. The last pattern must not end in '|', or a file dialog rejects
        ' the whole filter string.
        Resp &= "All Supported Formats|*.bmp;*.gif;*.jpg;*.png;*.tif|"
        Resp &= "Windows Bitmap (*.bmp)|*.bmp|"
        Resp &= "CompuServe Gif (*.gif)|*.gif|"
        Resp &= "Joint Photographic Experts Group (*.jpg)|*.jpg|"
        Resp &= "Portable Network Graphics (*.png)|*.png|"
        Resp &= "Tagged Image File (*.tif)|*.tif"
        Return Resp

    End Function

    ''' <summary>
    ''' Reads the size of an image file without locking the file.
    ''' </summary>
    ''' <param name="ImgFil">Path to image file</param>
    ''' <returns>Width and height of the image.</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function ImageSize(ImgFil As String) As Size

        Dim ImgDat() As Byte
        ImageSize = New Size
        ' The bytes are read up front so that the file is not held open while the size is taken.
        ImgDat = System.IO.File.ReadAllBytes(ImgFil)
        Using ms As New MemoryStream(ImgDat)
            Using TmpBmp As Bitmap = System.Drawing.Image.FromStream(ms)
                ImageSize = New Size(TmpBmp.Width, TmpBmp.Height)
            End Using
        End Using

    End Function

    ''' <summary>
    ''' Translates given extention into corresponding image format to be used with Image object.
    ''' </summary>
    ''' <param name="UseExt">Extension without path.</param>
    ''' <returns>Imaging.ImageFormat that matches extension</returns>
    ''' <remarks>Returns nothing if no corresponding image format found.</remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function FormatByExt(UseExt As String) As Imaging.ImageFormat

        ' Inputs longer than four characters are treated as a file name or path and reduced to
        ' their extension. For example, "photo.png" becomes ".png", while "png" and ".png" are
        ' matched as given.
        If UseExt.Length > 4 Then UseExt = Path.GetExtension(UseExt)

        FormatByExt = Nothing

        ' Both the bare and the dotted form are accepted for each case. No match leaves the result
        ' as Nothing, so callers must handle a null format.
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

#End Region

#Region "Estimate - Get rational estimate..."

    ''' <summary>
    ''' Assumes a byte array with 32-bit integer pairs of numerator/denominator will create a list of double values based on rational value of each pair.
    ''' </summary>
    ''' <param name="SrcDat">Array of bytes representing proper value for mod-4 array (8 bytes per double).</param>
    ''' <returns>List of doubles.</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function RationalDoubles(SrcDat() As Byte) As List(Of Double)

        RationalDoubles = New List(Of Double)
        ' Each value takes 8 bytes: a 4-byte numerator followed by a 4-byte denominator. Trailing
        ' bytes that do not fill a whole pair are ignored. For example, 20 bytes give 2 values.
        Dim ValCnt As Integer = SrcDat.Length \ 8
        Dim BytPtr As Integer = 0
        For ValIdx As Integer = 0 To ValCnt - 1
            Dim Nmr As Integer = BitConverter.ToInt32(SrcDat, BytPtr + 0)
            Dim Dem As Integer = BitConverter.ToInt32(SrcDat, BytPtr + 4)
            ' VB's '/' on two Integers yields a Double. A zero denominator therefore produces
            ' Infinity or NaN rather than an exception.
            RationalDoubles.Add(Nmr / Dem)
            BytPtr += 8
        Next

    End Function

    ''' <summary>
    ''' Identifies a relatively accurate fraction based on input double value.
    ''' </summary>
    ''' <param name="SrcDbl">Given real number (as distinguished from an integer number)</param>
    ''' <param name="SetNum">Returning numerator value in the fraction.</param>
    ''' <param name="SetDen">Retruning denominator value in the fraction.</param>
    ''' <remarks>This is a simple estimate, not necessarily representative of an exact value which OR may not be expressible as an exact fraction.</remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Sub RationalEstimate(SrcDbl As Double, ByRef SetNum As Integer, ByRef SetDen As Integer)
        Dim Numer As Integer = 0
        Dim Denom As Integer = 0
        Dim DecPls As Integer = 0
        ' The number of decimal places is counted on the invariant-culture string, so the
        ' separator is always '.'. An integral value such as 3 has no '.' and counts as 0 places.
        Dim DblStr As String = SrcDbl.ToString(Globalization.CultureInfo.InvariantCulture)
        If DblStr.Contains(".") Then DecPls = DblStr.Substring(DblStr.IndexOf(".") + 1).Length
        Select Case DecPls
            Case 0, 1
                ' Zero or one decimal places use tenths. For example, 0.5 gives 5/10 and 3 gives
                ' 30/10.
                Denom = 10 : Numer = CInt(SrcDbl * Denom)
            Case 2
                Denom = 100 : Numer = CInt(SrcDbl * Denom)
            ' For three or more places the denominator is made as large as Integer allows while
            ' the numerator still fits. For example, 3.125 gives Denom = CInt(2147483647 / 3.125 -
            ' 1) = 687194766 and Numer = 2147483644.
            Case Else
                Try
                    If Math.Abs(SrcDbl) > 1.0 Then
                        Denom = CInt(Integer.MaxValue / Math.Abs(SrcDbl) - 1)
                    Else
                        Denom = Integer.MaxValue
                    End If
                    ' If this product overflows Integer, the exception is swallowed. Numer then
                    ' stays 0 while Denom keeps the value already assigned.
                    Numer = CInt(SrcDbl * Denom)
                Catch ex As Exception
                End Try
        End Select
        SetNum = Numer
        SetDen = Denom
    End Sub

#End Region

#Region "Conversions"

    ''' <summary>
    ''' Gets single double value from property item based on optional given index of property item's value.
    ''' </summary>
    ''' <param name="PrpItm">PropertyItem object</param>
    ''' <param name="BegInd">Optional beginning index</param>
    ''' <returns>Double Value from PropertyItem</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToDouble(PrpItm As PropertyItem, Optional BegInd As Integer = 0) As Double
        ' BegInd is a byte offset into Value, not an element index. Eight bytes from that offset
        ' must exist.
        Return BitConverter.ToDouble(PrpItm.Value, BegInd)
    End Function

    ''' <summary>
    ''' Returns a list of doubles from PropertyItem object.
    ''' </summary>
    ''' <param name="PrpItm">PropertyItem object</param>
    ''' <returns>Double list from PropertyItem...</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToDoubleList(PrpItm As PropertyItem) As List(Of Double)

        ToDoubleList = New List(Of Double)
        ' Value is read in 8-byte steps. Len must be a multiple of 8, or the last read runs past
        ' the end of the array and throws.
        For Cnt As Integer = 0 To PrpItm.Len - 1 Step 8
            ToDoubleList.Add(BitConverter.ToDouble(PrpItm.Value, Cnt))
        Next

    End Function

    ''' <summary>
    ''' Gets single Integer (Int16) value from property item based on optional given index of property item's value.
    ''' </summary>
    ''' <param name="PrpItm">PropertyItem object</param>
    ''' <param name="BegInd">Optional beginning index</param>
    ''' <returns>Int16 Value from PropertyItem</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToInt16(PrpItm As PropertyItem, Optional BegInd As Integer = 0) As Integer
        ' BegInd is a byte offset. The Int16 result is widened to Integer on return.
        Return BitConverter.ToInt16(PrpItm.Value, BegInd)
    End Function

    ''' <summary>
    ''' Returns a list of 16-bit Integer values (Int16) from PropertyItem object.
    ''' </summary>
    ''' <param name="PrpItm">PropertyItem object</param>
    ''' <returns>16-bit Integer list from PropertyItem...</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToInt16List(PrpItm As PropertyItem) As List(Of Int16)

        ToInt16List = New List(Of Short)
        ' Value is read in 2-byte steps, so Len must be even.
        For Cnt As Integer = 0 To PrpItm.Len - 1 Step 2
            ToInt16List.Add(BitConverter.ToInt16(PrpItm.Value, Cnt))
        Next

    End Function

    ''' <summary>
    ''' Gets list of 32-bit integers from property item, 4 bytes each.
    ''' </summary>
    ''' <param name="PrpItm">PropertyItem object</param>
    ''' <returns>Integer list from PropertyItem...</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToInt32List(PrpItm As PropertyItem) As List(Of Integer)

        ToInt32List = New List(Of Integer)
        ' Value is read in 4-byte steps, so Len must be a multiple of 4.
        For Cnt As Integer = 0 To PrpItm.Len - 1 Step 4
            ToInt32List.Add(BitConverter.ToInt32(PrpItm.Value, Cnt))
        Next

    End Function

    ''' <summary>
    ''' Returns a single string value from PropertyItem object.
    ''' </summary>
    ''' <param name="PrpItm">PropertyItem object</param>
    ''' <returns>String from PropertyItem...</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToStringX(PrpItm As PropertyItem) As String

        ' ASCII property values are normally nul-terminated. Trimming Chr(0) drops the terminator
        ' and any nul padding at either end.
        ToStringX = Text.Encoding.ASCII.GetString(PrpItm.Value).Trim(Chr(0))

    End Function

    ''' <summary>
    ''' Finds the codec that matches the given image format.
    ''' </summary>
    ''' <param name="format">Image format</param>
    ''' <returns>Matching codec or nothing.</returns>
    Private Function GetEncoder(format As ImageFormat) As ImageCodecInfo

        Dim codecs As ImageCodecInfo() = ImageCodecInfo.GetImageDecoders()
        For Each codec As ImageCodecInfo In codecs
            If codec.FormatID = format.Guid Then Return codec
        Next
        Return Nothing

    End Function

#End Region

End Module
''' <summary>
''' Integer class supplemental methods
''' </summary>
Public Module SupExtInteger

    ''' <summary>
    ''' Structure of integer pair used here in some cases.
    ''' </summary>
    Public Structure IntegerPair : Dim Item1, Item2 As Integer : End Structure

    ''' <summary>
    ''' Structure of integer pair used here in some cases.
    ''' </summary>
    Public Structure Int16Pair : Dim Item1, Item2 As Short : End Structure

    ''' <summary>
    ''' Structure of integer pair used here in some cases.
    ''' </summary>
    Public Structure Int32Pair : Dim Item1, Item2 As Integer : End Structure

#Region "Checks..."

    ''' <summary>
    ''' Checks whether contained value is within two given values.
    ''' </summary>
    ''' <param name="ChkVal">Given value to be tested for range.</param>
    ''' <param name="ValOne">Given value for one end of the range.</param>
    ''' <param name="ValTwo">Given value for the other end of the range.</param>
    ''' <returns>Boolean: true if given value is within range.</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Between(ChkVal As Integer, ValOne As Integer, ValTwo As Integer) As Boolean

        ' The two bounds may be given in either order and both are inclusive. For example,
        ' Between(5, 10, 1) and Between(5, 1, 10) are both True.
        If ValTwo > ValOne Then
            If ChkVal >= ValOne AndAlso ChkVal <= ValTwo Then Return True
        ElseIf ValTwo < ValOne Then
            If ChkVal >= ValTwo AndAlso ChkVal <= ValOne Then Return True
        ElseIf ValTwo = ValOne Then
            ' When the bounds are equal, the range holds only that single value.
            Return ChkVal = ValOne
        End If
        Return False
    End Function

    ''' <summary>
    ''' Checks if current value is number is even
    ''' </summary>
    ''' <returns>Return True if number is even.</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsEven(ChkVal As Integer) As Boolean
        Return ChkVal Mod 2 = 0
    End Function

    ''' <summary>
    ''' Checks if current value is number is odd
    ''' </summary>
    ''' <returns>Return True if number is odd.</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsOdd(ChkVal As Integer) As Boolean
        Return ChkVal Mod 2 <> 0
    End Function

    ''' <summary>
    ''' Checks if current value is zero
    ''' </summary>
    ''' <returns>Return True if number is zero.</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsZero(ChkVal As Integer) As Boolean
        Return ChkVal = 0
    End Function

#End Region

#Region " Operations "

    ''' <summary>
    ''' Performs simple addition - see also "Increment"
    ''' </summary>
    ''' <param name="ChkVal">Value 1</param>
    ''' <param name="AddVal">Value 2</param>
    ''' <returns>Sum of Value 1 plus Value 2</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Add(ChkVal As Integer, AddVal As Integer) As Integer
        Return ChkVal + AddVal
    End Function

    ''' <summary>
    ''' Subtracts one value from the other.
    ''' </summary>
    ''' <param name="ChkVal">Value 1</param>
    ''' <param name="SubVal">Value 2</param>
    ''' <returns>Difference Value 1 Minus Value 2</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Subtract(ChkVal As Integer, SubVal As Integer) As Integer
        Return ChkVal - SubVal
    End Function

    ''' <summary>
    ''' Converts int value to double
    ''' </summary>
    ''' <returns>Double Value</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToDouble(ChkVal As Integer) As Double
        Return System.Convert.ToDouble(ChkVal)
    End Function

    ''' <summary>
    ''' Converts int value to single
    ''' </summary>
    ''' <returns>Single Value</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToSingle(ChkVal As Integer) As Single
        Return System.Convert.ToSingle(ChkVal)
    End Function

#End Region

#Region " Lists "

    ''' <summary>
    ''' Adds value only if it isn't already in list...
    ''' </summary>
    ''' <param name="ChkLst">The List of integers to be validated</param>
    ''' <param name="ChkInt">Integer value to be added to checked list if it's not already in it.</param>
    <System.Runtime.CompilerServices.Extension>
    Public Sub CheckAdd(ByRef ChkLst As List(Of Integer), ChkInt As Integer)
        ' The list stays free of duplicates only as long as every insertion goes through this
        ' method. The lookup is a linear scan.
        If ChkLst.IndexOf(ChkInt) = -1 Then ChkLst.Add(ChkInt)
    End Sub

    ''' <summary>
    ''' Returns the last value in list - or zero if empty list.
    ''' </summary>
    ''' <returns>Last value from list - or zero if empty list.</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function Last(ByRef ChkLst As List(Of Integer)) As Integer
        ' An empty list and a list whose last item is 0 both return 0, so the result alone cannot
        ' tell them apart.
        If ChkLst.Count > 0 Then Return ChkLst(ChkLst.Count - 1)
        Return 0
    End Function

#End Region

End Module
