' Computes and edits planar polylines held in DsPolylineX, whose four parallel arrays are vertex
' points, bulges, start widths and end widths, all indexed by the vertex each segment starts from.
' Area and length treat a nonzero bulge as a circular arc on that segment. Closing, reordering and
' reversing rewrite the arrays in place, and PolylineResizeX keeps all four the same length.
' PolylineReverseX calls PolylineOriginX so a reversed closed polyline still starts at its old
' first vertex.
Option Strict Off
Option Explicit On


Public Module GenPolyline

  Public Function PolylineAreaX(ByVal PrcPln As DsPolylineX) As Double

    ' For a closed polyline the result is the straight-edge polygon area from the trapezoid sum,
    ' with each arc's segment area then added or removed. Open polylines return 0.
    PolylineAreaX = 0.0#
    If PrcPln.Closed Then
      Dim ClcNrm As Object
      Dim VtxCrt As UInteger
      Dim VtxNxt As UInteger
      ' Iterates over HorBul's bound while indexing VtxPts, so both arrays must be the same
      ' length. The last vertex wraps to 0. For the unit square (0,0),(1,0),(1,1),(0,1), only the
      ' edge (1,1)->(0,1) contributes: (0-1)*(1+1)/2 = -1, and Abs gives 1.
      For VtxCrt = 0 To UBound(PrcPln.HorBul)
        VtxNxt = IIf(VtxCrt < UBound(PrcPln.HorBul), VtxCrt + 1, 0)
        PolylineAreaX = PolylineAreaX + (PrcPln.VtxPts(VtxNxt).X - PrcPln.VtxPts(VtxCrt).X) * (PrcPln.VtxPts(VtxNxt).Y + PrcPln.VtxPts(VtxCrt).Y) / 2
      Next VtxCrt : PolylineAreaX = Math.Abs(PolylineAreaX)
      ' ClockwiseX's result on the vertices, together with the bulge sign, decides whether an arc
      ' bulges outward (area added) or inward (area removed).
      ClcNrm = ClockwiseX(PrcPln.VtxPts)
      Dim VtxBeg As UInteger
      Dim VtxEnd As UInteger
      For VtxBeg = 0 To UBound(PrcPln.HorBul)
        VtxEnd = IIf(VtxBeg < UBound(PrcPln.HorBul), VtxBeg + 1, 0)
        If PrcPln.HorBul(VtxBeg) <> 0.0# Then
          Using BloArc As New DsCurve("BC", PrcPln.HorBul(VtxBeg), DistanceX((PrcPln.VtxPts(VtxBeg)), (PrcPln.VtxPts(VtxEnd)), False))
            With BloArc
              ' Segments whose arc DsCurve reports as unsolved add nothing to the area.
              If .CrvSol Then
                If PrcPln.HorBul(VtxBeg) < 0.0# Then
                  PolylineAreaX += IIf(ClcNrm = True, .SegAre, -(.SegAre))
                Else
                  PolylineAreaX += IIf(ClcNrm = True, -(.SegAre), .SegAre)
                End If
              End If
            End With
          End Using
        End If
      Next VtxBeg
    End If

  End Function

  Public Function PolylineCloseX(ByRef PrcPln As DsPolylineX, ByVal DupEnd As Boolean,
                                 Optional ByVal TolVal As Double = 0.00000001) As Boolean

    ' Returns True only when the arrays were actually changed.
    PolylineCloseX = False
    Dim VtxCnt As Integer = PrcPln.VtxPts.Length
    If Not DupEnd Then
      ' An open polyline whose last point matches the first within TolVal loses that duplicate and
      ' becomes closed. The kept vertices keep their bulges and widths.
      If PntEqualX(PrcPln.VtxPts(VtxCnt - 1), PrcPln.VtxPts(0), False, TolVal) Then PolylineResizeX(PrcPln, VtxCnt - 1, True) : PrcPln.Closed = True : PolylineCloseX = True
    Else
      ' The reverse case appends a copy of the first vertex and marks the polyline open. The new
      ' entry's bulge and widths take the ReDim default of 0.
      If PrcPln.Closed Then PolylineResizeX(PrcPln, VtxCnt + 1, True) : PrcPln.VtxPts(PrcPln.VtxPts.Length - 1) = PrcPln.VtxPts(0) : PrcPln.Closed = False : PolylineCloseX = True
    End If

  End Function

  Public Function PolylineLengthX(ByVal PrcPln As DsPolylineX) As Double

    PolylineLengthX = 0.0#
    Dim SegInd As UInteger
    Dim VtxMin As Double
    Dim CrvAng As Double
    Dim CrvSag As Double
    ' Open segments run from vertex i to i+1. The closing segment is handled below, using the last
    ' bulge entry.
    For SegInd = 0 To PrcPln.HorBul.Length - 2
      VtxMin = DistanceX((PrcPln.VtxPts(SegInd)), (PrcPln.VtxPts(SegInd + 1)), False)
      If PrcPln.HorBul(SegInd) = 0.0# Then
        PolylineLengthX += VtxMin
      Else
        ' The bulge is the tangent of a quarter of the included angle, so the angle is 4*atan|b|
        ' and the radius is (chord/2)/sin(2*atan|b|). With bulge 1 and chord 2, the angle is pi
        ' and the radius is 1, giving a semicircle of length pi.
        CrvAng = Math.Atan(Math.Abs(PrcPln.HorBul(SegInd))) * 4.0#
        CrvSag = Math.Abs((VtxMin / 2.0#) / Math.Sin(Math.Atan(Math.Abs(PrcPln.HorBul(SegInd))) * 2.0#))
        PolylineLengthX += CrvAng * CrvSag
      End If
    Next SegInd
    If PrcPln.Closed Then
      VtxMin = DistanceX((PrcPln.VtxPts(PrcPln.VtxPts.Length - 1)), (PrcPln.VtxPts(0)), False)
      If PrcPln.HorBul(PrcPln.VtxPts.Length - 1) = 0.0# Then
        PolylineLengthX += VtxMin
      Else
        CrvAng = Math.Atan(Math.Abs(PrcPln.HorBul(PrcPln.VtxPts.Length - 1))) * 4.0#
        CrvSag = Math.Abs((VtxMin / 2.0#) / Math.Sin(Math.Atan(Math.Abs(PrcPln.HorBul(PrcPln.VtxPts.Length - 1))) * 2.0#))
        PolylineLengthX += CrvAng * CrvSag
      End If
    End If

  End Function

  Public Function PolylineOriginX(ByRef PlnObj As DsPolylineX, ByVal NewOrg As PointXYZ) As Boolean

    PolylineOriginX = False
    ' Only closed polylines are rotated. Open ones return False unchanged.
    If Not PlnObj.Closed Then Exit Function
    Dim NumPts As Integer = UBound(PlnObj.VtxPts) + 1
    Dim VtxNew(0 To NumPts - 1) As PointXYZ
    Dim VtxHbl(0 To NumPts - 1) As Double
    Dim VtxWb0(0 To NumPts - 1) As Double
    Dim VtxWb1(0 To NumPts - 1) As Double
    Dim VtxDst As Double = 9.999999999999E+12
    Dim VtxNew0 As Integer
    Dim VtxND0 As Integer
    For VtxND0 = 0 To NumPts - 1
      Dim VtxXD As Double = Math.Abs(NewOrg.X - PlnObj.VtxPts(VtxND0).X)
      Dim VtxYD As Double = Math.Abs(NewOrg.Y - PlnObj.VtxPts(VtxND0).Y)
      Dim VtxCD As Double = Math.Sqrt((VtxXD * VtxXD) + (VtxYD * VtxYD))
      ' The strict comparison keeps the lowest index when two vertices are equally near NewOrg.
      If VtxCD < VtxDst Then VtxNew0 = VtxND0 : VtxDst = VtxCD
    Next VtxND0
    Dim VtxBld As Integer = 0
    ' Rotates all four arrays together so the nearest vertex becomes index 0, and each bulge and
    ' width stays with the vertex that starts its segment. With 4 vertices and nearest index 2,
    ' the new order is 2,3,0,1.
    For VtxND0 = VtxNew0 To NumPts - 1
      VtxNew(VtxBld) = PlnObj.VtxPts(VtxND0)
      VtxHbl(VtxBld) = PlnObj.HorBul(VtxND0)
      VtxWb0(VtxBld) = PlnObj.WidBeg(VtxND0)
      VtxWb1(VtxBld) = PlnObj.WidEnd(VtxND0)
      VtxBld += 1
    Next VtxND0
    For VtxND0 = 0 To VtxNew0 - 1
      VtxNew(VtxBld) = PlnObj.VtxPts(VtxND0)
      VtxHbl(VtxBld) = PlnObj.HorBul(VtxND0)
      VtxWb0(VtxBld) = PlnObj.WidBeg(VtxND0)
      VtxWb1(VtxBld) = PlnObj.WidEnd(VtxND0)
      VtxBld += 1
    Next VtxND0
    PlnObj.VtxPts = VtxNew
    PlnObj.HorBul = VtxHbl
    PlnObj.WidBeg = VtxWb0
    PlnObj.WidEnd = VtxWb1
    PolylineOriginX = True

  End Function

  Public Sub PolylineResizeX(ByRef PlnObj As DsPolylineX,
                             ByVal NumPts As Integer, ByVal Preserve As Boolean)

    ' Without Preserve, every vertex, bulge and width is cleared.
    If Preserve Then
      ReDim Preserve PlnObj.VtxPts(0 To NumPts - 1)
      ReDim Preserve PlnObj.HorBul(0 To NumPts - 1)
      ReDim Preserve PlnObj.WidBeg(0 To NumPts - 1)
      ReDim Preserve PlnObj.WidEnd(0 To NumPts - 1)
    Else
      ReDim PlnObj.VtxPts(0 To NumPts - 1)
      ReDim PlnObj.HorBul(0 To NumPts - 1)
      ReDim PlnObj.WidBeg(0 To NumPts - 1)
      ReDim PlnObj.WidEnd(0 To NumPts - 1)
    End If

  End Sub

  Public Function PolylineReverseX(ByRef PlnObj As DsPolylineX) As Boolean

    Dim VtxTmp As PointXYZ = PlnObj.VtxPts(0)
    Dim VerCnt As Integer = PlnObj.VtxPts.Length
    Dim VtxPts(0 To VerCnt - 1) As PointXYZ
    Dim VtxHbg(0 To VerCnt - 1) As Double
    Dim VtxWb0(0 To VerCnt - 1) As Double
    Dim VtxWb1(0 To VerCnt - 1) As Double
    Dim PInc As Integer
    ' New segment k->k+1 is old segment (VerCnt-k-2)->(VerCnt-k-1), so its bulge comes from that
    ' index and its start and end widths are swapped. For A,B,C the new order is C,B,A, and A
    ' takes C's closing-segment entry.
    For PInc = 0 To VerCnt - 1
      VtxPts(PInc) = PlnObj.VtxPts(VerCnt - PInc - 1)
      If PInc < VerCnt - 1 Then VtxHbg(PInc) = SupGenDouble.Inverted(PlnObj.HorBul(VerCnt - PInc - 2))
      If PInc >= VerCnt - 1 Then VtxHbg(PInc) = SupGenDouble.Inverted(PlnObj.HorBul(VerCnt - 1))
      If PInc < VerCnt - 1 Then VtxWb0(PInc) = PlnObj.WidEnd(VerCnt - PInc - 2) : VtxWb1(PInc) = PlnObj.WidBeg(VerCnt - PInc - 2)
      If PInc >= VerCnt - 1 Then VtxWb0(PInc) = PlnObj.WidEnd(VerCnt - 1) : VtxWb1(PInc) = PlnObj.WidBeg(VerCnt - 1)
    Next PInc
    PlnObj.VtxPts = VtxPts
    PlnObj.HorBul = VtxHbg
    PlnObj.WidBeg = VtxWb0
    PlnObj.WidEnd = VtxWb1

    PolylineReverseX = True
    ' Reversal puts the old last vertex first. For closed polylines this rotates the original
    ' first vertex back to index 0.
    If PlnObj.Closed Then Call PolylineOriginX(PlnObj, VtxTmp)

  End Function

End Module
