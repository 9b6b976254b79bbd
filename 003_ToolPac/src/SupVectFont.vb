' Turns a string into straight-segment polylines drawn with a built-in stroke font, so text can be
' produced as plain geometry. GetFont fills the module-level dictionary once, mapping each
' character to "x,y" points in font units, where "*" ends one stroke. FontPaths lays the glyphs
' out left to right on that grid. It then moves, scales, optionally spreads and finally rotates
' the polylines about the base point. The polylines are created in memory and are not added to any
' drawing database here.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module SupVectFont
    ''' <summary>
    ''' Filled once from the SR21 table before the module's members are used; FontPaths skips any
    ''' character that has no key here.
    ''' </summary>
    Private FntDic As Dictionary(Of String, String) = GetFont("SR21")
    '
    Public Function FontPaths(ByVal DrwStr As String, ByVal BasPnt As Point3d, ByVal OvrHgt As Double, ByVal OvrWid As Double, ByVal RotAng As Double, Optional ByVal AliPos As Integer = 1) As List(Of Polyline)
        '
        Dim fntHgt As Double = 21 ' Total font characters height
        Dim wSpac As Double = fntHgt / 2 ' Word spacing
        Dim cSpac As Double = fntHgt / 4 ' Character spacing
        '
        Dim x, y As Double
        '
        FontPaths = New List(Of Polyline)
        '
        Dim DrwList As List(Of String) = SupExtStrings.CharList(DrwStr, False)
        ' hOff is the pen position in font units where the next glyph starts; mWid is the largest
        ' shifted X reached so far, which serves as the overall text width for alignment.
        Dim hOff As Double = 0
        Dim mWid As Double = 0
        '
        Dim ConList As New List(Of Point2d)
        '
        For Each key As String In DrwList
            '
            If Not key = " " Then
                '
                If Not FntDic.ContainsKey(key) Then Continue For
                '
                Dim w As Double = 0
                '
                Dim CmdStr As String = FntDic(key)
                ' Each token is either an "x,y" point or "*", which closes the stroke gathered so
                ' far; every glyph string ends in "*", otherwise its last points would be joined
                ' onto the next glyph's first stroke.
                Dim strAry() As String = CmdStr.Split(" "c)
                Dim cmdAry As New List(Of String)(strAry)
                '
                For Each Pnt As String In cmdAry
                    '
                    If Not Pnt = "*" Then
                        '
                        Dim valAry() As String = Pnt.Split(","c)
                        x = CDbl(valAry(0))
                        y = CDbl(valAry(1))
                        '
                        Dim CurPnt As New Point2d(x + hOff, y)
                        '
                        mWid = Math.Max(mWid, CurPnt.X)
                        ' w is the glyph's own rightmost X and sets its advance: after "A", whose
                        ' rightmost X is 16, the next glyph starts 16 + 5.25 = 21.25 units further
                        ' right.
                        w = Math.Max(w, x)
                        '
                        ConList.Add(CurPnt)
                        '
                    Else
                        '
                        Dim CurPoly As New Polyline(ConList.Count)
                        '
                        For i As Integer = 0 To ConList.Count - 1
                            CurPoly.AddVertexAt(i, ConList(i), 0, 0, 0)
                        Next
                        '
                        FontPaths.Add(CurPoly)
                        '
                        ConList.Clear()
                        '
                    End If
                    '
                Next
                '
                hOff += w + cSpac
                '
            Else
                '
                hOff += wSpac
                '
            End If
            '
        Next
        '
        'Align text to insertion point
        '
        Dim XOffset As Double = 0
        ' Offsets are in font units and are applied before scaling, so they grow or shrink with
        ' the text. X uses the measured width mWid, Y uses the fixed font height, and an AliPos
        ' outside 1 to 9 leaves both at zero.
        Dim YOffset As Double = 0
        '
        Select Case AliPos
            Case 1 'BottomLeft
                YOffset -= fntHgt
            Case 2 'BottomCenter
                XOffset -= mWid / 2
                YOffset -= fntHgt
            Case 3 'BottomRight 
                XOffset -= mWid
                YOffset -= fntHgt
            Case 4 'MiddleLeft
                YOffset -= fntHgt / 2
            Case 5 'MiddleCenter
                XOffset -= mWid / 2
                YOffset -= fntHgt / 2
            Case 6 'MiddleRight
                XOffset -= mWid
                YOffset -= fntHgt / 2
            Case 7 'TopLeft
                'No relocation needed
            Case 8 'TopCenter
                XOffset -= mWid / 2
            Case 9 'TopRight
                XOffset -= mWid
        End Select
        '
        Dim ScaFac As Double = OvrHgt / fntHgt
        ' Moving first and then scaling about BasPnt puts a font point (x, y) at BasPnt plus
        ' ScaFac times (x + XOffset, y + YOffset). Example: OvrHgt 2.5 gives ScaFac of about
        ' 0.119, so with AliPos 7 the apex of "A" at (8, 21) lands 0.952 right of BasPnt and 2.5
        ' above it.
        Dim BasVect As New Vector3d(BasPnt.X + XOffset, BasPnt.Y + YOffset, BasPnt.Z)
        '
        For Each ent As Polyline In FontPaths
            ent.TransformBy(Matrix3d.Displacement(BasVect))
            ent.TransformBy(Matrix3d.Scaling(ScaFac, New Point3d(BasPnt.X, BasPnt.Y, BasPnt.Z)))
        Next
        '
        If Not OvrWid = 0 Then
            'Manage width of characters
            Dim CharExt As New Extents3d
            '
            For Each ent As Polyline In FontPaths
                ' The extents are gathered after scaling, so they are in drawing units and
                ' comparable with OvrWid.
                CharExt.AddExtents(ent.GeometricExtents)
            Next
            '
            Dim HzScale As Double = 1
            '
            If SupExtExtents3d.Width(CharExt) > 0 Then
                ' HzScale is the requested width over the current width: text 10 units wide with
                ' OvrWid 5 gives 0.5, which draws the strokes toward the left edge.
                HzScale = OvrWid / SupExtExtents3d.Width(CharExt)
            Else
                ' A zero width, as for a lone vertical stroke such as "I", falls back to the
                ' height ratio; for "I" that height equals OvrHgt, so HzScale is 1 and nothing
                ' moves.
                HzScale = OvrHgt / SupExtExtents3d.Height(CharExt)
            End If
            '
            If Not HzScale = 1 Then
                ' Each polyline is only moved along X, by (HzScale - 1) times its horizontal
                ' distance from the overall minimum corner. Stroke shapes keep their size, so a
                ' wider target spreads the strokes apart rather than stretching them. With HzScale
                ' 2, a stroke 3 units right of the corner moves 3 units further right.
                For Each ent As Polyline In FontPaths
                    ' The distance is taken from each polyline's own left edge, so the separate
                    ' strokes of one glyph, such as the two uprights of "H", are moved by
                    ' different amounts.
                    Dim StaDis As Double = ent.GeometricExtents.MinPoint.X - CharExt.MinPoint.X
                    Dim OrigDis As Double = StaDis
                    StaDis *= HzScale
                    Dim MovVect As New Vector3d(StaDis - OrigDis, 0, 0)
                    ent.TransformBy(Matrix3d.Displacement(MovVect))
                Next
            End If
            '
        End If
        '
        If Not RotAng = 0 Then
            'Rotate font and align it to insertion point
            Dim RotVect As New Vector3d(0, 0, 1)
            ' Rotation comes last and turns everything about BasPnt around the Z axis, with RotAng
            ' in radians, so the alignment chosen above holds along the rotated direction.
            For Each ent As Polyline In FontPaths
                ent.TransformBy(Matrix3d.Rotation(RotAng, RotVect, BasPnt))
            Next
        End If
        '
    End Function
    '
    Private Function GetFont(ByVal FntNam As String) As Dictionary(Of String, String)
        '
        GetFont = New Dictionary(Of String, String)
        '
        Select Case FntNam
            ' An unknown font name falls through and returns an empty dictionary. In this table
            ' capitals span y 0 to 21, descenders reach -7 and brackets reach 25, and X is
            ' measured from the pen position of the glyph.
            Case "SR21"
                'Values list = ["Key", "Cmd String"]
                '
                'Space character is not included in the list
                '
                GetFont.Add("""", "0,21 0,14 * 8,21 8,14 *")
                GetFont.Add("°", "1,19 2,20 3,20 4,19 4,18 3,17 2,17 1,18 1,18 1,19 *")
                '
                GetFont.Add("!", "1,21 1,7 * 1,2 0,1 1,0 2,1 1,2 *")
                GetFont.Add("#", "8,25 1,-7 * 14,25 7,-7 * 1,12 15,12 * 0,6 14,6 *")
                ' The two vertical bars are traced inside the single S-shaped stroke by going down
                ' to -4, up to 25 and back to the curve, so the whole glyph becomes one polyline.
                GetFont.Add("$", "0,3 2,1 5,0 5,-4 5,0 5,25 5,0 9,0 9,-4 9,25 9,0 12,1 14,3 14,6 13,8 12,9 " & _
                            "10,10 4,12 2,13 0,15 0,18 2,20 5,21 9,21 12,20 14,18 *")
                GetFont.Add("%", "18,21 0,0 * 5,21 7,19 7,17 6,15 4,14 2,14 0,16 0,18 1,20 3,21 5,21 7,20 10,19 13,19 16,20 18,21 *" & _
                            " 14,7 12,6 11,4 11,2 13,0 15,0 17,1 18,3 18,5 16,7 14,7 *")
                GetFont.Add("&", "20,12 20,13 19,14 18,14 17,13 16,11 14,6 12,3 10,1 8,0 4,0 2,1 1,2 0,4 0,6 1,8 2,9 9,13 10,14 11,16 " & _
                            "11,18 10,20 8,21 6,20 5,18 5,16 6,13 8,10 13,3 15,1 17,0 19,0 20,1 20,2 *")
                GetFont.Add("'", "0,21 0,14 *")
                GetFont.Add("(", "7,25 5,23 3,20 1,16 0,11 0,7 1,2 3,-2 5,-5 7,-7 *")
                GetFont.Add(")", "0,25 2,23 4,20 6,16 7,11 7,7 6,2 4,-2 2,-5 0,-7 *")
                GetFont.Add("*", "5,15 5,3 * 0,12 10,6 * 10,12 0,6 *")
                GetFont.Add("+", "9,18 9,0 * 0,9 18,9 *")
                GetFont.Add(",", "2,1 1,0 0,1 1,2 2,1 2,-1 1,-3 0,-4 *")
                GetFont.Add("-", "0,9 18,9 *")
                '
                GetFont.Add(".", "1,2 0,1 1,0 2,1 1,2 *")
                GetFont.Add("/", "18,25 0,-7 *")
                GetFont.Add("0", "6,21 3,20 1,17 0,12 0,9 1,4 3,1 6,0 8,0 11,1 13,4 14,9 14,12 13,17 11,20 8,21 6,21 *")
                GetFont.Add("1", "0,17 2,18 5,21 5,0 *")
                GetFont.Add("2", "1,16 1,17 2,19 3,20 5,21 9,21 11,20 12,19 13,17 13,15 12,13 10,10 0,0 14,0 *")
                GetFont.Add("3", "2,21 13,21 7,13 10,13 12,12 13,11 14,8 14,6 13,3 11,1 8,0 5,0 2,1 1,2 0,4 *")
                GetFont.Add("4", "10,0 10,21 0,7 15,7 *")
                GetFont.Add("5", "12,21 2,21 1,12 2,13 5,14 8,14 11,13 13,11 14,8 14,6 13,3 11,1 8,0 5,0 2,1 1,2 0,4 *")
                GetFont.Add("6", "12,18 11,20 8,21 6,21 3,20 1,17 0,12 0,7 1,3 3,1 6,0 7,0 10,1 12,3 13,6 13,7 12,10 10,12 7,13 6,13 3,12 1,10 0,7 *")
                GetFont.Add("7", "0,21 14,21 4,0 *")
                GetFont.Add("8", "5,21 2,20 1,18 1,16 2,14 4,13 8,12 11,11 13,9 14,7 14,4 13,2 12,1 9,0 5,0 2,1 1,2 0,4 0,7 1,9 3,11 6,12 " & _
                                "10,13 12,14 13,16 13,18 12,20 9,21 5,21 *")
                GetFont.Add("9", "13,14 12,11 10,9 7,8 6,8 3,9 1,11 0,14 0,15 1,18 3,20 6,21 7,21 10,20 12,18 13,14 13,9 12,4 10,1 7,0 5,0 2,1 1,3 *")
                '
                GetFont.Add(":", "1,14 0,13 1,12 2,13 1,14 * 1,2 0,1 1,0 2,1 1,2 *")
                GetFont.Add(";", "1,14 0,13 1,12 2,13 1,14 * 2,1 1,0 0,1 1,2 2,1 2,-1 1,-3 0,-4 *")
                GetFont.Add("<", "16,18 0,9 16,0 *")
                GetFont.Add("=", "0,12 18,12 * 0,6 18,6 *")
                GetFont.Add(">", "0,18 16,9 0,0 *")
                GetFont.Add("?", "0,16 0,17 1,19 2,20 4,21 8,21 10,20 11,19 12,17 12,15 11,13 10,12 6,10 6,7 * 6,2 5,1 6,0 7,1 6,2 *")
                '
                GetFont.Add("@", "14,8 13,6 11,5 8,5 6,6 5,8 5,11 6,14 7,15 9,16 12,16 14,15 15,13 15,10 14,8 14,6 16,5 18,5 20,7 21,10 " & _
                            "21,12 20,15 19,17 17,19 15,20 12,21 9,21 6,20 4,19 2,17 1,15 0,12 0,9 1,6 2,4 4,2 6,1 9,0 12,0 15,1 17,2 18,3 *")
                '
                GetFont.Add("A", "0,0 8,21 16,0 * 3,7 13,7 *")
                GetFont.Add("Ã", "0,0 8,17 16,0 * 4,8 12,8 * 3,19 5,21, 7,21, 9,19 11,19 13,21 *")
                GetFont.Add("B", "0,0 0,21 9,21 12,20 13,19 14,17 14,15 13,13 12,12 9,11 12,10 13,9 14,7 14,4 13,2 12,1 9,0 0,0 *" & _
                            " 0,11 9,11 *")
                GetFont.Add("C", "15,16 14,18 12,20 10,21 6,21 4,20 2,18 1,16 0,13 0,8 1,5 2,3 4,1 6,0 10,0 12,1 14,3 15,5 *")
                GetFont.Add("D", "0,0 0,21 7,21 10,20 12,18 13,16 14,13 14,8 13,5 12,3 10,1 7,0 0,0 *")
                GetFont.Add("E", "13,0 0,0 0,21 13,21 * 0,11 8,11 *")
                GetFont.Add("F", "0,0 0,21 13,21 * 0,11 8,11 *")
                GetFont.Add("G", "15,16 14,18 12,20 10,21 6,21 4,20 2,18 1,16 0,13 0,8 1,5 2,3 4,1 6,0 10,0 12,1 14,3 15,5 15,9 10,9 *")
                GetFont.Add("H", "0,21 0,0 * 14,21 14,0 * 0,11 14,11 *")
                GetFont.Add("I", "0,21 0,0 *")
                GetFont.Add("J", "10,21 10,5 9,2 8,1 6,0 4,0 2,1 1,2 0,5 0,7 *")
                GetFont.Add("K", "0,0 0,21 * 0,7 14,21 * 5,12 14,0 *")
                GetFont.Add("L", "0,21 0,0 12,0 *")
                GetFont.Add("M", "0,0 0,21 8,0 16,21 16,0 *")
                GetFont.Add("N", "0,0 0,21 14,0 14,21 *")
                GetFont.Add("O", "6,21 4,20 2,18 1,16 0,13 0,8 1,5 2,3 4,1 6,0 10,0 12,1 14,3 15,5 16,8 16,13 15,16 14,18 12,20 10,21 6,21 *")
                GetFont.Add("P", "0,0 0,21 9,21 12,20 13,19 14,17 14,14 13,12 12,11 9,10 0,10 *")
                GetFont.Add("Q", "6,21 4,20 2,18 1,16 0,13 0,8 1,5 2,3 4,1 6,0 10,0 12,1 14,3 15,5 16,8 16,13 15,16 14,18 12,20 10,21 " & _
                                "6,21 * 9,4 15,-2 *")
                GetFont.Add("R", "0,0 0,21 9,21 12,20 13,19 14,17 14,15 13,13 12,12 9,11 0,11 * 7,11 14,0 *")
                GetFont.Add("S", "14,18 12,20 9,21 5,21 2,20 0,18 0,16 1,14 2,13 4,12 10,10 12,9 13,8 14,6 14,3 12,1 9,0 5,0 2,1 0,3 *")
                GetFont.Add("T", "7,21 7,0 * 0,21 14,21 *")
                GetFont.Add("U", "0,21 0,6 1,3 3,1 6,0 8,0 11,1 13,3 14,6 14,21 *")
                GetFont.Add("V", "0,21 8,0 16,21 *")
                GetFont.Add("W", "0,21 5,0 10,21 15,0 20,21 *")
                GetFont.Add("X", "0,21 14,0 * 14,21 0,0 *")
                GetFont.Add("Y", "0,21 8,11 8,0 * 16,21 8,11 *")
                GetFont.Add("Z", "0,21 14,21 0,0 14,0 *")
                '
                GetFont.Add("[", "7,25 0,25 0,-7 7,-7 *")
                GetFont.Add("\", "0,23 18,3 *")
                GetFont.Add("]", "0,25 7,25 7,-7 0,-7 *")
                GetFont.Add("^", "0,10 7,21 14,10 *")
                GetFont.Add("_", "0,-2 21,-2 *")
                GetFont.Add("`", "0,6 0,8 1,11 3,12 5,12 7,11 11,8 13,7 15,7 17,8 18,10 * 0,8 1,10 3,11 5,11 7,10 11,7 13,6 15,6 17,7 " & _
                            "18,10 18,12 *")
                '
                GetFont.Add("a", "12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 12,14 12,0 *")
                GetFont.Add("b", "0,21 0,0 * 0,11 2,13 4,14 7,14 9,13 11,11 12,8 12,6 11,3 9,1 7,0 4,0 2,1 0,3 *")
                GetFont.Add("c", "12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 *")
                GetFont.Add("d", "12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 12,21 12,0 *")
                GetFont.Add("e", "0,8 12,8 12,10 11,12 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 *")
                GetFont.Add("f", "8,21 6,21 4,20 3,17 3,0 * 0,14 7,14 *")
                GetFont.Add("g", "12,14 12,-2 11,-5 10,-6 8,-7 5,-7 3,-6 * 12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 " & _
                            "12,3 *")
                GetFont.Add("h", "0,21 0,0 * 0,10 3,13 5,14 8,14 10,13 11,10 11,0 *")
                ' The dot is a small diamond drawn as its own stroke, returning to its start
                ' point, above a separate stem.
                GetFont.Add("i", "0,21 1,20 2,21 1,22 0,21 * 1,14 1,0 *")
                GetFont.Add("j", "4,21 5,20 6,21 5,22 4,21 * 5,14 5,-3 4,-6 2,-7 0,-7 *")
                GetFont.Add("k", "0,21 0,0 * 10,14 0,4 * 4,8 11,0 *")
                GetFont.Add("l", "0,21 0,0 *")
                ' At X 22 this is the widest lowercase glyph, so the next character starts 22 +
                ' 5.25 units further right.
                GetFont.Add("m", "0,14 0,0 * 0,10 3,13 5,14 8,14 10,13 11,10 11,0 * 11,10 14,13 16,14 19,14 21,13 22,10 22,0 *")
                GetFont.Add("n", "0,14 0,0 * 0,10 3,13 5,14 8,14 10,13 11,10 11,0 *")
                GetFont.Add("o", "5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 13,6 13,8 12,11 10,13 8,14 5,14 *")
                GetFont.Add("p", "0,14 0,-7 * 0,11 2,13 4,14 7,14 9,13 11,11 12,8 12,6 11,3 9,1 7,0 4,0 2,1 0,3 *")
                GetFont.Add("q", "12,14 12,-7 * 12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 *")
                GetFont.Add("r", "0,14 0,0 * 0,8 1,11 3,13 5,14 8,14 *")
                GetFont.Add("s", "11,11 10,13 7,14 4,14 1,13 0,11 1,9 3,8 8,7 10,6 11,4 11,3 10,1 7,0 4,0 1,1 0,3 *")
                GetFont.Add("t", "3,21 3,4 4,1 6,0 8,0 * 0,14 7,14 *")
                GetFont.Add("u", "0,14 0,4 1,1 3,0 6,0 8,1 11,4 * 11,14 11,0 *")
                GetFont.Add("v", "0,14 6,0 * 12,14 6,0 *")
                GetFont.Add("w", "0,14 4,0 * 8,14 4,0 * 8,14 12,0 * 16,14 12,0 *")
                GetFont.Add("x", "0,14 11,0 * 11,14 0,0 *")
                GetFont.Add("y", "1,14 7,0 * 13,14 7,0 5,-4 3,-6 1,-7 0,-7 *")
                GetFont.Add("z", "11,14 0,0 * 0,14 11,14 * 0,0 11,0 *")
                '
                GetFont.Add("{", "3,24 2,22 2,20 3,18 4,17 5,15 5,13 4,11 0,9 4,7 5,5 5,3 4,1 3,0 2,-2 2,-4 3,-6 *")
                GetFont.Add("|", "0,25 0,-7 *")
                GetFont.Add("}", "2,24 3,22 3,20 2,18 1,17 0,15 0,13 1,11 5,9 1,7 0,5 0,3 1,1 2,0 3,-2 3,-4 2,-6 *")
                GetFont.Add("~", "0,6 0,8 1,11 3,12 5,12 7,11 11,8 13,7 15,7 17,8 18,10 * 0,8 1,10 3,11 5,11 7,10 11,7 13,6 15,6 17,7 " & _
                            "18,10 18,12 *")
                GetFont.Add("ø", "0,-2 21,-2 *")
                '
        End Select
        '
    End Function
    '
End Module
