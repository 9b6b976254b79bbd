Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class LinkDropJig : Inherits EntityJig
    Dim BasPnt As Point3d '   Base point for drag based entities
    Dim PmtRes As PromptPointResult
    Dim UseMat As Matrix3d
    Dim DwgEdt As Editor = DocumentManager.MdiActiveDocument.Editor

    Sub New(ByVal BlockIns As Point3d, ByVal BlockID As ObjectId, ByVal BlkScl As Double)
        MyBase.New(New BlockReference(BlockIns, BlockID))
        BasPnt = BlockIns

        With CType(Me.Entity, BlockReference)
            .ScaleFactors = New Scale3d(BlkScl, BlkScl, BlkScl)
        End With
    End Sub

    Protected Overrides Function Sampler(ByVal JigPmt As JigPrompts) As SamplerStatus
        PmtRes = JigPmt.AcquirePoint( _
            vbCrLf & "DS> Pick Point:")
        If PmtRes.Status <> PromptStatus.OK Then
            Return SamplerStatus.Cancel
        End If

        ' An unchanged point returns NoChange so the preview is not redrawn.
        If PmtRes.Value.IsEqualTo(BasPnt) = True Then
            Return SamplerStatus.NoChange
        Else
            ' Moves the block by the cursor's shift since the last sample; BasPnt starts at the
            ' insertion point, so the first move is measured from there.
            UseMat = Matrix3d.Displacement(BasPnt.GetVectorTo(PmtRes.Value))
            Me.Entity.TransformBy(UseMat)
            BasPnt = PmtRes.Value
            Return SamplerStatus.OK
        End If
    End Function

    ''' <summary>
    ''' Sampler already moved the entity, so nothing is applied here.
    ''' </summary>
    Protected Overrides Function Update() As Boolean
        Return False
    End Function
End Class
