' Extension helpers for AutoCAD surfaces that find where a ray meets a surface, split a surface's
' mesh into triangles, and let the user pick a surface. The ray starts at the first point and runs
' toward the second, and only the first hit is turned into a point. EditorSelect returns the
' picked surface's handle as a string. The string overload of Intersection turns such a handle
' back into the surface and passes to the Surface overload.
Imports System.Runtime.CompilerServices

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Public Module Surfaces
#Region "Surface"
    ''' <summary>
    ''' Gets Intersection Point With Surface
    ''' </summary>
    ''' <param name="SurObj"></param>
    ''' <param name="PriPnt"></param>
    ''' <param name="SecPnt"></param>
    ''' <returns></returns>
    <Extension()> Public Function Intersection(ByVal SurObj As Surface, ByVal PriPnt As Point3d, ByVal SecPnt As Point3d) As Point3d
        Dim ParNumPnt As New DoubleCollection
        Dim SubEntArr() As SubentityId = Nothing : Intersection = Nothing
        ' The ray runs from PriPnt in the direction of SecPnt with a tolerance of 0.01, and
        ' returns the hit subentities and their parameters.
        SurObj.RayTest(PriPnt, PriPnt.GetVectorTo(SecPnt), 0.01, SubEntArr, ParNumPnt)
        ' With no hit, the result stays the default Point3d at the origin.
        If SubEntArr.Length > 0 Then
            Using LinLoc As New Line(PriPnt, SecPnt)
                ' The temporary line from PriPnt to SecPnt only turns the first hit parameter into
                ' a point and is disposed right after.
                Intersection = LinLoc.GetPointAtParameter(ParNumPnt(0))
            End Using
        End If
    End Function

    ''' <summary>
    ''' Gets All Surface Triangles
    ''' </summary>
    ''' <param name="SurObj"></param>
    ''' <returns></returns>
    <Extension()> Public Function Triangles(ByVal SurObj As Surface) As List(Of Triangle)
        Triangles = New List(Of Triangle)
        Dim I As Integer = 0
        ' In FaceArray, each face is its vertex count followed by that many indices into
        ' VertexArray.
        Dim Msh As MeshDataCollection = SubDMesh.GetObjectMesh(SurObj, Nothing)
        While I < Msh.FaceArray.Count - 1
            Select Case Msh.FaceArray.Item(I)
                Case 3
                    Triangles.Add(New Triangle(Msh.VertexArray(Msh.FaceArray.Item(I + 1)), Msh.VertexArray(Msh.FaceArray.Item(I + 2)), Msh.VertexArray(Msh.FaceArray.Item(I + 3)), 0))
                    I += 4
                Case 4
                    ' A quad with vertices 1-2-3-4 is split along the 1-3 diagonal into triangles
                    ' (1,2,3) and (1,3,4).
                    Triangles.Add(New Triangle(Msh.VertexArray(Msh.FaceArray.Item(I + 1)), Msh.VertexArray(Msh.FaceArray.Item(I + 2)), Msh.VertexArray(Msh.FaceArray.Item(I + 3)), 0))
                    Triangles.Add(New Triangle(Msh.VertexArray(Msh.FaceArray.Item(I + 1)), Msh.VertexArray(Msh.FaceArray.Item(I + 3)), Msh.VertexArray(Msh.FaceArray.Item(I + 4)), 0))
                    I += 5
                Case Else
                    ' Faces with other vertex counts add nothing, but their indices are skipped.
                    I += Msh.FaceArray.Item(I) + 1
            End Select
        End While
    End Function

    ''' <summary>
    ''' Selects Surface And Gets Object Handle
    ''' </summary>
    Public Function EditorSelect() As String
        EditorSelect = "" : Dim PrmpRes As PromptEntityResult
        Dim PrmpOpt As New PromptEntityOptions(Environment.NewLine & "DS> Select Surface:")
        PrmpOpt.SetRejectMessage(Environment.NewLine & "DS> Selection Error !") : PrmpOpt.AddAllowedClass(GetType(Surface), True)
        ' Returns an empty string when the prompt does not end with OK, for example when the user
        ' cancels.
        PrmpRes = ActEdt.GetEntity(PrmpOpt) : If PrmpRes.Status = PromptStatus.OK Then EditorSelect = PrmpRes.ObjectId.Handle.ToString
    End Function

    ''' <summary>
    ''' Gets Intersection Point With Surface
    ''' </summary>
    ''' <param name="SurNam">Surface Object Handle</param>
    ''' <returns></returns>
    <Extension()> Public Function Intersection(ByVal SurNam As String, ByVal PriPnt As Point3d, ByVal SecPnt As Point3d) As Point3d
        ' The handle string is resolved to an ObjectId and the surface is opened for read.
        Dim SurObj As Surface = ObjHnd2Oid(SurNam).GetObject(OpenMode.ForRead)
        Return SurObj.Intersection(PriPnt, SecPnt)
    End Function
#End Region
End Module
