' Works on lists of Segment objects: splitting them where they cross a boundary polyline,
' filtering them against closed boundaries, testing membership and mutual intersection, chaining
' them into point runs, and normalizing their direction. BreakCrossing and CleanupBounds replace
' the caller's list through ByRef instead of returning one. Splitting before filtering leaves
' pieces that no longer cross a boundary edge, which fits the three-point containment test used in
' filtering. JoinVectors links segments that share endpoints into point lists.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Module SegmentList

    ''' <summary>
    ''' Sorts boundary entries by ascending key, so CleanupBounds applies every key 1 boundary
    ''' before any key 2 boundary.
    ''' </summary>
    Private Function CompareKeys(PntOne As KeyValuePair(Of Integer, List(Of Point3d)),
                         PntTwo As KeyValuePair(Of Integer, List(Of Point3d))) As Integer

        If PntOne.Key = PntTwo.Key Then
            Return 0
        ElseIf PntOne.Key < PntTwo.Key Then
            Return -1
        Else
            Return 1
        End If
    End Function

    ' Break each segment at the points where it crosses the boundary.
    Public Sub BreakCrossing(ByRef SegLst As List(Of Segment),
                             BndPts As List(Of Point3d))

        Dim NewSegLst As New List(Of Segment)
        For I = 0 To SegLst.Count - 1
            Dim CnxPts As New List(Of Point3d)
            Dim CmpSeg As Segment = SegLst.Item(I)

            ' When PntCoincident matches within 0.01, no crossings are searched and the segment is
            ' kept whole.
            If Not PntCoincident(BndPts, CmpSeg.BegPnt, CmpSeg.EndPnt, 0.01) Then
                ' Consecutive boundary points form the edges, so n points give n-1 edges and no
                ' edge runs from the last point back to the first.
                For J = 0 To BndPts.Count - 2
                    Dim IntPnt As New Point3d
                    Dim NumInt As Integer = PntIntDirDir(CmpSeg.BegPnt, CmpSeg.EndPnt,
                                                     BndPts.Item(J), BndPts.Item(J + 1), IntPnt)
                    If NumInt.Equals(1) Then
                        ' The crossing takes its elevation from the segment's own line, so the
                        ' pieces keep the segment's grade.
                        Dim Elev = PntElevOnLine(CmpSeg.BegPnt, CmpSeg.EndPnt, IntPnt)
                        SetElevAbsolute(IntPnt, Elev)
                        CnxPts.Add(IntPnt)
                    End If
                Next
            End If
            If CnxPts.Count > 0 Then
                ' Crossings are sorted by distance from BegPnt and framed by both ends; e.g.
                ' crossings C1 and C2 give the pieces Beg-C1, C1-C2 and C2-End. The new pieces
                ' carry no bulge, indices or tags.
                SortByDist(CnxPts, CmpSeg.BegPnt)
                CnxPts.Insert(0, CmpSeg.BegPnt)
                CnxPts.Add(CmpSeg.EndPnt)
                For J = 0 To CnxPts.Count - 2
                    Dim NewSeg As New Segment
                    NewSeg.BegPnt = CnxPts.Item(J + 0)
                    NewSeg.EndPnt = CnxPts.Item(J + 1)
                    NewSegLst.Add(NewSeg)
                Next
            Else
                NewSegLst.Add(CmpSeg)
            End If
        Next
        SegLst = New List(Of Segment)(NewSegLst.ToArray)

    End Sub

    ' Filter segments by closed boundaries in key order:
    ' key 1 keeps only segments fully inside, key 2 removes segments fully inside.
    Public Sub CleanupBounds(ByRef SegLst As List(Of Segment),
                         BndCol As List(Of KeyValuePair(Of Integer, List(Of Point3d))))

        ' Sorting reorders the caller's BndCol.
        BndCol.Sort(AddressOf CompareKeys)
        ' IndLst holds the surviving indices. A removal is final, so a segment dropped by one
        ' boundary is never reconsidered by a later one.
        Dim IndLst As New List(Of Integer)
        For N = 0 To SegLst.Count - 1
            IndLst.Add(N)
        Next
        For Each KVP In BndCol
            Dim B As Integer = KVP.Key
            Dim BL As List(Of Point3d) = KVP.Value
            Dim BE As Extents3d = SupExtPoint3d.Extents(BL)
            ' Loop through all (remaining) segments of the segment list
            For N = 0 To SegLst.Count - 1
                If IndLst.Contains(N) Then              ' Only check segments that have not been handled
                    Dim CmpSeg As Segment = SegLst.Item(N)
                    ' Segments matched by PntCoincident within 0.01 are left untouched by this
                    ' boundary.
                    If Not PntCoincident(BL, CmpSeg.BegPnt, CmpSeg.EndPnt, 0.01) Then
                        Dim SE As Extents3d = SupExtPoint3d.Extents(BL)
                        ' Containment is judged only at the begin, middle and end points, so a
                        ' segment that leaves and re-enters between them still counts as fully
                        ' inside.
                        Dim InBeg As Boolean = PntInPoly(CmpSeg.BegPnt, BE, BL, True)
                        Dim InMid As Boolean = PntInPoly(CmpSeg.MidPnt, BE, BL, True)
                        Dim InEnd As Boolean = PntInPoly(CmpSeg.EndPnt, BE, BL, True)
                        ' Keys other than 1 and 2 keep every segment.
                        Select Case B
                            Case 1                              ' Segment must lie fully inside closed boundary
                                If Not InBeg OrElse Not InMid OrElse Not InEnd Then
                                    IndLst.Remove(N)
                                End If
                            Case 2                              ' Segment is fully contained in closed boundary
                                If InBeg AndAlso InMid AndAlso InEnd Then
                                    IndLst.Remove(N)
                                End If
                        End Select
                    End If
                End If
            Next
        Next

        ' Build new list from indices collection
        Dim NewSegLst As New List(Of Segment)
        ' Survivors keep their original order, because IndLst starts ascending and only loses
        ' entries.
        For Each L As Integer In IndLst
            NewSegLst.Add(SegLst.Item(L))
        Next
        SegLst = New List(Of Segment)(NewSegLst.ToArray)

    End Sub

    ' Check if a particular line appears in the collection (comparing both directions for common segment)
    Public Function Contains(SegLst As List(Of Segment),
                         PntOne As Point3d, PntTwo As Point3d) As Boolean

        ' Both directions are accepted; an empty list returns False.
        Dim Exists As Boolean = False
        For Each CmpSeg As Segment In SegLst
            If CmpSeg.BegPnt.Equals(PntOne) AndAlso CmpSeg.EndPnt.Equals(PntTwo) Then
                Exists = True
                Exit For
            End If
            If CmpSeg.BegPnt.Equals(PntTwo) AndAlso CmpSeg.EndPnt.Equals(PntOne) Then
                Exists = True
            End If
            If Exists Then Exit For
        Next

        Return Exists

    End Function

    ' Check if at least two segments in the list intersect
    Public Function HasIntersects(SegLst As List(Of Segment)) As Boolean

        ' Every ordered pair except a segment with itself is tested, so fewer than two segments
        ' always give False.
        Dim Inter As Boolean = False
        For I = 0 To SegLst.Count - 1
            For J = 0 To SegLst.Count - 1
                If Not I.Equals(J) AndAlso SegLst(I).Intersects(SegLst(J)) Then
                    Inter = True
                    Exit For
                End If
            Next
        Next

        Return Inter
    End Function

    ' NOTE: Points may be listed more than once.
    Public Function JoinVectors(SegLst As List(Of Segment)) As List(Of List(Of Point3d))

        Dim SegCol As New List(Of List(Of Point3d))
        Dim SegInd As Integer = 0
        ' Chked marks segments already placed in a run, and SegInd counts them. The outer loop
        ' therefore ends once each segment is in exactly one run. An empty list gives an empty
        ' array, so the loop never starts and the result is empty.
        Dim Chked(0 To SegLst.Count - 1) As Boolean

        While SegInd < SegLst.Count

            Dim L1 As Integer = 0
            Dim Valid As Boolean = False

            ' The lowest-index unused segment seeds the next run.
            For N = 0 To Chked.Length - 1
                If Not Chked(N) Then
                    L1 = N
                    Exit For
                End If
            Next
            Dim FndPts As New List(Of Point3d)
            FndPts.Add(SegLst(L1).BegPnt)
            FndPts.Add(SegLst(L1).EndPnt)
            Chked(L1) = True
            SegInd = SegInd + 1

            ' The run grows at either end. The checks try the tail against BegPnt, the head
            ' against EndPnt, then the flipped cases, and the scan restarts after each hit. E.g.
            ' seed (0,0)-(1,0) and segment (2,0)-(1,0): its EndPnt equals the tail, so (2,0) is
            ' appended.
            Do
                Dim FndSeg As Boolean = False
                For Nxt = 0 To SegLst.Count - 1
                    If Not Chked(Nxt) Then

                        If FndPts(FndPts.Count - 1).Equals(SegLst(Nxt).BegPnt) Then
                            FndPts.Add(SegLst(Nxt).EndPnt)
                            Chked(Nxt) = True
                            SegInd = SegInd + 1
                            FndSeg = True
                            Exit For
                        End If
                        If FndPts(0).Equals(SegLst(Nxt).EndPnt) Then
                            FndPts.Insert(0, SegLst(Nxt).BegPnt)
                            Chked(Nxt) = True
                            SegInd = SegInd + 1
                            FndSeg = True
                            Exit For
                        End If

                        If FndPts(FndPts.Count - 1).Equals(SegLst(Nxt).EndPnt) Then
                            FndPts.Add(SegLst(Nxt).BegPnt)
                            Chked(Nxt) = True
                            SegInd = SegInd + 1
                            FndSeg = True
                            Exit For
                        End If
                        If FndPts(0).Equals(SegLst(Nxt).BegPnt) Then
                            FndPts.Insert(0, SegLst(Nxt).EndPnt)
                            Chked(Nxt) = True
                            SegInd = SegInd + 1
                            FndSeg = True
                            Exit For
                        End If

                    End If
                Next
                ' A run stops when a full scan finds nothing to attach. A closed triangle
                ' therefore yields four points, the first repeated at the end.
                If Not FndSeg Then Valid = True
            Loop Until Valid
            SegCol.Add(FndPts)

        End While

        Return SegCol

    End Function

    ' Normalize segments: begin at lowest x end (begpoint < endpoint in x direction)
    Public Function Normalized(SegLst As List(Of Segment)) As List(Of Segment)

        ' Each segment is normalized in place, so the caller's segments change too. The returned
        ' list is new but holds the same objects.
        Dim NewSegLst As New List(Of Segment)
        For Each CurSeg As Segment In SegLst
            CurSeg.Normalize()
            NewSegLst.Add(CurSeg)
        Next

        Return NewSegLst

    End Function

End Module
