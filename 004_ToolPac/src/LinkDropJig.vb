Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry

Public Class LinkDropJig
    Inherits EntityJig
    Private BasPnt As Point3d
    Private PmtRes As PromptPointResult
    Private UseMat As Matrix3d
    Private DwgEdt As Editor = Application.DocumentManager.MdiActiveDocument.Editor
    ''' <summary>
    ''' Corners go in Solid's order, third and fourth crossed, since perimeter order would draw a
    ''' bow tie. The top-left corner starts at the origin, so it follows the cursor.
    ''' </summary>
    Public Sub New(ByVal WidVal As Double, ByVal HgtVal As Double)
        'constructor creates the Solid
        MyBase.New(New Solid(New Point3d(0.0, 0.0, 0.0), New Point3d(WidVal, 0.0, 0.0),
                             New Point3d(0.0, -HgtVal, 0.0), New Point3d(WidVal, -HgtVal, 0.0)))
        MyBase.Entity.Color = Color.FromRgb(128, 128, 128)
    End Sub
    Public Sub New(ByVal BlockIns As Point3d, ByVal BlockID As ObjectId, ByVal BlkScl As Double)
        'constructor for dragging a new instance of a block
        MyBase.New(New BlockReference(BlockIns, BlockID))
        CType(MyBase.Entity, BlockReference).ScaleFactors = New Scale3d(BlkScl, BlkScl, BlkScl)
    End Sub
    Public Function StartJig() As PromptPointResult
        'Allow user to drag Jig randomly
        'start with (0,0)
        BasPnt = New Point3d(0.0, 0.0, 0.0)
        Do
            PmtRes = DwgEdt.Drag(Me)
            Select Case PmtRes.Status
                Case PromptStatus.Cancel 'Cancel
                    ' Callers get Nothing, not a result with Cancel status.
                    Return Nothing
                Case PromptStatus.OK 'RTNORM
                    Return PmtRes
            End Select
        Loop While PmtRes.Status <> PromptStatus.Cancel 'not Cancel
        Return PmtRes
    End Function
    Protected Overrides Function Sampler(ByVal JigPmt As JigPrompts) As SamplerStatus
        'sample PromptPoint input and do BasePoint -> Entity translation
        PmtRes = JigPmt.AcquirePoint(vbCrLf & "DS> Pick Point:")
        'if no movement, return no change status
        If PmtRes.Value.IsEqualTo(BasPnt) Then
            Return SamplerStatus.NoChange
        End If
        'for actual movement, define, transform, and update last point
        UseMat = Matrix3d.Displacement(BasPnt.GetVectorTo(PmtRes.Value))
        MyBase.Entity.TransformBy(UseMat)
        ' This must follow the transform, or the next step is measured from a stale point.
        BasPnt = PmtRes.Value
        Return SamplerStatus.OK
    End Function
    Protected Overloads Overrides Function Update() As Boolean
        'no change in Entity itself other than translocation
        Return False
    End Function
End Class
