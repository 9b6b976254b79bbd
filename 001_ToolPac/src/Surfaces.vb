' Works with surface entities: it hits a surface with the segment between two points, splits the
' surface's mesh into triangles, and lets the user pick a surface, returning its handle. The
' handle string from EditorSelect can go straight into the String overload of Intersection, which
' finds the object again and passes it on to the extension overload.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Public Module Surfaces
    ''' <summary>
    ''' Returns intersection of a surface with a line between primary and secondary points
    ''' </summary>
    ''' <param name="SurObj">[Surface] Surface Object</param>
    ''' <param name="PriPnt">[Point3d] Primary Point</param>
    ''' <param name="SecPnt">[Point3d] Secondary Point</param>
    ''' <returns>[Point3d]. Default is origin</returns>
    ''' <remarks>[$(DefCadSdk)\Blob\RB48455.htm]</remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Intersection(SurObj As Surface, PriPnt As Point3d, SecPnt As Point3d) As Point3d
        ' Nothing leaves the default Point3d, the origin, as the result when the ray test records
        ' no hit.
        Intersection = Nothing
        Dim Dst As New DoubleCollection
        Dim SubIds() As SubentityId = Nothing
        ' The ray starts at PriPnt and points toward SecPnt; RayTest fills SubIds with the
        ' subentities it hits and Dst with their distances, using 0.01 as the tolerance.
        SurObj.RayTest(PriPnt, PriPnt.GetVectorTo(SecPnt), 0.01, SubIds, Dst)
        If SubIds.Length > 0 Then
            Using tmpSeg As New Line(PriPnt, SecPnt)
                ' Only the first recorded distance is used; it is applied as a parameter on a
                ' temporary line from PriPnt to SecPnt to turn it back into a point.
                Intersection = tmpSeg.GetPointAtParameter(Dst(0))
            End Using
        End If
        Return Intersection
    End Function

    ''' <summary>
    ''' Convert a Surface Object to Triangles
    ''' </summary>
    ''' <param name="SurObj">[Surface] Surface Object</param>
    ''' <returns>[List(Of Triangle)]</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Triangles(SurObj As Surface) As List(Of Triangle)
        Triangles = New List(Of Triangle)
        Dim MshCol As MeshDataCollection
        Dim Pnt As Integer = 0
        MshCol = SubDMesh.GetObjectMesh(SurObj, Nothing)
        ' FaceArray holds each face as its vertex count followed by that many vertex indices, so
        ' Pnt always sits on a count.
        While Pnt < MshCol.FaceArray.Count - 1
            Select Case MshCol.FaceArray(Pnt)
                Case 3
                    Triangles.Add(New Triangle(MshCol.VertexArray(MshCol.FaceArray(Pnt + 1)),
                                               MshCol.VertexArray(MshCol.FaceArray(Pnt + 2)),
                                               MshCol.VertexArray(MshCol.FaceArray(Pnt + 3)), 0))
                    Pnt += 4
                Case 4
                    ' A quad 4,a,b,c,d is split along its a–c diagonal into triangles (a,b,c) and
                    ' (a,c,d).
                    Triangles.Add(New Triangle(MshCol.VertexArray(MshCol.FaceArray(Pnt + 1)),
                                               MshCol.VertexArray(MshCol.FaceArray(Pnt + 2)),
                                               MshCol.VertexArray(MshCol.FaceArray(Pnt + 3)), 0))
                    Triangles.Add(New Triangle(MshCol.VertexArray(MshCol.FaceArray(Pnt + 1)),
                                               MshCol.VertexArray(MshCol.FaceArray(Pnt + 3)),
                                               MshCol.VertexArray(MshCol.FaceArray(Pnt + 4)), 0))
                    Pnt += 5
                Case Else
                    ' Faces with any other vertex count are skipped whole by jumping past the
                    ' count and its indices.
                    Pnt += MshCol.FaceArray(Pnt) + 1
            End Select
        End While
    End Function

    ''' <summary>
    ''' Select a Surface to Edit
    ''' </summary>
    ''' <returns>[String] Object Handle</returns>
    ''' <remarks></remarks>
    Public Function EditorSelect() As String
        ' An empty string is returned when the prompt ends with any status other than OK.
        EditorSelect = ""
        Dim Opt = New Bricscad.EditorInput.PromptEntityOptions(vbLf & "DS> Select Surface:")
        Opt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' True also accepts classes derived from Surface.
        Opt.AddAllowedClass(GetType(Surface), True)
        Dim Res = ActEdt.GetEntity(Opt)
        If Res.Status = Bricscad.EditorInput.PromptStatus.OK Then EditorSelect = Res.ObjectId.Handle.ToString
    End Function

    Public Function Intersection(SurNam As String, PriPnt As Point3d, SecPnt As Point3d) As Point3d
        Dim SurObj As Surface = ObjHnd2Oid(SurNam).GetObject(OpenMode.ForRead)
        Return SurObj.Intersection(PriPnt, SecPnt)
    End Function
End Module
