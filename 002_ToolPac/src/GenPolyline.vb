''' <summary>
''' Works on a DsPolylineX kept as four parallel arrays: vertices VtxPts, bulge HorBul, and widths
''' WidBeg and WidEnd, where entry i describes the segment leaving vertex i. It measures area and
''' length, swaps a Closed flag for a duplicated end vertex, rotates a closed polyline's start and
''' reverses direction. The editing routines replace or resize all four arrays together;
''' PolylineCloseX works through PolylineResizeX and PolylineReverseX through PolylineOriginX.
''' </summary>
Public Module GenPolyline

    ''' <summary>
    ''' Open polylines return 0. Closed ones take the absolute shoelace area of the chords, then add
    ''' or remove each bulged segment's SegAre from DsCurve. The vertex count comes from HorBul, so
    ''' it must match VtxPts.
    ''' </summary>
    Public Function PolylineAreaX(PrcPln As GenTypeDef.DsPolylineX) As Double

        Dim UseAre As Double
        Dim PtrJ As UInteger
        Dim PrvIdx As UInteger

        UseAre = 0

        If PrcPln.Closed Then
            For PtrJ = 0 To UBound(PrcPln.HorBul)
                PrvIdx = IIf(PtrJ < UBound(PrcPln.HorBul), PtrJ + 1, 0)
                ' Trapezoid term to the next vertex, wrapping to 0 after the last; the unit square
                ' (0,0),(1,0),(1,1),(0,1) gives 0, 0, -1, 0, so area 1.
                UseAre += (PrcPln.VtxPts(PrvIdx).X - PrcPln.VtxPts(PtrJ).X) * (PrcPln.VtxPts(PrvIdx).Y + PrcPln.VtxPts(PtrJ).Y) / 2
            Next
            UseAre = Math.Abs(UseAre)

            Dim IsClkWsX = ClockwiseX(PrcPln.VtxPts)
            For PtrJ = 0 To UBound(PrcPln.HorBul)
                PrvIdx = IIf(PtrJ < UBound(PrcPln.HorBul), PtrJ + 1, 0)
                ' A negative bulge adds SegAre when ClockwiseX reports clockwise order and
                ' subtracts it otherwise, and a positive bulge does the reverse; curves without
                ' CrvSol stay as chords.
                If PrcPln.HorBul(PtrJ) <> 0 Then
                    Using CrvObj As New DsCurve("BC", PrcPln.HorBul(PtrJ), DistanceX(PrcPln.VtxPts(PtrJ), PrcPln.VtxPts(PrvIdx), False))
                        If CrvObj.CrvSol Then
                            If PrcPln.HorBul(PtrJ) < 0 Then
                                UseAre += IIf(IsClkWsX = True, CrvObj.SegAre, -CrvObj.SegAre)
                            Else
                                UseAre += IIf(IsClkWsX = True, -CrvObj.SegAre, CrvObj.SegAre)
                            End If
                        End If
                    End Using
                End If
            Next
        End If

        Return UseAre

    End Function

    ''' <summary>
    ''' With DupEnd False, a last vertex that PntEqualX matches to the first (TolVal passed through)
    ''' is dropped and Closed is set. With DupEnd True, a closed polyline gets its first vertex
    ''' appended with zero bulge and widths, and Closed is cleared. Returns True only on change.
    ''' </summary>
    Public Function PolylineCloseX(ByRef PrcPln As GenTypeDef.DsPolylineX, DupEnd As Boolean, Optional TolVal As Double = 0.00000001) As Boolean

        PolylineCloseX = False

        Dim SrcLen As Integer = PrcPln.VtxPts.Length

        If DupEnd = False Then
            If PntEqualX(PrcPln.VtxPts(SrcLen - 1), PrcPln.VtxPts(0), False, TolVal) Then
                PolylineResizeX(PrcPln, SrcLen - 1, True)
                PrcPln.Closed = True
                PolylineCloseX = True
            End If
        Else
            If PrcPln.Closed = True Then
                PolylineResizeX(PrcPln, SrcLen + 1, True)
                PrcPln.VtxPts(PrcPln.VtxPts.Length - 1) = PrcPln.VtxPts(0)
                PrcPln.Closed = False
                PolylineCloseX = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Straight segments add their chord; a bulged one adds its arc, the angle 4*atan(|b|) times
    ''' the radius (chord/2)/sin(2*atan(|b|)), so bulge 1 over chord 2 adds pi. The closing segment,
    ''' counted only when Closed, uses the last vertex's bulge.
    ''' </summary>
    Public Function PolylineLengthX(PrcPln As GenTypeDef.DsPolylineX) As Double

        PolylineLengthX = 0

        Dim PrvLen As Double

        For PtrJ As UInteger = 0 To PrcPln.HorBul.Length - 2
            PrvLen = DistanceX(PrcPln.VtxPts(PtrJ), PrcPln.VtxPts(PtrJ + 1), False)
            If PrcPln.HorBul(PtrJ) = 0 Then
                PolylineLengthX += PrvLen
            Else
                Dim bulang = Math.Atan(Math.Abs(PrcPln.HorBul(PtrJ))) * 4
                Dim bulrad = Math.Abs((PrvLen / 2) / Math.Sin(Math.Atan(Math.Abs(PrcPln.HorBul(PtrJ))) * 2))
                PolylineLengthX += bulang * bulrad
            End If
        Next
        If PrcPln.Closed Then
            PrvLen = DistanceX(PrcPln.VtxPts(PrcPln.VtxPts.Length - 1), PrcPln.VtxPts(0), False)
            If PrcPln.HorBul(PrcPln.VtxPts.Length - 1) = 0 Then
                PolylineLengthX += PrvLen
            Else
                Dim bulang = Math.Atan(Math.Abs(PrcPln.HorBul(PrcPln.VtxPts.Length - 1))) * 4
                Dim bulrad = Math.Abs((PrvLen / 2) / Math.Sin(Math.Atan(Math.Abs(PrcPln.HorBul(PrcPln.VtxPts.Length - 1))) * 2))
                PolylineLengthX += bulang * bulrad
            End If
        End If

    End Function

    ''' <summary>
    ''' Only closed polylines are rotated; open ones return False untouched. The vertex nearest
    ''' NewOrg in X and Y, first on ties, becomes index 0 with cyclic order kept, so four vertices
    ''' with nearest index 2 reorder as 2, 3, 0, 1.
    ''' </summary>
    Public Function PolylineOriginX(ByRef PlnObj As GenTypeDef.DsPolylineX, ByVal NewOrg As GenTypeDef.PointXYZ) As Boolean

        PolylineOriginX = False
        If PlnObj.Closed = True Then
            Dim U_PntCnt As Integer = (UBound(PlnObj.VtxPts) + 1)
            Dim PlyTmpVtx(U_PntCnt - 1) As GenTypeDef.PointXYZ
            Dim PlyTmpBul(U_PntCnt - 1) As Double
            Dim PlyTmpBeg(U_PntCnt - 1) As Double
            Dim PlyTmpEnd(U_PntCnt - 1) As Double
            Dim PrvDis As Double
            Dim TmpDis As Double
            Dim DltX As Double
            Dim DltY As Double
            Dim NewIdx As Integer
            Dim DstIdx As Integer
            Dim PtrJ As Integer

            PrvDis = 9999999999999.0

            For PtrJ = 0 To U_PntCnt - 1
                DltX = Math.Abs(NewOrg.X - PlnObj.VtxPts(PtrJ).X)
                DltY = Math.Abs(NewOrg.Y - PlnObj.VtxPts(PtrJ).Y)
                TmpDis = Math.Sqrt((DltX * DltX) + (DltY * DltY))
                If TmpDis < PrvDis Then
                    NewIdx = PtrJ
                    PrvDis = TmpDis
                End If
            Next

            DstIdx = 0

            For PtrJ = NewIdx To U_PntCnt - 1
                PlyTmpVtx(DstIdx) = PlnObj.VtxPts(PtrJ)
                PlyTmpBul(DstIdx) = PlnObj.HorBul(PtrJ)
                PlyTmpBeg(DstIdx) = PlnObj.WidBeg(PtrJ)
                PlyTmpEnd(DstIdx) = PlnObj.WidEnd(PtrJ)
                DstIdx += 1
            Next

            For PtrJ = 0 To NewIdx - 1
                PlyTmpVtx(DstIdx) = PlnObj.VtxPts(PtrJ)
                PlyTmpBul(DstIdx) = PlnObj.HorBul(PtrJ)
                PlyTmpBeg(DstIdx) = PlnObj.WidBeg(PtrJ)
                PlyTmpEnd(DstIdx) = PlnObj.WidEnd(PtrJ)
                DstIdx += 1
            Next

            PlnObj.VtxPts = PlyTmpVtx
            PlnObj.HorBul = PlyTmpBul
            PlnObj.WidBeg = PlyTmpBeg
            PlnObj.WidEnd = PlyTmpEnd
            PolylineOriginX = True
        End If

    End Function

    ''' <summary>
    ''' Resizes all four arrays to NumPts entries; Preserve keeps the leading entries, otherwise
    ''' every entry is reset.
    ''' </summary>
    Public Sub PolylineResizeX(ByRef PlnObj As GenTypeDef.DsPolylineX, NumPts As Integer, [Preserve] As Boolean)

        If [Preserve] Then
            ReDim Preserve PlnObj.VtxPts(NumPts - 1)
            ReDim Preserve PlnObj.HorBul(NumPts - 1)
            ReDim Preserve PlnObj.WidBeg(NumPts - 1)
            ReDim Preserve PlnObj.WidEnd(NumPts - 1)
        Else
            ReDim PlnObj.VtxPts(NumPts - 1)
            ReDim PlnObj.HorBul(NumPts - 1)
            ReDim PlnObj.WidBeg(NumPts - 1)
            ReDim PlnObj.WidEnd(NumPts - 1)
        End If

    End Sub

    ''' <summary>
    ''' Reversed segment j runs backwards along original segment n-2-j, so it takes that bulge
    ''' through SupGenDouble.Inverted and swaps its widths, while the closing segment keeps the last
    ''' slot. A closed A,B,C,D becomes D,C,B,A and is then rotated back to start at A, giving
    ''' A,D,C,B.
    ''' </summary>
    Public Function PolylineReverseX(ByRef PlnObj As GenTypeDef.DsPolylineX) As Boolean

        Dim LastPnt As GenTypeDef.PointXYZ = PlnObj.VtxPts(0)
        Dim VtxCnt As Integer = PlnObj.VtxPts.Length
        Dim TmpVtx(VtxCnt - 1) As GenTypeDef.PointXYZ
        Dim TmpBul(VtxCnt - 1) As Double
        Dim TmpEnd(VtxCnt - 1) As Double
        Dim TmpBeg(VtxCnt - 1) As Double

        For PtrJ As Integer = 0 To VtxCnt - 1
            TmpVtx(PtrJ) = PlnObj.VtxPts(VtxCnt - PtrJ - 1)
            If PtrJ < VtxCnt - 1 Then
                TmpBul(PtrJ) = SupGenDouble.Inverted(PlnObj.HorBul(VtxCnt - PtrJ - 2))
            Else
                TmpBul(PtrJ) = SupGenDouble.Inverted(PlnObj.HorBul(VtxCnt - 1))
            End If
            If PtrJ < VtxCnt - 1 Then
                TmpEnd(PtrJ) = PlnObj.WidEnd(VtxCnt - PtrJ - 2)
                TmpBeg(PtrJ) = PlnObj.WidBeg(VtxCnt - PtrJ - 2)
            Else
                TmpEnd(PtrJ) = PlnObj.WidEnd(VtxCnt - 1)
                TmpBeg(PtrJ) = PlnObj.WidBeg(VtxCnt - 1)
            End If
        Next

        PlnObj.VtxPts = TmpVtx
        PlnObj.HorBul = TmpBul
        PlnObj.WidBeg = TmpEnd
        PlnObj.WidEnd = TmpBeg

        If PlnObj.Closed = True Then
            PolylineOriginX(PlnObj, LastPnt)
        End If

        Return True

    End Function

End Module
