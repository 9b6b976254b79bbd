' Lets the user drag a circle's radius around its fixed centre. Sampler reads a distance from the
' centre and stores it, and Update writes that radius into the circle and shows it in the status
' bar.
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Friend Class CircleJig
    Inherits Autodesk.AutoCAD.EditorInput.EntityJig
    Dim JigCir As Circle
    ''' <summary>
    ''' Last accepted radius, which Sampler compares against to skip redraws.
    ''' </summary>
    Dim JigRad As Double
    Dim JigCen As Point3d
    Sub New(ByVal UseCir As Circle)

        ' Nimmt den Kreis auf
        MyBase.New(UseCir)
        JigCir = UseCir
        JigRad = JigCir.Radius
        JigCen = JigCir.Center
    End Sub
    ' Zeichnet den Kreis neu 	
    Protected Overrides Function Update() As Boolean
        JigCir.Radius = JigRad
        ' Shows three decimals through MODEMACRO, e.g. 2.5 appears as 2.500.
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("MODEMACRO", JigCir.Radius.ToString("0.000"))
        Return True
    End Function
    Protected Overrides Function Sampler(ByVal JigPmt As JigPrompts) As SamplerStatus
        Dim PromptDistance As New JigPromptDistanceOptions(vbLf & "DS> Radius:")
        ' Measuring from the centre makes the distance the radius, so a cursor 5 units away gives
        ' radius 5.
        PromptDistance.BasePoint = JigCen
        PromptDistance.UseBasePoint = True
        PromptDistance.UserInputControls = UserInputControls.NoZeroResponseAccepted Or
                UserInputControls.NoNegativeResponseAccepted
        Dim PromptPoint As PromptDoubleResult = JigPmt.AcquireDistance(PromptDistance)
        If PromptPoint.Status = PromptStatus.OK Then
            ' An unchanged value returns NoChange, so no redraw follows.
            If PromptPoint.Value = JigRad Then
                Return SamplerStatus.NoChange
            Else
                JigRad = PromptPoint.Value
                Return SamplerStatus.OK
            End If
		Else
			' Any status other than OK, such as Esc, ends the drag.
			Return SamplerStatus.Cancel
        End If
    End Function
End Class
