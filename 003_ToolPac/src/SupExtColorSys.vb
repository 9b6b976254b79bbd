' Helpers for System.Drawing colors: scaling and tinting, black, white and similarity tests,
' formatting as hex or CSS-style strings, parsing hex and comma strings, and HSL-to-RGB
' conversion. ApplyTint reads hue, saturation and brightness from the color, changes the luminance
' and rebuilds the color through HSLToColor. Packed integers follow VB's RGB function, with red in
' the low byte.
Imports Win = System.Windows.Media
Imports Sys = System.Drawing

Public Module SupExtColorSys
	''' <summary>
	''' Given a System.Drawing color and an adjustment factor, 
	''' this routine scales each RGB color channel by that factor and 
	''' returns a new System.Drawing color.
	''' </summary>
	''' <param name="SysCol"></param>
	''' <param name="AdjFac"></param>
	Public Function Adjust(ByVal SysCol As Sys.Color, ByVal AdjFac As Single) As Sys.Color
		' A factor of exactly 1 returns the input untouched. Every path keeps the original alpha.
		If AdjFac <> 1 Then
			Dim R As Integer = SysCol.R
			Dim G As Integer = SysCol.G
			Dim B As Integer = SysCol.B

			If AdjFac > 1 Then
				' Black cannot be scaled up, so it becomes the grey (AdjFac - 1) × 255; 1.2 gives
				' 51. Tmp is a Byte, so the grey is held at 255.
				If R = 0 And G = 0 And B = 0 Then
					Dim Tmp As Byte : Tmp = Math.Min((AdjFac - 1) * 255, 255)
					R = Tmp : G = Tmp : B = Tmp
				Else
					R = R * AdjFac
					G = G * AdjFac
					B = B * AdjFac
				End If
			ElseIf AdjFac < 1 Then
				' Channels are Integers, so each scaled Single is rounded on assignment; 200 × 0.5
				' gives 100.
				R = R * AdjFac
				G = G * AdjFac
				B = B * AdjFac
			End If

			' Clamping is needed because scaling up can pass 255 (200 × 1.5 = 300 becomes 255) and
			' a negative factor gives values below 0.
			R = Math.Max(R, 0)
			R = Math.Min(R, 255)
			G = Math.Max(G, 0)
			G = Math.Min(G, 255)
			B = Math.Max(B, 0)
			B = Math.Min(B, 255)

			SysCol = Sys.Color.FromArgb(SysCol.A, R, G, B)
		End If

		Return SysCol
	End Function

	Public Function ApplyTint(ByVal OrgCol As Sys.Color, ByVal tint As Double) As Sys.Color
		' Tint is held to -1..1. A negative tint scales luminance toward 0. A positive tint works
		' out to L × (1 − t) + t, moving it toward 1; L = 0.4 and t = 0.5 give 0.7.
		If tint < -1 Then tint = -1
		If tint > 1 Then tint = 1
		Dim clr As Sys.Color = OrgCol
		Dim hue As Double = clr.GetHue()
		Dim saturation As Double = clr.GetSaturation()
		Dim luminance As Double = clr.GetBrightness()
		If tint < 0 Then
			luminance = luminance * (1.0 + tint)
		Else
			luminance = luminance * (1.0 - tint) + (1.0 - 1.0 * (1.0 - tint))
		End If
		Return ToolPac.SupExtColorSys.HSLToColor(hue, saturation, luminance)
	End Function

	''' <summary>
	''' Returns True if the color is black.
	''' </summary>
	''' <param name="ChkCol"></param>
	''' <returns></returns>
	Public Function IsBlack(ByVal ChkCol As Sys.Color) As Boolean
		If ChkCol.R = 0 AndAlso ChkCol.G = 0 AndAlso ChkCol.B = 0 Then Return True
		Return False
	End Function

	''' <summary>
	''' True only when all three channels differ by at most TolVal. Converting each channel to
	''' Integer lets the difference go negative before Abs is applied.
	''' </summary>
	Public Function IsSimilar(ByVal ColOne As Sys.Color, ByVal ColTwo As Sys.Color, ByVal TolVal As Byte) As Boolean
		If (Math.Abs(CInt(ColTwo.R) - CInt(ColOne.R)) <= TolVal) AndAlso _
		   (Math.Abs(CInt(ColTwo.G) - CInt(ColOne.G)) <= TolVal) AndAlso _
		   (Math.Abs(CInt(ColTwo.B) - CInt(ColOne.B)) <= TolVal) Then Return True
		Return False
	End Function

	''' <summary>
	''' Returns True if the color is white.
	''' </summary>
	''' <param name="ChkCol"></param>
	''' <returns></returns>
	Public Function IsWhite(ByVal ChkCol As Sys.Color) As Boolean
		If ChkCol.R = 255 AndAlso ChkCol.G = 255 AndAlso ChkCol.B = 255 Then Return True
		Return False
	End Function

	Public Function ToEarthABGR(ByVal SysCol As Sys.Color) As String
		' The "00" prefix followed by taking the right two characters forces two hex digits. The
		' order is alpha, blue, green, red, so A = 255, R = 1, G = 2, B = 3 gives "#FF030201".
		Dim AlfHex As String : AlfHex = SupExtStrings.Right("00" & Hex(SysCol.A), 2, "")
		Dim RedHex As String : RedHex = SupExtStrings.Right("00" & Hex(SysCol.R), 2, "")
		Dim GrnHex As String : GrnHex = SupExtStrings.Right("00" & Hex(SysCol.G), 2, "")
		Dim BluHex As String : BluHex = SupExtStrings.Right("00" & Hex(SysCol.B), 2, "")
		Return "#" & AlfHex & BluHex & GrnHex & RedHex
	End Function

	''' <summary>
	''' Hex of a byte has at most two digits, so one leading "0" is enough here. The result is red
	''' first with no "#".
	''' </summary>
	Public Function ToHexSix(ByVal ColVal As Sys.Color) As String
		Dim RedHex As String : RedHex = SupExtStrings.Right("0" & Hex(ColVal.R), 2, "")
		Dim GrnHex As String : GrnHex = SupExtStrings.Right("0" & Hex(ColVal.G), 2, "")
		Dim BluHex As String : BluHex = SupExtStrings.Right("0" & Hex(ColVal.B), 2, "")
		Return RedHex & GrnHex & BluHex
	End Function

	Public Function ToHtmlRGB(ByVal SysCol As Sys.Color) As String
		Dim RedHex As String : RedHex = SupExtStrings.Right("00" & Hex(SysCol.R), 2, "")
		Dim GrnHex As String : GrnHex = SupExtStrings.Right("00" & Hex(SysCol.G), 2, "")
		Dim BluHex As String : BluHex = SupExtStrings.Right("00" & Hex(SysCol.B), 2, "")
		Return "#" & RedHex & GrnHex & BluHex
	End Function

	Public Function ToJavaRGB(ByVal SysCol As Sys.Color) As String
		Return "rgb(" & SysCol.R & "," & SysCol.G & "," & SysCol.B & ")"
	End Function

	Public Function ToRGBValue(ByVal SysCol As Sys.Color) As Long
		Return RGB(SysCol.R, SysCol.G, SysCol.B)
	End Function

	''' <summary>
	''' BitConverter yields the integer's bytes in machine order, low byte first on little-endian
	''' hardware. Byte 2 becomes red and byte 0 becomes blue, so &amp;H112233 gives RGB(&amp;H11,
	''' &amp;H22, &amp;H33).
	''' </summary>
	Public Function ECL2RGB(ByVal LurVal As Integer) As Integer
		Dim ColBts() As Byte = BitConverter.GetBytes(LurVal)
		Return RGB(ColBts(2), ColBts(1), ColBts(0))
	End Function

	Public Function Hex2Color(ByVal StrVal As String) As Sys.Color
		' Only six-character strings with no "#" are parsed; any other length returns Color.Empty.
		If StrVal.Length = 6 Then
			Dim CurVal As String : CurVal = StrVal.ToUpper()
			Dim RedVal As Integer : RedVal = CType("&H" & CurVal.Substring(0, 2), Integer)
			Dim GrnVal As Integer : GrnVal = CType("&H" & CurVal.Substring(2, 2), Integer)
			Dim BluVal As Integer : BluVal = CType("&H" & CurVal.Substring(4, 2), Integer)
			Return Sys.Color.FromArgb(RedVal, GrnVal, BluVal)
		End If
		Return Sys.Color.Empty
	End Function

	Public Function HSLToColor(ByVal hue As Double, ByVal saturation As Double, ByVal luminance As Double) As Sys.Color
		' Chroma is (1 − |2L − 1|) × S. Hue / 60 picks the sextant, hRem is h mod 2, and chroma2
		' is the middle component. For example, hue 120, S = 1 and L = 0.5 give chroma 1, h = 2
		' and chroma2 = 0, so the h < 3 branch yields (0, 255, 0).
		Dim chroma As Double = (1 - Math.Abs((2 * luminance) - 1)) * saturation
		Dim h As Double = hue / 60.0
		Dim hRem As Double = h
		While hRem >= 2
			hRem -= 2
		End While
		Dim chroma2 As Double = chroma * (1 - Math.Abs(hRem - 1))

		Dim p As Double
		Dim q As Double
		Dim r As Double
		If h < 1 Then
			p = chroma
			q = chroma2
			r = 0
		ElseIf h < 2 Then
			p = chroma2
			q = chroma
			r = 0
		ElseIf h < 3 Then
			p = 0
			q = chroma
			r = chroma2
		ElseIf h < 4 Then
			p = 0
			q = chroma2
			r = chroma
		ElseIf h < 5 Then
			p = chroma2
			q = 0
			r = chroma
		ElseIf h < 6 Then
			p = chroma
			q = 0
			r = chroma2
		Else
			' A hue of 360 or more lands here, leaving only m, which is a grey.
			p = 0
			q = 0
			r = 0
		End If

		Dim m As Double
		m = luminance - 0.5 * chroma

		p = p + m
		q = q + m
		r = r + m

		p = p * 255
		q = q * 255
		r = r * 255

		' Channels are truncated, not rounded, then clamped to 0..255.
		Dim red As Object = Math.Min(255, Math.Max(0, Convert.ToInt32(Math.Truncate(p))))
		Dim green As Object = System.Math.Min(255, System.Math.Max(0, Convert.ToInt32(Math.Truncate(q))))
		Dim blue As Object = System.Math.Min(255, System.Math.Max(0, Convert.ToInt32(Math.Truncate(r))))

		Return Sys.Color.FromArgb(red, green, blue)
	End Function

	Public Function Rgb2Str(ByVal ColRgb As Integer) As String
		Dim RGB As String = ""
		' The low byte is read first as red, so 255 gives "255,0,0".
		Dim RED As String = ColRgb Mod 256
		ColRgb \= 256
		Dim GRN As String = ColRgb Mod 256
		ColRgb \= 256
		Dim BLU As String = ColRgb Mod 256
		RGB = RED & "," & GRN & "," & BLU
		Return RGB
	End Function

	Public Function STR2RGB(ByVal RgbStr As String) As Long
		Dim RgbVal As Long : RgbVal = 0
		Dim StrPrt() As String : StrPrt = RgbStr.Split(",")
		' Only a string of exactly three comma parts is packed; any other count returns 0.
		If StrPrt.Length = 3 Then
			RgbVal = RGB(CInt(StrPrt(0)), CInt(StrPrt(1)), CInt(StrPrt(2)))
		End If
		Return RgbVal
	End Function

End Module
