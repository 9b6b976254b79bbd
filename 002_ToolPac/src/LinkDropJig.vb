' Drags a grey filled rectangle or a scaled block reference with the cursor until the user picks a
' point. StartJig seeds the tracking point from the entity and runs the drag, and Sampler shifts
' the entity by each offset and keeps that point current.
Option Explicit On
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports IntelliCAD.EditorInput
Imports Teigha.Geometry
Imports Teigha.Runtime

Public Class LinkDropJig
Inherits EntityJig


  Private BasPnt As Point3d
    Private PmtRes As PromptPointResult
    Private UseMat As Matrix3d
    Private DwgEdt As Editor = 
IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

  Public Sub New(WidVal As Double, HgtVal As Double)

    ' Corners go top-left, top-right, bottom-left, bottom-right, the order that fills a rectangle
    ' rather than a bow tie; width 4, height 2 spans (0,0) to (4,-2).
    MyBase.New(New Solid(New Point3d(0, 0, 0), New Point3d(WidVal, 0, 0), _
        New Point3d(0, -HgtVal, 0), New Point3d(WidVal, -HgtVal, 0)))
    MyBase.Entity.Color = Color.FromRgb(128, 128, 128)

  End Sub

  Public Sub New(BlockIns As Point3d, BlockID As ObjectId, BlkScl As Double)

    MyBase.New(New BlockReference(BlockIns, BlockID))
    DirectCast(MyBase.Entity, BlockReference).ScaleFactors = 
        New Scale3d(BlkScl, BlkScl, BlkScl)

  End Sub

  Public Function StartJig() As PromptPointResult

    ' Tracking starts at the block's insert point, or at the origin, where the rectangle's
    ' top-left corner is built.
    If TypeOf MyBase.Entity Is BlockReference Then
      BasPnt = DirectCast(MyBase.Entity, BlockReference).Position
    Else
      BasPnt = New Point3d(0, 0, 0)
    End If
    PmtRes = DwgEdt.Drag(Me)

    Do
      Select Case PmtRes.Status
        Case PromptStatus.Cancel
          Return Nothing
        Case PromptStatus.OK
          Return PmtRes
        Case Else
          ' Enter or any other status places nothing, as Esc does.
          Return Nothing
      End Select
    Loop While PmtRes.Status <> PromptStatus.Cancel

    Return PmtRes

  End Function

  Protected Overrides Function Sampler(JigPmt As JigPrompts) As _
      SamplerStatus

    PmtRes = JigPmt.AcquirePoint(ControlChars.CrLf & "DS> Pick Point:")
    ' An unchanged point needs no redraw.
    If PmtRes.Value.IsEqualTo(BasPnt) Then Return SamplerStatus.NoChange
    ' Moves by the difference only, since the entity already sits at the last point: from (1,1) to
    ' (3,2) it shifts by (2,1).
    UseMat = Matrix3d.Displacement(BasPnt.GetVectorTo(PmtRes.Value))
    MyBase.Entity.TransformBy(UseMat)
    BasPnt = PmtRes.Value
    Return SamplerStatus.OK

  End Function

  Protected Overrides Function Update() As Boolean
    Return False
  End Function

End Class
