' Drags a line whose start snaps to the closest point on a curve and whose end follows a sloped
' ray from that point to where it meets a named surface. Before Run is called, the caller sets
' PrjCrvObj, PrjSurNam and PrjUseSlp. During the drag, Sampler computes PrjRefPnt and PrjUsePnt
' and Update copies them onto the line. Each new sample also writes H, V and S readings of the
' current result into MODEMACRO, and Run clears that text once the drag ends.
Imports Teigha.Geometry
Imports Bricscad.EditorInput

Public Class ProjectJig
    Inherits EntityJig
    ''' <summary>
    ''' The line passed in becomes the jig entity, and Update rewrites its start and end on every
    ''' redraw.
    ''' </summary>
    Sub New(LinObj As Teigha.DatabaseServices.Line)
        MyBase.New(LinObj)
    End Sub
    Public PrjCrvObj As Teigha.DatabaseServices.Curve
    Public PrjLstPnt As Teigha.Geometry.Point3d
    Public PrjRefPnt As Teigha.Geometry.Point3d
    Public PrjUsePnt As Teigha.Geometry.Point3d
    ''' <summary>
    ''' Slope is a percentage, so each unit of horizontal distance rises by PrjUseSlp/100.
    ''' </summary>
    Public PrjUseSlp As Double = 0
    Public PrjSurNam$
    '----------------------------------------------------------------------------------- setup for last point
    Public PrjCurPnt As Teigha.Geometry.Point3d
    '----------------------------------------------------------------------------------- setup for current point
    Public PrjCurPos As New Point3d
    '----------------------------------------------------------------------------------- 
    '------------------------------------------------------------------------------------- Update the entity to the jig new positions
    Protected Overrides Function Update() As Boolean
        ' Update only copies the points that Sampler just stored, so it depends on Sampler running
        ' first.
        CType(Me.Entity, Teigha.DatabaseServices.Line).StartPoint = Me.PrjRefPnt
        CType(Me.Entity, Teigha.DatabaseServices.Line).EndPoint = Me.PrjUsePnt
        Return True
    End Function
    Protected Overrides Function Sampler(ByVal JigPmt As JigPrompts) As SamplerStatus
        Dim pPntOpt As New JigPromptPointOptions("" & vbLf & "DS> Direction (Pick to Add)")
        '-------------------------------------------------------------------------------------Set the point options for direct user input
        pPntOpt.BasePoint = TryCast(Me.Entity, Teigha.DatabaseServices.Line).StartPoint
        pPntOpt.UseBasePoint = True
        pPntOpt.UserInputControls = UserInputControls.Accept3dCoordinates Or
                UserInputControls.GovernedByOrthoMode Or
                 UserInputControls.NullResponseAccepted Or
                 UserInputControls.InitialBlankTerminatesInput
        '-------------------------------------------------------------------------------------Get input point
        Dim PntRes As Bricscad.EditorInput.PromptPointResult
        ' The projection below is recomputed only when the picked point differs from PrjLstPnt.
        PntRes = JigPmt.AcquirePoint(pPntOpt)
        '------------------------------------------------------------------------------------- 
        '--------------------------------------------------test if the last input match the current one
        If PntRes.Value.Equals(Me.PrjLstPnt) = False Then
            '--------------------------------------------------
            Me.PrjRefPnt = Me.PrjCrvObj.GetClosestPointTo(PntRes.Value, False)
            ' With Dst = 50 and PrjUseSlp = 2, IstPnt lies at the cursor's X and Y with Z =
            ' PrjRefPnt.Z + 50 × 0.02 = PrjRefPnt.Z + 1.
            Dim Dst# = DistanceTo(Me.PrjRefPnt, PntRes.Value, False)
            '
            Dim IstPnt As New Teigha.Geometry.Point3d(PntRes.Value.X,
                PntRes.Value.Y,
                Me.PrjRefPnt.Z + (Dst * (Me.PrjUseSlp / 100)))
            Dim SctPnt As Teigha.Geometry.Point3d = Surfaces.Intersection(Me.PrjSurNam, Me.PrjRefPnt, IstPnt)
            ' If the first ray finds no intersection, it is tried once more using
            ' SupGenDouble.Inverted of the slope.
            If SctPnt.IsValid = False Then
                '
                IstPnt = New Teigha.Geometry.Point3d(PntRes.Value.X,
                    PntRes.Value.Y,
                    Me.PrjRefPnt.Z + (Dst * (SupGenDouble.Inverted(Me.PrjUseSlp) / 100)))
                SctPnt = Surfaces.Intersection(Me.PrjSurNam, Me.PrjRefPnt, IstPnt)
            End If
            '
            If SctPnt.IsValid = True Then
                Me.PrjUsePnt = SctPnt
            Else
                ' When both attempts fail, the previous PrjUsePnt is kept and the readout is
                ' measured to that point instead.
                SctPnt = Me.PrjUsePnt
            End If
            '
            '
            Me.PrjLstPnt = PntRes.Value
            '
            Dim MsgTxt$ = ""
            MsgTxt &= "H: " & DistanceTo(Me.PrjRefPnt, SctPnt, False).ToString("0.0000") & "   "
            MsgTxt &= "V: " & SupGenDouble.Subtract(SctPnt.Z, Me.PrjRefPnt.Z).ToString("0.0000") & "   "
            MsgTxt &= "S: " & DistanceTo(Me.PrjRefPnt, SctPnt, True).ToString("0.0000")
            ' Setting MODEMACRO places this text in the status bar during the drag.
            Bricscad.ApplicationServices.Application.SetSystemVariable("MODEMACRO", MsgTxt)
        End If
        '--------------------------------------------------
        If PntRes.Status = PromptStatus.Cancel Then
            Return SamplerStatus.Cancel
        Else
            ' Returning NoChange for an unchanged cursor position avoids a needless redraw.
            If PntRes.Value.Equals(Me.PrjCurPos) Then
                Return SamplerStatus.NoChange
            Else
                Me.PrjCurPos = PntRes.Value
                Return SamplerStatus.OK
            End If
        End If
    End Function
    ''' <summary>
    ''' The drag calls Sampler and Update repeatedly until the user picks, cancels or gives an empty
    ''' response, and MODEMACRO is cleared afterwards whatever the status.
    ''' </summary>
    Function Run() As PromptStatus
        '----------------------------------------------------------------------------------------
        Dim Res As PromptResult = ActEdt.Drag(Me)
        '----------------------------------------------------------------------------------------
        Bricscad.ApplicationServices.Application.SetSystemVariable("MODEMACRO", "")
        '----------------------------------------------------------------------------------------
        Return Res.Status
        '----------------------------------------------------------------------------------------
    End Function
End Class
