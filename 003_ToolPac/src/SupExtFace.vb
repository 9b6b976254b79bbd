' Extension methods that measure and edit AutoCAD Face objects, whose four corners are read and
' written through GetVertexAt and SetVertexAt. UniquePoints is the shared step: it collects the
' four corners and purges duplicates, and IsTriangle, Area3D, Average, Centroid, Normal, Slope and
' IsClockwise branch on whether three distinct points remain. Area3D for four distinct corners
' calls SubDivide, which returns a grid of new Face objects that the caller must dispose.
' Direction chains Centroid and Normal into SupGenMath.Azimuth. Flatten and Reverse change the
' face's vertices in place, so later measurements see the edited corners.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Public Module SupExtFace


    '----------------------------------------------------------------------------
    'Sub-Division Example
    '-------------------------------------
    '      E(1,0)    
    '                                     F2_4
    '                               F2_3  
    '                        F2_2 
    '                  F2_1
    '    F1_9   F1_8    
    '
    '                                     F2_4
    '                               F2_3  
    '                        F2_2 
    '                  F2_1
    '    F1_9   F1_8    
    '
    '                                     F2_4
    '                               F2_3  
    '                        F2_2 
    '                  F2_1
    '    F1_9   F1_8    
    '
    '      C(0,0)                        D(1,0)
    '-------------------------------------

    <System.Runtime.CompilerServices.Extension()> _
    Public Function Area2D(ByVal FacObj As Face) As Double

        ' The quad is split along the 0-2 diagonal into triangles 0-1-2 and 0-2-3. For a
        ' three-sided face the repeated corner makes one of the two triangles degenerate.
        Dim Tri3D_one As New Triangle(FacObj.GetVertexAt(0), FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), 0)
        Dim Tri3D_two As New Triangle(FacObj.GetVertexAt(0), FacObj.GetVertexAt(2), FacObj.GetVertexAt(3), 0)

        Return Tri3D_one.Area2D + Tri3D_two.Area2D

    End Function
    <System.Runtime.CompilerServices.Extension()> _
       Public Function Area3D(ByVal FacObj As Face) As Double

        Dim area As Double = 0.0
        Dim vertpntlist As List(Of Point3d) = SupExtFace.UniquePoints(FacObj)
        ' Three distinct corners give a single triangle. Four give the subdivided quad. Fewer than
        ' three distinct corners fall through, and the result is 0.
        If vertpntlist.Count = 3 Then
            Dim t As New Triangle(vertpntlist(0), vertpntlist(1), vertpntlist(2), 0)
            area = t.Area3D
        ElseIf vertpntlist.Count = 4 Then
            ' The 100 by 100 grid yields 10,000 small faces, each split into two triangles. Each
            ' small face is nearly planar, so the sum follows the surface between a warped quad's
            ' edges instead of depending on which diagonal is used.
            Dim FacLst As List(Of Face) = SubDivide(FacObj, 100)
            For Each f As Face In FacLst
                Dim Tri3D_one As New Triangle(f.GetVertexAt(0), f.GetVertexAt(1), f.GetVertexAt(2), 0)
                Dim Tri3D_two As New Triangle(f.GetVertexAt(0), f.GetVertexAt(2), f.GetVertexAt(3), 0)
                area += Tri3D_one.Area3D + Tri3D_two.Area3D
            Next
            ' The faces from SubDivide are new objects that are not added to any database, so this
            ' method disposes them once the sum is done.
            For Each f As Face In FacLst
                f.Dispose()
            Next

        End If
        Return area

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function Average(ByVal FacObj As Face) As Double

        Dim avg As Double

        If SupExtFace.IsTriangle(FacObj) = True Then
            Dim VertLst As List(Of Point3d) = SupExtFace.UniquePoints(FacObj)
            ' Only distinct corners are averaged, so a repeated corner is not weighted twice.
            ' Example: Z values 0, 0, 3 with the 3 repeated give 1 here, not 1.5.
            avg = (VertLst(0).Z + VertLst(1).Z + VertLst(2).Z) / 3
        Else
            avg = (FacObj.GetVertexAt(0).Z + FacObj.GetVertexAt(1).Z + FacObj.GetVertexAt(2).Z + FacObj.GetVertexAt(3).Z) / 4
        End If

        Return avg

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function Centroid(ByVal FacObj As Face) As Point3d

        Dim pntCentrd As Point3d
        If SupExtFace.IsTriangle(FacObj) = True Then
            Dim VertLst As List(Of Point3d) = SupExtFace.UniquePoints(FacObj)
            Dim Xavg As Double = (VertLst(0).X + VertLst(1).X + VertLst(2).X) / 3
            Dim Yavg As Double = (VertLst(0).Y + VertLst(1).Y + VertLst(2).Y) / 3
            Dim Zavg As Double = (VertLst(0).Z + VertLst(1).Z + VertLst(2).Z) / 3
            pntCentrd = New Point3d(Xavg, Yavg, Zavg)
        Else
            ' Point3d is a structure, so Nothing returns its default value, the origin (0,0,0).
            ' Four-sided faces therefore get no real centroid.
            Return Nothing
        End If

        Return pntCentrd

    End Function


    <System.Runtime.CompilerServices.Extension()> _
    Public Function Direction(ByVal FacObj As Face) As Double

        Dim pntM As Point3d = SupExtFace.Centroid(FacObj)
        ' The normal has unit length, so pntM2 lies one unit from the centroid along it. For a
        ' four-sided face both the centroid and the normal are zero, so both points sit at the
        ' origin.
        Dim pntM2 As Point3d = pntM.Add(SupExtFace.Normal(FacObj))
        Return SupGenMath.Azimuth(pntM, pntM2)

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Flatten(ByRef FacObj As Face, ByVal SetElv As Double)

        Dim PntOrig As Point3d, PntNew As Point3d
        ' All four slots are written, including a repeated corner, so the face keeps its vertex
        ' pattern and only the elevations change.
        For i As Integer = 0 To 3
            PntOrig = FacObj.GetVertexAt(i)
            PntNew = New Point3d(PntOrig.X, PntOrig.Y, SetElv)
            FacObj.SetVertexAt(i, PntNew)
        Next

    End Sub

    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsClockwise(ByVal FacObj As Face) As Boolean

        Dim VertList As List(Of Point3d) = SupExtFace.UniquePoints(FacObj)
        Return VertList.Clockwise

    End Function

    <System.Runtime.CompilerServices.Extension()> _
   Public Function IsTriangle(ByVal FacObj As Face) As Boolean

        Dim VertLst As List(Of Point3d) = SupExtFace.UniquePoints(FacObj)
        ' A three-sided face stores one corner twice, so it leaves three points after the purge.
        Return VertLst.Count = 3

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function Lengths2D(ByVal FacObj As Face, Optional ByVal IncZer As Boolean = False) As List(Of Double)

        Dim L As New List(Of Double)
        Dim d As Double
        ' The trailing 0 closes the loop, so the pairs taken are 0-1, 1-2, 2-3 and 3-0.
        Dim Cnt As New List(Of Integer)(New Integer() {0, 1, 2, 3, 0})
        ' The edges measured are 0-1, 1-2, 2-3 and 3-0. Zero-length edges from repeated
        ' vertices are dropped unless IncZer is set.
        For i As Integer = 0 To Cnt.Count - 2
            d = SupGenMath.Distance(FacObj.GetVertexAt(Cnt(i)), FacObj.GetVertexAt(Cnt(i + 1)), False)
            If d > 0 Then
                L.Add(d)
            Else
                If IncZer = True Then L.Add(d)
            End If
        Next

        Return L

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function Normal(ByVal FacObj As Face) As Vector3d

        Dim vNrm As New Vector3d

        If SupExtFace.IsTriangle(FacObj) = True Then
            Dim VertLst As List(Of Point3d) = SupExtFace.UniquePoints(FacObj)
            ' a, b and c are the components of the cross product (v1 - v0) x (v2 - v0). Example:
            ' v0(0,0,0), v1(1,0,0), v2(0,1,0) give (0,0,1), so an anticlockwise plan order points
            ' the normal up.
            Dim a As Double = (VertLst(1).Y - VertLst(0).Y) * (VertLst(2).Z - VertLst(0).Z) - (VertLst(2).Y - VertLst(0).Y) * (VertLst(1).Z - VertLst(0).Z)
            Dim b As Double = (VertLst(1).Z - VertLst(0).Z) * (VertLst(2).X - VertLst(0).X) - (VertLst(2).Z - VertLst(0).Z) * (VertLst(1).X - VertLst(0).X)
            Dim c As Double = (VertLst(1).X - VertLst(0).X) * (VertLst(2).Y - VertLst(0).Y) - (VertLst(2).X - VertLst(0).X) * (VertLst(1).Y - VertLst(0).Y)
            ' If the three points are collinear, d is 0 and the Double divisions below produce NaN
            ' components.
            Dim d As Double = (a ^ 2 + b ^ 2 + c ^ 2) ^ 0.5
            a = a / d
            b = b / d
            c = c / d
            vNrm = New Vector3d(a, b, c)
        End If

        ' A four-sided face skips the calculation and returns the zero vector.
        Return vNrm

    End Function

    <System.Runtime.CompilerServices.Extension()> _
Public Function Perimeter2D(ByVal FacObj As Face) As Double

        Dim d As Double = 0.0
        ' The four edges are always summed. For a three-sided face the repeated corner adds one
        ' zero-length edge, so the total equals the triangle's perimeter.
        d += SupGenMath.Distance(FacObj.GetVertexAt(0), FacObj.GetVertexAt(1), False)
        d += SupGenMath.Distance(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), False)
        d += SupGenMath.Distance(FacObj.GetVertexAt(2), FacObj.GetVertexAt(3), False)
        d += SupGenMath.Distance(FacObj.GetVertexAt(3), FacObj.GetVertexAt(0), False)

        Return d

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function Perimeter3D(ByVal FacObj As Face) As Double

        Dim d As Double = 0.0
        ' These are the same four edges as Perimeter2D, with the Distance flag set to True.
        d += SupGenMath.Distance(FacObj.GetVertexAt(0), FacObj.GetVertexAt(1), True)
        d += SupGenMath.Distance(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), True)
        d += SupGenMath.Distance(FacObj.GetVertexAt(2), FacObj.GetVertexAt(3), True)
        d += SupGenMath.Distance(FacObj.GetVertexAt(3), FacObj.GetVertexAt(0), True)

        Return d

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function Points(ByVal FacObj As Face) As List(Of Point3d)

        Dim pntList As New List(Of Point3d)
        ' Repeated corners are kept, so the list always has four entries, unlike UniquePoints.
        For j As Integer = 0 To 3
            pntList.Add(FacObj.GetVertexAt(j))
        Next

        Return pntList

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Reverse(ByVal FacObj As Face)

        Dim pntLst As New List(Of Point3d)

        For i As Integer = 0 To 3
            pntLst.Add(FacObj.GetVertexAt(i))
        Next
        ' Reversing the list maps corner order 0,1,2,3 to 3,2,1,0, which flips the winding and
        ' therefore the sign of Normal and the result of IsClockwise.
        pntLst.Reverse()
        For i As Integer = 0 To 3
            FacObj.SetVertexAt(i, pntLst(i))
        Next

    End Sub

    <System.Runtime.CompilerServices.Extension()> _
   Public Function Slope(ByVal FacObj As Face) As Double

        Dim VertLst As List(Of Point3d) = SupExtFace.UniquePoints(FacObj)
        If VertLst.Count = 3 Then
            Dim a As Double = (VertLst(1).Y - VertLst(0).Y) * (VertLst(2).Z - VertLst(0).Z) - (VertLst(2).Y - VertLst(0).Y) * (VertLst(1).Z - VertLst(0).Z)
            Dim b As Double = (VertLst(1).Z - VertLst(0).Z) * (VertLst(2).X - VertLst(0).X) - (VertLst(2).Z - VertLst(0).Z) * (VertLst(1).X - VertLst(0).X)
            Dim c As Double = (VertLst(1).X - VertLst(0).X) * (VertLst(2).Y - VertLst(0).Y) - (VertLst(2).X - VertLst(0).X) * (VertLst(1).Y - VertLst(0).Y)
            ' The value is the horizontal length of the normal over its vertical part, times 100,
            ' which gives a grade in percent. Example: v0(0,0,0), v1(1,0,0), v2(0,1,0.5) give a=0,
            ' b=-0.5, c=1, so the result is 50. A clockwise order makes c, and so the result,
            ' negative. A vertical face gives c=0. Four-sided faces return 0.
            Return 100.0 * ((a ^ 2 + b ^ 2) ^ 0.5 / c)
        Else
            Return 0.0
        End If

    End Function

    '------------------------------------------
    'SUB-DIVIDE
    'Given an original face (4 sides) the Sub Divide function will
    '   breaks it down into smaller 4 sided faces
    'Takes FacObj & number of divisions (i.e. 100)
    <System.Runtime.CompilerServices.Extension()> _
    Public Function SubDivide(ByVal FacObj As Face, Optional ByVal NumDiv As Integer = 100) As List(Of Face)

        Dim FaceLst As New List(Of Face)
        Dim ptsAlongE_F As New List(Of Point3d)
        ' Points are stepped from corner 1 toward corner 2 in d/NumDiv increments. The loop stops
        ' once NumDiv+1 points exist, so the last point reaches corner 2.
        Dim d As Double = SupGenMath.Distance(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), False)  ' 'Easier to work with a limited number of points instead of a large amount...
        Dim dInc As Double = d / NumDiv
        Dim dWk As Double = 0.0
        Do
            ptsAlongE_F.Add(SupGenMath.PntOnLine(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), dWk))
            dWk += dInc
        Loop Until ptsAlongE_F.Count > NumDiv

        Dim ptsAlongC_D As New List(Of Point3d)
        ' The opposite side runs from corner 0 to corner 3 with the same point count. Row iMain on
        ' each side therefore pairs up by index.
        d = SupGenMath.Distance(FacObj.GetVertexAt(0), FacObj.GetVertexAt(3), False)  ' 'Easier to work with a limited number of points instead of a large amount...
        dInc = d / NumDiv
        dWk = 0.0
        Do
            ptsAlongC_D.Add(SupGenMath.PntOnLine(FacObj.GetVertexAt(0), FacObj.GetVertexAt(3), dWk))
            dWk += dInc
        Loop Until ptsAlongC_D.Count > NumDiv

        ' VB bounds are inclusive, so the grid holds (NumDiv+1)^2 points: 10,201 for 100. The
        ' points are stored as Object and converted when passed to SetVertexAt.
        Dim intPt(NumDiv, NumDiv) As Object
        Dim ptE1, ptF1 As Point3d
        ' Both loops above always produce NumDiv+1 points, so this check holds for any NumDiv of
        ' at least 1.
        If ptsAlongC_D.Count = ptsAlongE_F.Count Then
            For iMain As Integer = 0 To ptsAlongC_D.Count - 1
                ptE1 = ptsAlongC_D(iMain)
                ptF1 = ptsAlongE_F(iMain)
                d = SupGenMath.Distance(ptE1, ptF1, False)  ' 'Easier to work with a limited number of points instead of a large amount...
                dInc = d / NumDiv
                dWk = 0.0
                Dim iSub As Integer = 0
                Do
                    ' Each rung between the paired side points is split into NumDiv equal steps.
                    ' iSub 0 lies on the corner 0-3 side and iSub NumDiv lies on the corner 1-2
                    ' side.
                    intPt(iMain, iSub) = SupGenMath.PntOnLine(ptE1, ptF1, dWk)
                    dWk += dInc
                    iSub += 1
                Loop Until iSub > NumDiv
            Next

        End If

        Dim FacMakeSmallers As Face, facPnt As Point3d
        ' Each grid cell becomes one face, giving NumDiv^2 faces. A NumDiv of 0 leaves the loops
        ' empty and returns an empty list.
        For iMain As Integer = 0 To NumDiv - 1
            For iSub As Integer = 0 To NumDiv - 1
                FacMakeSmallers = New Face()
                ' The cell corners are ordered (i,j), (i,j+1), (i+1,j+1), (i+1,j), which follows
                ' the same winding as the original corners 0, 1, 2, 3.
                FacMakeSmallers.SetVertexAt(0, intPt(iMain + 0, iSub + 0))
                FacMakeSmallers.SetVertexAt(1, intPt(iMain + 0, iSub + 1))
                FacMakeSmallers.SetVertexAt(2, intPt(iMain + 1, iSub + 1))
                FacMakeSmallers.SetVertexAt(3, intPt(iMain + 1, iSub + 0))
                FaceLst.Add(FacMakeSmallers)
            Next
        Next

        Return FaceLst

    End Function


    <System.Runtime.CompilerServices.Extension()> _
    Public Function UniquePoints(ByVal FacObj As Face) As List(Of Point3d)

        Dim pntList As New List(Of Point3d)
        For i As Integer = 0 To 3
            pntList.Add(FacObj.GetVertexAt(i))
        Next
        ' PurgeDups edits pntList in place, so the returned list can have fewer than four points.
        Call SupExtPoint3d.PurgeDups(pntList, False)
        Return pntList

    End Function


End Module
