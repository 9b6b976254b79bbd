' Lets the user drag either a gray rectangular solid or a scaled block reference to a picked
' point. Each sample moves the entity by the vector from the last base point to the cursor, then
' makes the cursor the new base. StartJig runs one drag and returns the result only on OK.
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
    ''' <summary>
    ''' Bound to whichever document is active when the jig is created.
    ''' </summary>
    Private DwgEdt As Editor = Application.DocumentManager.MdiActiveDocument.Editor

    Public Sub New(ByVal WidVal As Double, ByVal HgtVal As Double)
        'constructor creates the Solid
        MyBase.New(New Solid(New Point3d(0.0, 0.0, 0.0), New Point3d(WidVal, 0.0, 0.0),
                             New Point3d(0.0, -HgtVal, 0.0), New Point3d(WidVal, -HgtVal, 0.0)))
        MyBase.Entity.Color = Teigha.Colors.Color.FromRgb(128, 128, 128)
    End Sub

    Sub New(ByVal BlockIns As Point3d, BlockID As ObjectId, ByVal BlkScl As Double)
        MyBase.New(New BlockReference(BlockIns, BlockID))
        Dim MyBlkRef As BlockReference = Entity

        MyBlkRef.ScaleFactors = New Scale3d(BlkScl, BlkScl, BlkScl)
        ' Later displacements are measured from the insertion point.
        BasPnt = BlockIns

    End Sub

    Public Function StartJig() As PromptPointResult
        'Allow user to drag Jig randomly
        'start where the entity was built
        PmtRes = DwgEdt.Drag(Me)
        Do
            Select Case PmtRes.Status
                Case PromptStatus.Cancel 'Cancel
                    Return Nothing
                Case PromptStatus.OK 'RTNORM
                    Return PmtRes
                Case Else
                    ' Enter or any other status places nothing, as Esc does; the status never
                    ' changes inside this loop.
                    Return Nothing
            End Select
        Loop While PmtRes.Status <> PromptStatus.Cancel 'not Cancel
        Return PmtRes
    End Function

    Protected Overrides Function Sampler(JigPmt As Bricscad.EditorInput.JigPrompts) As Bricscad.EditorInput.SamplerStatus
        PmtRes = JigPmt.AcquirePoint(vbCrLf & "DS> Pick Point:")
        If PmtRes.Status <> PromptStatus.OK Then
            Return SamplerStatus.Cancel
        End If
        ' An unmoved cursor skips the transform and redraw.
        If PmtRes.Value.IsEqualTo(BasPnt) Then
            Return SamplerStatus.NoChange
        End If

        ' E.g. base (1,1,0) and cursor (4,5,0) give a displacement of (3,4,0).
        UseMat = Matrix3d.Displacement(BasPnt.GetVectorTo(PmtRes.Value))
        Me.Entity.TransformBy(UseMat)
        BasPnt = PmtRes.Value
        Return SamplerStatus.OK
    End Function

    Protected Overrides Function Update() As Boolean
        ' Sampler has already moved the entity.
        Return False
    End Function



End Class
