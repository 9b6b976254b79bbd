' Turns AutoCAD meshes into triangle lists or separate Face entities, and rebuilds subdivision
' meshes from point lists. Polyface, polygon and subdivision meshes each have their own Triangles
' overload. ApplyOrtho and Flatten call SetSubDMesh with smoothing level zero to replace a mesh's
' geometry. ApplyOrtho gives MeshIndex a working copy of its points; MeshIndex sorts them into
' grid rows and columns and returns a face array of four-corner faces. That array indexes the
' caller's point list, so both lists must keep the same order, and the overloads that open
' vertices by ObjectId need a transaction in progress.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports BlkRef = Autodesk.AutoCAD.DatabaseServices.BlockReference
Imports DBOpnMde = Autodesk.AutoCAD.DatabaseServices.OpenMode
Imports ExtStr = System.String
Imports TSp = System.Windows.Forms.TabSizeMode

Public Module SupExtMesh

    <CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Public Function Triangles(MesObj As PolyFaceMesh) As List(Of Triangle)
        Dim RtnLst As New List(Of Triangle)
        Dim RefPnt As New Point3dCollection
        Dim TmpObj As DBObject
        Dim VrtOid As ObjectId
        Dim VrtObj As PolyFaceMeshVertex
        Dim VrtCol As Point3dCollection
        Dim FacObj As FaceRecord
        Dim ItmOrg As Short
        Dim ItmIdx As Short
        '================================================================================

        For Each VrtOid In MesObj
            TmpObj = VrtOid.GetObject(DBOpnMde.ForRead)
            If TypeOf TmpObj Is PolyFaceMeshVertex Then
                VrtObj = TmpObj
                RefPnt.Add(VrtObj.Position)
            ElseIf TypeOf TmpObj Is FaceRecord Then
                VrtCol = New Point3dCollection
                FacObj = TmpObj
                For ItmOrg = 0 To 3
                    ItmIdx = FacObj.GetVertexAt(ItmOrg)
                    ' Zero marks an unused corner, which is how a three-sided face fits in a
                    ' four-corner record.
                    If Not ItmIdx = 0 Then
                        VrtCol.Add(RefPnt(Math.Abs(ItmIdx) - 1))
                    End If
                Next
                If VrtCol.Count = 3 Then
                    RtnLst.Add(New Triangle(VrtCol(0), VrtCol(1), VrtCol(2)))
                ElseIf VrtCol.Count = 4 Then
                    ' A quad splits along its first to third corner diagonal; faces with fewer
                    ' than three used corners add nothing.
                    RtnLst.Add(New Triangle(VrtCol(0), VrtCol(1), VrtCol(2)))
                    RtnLst.Add(New Triangle(VrtCol(0), VrtCol(2), VrtCol(3)))
                End If
            End If
        Next

        Return RtnLst
    End Function
    ''' <summary>
    ''' Only simple polygon meshes are triangulated; other mesh types, or a vertex count other than
    ''' MSize times NSize, give an empty list. Vertices run row by row with NSize per row, so adding
    ''' NxtRow reaches the same column in the next row. For example MSize 3 and NSize 4 give 12
    ''' vertices, 6 cells and 12 triangles, and the first cell uses indices 1, 0, 4 and 1, 4, 5.
    ''' </summary>
    Public Function Triangles(MesObj As PolygonMesh) As List(Of Triangle)
        Dim RtnLst As New List(Of Triangle)
        Dim RefLst As New List(Of Point3d)
        Dim ItmStp As Integer
        Dim NxtRow As Integer
        Dim NxtCol As Integer
        Dim FndExt As Integer
        Dim EndCol As Integer
        Dim VrtEnt As Entity
        Dim VrtOid As ObjectId
        Dim VrtObj As PolygonMeshVertex
        Dim RowIdx As Integer
        Dim VrtTri As Triangle
        Dim ColIdx As Integer
        Dim RowTri As Triangle
        '================================================================================

        If MesObj.PolyMeshType = PolyMeshType.SimpleMesh Then
            For Each VrtOid In MesObj
                VrtEnt = VrtOid.GetObject(DBOpnMde.ForRead)
                If TypeOf VrtEnt Is PolygonMeshVertex Then
                    VrtObj = VrtEnt
                    RefLst.Add(VrtObj.Position)
                End If
            Next
            ItmStp = 0
            NxtRow = MesObj.NSize
            FndExt = MesObj.MSize
            EndCol = MesObj.NSize
            If RefLst.Count = (EndCol * FndExt) Then
                For RowIdx = 0 To FndExt - 2
                    For ColIdx = 0 To EndCol - 2
                        VrtTri = New Triangle
                        VrtTri.PointA = RefLst(ItmStp + ColIdx + 1)
                        VrtTri.PointB = RefLst(ItmStp + ColIdx)
                        VrtTri.PointC = RefLst(ItmStp + ColIdx + NxtRow)
                        RtnLst.Add(VrtTri)
                        RowTri = New Triangle
                        RowTri.PointA = RefLst(ItmStp + ColIdx + 1)
                        RowTri.PointB = RefLst(ItmStp + ColIdx + NxtRow)
                        RowTri.PointC = RefLst(ItmStp + ColIdx + 1 + NxtRow)
                        RtnLst.Add(RowTri)
                    Next
                    ' Moves the base index to the first vertex of the next row.
                    ItmStp += NxtRow
                Next
            End If
        End If

        Return RtnLst
    End Function

    '=== Basics
    Public Sub ApplyOrtho(MesObj As SubDMesh, PntLst As List(Of Point3d)) '2.1.0
        Dim NewIdx As List(Of Integer)
        Dim MshExt As Extents3d
        Dim WrkLst As List(Of Point3d)
        Dim MinPnt As Point3d
        Dim MinVec As Vector3d
        Dim NewLst As Int32Collection
        '=============================================================================================================================

        MshExt = SupExtPoint3d.Extents(PntLst)
        WrkLst = New List(Of Point3d)(PntLst.ToArray)
        MinPnt = MshExt.MinPoint
        ' Nothing is the default Point3d at the origin, so MinVec runs from the extents minimum to
        ' the origin.
        MinVec = MinPnt.GetVectorTo(Nothing)
        WrkLst = SupExtPoint3d.Moved(SupExtPoint3d.Rounded(SupExtPoint3d.Flattened(WrkLst, 0), 2), MinVec)
        ' These are positions in WrkLst used as indices into PntLst, so both must hold the same
        ' points in the same order.
        NewIdx = MeshIndex(WrkLst)
        NewLst = New Int32Collection(NewIdx.ToArray)
        MesObj.SetSubDMesh(SupExtPntCollection.ToCollection(PntLst), NewLst, 0)

    End Sub
    Public Sub Flatten(MesObj As SubDMesh, NewElv As Double) '2.1.0 delete = 0.15.6 add = 2.1.0
        Dim VrtLst As List(Of Point3d)
        Dim OldLst As Int32Collection

        ' The old face array is reused, so the list from Flattened must keep the vertex count and
        ' order.
        OldLst = MesObj.FaceArray
        VrtLst = SupExtPntCollection.ToList3D(MesObj.Vertices)
        VrtLst = SupExtPoint3d.Flattened(VrtLst, NewElv)
        MesObj.SetSubDMesh(SupExtPntCollection.ToCollection(VrtLst), OldLst, 0)

    End Sub

    '=== Mesh object to individual face objects
    Public Function ToFaces(MesObj As SubDMesh) As List(Of Face) '1.0.2
        ' Each face in the face array is a corner count followed by that many vertex indices; one
        ' Face with the mesh's properties is made per face. A triangle repeats its first vertex as
        ' the fourth corner, and faces with other counts still add a Face whose corners stay at
        ' their defaults.
        Dim RtnLst As New List(Of Face)
        Dim VrtCol As Point3dCollection
        Dim VerCnt As Integer
        Dim ClrIdx As Integer
        Dim IdxCol As Int32Collection
        Dim IncCol As Boolean
        '================================================================================

        VrtCol = MesObj.Vertices
        IdxCol = MesObj.FaceArray
        IncCol = True

        While VerCnt < IdxCol.Count
            Dim NewFac As New Face
            NewFac.SetPropertiesFrom(MesObj)

            If IncCol Then
                Try
                    ' Colours are read by face number; the first failure switches lookup off for
                    ' every later face, which keep the colour copied from the mesh.
                    NewFac.Color = MesObj.GetSubentColor(New SubentityId(SubentityType.Face, New IntPtr(ClrIdx)))
                    ClrIdx += 1
                Catch ex As Exception
                    IncCol = False
                End Try
            End If


            Select Case IdxCol(VerCnt)
                Case 3
                    NewFac.SetVertexAt(0, VrtCol(IdxCol(VerCnt + 1))) '2.1.0
                    NewFac.SetVertexAt(1, VrtCol(IdxCol(VerCnt + 2)))
                    NewFac.SetVertexAt(2, VrtCol(IdxCol(VerCnt + 3)))
                    NewFac.SetVertexAt(3, VrtCol(IdxCol(VerCnt + 1)))
                Case 4
                    NewFac.SetVertexAt(0, VrtCol(IdxCol(VerCnt + 1)))
                    NewFac.SetVertexAt(1, VrtCol(IdxCol(VerCnt + 2)))
                    NewFac.SetVertexAt(2, VrtCol(IdxCol(VerCnt + 3)))
                    NewFac.SetVertexAt(3, VrtCol(IdxCol(VerCnt + 4)))
            End Select
            ' Steps past the count and its indices, e.g. a 4 at position 0 moves VerCnt to 5.
            VerCnt += (IdxCol(VerCnt) + 1)
            RtnLst.Add(NewFac)
        End While

        Return RtnLst
    End Function

    '=== Mesh object to a triangle list
    Public Function Triangles(MesObj As SubDMesh) As List(Of Triangle)
        ' Reads the same count-then-indices face array as ToFaces, skipping faces with other than
        ' three or four corners. For example 3,0,1,2,4,2,1,3,4 gives triangle 0,1,2, then the quad
        ' gives 2,1,3 and 2,3,4, with ItmCnt going 0, 4, 9.
        Dim ItmCnt As Integer
        Dim VrtCol As Int32Collection
        Dim RtnLst As New List(Of Triangle)
        Dim RefPnt As Point3dCollection
        '====================================================================================================

        RefPnt = MesObj.Vertices
        VrtCol = MesObj.FaceArray
        ItmCnt = 0
        While ItmCnt < VrtCol.Count
            Select Case VrtCol(ItmCnt)
                Case 3
                    RtnLst.Add(New Triangle(RefPnt(VrtCol(ItmCnt + 1)), RefPnt(VrtCol(ItmCnt + 2)), RefPnt(VrtCol(ItmCnt + 3))))
                Case 4
                    RtnLst.Add(New Triangle(RefPnt(VrtCol(ItmCnt + 1)), RefPnt(VrtCol(ItmCnt + 2)), RefPnt(VrtCol(ItmCnt + 3)))) '2.1.0
                    ' A quad splits along its first to third corner diagonal, so both triangles
                    ' share that edge.
                    RtnLst.Add(New Triangle(RefPnt(VrtCol(ItmCnt + 1)), RefPnt(VrtCol(ItmCnt + 3)), RefPnt(VrtCol(ItmCnt + 4))))
            End Select
            ItmCnt += (VrtCol(ItmCnt) + 1)
        End While

        Return RtnLst
    End Function

    '=== Support Routines
    Private Structure IntPair
        ''' <summary>
        ''' Grid row and column that MeshIndex assigns to one point.
        ''' </summary>
        Public RowVal As Integer
        Public ColVal As Integer
    End Structure 'Supports MeshIndex
    ''' <summary>
    ''' Builds a face array of four-corner faces from points lying on a rectangular grid in plan.
    ''' Points are flattened and moved by the vector to the origin, the extents divided by the row
    ''' and column counts less one give the grid steps, and each point gets a column and row by
    ''' dividing its coordinates by those steps.
    ''' </summary>
    Public Function MeshIndex(WrkLst As List(Of Point3d)) As List(Of Integer) '2.1.0
        Dim ColRow As IntPair
        Dim RowCnt As Integer
        Dim RowVal As Integer
        Dim RowStp As Double
        Dim ColStp As Double
        Dim IdxLst As List(Of Integer)
        Dim ColCnt As Integer
        Dim ColVal As Integer
        Dim MshExt As Extents3d
        Dim TmpPnt As Point3d
        Dim RefLst As List(Of IntPair)
        Dim OriVec As Vector3d
        Dim Fr00Idx As Integer
        Dim Fr10Idx As Integer
        Dim Fr01Idx As Integer
        Dim Fr11Idx As Integer
        Dim NxtVal As IntPair
        Dim CurRow As Integer
        Dim NxtRow As Integer
        Dim CurCol As Integer
        Dim NxtCol As Integer
        Dim ItmIdx As Integer
        '=============================================================================================================================

        MshExt = SupExtPoint3d.Extents(WrkLst)
        OriVec = MshExt.MinPoint.GetVectorTo(Nothing)
        WrkLst = SupExtPoint3d.Moved(SupExtPoint3d.Flattened(WrkLst, 0), OriVec)
        MshExt = SupExtPoint3d.Extents(WrkLst)

        IdxLst = New List(Of Integer)
        RowVal = 0
        ColVal = 0
        For Each TmpPnt In WrkLst
            ' Points on the X zero edge form the first column, so their count is the number of
            ' rows; Y zero points likewise count the columns.
            If SupGenDouble.ToInteger(TmpPnt.X) = 0 Then RowVal += 1
            If SupGenDouble.ToInteger(TmpPnt.Y) = 0 Then ColVal += 1
        Next
        RowStp = SupExtExtents3d.Height(MshExt) / (RowVal - 1)
        ColStp = SupExtExtents3d.Width(MshExt) / (ColVal - 1)

        ColRow = Nothing
        RefLst = New List(Of IntPair)
        For Each TmpPnt In WrkLst
            ' CInt rounds to the nearest whole number, halves to even, so with a column step of 5
            ' both X 5 and X 7.4 land in column 1.
            ColRow.ColVal = CInt(TmpPnt.X / ColStp)
            ColRow.RowVal = CInt(TmpPnt.Y / RowStp)
            RefLst.Add(ColRow)
        Next


        CurRow = 0
        NxtRow = 1
        ' Each cell scans every point for its four corners, so cost grows with cells times points,
        ' and when two points share a grid slot the later one wins.
        For RowCnt = 0 To RowVal - 2
            CurCol = 0
            NxtCol = 1
            For ColCnt = 0 To ColVal - 2
                Fr00Idx = -1
                Fr10Idx = -1
                Fr01Idx = -1
                Fr11Idx = -1
                For ItmIdx = 0 To RefLst.Count - 1
                    NxtVal = RefLst(ItmIdx)
                    If (NxtVal.ColVal = CurCol) AndAlso (NxtVal.RowVal = CurRow) Then
                        Fr00Idx = ItmIdx
                    ElseIf NxtVal.ColVal = NxtCol AndAlso (NxtVal.RowVal = CurRow) Then
                        Fr10Idx = ItmIdx
                    ElseIf NxtVal.ColVal = CurCol AndAlso (NxtVal.RowVal = NxtRow) Then
                        Fr01Idx = ItmIdx
                    ElseIf NxtVal.ColVal = NxtCol AndAlso (NxtVal.RowVal = NxtRow) Then
                        Fr11Idx = ItmIdx
                    End If
                Next
                ' A cell missing any corner is left out, leaving a hole; corners go round the cell
                ' anticlockwise in plan, starting at the current row and column.
                If (Fr00Idx > -1) AndAlso (Fr10Idx > -1) AndAlso (Fr01Idx > -1) AndAlso (Fr11Idx > -1) Then
                    IdxLst.Add(4)
                    IdxLst.Add(Fr00Idx)
                    IdxLst.Add(Fr10Idx)
                    IdxLst.Add(Fr11Idx)
                    IdxLst.Add(Fr01Idx)
                End If

                CurCol += 1
                NxtCol += 1
            Next
            NxtRow += 1
            CurRow += 1
        Next

        Return IdxLst

    End Function
End Module
