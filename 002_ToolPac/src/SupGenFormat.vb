''' <summary>
''' Turns numbers into display strings for angles, bearings, geographic coordinates, stations and
''' fixed-precision values. FmtDmsAng splits degrees, minutes and seconds and does the rounding.
''' FmtLatitude and FmtLongitude call it and move the sign into a hemisphere letter. FmtBearing
''' folds an azimuth into a quadrant and takes its parts from SupGenConvert.Dd2DmsData, while
''' FmtStation builds its number pattern with FormatStr.
''' </summary>
Public Module SupGenFormat
    ''' <summary>
    ''' Returns an empty string when the magnitude is 720 or more. Degrees are padded to two digits
    ''' below 100, and the sign is put back in front, so -5.5 gives -05°30'00".
    ''' </summary>
    Public Function FmtDmsAng(AngDbl As Double, Optional UsePre As Integer = 0) As String
        Dim RetStr As String = ""
        Dim IsNeg As Boolean = AngDbl < 0
        If Math.Abs(AngDbl) < 720 Then
            AngDbl = Math.Abs(AngDbl)
            Dim DegVal As Integer = CInt(Fix(AngDbl))
            Dim MinDbl As Double = (AngDbl - DegVal) * 60
            Dim MinVal As Integer = CInt(Fix(MinDbl))
            Dim SecDbl As Double = (MinDbl - MinVal) * 60
            Dim SecVal As Integer = CInt(Fix(SecDbl))
            ' Seconds are rounded half up to UsePre decimals and then carried. Example: 10.9999 gives 59' 59.64",
            ' which rounds to 60" and carries to 11°00'00".
            If UsePre = 0 Then
                If SecDbl - SecVal >= 0.5 Then
                    SecVal = SecVal + 1
                End If
            Else
                SecDbl = Math.Round(SecDbl, Math.Min(UsePre, 15), MidpointRounding.AwayFromZero)
                SecVal = CInt(Fix(SecDbl))
            End If
            If SecVal = 60 Then
                SecVal = 0
                SecDbl = 0
                MinVal = MinVal + 1
                If MinVal = 60 Then
                    MinVal = 0
                    DegVal = DegVal + 1
                End If
            End If
            Dim DegStr As String = IIf(DegVal < 100, Right("0" & DegVal, 2), Format(DegVal, "0"))
            Dim MinStr As String = Right("0" & MinVal, 2)
            Dim SecStr As String
            If UsePre = 0 Then
                SecStr = Right("0" & Format(SecVal, "0"), 2)
            Else
                Dim FmtStr As String = "0." & StrDup(UsePre, "0")
                ' The leading "0" and Right keep two integer digits in the seconds: 5.25 with
                ' UsePre 2 formats as "5.25" and becomes "05.25".
                SecStr = Right("0" & Format(SecDbl, FmtStr), 2 + UsePre + 1)
            End If
            RetStr = DegStr & "°" & MinStr & "'" & SecStr & """"
            If IsNeg Then
                RetStr = "-" & RetStr
            End If
            FmtDmsAng = RetStr
        Else
            FmtDmsAng = RetStr
        End If
    End Function
    ''' <summary>
    ''' Azimuths up to 90 read from north toward east, and up to 180 from south toward east as 180
    ''' minus the azimuth. From 270 up they read from north toward west as 360 minus it, and the
    ''' rest from south toward west as the azimuth minus 180; for example, 200 gives S and W around
    ''' a 20 degree angle. Special 1 and 2 drop the spaces and the degree, minute and second
    ''' symbols. Any other Special value returns an empty string.
    ''' </summary>
    Public Function FmtBearing(inAzimuth As Double, Optional Precision As Integer = 0, Optional Special As Integer = 0) As String
        FmtBearing = ""
        Dim SepStr As String = " "
        Dim AngVal As Double
        Dim NsStr As String
        Dim EwStr As String
        If inAzimuth <= 90 Then
            NsStr = "N"
            EwStr = "E"
            AngVal = inAzimuth
        ElseIf inAzimuth <= 180 Then
            NsStr = "S"
            EwStr = "E"
            AngVal = 180 - inAzimuth
        ElseIf inAzimuth >= 270 Then
            NsStr = "N"
            EwStr = "W"
            AngVal = 360 - inAzimuth
        Else
            NsStr = "S"
            EwStr = "W"
            AngVal = inAzimuth - 180
        End If
        Dim DmsVal As SupGenConvert.DmsData
        Select Case Special
            Case 0
                DmsVal = SupGenConvert.Dd2DmsData(AngVal, Precision)
                FmtBearing = NsStr & SepStr & DmsVal.Degrees & "°" & DmsVal.Minutes & "'" & DmsVal.Seconds & """" & SepStr & EwStr
            Case 1
                DmsVal = SupGenConvert.Dd2DmsData(AngVal, 0)
                FmtBearing = NsStr & DmsVal.Degrees & "." & DmsVal.Minutes & DmsVal.Seconds & EwStr
            Case 2
                DmsVal = SupGenConvert.Dd2DmsData(AngVal, 0)
                FmtBearing = NsStr & DmsVal.Degrees & DmsVal.Minutes & DmsVal.Seconds & EwStr
        End Select
    End Function
    Public Function FmtLatitude(FmtVal As Double, Optional UsePre As Integer = 0) As String
        ' The minus sign from FmtDmsAng is removed and shown as the hemisphere instead: -33.5
        ' gives 33°30'00" S.
        FmtLatitude = FmtDmsAng(FmtVal, UsePre).Replace("-", "") & IIf(FmtVal < 0, " S", " N")
    End Function
    Public Function FmtLongitude(FmtVal As Double, Optional UsePre As Integer = 0) As String
        FmtLongitude = FmtDmsAng(FmtVal, UsePre).Replace("-", "") & IIf(FmtVal < 0, " W", " E")
    End Function
    ''' <summary>
    ''' Formats with MaxPre decimals, then strips trailing zeros and adds one zero back after a bare
    ''' point: 2.5 gives "2.5" and 3 gives "3.0".
    ''' </summary>
    Public Function FormatSig(DblVal As Double, Optional MaxPre As Integer = 16) As String
        FormatSig = DblVal.ToString("0." & New String("0"c, MaxPre))
        Dim ChrPos As Integer
        For ChrPos = FormatSig.Length - 1 To 0 Step -1
            If FormatSig.Substring(ChrPos, 1) <> "0" Then
                Exit For
            End If
        Next ChrPos
        FormatSig = FormatSig.Substring(0, ChrPos + 1)
        If FormatSig.EndsWith(".") Then
            FormatSig &= "0"
        End If
    End Function
    ''' <summary>
    ''' The plus sign goes before the last two integer digits, and short values are padded: 1234.567
    ''' gives "12+34.57", 5 gives "0+05.00" and 42 gives "0+42.00".
    ''' </summary>
    Public Function FmtStation(StaVal As Double, Optional NumDec As Short = 2) As String
        Dim StrArr() As String = Format(StaVal, FormatStr(NumDec, False)).Split(".")
        Select Case StrArr(0).Length
            Case 1
                StrArr(0) = "0+0" & StrArr(0)
            Case 2
                StrArr(0) = "0+" & StrArr(0)
            Case Else
                StrArr(0) = StrArr(0).Substring(0, StrArr(0).Length - 2) & "+" & StrArr(0).Substring(StrArr(0).Length - 2, 2)
        End Select
        FmtStation = Join(StrArr, ".")
    End Function
    ''' <summary>
    ''' Returns the pattern as an Object holding a string: (3, True) gives "#,##0.000" and (0,
    ''' False) gives "0".
    ''' </summary>
    Public Function FormatStr(NumDec As Integer, Optional UseCom As Boolean = False) As Object
        Dim FmtStr As String = IIf(UseCom, "#,##0", "0")
        If NumDec > 0 Then
            FmtStr = FmtStr & "." & StrDup(NumDec, "0")
        End If
        FormatStr = FmtStr
    End Function
End Module
