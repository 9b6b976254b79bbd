Option Explicit On
Option Infer On

''' <summary>
''' Extagonal Methods for System.Drawing.Color
''' </summary>
Public Module SupExtColorSys

    ''' <summary>
    ''' Interpoliert die Farbe 
    ''' </summary>
    ''' <param name="SysCol">Original-Farbe</param>
    ''' <param name="AdjFac">Interpolations-Wert (1 = keine Verschiebung)</param>
    ''' <remarks>Clipt die RGB-Quellwerte auf 0 und 255 Bit</remarks>
    Public Function Adjust(SysCol As Color, AdjFac As Single) As Color
        If AdjFac <> 1 Then
            Dim rd As Integer = SysCol.R
            Dim gr As Integer = SysCol.G
            Dim bl As Integer = SysCol.B
            If AdjFac > 1 Then
                If rd = 0 AndAlso gr = 0 AndAlso bl = 0 Then
                    ' Scaling black would leave it black, so black is lifted to an even grey
                    ' instead: 1.2 gives 51,51,51. The grey is limited to 255, so factors of
                    ' 2 or more give white.
                    Dim fakt As Byte = CByte(Math.Min((AdjFac - 1) * 255, 255))
                    rd = fakt : gr = fakt : bl = fakt
                Else
                    rd = CInt(rd * AdjFac)
                    gr = CInt(gr * AdjFac)
                    bl = CInt(bl * AdjFac)
                End If
            ElseIf AdjFac < 1 Then
                rd = CInt(rd * AdjFac)
                gr = CInt(gr * AdjFac)
                bl = CInt(bl * AdjFac)
            End If
            ' Clipping keeps channels in 0..255: 200 * 1.5 = 300 becomes 255, and a factor of 0 or
            ' less gives black. Alpha is kept.
            rd = Math.Max(rd, 0) : rd = Math.Min(rd, 255)
            gr = Math.Max(gr, 0) : gr = Math.Min(gr, 255)
            bl = Math.Max(bl, 0) : bl = Math.Min(bl, 255)
            SysCol = Color.FromArgb(SysCol.A, rd, gr, bl)
        End If
        Return SysCol
    End Function

    ''' <summary>
    ''' Adjustiert einen Tint-Wert (Aufhellung)
    ''' </summary>
    ''' <param name="OrgCol">Original-Farbe</param>
    ''' <param name="tint">Tint-Wert</param>
    Public Function ApplyTint(OrgCol As Color, tint As Double) As Color
        If tint < -1 Then tint = -1
        If tint > 1 Then tint = 1
        Dim ln As Color = OrgCol
        Dim hv As Double = ln.GetHue()
        Dim sn As Double = ln.GetSaturation()
        Dim lm As Double = ln.GetBrightness()
        If tint < 0 Then
            lm = lm * (1.0 + tint)
        Else
            ' The second term equals tint, so lightness moves toward 1 by that fraction: 0.4 with
            ' tint 0.5 gives 0.7. HSLToColor returns an opaque color, so alpha is lost.
            lm = lm * (1.0 - tint) + (1.0 - 1.0 * (1.0 - tint))
        End If
        Return HSLToColor(hv, sn, lm)
    End Function

    ''' <summary>
    ''' Überprüft auf schwarze Farbe
    ''' </summary>
    ''' <param name="ChkCol">Die zu überprüfende Farbe</param>
    Public Function IsBlack(ChkCol As Color) As Boolean
        Return ChkCol.R = 0 AndAlso ChkCol.G = 0 AndAlso ChkCol.B = 0
    End Function

    ''' <summary>
    ''' Überprüft, ob die Farben über eine Toleranz ähnlich sind
    ''' </summary>
    ''' <param name="ColOne">Vergleichsfarbe</param>
    ''' <param name="ColTwo">Zu überprüfende Farbe</param>
    ''' <param name="TolVal">Maximale Abweichung</param>
    ''' <remarks>Byte ist verwendeter Datentyp, weil dadurch RGB-Bündel abgebildet werden kann!</remarks>
    Public Function IsSimilar(ColOne As Color, ColTwo As Color, TolVal As Byte) As Boolean
        ' The CInt casts let the difference go negative before Abs. The tolerance is inclusive per
        ' channel: with 10, 100 against 110 matches and 111 does not. Alpha is ignored.
        Return (Math.Abs(CInt(ColTwo.R) - CInt(ColOne.R)) <= TolVal) AndAlso
               (Math.Abs(CInt(ColTwo.G) - CInt(ColOne.G)) <= TolVal) AndAlso
               (Math.Abs(CInt(ColTwo.B) - CInt(ColOne.B)) <= TolVal)
    End Function

    ''' <summary>
    ''' Überprüft auf weiße Farbe
    ''' </summary>
    ''' <param name="ChkCol">Die zu überprüfende Farbe</param>
    Public Function IsWhite(ChkCol As Color) As Boolean
        Return ChkCol.R = 255 AndAlso ChkCol.G = 255 AndAlso ChkCol.B = 255
    End Function

    ''' <summary>
    ''' Erstellt Farb-String für Earth-Code
    ''' </summary>
    ''' <param name="SysCol">System-Farbe</param>
    ''' <returns>"#AABBGGRR"-String</returns>
    ''' <remarks>Earth-Codes sind Byte vertauscht!</remarks>
    Public Function ToEarthABGR(SysCol As Color) As String
        Dim RetVal As String
        Dim sto_A As String = Right("00" + Hex(SysCol.A), 2, "")
        Dim sto_R As String = Right("00" + Hex(SysCol.R), 2, "")
        Dim sto_G As String = Right("00" + Hex(SysCol.G), 2, "")
        Dim sto_B As String = Right("00" + Hex(SysCol.B), 2, "")
        ' The order is alpha, blue, green, red: A=255, R=1, G=2, B=3 gives "#FF030201".
        RetVal = "#" + sto_A + sto_B + sto_G + sto_R
        Return RetVal
    End Function

    ''' <summary>
    ''' Konvertiert System-Color in Hex-6-Farbstring
    ''' </summary>
    ''' <param name="ColVal">Die zu konvertierende Farbe</param>
    Public Function ToHexSix(ColVal As Color) As String
        Dim sto_R As String = Right("0" + Hex(ColVal.R), 2, "")
        Dim sto_G As String = Right("0" + Hex(ColVal.G), 2, "")
        Dim sto_B As String = Right("0" + Hex(ColVal.B), 2, "")
        Return sto_R + sto_G + sto_B
    End Function

    ''' <summary>
    ''' Erstellt Farb-String für HTML
    ''' </summary>
    ''' <param name="SysCol">System-Farbe</param>
    ''' <returns>"#RRGGBB"-String</returns>
    Public Function ToHtmlRGB(SysCol As Color) As String
        Dim RetVal As String
        Dim sto_R As String = Right("00" + Hex(SysCol.R), 2, "")
        Dim sto_G As String = Right("00" + Hex(SysCol.G), 2, "")
        Dim sto_B As String = Right("00" + Hex(SysCol.B), 2, "")
        RetVal = "#" + sto_R + sto_G + sto_B
        Return RetVal
    End Function

    ''' <summary>
    ''' Erstellt Farb-String für Java
    ''' </summary>
    ''' <param name="SysCol">System-Farbe</param>
    ''' <returns>"rgb(RR,GG,BB)"-String</returns>
    Public Function ToJavaRGB(SysCol As Color) As String
        Return "rgb(" + CStr(SysCol.R) + "," + CStr(SysCol.G) + "," + CStr(SysCol.B) + ")"
    End Function

    ''' <summary>
    ''' Konvertiert Farbe in RGB-Integer (für VBA.ColorTranslator)
    ''' </summary>
    ''' <param name="SysCol">System-Farbe</param>
    Public Function ToRGBValue(SysCol As Color) As Long
        ' RGB puts red in the low byte: 1,2,3 gives 197121. Alpha is dropped.
        Return RGB(SysCol.R, SysCol.G, SysCol.B)
    End Function

    ''' <summary>
    ''' Konvertiert EarthColorLong zu System.Color 
    ''' </summary>
    ''' <param name="LurVal">Der EarthColorLong-Wert</param>
    ''' <returns>Langzahl, der die Farbe repräsentiert</returns>
    Public Function ECL2RGB(LurVal As Integer) As Integer
        Dim FrbArr() As Byte = BitConverter.GetBytes(LurVal)
        ' On little-endian machines byte 2 becomes red and byte 0 blue: &H010203 gives RGB(1, 2,
        ' 3) = 197121. Byte 3 is dropped.
        Return RGB(FrbArr(2), FrbArr(1), FrbArr(0))
    End Function

    ''' <summary>
    ''' Erstellt aus einem Hex-String (6 Zeichen) ein System.Color-Objekt
    ''' </summary>
    ''' <param name="StrVal">Der Hex-String</param>
    Public Function Hex2Color(StrVal As String) As Color
        Dim RetVal As Color
        ' Only exactly six characters are parsed, so a leading "#" returns Color.Empty. Non-hex
        ' text makes CInt throw. Parsed colors have alpha 255.
        If StrVal.Length = 6 Then
            Dim ucp As String = StrVal.ToUpper
            Dim st_R As Integer = CInt("&H" + ucp.Substring(0, 2))
            Dim st_G As Integer = CInt("&H" + ucp.Substring(2, 2))
            Dim st_B As Integer = CInt("&H" + ucp.Substring(4, 2))
            RetVal = Color.FromArgb(st_R, st_G, st_B)
        Else
            RetVal = Color.Empty
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Konvertiert Farbraum HSL in System-Color
    ''' </summary>
    ''' <param name="hue">Farbton (Wert von 0.0 bis 360.0)</param>
    ''' <param name="saturation">Sättigung (0.0 (kein) bis 1.0 (maximal))</param>
    ''' <param name="luminance">Helligkeit (0.0 (schwarz) bis 1.0 (weiß))</param>
    Public Function HSLToColor(hue As Double, saturation As Double, luminance As Double) As Color
        '========================================
        ' The chroma is the range of color values before
        ' luminance or saturation are accounted for.
        ' Luminance is the average of the maximum and
        ' minimum color components (R, G, and B), so
        ' the maximum possible chroma is 1 - |2L - 1|.
        Dim chroma As Double = (1 - Math.Abs(2 * luminance - 1)) * saturation
        Dim huePrime As Double = hue / 60.0

        Dim modHue As Double = huePrime
        ' For hue 0 or above this leaves huePrime modulo 2: hue 150 gives 2.5, then 0.5, so the
        ' second component is half the chroma.
        Do While modHue >= 2
            modHue -= 2
        Loop
        Dim secondComponent As Double = chroma * (1 - Math.Abs(modHue - 1))

        ' Create an RGB value with no luminance
        ' adjustments.
        Dim red As Double
        Dim green As Double
        Dim blue As Double
        If huePrime < 1 Then
            red = chroma
            green = secondComponent
            blue = 0
        ElseIf huePrime < 2 Then
            red = secondComponent
            green = chroma
            blue = 0
        ElseIf huePrime < 3 Then
            red = 0
            green = chroma
            blue = secondComponent
        ElseIf huePrime < 4 Then
            red = 0
            green = secondComponent
            blue = chroma
        ElseIf huePrime < 5 Then
            red = secondComponent
            green = 0
            blue = chroma
        ElseIf huePrime < 6 Then
            red = chroma
            green = 0
            blue = secondComponent
        Else
            ' Hue 360 or more lands here and yields a grey of the given luminance rather than red,
            ' so hue is expected from 0 to below 360.
            red = 0
            green = 0
            blue = 0
        End If

        ' This shift makes the average of the largest and smallest channel equal the luminance;
        ' hue 0, saturation 1, luminance 0.5 gives 255,0,0.
        Dim add As Double = luminance - 0.5 * chroma
        red += add
        green += add
        blue += add

        red *= 255
        green *= 255
        blue *= 255

        ' Truncation, not rounding: 254.9 becomes 254.
        Dim rd As Object = Convert.ToInt32(Math.Truncate(red))
        Dim gr As Object = Convert.ToInt32(Math.Truncate(green))
        Dim bl As Object = Convert.ToInt32(Math.Truncate(blue))

        rd = Math.Min(255, Math.Max(rd, 0))
        gr = Math.Min(255, Math.Max(gr, 0))
        bl = Math.Min(255, Math.Max(bl, 0))

        Return Color.FromArgb(rd, gr, bl)
    End Function

    ''' <summary>
    ''' Gibt RGB-ColorKomponenten als String aus
    ''' </summary>
    ''' <param name="ColRgb">Der Farb-Integer</param>
    ''' <returns>Die Farbwerte, durch ein Komma getrennt</returns>
    Public Function Rgb2Str(ColRgb As Integer) As String
        ' Red is read from the low byte, as RGB() packs it: 197121 gives "1,2,3". Bits above the
        ' third byte are dropped.
        Dim rd As String = CStr(ColRgb Mod 256) : ColRgb \= 256
        Dim gr As String = CStr(ColRgb Mod 256) : ColRgb \= 256
        Dim bl As String = CStr(ColRgb Mod 256)
        Return rd + "," + gr + "," + bl
    End Function

    ''' <summary>
    ''' Konvertiert String zu RGB-Farbe
    ''' </summary>
    ''' <param name="RgbStr">Der String</param>
    ''' <returns>Die Farbe, als RGB codiert</returns>
    Public Function STR2RGB(RgbStr As String) As Long
        Dim RetVal As Long = 0
        Dim Prt() As String = RgbStr.Split(CChar(","))
        ' Any count other than three parts returns 0, which is black.
        If Prt.Length = 3 Then
            Dim R As Integer = CInt(Prt(0))
            Dim G As Integer = CInt(Prt(1))
            Dim B As Integer = CInt(Prt(2))
            RetVal = RGB(R, G, B)
        End If
        Return RetVal
    End Function

End Module
