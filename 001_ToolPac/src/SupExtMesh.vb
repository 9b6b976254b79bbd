#Region "Imports"

Imports System.Runtime.CompilerServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

#End Region

''' <summary>
''' Extension helpers that read SubDMesh, PolygonMesh and PolyFaceMesh entities as triangles or
''' faces, and build grid face arrays from point lists.
''' </summary>
Public Module SupExtMesh

#Region "Types"

    ''' <summary>
    ''' Grid cell of a point, as computed by MeshIndex.
    ''' </summary>
    Private Structure IntPair
        Dim RowVal As Integer
        Dim ColVal As Integer
    End Structure

#End Region

#Region "Triangles"


    ''' <summary>
    ''' Relies on vertex records coming before the face records that use them, because face indexes
    ''' look up vertices already collected.
    ''' </summary>
    <Extension()> _
    Public Function Triangles(ByVal MesObj As PolyFaceMesh) As List(Of Triangle)

        'PolyFaceMesh
        Triangles = New List(Of Triangle)

        'Create Collection for Vertex
        Dim VrtLst As New Point3dCollection

        'Loop over the Vertex objects
        For Each PrcOid As ObjectId In MesObj
            Dim PrcObj As DBObject = PrcOid.GetObject(OpenMode.ForRead)
            ' Objects that are neither vertices nor face records are skipped.
            If TypeOf PrcObj Is PolyFaceMeshVertex Then
                Dim VrtObj As PolyFaceMeshVertex = CType(PrcObj, PolyFaceMeshVertex)
                VrtLst.Add(VrtObj.Position)
            ElseIf TypeOf PrcObj Is FaceRecord Then
                Dim FacPts As Point3dCollection = New Point3dCollection
                Dim FacObj As FaceRecord = CType(PrcObj, FaceRecord)
                For VrtIdx As Short = 0 To 3
                    ' Face indexes are 1-based. A negative sign marks a hidden edge and 0 marks an
                    ' unused corner, so Abs - 1 gives the list position.
                    Dim VrtVal As Short = FacObj.GetVertexAt(VrtIdx)
                    ' A non-zero Short counts as True, so unused corners are left out.
                    If VrtVal Then
                        FacPts.Add(VrtLst(Math.Abs(VrtVal) - 1))
                    End If
                Next
                ' Faces with fewer than three used corners add no triangle.
                If FacPts.Count = 3 Then
                    Triangles.Add(New Triangle(FacPts(0), FacPts(1), FacPts(2), 0))
                ElseIf FacPts.Count = 4 Then
                    ' A four-corner face gives two triangles, from corners 0,1,2 and 0,2,3.
                    Triangles.Add(New Triangle(FacPts(0), FacPts(1), FacPts(2), 0))
                    Triangles.Add(New Triangle(FacPts(0), FacPts(2), FacPts(3), 0))
                End If
            End If
        Next


    End Function
    ''' <summary>
    ''' Only simple meshes are read. Other mesh types, or a vertex count that does not match the
    ''' grid, give an empty list.
    ''' </summary>
    <Extension()> _
    Public Function Triangles(ByVal MesObj As PolygonMesh) As List(Of Triangle)

        'PolygonMesh
        Triangles = New List(Of Triangle)

        'Collect all PolygonMeshVertex Points
        Dim VrtLst As New List(Of Point3d)
        If MesObj.PolyMeshType = PolyMeshType.SimpleMesh Then
            For Each MshOid As ObjectId In MesObj
                Dim MshObj As Entity = CType(MshOid.GetObject(OpenMode.ForRead), Entity)
                If TypeOf MshObj Is PolygonMeshVertex Then
                    Dim VrtObj As PolygonMeshVertex = CType(MshObj, PolygonMeshVertex)
                    VrtLst.Add(VrtObj.Position)
                End If
            Next

            'Define Loop Values
            Dim FacIdx As Int32 = 0
            Dim NSize As Int32 = MesObj.NSize
            Dim MSize As Int32 = MesObj.MSize
            Dim ColCnt As Int32 = MesObj.NSize
            ' Vertices are stored row by row, NSize per row, so there must be exactly MSize *
            ' NSize of them.
            If Not VrtLst.Count = (ColCnt * MSize) Then
                Exit Function
            End If

            'Loop over All Rows and Finish when on Last one
            For MshRow As Int32 = 0 To MSize - 2
                For MshCol As Int32 = 0 To ColCnt - 2
                    Dim NewTri As New Triangle
                    ' Each cell gives two triangles from its corners. For example, with NSize 4 at
                    ' row 1, column 2: FacIdx is 4, so points 7,6,10 and 7,10,11.
                    NewTri.PointA = VrtLst(FacIdx + MshCol + 1)
                    NewTri.PointB = VrtLst(FacIdx + MshCol + 0)
                    NewTri.PointC = VrtLst(FacIdx + MshCol + 0 + NSize)
                    Triangles.Add(NewTri)
                    Dim AddTri As New Triangle
                    AddTri.PointA = VrtLst(FacIdx + MshCol + 1)
                    AddTri.PointB = VrtLst(FacIdx + MshCol + 0 + NSize)
                    AddTri.PointC = VrtLst(FacIdx + MshCol + 1 + NSize)
                    Triangles.Add(AddTri)
                Next
                ' Move to the first vertex of the next row.
                FacIdx += NSize
            Next
        End If

    End Function

    ''' <summary>
    ''' FaceArray holds each face as a corner count followed by that many vertex indexes, e.g.
    ''' {3,0,1,2, 4,2,3,4,5}.
    ''' </summary>
    <Extension()> _
    Public Function Triangles(ByVal MesObj As SubDMesh) As List(Of Triangle)

        'SubDMesh
        Triangles = New List(Of Triangle)

        'Collect Points and Create Indexes
        Dim FacIdx As Int32
        Dim VrtPts As Point3dCollection = MesObj.Vertices
        Dim FacPts As Int32Collection = MesObj.FaceArray
        FacIdx = 0
        Do Until FacIdx >= FacPts.Count
            Dim FacTyp As Int32 = FacPts.Item(FacIdx) : FacIdx += 1
            ' Faces with other corner counts add nothing, but FacIdx still skips past their
            ' indexes.
            If FacTyp = 3 Then
                Triangles.Add(New Triangle(
                VrtPts(FacPts(FacIdx + 0)),
                VrtPts(FacPts(FacIdx + 1)),
                VrtPts(FacPts(FacIdx + 2)),
                0))
            ElseIf FacTyp = 4 Then
                Triangles.Add(New Triangle(
                VrtPts(FacPts(FacIdx + 0)),
                VrtPts(FacPts(FacIdx + 1)),
                VrtPts(FacPts(FacIdx + 2)),
                0))
                Triangles.Add(New Triangle(
                VrtPts(FacPts(FacIdx + 0)),
                VrtPts(FacPts(FacIdx + 2)),
                VrtPts(FacPts(FacIdx + 3)),
                0))
            End If
            ' Skip this face's indexes so FacIdx lands on the next count.
            FacIdx += FacTyp
        Loop

    End Function

#End Region

#Region "Tools"

    ''' <summary>
    ''' Returns one Face per FaceArray entry, with the mesh's properties and, where it can be read,
    ''' the face's own colour.
    ''' </summary>
    <Extension()> _
    Public Function ToFaces(ByVal MesObj As SubDMesh) As List(Of Face)

        'SubDMesh.ToFaces
        ToFaces = New List(Of Face)

        'Collect Points and Create Indexes
        Dim SubCnt As Int32
        ' Once reading a face colour fails, no later face tries again, and those faces keep the
        ' mesh colour.
        Dim FacCol As Boolean
        Dim FacIdx As Int32
        Dim VrtPts As Point3dCollection = MesObj.Vertices
        Dim FacPts As Int32Collection = MesObj.FaceArray
        FacCol = True
        ' FacIdx starts at 0, the first corner count.
        Do Until FacIdx >= FacPts.Count
            'Create Face and Apply Properties from Mesh
            Dim NewFac As Face = New Face
            NewFac.SetPropertiesFrom(MesObj)
            If FacCol Then
                Try
                    Dim SubIdx As SubentityId
                    ' Face subentities are numbered in FaceArray order, so SubCnt moves forward
                    ' only when a colour was read.
                    SubIdx = New SubentityId(SubentityType.Face, CType(SubCnt, System.IntPtr))
                    NewFac.Color = MesObj.GetSubentColor(SubIdx)
                    SubCnt += 1
                Catch ex As System.Exception
                    FacCol = False
                End Try
            End If
            'Add Vertices to Face Based on Type
            Dim FacTyp As Int32 = FacPts.Item(FacIdx) : FacIdx += 1
            If FacTyp = 3 Then
                NewFac.SetVertexAt(0, VrtPts(FacPts(FacIdx + 0)))
                NewFac.SetVertexAt(1, VrtPts(FacPts(FacIdx + 1)))
                NewFac.SetVertexAt(2, VrtPts(FacPts(FacIdx + 2)))
                ' A Face always has four corners, so a triangle repeats its first point as the
                ' fourth.
                NewFac.SetVertexAt(3, VrtPts(FacPts(FacIdx + 0)))
            ElseIf FacTyp = 4 Then
                NewFac.SetVertexAt(0, VrtPts(FacPts(FacIdx + 0)))
                NewFac.SetVertexAt(1, VrtPts(FacPts(FacIdx + 1)))
                NewFac.SetVertexAt(2, VrtPts(FacPts(FacIdx + 2)))
                NewFac.SetVertexAt(3, VrtPts(FacPts(FacIdx + 3)))
            End If
            ' Faces with other corner counts are still added, with their corners left unset.
            FacIdx += FacTyp
            'Add the Face to the List
            ToFaces.Add(NewFac)
        Loop

    End Function

#End Region

#Region "Create"

    ''' <summary>
    ''' Creates a list of Integer following the Index Rules of the Mesh Objects MeshIndex property
    ''' </summary>
    ''' <param name="WrkLst">The List of Points</param>
    ''' <returns>A List of Integer</returns>
    <Extension()> _
    Public Function MeshIndex(ByVal WrkLst As List(Of Point3d)) As List(Of Int32)
        ' Builds a FaceArray of four-corner faces for points laid out as a regular grid. Each
        ' point's list position is its vertex index.
        Dim LooRow As Int32
        Dim LooCol As Int32
        Dim HgtVal As Double
        Dim WidVal As Double
        Dim ExtObj As Extents3d = WrkLst.Extents
        Dim MovVec As Vector3d = ExtObj.MinPoint.GetVectorTo(New Point3d)
        ' Moves the lower-left corner of the extents to the origin, so X / width and Y / height
        ' give column and row numbers.
        WrkLst = WrkLst.Flattened(0).Moved(MovVec)
        ExtObj = WrkLst.Extents
        'Number of Rows and Collumns
        Dim RowCnt As Int32 = 0
        Dim ColCnt As Int32 = 0
        ' Rows are counted from the points at X = 0 and columns from the points at Y = 0.
        For Each PrcPnt In WrkLst
            Select Case PrcPnt.X.ToInteger
                Case 0
                    RowCnt += 1
                Case Else
                    'Skip Value (Not Zero)
            End Select
            Select Case PrcPnt.Y.ToInteger
                Case 0
                    ColCnt += 1
                Case Else
                    'Skip Value (Not Zero)
            End Select
        Next
        'Calculate Height and Width
        HgtVal = ExtObj.Height / (RowCnt - 1)
        ' Needs at least two points at X = 0 and two at Y = 0, otherwise the divisor is zero.
        WidVal = ExtObj.Width / (ColCnt - 1)
        'Assign Row and Column Position for each point
        Dim WrkPar As New IntPair
        Dim ProLst As New List(Of IntPair)
        For Each WrkPnt As Point3d In WrkLst
            ' For example, a 3 x 3 grid spaced 5 units apart has width 10 and ColCnt 3, so WidVal
            ' is 5 and point (10,5) falls in column 2, row 1.
            WrkPar.ColVal = CInt(WrkPnt.X / WidVal)
            WrkPar.RowVal = CInt(WrkPnt.Y / HgtVal)
            ProLst.Add(WrkPar)
        Next
        'Check the Points Collection
        MeshIndex = New List(Of Int32)
        Dim A As Int32 : Dim CmpRow As Int32 = 0 : Dim NxtRow As Int32 = 1
        For LooRow = 0 To RowCnt - 2
            Dim B As Int32 : Dim CmpCol As Int32 = 0 : Dim NxtCol As Int32 = 1
            For LooCol = 0 To ColCnt - 2
                'Reset Value
                A = -1 : B = -1 : Dim C As Int32 = -1 : Dim D As Int32 = -1
                'Loop the provided List to check for Matches
                For LooPos As Int32 = 0 To ProLst.Count - 1
                    Dim PrcPar As IntPair = ProLst(LooPos)
                    If PrcPar.ColVal = CmpCol AndAlso PrcPar.RowVal = CmpRow Then
                        A = LooPos
                    ElseIf PrcPar.ColVal = NxtCol AndAlso PrcPar.RowVal = CmpRow Then
                        B = LooPos
                    ElseIf PrcPar.ColVal = CmpCol AndAlso PrcPar.RowVal = NxtRow Then
                        C = LooPos
                    ElseIf PrcPar.ColVal = NxtCol AndAlso PrcPar.RowVal = NxtRow Then
                        D = LooPos
                    End If
                Next
                ' Cells that are missing a corner are left out of the array.
                If A > -1 AndAlso B > -1 AndAlso C > -1 AndAlso D > -1 Then
                    ' Corners go lower-left, lower-right, upper-right, upper-left around the cell,
                    ' after the count 4.
                    MeshIndex.Add(4) : MeshIndex.Add(A) : MeshIndex.Add(B)
                    MeshIndex.Add(D) : MeshIndex.Add(C)
                End If
                CmpCol += 1 : NxtCol += 1
            Next
            NxtRow += 1 : CmpRow += 1
        Next
    End Function

    ''' <summary>
    ''' This method takes care of resequencing the vertexes respecting the indexing rules expected by the SubDMesh objects
    ''' </summary>
    ''' <param name="MesObj">The Object to Apply the Orthogonal Mesh to</param>
    ''' <param name="PntLst">The points to use to create the ortogonal mesh</param>
    ''' <remarks>This resequencing is important as the process should allow for flexible source, and should allow for different layers to be handled uniformely</remarks>
    <Extension()> _
    Public Sub ApplyOrtho(ByVal MesObj As SubDMesh, ByVal PntLst As List(Of Point3d))
        'Collect Extents of Points
        Dim ExtObj As Extents3d = PntLst.Extents
        'Flatten and Move
        Dim WrkLst As New List(Of Point3d)(PntLst.ToArray)
        ' The indexes come from the shifted copy but are applied to PntLst, so both must keep the
        ' same point order.
        Dim MovVec As Vector3d = ExtObj.MinPoint.GetVectorTo(New Point3d)
        WrkLst = WrkLst.Flattened(0).Rounded(2).Moved(MovVec)
        'Collect the Face List from Points
        Dim FacLst As Int32Collection = New Int32Collection(MeshIndex(WrkLst).ToArray)
        MesObj.SetSubDMesh(PntLst.ToCollection, FacLst, 0)
    End Sub

    ''' <summary>
    ''' FaceArray is reused as it is, so the flattened vertex list must keep the same count and
    ''' order.
    ''' </summary>
    <Extension()> _
    Public Sub Flatten(ByVal MesObj As SubDMesh, ByVal NewElv As Double)
        'Read Non Changing Indexes
        Dim FacLst As Int32Collection = MesObj.FaceArray
        'Read Points from collection, and Flatten
        Dim WrkLst As List(Of Point3d) = MesObj.Vertices.ToList3D
        WrkLst = WrkLst.Flattened(NewElv)
        'Create Collection to Set
        MesObj.SetSubDMesh(WrkLst.ToCollection, FacLst, 0)
    End Sub

#End Region

End Module
