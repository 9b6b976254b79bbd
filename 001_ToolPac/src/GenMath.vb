Option Explicit On
Imports System.Collections.Generic
Imports System.Linq

Public Module GenMath

  Public Const DPi As Double = 180 / Math.PI
  Public Const EPi As Double = Math.PI / 180
  Public Const Mtr2Fet As Double = 0.3048006096012192
  Public Const Fet2Mtr As Double = 3.2808333333333333

  ''' <summary>
  ''' Degrees clockwise from +Y, in 0 to 360. Example: DelX -1 and DelY 1 give 90 - (-45) + 180 =
  ''' 315. Coincident points return 0.
  ''' </summary>
  Public Function AzimuthX(ByVal Point1 As GenTypeDef.PointXYZ,
                           ByVal Point2 As GenTypeDef.PointXYZ) As Double

    AzimuthX = 0.0#
    Dim DelX As Double = Point2.X - Point1.X
    Dim DelY As Double = Point2.Y - Point1.Y
    If DelY <> 0.0# AndAlso DelX <> 0.0# Then
      AzimuthX = 90.0# - Math.Atan(DelY / DelX) * DPi
      If DelX < 0.0# Then
        AzimuthX += 180.0#
      End If
    Else
      If DelY > 0.0# AndAlso DelX = 0.0# Then
        AzimuthX = 0.0#
      ElseIf DelY < 0.0# AndAlso DelX = 0.0# Then
        AzimuthX = 180.0#
      ElseIf DelY = 0.0# AndAlso DelX < 0.0# Then
        AzimuthX = 270.0#
      ElseIf DelY = 0.0# AndAlso DelX > 0.0# Then
        AzimuthX = 90.0#
      End If
    End If

  End Function

  ''' <summary>
  ''' Trapezoid area sum; a positive total means clockwise with Y up. For example,
  ''' (0,0),(0,1),(1,1),(1,0) sums to 1. ReDim Preserve gives a new array, so the caller's array
  ''' keeps its length.
  ''' </summary>
  Public Function ClockwiseX(ByVal PntArr() As GenTypeDef.PointXYZ) As Boolean

    'Returns True if PntArr are in clockwise order

    Dim TotalArea As Double = 0

    'Duplicate first point at end of the array
    Dim WrkArr() As PointXYZ = PntArr
    ReDim Preserve WrkArr(UBound(WrkArr) + 1)
    WrkArr(UBound(WrkArr)) = WrkArr(0)

    For Cnt As UInt32 = 0 To UBound(WrkArr) - 1
      TotalArea += (WrkArr(Cnt + 1).X - WrkArr(Cnt).X) * (WrkArr(Cnt + 1).Y + WrkArr(Cnt).Y) / 2
    Next

    Return (TotalArea > 0)

  End Function

  ''' <summary>
  ''' Plan distance unless Use3D is set.
  ''' </summary>
  Public Function DistanceX(ByVal Point1 As GenTypeDef.PointXYZ,
                            ByVal Point2 As GenTypeDef.PointXYZ,
                            Optional ByVal Use3D As Boolean = False) As Double

    Dim RetVal As Double
    Dim DelX As Double = Point2.X - Point1.X
    Dim DelY As Double = Point2.Y - Point1.Y

    If Use3D = False Then
      RetVal = Math.Sqrt((DelY * DelY) + (DelX * DelX))
    Else
      Dim DelZ As Double = Point2.Z - Point1.Z
      RetVal = Math.Sqrt((DelY * DelY) + (DelX * DelX) + (DelZ * DelZ))
    End If

    Return RetVal

  End Function

  ''' <summary>
  ''' Resets Z between BegIdx and EndIdx to a straight grade by cumulative plan distance. Both end Z
  ''' values are kept. Example: legs of 30 and 10 from Z 100 to 104 set the middle point to 103.
  ''' Indices must fit in Short.
  ''' </summary>
  Public Function GradeApplyX(ByRef WrkPts() As PointXYZ,
                              ByVal BegIdx As Integer,
                              ByVal EndIdx As Integer) As Boolean

    Dim BegElv As Double = WrkPts(BegIdx).Z
    Dim EndElv As Double = WrkPts(EndIdx).Z

    Dim DelElv As Double = EndElv - BegElv
    Dim TotDis As Double = 0
    For LinCnt As Short = BegIdx To EndIdx - 1
      TotDis += GenMath.DistanceX(WrkPts(LinCnt), WrkPts(LinCnt + 1))
    Next

    Dim RunDis As Double = 0
    For LinCnt As Short = BegIdx To EndIdx - 1

      Dim PerDis As Double = RunDis / TotDis
      Dim SegDel As Double = DelElv * PerDis
      Dim NewElv As Double = BegElv + SegDel

      WrkPts(LinCnt).Z = NewElv
      ' Plan-only distance, so the Z just written does not change RunDis.
      RunDis += GenMath.DistanceX(WrkPts(LinCnt), WrkPts(LinCnt + 1))

    Next

    Return True

  End Function

  ''' <summary>
  ''' If exactly one input is an arc, the inputs are swapped so the line is always primary. IntVal
  ''' lists the PntIntDirDirX codes that are accepted, and defaults to 1, 3 and 4. Duplicates are
  ''' dropped by exact equality.
  ''' </summary>
  Public Function ObjIsectTwoX(ByVal PriBeg As PointXYZ, ByVal PriEnd As PointXYZ, ByVal PriBul As Double,
                               ByVal SecBeg As PointXYZ, ByVal SecEnd As PointXYZ, ByVal SecBul As Double,
                               Optional ByVal IntVal As List(Of Integer) = Nothing) As List(Of PointXYZ)

    If PriBul <> 0 AndAlso SecBul = 0 Then
      Dim IntPnt As PointXYZ
      IntPnt = PriBeg : PriBeg = SecBeg : SecBeg = IntPnt
      IntPnt = PriEnd : PriEnd = SecEnd : SecEnd = IntPnt
      Dim IntDbl As Double = PriBul : PriBul = SecBul : SecBul = IntDbl
    End If

    Dim RetPnt As New PointXYZ
    Dim RetPts As New List(Of PointXYZ)

    If IntVal Is Nothing Then IntVal = New List(Of Integer)({1, 3, 4})

    If PriBul = 0 AndAlso SecBul = 0 Then

      'Intersect Line/Line
      Dim IntRes As Integer = PntIntDirDirX(PriBeg, PriEnd, SecBeg, SecEnd, RetPnt)

      If IntVal.Contains(IntRes) = True Then

        ' Z comes from the segment with the higher mean elevation, interpolated by plan distance
        ' along it.
        Dim SorPnt As Boolean = (((PriBeg.Z + PriEnd.Z) * 0.5) > ((SecBeg.Z + SecEnd.Z) * 0.5))
        Dim SorBeg As PointXYZ = CType(IIf(SorPnt, PriBeg, SecBeg), GenTypeDef.PointXYZ)
        Dim SorEnd As PointXYZ = CType(IIf(SorPnt, PriEnd, SecEnd), GenTypeDef.PointXYZ)
        If SorBeg.Z = SorEnd.Z Then
          RetPnt.Z = SorBeg.Z
        Else
          Dim SegDis As Double = GenMath.DistanceX(SorBeg, RetPnt)
          Dim SorDis As Double = GenMath.DistanceX(SorBeg, SorEnd)
          RetPnt.Z = SorBeg.Z + (SegDis / SorDis * (SorEnd.Z - SorBeg.Z))
        End If

        If RetPts.Contains(RetPnt) = False Then RetPts.Add(RetPnt)

      End If

    ElseIf PriBul = 0 AndAlso SecBul <> 0 Then

      'Intersect Line/Arc
      Using SecCur As New DsCurve("BC", SecBul, GenMath.DistanceX(SecBeg, SecEnd))
        If SecCur.CrvSol = True Then

          SecCur.BegPnt = SecBeg
          SecCur.EndPnt = SecEnd
          SecCur.SolvePoints()

          'Get intersect solution from circle and line
          Dim CirPnts As List(Of PointXYZ) = GenMath.PntIntRadDirX(SecCur.CenPnt, CSng(SecCur.Radius), PriBeg, PriEnd)

          'Check each solution to see which direction arc is bulging
          Dim ChkPnt As New PointXYZ
          Dim PntLst As New List(Of PointXYZ) From
          {
            SecCur.BegPnt,
            ChkPnt,
            SecCur.EndPnt
          }

          ' A circle hit is kept when Beg, hit, End turn the same way as the curve, which puts it
          ' on the arc's side. The line is not clipped, and its Z is PriBeg.Z.
          For Each ChkPnt In CirPnts
            PntLst(1) = ChkPnt
            If GenMath.ClockwiseX(PntLst.ToArray) = SecCur.ClkWis Then

              'Solution is inside of curve
              ChkPnt.Z = PriBeg.Z
              If RetPts.Contains(ChkPnt) = False Then RetPts.Add(ChkPnt)

            End If
          Next

        End If
      End Using

    ElseIf PriBul <> 0 AndAlso SecBul <> 0 Then

      'Intersect Arc/Arc
      MsgBox("Intersect Arc/Arc")

    End If

    Return RetPts

  End Function

  Public Function PntArrIndexX(ByVal ChkPnt As GenTypeDef.PointXYZ, ByVal ChkPts() As GenTypeDef.PointXYZ,
                               ByVal PreSrt As Boolean, ByVal ConElv As Boolean,
                               Optional ByVal BegPos As Int64 = -1, Optional ByVal EndPos As Int64 = -1) As Int64

    'Returns zero based index to point in array, -1 not found
    Dim RetVal As Int64 = -1
    Dim LowIdx As Long = LBound(ChkPts)
    Dim HghIdx As Long = UBound(ChkPts)
    If BegPos > -1 Then LowIdx = BegPos
    If EndPos > -1 Then HghIdx = EndPos

    ' X must be sorted ascending or descending; the order is detected from the two end items. An X
    ' match within 1e-8 triggers a linear scan of the current range that compares Z if ConElv is set.
    If PreSrt = True Then

      'Ascending order binary search
      Dim AryIdx As Long, RevOrd As Long = CType(IIf(ChkPts(LowIdx).X > ChkPts(HghIdx).X, 1, 0), Int64)

      'To enter loop once, or indicate not present
      RetVal = -1
      Do

        'Pick index halfway
        AryIdx = (LowIdx + HghIdx) \ 2
        If Math.Abs(ChkPts(AryIdx).X - ChkPnt.X) < 0.00000001 Then

          'Search within equal items to look for exact point
          RetVal = GenMath.PntArrIndexX(ChkPnt, ChkPts, False, ConElv, LowIdx, HghIdx)
          Exit Do

        End If

        'Further TestPts before mid point or final one (yeah)
        If CType(CType(IIf(ChkPts(AryIdx).X < ChkPnt.X, 1, 0), Int64) Xor RevOrd, Boolean) = True Then
          LowIdx = AryIdx + 1
        Else
          HghIdx = AryIdx - 1
        End If

      Loop Until LowIdx > HghIdx

    Else

      'Linear search
      For Cnt As Long = LowIdx To HghIdx
        If GenMath.PntEqualX(ChkPts(Cnt), ChkPnt, ConElv, 0.00000001) = True Then
          RetVal = Cnt
          Exit For
        End If
      Next
    End If

    Return RetVal

  End Function

  ''' <summary>
  ''' Corners are in clockwise order from lower left, and Z is forced to 0.
  ''' </summary>
  Public Function PntBoxArrayX(ByVal LlcPnt As GenTypeDef.PointXYZ,
                               ByVal UrcPnt As GenTypeDef.PointXYZ) As List(Of PointXYZ)

    Dim RetPnts As New List(Of PointXYZ)

    RetPnts.Add(GenTypeDef.XYZ2PNT(LlcPnt.X, LlcPnt.Y, 0))
    RetPnts.Add(GenTypeDef.XYZ2PNT(LlcPnt.X, UrcPnt.Y, 0))
    RetPnts.Add(GenTypeDef.XYZ2PNT(UrcPnt.X, UrcPnt.Y, 0))
    RetPnts.Add(GenTypeDef.XYZ2PNT(UrcPnt.X, LlcPnt.Y, 0))

    Return RetPnts

  End Function

  ''' <summary>
  ''' Orders by X, then Y, with exact comparisons.
  ''' </summary>
  Public Function PntComp2DX(ByVal PntOne As GenTypeDef.PointXYZ, ByVal PntTwo As GenTypeDef.PointXYZ) As Integer

    'Comparison routine for two X&Y points
    'Returns:
    '         0 both points are same
    '        -1 first point is less than the second point
    '         1 first point is greater than the second point

    If PntOne.X = PntTwo.X AndAlso PntOne.Y = PntTwo.Y Then Return 0
    If PntOne.X < PntTwo.X Then Return -1
    If PntOne.X = PntTwo.X AndAlso PntOne.Y < PntTwo.Y Then Return -1
    Return 1

  End Function

  ''' <summary>
  ''' Ties keep the first point. An empty list returns an uninitialized point.
  ''' </summary>
  Public Function PntClosestX(ByVal ChkPnt As PointXYZ, ByVal PntLst As List(Of PointXYZ)) As PointXYZ

    Dim ClsDis As Double = Double.MaxValue
    Dim ClsPnt As PointXYZ

    For Each TstPnt In PntLst
      Dim TstDis As Double = GenMath.DistanceX(ChkPnt, TstPnt)
      If TstDis < ClsDis Then ClsDis = TstDis : ClsPnt = TstPnt
    Next

    Return ClsPnt

  End Function

  ''' <summary>
  ''' Strict less-than against ErrDis. Z is compared only when ConElv is set.
  ''' </summary>
  Public Function PntEqualX(ByVal ChkPt1 As GenTypeDef.PointXYZ, ByVal ChkPt2 As GenTypeDef.PointXYZ,
                            ByVal ConElv As Boolean, Optional ByVal ErrDis As Double = 0.00000001) As Boolean

    If Math.Abs(ChkPt1.X - ChkPt2.X) < ErrDis AndAlso
       Math.Abs(ChkPt1.Y - ChkPt2.Y) < ErrDis Then
      If ConElv = True Then
        If Math.Abs(ChkPt1.Z - ChkPt2.Z) < ErrDis Then
          PntEqualX = True
        End If
      Else
        PntEqualX = True
      End If
    End If

  End Function

  ''' <summary>
  ''' An empty list leaves the Double.MaxValue and Double.MinValue start values in place.
  ''' </summary>
  Public Sub PntExtentsX(ByVal ChkPts As List(Of PointXYZ), ByRef MinPnt As PointXYZ, ByRef MaxPnt As PointXYZ)

    MinPnt.X = Double.MaxValue : MaxPnt.X = Double.MinValue
    MinPnt.Y = Double.MaxValue : MaxPnt.Y = Double.MinValue
    MinPnt.Z = Double.MaxValue : MaxPnt.Z = Double.MinValue

    For Each Pnt In ChkPts

      MinPnt.X = Math.Min(MinPnt.X, Pnt.X)
      MaxPnt.X = Math.Max(MaxPnt.X, Pnt.X)

      MinPnt.Y = Math.Min(MinPnt.Y, Pnt.Y)
      MaxPnt.Y = Math.Max(MaxPnt.Y, Pnt.Y)

      MinPnt.Z = Math.Min(MinPnt.Z, Pnt.Z)
      MaxPnt.Z = Math.Max(MaxPnt.Z, Pnt.Z)

    Next

  End Sub

  ''' <summary>
  ''' Parametric intersection: Ua runs along BasPt1→PrjPt1 and Ub along BasPt2→PrjPt2. Example:
  ''' (0,0)-(2,2) against (0,2)-(2,0) gives Den -8, Ua = Ub = 0.5 and the point (1,1), code 1.
  ''' Parallel or collinear input (Den 0) returns 0 and leaves RetPnt untouched. RetPnt.Z is never
  ''' set.
  ''' </summary>
  Public Function PntIntDirDirX(ByVal BasPt1 As GenTypeDef.PointXYZ, ByVal PrjPt1 As GenTypeDef.PointXYZ,
                                ByVal BasPt2 As GenTypeDef.PointXYZ, ByVal PrjPt2 As GenTypeDef.PointXYZ,
                                ByRef RetPnt As GenTypeDef.PointXYZ) As Integer

    'The return value is + if intersect is found
    Dim X1 As Double = BasPt1.X
    Dim Y1 As Double = BasPt1.Y
    Dim X2 As Double = PrjPt1.X
    Dim Y2 As Double = PrjPt1.Y
    Dim X3 As Double = BasPt2.X
    Dim Y3 As Double = BasPt2.Y
    Dim X4 As Double = PrjPt2.X
    Dim Y4 As Double = PrjPt2.Y

    Dim R1 As Double = (Y1 - Y3) * (X4 - X3) - (X1 - X3) * (Y4 - Y3)
    Dim R2 As Double = (Y1 - Y3) * (X2 - X1) - (X1 - X3) * (Y2 - Y1)
    Dim Den As Double = (X2 - X1) * (Y4 - Y3) - (Y2 - Y1) * (X4 - X3)

    If Den <> 0 Then

      'One and only one point is possible
      Dim Ua As Double = R1 / Den
      Dim Ub As Double = R2 / Den
      RetPnt.X = X1 + (Ua * (X2 - X1))
      RetPnt.Y = Y1 + (Ua * (Y2 - Y1))

      ' 1 means strictly inside both segments and 2 means off at least one. A touching end gives 3
      ' or 4 only when it equals BasPt2 or PrjPt2 exactly; otherwise it stays 0.
      If Ua > 0 AndAlso Ua < 1 AndAlso Ub > 0 AndAlso Ub < 1 Then

        'Intersects in both segments
        PntIntDirDirX = 1

      ElseIf Ua < 0 OrElse Ua > 1 OrElse Ub < 0 OrElse Ub > 1 Then

        'Intersect not in either segment
        PntIntDirDirX = 2

      Else

        'Intersects in one or the other segment but not both
        If RetPnt.X = BasPt2.X AndAlso RetPnt.Y = BasPt2.Y Then
          PntIntDirDirX = 3
        ElseIf RetPnt.X = PrjPt2.X AndAlso RetPnt.Y = PrjPt2.Y Then
          PntIntDirDirX = 4
        End If

      End If

    End If

  End Function

  ''' <summary>
  ''' Circle-circle intersection. A is the distance from BasPt1 along the centre line to the common
  ''' chord, and D is half that chord. Example: centres (0,0) and (4,0) with radii 5 and 3 give A 4,
  ''' D 3 and points (4,3) and (4,-3). Tangent circles give two equal points. With no solution the
  ''' result is False and the outputs are untouched.
  ''' </summary>
  Public Function PntIntDisDisX(ByVal BasPt1 As GenTypeDef.PointXYZ, ByVal Dist1 As Double,
                                ByVal BasPt2 As GenTypeDef.PointXYZ, ByVal Dist2 As Double,
                                ByRef SolPt1 As GenTypeDef.PointXYZ, ByRef SolPt2 As GenTypeDef.PointXYZ) As Boolean

    Dim Cord As Double = GenMath.DistanceX(BasPt1, BasPt2)
    If Cord <= Dist1 + Dist2 AndAlso Cord >= Math.Abs(Dist1 - Dist2) Then

      'There is one or two solutions
      Dim DelX As Double = BasPt2.X - BasPt1.X
      Dim DelY As Double = BasPt2.Y - BasPt1.Y

      Dim A As Double = ((Dist1 * Dist1) - (Dist2 * Dist2) + (Cord * Cord)) / (2 * Cord)
      Dim B As Double = BasPt1.X + ((DelX * A) / Cord)
      Dim C As Double = BasPt1.Y + ((DelY * A) / Cord)
      Dim D As Double = Math.Sqrt((Dist1 * Dist1) - (A * A))
      Dim E As Double = -DelY * (D / Cord)
      Dim F As Double = DelX * (D / Cord)
      SolPt1.X = B + E
      SolPt1.Y = C + F
      SolPt2.X = B - E
      SolPt2.Y = C - F

      Return True

    End If

  End Function

  ''' <summary>
  ''' Solves |Beg + t·(End-Beg) - Cen|² = r² for t. The line is infinite, so t is not limited to
  ''' 0..1 and points may lie past either end. The radius is Single, about 7 significant digits.
  ''' Result Z is 0.
  ''' </summary>
  Public Function PntIntRadDirX(ByVal CenPnt As PointXYZ, ByVal UseRad As Single,
                                ByVal BegPnt As PointXYZ, ByVal EndPnt As PointXYZ) As List(Of PointXYZ)

    Dim ChkPts As New List(Of PointXYZ)
    Dim DelX As Double = EndPnt.X - BegPnt.X
    Dim DelY As Double = EndPnt.Y - BegPnt.Y
    Dim Q1a As Double = (DelX * DelX) + (DelY * DelY)
    Dim Q2b As Double = 2 * (DelX * (BegPnt.X - CenPnt.X) +
                             DelY * (BegPnt.Y - CenPnt.Y))
    Dim Q3c As Double = ((BegPnt.X - CenPnt.X) * (BegPnt.X - CenPnt.X)) +
                        ((BegPnt.Y - CenPnt.Y) * (BegPnt.Y - CenPnt.Y)) - (UseRad * UseRad)
    Dim QDis As Double = (Q2b * Q2b) - (4 * Q1a * Q3c)

    Dim IntPnt As New PointXYZ
    ' Q1a near zero means Beg and End coincide, so there is no direction. Tangency needs QDis to
    ' be exactly 0.
    If Q1a <= 0.0000001 Or QDis < 0 Then

      'No intersect

    ElseIf QDis = 0 Then

      'Single intersect
      Dim IntPar As Double = -Q2b / (2 * Q1a)
      IntPnt.X = BegPnt.X + (IntPar * DelX)
      IntPnt.Y = BegPnt.Y + (IntPar * DelY)
      ChkPts.Add(IntPnt)

    Else

      'Two intersects
      Dim DivIsr As Double = 0
      DivIsr = (-Q2b + Math.Sqrt(QDis)) / (2 * Q1a)
      IntPnt.X = BegPnt.X + (DivIsr * DelX)
      IntPnt.Y = BegPnt.Y + (DivIsr * DelY)
      ChkPts.Add(IntPnt)
      DivIsr = (-Q2b - Math.Sqrt(QDis)) / (2 * Q1a)
      IntPnt.X = BegPnt.X + (DivIsr * DelX)
      IntPnt.Y = BegPnt.Y + (DivIsr * DelY)
      ChkPts.Add(IntPnt)

    End If

    Return ChkPts

  End Function

  ''' <summary>
  ''' Any point is outside an empty boundary, because the extent start values fail the box test;
  ''' this happens before BndLst(0) is read.
  ''' </summary>
  Public Function PntInPolyX(ByVal ChkPnt As PointXYZ,
                             ByVal BndLst As List(Of PointXYZ),
                             Optional ByVal CntEdg As Boolean = False) As Boolean

    Dim RetVal As Boolean = False
    Dim OutBnd As Boolean = False
    Dim BndMin As PointXYZ
    Dim BndMax As PointXYZ

    'Check extents
    PntExtentsX(BndLst, BndMin, BndMax)

    'Is point outside of the poly extents
    If ChkPnt.X < BndMin.X OrElse
      ChkPnt.X > BndMax.X OrElse
      ChkPnt.Y < BndMin.Y OrElse
      ChkPnt.Y > BndMax.Y Then
      OutBnd = True
    End If

    If OutBnd = False Then

      'Duplicate last point to matched bound line set
      Dim CkkPts As New List(Of PointXYZ)
      CkkPts.AddRange(BndLst)
      CkkPts.Add(BndLst(0))

      'Set up line outside poly exents to run along and accross
      Dim EndPnt As New PointXYZ
      ' Ray runs east from ChkPnt to past the boundary, so only crossings on that side are
      ' counted.
      EndPnt.Y = ChkPnt.Y : EndPnt.X = BndMax.X + 10

      'Check for odd number of intersects
      Dim IntPnt As New PointXYZ, IntVal As UInt32
      Dim IntCnt As UInt32 = 0
      For Cnt As UInt32 = 0 To CType(CkkPts.Count - 2, UInt32)
        IntVal = CType(PntIntDirDirX(ChkPnt, EndPnt, CkkPts(CType(Cnt, Integer)), CkkPts(CType(Cnt + 1, Integer)), IntPnt), UInt32)
        ' Codes 3 and 4 count an edge whose start or end lies exactly on the ray only when its
        ' other end lies above the ray, so a crossing vertex counts once and a touching vertex
        ' evenly. A closing duplicate in BndLst adds a zero-length edge, which returns 0.
        If IntVal = 1 Or (IntVal = 3 AndAlso CkkPts(CType(Cnt + 1, Integer)).Y > ChkPnt.Y) Or (IntVal = 4 AndAlso CkkPts(CType(Cnt, Integer)).Y > ChkPnt.Y) Then
          'First One, This coordinate frame has the ChkPnt as the base and the outside point as the projection, 4th returned value is if the intersect point is the same as the projected point which we know is correct
          IntCnt += 1UI
        End If
      Next

      'Check to see if the point is on the bounds
      If IntCnt Mod 2 = 1 Then

        RetVal = True

      ElseIf CntEdg = True Then

        For Each CkkPnt In CkkPts
          If PntEqualX(ChkPnt, CkkPnt, False, 0.00000001) = True Then
            RetVal = True
            Exit For
          End If
        Next

        If RetVal = False Then
          'Not a vertex, could still be on an edge
          For Cnt As UInt32 = 0 To CType(CkkPts.Count - 2, UInt32)
            If PntIsOnLineX(CkkPts(CType(Cnt, Integer)), CkkPts(CType(Cnt + 1, Integer)), ChkPnt, 0.01) = True Then
              RetVal = True
              Exit For
            End If
          Next
        End If

      End If

    End If

    Return RetVal

  End Function

  ''' <summary>
  ''' Exact Z equality. Null or single-point input counts as flat.
  ''' </summary>
  Public Function PntIsFlatX(ByVal PntLst() As PointXYZ) As Boolean

    'Returns true if Z values are equal
    Dim RetVal As Boolean = True
    If PntLst IsNot Nothing AndAlso PntLst.Length > 1 Then
      Dim FirZ As Double = PntLst(1).Z
      For Cnt As Int64 = 0 To UBound(PntLst)
        If Math.Abs(PntLst(Cnt).Z - FirZ) > 0 Then
          RetVal = False
          Exit For
        End If
      Next
    End If
    Return RetVal

  End Function

  ''' <summary>
  ''' Angular tolerance, so the allowed offset grows with distance: 0.01 degree is about 0.017 units
  ''' at 100.
  ''' </summary>
  Public Function PntIsOnLineX(ByVal BegPnt As GenTypeDef.PointXYZ, ByVal EndPnt As GenTypeDef.PointXYZ,
                               ByVal ChkPnt As GenTypeDef.PointXYZ, Optional ByVal AngFuz As Double = 0.01) As Boolean

    PntIsOnLineX = False
    If SupGenDouble.FuzzEqual(AzimuthX(BegPnt, EndPnt),
                              AzimuthX(BegPnt, ChkPnt), AngFuz) = True Then

      If DistanceX(BegPnt, ChkPnt) <= DistanceX(BegPnt, EndPnt) Then
        PntIsOnLineX = True
      End If

    End If

  End Function

  Public Function PntIsValidX(ByVal ChkPnt As GenTypeDef.PointXYZ) As Boolean

    If Double.IsNaN(ChkPnt.X) Then Return False
    If Double.IsNaN(ChkPnt.Y) Then Return False
    If Double.IsNaN(ChkPnt.Z) Then Return False
    Return True

  End Function

  ''' <summary>
  ''' Z follows the segment's grade. Example: Z 10 to 20 over 50 at HorDis 25 gives 15, and
  ''' distances past the end extrapolate. Coincident plan points move vertically by HorDis, downward
  ''' when the Z values are equal.
  ''' </summary>
  Public Function PntOnLineX(ByVal BegPnt As GenTypeDef.PointXYZ, ByVal EndPnt As GenTypeDef.PointXYZ,
                             ByVal HorDis As Double) As GenTypeDef.PointXYZ

    Dim RetPnt As GenTypeDef.PointXYZ
    Dim SegAzi As Double
    Dim SegLen As Double

    If PntEqualX(BegPnt, EndPnt, False, 0.00000001) = False Then

      'Compute horizontal component of point on line
      SegAzi = GenMath.AzimuthX(BegPnt, EndPnt)
      SegLen = GenMath.DistanceX(BegPnt, EndPnt)
      RetPnt = GenMath.PntPolarX(BegPnt, SegAzi, HorDis)

      'Compute vertical component of point on line
      RetPnt.Z = BegPnt.Z + (HorDis / GenMath.DistanceX(BegPnt, EndPnt)) * (EndPnt.Z - BegPnt.Z)
      Return RetPnt

    Else
      RetPnt = BegPnt
      RetPnt.Z += IIf(EndPnt.Z > BegPnt.Z, HorDis, -HorDis)
      Return RetPnt
    End If

  End Function

  ''' <summary>
  ''' Sin gives X and Cos gives Y because azimuth is measured clockwise from +Y. Azimuth 90 at
  ''' distance 10 adds 10 to X.
  ''' </summary>
  Public Function PntPolarX(ByVal BegPnt As GenTypeDef.PointXYZ, ByVal UseAzi As Double,
                            ByVal UseDis As Double) As GenTypeDef.PointXYZ

    Dim RetPnt As GenTypeDef.PointXYZ
    RetPnt.Y = BegPnt.Y + UseDis * Math.Cos(UseAzi * GenMath.EPi)
    RetPnt.X = BegPnt.X + UseDis * Math.Sin(UseAzi * GenMath.EPi)
    RetPnt.Z = BegPnt.Z
    Return RetPnt

  End Function

  ''' <summary>
  ''' Numbers use current-culture ToString formatting.
  ''' </summary>
  Public Function PntStringX(ByVal FmtPnt As GenTypeDef.PointXYZ, Optional ByVal IncElv As Boolean = True) As String

    'Returns formatted string from point
    PntStringX = ""
    PntStringX &= FmtPnt.X.ToString
    PntStringX &= ","
    PntStringX &= FmtPnt.Y.ToString
    If IncElv Then PntStringX &= "," & FmtPnt.Z.ToString

  End Function

  ''' <summary>
  ''' Sign of the cross product of Beg→End with Beg→Chk in a Y-up frame. Returns -1 when the point
  ''' is left and 1 when it is right; for example, line (0,0)→(0,1) and point (1,0) give 1. A
  ''' collinear point gives 0 on the segment, ends included, and 2 beyond either end. The zero test
  ''' is exact.
  ''' </summary>
  Public Function PntWhichSideX(ByVal ChkPnt As GenTypeDef.PointXYZ,
                                ByVal BegPnt As GenTypeDef.PointXYZ, ByVal EndPnt As GenTypeDef.PointXYZ) As Integer

    Dim bmAreaC As Double
    bmAreaC = (ChkPnt.Y - BegPnt.Y) * (EndPnt.X - BegPnt.X) - (EndPnt.Y - BegPnt.Y) * (ChkPnt.X - BegPnt.X)
    If bmAreaC > 0 Then

      'Point to the right of directed line
      Return -1

    ElseIf bmAreaC = 0 Then

      'Point on the extended line
      If SupGenDouble.FuzzEqual(AzimuthX(BegPnt, EndPnt),
                                AzimuthX(BegPnt, ChkPnt), 0.001) = True Then

        'Point is of the pointing in same direction as line
        If DistanceX(BegPnt, ChkPnt) <= DistanceX(BegPnt, EndPnt) Then

          'Check point on line
          Return 0

        Else

          'Point to the left of the line because it's extended past the EndPnt
          Return 2

        End If

      Else

        'Pointing away from line so it's to the left of line
        'Consider comparing original point to EndPnt.  Do we want a point that 
        'points in the same direction on the line but 100 feet down the line
        'to be considered to the left of the original directed line

        If DistanceX(EndPnt, ChkPnt) <= DistanceX(EndPnt, BegPnt) Then

          'Check point on line
          Return 0

        Else
          Return 2
        End If

      End If

    Else
      Return 1

    End If

  End Function

End Module
