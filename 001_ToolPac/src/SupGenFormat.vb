' Turns numbers into surveying text: angles as degrees, minutes and seconds, azimuths as quadrant
' bearings, latitudes and longitudes with hemisphere letters, stations in plus notation, and
' decimals with trailing zeros trimmed. FmtDmsAng does the angle arithmetic that FmtLatitude and
' FmtLongitude reuse, and FmtStation builds its number format through FormatStr.
Option Explicit On
Imports System.Math
Public Module SupGenFormat
	Public Function FmtDmsAng(ByVal AngDbl As Double, Optional UsePre As Integer = 0) As String
		Dim IsNeg As Boolean
		Dim IntDeg As Integer
		Dim DblMin As Double
		Dim IntMin As Integer
		Dim DblSec As Double
		Dim IntSec As Integer
		Dim ValSec As String
		Dim ValMin As String
		Dim ValDeg As String
		Dim DmsAng As String = ""
		Dim ValFmt As String
		IsNeg = (AngDbl < 0)
		' Magnitudes of 720 or more return an empty string. Otherwise degrees, minutes and seconds
		' are truncated in turn, and 60 seconds carry upward; e.g. 10.99999 gives 59.9994 minutes
		' and 59.964 seconds, which rounds to 60 with UsePre 0 and carries to 11°00'00".
		If Math.Abs(AngDbl) < 720 Then
			AngDbl = Math.Abs(AngDbl)
			IntDeg = CInt(Fix(AngDbl))
			DblMin = (AngDbl - IntDeg) * 60
			IntMin = CInt(Fix(DblMin))
			DblSec = (DblMin - IntMin) * 60
			IntSec = CInt(Fix(DblSec))
			If UsePre = 0 AndAlso (DblSec - IntSec) >= 0.5 Then
				IntSec += 1
			ElseIf UsePre > 0 AndAlso Math.Round(DblSec, UsePre, MidpointRounding.AwayFromZero) >= 60 Then
				IntSec = 60
			End If
			If IntSec = 60 Then
				IntSec = 0
				DblSec = 0
				IntMin += 1
				If IntMin = 60 Then
					IntMin = 0
					DblMin = 0
					IntDeg += 1
				End If
			End If
			' Degrees below 100 are padded to two digits.
			ValDeg = IIf(IntDeg < 100, Right("0" & CStr(IntDeg), 2), Format(IntDeg, "0"))
			ValMin = Right("0" & CStr(IntMin), 2)
			If UsePre = 0 Then
				ValSec = Right("0" & Format(IntSec, "0"), 2)
			Else
				ValFmt = "0." & StrDup(UsePre, "0")
				' Keeps two integer digits, the point and the decimals, e.g. UsePre 2 and 5.25
				' seconds give "05.25". Fractional seconds carry into the next minute only when
				' they round to 60 at UsePre decimals.
				ValSec = Right("0" & Format(DblSec, ValFmt), 2 + UsePre + 1)
			End If
			DmsAng = ValDeg & "°" & ValMin & "'" & ValSec & """"
			If IsNeg = True Then
				DmsAng = "-" & DmsAng
			End If
			Return DmsAng
		End If
		Return DmsAng
	End Function
	Public Function FmtBearing(ByVal inAzimuth As Double, Optional Precision As Integer = 0, Optional Special As Integer = 0) As String
		Dim NorSth As Double
		Dim DmsTmp As DmsData
		Dim NorDir As String
		Dim NorWhl As String = ""
		Dim NorSpa As String = " "
		Dim EasWst As String
		' Up to 90 is NE, up to 180 SE, 270 or more NW, else SW, with the angle measured from
		' north or south; e.g. 200 gives S 20 W.
		If inAzimuth <= 90 Then
			NorDir = "N"
			EasWst = "E"
			NorSth = inAzimuth
		ElseIf inAzimuth <= 180 Then
			NorDir = "S"
			EasWst = "E"
			NorSth = 180 - inAzimuth
		ElseIf inAzimuth >= 270 Then
			NorDir = "N"
			EasWst = "W"
			NorSth = 360 - inAzimuth
		Else
			NorDir = "S"
			EasWst = "W"
			NorSth = inAzimuth - 180
		End If
		' Special 0 uses the given precision with spaces, 1 and 2 use whole seconds in a compact
		' form, and any other value returns an empty string.
		Select Case Special
			Case Is = 0
				DmsTmp = Dd2DmsData(NorSth, Precision)
				NorWhl = NorDir & NorSpa & DmsTmp.Degrees & "°" & DmsTmp.Minutes & "'" & DmsTmp.Seconds & """" & NorSpa & EasWst
			Case Is = 1
				DmsTmp = Dd2DmsData(NorSth, 0)
				NorWhl = NorDir & DmsTmp.Degrees & "." & DmsTmp.Minutes & DmsTmp.Seconds & EasWst
			Case Is = 2
				DmsTmp = Dd2DmsData(NorSth, 0)
				NorWhl = NorDir & DmsTmp.Degrees & DmsTmp.Minutes & DmsTmp.Seconds & EasWst
		End Select
		Return NorWhl
	End Function
	Public Function FmtLatitude(ByVal FmtVal As Double, Optional UsePre As Integer = 0) As String
		Dim RetVal As String
		' The minus is removed because the hemisphere letter carries the sign.
		RetVal = FmtDmsAng(FmtVal, UsePre).Replace("-", "")
		RetVal &= IIf(FmtVal < 0, " S", " N")
		Return RetVal
	End Function
	Public Function FmtLongitude(ByVal FmtVal As Double, Optional UsePre As Integer = 0) As String
		Dim RetVal As String
		RetVal = FmtDmsAng(FmtVal, UsePre).Replace("-", "")
		RetVal &= IIf(FmtVal < 0, " W", " E")
		Return RetVal
	End Function
	Public Function FormatSig(ByVal DblVal As Double, Optional MaxPre As Integer = 16) As String
		Dim FmtStr As String
		Dim ChrIdx As Integer
		FmtStr = DblVal.ToString("0." & New String("0"c, MaxPre))
		If MaxPre > 0 Then
			' Scans back past trailing zeros, then restores one zero after a bare point; e.g. with
			' MaxPre 4, 2.5 gives 2.5000 then 2.5, and 3 gives 3.0.
			For ChrIdx = FmtStr.Length - 1 To 0 Step -1
				If FmtStr.Substring(ChrIdx, 1) <> "0" Then
					Exit For
				End If
			Next
			FmtStr = FmtStr.Substring(0, ChrIdx + 1)
			If FmtStr.EndsWith(".") Then
				FmtStr &= "0"
			End If
		End If
		Return FmtStr
	End Function
	Public Function FmtStation(ByVal StaVal As Double, Optional NumDec As Short = 2) As String
		Dim stnStr As String
		Dim stnArr() As String
		Dim resStr As String
		Dim IsNeg As Boolean
		stnStr = Format(StaVal, FormatStr(NumDec))
		' The integer part is split before its last two digits; e.g. 1234.5 gives 12+34.50, 7
		' gives 0+07.00 and -56.1 gives -0+56.10, the sign removed and restored around the
		' padding.
		stnArr = stnStr.Split(ChrW(&H2E))
		IsNeg = stnArr(0).StartsWith("-")
		If IsNeg Then
			stnArr(0) = stnArr(0).Substring(1)
		End If
		Select Case stnArr(0).Length
			Case Is = 1
				stnArr(0) = "0+0" & stnArr(0)
			Case Is = 2
				stnArr(0) = "0+" & stnArr(0)
			Case Else
				stnArr(0) = stnArr(0).Substring(0, stnArr(0).Length - 2) & "+" & stnArr(0).Substring(stnArr(0).Length - 2, 2)
		End Select
		If IsNeg Then
			stnArr(0) = "-" & stnArr(0)
		End If
		resStr = Join(stnArr, ".")
		Return resStr
	End Function
	Public Function FormatStr(ByVal NumDec As Integer, Optional UseCom As Boolean = False) As Object
		' e.g. NumDec 3 gives 0.000, or #,##0.000 with UseCom.
		Dim RetStr As String = IIf(UseCom = True, "#,##0", "0")
		If NumDec > 0 Then
			RetStr &= "." & StrDup(NumDec, "0")
		End If
		Return RetStr
	End Function
End Module
