' Converts survey text and raw data to numbers and back. Bearing strings become azimuth degrees
' through Dms2DD, and decimal degrees are formatted as degree-minute-second text through
' Dd2DmsData. Other helpers swap byte order, unpack doubles from bytes, turn radians into degrees
' and parse point strings into Point3d. Dec2Dms writes the packed DD.MMSS form that Dms2DD reads
' back, so 45.5 round-trips through "45.3000".
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Module SupGenConvert

    Public Function Brg2Az(ByVal BrgStr As String) As Double
        Dim AngDir As String
        ' The first and last characters name the quadrant and the rest is the angle. For example,
        ' "S45.3000E" reads as 45.5 in quadrant SE and returns 134.5. Any other letter pair
        ' returns 0, the same value as a due-north bearing.
        BrgStr = BrgStr.Trim.ToUpper
        AngDir = BrgStr.Substring(0, 1) & BrgStr.Substring(BrgStr.Length - 1, 1)
        BrgStr = BrgStr.Replace(" ", "")
        BrgStr = BrgStr.Substring(1, BrgStr.Length - 2)
        Dim AngDec As Double = Dms2DD(BrgStr)
        Select Case AngDir
            Case "NE"
                Return Math.Abs(AngDec)
            Case "SE"
                Return 180 - Math.Abs(AngDec)
            Case "SW"
                Return 180 + Math.Abs(AngDec)
            Case "NW"
                Return 360 - Math.Abs(AngDec)
            Case Else
                Return 0
        End Select
    End Function

    Public Function BrgQua2Az(ByVal BrgStr As String) As Double
        ' The first character is a quadrant number from 1 to 4, handled like NE, SE, SW and NW, so
        ' "2 45.3000" gives 134.5. The input is not trimmed, so a leading space leads to the Case
        ' Else branch and returns 0.
        Dim Quadrant As String = BrgStr.Substring(0, 1)
        BrgStr = BrgStr.Replace(" ", "")
        BrgStr = BrgStr.Substring(1, BrgStr.Length - 1)
        Dim AngDec As Double = Dms2DD(BrgStr)
        Select Case Quadrant
            Case "1"
                Return Math.Abs(AngDec)
            Case "2"
                Return 180 - Math.Abs(AngDec)
            Case "3"
                Return 180 + Math.Abs(AngDec)
            Case "4"
                Return 360 - Math.Abs(AngDec)
            Case Else
                Return 0
        End Select
    End Function

    Public Function ByteArrayToDoubles(ByVal SrcDat As Byte()) As List(Of Double)
        Dim DblTot As Integer
        Dim NewDbl As Double
        Dim BytPos As Integer
        Dim DblRes As New List(Of Double)
        ' Bytes are read in 8-byte groups in the machine's byte order. A trailing group shorter
        ' than 8 is ignored, so 20 bytes give 2 doubles.
        DblTot = SrcDat.Length \ 8
        BytPos = 0
        For BytCnt As Integer = 0 To DblTot - 1
            NewDbl = BitConverter.ToDouble(SrcDat, BytPos + 0)
            DblRes.Add(NewDbl)
            BytPos = BytPos + 8
        Next
        Return DblRes
    End Function

    Public Structure DmsData
        Public Degrees As String
        Public Minutes As String
        Public Seconds As String
    End Structure

    ''' <summary>
    ''' The Object is first converted to Integer, so a Double is rounded as CInt rounds it. The
    ''' result is then narrowed to Int16, which throws OverflowException outside −32768 to 32767.
    ''' </summary>
    Public Function CInt16(ByVal PrcVal As Object) As Int16
        Dim IntVal As Integer = PrcVal
        Return IntVal
    End Function

    Public Function CInt32(ByVal PrcVal As Object) As Int32
        Dim IntVal As Integer = PrcVal
        Return IntVal
    End Function

    Public Function CInt64(ByVal PrcVal As Object) As Int64
        Dim LngVal As Long = PrcVal
        Return LngVal
    End Function

    ''' <summary>
    ''' Returns the packed DD.MMSS form, with no separator between minutes and seconds and no sign,
    ''' so 45.5 and −45.5 both give "45.3000".
    ''' </summary>
    Public Function Dec2Dms(ByVal DecVal As Double, Optional ByVal NumDec As Integer = 0) As String
        Dim DecDeg, DecMin, DecSec As String
        Dim X As DmsData = Dd2DmsData(DecVal, NumDec)
        DecDeg = X.Degrees
        DecMin = X.Minutes
        DecSec = X.Seconds
        Return DecDeg & "." & DecMin & DecSec
    End Function

    Public Function Dd2Dms(ByVal DecVal As Double, Optional ByVal NumDec As Integer = 0) As String
        Dim DecDeg, DecMin, DecSec As String
        Dim X As DmsData = Dd2DmsData(DecVal, NumDec)
        DecDeg = X.Degrees
        DecMin = X.Minutes
        DecSec = X.Seconds
        ' The sign is added here because Dd2DmsData works on the absolute value; for example,
        ' −7.25 gives -07°15'00".
        If DecVal >= 0 Then
            Return DecDeg & "°" & DecMin & "'" & DecSec & ControlChars.Quote
        Else
            Return "-" & DecDeg & "°" & DecMin & "'" & DecSec & ControlChars.Quote
        End If
    End Function

    Public Function Dd2DmsData(ByVal DecVal As Double, Optional ByVal NumDec As Integer = 0) As DmsData
        'ToolTip Defines Degrees Minutes Seconds
        'Param DecVal Decimal Degree Value
        'Param NumDec Number of Decimal for output
        'Returns Degree Minutes and Seconds Values
        Dim DecDeg, DecSec As String
        Dim DecMin As String
        Dim LeftMin, LeftSec As Double
        Dim LeftDeg, AddMin, AddSec As Integer
        DecVal = Math.Abs(DecVal)
        ' Fix truncates each part. For example, 12.3456 gives 12°, 20.736' and then 44.16".
        LeftDeg = Fix(DecVal)
        LeftMin = (DecVal - LeftDeg) * 60
        AddMin = Fix(LeftMin)
        LeftSec = ((LeftMin - AddMin) * 60)
        AddSec = Fix(LeftSec)
        ' With NumDec 0, seconds are rounded to whole values before the carry. Example: 10.99999 gives 59.964
        ' seconds, which rounds to 60 and carries to 11°00'00".
        If (LeftSec - AddSec >= 0.5) Then AddSec = AddSec + 1
        If NumDec = 0 Then
            If AddSec = 60 Then
                AddSec = 0
                AddMin = AddMin + 1
                If AddMin = 60 Then
                    AddMin = 0
                    LeftDeg = LeftDeg + 1
                End If
            End If
        Else
            ' With decimals requested, the carry tests the rounded seconds instead. For example,
            ' 59.996" at two decimals rounds to 60.00, so a minute is added and the seconds print
            ' as 00.00.
            If Math.Round(LeftSec, NumDec, MidpointRounding.AwayFromZero) >= 60 And AddMin < 60 Then
                AddMin = AddMin + 1
                AddSec = 0
                LeftSec = 0
            End If
            If AddMin = 60 And LeftDeg < 360 Then
                LeftDeg = LeftDeg + 1
                AddMin = 0
                LeftMin = 0
            End If
        End If
        ' Degrees below 100 are padded to two digits, and minutes always are. With decimals, the
        ' seconds are two digits, the point and NumDec places, for example 05.25 for NumDec 2.
        DecDeg = IIf(LeftDeg < 100, Right("0" & LeftDeg, 2), Format(LeftDeg, "0"))
        DecMin = Right("0" & AddMin, 2)
        If NumDec = 0 Then
            DecSec = Right("0" & Format(AddSec, "0"), 2)
        Else
            'Format Seconds With Requested Decimal Values
            Dim FilSec As String = "0." & StrDup(NumDec, "0")
            DecSec = Right("0" & Format(LeftSec, FilSec), 2 + NumDec + 1)
        End If
        ' Setting fields on the function name fills the implicit return value.
        Dd2DmsData.Degrees = DecDeg
        Dd2DmsData.Minutes = DecMin
        Dd2DmsData.Seconds = DecSec
    End Function

    Public Function Dms2DD(ByVal DegMinSec As String) As Double
        Dim DMSSec As Double
        Dim IdxDeg, IdxMin, IdxSec As Integer
        Dim DegVal As String = "00"
        Dim MinVal As String = "00"
        Dim SecVal As String = "00"
        ' Spaces and the letters N, E, S and W are removed before parsing. The sign is restored at
        ' the end only from an upper-case W or S in the original text.
        Dim TmpStr As String = DegMinSec.ToUpper
        For Each ItmFiv As String In New List(Of String)({" ", "N", "E", "S", "W"})
            TmpStr = TmpStr.Replace(ItmFiv, "")
        Next
        ' Three layouts are read. With °, ' and " marks, each part is cut at its mark. With a dot,
        ' the text is DD.MMSS when the dot is within the first four characters, and DDMMSS.s
        ' otherwise. Bare digits are whole degrees for two or three digits or DDMMSS for six; any
        ' other length leaves every part "00" and returns 0.
        If TmpStr.Contains("°") Then
            IdxDeg = TmpStr.IndexOf("°")
            DegVal = TmpStr.Substring(0, IdxDeg)
            IdxMin = TmpStr.IndexOf("'")
            ' IndexOf returns −1 for a missing mark, so minutes and seconds keep "00" when their
            ' mark is absent.
            If IdxMin > 0 Then
                MinVal = TmpStr.Substring(IdxDeg + 1, IdxMin - IdxDeg - 1)
                IdxSec = TmpStr.IndexOf(Chr(34))
                If IdxSec > 0 Then SecVal = TmpStr.Substring(IdxMin + 1, IdxSec - IdxMin - 1)
            End If
        ElseIf TmpStr.Contains(".") Then
            IdxDeg = TmpStr.IndexOf(".")
            If IdxDeg <= 3 Then
                DegVal = TmpStr.Substring(0, IdxDeg)
                If TmpStr.Length > IdxDeg + 2 Then MinVal = TmpStr.Substring(IdxDeg + 1, 2)
                If TmpStr.Length > IdxDeg + 4 Then SecVal = TmpStr.Substring(IdxDeg + 3)
            Else
                DegVal = TmpStr.Substring(0, 2)
                MinVal = TmpStr.Substring(2, 2)
                SecVal = TmpStr.Substring(4)
            End If
        Else
            Select Case TmpStr.Length
                Case 2, 3
                    DegVal = TmpStr
                    MinVal = "00"
                    SecVal = "00"
                Case 6
                    DegVal = TmpStr.Substring(0, 2)
                    MinVal = TmpStr.Substring(2, 2)
                    SecVal = TmpStr.Substring(4)
            End Select
        End If
        ' Seconds longer than two digits gain a decimal point after the second digit, so
        ' "45.301525" reads as 45°30'15.25".
        If SecVal.Length > 2 AndAlso Not SecVal.Contains(".") Then SecVal = SecVal.Substring(0, 2) & "." & SecVal.Substring(2)
        ' A leading minus on the degrees applies to the minutes and seconds too, so "-45.3000"
        ' gives −45.5.
        If DegVal.StartsWith("-") Then
            DMSSec = DegVal.ToDouble - MinVal.ToDouble / 60 - SecVal.ToDouble / 3600
        Else
            DMSSec = DegVal.ToDouble + MinVal.ToDouble / 60 + SecVal.ToDouble / 3600
        End If
        If (DegMinSec.Contains("W") Or DegMinSec.Contains("S")) AndAlso DMSSec > 0 Then
            DMSSec = -DMSSec
        End If
        Return DMSSec
    End Function

    ''' <summary>
    ''' Reverses the byte order and keeps the bits of each byte in place, as EndianInteger and
    ''' EndianSingle do.
    ''' </summary>
    Public Function EndianDouble(ByVal CnvDbl As Double) As Double
        Dim Bytes As Byte() = BitConverter.GetBytes(CnvDbl)
        Dim Result(Bytes.Length - 1) As Byte
        For ByteIndex As Integer = 0 To Bytes.Length - 1
            For BitIndex As Integer = 0 To 7
                ' Each bit goes to the same position in the mirrored byte, so the inner loop
                ' rebuilds Bytes(ByteIndex) unchanged in Result(7 − ByteIndex).
                Result(Bytes.Length - ByteIndex - 1) += CByte(((Bytes(ByteIndex) >> BitIndex) And 1) << BitIndex)
            Next
        Next
        Return BitConverter.ToDouble(Result, 0)
    End Function

    ''' <summary>
    ''' Gives the same result as EndianInteger, using the bit-copy loop of EndianDouble.
    ''' </summary>
    Public Function EndianInt32(ByVal CnvVal As Integer) As Integer
        Dim Bytes As Byte() = BitConverter.GetBytes(CnvVal)
        Dim Result(Bytes.Length - 1) As Byte
        For ByteIndex As Integer = 0 To Bytes.Length - 1
            For BitIndex As Integer = 0 To 7
                Result(Bytes.Length - ByteIndex - 1) += CByte(((Bytes(ByteIndex) >> BitIndex) And 1) << BitIndex)
            Next
        Next
        ' Example: 1 becomes 16777216, since byte 0 moves to byte 3.
        Return BitConverter.ToInt32(Result, 0)
    End Function

    Public Function EndianInteger(ByVal PrcInt As Integer) As Integer
        Dim CnvByt() As Byte = BitConverter.GetBytes(PrcInt)
        Array.Reverse(CnvByt)
        Return BitConverter.ToInt32(CnvByt, 0)
    End Function

    Public Function EndianSingle(ByVal PrcSng As Single) As Single
        Dim CnvByt() As Byte = BitConverter.GetBytes(PrcSng)
        Array.Reverse(CnvByt)
        Return BitConverter.ToSingle(CnvByt, 0)
    End Function

    ''' <summary>
    ''' Example: π/2 gives 90. Zero returns early with the same result the formula would give.
    ''' </summary>
    Public Function Rad2Deg(ByVal InVal As Double) As Double
        If InVal = 0 Then
            Return 0
        Else
            Return (InVal / Math.PI) * 180
        End If
    End Function

    Public Function Str2P3D(ByVal PntStr As String, Optional ByVal PntOrd As String = "XYZ") As Point3d
        Dim ChdAry As String()
        Dim Dm1, Dm2, Elev As Double
        PntStr = PntStr.Trim()
        Str2P3D = New Point3d
        PntStr = PntStr.Replace("(", "")
        PntStr = PntStr.Replace(")", "")
        PntStr = PntStr.StripDouble
        Dim SpcChr As String = ""

        ' A comma is chosen over a space when both appear.
        If PntStr.Contains(",") Then
            SpcChr = ","
        ElseIf PntStr.Contains(" ") Then
            SpcChr = " "
        End If

        If SpcChr.IsValid Then
            ChdAry = PntStr.Split(SpcChr)
            Dm1 = ChdAry(0).ToDouble
            Dm2 = ChdAry(1).ToDouble
            Elev = 0
            ' Elevation is read only when there are exactly three parts. "NEZ" swaps the first
            ' two, so "500,200" gives X = 200 and Y = 500, and any other PntOrd returns the zero
            ' point set above.
            If ChdAry.Length = 3 Then Elev = ChdAry(2).ToDouble
            If PntOrd = "XYZ" Then
                Str2P3D = New Point3d(Dm1, Dm2, Elev)
            ElseIf PntOrd = "NEZ" Then
                Str2P3D = New Point3d(Dm2, Dm1, Elev)
            End If
        End If
    End Function

End Module
