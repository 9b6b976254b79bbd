' Drags a temporary line from a curve to a named surface as the cursor moves. Run starts the drag
' through ActEdt.Drag. Sampler snaps a reference point onto PrjCrvObj, casts a sloped ray toward
' the cursor and intersects it with the surface, and Update draws the line between those points.
' PrjCrvObj, PrjSurNam and PrjUseSlp must be set before Run.
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Imports GEOPAC

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime

Imports System.Object
Imports System.Array

Public Class ProjectJig
    Inherits EntityJig

    Public PrjCrvObj As Curve
    Public PrjLstPnt, PrjRefPnt, PrjUsePnt As Point3d
    ''' <summary>
    ''' Slope in percent: the ray rises Hrz * PrjUseSlp / 100, so 5 over a horizontal distance of 20
    ''' gives a rise of 1.
    ''' </summary>
    Public PrjUseSlp As Double = 0.0
    Public PrjSurNam As String

    Public PrjCurPnt As Point3d
    ''' <summary>
    ''' Last cursor position reported to the jig, used to answer NoChange.
    ''' </summary>
    Public PrjCurPos As Point3d = New Point3d(0, 0, 0)

    Public Sub New(ByVal LinObj As Line)
        MyBase.New(LinObj)
    End Sub

    Protected Overrides Function Update() As Boolean

        DirectCast(Me.Entity, Line).StartPoint = PrjRefPnt
        DirectCast(Me.Entity, Line).EndPoint = PrjUsePnt

        Return True

    End Function

    Protected Overrides Function Sampler(ByVal JigPmt As JigPrompts) As SamplerStatus

        Dim V3d As Point3d
        Dim PtrObj As Point3d : PtrObj = New Point3d(0, 0, 0)

        Dim JigOpt As JigPromptPointOptions
        JigOpt = New JigPromptPointOptions(vbLf & "DS> Direction (Pick to Add)")

        JigOpt.BasePoint = TryCast(Me.Entity, Line).StartPoint
        JigOpt.UseBasePoint = True
        JigOpt.UserInputControls = (UserInputControls.GovernedByOrthoMode Or _
                                                UserInputControls.NullResponseAccepted Or _
                                             UserInputControls.Accept3dCoordinates Or _
                                                UserInputControls.InitialBlankTerminatesInput)

        Dim PrjPtrRes As PromptPointResult
        PrjPtrRes = JigPmt.AcquirePoint(JigOpt)

        ' Skips the costly snap and intersection when the cursor matches the last computed point.
        If Not PrjPtrRes.Value.Equals(PrjLstPnt) Then

            ' The False flag keeps the reference point within the curve's own extent.
            PrjRefPnt = PrjCrvObj.GetClosestPointTo(PrjPtrRes.Value, False)

            Dim Hrz As Double = PrjRefPnt.DistanceTo(PrjPtrRes.Value, False)
            V3d = New Point3d(PrjPtrRes.Value.X, PrjPtrRes.Value.Y, PrjRefPnt.Z + (Hrz * (PrjUseSlp / 100)))
            PtrObj = Surfaces.Intersection(Me.PrjSurNam, PrjRefPnt, V3d)

            If Not PtrObj.IsValid Then
                ' If the first ray misses the surface, retries with SupGenDouble.Inverted applied
                ' to the slope.
                V3d = New Point3d(PrjPtrRes.Value.X, PrjPtrRes.Value.Y, PrjRefPnt.Z + (Hrz * (SupGenDouble.Inverted(PrjUseSlp) / 100)))
                PtrObj = Surfaces.Intersection(Me.PrjSurNam, PrjRefPnt, V3d)
            End If

            If PtrObj.IsValid Then
                PrjUsePnt = PtrObj
            Else
                ' When both rays miss, the line keeps the last valid surface point.
                PtrObj = PrjUsePnt
            End If

            PrjLstPnt = PrjPtrRes.Value

            Dim TxtStr As String : TxtStr = ""
            TxtStr &= "H: " & PrjRefPnt.DistanceTo(PrjUsePnt, False).ToString("0.0000") & "   "
            TxtStr &= "V: " & SupGenDouble.Subtract(PrjUsePnt.Z, PrjRefPnt.Z).ToString("0.0000") & "   "
            TxtStr &= "S: " & PrjRefPnt.DistanceTo(PrjUsePnt, True).ToString("0.0000")
            ' Shows the measurements in the status bar while dragging.
            Call Core.Application.SetSystemVariable("MODEMACRO", TxtStr)

        End If

        If PrjPtrRes.Status = PromptStatus.[Error] Then Return SamplerStatus.Cancel
        ' Returning NoChange for an unmoved cursor avoids redrawing.
        If PrjPtrRes.Value.Equals(PrjCurPos) Then
            Return SamplerStatus.NoChange
        Else
            PrjCurPos = PrjPtrRes.Value
            Return SamplerStatus.OK
        End If

    End Function

    Public Function Run() As PromptStatus

        Dim PrjEdDrg As PromptResult
        PrjEdDrg = ActEdt.Drag(Me)
        ' Clears the status bar text whatever the drag outcome.
        Call Core.Application.SetSystemVariable("MODEMACRO", "")

        Run = PrjEdDrg.Status

    End Function

End Class
