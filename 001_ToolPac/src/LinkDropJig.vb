Option Strict Off
Option Explicit On
Imports Bricscad.EditorInput
Imports Bricscad.ApplicationServices
Imports Bricscad.Analysis
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.LayerManager

Public Class LinkDropJig
    Inherits EntityJig
    Private BasPnt As Point3d
    Private PmtRes As PromptPointResult
    Private UseMat As Matrix3d
    Private DwgEdt As Editor = Application.DocumentManager.MdiActiveDocument.Editor

    Sub New(ByVal BlockIns As Point3d, BlockID As ObjectId, ByVal BlkScl As Double)
        MyBase.New(New BlockReference(BlockIns, BlockID))
        Dim MyBlkRef As BlockReference = Entity

        MyBlkRef.ScaleFactors = New Scale3d(BlkScl, BlkScl, BlkScl)

    End Sub

    Protected Overrides Function Sampler(JigPmt As Bricscad.EditorInput.JigPrompts) As Bricscad.EditorInput.SamplerStatus
        PmtRes = JigPmt.AcquirePoint(vbCrLf & "DS> Pick Point:")
        ' An unmoved cursor returns NoChange, skipping the transform and redraw.
        If PmtRes.Value.IsEqualTo(BasPnt) Then
            Return SamplerStatus.NoChange
        End If

        ' Moves by the change since the last sample, e.g. BasPnt (1,1) to pick (4,5) shifts the
        ' block by (3,4).
        UseMat = Matrix3d.Displacement(BasPnt.GetVectorTo(PmtRes.Value))
        Me.Entity.TransformBy(UseMat)
        ' Must follow the transform so the next vector starts from the point just applied.
        BasPnt = PmtRes.Value
        Return SamplerStatus.OK
    End Function

    Protected Overrides Function Update() As Boolean
        Return False
    End Function



End Class
