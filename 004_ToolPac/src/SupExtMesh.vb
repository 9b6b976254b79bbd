Imports Autodesk.AutoCAD.Colors

Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.AutoCAD.Geometry

Public Module SupExtMesh

    ''' <summary>
    ''' Returns a list of triangles for analysis...
    ''' </summary>
    ''' <param name="MesObj">The polyface mesh to be interrogeted</param>
    ''' <returns> The list of triangles representing the dimensioned face...</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Triangles(ByVal MesObj As PolyFaceMesh) As List(Of Triangle)
        Triangles = New List(Of Triangle)
        Dim VrtLst As New Point3dCollection
        ' Polyface mesh vertices come before the face records, so VrtLst is complete when the
        ' first face is read.
        For Each Vid As ObjectId In MesObj
            Dim DbbObj = Vid.GetObject(OpenMode.ForRead)
            If TypeOf (DbbObj) Is PolyFaceMeshVertex Then
                Dim PfmVtx = DirectCast(DbbObj, PolyFaceMeshVertex)
                VrtLst.Add(PfmVtx.Position)
            ElseIf TypeOf (DbbObj) Is FaceRecord Then
                Dim TgtPnts = New Point3dCollection
                Dim PfmFac = DirectCast(DbbObj, FaceRecord)
                For Idx As Short = 0 To 3
                    Dim VrtIdx = PfmFac.GetVertexAt(Idx)
                    ' Face indices are 1-based, a negative index marks an invisible edge, and 0
                    ' marks an unused corner. Faces with fewer than three corners add nothing.
                    If Not VrtIdx = 0 Then
                        TgtPnts.Add(VrtLst(Math.Abs(VrtIdx) - 1))
                    End If
                Next
                If TgtPnts.Count = 3 Then
                    Triangles.Add(New Triangle(TgtPnts(0), TgtPnts(1), TgtPnts(2)))
                ElseIf TgtPnts.Count = 4 Then
                    Triangles.Add(New Triangle(TgtPnts(0), TgtPnts(1), TgtPnts(2)))
                    Triangles.Add(New Triangle(TgtPnts(0), TgtPnts(2), TgtPnts(3)))
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns a list of triangles for analysis...
    ''' </summary>
    ''' <param name="MesObj">The polygon mesh to be interrogeted</param>
    ''' <returns> The list of triangles representing the dimensioned face...</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Triangles(ByVal MesObj As PolygonMesh) As List(Of Triangle)
        Triangles = New List(Of Triangle)
        Dim VrtLst As New List(Of Point3d)
        ' Only unsmoothed meshes are read. Any other type gives an empty list, as does a vertex
        ' count other than MSize times NSize.
        If MesObj.PolyMeshType = PolyMeshType.SimpleMesh Then
            For Each Vid As ObjectId In MesObj
                Dim Ent As Entity = Vid.GetObject(OpenMode.ForRead)
                If TypeOf (Ent) Is PolygonMeshVertex Then
                    Dim Pmv As PolygonMeshVertex = DirectCast(Ent, PolygonMeshVertex)
                    VrtLst.Add(Pmv.Position)
                End If
            Next
            Dim Sjx = 0
            Dim Mvt = MesObj.NSize
            Dim Msz = MesObj.MSize
            Dim Nsz = MesObj.NSize
            If VrtLst.Count = Nsz * Msz Then
                For Y = 0 To Msz - 2
                    ' Vertices are stored row by row with NSize per row, so Mvt is the row stride.
                    ' Example: NSize 3 and MSize 2 give two cells, and the first cell yields
                    ' triangles (1,0,3) and (1,3,4).
                    For X = 0 To Nsz - 2
                        Dim Tri1 As New Triangle
                        With Tri1
                            .PointA = VrtLst(Sjx + (X + 1))
                            .PointB = VrtLst(Sjx + (X + 0))
                            .PointC = VrtLst(Sjx + (X + 0) + Mvt)
                        End With
                        Triangles.Add(Tri1)
                        Dim Tri2 As New Triangle
                        With Tri2
                            .PointA = VrtLst(Sjx + (X + 1))
                            .PointB = VrtLst(Sjx + (X + 0 + Mvt))
                            .PointC = VrtLst(Sjx + (X + 1 + Mvt))
                        End With
                        Triangles.Add(Tri2)
                    Next
                    Sjx += Mvt
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Applies a different formtype on mesh in the plant view...
    ''' A Mesh was designed to represent a 2D plan surface.   To avoid
    ''' improper modelling for the purpose of the application...
    ''' </summary>
    ''' <param name="MesObj">The mesh object that is goiing to convert from a 2D plan
    ''' to a 3D object that contains a valid x,y and z coordinates from each valid Point...</param>
    ''' <param name="PntLst">The list of discreet points that are going to be run through the
    ''' Delunay algorithm...</param>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub ApplyOrtho(ByVal MesObj As SubDMesh, ByVal PntLst As List(Of Point3d))
        ' Get the extents of the points so we can orthogonalize...
        Dim Ext = SupExtPoint3d.Extents(PntLst)
        ' Face indices are positions in TmpLst but are applied to PntLst, so these helpers must
        ' keep the point count and order.
        Dim TmpLst As New List(Of Point3d)(PntLst.ToArray)
        ' Assign points to be moved over to the origin...
        Dim Mvc = Ext.MinPoint.GetVectorTo(New Point3d)
        ' Assign the original to be flattened...
        TmpLst = SupExtPoint3d.Moved(SupExtPoint3d.Rounded(SupExtPoint3d.Flattened(TmpLst, 0), 2), Mvc)
        Dim Fcr = New Int32Collection(MeshIndex(TmpLst).ToArray)
        MesObj.SetSubDMesh(SupExtPntCollection.ToCollection(PntLst), Fcr, 0)
    End Sub

    ''' <summary>
    '''  Flattens the mesh to a selected z value...
    ''' </summary>
    ''' <param name="MesObj">The original mesh</param>
    ''' <param name="NewElv">The new elevation to flatten the mesh to</param>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub Flatten(ByVal MesObj As SubDMesh, ByVal NewElv As Double)
        ' The face array is reused, so the vertex count and order must stay the same after
        ' flattening.
        Dim Fcr = MesObj.FaceArray
        Dim Vrt = SupExtPntCollection.ToList3D(MesObj.Vertices)
        Vrt = SupExtPoint3d.Flattened(Vrt, NewElv)
        MesObj.SetSubDMesh(SupExtPntCollection.ToCollection(Vrt), Fcr, 0)
    End Sub

    ''' <summary>
    ''' Extracts the faces from the SubDMesh as it sauve into a list
    ''' of faces with the property set as the MSH...
    ''' </summary>
    ''' <param name="MesObj">The Mesh to be interrogated...</param>
    ''' <returns>A list of Faces...</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToFaces(ByVal MesObj As SubDMesh) As List(Of Face)
        ToFaces = New List(Of Face)
        Dim Vtx = MesObj.Vertices
        Dim Fcr = MesObj.FaceArray
        Dim Sbf = True
        Dim Idx, Jdx As Integer
        While Jdx < Fcr.Count
            Dim Fce As New Face
            Fce.SetPropertiesFrom(MesObj)
            If Sbf Then
                Try
                    ' Once GetSubentColor throws, colors are no longer read, and later faces keep
                    ' the properties copied from the mesh.
                    Fce.Color = MesObj.GetSubentColor(New SubentityId(SubentityType.Face, New IntPtr(Idx)))
                    Idx += 1
                Catch Ex As Exception
                    Sbf = False
                End Try
            End If
            Dim FceTyp = Fcr(Jdx)
            ' FaceArray holds each face as a vertex count followed by that many vertex indices. A
            ' Face always has four corners, so a triangle repeats its first vertex.
            If FceTyp = 3 Then
                Fce.SetVertexAt(0, Vtx(Fcr(Jdx + 1)))
                Fce.SetVertexAt(1, Vtx(Fcr(Jdx + 2)))
                Fce.SetVertexAt(2, Vtx(Fcr(Jdx + 3)))
                Fce.SetVertexAt(3, Vtx(Fcr(Jdx + 1)))
            ElseIf FceTyp = 4 Then
                Fce.SetVertexAt(0, Vtx(Fcr(Jdx + 1)))
                Fce.SetVertexAt(1, Vtx(Fcr(Jdx + 2)))
                Fce.SetVertexAt(2, Vtx(Fcr(Jdx + 3)))
                Fce.SetVertexAt(3, Vtx(Fcr(Jdx + 4)))
            End If
            ' Example: {3,0,1,2, 4,2,1,3,4} gives faces at 0 and 4 and ends at 9.
            Jdx += FceTyp + 1
            ToFaces.Add(Fce)
        End While
    End Function

    ''' <summary>
    ''' Returns a list of triangles for analysis...
    ''' </summary>
    ''' <param name="MesObj">The submesh to be interrogeted</param>
    ''' <returns> The list of triangles representing the dimensioned face...</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Triangles(ByVal MesObj As SubDMesh) As List(Of Triangle)
        Triangles = New List(Of Triangle)
        Dim Vtx = MesObj.Vertices
        Dim Fcr = MesObj.FaceArray
        Dim Idx = 0
        While Idx < Fcr.Count
            Dim FceTyp = Fcr(Idx)
            If FceTyp = 3 Then
                Triangles.Add(New Triangle(Vtx(Fcr(Idx + 1)), _
                                           Vtx(Fcr(Idx + 2)), _
                                           Vtx(Fcr(Idx + 3))))
            ElseIf FceTyp = 4 Then
                Triangles.Add(New Triangle(Vtx(Fcr(Idx + 1)), _
                                           Vtx(Fcr(Idx + 2)), _
                                           Vtx(Fcr(Idx + 3))))
                Triangles.Add(New Triangle(Vtx(Fcr(Idx + 1)), _
                                           Vtx(Fcr(Idx + 3)), _
                                           Vtx(Fcr(Idx + 4))))
            End If
            ' Faces with other than three or four vertices add no triangles but are still stepped
            ' over.
            Idx += FceTyp + 1
        End While
    End Function

    Private Structure IntPair
        Public RowVal As Integer
        Public ColVal As Integer
    End Structure

    Public Function MeshIndex(ByVal WrkLst As List(Of Point3d)) As List(Of Integer)
        Dim Ext = SupExtPoint3d.Extents(WrkLst)
        Dim Mvc = Ext.MinPoint.GetVectorTo(New Point3d)
        ' Points are moved so the minimum corner sits at the origin, and the extents are then
        ' taken again for the grid size.
        WrkLst = SupExtPoint3d.Moved(SupExtPoint3d.Flattened(WrkLst, 0), Mvc)
        ' Get the extents again...
        Ext = SupExtPoint3d.Extents(WrkLst)
        MeshIndex = New List(Of Integer)
        ' Get the number of columns...
        Dim NumRow As Integer
        Dim NumCol As Integer
        ' Points with X of 0 form the first column, one per row, and points with Y of 0 form the
        ' first row. This assumes a full rectangular grid.
        For Each Pnt In WrkLst
            If SupGenDouble.ToInteger(Pnt.X).Equals(0) Then NumRow += 1
            If SupGenDouble.ToInteger(Pnt.Y).Equals(0) Then NumCol += 1
        Next
        ' With a single row or column the divisor is 0, and the scaled values below can be NaN,
        ' which cannot convert to Integer.
        Dim Swl = SupExtExtents3d.Height(Ext) / (NumRow - 1)
        Dim Shd = SupExtExtents3d.Width(Ext) / (NumCol - 1)
        Dim MshPair As New IntPair
        Dim SclLst As New List(Of IntPair)
        For Each Pnt In WrkLst
            ' Scaled points
            MshPair.ColVal = Pnt.X / Shd
            ' Assigning a Double to an Integer rounds to the nearest value. Example: width 20 over
            ' 3 columns gives Shd 10, and X 19.96 becomes column 2.
            MshPair.RowVal = Pnt.Y / Swl
            ' IntPair is a structure, so Add stores a copy, and reusing MshPair does not alter
            ' earlier entries.
            SclLst.Add(MshPair)
        Next
        Dim RwcA As Integer = 0
        Dim RwcB As Integer = 1
        For Y As Integer = 0 To NumRow - 2
            Dim ClcA As Integer = 0
            Dim ClcB As Integer = 1
            For X As Integer = 0 To NumCol - 2
                Dim MalA As Integer = -1
                Dim MagB As Integer = -1
                Dim MaxA As Integer = -1
                Dim MaxB As Integer = -1
                For Idx = 0 To SclLst.Count - 1
                    Dim Sclp = SclLst(Idx)
                    If Sclp.ColVal = ClcA AndAlso Sclp.RowVal = RwcA Then
                        MalA = Idx
                    ElseIf Sclp.ColVal = ClcB AndAlso Sclp.RowVal = RwcA Then
                        MagB = Idx
                    ElseIf Sclp.ColVal = ClcA AndAlso Sclp.RowVal = RwcB Then
                        MaxA = Idx
                    ElseIf Sclp.ColVal = ClcB AndAlso Sclp.RowVal = RwcB Then
                        MaxB = Idx
                    End If
                Next
                ' Cells missing any corner are skipped. Each quad is written as 4, then its
                ' corners as (col,row) offsets (0,0), (1,0), (1,1), (0,1).
                If MalA > -1 AndAlso MagB > -1 AndAlso MaxA > -1 AndAlso MaxB > -1 Then
                    MeshIndex.Add(4)
                    MeshIndex.Add(MalA)
                    MeshIndex.Add(MagB)
                    MeshIndex.Add(MaxB)
                    MeshIndex.Add(MaxA)
                End If
                ClcA += 1
                ClcB += 1
            Next
            RwcB += 1
            RwcA += 1
        Next
    End Function

End Module
