''' <summary>
''' Converts SVG color text into packed RGB values and splits attribute-style text into quoted
''' segments; SvgRead is the public entry point, taking a file name and an optional flag that
''' defaults to True. Svg2Col accepts a named color or a seven-character hex string. SvgParse scans
''' a string for pairs of double quotes and returns each piece that ends at a closing quote. The two
''' helpers keep no shared state and need no call order.
''' </summary>
Public Module GenSvgFile
    Public Function SvgRead(FilNam As String, Optional DrwOut As Boolean = True) As List(Of Object)

    End Function
    ''' <summary>
    ''' Returns the VB RGB packing, red + green*256 + blue*65536, so "CORAL", RGB(255, 127, 80),
    ''' gives 255 + 32512 + 5242880 = 5275647. Results stay within 0 to 16777215 except for the
    ''' "NONE" case.
    ''' </summary>
    Private Function Svg2Col(StrVal As String) As Long
        ' ToUpper makes named colors match in any letter case, but the input is not trimmed, so "
        ' red" reaches Case Else. Each label is distinct, so the order of the cases does not
        ' change the result, and GRAY/GREY style spellings share one value.
        Select Case StrVal.ToUpper
            Case "ALICEBLUE" : Svg2Col = RGB(240, 248, 255)
            Case "ANTIQUEWHITE" : Svg2Col = RGB(250, 235, 215)
            Case "AQUA" : Svg2Col = RGB(0, 255, 255)
            Case "AQUAMARINE" : Svg2Col = RGB(127, 255, 212)
            Case "AZURE" : Svg2Col = RGB(240, 255, 255)
            Case "BEIGE" : Svg2Col = RGB(245, 245, 220)
            Case "BISQUE" : Svg2Col = RGB(255, 228, 196)
            Case "BLACK" : Svg2Col = RGB(0, 0, 0)
            Case "BLANCHEDALMOND" : Svg2Col = RGB(255, 235, 205)
            Case "BLUE" : Svg2Col = RGB(0, 0, 255)
            Case "BLUEVIOLET" : Svg2Col = RGB(138, 43, 226)
            Case "BROWN" : Svg2Col = RGB(165, 42, 42)
            Case "BURLYWOOD" : Svg2Col = RGB(222, 184, 135)
            Case "CADETBLUE" : Svg2Col = RGB(95, 158, 160)
            Case "CHARTREUSE" : Svg2Col = RGB(127, 255, 0)
            Case "CHOCOLATE" : Svg2Col = RGB(210, 105, 30)
            Case "CORAL" : Svg2Col = RGB(255, 127, 80)
            Case "LIGHTPINK" : Svg2Col = RGB(255, 182, 193)
            Case "LIGHTSALMON" : Svg2Col = RGB(255, 160, 122)
            Case "LIGHTSEAGREEN" : Svg2Col = RGB(32, 178, 170)
            Case "LIGHTSKYBLUE" : Svg2Col = RGB(135, 206, 250)
            Case "LIGHTSLATEGRAY" : Svg2Col = RGB(119, 136, 153)
            Case "LIGHTSLATEGREY" : Svg2Col = RGB(119, 136, 153)
            Case "LIGHTSTEELBLUE" : Svg2Col = RGB(176, 196, 222)
            Case "LIGHTYELLOW" : Svg2Col = RGB(255, 255, 224)
            Case "LIME" : Svg2Col = RGB(0, 255, 0)
            Case "LIMEGREEN" : Svg2Col = RGB(50, 205, 50)
            Case "LINEN" : Svg2Col = RGB(250, 240, 230)
            Case "MAGENTA" : Svg2Col = RGB(255, 0, 255)
            Case "MAROON" : Svg2Col = RGB(128, 0, 0)
            Case "MEDIUMAQUAMARINE" : Svg2Col = RGB(102, 205, 170)
            Case "MEDIUMBLUE" : Svg2Col = RGB(0, 0, 205)
            Case "MEDIUMORCHID" : Svg2Col = RGB(186, 85, 211)
            Case "CORNFLOWERBLUE" : Svg2Col = RGB(100, 149, 237)
            Case "CORNSILK" : Svg2Col = RGB(255, 248, 220)
            Case "CRIMSON" : Svg2Col = RGB(220, 20, 60)
            Case "CYAN" : Svg2Col = RGB(0, 255, 255)
            Case "DARKBLUE" : Svg2Col = RGB(0, 0, 139)
            Case "DARKCYAN" : Svg2Col = RGB(0, 139, 139)
            Case "DARKGOLDENROD" : Svg2Col = RGB(184, 134, 11)
            Case "DARKGRAY" : Svg2Col = RGB(169, 169, 169)
            Case "DARKGREEN" : Svg2Col = RGB(0, 100, 0)
            Case "DARKGREY" : Svg2Col = RGB(169, 169, 169)
            Case "DARKKHAKI" : Svg2Col = RGB(189, 183, 107)
            Case "DARKMAGENTA" : Svg2Col = RGB(139, 0, 139)
            Case "DARKOLIVEGREEN" : Svg2Col = RGB(85, 107, 47)
            Case "DARKORANGE" : Svg2Col = RGB(255, 140, 0)
            Case "DARKORCHID" : Svg2Col = RGB(153, 50, 204)
            Case "DARKRED" : Svg2Col = RGB(139, 0, 0)
            Case "DARKSALMON" : Svg2Col = RGB(233, 150, 122)
            Case "DARKSEAGREEN" : Svg2Col = RGB(143, 188, 143)
            Case "DARKSLATEBLUE" : Svg2Col = RGB(72, 61, 139)
            Case "DARKSLATEGRAY" : Svg2Col = RGB(47, 79, 79)
            Case "DARKSLATEGREY" : Svg2Col = RGB(47, 79, 79)
            Case "DARKTURQUOISE" : Svg2Col = RGB(0, 206, 209)
            Case "DARKVIOLET" : Svg2Col = RGB(148, 0, 211)
            Case "DEEPPINK" : Svg2Col = RGB(255, 20, 147)
            Case "DEEPSKYBLUE" : Svg2Col = RGB(0, 191, 255)
            Case "DIMGRAY" : Svg2Col = RGB(105, 105, 105)
            Case "DIMGREY" : Svg2Col = RGB(105, 105, 105)
            Case "DODGERBLUE" : Svg2Col = RGB(30, 144, 255)
            Case "FIREBRICK" : Svg2Col = RGB(178, 34, 34)
            Case "FLORALWHITE" : Svg2Col = RGB(255, 250, 240)
            Case "FORESTGREEN" : Svg2Col = RGB(34, 139, 34)
            Case "FUCHSIA" : Svg2Col = RGB(255, 0, 255)
            Case "GAINSBORO" : Svg2Col = RGB(220, 220, 220)
            Case "GHOSTWHITE" : Svg2Col = RGB(248, 248, 255)
            Case "GOLD" : Svg2Col = RGB(255, 215, 0)
            Case "GOLDENROD" : Svg2Col = RGB(218, 165, 32)
            Case "GRAY" : Svg2Col = RGB(128, 128, 128)
            Case "GREY" : Svg2Col = RGB(128, 128, 128)
            Case "GREEN" : Svg2Col = RGB(0, 128, 0)
            Case "GREENYELLOW" : Svg2Col = RGB(173, 255, 47)
            Case "HONEYDEW" : Svg2Col = RGB(240, 255, 240)
            Case "HOTPINK" : Svg2Col = RGB(255, 105, 180)
            Case "INDIANRED" : Svg2Col = RGB(205, 92, 92)
            Case "INDIGO" : Svg2Col = RGB(75, 0, 130)
            Case "IVORY" : Svg2Col = RGB(255, 255, 240)
            Case "KHAKI" : Svg2Col = RGB(240, 230, 140)
            Case "LAVENDER" : Svg2Col = RGB(230, 230, 250)
            Case "LAVENDERBLUSH" : Svg2Col = RGB(255, 240, 245)
            Case "MEDIUMPURPLE" : Svg2Col = RGB(147, 112, 219)
            Case "MEDIUMSEAGREEN" : Svg2Col = RGB(60, 179, 113)
            Case "MEDIUMSLATEBLUE" : Svg2Col = RGB(123, 104, 238)
            Case "MEDIUMSPRINGGREEN" : Svg2Col = RGB(0, 250, 154)
            Case "MEDIUMTURQUOISE" : Svg2Col = RGB(72, 209, 204)
            Case "MEDIUMVIOLETRED" : Svg2Col = RGB(199, 21, 133)
            Case "MIDNIGHTBLUE" : Svg2Col = RGB(25, 25, 112)
            Case "MINTCREAM" : Svg2Col = RGB(245, 255, 250)
            Case "MISTYROSE" : Svg2Col = RGB(255, 228, 225)
            Case "MOCCASIN" : Svg2Col = RGB(255, 228, 181)
            Case "NAVAJOWHITE" : Svg2Col = RGB(255, 222, 173)
            Case "NAVY" : Svg2Col = RGB(0, 0, 128)
            ' Long.MinValue lies outside the 0 to 16777215 range that RGB can produce, so callers
            ' can tell "NONE" apart from every real color, black included.
            Case "NONE" : Svg2Col = Long.MinValue
            Case "OLDLACE" : Svg2Col = RGB(253, 245, 230)
            Case "OLIVE" : Svg2Col = RGB(128, 128, 0)
            Case "OLIVEDRAB" : Svg2Col = RGB(107, 142, 35)
            Case "ORANGE" : Svg2Col = RGB(255, 165, 0)
            Case "ORANGERED" : Svg2Col = RGB(255, 69, 0)
            Case "ORCHID" : Svg2Col = RGB(218, 112, 214)
            Case "PALEGOLDENROD" : Svg2Col = RGB(238, 232, 170)
            Case "PALEGREEN" : Svg2Col = RGB(152, 251, 152)
            Case "PALETURQUOISE" : Svg2Col = RGB(175, 238, 238)
            Case "PALEVIOLETRED" : Svg2Col = RGB(219, 112, 147)
            Case "PAPAYAWHIP" : Svg2Col = RGB(255, 239, 213)
            Case "PEACHPUFF" : Svg2Col = RGB(255, 218, 185)
            Case "PERU" : Svg2Col = RGB(205, 133, 63)
            Case "PINK" : Svg2Col = RGB(255, 192, 203)
            Case "PLUM" : Svg2Col = RGB(221, 160, 221)
            Case "POWDERBLUE" : Svg2Col = RGB(176, 224, 230)
            Case "PURPLE" : Svg2Col = RGB(128, 0, 128)
            Case "RED" : Svg2Col = RGB(255, 0, 0)
            Case "ROSYBROWN" : Svg2Col = RGB(188, 143, 143)
            Case "ROYALBLUE" : Svg2Col = RGB(65, 105, 225)
            Case "SADDLEBROWN" : Svg2Col = RGB(139, 69, 19)
            Case "SALMON" : Svg2Col = RGB(250, 128, 114)
            Case "SANDYBROWN" : Svg2Col = RGB(244, 164, 96)
            Case "SEAGREEN" : Svg2Col = RGB(46, 139, 87)
            Case "SEASHELL" : Svg2Col = RGB(255, 245, 238)
            Case "SIENNA" : Svg2Col = RGB(160, 82, 45)
            Case "SILVER" : Svg2Col = RGB(192, 192, 192)
            Case "SKYBLUE" : Svg2Col = RGB(135, 206, 235)
            Case "SLATEBLUE" : Svg2Col = RGB(106, 90, 205)
            Case "SLATEGRAY" : Svg2Col = RGB(112, 128, 144)
            Case "SLATEGREY" : Svg2Col = RGB(112, 128, 144)
            Case "SNOW" : Svg2Col = RGB(255, 250, 250)
            Case "SPRINGGREEN" : Svg2Col = RGB(0, 255, 127)
            Case "STEELBLUE" : Svg2Col = RGB(70, 130, 180)
            Case "TAN" : Svg2Col = RGB(210, 180, 140)
            Case "TEAL" : Svg2Col = RGB(0, 128, 128)
            Case "LAWNGREEN" : Svg2Col = RGB(124, 252, 0)
            Case "LEMONCHIFFON" : Svg2Col = RGB(255, 250, 205)
            Case "LIGHTBLUE" : Svg2Col = RGB(173, 216, 230)
            Case "LIGHTCORAL" : Svg2Col = RGB(240, 128, 128)
            Case "LIGHTCYAN" : Svg2Col = RGB(224, 255, 255)
            Case "LIGHTGOLDENRODYELLOW" : Svg2Col = RGB(250, 250, 210)
            Case "LIGHTGRAY" : Svg2Col = RGB(211, 211, 211)
            Case "LIGHTGREEN" : Svg2Col = RGB(144, 238, 144)
            Case "LIGHTGREY" : Svg2Col = RGB(211, 211, 211)
            Case "THISTLE" : Svg2Col = RGB(216, 191, 216)
            Case "TOMATO" : Svg2Col = RGB(255, 99, 71)
            Case "TURQUOISE" : Svg2Col = RGB(64, 224, 208)
            Case "VIOLET" : Svg2Col = RGB(238, 130, 238)
            Case "WHEAT" : Svg2Col = RGB(245, 222, 179)
            Case "WHITE" : Svg2Col = RGB(255, 255, 255)
            Case "WHITESMOKE" : Svg2Col = RGB(245, 245, 245)
            Case "YELLOW" : Svg2Col = RGB(255, 255, 0)
            Case "YELLOWGREEN" : Svg2Col = RGB(154, 205, 50)
            ' Only a seven-character string is read as hex, as in "#1E90FF". Any other unmatched
            ' length assigns nothing, so the function returns the Long default of 0, the same
            ' value BLACK yields.
            Case Else
                If StrVal.Length = 7 Then
                    ' The first character is dropped without being checked, leaving six digits,
                    ' two for each channel.
                    Dim StrBuf As String = StrVal.Substring(1, StrVal.Length - 1).ToUpper
                    ' The "&H" prefix makes CType read each pair as hexadecimal. For "#1E90FF" the
                    ' pairs give 30, 144 and 255, which equals DODGERBLUE. A pair that is not
                    ' valid hex makes the conversion throw.
                    Dim iR As Integer = CType("&H" & StrBuf.Substring(0, 2), Integer)
                    Dim iG As Integer = CType("&H" & StrBuf.Substring(2, 2), Integer)
                    Dim iB As Integer = CType("&H" & StrBuf.Substring(4, 2), Integer)
                    Svg2Col = RGB(iR, iG, iB)
                End If
        End Select
    End Function
    ''' <summary>
    ''' Each segment runs from just after the previous closing quote through the next closing quote
    ''' and is then trimmed. For ` x="1" y="2"`, quotes at positions 4 and 6 give `x="1"`, then
    ''' quotes at 10 and 12 give `y="2"`. Text after the last closing quote is discarded, and a
    ''' final unpaired quote opens a segment that is never stored.
    ''' </summary>
    Private Function SvgParse(inVal As String) As String()
        ' BouIdx counts the segments stored so far and doubles as the next free slot in StrOut.
        Dim BouIdx As Short = 0
        ' PrvIdx is the 1-based position where the next segment begins. It starts at 1, so leading
        ' text before the first quote belongs to the first segment.
        Dim PrvIdx As Integer = 1
        ' Eight slots to start, indices 0 to 7. The array grows at the store below when more
        ' quoted values arrive.
        Dim StrOut(7) As String
        ' Zero means no quote is open. This works because Mid positions start at 1, so no real
        ' quote sits at 0.
        Dim BegStrIdx As Integer
        ' Chr(34) is the double-quote character. Quotes alternate strictly between opening and
        ' closing, with no escape handling, so a quote inside a value ends the segment early.
        For CurIdx = 1 To Len(inVal) : If Mid(inVal, CurIdx, 1) = Chr(34) Then
                If BegStrIdx = 0 Then
                    BegStrIdx = CurIdx
                Else
                    Dim EndStrIdx As Integer = CurIdx
                    ' When all slots are used, the array grows to BouIdx*2+2 slots. The first
                    ' growth happens at BouIdx 8, resizing to index 17, which gives 18 slots.
                    ' Preserve keeps the segments already stored.
                    If BouIdx > UBound(StrOut) Then ReDim Preserve StrOut(BouIdx * 2 + 1)
                    BouIdx += 1 : StrOut(BouIdx - 1) = Trim(Mid(inVal, PrvIdx, EndStrIdx - PrvIdx + 1))
                    ' After a closing quote the open marker is cleared, and the next segment
                    ' starts at the character after that quote.
                    BegStrIdx = 0 : EndStrIdx = 0 : PrvIdx = CurIdx + 1
                End If
            End If : Next
        ' Shrinks the array to exactly BouIdx entries. With no complete quote pair, BouIdx is 0
        ' and the bound becomes -1, which gives an empty array rather than Nothing.
        ReDim Preserve StrOut(BouIdx - 1)
        Return StrOut
    End Function

End Module
