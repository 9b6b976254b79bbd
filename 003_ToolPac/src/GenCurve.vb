' Solves a circular arc from two known elements or from points and stores every result in public
' fields. Fields start at -1, with BulFac at 0 and the flags False, to mark them unknown. A
' constructor sets the known values and SolveGeneral derives the remaining lengths, angles and
' areas. The point constructors then call SolvePoints, when a curve was found, to place the
' center, arc midpoint and azimuths. CrvSol and PtsSol record which stage finished, and SolveAlong
' returns points only when PtsSol is set. IntAng is in radians, while the azimuth fields and
' TotDeg are in degrees.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class GenCurve
    Implements IDisposable

#Region "Declarations"
    <DebuggerBrowsable(DebuggerBrowsableState.Never), ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> Private Disposed As Boolean = False
    Public BulFac As Double
    Public CrvSol As Boolean
    Public ArcCot As Double
    Public ArcLen As Double
    Public ArcMid As Point3d
    Public BegAzi As Double
    Public BegPnt As Point3d
    Public BegCen As Double
    Public CenEnd As Double
    Public CenPnt As Point3d
    Public ChdAzi As Double
    Public ChdDis As Double
    Public ChdMid As Point3d
    Public ClkWis As Boolean
    Public CrvDir As Double
    Public DegCrv As Double
    Public ExtDis As Double
    Public EndAzi As Double
    Public EndPnt As Point3d
    Public IntAng As Double
    Public IntPnt As Point3d
    Public MidOrd As Double
    Public PtsSol As Boolean
    Public Radius As Double
    Public SecAre As Double
    Public SegAre As Double
    Public TanLen As Double
    Public TotDeg As Double
#End Region

#Region "Initiator"
    Protected Overridable Overloads Sub Dispose(ByVal Disposing As Boolean)
        If Not (Me.Disposed) Then
        End If
        Me.Disposed = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' SolveGeneral treats any negative value as unknown, so a field set before it runs is kept and
    ''' only the rest are derived.
    ''' </summary>
    Private Sub InitVars()
        ArcCot = -1
        ArcLen = -1
        BegAzi = -1
        BegCen = -1
        CenEnd = -1
        BulFac = 0
        ChdAzi = -1
        ChdDis = -1
        ClkWis = False
        CrvSol = False
        DegCrv = -1
        EndAzi = -1
        ExtDis = -1
        IntAng = -1
        MidOrd = -1
        PtsSol = False
        SecAre = -1
        SegAre = -1
        Radius = -1
        TanLen = -1
        TotDeg = -1
    End Sub

    Public Sub New()
        InitVars()
    End Sub

    Public Sub New(ByVal ChdBeg As Point3d, ByVal ChdEnd As Point3d, ByVal UseBul As Double)
        InitVars()
        Me.BegPnt = ChdBeg
        Me.EndPnt = ChdEnd
        Me.BulFac = UseBul
        Me.ChdDis = Distance(BegPnt, EndPnt, False)
        If BulFac <> 0 Then
            ' With bulge b the central angle is 4·atan|b| and the radius is half the chord over
            ' sin(2·atan|b|). For b = 1 and a chord of 10 this gives IntAng = π and Radius = 5, a
            ' half circle.
            Me.IntAng = Math.Atan(Math.Abs(BulFac)) * 4
            Me.Radius = Math.Abs(Me.ChdDis / 2 / Math.Sin(Math.Atan(Math.Abs(BulFac)) * 2))
            SolveGeneral()
            SolvePoints()
        End If
    End Sub

    Public Sub New(ByVal ChdBeg As Point3d, ByVal CrvPnt As Point3d, ByVal ChdEnd As Point3d)
        InitVars()
        Me.BegPnt = ChdBeg
        Me.EndPnt = ChdEnd

        Dim SlnInt As Integer
        ' The center is where the perpendicular bisectors of the two sub-chords meet. Each
        ' bisector is drawn from a sub-chord midpoint as a 5-unit segment at 90° or 270° to that
        ' sub-chord.
        Dim BegCrv As Point3d = PntPolar(BegPnt, Azimuth(BegPnt, CrvPnt), Distance(BegPnt, CrvPnt, False) / 2, Double.MinValue)
        Dim EndCrv As Point3d = PntPolar(CrvPnt, Azimuth(CrvPnt, EndPnt), Distance(CrvPnt, EndPnt, False) / 2, Double.MinValue)
        Dim BegLe1, BegLe2, EndLe1, EndLe2 As Point3d
        BegLe1 = PntPolar(BegCrv, Azimuth(BegPnt, CrvPnt) + 90, 5, Double.MinValue)
        BegLe2 = PntPolar(BegCrv, Azimuth(BegPnt, CrvPnt) + 270, 5, Double.MinValue)
        EndLe1 = PntPolar(EndCrv, Azimuth(CrvPnt, EndPnt) + 90, 5, Double.MinValue)
        EndLe2 = PntPolar(EndCrv, Azimuth(CrvPnt, EndPnt) + 270, 5, Double.MinValue)
        ' The 270° pair is tried first and the 90° pair only if that gives no intersection. When
        ' neither does, every field keeps its InitVars value.
        SlnInt = PntIntDirDir(BegCrv, BegLe2, EndCrv, EndLe2, CenPnt)
        If SlnInt = 0 Then
            SlnInt = PntIntDirDir(BegCrv, BegLe1, EndCrv, EndLe1, CenPnt)
        End If
        If SlnInt > 0 Then
            SetElevAbsolute(CenPnt, 0)
            ClkWis = Clockwise(New List(Of Point3d)({BegPnt, CrvPnt, EndPnt}))
            ' Radius is the average of the center's distances to the two ends. BulFac is still 0
            ' here, so SolveGeneral sets it to the positive tan(IntAng/4). It is then negated for
            ' a clockwise arc so that SolvePoints places the center on the matching side.
            Me.IntAng = Deg2Rad(Angle3P(CenPnt, BegPnt, EndPnt, ClkWis))
            Me.Radius = (Distance(CenPnt, BegPnt, False) + Distance(CenPnt, EndPnt, False)) * 0.5
            SolveGeneral()
            If ClkWis Then
                Me.BulFac = -Me.BulFac
            End If
            SolvePoints()
        End If
    End Sub

    ''' <summary>
    ''' PrcMth selects which two elements PrmOne and PrmTwo hold, with angles given in degrees.
    ''' Since no points are known, PtsSol stays False. An unrecognised code leaves every field at
    ''' its InitVars value.
    ''' </summary>
    Public Sub New(ByVal PrcMth As String, ByVal PrmOne As Double, ByVal PrmTwo As Double)
        InitVars()
        Select Case PrcMth
            Case "BC"
                'InitBulChd
                BulFac = PrmOne
                ChdDis = PrmTwo
                If BulFac <> 0 Then
                    IntAng = Math.Atan(Math.Abs(BulFac)) * 4
                    Radius = Math.Abs(ChdDis / 2 / Math.Sin(Math.Atan(Math.Abs(BulFac)) * 2))
                    SolveGeneral()
                End If
            Case "CD"
                'InitChdDel
                ChdDis = PrmOne
                IntAng = Deg2Rad(PrmTwo)
                ' Example: a chord of 10 with a 60° angle gives Radius = 10 / (2·sin 30°) = 10.
                Radius = ChdDis / (2 * Math.Sin(IntAng / 2))
                SolveGeneral()
            Case "CR"
                'InitChdRad
                ChdDis = PrmOne
                Radius = PrmTwo
                ArcLen = 2 * Radius * ArcSin(ChdDis / (2 * Radius))
                IntAng = ArcLen / Radius
                SolveGeneral()
            Case "DR"
                'InitDelRad
                IntAng = Deg2Rad(PrmOne)
                Radius = PrmTwo
                SolveGeneral()
            Case "DL"
                'InitDelArc
                IntAng = Deg2Rad(PrmOne)
                ArcLen = PrmTwo
                Radius = ArcLen / IntAng
                SolveGeneral()
            Case "DT"
                'InitDelTan
                IntAng = Deg2Rad(PrmOne)
                TanLen = PrmTwo
                Radius = TanLen / (Math.Sin(IntAng / 2) / Math.Cos(IntAng / 2))
                SolveGeneral()
            Case "LR"
                'InitArcRad
                ArcLen = PrmOne
                Radius = PrmTwo
                IntAng = ArcLen / Radius
                SolveGeneral()
            Case "RT"
                'InitRadTan
                Radius = PrmOne
                TanLen = PrmTwo
                ' Example: Radius 10 and tangent 10 give IntAng = 2·atan(1) = π/2, a quarter
                ' circle.
                IntAng = 2 * Math.Atan(TanLen / Radius)
                SolveGeneral()
        End Select
    End Sub
#End Region

#Region "Procedures"
    ''' <summary>
    ''' DesMio limits the gap between arc and chord. A chord whose middle ordinate is m spans
    ''' 2·acos((R − m)/R), so R = 100 and m = 1 give steps of about 16.2°.
    ''' </summary>
    Public Function SolveAlong(ByVal DesMio As Double) As List(Of Point3d)
        Dim CrdPts As New List(Of Point3d)
        If PtsSol Then
            Dim IniRad As Double = Rad2Deg(2 * ArcCosine((Radius - DesMio) / Radius))
            ' EndAzi is shifted by 360 on the object itself so that the loop runs in one
            ' direction: upward for a clockwise arc, downward otherwise. The start point is not
            ' returned, and the end point is returned only when it falls on a step.
            If ClkWis Then
                If EndAzi < BegAzi Then EndAzi = EndAzi + 360
            Else
                If EndAzi > BegAzi Then EndAzi = EndAzi - 360
                IniRad = -IniRad
            End If
            For Dgs As Double = BegAzi + IniRad To EndAzi Step IniRad
                CrdPts.Add(PntPolar(CenPnt, Dgs, Radius, Double.MinValue))
            Next
        End If
        Return CrdPts
    End Function

    Public Sub SolveGeneral()
        ' A zero bulge counts as unknown and is rebuilt from IntAng, which every caller in this
        ' class sets before calling.
        If BulFac = 0 Then
            BulFac = Math.Tan(IntAng / 4)
        End If
        If IntAng < 0 Then IntAng = Math.Atan(Math.Abs(BulFac)) * 4
        If ArcLen < 0 Then ArcLen = IntAng * Radius
        If ChdDis < 0 Then ChdDis = 2 * Radius * Math.Sin(IntAng / 2)
        If TanLen < 0 Then TanLen = Math.Abs(Math.Sin(IntAng / 2) / Math.Cos(IntAng / 2) * Radius)
        If MidOrd < 0 Then MidOrd = Radius * (1.0 - Math.Cos(IntAng / 2))
        If ExtDis < 0 Then
            ' At a half circle the end tangents are parallel and 1/cos(IntAng/2) has no finite
            ' value, so ExtDis is set to 0 instead.
            If FuzzEqual(IntAng, Math.PI, 0.00000001) Then
                ExtDis = 0
            Else
                ExtDis = Radius * ((1.0 / Math.Cos(IntAng / 2)) - 1)
            End If
        End If
        If ArcCot < 0 Then
            ' With b = tan(IntAng/4) this equals cot(IntAng/2); for example, b = 1 gives 0.
            ArcCot = ((1 / BulFac) - BulFac) * 0.5
        End If
        If TotDeg < 0 Then TotDeg = Rad2Deg(IntAng)
        ' Unlike the fields above, the two areas and DegCrv are recomputed on every call. DegCrv
        ' is the angle in degrees that a 100-unit arc subtends, for example 57.2958 for Radius
        ' 100.
        SecAre = Math.Abs(Radius * Radius * IntAng / 2)
        SegAre = Math.Abs(Radius * Radius * (IntAng - Math.Sin(IntAng)) / 2)
        DegCrv = Rad2Deg(100 / Radius)
        CrvSol = True
    End Sub

    ''' <summary>
    ''' Uses Radius, MidOrd, IntAng and ExtDis, so it must run after SolveGeneral. ChdDis is
    ''' overwritten with the measured chord.
    ''' </summary>
    Public Sub SolvePoints()
        ChdAzi = Azimuth(BegPnt, EndPnt)
        ChdDis = BegPnt.DistanceTo(EndPnt, False)
        ChdMid = BegPnt.HalfWayTo(EndPnt)
        ' Radius − MidOrd equals R·cos(IntAng/2), the center's offset from the chord midpoint. The
        ' bulge sign picks the side: 270° for positive, 90° for negative.
        If BulFac > 0 Then
            CenPnt = PntPolar(ChdMid, Azimuth(BegPnt, EndPnt) + 270, Radius - MidOrd, Double.MinValue)
        Else
            CenPnt = PntPolar(ChdMid, Azimuth(BegPnt, EndPnt) + 90, Radius - MidOrd, Double.MinValue)
        End If
        ' Up to a half circle, the arc midpoint lies beyond the chord midpoint as seen from the
        ' center. For a larger arc it lies on the far side of the center, so the direction is
        ' reversed.
        If IntAng <= Math.PI Then
            CrvDir = Azimuth(CenPnt, ChdMid)
        Else
            CrvDir = Azimuth(ChdMid, CenPnt)
        End If
        ArcMid = PntPolar(CenPnt, CrvDir, Radius, Double.MinValue)
        ' Radius + ExtDis equals R/cos(IntAng/2), the distance from the center to where the end
        ' tangents meet.
        IntPnt = PntPolar(CenPnt, CrvDir, (ExtDis + Radius), Double.MinValue)
        BegAzi = Azimuth(CenPnt, BegPnt)
        EndAzi = Azimuth(CenPnt, EndPnt)
        BegCen = Azimuth(BegPnt, CenPnt)
        CenEnd = Azimuth(CenPnt, EndPnt)
        ClkWis = Clockwise(New List(Of Point3d)({BegPnt, ArcMid, EndPnt}))
        PtsSol = True
    End Sub
#End Region

End Class
