''' <summary>Support extensions for the System.Drawing.Color</summary>
Public Module SupExtColorSys

    ''' <summary> Returns the adjusted color value </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function Adjust(ByVal SysCol As Color, ByVal AdjFac As Single) As Color
        ' A factor of 1 returns the input untouched.
        If AdjFac = 1.0 Then
            Return SysCol
        Else
            Dim RedClr As Integer = SysCol.R
            Dim GrnClr As Integer = SysCol.G
            Dim BluClr As Integer = SysCol.B
            If AdjFac > 1.0 Then
                If RedClr = 0 AndAlso GrnClr = 0 AndAlso BluClr = 0 Then
                    ' Black cannot be scaled up, so it is lifted to grey: 1.2 gives 51 on each
                    ' channel. Factors much above 2 would exceed 255, so the level is
                    ' capped at 255.
                    Dim IncLvl As Byte = CType(Math.Min((AdjFac - 1.0) * 255, 255.0), Byte)
                    RedClr = CType(IncLvl, Integer)
                    GrnClr = CType(IncLvl, Integer)
                    BluClr = CType(IncLvl, Integer)
                Else
                    RedClr = CType(RedClr * AdjFac, Integer)
                    GrnClr = CType(GrnClr * AdjFac, Integer)
                    BluClr = CType(BluClr * AdjFac, Integer)
                End If
            ElseIf AdjFac < 1.0 Then
                RedClr = CType(RedClr * AdjFac, Integer)
                GrnClr = CType(GrnClr * AdjFac, Integer)
                BluClr = CType(BluClr * AdjFac, Integer)
            End If
            ' Scaling can exceed 255, for example 200·1.5 = 300, and a negative factor goes
            ' below 0. FromArgb throws outside 0–255, so each channel is clamped.
            RedClr = Math.Max(RedClr, 0)
            RedClr = Math.Min(RedClr, 255)
            GrnClr = Math.Max(GrnClr, 0)
            GrnClr = Math.Min(GrnClr, 255)
            BluClr = Math.Max(BluClr, 0)
            BluClr = Math.Min(BluClr, 255)
            ' The original alpha is kept.
            SysCol = Color.FromArgb(SysCol.A, RedClr, GrnClr, BluClr)
            Return SysCol
        End If
    End Function

    ''' <summary> Returns the color from a given tint </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ApplyTint(ByVal OrgCol As Color, ByVal tint As Double) As Color
        ' Tint is limited to -1..1: -1 gives black, and 1 gives white.
        If tint < -1.0 Then tint = (-1.0)
        If tint > 1.0 Then tint = (1.0)
        With OrgCol
            Dim hue As Double = .GetHue
            Dim saturation As Double = .GetSaturation
            ' GetBrightness returns HSL lightness, which is what HSLToColor expects.
            Dim luminance As Double = .GetBrightness
            If tint < 0 Then
                luminance = luminance * (1.0 + tint)
            Else
                ' This reduces to L(1 - t) + t, moving lightness toward 1. L = 0.4 and t = 0.5
                ' give 0.7.
                luminance = luminance * (1.0 - tint) + (1.0 - (1.0 * (1.0 - tint)))
            End If
            Return SupExtColorSys.HSLToColor(hue, saturation, luminance)
        End With
    End Function

    ''' <summary> Returns true if this color is black </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function IsBlack(ByVal ChkCol As Color) As Boolean
        Return ChkCol.R = 0 AndAlso ChkCol.G = 0 AndAlso ChkCol.B = 0
    End Function

    ''' <summary>
    ''' Evaluates this color and compares it to another color to determine if these
    ''' two colors are(True) or are not(False) similar, based on a given tolerance value.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function IsSimilar(ByVal ColOne As Color, ByVal ColTwo As Color, ByVal TolVal As Byte) As Boolean
        ' Each channel must differ by at least TolVal or less, and alpha is not compared.
        Return Math.Abs(CInt(ColTwo.R) - CInt(ColOne.R)) <= TolVal AndAlso _
            Math.Abs(CInt(ColTwo.G) - CInt(ColOne.G)) <= TolVal AndAlso _
            Math.Abs(CInt(ColTwo.B) - CInt(ColOne.B)) <= TolVal
    End Function

    ''' <summary> Returns true if this color is white </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function IsWhite(ByVal ChkCol As Color) As Boolean
        Return ChkCol.R = 255 AndAlso ChkCol.G = 255 AndAlso ChkCol.B = 255
    End Function

    ''' <summary> Converts the specified System.Drawing.Color to its equivalent HTML string </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToEarthABGR(ByVal SysCol As Color) As String
        Dim AlpVal As String = SupExtStrings.Right("00" & Hex(SysCol.A), 2, "")
        Dim RedVal As String = SupExtStrings.Right("00" & Hex(SysCol.R), 2, "")
        Dim GrnVal As String = SupExtStrings.Right("00" & Hex(SysCol.G), 2, "")
        Dim BluVal As String = SupExtStrings.Right("00" & Hex(SysCol.B), 2, "")
        ' The order is alpha, blue, green, red, so opaque red gives "#FF0000FF".
        Return "#" & AlpVal & BluVal & GrnVal & RedVal
    End Function

    ''' <summary> Return the hex gun codes for this color </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToHexSix(ByVal ColVal As Color) As String
        Dim RedVal As String = SupExtStrings.Right("0" & Hex(ColVal.R), 2, "")
        Dim GrnVal As String = SupExtStrings.Right("0" & Hex(ColVal.G), 2, "")
        Dim BluVal As String = SupExtStrings.Right("0" & Hex(ColVal.B), 2, "")
        ' There is no leading "#". (10, 20, 255) gives "0A14FF".
        Return RedVal & GrnVal & BluVal
    End Function

    ''' <summary> Converts the specified System.Drawing.Color to its equivalent HTML string </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToHtmlRGB(ByVal SysCol As Color) As String
        Dim RedVal As String = SupExtStrings.Right("00" & Hex(SysCol.R), 2, "")
        Dim GrnVal As String = SupExtStrings.Right("00" & Hex(SysCol.G), 2, "")
        Dim BluVal As String = SupExtStrings.Right("00" & Hex(SysCol.B), 2, "")
        Return "#" & RedVal & GrnVal & BluVal
    End Function

    ''' <summary> Converts the specified System.Drawing.Color to its equivalent JAVA string </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToJavaRGB(ByVal SysCol As Color) As String
        Return "rgb(" & CStr(SysCol.R) & "," & CStr(SysCol.G) & "," & CStr(SysCol.B) & ")"
    End Function

    ''' <summary> Convert the given System color to RGB value. </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToRGBValue(ByVal SysCol As Color) As Int64
        ' VB RGB computes R + 256·G + 65536·B, so pure red is 255 and pure blue is 16711680.
        Return RGB(CType(SysCol.R, Integer), CType(SysCol.G, Integer), CType(SysCol.B, Integer))
    End Function

    ''' <summary> Convert the long value according to the RGB spec. Long values are stored as ABGR </summary>
    Public Function ECL2RGB(ByVal LurVal As Integer) As Int32
        'Int32s are stored as {A, B, G, R}
        Dim ArrBytes() As Byte = BitConverter.GetBytes(LurVal)
        ' BitConverter follows the machine's byte order. On little-endian systems byte 0 is
        ' the lowest, so 0x00FF0000 returns 255, which is red. The top byte is dropped.
        Return RGB(CInt(ArrBytes(2)), CInt(ArrBytes(1)), CInt(ArrBytes(0)))
    End Function

    ''' <summary> Convert the string provided into a System.Drawing.Color </summary>
    Public Function Hex2Color(ByVal StrVal As String) As Color
        ' Exactly six hex digits with no "#" are accepted, and any other length gives
        ' Color.Empty. Non-hex characters make CInt throw.
        If StrVal.Length = 6 Then
            Dim TmpVal As String = StrVal.ToUpper()
            Dim RedVal As Integer = CInt("&H" & TmpVal.Substring(0, 2))
            Dim GrnVal As Integer = CInt("&H" & TmpVal.Substring(2, 2))
            Dim BluVal As Integer = CInt("&H" & TmpVal.Substring(4, 2))
            Return Color.FromArgb(RedVal, GrnVal, BluVal)
        Else
            Return Color.Empty
        End If
    End Function

    ''' <summary> Convert hue, luminosity, and saturation to aystem color </summary>
    Public Function HSLToColor(ByVal hue As Double, ByVal saturation As Double, ByVal luminance As Double) As Color
        'http://en.wikipedia.org/wiki/HSL_and_HSV#Converting_to_RGB
        ' when L = 0.0 or 1.0 saturation will always be zero. Only hue can produce a grayscale value.
        Dim c As Double = (1 - Math.Abs((2 * luminance) - 1)) * saturation

        ' Hue is in degrees, while saturation and luminance run from 0 to 1.
        Dim hPrime As Double = hue / 60
        Dim hMod As Double = hPrime
        ' This is hPrime mod 2 done by subtraction. Negative hues are left as they are.
        While hMod >= 2.0
            hMod -= 2.0
        End While
        Dim x As Double = c * (1 - Math.Abs(hMod - 1))

        Dim r1 As Double
        Dim g1 As Double
        Dim b1 As Double

        If hPrime < 1.0 Then
            r1 = c
            g1 = x
            b1 = 0.0

        ElseIf hPrime < 2.0 Then
            r1 = x
            g1 = c
            b1 = 0.0

        ElseIf hPrime < 3.0 Then
            r1 = 0.0
            g1 = c
            b1 = x

        ElseIf hPrime < 4.0 Then
            r1 = 0.0
            g1 = x
            b1 = c

        ElseIf hPrime < 5.0 Then
            r1 = x
            g1 = 0.0
            b1 = c

        ElseIf hPrime < 6.0 Then
            r1 = c
            g1 = 0.0
            b1 = x
        Else
            ' An hPrime of 6 or more, meaning a hue of 360 or above, lands here and gives a
            ' grey of value m.
            r1 = 0.0
            g1 = 0.0
            b1 = 0.0
        End If

        Dim m As Double = luminance - (0.5 * c)
        r1 += m
        g1 += m
        b1 += m

        r1 *= 255
        g1 *= 255
        b1 *= 255

        ' Values are truncated, not rounded, so 0.5·255 = 127.5 becomes 127.
        Dim red As Integer = CInt(Math.Truncate(r1))
        Dim green As Integer = CInt(Math.Truncate(g1))
        Dim blue As Integer = CInt(Math.Truncate(b1))
        ' Luminance or saturation outside 0–1 can push channels out of range, so they are
        ' clamped before FromArgb.
        red = Math.Min(255, Math.Max(red, 0))
        green = Math.Min(255, Math.Max(green, 0))
        blue = Math.Min(255, Math.Max(blue, 0))
        Return Color.FromArgb(red, green, blue)
    End Function

    ''' <summary> Returns a color value as a string with R, G, B values delimited by commas. </summary>
    Public Function Rgb2Str(ByVal ColRgb As Integer) As String
        ' The low byte is red, matching VB RGB packing, so 255 gives "255,0,0". Bits above the
        ' third byte are dropped by the last Mod.
        Dim RedVal As String = CStr(ColRgb Mod 256)
        ColRgb \= 256
        Dim GrnVal As String = CStr(ColRgb Mod 256)
        ColRgb \= 256
        Dim BluVal As String = CStr(ColRgb Mod 256)
        Return RedVal & "," & GrnVal & "," & BluVal
    End Function

    ''' <summary> Convert a STR value to an rgb value </summary>
    Public Function STR2RGB(ByVal RgbStr As String) As Int64
        STR2RGB = 0
        Dim StrPrt() As String = RgbStr.Split(",")
        ' Anything other than three parts returns 0. Non-numeric parts throw in CType.
        If StrPrt.Length = 3 Then
            Return RGB(CType(StrPrt(0), Integer), CType(StrPrt(1), Integer), CType(StrPrt(2), Integer))
        End If
    End Function

End Module
