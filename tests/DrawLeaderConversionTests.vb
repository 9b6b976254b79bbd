Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Drawing, leader and conversion commands (Drw*, Cnv*, Obj*), called behind the licence gate as
''' AppCommands calls them, against stand-in drawings written here.
Public Class DrawLeaderConversionTests
    ''' <summary>
    ''' Opens an object by its hex handle in a read transaction, passing openErased True so that
    ''' erased objects still open and tests can check IsErased. The Using block disposes the
    ''' transaction before the caller reads the returned object.
    ''' </summary>
    Private Shared Function Obj(s As HostSession, handle As Long) As DBObject
        Using tr = s.Database.TransactionManager.StartTransaction()
            Return tr.GetObject(s.Database.GetObjectId(False, New Handle(handle), 0), OpenMode.ForRead, True)
        End Using
    End Function

    ''' <summary>
    ''' Collects the model-space entities whose handle is at least first, which are the ones a
    ''' command added after the drawing was set up. For example, Shapes uses handles &amp;H20 to
    ''' &amp;H25, so anything a command adds starts at &amp;H26.
    ''' </summary>
    Private Shared Function Added(s As HostSession, first As Long) As List(Of Entity)
        Dim res As New List(Of Entity)
        Using tr = s.Database.TransactionManager.StartTransaction()
            Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), OpenMode.ForRead), BlockTableRecord)
            For Each id As ObjectId In ms
                If id.Handle.Value >= first Then res.Add(DirectCast(tr.GetObject(id, OpenMode.ForRead), Entity))
            Next
        End Using
        Return res
    End Function

    Private Shared ReadOnly Shapes As String() = {
        "Line|20||Layer=0|StartPoint=0,0,0|EndPoint=6,8,0",
        "Line|21||Layer=0|StartPoint=0,5,5|EndPoint=10,5,5",
        "DBPoint|22||Layer=0|Position=4,3,0",
        "DBText|23||Layer=0|TextString=NOTE|Position=20,20,0|Height=2.5",
        "Solid|24||Layer=0|Points=0,0,0;4,0,0;0,2,0;4,2,0",
        "Circle|25||Layer=0|Center=30,0,0|Radius=2|Normal=0,0,-1"}

    ''' <summary>
    ''' Picks the one multileader among the added entities. Single throws if the command made none,
    ''' or made more than one.
    ''' </summary>
    Private Shared Function Leader(s As HostSession) As MLeader
        Return Added(s, &H26).OfType(Of MLeader)().Single()
    End Function

    <Fact>
    Public Sub DrwLeaBasDrawsAMultileaderBetweenThePickedPoints()
        ' The strings after the shapes answer the command's prompts in turn; here they are the two
        ' leader points.
        Using s As New HostSession(Shapes, "0,0", "-10,0")
            DrawCmdUtils.LeaderBasic()
            Dim ml = Leader(s)
            Assert.Equal(New Point3d(-10, 0, 0), ml.GetLastVertex(0))
            ' The leader runs from (0,0) to (-10,0), that is, leftwards, so the dogleg direction's
            ' X is -1, compared to 9 decimals.
            Assert.Equal(-1.0, ml.GetDogleg(0).X, 9)
        End Using
    End Sub

    <Fact>
    Public Sub DrwLeaCrdLabelsThePointWithNorthingAndEasting()
        Using s As New HostSession(Shapes, "3,4", "10,10")
            DrawCmdUtils.LeaderCoordAdd()
            Dim ml = Leader(s)
            Assert.Equal(New Point3d(3, 4, 0), ml.GetFirstVertex(0))
            ' Northing is the Y of (3,4) and easting is its X, each with four decimals; \P is the
            ' MText paragraph break between them.
            Assert.Equal("N:4.0000\PE:3.0000", ml.MText.Contents)
        End Using
    End Sub

    <Fact>
    Public Sub DrwLeaCruRewritesTheLabelFromTheLeaderStart()
        ' An existing multileader from (7,2) to (10,10) carries the stale text "old"; the answer
        ' "30" picks it by handle.
        Using s As New HostSession({"MLeader|30||Layer=0|LineLeader=0|LineCounts=2|LineVertices=7,2,0;10,10,0|LeaderDoglegs=1,0,0|TextContents=old"}, "30")
            DrawCmdUtils.LeaderCoordUpd()
            ' The label is rebuilt from the leader's first vertex (7,2), so N is 2 and E is 7, and
            ' the old text is replaced.
            Assert.Equal("N:2.0000\PE:7.0000", DirectCast(Obj(s, &H30), MLeader).MText.Contents)
        End Using
    End Sub

    <Fact>
    Public Sub DrwLeaCruLeavesALinearDimensionsTextAlone()
        ' A rotated dimension picked by the same command must keep its override text "12"
        ' unchanged.
        Using s As New HostSession({"RotatedDimension|40||Layer=0|XLine1Point=0,0,0|XLine2Point=10,0,0|DimLinePoint=0,5,0|DimensionText=12"}, "40")
            DrawCmdUtils.LeaderCoordUpd()
            Assert.Equal("12", DirectCast(Obj(s, &H40), RotatedDimension).DimensionText)
        End Using
    End Sub

    <Fact>
    Public Sub DrwLeaDisLabelsTheLengthOfThePickedSegment()
        Using s As New HostSession(Shapes, "20@3,4", "10,10")
            DrawCmdUtils.LeaderDist()
            Dim ml = Leader(s)
            Assert.Equal(New Point3d(3, 4, 0), ml.GetFirstVertex(0))
            Assert.Equal("10.0000", ml.MText.Contents)
        End Using
    End Sub

    <Fact>
    Public Sub DrwLeaSplDrawsASplinedMultileaderWithTheText()
        ' The points are answered first, then the label text.
        Using s As New HostSession(Shapes, "0,0", "10,0", "hello")
            DrawCmdUtils.LeaderSplined()
            Dim ml = Leader(s)
            Assert.Equal(LeaderType.SplineLeader, ml.LeaderLineType)
            Assert.Equal("hello", ml.MText.Contents)
        End Using
    End Sub

    <Fact>
    Public Sub DrwLeaTxtDrawsAStraightMultileaderWithTheText()
        Using s As New HostSession(Shapes, "0,0", "10,5", "hi")
            DrawCmdUtils.LeaderText()
            Dim ml = Leader(s)
            ' The text variant draws straight segments, unlike the splined command above, and ends
            ' at the second point (10,5).
            Assert.Equal(LeaderType.StraightLeader, ml.LeaderLineType)
            Assert.Equal(New Point3d(10, 5, 0), ml.GetLastVertex(0))
            Assert.Equal("hi", ml.MText.Contents)
        End Using
    End Sub

    <Fact>
    Public Sub DrwLabBdsLabelsBearingAndLengthOnEitherSide()
        Using s As New HostSession(Shapes, "20@3,4")
            DrawCmdUtils.LabelDirDis("B")
            Dim texts = Added(s, &H26).Cast(Of MText)().Select(Function(t) t.Contents).ToList()
            Assert.Equal(2, texts.Count)
            ' Going from (6,8) to (0,0), the line heads south-west. atan(6/8) = 36.8699°, which is
            ' 36°52'11.6", shown rounded to whole seconds.
            Assert.Contains("S 36°52'12"" W", texts)
            Assert.Contains("10.0000", texts)
        End Using
    End Sub

    <Fact>
    Public Sub DrwLabDsoDimensionsEachNodeToTheLine()
        Using s As New HostSession(Shapes, "20@3,4", "22")
            DrawCmdUtils.LabelDisOff()
            Dim dm = DirectCast(Added(s, &H26).Single(), AlignedDimension)
            Assert.Equal(New Point3d(4, 3, 0), dm.XLine1Point)
            Assert.Equal("D:4.800\PO:<>", dm.DimensionText)
        End Using
    End Sub

    <Fact>
    Public Sub DrwLabDspDimensionsLinearObjectsAndReportsTheOthers()
        Using s As New HostSession(Shapes, "4,3", "20 22")
            DrawCmdUtils.LabelDisObj()
            Dim dm = DirectCast(Added(s, &H26).Single(), AlignedDimension)
            ' The foot is 4.8 * (0.6,0.8) = (2.88,3.84).
            Assert.Equal(New Point3d(2.88, 3.84, 0), dm.XLine2Point)
            Assert.Equal("D:4.800\PO:<>", dm.DimensionText)
            Assert.Contains("Not Linear !!!", s.Output)
        End Using
    End Sub

    ' DrwLabDsp: the picked point lies beyond the end of the line
    <Fact>
    Public Sub DrwLabDspMeasuresAFootBeyondTheEndToThatEnd()
        Using s As New HostSession(Shapes, "12,4", "20")
            DrawCmdUtils.LabelDisObj()
            Dim dm = DirectCast(Added(s, &H26).Single(), AlignedDimension)
            ' The projection of (12,4) is 12*0.6 + 4*0.8 = 10.4, which is past the line's length
            ' of 10, so the distance is held at that end, giving 10.000.
            Assert.Equal("D:10.000\PO:<>", dm.DimensionText)
        End Using
    End Sub

    <Fact>
    Public Sub DrwLabXyzLabelsAllThreeCoordinates()
        ' "3dimensions" chooses the three-coordinate form; the answers that follow are the point
        ' (1,2,3) and the label location.
        Using s As New HostSession(Shapes, "3dimensions", "1,2,3", "5,5")
            DrawCmdUtils.CoordLabel()
            Dim dm = DirectCast(Added(s, &H26).Single(), OrdinateDimension)
            Assert.Equal("X:1.0000  Y:2.0000  Z:3.0000", dm.DimensionText)
        End Using
    End Sub

    <Fact>
    Public Sub DrwNetBufDrawsTheBufferOutlineOfAPoint()
        ' Point 22 at (4,3) is buffered with a width of 1.
        Using s As New HostSession(Shapes, "22", "1")
            DrawCmdUtils.Buffer()
            ' Only the added entity that is not erased is taken, so Single sees one polyline.
            Dim pl = DirectCast(Added(s, &H26).Single(Function(e) Not e.IsErased), Polyline)
            ' A radius-1 outline around (4,3) encloses π, and its start is the leftmost point (4 -
            ' 1, 3).
            Assert.Equal(Math.PI, pl.Area, 6)
            Assert.Equal(New Point3d(3, 3, 0), pl.StartPoint)
        End Using
    End Sub

    ' DrwNetBuf: a line that starts at the origin
    <Fact>
    Public Sub DrwNetBufJoinsTheCirclesOfALineFromTheOrigin()
        Using s As New HostSession(Shapes, "20", "1")
            DrawCmdUtils.Buffer()
            Dim pl = DirectCast(Added(s, &H26).Single(Function(e) Not e.IsErased), Polyline)
            Assert.Equal(20 + Math.PI, pl.Area, 6)
        End Using
    End Sub

    <Fact>
    Public Sub DrwWrpPtsWrapsTheOuterPointsInAClosedPolyline()
        Using s As New HostSession({"DBPoint|35||Layer=0|Position=0,0,0", "DBPoint|36||Layer=0|Position=10,0,0",
                                    "DBPoint|37||Layer=0|Position=10,10,0", "DBPoint|38||Layer=0|Position=5,3,0",
                                    "DBPoint|39||Layer=0|Position=0,10,0"}, "35 36 37 38 39")
            ' All five points, handles 35 to 39, are selected.
            DrawCmdUtils.ShrinkPoints()
            Dim pl = DirectCast(Added(s, &H3A).Single(), Polyline)
            Assert.True(pl.Closed)
            ' The point (5,3) lies inside the square formed by the other four, so only four
            ' vertices remain, enclosing 10*10 = 100.
            Assert.Equal(4, pl.NumberOfVertices)
            Assert.Equal(100.0, pl.Area, 9)
        End Using
    End Sub

    <Fact>
    Public Sub CnvLeaMleReplacesALeaderAndItsNearbyTextByAMultileader()
        ' The MText at (5.2,5.3) lies close to the leader's end (5,5); only the leader itself is
        ' picked.
        Using s As New HostSession({"Leader|31||Layer=0|Vertices=0,0,0;5,5,0", "MText|32||Layer=0|Contents=TAG|Location=5.2,5.3,0|TextHeight=1"}, "31")
            Conversions.LeaderToMleader()
            Assert.True(Obj(s, &H31).IsErased)
            Assert.True(Obj(s, &H32).IsErased)
            ' New objects start after the MText's handle &H32.
            Dim ml = Added(s, &H33).OfType(Of MLeader)().Single()
            Assert.Equal("TAG", ml.MText.Contents)
            ' The old leader's first vertex, the origin, becomes the multileader's first vertex.
            Assert.Equal(Point3d.Origin, ml.GetFirstVertex(0))
        End Using
    End Sub

    <Fact>
    Public Sub CnvLinLeaTurnsALineIntoALeaderKeepingItsId()
        Using s As New HostSession(Shapes, "20", "label")
            Conversions.LinearToLeader()
            ' Handle &H20 now opens as a Leader, so the conversion keeps the line's handle; the
            ' leader starts at the line's start (0,0).
            Dim ld = DirectCast(Obj(s, &H20), Leader)
            Assert.Equal(Point3d.Origin, ld.StartPoint)
            Assert.Equal("label", DirectCast(Added(s, &H26).Single(Function(e) Not e.IsErased), MText).Contents)
        End Using
    End Sub

    <Fact>
    Public Sub CnvRegPlnTurnsARegionIntoItsOutline()
        ' The region is a 4 by 3 rectangle built from one loop of four straight edges.
        Using s As New HostSession({"Region|33||Layer=0|LoopCounts=4|LoopVertices=0,0;4,0;4,3;0,3|LoopBulges=0;0;0;0"}, "33")
            Conversions.RegionToPoly()
            Assert.True(Obj(s, &H33).IsErased)
            Dim pl = DirectCast(Added(s, &H34).Single(), Polyline)
            ' The outline's length is the perimeter 2*(4 + 3) = 14.
            Assert.Equal(14.0, pl.Length, 9)
        End Using
    End Sub

    <Fact>
    Public Sub CnvSolPlnWalksTheSolidCornersIntoAPolyline()
        Using s As New HostSession(Shapes, "24")
            ' Argument 1 asks for a polyline; the next test passes 2 for a face.
            Conversions.SolidToOther(1)
            Assert.True(Obj(s, &H24).IsErased)
            Dim pl = DirectCast(Added(s, &H26).Single(), Polyline)
            ' The solid stores its corners as (0,0), (4,0), (0,2), (4,2). Walking the outline
            ' takes the fourth stored corner (4,2) as the third vertex, so the result is the 4 by
            ' 2 rectangle with area 8.
            Assert.Equal(New Point3d(4, 2, 0), pl.GetPoint3dAt(2))
            Assert.Equal(8.0, pl.Area, 9)
        End Using
    End Sub

    <Fact>
    Public Sub CnvSolFacMakesAFaceInWalkingOrder()
        Using s As New HostSession(Shapes, "24")
            Conversions.SolidToOther(2)
            Assert.True(Obj(s, &H24).IsErased)
            Dim fc = DirectCast(Added(s, &H26).Single(), Face)
            Assert.Equal(New Point3d(4, 2, 0), fc.GetVertexAt(2))
            ' The face follows the same walking order: (4,2) third, then (0,2) fourth.
            Assert.Equal(New Point3d(0, 2, 0), fc.GetVertexAt(3))
        End Using
    End Sub

    <Fact>
    Public Sub CnvTxtLeaTurnsTextIntoAMultileaderToThePickedPoint()
        ' Text 23 ("NOTE") is picked, then the point the leader points to.
        Using s As New HostSession(Shapes, "23", "0,0")
            Conversions.TextToLeader()
            Assert.True(Obj(s, &H23).IsErased)
            Dim ml = Leader(s)
            Assert.Equal("NOTE", ml.MText.Contents)
            Assert.Equal(Point3d.Origin, ml.GetFirstVertex(0))
        End Using
    End Sub

    <Fact>
    Public Sub ObjSelElvSelectsObjectsWithinTheElevationRange()
        Using s As New HostSession(Shapes, "20 21", "4", "")
            ObjCmdUtils.SelectByElev()
            Assert.Contains("Total of (1) Objects Selected", s.Output)
            Assert.Equal(New Long() {&H21}, s.Document.Editor.SelectImplied().Value.GetObjectIds().Select(Function(i) i.Handle.Value).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ObjUcsFixTurnsAnInvertedCircleBackToPlusZ()
        Using s As New HostSession(Shapes, "25")
            ' Circle 25 starts with normal (0,0,-1).
            ObjCmdUtils.FixExtrusion()
            Assert.Equal(Vector3d.ZAxis, DirectCast(Obj(s, &H25), Circle).Normal)
            Assert.Contains("Total of (1) Objects Processed", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub ObjUcsFixRebuildsATiltedLineAsAPolylineThroughItsEnds()
        ' This line has normal (0,0.6,0.8), which is tilted away from +Z.
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=6,8,0|Normal=0,0.6,0.8"}, "20")
            ObjCmdUtils.FixExtrusion()
            ' Handle &H20 now opens as a Polyline, so the line is rebuilt under its own handle,
            ' with its two ends as vertices.
            Dim p = DirectCast(Obj(s, &H20), Polyline)
            Assert.Equal({New Point3d(0, 0, 0), New Point3d(6, 8, 0)}, {p.GetPoint3dAt(0), p.GetPoint3dAt(1)})
            Assert.Contains("Total of (1) Objects Processed", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub ObjGrpCmdCreatesANamedGroupOfTheSelection()
        Using s As New HostSession(Shapes, "Create", "G1", "my group", "20 21")
            ObjGroupCmd.ObjGrpCmd()
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim gd = DirectCast(tr.GetObject(s.Database.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
                Dim g = DirectCast(tr.GetObject(gd.GetAt("G1"), OpenMode.ForRead), Group)
                Assert.Equal("my group", g.Description)
                ' The members come back in selection order, 20 and then 21.
                Assert.Equal(New Long() {&H20, &H21}, g.GetAllEntityIds().Select(Function(i) i.Handle.Value).ToArray())
            End Using
            Assert.DoesNotContain("Invalid Group Name", s.Output)
        End Using
    End Sub
    ''' A control of a shown dialog, by its field name.

    Private Shared ReadOnly Apps As String() = {
        "RegAppTableRecord|40|8|Name=USED", "RegAppTableRecord|41|8|Name=SPARE1", "RegAppTableRecord|42|8|Name=SPARE2",
        "Line|43||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0|XData=1001:s:USED;1000:s:x"}

    <Fact>
    Public Sub GenAidDelErasesOnlyTheTickedUnusedAppIds()
        Using s As New HostSession(Apps)
            Using f As New AppIdDelete()
                f.Show()
                ' PrcSel is chosen before the list is read, so the list shows the app ids that can
                ' be picked.
                Ctl(Of System.Windows.Forms.RadioButton)(f, "PrcSel").Checked = True
                Dim lst = Ctl(Of System.Windows.Forms.CheckedListBox)(f, "AppLst")
                ' USED is kept out of the list because the line's XData refers to it.
                Assert.DoesNotContain("USED", lst.Items.Cast(Of String)())
                lst.SetItemChecked(lst.Items.IndexOf("SPARE1"), True)
                Ctl(Of System.Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            ' Only the ticked SPARE1 is erased; the unticked SPARE2 and the referenced USED
            ' remain.
            Assert.True(Obj(s, &H41).IsErased)
            Assert.False(Obj(s, &H42).IsErased)
            Assert.False(Obj(s, &H40).IsErased)
            Assert.Contains("DS> 1 AppIDs Deleted", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub GenAidRenRenamesTheChosenAppId()
        Using s As New HostSession(Apps)
            Using f As New AppIdRename()
                f.Show()
                Ctl(Of System.Windows.Forms.ComboBox)(f, "OldNam").SelectedItem = "SPARE2"
                Ctl(Of System.Windows.Forms.TextBox)(f, "NewNam").Text = "KEPT"
                Ctl(Of System.Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            ' The record keeps handle &H42 and carries the new name.
            Assert.Equal("KEPT", DirectCast(Obj(s, &H42), RegAppTableRecord).Name)
            Assert.Contains("AppID [SPARE2] renamed to [KEPT]", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub GenPtsExpWritesEachPointThroughTheTemplate()
        Using s As New HostSession({"DBPoint|35||Layer=0|Position=1.5,2,3", "Line|36||Layer=0|StartPoint=4,5,0|EndPoint=6,7,0"}, "35 36")
            Dim csv = Path.Combine(s.Folder, "pts.csv")
            Using f As New PntExport()
                f.Show()
                Ctl(Of System.Windows.Forms.Button)(f, "SelObj").PerformClick()
                Ctl(Of System.Windows.Forms.TextBox)(f, "FilNam").Text = csv
                ' The template writes Y first, then X, then Z, separated by spaces.
                Ctl(Of System.Windows.Forms.TextBox)(f, "FmtStr").Text = "[Y] [X] [Z]"
                Ctl(Of System.Windows.Forms.ComboBox)(f, "NumDec").Text = "TrimZero"
                Ctl(Of System.Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            ' The point gives one row and the line gives two, one for each end. TrimZero drops
            ' trailing zeros, so 1.5 stays as it is and 2.0 becomes 2.
            Assert.Equal(New String() {"2 1.5 3", "5 4 0", "7 6 0"}, File.ReadAllLines(csv))
        End Using
    End Sub

    <Fact>
    Public Sub GenDwgNotKeepsTheNotesInTheDrawing()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"})
            Using f As New GenDwgNotes()
                f.Show()
                ' The first form adds one note row and accepts; a second form reads the notes back
                ' from the drawing.
                Ctl(Of System.Windows.Forms.DataGridView)(f, "PrcGrd").Rows.Add("2026-12-14", "Revised", "AB", "Issue 7")
                Ctl(Of System.Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            Using f As New GenDwgNotes()
                f.Show()
                Dim grd = Ctl(Of System.Windows.Forms.DataGridView)(f, "PrcGrd")
                Assert.Equal(2, grd.RowCount)
                ' The second and fourth cells of row 0 come back as entered, which shows the notes
                ' were stored with the drawing.
                Assert.Equal("Revised", CStr(grd.Item(1, 0).Value))
                Assert.Equal("Issue 7", CStr(grd.Item(3, 0).Value))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub GenLtpMgrAddsATextLinetypeNamedByTheText()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"})
            Using f As New LtypeManager()
                f.Show()
                ' UseTxt asks for a linetype that carries text; the typed text also becomes the
                ' linetype's name.
                Ctl(Of System.Windows.Forms.RadioButton)(f, "UseTxt").Checked = True
                Ctl(Of System.Windows.Forms.TextBox)(f, "TxtStr").Text = "GAS"
                Ctl(Of System.Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim lt = DirectCast(tr.GetObject(s.Database.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
                Dim rec = DirectCast(tr.GetObject(lt("GAS"), OpenMode.ForRead), LinetypeTableRecord)
                Assert.Equal("GAS", rec.TextAt(0))
                ' Element 1 has a negative dash length, so it is a gap, following the linetype
                ' convention.
                Assert.Equal(-0.555, rec.DashLengthAt(1), 9)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ObjGrpMgrListsTheGroupsAndUngroupsTheSelectedOne()
        Using s As New HostSession(Shapes, "Create", "G1", "first", "20", "Create", "G2", "second", "21")
            ObjGroupCmd.ObjGrpCmd()
            ObjGroupCmd.ObjGrpCmd()
            Using f As New ObjGroupDia()
                f.Show()
                Dim grd = Ctl(Of System.Windows.Forms.DataGridView)(f, "GrpGrd")
                Assert.Equal(New String() {"G1", "G2"}, grd.Rows.Cast(Of System.Windows.Forms.DataGridViewRow)().Select(Function(r) CStr(r.Cells("ColNam").Value)).ToArray())
                grd.ClearSelection()
                ' Only G1's row is selected before GrpDel, so only G1 is removed.
                grd.Rows(0).Selected = True
                Ctl(Of System.Windows.Forms.ToolStripButton)(f, "GrpDel").PerformClick()
                Ctl(Of System.Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim gd = DirectCast(tr.GetObject(s.Database.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
                ' After Accept, G1 is gone from the group dictionary and G2 stays.
                Assert.False(gd.Contains("G1"))
                Assert.True(gd.Contains("G2"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ObjGrpMgrPutsThePickStyleBackWhenClosedWithoutOk()
        Using s As New HostSession(Shapes)
            ' 1 is the PICKSTYLE value that should come back when the dialog closes.
            Bricscad.ApplicationServices.Application.SetSystemVariable("PICKSTYLE", 1)
            Using f As New ObjGroupDia()
                f.Show()
                Ctl(Of System.Windows.Forms.ToolStripComboBox)(f, "GrpVar").SelectedIndex = 0
                ' Choosing entry 0 applies PICKSTYLE 0 at once, while the dialog is still open.
                Assert.Equal(0, CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("PICKSTYLE")))
                f.Close()
            End Using
            ' Closing without Accept puts back the value that was in place when the dialog opened.
            Assert.Equal(1, CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("PICKSTYLE")))
        End Using
    End Sub
End Class
