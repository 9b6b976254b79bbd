' Works on lists of triangles: it assigns elevations to points from the surface, finds which
' triangles share segments, extracts distinct or boundary edges, summarizes surface measurements,
' and totals cut and fill between two triangle lists. ElevatePoints can first give each triangle a
' TriIndex, which is its bounding box plus a padded cell range on a 250 by 250 grid spread over
' the combined extents. The exact Encloses test then runs only for triangles whose cell range
' contains the point. The neighbor searches compare each triangle against every other, so their
' cost grows with the square of the list length. Volumes pairs the two lists by position, so the
' comparison list needs at least as many triangles as the base list.
Imports Teigha.Geometry
Imports Teigha.DatabaseServices

Public Module TriangleList
#Region "Structures"
   ''' <summary> 
   ''' Structure that stores the information about the triangle using the following 
   ''' information in order to speed the search throughout the triangles.
   ''' <para>ActExt  -  Extents of the triangle.</para> 
   ''' <para>BotRow  -  Bottom Row of the search matrix.</para> 
   ''' <para>TopRow  -  Top Row of the search matrix.</para> 
   ''' <para>LftCol  -  Least Column of the search matrix.</para> 
   ''' <para>RgtCol  -  Rightmost Column of the search matrix.</para> 
   ''' </summary>
   Public Structure TriIndex
      ''' <summary>
      ''' Bounding box of the triangle's three vertices; ElevatePoints derives the four grid bounds
      ''' below from it.
      ''' </summary>
      Dim ActExt As Extents3d
      ''' <summary>
      ''' The row and column bounds are padded by one cell on each side and used as exclusive
      ''' limits, so a point's cell must lie strictly between them.
      ''' </summary>
      Dim BotRow As Integer
      Dim TopRow As Integer
      Dim LftCol As Integer
      Dim RgtCol As Integer
   End Structure
#End Region
#Region "TriangleList - Triangle Manipulation Procedures"
   ''' <summary> 
   ''' Elevates a point list, -32767 indicates no elevation found.
   ''' </summary>
   ''' <param name="TriLst">         Triangle List to extract elevation from.</param>
   ''' <param name="PntLst">         Point List to elevate.</param>
   ''' <param name="UseInd">         If true the searching is sped up using a Indexing,
   ''' If false it searches all the triangles for the elevation.</param>
   Public Sub ElevatePoints(TriLst As List(Of Triangle), ByRef PntLst As List(Of Point3d), Optional UseInd As Boolean = True)
      ' Number of grid lines per axis; dividing the extents by Ind - 1 gives 250 cells, e.g. a
      ' width of 500 gives cells 2 units wide.
      Dim Ind As Integer = 251
      Dim i As Integer, j As Integer
      Dim ActRow As Integer, ActCol As Integer
      Dim Height As Double, Width As Double
      Dim Elev As Double
      If UseInd Then
         Dim CompExt As New Extents3d
         Dim IndLst As New List(Of TriIndex)
         For Each LoopTri In TriLst
            Dim WrkInd As New TriIndex
            WrkInd.ActExt = New Extents3d
            WrkInd.ActExt.AddPoint(LoopTri.PointA)
            WrkInd.ActExt.AddPoint(LoopTri.PointB)
            WrkInd.ActExt.AddPoint(LoopTri.PointC)
            ' The union of all triangle extents sets the origin and size of the search grid.
            CompExt.AddExtents(WrkInd.ActExt)
            IndLst.Add(WrkInd)
         Next LoopTri
         Height = CompExt.Height / (Ind - 1)
         Width = CompExt.Width / (Ind - 1)
         For i = 0 To IndLst.Count - 1
            Dim ActInd As TriIndex = IndLst.Item(i)
            ' Floor minus one and Ceiling plus one widen the range because the point's cell is
            ' found by rounding to the nearest cell, not by truncation. Example with origin 0 and
            ' Width 2: MinPoint.X 3 gives LftCol floor(1.5)-1 = 0, MaxPoint.X 7 gives RgtCol
            ' ceiling(3.5)+1 = 5, and a point at X 4 maps to column 2, which passes 0 < 2 < 5.
            ActInd.BotRow = CInt(Math.Floor((ActInd.ActExt.MinPoint.Y - CompExt.MinPoint.Y) / Height) - 1)
            ActInd.LftCol = CInt(Math.Floor((ActInd.ActExt.MinPoint.X - CompExt.MinPoint.X) / Width) - 1)
            ActInd.RgtCol = CInt(Math.Ceiling((ActInd.ActExt.MaxPoint.X - CompExt.MinPoint.X) / Width) + 1)
            ActInd.TopRow = CInt(Math.Ceiling((ActInd.ActExt.MaxPoint.Y - CompExt.MinPoint.Y) / Height) + 1)
            IndLst.Item(i) = ActInd
         Next i
         For i = 0 To PntLst.Count - 1
            ' Reset for each point, so a point outside every triangle gets the -32767 value
            ' instead of the previous point's elevation.
            Elev = -32767
            ' CInt rounds to the nearest integer, with banker's rounding at .5, which is why the
            ' triangle ranges carry padding.
            ActRow = CInt((PntLst.Item(i).Y - CompExt.MinPoint.Y) / Height)
            ActCol = CInt((PntLst.Item(i).X - CompExt.MinPoint.X) / Width)
            ' IndLst was built in TriLst order, so index j refers to the same triangle in both
            ' lists. AndAlso evaluates the costly Encloses only after the four cheap grid checks
            ' pass.
            For j = 0 To IndLst.Count - 1
               If (ActRow > IndLst.Item(j).BotRow AndAlso
                     ActRow < IndLst.Item(j).TopRow AndAlso
                     ActCol > IndLst.Item(j).LftCol AndAlso
                     ActCol < IndLst.Item(j).RgtCol AndAlso
                     TriLst.Item(j).Encloses(PntLst.Item(i))) Then
                  ' The first enclosing triangle wins, so a point on an edge shared by two
                  ' triangles takes the elevation from the lower index.
                  Elev = TriLst.Item(j).ElevationAt(PntLst.Item(i))
                  Exit For
               End If
            Next j
            ' Called for every point, including those that matched no triangle and still carry the
            ' sentinel.
            PntLst.Item(i).SetElevAbsolute(Elev)
         Next i
      Else
         ' Without the index, every triangle is tested for each point, and points enclosed by no
         ' triangle are skipped rather than given -32767.
         For i = 0 To PntLst.Count - 1
            For Each LoopTri In TriLst
               If LoopTri.Encloses(PntLst.Item(i)) Then
                  Elev = LoopTri.ElevationAt(PntLst.Item(i))
                  PntLst.Item(i).SetElevAbsolute(Elev)
                  Exit For
               End If
            Next LoopTri
         Next i
      End If
   End Sub
   ''' <summary> Creates a list containing all the neighbors of every triangle.  E.G., the first object 
   ''' list contains the indexes for the triangles that are adjacent to the first triangle of the list.</summary>
   Public Function FindAllNeighbors(TriLst As List(Of Triangle)) As List(Of List(Of Integer))
      Dim ActTim As Date = Now
      EchoString(ActEdt, "DS> Determining Neighbors ... ", False)
      DoEvents()
      Dim AdjLst As New List(Of List(Of Integer))
      ' Both orders of each pair are tested, so a shared segment is found once from each side.
      ' That costs n squared pair checks with up to nine segment comparisons each.
      For PrimeInd As Integer = 0 To TriLst.Count - 1
         Dim AdjBndLst As New List(Of Integer)
         Dim PriSegLst As List(Of Segment) = TriLst(PrimeInd).Segments
         Dim AdjTriInd As Integer
         For OtherInd As Integer = 0 To TriLst.Count - 1
            If Not PrimeInd.Equals(OtherInd) Then
               AdjTriInd = -1
               Dim OthSegLst As List(Of Segment) = TriLst(OtherInd).Segments
               For Each PriSeg As Segment In PriSegLst
                  For Each OthSeg As Segment In OthSegLst
                     ' Adjacency depends on CompareId matching segments, not on comparing
                     ' coordinates; one matching segment is enough.
                     If PriSeg.CompareId(OthSeg) Then
                        AdjTriInd = OtherInd
                        Exit For
                     End If
                  Next OthSeg
                  ' Leaves the outer segment loop too, so each neighbor index is added at most
                  ' once.
                  If AdjTriInd > -1 Then Exit For
               Next PriSeg
               If AdjTriInd > -1 Then
                  AdjBndLst.Add(AdjTriInd)
               End If
            End If
         Next OtherInd
         ' Entry k belongs to triangle k; a triangle with no neighbors still gets an empty list,
         ' keeping the indices aligned.
         AdjLst.Add(AdjBndLst)
      Next PrimeInd
      EchoString(ActEdt, "DS> Determining Neighbors ... " + Now.Subtract(ActTim).TotalSeconds.ToString("0.0000 Seconds"), True)
      DoEvents()
      Return AdjLst
   End Function
   ''' <summary> Returns a list integer of the triangles adjacent to the index triangle.</summary>
   ''' <param name="TriLst"> List of triangles.</param>
   ''' <param name="PriInd"> Index of the triangle to find the neighbors.</param>
   ''' <returns></returns>
   Public Function FindNeighbors(TriLst As List(Of Triangle), PriInd As Integer) As List(Of Integer)
      ' Same shared-segment test as FindAllNeighbors, but for one triangle, so it does a single
      ' pass over the list.
      Dim AdjBndLst As New List(Of Integer)
      Dim PriSegLst As List(Of Segment) = TriLst(PriInd).Segments
      Dim AdjTriInd As Integer
      For OtherInd As Integer = 0 To TriLst.Count - 1
         If Not PriInd.Equals(OtherInd) Then
            AdjTriInd = -1
            Dim OthSegLst As List(Of Segment) = TriLst(OtherInd).Segments
            For Each PriSeg As Segment In PriSegLst
               For Each OthSeg As Segment In OthSegLst
                  If PriSeg.CompareId(OthSeg) Then
                     AdjTriInd = OtherInd
                     Exit For
                  End If
               Next OthSeg
               If AdjTriInd > -1 Then Exit For
            Next PriSeg
            If AdjTriInd > -1 Then
               AdjBndLst.Add(AdjTriInd)
            End If
         End If
      Next OtherInd
      Return AdjBndLst
   End Function
   ''' <summary>
   ''' Returns the index of the first triangle that encloses the point, or -1 when none does or the
   ''' list is empty.
   ''' </summary>
   Public Function FindTriangleAt(TriLst As List(Of Triangle), ByVal EncPnt As Point3d) As Integer
      Dim ActTri As Integer = -1
      For i As Integer = 0 To TriLst.Count - 1
         If TriLst.Item(i).Encloses(EncPnt) Then
            ActTri = i
            Exit For
         End If
      Next i
      Return ActTri
   End Function
   ''' <summary>
   ''' Counts each edge by a coordinate key. With IncAll false, only edges found in exactly one
   ''' triangle are returned, because an edge shared by two triangles is counted twice. With IncAll
   ''' true, each distinct edge is returned once.
   ''' </summary>
   Public Function GetEdges(TriLst As List(Of Triangle), Optional IncAll As Boolean = False) As List(Of Segment)
      Dim SegLst As New List(Of Segment)
      Dim CntDct As New Dictionary(Of String, Integer)
      Dim SegDct As New Dictionary(Of String, Segment)
      Dim TriSegLst As List(Of Segment)
      Dim WorkSeg As Segment
      Dim IndStr As String, IndCnt As Integer
      For Each LoopTri In TriLst
         TriSegLst = LoopTri.Segments
         For Each LoopSeg In TriSegLst
            WorkSeg = LoopSeg
            WorkSeg.Normalize()
            ' The key uses only X and Y to two decimals, so Z is ignored and nearby endpoints
            ' merge: begin points at 1.004,2 and 1.001,2 both give 1.00|2.00.
            IndStr = WorkSeg.BegPnt.X.ToString("0.00") + "|" + WorkSeg.BegPnt.Y.ToString("0.00") + "|" + WorkSeg.EndPnt.X.ToString("0.00") + "|" + WorkSeg.EndPnt.Y.ToString("0.00")
            If Not (CntDct.ContainsKey(IndStr)) Then
               CntDct.Add(IndStr, 1)
               ' SegDct keeps the first segment seen for a key; later duplicates only raise the
               ' count.
               SegDct.Add(IndStr, WorkSeg)
            Else
               IndCnt = CntDct.Item(IndStr)
               CntDct.Item(IndStr) = IndCnt + 1
            End If
         Next LoopSeg
      Next LoopTri
      If IncAll Then
         For Each LoopDct In CntDct
            SegLst.Add(SegDct.Item(LoopDct.Key))
         Next LoopDct
      Else
         For Each LoopDct In CntDct
            ' A count of 1 means that only one triangle contributed this edge.
            If (LoopDct.Value.Equals(1)) Then
               SegLst.Add(SegDct.Item(LoopDct.Key))
            End If
         Next LoopDct
      End If
      Return SegLst
   End Function
   Public Function Statistics(TriLst As List(Of Triangle)) As Dictionary(Of String, String)
      Dim PntLst As New List(Of Point3d)
      Dim Area3DLst As New List(Of Double)
      Dim Area2DLst As New List(Of Double)
      Dim SidLst As New List(Of Double)
      Dim SlpLst As New List(Of Double)
      Dim Area2DTot As Double
      Dim Area3DTot As Double
      Dim CurWrk As Double
      Dim MinVal As Double = Double.MaxValue
      Dim MinPnt As New Point3d
      Dim MaxVal As Double = Double.MinValue
      Dim MaxPnt As New Point3d
      ' One pass collects vertices, planar and surface areas, slopes and all three side lengths of
      ' each triangle.
      For Each LoopTri In TriLst
         PntLst.AddRange(LoopTri.Points)
         CurWrk = LoopTri.Area2D
         Area2DTot += CurWrk
         Area2DLst.Add(CurWrk)
         CurWrk = LoopTri.Area3D
         Area3DTot += CurWrk
         Area3DLst.Add(CurWrk)
         ' From here CurWrk holds the slope, so the min and max checks below track slope and
         ' record the center of that triangle.
         CurWrk = LoopTri.Slope
         SlpLst.Add(CurWrk)
         SidLst.Add(LoopTri.SideAB)
         SidLst.Add(LoopTri.SideBC)
         SidLst.Add(LoopTri.SideCA)
         ' Strict comparisons keep the first triangle among equal slopes.
         If CurWrk < MinVal Then
            MinVal = CurWrk
            MinPnt = LoopTri.Center
         End If
         If CurWrk > MaxVal Then
            MaxVal = CurWrk
            MaxPnt = LoopTri.Center
         End If
      Next LoopTri
      ' Vertices shared by neighboring triangles were added once per triangle, so duplicates are
      ' purged before the point count and elevation figures are computed.
      PurgeDups(PntLst, False)
      Dim CompExt As Extents3d = Extents(PntLst)
      Dim ElvLst1 As List(Of Double) = Elevations(PntLst)
      ' The dictionary keys are the display labels, and values are preformatted strings in
      ' insertion order.
      Dim RetVal As New Dictionary(Of String, String)
      RetVal.Add("Number of Points: ", PntLst.Count.ToString)
      RetVal.Add("Minimum X Coordinate:", CompExt.MinPoint.X.ToString("F4"))
      RetVal.Add("Minimum Y Coordinate:", CompExt.MinPoint.Y.ToString("F4"))
      RetVal.Add("Maximum X Coordinate:", CompExt.MaxPoint.X.ToString("F4"))
      RetVal.Add("Maximum Y Coordinate:", CompExt.MaxPoint.Y.ToString("F4"))
      RetVal.Add("Minimimum Elevation:", CompExt.MinPoint.Z.ToString("F4"))
      RetVal.Add("Maximimum Elevation:", CompExt.MaxPoint.Z.ToString("F4"))
      RetVal.Add("Average Elevation:", Average(ElvLst1).ToString("F4"))
      RetVal.Add("Median Elevation:", Median(ElvLst1).ToString("F4"))
      RetVal.Add("Number of Triangles: ", TriLst.Count.ToString)
      RetVal.Add("Surface (Slope) Area:", Area3DTot.ToString("F4"))
      RetVal.Add("Planar (Flat) Area:", Area2DTot.ToString("F4"))
      RetVal.Add("Planar Area Minimum:", Minimum(Area2DLst).ToString("F4"))
      RetVal.Add("Planar Area Maximum:", Maximum(Area2DLst).ToString("F4"))
      RetVal.Add("Minimum Edge Length:", Minimum(SidLst).ToString("F4"))
      RetVal.Add("Maximum Edge Length:", Maximum(SidLst).ToString("F4"))
      RetVal.Add("Minimum Slope Value:", Minimum(SlpLst).ToString("F4"))
      RetVal.Add("Minimum Slope Point:", MinPnt.ToStringXYZ("F2"))
      RetVal.Add("Maximum Slope Value:", Maximum(SlpLst).ToString("F4"))
      RetVal.Add("Maximum Slope Point:", MaxPnt.ToStringXYZ("F2"))
      RetVal.Add("Simple Average Slope:", Average(SlpLst).ToString("F4"))
      RetVal.Add("Weighted Avg2D Slope:", Average(SlpLst, Area2DLst).ToString("F4"))
      RetVal.Add("Weighted Avg3D Slope:", Average(SlpLst, Area3DLst).ToString("F4"))
      RetVal.Add("Median Slope Value:", Median(SlpLst).ToString("F4"))
      Return RetVal
   End Function
   ''' <summary> Calculates the summation of the triangle differences.</summary>
   ''' <param name="BasLst"> Base triangle list.</param>
   ''' <param name="CmpLst"> Comparison triangle list.</param>
   ''' <param name="IncAre">   Indicates that the areas should be calculated </param>
   ''' <returns> Returns a structure containing the cut and fill volumes.</returns>
   Public Function Volumes(BasLst As List(Of Triangle), CmpLst As List(Of Triangle), Optional IncAre As Boolean = True) As VolResults
      ' Base and comparison triangles are paired by index; the sign of each pair's Volume decides
      ' whether it counts as cut, fill or unchanged.
      Dim RetVal As New VolResults
      Dim CurVol As Double
      If IncAre Then
         For i As Integer = 0 To BasLst.Count - 1
            ' Example: a Volume of -3.5 adds 3.5 to CutVol and the base triangle's planar area to
            ' CutAra.
            CurVol = BasLst.Item(i).Volume(CmpLst.Item(i))
            If CurVol = 0 Then
               RetVal.NonAra += BasLst.Item(i).Area2D
            ElseIf CurVol < 0 Then
               RetVal.CutAra += BasLst.Item(i).Area2D
               RetVal.CutVol += Math.Abs(CurVol)
            ElseIf CurVol > 0 Then
               RetVal.FilAra += BasLst.Item(i).Area2D
               RetVal.FilVol += CurVol
            End If
            ' The area totals are accumulated for every pair, whichever branch ran above.
            RetVal.FltAra += BasLst.Item(i).Area2D
            RetVal.PriAra += BasLst.Item(i).Area3D
            RetVal.SecAra += CmpLst.Item(i).Area3D
         Next i
      Else
         ' Only the cut and fill volumes are summed here; every area field keeps its default
         ' value.
         For i As Integer = 0 To BasLst.Count - 1
            CurVol = BasLst.Item(i).Volume(CmpLst.Item(i))
            If CurVol < 0 Then
               RetVal.CutVol += Math.Abs(CurVol)
            ElseIf CurVol > 0 Then
               RetVal.FilVol += Math.Abs(CurVol)
            End If
         Next i
      End If
      ' Set once both loops finish, whichever branch ran.
      RetVal.ValRes = True
      Return RetVal
   End Function
#End Region
End Module
