' Works with AutoCAD surface entities. It lets the user pick a surface and returns its handle as
' text, finds where a segment between two points meets a surface, and breaks a surface's facet
' mesh into triangles. The name-based Intersection resolves a handle string, such as the one
' EditorSelect returns, to the surface through ObjHnd2Oid and calls the object-based overload. It
' opens the object with GetObject, so it needs an active transaction.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Module Surfaces
    ''' <summary>
    ''' Casts a ray from PriPnt toward SecPnt with tolerance 0.01. On a hit, it takes the first
    ''' reported parameter, scales it by the segment length and reads that point off a temporary
    ''' line. With no hit, the default Point3d, the origin, is returned.
    ''' </summary>
    Public Function Intersection(SurObj As Surface, PriPnt As Point3d, SecPnt As Point3d) As Point3d
        Intersection = New Point3d
        Dim doubScl As New DoubleCollection
        Dim SubEnt() As SubentityId = Nothing
        SurObj.RayTest(PriPnt, PriPnt.GetVectorTo(SecPnt), 0.01, SubEnt, doubScl)
        If SubEnt.Length > 0 Then
            Using BlcLin As New Line(PriPnt, SecPnt)
                Intersection = BlcLin.GetPointAtParameter(doubScl(0) * BlcLin.Length)
            End Using
        End If
    End Function
    Public Function Triangles(SurObj As Surface) As List(Of Triangle)
        Triangles = New List(Of Triangle)
        Dim intVtxCnt As Integer = 0
        Dim MshDatCol As MeshDataCollection = SubDMesh.GetObjectMesh(SurObj, New MeshFaceterData)
        ' FaceArray holds each face as a vertex count followed by that many indices into
        ' VertexArray, and intVtxCnt always points at a count.
        While intVtxCnt < MshDatCol.FaceArray.Count - 1
            Select Case MshDatCol.FaceArray(intVtxCnt)
                Case 3
                    Triangles.Add(New Triangle(MshDatCol.VertexArray(MshDatCol.FaceArray(intVtxCnt + 1)),
                                               MshDatCol.VertexArray(MshDatCol.FaceArray(intVtxCnt + 2)),
                                               MshDatCol.VertexArray(MshDatCol.FaceArray(intVtxCnt + 3)), 0))
                    intVtxCnt += 4
                ' A quad (a,b,c,d) is split along its a-c diagonal into (a,b,c) and (a,c,d).
                Case 4
                    '3D Dreiecke für das Viereck auslösen.
                    Triangles.Add(New Triangle(MshDatCol.VertexArray(MshDatCol.FaceArray(intVtxCnt + 1)),
                                               MshDatCol.VertexArray(MshDatCol.FaceArray(intVtxCnt + 2)),
                                               MshDatCol.VertexArray(MshDatCol.FaceArray(intVtxCnt + 3)), 0))
                    '--------------------------------------------------
                    Triangles.Add(New Triangle(MshDatCol.VertexArray(MshDatCol.FaceArray(intVtxCnt + 1)),
                                               MshDatCol.VertexArray(MshDatCol.FaceArray(intVtxCnt + 3)),
                                               MshDatCol.VertexArray(MshDatCol.FaceArray(intVtxCnt + 4)), 0))
                    intVtxCnt += 5
                Case Else
                    ' Any other face is fanned from its first vertex: a pentagon yields
                    ' (v1,v2,v3), (v1,v3,v4) and (v1,v4,v5), and the index then skips 5+1 entries.
                    For intFanIdx As Integer = 2 To MshDatCol.FaceArray(intVtxCnt) - 1
                        Triangles.Add(New Triangle(MshDatCol.VertexArray(MshDatCol.FaceArray(intVtxCnt + 1)),
                                                   MshDatCol.VertexArray(MshDatCol.FaceArray(intVtxCnt + intFanIdx)),
                                                   MshDatCol.VertexArray(MshDatCol.FaceArray(intVtxCnt + intFanIdx + 1)), 0))
                    Next
                    intVtxCnt += MshDatCol.FaceArray(intVtxCnt) + 1
            End Select
        End While
    End Function
    Public Function EditorSelect() As String
        EditorSelect = ""
        'Variablen instanzieren.
        Dim PmtEntOpt As New PromptEntityOptions(vbLf & "DS> Select Surface:")
        '--------------------------------------------------
        'Getting the entity.
        PmtEntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Only Surface objects are accepted, and the returned handle string stays empty when the
        ' prompt is cancelled or fails.
        PmtEntOpt.AddAllowedClass(GetType(Surface), True)
        Dim PmtEntRes As PromptEntityResult = ActEdt.GetEntity(PmtEntOpt)
        If PmtEntRes.Status = PromptStatus.OK Then _
            EditorSelect = PmtEntRes.ObjectId.Handle.ToString
        '--------------------------------------------------
    End Function
    Public Function Intersection(SurNam As String, PriPnt As Point3d, SecPnt As Point3d) As Point3d
        Return Intersection(CType(ObjHnd2Oid(SurNam).GetObject(OpenMode.ForRead), Surface), PriPnt, SecPnt)
    End Function
End Module
