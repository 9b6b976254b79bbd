' Converts between angle notations (bearings, quadrant bearings, degree-minute-second text and
' decimal degrees), between byte arrays, byte orders and numbers, and from text to Point3d. Dms2DD
' is the parser behind both bearing readers and Dd2DmsData the splitter behind both DMS
' formatters, so a change to either reaches every caller. The module keeps no state.
Imports Teigha.Geometry

Public Module SupGenConvert

    Public Function Brg2Az(BrgStr As String) As Double
        'Returns the azimuth of the given bearing, provided in the following format
        'N00d00'00.00"E
        Dim QuaDir As String
        BrgStr = BrgStr.Trim.ToUpper
        ' The first and last characters give the quadrant and the text between them the angle: S
        ' 30°00'00" E gives SE and 30, returned as 150; an unknown pair returns 0.
        QuaDir = BrgStr.Substring(0, 1) & BrgStr.Substring(BrgStr.Length - 1, 1)
        BrgStr = BrgStr.Replace(" ", "")
        BrgStr = BrgStr.Substring(1, BrgStr.Length - 2)
        Dim AngVal As Double = SupGenConvert.Dms2DD(BrgStr)
        Select Case QuaDir
            Case "NE"
                Return Math.Abs(AngVal)
            Case "SE"
                Return 180 - Math.Abs(AngVal)
            Case "SW"
                Return 180 + Math.Abs(AngVal)
            Case "NW"
                Return 360 - Math.Abs(AngVal)
            Case Else
                Return 0
        End Select

    End Function

    Public Function BrgQua2Az(BrgStr As String) As Double
        'Returns the azimuth of the given bearing, provided in the following format
        '100d00'00.00"
        Dim QuaDir As String
        ' The leading digit 1 to 4 picks the quadrant and nothing is trimmed first, so leading
        ' spaces give 0; 245°00'00" returns 135.
        QuaDir = BrgStr.Substring(0, 1)
        BrgStr = BrgStr.Replace(" ", "")
        BrgStr = BrgStr.Substring(1, BrgStr.Length - 1)
        Dim AngVal As Double = SupGenConvert.Dms2DD(BrgStr)
        Select Case QuaDir
            Case "1"
                Return Math.Abs(AngVal)
            Case "2"
                Return 180 - Math.Abs(AngVal)
            Case "3"
                Return 180 + Math.Abs(AngVal)
            Case "4"
                Return 360 - Math.Abs(AngVal)
            Case Else
                Return 0
        End Select

    End Function

    Public Function ByteArrayToDoubles(SrcDat() As Byte) As List(Of Double)
        Dim BytArr As New List(Of Double)
        ' Eight bytes per value in the machine's byte order; trailing bytes short of eight are
        ' ignored, so 20 bytes give two doubles.
        Dim NumDbl As Integer = SrcDat.Length \ 8
        Dim BytPos As Integer = 0

        For TmrDbl As Integer = 0 To NumDbl - 1
            Dim TmpDbl As Double = BitConverter.ToDouble(SrcDat, BytPos + 0)
            BytArr.Add(TmpDbl)
            BytPos = BytPos + 8
        Next TmrDbl

        Return BytArr

    End Function

    Public Function CInt16(PrcVal As Object) As Short
        ' Goes through Integer, so CInt's rounding to even applies (2.5 becomes 2) and values
        ' outside the Short range throw OverflowException.
        Dim PrcInt As Integer = CInt(PrcVal)
        Return CShort(PrcInt)
    End Function

    Public Function CInt32(PrcVal As Object) As Integer
        Return CInt(PrcVal)
    End Function

    Public Function CInt64(PrcVal As Object) As Long
        Return CLng(PrcVal)
    End Function

    Public Function Dec2Dms(DecVal As Double, Optional NumDec As Integer = 0) As String
        'Converts a decimal value into a degree, minute, second format of ddd.mmss, with as many decimal points as given.
        Dim DegVal As String
        ' The sign is dropped since Dd2DmsData works on the absolute value; 12.3456 gives 12.2044.
        Dim TmpDms As SupGenConvert.DmsData = SupGenConvert.Dd2DmsData(DecVal, NumDec)
        DegVal = TmpDms.Degrees
        Dim MinVal As String = TmpDms.Minutes
        Dim SecVal As String = TmpDms.Seconds
        Return DegVal & "." & MinVal & SecVal

    End Function

    Public Function Dd2Dms(DecVal As Double, Optional NumDec As Integer = 0) As String
        'Converts a decimal value into a degree, minute, second format of ddd°mm'ss.ss", with as many decimal points as given.
        Dim AngStr As String
        Dim DegVal As String
        Dim TmpDms As SupGenConvert.DmsData = SupGenConvert.Dd2DmsData(DecVal, NumDec)
        DegVal = TmpDms.Degrees
        Dim MinVal As String = TmpDms.Minutes
        Dim SecVal As String = TmpDms.Seconds

        ' Dd2DmsData returns unsigned parts, so the minus comes from the original value here.
        If DecVal >= 0 Then
            AngStr = DegVal & "°" & MinVal & "'" & SecVal & Chr(34)
        Else
            AngStr = "-" & DegVal & "°" & MinVal & "'" & SecVal & Chr(34)
        End If

        Return AngStr

    End Function

    Public Function Dd2DmsData(DecVal As Double, Optional NumDec As Integer = 0) As SupGenConvert.DmsData
        Dim DegVal As Integer, DegDec As Double
        Dim MinVal As Integer, MinDec As Double
        Dim SecVal As Integer, SecDec As Double
        ' 12.3456 gives 12, then 0.3456·60 = 20.736 so 20 minutes, then 0.736·60 = 44.16 so 44
        ' seconds with 0.16 left.
        DecVal = Math.Abs(DecVal)
        DegVal = Fix(DecVal)
        DegDec = (DecVal - DegVal) * 60
        MinVal = Fix(DegDec)
        MinDec = (DegDec - MinVal) * 60
        SecVal = Fix(MinDec)

        SecDec = MinDec - SecVal
        ' With no decimals, whole seconds round half up, and 60 carries into minutes and then degrees, so
        ' 10.99999999 prints as 11°00'00".
        If NumDec = 0 AndAlso SecDec >= 0.5 Then SecVal += 1
        If NumDec = 0 Then      'If we have no decimals take the rounded values
            If SecVal = 60 Then
                SecVal = 0
                MinVal += 1
                If MinVal = 60 Then
                    MinVal = 0
                    DegVal += 1
                End If
            End If
        Else
            ' With decimals, seconds that round to 60 at the requested precision carry into
            ' minutes, and 60 minutes carry into degrees; seconds print from MinDec, so it is
            ' zeroed along with SecVal.
            If Math.Round(MinDec, NumDec, MidpointRounding.AwayFromZero) >= 60 And MinVal < 60 Then
                MinVal += 1
                SecVal = 0
                MinDec = 0
            End If
            If MinVal = 60 And DegVal < 360 Then
                DegVal += 1
                MinVal = 0
                DegDec = 0
            End If
        End If

        ' Degrees under 100 are padded to two digits (5 becomes 05); larger values print as they
        ' are.
        Dim DegStr As String = IIf(DegVal < 100, Right("0" & DegVal, 2), Format(DegVal, "0"))
        Dim MinStr As String = Right("0" & MinVal, 2)
        Dim SecStr As String
        If NumDec = 0 Then
            SecStr = Right("0" & Format(SecVal, "0"), 2)
        Else
            Dim FmtStr As String = "0." & StrDup(NumDec, "0")
            ' Seconds keep two integer digits plus the decimals: 44.16 with NumDec 1 becomes 44.2.
            SecStr = Right("0" & Format(MinDec, FmtStr), 2 + NumDec + 1)
        End If
        Dd2DmsData.Degrees = DegStr
        Dd2DmsData.Minutes = MinStr
        Dd2DmsData.Seconds = SecStr

    End Function

    Public Function Dms2DD(DegMinSec As String) As Double
        'Converts a string provided in the format of dddmmss.ss into a DD.DDDDD-format.
        Dim DegVal As String = "00"
        Dim MinVal As String = "00"
        Dim SecVal As String = "00"
        Dim DegPos As Integer
        Dim MinPos As Integer
        Dim SecPos As Integer
        Dim PrgDeg As Double = 0
        ' Spaces and the letters N, E, S and W are stripped before parsing; the sign is applied
        ' from the original text at the end.
        Dim ChkStr As String = DegMinSec.ToUpper

        Dim StrFlt As New List(Of String)({" ", "N", "E", "S", "W"})

        For Each FltStr As String In StrFlt
            ChkStr = ChkStr.Replace(FltStr, "")
        Next FltStr

        ' Symbol form: each part is the text between its marks, and a missing minute or second
        ' mark leaves that part at 00.
        If ChkStr.Contains("°") Then    'if it contains a degree character
            DegPos = ChkStr.IndexOf("°")
            DegVal = ChkStr.Substring(0, DegPos)
            MinPos = ChkStr.IndexOf("'")
            If MinPos > 0 Then
                MinVal = ChkStr.Substring(DegPos + 1, MinPos - DegPos - 1)
                SecPos = ChkStr.IndexOf(Chr(34))
                If SecPos > 0 Then SecVal = ChkStr.Substring(MinPos + 1, SecPos - MinPos - 1)
            End If
        ElseIf ChkStr.Contains(".") Then
            DegPos = ChkStr.IndexOf(".")
            ' Dot form: with the dot within the first four characters, degrees precede it and the
            ' next two digits are minutes, so 45.3015 gives 45°30'15" = 45.504167; otherwise the
            ' first six digits read as ddmmss.
            If DegPos <= 3 Then
                DegVal = ChkStr.Substring(0, DegPos)
                If ChkStr.Length > DegPos + 2 Then MinVal = ChkStr.Substring(DegPos + 1, 2)
                If ChkStr.Length > DegPos + 4 Then SecVal = ChkStr.Substring(DegPos + 3)

            Else
                DegVal = ChkStr.Substring(0, 2)
                MinVal = ChkStr.Substring(2, 2)
                SecVal = ChkStr.Substring(4)

            End If
        Else
            ' Bare digits: two or three give whole degrees and six give ddmmss; any other length
            ' leaves every part at 00.
            Select Case ChkStr.Length
                Case 2, 3
                    DegVal = ChkStr
                    MinVal = "00"
                    SecVal = "00"
                Case 6
                    DegVal = ChkStr.Substring(0, 2)
                    MinVal = ChkStr.Substring(2, 2)
                    SecVal = ChkStr.Substring(4)
                Case Else
            End Select
        End If
        ' Seconds with more than two digits get a point after the second, so 1525 reads as 15.25.
        If SecVal.Length > 2 AndAlso Not SecVal.Contains(".") Then SecVal = SecVal.Substring(0, 2) & "." & SecVal.Substring(2)

        ' A negative degree part subtracts the minutes and seconds too, so -45°30' gives -45.5.
        If DegVal.StartsWith("-") Then
            PrgDeg = DegVal.ToDouble - (MinVal.ToDouble / 60) - (SecVal.ToDouble / 3600)
        Else
            PrgDeg = DegVal.ToDouble + (MinVal.ToDouble / 60) + (SecVal.ToDouble / 3600)
        End If

        ' An S or W anywhere in the input makes the result negative.
        If DegMinSec.ToUpper.Contains("W") Or DegMinSec.ToUpper.Contains("S") Then
            If PrgDeg > 0.0 Then PrgDeg = 0 - PrgDeg 'Apply negative direction.
        End If

        Return PrgDeg

    End Function

    Public Function EndianDouble(CnvDbl As Double) As Double
        'Takes the given to an opposite endian order.

        Dim ConByt() As Byte = BitConverter.GetBytes(CnvDbl)
        ' Each bit of byte i is added into byte Length − 1 − i, reversing byte order while keeping
        ' bit order within each byte, as Array.Reverse does in EndianInteger.
        Dim RevByt(ConByt.Length - 1) As Byte
        For i As Integer = 0 To ConByt.Length - 1
            For j As Integer = 0 To 7
                RevByt(ConByt.Length - i - 1) += CByte((((ConByt(i) >> (j And &H7)) And &H1) * (1 << j)))
            Next
        Next

        Return BitConverter.ToDouble(RevByt, 0)

    End Function

    Public Function EndianInt32(CnvVal As Int32) As Int32
        'Takes the given to an opposite endian order.

        Dim ConByt() As Byte = BitConverter.GetBytes(CnvVal)
        ' Same byte reversal as EndianDouble; on little-endian hardware 1 becomes 16777216.
        Dim RevByt(ConByt.Length - 1) As Byte
        For i As Integer = 0 To ConByt.Length - 1
            For j As Integer = 0 To 7
                RevByt(ConByt.Length - i - 1) += CByte((((ConByt(i) >> (j And &H7)) And &H1) * (1 << j)))
            Next
        Next

        Return BitConverter.ToInt32(RevByt, 0)

    End Function

    Public Function EndianInteger(PrcInt As Integer) As Integer
        'Takes the given to an opposite endian order.
        Dim TmpByt() As Byte = BitConverter.GetBytes(PrcInt)
        ' Reversing twice returns the input.
        Array.Reverse(TmpByt)
        Return BitConverter.ToInt32(TmpByt, 0)
    End Function

    Public Function EndianSingle(PrcSng As Single) As Single
        'Takes the given to an opposite endian order.
        Dim TmpByt() As Byte = BitConverter.GetBytes(PrcSng)
        Array.Reverse(TmpByt)
        Return BitConverter.ToSingle(TmpByt, 0)
    End Function

    Public Function Rad2Deg(InVal As Double) As Double
        'Converts a radian value into a degree value.

        If InVal = 0 Then
            Return 0

        Else
            Return ((InVal / Math.PI) * 180)

        End If

    End Function

    Public Function Str2P3D(PntStr As String, Optional PntOrd As String = "XYZ") As Point3d
        Dim PntVal As Point3d = New Point3d
        ' Brackets are removed, then a comma is preferred over a space as separator. Two values
        ' are read without a length check, and a missing third gives Z = 0.
        PntStr = PntStr.Trim
        PntStr = PntStr.Replace("(", "")
        PntStr = PntStr.Replace(")", "")
        PntStr = PntStr.StripDouble
        Dim PrmChr As String = ""
        If PntStr.Contains(",") Then
            PrmChr = ","
        ElseIf PntStr.Contains(" ") Then
            PrmChr = " "
        End If
        If SupExtStrings.IsValid(PrmChr) Then
            Dim PntArr() As String = PntStr.Split(PrmChr)
            Dim PntDb1 As Double = PntArr(0).ToDouble
            Dim PntDb2 As Double = PntArr(1).ToDouble
            Dim PntDb3 As Double = 0.0
            If PntArr.Length = 3 Then
                PntDb3 = PntArr(2).ToDouble
            End If
            ' An order string other than XYZ or NEZ returns the default Point3d at the origin.
            If PntOrd = "XYZ" Then
                PntVal = New Point3d(PntDb1, PntDb2, PntDb3)
            ElseIf PntOrd = "NEZ" Then
                ' NEZ text lists northing first, so the first two values swap: 500,1000,20 gives X
                ' 1000, Y 500, Z 20.
                PntVal = New Point3d(PntDb2, PntDb1, PntDb3)
            End If
        End If

        Return PntVal

    End Function

    ''' <summary>
    ''' Text parts as Dd2DmsData pads them, ready to join with any separators.
    ''' </summary>
    Public Structure DmsData
        Public Degrees As String
        Public Minutes As String
        Public Seconds As String
    End Structure

End Module
