Imports Teigha.Geometry

Imports ToolPac.SupGenMath

''' <summary>
''' Area treats a vertex list as closed, but Length and RemoveArcs treat it as an open path from the
''' first vertex to the last.
''' </summary>
Public Module Vertex3dList

    ''' <summary>
    ''' Calculates the area of a 2D polygon built up from a
    ''' <see cref="List(Of Vertex3d)" /> that has been flattened to the XY-plane. The area
    ''' of any arcs present are derived from the poly, but are those formed at
    ''' the elevations of the first and last members of the polygon and lay in
    ''' the XY-plane.
    ''' </summary>
    ''' <param name="VtxLst">The 3-D polygon</param>
    ''' <remarks>
    ''' The area always has the same value, regardless which way around the polygon perimeter is
    ''' traversed. Such an area is therefore a plain number, and is never to be regarded
    ''' in some way as relating to an orientation.
    ''' </remarks>
    Public Function Area(ByVal VtxLst As List(Of Vertex3d)) As Double
        ' initialize Area (using flat Polygon formula)
        Dim Ar As Double = 0.0
        ' Shoelace sum over every edge. E wraps to 0 on the last vertex, so the closing edge is
        ' always counted, and a repeated first point adds only a zero term. Example:
        ' (0,0),(1,0),(1,1),(0,1) sums to -1.
        For B As UInteger = 0 To VtxLst.Count - 1
            Dim E As UInteger = CUInt(IIf(B < VtxLst.Count - 1, B + 1, 0))
            Ar += (VtxLst(E).Point.X - VtxLst(B).Point.X) * (VtxLst(E).Point.Y + VtxLst(B).Point.Y) * 0.5
        Next B
        ' Dropping the sign loses the orientation, so the arc corrections below take the turning
        ' sense from Clockwise instead; the square above gives 1.
        Ar = Math.Abs(Ar)
        ' Clock Sense for correct perimeter vertices integrations
        Dim ClockSense As Object
        ClockSense = Clockwise(Points(VtxLst))

        ' properly monitor all vertices for Bulge
        For B As UInteger = 0 To VtxLst.Count - 1
            Dim E As UInteger = CUInt(IIf(B < VtxLst.Count - 1, B + 1, 0))
            ' A straight edge is fully covered by the shoelace sum.
            If VtxLst(B).Bulge = 0.0 Then Continue For
            Using CrvA = New GenCurve("BC", VtxLst(B).Bulge, Distance(VtxLst(B).Point, VtxLst(E).Point, False))
                ' Where GenCurve finds no solution, the edge counts as straight.
                If Not CrvA.CrvSol Then Continue For
                ' Whether the segment area is added or subtracted depends on the bulge sign and
                ' the turning sense. A positive bulge adds it on a counter-clockwise polygon and
                ' subtracts it on a clockwise one; a negative bulge does the reverse.
                If VtxLst(B).Bulge < 0.0 Then
                    Ar += IIf(ClockSense = True, CrvA.SegAre, -CrvA.SegAre)
                Else
                    Ar += IIf(ClockSense = True, -CrvA.SegAre, CrvA.SegAre)
                End If
            End Using
        Next B
        Return Ar
    End Function

    ''' <summary>
    ''' Produces a deep copy of a <see cref="List(Of Vertex3d)" />.
    ''' </summary>
    ''' <param name="VtxLst">The <see cref="List(Of Vertex3d)" /> to be cloned.
    ''' </param>
    ''' <returns>A new <see cref="List(Of Vertex3d)" /></returns>
    ''' <remarks>
    ''' This method creates new <see cref="Vertex3d" /> instances for the
    ''' each member of the cloned list. A simple copy of a <see
    ''' cref="List(Of Vertex3d)" /> creates only a new list, but not the
    ''' <see cref="Vertex3d" />, only new references to them.
    ''' </remarks>
    Public Function Clone(ByVal VtxLst As List(Of Vertex3d)) As List(Of Vertex3d)
        Dim RetLst As New List(Of Vertex3d)
        For Each V As Vertex3d In VtxLst
            ' Each member gets a new Vertex3d. Scale writes Point on the existing instances, so a
            ' plain list copy would share those changes with the original.
            RetLst.Add(New Vertex3d(V.Point, V.Bulge))
        Next
        Return RetLst
    End Function

    ''' <summary>
    ''' Unlike IsClosed, the end points only need to match within 1e-8 here. An empty list throws on
    ''' the index.
    ''' </summary>
    Public Function ClosesBad(ByVal VtxLst As List(Of Vertex3d)) As Boolean
        ' Purpose: Check if the polyline is closed, not depending on Bulge value.
        Dim Pt1 As Point3d = VtxLst(VtxLst.Count - 1).Point
        Dim Pt2 As Point3d = VtxLst(0).Point
        ClosesBad = PntEqual(Pt1, Pt2, True, 0.00000001)
    End Function

    ''' <summary>
    ''' Gets the elevation values of all vertices as a <see cref="List(Of Double)" />.
    ''' </summary>
    ''' <param name="VtxLst">The <see cref="List(Of Vertex3d)" />.</param>
    ''' <returns>A <see cref="List(Of Double)" /> with the elevations.</returns>
    ''' <remarks>The elevations appear in the list in the sequence of the
    ''' originating <see cref="Vertex3d" /> list. This method creates only a
    ''' list of the coordinate values of the members of the original list, but
    ''' does not change the original list.</remarks>
    Public Function Elevations(ByVal VtxLst As List(Of Vertex3d)) As List(Of Double)
        Dim RetVal As New List(Of Double)
        For Each V As Vertex3d In VtxLst
            RetVal.Add(V.Point.Z)
        Next
        Return RetVal
    End Function

    ''' <summary>
    ''' Finds whether there are any non-zero values for bulge in the <see
    ''' cref="List(Of Vertex3d)" />.
    ''' </summary>
    ''' <param name="VtxLst">The <see cref="List(Of Vertex3d)" /></param>
    ''' <returns>True, if any bulge value is non-zero, otherwise false.
    ''' </returns>
    Public Function HasBulges(ByVal VtxLst As List(Of Vertex3d)) As Boolean
        Dim RetVal As Boolean = False
        For Each v As Vertex3d In VtxLst
            If v.Bulge <> 0.0 Then
                RetVal = True : Exit For
            End If
        Next
        Return RetVal
    End Function

    ''' <summary>
    ''' Determines whether there are any two or more <see
    ''' cref="Vertex3d" />-vertices at the same location in a
    ''' <see cref="List(Of Vertex3d)" />.
    ''' </summary>
    ''' <param name="VtxLst">The <see cref="List(Of Vertex3d)" /></param>
    ''' <returns>True, if there are any duplicates, otherwise false.</returns>
    Public Function HasDuplicates(ByVal VtxLst As List(Of Vertex3d)) As Boolean
        Dim RetVal As Boolean = False
        ' Empty and single-vertex lists never report duplicates.
        If VtxLst.Count > 1 Then
            Dim VrtDct As New Dictionary(Of Point3d, Double)
            For Each vrt As Vertex3d In VtxLst
                ' Points are compared exactly as dictionary keys; the stored bulge is never read.
                ' A closed list whose last point repeats the first reports True.
                If Not VrtDct.ContainsKey(vrt.Point) Then VrtDct.Add(vrt.Point, vrt.Bulge) Else RetVal = True : Exit For
            Next
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Finds ordinal number of Vertex with matching X and Y coordinates in a list. Z coordinates are ignored.
    ''' </summary>
    ''' <param name="VtxLst">List, ideally in World Coordinates, in which Search is to be made.</param>
    ''' <param name="FndPnt">Point, ideally in World Coordinates, for which X and Y values are to be matched.</param>
    ''' <returns>Integer ordinal number for first match, if any, otherwise -1.</returns>
    ''' <remarks>Match of X and Y coordinates is not a Pure Point Match.</remarks>
    Public Function IndexOf(ByVal VtxLst As List(Of Vertex3d), ByVal FndPnt As Point3d) As Integer
        Dim N As Integer = -1
        For C As Integer = 0 To VtxLst.Count - 1
            ' X and Y are compared exactly after dropping Z, with no tolerance, so a point off by
            ' rounding is not found.
            If To2D(VtxLst(C).Point).Equals(To2D(FndPnt)) Then
                N = C : Exit For
            End If
        Next C
        Return N
    End Function

    ''' <summary>
    ''' Determines whether the first <see
    ''' cref="Vertex3d" /> of the given <see cref="List(Of Vertex3d)" /> is equal to
    ''' the last.
    ''' </summary>
    ''' <param name="VtxLst">The <see cref="List(Of Vertex3d)" />.</param>
    ''' <returns>True if the last point in the list is the same as the first
    ''' one, otherwise  false.</returns>
    ''' <remarks>The check does not include the bulge value.</remarks>
    Public Function IsClosed(ByVal VtxLst As List(Of Vertex3d)) As Boolean
        ' This is exact Point3d equality; ClosesBad is the variant with a tolerance.
        If VtxLst(VtxLst.Count - 1).Point.Equals(VtxLst(0).Point) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Determines whether all elevation values of the vertices are
    ''' practically the same.
    ''' </summary>
    ''' <param name="VtxLst">The <see cref="List(Of Vertex3d)" /></param>
    ''' <returns>True if the elevations are all equal, otherwise false.
    ''' </returns>
    Public Function IsFlat(VtxLst As List(Of Vertex3d)) As Boolean
        Dim RetVal As Boolean = True
        If VtxLst.Count > 1 Then
            Dim pt1 As Point3d = VtxLst(0).Point, elev As Double = pt1.Z
            For Each V As Vertex3d In VtxLst
                Dim pt2 As Point3d = V.Point
                ' Any difference from the first elevation, however small, counts as not flat.
                ' Lists of 0 or 1 vertices are flat.
                If Math.Abs(pt2.Z - elev) > 0.0 Then RetVal = False : Exit For
            Next
        End If

        Return RetVal
    End Function

    ''' <summary>
    ''' Determine the length of a 3-D <see cref="List(Of Vertex3d)" />
    ''' </summary>
    ''' <param name="VtxLst">The 3-D <see cref="List(Of Vertex3d)" /></param>
    ''' <returns>The length of the 3-D poly measured along the perimeter of
    ''' the polygon.</returns>
    Public Function Length(ByVal VtxLst As List(Of Vertex3d)) As Double
        Dim RetVal As Double = 0.0
        ' There is no edge from the last vertex back to the first, and the last vertex's bulge is
        ' never used.
        For Itm As Integer = 0 To VtxLst.Count - 2
            Dim ChdLen As Double = Distance(VtxLst(Itm).Point, VtxLst(Itm + 1).Point, False)
            If VtxLst(Itm).Bulge = 0.0 Then
                RetVal += ChdLen
            Else
                ' Included angle = 4 * atan|bulge|, radius = half chord / sin(half angle), arc =
                ' angle * radius. Example: bulge 1 with chord 2 gives angle pi, radius 1 and
                ' length pi.
                Dim IncAng As Double = Math.Atan(Math.Abs(VtxLst(Itm).Bulge)) * 4.0,
                SagLen As Double = Math.Abs((ChdLen / 2.0) / Math.Sin(IncAng / 2.0)),
                CirLen As Double = IncAng * SagLen
                RetVal += CirLen
            End If
        Next

        Return RetVal
    End Function

    ''' <summary>
    ''' Converts a <see cref="List(Of Vertex3d)" /> as a <see cref="List(Of Point3d)" />
    ''' without bulge values.
    ''' </summary>
    ''' <param name="VtxLst">The <see cref="List(Of Vertex3d)" /> to be
    ''' returned as a <see cref="List(Of Point3d)" /></param>
    ''' <returns>The <see cref="List(Of Point3d)" /> of the vertex points.</returns>
    Public Function Points(ByVal VtxLst As List(Of Vertex3d)) As List(Of Point3d)
        Dim RetVal As New List(Of Point3d)
        For Each prp In VtxLst
            RetVal.Add(prp.Point)
        Next
        Return RetVal
    End Function

    ''' <summary>
    ''' Only runs of adjacent equal vertices collapse; repeats further apart, such as a closing
    ''' vertex equal to the first, stay. The caller's variable receives a new list.
    ''' </summary>
    Sub PurgeDups(ByRef VtxLst As List(Of Vertex3d))
        If VtxLst.Count > 1 Then
            Dim NewSlv As New List(Of Vertex3d) From {VtxLst(0)}
            For Itm As Integer = 1 To VtxLst.Count - 1
                ' Each vertex is compared with the last one kept, so a run of three equal vertices
                ' leaves one.
                If Not VtxLst(Itm).Equals(NewSlv(NewSlv.Count - 1)) Then NewSlv.Add(VtxLst(Itm))
            Next
            VtxLst = NewSlv
        End If
    End Sub

    ''' <summary>
    ''' Removes arcs from a <see cref="List(Of Vertex3d)" /> by adding
    ''' vertices in the sagitta of the arc according to given order, preserving
    ''' Z-value.
    ''' </summary>
    ''' <param name="VtxLst">The <see cref="List(Of Vertex3d)" /></param>
    ''' <param name="MidOrd">Sequence of mid vertices to be inserted while
    ''' polygonizing the arcs or circles: 0 for none, 1 for one etc. With a
    ''' value of 1 for a circle, a square results, with 2 an octagon.</param>
    Public Sub RemoveArcs(ByRef VtxLst As List(Of Vertex3d), ByVal MidOrd As Double)
        Dim NrmLst As New List(Of Point3d)
        ' The last vertex is left out of the loop and added unconditionally after it. It therefore
        ' survives even when it equals an earlier point, which keeps a closed list closed.
        For Itm = 0 To VtxLst.Count - 2
            If VtxLst(Itm).Bulge <> 0.0 Then
                Dim StrPnt As Point3d = VtxLst(Itm + 0).Point,
                    EndPnt As Point3d = VtxLst(Itm + 1).Point
                NrmLst.Add(StrPnt)
                ' The arc is rebuilt through its begin, middle and end points, so CircularArc3d
                ' lies on the same side of the chord as the bulge.
                Using Crvtmp = New GenCurve(StrPnt, EndPnt, VtxLst(Itm).Bulge),
                Arctmp As New CircularArc3d(Crvtmp.BegPnt, Crvtmp.ArcMid, Crvtmp.EndPnt)
                    For Each PntTmp As Point3d In SupExtCircularArc.Points(Arctmp, MidOrd) : NrmLst.Add(PntTmp) : Next
                End Using
                ' The end point is skipped when it is already present, for example when the
                ' generated arc points end on it.
                If Not NrmLst.Contains(EndPnt) Then NrmLst.Add(EndPnt)
            Else
                ' A straight-edge vertex equal to any earlier output point is dropped, not just an
                ' adjacent one.
                If Not NrmLst.Contains(VtxLst(Itm).Point) Then NrmLst.Add(VtxLst(Itm).Point)
            End If
        Next
        NrmLst.Add(VtxLst(VtxLst.Count - 1).Point)
        VtxLst = New List(Of Vertex3d)
        ' Vertices are built from points alone, so no bulge is carried over.
        For Each Pt In NrmLst : VtxLst.Add(New Vertex3d(Pt)) : Next
    End Sub

    ''' <summary>
    ''' Scales a <see cref="List(Of Vertex3d)" /> using a common
    ''' scale factor.
    ''' </summary>
    ''' <param name="VtxLst">The list of vertices.</param>
    ''' <param name="BasPnt">The base point, meaning the point which remains
    ''' unchanged while scaling. Also called the fix point.</param>
    ''' <param name="SclFac">The scale factor.</param>
    Public Sub Scale(ByRef VtxLst As List(Of Vertex3d), ByVal BasPnt As Point3d, ByVal SclFac As Double)
        ' Each vertex moves along its direction from BasPnt to SclFac times its distance. Example:
        ' base (0,0), vertex (2,0) and factor 1.5 give (3,0). The existing Vertex3d instances are
        ' changed, so any list sharing them changes too.
        For Inc As Integer = 0 To VtxLst.Count - 1
            Dim v As Vertex3d = VtxLst(Inc),
            Phi As Double = Azimuth(BasPnt, v.Point),
            Rho As Double = Distance(BasPnt, v.Point, False) * SclFac,
            NwPnt As Point3d = PntPolar(BasPnt, Phi, Rho, Double.MinValue)
            VtxLst(Inc).Point = NwPnt
        Next
    End Sub

    ''' <summary>
    ''' Converts a <see cref="List(Of Vertex3d)" /> into a <see
    ''' cref="Point3dCollection" />.
    ''' </summary>
    ''' <param name="VtxLst">The <see cref="List(Of Vertex3d)" /> to be
    ''' converted.</param>
    ''' <returns>The <see cref="Point3dCollection" /></returns>
    ''' <remarks>The bulges of the vertices are not transferred to the
    ''' <see cref="Point3dCollection" />, but all vertical coordinates are.
    ''' </remarks>
    Public Function ToCollection(ByVal VtxLst As List(Of Vertex3d)) As Point3dCollection
        Dim RetPts As New Point3dCollection
        For Each V As Vertex3d In VtxLst
            RetPts.Add(V.Point)
        Next
        Return RetPts
    End Function

End Module
