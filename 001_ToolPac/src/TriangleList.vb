' Works on lists of Triangle objects that together form a surface. It gives points the elevation
' of the triangle that contains them, finds triangles that share edges, picks out unshared edges,
' summarizes the surface and compares two surfaces for cut and fill. Every routine addresses a
' triangle by its position in the list, so neighbor lists, TriIndex entries and the paired lists
' given to Volumes all depend on that order staying fixed. The routines share no state; each takes
' its lists as arguments and builds its result locally.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Module TriangleList

    ''' <summary>
    ''' Gives each point in PntLst the elevation of the first triangle, in list order, that encloses
    ''' it. With UseInd, a coarse grid over all triangles lets most triangles be rejected by integer
    ''' row and column tests before the exact Encloses check; without it every triangle is tested
    ''' directly. The two paths differ for points outside the surface: the indexed path passes
    ''' -32767 to SetElevAbsolute, while the other never calls it for those points.
    ''' </summary>
    Public Sub ElevatePoints(TriLst As List(Of Triangle), ByRef PntLst As List(Of Point3d), Optional UseInd As Boolean = True)
        Dim Cols As Int32
        Dim TriInd As List(Of TriIndex)
        Dim EncEle As Double
        Dim Rows As Int32
        Dim Tris As Extents3d
        Dim Prms As Int32
        Dim RowInc As Double
        Dim ColInc As Double
        Dim Pnts As Int32
        Dim Tris2 As Int32
        Dim Pnts2 As Int32
        Dim TriR1 As TriIndex
        Dim Tr1 As Triangle
        Dim Tr2 As Triangle
        Dim EncEle2 As Double
        Dim Tris3 As Int32

        If UseInd Then
            ' Tris gathers the combined extents of every triangle, which become the origin and
            ' size of the grid.
            Tris = New Extents3d

            TriInd = New List(Of TriIndex)
            For Each Tr1 In TriLst
                TriR1 = New TriIndex
                ' Each TriIndex keeps the bounding box of the triangle at the same position in
                ' TriLst, so index Tris3 later refers to both lists.
                TriR1.ActExt = New Extents3d()
                TriR1.ActExt.AddPoint(Tr1.PointA)
                TriR1.ActExt.AddPoint(Tr1.PointB)
                TriR1.ActExt.AddPoint(Tr1.PointC)
                Tris.AddExtents(TriR1.ActExt)

                TriInd.Add(TriR1)
            Next

            ' 251 grid lines give 250 intervals across both the height and the width of the
            ' combined extents.
            Prms = 251
            RowInc = Tris.Height / (Prms - 1)
            ColInc = Tris.Width / (Prms - 1)

            For Tris2 = 0 To TriInd.Count - 1
                TriR1 = TriInd(Tris2)
                ' Bounds are widened by one cell on each side, so rounding of the point's cell
                ' below cannot drop a triangle that encloses it. Example: extents starting at X 0
                ' with width 500 give ColInc 2; a triangle spanning X 10 to 15 gets LftCol
                ' Floor(5)-1 = 4 and RgtCol Ceiling(7.5)+1 = 9.
                TriR1.BotRow = Math.Floor((TriR1.ActExt.MinPoint.Y - Tris.MinPoint.Y) / RowInc) - 1
                TriR1.LftCol = Math.Floor((TriR1.ActExt.MinPoint.X - Tris.MinPoint.X) / ColInc) - 1
                TriR1.RgtCol = Math.Ceiling((TriR1.ActExt.MaxPoint.X - Tris.MinPoint.X) / ColInc) + 1
                TriR1.TopRow = Math.Ceiling((TriR1.ActExt.MaxPoint.Y - Tris.MinPoint.Y) / RowInc) + 1
                ' TriIndex is a structure, so the list indexer returns a copy; writing it back is
                ' what stores the computed bounds.
                TriInd(Tris2) = TriR1
            Next

            For Pnts = 0 To PntLst.Count - 1
                EncEle = -32767
                ' Assigning the Double quotient to an Int32 rounds to the nearest cell rather than
                ' truncating. Continuing the example, a point at X 12 gets Cols 6, which lies
                ' strictly between 4 and 9, so that triangle goes on to the exact test.
                Rows = (PntLst(Pnts).Y - Tris.MinPoint.Y) / RowInc
                Cols = (PntLst(Pnts).X - Tris.MinPoint.X) / ColInc
                For Tris3 = 0 To TriInd.Count - 1
                    If Rows > TriInd(Tris3).BotRow AndAlso Rows < TriInd(Tris3).TopRow Then
                        If Cols > TriInd(Tris3).LftCol AndAlso Cols < TriInd(Tris3).RgtCol Then
                            If TriLst(Tris3).Encloses(PntLst(Pnts)) Then
                                EncEle = TriLst(Tris3).ElevationAt(PntLst(Pnts))
                                ' If several triangles enclose the point, the lowest list index
                                ' decides its elevation.
                                Exit For
                            End If
                        End If
                    End If
                Next

                SupExtPoint3d.SetElevAbsolute(PntLst(Pnts), EncEle)
            Next

        Else
            ' Checks each point against the triangles in list order and stops at the first one
            ' that encloses it.
            For Pnts2 = 0 To PntLst.Count - 1
                For Each Tr2 In TriLst
                    If Tr2.Encloses(PntLst(Pnts2)) Then
                        EncEle2 = Tr2.ElevationAt(PntLst(Pnts2))
                        SupExtPoint3d.SetElevAbsolute(PntLst(Pnts2), EncEle2)
                        Exit For
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Builds, for each triangle index, the indices of the other triangles that share an edge with
    ''' it. A pair counts as neighbors when any segment of one gives a nonzero CompareId against any
    ''' segment of the other. Every triangle is compared with every other, so the work grows with
    ''' the square of the count and each shared edge is found from both sides. Progress and elapsed
    ''' seconds are echoed to the active editor, with DoEvents after each message so the text shows
    ''' while the loop runs.
    ''' </summary>
    Public Function FindAllNeighbors(TriLst As List(Of Triangle)) As List(Of List(Of Int32))
        Dim Tris9 As Int32
        Dim Pnts9 As Int32
        Dim StrtTme As Date = Now

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Determining Neighbors ... ", False)
        SupGenSystem.DoEvents()

        FindAllNeighbors = New List(Of List(Of Integer))

        For Tris9 = 0 To TriLst.Count - 1
            Dim Neighs As List(Of Integer)
            Dim Sgms9 As List(Of Segment)
            Dim Match9 As Integer
            Neighs = New List(Of Integer)
            Sgms9 = TriLst(Tris9).Segments

            For Pnts9 = 0 To TriLst.Count - 1
                Dim Sgms8 As List(Of Segment)
                ' Skips comparing a triangle with itself.
                If Not Tris9.Equals(Pnts9) Then
                    Match9 = -1
                    Sgms8 = TriLst(Pnts9).Segments

                    For Each Seg9 In Sgms9
                        For Each Seg8 In Sgms8
                            If Seg9.CompareId(Seg8) <> 0 Then
                                Match9 = Pnts9
                                ' One matching segment is enough; both loops exit so the neighbor
                                ' is added once.
                                Exit For
                            End If
                        Next
                        If Match9 > -1 Then Exit For
                    Next

                    If Match9 > -1 Then Neighs.Add(Match9)

                End If
            Next
            ' Entry i of the result belongs to triangle i, even when that entry is empty.
            FindAllNeighbors.Add(Neighs)
        Next

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Determining Neighbors ... " & Now.Subtract(StrtTme).TotalSeconds.ToString("0.0000 Seconds"), True)
        SupGenSystem.DoEvents()

    End Function

    ''' <summary>
    ''' Applies the FindAllNeighbors test to the single triangle at PriInd and returns its neighbor
    ''' indices in ascending order; PriInd must be a valid index into TriLst.
    ''' </summary>
    Public Function FindNeighbors(TriLst As List(Of Triangle), PriInd As Int32) As List(Of Int32)

        Dim Sgms As List(Of Segment)
        Dim Match As Integer

        FindNeighbors = New List(Of Integer)
        Sgms = TriLst(PriInd).Segments

        For Pnts = 0 To TriLst.Count - 1
            Dim PSgms As List(Of Segment)
            If Not PriInd.Equals(Pnts) Then
                Match = -1
                PSgms = TriLst(Pnts).Segments

                For Each Seg9 In Sgms
                    For Each Seg8 In PSgms
                        If Seg9.CompareId(Seg8) <> 0 Then
                            Match = Pnts
                            Exit For
                        End If
                    Next
                    If Match > -1 Then Exit For
                Next

                If Match > -1 Then FindNeighbors.Add(Match)

            End If
        Next

    End Function

    ''' <summary>
    ''' Returns the index of the first triangle that encloses EncPnt, or -1 when none does or the
    ''' list is empty.
    ''' </summary>
    Public Function FindTriangleAt(TriLst As List(Of Triangle), EncPnt As Point3d) As Integer

        FindTriangleAt = -1

        For Tris = 0 To TriLst.Count - 1
            If TriLst(Tris).Encloses(EncPnt) Then
                FindTriangleAt = Tris
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Counts how many triangle segments fall under each key built from the normalized endpoints.
    ''' By default only keys counted once are returned, which are edges not shared with another
    ''' triangle; IncAll returns one segment per distinct key. Example: two triangles sharing one
    ''' side yield six segments and five keys, with the shared key counted twice. The default result
    ''' therefore has four edges, and IncAll gives five.
    ''' </summary>
    Public Function GetEdges(TriLst As List(Of Triangle), Optional IncAll As Boolean = False) As List(Of Segment)
        Dim Sgms As List(Of Segment)
        Dim VerSgmSig As String
        Dim Sig31 As Int32
        Dim Sig32 As KeyValuePair(Of String, Integer)
        Dim Sig33 As KeyValuePair(Of String, Integer)
        GetEdges = New List(Of Segment)
        Dim VerSgm As New Dictionary(Of String, Int32)
        Dim SingVerSgm As New Dictionary(Of String, Segment)

        For Each NewTri In TriLst
            Sgms = NewTri.Segments

            For Each NewSgm In Sgms
                NewSgm.Normalize()
                ' Z is left out of the key, and X and Y are rounded to two decimals, so endpoints
                ' that differ by less than the rounding step share a key.
                VerSgmSig = NewSgm.BegPnt.X.ToString("0.00") & "|" & NewSgm.BegPnt.Y.ToString("0.00") & "|" & NewSgm.EndPnt.X.ToString("0.00") & "|" & NewSgm.EndPnt.Y.ToString("0.00")
                If Not VerSgm.ContainsKey(VerSgmSig) Then
                    VerSgm.Add(VerSgmSig, 1)
                    ' The first segment seen for a key is the one returned.
                    SingVerSgm.Add(VerSgmSig, NewSgm)
                Else
                    Sig31 = VerSgm(VerSgmSig)
                    VerSgm(VerSgmSig) = Sig31 + 1
                End If
            Next
        Next

        If IncAll Then
            For Each Sig32 In VerSgm
                GetEdges.Add(SingVerSgm(Sig32.Key))
            Next
        Else
            For Each Sig33 In VerSgm
                If Sig33.Value = 1 Then
                    GetEdges.Add(SingVerSgm(Sig33.Key))
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Gathers per-triangle planar and surface areas, slopes and side lengths, plus the vertex list
    ''' after PurgeDups. It returns labelled values formatted as text, in a fixed insertion order,
    ''' for display. The two area lists serve as weights for the weighted slope averages. The
    ''' minimum and maximum slope points are the centroids of the triangles that hold those slopes.
    ''' </summary>
    Public Function Statistics(TriLst As List(Of Triangle)) As Dictionary(Of String, String)
        Dim Pnts As List(Of Point3d)
        Dim SlpLst As List(Of Double)
        Dim VltLst As List(Of Double)
        Dim ElvLst As List(Of Double)
        Dim AreLst As List(Of Double)
        Dim EdgLst As List(Of Double)
        Dim AreTot2 As Double
        Dim SrfTot3 As Double
        Dim AreCal2 As Double
        Dim AreCal3 As Double
        Dim Exts As Extents3d
        Dim SlpCal As Double
        Dim MinPt As Point3d
        Dim MinSlp As Double
        Dim MaxSlp As Double
        Dim MaxPt As Point3d

        AreLst = New List(Of Double)
        VltLst = New List(Of Double)
        EdgLst = New List(Of Double)
        SlpLst = New List(Of Double)
        Pnts = New List(Of Point3d)
        MinSlp = Double.MaxValue
        MinPt = New Point3d
        MaxSlp = Double.MinValue
        MaxPt = New Point3d

        For Each NewTri In TriLst
            Pnts.AddRange(NewTri.Points)
            AreCal2 = NewTri.Area2D
            AreCal3 = NewTri.Area3D
            AreTot2 += AreCal2
            AreLst.Add(AreCal2)
            SrfTot3 += AreCal3
            VltLst.Add(AreCal3)
            SlpCal = NewTri.Slope
            SlpLst.Add(SlpCal)
            EdgLst.Add(NewTri.SideAB)
            EdgLst.Add(NewTri.SideBC)
            EdgLst.Add(NewTri.SideCA)
            ' Strict comparisons keep the first triangle met with an extreme slope; with an empty
            ' list MinPt and MaxPt stay at the origin.
            If SlpCal < MinSlp Then
                MinSlp = SlpCal
                MinPt = NewTri.Centroid
            End If
            If SlpCal > MaxSlp Then
                MaxSlp = SlpCal
                MaxPt = NewTri.Centroid
            End If
        Next

        ' Each triangle added its own copy of shared vertices, so the point count, extents and
        ' elevation statistics are taken after purging.
        Pnts.PurgeDups(False)
        Exts = Pnts.Extents
        ElvLst = Pnts.Elevations

        ' Every label is distinct, as Dictionary.Add throws on a repeated key.
        Statistics = New Dictionary(Of String, String)

        Statistics.Add("Number of Points: ", Pnts.Count.ToString)
        Statistics.Add("Minimum X Coordinate:", Exts.MinPoint.X.ToString("F4"))
        Statistics.Add("Minimum Y Coordinate:", Exts.MinPoint.Y.ToString("F4"))
        Statistics.Add("Maximum X Coordinate:", Exts.MaxPoint.X.ToString("F4"))
        Statistics.Add("Maximum Y Coordinate:", Exts.MaxPoint.Y.ToString("F4"))
        Statistics.Add("Minimimum Elevation:", Exts.MinPoint.Z.ToString("F4"))
        Statistics.Add("Maximimum Elevation:", Exts.MaxPoint.Z.ToString("F4"))
        Statistics.Add("Average Elevation:", SupGenDouble.Average(ElvLst).ToString("F4"))
        Statistics.Add("Median Elevation:", SupGenDouble.Median(ElvLst).ToString("F4"))
        Statistics.Add("Number of Triangles: ", TriLst.Count.ToString)
        Statistics.Add("Surface (Slope) Area:", SrfTot3.ToString("F4"))
        Statistics.Add("Planar (Flat) Area:", AreTot2.ToString("F4"))
        Statistics.Add("Planar Area Minimum:", SupGenDouble.Minimum(AreLst).ToString("F4"))
        Statistics.Add("Planar Area Maximum:", SupGenDouble.Maximum(AreLst).ToString("F4"))
        Statistics.Add("Minimum Edge Length:", SupGenDouble.Minimum(EdgLst).ToString("F4"))
        Statistics.Add("Maximum Edge Length:", SupGenDouble.Maximum(EdgLst).ToString("F4"))
        Statistics.Add("Minimum Slope Value:", SupGenDouble.Minimum(SlpLst).ToString("F4"))
        Statistics.Add("Minimum Slope Point:", SupExtPoint3d.ToStringXYZ(MinPt, "F2"))
        Statistics.Add("Maximum Slope Value:", SupGenDouble.Maximum(SlpLst).ToString("F4"))
        Statistics.Add("Maximum Slope Point:", SupExtPoint3d.ToStringXYZ(MaxPt, "F2"))
        Statistics.Add("Simple Average Slope:", SupGenDouble.Average(SlpLst).ToString("F4"))
        Statistics.Add("Weighted Avg2D Slope:", SupGenDouble.Average(SlpLst, AreLst).ToString("F4"))
        Statistics.Add("Weighted Avg3D Slope:", SupGenDouble.Average(SlpLst, VltLst).ToString("F4"))
        Statistics.Add("Median Slope Value:", SupGenDouble.Median(SlpLst).ToString("F4"))

    End Function

    ''' <summary>
    ''' Grid bounds for one triangle used by ElevatePoints: rows and columns are cell counts from
    ''' the combined extents' minimum, already widened by one cell each way.
    ''' </summary>
    Public Structure TriIndex
        Public ActExt As Extents3d
        Public BotRow As Int32
        Public TopRow As Int32
        Public LftCol As Int32
        Public RgtCol As Int32
    End Structure

    ''' <summary>
    ''' Compares two surfaces triangle by triangle, pairing BasLst(i) with CmpLst(i); both lists
    ''' must follow the same order, and CmpLst needs at least as many entries as BasLst. A negative
    ''' Volume counts as cut, added as a positive amount, and a positive one counts as fill. With
    ''' IncAre, each base triangle's planar area also goes to cut, fill or unchanged, and both
    ''' surfaces' sloped areas are summed. Without IncAre only the two volumes are accumulated.
    ''' </summary>
    Public Function Volumes(BasLst As List(Of Triangle), CmpLst As List(Of Triangle), Optional IncAre As Boolean = True) As AppSupport.VolResults
        Dim Tris As Int32
        Dim NewVol As Double
        Dim NewVol2 As Double
        Dim Tris2 As Int32

        Volumes = New AppSupport.VolResults

        If IncAre Then
            For Tris = 0 To BasLst.Count - 1
                NewVol = BasLst(Tris).Volume(CmpLst(Tris))
                If NewVol = 0 Then
                    Volumes.NonAra += BasLst(Tris).Area2D
                ElseIf NewVol < 0 Then
                    Volumes.CutAra += BasLst(Tris).Area2D
                    Volumes.CutVol += Math.Abs(NewVol)
                ElseIf NewVol > 0 Then
                    Volumes.FilAra += BasLst(Tris).Area2D
                    Volumes.FilVol += NewVol
                End If
                Volumes.FltAra += BasLst(Tris).Area2D
                Volumes.PriAra += BasLst(Tris).Area3D
                Volumes.SecAra += CmpLst(Tris).Area3D
            Next
        Else
            For Tris2 = 0 To BasLst.Count - 1
                NewVol2 = BasLst(Tris2).Volume(CmpLst(Tris2))
                If NewVol2 < 0 Then
                    Volumes.CutVol += Math.Abs(NewVol2)
                ElseIf NewVol2 > 0 Then
                    Volumes.FilVol += Math.Abs(NewVol2)
                End If
            Next
        End If

        ' ValRes is set even when BasLst is empty and every total stays zero.
        Volumes.ValRes = True

    End Function

End Module
