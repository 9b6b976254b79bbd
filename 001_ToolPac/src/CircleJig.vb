' Lets the user size a circle by dragging around its fixed center. Sampler reads a distance from
' the center into the cached radius, and Update writes that radius to the circle and shows it in
' MODEMACRO.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Colors
Imports Bricscad.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Teigha.BoundaryRepresentation
Imports System.Math

Friend Class CircleJig
  Inherits EntityJig
  Dim JigCir As Circle
  Dim JigRad As Double
  Dim JigCen As Point3d

  Sub New(UseCir As Circle)
    MyBase.New(UseCir)
    JigCir = UseCir
    JigRad = JigCir.Radius
    JigCen = JigCir.Center
  End Sub
  Protected Overrides Function Update() As Boolean
    JigCir.Radius = JigRad
    ' The radius is shown with three decimals, so 2.5 displays as "2.500".
    Bricscad.ApplicationServices.Application.SetSystemVariable("MODEMACRO", JigCir.Radius.ToString("0.000"))
    Return True
  End Function

  Protected Overrides Function Sampler(JigPmt As JigPrompts) As SamplerStatus
    Dim JigOpt = New JigPromptDistanceOptions(vbLf & "DS> Radius:")
    JigOpt.BasePoint = JigCen
    JigOpt.UseBasePoint = True
    ' Zero and negative distances are refused at the prompt, so the radius stays positive.
    JigOpt.UserInputControls = UserInputControls.NoZeroResponseAccepted Or UserInputControls.NoNegativeResponseAccepted
    Dim DirResult As PromptDoubleResult = JigPmt.AcquireDistance(JigOpt)
    If (DirResult.Status = PromptStatus.OK) Then
      ' An unchanged distance returns NoChange, which skips a redundant Update and redraw.
      If DirResult.Value = JigRad Then ' no change
        Return SamplerStatus.NoChange
      Else
        JigRad = DirResult.Value
        Return SamplerStatus.OK
      End If
    Else
      ' Any status other than OK ends the drag.
      Return SamplerStatus.Cancel
    End If


  End Function
End Class
