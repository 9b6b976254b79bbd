' Drags a circle's radius interactively: Sampler reads a distance measured from the fixed center
' and stores it when it changes, then Update applies it to the circle and shows it in MODEMACRO.
Option Explicit On
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.EditorInput
Imports IntelliCAD.ApplicationServices
Friend Class CircleJig
       Inherits EntityJig
       Dim JigCir As Circle
       Dim JigRad As Double
       Dim JigCen As Point3d
       '
       Sub New(ByVal UseCir As Circle)
           MyBase.New(UseCir)
           JigCir = UseCir
           ' Seeding from the circle lets Sampler report NoChange until the measured distance
           ' actually moves.
           JigRad = JigCir.Radius
           JigCen = JigCir.Center
       End Sub
       Protected Overrides Function Update() As Boolean
           JigCir.Radius = JigRad
           ' A radius of 2.5 displays as 2.500.
           IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("MODEMACRO", JigCir.Radius.ToString("0.000"))
           Return True
       End Function
       Protected Overrides Function Sampler(ByVal JigPmt As JigPrompts) As SamplerStatus
           Dim JigPmtDO As New JigPromptDistanceOptions(vbLf & "DS> Radius:")
           JigPmtDO.BasePoint = JigCen
           JigPmtDO.UseBasePoint = True
           ' Zero or negative distances are refused, so the circle never gets a degenerate radius.
           JigPmtDO.UserInputControls = UserInputControls.NoZeroResponseAccepted Or UserInputControls.NoNegativeResponseAccepted
           Dim JigRes As PromptDoubleResult = JigPmt.AcquireDistance(JigPmtDO)
           If JigRes.Status <> PromptStatus.OK Then
               Return SamplerStatus.Cancel
           End If
           If JigRes.Value = JigRad Then
               Return SamplerStatus.NoChange
           Else
               JigRad = JigRes.Value
           End If
           Return SamplerStatus.OK
       End Function
   End Class
