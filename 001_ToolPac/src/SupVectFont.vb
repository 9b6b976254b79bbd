' Draws a string as open polylines using a built-in single-line stroke font. GetFont fills the
' module-level FntDic once, mapping each character to strokes on a grid whose capital height is 21
' units. FontPaths lays the glyphs out left to right in those units and turns every run of points
' ended by "*" into one Polyline. It then moves the set to the base point plus an alignment
' offset, scales it about the base point, optionally spreads it to a width, and finally rotates it
' about the base point. The steps must keep that order: scaling and rotation pivot on the base
' point, and the width spread shifts only along X.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Imports Bricscad.ApplicationServices
Imports Bricscad.Windows
Imports Bricscad.EditorInput


Module SupVectFont
  ''' <summary>
  ''' Built once, when the module is first used. Only "SR21" is defined, so any other name would
  ''' leave every character without a glyph. Keys are case-sensitive, so "a" and "A" are separate
  ''' entries.
  ''' </summary>
  Private FntDic As Dictionary(Of String, String) = GetFont("SR21")

  ''' <summary>
  ''' OvrHgt sets the drawn size of the 21-unit grid. An OvrWid of 0 skips the width spread. RotAng
  ''' goes to Matrix3d.Rotation, which takes radians. Characters not in FntDic are skipped without
  ''' advancing the pen, while an exact space only advances it.
  ''' </summary>
  Public Function FontPaths(ByVal DrwStr As String, ByVal BasPnt As Point3d, ByVal OvrHgt As Double, ByVal OvrWid As Double, ByVal RotAng As Double, Optional ByVal AliPos As Integer = 1) As List(Of Polyline)
    '
    ' AliPos: Alignment
    ' AliPos (01 - 09)
    ' ----------------------------------
    ' 1 = Bottom Left   : 2 = Bottom Center  : 3 = Bottom Right
    ' 4 = Middle Left   : 5 = Middle Center  : 6 = Middle Right
    ' 7 = Top Left      : 8 = Top Center     : 9 = Top Right
    '
    ' Constants
    ' ----------------------------------
    Dim FntPnt As Double = 21 ' all glyphs are normalized to this size
    ' A space advances the pen 10.5 units, and each drawn glyph is followed by a 5.25-unit gap.
    Dim whtSpc As Double = FntPnt * 0.5
    Dim chrSpc As Double = FntPnt * 0.25

    Dim AliX As Double
    Dim AliY As Double

    Dim DrwBeg As Double
    Dim DrwEnd As Double

    Dim DrwX As Double

    Dim FntScl As Double
    Dim Displa As Vector3d

    '
    ' Empty list of TextPnt Polylines
    ' ----------------------------------
    '
    Dim OutPls As New List(Of Polyline)

    '
    ' Make list of glyphs
    ' Assures starting X
    ' ------------------------------------------
    Dim ChrLis As List(Of String) = SupExtStrings.CharList(DrwStr, False)
    ' DrwBeg is where the next glyph's x = 0 lands. DrwX is the largest x reached by any stroke so
    ' far, and it later serves as the string width for alignment.
    DrwBeg = 0
    DrwX = 0
    '
    ' Text Points
    ' --------------
    Dim TxtPnts As New List(Of Point2d)
    '
    ' Draw each glyph
    ' ----------------------
    '
    For Each ChrStr As String In ChrLis
      '
      If Not ChrStr = " " Then
        '
        ' Non-white character
        '
        If FntDic.ContainsKey(ChrStr) Then
          '
          ' Font string exists
          '
          ' Init
          DrwEnd = 0
          ' instruction list
          Dim InsStr As String = FntDic.Item(ChrStr)
          ' Each token is either an "x,y" pair or "*". Points gather in TxtPnts until a "*" turns
          ' them into a polyline.
          Dim InsLis As New List(Of String)(InsStr.Split(" "c))

          ' DrwEnd collects the glyph's widest x, and after the glyph the pen moves on by that
          ' plus 5.25. "1" reaches x = 5, so in "11" the second one starts at 10.25.
          For Each InsTxt As String In InsLis
            '
            If InsTxt <> "*" Then
              '
              ' Append point - splits coordinates
              '
              ' separate coordinates
              ' --------------------------
              Dim CooLis As List(Of String) = New List(Of String)(InsTxt.Split(","c))
              ' draw with
              ' ----------------
              Dim CorX As Double = CType(CooLis(0), Double)
              ' Only the first two comma fields are read. A token with a trailing comma, such as
              ' "5,21," in the "Ã" entry, still parses as (5, 21).
              Dim CorY As Double = CType(CooLis(1), Double)

              ' TextPnt point
              ' ----------------
              Dim TxtPnt As Point2d = New Point2d(CorX + DrwBeg, CorY)
              ' String extents
              ' ------------------------
              DrwX = Math.Max(DrwX, TxtPnt.X)
              ' glyph x extents
              ' -------------------
              DrwEnd = Math.Max(DrwEnd, CorX)

              '
              ' Add gpoint
              ' ---------------
              TxtPnts.Add(TxtPnt)
            Else
              '
              ' close and clear gpolylines
              ' -----------------
              Dim GphPly = New Polyline(TxtPnts.Count)
              ' Every vertex gets zero bulge and zero widths, so each stroke is made of straight
              ' segments, and the polyline is left open.
              For i As Integer = 0 To TxtPnts.Count - 1 Step 1
                GphPly.AddVertexAt(i, TxtPnts.Item(i), 0, 0, 0)
              Next
              OutPls.Add(GphPly)
              ' Clearing here starts the next stroke fresh; without it, the next polyline would
              ' repeat every earlier point.
              TxtPnts.Clear()
            End If
          Next

          '
          ' Adjust beginning of text
          '
          DrwBeg += DrwEnd + chrSpc


        End If

      Else
        '
        ' White character, just add spacing
        '
        DrwBeg += whtSpc
      End If
      '
    Next

    '
    ' Alignment offsets
    ' ---------------
    AliX = 0
    AliY = 0
    ' Offsets are in font units and are applied before scaling. X uses DrwX, the farthest X any
    ' stroke reached, so half of it centers the string. Y uses the nominal 21-unit height, not the
    ' real extents, so descenders and tall glyphs such as brackets do not count. Case 1 and any
    ' value outside 1 to 9 leave both offsets at zero.
    Select Case AliPos
      ' Bottom left needs no offset, because the font origin is already the left end of the
      ' baseline.
      Case 1
      Case 2
        ' Trailing spaces advance DrwBeg but never DrwX, so they do not widen the string for
        ' centring or right alignment. Leading spaces do count, since they push every glyph right
        ' of x = 0.
        AliX -= DrwX * 0.5
      Case 3
        AliX -= DrwX
      Case 4
        AliY -= FntPnt * 0.5
      Case 5
        AliX -= DrwX * 0.5
        AliY -= FntPnt * 0.5
      Case 6
        AliX -= DrwX
        AliY -= FntPnt * 0.5
      Case 7
        AliY -= FntPnt
      Case 8
        AliX -= DrwX * 0.5
        AliY -= FntPnt
      Case 9
        AliX -= DrwX
        AliY -= FntPnt
    End Select

    '
    ' Text scale and displacement
    ' -------------------------------
    ' Scale
    ' -------
    FntScl = OvrHgt / FntPnt
    '
    ' Displacement
    ' ------------
    ' 
    Displa = New Vector3d(BasPnt.X + AliX, BasPnt.Y + AliY, BasPnt.Z)
    '
    ' Transformation 1. Displacement
    ' ----------------------------------- - 
    For Each Gph As Polyline In OutPls
      ' Displacement first puts the font origin at BasPnt plus the offset. Scaling by OvrHgt / 21
      ' about BasPnt then shrinks glyphs and offset together. For "A" with AliPos 2, DrwX is 16
      ' and AliX is -8. With OvrHgt 10.5, the apex at x = 8 lands at BasPnt.X + (8 - 8) * 0.5,
      ' directly above the base point.
      Gph.TransformBy(Matrix3d.Displacement(Displa))
      '
      ' Transformation  2. Scale
      ' --------------------------
      Gph.TransformBy(Matrix3d.Scaling(FntScl, New Point3d(BasPnt.X, BasPnt.Y, BasPnt.Z)))
      '
    Next

    '
    ' Transformation 3. Stretch
    ' --------------------------------
    ' Stretch to override width
    ' Scale 
    ' ---------

    If OvrWid <> 0 Then
      ' The combined box is measured after scaling, so OvrWid is compared in drawing units.
      Dim BoxExt As New Extents3d
      For Each Gpl As Polyline In OutPls
        BoxExt.AddExtents(Gpl.GeometricExtents)
      Next
      '
      ' Set scale factor
      ' 
      Dim FctWid As Double = 1
      ' A string with no horizontal extent, such as a lone "I" or "l", falls back to the height
      ' ratio instead of dividing by a zero width.
      If SupExtExtents3d.Width(BoxExt) > 0 Then
        FctWid = OvrWid / SupExtExtents3d.Width(BoxExt)
      Else

        FctWid = OvrHgt / SupExtExtents3d.Height(BoxExt)
      End If

      If Not FctWid = 1 Then
        ' Apply it to every polyline
        '
        For Each Gpl As Polyline In OutPls
          '
          Dim OldDis As Double = Gpl.GeometricExtents.MinPoint.X - BoxExt.MinPoint.X
          ' Each polyline is only moved along X and never resized. Strokes keep their shape, and
          ' only the gaps between them grow or shrink. With FctWid 1.5, a polyline whose minimum
          ' lies 4 units right of the box minimum shifts 2 units right.
          Dim NewDis As Double = OldDis * FctWid
          Dim FinVec As New Vector3d(NewDis - OldDis, 0, 0)
          ' Each stroke is its own polyline, so strokes within one letter also drift apart. In "H"
          ' the right stem starts 14 font units from the box minimum and moves, while the left
          ' stem and the crossbar, both at the minimum, stay put.
          Gpl.TransformBy(Matrix3d.Displacement(FinVec))
        Next
      End If
    End If
    '
    ' Transformation 4. Rotation
    ' ------------------------------------
    If Not RotAng = 0 Then
      Dim Rotvec As New Vector3d(0, 0, 1)
      For Each Gpl As Polyline In OutPls
        ' Rotation pivots on BasPnt about the Z axis. The alignment and the X-only width shifts
        ' are therefore worked out in the unrotated frame, before the text is turned.
        Gpl.TransformBy(Matrix3d.Rotation(RotAng, Rotvec, BasPnt))
      Next
    End If

    ' Return value
    ' ---------------------
    Return OutPls

  End Function

  ''' <summary>
  ''' Each entry is a space-separated list of points on the 21-unit grid. Y goes below 0 for
  ''' descenders and up to 25 for brackets, slashes and "#". Keys must stay unique, because
  ''' Dictionary.Add throws on a repeated key, and the exception would come from FntDic's
  ''' initializer when the module is first used.
  ''' </summary>
  Private Function GetFont(ByVal FntNam As String) As Dictionary(Of String, String)
    '
    ' Dictionnary
    '
    Dim RetVal As New Dictionary(Of String, String)
    '
    Select Case FntNam
      Case "SR21"

        ' Comma separates coordinates
        ' Space separates points
        ' "*" ends a stroke
        RetVal.Add("""", "0,21 0,14 * 8,21 8,14 *")
        RetVal.Add("°", "1,19 2,20 3,20 4,19 4,18 3,17 2,17 1,18 1,18 1,19 *")
        RetVal.Add("!", "1,21 1,7 * 1,2 0,1 1,0 2,1 1,2 *")
        RetVal.Add("#", "8,25 1,-7 * 14,25 7,-7 * 1,12 15,12 * 0,6 14,6 *")
        RetVal.Add("$", "0,3 2,1 5,0 5,-4 5,0 5,25 5,0 9,0 9,-4 9,25 9,0 12,1 14,3 14,6 13,8 12,9 10,10 4,12 2,13 0,15 0,18 2,20 5,21 9,21 12,20 14,18 *")
        RetVal.Add("%", "18,21 0,0 * 5,21 7,19 7,17 6,15 4,14 2,14 0,16 0,18 1,20 3,21 5,21 7,20 10,19 13,19 16,20 18,21 * 14,7 12,6 11,4 11,2 13,0 15,0 17,1 18,3 18,5 16,7 14,7 *")
        RetVal.Add("&", "20,12 20,13 19,14 18,14 17,13 16,11 14,6 12,3 10,1 8,0 4,0 2,1 1,2 0,4 0,6 1,8 2,9 9,13 10,14 11,16 11,18 10,20 8,21 6,20 5,18 5,16 6,13 8,10 13,3 15,1 17,0 19,0 20,1 20,2 *")
        RetVal.Add("'", "0,21 0,14 *")
        RetVal.Add("(", "7,25 5,23 3,20 1,16 0,11 0,7 1,2 3,-2 5,-5 7,-7 *")
        RetVal.Add(")", "0,25 2,23 4,20 6,16 7,11 7,7 6,2 4,-2 2,-5 0,-7 *")
        RetVal.Add("*", "5,15 5,3 * 0,12 10,6 * 10,12 0,6 *")
        RetVal.Add("+", "9,18 9,0 * 0,9 18,9 *")
        RetVal.Add(",", "2,1 1,0 0,1 1,2 2,1 2,-1 1,-3 0,-4 *")
        RetVal.Add("-", "0,9 18,9 *")
        ' Dots are small diamonds whose last point repeats the first, because the polylines are
        ' never closed.
        RetVal.Add(".", "1,2 0,1 1,0 2,1 1,2 *")
        RetVal.Add("/", "18,25 0,-7 *")
        RetVal.Add("0", "6,21 3,20 1,17 0,12 0,9 1,4 3,1 6,0 8,0 11,1 13,4 14,9 14,12 13,17 11,20 8,21 6,21 *")
        RetVal.Add("1", "0,17 2,18 5,21 5,0 *")
        RetVal.Add("2", "1,16 1,17 2,19 3,20 5,21 9,21 11,20 12,19 13,17 13,15 12,13 10,10 0,0 14,0 *")
        RetVal.Add("3", "2,21 13,21 7,13 10,13 12,12 13,11 14,8 14,6 13,3 11,1 8,0 5,0 2,1 1,2 0,4 *")
        RetVal.Add("4", "10,0 10,21 0,7 15,7 *")
        RetVal.Add("5", "12,21 2,21 1,12 2,13 5,14 8,14 11,13 13,11 14,8 14,6 13,3 11,1 8,0 5,0 2,1 1,2 0,4 *")
        RetVal.Add("6", "12,18 11,20 8,21 6,21 3,20 1,17 0,12 0,7 1,3 3,1 6,0 7,0 10,1 12,3 13,6 13,7 12,10 10,12 7,13 6,13 3,12 1,10 0,7 *")
        RetVal.Add("7", "0,21 14,21 4,0 *")
        RetVal.Add("8", "5,21 2,20 1,18 1,16 2,14 4,13 8,12 11,11 13,9 14,7 14,4 13,2 12,1 9,0 5,0 2,1 1,2 0,4 0,7 1,9 3,11 6,12 10,13 12,14 13,16 13,18 12,20 9,21 5,21 *")
        RetVal.Add("9", "13,14 12,11 10,9 7,8 6,8 3,9 1,11 0,14 0,15 1,18 3,20 6,21 7,21 10,20 12,18 13,14 13,9 12,4 10,1 7,0 5,0 2,1 1,3 *")
        RetVal.Add(":", "1,14 0,13 1,12 2,13 1,14 * 1,2 0,1 1,0 2,1 1,2 *")
        RetVal.Add(";", "1,14 0,13 1,12 2,13 1,14 * 2,1 1,0 0,1 1,2 2,1 2,-1 1,-3 0,-4 *")
        RetVal.Add("<", "16,18 0,9 16,0 *")
        RetVal.Add("=", "0,12 18,12 * 0,6 18,6 *")
        RetVal.Add(">", "0,18 16,9 0,0 *")
        RetVal.Add("?", "0,16 0,17 1,19 2,20 4,21 8,21 10,20 11,19 12,17 12,15 11,13 10,12 6,10 6,7 * 6,2 5,1 6,0 7,1 6,2 *")
        RetVal.Add("@", "14,8 13,6 11,5 8,5 6,6 5,8 5,11 6,14 7,15 9,16 12,16 14,15 15,13 15,10 14,8 14,6 16,5 18,5 20,7 21,10 21,12 20,15 19,17 17,19 15,20 12,21 9,21 6,20 4,19 2,17 1,15 0,12 0,9 1,6 2,4 4,2 6,1 9,0 12,0 15,1 17,2 18,3 *")
        RetVal.Add("A", "0,0 8,21 16,0 * 3,7 13,7 *")
        RetVal.Add("Ã", "0,0 8,17 16,0 * 4,8 12,8 * 3,19 5,21, 7,21, 9,19 11,19 13,21 *")
        RetVal.Add("B", "0,0 0,21 9,21 12,20 13,19 14,17 14,15 13,13 12,12 9,11 12,10 13,9 14,7 14,4 13,2 12,1 9,0 0,0 * 0,11 9,11 *")
        RetVal.Add("C", "15,16 14,18 12,20 10,21 6,21 4,20 2,18 1,16 0,13 0,8 1,5 2,3 4,1 6,0 10,0 12,1 14,3 15,5 *")
        RetVal.Add("D", "0,0 0,21 7,21 10,20 12,18 13,16 14,13 14,8 13,5 12,3 10,1 7,0 0,0 *")
        RetVal.Add("E", "13,0 0,0 0,21 13,21 * 0,11 8,11 *")
        RetVal.Add("F", "0,0 0,21 13,21 * 0,11 8,11 *")
        RetVal.Add("G", "15,16 14,18 12,20 10,21 6,21 4,20 2,18 1,16 0,13 0,8 1,5 2,3 4,1 6,0 10,0 12,1 14,3 15,5 15,9 10,9 *")
        RetVal.Add("H", "0,21 0,0 * 14,21 14,0 * 0,11 14,11 *")
        RetVal.Add("I", "0,21 0,0 *")
        RetVal.Add("J", "10,21 10,5 9,2 8,1 6,0 4,0 2,1 1,2 0,5 0,7 *")
        RetVal.Add("K", "0,0 0,21 * 0,7 14,21 * 5,12 14,0 *")
        RetVal.Add("L", "0,21 0,0 12,0 *")
        RetVal.Add("M", "0,0 0,21 8,0 16,21 16,0 *")
        RetVal.Add("N", "0,0 0,21 14,0 14,21 *")
        RetVal.Add("O", "6,21 4,20 2,18 1,16 0,13 0,8 1,5 2,3 4,1 6,0 10,0 12,1 14,3 15,5 16,8 16,13 15,16 14,18 12,20 10,21 6,21 *")
        RetVal.Add("P", "0,0 0,21 9,21 12,20 13,19 14,17 14,14 13,12 12,11 9,10 0,10 *")
        RetVal.Add("Q", "6,21 4,20 2,18 1,16 0,13 0,8 1,5 2,3 4,1 6,0 10,0 12,1 14,3 15,5 16,8 16,13 15,16 14,18 12,20 10,21 6,21 * 9,4 15,-2 *")
        RetVal.Add("R", "0,0 0,21 9,21 12,20 13,19 14,17 14,15 13,13 12,12 9,11 0,11 * 7,11 14,0 *")
        RetVal.Add("S", "14,18 12,20 9,21 5,21 2,20 0,18 0,16 1,14 2,13 4,12 10,10 12,9 13,8 14,6 14,3 12,1 9,0 5,0 2,1 0,3 *")
        RetVal.Add("T", "7,21 7,0 * 0,21 14,21 *")
        RetVal.Add("U", "0,21 0,6 1,3 3,1 6,0 8,0 11,1 13,3 14,6 14,21 *")
        RetVal.Add("V", "0,21 8,0 16,21 *")
        RetVal.Add("W", "0,21 5,0 10,21 15,0 20,21 *")
        RetVal.Add("X", "0,21 14,0 * 14,21 0,0 *")
        RetVal.Add("Y", "0,21 8,11 8,0 * 16,21 8,11 *")
        RetVal.Add("Z", "0,21 14,21 0,0 14,0 *")
        RetVal.Add("[", "7,25 0,25 0,-7 7,-7 *")
        RetVal.Add("\", "0,23 18,3 *")
        RetVal.Add("]", "0,25 7,25 7,-7 0,-7 *")
        RetVal.Add("^", "0,10 7,21 14,10 *")
        RetVal.Add("_", "0,-2 21,-2 *")
        RetVal.Add("`", "0,6 0,8 1,11 3,12 5,12 7,11 11,8 13,7 15,7 17,8 18,10 * 0,8 1,10 3,11 5,11 7,10 11,7 13,6 15,6 17,7 18,10 18,12 *")
        RetVal.Add("a", "12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 12,14 12,0 *")
        RetVal.Add("b", "0,21 0,0 * 0,11 2,13 4,14 7,14 9,13 11,11 12,8 12,6 11,3 9,1 7,0 4,0 2,1 0,3 *")
        RetVal.Add("c", "12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 *")
        RetVal.Add("d", "12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 12,21 12,0 *")
        RetVal.Add("e", "0,8 12,8 12,10 11,12 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 *")
        RetVal.Add("f", "8,21 6,21 4,20 3,17 3,0 * 0,14 7,14 *")
        RetVal.Add("g", "12,14 12,-2 11,-5 10,-6 8,-7 5,-7 3,-6 * 12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 *")
        RetVal.Add("h", "0,21 0,0 * 0,10 3,13 5,14 8,14 10,13 11,10 11,0 *")
        RetVal.Add("i", "0,21 1,20 2,21 1,22 0,21 * 1,14 1,0 *")
        RetVal.Add("j", "4,21 5,20 6,21 5,22 4,21 * 5,14 5,-3 4,-6 2,-7 0,-7 *")
        RetVal.Add("k", "0,21 0,0 * 10,14 0,4 * 4,8 11,0 *")
        RetVal.Add("l", "0,21 0,0 *")
        RetVal.Add("m", "0,14 0,0 * 0,10 3,13 5,14 8,14 10,13 11,10 11,0 * 11,10 14,13 16,14 19,14 21,13 22,10 22,0 *")
        RetVal.Add("n", "0,14 0,0 * 0,10 3,13 5,14 8,14 10,13 11,10 11,0 *")
        RetVal.Add("o", "5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 13,6 13,8 12,11 10,13 8,14 5,14 *")
        RetVal.Add("p", "0,14 0,-7 * 0,11 2,13 4,14 7,14 9,13 11,11 12,8 12,6 11,3 9,1 7,0 4,0 2,1 0,3 *")
        RetVal.Add("q", "12,14 12,-7 * 12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 *")
        RetVal.Add("r", "0,14 0,0 * 0,8 1,11 3,13 5,14 8,14 *")
        RetVal.Add("s", "11,11 10,13 7,14 4,14 1,13 0,11 1,9 3,8 8,7 10,6 11,4 11,3 10,1 7,0 4,0 1,1 0,3 *")
        RetVal.Add("t", "3,21 3,4 4,1 6,0 8,0 * 0,14 7,14 *")
        RetVal.Add("u", "0,14 0,4 1,1 3,0 6,0 8,1 11,4 * 11,14 11,0 *")
        RetVal.Add("v", "0,14 6,0 * 12,14 6,0 *")
        RetVal.Add("w", "0,14 4,0 * 8,14 4,0 * 8,14 12,0 * 16,14 12,0 *")
        RetVal.Add("x", "0,14 11,0 * 11,14 0,0 *")
        RetVal.Add("y", "1,14 7,0 * 13,14 7,0 5,-4 3,-6 1,-7 0,-7 *")
        RetVal.Add("z", "11,14 0,0 * 0,14 11,14 * 0,0 11,0 *")
        RetVal.Add("{", "3,24 2,22 2,20 3,18 4,17 5,15 5,13 4,11 0,9 4,7 5,5 5,3 4,1 3,0 2,-2 2,-4 3,-6 *")
        RetVal.Add("|", "0,25 0,-7 *")
        RetVal.Add("}", "2,24 3,22 3,20 2,18 1,17 0,15 0,13 1,11 5,9 1,7 0,5 0,3 1,1 2,0 3,-2 3,-4 2,-6 *")
        RetVal.Add("~", "0,6 0,8 1,11 3,12 5,12 7,11 11,8 13,7 15,7 17,8 18,10 * 0,8 1,10 3,11 5,11 7,10 11,7 13,6 15,6 17,7 18,10 18,12 *")
        ' The strokes here are the same as those of "_", a line at y = -2.
        RetVal.Add("ø", "0,-2 21,-2 *")
    End Select
    ' For any name other than "SR21", this dictionary is returned empty.
    Return RetVal

  End Function


End Module
