Imports System.Collections.Generic
Imports Autodesk.AutoCAD.Geometry

#Region "List<Vertex3d>"
Public Module Vertex3dList

  ''' <summary>
  ''' Return the area enclosed by a list of vertices
  ''' </summary>
  ''' <param name="VtxLst">Source vertices (x,y only, z is ignored)</param>
  ''' <returns>Area as double</returns>
  ''' <remarks></remarks>
  <System.Runtime.CompilerServices.Extension()> _
  Public Function Area(ByVal VtxLst As List(Of Vertex3d)) As Double
    Dim DatVal As Double = 0.0
    Dim Index1 As Integer
    Dim Index2 As Integer
    Dim Index3 As Integer
    Dim Index4 As Integer

    ' Trapezoid form of the shoelace sum. Index2 wraps to 0 on the last vertex, so the closing
    ' edge is always included. Example: the unit square (0,0),(1,0),(1,1),(0,1) sums to -1, and
    ' the absolute value gives 1.
    For Index1 = 0 To VtxLst.Count - 1
      Index2 = IIf(Index1 < VtxLst.Count - 1, Index1 + 1, 0)
      DatVal += ((VtxLst.Item(Index2).Point.X - VtxLst.Item(Index1).Point.X) _
                 * (VtxLst.Item(Index2).Point.Y + VtxLst.Item(Index1).Point.Y) * 0.5)
    Next Index1


    ' The sign of the straight-edge area is dropped here, so the arc corrections below take
    ' their direction from Clockwise instead.
    DatVal = Math.Abs(DatVal)
    Dim ClkWis = VtxLst.Points.Clockwise
    For Index3 = 0 To VtxLst.Count - 1
      Index4 = IIf(Index3 < VtxLst.Count - 1, Index3 + 1, 0)
      If VtxLst.Item(Index3).Bulge <> 0 Then
        Using MyCurve As GenCurve = New GenCurve("BC", _
                               VtxLst.Item(Index3).Bulge, _
                               SupGenMath.Distance(VtxLst.Item(Index3).Point, VtxLst.Item(Index4).Point, False))
          With MyCurve
            ' Bulged segments add or subtract a segment area only when CrvSol is set.
            If .CrvSol Then
              ' A negative bulge on a clockwise list adds SegAre, and a positive bulge subtracts
              ' it. A counter-clockwise list reverses both.
              If VtxLst.Item(Index3).Bulge < 0 Then
                DatVal += IIf(ClkWis = True, .SegAre, -.SegAre)
              Else
                DatVal += IIf(ClkWis = True, -.SegAre, .SegAre)
              End If
            End If
          End With
        End Using
      End If
    Next Index3

    Return DatVal

  End Function

  ''' <summary>
  ''' Return a clone of a list of vertices
  ''' </summary>
  ''' <param name="VtxLst">source list</param>
  ''' <returns>duplicate list</returns>
  ''' <remarks></remarks>
  <System.Runtime.CompilerServices.Extension()> _
  Public Function Clone(ByVal VtxLst As List(Of Vertex3d)) As List(Of Vertex3d)
    Dim VtxClz As New List(Of Vertex3d)
    Dim Act As Vertex3d
    For Each Act In VtxLst
      ' Type is not carried over to the copy. New Vertex3d objects mean later edits to the clone
      ' do not reach the source.
      VtxClz.Add(New Vertex3d(Act.Point, Act.Bulge))
    Next Act
    Return VtxClz
  End Function

  ''' <summary>
  ''' Determines if a list of vertices closes in x,y and z
  ''' </summary>
  ''' <param name="VtxLst">source list</param>
  ''' <returns>True or False</returns>
  ''' <remarks></remarks>
  <System.Runtime.CompilerServices.Extension()> _
  Public Function ClosesBad(ByVal VtxLst As List(Of Vertex3d)) As Boolean
    ' The tolerance is 1e-8. An empty list raises an out-of-range error.
    Return SupGenMath.PntEqual(VtxLst(VtxLst.Count - 1).Point, VtxLst(0).Point, True, 0.00000001)
  End Function

  ''' <summary>
  ''' Returns a list of elevations from a list of vertices
  ''' </summary>
  ''' <param name="VtxLst">Source verticies</param>
  ''' <returns>List of Double</returns>
  ''' <remarks></remarks>
  <System.Runtime.CompilerServices.Extension()> _
  Public Function Elevations(ByVal VtxLst As List(Of Vertex3d)) As List(Of Double)
    Dim VtxElv As New List(Of Double)
    Dim Act As Vertex3d
    For Each Act In VtxLst
      VtxElv.Add(Act.Point.Z)
    Next Act
    Return VtxElv
  End Function

  ''' <summary>
  ''' Determines if a list of vertices contains any bulges
  ''' </summary>
  ''' <param name="VtxLst">source list</param>
  ''' <returns>True or False</returns>
  ''' <remarks></remarks>
  <System.Runtime.CompilerServices.Extension()> _
  Public Function HasBulges(ByVal VtxLst As List(Of Vertex3d)) As Boolean
    Dim Res As Boolean = False
    Dim Act As Vertex3d
    For Each Act In VtxLst
      ' The Double is converted to Boolean, so any nonzero bulge counts.
      If Act.Bulge Then
        Res = True
        Exit For
      End If
    Next Act
    Return Res
  End Function

  ''' <summary>
  ''' Return True if the list contains duplicate coordinates
  ''' </summary>
  ''' <param name="VtxLst">The source list</param>
  ''' <returns>True or False</returns>
  ''' <remarks></remarks>
  <System.Runtime.CompilerServices.Extension()> _
  Public Function HasDuplicates(ByVal VtxLst As List(Of Vertex3d)) As Boolean
    Dim Res = False
    ' Lists with fewer than two vertices never have duplicates.
    If VtxLst.Count < 2 Then GoTo Bye
    Dim Dic As New Dictionary(Of Point3d, Double)
    For Each Vtx As Vertex3d In VtxLst
      ' Any two vertices with the same point count, not only neighbours.
      If Not Dic.ContainsKey(Vtx.Point) Then
        Dic.Add(Vtx.Point, Vtx.Bulge)
      Else
        Res = True
        Exit For
      End If
    Next Vtx
Bye:
    Return Res
  End Function

  <System.Runtime.CompilerServices.Extension()> _
  Public Function IndexOf(ByVal VtxLst As List(Of Vertex3d), ByVal FndPnt As Point3d) As Integer
    Dim Indx As Integer = -1 'default to not found
    Dim Vtx As Vertex3d
    Dim Index As Integer
    For Index = 0 To VtxLst.Count - 1
      Vtx = VtxLst(Index)
      ' Only X and Y are compared. The first match wins.
      If Vtx.Point.To2D.Equals(FndPnt.To2D) Then
        Indx = Index
        Exit For
      End If
    Next Index
    Return Indx
  End Function

  ''' <summary>
  ''' Determines if a list of vertices CLOSES in X, Y and Z
  ''' </summary>
  ''' <param name="VtxLst">source list</param>
  ''' <returns>True or False</returns>
  ''' <remarks></remarks>
  <System.Runtime.CompilerServices.Extension()> _
  Public Function IsClosed(ByVal VtxLst As List(Of Vertex3d)) As Boolean
    ' Unlike ClosesBad, no tolerance is passed here. An empty list raises an out-of-range error.
    Return (VtxLst(VtxLst.Count - 1).Point.Equals(VtxLst(0).Point))
  End Function

  ''' <summary>
  ''' Determines if a list of vertices is flat in Z
  ''' </summary>
  ''' <param name="VtxLst">Source list</param>
  ''' <returns>True or false</returns>
  ''' <remarks></remarks>
  <System.Runtime.CompilerServices.Extension()> _
  Public Function IsFlat(ByVal VtxLst As List(Of Vertex3d)) As Boolean
    Dim Res = True
    If VtxLst.Count > 1 Then
      Dim Pnt3 = VtxLst(0).Point
      Dim Elv = Pnt3.Z
      Dim Act As Vertex3d
      For Each Act In VtxLst
        Pnt3 = Act.Point
        ' Every Z is compared exactly with the first vertex's Z. Empty and one-vertex lists
        ' count as flat.
        If Math.Abs(Pnt3.Z - Elv) > 0 Then
          Res = False
          Exit For
        End If
      Next Act
    End If
    Return Res
  End Function

  ''' <summary>
  ''' Return the length of a list of vertices.
  ''' </summary>
  ''' <param name="VtxLst">Source list.</param>
  ''' <returns>Length as Double</returns>
  ''' <remarks></remarks>
  <System.Runtime.CompilerServices.Extension()> _
 Public Function Length(ByVal VtxLst As List(Of Vertex3d)) As Double
    Dim DatVal As Double = 0.0
    Dim Chord, ThetaF, RadiusC As Double
    Dim Index As Integer
    ' Only segments from each vertex to the next are measured. The bulge of the last vertex adds
    ' nothing and there is no closing segment.
    For Index = 0 To VtxLst.Count - 2
      Chord = SupGenMath.Distance(VtxLst(Index).Point, VtxLst(Index + 1).Point, False)
      If VtxLst(Index).Bulge = 0 Then
        DatVal += Chord
      Else
        ' Bulge is tan(angle/4), so the arc angle is 4*atan(|bulge|) and the radius is
        ' chord/(2*sin(angle/2)). Example: bulge 1 and chord 2 give angle pi, radius 1 and
        ' length pi.
        ThetaF = Math.Atan(Math.Abs(VtxLst(Index).Bulge)) * 4
        RadiusC = Math.Abs(Chord / 2 / Math.Sin(Math.Atan(Math.Abs(VtxLst(Index).Bulge)) * 2))
        DatVal += (ThetaF * RadiusC)
      End If
    Next
    Return DatVal
  End Function

  ''' <summary>
  ''' Return a list of Point3d's for a list of VertexR3d's.
  ''' </summary>
  ''' <param name="VtxLst">Source list.</param>
  ''' <returns>List of Point3d</returns>
  ''' <remarks></remarks>
  <System.Runtime.CompilerServices.Extension()> _
  Public Function Points(ByVal VtxLst As List(Of Vertex3d)) As List(Of Point3d)
    Dim Pnts As New List(Of Point3d)
    Dim Act As Vertex3d
    For Each Act In VtxLst
      Pnts.Add(Act.Point)
    Next Act
    Return Pnts
  End Function

  ''' <summary>
  ''' Remove duplicate vertices from a list of vertices.
  ''' </summary>
  ''' <param name="VtxLst">Source list.</param>
  ''' <remarks></remarks>
  <System.Runtime.CompilerServices.Extension()> _
  Public Sub PurgeDups(ByRef VtxLst As System.Collections.Generic.List(Of Vertex3d))

    If VtxLst.Count < 2 Then Exit Sub
    Dim VtxTem As New List(Of Vertex3d)(New Vertex3d() {VtxLst(0)})
    Dim Index As Integer
    For Index = 1 To VtxLst.Count - 1
      ' Each entry is compared only with the last entry kept, so only back-to-back repeats are
      ' dropped.
      If Not VtxLst(Index).Equals(VtxTem(VtxTem.Count - 1)) Then VtxTem.Add(VtxLst(Index))
    Next Index

    ' The caller's list variable is replaced with a new list, not edited in place.
    VtxLst = VtxTem

  End Sub

  ''' <summary>
  ''' Convert curves into vertices.
  ''' </summary>
  ''' <param name="VtxLst">Source verticies.</param>
  ''' <param name="MidOrd">Midpoint ordinate</param>
  ''' <remarks></remarks>
  <System.Runtime.CompilerServices.Extension()> _
  Public Sub RemoveArcs(ByRef VtxLst As List(Of Vertex3d), ByVal MidOrd As Double)

    Dim PntLst As New List(Of Point3d)
    Dim Index As Integer
    Dim Pnt1, Pnt2 As Point3d
    Dim ArcPnts As List(Of Point3d)

    'convert vertices to points
    For Index = 0 To VtxLst.Count - 2
      ' Any nonzero bulge is taken as an arc. Its start point, the points Arc.Points returns for
      ' MidOrd, and then its end point are added.
      If VtxLst(Index).Bulge Then 'this is an arc
        Pnt1 = VtxLst(Index + 0).Point
        Pnt2 = VtxLst(Index + 1).Point
        PntLst.Add(Pnt1)
        Using Curv As GenCurve = New GenCurve(Pnt1, Pnt2, VtxLst(Index).Bulge)
          With Curv
            Using Arc As CircularArc3d = New CircularArc3d(.BegPnt, .ArcMid, .EndPnt)
              With Arc
                ArcPnts = Arc.Points(MidOrd)
                For Each ArcPnt As Point3d In ArcPnts
                  PntLst.Add(ArcPnt)
                Next ArcPnt
              End With
            End Using
          End With
        End Using
        ' The Contains checks search the whole point list, so a point already added anywhere in
        ' the list is not added again.
        If Not PntLst.Contains(Pnt2) Then PntLst.Add(Pnt2)
      Else 'this is a line end
        If Not PntLst.Contains(VtxLst(Index).Point) Then PntLst.Add(VtxLst(Index).Point)
      End If
    Next Index

    ' The last vertex is added without a Contains check, so a closed list keeps its closing
    ' point. All rebuilt vertices have zero bulge.
    PntLst.Add(VtxLst(VtxLst.Count - 1).Point)
    VtxLst = New List(Of Vertex3d)
    For Each NewPnt As Point3d In PntLst
      VtxLst.Add(New Vertex3d(NewPnt))
    Next NewPnt

  End Sub

  ''' <summary>
  ''' Scale a list of Vertex3d's
  ''' </summary>
  ''' <param name="VtxLst">List of vertex3d's.</param>
  ''' <param name="BasPnt">Basis point.</param>
  ''' <param name="SclFac">Scale factor.</param>
  ''' <remarks></remarks>
  <System.Runtime.CompilerServices.Extension()> _
  Public Sub Scale(ByRef VtxLst As List(Of Vertex3d), ByVal BasPnt As Point3d, ByVal SclFac As Double)
    Dim Act As Vertex3d
    Dim NewPnt As Point3d
    Dim NewDst, OldDst As Double
    Dim Index As Integer
    Dim Azm As Double
    For Index = 0 To VtxLst.Count - 1
      Act = VtxLst(Index)
      ' Each point is rebuilt from its azimuth and scaled distance from BasPnt. Example: base
      ' (0,0), point (3,4) and factor 2 change the distance from 5 to 10.
      Azm = SupGenMath.Azimuth(BasPnt, Act.Point)
      OldDst = SupGenMath.Distance(BasPnt, Act.Point, False)
      NewDst = OldDst * SclFac
      NewPnt = SupGenMath.PntPolar(BasPnt, Azm, NewDst, Double.MinValue)
      ' This changes the existing vertex objects, so any other reference to them sees the new
      ' points.
      VtxLst(Index).Point = NewPnt
    Next Index
  End Sub

  ''' <summary>
  ''' Convert vertices to a Point3d collection.
  ''' </summary>
  ''' <param name="VtxLst">Source vertices.</param>
  ''' <returns>Collection of Point3d</returns>
  ''' <remarks></remarks>
  <System.Runtime.CompilerServices.Extension()> _
  Public Function ToCollection(ByVal VtxLst As List(Of Vertex3d)) As Point3dCollection
    Dim PntCol As New Point3dCollection
    Dim Act As Vertex3d
    For Each Act In VtxLst
      PntCol.Add(Act.Point)
    Next Act
    Return PntCol
  End Function
End Module
#End Region
