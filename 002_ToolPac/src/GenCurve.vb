Imports Teigha.Geometry

''' <summary>
''' Circular arc elements. -1 marks a value as not yet known, so SolveGeneral fills only the missing
''' ones. CrvSol and PtsSol record which stage has run.
''' </summary>
Public Class GenCurve
    Implements IDisposable
    Private Disposed As Boolean = False

    Public ArcCot As Double           'arc cotangent
    Public ArcLen As Double           'arc length
    Public ArcMid As Point3d          'point at arc middle radius
    Public BegAzi As Double           'centered on center pnt, az begin pnt
    Public BegPnt As Point3d          'begin chord value
    Public BegCen As Double           'begin pnt to center pnt
    Public BulFac As Double           'calculated bulge factor to sweep arc
    Public CenEnd As Double           'centerpoint to end pnt
    Public CenPnt As Point3d          'center point
    Public ChdAzi As Double           'chord azimuth
    Public ChdDis As Double           'chord distance
    Public ChdMid As Point3d          'coordinate at chord midpoint
    Public ClkWis As Boolean          'if clockwise onto end pnt
    Public CrvDir As Double           'curve direction: center pnt to arc midpoint
    Public CrvSol As Boolean          'arc general problem solved
    Public DegCrv As Double           'degree of curvation (based on 100' arc length)
    Public ExtDis As Double           'extension distance from pi to curve
    Public EndAzi As Double           'centered on center pnt, az end pnt
    Public EndPnt As Point3d          'arc end point
    Public IntAng As Double           'internal angle
    Public IntPnt As Point3d          'point of intersection
    Public MidOrd As Double           'middle ordinate of chord
    Public PtsSol As Boolean          'points have been solved
    Public Radius As Double           'arc radius distance
    Public SecAre As Double           'area of circular sector
    Public SegAre As Double           'area of circular segment
    Public TanLen As Double           'tangent length (begin pnt to intersection)
    Public TotDeg As Double           'angular degree of arc disk

#Region " IDisposable Support "

    Protected Overridable Overloads Sub Dispose(ByVal Disposing As Boolean)
        If Not Me.Disposed Then
        End If
        Me.Disposed = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    Private Sub InitVars()
        ' BulFac starts at 0, not -1, because SolveGeneral derives the bulge only when it is zero.
        ArcCot = -1 : ArcLen = -1 : BegAzi = -1 : BegCen = -1 : CenEnd = -1
        BulFac = 0 : ChdAzi = -1 : ChdDis = -1 : ClkWis = False : CrvSol = False
        DegCrv = -1 : EndAzi = -1 : ExtDis = -1 : IntAng = -1 : MidOrd = -1
        PtsSol = False : SecAre = -1 : SegAre = -1
        Radius = -1 : TanLen = -1 : TotDeg = -1
    End Sub

    Public Sub New()
        InitVars()
    End Sub

    ''' <summary>
    ''' Bulge = tan(delta/4), so delta = 4·atan|b| and radius = chord/2/sin(delta/2). e.g. bulge 1
    ''' and chord 10 give delta 180° and radius 5.
    ''' </summary>
    Public Sub New(ByVal ChdBeg As Point3d, ByVal ChdEnd As Point3d,
                   ByVal UseBul As Double)

        InitVars()
        BegPnt = ChdBeg : EndPnt = ChdEnd : BulFac = UseBul

        ChdDis = SupGenMath.Distance(BegPnt, EndPnt, False)

        ' A zero bulge is a straight segment; nothing is solved and CrvSol stays False.
        If BulFac <> 0 Then
            IntAng = Math.Atan(Math.Abs(BulFac)) * 4
            Radius = Math.Abs(ChdDis / 2 / Math.Sin(Math.Atan(Math.Abs(BulFac)) * 2))
            SolveGeneral()
            ' SolvePoints uses Radius, MidOrd and ExtDis from SolveGeneral, so it must run second.
            SolvePoints()
        End If

    End Sub

    ''' <summary>
    ''' Three-point arc: the center is where the perpendicular bisectors of the two legs meet.
    ''' </summary>
    Public Sub New(ByVal ChdBeg As Point3d, ByVal CrvPnt As Point3d,
                   ByVal ChdEnd As Point3d)

        InitVars()

        BegPnt = ChdBeg
        EndPnt = ChdEnd


        'get midpoints on each leg for perpendiculars
        Dim pA As Point3d =
            SupGenMath.PntPolar(BegPnt,
                                 SupGenMath.Azimuth(BegPnt, CrvPnt),
                                 SupGenMath.Distance(BegPnt, CrvPnt, False) / 2,
                                 Double.MinValue)
        Dim pB As Point3d =
            SupGenMath.PntPolar(CrvPnt,
                                 SupGenMath.Azimuth(CrvPnt, EndPnt),
                                 SupGenMath.Distance(CrvPnt, EndPnt, False) / 2,
                                 Double.MinValue)

        'project perpendiculars at each midpoint
        Dim pC, pD, pE, pF As Point3d
        ' The length of 5 only fixes a direction for the intersection.
        pC = SupGenMath.PntPolar(pA,
                                 SupGenMath.Azimuth(BegPnt, CrvPnt) + 90,
                                 5, Double.MinValue)
        pD = SupGenMath.PntPolar(pA,
                                 SupGenMath.Azimuth(BegPnt, CrvPnt) + 270,
                                 5, Double.MinValue)
        pE = SupGenMath.PntPolar(pB,
                                 SupGenMath.Azimuth(CrvPnt, EndPnt) + 90,
                                 5, Double.MinValue)
        pF = SupGenMath.PntPolar(pB,
                                 SupGenMath.Azimuth(CrvPnt, EndPnt) + 270,
                                 5, Double.MinValue)

        'find intersection of line CD and line EF (or CF and ED)
        Dim Quad As Integer
        Quad = SupGenMath.PntIntDirDir(pA, pD,
                                       pB, pF, CenPnt)
        ' A zero result retries with the opposite perpendicular directions. If both give zero,
        ' nothing is solved.
        If Quad = 0 Then Quad = SupGenMath.PntIntDirDir(pA, pC,
                                       pB, pE, CenPnt)

        If Quad > 0 Then

            CenPnt.SetElevAbsolute(0)

            Dim vList As New List(Of Point3d) From {BegPnt, CrvPnt, EndPnt}
            ClkWis = vList.Clockwise

            'angle of sweep thru curve
            IntAng = SupGenMath.Deg2Rad(SupGenMath.Angle3P(CenPnt, BegPnt,
                                                      EndPnt, ClkWis))

            'radius as average of the two line segments
            Radius = (SupGenMath.Distance(CenPnt, BegPnt, False) +
                     SupGenMath.Distance(CenPnt, EndPnt, False)) * 0.5

            ' BulFac is still 0 here, so SolveGeneral derives it as positive. It must be negated
            ' before SolvePoints, which picks the center side from its sign.
            SolveGeneral()

            If ClkWis Then
                BulFac = -BulFac
            End If

            SolvePoints()

        End If

    End Sub

    ''' <summary>
    ''' creates a curve based in the input parameters
    ''' </summary>
    ''' <param name="PrcMth">
    ''' "DR": given delta angle in degrees and RADIUS value;
    ''' "DL": given delta angle in degrees and ARCLENGTH value;
    ''' "DT": given delta angle in degrees and TANGENTlength value;
    ''' "RT": given RADIUS and TANGENTlength value;
    ''' "CR": given chord length and RADIUS value;
    ''' "CD": given chordLength and chord-DELTAangle;
    ''' "LR": given arc LENGTH and RADIUS value;
    ''' "BC": given bulge factor and chord length
    ''' </param>
    ''' <param name="PrmOne">value of first parameter in PrcMth</param>
    ''' <param name="PrmTwo">value of second parameter in PrcMth</param>
    Public Sub New(ByVal PrcMth As String, ByVal PrmOne As Double,
                   ByVal PrmTwo As Double)
        ' Each method sets two known values and derives IntAng and Radius; SolveGeneral fills the
        ' rest. No points are set, so PtsSol stays False. An unknown code leaves every value at
        ' -1.
        InitVars()
        Select Case PrcMth
            Case "BC"                               '.BulFac by ChdDis
                BulFac = PrmOne : ChdDis = PrmTwo
                If BulFac <> 0 Then
                    IntAng = Math.Atan(Math.Abs(BulFac)) * 4
                    Radius = Math.Abs(ChdDis / 2 / Math.Sin(Math.Atan(Math.Abs(BulFac)) * 2))
                    SolveGeneral()
                End If
            Case "CD"                               '.ChdDis by IntAng
                ChdDis = PrmOne
                IntAng = SupGenMath.Deg2Rad(PrmTwo)
                ' e.g. chord 10 and 60° give radius 10/(2·0.5) = 10.
                Radius = ChdDis / (2 * Math.Sin(IntAng / 2))
                SolveGeneral()
            Case "CR"                               '.ChdDis by radius
                ChdDis = PrmOne : Radius = PrmTwo
                ' delta = 2·asin(c/2R), e.g. chord 10 and radius 10 give arc length 10.472 and
                ' delta 60°. A chord longer than 2R is outside the asin range.
                ArcLen = 2 * Radius * SupGenMath.ArcSin(ChdDis / (2 * Radius))
                IntAng = ArcLen / Radius
                SolveGeneral()
            Case "DR"                               '.IntAng by radius
                IntAng = SupGenMath.Deg2Rad(PrmOne) : Radius = PrmTwo
                SolveGeneral()
            Case "DL"                               '.IntAng by arc length
                IntAng = SupGenMath.Deg2Rad(PrmOne) : ArcLen = PrmTwo
                ' A zero angle gives an infinite radius.
                Radius = ArcLen / IntAng
                SolveGeneral()
            Case "DT"                               '.IntAng by tan length
                IntAng = SupGenMath.Deg2Rad(PrmOne) : TanLen = PrmTwo
                ' R = T/tan(delta/2), e.g. 90° and tangent 10 give radius 10.
                Radius = TanLen / (Math.Sin(IntAng / 2) / Math.Cos(IntAng / 2))
                SolveGeneral()
            Case "LR"                               '.ArcLen and radius
                ArcLen = PrmOne : Radius = PrmTwo : IntAng = ArcLen / Radius
                SolveGeneral()
            Case "RT"                               '.radius and tan len
                Radius = PrmOne : TanLen = PrmTwo
                ' e.g. radius 10 and tangent 10 give delta 90°.
                IntAng = 2 * Math.Atan(TanLen / Radius)
                SolveGeneral()
        End Select
    End Sub

    ''' <summary>
    ''' based on an arc length from PI (AlgLen) on the BegAzi line returns
    ''' the offset coordinate to the curve
    ''' </summary>
    ''' <param name="DesMio">desired MIddle Ordinate</param>
    ''' <returns>Point3d list</returns>
    Public Function SolveAlong(ByVal DesMio As Double) As List(Of Point3d)
        ' The list stays empty until SolvePoints has run.
        SolveAlong = New List(Of Point3d)

        If PtsSol Then
            Dim DesIA As Double
            DesIA = SupGenConvert.Rad2Deg(2 *
                    SupGenMath.ArcCosine((Radius - DesMio) / Radius))

            ' This changes the EndAzi field itself so the stepping loop does not wrap through
            ' 0/360; later reads see the shifted value.
            If ClkWis Then 'arc is clockwise (BulFac is positive)
                If EndAzi < BegAzi Then EndAzi += 360
            Else 'arc is counter-clockwise (BulFac is negative)
                If EndAzi > BegAzi Then EndAzi -= 360
                DesIA = -DesIA
            End If

            Dim DesCrv As Double 'desired curve
            DesCrv = BegAzi + DesIA

            ' Stepping starts one increment past BegAzi, so the begin point is not in the list.
            For ThaCrv As Double = DesCrv To EndAzi Step DesIA
                SolveAlong.Add(
                    SupGenMath.PntPolar(CenPnt, ThaCrv, Radius, Double.MinValue))
            Next

        End If

    End Function

    Public Sub SolveGeneral()
        ' The bulge is derived only when unset, so a given bulge keeps its sign.
        If BulFac = 0 Then                          'calculate bulge factor
            BulFac = Math.Tan(IntAng / 4)
        End If
        If IntAng < 0 Then                          'internal angle in radians
            IntAng = Math.Atan(Math.Abs(BulFac)) * 4
        End If
        If ArcLen < 0 Then                          'arc length
            ArcLen = IntAng * Radius
        End If
        If ChdDis < 0 Then                          'chord distance
            ChdDis = 2 * Radius * Math.Sin(IntAng / 2)
        End If
        If TanLen < 0 Then                          'tangent length
            TanLen = Math.Abs(Math.Sin(IntAng / 2) / Math.Cos(IntAng / 2) * Radius)
        End If
        If MidOrd < 0 Then                          'middle ordinate
            MidOrd = Radius * (1 - Math.Cos(IntAng / 2))
        End If
        If ExtDis < 0 Then                          'extension distance
            ' At 180° cos(delta/2) is 0 and the formula would divide by zero, so the value is set
            ' to 0.
            If SupGenDouble.FuzzEqual(IntAng, Math.PI, 0.00000001) Then
                ExtDis = 0
            Else
                ExtDis = Radius * ((1 / Math.Cos(IntAng / 2)) - 1)
            End If
        End If
        If ArcCot < 0 Then                          'arc cotangent
            ' With b = tan(delta/4), (1/b − b)/2 equals cot(delta/2); bulge 1 gives 0.
            ArcCot = (1 / BulFac - BulFac) * 0.5
        End If
        If TotDeg < 0 Then
            TotDeg = SupGenConvert.Rad2Deg(IntAng)
        End If
        ' Areas and degree of curvature are always recomputed, e.g. R 10 and 90° give a segment
        ' area of 28.54.
        SecAre = Math.Abs(Radius * Radius * IntAng / 2) 'area: sector
        SegAre = Math.Abs((Radius * Radius) * (IntAng - Math.Sin(IntAng)) / 2) 'area: segment
        ' Arc definition: the angle subtending 100 units of arc, so R 100 gives 57.2958.
        DegCrv = SupGenConvert.Rad2Deg((100 / Radius))    'degree of curvature
        CrvSol = True
    End Sub

    Public Sub SolvePoints()

        ChdAzi = SupGenMath.Azimuth(BegPnt, EndPnt)
        ' The chord is always recomputed from the actual points, replacing any given value.
        ChdDis = BegPnt.DistanceTo(EndPnt, False)
        ChdMid = BegPnt.HalfWayTo(EndPnt)

        ' The bulge sign puts the center on one side of the chord or the other, offset by R −
        ' MidOrd = R·cos(delta/2).
        If BulFac > 0 Then
            CenPnt = SupGenMath.PntPolar(ChdMid,
                            SupGenMath.Azimuth(BegPnt, EndPnt) + 270, Radius - MidOrd, Double.MinValue)
        Else
            CenPnt = SupGenMath.PntPolar(ChdMid,
                            SupGenMath.Azimuth(BegPnt, EndPnt) + 90, Radius - MidOrd, Double.MinValue)
        End If

        ' Beyond 180° the arc midpoint lies on the far side of the center from the chord midpoint,
        ' so the direction is reversed.
        If IntAng <= Math.PI Then
            CrvDir = SupGenMath.Azimuth(CenPnt, ChdMid)
        Else
            CrvDir = SupGenMath.Azimuth(ChdMid, CenPnt)
        End If
        ArcMid = SupGenMath.PntPolar(CenPnt, CrvDir, Radius, Double.MinValue)
        ' The intersection point lies on the same ray, ExtDis beyond the arc.
        IntPnt = SupGenMath.PntPolar(CenPnt, CrvDir, ExtDis + Radius, Double.MinValue)

        BegAzi = SupGenMath.Azimuth(CenPnt, BegPnt)
        EndAzi = SupGenMath.Azimuth(CenPnt, EndPnt)

        BegCen = SupGenMath.Azimuth(BegPnt, CenPnt)
        CenEnd = SupGenMath.Azimuth(CenPnt, EndPnt)

        Dim vList As New List(Of Point3d) From {BegPnt, ArcMid, EndPnt}
        ' Direction is reset from the solved points, replacing any earlier value.
        ClkWis = vList.Clockwise

        PtsSol = True

    End Sub

End Class
