Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Conversions between AutoCAD color indices, named colors, RGB strings and System.Drawing colors.
''' </summary>
Public Module SupExtColorAcd
  ''' <summary>0(color by block)</summary>
  Public Const ColorByBlock As Integer = 0
  ''' <summary>256(color by layer)</summary>
  Public Const ColorByLayer As Integer = 256

  <Runtime.CompilerServices.Extension()> Public Function ACI2RGB(ByVal AciCol As Integer) As Long
    ' CByte throws for any index outside 0-255, so ColorByLayer cannot be passed.
    ACI2RGB = EntityColor.LookUpRgb(CByte(AciCol))
  End Function

  <Runtime.CompilerServices.Extension()> Public Function ACI2System(ByVal AciCol As Integer) As System.Drawing.Color
    ACI2System = Color.FromColorIndex(ColorMethod.ByAci, AciCol).ColorValue
  End Function

  'NOTES ClosestACI()------------------------------------------------------------------------------------------
  '30-09-12 Clarify:  Black in a RGB integer appears in Visual Studio as 8421376 as do most Object Arx command colors
  'Clarify:  Black appears as 13679494 in the R13 Ai_Pick color dialog when the RGB is read from LT100.AcadPallet here
  'Compare:  &H0  &H0	&H0  PURE BLACK (0, 0, 0) appears as 0 in this ToolPAC system
  <Runtime.CompilerServices.Extension()> Public Function ClosestACI(ByVal ChkCol As System.Drawing.Color) As Integer
    ' Pure black always maps to index 7, which AutoCAD draws black or white against the
    ' background. Every other color takes the nearest palette index.
    If ChkCol.R = 0 AndAlso ChkCol.G = 0 AndAlso ChkCol.B = 0 Then
      ClosestACI = 7  'Requested 00-11-18 to keep the AC1015 ucsicon black until 
    Else          'Currently can not use the ucsicon when the background is black
      ClosestACI = EntityColor.LookUpAci(ChkCol.R, ChkCol.G, ChkCol.B)
    End If
  End Function

  <Runtime.CompilerServices.Extension()> Public Function String2Color(ByVal ColStr As String) As Color
    ' Stays a default Color when a comma string has neither three nor four parts.
    String2Color = New Color
    If ColStr.Contains(",") Then
      Dim RGBlst = New List(Of String)(ColStr.Split(","c))
      If RGBlst.Count = 3 Then
        String2Color = Color.FromRgb(CByte(CInt(RGBlst.Item(0))), CByte(CInt(RGBlst.Item(1))), CByte(CInt(RGBlst.Item(2))))
      ElseIf RGBlst.Count = 4 Then
        ' With four parts, the first is skipped and the last three are read as red, green and
        ' blue.
        String2Color = Color.FromRgb(CByte(CInt(RGBlst.Item(1))), CByte(CInt(RGBlst.Item(2))), CByte(CInt(RGBlst.Item(3))))
      End If
    Else
      ' A non-numeric string fails the implicit conversion to an index and throws.
      String2Color = Color.FromColorIndex(ColorMethod.ByAci, ColStr)
    End If
  End Function

  <Runtime.CompilerServices.Extension()> Public Function String2Index(ByVal ColStr As String) As Integer
    ' Index 7 is returned for invalid or unmatched strings.
    String2Index = 7
    If IsValid(ColStr) Then
      Select Case ColStr.ToUpper
        Case "BYBLOCK" : String2Index = ColorByBlock
        Case "RED" : String2Index = 1
        Case "YELLOW" : String2Index = 2
        Case "GREEN" : String2Index = 3
        Case "CYAN" : String2Index = 4
        Case "BLUE" : String2Index = 5
        Case "MAGENTA" : String2Index = 6
        Case "WHITE" : String2Index = 7
        Case "BYLAYER" : String2Index = ColorByLayer
        Case Else
          If Not ColStr.Contains(",") Then
            ' Numbers pass through without a range check. Non-numeric text keeps 7.
            If IsNumeric(ColStr) Then : String2Index = ColStr.ToInteger
            End If
          Else
            Dim RGBlst As New List(Of String)(ColStr.Split(","c))
            If RGBlst.Count = 3 Then
              Dim Rd As Byte = CByte(RGBlst.Item(0))
              Dim Gn As Byte = CByte(RGBlst.Item(1))
              Dim Bl As Byte = CByte(RGBlst.Item(2))
              ' Unlike ClosestACI, black is not special-cased here.
              String2Index = EntityColor.LookUpAci(Rd, Gn, Bl)
            End If
          End If
      End Select
    End If
  End Function

  <Runtime.CompilerServices.Extension()> Public Function String2System(ByVal ColStr As String) As System.Drawing.Color
    ' A comma string without exactly three parts leaves this 0, which is black.
    Dim RgbVal As Long = 0
    If ColStr.Contains(",") Then
      Dim RGBlst() As String = ColStr.Split(","c)
      ' RGB packs red into the low byte, the order FromOle reads, e.g. 255,0,0 gives 255.
      If RGBlst.Length = 3 Then : RgbVal = RGB(CInt(RGBlst(0)), CInt(RGBlst(1)), CInt(RGBlst(2)))
      End If
    Else : RgbVal = SupExtColorSys.ECL2RGB(EntityColor.LookUpRgb(CByte(ColStr)))
    End If
    String2System = System.Drawing.ColorTranslator.FromOle(CInt(RgbVal))
  End Function

  <Runtime.CompilerServices.Extension()> Public Function System2Color(ByVal ColVal As System.Drawing.Color) As Color
    ' Alpha is dropped, so the result is opaque.
    System2Color = Color.FromRgb(ColVal.R, ColVal.G, ColVal.B)
  End Function

End Module

''' <summary>typically conatains functions to convert from System.Drawing.Color to a string to be used in a RetFla.Setup file</summary>
Public Module SupExtColorSys
  ''' <summary>
  ''' Adjusts the brightness of a system color AdjFac > 1 = brighter AdjFac &lt;1 = dimmer.  If AdjFac = 1 returns the color unchanged.  if byrd and AdjFac &gt; 1 returns a shade of grey if AdjFac &lt; 1 returns black
  ''' </summary>
  ''' <param name="SysCol">The system color to be adjusted.</param>
  ''' <param name="AdjFac">AdjFac > 1 = brighter AdjFac &lt;1 = dimmer.  If AdjFac = 1 returns the color unchanged.  For each color it applies AdjFac to that color. eg. SysCol.R * AdjFac</param>
  ''' <returns>A system color, brighter or dimmer than SysCol unless AdjFac = 1 when the color is unchanged</returns>
  <Runtime.CompilerServices.Extension()> Public Function Adjust(ByVal SysCol As System.Drawing.Color, ByVal AdjFac As Single) As System.Drawing.Color
    ' A factor of exactly 1 returns SysCol untouched, alpha included.
    If AdjFac <> 1 Then
      Dim Val_R As Integer = SysCol.R : Dim Val_G As Integer = SysCol.G : Dim Val_B As Integer = SysCol.B
      If AdjFac > 1 Then
        If Val_R = 0 AndAlso Val_G = 0 AndAlso Val_B = 0 Then
          ' Black has no channel to scale, so brightening yields grey, e.g. 1.2 gives 51. Above 2
          ' the product is held at 255.
          Dim Grey As Byte = CByte(Math.Min((AdjFac - 1) * 255, 255))
          Val_R = Grey : Val_G = Grey : Val_B = Grey
        Else : Val_R = Val_R * AdjFac : Val_G = Val_G * AdjFac : Val_B = Val_B * AdjFac
        End If
      ElseIf AdjFac < 1 Then : Val_R = Val_R * AdjFac : Val_G = Val_G * AdjFac : Val_B = Val_B * AdjFac
      End If
      ' Brightening can exceed 255, e.g. 200 × 1.5 = 300 is clamped to 255. A negative factor is
      ' clamped to 0.
      Val_R = Math.Max(Val_R, 0) : Val_R = Math.Min(Val_R, 255)
      Val_G = Math.Max(Val_G, 0) : Val_G = Math.Min(Val_G, 255)
      Val_B = Math.Max(Val_B, 0) : Val_B = Math.Min(Val_B, 255)
      ' Alpha is carried over unchanged.
      SysCol = System.Drawing.Color.FromArgb(SysCol.A, Val_R, Val_G, Val_B)
    End If
    Adjust = SysCol
  End Function


  ''' <summary> This method applies Excel-like Tinting / Shading to a specified color. Positive tint values are tinting (making lighter), negative values are shading (making darker). 13-02-03
  ''' 
  ''' Excel MSDN page documents it as follows:<para />
  ''' - To lighten the color, specify a positive value between 0 and 1. 
  ''' Code is L' = L * (1 - TintFactor) + TintFactor
  ''' <para />
  ''' - To darken the color, specify a negative value between 0 and 1. 
  ''' Code is L' = L * (1 + TintFactor)
  ''' <para />
  ''' </summary>
  ''' <param name="OrgCol">Specifies the original System.Drawing.Color object to which we apply tinting/shading with Tint factor specified</param>
  ''' <param name="tint">Tint/shade factor that is used to compute the resulting color</param>
  ''' <returns>Tinted/shaded color</returns>
  ''' <remarks>This code is adapted from the MSDN documentation for Excel. see:
  ''' http://msdn.microsoft.com/en-us/library/bb894264(office.11).aspx
  ''' 
  ''' Usage:
  ''' Dim MyLumMod = ApplyTint(myColor, -0.30)
  ''' </remarks>
  <Runtime.CompilerServices.Extension()> Public Function ApplyTint(ByVal OrgCol As System.Drawing.Color, ByVal tint As Double) As System.Drawing.Color
    ' Tint is clamped to -1..1 so the luminance stays within 0..1.
    If tint < -1 Then tint = -1
    If tint > 1 Then tint = 1
    Dim ColTwo As System.Drawing.Color = OrgCol
    Dim hue As Double = ColTwo.GetHue
    Dim saturation As Double = ColTwo.GetSaturation
    ' GetBrightness returns HSL lightness, which is what HSLToColor expects.
    Dim luminance As Double = ColTwo.GetBrightness
    If tint < 0.0 Then
      luminance = luminance * (1.0 + tint)
    Else
      ' This reduces to L(1 - t) + t, e.g. L 0.4 and t 0.5 give 0.7. For the shading branch, t
      ' -0.5 gives 0.2.
      luminance = luminance * (1.0 - tint) + (1.0 - 1.0 * (1.0 - tint))
    End If
    ' HSLToColor sets no alpha, so the result is opaque whatever OrgCol held.
    ApplyTint = HSLToColor(hue, saturation, luminance)
  End Function

  <Runtime.CompilerServices.Extension()> Public Function IsBlack(ByVal ChkCol As System.Drawing.Color) As Boolean
    IsBlack = ChkCol.R = 0 AndAlso ChkCol.G = 0 AndAlso ChkCol.B = 0
  End Function

  <Runtime.CompilerServices.Extension()> Public Function IsSimilar(ByVal ColOne As System.Drawing.Color, ByVal ColTwo As System.Drawing.Color, ByVal TolVal As Byte) As Boolean
    ' CInt makes each difference an Integer so it can go negative before Abs. The bound is
    ' inclusive and alpha is ignored.
    IsSimilar = System.Math.Abs(CInt(ColTwo.R) - ColOne.R) <= TolVal AndAlso
                System.Math.Abs(CInt(ColTwo.G) - ColOne.G) <= TolVal AndAlso
                System.Math.Abs(CInt(ColTwo.B) - ColOne.B) <= TolVal
  End Function

  <Runtime.CompilerServices.Extension()> Public Function IsWhite(ByVal ChkCol As System.Drawing.Color) As Boolean
    IsWhite = ChkCol.R = 255 AndAlso ChkCol.G = 255 AndAlso ChkCol.B = 255
  End Function

  <Runtime.CompilerServices.Extension()> Public Function ToEarthABGR(ByVal SysCol As System.Drawing.Color) As String
    ' Hex gives no leading zero, so values are padded and cut to two digits, e.g. A 255, R 16, G
    ' 32, B 1 give #FF012010.
    Dim Alf As String = SupExtStrings.Right("00" & Hex(SysCol.A), 2, "") : Dim Red As String = SupExtStrings.Right("00" & Hex(SysCol.R), 2, "")
    Dim Gre As String = SupExtStrings.Right("00" & Hex(SysCol.G), 2, "") : Dim Blu As String = SupExtStrings.Right("00" & Hex(SysCol.B), 2, "")
    Return "#" & Alf & Blu & Gre & Red  'blue green red
  End Function

  <Runtime.CompilerServices.Extension()> Public Function ToHexSix(ByVal ColVal As System.Drawing.Color) As String
    ' One padding zero is enough, since a byte is at most two hex digits.
    Dim Red As String = SupExtStrings.Right("0" & Hex(ColVal.R), 2, "")
    Dim Gre As String = SupExtStrings.Right("0" & Hex(ColVal.G), 2, "")
    Dim Blu As String = SupExtStrings.Right("0" & Hex(ColVal.B), 2, "")
    Return Red & Gre & Blu
  End Function

  <Runtime.CompilerServices.Extension()> Public Function ToHtmlRGB(ByVal SysCol As System.Drawing.Color) As String
    Dim Red As String = SupExtStrings.Right("00" & Hex(SysCol.R), 2, "") : Dim Gre As String = SupExtStrings.Right("00" & Hex(SysCol.G), 2, "")
    Dim Blu As String = SupExtStrings.Right("00" & Hex(SysCol.B), 2, "") : Return "#" & Red & Gre & Blu
  End Function

  <Runtime.CompilerServices.Extension()> Public Function ToJavaRGB(ByVal SysCol As System.Drawing.Color) As String
    Return "rgb(" & SysCol.R & "," & SysCol.G & "," & SysCol.B & ")"
  End Function

  <Runtime.CompilerServices.Extension()> Public Function ToRGBValue(ByVal SysCol As System.Drawing.Color) As Long
    ' Red is packed in the low byte, e.g. (1, 2, 3) gives 197121.
    ToRGBValue = RGB(CInt(SysCol.R), CInt(SysCol.G), CInt(SysCol.B))
  End Function

  ''' <summary>From a 8 bit Object Arx Lisptype RGB value</summary>
  <Runtime.CompilerServices.Extension()> Public Function ECL2RGB(ByVal LurVal As Integer) As Integer
    ' On little-endian hardware byte 0 is the lowest. The input holds blue there and red in byte
    ' 2, so RGB swaps them, e.g. &HFF0000 gives 255.
    Dim ColBytes() As Byte = BitConverter.GetBytes(LurVal)
    Return RGB(ColBytes(2), ColBytes(1), ColBytes(0))
  End Function

  ''' <summary>from a hex string</summary>
  <Runtime.CompilerServices.Extension()> Public Function Hex2Color(ByVal StrVal As String) As System.Drawing.Color
    ' Only exactly six digits are accepted, so a leading # returns Color.Empty.
    If StrVal.Length = 6 Then
      Dim HexVal As String = StrVal.ToUpper
      ' A non-hex pair fails the implicit conversion and throws.
      Dim Red As Integer = "&H" & HexVal.Substring(0, 2)
      Dim Gre As Integer = "&H" & HexVal.Substring(2, 2)
      Dim Blu As Integer = "&H" & HexVal.Substring(4, 2)
      Hex2Color = System.Drawing.Color.FromArgb(Red, Gre, Blu)
    Else : Hex2Color = System.Drawing.Color.Empty
    End If
  End Function

  ''' <summary>
  ''' Hue is in degrees as from GetHue, and saturation and luminance are in 0..1, e.g. hue 0,
  ''' saturation 1 and luminance 0.5 give 255,0,0.
  ''' </summary>
  Public Function HSLToColor(ByVal hue As Double, ByVal saturation As Double, ByVal luminance As Double) As System.Drawing.Color
    Dim chroma As Double = (1 - System.Math.Abs(2 * luminance - 1)) * saturation
    Dim hueprime As Double = hue / 60.0
    Dim huemod As Double = hueprime
    ' Reduces hueprime modulo 2 for the secondary component.
    While huemod >= 2
      huemod -= 2
    End While
    Dim x As Double = chroma * (1 - System.Math.Abs(huemod - 1))
    Dim redprime, greenprime, blueprime As Double
    If (hueprime < 1) Then
      redprime = chroma
      greenprime = x
      blueprime = 0
    ElseIf (hueprime < 2) Then
      redprime = x
      greenprime = chroma
      blueprime = 0
    ElseIf (hueprime < 3) Then
      redprime = 0
      greenprime = chroma
      blueprime = x
    ElseIf (hueprime < 4) Then
      redprime = 0
      greenprime = x
      blueprime = chroma
    ElseIf (hueprime < 5) Then
      redprime = x
      greenprime = 0
      blueprime = chroma
    ElseIf (hueprime < 6) Then
      redprime = chroma
      greenprime = 0
      blueprime = x
    Else
      redprime = 0
      greenprime = 0
      blueprime = 0
    End If

    Dim luminanceadd As Double = luminance - 0.5 * chroma
    redprime += luminanceadd
    greenprime += luminanceadd
    blueprime += luminanceadd
    redprime *= 255
    greenprime *= 255
    blueprime *= 255

    ' Truncation, not rounding, so 127.9 becomes 127.
    Dim red As Object = Convert.ToInt32(System.Math.Truncate(redprime))
    Dim green As Object = Convert.ToInt32(System.Math.Truncate(greenprime))
    Dim blue As Object = Convert.ToInt32(System.Math.Truncate(blueprime))
    ' Clamped because rounding in the HSL arithmetic can fall just outside 0..255.
    red = System.Math.Min(255, System.Math.Max(red, 0))
    green = System.Math.Min(255, System.Math.Max(green, 0))
    blue = System.Math.Min(255, System.Math.Max(blue, 0))

    Return System.Drawing.Color.FromArgb(red, green, blue)
  End Function

  ''' <summary>Returns a string in the format RRR,GGG,BBB</summary>
  Public Function Rgb2Str(ByVal ColRgb As Integer) As String
    ' The low byte is read first as red, matching the RGB packing, e.g. 197121 gives "1,2,3" with
    ' no zero padding.
    Dim Red As String = ColRgb Mod 256 : ColRgb = ColRgb \ 256
    Dim Gre As String = ColRgb Mod 256 : ColRgb = ColRgb \ 256
    Dim Blu As String = ColRgb Mod 256 : Return Red & "," & Gre & "," & Blu
  End Function

  Public Function STR2RGB(ByVal RgbStr As String) As Long
    STR2RGB = 0
    Dim RGBlst() As String = RgbStr.Split(","c)
    ' Anything other than three parts returns 0. Non-numeric parts throw in CInt.
    If RGBlst.Length = 3 Then : STR2RGB = RGB(CInt(RGBlst(0)), CInt(RGBlst(1)), CInt(RGBlst(2)))
    End If
  End Function

End Module
