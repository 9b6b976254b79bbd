Imports Teigha.Geometry
Imports Teigha.DatabaseServices
''' <summary>
''' Incremental Delaunay triangulation (Bowyer-Watson) using a supertriangle.
''' </summary>
Public Module Triangulation
#Region "Triangulation - Triangulation Procedures"
   ''' <summary> Creates a triangle list based on the given point list.  This procedure 
   ''' computes the indexes for triangulation and simply
   ''' creates the respective triangle.</summary>
   ''' <param name="PntLst">         Point list used for triangulation.</param>
   ''' <param name="IsPoly">         Indicates whether the triangles should be enclosed by the points
   ''' defined by the point list.  Some surfaces allow for triangle to be outside this polygon (design 
   ''' purposes) others do not.  If the points are collected from the field and define an area then
   ''' the points do not allow triangles outside of the point region.</param>
   ''' <returns> Returns a triangle list based on triangulation.</returns>
   Public Function Triangulate(PntLst As List(Of Point3d), Optional IsPoly As Boolean = True) As List(Of Triangle)

      Dim CmpLen As Integer = PntLst.Count
      Dim NewLst As New List(Of Point3d)(PntLst.ToArray)
      PurgeDups(NewLst, False)
      CmpLen = NewLst.Count

      Dim nv As UInt32 = CType(NewLst.Count, UInt32)
      Dim nt, j, complete As UInt32
      Dim tri, i As Integer
      ' Storage has a fixed capacity and never grows. Since VB declares upper bounds, 100 points
      ' give 401 triangle slots and 501 edge slots.
      Dim V1(nv * 4) As UInt32
      Dim V2(nv * 4) As UInt32
      Dim V3(nv * 4) As UInt32
      Dim xc(nv * 4) As Double
      Dim yc(nv * 4) As Double
      Dim r(nv * 4) As Double
      Dim Ed1(nv * 5) As Integer
      Dim Ed2(nv * 5) As Integer

      'Creates a super-solution of sufficient size to include all given nodes.
      Dim Ext As Extents3d = Extents(NewLst)
      Dim Cen As Point3d = Center(Ext)
      ' The supertriangle lies far outside the data. For example, width 10 and height 20 give
      ' vertices at centre X - 2800 and X + 2800, Y - 1600, and a top vertex at Y + 3100.
      NewLst.Add(New Point3d(Cen.X - 90 * (Ext.Width + Ext.Height) - 100, Cen.Y - 50 * (Ext.Width + Ext.Height) - 100, 0))
      V1(0) = NewLst.Count - 1
      NewLst.Add(New Point3d(Cen.X + 90 * (Ext.Width + Ext.Height) + 100, Cen.Y - 50 * (Ext.Width + Ext.Height) - 100, 0))
      V2(0) = NewLst.Count - 1
      NewLst.Add(New Point3d(Cen.X, Cen.Y + 100 * (Ext.Width + Ext.Height + 1), 0))
      V3(0) = NewLst.Count - 1
      nt = 1

      ' r holds the squared radius, which is why the containment test compares against squared
      ' distance.
      CircumCircle(NewLst.Item(V1(0)), NewLst.Item(V2(0)), NewLst.Item(V3(0)), xc(0), yc(0), r(0))
      Dim FltXLoc As Double, DiffX As Double, DiffY As Double, DistSq As Double
      For i = 0 To CmpLen - 1
         tri = 0
         j = 0
         FltXLoc = NewLst.Item(i).X
         Dim FltYLoc As Double = NewLst.Item(i).Y

         ' Every triangle whose circumcircle contains the point is removed and its edges are
         ' collected. Removal swaps in the last triangle and steps tri back, so the moved triangle
         ' is tested too.
         Do While (tri < nt)
            DiffX = xc(tri) - FltXLoc
            DiffY = yc(tri) - FltYLoc
            DistSq = DiffX * DiffX + DiffY * DiffY
            If (DistSq < r(tri)) Then
               Ed1(j) = CInt(V1(tri)) : Ed2(j) = CInt(V2(tri))
               j = j + 1
               Ed1(j) = CInt(V2(tri)) : Ed2(j) = CInt(V3(tri))
               j = j + 1
               Ed1(j) = CInt(V3(tri)) : Ed2(j) = CInt(V1(tri))
               j = j + 1
               nt = nt - 1 : V1(tri) = V1(nt) : V2(tri) = V2(nt) : V3(tri) = V3(nt)
               xc(tri) = xc(nt) : yc(tri) = yc(nt) : r(tri) = r(nt) : tri = tri - 1
            End If
            tri = tri + 1
         Loop
         ' Edges shared by two removed triangles appear twice with opposite direction and cancel
         ' out. The survivors outline the cavity.
         For tri = 0 To CInt(j) - 2
            For k As Integer = (tri + 1) To j - 1
               If (Ed1(tri) = Ed2(k) AndAlso Ed2(tri) = Ed1(k)) Then
                  Ed1(tri) = -1 : Ed2(tri) = -1 : Ed1(k) = -1 : Ed2(k) = -1
               End If
            Next
         Next
         For tri = 0 To CInt(j) - 1
            If (Ed1(tri) >= 0 AndAlso Ed2(tri) >= 0) Then
               ' The cavity is refilled by joining the new point to each surviving edge.
               V1(nt) = CUInt(Ed1(tri)) : V2(nt) = CUInt(Ed2(tri)) : V3(nt) = CUInt(i)
               If (Not (CircumCircle(NewLst.Item(V1(nt)), NewLst.Item(V2(nt)), NewLst.Item(V3(nt)), xc(nt), yc(nt), r(nt)))) Then
                  complete = complete + 1
               End If
               nt = nt + 1
            End If
         Next
      Next

      i = 0
      Do While (i < nt)
         'Checks for and removes triangles with a supertriangle vertex.
         If (V1(i) >= CmpLen OrElse V2(i) >= CmpLen OrElse V3(i) >= CmpLen) Then
            nt = nt - 1 : V1(i) = V1((nt)) : V2(i) = V2((nt)) : V3(i) = V3((nt))
            xc(i) = xc(nt) : yc(i) = yc(nt) : r(i) = r(nt) : i = i - 1
         End If
         i = i + 1
      Loop
      'Creates Triangle list and only returns list of triangle enclosed by given polygon.
      Dim TriLst As New List(Of Triangle)
      ' nt is unsigned, so nt - 1 at zero would overflow. The guard avoids that.
      If (nt > 0) Then
         For t As UInt32 = 0 To nt - 1
            Dim EncTri As Boolean = True
            Dim PntA As Point3d = NewLst.Item(CInt(V1(t)))
            Dim PntB As Point3d = NewLst.Item(CInt(V2(t)))
            Dim PntC As Point3d = NewLst.Item(CInt(V3(t)))
            Dim CurTri As New Triangle(PntA, PntB, PntC, 0)
            If IsPoly Then
               ' Only the triangle's centre is tested against the original point list.
               EncTri = Encloses(PntLst, CurTri.Center)
            End If
            If EncTri Then TriLst.Add(CurTri)
         Next t
      End If

      Return TriLst
   End Function
   Private Function CircumCircle(P1 As Point3d, P2 As Point3d, P3 As Point3d, ByRef xc As Double, ByRef yc As Double, ByRef r As Double) As Boolean
      'Calculates if three point create a circle and sets the completed circle paramenters.
      Dim IsVld As Boolean = True
      Dim m1 As Double = Math.Abs(P1.Y - P2.Y)
      Dim m2 As Double = Math.Abs(P2.Y - P3.Y)
      ' The 1e-6 tests keep the code from dividing by a zero Y difference. A horizontal edge has a
      ' vertical bisector, so the centre X is that edge's midpoint.
      If (m1 < 0.000001 AndAlso m2 < 0.000001) Then
         'Horizontal lines.
         IsVld = False
         xc = P1.X
         yc = P1.Y
         r = Double.MaxValue
      ElseIf (m1 < 0.000001) Then
         'First Line horizontal.
         Dim m2z As Double = -(P3.X - P2.X) / (P3.Y - P2.Y)
         Dim MidX1 As Double = (P2.X + P3.X) / 2.0
         Dim Midy1 As Double = (P2.Y + P3.Y) / 2.0
         xc = (P2.X + P1.X) / 2.0
         yc = m2z * (xc - MidX1) + Midy1
      ElseIf (m2 < 0.000001) Then
         'Second Line horizontal.
         Dim m1z As Double = -(P2.X - P1.X) / (P2.Y - P1.Y)
         Dim MidX1 As Double = (P1.X + P2.X) / 2.0
         Dim Midy1 As Double = (P1.Y + P2.Y) / 2.0
         xc = (P3.X + P2.X) / 2.0
         yc = m1z * (xc - MidX1) + Midy1
      Else
         'Neither line horizontal.
         Dim m1z As Double = -(P2.X - P1.X) / (P2.Y - P1.Y)
         Dim m2z As Double = -(P3.X - P2.X) / (P3.Y - P2.Y)
         ' Parallel bisectors mean the three points are collinear and have no finite circle.
         If (Math.Abs(m1z - m2z) < 0.000001) Then
            IsVld = False
            xc = P1.X
            yc = P1.Y
            r = Double.MaxValue
         Else
            Dim MidX1 As Double = (P1.X + P2.X) / 2.0
            Dim MidX2 As Double = (P2.X + P3.X) / 2.0
            Dim MidY1 As Double = (P1.Y + P2.Y) / 2.0
            Dim MidY2 As Double = (P2.Y + P3.Y) / 2.0
            ' This is where the two perpendicular bisectors y = m1z(x - MidX1) + MidY1 and y =
            ' m2z(x - MidX2) + MidY2 intersect.
            xc = (m1z * MidX1 - m2z * MidX2 + MidY2 - MidY1) / (m1z - m2z)
            yc = m1z * (xc - MidX1) + MidY1
         End If
      End If
      If IsVld Then
         Dim DiffX As Double = P2.X - xc
         Dim DiffY As Double = P2.Y - yc
         r = DiffX * DiffX + DiffY * DiffY
      End If
      Return IsVld
   End Function
#End Region
End Module
