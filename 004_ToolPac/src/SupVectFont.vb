' Turns a string into AutoCAD polylines by tracing a built-in stroke font whose glyphs are drawn
' on a 21-unit cap height. FontPaths walks the characters and looks each one up in the shared
' glyph table that GetFont fills once. It emits one polyline per stroke while moving a horizontal
' pen offset to the right. The text is then shifted so the chosen alignment point lands on the
' base point, scaled about that point to the requested height, optionally spread along X toward a
' requested width, and finally rotated about the base point. The returned polylines are newly
' created and are not appended to any database here.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module SupVectFont

   ''' <summary>
   ''' Built once, when the module is first used, and shared by every call; only the "SR21" table is
   ''' loaded, so characters outside it cannot be drawn.
   ''' </summary>
   Private FntDic As Dictionary(Of String, String) = GetFont("SR21")

   ''' <summary>
   ''' OvrHgt is the drawn cap height. An OvrWid of 0 skips width fitting. RotAng goes straight to
   ''' Matrix3d.Rotation, so it is in radians. AliPos chooses which point of the text box ends up on
   ''' BasPnt. Spaces and characters missing from the table produce no polylines.
   ''' </summary>
   Public Function FontPaths(DrwStr As String, BasPnt As Point3d, OvrHgt As Double, OvrWid As Double, RotAng As Double, Optional AliPos As Integer = AlignementEnum.StartTop) As List(Of Polyline)

      ' Every glyph coordinate uses these units: y 0 is the baseline and 21 is the cap height, and
      ' some glyphs reach from -7 up to 25; the spacing constants derive from this height.
      Dim FntHgt As Double = 21
      ' A space moves the pen by 10.5 units and draws nothing, so trailing spaces move no vertex
      ' and do not raise MaxHor.
      Dim HalfSpa As Double = FntHgt * 0.5
      ' Gap of 5.25 units added after each drawn glyph.
      Dim QuarSpa As Double = FntHgt * 0.25

      Dim PolLst As New List(Of Polyline)
      Dim ChrLst As List(Of String) = DrwStr.CharList(False)

      ' OffHor is where the next glyph's x 0 lands. MaxHor is the rightmost vertex x of the whole
      ' text and drives horizontal alignment. VerLst gathers the current stroke and is emptied
      ' only at a "*" token.
      Dim OffHor As Double = 0
      Dim MaxHor As Double = 0
      Dim VerLst As New List(Of Point2d)

      For Each CurChr As String In ChrLst
         Select Case CurChr
            Case " "
               OffHor += HalfSpa

            Case Else
               ' A character with no table entry is skipped without moving the pen, so it leaves
               ' no gap.
               If FntDic.ContainsKey(CurChr) Then
                  Dim CurWid As Double = 0
                  ' Tokens are "x,y" vertices separated by single spaces, and "*" ends the current
                  ' stroke; each definition in the table ends with "*", so no vertices carry over
                  ' into the next glyph.
                  Dim ChrLst2 As New List(Of String)(FntDic(CurChr).Split(" "c))
                  For Each CurStr As String In ChrLst2
                     Select Case CurStr
                        Case "*"
                           ' One polyline per stroke; zero bulge and zero widths give straight
                           ' segments, and outlines such as "O" look closed only because their
                           ' first vertex is repeated at the end.
                           Dim PolLin As New Polyline(VerLst.Count)
                           For J As Integer = 0 To VerLst.Count - 1
                              PolLin.AddVertexAt(J, VerLst(J), 0, 0, 0)
                           Next
                           PolLst.Add(PolLin)
                           VerLst.Clear()

                        Case Else
                           ' Only the first two elements are read, so a trailing comma as in
                           ' "5,21," adds an empty third element that is ignored.
                           Dim VerCrd As New List(Of String)(CurStr.Split(","c))
                           Dim CrdHor As Double = VerCrd(0)
                           Dim CrdVer As Double = VerCrd(1)
                           Dim VerPnt As New Point2d(CrdHor + OffHor, CrdVer)
                           MaxHor = Math.Max(MaxHor, VerPnt.X)
                           ' CurWid is the glyph's largest raw x and never below 0, so the pen
                           ' moves by that width plus 5.25. For "AB", "A" reaches x 16, so "B"
                           ' starts at 21.25, and its x 14 makes MaxHor 35.25.
                           CurWid = Math.Max(CurWid, CrdHor)
                           VerLst.Add(VerPnt)

                     End Select
                  Next
                  OffHor += CurWid + QuarSpa
               End If
         End Select
      Next

      ' Offsets in font units that bring the chosen alignment point to the font origin. The box
      ' runs from x 0 to MaxHor and from y 0 to 21, ignoring descenders. Start, Center and End
      ' subtract 0, half or all of MaxHor; Top, Center and Base subtract 21, 10.5 or 0.
      Dim DisHor As Double = 0
      Dim DisVer As Double = 0

      ' An AliPos outside the listed cases leaves both offsets at 0, which gives the same result
      ' as StartBase.
      Select Case AliPos
         Case AlignementEnum.StartTop
            DisVer -= FntHgt

         Case AlignementEnum.CenterTop
            DisHor -= MaxHor * 0.5
            DisVer -= FntHgt

         Case AlignementEnum.EndTop
            DisHor -= MaxHor
            DisVer -= FntHgt

         Case AlignementEnum.StartCenter
            DisVer -= FntHgt * 0.5

         Case AlignementEnum.CenterCenter
            DisHor -= MaxHor * 0.5
            DisVer -= FntHgt * 0.5

         Case AlignementEnum.EndCenter
            DisHor -= MaxHor
            DisVer -= FntHgt * 0.5

         Case AlignementEnum.StartBase

         Case AlignementEnum.CenterBase
            DisHor -= MaxHor * 0.5

         Case AlignementEnum.EndBase
            DisHor -= MaxHor

      End Select

      ' Ratio from font units to drawing units; an OvrHgt of 42 gives 2.
      Dim BefScl As Double = OvrHgt / FntHgt
      ' Carries the font origin to BasPnt plus the alignment offset, keeping BasPnt's Z.
      Dim DisAli As New Vector3d(BasPnt.X + DisHor, BasPnt.Y + DisVer, BasPnt.Z)

      For Each CurFnt As Polyline In PolLst
         CurFnt.TransformBy(Matrix3d.Displacement(DisAli))
         ' Scaling about BasPnt after the shift also scales the alignment offsets, so the
         ' alignment point stays on BasPnt. With StartTop, BasPnt (100,50) and OvrHgt 42, the apex
         ' (8,21) of "A" moves to (108,50) and then to (116,50).
         CurFnt.TransformBy(Matrix3d.Scaling(BefScl, New Point3d(BasPnt.X, BasPnt.Y, BasPnt.Z)))
      Next

      ' Width fitting leaves every glyph at its own size. Each polyline is only shifted along X,
      ' in proportion to its horizontal distance from the left edge of the whole text. With ScbWid
      ' 1.5, a polyline whose corner lies 4 units right of the text's corner moves 2 units right.
      If OvrWid <> 0 Then
         Dim ExtStr As New Extents3d
         For Each CurFnt As Polyline In PolLst
            ExtStr.AddExtents(CurFnt.GeometricExtents)
         Next
         Dim ScbWid As Double = 1
         ' The ratio compares the requested width with the drawn width after height scaling; an
         ' OvrWid of 100 over a drawn width of 50 gives 2.
         If ExtStr.Width > 0 Then
            ScbWid = OvrWid / ExtStr.Width
         Else
            ' With zero total width, every polyline's left edge equals ExtStr.MinPoint.X, so
            ' OldLng is 0 for each one and no shift follows, whatever ratio this branch gives.
            ScbWid = OvrHgt / ExtStr.Height
         End If
         If ScbWid <> 1 Then
            For Each CurFnt As Polyline In PolLst
               ' The shift is taken per stroke, not per glyph, so the strokes of one glyph can
               ' move apart. In "H" at scale 1 with ScbWid 1.5, the right stem (left edge 14)
               ' moves 7 while the left stem and the crossbar stay put.
               Dim OldLng As Double = CurFnt.GeometricExtents.MinPoint.X - ExtStr.MinPoint.X
               Dim NewLng As Double = OldLng * ScbWid
               Dim DisHor2 As New Vector3d(NewLng - OldLng, 0, 0)
               CurFnt.TransformBy(Matrix3d.Displacement(DisHor2))
            Next
         End If
      End If

      ' Rotation is applied last and turns about the Z axis through BasPnt, so the aligned, scaled
      ' and fitted block turns as one around the alignment point.
      If RotAng <> 0 Then
         Dim VecZaxZ As New Vector3d(0, 0, 1)
         For Each CurFnt As Polyline In PolLst
            CurFnt.TransformBy(Matrix3d.Rotation(RotAng, VecZaxZ, BasPnt))
         Next
      End If
      Return PolLst
   End Function

   ''' <summary>
   ''' Builds a new dictionary on each call. "SR21" fills it with one stroke string per character,
   ''' and any other name returns it empty. Dictionary.Add throws on a repeated key, so each
   ''' character can appear only once.
   ''' </summary>
   Private Function GetFont(FntNam As String) As Dictionary(Of String, String)
      Dim FntDic As New Dictionary(Of String, String)
      Select Case FntNam
         Case "SR21"
            ' Coordinates share FontPaths' grid: x starts at 0 on the glyph's left, and y is 0 at
            ' the baseline and 21 at cap height.
            FntDic.Add("""", "0,21 0,14 * 8,21 8,14 *")
            FntDic.Add("°", "1,19 2,20 3,20 4,19 4,18 3,17 2,17 1,18 1,18 1,19 *")
            FntDic.Add("!", "1,21 1,7 * 1,2 0,1 1,0 2,1 1,2 *")
            FntDic.Add("#", "8,25 1,-7 * 14,25 7,-7 * 1,12 15,12 * 0,6 14,6 *")
            FntDic.Add("$", "0,3 2,1 5,0 5,-4 5,0 5,25 5,0 9,0 9,-4 9,25 9,0 12,1 14,3 14,6 13,8 12,9 10,10 4,12 2,13 0,15 0,18 2,20 5,21 9,21 12,20 14,18 *")
            FntDic.Add("%", "18,21 0,0 * 5,21 7,19 7,17 6,15 4,14 2,14 0,16 0,18 1,20 3,21 5,21 7,20 10,19 13,19 16,20 18,21 * 14,7 12,6 11,4 11,2 13,0 15,0 17,1 18,3 18,5 16,7 14,7 *")
            FntDic.Add("&", "20,12 20,13 19,14 18,14 17,13 16,11 14,6 12,3 10,1 8,0 4,0 2,1 1,2 0,4 0,6 1,8 2,9 9,13 10,14 11,16 11,18 10,20 8,21 6,20 5,18 5,16 6,13 8,10 13,3 15,1 17,0 19,0 20,1 20,2 *")
            FntDic.Add("'", "0,21 0,14 *")
            FntDic.Add("(", "7,25 5,23 3,20 1,16 0,11 0,7 1,2 3,-2 5,-5 7,-7 *")
            FntDic.Add(")", "0,25 2,23 4,20 6,16 7,11 7,7 6,2 4,-2 2,-5 0,-7 *")
            FntDic.Add("*", "5,15 5,3 * 0,12 10,6 * 10,12 0,6 *")
            FntDic.Add("+", "9,18 9,0 * 0,9 18,9 *")
            FntDic.Add(",", "2,1 1,0 0,1 1,2 2,1 2,-1 1,-3 0,-4 *")
            FntDic.Add("-", "0,9 18,9 *")
            FntDic.Add(".", "1,2 0,1 1,0 2,1 1,2 *")
            FntDic.Add("/", "18,25 0,-7 *")
            FntDic.Add("0", "6,21 3,20 1,17 0,12 0,9 1,4 3,1 6,0 8,0 11,1 13,4 14,9 14,12 13,17 11,20 8,21 6,21 *")
            FntDic.Add("1", "0,17 2,18 5,21 5,0 *")
            FntDic.Add("2", "1,16 1,17 2,19 3,20 5,21 9,21 11,20 12,19 13,17 13,15 12,13 10,10 0,0 14,0 *")
            FntDic.Add("3", "2,21 13,21 7,13 10,13 12,12 13,11 14,8 14,6 13,3 11,1 8,0 5,0 2,1 1,2 0,4 *")
            FntDic.Add("4", "10,0 10,21 0,7 15,7 *")
            FntDic.Add("5", "12,21 2,21 1,12 2,13 5,14 8,14 11,13 13,11 14,8 14,6 13,3 11,1 8,0 5,0 2,1 1,2 0,4 *")
            FntDic.Add("6", "12,18 11,20 8,21 6,21 3,20 1,17 0,12 0,7 1,3 3,1 6,0 7,0 10,1 12,3 13,6 13,7 12,10 10,12 7,13 6,13 3,12 1,10 0,7 *")
            FntDic.Add("7", "0,21 14,21 4,0 *")
            FntDic.Add("8", "5,21 2,20 1,18 1,16 2,14 4,13 8,12 11,11 13,9 14,7 14,4 13,2 12,1 9,0 5,0 2,1 1,2 0,4 0,7 1,9 3,11 6,12 10,13 12,14 13,16 13,18 12,20 9,21 5,21 *")
            FntDic.Add("9", "13,14 12,11 10,9 7,8 6,8 3,9 1,11 0,14 0,15 1,18 3,20 6,21 7,21 10,20 12,18 13,14 13,9 12,4 10,1 7,0 5,0 2,1 1,3 *")
            FntDic.Add(":", "1,14 0,13 1,12 2,13 1,14 * 1,2 0,1 1,0 2,1 1,2 *")
            FntDic.Add(";", "1,14 0,13 1,12 2,13 1,14 * 2,1 1,0 0,1 1,2 2,1 2,-1 1,-3 0,-4 *")
            FntDic.Add("<", "16,18 0,9 16,0 *")
            FntDic.Add("=", "0,12 18,12 * 0,6 18,6 *")
            FntDic.Add(">", "0,18 16,9 0,0 *")
            FntDic.Add("?", "0,16 0,17 1,19 2,20 4,21 8,21 10,20 11,19 12,17 12,15 11,13 10,12 6,10 6,7 * 6,2 5,1 6,0 7,1 6,2 *")
            FntDic.Add("@", "14,8 13,6 11,5 8,5 6,6 5,8 5,11 6,14 7,15 9,16 12,16 14,15 15,13 15,10 14,8 14,6 16,5 18,5 20,7 21,10 21,12 20,15 19,17 17,19 15,20 12,21 9,21 6,20 4,19 2,17 1,15 0,12 0,9 1,6 2,4 4,2 6,1 9,0 12,0 15,1 17,2 18,3 *")
            FntDic.Add("A", "0,0 8,21 16,0 * 3,7 13,7 *")
            ' The extra commas in "5,21," and "7,21," still parse, because FontPaths reads only
            ' the first two comma-separated parts.
            FntDic.Add("Ã", "0,0 8,17 16,0 * 4,8 12,8 * 3,19 5,21, 7,21, 9,19 11,19 13,21 *")
            FntDic.Add("B", "0,0 0,21 9,21 12,20 13,19 14,17 14,15 13,13 12,12 9,11 12,10 13,9 14,7 14,4 13,2 12,1 9,0 0,0 * 0,11 9,11 *")
            FntDic.Add("C", "15,16 14,18 12,20 10,21 6,21 4,20 2,18 1,16 0,13 0,8 1,5 2,3 4,1 6,0 10,0 12,1 14,3 15,5 *")
            FntDic.Add("D", "0,0 0,21 7,21 10,20 12,18 13,16 14,13 14,8 13,5 12,3 10,1 7,0 0,0 *")
            FntDic.Add("E", "13,0 0,0 0,21 13,21 * 0,11 8,11 *")
            FntDic.Add("F", "0,0 0,21 13,21 * 0,11 8,11 *")
            FntDic.Add("G", "15,16 14,18 12,20 10,21 6,21 4,20 2,18 1,16 0,13 0,8 1,5 2,3 4,1 6,0 10,0 12,1 14,3 15,5 15,9 10,9 *")
            FntDic.Add("H", "0,21 0,0 * 14,21 14,0 * 0,11 14,11 *")
            FntDic.Add("I", "0,21 0,0 *")
            FntDic.Add("J", "10,21 10,5 9,2 8,1 6,0 4,0 2,1 1,2 0,5 0,7 *")
            FntDic.Add("K", "0,0 0,21 * 0,7 14,21 * 5,12 14,0 *")
            FntDic.Add("L", "0,21 0,0 12,0 *")
            FntDic.Add("M", "0,0 0,21 8,0 16,21 16,0 *")
            FntDic.Add("N", "0,0 0,21 14,0 14,21 *")
            FntDic.Add("O", "6,21 4,20 2,18 1,16 0,13 0,8 1,5 2,3 4,1 6,0 10,0 12,1 14,3 15,5 16,8 16,13 15,16 14,18 12,20 10,21 6,21 *")
            FntDic.Add("P", "0,0 0,21 9,21 12,20 13,19 14,17 14,14 13,12 12,11 9,10 0,10 *")
            FntDic.Add("Q", "6,21 4,20 2,18 1,16 0,13 0,8 1,5 2,3 4,1 6,0 10,0 12,1 14,3 15,5 16,8 16,13 15,16 14,18 12,20 10,21 6,21 * 9,4 15,-2 *")
            FntDic.Add("R", "0,0 0,21 9,21 12,20 13,19 14,17 14,15 13,13 12,12 9,11 0,11 * 7,11 14,0 *")
            FntDic.Add("S", "14,18 12,20 9,21 5,21 2,20 0,18 0,16 1,14 2,13 4,12 10,10 12,9 13,8 14,6 14,3 12,1 9,0 5,0 2,1 0,3 *")
            FntDic.Add("T", "7,21 7,0 * 0,21 14,21 *")
            FntDic.Add("U", "0,21 0,6 1,3 3,1 6,0 8,0 11,1 13,3 14,6 14,21 *")
            FntDic.Add("V", "0,21 8,0 16,21 *")
            FntDic.Add("W", "0,21 5,0 10,21 15,0 20,21 *")
            FntDic.Add("X", "0,21 14,0 * 14,21 0,0 *")
            FntDic.Add("Y", "0,21 8,11 8,0 * 16,21 8,11 *")
            FntDic.Add("Z", "0,21 14,21 0,0 14,0 *")
            FntDic.Add("[", "7,25 0,25 0,-7 7,-7 *")
            FntDic.Add("\", "0,23 18,3 *")
            FntDic.Add("]", "0,25 7,25 7,-7 0,-7 *")
            FntDic.Add("^", "0,10 7,21 14,10 *")
            FntDic.Add("_", "0,-2 21,-2 *")
            FntDic.Add("`", "0,6 0,8 1,11 3,12 5,12 7,11 11,8 13,7 15,7 17,8 18,10 * 0,8 1,10 3,11 5,11 7,10 11,7 13,6 15,6 17,7 18,10 18,12 *")
            FntDic.Add("a", "12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 12,14 12,0 *")
            FntDic.Add("b", "0,21 0,0 * 0,11 2,13 4,14 7,14 9,13 11,11 12,8 12,6 11,3 9,1 7,0 4,0 2,1 0,3 *")
            FntDic.Add("c", "12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 *")
            FntDic.Add("d", "12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 12,21 12,0 *")
            FntDic.Add("e", "0,8 12,8 12,10 11,12 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 *")
            FntDic.Add("f", "8,21 6,21 4,20 3,17 3,0 * 0,14 7,14 *")
            FntDic.Add("g", "12,14 12,-2 11,-5 10,-6 8,-7 5,-7 3,-6 * 12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 *")
            FntDic.Add("h", "0,21 0,0 * 0,10 3,13 5,14 8,14 10,13 11,10 11,0 *")
            ' The dot of "i" is its own small closed stroke, rising to y 22, and it is drawn
            ' before the stem; "j" below follows the same pattern.
            FntDic.Add("i", "0,21 1,20 2,21 1,22 0,21 * 1,14 1,0 *")
            FntDic.Add("j", "4,21 5,20 6,21 5,22 4,21 * 5,14 5,-3 4,-6 2,-7 0,-7 *")
            FntDic.Add("k", "0,21 0,0 * 10,14 0,4 * 4,8 11,0 *")
            FntDic.Add("l", "0,21 0,0 *")
            ' "m" is the widest lowercase glyph at 22 units, so the next character starts 27.25
            ' units after it.
            FntDic.Add("m", "0,14 0,0 * 0,10 3,13 5,14 8,14 10,13 11,10 11,0 * 11,10 14,13 16,14 19,14 21,13 22,10 22,0 *")
            FntDic.Add("n", "0,14 0,0 * 0,10 3,13 5,14 8,14 10,13 11,10 11,0 *")
            FntDic.Add("o", "5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 13,6 13,8 12,11 10,13 8,14 5,14 *")
            FntDic.Add("p", "0,14 0,-7 * 0,11 2,13 4,14 7,14 9,13 11,11 12,8 12,6 11,3 9,1 7,0 4,0 2,1 0,3 *")
            FntDic.Add("q", "12,14 12,-7 * 12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 *")
            FntDic.Add("r", "0,14 0,0 * 0,8 1,11 3,13 5,14 8,14 *")
            FntDic.Add("s", "11,11 10,13 7,14 4,14 1,13 0,11 1,9 3,8 8,7 10,6 11,4 11,3 10,1 7,0 4,0 1,1 0,3 *")
            FntDic.Add("t", "3,21 3,4 4,1 6,0 8,0 * 0,14 7,14 *")
            FntDic.Add("u", "0,14 0,4 1,1 3,0 6,0 8,1 11,4 * 11,14 11,0 *")
            FntDic.Add("v", "0,14 6,0 * 12,14 6,0 *")
            FntDic.Add("w", "0,14 4,0 * 8,14 4,0 * 8,14 12,0 * 16,14 12,0 *")
            FntDic.Add("x", "0,14 11,0 * 11,14 0,0 *")
            FntDic.Add("y", "1,14 7,0 * 13,14 7,0 5,-4 3,-6 1,-7 0,-7 *")
            FntDic.Add("z", "11,14 0,0 * 0,14 11,14 * 0,0 11,0 *")
            FntDic.Add("{", "3,24 2,22 2,20 3,18 4,17 5,15 5,13 4,11 0,9 4,7 5,5 5,3 4,1 3,0 2,-2 2,-4 3,-6 *")
            FntDic.Add("|", "0,25 0,-7 *")
            FntDic.Add("}", "2,24 3,22 3,20 2,18 1,17 0,15 0,13 1,11 5,9 1,7 0,5 0,3 1,1 2,0 3,-2 3,-4 2,-6 *")
            FntDic.Add("~", "0,6 0,8 1,11 3,12 5,12 7,11 11,8 13,7 15,7 17,8 18,10 * 0,8 1,10 3,11 5,11 7,10 11,7 13,6 15,6 17,7 18,10 18,12 *")
            FntDic.Add("ø", "0,-2 21,-2 *")
      End Select
      Return FntDic
   End Function

End Module
