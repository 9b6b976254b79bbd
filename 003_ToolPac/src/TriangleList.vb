Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices


Public Module TriangleList

    ''' <summary>An index of row and column ranges which encompass a particular area.
    ''' </summary>
    Public Structure TriIndex
        Public ActExt As Extents3d
        Public BotRow As Integer
        Public TopRow As Integer
        Public LftCol As Integer
        Public RgtCol As Integer
    End Structure
    ''' <summary>Creates a list of all triangles which share a common edge with each 
    ''' triangle in the triangle list.
    ''' </summary>
    ''' <param name="TriLst">The triangle list.</param>
    ''' <returns>A list of list of integers indicating which triangles share a common 
    ''' edge.</returns>
    Public Function FindAllNeighbors(ByVal TriLst As List(Of Triangle)) As List(Of List(Of Integer))
        Dim BegDat As DateTime = Now
        EchoString(ActEdt, "DS> Determining Neighbors ... ", False)
        DoEvents()

        ' Initialize the final return list
        Dim OutLst As New List(Of List(Of Integer))

        ' Loop through twice to compare every entry with every other entry
        Dim I As Integer, J As Integer
        ' Every pair is compared in both directions, with up to nine segment comparisons per pair,
        ' so the work grows with the square of the triangle count.
        For I = 0 To TriLst.Count - 1
            Dim NebLst As New List(Of Integer)

            Dim TriSeg As List(Of Segment) = TriLst(I).Segments
            For J = 0 To TriLst.Count - 1
                ' Skipping the triangle itself keeps it out of its own neighbour list.
                If I.Equals(J) Then Continue For
                Dim NebInd As Integer = -1
                Dim CmpSeg As List(Of Segment) = TriLst(J).Segments
                '=========================================================
                ' Compare current with rest of triangles to find index
                '   of triangle with which it has 1 common segment.
                '=========================================================
                For Each CurSeg As Segment In TriSeg
                    For Each CmpSegV As Segment In CmpSeg
                        ' Any nonzero CompareId result counts as a shared edge.
                        If CurSeg.CompareId(CmpSegV) <> 0 Then
                            NebInd = J
                            Exit For
                        End If
                    Next
                    ' The Exit For above leaves only the inner loop; this one stops the outer loop
                    ' too, so J is added at most once even when several segments match.
                    If NebInd > -1 Then Exit For
                Next

                '=========================================================
                ' Add neighboring triangle if it exists.
                '=========================================================
                If NebInd > -1 Then
                    NebLst.Add(NebInd)
                End If

            Next
            ' One list is added per triangle, so OutLst(I) belongs to TriLst(I). A triangle with
            ' no neighbours gets an empty list, and an empty TriLst gives an empty result.
            OutLst.Add(NebLst)
        Next I

        EchoString(ActEdt, "DS> Determining Neighbors ... " & _
                   Now.Subtract(BegDat).TotalSeconds.ToString("0.0000 Seconds"), True)
        DoEvents()

        ' Return the indices of the neighboring triangles
        Return OutLst

    End Function
    ''' <summary>Finds the index of all triangles which have a common edge with the 
    ''' selected triangle.
    ''' </summary>
    ''' <param name="TriLst">The triangle list.</param>
    ''' <param name="PriInd">The primary triangle. The index of all triangles which have
    ''' a common edge with this triangle are returned.</param>
    ''' <returns></returns>
    Public Function FindNeighbors(ByVal TriLst As List(Of Triangle), _
                                  ByVal PriInd As Integer) As List(Of Integer)
        Dim OutLst As New List(Of Integer)
        ' PriInd must be a valid index into TriLst, since the List indexer throws otherwise.
        Dim PriSeg As List(Of Segment) = TriLst(PriInd).Segments
        Dim I As Integer
        For I = 0 To TriLst.Count - 1
            If PriInd.Equals(I) Then Continue For
            Dim NebInd As Integer = -1
            Dim CmpSeg As List(Of Segment) = TriLst(I).Segments
            '=========================================================
            ' Compare current with rest of triangles to find index
            '   of triangle with which it has 1 common segment.
            '=========================================================
            For Each CurSeg As Segment In PriSeg
                For Each CmpSegV As Segment In CmpSeg
                    If CurSeg.CompareId(CmpSegV) <> 0 Then
                        NebInd = I
                        Exit For
                    End If
                Next
                If NebInd > -1 Then Exit For
            Next

            ' Add neighboring triangle if it exists.
            If NebInd > -1 Then
                ' Indices are added in ascending order, and each at most once.
                OutLst.Add(NebInd)
            End If

        Next

        ' Return the indices of the neighboring triangles
        Return OutLst

    End Function
    ''' <summary>Finds the index of the triangle which encloses the given point.
    ''' </summary>
    ''' <param name="TriLst">The triangle list. This triangle list must be closed with 
    ''' respect to the 3D extents.</param>
    ''' <param name="EncPnt">The point which is located.</param>
    ''' <returns>The index of the triangle which encloses the given point. -1 indicates 
    ''' that the point is not enclosed and does not fall within the region of the extents
    ''' of this triangle list.</returns>
    Public Function FindTriangleAt(ByVal TriLst As List(Of Triangle), _
                                   ByVal EncPnt As Point3d) As Integer
        Dim OutInd As Integer = -1
        For I As Integer = 0 To TriLst.Count - 1
            If TriLst(I).Encloses(EncPnt) Then
                OutInd = I
                ' The first enclosing triangle wins, so a point enclosed by several triangles
                ' reports the lowest index.
                Exit For
            End If
        Next
        ' An empty list also returns -1.
        Return OutInd
    End Function
    ''' <summary>Gets the edges of the given triangle list.
    ''' </summary>
    ''' <param name="TriLst">The triangle list.</param>
    ''' <param name="IncAll">When true, all edges of all triangles are included. When
    ''' false, only segments which occur once (ie: do not occur another time in the 
    ''' list) are returned.</param>
    ''' <returns>A list of all segments when IncAll is true or all unique segments when 
    ''' IncAll is false.</returns>
    ''' <remarks></remarks>
    Public Function GetEdges(ByVal TriLst As List(Of Triangle), _
                             Optional ByVal IncAll As Boolean = False) As List(Of Segment)
        ' Initialize the return list
        Dim LnwLst As New List(Of Segment)

        ' Initialize a dictionary which contains the counts of each segment
        Dim CntDic As New Dictionary(Of String, Integer)

        ' Initialize a dictionary object with a segment Id and the segment
        Dim SegDic As New Dictionary(Of String, Segment)

        '===================================================================
        ' Loop though the triangles and add each segment to the list
        '   Each segment is added at least once to the save list.
        '   Subsequent instances of a segment increase the count in the 
        '   corresponding count list.
        '===================================================================
        Dim TriSeg As List(Of Segment), TriObj As Triangle, TriCur As Segment
        Dim TriId As String, CntVal As Integer
        For Each TriObj In TriLst
            TriSeg = TriObj.Segments
            For Each TriCur In TriSeg
                ' Normalize runs before the key is built, so both the key and the stored segment
                ' reflect the normalized segment.
                TriCur.Normalize()
                ' The key uses only X and Y rounded to two decimals, so Z is ignored and ends
                ' closer than about 0.005 share one key; 10.004 and 9.996 both format as "10.00".
                ' The "|" keeps the four numbers apart whatever decimal separator the culture
                ' uses.
                TriId = TriCur.BegPnt.X.ToString("0.00") & "|" & TriCur.BegPnt.Y.ToString("0.00") & "|" & _
                    TriCur.EndPnt.X.ToString("0.00") & "|" & TriCur.EndPnt.Y.ToString("0.00")
                If Not CntDic.ContainsKey(TriId) Then
                    CntDic.Add(TriId, 1)
                    ' Only the first segment seen for a key is kept; later matches only raise the
                    ' count.
                    SegDic.Add(TriId, TriCur)
                Else
                    CntVal = CntDic.Item(TriId)
                    CntDic.Item(TriId) = CntVal + 1
                End If
            Next TriCur
        Next TriObj

        ' At this point, we have compiled a complete list of nonredundant edges. 
        If IncAll Then
            ' With IncAll each distinct key is returned once, so an edge shared by two triangles
            ' appears once, not twice.
            For Each KvpCur As KeyValuePair(Of String, Integer) In CntDic
                LnwLst.Add(SegDic.Item(KvpCur.Key))
            Next

        Else
            For Each KvpCur As KeyValuePair(Of String, Integer) In CntDic
                '===================================================================
                ' Add only those segments which have a count value of 1.
                ' We will now have a list of all segments which were not part of
                '   other triangles and therefore must be part of the region indices.
                '===================================================================
                If KvpCur.Value = 1 Then
                    ' A count of exactly 1 means no other triangle produced this key; keys seen
                    ' two or more times are all left out.
                    LnwLst.Add(SegDic.Item(KvpCur.Key))
                End If
            Next
        End If

        ' Return the list of save segments which for all triangles should
        '   outline the region where the triangles exist.
        Return LnwLst

    End Function
    ''' <summary>Gets some basic statistics on this triangle list.
    ''' </summary>
    ''' <param name="TriLst">The triangle list.</param>
    ''' <returns></returns>
    Public Function Statistics(ByVal TriLst As List(Of Triangle)) As Dictionary(Of String, String)
        Dim PntLst As New List(Of Point3d)
        Dim P2dVal As Double
        Dim P2ALst As New List(Of Double)
        Dim P2DSum As Double
        Dim EdgLst As New List(Of Double)
        Dim SlpLst As New List(Of Double)
        Dim P3ALst As New List(Of Double)
        Dim P3DSum As Double
        Dim MinSlp As Double = Double.MaxValue
        Dim MinPnt As New Point3d, MaxSlp As Double = Double.MinValue, MaxPnt As New Point3d
        Dim SlpVal As Double
        For Each TriCur As Triangle In TriLst
            '===================================================================
            ' Extract all points to a single list
            '===================================================================
            PntLst.AddRange(TriCur.Points)

            '===================================================================
            ' Extract surface area (Area3D) and flat area (Area2D) of current
            '   triangle to their own lists. Sum the areas in their respective
            '   variables.
            '===================================================================
            P2dVal = TriCur.Area2D
            Dim P3dVal As Double = TriCur.Area3D
            P2DSum += P2dVal
            P2ALst.Add(P2dVal)
            P3DSum += P3dVal
            P3ALst.Add(P3dVal)

            '===================================================================
            ' Extract the slope value of the current triangle and add it to 
            '   the slope list.
            '===================================================================
            SlpVal = TriCur.Slope
            SlpLst.Add(SlpVal)

            '===================================================================
            ' Add all segment lengths to the segment lengths list.
            '===================================================================
            EdgLst.Add(TriCur.SideAB)
            EdgLst.Add(TriCur.SideBC)
            EdgLst.Add(TriCur.SideCA)

            '===================================================================
            ' Check to see if the latest slope value represents a minimum slope
            '   value or a maximum slope value.
            '===================================================================
            If SlpVal < MinSlp Then
                ' The strict comparison keeps the first triangle on ties, so MinPnt and MaxPnt
                ' come from the earliest triangle with the extreme slope.
                MinSlp = SlpVal
                MinPnt = TriCur(-1)
            End If
            If SlpVal > MaxSlp Then
                MaxSlp = SlpVal
                MaxPnt = TriCur(-1)
            End If

        Next TriCur


        '=======================================================================
        ' Eliminate all duplicate points from the point list.
        '=======================================================================
        PurgeDups(PntLst, False)
        ' Points are counted, bounded and averaged after duplicates are purged, so a vertex shared
        ' by six triangles counts once, not six times.
        Dim BndExt As Extents3d = Extents(PntLst)
        Dim ZLst As List(Of Double) = Elevations(PntLst)


        Dim StsDic As New Dictionary(Of String, String)
        StsDic.Add("Number of Points: ", PntLst.Count.ToString)
        StsDic.Add("Minimum X Coordinate:", BndExt.MinPoint.X.ToString("F4"))
        StsDic.Add("Minimum Y Coordinate:", BndExt.MinPoint.Y.ToString("F4"))
        StsDic.Add("Maximum X Coordinate:", BndExt.MaxPoint.X.ToString("F4"))
        StsDic.Add("Maximum Y Coordinate:", BndExt.MaxPoint.Y.ToString("F4"))
        StsDic.Add("Minimimum Elevation:", BndExt.MinPoint.Z.ToString("F4"))
        StsDic.Add("Maximimum Elevation:", BndExt.MaxPoint.Z.ToString("F4"))
        StsDic.Add("Average Elevation:", Average(ZLst).ToString("F4"))
        StsDic.Add("Median Elevation:", Median(ZLst).ToString("F4"))
        StsDic.Add("Number of Triangles: ", TriLst.Count.ToString)
        StsDic.Add("Surface (Slope) Area:", P3DSum.ToString("F4"))
        StsDic.Add("Planar (Flat) Area:", P2DSum.ToString("F4"))
        StsDic.Add("Planar Area Minimum:", Minimum(P2ALst).ToString("F4"))
        StsDic.Add("Planar Area Maximum:", Maximum(P2ALst).ToString("F4"))
        StsDic.Add("Minimum Edge Length:", Minimum(EdgLst).ToString("F4"))
        StsDic.Add("Maximum Edge Length:", Maximum(EdgLst).ToString("F4"))
        StsDic.Add("Minimum Slope Value:", Minimum(SlpLst).ToString("F4"))
        StsDic.Add("Minimum Slope Point:", MinPnt.ToStringXYZ("F2"))
        StsDic.Add("Maximum Slope Value:", Maximum(SlpLst).ToString("F4"))
        StsDic.Add("Maximum Slope Point:", MaxPnt.ToStringXYZ("F2"))
        StsDic.Add("Simple Average Slope:", Average(SlpLst).ToString("F4"))
        StsDic.Add("Weighted Avg2D Slope:", Average(SlpLst, P2ALst).ToString("F4"))
        StsDic.Add("Weighted Avg3D Slope:", Average(SlpLst, P3ALst).ToString("F4"))
        StsDic.Add("Median Slope Value:", Median(SlpLst).ToString("F4"))

        Return StsDic
    End Function
    ''' <summary>Calculates the cut and fill volumes of between each triangle in two triangle lists.
    ''' </summary>
    ''' <param name="BasLst">The primary triangle list. Used as the base of the calculations.</param>
    ''' <param name="CmpLst">The secondary triangle list. Compare to the primary triangle list.</param>
    ''' <returns>A volume result object.</returns>
    Public Function Volumes(ByVal BasLst As List(Of Triangle), ByVal CmpLst As List(Of Triangle), _
                            Optional ByVal IncAre As Boolean = True) As VolResults
        Dim OutRes As New VolResults
        Dim TriVol As Double
        If IncAre Then
            For I As Integer = 0 To BasLst.Count - 1
                ' BasLst and CmpLst are paired by index, so CmpLst(I) is the counterpart of
                ' BasLst(I). A CmpLst shorter than BasLst throws.
                TriVol = BasLst.Item(I).Volume(CmpLst.Item(I))
                ' A negative volume counts as cut and a positive one as fill. Zero adds only to
                ' the area with no change.
                If TriVol = 0.0 Then
                    OutRes.NonAra += BasLst.Item(I).Area2D
                ElseIf TriVol < 0.0 Then
                    OutRes.CutAra += BasLst.Item(I).Area2D
                    OutRes.CutVol += Math.Abs(TriVol)
                ElseIf TriVol > 0.0 Then
                    OutRes.FilAra += BasLst.Item(I).Area2D
                    OutRes.FilVol += TriVol
                End If
                ' FltAra takes every triangle's flat area, so it equals NonAra + CutAra + FilAra.
                ' The exception is a NaN volume, which fails all three tests and adds only here.
                OutRes.FltAra += BasLst.Item(I).Area2D
                OutRes.PriAra += BasLst.Item(I).Area3D
                OutRes.SecAra += CmpLst.Item(I).Area3D
            Next
        Else
            ' Without IncAre only the volumes are summed, and all area totals keep their initial
            ' values.
            For I As Integer = 0 To BasLst.Count - 1
                TriVol = BasLst.Item(I).Volume(CmpLst.Item(I))
                If TriVol < 0.0 Then
                    OutRes.CutVol += Math.Abs(TriVol)
                ElseIf TriVol > 0.0 Then
                    OutRes.FilVol += Math.Abs(TriVol)
                End If
            Next
        End If
        ' ValRes is set True on every path that reaches here, including empty lists.
        OutRes.ValRes = True
        Return OutRes
    End Function

End Module
