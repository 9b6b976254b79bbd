Imports Teigha.Geometry
Imports System.Runtime.InteropServices

Public Module SupGenConvert

    ''' <summary>
    ''' calculates azimuth value from bearing input string
    ''' </summary>
    ''' <param name="BrgStr">bearing string, for example, "N45d38'0.00"E"</param>
    ''' <returns>azimuth value (double)</returns>
    Public Function Brg2Az(ByVal BrgStr As String) As Double

        ' Trim and uppercase first, so that leading spaces or lowercase letters cannot spoil the
        ' quadrant letters read next.
        BrgStr = BrgStr.Trim.ToUpper

        ' The quadrant key is the first letter plus the last letter, e.g. "N45d38'0.00"E" gives
        ' "NE". Any other pair matches no case and the azimuth stays 0.
        Dim QuaDir As String =
            BrgStr.Substring(0, 1) &
            BrgStr.Substring(BrgStr.Length - 1, 1)

        BrgStr = BrgStr.Replace(" ", "")
        ' Spaces are removed before the two quadrant letters are cut off. Input shorter than two
        ' characters throws.
        BrgStr = BrgStr.Substring(1, BrgStr.Length - 2)

        Dim DegVal As Double = SupGenConvert.Dms2DD(BrgStr)

        Brg2Az = 0

        ' Worked values for a 45 degree bearing: NE 45, SE 135, SW 225, NW 315. Abs keeps a signed
        ' angle from flipping the quadrant arithmetic.
        Select Case QuaDir
            Case "NE" : Brg2Az = Math.Abs(DegVal)
            Case "SE" : Brg2Az = 180 - Math.Abs(DegVal)
            Case "SW" : Brg2Az = 180 + Math.Abs(DegVal)
            Case "NW" : Brg2Az = 360 - Math.Abs(DegVal)
        End Select

    End Function

    ''' <summary>
    ''' azimuth from traditional surveyor's field book bearing
    ''' </summary>
    ''' <param name="BrgStr">bearing string, for example, "139045'00"E" or "139 45' 0.00""</param>
    ''' <returns>azimuth in degrees</returns>
    Public Function BrgQua2Az(ByVal BrgStr As String) As Double
        ' The first character is the quadrant digit: 1 NE, 2 SE, 3 SW, 4 NW. There is no trim, so
        ' a leading space gives quadrant " " and an azimuth of 0.
        Dim QuaDir As String = BrgStr.Substring(0, 1)
        BrgStr = BrgStr.Replace(" ", "")
        ' Only the leading digit is cut off here; a trailing "E" is stripped inside Dms2DD.
        BrgStr = BrgStr.Substring(1, BrgStr.Length - 1)
        Dim DegVal As Double = Dms2DD(BrgStr)
        BrgQua2Az = 0
        Select Case QuaDir
            Case "1" : BrgQua2Az = Math.Abs(DegVal)
            Case "2" : BrgQua2Az = 180 - Math.Abs(DegVal)
            Case "3" : BrgQua2Az = 180 + Math.Abs(DegVal)
            Case "4" : BrgQua2Az = 360 - Math.Abs(DegVal)
        End Select
    End Function

    ''' <summary>
    ''' convert array of bytes to list of double values
    ''' </summary>
    ''' <param name="SrcDat">byte array</param>
    ''' <returns>list of double values</returns>
    Public Function ByteArrayToDoubles(ByVal SrcDat As Byte()) As List(Of Double)
        ByteArrayToDoubles = New List(Of Double)
        ' Integer division ignores trailing bytes past a multiple of 8, e.g. 20 bytes give 2
        ' values. Bytes are read in BitConverter's machine order.
        Dim NumVal As Integer = SrcDat.Length \ 8 'double = 8byte

        Dim iPtr As Integer = 0
        For i As Integer = 0 To NumVal - 1
            Dim PrcVal As Double = BitConverter.ToDouble(SrcDat, iPtr + 0)
            ByteArrayToDoubles.Add(PrcVal)
            iPtr += 8
        Next
    End Function

    ''' <summary>
    ''' The value passes through Integer first, so values outside the Short range throw
    ''' OverflowException.
    ''' </summary>
    Public Function CInt16(ByVal PrcVal As Object) As Short
        CInt16 = CType(CType(PrcVal, Integer), Short)
    End Function
    Public Function CInt32(ByVal PrcVal As Object) As Integer
        CInt32 = CType(PrcVal, Integer)
    End Function
    Public Function CInt64(ByVal PrcVal As Object) As Long
        CInt64 = CType(PrcVal, Long)
    End Function

    ''' <summary>
    ''' converts decimalized degrees to degrees, minutes, seconds.
    ''' </summary>
    ''' <param name="DecVal">decimal degrees</param>
    ''' <param name="NumDec">number of decimal places: typically either 0 (default) or 3.</param>
    ''' <returns>format DD.MMSS</returns>
    Public Function Dec2Dms(ByVal DecVal As Double, Optional ByVal NumDec As Integer = 0) As String

        Dim MagStr As SupGenConvert.DmsData = SupGenConvert.Dd2DmsData(
                                        DecVal, NumDec)

        ' No separator sits between minutes and seconds, e.g. 11.5 gives "11.3000". The sign is
        ' lost because Dd2DmsData works on the magnitude.
        Dec2Dms = MagStr.Degrees & "." & MagStr.Minutes & MagStr.Seconds

    End Function


    ''' <summary>
    ''' convert decimalized dgrees to degrees, minutes, seconds
    ''' </summary>
    ''' <param name="DecVal">Azimuth value</param>
    ''' <param name="NumDec">decimal places for seconds</param>
    ''' <returns>string DD°MM'SS": "011°00'00.00""</returns>
    Public Function Dd2Dms(ByVal DecVal As Double,
                              Optional NumDec As Integer = 0) As String

        Dim MagStr As SupGenConvert.DmsData = SupGenConvert.Dd2DmsData(
                                        DecVal, NumDec)

        Dim ResStr As String

        ' The sign is restored here because Dd2DmsData returns magnitude only, e.g. -0.4 gives
        ' "-00°24'00"".
        If DecVal >= 0 Then
            ResStr = MagStr.Degrees & "°" & MagStr.Minutes &
                     "'" & MagStr.Seconds & """"
        Else
            ResStr = "-" & MagStr.Degrees & "°" & MagStr.Minutes &
                     "'" & MagStr.Seconds & """"
        End If

        Return ResStr

    End Function

    Public Structure DmsData
        Public Degrees, Minutes, Seconds As String
    End Structure
    Public Function Dd2DmsData(ByVal DecVal As Double,
            Optional NumDec As Integer = 0) As SupGenConvert.DmsData

        ' Only the magnitude is converted; callers add the sign.
        DecVal = Math.Abs(DecVal)

        Dim DegStr, MinStr, SecStr As String

        Dim DegVal As Integer = Fix(DecVal)

        Dim MinVal As Double = (DecVal - DegVal) * 60
        Dim MInt As Integer = Fix(MinVal)

        Dim SecInt As Integer
        Dim SecVal As Double = (MinVal - MInt) * 60

        SecInt = Fix(SecVal)
        ' Seconds round half up, e.g. 59.6 becomes 60 and is carried below.
        If SecVal - SecInt >= 0.5 Then
            SecInt += 1
        End If

        ' For whole seconds, 60 carries into minutes and 60 minutes carry into degrees, e.g.
        ' 10.99999 gives 11°00'00".
        If NumDec = 0 Then

            'if the integer seconds is >= 60 conversion error
            If SecInt = 60 Then
                SecInt = 0 : MInt += 1 'bump minutes
                If MInt = 60 Then
                    MInt = 0 : DegVal += 1 'bump degrees
                End If
            End If

        Else 'for decimal seconds
            ' The carry is taken only when the seconds round to 60 at NumDec places; the printed
            ' seconds come from SecVal.
            If Math.Round(SecVal, NumDec, MidpointRounding.AwayFromZero) >= 60 And MInt < 60 Then
                MInt += 1
                SecInt = 0 : SecVal = 0
            End If
            If MInt = 60 And DegVal < 360 Then
                DegVal += 1
                MInt = 0
            End If

        End If

        ' Degrees are padded to at least two digits, and three-digit values are kept: 5 gives
        ' "05", 123 gives "123".
        DegStr = IIf(DegVal < 100, Right("0" & DegVal, 2), Format(DegVal, "0"))
        MinStr = Right("0" & MInt, 2)

        If NumDec = 0 Then
            SecStr = Right("0" & Format(SecInt, "0"), 2)
        Else
            Dim SecFmt As String = "0." & StrDup(NumDec, "0")
            ' Zero-padded seconds with NumDec decimals, e.g. NumDec 2 and 5.5 give "05.50".
            SecStr = Right("0" & Format(SecVal, SecFmt), 2 + NumDec + 1)
        End If

        Return New DmsData With {.Degrees = DegStr,
                                .Minutes = MinStr,
                                .Seconds = SecStr}

    End Function

    ''' <summary>
    ''' convert DMS string to double: attemps to force valid dms value
    ''' </summary>
    ''' <param name="DegMinSec">latitude or longitude string</param>
    ''' <returns>decimalized degrees</returns>
    Public Function Dms2DD(ByVal DegMinSec As String) As Double
        ' Layouts that are not recognised leave every part at "00" and return 0.
        Dms2DD = 0 'init return

        Dim DegStr As String = "00",
            MinStr As String = "00",
            SecStr As String = "00"

        Dim ToProc As String = DegMinSec.ToUpper
        ToProc = ToProc.Replace(" ", "") 'strip all spaces
        ' Hemisphere letters are removed here; the sign is applied at the end from the original
        ' text.
        ToProc = ToProc.Replace("N", "") 'strip hemisphere indicators
        ToProc = ToProc.Replace("E", "")
        ToProc = ToProc.Replace("S", "")
        ToProc = ToProc.Replace("W", "")

        Dim IdxDeg As Integer,
            IdxMin As Integer,
            IdxSec As Integer

        ' Symbol form: minutes need ' and seconds need " after it, e.g. 45°38'12.5" gives
        ' 45.636806.
        If ToProc.Contains("°") Then 'have degree sign, so
            IdxDeg = ToProc.IndexOf("°") 'get location of degrees
            DegStr = ToProc.Substring(0, IdxDeg)
            IdxMin = ToProc.IndexOf("'") 'location of minutes

            If IdxMin > 0 Then
                MinStr = ToProc.Substring(IdxDeg + 1, IdxMin - IdxDeg - 1)
                IdxSec = ToProc.IndexOf(Chr(34)) 'look for double quote

                If IdxSec > 0 Then
                    SecStr = ToProc.Substring(IdxMin + 1, IdxSec - IdxMin - 1)
                End If

            End If

        ElseIf ToProc.Contains(".") Then 're-format for pasted text from civil 3d: from civil3d combine degrees and minutes DD.MM, seconds follow but no indicator

            ' Dotted form DD.MMSS, e.g. "45.3812" gives degrees 45, minutes 38, seconds 12. A dot
            ' at index 3 or less allows up to three-digit degrees.
            IdxDeg = ToProc.IndexOf(".")
            If IdxDeg <= 3 Then 'likely has (at least 1) digit degrees
                DegStr = ToProc.Substring(0, IdxDeg)
                If ToProc.Length > IdxDeg + 2 Then 'prevent read beyond
                    MinStr = ToProc.Substring(IdxDeg + 1, 2)
                End If
                If ToProc.Length > IdxDeg + 4 Then 'prevent read beyond
                    SecStr = ToProc.Substring(IdxDeg + 3)
                End If

            Else 'likely has no decimal after degrees
                DegStr = ToProc.Substring(0, 2)
                MinStr = ToProc.Substring(2, 2)
                SecStr = ToProc.Substring(4)

            End If

        Else ' if no ° and no decimal

            ' Without symbols or a dot, 2-3 characters are degrees only and 6 are DDMMSS. Other
            ' lengths return 0.
            Select Case ToProc.Length

                Case 2, 3 'no minutes or seconds
                    DegStr = ToProc : MinStr = "00" : SecStr = "00"

                Case 6
                    DegStr = ToProc.Substring(0, 2)
                    MinStr = ToProc.Substring(2, 2)
                    SecStr = ToProc.Substring(4)

                Case Else
            End Select


        End If

        'convert seconds '1849 to '18.49
        If SecStr.Length > 2 AndAlso Not SecStr.Contains(".") Then
            ' Bare seconds gain an implied decimal, e.g. "1849" becomes 18.49.
            SecStr = SecStr.Substring(0, 2) & "." & SecStr.Substring(2)
        End If

        ' A negative degree value subtracts minutes and seconds, so -45°30' gives -45.5, not
        ' -44.5.
        If DegStr.StartsWith("-") Then
            Dms2DD = SupExtStrings.ToDouble(DegStr) -
                     (SupExtStrings.ToDouble(MinStr) / 60) -
                     (SupExtStrings.ToDouble(SecStr) / 3600)
        Else
            Dms2DD = SupExtStrings.ToDouble(DegStr) +
                     (SupExtStrings.ToDouble(MinStr) / 60) +
                     (SupExtStrings.ToDouble(SecStr) / 3600)
        End If

        ' This tests the original text, uppercased; a positive result turns negative when W or S is present.
        If DegMinSec.ToUpper.Contains("W") Or DegMinSec.ToUpper.Contains("S") Then 'west or south
            If Dms2DD > 0 Then Dms2DD = -Dms2DD
        End If

    End Function

    Public Function EndianDouble(ByVal CnvDbl As Double) As Double
        Dim BytAry As Byte() = BitConverter.GetBytes(CnvDbl)
        Dim RevAry(BytAry.Length - 1) As Byte

        ' This reverses the byte order and keeps the bit order inside each byte.
        For i As Integer = 0 To BytAry.Length - 1
            For j As Integer = 0 To 7

                RevAry(BytAry.Length - i - 1) +=
                        (BytAry(i) >> j And &H1) * (&H1 << j)

            Next
        Next

        Return BitConverter.ToDouble(RevAry, 0)
    End Function
    Public Function EndianInt32(ByVal CnvVal As Int32) As Int32
        Dim BytAry As Byte() = BitConverter.GetBytes(CnvVal)
        Dim RevAry(BytAry.Length - 1) As Byte

        For i As Integer = 0 To BytAry.Length - 1
            For j As Integer = 0 To 7

                RevAry(BytAry.Length - i - 1) +=
                        (BytAry(i) >> j And &H1) * (&H1 << j)

            Next
        Next

        Return BitConverter.ToInt32(RevAry, 0)
    End Function
    Public Function EndianInteger(ByVal PrcInt As Integer) As Integer
        Dim DatAry As Byte() = BitConverter.GetBytes(PrcInt)
        ' Only byte order is reversed here, as in EndianInt32; the bits of each byte keep their
        ' places.
        System.Array.Reverse(DatAry)
        Return BitConverter.ToInt32(DatAry, 0)
    End Function

    Public Function EndianSingle(ByVal PrcSng As Single) As Single
        Dim DatAry As Byte() = BitConverter.GetBytes(PrcSng)
        Array.Reverse(DatAry)
        Return BitConverter.ToSingle(DatAry, 0)
    End Function
    Public Function Rad2Deg(ByVal InVal As Double) As Double
        If InVal = 0 Then Return 0
        ' e.g. π/2 gives 90.
        Return InVal / Math.PI * 180
    End Function

    ''' <summary>
    ''' convert string into point3d (
    ''' </summary>
    ''' <param name="PntStr">comma or space delimited point values</param>
    ''' <param name="PntOrd">coordinate ordering of values: XYZ or NEZ</param>
    ''' <returns>Point3d</returns>
    Public Function Str2P3D(ByVal PntStr As String,
                            Optional ByVal PntOrd As String = "XYZ") As Point3d
        ' If the input cannot be split, the origin is returned.
        Str2P3D = New Point3d(0, 0, 0)

        PntStr = PntStr.Trim

        PntStr = PntStr.Replace("(", "")
        PntStr = PntStr.Replace(")", "")
        PntStr = PntStr.StripDouble

        Dim Delimiter As String = ""

        ' Comma is checked before space, so "1, 2" splits on the comma.
        If PntStr.Contains(",") Then
            Delimiter = ","
        ElseIf PntStr.Contains(" ") Then
            Delimiter = " "
        End If

        If Delimiter.IsValid Then

            Dim StrAry As String() = PntStr.Split(Delimiter)
            Dim PntOne As Double = StrAry(0).ToDouble
            Dim PntTwo As Double = StrAry(1).ToDouble
            Dim PntTre As Double = 0
            ' Z is read only when there are exactly three fields; otherwise it stays 0.
            If StrAry.Length = 3 Then
                PntTre = StrAry(2).ToDouble
            End If

            ' NEZ swaps the first two values so that northing becomes Y. Any other order string
            ' returns the origin.
            If PntOrd = "XYZ" Then
                Str2P3D = New Point3d(PntOne, PntTwo, PntTre)
            ElseIf PntOrd = "NEZ" Then
                Str2P3D = New Point3d(PntTwo, PntOne, PntTre)
            End If

        End If
    End Function

End Module
