Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports System.Windows.Forms
Imports ToolPac

''' Polyline, surface/mesh, layout and layer-dialog commands, run behind the licence gate as AppCommands calls them.
Public Class PolySurfaceTests

    ''' <summary>
    ''' Looks an entity up by its session handle and casts it to T, outside any transaction.
    ''' </summary>
    Private Shared Function Ent(Of T As Entity)(s As HostSession, handle As Long) As T
        Return DirectCast(s.Database.GetObjectId(False, New Handle(handle), 0).GetObject(OpenMode.ForRead), T)
    End Function

    ''' <summary>
    ''' Vertices as "x,y" joined by spaces, e.g. "0,0 20,5".
    ''' </summary>
    Private Shared Function Pts(p As Polyline) As String
        Return String.Join(" ", Enumerable.Range(0, p.NumberOfVertices).Select(Function(i) p.GetPoint2dAt(i).X & "," & p.GetPoint2dAt(i).Y))
    End Function

    ''' <summary>
    ''' Reads each vertex in a transaction and skips erased ones, so vertices removed by a command
    ''' do not appear; the result looks like "0,0,0 10,0,5".
    ''' </summary>
    Private Shared Function Pts3(p As Polyline3d) As String
        Dim l As New List(Of String)
        Using tr = p.Database.TransactionManager.StartTransaction()
            For Each id As ObjectId In p
                If id.IsErased Then Continue For
                Dim v As PolylineVertex3d = tr.GetObject(id, OpenMode.ForRead)
                l.Add(v.Position.X & "," & v.Position.Y & "," & v.Position.Z)
            Next
        End Using
        Return String.Join(" ", l)
    End Function

    ''' The entities of model space of a given type, other than those of the given handles.
    Private Shared Function Made(Of T As Entity)(s As HostSession, ParamArray skip As Long()) As List(Of T)
        Dim l As New List(Of T)
        Using tr = s.Database.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), OpenMode.ForRead)
            For Each id As ObjectId In ms
                Dim e = TryCast(tr.GetObject(id, OpenMode.ForRead), T)
                ' Each test's entities are compared by handle value, so skip takes the same
                ' numbers as the session records.
                If e IsNot Nothing AndAlso Not e.IsErased AndAlso Not skip.Contains(e.Handle.Value) Then l.Add(e)
            Next
        End Using
        Return l
    End Function

    <Fact>
    Public Sub PlnClsChkClosesPolylinesEndingOnTheirStart()
        ' The last vertex, 0,0.001, is within the tolerance 0.01 of the start 0,0, so the polyline
        ' counts as ending on its start.
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;10,10;0,0.001|Bulges=0;0;0;0"}, "60", "0.01")
            PolyCmdUtils.FixClose()
            Assert.True(Ent(Of Polyline)(s, &H60).Closed)
            Assert.Contains("1 Polyline Closings Corrected.", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub PlnVtxDelDeletesThePickedVertex()
        ' The pick 10.2,0 is nearest to the vertex 10,0, which is removed.
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;20,5|Bulges=0;0;0"}, "60@10.2,0", "")
            PolyCmdUtils.VertexDelete()
            Assert.Equal("0,0 20,5", Pts(Ent(Of Polyline)(s, &H60)))
        End Using
    End Sub

    <Fact>
    Public Sub PlnVtxInsInsertsThePointAfterTheNearestVertex()
        ' The first answer is the new point, the pick 1,0 sits next to vertex 0,0, and *CANCEL*
        ' ends the loop; 5,2 goes in after vertex 0.
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;20,0|Bulges=0;0;0"}, "5,2", "60@1,0", "*CANCEL*")
            PolyCmdUtils.VertexInsert()
            Assert.Equal("0,0 5,2 10,0 20,0", Pts(Ent(Of Polyline)(s, &H60)))
        End Using
    End Sub

    <Fact>
    Public Sub PlnPrpSlaGradesA3dPolylineBetweenTwoElevations()
        ' The answers give 0 at the start and 10 at the end; the middle vertex, halfway along 20,
        ' gets 5.
        Using s As New HostSession({"Polyline3d|70||Positions=0,0,0;10,0,0;20,0,0"}, "70", "", "0", "", "10")
            PolyCmdUtils.Slant()
            Assert.Equal("0,0,0 10,0,5 20,0,10", Pts3(Made(Of Polyline3d)(s).Single()))
        End Using
    End Sub

    <Fact>
    Public Sub PlnDrwMidDrawsThePolylineHalfwayBetweenTwo()
        ' 61 runs the opposite way, from 10,10 to 0,10; matching by index would give 5,5 at both
        ' ends, so 0,5 first shows the ends are paired by position.
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0|Bulges=0;0", "Polyline|61||Points=10,10;0,10|Bulges=0;0"}, "60 61", "2")
            PolyCmdUtils.DrawMidway()
            Dim p = Made(Of Polyline)(s, &H60, &H61).Single()
            Assert.Equal("0,5 5,5 10,5", Pts(p))
        End Using
    End Sub

    <Fact>
    Public Sub PlnCnvNodTakesTheElevationsOfPointsOnTheVertices()
        ' Only the end vertex has a point on it, at z 7, so the start keeps z 0; the source 70 is
        ' erased and a new polyline holds the result.
        Using s As New HostSession({"Polyline3d|70||Positions=0,0,0;10,0,0", "DBPoint|80||Position=10,0,7"}, "70")
            PolyCmdUtils.ConvTo3dByNodes()
            Assert.True(s.Database.GetObjectId(False, New Handle(&H70), 0).IsErased)
            Assert.Equal("0,0,0 10,0,7", Pts3(Made(Of Polyline3d)(s).Single()))
        End Using
    End Sub

    <Fact>
    Public Sub PlnSplComReplacesA3dPolylineByItsPoints()
        ' The points are carried over unchanged, but into a new entity, since 70 is erased.
        Using s As New HostSession({"Polyline3d|70||Positions=0,0,1;10,0,2;10,10,3"}, "70")
            PolyCmdUtils.Commit()
            Assert.True(s.Database.GetObjectId(False, New Handle(&H70), 0).IsErased)
            Assert.Equal("0,0,1 10,0,2 10,10,3", Pts3(Made(Of Polyline3d)(s).Single()))
        End Using
    End Sub

    <Fact>
    Public Sub PlnOfs3dpOffsetsA3dPolylineSidewaysAndUp()
        ' Answers 2 and 1 give the sideways distance and the rise, the pick is on 70 and 5,5
        ' chooses the side: y +2 and z +1 on each vertex.
        Using s As New HostSession({"Polyline3d|70||Positions=0,0,1;10,0,2"}, "2", "1", "70@5,0", "5,5")
            PolyCmdUtils.Offset3d()
            Assert.Equal("0,2,2 10,2,3", Pts3(Made(Of Polyline3d)(s, &H70).Single()))
        End Using
    End Sub

    <Fact>
    Public Sub PlnProWidWidensSegmentsFromTheBeginWidthUpwards()
        ' Widths grow from 2 to 9 over the length of 20, so at 10 along, the shared vertex, the
        ' width is 2 + 7 × 10/20 = 5.5.
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;20,0|Bulges=0;0;0"}, "60", "Widen", "2", "9")
            PolyCmdUtils.Proportional()
            Dim p = Ent(Of Polyline)(s, &H60)
            Assert.Equal(2.0, p.GetStartWidthAt(0), 9)
            Assert.Equal(5.5, p.GetEndWidthAt(0), 9)
            Assert.Equal(5.5, p.GetStartWidthAt(1), 9)
            Assert.Equal(9.0, p.GetEndWidthAt(1), 9)
        End Using
    End Sub

    <Fact>
    Public Sub PlnCnvIntDrawsAPolylineThroughTheIntersections()
        ' 60 runs along y 0, and 71 and 70 cross it at x 5 (z 3) and x 15 (z 7); the answer Yes
        ' lets 60 be erased.
        Using s As New HostSession({"Polyline|60||Points=0,0;20,0|Bulges=0;0", "Polyline3d|70||Positions=15,-5,7;15,5,7",
                                    "Polyline3d|71||Positions=5,-5,3;5,5,3"}, "60", "70 71", "Yes")
            PolyCmdUtils.ConvTo3dByIsect()
            Assert.True(s.Database.GetObjectId(False, New Handle(&H60), 0).IsErased)
            Dim p3 = Made(Of Entity)(s, &H70, &H71).Single()
            ' The vertices follow the crossings in order along 60: x 5 first, then x 15.
            Assert.Equal("5,0,3 15,0,7", Pts3(p3))
        End Using
    End Sub

    <Fact>
    Public Sub PlnPrjVtxMovesTheVerticesOntoTheTargetPolyline()
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;20,0|Bulges=0;0;0", "Polyline|61||Points=-50,-5;50,-5|Bulges=0;0"}, "60", "61")
            PolyCmdUtils.Project()
            ' Skipping 61 leaves 60 itself, whose vertices now sit on 61's line at y -5.
            Assert.Equal("0,-5 10,-5 20,-5", Pts(Made(Of Polyline)(s, &H61).Single()))
        End Using
    End Sub

    ' two triangles over the square 0..10, rising from z=0 at x=0 to z=10 at x=10
    Private Shared ReadOnly Mesh As String = "SubDMesh|90||Vertices=0,0,0;10,0,10;10,10,10;0,10,0|FaceArray=3;0;1;2;3;0;2;3"

    <Fact>
    Public Sub SurMesFrgExplodesAMeshIntoClosedTriangles()
        Using s As New HostSession({Mesh}, "90")
            Run("MesCmdUtils", "ExplodeMesh")
            Assert.True(s.Database.GetObjectId(False, New Handle(&H90), 0).IsErased)
            Dim tri = Made(Of Polyline)(s)
            Assert.Equal(2, tri.Count)
            ' Each closed triangle's flat area is half of 100.
            Assert.All(tri, Sub(p) Assert.Equal(50.0, p.Area, 9))
        End Using
    End Sub

    <Fact>
    Public Sub SurMesFrgLeavesAPlain3dPolylineInPlace()
        Using s As New HostSession({Mesh, "Polyline3d|70||Positions=0,0,1;10,0,2;10,10,3"}, "90 70")
            Run("MesCmdUtils", "ExplodeMesh")
            Assert.True(s.Database.GetObjectId(False, New Handle(&H90), 0).IsErased)
            ' A 3d polyline picked together with the mesh is left as it is.
            Assert.False(s.Database.GetObjectId(False, New Handle(&H70), 0).IsErased)
        End Using
    End Sub

    <Fact>
    Public Sub SurDrwConDrawsContourLinesAtTheInterval()
        Using s As New HostSession({Mesh}, "90", "5")
            Run("MesCmdUtils", "Contour")
            Dim lines = Made(Of Line)(s)
            Assert.NotEmpty(lines)
            Assert.Contains(lines, Function(l) l.StartPoint.Z = 5.0)
            Assert.All(lines, Sub(l)
                                  ' On the plane z = x, every contour at height z runs at x = z
                                  ' from end to end, and each height is a multiple of the interval
                                  ' 5.
                                  Assert.Equal(0.0, l.StartPoint.Z Mod 5.0, 6)
                                  Assert.Equal(l.StartPoint.Z, l.StartPoint.X, 6)
                                  Assert.Equal(l.StartPoint.Z, l.EndPoint.Z, 6)
                                  Assert.Equal(l.StartPoint.Z, l.EndPoint.X, 6)
                              End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub SurDrwEdgDrawsTheOuterEdgeOrEveryEdge()
        Using s As New HostSession({Mesh}, "90", "Outer")
            Run("MesCmdUtils", "Edges")
            Dim p = Made(Of Polyline3d)(s).Single()
            ' The outer edge passes the 4 corners; a closed list of points can repeat the start,
            ' so only distinct points are counted.
            Assert.Equal(4, Pts3(p).Split(" "c).Distinct().Count())
        End Using
        Using s As New HostSession({Mesh}, "90", "All")
            Run("MesCmdUtils", "Edges")
            ' All edges are the 4 sides plus the diagonal 0-2 that the two triangles share, and
            ' the shared edge is drawn once.
            Assert.Equal(5, Made(Of Line)(s).Count)
        End Using
    End Sub

    <Fact>
    Public Sub SurMesStaReportsTheTrianglesOfAPolyfaceMesh()
        ' The face indexes 1;2;3 point to the three vertex records in order; the trailing 0 leaves
        ' no fourth vertex, so the face is one triangle.
        Using s As New HostSession({"PolyFaceMesh|90||", "PolyFaceMeshVertex|91|90|Position=0,0,0", "PolyFaceMeshVertex|92|90|Position=10,0,10",
                                    "PolyFaceMeshVertex|93|90|Position=10,10,10", "FaceRecord|94|90|Indexes=1;2;3;0"}, "90", "List")
            Run("MesCmdUtils", "Statistics")
            Assert.Matches("Number of Triangles: +1 ", s.Output)
            ' Projected on the plan, the triangle covers half of 10 × 10, which is 50.
            Assert.Matches("Planar \(Flat\) Area: +50.0000", s.Output)
            ' The face rises 10 over 10, so its true area is 50 × √2 ≈ 70.7107.
            Assert.Matches("Surface \(Slope\) Area: +70.7107", s.Output)
        End Using
    End Sub

    ''' <summary>
    ''' The corners of the same tilted square that Mesh uses, given as points.
    ''' </summary>
    Private Shared ReadOnly Points As String() = {"DBPoint|80||Position=0,0,0", "DBPoint|81||Position=10,0,10",
                                                  "DBPoint|82||Position=10,10,10", "DBPoint|83||Position=0,10,0"}

    <Fact>
    Public Sub SurMakNewTriangulatesPointsIntoASurfaceThatSurInqRepReports()
        Using s As New HostSession(Points, "80 81 82 83", "")
            Run("SurCmdUtils", "Create")
            ' Create yields a Surface and no SubDMesh.
            Assert.Empty(Made(Of SubDMesh)(s))
            Dim sf = Made(Of Surface)(s).Single()
            ' Report reads the surface handle and the List option from the console, so they are
            ' fed in after the surface's handle is known.
            Console.SetIn(New StringReader(sf.Handle.ToString() & vbLf & "List" & vbLf))
            Run("SurCmdUtils", "Report")
            Assert.Matches("Number of Triangles: +2 ", s.Output)
            Assert.Matches("Planar \(Flat\) Area: +100.0000", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub SurBrkObjBreaksAFigureWhereItPiercesTheSurface()
        ' The vertical line at 5,5 runs from z -10 to 20 through the surface z = x.
        Using s As New HostSession(Points.Concat({"Line|50||StartPoint=5,5,-10|EndPoint=5,5,20"}).ToArray(), "80 81 82 83")
            Run("SurCmdUtils", "Create")
            Dim sf = Made(Of Surface)(s).Single()
            Console.SetIn(New StringReader(sf.Handle.ToString() & vbLf & "50" & vbLf))
            Run("SurCmdUtils", "Break")
            ' It is split at 5,5,5, where z equals x, into a lower and an upper line.
            Assert.Equal("(5,5,-10)(5,5,5) (5,5,5)(5,5,20)", String.Join(" ", Made(Of Line)(s).Select(Function(l) l.StartPoint.ToString() & l.EndPoint.ToString()).OrderBy(Function(t) t)))
        End Using
    End Sub

    <Fact>
    Public Sub LyoDelAllDeletesEveryLayoutButTheCurrent()
        Using s As New HostSession({"Variables|0|0|TILEMODE=0"})
            Dim lm = LayoutManager.Current
            lm.CreateLayout("Extra")
            Dim current = lm.CurrentLayout
            ' Every 300 ms, closes every open form, so any dialog DeleteAll opens is answered and
            ' the command can finish.
            Using t As New Timer() With {.Interval = 300}
                AddHandler t.Tick, Sub()
                                       For Each f In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
                                           f.Close()
                                       Next
                                   End Sub
                t.Start()
                Run("LyoCmdUtils", "DeleteAll")
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim d As DBDictionary = tr.GetObject(s.Database.LayoutDictionaryId, OpenMode.ForRead)
                Assert.NotEqual("Extra", current)
                Assert.False(d.Contains("Extra"))
                Assert.True(d.Contains(current))
                ' Two entries are left: Model and the current layout.
                Assert.Equal(2, d.Count)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LyoVueCnvSaysSoWhenTheDrawingHasNoViews()
        Using s As New HostSession({})
            Run("LyoCmdUtils", "ViewConvert")
            Assert.Contains("DS> No Views Defined !!!", s.Output)
        End Using
    End Sub

    ''' A dialog's Friend control.

    <Fact>
    Public Sub PlnSetDirTurnsOpenPolylinesUphill()
        ' 70 falls from z 5 to 0 and 71 rises from 1 to 2.
        Using s As New HostSession({"Polyline3d|70||Positions=0,0,5;10,0,0", "Polyline3d|71||Positions=0,0,1;10,0,2"}, "70 71")
            Using f As New PolyDirection()
                f.Show()
                Ctl(Of RadioButton)(f, "OpnUph").Checked = True
                f.ObjSel.PerformClick()
                f.Accept.PerformClick()
            End Using
            Dim dirs = Made(Of Polyline3d)(s).Select(Function(p) Pts3(p)).OrderBy(Function(t) t).ToList()
            ' Only 70 is reversed, which makes it run uphill; 71 already rises and keeps its
            ' order.
            Assert.Equal({"0,0,1 10,0,2", "10,0,0 0,0,5"}, dirs)
        End Using
    End Sub

    <Fact>
    Public Sub PlnVtxEdtMovesTheNearestVertexToTheTypedCoordinates()
        Using s As New HostSession({"Polyline3d|70||Positions=0,0,0;10,0,0;20,0,0"}, "70@9,1", "*CANCEL*")
            ' The timer fills in the edit dialog when it appears: y 3 and elevation 4 for the
            ' vertex nearest to the pick 9,1, which is 10,0,0.
            Using t As New Timer() With {.Interval = 300}
                AddHandler t.Tick, Sub()
                                       For Each d In System.Windows.Forms.Application.OpenForms.OfType(Of PolyVtxEditDia)().ToList()
                                           d.VtxNor.Text = "3"
                                           d.VtxElv.Text = "4"
                                           d.Accept.PerformClick()
                                       Next
                                   End Sub
                t.Start()
                PolyCmdUtils.VertexEdit()
            End Using
            Assert.Equal("0,0,0 10,3,4 20,0,0", Pts3(Made(Of Polyline3d)(s).Single()))
        End Using
    End Sub

    ''' <summary>
    ''' The third and fourth vertices are the same, so the face is a triangle.
    ''' </summary>
    Private Shared ReadOnly Face3d As String = "Face|A0||Vertices=0,0,0;10,0,0;10,10,5;10,10,5"

    <Fact>
    Public Sub SurFacConRaisesAndExplodesFaces()
        Using s As New HostSession({Face3d}, "Elevation", "A0", "Elevate", "2")
            Run("FacCmdUtils", "FaceCmds")
            ' Elevate 2 raises vertex 2 from z 5 to 7.
            Assert.Equal(New Point3d(10, 10, 7), Ent(Of Face)(s, &HA0).GetVertexAt(2))
        End Using
        Using s As New HostSession({Face3d}, "eXplode", "A0")
            Run("FacCmdUtils", "FaceCmds")
            Assert.True(s.Database.GetObjectId(False, New Handle(&HA0), 0).IsErased)
            ' The repeated vertex leaves three distinct edges, so the face explodes into 3 lines.
            Assert.Equal(3, Made(Of Line)(s).Count)
        End Using
    End Sub

    <Fact>
    Public Sub SurFacConBoundariesOfUprightFacesFormNoPolyline()
        ' The face stands upright in the plane y = 0, so it has no flat outline to draw.
        Using s As New HostSession({"Face|A1||Vertices=0,0,0;10,0,0;10,0,5;0,0,5"}, "Boundaries", "A1")
            Run("FacCmdUtils", "FaceCmds")
            Assert.Empty(Made(Of Polyline)(s))
        End Using
    End Sub

    <Fact>
    Public Sub PlnEdtElvListsPolylinesAndSavesTheEditedElevation()
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;10,10;0,10|Bulges=0;0;0;0|Closed=True|Elevation=1"}, "60")
            Using f As New PolyEditElev()
                f.Show()
                Ctl(Of ToolStripButton)(f, "TbrSel").PerformClick()
                Dim grd = Ctl(Of DataGridView)(f, "PrcGrd")
                ' The closed 10 × 10 square shows area 100 and perimeter 40.
                Assert.Equal(100.0, CDbl(grd.Item(1, 0).Value), 9)
                Assert.Equal(40.0, CDbl(grd.Item(2, 0).Value), 9)
                grd.ClearSelection()
                ' Column 3 holds the elevation; Add 2.5 to 1 gives 3.5.
                grd.Item(3, 0).Selected = True
                Ctl(Of ToolStripComboBox)(f, "TbrCmd").Text = "Add"
                Ctl(Of ToolStripTextBox)(f, "TbrVal").Text = "2.5"
                Ctl(Of ToolStripButton)(f, "TbrPrc").PerformClick()
                Ctl(Of ToolStripButton)(f, "TbrSav").PerformClick()
            End Using
            Assert.Equal(3.5, Ent(Of Polyline)(s, &H60).Elevation, 9)
        End Using
    End Sub

    <Fact>
    Public Sub PlnEdtElvChangesOnlyTheElevationOfTheSelectedRow()
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;10,10|Bulges=0;0;0|Elevation=1"}, "60")
            Using f As New PolyEditElev()
                f.Show()
                Ctl(Of ToolStripButton)(f, "TbrSel").PerformClick()
                Dim grd = Ctl(Of DataGridView)(f, "PrcGrd")
                grd.ClearSelection()
                ' Column 0 is selected along with the elevation; Set must change only the
                ' elevation, to 7.
                grd.Item(0, 0).Selected = True
                grd.Item(3, 0).Selected = True
                Ctl(Of ToolStripComboBox)(f, "TbrCmd").Text = "Set"
                Ctl(Of ToolStripTextBox)(f, "TbrVal").Text = "7"
                Ctl(Of ToolStripButton)(f, "TbrPrc").PerformClick()
                Ctl(Of ToolStripButton)(f, "TbrSav").PerformClick()
            End Using
            Assert.Equal(7.0, Ent(Of Polyline)(s, &H60).Elevation, 9)
        End Using
    End Sub

    <Fact>
    Public Sub PlnGrdRepListsTheGradeOfEachSegment()
        Using s As New HostSession({"Polyline3d|70||Positions=0,0,0;50,0,2"}, "70")
            Using f As New PolyGradeRep()
                f.Show()
                Ctl(Of ToolStripButton)(f, "SelPol").PerformClick()
                Dim grd = Ctl(Of DataGridView)(f, "ResGrd")
                ' Three rows: a start row, the one segment, and a total.
                Assert.Equal(3, grd.Rows.Count)
                ' Over 50 with a rise of 2: grade 4.0 %, angle atan(0.04) ≈ 2.3°, ratio 25:1 and
                ' slope length √2504 ≈ 50.040.
                Assert.Equal({"", "", "4.0%", "2.3°", "25:1", "50.00", "2.00", "50.040", ""},
                             Enumerable.Range(0, 9).Select(Function(c) CStr(grd.Item(c, 1).Value)))
                Assert.Equal("50.00", CStr(grd.Item(0, 2).Value))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub PlnMetBndListsTheBearingAndLengthOfEachSide()
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;10,10|Bulges=0;0;0"}, "60")
            Using f As New PolyMetsBnds()
                f.Show()
                f.SelPol.PerformClick()
                Dim grd = Ctl(Of DataGridView)(f, "ResGrd")
                ' The sides are 10, 10 and the closing side √200 ≈ 14.14, listed although the
                ' polyline is open.
                Assert.Equal({"10.00", "10.00", "14.14"}, Enumerable.Range(0, 3).Select(Function(r) CStr(grd.Item(1, r).Value)))
                ' The first two sides run east and then north, so their bearings differ.
                Assert.NotEqual(CStr(grd.Item(0, 0).Value), CStr(grd.Item(0, 1).Value))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LyoQuiSelShowsEveryLayoutAndSwitchesToTheClickedOne()
        Using s As New HostSession({})
            LayoutManager.Current.CreateLayout("Extra")
            Using f As New LyoSelect()
                f.Show()
                Dim grd = Ctl(Of DataGridView)(f, "PrcGrd")
                Dim cells = grd.Rows.Cast(Of DataGridViewRow)().SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)()).ToList()
                ' Each cell's Tag holds its layout name, and Model comes first.
                Assert.Equal("Model", CStr(cells(0).Tag))
                Dim extra = cells.Single(Function(c) CStr(c.Tag) = "Extra")
                ' Calls the private click handler by reflection with the cell's column and row, in
                ' the way the grid would raise it.
                f.GetType().GetMethod("PrcGrd_CellClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, {grd, New DataGridViewCellEventArgs(extra.ColumnIndex, extra.RowIndex)})
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            Assert.Equal("Extra", LayoutManager.Current.CurrentLayout)
        End Using
    End Sub

    <Fact>
    Public Sub LyoQuiSelIgnoresAHeaderClickAndAnAcceptWithNoLayoutPicked()
        Using s As New HostSession({})
            LayoutManager.Current.CreateLayout("Extra")
            Dim before = LayoutManager.Current.CurrentLayout
            Using f As New LyoSelect()
                f.Show()
                Dim grd = Ctl(Of DataGridView)(f, "PrcGrd")
                ' Row index -1 stands for a header click, which must pick no layout, so Accept
                ' leaves the current layout.
                f.GetType().GetMethod("PrcGrd_CellClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, {grd, New DataGridViewCellEventArgs(0, -1)})
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            Assert.Equal(before, LayoutManager.Current.CurrentLayout)
        End Using
    End Sub

    <Fact>
    Public Sub LyoVptVisFreezesThenThawsTheChosenLayersInTheLayoutsViewports()
        Using s As New HostSession({"Variables|0|0|TILEMODE=0", "LayerTableRecord|40|2|Name=Walls", "LayerTableRecord|41|2|Name=Doors",
                                    "Viewport|80|C|CenterPoint=5,5,0|Width=4|Height=3"})
            Dim walls As ObjectId
            Using tr = s.Database.TransactionManager.StartTransaction()
                walls = DirectCast(tr.GetObject(s.Database.LayerTableId, OpenMode.ForRead), LayerTable)("Walls")
            End Using
            Using f As New LyoViewPortLayVis()
                f.Show()
                ' Only paper-space layouts are offered.
                Assert.DoesNotContain("Model", f.LyoLst.Items.Cast(Of String)())
                f.LyoLst.SelectedIndex = 0
                f.LayLst.SelectedItem = "Walls"
                f.LayFrz.PerformClick()
                Assert.True(Ent(Of Viewport)(s, &H80).IsLayerFrozenInViewport(walls))
                f.LayThw.PerformClick()
                Assert.False(Ent(Of Viewport)(s, &H80).IsLayerFrozenInViewport(walls))
            End Using
            ' The freeze and the thaw report one layer changed in one layout.
            Assert.Contains("DS> Total of (1) Layers changed in (1) Layouts.", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub LayTblPrpEditsTheLayerOfThePickedObject()
        Using s As New HostSession({"LayerTableRecord|40|2|Name=Walls", "Line|50||Layer=Walls|StartPoint=0,0,0|EndPoint=10,0,0"}, "50")
            Using f As New LayProperties()
                f.Show()
                Assert.Equal("Walls", Ctl(Of TextBox)(f, "LayNam").Text)
                Ctl(Of TextBox)(f, "LayNam").Text = "Partitions"
                Ctl(Of TextBox)(f, "LayCol").Text = "3"
                Ctl(Of CheckBox)(f, "LayLok").Checked = True
                f.Accept.PerformClick()
            End Using
            Dim lay = DirectCast(s.Database.GetObjectId(False, New Handle(&H40), 0).GetObject(OpenMode.ForRead), LayerTableRecord)
            Assert.Equal("Partitions", lay.Name)
            Assert.Equal(3, lay.Color.ColorIndex)
            Assert.True(lay.IsLocked)
            ' The line refers to the layer record, so the rename shows in its Layer name.
            Assert.Equal("Partitions", Ent(Of Line)(s, &H50).Layer)
        End Using
    End Sub
End Class
