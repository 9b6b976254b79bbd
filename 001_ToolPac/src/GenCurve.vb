' Solves a circular arc from several kinds of input and keeps every result in public fields. Each
' constructor resets the fields to sentinels, sets what it knows, and, when its input allows,
' calls SolveGeneral to derive the remaining dimensions from the central angle IntAng (radians),
' Radius and bulge. The point-based constructors then call SolvePoints, which places centre, arc
' midpoint and tangent intersection from BegPnt, EndPnt and the bulge sign and sets PtsSol;
' SolveAlong needs that flag and otherwise returns nothing.
Imports System.Math
Imports Teigha.Geometry

Public Class GenCurve
    Implements IDisposable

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

    Private Disposed As Boolean = False

    ''' <summary>
    ''' Only sets the Disposed flag; every field is a value, so nothing is released.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(Disposing As Boolean)
        If Disposed = False Then
        End If
        Disposed = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' -1 marks a length, angle or azimuth as unsolved and BulFac 0 marks no bulge; SolveGeneral
    ''' fills only values still negative (the bulge when 0), so known values must be set before
    ''' calling it.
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

    ''' <summary>
    ''' Bulge is tan(Δ/4), so Δ = 4·atan|b| and R = (c/2)/sin(Δ/2). For b = 1 and a chord of 10, Δ =
    ''' π and R = 5, a half circle. A zero bulge leaves everything unsolved.
    ''' </summary>
    Public Sub New(ChdBeg As Point3d, ChdEnd As Point3d, UseBul As Double)
        InitVars()
        BegPnt = ChdBeg
        EndPnt = ChdEnd
        BulFac = UseBul
        ChdDis = SupGenMath.Distance(BegPnt, EndPnt, False)
        If BulFac <> 0 Then
            IntAng = Atan(Abs(BulFac)) * 4
            Radius = Abs(ChdDis / 2 / Sin(Atan(Abs(BulFac)) * 2))
            SolveGeneral()
            SolvePoints()
        End If
    End Sub

    Public Sub New(ChdBeg As Point3d, CrvPnt As Point3d, ChdEnd As Point3d)
        InitVars()
        BegPnt = ChdBeg
        EndPnt = ChdEnd
        Dim MidVal As Integer
        ' The centre is where the perpendicular bisectors of Beg–Crv and Crv–End meet; each
        ' bisector runs through a chord midpoint, with points 5 units off it at the chord azimuth
        ' plus 90 and plus 270.
        Dim BegMid As Point3d = SupGenMath.PntPolar(BegPnt, SupGenMath.Azimuth(BegPnt, CrvPnt), SupGenMath.Distance(BegPnt, CrvPnt, False) / 2, Double.MinValue)                    'using midpoints
        Dim EndMid As Point3d = SupGenMath.PntPolar(CrvPnt, SupGenMath.Azimuth(CrvPnt, EndPnt), SupGenMath.Distance(CrvPnt, EndPnt, False) / 2, Double.MinValue)                    'and relations to off-set tangent
        Dim BegAft As Point3d = PntPolar(BegMid, SupGenMath.Azimuth(BegPnt, CrvPnt) + 90, 5, Double.MinValue)
        Dim BegFor As Point3d = PntPolar(BegMid, SupGenMath.Azimuth(BegPnt, CrvPnt) + 270, 5, Double.MinValue)   'get a point in front and behind the perpendicular
        Dim EndAft As Point3d = PntPolar(EndMid, SupGenMath.Azimuth(CrvPnt, EndPnt) + 90, 5, Double.MinValue)
        Dim EndFor As Point3d = PntPolar(EndMid, SupGenMath.Azimuth(CrvPnt, EndPnt) + 270, 5, Double.MinValue)
        ' A result above 0 is treated as an intersection; when the 270-side pair gives 0, the
        ' 90-side pair is tried.
        MidVal = SupGenMath.PntIntDirDir(BegMid, BegFor, EndMid, EndFor, CenPnt)
        If MidVal = 0 Then
            MidVal = SupGenMath.PntIntDirDir(BegMid, BegAft, EndMid, EndAft, CenPnt)
        End If

        If MidVal > 0 Then         'if an Intersection was found then
            SupExtPoint3d.SetElevAbsolute(CenPnt, 0)
            Dim TmpPts As New List(Of Point3d)({BegPnt, CrvPnt, EndPnt})
            ClkWis = SupExtPoint3d.Clockwise(TmpPts)
            IntAng = Deg2Rad(SupGenMath.Angle3P(CenPnt, BegPnt, EndPnt, ClkWis))
            Radius = (SupGenMath.Distance(CenPnt, BegPnt, False) + SupGenMath.Distance(CenPnt, EndPnt, False)) * 0.5
            SolveGeneral()
            ' SolveGeneral derives the bulge from tan(Δ/4) without regard to direction, so its
            ' sign is flipped for clockwise point order, and SolvePoints then rebuilds CenPnt and
            ' ClkWis from that sign.
            If ClkWis = True Then BulFac = 0 - BulFac : ArcCot = 0 - ArcCot
            SolvePoints()
        End If
    End Sub

    ''' <summary>
    ''' PrcMth is a two-letter code for the known pair, with angles given in degrees. No path calls
    ''' SolvePoints, so SolveAlong returns an empty list, and an unknown code leaves every field
    ''' unsolved.
    ''' </summary>
    Public Sub New(PrcMth As String, PrmOne As Double, PrmTwo As Double)
        InitVars()
        Select Case PrcMth
            Case "BC"   'Bulge and Chord Distance
                BulFac = PrmOne
                ChdDis = PrmTwo
                If BulFac <> 0 Then
                    IntAng = Atan(Abs(BulFac)) * 4
                    Radius = Abs(ChdDis / 2 / Sin(Atan(Abs(BulFac)) * 2))
                    SolveGeneral()
                End If

            Case "CD"   'Chord and Angle
                ChdDis = PrmOne
                IntAng = Deg2Rad(PrmTwo)
                Radius = ChdDis / (2 * Sin(IntAng / 2))
                SolveGeneral()

            Case "CR"   'Chord length and radius
                ChdDis = PrmOne
                Radius = PrmTwo
                ' Δ = 2·asin(c/2R), so only arcs up to a half circle result: c = 10 and R = 10
                ' give Δ = 60° and ArcLen 10.472.
                ArcLen = (2 * Radius) * SupGenMath.ArcSin(ChdDis / (2 * Radius))
                IntAng = ArcLen / Radius
                SolveGeneral()

            Case "DR"   'Delta angle and radius
                IntAng = Deg2Rad(PrmOne)
                Radius = PrmTwo
                SolveGeneral()

            Case "DL"   'Delta angle and arc length
                IntAng = Deg2Rad(PrmOne)
                ArcLen = PrmTwo
                Radius = ArcLen / IntAng
                SolveGeneral()

            Case "DT"   'Delta angle and tangent
                IntAng = Deg2Rad(PrmOne)
                TanLen = PrmTwo
                Radius = TanLen / (Sin(IntAng / 2) / Cos(IntAng / 2))
                SolveGeneral()

            Case "LR"   'Arc length and radius
                ArcLen = PrmOne
                Radius = PrmTwo
                IntAng = ArcLen / Radius
                SolveGeneral()

            Case "RT"   'Radius and tangent length
                Radius = PrmOne
                TanLen = PrmTwo
                IntAng = 2 * Atan(TanLen / Radius)
                SolveGeneral()

            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Returns points on the arc whose chords stay within DesMio (middle ordinate) of it, stepping
    ''' by azimuth from the beginning; the begin point is left out and the loop stops at the last
    ''' step not past EndAzi.
    ''' </summary>
    Public Function SolveAlong(DesMio As Double) As List(Of Point3d)
        Dim NewPnts As New List(Of Point3d)
        If PtsSol = True Then       'if the set of points has been solved for
            ' Step = 2·acos((R − m)/R); R = 100 and m = 1 give about 16.2°.
            Dim AziInc As Double = Rad2Deg(2 * SupGenMath.ArcCosine((Radius - DesMio) / Radius))
            If ClkWis = True Then
                ' EndAzi is shifted by 360 so the loop runs one way without wrapping, and the
                ' shifted value stays in the field.
                If EndAzi < BegAzi Then EndAzi = EndAzi + 360
            Else
                If EndAzi > BegAzi Then EndAzi = EndAzi - 360
                AziInc = 0 - AziInc
            End If
            For AziCur As Double = BegAzi + AziInc To EndAzi Step AziInc
                NewPnts.Add(SupGenMath.PntPolar(CenPnt, AziCur, Radius, Double.MinValue))
            Next
        End If
        Return NewPnts

    End Function

    ''' <summary>
    ''' Fills, in this order, only fields still at their sentinels; SecAre, SegAre and DegCrv are
    ''' always recomputed. For Δ = 90° and R = 10: bulge 0.4142, ArcLen 15.708, chord 14.142,
    ''' tangent 10, middle ordinate 2.929, external 4.142.
    ''' </summary>
    Public Sub SolveGeneral()
        If BulFac = 0 Then BulFac = Tan(IntAng / 4)
        If IntAng < 0 Then IntAng = Atan(Abs(BulFac)) * 4
        If ArcLen < 0 Then ArcLen = IntAng * Radius
        If ChdDis < 0 Then ChdDis = (2 * Radius) * (Sin(IntAng / 2))
        If TanLen < 0 Then TanLen = Abs(Sin(IntAng / 2) / Cos(IntAng / 2) * Radius)
        If MidOrd < 0 Then MidOrd = Radius * (1 - Cos(IntAng / 2))
        If ExtDis < 0 Then
            ' At a half circle cos(Δ/2) is 0, so the external distance is set to 0 instead of
            ' dividing.
            If SupGenDouble.FuzzEqual(IntAng, PI, 10 ^ -8) = True Then
                ExtDis = 0
            Else
                ExtDis = Radius * ((1 / Cos(IntAng / 2)) - 1)
            End If
        End If
        ' (1/b − b)/2 equals cot(Δ/2) for a positive bulge.
        If ArcCot < 0 Then ArcCot = ((1 / BulFac) - BulFac) * 0.5
        If TotDeg < 0 Then TotDeg = Rad2Deg(IntAng)
        SecAre = Abs(Radius * Radius * IntAng / 2)
        SegAre = Abs((Radius * Radius * (IntAng - Sin(IntAng))) / 2)
        ' The angle a 100-unit arc subtends: R = 100 gives 57.2958.
        DegCrv = Rad2Deg(100 / Radius)
        CrvSol = True

    End Sub

    Public Sub SolvePoints()
        ChdAzi = Azimuth(BegPnt, EndPnt)
        ChdDis = SupExtPoint3d.DistanceTo(BegPnt, EndPnt, False)
        ChdMid = SupExtPoint3d.HalfWayTo(BegPnt, EndPnt)
        If BulFac > 0 Then
            ' The centre lies R·cos(Δ/2) from the chord midpoint, on the side chosen by the bulge
            ' sign; that distance turns negative past a half circle.
            CenPnt = PntPolar(ChdMid, SupGenMath.Azimuth(BegPnt, EndPnt) + 270, Radius - MidOrd, Double.MinValue)
        Else
            CenPnt = PntPolar(ChdMid, SupGenMath.Azimuth(BegPnt, EndPnt) + 90, Radius - MidOrd, Double.MinValue)
        End If
        ' At a half circle the centre falls on the chord midpoint, so the direction comes from the
        ' chord azimuth; past a half circle the arc midpoint lies beyond the centre, so the
        ' direction is reversed.
        If SupGenDouble.FuzzEqual(IntAng, PI, 10 ^ -8) = True Then
            CrvDir = ChdAzi + If(BulFac > 0, 90, 270)
        ElseIf IntAng <= PI Then
            CrvDir = SupGenMath.Azimuth(CenPnt, ChdMid)
        Else
            CrvDir = SupGenMath.Azimuth(ChdMid, CenPnt)
        End If
        ArcMid = SupGenMath.PntPolar(CenPnt, CrvDir, Radius, Double.MinValue)
        ' At R + ExtDis, which is R/cos(Δ/2), from the centre, this is where the end tangents
        ' meet.
        IntPnt = SupGenMath.PntPolar(CenPnt, CrvDir, ExtDis + Radius, Double.MinValue)
        BegAzi = SupGenMath.Azimuth(CenPnt, BegPnt)
        EndAzi = SupGenMath.Azimuth(CenPnt, EndPnt)
        BegCen = SupGenMath.Azimuth(BegPnt, CenPnt)
        CenEnd = SupGenMath.Azimuth(CenPnt, EndPnt)
        Dim TmpPts As New List(Of Point3d)({BegPnt, ArcMid, EndPnt})
        ClkWis = SupExtPoint3d.Clockwise(TmpPts)
        PtsSol = True

    End Sub

End Class
