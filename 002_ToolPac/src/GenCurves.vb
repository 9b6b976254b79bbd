Imports System.Math
Imports ToolPac.GenMath
Imports ToolPac.GenTypeDef

Public Module GenCurves
  Public Structure CrvInfo
    Public ValSol As Boolean
    ''' <summary>
    ''' Arc Cotangent Variable.
    ''' </summary>
    Public ArcCot As Double
    ''' <summary>
    ''' Arc Length of Curve.
    ''' </summary>
    Public ArcLen As Double
    ''' <summary>
    ''' Midpoint of the Arc.
    ''' </summary>
    Public ArcMid As PointXYZ
    ''' <summary>
    ''' Beginning Azimuth.
    ''' </summary>
    Public BegAzi As Double
    Public BegPnt As PointXYZ
    Public Bulge As Double
    Public CenPnt As PointXYZ
    Public ChdAzi As Double
    Public ChdDis As Double
    Public ChdMid As PointXYZ
    Public ClkWis As Boolean
    Public DegCrv As Double
    Public ExtDis As Double
    Public EndAzi As Double
    Public EndPnt As PointXYZ
    Public IntAng As Double
    Public IntPnt As PointXYZ
    Public MidOrd As Double
    Public Radius As Double
    Public SecAre As Double
    Public SegAre As Double
    Public TanLen As Double
    ''' <summary>
    ''' Total Degrees of Curve.
    ''' </summary>
    Public TotDeg As Double
  End Structure
  Private Pass As Boolean
  ''' <summary>
  ''' Curve Arc information initialization.
  ''' </summary>
  ''' <param name="PrcDat"></param>
  Private Sub CurveSetup(ByRef PrcDat As CrvInfo)
    PrcDat.ValSol = False
    PrcDat.ArcCot = -1.0
    PrcDat.ArcLen = -1.0
    PrcDat.BegAzi = -1.0
    PrcDat.ChdAzi = -1.0
    PrcDat.DegCrv = -1.0
    PrcDat.IntAng = -1.0
    PrcDat.TanLen = -1.0
    PrcDat.MidOrd = -1.0
    PrcDat.ExtDis = -1.0
    PrcDat.Radius = -1.0
    PrcDat.EndAzi = -1.0
    PrcDat.ChdAzi = -1.0
    PrcDat.ChdDis = -1.0
    PrcDat.TotDeg = -1.0
    PrcDat.Bulge = 0.0
    PrcDat.SecAre = 0.0
    PrcDat.SegAre = 0.0
  End Sub
  Public Function Curve3PntInfo(ByVal Pt1 As PointXYZ, ByVal Pt2 As PointXYZ, ByVal Pt3 As PointXYZ) As CrvInfo
    Dim MidBeg As PointXYZ = PntPolarX(Pt1, AzimuthX(Pt1, Pt2), DistanceX(Pt1, Pt2, False) / 2.0)
    Dim MidEnd As PointXYZ = PntPolarX(Pt2, AzimuthX(Pt2, Pt3), DistanceX(Pt2, Pt3, False) / 2.0)
    Dim Pt4 As PointXYZ = PntPolarX(MidBeg, AzimuthX(Pt1, Pt2) + 90.0, 5.0)
    Dim Pt5 As PointXYZ
    Pt5 = PntPolarX(MidBeg, AzimuthX(Pt1, Pt2) + 270.0, 5.0)
    Dim Pt6 As PointXYZ = PntPolarX(MidEnd, AzimuthX(Pt2, Pt3) + 90.0, 5.0)
    Dim Pt7 As PointXYZ = PntPolarX(MidEnd, AzimuthX(Pt2, Pt3) + 270.0, 5.0)
    Dim CRef As PointXYZ
    ' Each bisector is given by a chord midpoint and a point 5 units off at right angles; their
    ' intersection is the centre. If the first pairing gives 0, the pairing on the other side is
    ' tried. If neither succeeds, ValSol stays False and no other field is set.
    Dim IFlg As Integer = PntIntDirDirX(MidBeg, Pt5, MidEnd, Pt7, CRef)
    If IFlg = 0 Then
      IFlg = PntIntDirDirX(MidBeg, Pt4, MidEnd, Pt6, CRef)
    End If
    Dim CrvTmp As CrvInfo
    If IFlg > 0 Then
      ' Compute Arc experimental
      Dim PtArr() As PointXYZ = {Pt1, Pt2, Pt3}
      CrvTmp.ClkWis = ClockwiseX(PtArr)
      CrvTmp.BegAzi = AzimuthX(CRef, Pt1)
      CrvTmp.BegPnt = Pt1
      CrvTmp.EndAzi = AzimuthX(CRef, Pt3)
      CrvTmp.EndPnt = Pt3
      CrvTmp.CenPnt.X = CRef.X
      CrvTmp.CenPnt.Y = CRef.Y
      CrvTmp.CenPnt.Z = 0.0
      CrvTmp.ChdAzi = AzimuthX(Pt1, Pt3)
      CrvTmp.ChdDis = DistanceX(Pt1, Pt3, False)
      CrvTmp.Radius = (DistanceX(CRef, Pt1, False) + DistanceX(CRef, Pt3, False)) / 2.0
      CrvTmp.ChdMid = PntPolarX(Pt1, CrvTmp.ChdAzi, CrvTmp.ChdDis / 2.0)
      CrvTmp.TotDeg = SupGenMath.Angle3P(XYZ2P3D(CrvTmp.CenPnt), XYZ2P3D(CrvTmp.BegPnt), XYZ2P3D(CrvTmp.EndPnt), CrvTmp.ClkWis)
      CrvTmp.Bulge = Tan(SupGenMath.Deg2Rad(CrvTmp.TotDeg) / 4.0)
      ' Bulge sign follows which side of chord Pt1-Pt3 the middle point lies on: side -1 gives a
      ' negative bulge and clockwise, overriding the earlier ClockwiseX result.
      If PntWhichSideX(Pt2, Pt1, Pt3) = -1 Then
        CrvTmp.Bulge = -CrvTmp.Bulge
        CrvTmp.ClkWis = True
      Else
        CrvTmp.Bulge = Abs(CrvTmp.Bulge)
        CrvTmp.ClkWis = False
      End If
      ' IntAng is in radians, rebuilt as 4*atan(|bulge|). For a semicircle, TotDeg 180 gives bulge
      ' tan(45°) = 1 and IntAng = PI.
      CrvTmp.IntAng = Atan(Abs(CrvTmp.Bulge)) * 4.0
      CrvTmp.ArcLen = CrvTmp.IntAng * CrvTmp.Radius
      CrvTmp.TanLen = Abs(Sin(CrvTmp.IntAng / 2.0) / Cos(CrvTmp.IntAng / 2.0) * CrvTmp.Radius)
      CrvTmp.MidOrd = CrvTmp.Radius * (1.0 - Cos(CrvTmp.IntAng / 2.0))
      ' At IntAng = PI, Cos(IntAng/2) is zero, so ExtDis is set to 0 rather than divided by zero.
      If SupGenDouble.FuzzEqual(CrvTmp.IntAng, PI, 1.0E-8) Then
        CrvTmp.ExtDis = 0.0
      Else
        CrvTmp.ExtDis = CrvTmp.Radius * (1.0 / Cos(CrvTmp.IntAng / 2.0) - 1.0)
      End If
      ' (1/b - b)/2 equals cot(IntAng/2) when b = tan(IntAng/4); a bulge of 1 gives 0.
      CrvTmp.ArcCot = (1.0 / CrvTmp.Bulge - CrvTmp.Bulge) * 0.5
      Dim MidAzi As Double = AzimuthX(CrvTmp.CenPnt, CrvTmp.ChdMid)
      If PntWhichSideX(CrvTmp.CenPnt, Pt1, Pt3) = PntWhichSideX(Pt2, Pt1, Pt3) Then MidAzi = MidAzi + 180.0
      CrvTmp.ArcMid = PntPolarX(CrvTmp.CenPnt, MidAzi, CrvTmp.Radius)
      CrvTmp.IntPnt = PntPolarX(CrvTmp.CenPnt, MidAzi, CrvTmp.ExtDis + CrvTmp.Radius)
      CrvTmp.SecAre = Abs((CrvTmp.Radius * CrvTmp.Radius * CrvTmp.IntAng) / 2.0)
      CrvTmp.SegAre = Abs((CrvTmp.Radius * CrvTmp.Radius * ((CrvTmp.IntAng - Sin(CrvTmp.IntAng)))) / 2.0)
      CrvTmp.ValSol = True
    End If
    Curve3PntInfo = CrvTmp
  End Function
  Public Function CurveSolve(ByVal KnoOne As String, ByVal KnoTwo As String) As CrvInfo
    Dim CrvNfo As CrvInfo
    CurveSetup(CrvNfo)
    ' Pass is module-level and CrvAvgCen also sets it.
    Pass = False
    Dim ModDat As String
    ' Each input is a two-character code followed by the number from character 3, e.g. "R 100".
    ' CDbl throws if the rest is not numeric.
    Dim KnoOneDat As String = Mid(KnoOne, 1, 2)
    Dim ChgValOne As Double = CDbl(Mid(KnoOne, 3, 100))
    Dim KnoTwoDat As String = Mid(KnoTwo, 1, 2)
    Dim ChgValTwo As Double = CDbl(Mid(KnoTwo, 3, 100))
    ' The codes are sorted, so "R..","C.." and "C..","R.." reach the same case. Only the first
    ' letter of each code picks the case.
    If KnoOneDat > KnoTwoDat Then
      Dim ChgVal As Double = ChgValOne
      ChgValOne = ChgValTwo
      ChgValTwo = ChgVal
      Dim ChgDat As String = KnoOneDat
      KnoOneDat = KnoTwoDat
      KnoTwoDat = ChgDat
    End If
    ModDat = Mid(KnoOneDat, 1, 1) & Mid(KnoTwoDat, 1, 1)
    ' Letter pairs not listed here leave Pass False, so the result keeps its sentinels and ValSol
    ' False.
    Select Case ModDat
      Case "BC"
        '-------------------------------------------------------------
        ' Case KnoDirect -> B Bulge -> C Chord Distance
        '-------------------------------------------------------------
        CrvNfo.Bulge = ChgValOne
        CrvNfo.ChdDis = ChgValTwo
        ' A zero bulge is also the unsolved marker, so it leaves the curve unsolved.
        If CrvNfo.Bulge = 0.0 Then Exit Select
        CrvNfo.IntAng = Atan(Abs(CrvNfo.Bulge)) * 4.0
        CrvNfo.Radius = Abs((CrvNfo.ChdDis / 2.0) / Sin(Atan(Abs(CrvNfo.Bulge)) * 2.0))
        Pass = True
      Case "CD"
        '-------------------------------------------------------------
        ' Case KnoDirect -> C Chord Distance -> D IntDeg (Internal Angle Degrees)
        '-------------------------------------------------------------
        CrvNfo.ChdDis = ChgValOne
        CrvNfo.IntAng = SupGenMath.Deg2Rad(ChgValTwo)
        CrvNfo.Radius = CrvNfo.ChdDis / (2.0 * Sin(CrvNfo.IntAng / 2.0))
        Pass = True
      Case "CR"
        '-------------------------------------------------------------
        ' Case KnoDirect -> C Chord Distance -> R Radius
        '-------------------------------------------------------------
        CrvNfo.ChdDis = ChgValOne
        CrvNfo.Radius = ChgValTwo
        ' Requires ChdDis <= 2*Radius for ArcSin. Chord 10 with radius 10 gives ArcLen
        ' 20*asin(0.5) = 10.47 and IntAng 1.047 rad (60°).
        CrvNfo.ArcLen = 2.0 * CrvNfo.Radius * SupGenMath.ArcSin(CrvNfo.ChdDis / (2.0 * CrvNfo.Radius))
        CrvNfo.IntAng = CrvNfo.ArcLen / CrvNfo.Radius
        Pass = True
      Case "DR"
        '-------------------------------------------------------------
        ' Case KnoDirect -> D Degrees Angle -> R Radius
        '-------------------------------------------------------------
        CrvNfo.IntAng = SupGenMath.Deg2Rad(ChgValOne)
        CrvNfo.Radius = ChgValTwo
        Pass = True
      Case "DL"
        '-------------------------------------------------------------
        ' Case KnoDirect -> D Degrees Angle -> L Length
        '-------------------------------------------------------------
        CrvNfo.IntAng = SupGenMath.Deg2Rad(ChgValOne)
        CrvNfo.ArcLen = ChgValTwo
        CrvNfo.Radius = CrvNfo.ArcLen / CrvNfo.IntAng
        Pass = True
      Case "DT"
        '-------------------------------------------------------------
        ' Case KnoDirect -> D Degrees Angle -> T Tangent
        '-------------------------------------------------------------
        CrvNfo.IntAng = SupGenMath.Deg2Rad(ChgValOne)
        CrvNfo.TanLen = ChgValTwo
        CrvNfo.Radius = CrvNfo.TanLen / (Sin(CrvNfo.IntAng / 2.0) / Cos(CrvNfo.IntAng / 2.0))
        Pass = True
      Case "LR"
        '-------------------------------------------------------------
        ' Case KnoDirect -> L Length -> R Radius
        '-------------------------------------------------------------
        CrvNfo.ArcLen = ChgValOne
        CrvNfo.Radius = ChgValTwo
        CrvNfo.IntAng = CrvNfo.ArcLen / CrvNfo.Radius
        Pass = True
      Case "RT"
        '-------------------------------------------------------------
        ' Case KnoDirect -> R Radius -> T Tangent
        '-------------------------------------------------------------
        CrvNfo.Radius = ChgValOne
        CrvNfo.TanLen = ChgValTwo
        CrvNfo.IntAng = 2.0 * Atan(CrvNfo.TanLen / CrvNfo.Radius)
        Pass = True
    End Select
    If Pass Then
      '-------------------------------------------------------------
      ' Solve all unsolved parts of the Curve Definition 
      '-------------------------------------------------------------
      If CrvNfo.Bulge = 0.0 Then CrvNfo.Bulge = Tan(CrvNfo.IntAng / 4.0)
      ' CurveSetup marks every unsolved length or angle with -1 and Bulge with 0, so each fill-in
      ' below runs only for values the chosen case left unset; a known value entered as negative
      ' would be treated as unsolved and recomputed.
      If CrvNfo.IntAng < 0.0 Then CrvNfo.IntAng = Atan(Abs(CrvNfo.Bulge)) * 4.0
      If CrvNfo.ArcLen < 0.0 Then CrvNfo.ArcLen = CrvNfo.IntAng * CrvNfo.Radius
      If CrvNfo.ChdDis < 0.0 Then CrvNfo.ChdDis = 2.0 * CrvNfo.Radius * Sin(CrvNfo.IntAng / 2.0)
      If CrvNfo.TanLen < 0.0 Then CrvNfo.TanLen = Abs(Sin(CrvNfo.IntAng / 2.0) / Cos(CrvNfo.IntAng / 2.0) * CrvNfo.Radius)
      If CrvNfo.MidOrd < 0.0 Then CrvNfo.MidOrd = CrvNfo.Radius * (1.0 - Cos(CrvNfo.IntAng / 2.0))
      If CrvNfo.ExtDis < 0.0 Then
        If SupGenDouble.FuzzEqual(CrvNfo.IntAng, PI, 1.0E-8) Then
          CrvNfo.ExtDis = 0.0
        Else
          CrvNfo.ExtDis = CrvNfo.Radius * (1.0 / Cos(CrvNfo.IntAng / 2.0) - 1.0)
        End If
      End If
      If CrvNfo.ArcCot < 0.0 Then CrvNfo.ArcCot = (1.0 / CrvNfo.Bulge - CrvNfo.Bulge) * 0.5
      If CrvNfo.TotDeg < 0.0 Then CrvNfo.TotDeg = SupGenConvert.Rad2Deg(CrvNfo.IntAng)
      CrvNfo.IntPnt = PntPolarX(CrvNfo.CenPnt, AzimuthX(CrvNfo.CenPnt, CrvNfo.ChdMid), CrvNfo.ExtDis + CrvNfo.Radius)
      CrvNfo.SecAre = Abs((CrvNfo.Radius * CrvNfo.Radius * CrvNfo.IntAng) / 2.0)
      CrvNfo.SegAre = Abs((CrvNfo.Radius * CrvNfo.Radius * ((CrvNfo.IntAng - Sin(CrvNfo.IntAng)))) / 2.0)
      ' DegCrv is the angle in degrees subtended by a 100-unit arc; radius 100 gives 57.2958.
      CrvNfo.DegCrv = SupGenConvert.Rad2Deg(100.0 / CrvNfo.Radius)
      CrvNfo.ValSol = True
    End If
    CurveSolve = CrvNfo
  End Function
  Public Function CurveSetAngles(ByVal BegPnt As PointXYZ, ByVal EndPnt As PointXYZ, ByVal CenPnt As PointXYZ, ByRef BegAng As Double, ByRef EndAng As Double) As Object
    Dim MidPnt As PointXYZ = P3D2XYZ(SupExtPoint3d.HalfWayTo(XYZ2P3D(BegPnt), XYZ2P3D(EndPnt)))
    ' RefPnt is the point on the circle toward the chord midpoint, used as the middle point for
    ' the direction test.
    Dim RefPnt As PointXYZ = PntPolarX(CenPnt, AzimuthX(CenPnt, MidPnt), DistanceX(CenPnt, BegPnt, False))
    Dim Pts(2) As PointXYZ
    Pts(0) = BegPnt
    Pts(1) = RefPnt
    Pts(2) = EndPnt
    ' For a clockwise arc the begin and end angles are swapped, so BegAng to EndAng always runs
    ' the other way around the centre.
    If ClockwiseX(Pts) Then
      BegAng = SupGenMath.AngleMath(XYZ2P3D(CenPnt), XYZ2P3D(EndPnt))
      EndAng = SupGenMath.AngleMath(XYZ2P3D(CenPnt), XYZ2P3D(BegPnt))
    Else
      BegAng = SupGenMath.AngleMath(XYZ2P3D(CenPnt), XYZ2P3D(BegPnt))
      EndAng = SupGenMath.AngleMath(XYZ2P3D(CenPnt), XYZ2P3D(EndPnt))
    End If
    ' The angles are returned only through BegAng and EndAng; the function result is always
    ' Nothing.
    CurveSetAngles = Nothing
  End Function
  ''' <summary>
  ''' Expects Radius, MidOrd, ExtDis and Bulge already set, e.g. from CurveSolve.
  ''' </summary>
  Public Sub CurveSetPoints(ByRef WrkInf As CrvInfo, ByVal BegPnt As PointXYZ, ByVal EndPnt As PointXYZ)
    ' Set BegPnt and EndPnt before other points
    WrkInf.BegPnt = BegPnt
    WrkInf.EndPnt = EndPnt
    ' Compute Midpoint of chord
    WrkInf.ChdMid = P3D2XYZ(SupExtPoint3d.HalfWayTo(XYZ2P3D(BegPnt), XYZ2P3D(EndPnt)))
    ' Compute Arc experimental
    If WrkInf.Bulge > 0.0 Then
      ' The centre lies R - MidOrd = R*cos(IntAng/2) from the chord midpoint; radius 10 with 90°
      ' gives 7.07. Bulge sign picks the side.
      WrkInf.CenPnt = PntPolarX(WrkInf.ChdMid, AzimuthX(WrkInf.BegPnt, WrkInf.EndPnt) + 270.0, WrkInf.Radius - WrkInf.MidOrd)
    Else
      WrkInf.CenPnt = PntPolarX(WrkInf.ChdMid, AzimuthX(WrkInf.BegPnt, WrkInf.EndPnt) + 90.0, WrkInf.Radius - WrkInf.MidOrd)
    End If
    WrkInf.ArcMid = PntPolarX(WrkInf.CenPnt, AzimuthX(WrkInf.CenPnt, WrkInf.ChdMid), WrkInf.Radius)
    WrkInf.IntPnt = PntPolarX(WrkInf.CenPnt, AzimuthX(WrkInf.CenPnt, WrkInf.ChdMid), WrkInf.ExtDis + WrkInf.Radius)
  End Sub
  ''' <summary>
  ''' Generate an Arc Curve.
  ''' </summary>
  ''' <param name="CenPnt">Center Point of the required Arc.</param>
  ''' <param name="BegPnt">Beginning point of Arc Curve.</param>
  ''' <param name="EndPnt">Ending Point of the Arc Curve.</param>
  ''' <param name="AngInc">Angular Increment between plotted points.</param>
  ''' <param name="ClkWis">Direction of Arc Generation.</param>
  ''' <param name="ResPts"> The result points which describe the Arc Curve. </param>
  ''' <returns> A value of "True" is returned if the Arc Points are correctly computed. </returns>
  Public Function CrvArcGen(ByVal CenPnt As PointXYZ, ByVal BegPnt As PointXYZ, ByVal EndPnt As PointXYZ, ByVal AngInc As Double, ByVal ClkWis As Boolean, ByRef ResPts() As PointXYZ) As Boolean
    ' A fixed buffer of 32001 points; AngInc must be positive and large enough that the sweep
    ' divided by it stays under that count.
    ReDim ResPts(32000)
    Dim NumPts As Long
    ResPts(NumPts) = BegPnt
    Dim BegAng As Double = AzimuthX(CenPnt, BegPnt)
    Dim EndAng As Double = AzimuthX(CenPnt, EndPnt)
    ' Points are placed at the mean of the two end distances, so they lie on one circle even when
    ' the ends are not equidistant from CenPnt.
    Dim MidRad As Double = (DistanceX(CenPnt, BegPnt, False) + DistanceX(CenPnt, EndPnt, False)) / 2.0
    ' Clockwise steps raise the azimuth, counter-clockwise steps lower it; 360 is added or removed
    ' so the end lies ahead of the start. Begin 350, end 10, clockwise: end becomes 370 and a step
    ' of 5 gives 355, 360, 365, 370, then EndPnt is appended as well.
    If ClkWis Then
      If EndAng < BegAng Then
        EndAng = EndAng + 360.0
      End If
    Else
      If EndAng > BegAng Then
        EndAng = EndAng - 360.0
      End If
      AngInc = -AngInc
    End If
    Dim CurAng As Double = BegAng + AngInc
    Do While (AngInc >= 0.0 And CurAng <= EndAng) Or (AngInc < 0.0 And CurAng >= EndAng)
      NumPts = NumPts + 1
      ResPts(NumPts) = PntPolarX(CenPnt, CurAng, MidRad)
      CurAng = CurAng + AngInc
    Loop
    NumPts = NumPts + 1
    ResPts(NumPts) = EndPnt
    ReDim Preserve ResPts(NumPts)
    CrvArcGen = True
  End Function
  ''' <summary>
  ''' Find the Average center and average Radius of an set of points.
  ''' </summary>
  ''' <param name="PntArr"> The Array of point to be used f and r ordinates of the results </param>
  ''' <param name="AvgRad"> The result average radius of the Point Array </param>
  ''' <param name="AvgCen"> The result average center of the Point Array </param>
  ''' <param name="PntWgt"> The Array of point Relative weights </param>
  ''' <returns> A "True" value </returns>
  Public Function CrvAvgCen(ByVal PntArr() As PointXYZ, ByVal PntWgt() As Integer, ByRef AvgCen As PointXYZ, ByRef AvgRad As Double) As Boolean
    ' Needs at least three points: each interior point forms a circle with the first and last
    ' points, and PntWgt(I) weights interior point PntArr(I+1).
    Dim PntCnt As Long = UBound(PntArr) + 1
    Dim ArrMax As Long = PntCnt - 2
    Dim BegPnt, EndPnt As PointXYZ
    Dim Crvs(ArrMax - 1) As CrvInfo
    Dim CenPnts(ArrMax - 1) As PointXYZ
    Dim RadArr(ArrMax - 1), WgtArr(ArrMax - 1) As Double
    For I As Long = 0 To ArrMax - 1
      Crvs(I) = Curve3PntInfo(PntArr(0), PntArr(I + 1), PntArr(PntCnt - 1))
      CenPnts(I) = Crvs(I).CenPnt
      RadArr(I) = Crvs(I).Radius
      If Crvs(I).ValSol Then WgtArr(I) = PntWgt(I)
    Next
    '** Compute Average Center Orientation of the Arc
    Dim WgtTot, AvgYZero, AvgXZero, AvgZZero As Double
    For I As Long = 0 To UBound(CenPnts)
      AvgYZero = AvgYZero + (CenPnts(I).Y * WgtArr(I))
      AvgXZero = AvgXZero + (CenPnts(I).X * WgtArr(I))
      AvgZZero = AvgZZero + (CenPnts(I).Z * WgtArr(I))
      WgtTot = WgtTot + WgtArr(I)
    Next
    ' With zero total weight AvgCen keeps the value passed in.
    If WgtTot > 0.0 Then
      AvgCen.X = AvgXZero / WgtTot
      AvgCen.Y = AvgYZero / WgtTot
      AvgCen.Z = AvgZZero / WgtTot
    End If
    AvgRad = AverageX(RadArr, WgtArr)
    ' Circles of the average radius about the two end points meet on the perpendicular bisector of
    ' the end chord. The meeting point nearer the weighted centre becomes the centre, so both ends
    ' lie exactly on the result. If the circles do not meet, the result stays False.
    Pass = PntIntDisDisX(PntArr(0), AvgRad, PntArr(PntCnt - 1), AvgRad, BegPnt, EndPnt)
    Dim BegDis, EndDis As Double
    If Pass Then
      BegDis = DistanceX(AvgCen, BegPnt, False)
      EndDis = DistanceX(AvgCen, EndPnt, False)
      If BegDis < EndDis Then
        AvgCen = BegPnt
      Else
        AvgCen = EndPnt
      End If
      CrvAvgCen = True
    End If
  End Function
  ''' <summary>
  ''' Generate the Bezier Arc Curve
  ''' </summary>
  ''' <param name="BegRef"> Beginning Refernce Point </param>
  ''' <param name="BegPnt"> Beginning Plotting point of the Arc Curve. </param>
  ''' <param name="EndPnt"> Ending Plotting point of the Arc Curve.</param>
  ''' <param name="EndRef"> Ending Refernce point </param>
  ''' <param name="ResPts"> The result point which describe the Arc Curve. </param>
  ''' <returns></returns>
  Public Function CrvBezierGen(ByVal BegRef As PointXYZ, ByVal BegPnt As PointXYZ, ByVal EndPnt As PointXYZ, ByVal EndRef As PointXYZ, ByRef ResPts() As PointXYZ) As Boolean
    ReDim ResPts(32000)
    Dim RefPnt As PointXYZ
    If PntIntDirDirX(BegRef, BegPnt, EndRef, EndPnt, RefPnt) <= 0 Then
      RefPnt = P3D2XYZ(SupExtPoint3d.HalfWayTo(XYZ2P3D(BegPnt), XYZ2P3D(EndPnt)))
    End If
    ' Both inner control points are the intersection of the two tangent lines BegRef-BegPnt and
    ' EndRef-EndPnt, or the chord midpoint when they do not meet, which turns the cubic's
    ' coefficients into a single-control-point shape.
    Dim CtlPnt As PointXYZ = RefPnt
    Dim NumPts As Integer
    Dim Ax, Ay, Cx, Cy As Double
    Dim C1X As Double = 3 * (RefPnt.X - BegPnt.X)
    Cx = 3 * (CtlPnt.X - RefPnt.X) - C1X
    Ax = EndPnt.X - BegPnt.X - C1X - Cx
    Dim C1Y As Double = 3 * (RefPnt.Y - BegPnt.Y)
    Cy = 3 * (CtlPnt.Y - RefPnt.Y) - C1Y
    Ay = EndPnt.Y - BegPnt.Y - C1Y - Cy
    NumPts = -1
    ' The samples start at index 0, where t = 0 gives the start point.
    Dim YVal, XVal As Double
    ' This local Pass is the curve parameter t from 0 in steps of 0.01; it hides the module-level
    ' flag.
    Dim Pass As Double = 0.0
    Do
      XVal = Ax * Math.Pow(Pass, 3.0) + Cx * Math.Pow(Pass, 2.0) + C1X * Pass + BegPnt.X
      YVal = Ay * Math.Pow(Pass, 3.0) + Cy * Math.Pow(Pass, 2.0) + C1Y * Pass + BegPnt.Y
      NumPts = NumPts + 1
      ResPts(NumPts).Y = YVal
      ResPts(NumPts).X = XVal
      Pass = Pass + 0.01
    Loop Until Pass > 1
    NumPts = NumPts + 1
    ResPts(NumPts).Y = EndPnt.Y
    ResPts(NumPts).X = EndPnt.X
    ReDim Preserve ResPts(NumPts)
    CrvBezierGen = True
  End Function
  ''' <summary>
  ''' Compute the Arc Planar Spline Curve.
  ''' </summary>
  ''' <param name="BegRef"> The Beginning Reference Value for the Arc </param>
  ''' <param name="BegPnt"> The Beginning Plotting Value for the Arc </param>
  ''' <param name="EndPnt"> The ending Plotting Value for the Arc </param>
  ''' <param name="EndRef"> The ending Reference Point for the Arc </param>
  ''' <param name="ResPts"> Resultant Spline Arc. </param>
  ''' <param name="SplSeg"> Number of Segment increments. </param>
  ''' <param name="SplWgt"> Spline relative Weight Value. </param>
  ''' <returns></returns>
  Public Function CrvSplineGen(ByVal BegRef As PointXYZ, ByVal BegPnt As PointXYZ, ByVal EndPnt As PointXYZ, ByVal EndRef As PointXYZ, ByRef ResPts() As PointXYZ, ByVal SplSeg As Integer, ByVal SplWgt As Double) As Boolean
    CrvSplineGen = False
    ' With SplSeg of 1 or less the result is False and ResPts is left untouched. Output holds
    ' SplSeg + 1 points.
    If SplSeg > 1 Then
      ReDim ResPts(32000)
      Dim Ndx, NumPts As Long
      Dim RefCX, IncV, OneMtV, OneMtW, cpxTmp, cpyTmp, ver, hr, RefCY As Double
      RefCY = BegPnt.Y - BegRef.Y
      RefCX = BegPnt.X - BegRef.X
      hr = EndPnt.Y - EndRef.Y
      ver = EndPnt.X - EndRef.X
      Dim DisBegBeg As Double = DistanceX(BegPnt, BegRef, False)
      Dim DisEndEnd As Double = DistanceX(EndPnt, BegPnt, False)
      Dim DisEndRef As Double = DistanceX(EndRef, EndPnt, False)
      ' MinValue holds the larger of the two reference-arm lengths; the bulge weight is chord
      ' length over that value times SplWgt.
      Dim MinValue As Double = CDbl(IIf(DisBegBeg > DisEndRef, DisBegBeg, DisEndRef))
      Dim Wgt1 As Double = DisEndEnd / MinValue * SplWgt
      IncV = 1.0 / SplSeg
      NumPts = 0
      ResPts(0) = BegPnt
      For Ndx = SplSeg - 1 To 1 Step -1
        ' OneMtV is the weight of BegPnt and falls from (SplSeg-1)/SplSeg to 1/SplSeg, so points
        ' run from start to end. SplSeg 4 gives 0.75, 0.5, 0.25.
        OneMtV = IncV * Ndx
        OneMtW = 1.0 - OneMtV
        cpxTmp = Wgt1 * OneMtV * OneMtV * OneMtW
        cpyTmp = Wgt1 * OneMtV * OneMtW * OneMtW
        Dim CurY As Double = BegPnt.Y * OneMtV + EndPnt.Y * OneMtW + hr * cpyTmp + RefCY * cpxTmp
        Dim CurX As Double = BegPnt.X * OneMtV + EndPnt.X * OneMtW + ver * cpyTmp + RefCX * cpxTmp
        NumPts = NumPts + 1
        ResPts(NumPts).Y = CurY
        ResPts(NumPts).X = CurX
      Next
      NumPts = NumPts + 1
      ResPts(NumPts) = EndPnt
      ReDim Preserve ResPts(NumPts)
      CrvSplineGen = True
    End If
  End Function
  ''' <summary>
  ''' Average value which returns overall average,
  ''' rather that framing average technique.
  ''' </summary>
  ''' <param name="ChkVal"></param>
  ''' <param name="ChkWgt"></param>
  ''' <returns></returns>
  Private Function AverageX(ByVal ChkVal() As Double, ByVal ChkWgt() As Double) As Double
    '* Average by Frames of vertical Line, it would make long horizontal lines stand out  
    '* not really what is required here 
    '* basic average technique is required average of average orientation. 
    Dim SumTot, SumVal As Double
    AverageX = 0.0
    For Ndx As Long = 0 To UBound(ChkVal)
      SumVal = SumVal + (ChkVal(Ndx) * ChkWgt(Ndx))
      SumTot = SumTot + ChkWgt(Ndx)
    Next
    ' Zero total weight gives 0. ChkWgt needs at least as many entries as ChkVal.
    If SumTot > 0.0 Then AverageX = SumVal / SumTot
  End Function
End Module
