Public Module GenSvgFile
    Public Function SvgRead(FilNam As String, Optional DrwOut As Boolean = True) As List(Of Object)
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps an SVG colour name or a six-digit hex code to a packed value as built by RGB: red +
    ''' green*256 + blue*65536. For coral, RGB(255, 127, 80) gives 255 + 32512 + 5242880 = 5275647.
    ''' Results lie in 0 to 16777215, except for NONE.
    ''' </summary>
    Private Function Svg2Col(StrVal As String) As Long
        Dim X As Integer, Y As Integer, Z As Integer
        Dim StrLoc As String
        ' Names match in any letter case because the input is upper-cased first, so every Case
        ' label must be written in capitals or it can never match. A Nothing input throws here on
        ' ToUpper.
        Select Case StrVal.ToUpper
            ' The names are not in alphabetical order, so search the whole list before adding one;
            ' Select Case takes the first match, so a second Case with the same label would never
            ' be reached.
            Case "ALICEBLUE" : Svg2Col = RGB(240, 248, 255)       ' Alice blue         #F0F8FF  240,248,255
            Case "ANTIQUEWHITE" : Svg2Col = RGB(250, 235, 215)       ' antique white      #FAEBD7  250,235,215
            ' Aqua and cyan, magenta and fuchsia, and each gray/grey spelling share one value;
            ' change both of a pair together.
            Case "AQUA" : Svg2Col = RGB(0, 255, 255)       ' aqua               #00FFFF    0,255,255
            Case "AQUAMARINE" : Svg2Col = RGB(127, 255, 212)       ' aquamarine         #7FFFD4  127,255,212
            Case "AZURE" : Svg2Col = RGB(240, 255, 255)       ' azure              #F0FFFF  240,255,255
            Case "BEIGE" : Svg2Col = RGB(245, 245, 220)       ' beige              #F5F5DC  245,245,220
            Case "BISQUE" : Svg2Col = RGB(255, 228, 196)       ' bisque             #FFE4C4  255,228,196
            Case "BLACK" : Svg2Col = RGB(0, 0, 0)           ' black              #000000    0,  0,  0
            Case "BLANCHEDALMOND" : Svg2Col = RGB(255, 235, 205)    ' blanched almond    #FFEBCD  255,235,205
            Case "BLUE" : Svg2Col = RGB(0, 0, 255)       ' blue               #0000FF    0,  0,255
            Case "BLUEVIOLET" : Svg2Col = RGB(138, 43, 226)       ' blue violet        #8A2BE2  138, 43,226
            Case "BROWN" : Svg2Col = RGB(165, 42, 42)       ' brown              #A52A2A  165, 42, 42
            Case "BURLYWOOD" : Svg2Col = RGB(222, 184, 135)       ' burlywood          #DEB887  222,184,135
            Case "CADETBLUE" : Svg2Col = RGB(95, 158, 160)       ' CadetBlue         #5F9EA0   95,158,160
            Case "CHARTREUSE" : Svg2Col = RGB(127, 255, 0)       ' chartreuse         #7FFF00  127,255,  0
            Case "CHOCOLATE" : Svg2Col = RGB(210, 105, 30)       ' chocolate          #D2691E  210,105, 30
            Case "CORAL" : Svg2Col = RGB(255, 127, 80)       ' coral              #FF7F50  255,127, 80
            Case "LIGHTPINK" : Svg2Col = RGB(255, 182, 193)      ' light pink         #FFB6C1  255,182,193
            Case "LIGHTSALMON" : Svg2Col = RGB(255, 160, 122)      ' light salmon       #FFA07A  255,160,122
            Case "LIGHTSEAGREEN" : Svg2Col = RGB(32, 178, 170)       ' light sea green    #20B2AA   32,178,170
            Case "LIGHTSKYBLUE" : Svg2Col = RGB(135, 206, 250)      ' light sky blue     #87CEFA  135,206,250
            Case "LIGHTSLATEGRAY" : Svg2Col = RGB(119, 136, 153)      ' light slate gray   #778899  119,136,153
            Case "LIGHTSLATEGREY" : Svg2Col = RGB(119, 136, 153)      ' light slate grey   #778899  119,136,153
            Case "LIGHTSTEELBLUE" : Svg2Col = RGB(176, 196, 222)      ' light steel blue   #B0C4DE  176,196,222
            Case "LIGHTYELLOW" : Svg2Col = RGB(255, 255, 224)      ' light yellow       #FFFFE0  255,255,224
            Case "LIME" : Svg2Col = RGB(0, 255, 0)         ' lime               #00FF00    0,255,  0
            Case "LIMEGREEN" : Svg2Col = RGB(50, 205, 50)         ' lime green         #32CD32   50,205, 50
            Case "LINEN" : Svg2Col = RGB(250, 240, 230)      ' linen              #FAF0E6  250,240,230
            Case "MAGENTA" : Svg2Col = RGB(255, 0, 255)       ' magenta            #FF00FF  255,  0,255
            Case "MAROON" : Svg2Col = RGB(128, 0, 0)         ' maroon             #800000  128,  0,  0
            Case "MEDIUMAQUAMARINE" : Svg2Col = RGB(102, 205, 170)    ' medium aquamarine  #66CDAA  102,205,170
            Case "MEDIUMBLUE" : Svg2Col = RGB(0, 0, 205)       ' medium blue        #0000CD    0,  0,205
            Case "MEDIUMORCHID" : Svg2Col = RGB(186, 85, 211)       ' medium orchid      #BA55D3  186, 85,211
            Case "CORNFLOWERBLUE" : Svg2Col = RGB(100, 149, 237)      ' Cornflower Blue    #6495ED  100,149,237
            Case "CORNSILK" : Svg2Col = RGB(255, 248, 220)      ' cornsilk           #FFF8DC  255,248,220
            Case "CRIMSON" : Svg2Col = RGB(220, 20, 60)        ' crimson            #DC143C  220, 20, 60
            Case "CYAN" : Svg2Col = RGB(0, 255, 255)       '  cyan               #00FFFF    0,255,255
            Case "DARKBLUE" : Svg2Col = RGB(0, 0, 139)       ' dark blue          #00008B    0,  0,139
            Case "DARKCYAN" : Svg2Col = RGB(0, 139, 139)       ' dark cyan          #008B8B    0,139,139
            Case "DARKGOLDENROD" : Svg2Col = RGB(184, 134, 11)       ' dark goldenrod     #B8860B  184,134, 11
            Case "DARKGRAY" : Svg2Col = RGB(169, 169, 169)      ' dark gray          #A9A9A9  169,169,169
            Case "DARKGREEN" : Svg2Col = RGB(0, 100, 0)         ' dark green         #006400    0,100,  0
            Case "DARKGREY" : Svg2Col = RGB(169, 169, 169)      ' dark grey          #A9A9A9  169,169,169
            Case "DARKKHAKI" : Svg2Col = RGB(189, 183, 107)      ' dark khaki         #BDB76B  189,183,107
            Case "DARKMAGENTA" : Svg2Col = RGB(139, 0, 139)         ' dark magenta       #8B008B  139,  0,139
            Case "DARKOLIVEGREEN" : Svg2Col = RGB(85, 107, 47)         ' dark olive green   #556B2F   85,107, 47
            Case "DARKORANGE" : Svg2Col = RGB(255, 140, 0)         ' dark orange        #FF8C00  255,140,  0
            Case "DARKORCHID" : Svg2Col = RGB(153, 50, 204)        ' dark orchid        #9932CC  153, 50,204
            Case "DARKRED" : Svg2Col = RGB(139, 0, 0)           ' dark red           #8B0000  139,  0,  0
            Case "DARKSALMON" : Svg2Col = RGB(233, 150, 122)       ' dark salmon        #E9967A  233,150,122
            Case "DARKSEAGREEN" : Svg2Col = RGB(143, 188, 143)       ' dark sea green     #8FBC8F  143,188,143
            Case "DARKSLATEBLUE" : Svg2Col = RGB(72, 61, 139)        ' dark slate blue    #483D8B   72, 61,139
            Case "DARKSLATEGRAY" : Svg2Col = RGB(47, 79, 79)         ' dark slate gray    #2F4F4F   47, 79, 79
            Case "DARKSLATEGREY" : Svg2Col = RGB(47, 79, 79)         ' dark slate grey    #2F4F4F   47, 79, 79
            Case "DARKTURQUOISE" : Svg2Col = RGB(0, 206, 209)       ' dark turquoise     #00CED1    0,206,209
            Case "DARKVIOLET" : Svg2Col = RGB(148, 0, 211)         ' dark violet        #9400D3  148,  0,211
            Case "DEEPPINK" : Svg2Col = RGB(255, 20, 147)       ' deep pink          #FF1493  255, 20,147
            Case "DEEPSKYBLUE" : Svg2Col = RGB(0, 191, 255)        ' deep sky blue      #00BFFF    0,191,255
            Case "DIMGRAY" : Svg2Col = RGB(105, 105, 105)       ' dim gray           #696969  105,105,105
            Case "DIMGREY" : Svg2Col = RGB(105, 105, 105)       ' dim grey           #696969  105,105,105
            Case "DODGERBLUE" : Svg2Col = RGB(30, 144, 255)        ' dodger blue        #1E90FF   30,144,255
            Case "FIREBRICK" : Svg2Col = RGB(178, 34, 34)       ' firebrick          #B22222  178, 34, 34
            Case "FLORALWHITE" : Svg2Col = RGB(255, 250, 240)       ' floral white       #FFFAF0  255,250,240
            Case "FORESTGREEN" : Svg2Col = RGB(34, 139, 34)        ' forest green       #228B22   34,139, 34
            Case "FUCHSIA" : Svg2Col = RGB(255, 0, 255)       ' fuchsia            #FF00FF  255,  0,255
            Case "GAINSBORO" : Svg2Col = RGB(220, 220, 220)      ' gainsboro          #DCDCDC  220,220,220
            Case "GHOSTWHITE" : Svg2Col = RGB(248, 248, 255)       ' ghost white        #F8F8FF  248,248,255
            Case "GOLD" : Svg2Col = RGB(255, 215, 0)         ' gold               #FFD700  255,215,  0
            Case "GOLDENROD" : Svg2Col = RGB(218, 165, 32)        ' goldenrod          #DAA520  218,165, 32
            Case "GRAY" : Svg2Col = RGB(128, 128, 128)      ' gray               #808080  128,128,128
            Case "GREY" : Svg2Col = RGB(128, 128, 128)      ' grey               #808080  128,128,128
            Case "GREEN" : Svg2Col = RGB(0, 128, 0)           ' green              #008000    0,128,  0
            Case "GREENYELLOW" : Svg2Col = RGB(173, 255, 47)       ' green yellow       #ADFF2F  173,255, 47
            Case "HONEYDEW" : Svg2Col = RGB(240, 255, 240)       ' honeydew           #F0FFF0  240,255,240
            Case "HOTPINK" : Svg2Col = RGB(255, 105, 180)       ' hot pink           #FF69B4  255,105,180
            Case "INDIANRED" : Svg2Col = RGB(205, 92, 92)         ' indian red         #CD5C5C  205, 92, 92
            Case "INDIGO" : Svg2Col = RGB(75, 0, 130)         ' indigo             #4B0082   75,  0,130
            Case "IVORY" : Svg2Col = RGB(255, 255, 240)       ' ivory              #FFFFF0  255,255,240
            Case "KHAKI" : Svg2Col = RGB(240, 230, 140)      ' khaki              #F0E68C  240,230,140
            Case "LAVENDER" : Svg2Col = RGB(230, 230, 250)      ' lavender           #E6E6FA  230,230,250
            Case "LAVENDERBLUSH" : Svg2Col = RGB(255, 240, 245)       ' lavender blush     #FFF0F5  255,240,245
            Case "MEDIUMPURPLE" : Svg2Col = RGB(147, 112, 219)       ' medium purple      #9370DB  147,112,219
            Case "MEDIUMSEAGREEN" : Svg2Col = RGB(60, 179, 113)       ' medium sea green   #3CB371   60,179,113
            Case "MEDIUMSLATEBLUE" : Svg2Col = RGB(123, 104, 238)      ' medium slate blue  #7B68EE  123,104,238
            Case "MEDIUMSPRINGGREEN" : Svg2Col = RGB(0, 250, 154)       ' medium spring green #00FA9A    0,250,154
            Case "MEDIUMTURQUOISE" : Svg2Col = RGB(72, 209, 204)       ' medium turquoise   #48D1CC   72,209,204
            Case "MEDIUMVIOLETRED" : Svg2Col = RGB(199, 21, 133)       ' medium violet red  #C71585  199, 21,133
            Case "MIDNIGHTBLUE" : Svg2Col = RGB(25, 25, 112)       ' midnight blue      #191970   25, 25,112
            Case "MINTCREAM" : Svg2Col = RGB(245, 255, 250)       ' mint cream         #F5FFFA  245,255,250
            Case "MISTYROSE" : Svg2Col = RGB(255, 228, 225)       ' misty rose         #FFE4E1  255,228,225
            Case "MOCCASIN" : Svg2Col = RGB(255, 228, 181)      ' moccasin           #FFE4B5  255,228,181
            Case "NAVAJOWHITE" : Svg2Col = RGB(255, 222, 173)       ' navajo white       #FFDEAD  255,222,173
            Case "NAVY" : Svg2Col = RGB(0, 0, 128)           ' navy               #000080    0,  0,128
            ' Long.MinValue lies outside every value RGB can return, so callers can tell a
            ' transparent none apart from every real colour, black included. It does not fit in an
            ' Integer, so the return type must stay Long.
            Case "NONE" : Svg2Col = Long.MinValue
            Case "OLDLACE" : Svg2Col = RGB(253, 245, 230)       ' old lace           #FDF5E6  253,245,230
            Case "OLIVE" : Svg2Col = RGB(128, 128, 0)         ' olive              #808000  128,128,  0
            Case "OLIVEDRAB" : Svg2Col = RGB(107, 142, 35)        ' olive drab         #6B8E23  107,142, 35
            Case "ORANGE" : Svg2Col = RGB(255, 165, 0)         ' orange             #FFA500  255,165,  0
            Case "ORANGERED" : Svg2Col = RGB(255, 69, 0)         ' orange red         #FF4500  255, 69,  0
            Case "ORCHID" : Svg2Col = RGB(218, 112, 214)        ' orchid             #DA70D6  218,112,214
            Case "PALEGOLDENROD" : Svg2Col = RGB(238, 232, 170)       ' pale goldenrod     #EEE8AA  238,232,170
            Case "PALEGREEN" : Svg2Col = RGB(152, 251, 152)       ' pale green         #98FB98  152,251,152
            Case "PALETURQUOISE" : Svg2Col = RGB(175, 238, 238)       ' pale turquoise     #AFEEEE  175,238,238
            Case "PALEVIOLETRED" : Svg2Col = RGB(219, 112, 147)       ' pale violet red    #DB7093  219,112,147
            Case "PAPAYAWHIP" : Svg2Col = RGB(255, 239, 213)       ' papaya whip        #FFEFD5  255,239,213
            Case "PEACHPUFF" : Svg2Col = RGB(255, 218, 185)       ' peach puff         #FFDAB9  255,218,185
            Case "PERU" : Svg2Col = RGB(205, 133, 63)         ' peru               #CD853F  205,133, 63
            Case "PINK" : Svg2Col = RGB(255, 192, 203)       ' pink               #FFC0CB  255,192,203
            Case "PLUM" : Svg2Col = RGB(221, 160, 221)      ' plum               #DDA0DD  221,160,221
            Case "POWDERBLUE" : Svg2Col = RGB(176, 224, 230)       ' powder blue        #B0E0E6  176,224,230
            Case "PURPLE" : Svg2Col = RGB(128, 0, 128)         ' purple             #800080  128,  0,128
            Case "RED" : Svg2Col = RGB(255, 0, 0)           ' red                #FF0000  255,  0,  0
            Case "ROSYBROWN" : Svg2Col = RGB(188, 143, 143)       ' rosy brown         #BC8F8F  188,143,143
            Case "ROYALBLUE" : Svg2Col = RGB(65, 105, 225)        ' royal blue         #4169E1   65,105,225
            Case "SADDLEBROWN" : Svg2Col = RGB(139, 69, 19)         ' saddle brown       #8B4513  139, 69, 19
            Case "SALMON" : Svg2Col = RGB(250, 128, 114)       ' salmon             #FA8072  250,128,114
            Case "SANDYBROWN" : Svg2Col = RGB(244, 164, 96)        ' sandy brown        #F4A460  244,164, 96
            Case "SEAGREEN" : Svg2Col = RGB(46, 139, 87)         ' sea green          #2E8B57   46,139, 87
            Case "SEASHELL" : Svg2Col = RGB(255, 245, 238)      ' sea shell          #FFF5EE  255,245,238
            Case "SIENNA" : Svg2Col = RGB(160, 82, 45)         ' sienna             #A0522D  160, 82, 45
            Case "SILVER" : Svg2Col = RGB(192, 192, 192)      ' silver             #C0C0C0  192,192,192
            Case "SKYBLUE" : Svg2Col = RGB(135, 206, 235)      ' sky blue           #87CEEB  135,206,235
            Case "SLATEBLUE" : Svg2Col = RGB(106, 90, 205)        ' slate blue         #6A5ACD  106, 90,205
            Case "SLATEGRAY" : Svg2Col = RGB(112, 128, 144)       ' slate gray         #708090  112,128,144
            Case "SLATEGREY" : Svg2Col = RGB(112, 128, 144)       ' slate grey         #708090  112,128,144
            Case "SNOW" : Svg2Col = RGB(255, 250, 250)       ' snow               #FFFAFA  255,250,250
            Case "SPRINGGREEN" : Svg2Col = RGB(0, 255, 127)        ' spring green       #00FF7F    0,255,127
            Case "STEELBLUE" : Svg2Col = RGB(70, 130, 180)        ' steel blue         #4682B4   70,130,180
            Case "TAN" : Svg2Col = RGB(210, 180, 140)       ' tan                #D2B48C  210,180,140
            Case "TEAL" : Svg2Col = RGB(0, 128, 128)         ' teal               #008080    0,128,128
            Case "LAWNGREEN" : Svg2Col = RGB(124, 252, 0)         ' lawngreen          #7CFC00  124,252,0
            Case "LEMONCHIFFON" : Svg2Col = RGB(255, 250, 205)       ' LemonChiffon       #FFFACD 255, 250, 205
            Case "LIGHTBLUE" : Svg2Col = RGB(173, 216, 230)       ' LightBlue          #ADD8E6 173, 216, 230
            Case "LIGHTCORAL" : Svg2Col = RGB(240, 128, 128)       ' LightCoral         #F08080 240, 128, 128
            Case "LIGHTCYAN" : Svg2Col = RGB(224, 255, 255)       ' LightCyan          #E0FFFF 224, 255, 255
            Case "LIGHTGOLDENRODYELLOW" : Svg2Col = RGB(250, 250, 210)       ' LightGoldenrodYellow #FAFAD2 250, 250, 210
            Case "LIGHTGRAY" : Svg2Col = RGB(211, 211, 211)       ' LightGray          #D3D3D3 211, 211, 211
            Case "LIGHTGREEN" : Svg2Col = RGB(144, 238, 144)       ' LightGreen         #90EE90 144, 238, 144
            Case "LIGHTGREY" : Svg2Col = RGB(211, 211, 211)       ' LightGrey          #D3D3D3 211, 211,211
            Case "THISTLE" : Svg2Col = RGB(216, 191, 216)       ' Thistle            #D8BFD8 216,191,216
            Case "TOMATO" : Svg2Col = RGB(255, 99, 71)         ' Tomato             #FF6347 255, 99, 71
            Case "TURQUOISE" : Svg2Col = RGB(64, 224, 208)       ' Turquoise          #40E0D0  64,224,208
            Case "VIOLET" : Svg2Col = RGB(238, 130, 238)       ' Violet             #EE82EE 238,130,238
            Case "WHEAT" : Svg2Col = RGB(245, 222, 179)       ' Wheat              #F5DEB3 245,222,179
            Case "WHITE" : Svg2Col = RGB(255, 255, 255)       ' White              #FFFFFF 255,255,255
            Case "WHITESMOKE" : Svg2Col = RGB(245, 245, 245)       ' WhiteSmoke        #F5F5F5 245,245,245 
            Case "YELLOW" : Svg2Col = RGB(255, 255, 0)           ' Yellow             #FFFF00 255,255,0
            Case "YELLOWGREEN" : Svg2Col = RGB(154, 205, 50)       ' YellowGreen        #9ACD32 154,205, 50
            ' Anything that is not a listed name is read as a hex code. Only 7-character input is
            ' decoded; any other length, including the three-digit short form, leaves the result
            ' at its default of 0, the same value as black.
            Case Else
                If StrVal.Length = 7 Then
                    ' The first character is dropped without being checked and is taken to be the
                    ' '#'; the remaining six characters are read as RRGGBB.
                    StrLoc = StrVal.Substring(1, StrVal.Length - 1).ToUpper
                    ' The &H prefix makes CInt read each pair as hex, giving a 0 to 255 channel;
                    ' "#FF7F50" gives X = 255, Y = 127, Z = 80, the same value as CORAL. A
                    ' character that is not a hex digit makes CInt throw.
                    X = CInt("&H" & StrLoc.Substring(0, 2))
                    Y = CInt("&H" & StrLoc.Substring(2, 2))
                    Z = CInt("&H" & StrLoc.Substring(4, 2))
                    Svg2Col = RGB(X, Y, Z)
                End If
        End Select
    End Function
    ''' <summary>
    ''' Splits tag text into pieces that each end at a closing double quote. A piece runs from just
    ''' after the previous closing quote, or from the start, through its own closing quote, and is
    ''' then trimmed, so x="10" y="20" gives x="10" and y="20". Text after the last closing quote is
    ''' dropped, and so is an opening quote with no partner.
    ''' </summary>
    Private Function SvgParse(inVal As String) As String()
        Dim RecPnt As Short = 0, StrPos As Integer = 1, EndStr As Integer, StrStrt As Integer
        ' Starts with room for eight pieces, indexes 0 to 7, and grows when more quoted values
        ' are found.
        Dim StrVal(7) As String
        Dim Ctr As Integer, StrLoc As String
        ' Mid and Len are 1-based, so Ctr runs over character positions 1 to Len. A Nothing input
        ' has length 0, skips the loop and yields an empty array.
        For Ctr = 1 To Len(inVal)
            StrLoc = Mid(inVal, Ctr, 1)
            If StrLoc = Chr(34) Then
                ' StrStrt only records that an opening quote has been seen. Quotes simply
                ' alternate between open and close with no escaping, so a quote inside a value
                ' ends that value.
                If StrStrt = 0 Then
                    StrStrt = Ctr
                Else
                    EndStr = Ctr
                    RecPnt += 1
                    If RecPnt > StrVal.Length Then ReDim Preserve StrVal(StrVal.Length * 2 - 1)
                    ' The length EndStr - StrPos + 1 keeps the closing quote in the piece; Trim
                    ' removes the spaces that separate one attribute from the next.
                    StrVal(RecPnt - 1) = Trim(Mid(inVal, StrPos, EndStr - StrPos + 1))
                    StrStrt = 0
                    EndStr = 0
                    ' The next piece starts right after this closing quote, so the space before
                    ' the next attribute name belongs to it until trimmed.
                    StrPos = Ctr + 1
                End If
            End If
        Next
        ' Shrinks the array to the pieces found. With no complete quoted pair RecPnt is 0, and the
        ' upper bound of -1 gives an empty array.
        ReDim Preserve StrVal(0 To RecPnt - 1)
        Return StrVal
    End Function
End Module
