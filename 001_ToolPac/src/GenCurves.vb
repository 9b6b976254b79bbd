Imports System.Math
Public Module GenCurves
#Region "Structure"
   Public Structure CrvInfo 'Primary Curve Definition
      Dim ValSol As Boolean   'Is solution valid
      Dim ArcCot As Double    'Length of Arc Cotangent
      Dim ArcLen As Double    'Length of Arc
      Dim ArcMid As PointXYZ  'Point at Midpoint of Arc
      Dim BegAzi As Double    'Beginning Azimuth from Center
      Dim BegPnt As PointXYZ  'Beginning Point
      Dim Bulge As Double     'Bulge Factor
      Dim CenPnt As PointXYZ  'Point at Center of Curve
      Dim ChdAzi As Double    'Chord Azimuth
      Dim ChdDis As Double    'Chord Distance
      Dim ChdMid As PointXYZ  'Point at middle of chord
      Dim ClkWis As Boolean   'DrawDirection ClkWis=False=CounterClockwise
      Dim DegCrv As Double    'Degree of Curvature
      Dim ExtDis As Double    'External Distance
      Dim EndAzi As Double    'Ending Azimuth from Center
      Dim EndPnt As PointXYZ  'Ending point
      Dim IntAng As Double    'Interior angle of Curve
      Dim IntPnt As PointXYZ  'Point at Intersection of Tangents
      Dim MidOrd As Double    'Length of Mid-ordinate
      Dim Radius As Double    'Radius of Curve
      Dim SecAre As Double    'Sector Area
      Dim SegAre As Double    'Segment Area
      Dim TanLen As Double    'Length of Tangent
      Dim TotDeg As Double    'Total Degrees in Curve
   End Structure 'Curve Information
#End Region


#Region "Module Scope Variables"

   Dim Pass As Boolean
#End Region

#Region "Interface Methods"

   ''' <summary>
   '''   Initialize Curve Data to default
   ''' </summary>
   Private Sub CurveSetup(ByRef PrcDat As CrvInfo)
      With PrcDat
         .ValSol = False ''Is solution valid
         .ArcCot = -1.0 ''Length of Arc Cotangent
         .ArcLen = -1.0 ''Length of Arc
         .BegAzi = -1.0 ''Beginning Azimuth from Center
         .ChdAzi = -1.0 ''Chord Azimuth
         .DegCrv = -1.0 ''Degree of Curvature
         .IntAng = -1.0 ''Interior angle of Curve
         .TanLen = -1.0 ''Length of Tangent
         .MidOrd = -1.0 ''Length of Mid-ordinate
         .ExtDis = -1.0 ''External Distance
         .Radius = -1.0 ''Radius of Curve
         .EndAzi = -1.0 ''Ending Azimuth from Center
         .ChdAzi = -1.0 ''Chord Azimuth
         .ChdDis = -1.0 ''Chord Distance
         .TotDeg = -1.0 ''Total Degrees in Curve
         .Bulge = 0.0 ''Bulge Factor
         .SecAre = 0.0 ''Sector Area
         .SegAre = 0.0 ''Segment Area
      End With
   End Sub

   ''' <summary>
   '''   Calculate Curve Information From Three Points
   ''' </summary>
   ''' <param name="Pt1">Point One</param>
   ''' <param name="Pt2">Point Two</param>
   ''' <param name="Pt3">Point Three</param>
   ''' <returns>Curve Information from three points. is the last point on the curve, Second point defines an angle halfway between.</returns>
   Public Function Curve3PntInfo(ByVal Pt1 As PointXYZ, ByVal Pt2 As PointXYZ, ByVal Pt3 As PointXYZ) As CrvInfo
      Dim Res3PN As PointXYZ                      'result pnt Five
      Dim Bis21 As PointXYZ = PntPolarX(Pt1, AzimuthX(Pt1, Pt2), DistanceX(Pt1, Pt2, False) / 2.0)
      Dim Bis22 As PointXYZ = PntPolarX(Pt2, AzimuthX(Pt2, Pt3), DistanceX(Pt2, Pt3, False) / 2.0)
      ' Bis2L/Bis2M and Bis21n/Bis22n are points 5 units either side of each chord midpoint,
      ' perpendicular to the chord. Each pair defines the perpendicular bisector, and the
      ' bisectors meet at the centre.
      Dim Bis2L As PointXYZ = PntPolarX(Bis21, AzimuthX(Pt1, Pt2) + 90.0, 5.0)
      Dim Bis21n = PntPolarX(Bis21, AzimuthX(Pt1, Pt2) + 270.0, 5.0)
      Dim Bis2M As PointXYZ = PntPolarX(Bis22, AzimuthX(Pt2, Pt3) + 90.0, 5.0)
      Dim Bis22n = PntPolarX(Bis22, AzimuthX(Pt2, Pt3) + 270.0, 5.0)
      Dim NumPnt As Integer                                           '# of pnt returned
      NumPnt = PntIntDirDirX(Bis21, Bis21n, Bis22, Bis22n, Res3PN)
      ' This retries the intersection using the opposite perpendicular directions when the first
      ' pair reports no intersection.
      If NumPnt = 0 Then
         NumPnt = PntIntDirDirX(Bis21, Bis2L, Bis22, Bis2M, Res3PN)
      End If
      Dim CrvInf As CrvInfo
      If NumPnt > 0 Then
         CurveSetup(CrvInf)
         Dim Arc3P(2) As PointXYZ
         Arc3P(0) = Pt1
         Arc3P(1) = Pt2
         Arc3P(2) = Pt3
         CrvInf.ClkWis = ClockwiseX(Arc3P)
         CrvInf.BegAzi = AzimuthX(Res3PN, Pt1)
         CrvInf.BegPnt = Pt1
         CrvInf.EndAzi = AzimuthX(Res3PN, Pt3)
         CrvInf.EndPnt = Pt3
         CrvInf.CenPnt.X = Res3PN.X
         CrvInf.CenPnt.Y = Res3PN.Y
         CrvInf.CenPnt.Z = 0.0
         CrvInf.ChdAzi = AzimuthX(Pt1, Pt3)
         CrvInf.ChdDis = DistanceX(Pt1, Pt3, False)
         ' The radius is the mean of the centre's distances to the two end points.
         CrvInf.Radius = (DistanceX(Res3PN, Pt1, False) + DistanceX(Res3PN, Pt3, False)) / 2
         CrvInf.ChdMid = PntPolarX(Pt1, CrvInf.ChdAzi, CrvInf.ChdDis / 2)
         CrvInf.TotDeg = Angle3P(XYZ2P3D(CrvInf.CenPnt), XYZ2P3D(CrvInf.BegPnt), XYZ2P3D(CrvInf.EndPnt), CrvInf.ClkWis)
         ' TotDeg is in degrees and is converted before use. Bulge is tan(sweep/4), so a 180° arc
         ' gives bulge 1 and a 90° arc about 0.414.
         CrvInf.Bulge = Tan(Deg2Rad(CrvInf.TotDeg) / 4)
         'Bulge is Negative if polyline is clockwise
         If PntWhichSideX(Pt2, Pt1, Pt3) = -1 Then
            CrvInf.Bulge = -CrvInf.Bulge
            CrvInf.ClkWis = True
         Else
            CrvInf.Bulge = Abs(CrvInf.Bulge)
            CrvInf.ClkWis = False
         End If
         ' IntAng is in radians and is always positive, taken from |bulge|. For bulge 1 it is
         ' 4·atan(1) = π.
         CrvInf.IntAng = ATan(Abs(CrvInf.Bulge)) * 4.0
         CrvInf.ArcLen = CrvInf.IntAng * CrvInf.Radius
         ' Tangent = R·tan(Δ/2), mid-ordinate = R(1 − cos(Δ/2)), external = R(sec(Δ/2) − 1). For R
         ' = 10 and Δ = 90° these give 10, 2.93 and 4.14.
         CrvInf.TanLen = Abs(Sin(CrvInf.IntAng / 2) / Cos(CrvInf.IntAng / 2) * CrvInf.Radius)
         CrvInf.MidOrd = CrvInf.Radius * (1 - Cos(CrvInf.IntAng / 2))
         If CrvInf.ExtDis < 0.0 Then
            ' At Δ = π, cos(Δ/2) is 0, so the secant form would divide by zero. The external
            ' distance is set to 0 instead.
            If FuzzEqual(CrvInf.IntAng, PI, 0.00000001) Then
               CrvInf.ExtDis = 0.0
            Else
               CrvInf.ExtDis = CrvInf.Radius * ((1 / Cos(CrvInf.IntAng / 2)) - 1)
            End If
         End If
         ' (1/b − b)/2 with b = tan(Δ/4) equals cot(Δ/2). A semicircle (b = 1) gives 0.
         CrvInf.ArcCot = (1 / CrvInf.Bulge - CrvInf.Bulge) * 0.5
         Dim MidAzi As Double = AzimuthX(CrvInf.CenPnt, CrvInf.ChdMid)
         If PntWhichSideX(CrvInf.CenPnt, Pt1, Pt3) = PntWhichSideX(Pt2, Pt1, Pt3) Then MidAzi = MidAzi + 180.0
         CrvInf.ArcMid = PntPolarX(CrvInf.CenPnt, MidAzi, CrvInf.Radius)
         CrvInf.IntPnt = PntPolarX(CrvInf.CenPnt, MidAzi, CrvInf.ExtDis + CrvInf.Radius)
         ' Sector = R²Δ/2 and segment = R²(Δ − sinΔ)/2. For R = 10 and Δ = 90° these give 78.54
         ' and 28.54.
         CrvInf.SecAre = Abs((CrvInf.Radius * CrvInf.Radius * CrvInf.IntAng) / 2)
         CrvInf.SegAre = Abs((CrvInf.Radius * CrvInf.Radius * (CrvInf.IntAng - Sin(CrvInf.IntAng))) / 2)
         CrvInf.ValSol = True
      End If
      ' When no intersection is found, CrvInf is returned at its default values, so ValSol is
      ' False and every value is zero.
      Curve3PntInfo = CrvInf
   End Function


   ''' <summary>
   '''   Compute Curve Data from two lines of text
   ''' </summary>
   ''' <param name="KnoOne">Line one of Cul data eg "ARC101.451"</param>
   ''' <param name="KnoTwo">Line two of Cul data eg "CHD 34.567"</param>
   ''' <returns>Curve Data Structure</returns>
   Public Function CurveSolve(ByVal KnoOne As String, ByVal KnoTwo As String) As CrvInfo
      Dim Dmp As Double
      Dim KeyDmp As String
      Dim KeyOne As String
      Dim KeyTwo As String
      Dim ValOne As Double
      Dim ValTwo As Double
      ' The -1 values mark "unknown". The fill-in block after the Select only computes values
      ' still below zero, so anything entered directly is kept.
      CurveSetup(CurveSolve)
      ' Pass is module-level and is also set by CrvAvgCen and CrvBezierGen, so it must be cleared
      ' before the Select.
      Pass = False
      ' The key is the first two characters and the value is the rest. CDbl throws if the
      ' remainder is not numeric.
      KeyOne = Mid(KnoOne, 1, 2)
      ValOne = CDbl(Mid(KnoOne, 3, 100))
      KeyTwo = Mid(KnoTwo, 1, 2)
      ValTwo = CDbl(Mid(KnoTwo, 3, 100))
      ' Sorting the two keys alphabetically means each pair needs only one Case, in letter order.
      If KeyOne > KeyTwo Then
         Dmp = ValOne : ValOne = ValTwo : ValTwo = Dmp
         KeyDmp = KeyOne : KeyOne = KeyTwo : KeyTwo = KeyDmp
      End If
      With CurveSolve
         ' Only the first letter of each key is used: B bulge, C chord, D degrees, L arc length, R
         ' radius, T tangent. Two keys with the same letter, or any unlisted pair, match no Case.
         ' ValSol then stays False.
         KeyDmp = Mid(KeyOne, 1, 1) & Mid(KeyTwo, 1, 1)
         Select Case KeyDmp
            Case "BC"
               .Bulge = ValOne
               .ChdDis = ValTwo
               ' A zero bulge gives no radius, so the curve is left unsolved.
               If .Bulge <> 0 Then
                  .IntAng = ATan(Abs(.Bulge)) * 4.0
                  ' This uses half-chord / sin(Δ/2), where Δ/2 = 2·atan|b|.
                  .Radius = Abs(.ChdDis / 2.0 / Sin(ATan(Abs(.Bulge)) * 2.0))
                  Pass = True
               End If
            Case "CD"
               .ChdDis = ValOne
               .IntAng = Deg2Rad(ValTwo)
               .Radius = (.ChdDis / (2.0 * Sin(.IntAng / 2.0)))
               Pass = True
            Case "CR"
               .ChdDis = ValOne
               .Radius = ValTwo
               .ArcLen = 2.0 * .Radius * ArcSin(.ChdDis / (2.0 * .Radius))
               .IntAng = .ArcLen / .Radius
               Pass = True
            Case "DR"
               .IntAng = Deg2Rad(ValOne)
               .Radius = ValTwo
               Pass = True
            Case "DL"
               .IntAng = Deg2Rad(ValOne)
               .ArcLen = ValTwo
               .Radius = .ArcLen / .IntAng
               Pass = True
            Case "DT"
               .IntAng = Deg2Rad(ValOne)
               .TanLen = ValTwo
               .Radius = .TanLen / (Sin(.IntAng / 2.0) / Cos(.IntAng / 2.0))
               Pass = True
            Case "LR"
               .ArcLen = ValOne
               .Radius = ValTwo
               .IntAng = .ArcLen / .Radius
               Pass = True
            Case "RT"
               .Radius = ValOne
               .TanLen = ValTwo
               .IntAng = 2.0 * ATan(.TanLen / .Radius)
               Pass = True
         End Select    'Type of Data
         If Pass Then
            ' A bulge of 0 is treated as unknown and derived from IntAng. A bulge computed here is
            ' never negative when IntAng is positive.
            If .Bulge = 0.0 Then .Bulge = Tan(.IntAng / 4.0)
            If .IntAng < 0.0 Then .IntAng = ATan(Abs(.Bulge)) * 4.0
            If .ArcLen < 0.0 Then .ArcLen = .IntAng * .Radius
            If .ChdDis < 0.0 Then .ChdDis = 2.0 * .Radius * Sin(.IntAng / 2.0)
            If .TanLen < 0.0 Then .TanLen = Abs(Sin(.IntAng / 2) / Cos(.IntAng / 2) * .Radius)
            If .MidOrd < 0.0 Then .MidOrd = .Radius * (1.0 - Cos(.IntAng / 2.0))
            If .ExtDis < 0.0 Then
               If FuzzEqual(.IntAng, PI, 0.00000001) Then
                  .ExtDis = 0.0
               Else
                  .ExtDis = .Radius * (1 / Cos(.IntAng / 2) - 1)
               End If
            End If
            If .ArcCot < 0.0 Then .ArcCot = (1.0 / .Bulge - .Bulge) * 0.5
            If .TotDeg < 0.0 Then .TotDeg = Rad2Deg(.IntAng)
            ' CurveSolve never sets CenPnt or ChdMid. CurveSetPoints places them and recomputes
            ' IntPnt once the end points are known.
            .IntPnt = PntPolarX(.CenPnt, AzimuthX(.CenPnt, .ChdMid), .ExtDis + .Radius)
            .SecAre = Abs((.Radius * .Radius * .IntAng) / 2)
            .SegAre = Abs((.Radius * .Radius * (.IntAng - Sin(.IntAng))) / 2)
            ' This gives the degrees subtended by a 100-unit arc. For R = 1000 that is 5.73°.
            .DegCrv = Rad2Deg(100 / .Radius)
            .ValSol = True
         End If
      End With  'Compute Curve Data from known values Re-Entrant
   End Function


   ''' <summary>
   '''   Calculates BegAng and EndAngle from two defining points and a Center
   ''' </summary>
   ''' <param name="BegPnt">Starting Point</param>
   ''' <param name="EndPnt">Ending Point</param>
   ''' <param name="CenPnt">Center Point</param>
   ''' <param name="BegAng">Beginning Angle</param>
   ''' <param name="EndAng">Ending Angle</param>
   Function CurveSetAngles(ByVal BegPnt As PointXYZ, ByVal EndPnt As PointXYZ, ByVal CenPnt As PointXYZ, ByRef BegAng As Double, ByRef EndAng As Double)
      ' AxiPnt lies on the circle in the direction of the chord midpoint as seen from the centre.
      ' The angles returned therefore describe the arc on that side of the chord.
      Dim AxiPnt As New PointXYZ 'point in large angle direction
      Dim MidOne As PointXYZ = P3D2XYZ(HalfWayTo(XYZ2P3D(BegPnt), XYZ2P3D(EndPnt)))  'midway between curve points 1 and 2
      AxiPnt = PntPolarX(CenPnt, AzimuthX(CenPnt, MidOne), DistanceX(CenPnt, BegPnt, False)) 'create arbitrary center-mid point
      Dim PntRay As PointXYZ() = {BegPnt, AxiPnt, EndPnt}      'polyline points for clockwise determination
      ' When Beg→AxiPnt→End turns clockwise the end points are swapped. BegAng to EndAng then
      ' sweeps the same arc in the opposite sense.
      If ClockwiseX(PntRay) Then
         BegAng = AngleMath(XYZ2P3D(CenPnt), XYZ2P3D(EndPnt))
         EndAng = AngleMath(XYZ2P3D(CenPnt), XYZ2P3D(BegPnt))
      Else
         BegAng = AngleMath(XYZ2P3D(CenPnt), XYZ2P3D(BegPnt))
         EndAng = AngleMath(XYZ2P3D(CenPnt), XYZ2P3D(EndPnt))
      End If
   End Function

   ''' <summary>
   '''   Set information on the curve object for display
   ''' </summary>
   ''' <param name="WrkInf">Primary User Anchor Points Used to Determine Visible Curve on Viewport </param>
   ''' <param name="BegPnt">Beginning Point</param>
   ''' <param name="EndPnt">Ending Point</param>
   Sub CurveSetPoints(ByRef WrkInf As CrvInfo, ByVal BegPnt As PointXYZ, ByVal EndPnt As PointXYZ)
      WrkInf.BegPnt = BegPnt
      WrkInf.EndPnt = EndPnt
      WrkInf.ChdMid = P3D2XYZ(HalfWayTo(XYZ2P3D(BegPnt), XYZ2P3D(EndPnt)))
      If WrkInf.Bulge > 0 Then 'Perpendicular Left of begin-end azimuth
         ' The centre lies R − MidOrd from the chord midpoint, which equals R·cos(Δ/2). For R = 10
         ' and Δ = 90° the offset is 7.07. Radius and MidOrd must already be set, and a zero bulge
         ' takes the right-hand branch.
         WrkInf.CenPnt = PntPolarX(WrkInf.ChdMid, AzimuthX(WrkInf.BegPnt, WrkInf.EndPnt) + 270.0, WrkInf.Radius - WrkInf.MidOrd)
      Else    'Perpendicular Right of begin-end azimuth
         WrkInf.CenPnt = PntPolarX(WrkInf.ChdMid, AzimuthX(WrkInf.BegPnt, WrkInf.EndPnt) + 90.0, WrkInf.Radius - WrkInf.MidOrd)
      End If
      WrkInf.ArcMid = PntPolarX(WrkInf.CenPnt, AzimuthX(WrkInf.CenPnt, WrkInf.ChdMid), WrkInf.Radius)
      WrkInf.IntPnt = PntPolarX(WrkInf.CenPnt, AzimuthX(WrkInf.CenPnt, WrkInf.ChdMid), WrkInf.ExtDis + WrkInf.Radius)
   End Sub


   ''' <summary>
   '''   Generate Circular Arc  in Parametric Form 
   ''' </summary>
   ''' <param name="ResPts">Returned array of pnt (MaxArrayDim)</param>
   ''' <param name="CenPnt">CenPnttralPoint</param>
   ''' <param name="BegPnt">StartPoint</param>
   ''' <param name="EndPnt">End Point</param>
   ''' <param name="AngInc">Angular Increment in Radians</param>
   ''' <param name="ClkWis">Is pnt generated clockwise</param>
   ''' <returns>If solution returns True</returns>
   ''' <remarks>Will calculate angle from CenPntToBeg to CenPntToEnd and ensure that sweep matches clockwise specification</remarks>
   Public Function CrvArcGen(ByVal CenPnt As PointXYZ, ByVal BegPnt As PointXYZ, ByVal EndPnt As PointXYZ, ByVal AngInc As Double, ByVal ClkWis As Boolean, ByRef ResPts() As PointXYZ) As Boolean
      ' There are 32001 slots, so the sweep divided by AngInc must stay below 32000. AngInc must
      ' be non-zero, or the loop never advances.
      ReDim ResPts(32000)
      Dim AziBeg As Double     'Azimuth start point
      Dim AziEnd As Double     'Azimuth end point
      Dim K As Long            'pointer to points defining arc
      Dim FltRad As Double     'Radius from center of arc 
      Dim Loop1 As Double      'Loop for Arc generation
      K = 0
      ResPts(K) = BegPnt
      AziBeg = AzimuthX(CenPnt, BegPnt)       'Azimuth of Beginning
      AziEnd = AzimuthX(CenPnt, EndPnt)       'Azimuth of Ending
      FltRad = (DistanceX(CenPnt, BegPnt, False) + DistanceX(CenPnt, EndPnt, False)) / 2  'Average Distance
      ' Shifting AziEnd by 360 keeps the loop monotonic. For example, clockwise from 350 to 10
      ' runs 350 to 370. AngInc is added to these azimuth values, so it uses the same unit.
      If ClkWis Then
         If AziEnd < AziBeg Then
            AziEnd = AziEnd + 360.0             'Ensure Correct Direction
         End If
      Else
         If AziEnd > AziBeg Then
            AziEnd = AziEnd - 360.0             'Ensure Correct Direction
         End If
         AngInc = -AngInc                       'Negative increment used to create counterclockwise arc
      End If
      ' The loop starts one step past AziBeg because BegPnt is already stored. EndPnt is appended
      ' afterwards so the last point is exact.
      For Loop1 = AziBeg + AngInc To AziEnd Step AngInc
         K += 1
         ResPts(K) = PntPolarX(CenPnt, Loop1, FltRad)
      Next
      K += 1
      ResPts(K) = EndPnt
      ReDim Preserve ResPts(K)
      CrvArcGen = True
   End Function

   ''' <summary>
   '''   Calculate Average Center by Averaging Radials from a series of controling points
   ''' </summary>
   ''' <param name="PntArr">Set of Splines to Average Spline End Points</param>
   ''' <param name="PntWgt">Weighting Factors</param>
   ''' <param name="AvgCen">Average Center Generated</param>
   ''' <param name="AvgRad">Average Radius</param>
   ''' <returns>If Solution Obtained the Return is True</returns>
   ''' <remarks>
   ''' Algorithms
   ''' <para># 1</para>
   ''' Determine the Pnt that is equidistant from one of the curves for 
   ''' the greatest number of points in any specified segment.<br/>
   ''' i.e. a) Project the intermediate pnt to the circle 
   ''' and measure angle with the next point.<br/>
   ''' b) Count the number of points that have the same Angle.<br/>
   ''' c) The Max set of control pnt that represent an common radial position is the RadDef
   ''' </para>
   ''' <para># 2</para>
   ''' Compute the radius from the center as the average of all
   ''' radial from the average Center to all the curves. 
   ''' </remarks>
   Public Function CrvAvgCen(ByVal PntArr() As PointXYZ, ByVal PntWgt() As Integer, ByRef AvgCen As PointXYZ, ByRef AvgRad As Double) As Boolean
      Dim NumPnt As Long              'Number of Points
      Dim IntCnt As Long              'Number of Curves
      Dim LinPnt As Long              'Pointer to Points on Curve
      Dim ResPnt As PointXYZ          'Center and Intersection
      Dim CirPnt As PointXYZ          'Vector to Average Center
      Dim Ind01 As Long               'Intermediate Variable
      Dim SumYYP As Double            'Accumulated Weighted Y
      Dim SumXXP As Double            'Accumulated Weighted X
      Dim SumZZP As Double            'Accumulated Weighted Z
      Dim SumWgt As Double            'Accumulated Weights
      Dim DisOne As Double            'Distance one
      Dim DisTwo As Double            'Distance two
      ' At least three points are needed. Each interior point forms a three-point circle with the
      ' first and last points, and PntWgt needs one weight per interior point.
      NumPnt = UBound(PntArr) + 1
      IntCnt = NumPnt - 2
      Dim CrvEls(IntCnt - 1) As CrvInfo      'Intermediate Element
      Dim CenPts(IntCnt - 1) As PointXYZ    'Centers of each element
      Dim CenRad(IntCnt - 1) As Double      'Vector of Radii
      Dim CenWgt(IntCnt - 1) As Double      'Vector of Weights
      For LinPnt = 0 To IntCnt - 1
         CrvEls(LinPnt) = Curve3PntInfo(PntArr(0), PntArr(LinPnt + 1), PntArr(NumPnt - 1))
         CenPts(LinPnt) = CrvEls(LinPnt).CenPnt
         CenRad(LinPnt) = CrvEls(LinPnt).Radius
         If CrvEls(LinPnt).ValSol Then CenWgt(LinPnt) = PntWgt(LinPnt)
      Next
      For Ind01 = 0 To UBound(CenPts)
         SumYYP = SumYYP + CenPts(Ind01).Y * CenWgt(Ind01)
         SumXXP = SumXXP + CenPts(Ind01).X * CenWgt(Ind01)
         SumZZP = SumZZP + CenPts(Ind01).Z * CenWgt(Ind01)
         SumWgt = SumWgt + CenWgt(Ind01)
      Next
      ' If the weights sum to zero, AvgCen keeps whatever value the caller passed in. As an
      ' example, centres (0,0) with weight 1 and (2,0) with weight 3 average to (1.5,0).
      If SumWgt > 0.0 Then
         AvgCen.X = SumXXP / SumWgt
         AvgCen.Y = SumYYP / SumWgt
         AvgCen.Z = SumZZP / SumWgt
      End If
      AvgRad = AverageX(CenRad, CenWgt)

      ' The centre is replaced by whichever intersection of the two AvgRad circles around the end
      ' points lies nearer the weighted mean. The result is then exactly AvgRad from both ends.
      ' When the circles do not meet, the function returns False and AvgCen stays at the weighted
      ' mean.
      Pass = PntIntDisDisX(PntArr(0), AvgRad, PntArr(NumPnt - 1), AvgRad, ResPnt, CirPnt)
      If Pass Then
         DisOne = DistanceX(AvgCen, ResPnt, False)
         DisTwo = DistanceX(AvgCen, CirPnt, False)
         If DisOne < DisTwo Then
            AvgCen = ResPnt
         Else
            AvgCen = CirPnt
         End If
         CrvAvgCen = True
      End If
      Exit Function
   End Function

   ''' <summary>
   '''   Generate Arc as a Bezier  in Parametric Form 
   ''' </summary>
   ''' <param name="ResPts">Returned array of pnt</param>
   ''' <param name="BegRef">FirstReferencePoint</param>
   ''' <param name="BegPnt">FirstPointOnCurve</param>
   ''' <param name="EndPnt">SecondPointOnCurve</param>
   ''' <param name="EndRef">SecondReferencePoint</param>
   ''' <returns>If solution returns True</returns>
   Public Function CrvBezierGen(ByVal BegRef As PointXYZ, ByVal BegPnt As PointXYZ, ByVal EndPnt As PointXYZ, ByVal EndRef As PointXYZ, ByRef ResPts() As PointXYZ) As Boolean
      ReDim ResPts(32000)
      Dim LinPnt As Integer
      Dim ResPnt As PointXYZ
      ' ResPnt is where the lines BegRef→BegPnt and EndRef→EndPnt meet. The points are filled even
      ' when they don't meet, so callers must check the return value.
      Pass = PntIntDirDirX(BegRef, BegPnt, EndRef, EndPnt, ResPnt) > 0
      Dim Resp3PN As PointXYZ = ResPnt
      Dim bx As Double = 3 * (ResPnt.X - BegPnt.X)
      Dim cx As Double = 3 * (Resp3PN.X - ResPnt.X) - bx
      Dim ax As Double = EndPnt.X - BegPnt.X - bx - cx
      Dim by As Double = 3 * (ResPnt.Y - BegPnt.Y)
      Dim cy As Double = 3 * (Resp3PN.Y - ResPnt.Y) - by
      Dim ay As Double = EndPnt.Y - BegPnt.Y - by - cy
      Dim Dmx, Dmy As Double
      ' The samples start at index 0, where t = 0 gives BegPnt.
      ' Z is not set on any generated point.
      LinPnt = -1
      ' The Double step accumulates rounding, so the last sample may fall just short of t = 1.
      ' EndPnt is appended explicitly for that reason.
      For Step01 As Double = 0.0 To 1.0 Step 0.01
         Dmx = ax * Step01 ^ 3 + cx * Step01 ^ 2 + bx * Step01 + BegPnt.X
         Dmy = ay * Step01 ^ 3 + cy * Step01 ^ 2 + by * Step01 + BegPnt.Y
         LinPnt += 1
         ResPts(LinPnt).Y = Dmy
         ResPts(LinPnt).X = Dmx
      Next
      LinPnt += 1
      ResPts(LinPnt).Y = EndPnt.Y
      ResPts(LinPnt).X = EndPnt.X
      ReDim Preserve ResPts(LinPnt)
      Return Pass
   End Function

   ''' <summary>
   '''   Generate Arc as a Spline in Parametric Form 
   ''' </summary>
   ''' <param name="ResPts">Returned array of pnt</param>
   ''' <param name="BegRef">FirstReferencePoint</param>
   ''' <param name="BegPnt">FirstPointOnCurve</param>
   ''' <param name="EndPnt">SecondPointOnCurve</param>
   ''' <param name="EndRef">SecondReferencePoint</param>
   ''' <param name="SplSeg">Number of Arc Segments generated</param>
   ''' <param name="SplWgt">Influence of Additional References Points</param>
   ''' <returns></returns>
   Public Function CrvSplineGen(ByVal BegRef As PointXYZ, ByVal BegPnt As PointXYZ, ByVal EndPnt As PointXYZ, ByVal EndRef As PointXYZ, ByRef ResPts() As PointXYZ, ByVal SplSeg As Integer, ByVal SplWgt As Double) As Boolean
      Dim InvNseg As Double
      Dim LinPnt As Long
      Dim IndPnt As Long
      Dim BegVil, BegWgt, EndVil, EndWgt As Double
      Dim BegOnt, BegTwi, EndOnt As Double
      Dim DisBeg, DisMid, DisEnd As Double
      Dim Weight As Double
      Dim ItpW1, ItpW2 As Double
      Dim NewYpn As Double
      Dim NewXpn As Double
      CrvSplineGen = False
      ' With SplSeg of 1 or less, ResPts is left untouched and the function returns False.
      If SplSeg > 1 Then
         ReDim ResPts(32000)
         BegVil = BegPnt.Y - BegRef.Y
         BegOnt = BegPnt.X - BegRef.X
         EndVil = EndPnt.Y - EndRef.Y
         EndOnt = EndPnt.X - EndRef.X
         DisBeg = DistanceX(BegPnt, BegRef, False)
         DisMid = DistanceX(EndPnt, BegPnt, False)
         DisEnd = DistanceX(EndRef, EndPnt, False)
         ' The chord is scaled by the longer reference leg. If both reference points coincide with
         ' their curve points, Weight is 0 and the division gives a non-finite value.
         Weight = IIf(DisBeg > DisEnd, DisBeg, DisEnd)
         BegWgt = DisMid / Weight * SplWgt
         InvNseg = 1.0 / SplSeg
         IndPnt = 0
         ResPts(IndPnt) = BegPnt
         ' ItpW1 is BegPnt's share and falls toward 0, so the points run from begin to end. For
         ' example, SplSeg = 4 gives shares 0.75, 0.5 and 0.25.
         For LinPnt = SplSeg - 1 To 1 Step -1
            ItpW1 = InvNseg * LinPnt
            ItpW2 = 1.0 - ItpW1
            ' The reference offsets are weighted by t²(1−t) and t(1−t)², so their influence is
            ' zero at both ends and peaks in between.
            BegTwi = BegWgt * ItpW1 * ItpW1 * ItpW2
            EndWgt = BegWgt * ItpW1 * ItpW2 * ItpW2
            NewYpn = BegPnt.Y * ItpW1 + EndPnt.Y * ItpW2 + EndVil * EndWgt + BegVil * BegTwi
            NewXpn = BegPnt.X * ItpW1 + EndPnt.X * ItpW2 + EndOnt * EndWgt + BegOnt * BegTwi
            IndPnt += 1
            ResPts(IndPnt).Y = NewYpn
            ResPts(IndPnt).X = NewXpn
         Next
         IndPnt += 1
         ResPts(IndPnt) = EndPnt
         ReDim Preserve ResPts(IndPnt)
         CrvSplineGen = True
      End If
   End Function

   Private Function AverageX(ByVal ChkVal() As Double, ByVal ChkWgt() As Double) As Double
      Dim Ind01 As Long
      Dim SumVal As Double
      Dim SumWgt As Double
      AverageX = 0
      For Ind01 = 0 To UBound(ChkVal)
         SumVal = SumVal + ChkVal(Ind01) * ChkWgt(Ind01)
         SumWgt = SumWgt + ChkWgt(Ind01)
      Next
      ' If the weights sum to zero, the result is 0. ChkWgt must have at least as many entries as
      ' ChkVal.
      If SumWgt > 0 Then
         AverageX = SumVal / SumWgt
      End If
   End Function
#End Region

End Module
