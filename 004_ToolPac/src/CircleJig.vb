' Drags a circle's radius: Sampler measures a distance from the fixed centre into JigRad, and
' Update writes that radius to the circle and echoes it through MODEMACRO.
Imports Autodesk.AutoCAD.Runtime
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Friend Class CircleJig
    Inherits EntityJig
    ''' <summary>
    ''' JigRad carries each accepted distance from Sampler to Update.
    ''' </summary>
    Dim JigCir As Circle, JigRad As Double, JigCen As Point3d
    Public Sub New(UseCir As Circle)
        MyBase.New(UseCir)
        JigCir = UseCir
        JigRad = JigCir.Radius
        JigCen = JigCir.Center
    End Sub
    Protected Overrides Function Update() As Boolean
        JigCir.Radius = JigRad
        ' The radius shows with three decimals, so 2.5 appears as 2.500.
        acadApp.SetSystemVariable("MODEMACRO", JigCir.Radius.ToString("0.000"))
        Return True
    End Function
    Protected Overrides Function Sampler(JigPmt As JigPrompts) As SamplerStatus
        ' The prompt rejects zero and negative distances, which keeps the radius positive.
        Dim JigPmtOptions As New JigPromptDistanceOptions(vbLf & "DS> Radius:") With {
          .BasePoint = JigCen,
          .UseBasePoint = True,
          .UserInputControls = UserInputControls.NoZeroResponseAccepted Or UserInputControls.NoNegativeResponseAccepted
         }
        Dim RadDblRes As PromptDoubleResult = JigPmt.AcquireDistance(JigPmtOptions)
        If RadDblRes.Status = PromptStatus.OK Then
            ' Returning NoChange skips a redundant redraw.
            If RadDblRes.Value = JigRad Then
                Return SamplerStatus.NoChange
            End If
            JigRad = RadDblRes.Value
            Return SamplerStatus.OK
        End If
        ' Any status other than OK, such as Esc, ends the drag.
        Return SamplerStatus.Cancel
    End Function
End Class
