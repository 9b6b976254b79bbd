Imports Teigha.Geometry
Imports ToolPac.SupExtCircularArc
Imports ToolPac.SupGenMath
Imports ToolPac.SupExtPoint3d

''' <summary>
''' A polyline vertex. Bulge describes the segment from this vertex to the next one. A bulge of 0 is
''' straight; otherwise it is the tangent of a quarter of the included angle, and its sign gives the
''' direction (see Length).
''' </summary>
Public Class Vertex3d

    Public Property Point() As Point3d
    Public Property Bulge() As Double
    Public Property Type() As Integer

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' constructor for an empty Vertex3d 
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub New()
        _Point = New Point3d
        _Bulge = 0
        _Type = 0
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' constructor for a Vertex3d with parameterized position
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub New(ByVal PntLoc As Point3d)
        _Point = PntLoc
        _Bulge = 0
        _Type = 0
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' constructor for a Vertex3d with parameterized position and bulge value
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub New(ByVal PntLoc As Point3d, ByVal BulFac As Double)
        _Point = PntLoc
        _Bulge = BulFac
        _Type = 0
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' constructor for a Vertex3d with parameterized position, bulge value and type
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub New(ByVal PntLoc As Point3d, ByVal BulFac As Double,
                   ByVal VtxTyp As Integer)
        _Point = PntLoc
        _Bulge = BulFac
        _Type = VtxTyp
    End Sub


End Class

Public Module Vertex3dList
    ''' <summary>
    ''' An empty list gives 0. The last vertex always joins back to the first, so an open list is
    ''' measured as closed and the last vertex's bulge counts.
    ''' </summary>
    Public Function Area(VtxLst As List(Of Vertex3d)) As Double
        '###############################################################################################
        'Get the area of a polyline.  Both straight and arc segments
        'The arc segment areas are added or subtracted based on bulge and direction
        '###############################################################################################
        Dim ClkWis As Object
        Dim Ar As Double = 0
        Dim J, p1, I, p2 As Integer
        For J = 0 To VtxLst.Count - 1
            p1 = IIf(J < (VtxLst.Count - 1), J + 1, 0)
            ' Shoelace sum over the edges. For the unit square (0,0),(1,0),(1,1),(0,1), only edge
            ' (1,1)-(0,1) contributes: (0-1)*(1+1)*0.5 = -1, and Abs gives 1.
            Ar += (VtxLst(p1).Point.X - VtxLst(J).Point.X) * (VtxLst(p1).Point.Y + VtxLst(J).Point.Y) * 0.5
        Next
        ' Abs removes orientation, so arc segments are then added or subtracted according to
        ' Clockwise, not the sign of Ar.
        Ar = Math.Abs(Ar)
        'Check to see if pts are clockwise
        ClkWis = SupExtPoint3d.Clockwise(Vertex3dList.Points(VtxLst))
        For I = 0 To VtxLst.Count - 1
            p2 = IIf(I < (VtxLst.Count - 1), I + 1, 0)
            'Add or subtract based on bulge
            If VtxLst(I).Bulge <> 0 Then
                Using myArc As New ToolPac.GenCurve("BC", VtxLst.Item(I).Bulge, ToolPac.SupGenMath.Distance(VtxLst.Item(I).Point, VtxLst.Item(p2).Point, False))
                    ' A segment the curve can't solve adds nothing to the area.
                    If myArc.CrvSol = True Then
                        If VtxLst(I).Bulge < 0 Then
                            Ar += IIf(ClkWis = True, myArc.SegAre, -myArc.SegAre)
                        Else
                            Ar += IIf(ClkWis = True, -myArc.SegAre, myArc.SegAre)
                        End If
                    End If
                End Using
            End If
        Next
        Return Ar
    End Function

    ''' <summary>
    ''' Type is not copied, so every copy gets Type 0. The copies are new Vertex3d objects, so
    ''' changing them (e.g. with Scale) leaves the source list untouched.
    ''' </summary>
    Public Function Clone(ByVal VtxLst As List(Of Vertex3d)) As List(Of Vertex3d)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Fast way to clone and return a Vertex3DCollection object (List (of Vertex3D))
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim newCollection As List(Of Vertex3d) = New List(Of Vertex3d)
        For Each vtx As Vertex3d In VtxLst
            newCollection.Add(New Vertex3d(vtx.Point, vtx.Bulge))
        Next
        Return newCollection
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Compares the last and first points with a "very fine"
    ' tolerance.
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function ClosesBad(ByVal VtxLst As List(Of Vertex3d)) As Boolean
        ' An empty list throws. This test uses a 1e-8 tolerance, whereas IsClosed uses
        ' Point3d.Equals.
        Return ToolPac.SupGenMath.PntEqual(VtxLst(VtxLst.Count - 1).Point, VtxLst(0).Point, True, 0.00000001)
    End Function

    Public Function Elevations(ByVal VtxLst As List(Of Vertex3d)) As List(Of Double)
        Elevations = New List(Of Double)
        For Each Vtx As Vertex3d In VtxLst
            Elevations.Add(Vtx.Point.Z)
        Next
    End Function

    Public Function HasBulges(ByVal VtxLst As List(Of Vertex3d)) As Boolean
        '###############################################################################################
        'Speedy function - Returns true if there are one or more bulges
        '###############################################################################################
        Dim BoolVal As Boolean = False
        For Each Vtx As Vertex3d In VtxLst
            If Vtx.Bulge <> 0 Then
                BoolVal = True
                Exit For
            End If
        Next
        Return BoolVal
    End Function

    ''' <summary>
    ''' Any two vertices at the same point count, whether adjacent or not; bulges are ignored. Lists
    ''' with zero or one vertex return False.
    ''' </summary>
    Public Function HasDuplicates(ByVal VtxLst As List(Of Vertex3d)) As Boolean
        '###############################################################################################
        'Speedy function
        'Returns contains duplicates
        'If all points are unique, returns false
        '   If at least one duplicate is found, returns TRUE
        '###############################################################################################
        HasDuplicates = False
        If VtxLst.Count > 1 Then
            Dim Hs As New Dictionary(Of Point3d, Double)
            For Each Vtx In VtxLst
                If Not Hs.ContainsKey(Vtx.Point) Then
                    Hs.Add(Vtx.Point, Vtx.Bulge)
                Else
                    Return True
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Only the first match is returned.
    ''' </summary>
    Public Function IndexOf(VtxLst As List(Of Vertex3d), FndPnt As Point3d) As Integer
        '###############################################################################################
        'Searches a list for a point (compared in 2d)
        'If a vertex is found the index value is returned
        'If there is no such vertex, -1 is returned
        '###############################################################################################
        Dim RetVal As Integer = -1
        For idx As Integer = 0 To VtxLst.Count - 1
            Dim currVtx As Vertex3d = VtxLst.Item(idx)
            If SupExtPoint3d.To2D(currVtx.Point).Equals(SupExtPoint3d.To2D(FndPnt)) Then
                RetVal = idx
                Exit For
            End If
        Next
        Return RetVal
    End Function

    Public Function IsClosed(VtxLst As List(Of Vertex3d)) As Boolean
        '###############################################################################################
        'Determines if a series of point is closed.
        '   The value is computed as TRUE if the first and last pts are coincident
        '###############################################################################################
        IsClosed = False
        ' An empty list throws. A single vertex counts as closed because it is compared with
        ' itself.
        If VtxLst.Item(VtxLst.Count - 1).Point.Equals(VtxLst.Item(0).Point) = True Then IsClosed = True
    End Function

    ''' <summary>
    ''' There is no tolerance: any Z difference, however small, returns False. Empty and
    ''' single-vertex lists return True.
    ''' </summary>
    Public Function IsFlat(VtxLst As List(Of Vertex3d)) As Boolean
        '###############################################################################################
        'Fast way to check if all points in a polyline are at the same elevation.
        'If all points have the same elevation, TRUE is found.  
        'If even one point has a different elevation, FALSE is found
        '###############################################################################################
        Dim allEqual As Boolean = True
        If VtxLst.Count > 1 Then
            Dim ptElev As New Point3d
            Dim currElev As New Double
            ptElev = VtxLst.Item(0).Point
            currElev = ptElev.Z
            For Each vtx As Vertex3d In VtxLst
                ptElev = vtx.Point
                If Math.Abs(ptElev.Z - currElev) > 0 Then
                    allEqual = False
                    Exit For
                End If
            Next
        End If
        Return allEqual
    End Function

    ''' <summary>
    ''' Measures an open length, so the last vertex's bulge and the closing segment are not counted,
    ''' unlike in Area. Fewer than two vertices give 0.
    ''' </summary>
    Public Function Length(ByVal VtxLst As List(Of Vertex3d)) As Double

        Dim Dist As Double = 0
        For J As Integer = 0 To VtxLst.Count - 2
            'Add the length
            Dim ActDis = SupGenMath.Distance(VtxLst(J).Point, VtxLst(J + 1).Point, False)
            If VtxLst(J).Bulge = 0 Then
                Dist += ActDis
            Else
                ' Convert Bulge to radians
                Dim BlgAngRad As Double = Math.Atan(Math.Abs(VtxLst(J).Bulge)) * 4
                'Compute Radius
                Dim Radius As Double = Math.Abs(ActDis / 2 / Math.Sin(Math.Atan(Math.Abs(VtxLst(J).Bulge)) * 2))
                Dist += BlgAngRad * Radius
            End If
        Next
        Return Dist
    End Function

    ''' <summary>
    ''' Returns a list of positions from a Vertex3D list
    ''' </summary>
    ''' <param name="VtxLst"></param>
    ''' <returns></returns>
    Public Function Points(VtxLst As List(Of Vertex3d)) As List(Of Point3d)
        Points = New List(Of Point3d)
        For Each Vtx As Vertex3d In VtxLst
            Points.Add(Vtx.Point)
        Next
    End Function

    Public Sub PurgeDups(ByRef VtxLst As List(Of Vertex3d))
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Purges the duplicate (contiguous) vertices in the input Vertex3d list
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If VtxLst.Count > 1 Then
            Dim FstVtx(0) As Vertex3d
            FstVtx(0) = VtxLst(0)
            Dim newVtxLst As New List(Of Vertex3d)(FstVtx)
            For idx As Integer = 1 To VtxLst.Count - 1
                If VtxLst(idx).Equals(newVtxLst(newVtxLst.Count - 1)) = False Then
                    newVtxLst.Add(VtxLst(idx))
                End If
            Next
            ' Because VtxLst is ByRef, the caller's variable gets the new list; other references
            ' to the old list are unchanged.
            VtxLst = newVtxLst
        End If
    End Sub

    ''' <summary>
    ''' The last vertex's bulge is ignored. Every vertex in the result has bulge 0 and Type 0, and
    ''' the caller's variable is replaced with a new list. An empty list throws.
    ''' </summary>
    Public Sub RemoveArcs(ByRef VtxLst As List(Of Vertex3d), ByVal MidOrd As Double)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Divides each vertex segment with a bulge into straight
        ' segments following the middle ordinate tolerance.
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim ptlLst As New List(Of Point3d)
        For idx As Integer = 0 To VtxLst.Count - 2
            If VtxLst(idx).Bulge <> 0 Then
                Dim begPt As Point3d = VtxLst(idx + 0).Point
                Dim endPt As Point3d = VtxLst(idx + 1).Point
                ptlLst.Add(begPt)
                Using GncX As ToolPac.GenCurve = New ToolPac.GenCurve(begPt, endPt, VtxLst(idx).Bulge)
                    Using Arc As New Teigha.Geometry.CircularArc3d(GncX.BegPnt, GncX.ArcMid, GncX.EndPnt)
                        Dim ptfrArc As List(Of Point3d) = SupExtCircularArc.Points(Arc, MidOrd)
                        For Each ptl As Point3d In ptfrArc
                            ptlLst.Add(ptl)
                        Next
                    End Using
                End Using
                If ptlLst.Contains(endPt) = False Then
                    ptlLst.Add(endPt)
                End If
            Else
                ' A straight-segment start point already anywhere in the list is skipped, not only
                ' an adjacent repeat.
                If ptlLst.Contains(VtxLst(idx).Point) = False Then
                    ptlLst.Add(VtxLst(idx).Point)
                End If
            End If
        Next
        ptlLst.Add(VtxLst(VtxLst.Count - 1).Point)
        VtxLst = New List(Of Vertex3d)
        For Each ptl As Point3d In ptlLst
            VtxLst.Add(New Vertex3d(ptl))
        Next
    End Sub

    ''' <summary>
    ''' Changes the Vertex3d objects in place, so every list holding them sees the change. Bulges
    ''' are left as they are: a bulge depends only on the included angle, which uniform scaling
    ''' keeps.
    ''' </summary>
    Public Sub Scale(ByRef VtxLst As List(Of Vertex3d), ByVal BasPnt As Point3d, ByVal SclFac As Double)
        Dim Dir, Dis, SpaTar As Double
        For idx As Integer = 0 To VtxLst.Count - 1
            Dim currVtx As Vertex3d = VtxLst.Item(idx)
            Dir = Azimuth(BasPnt, currVtx.Point)
            Dis = Distance(BasPnt, currVtx.Point, False)
            SpaTar = Dis * SclFac
            Dim XfmPnt As Point3d = PntPolar(BasPnt, Dir, SpaTar, Double.MinValue)
            VtxLst.Item(idx).Point = XfmPnt

        Next
    End Sub

    ''' <summary>
    ''' Bulges and Types are dropped.
    ''' </summary>
    Public Function ToCollection(ByVal VtxLst As List(Of Vertex3d)) As Point3dCollection
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Converts a Vertex3d list into a Point3dCollection object.
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim newPntCol As Point3dCollection = New Point3dCollection
        For Each vtx As Vertex3d In VtxLst
            newPntCol.Add(vtx.Point)
        Next
        Return newPntCol
    End Function

End Module
