' Drags a line in AutoCAD from the closest point on a curve to the point where a sloped direction
' meets a named surface. The caller sets PrjCrvObj, PrjSurNam and PrjUseSlp, then calls Run. On
' each cursor sample, Sampler recomputes PrjRefPnt and PrjUsePnt and shows an H/V/S readout in
' MODEMACRO. Update then copies those two points into the line's endpoints.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Class ProjectJig
    Inherits EntityJig
    Public PrjCrvObj As Curve
    Public PrjLstPnt As Point3d
    Public PrjRefPnt As Point3d
    Public PrjUsePnt As Point3d
    ''' <summary>
    ''' Slope as a percentage: the test point rises distance × slope / 100, so a distance of 10 at 5
    ''' gives 0.5 above PrjRefPnt.Z.
    ''' </summary>
    Public PrjUseSlp As Double = 0.0
    Public PrjSurNam As String
    Public PrjCurPnt As Point3d
    Public PrjCurPos As Point3d = New Point3d

    Public Sub New(ByVal LinObj As Line)
        MyBase.New(LinObj)
    End Sub

    Protected Overrides Function Update() As Boolean
        Dim LinObj As Line
        LinObj = Entity
        ' Update only mirrors points that Sampler has already computed; it does no geometry
        ' itself.
        LinObj.StartPoint = PrjRefPnt
        LinObj.EndPoint = PrjUsePnt
        Return True
    End Function

    Protected Overrides Function Sampler(ByVal JigPmt As JigPrompts) As SamplerStatus
        Dim AngOpt As New JigPromptPointOptions(vbLf & "DS> Direction (Pick to Add)")
        Dim AngRes As PromptPointResult
        Dim SurPnt As Point3d
        Dim RefPnt As Point3d
        Dim UseDst As Double
        Dim MsgStr As String
        AngOpt.BasePoint = (TryCast(Entity, Line)).StartPoint
        AngOpt.UseBasePoint = True
        AngOpt.UserInputControls = UserInputControls.GovernedByOrthoMode Or
                           UserInputControls.NullResponseAccepted Or
                           UserInputControls.Accept3dCoordinates Or
                           UserInputControls.InitialBlankTerminatesInput
        AngRes = JigPmt.AcquirePoint(AngOpt)
        ' PrjLstPnt skips the curve and surface work when the cursor has not moved since the last
        ' computed sample.
        If AngRes.Value.Equals(PrjLstPnt) = False Then
            PrjRefPnt = PrjCrvObj.GetClosestPointTo(AngRes.Value, False)
            UseDst = SupExtPoint3d.DistanceTo(PrjRefPnt, AngRes.Value)
            RefPnt = New Point3d(AngRes.Value.X, AngRes.Value.Y, PrjRefPnt.Z + UseDst * (PrjUseSlp / 100.0))
            SurPnt = Surfaces.Intersection(PrjSurNam, PrjRefPnt, RefPnt)
            ' When no intersection is found, the check is repeated with the slope passed through
            ' SupGenDouble.Inverted.
            If SupExtPoint3d.IsValid(SurPnt) = False Then
                RefPnt = New Point3d(AngRes.Value.X, AngRes.Value.Y, PrjRefPnt.Z + UseDst * (SupGenDouble.Inverted(PrjUseSlp) / 100.0))
                SurPnt = Surfaces.Intersection(PrjSurNam, PrjRefPnt, RefPnt)
            End If
            If SupExtPoint3d.IsValid(SurPnt) = True Then
                PrjUsePnt = SurPnt
            Else
                ' When both attempts fail, the previous surface point is kept, so the line end and
                ' the readout stay where they were.
                SurPnt = PrjUsePnt
            End If
            PrjLstPnt = AngRes.Value
            MsgStr = ""
            MsgStr = MsgStr & "H: " & SupExtPoint3d.DistanceTo(PrjRefPnt, SurPnt).ToString("0.0000") & "   "
            MsgStr = MsgStr & "V: " & SupGenDouble.Subtract(SurPnt.Z, PrjRefPnt.Z).ToString("0.0000") & "   "
            MsgStr = MsgStr & "S: " & SupExtPoint3d.DistanceTo(PrjRefPnt, SurPnt, Inclined:=True).ToString("0.0000")
            Core.Application.SetSystemVariable("MODEMACRO", MsgStr)
        End If
        If AngRes.Status = PromptStatus.Cancel Then Return SamplerStatus.Cancel
        ' PrjCurPos is tracked apart from PrjLstPnt; NoChange tells the drag not to redraw.
        If AngRes.Value.Equals(PrjCurPos) Then
            Return SamplerStatus.NoChange
        Else
            PrjCurPos = AngRes.Value
            Return SamplerStatus.OK
        End If
    End Function

    Public Function Run() As PromptStatus
        Dim JigRes As PromptResult
        JigRes = SupExtEditor.ActEdt().Drag(Me)
        ' Clears the readout whether the drag ended with OK or Cancel.
        Core.Application.SetSystemVariable("MODEMACRO", "")
        Return JigRes.Status
    End Function
End Class
