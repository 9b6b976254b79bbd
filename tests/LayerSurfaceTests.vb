Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports System.Windows.Forms
Imports ToolPac

''' Layer, layout, polyline and mesh commands whose dialogs, palettes and files the other test classes leave out.
Public Class LayerSurfaceTests

    ''' A dialog's control (its designer fields are Friend).

    ''' Answers a pick list (GenSelectCls) with the given item and OK.
    Private Shared Sub Pick(f As Form, item As String)
        ' The item must equal one of the list's own entries. Clicking Accept then closes the pick
        ' list the way a user's OK would, so the running command carries on with that choice.
        Dim box = Ctl(Of ListBox)(f, "LstBox")
        box.SelectedItem = item
        Ctl(Of Button)(f, "Accept").PerformClick()
    End Sub

    ''' Answers the file dialogs that job opens while the dialog f stays open; closes any other window.
    Private Shared Sub Answering(f As Form, job As Action, ParamArray answers As String())
        ' Every window RunAnswering hands over, other than f, is closed, so the dialog under test
        ' stays open while any stray prompt is dismissed. The answers pass on unchanged to the
        ' file dialogs that job opens.
        DialogAnswers.RunAnswering(job, Sub(w) If w IsNot f Then w.Close(), answers)
    End Sub

    ''' <summary>
    ''' The closed rectangle spans x 100 to 140 and y 50 to 80. A viewport fitted to it therefore
    ''' has view centre ((100+140)/2, (50+80)/2) = (120, 65) and view height 80 − 50 = 30. The
    ''' session's answer 60 is the rectangle's handle.
    ''' </summary>
    <Fact>
    Public Sub LyoRecCnvMakesALayoutWhoseViewportShowsTheRectangle()
        Using s As New HostSession({"Polyline|60||Points=100,50;140,50;140,80;100,80|Bulges=0;0;0;0|Closed=True"}, "60")
            ' Only the pick list is answered, with Layout1. The test then finds the layout the
            ' command made from the rectangle.
            DialogAnswers.RunAnswering(Sub() Run("LyoCmdUtils", "RectConvert"), Sub(f) Pick(f, "Layout1"))
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' the layout is named after the rectangle's id
                Dim name = s.Database.GetObjectId(False, New Handle(&H60), 0).ToString().Trim("("c, ")"c)
                Dim lay As Layout = tr.GetObject(LayoutManager.Current.GetLayoutId(name), OpenMode.ForRead)
                ' TryCast turns every entity that is not a viewport into Nothing. Last then takes
                ' the final viewport in the block's order, the one the command added.
                Dim vp = CType(tr.GetObject(lay.BlockTableRecordId, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)().
                    Select(Function(id) TryCast(tr.GetObject(id, OpenMode.ForRead), Viewport)).Last(Function(v) v IsNot Nothing)
                Assert.Equal(New Point2d(120, 65), vp.ViewCenter)
                ' The height is compared to nine decimal places so that rounding in the fit does
                ' not fail the test.
                Assert.Equal(30.0, vp.ViewHeight, 9)
            End Using
        End Using
    End Sub

    ' a square 0..10 rising to z=10 at x=10, one quad that the reader fans into two triangles, each of its own material
    Private Shared ReadOnly Obj As String() = {"v 0 0 0", "v 10 0 10", "v 10 10 10", "v 0 10 0", "usemtl red", "f 1 2 3", "usemtl blue", "f 1/1 3/3 4/4"}

    ''' <summary>
    ''' Both triangles lie in the plane z = x, and each expected normal is the cross product left
    ''' unnormalised. For face 1 2 3, (10,0,10) × (10,10,10) = (−100, 0, 100); for face 1 3 4,
    ''' (10,10,10) × (0,10,0) gives the same vector.
    ''' </summary>
    <Fact>
    Public Sub SurMesCnvWritesTheTrianglesOfAnObjFileAsAsciiStl()
        Using s As New HostSession({})
            Dim src = IO.Path.Combine(s.Folder, "in.obj"), dst = IO.Path.Combine(s.Folder, "out.stl")
            IO.File.WriteAllLines(src, Obj)
            ' The two answers go to the file dialogs the command opens: first the OBJ file to
            ' read, then the STL file to write.
            DialogAnswers.RunAnswering(Sub() Run("MesCmdUtils", "ConvertFile"), src, dst)
            Dim stl = IO.File.ReadAllLines(dst).Select(Function(l) l.Trim()).ToList()
            ' The solid is named after the output file, so out.stl gives the header line solid
            ' out.
            Assert.Equal("solid out", stl(0))
            Assert.Equal({"facet normal -100 0 100", "facet normal -100 0 100"}, stl.Where(Function(l) l.StartsWith("facet")))
            ' The vertex lines follow the faces in file order. In 1/1 3/3 4/4 only the number
            ' before each slash counts, so the second triangle uses vertices 1, 3 and 4.
            Assert.Equal({"vertex 0 0 0", "vertex 10 0 10", "vertex 10 10 10", "vertex 0 0 0", "vertex 10 10 10", "vertex 0 10 0"},
                         stl.Where(Function(l) l.StartsWith("vertex")))
        End Using
    End Sub

    ''' <summary>
    ''' A binary STL is an 80-byte header followed by a four-byte triangle count, so 84 zero bytes
    ''' describe a mesh with no triangles.
    ''' </summary>
    <Fact>
    Public Sub SurMesCnvConvertsABinaryStlWithNoTriangles()
        Using s As New HostSession({})
            Dim src = IO.Path.Combine(s.Folder, "in.stl"), dst = IO.Path.Combine(s.Folder, "out.stl"), bin = IO.Path.Combine(s.Folder, "bin.stl")
            IO.File.WriteAllBytes(src, New Byte(83) {})
            DialogAnswers.RunAnswering(Sub() Run("MesCmdUtils", "ConvertFile"), src, dst)
            ' With no triangles, the ASCII output holds only the opening and closing lines.
            Assert.Equal({"solid out", "endsolid out"}, IO.File.ReadAllLines(dst))
            ' The text before > names the file type to choose in the save dialog, so this run
            ' writes binary STL to bin.
            DialogAnswers.RunAnswering(Sub() Run("MesCmdUtils", "ConvertFile"), src, "Stereolithography Surface Mesh Binary (*.stl)>" & bin)
            ' The binary form of an empty mesh is again just the header and a zero count, 80 + 4 =
            ' 84 bytes.
            Assert.Equal(84, IO.File.ReadAllBytes(bin).Length)
        End Using
    End Sub

    ''' <summary>
    ''' The same OBJ text is imported into the current space, where the test expects exactly one
    ''' SubDMesh.
    ''' </summary>
    <Fact>
    Public Sub SurMesImpDrawsTheObjFileAsAMeshColouredByMaterial()
        Using s As New HostSession({})
            Dim src = IO.Path.Combine(s.Folder, "in.obj")
            IO.File.WriteAllLines(src, Obj)
            DialogAnswers.RunAnswering(Sub() Run("MesCmdUtils", "ImportMesh"), src)
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ms As BlockTableRecord = tr.GetObject(s.Database.CurrentSpaceId, OpenMode.ForRead)
                Dim m = ms.Cast(Of ObjectId)().Select(Function(id) TryCast(tr.GetObject(id, OpenMode.ForRead), SubDMesh)).Single(Function(x) x IsNot Nothing)
                ' FaceArray holds each face as its vertex count followed by zero-based vertex
                ' indexes. OBJ faces 1 2 3 and 1 3 4 therefore become 3, 0, 1, 2 and 3, 0, 2, 3.
                Assert.Equal({3, 0, 1, 2, 3, 0, 2, 3}, m.FaceArray.Cast(Of Integer)())
                ' Index 1 is the second v line of the file, 10 0 10.
                Assert.Equal(New Point3d(10, 0, 10), m.Vertices(1))
                ' Face 0 follows usemtl red and face 1 follows usemtl blue. Colours are compared
                ' by their ARGB value rather than as objects.
                Assert.Equal(System.Drawing.Color.Red.ToArgb(), m.GetSubentColor(New SubentityId(SubentityType.Face, New IntPtr(0))).ColorValue.ToArgb())
                Assert.Equal(System.Drawing.Color.Blue.ToArgb(), m.GetSubentColor(New SubentityId(SubentityType.Face, New IntPtr(1))).ColorValue.ToArgb())
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Report dialogs write their HTML here. Path.GetTempPath ends with a separator, so plain
    ''' concatenation gives a full file path.
    ''' </summary>
    Private Shared ReadOnly ReportFile As String = IO.Path.GetTempPath() & "tempfile.htm"

    ''' Shows a report dialog and runs job, while RunAnswering answers the windows it opens. Returns the
    ''' report's rows, each as its cell texts joined by spaces.
    Private Shared Function ShowReport(f As Form, Optional job As Action = Nothing) As List(Of String)
        ' The empty handler leaves any other window alone. The file is read only once RunAnswering
        ' returns, after job has run, so it holds the last report the dialog wrote.
        RunAnswering(Sub()
                         f.Show()
                         If job IsNot Nothing Then job()
                     End Sub, Sub(other)
                              End Sub)
        Dim html = IO.File.ReadAllText(ReportFile)
        ' The dialog is closed before parsing, since the rows are taken from the file, not from
        ' the form.
        f.Close()
        ' Splitting on <tr> and skipping two pieces drops the text before the first row and the
        ' first row itself. Each remaining row keeps its td contents with inner tags and &nbsp;
        ' removed and each cell trimmed, joined by single spaces. An empty cell still adds its
        ' separator, which is why the state rows below show runs of spaces.
        Return Text.RegularExpressions.Regex.Split(html, "<tr>").Skip(2).Select(
            Function(r) String.Join(" ", Text.RegularExpressions.Regex.Matches(r, "<td[^>]*>(.*?)</td>").Cast(Of Text.RegularExpressions.Match)().
                Select(Function(m) Text.RegularExpressions.Regex.Replace(m.Groups(1).Value, "<[^>]*>|&nbsp;", "").Trim()))).ToList()
    End Function

    ''' <summary>
    ''' Layers come out sorted by name. Walls, the only layer holding an entity, is switched off,
    ''' Doors is frozen, and each shows its letter in its own column of its row.
    ''' </summary>
    <Fact>
    Public Sub LayTblRepReportsTheUseAndStateOfEachLayer()
        Using s As New HostSession({"LayerTableRecord|40|2|Name=Walls|IsOff=True", "LayerTableRecord|41|2|Name=Doors|IsFrozen=True",
                                    "Line|50||Layer=Walls|StartPoint=0,0,0|EndPoint=1,0,0"})
            Using f As New LayReport()
                Dim rows = ShowReport(f, Sub()
                                             Dim txt = Ctl(Of ToolStripButton)(f, "UseTxt")
                                             ' Checked is set to False before the click so that
                                             ' the report is generated from a known state of the
                                             ' toggle, whatever the dialog held before.
                                             txt.Checked = False
                                             txt.PerformClick()
                                         End Sub)
                ' The first cell of each row is a flag column, so the layer name is the second
                ' word.
                Assert.Equal({"0", "Doors", "Walls"}, rows.Select(Function(r) r.Split(" "c)(1)))
                Assert.StartsWith("U Doors . F .", rows(1))
                Assert.StartsWith(". Walls O . .", rows(2))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LayTblRepLeavesOutTheNamesWhenTheNameFieldIsUnchecked()
        Using s As New HostSession({"LayerTableRecord|41|2|Name=Doors|IsFrozen=True"})
            Using f As New LayReport()
                Dim rows = ShowReport(f, Sub()
                                             ' The field grid lists each report field with its
                                             ' label in the first cell and its tick in the second.
                                             ' Unticking Name: drops the name column from the
                                             ' report.
                                             Ctl(Of DataGridView)(f, "FldGrd").Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "Name:").Cells(1).Value = False
                                             Dim txt = Ctl(Of ToolStripButton)(f, "UseTxt")
                                             txt.Checked = False
                                             txt.PerformClick()
                                         End Sub)
                ' Writing True back here means later reports in the same run include names again.
                SupExtRegistry.RegPutValue("ToolPac", "LayTblRep", "NameVal", True) ' the dialog keeps its fields for the next report
                ' Compared with U Doors . F . in the previous test, the Doors row has lost only
                ' its name cell.
                Assert.StartsWith("U . F .", rows(1))
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Before is saved with Walls on and unlocked, and After with it off and locked. Walls is then
    ''' turned back on but left locked, a mix that matches neither saved state.
    ''' </summary>
    <Fact>
    Public Sub LayStaCmpListsEachLayerInEachSavedStateAndLeavesTheLayersAsTheyWere()
        Using s As New HostSession({"LayerTableRecord|40|2|Name=Walls"})
            Dim walls As LayerTableRecord
            Using tr = s.Database.TransactionManager.StartTransaction()
                walls = tr.GetObject(DirectCast(tr.GetObject(s.Database.LayerTableId, OpenMode.ForRead), LayerTable)("Walls"), OpenMode.ForWrite)
                s.Database.LayerStateManager.SaveLayerState("Before", LayerStateMasks.All, ObjectId.Null)
                walls.IsOff = True
                walls.IsLocked = True
                s.Database.LayerStateManager.SaveLayerState("After", LayerStateMasks.All, ObjectId.Null)
                walls.IsOff = False
                ' The commit keeps both saved states and the layer change for the dialog to read.
                tr.Commit()
            End Using
            Using f As New LayStateComp()
                ' Only rows that mention one of the two states are kept. In the Walls After row,
                ' the two Y cells are the only difference from its Before row, matching the off
                ' and locked flags it had when After was saved.
                Dim rows = ShowReport(f).Where(Function(r) r.Contains("After") OrElse r.Contains("Before")).ToList()
                ' one row a layer and state, sorted by layer; a layer's name only on its first row
                Assert.Equal({"0 After    white Continuous Default ", " Before    white Continuous Default ",
                              "Walls After Y  Y white Continuous Default ", " Before    white Continuous Default "}, rows)
            End Using
            ' Producing the report leaves Walls as it stood before the dialog opened, on and
            ' locked, not as either saved state would set it.
            Assert.False(walls.IsOff)
            Assert.True(walls.IsLocked)
        End Using
    End Sub

    ''' <summary>
    ''' Both states are saved with the layers unchanged, so their rows are alike, and After is saved
    ''' first.
    ''' </summary>
    <Fact>
    Public Sub LayStaCmpNamesEachLayerOnItsFirstShownRow()
        Using s As New HostSession({"LayerTableRecord|40|2|Name=Walls"})
            Using tr = s.Database.TransactionManager.StartTransaction()
                s.Database.LayerStateManager.SaveLayerState("After", LayerStateMasks.All, ObjectId.Null)
                s.Database.LayerStateManager.SaveLayerState("Before", LayerStateMasks.All, ObjectId.Null)
                tr.Commit()
            End Using
            Using f As New LayStateComp()
                ' the first state of each layer unticked: each layer's name shows on its row of the other state
                Dim rows = ShowReport(f, Sub()
                                             ' The state grid row named After is unticked through
                                             ' its StaTog cell, and RepGen builds the report again
                                             ' without it.
                                             Ctl(Of DataGridView)(f, "StaGrd").Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells("StaNam").Value) = "After").Cells("StaTog").Value = False
                                             Ctl(Of ToolStripButton)(f, "RepGen").PerformClick()
                                         End Sub).Where(Function(r) r.Contains("Before")).ToList()
                ' With the After rows gone, each Before row is its layer's first shown row, so it
                ' carries the name as its first word.
                Assert.Equal({"0", "Walls"}, rows.Select(Function(r) r.Split(" "c)(0)))
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The pick at 10,4 on handle 60 lies 1 from the end 10,5 and √(10² + 4²) ≈ 10.8 from the start
    ''' 0,0, so the new pline starts at 10,5.
    ''' </summary>
    <Fact>
    Public Sub PlnDrwConStartsAPlineAtTheNearerEndOnThePolylinesLayer()
        Using s As New HostSession({"LayerTableRecord|40|2|Name=Walls", "Polyline|60||Layer=Walls|Points=0,0;10,0;10,5|Bulges=0;0;0"}, "60@10,4")
            PolyCmdUtils.DrawContinue()
            ' The command queues its input as lines: the PLINE command first, then the start
            ' point.
            Assert.Equal({"_PLINE", "10,5"}, {HostInput.ReadLine(), HostInput.ReadLine()})
            ' The current layer switches to the polyline's layer, Walls, before drawing continues.
            Assert.Equal("Walls", CStr(Bricscad.ApplicationServices.Application.GetSystemVariable("CLAYER")))
            Assert.Contains("DS> Continue Polyline Now ...", s.Output)
        End Using
    End Sub

    ''' <summary>
    ''' A one-segment 3D polyline has no corner to fillet, so the command replaces it with a Line
    ''' between its two vertices.
    ''' </summary>
    <Fact>
    Public Sub PlnThrFilTurnsAOneSegment3dPolylineIntoItsLine()
        Using s As New HostSession({"Polyline3d|70||Layer=0|Positions=0,0,1;10,0,2"}, "70")
            Using f As New PolyFillet3D()
                f.Show()
                ' ObjSel takes the session's answer 70, the polyline's handle.
                f.ObjSel.PerformClick()
                ' Arc conversion is off and the radius is 2; neither changes a single straight
                ' segment.
                Ctl(Of CheckBox)(f, "CnvArc").Checked = False
                Ctl(Of TextBox)(f, "FilRad").Text = "2"
                f.Accept.PerformClick()
            End Using
            ' The original polyline is erased once Accept runs.
            Assert.True(s.Database.GetObjectId(False, New Handle(&H70), 0).IsErased)
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ms As BlockTableRecord = tr.GetObject(s.Database.CurrentSpaceId, OpenMode.ForRead)
                ' Single asserts that the Line is the only one in the current space.
                Dim l = ms.Cast(Of ObjectId)().Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of Line)().Single()
                Assert.Equal(New Point3d(0, 0, 1), l.StartPoint)
                Assert.Equal(New Point3d(10, 0, 2), l.EndPoint)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Bulge 0.5 belongs to the segment starting at the second vertex, and the elevation is 2
    ''' before editing.
    ''' </summary>
    <Fact>
    Public Sub PlnEdtDiaLoadsThePolylinesVerticesAndSavesTheEditedOnes()
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;10,5|Bulges=0;0.5;0|Elevation=2"}, "60")
            Using f As New PolyEditor()
                f.Show()
                ' DoEvents processes pending messages so that the form's showing work has finished
                ' before PlnLod is clicked.
                System.Windows.Forms.Application.DoEvents()
                Ctl(Of ToolStripButton)(f, "PlnLod").PerformClick()
                Dim grd = Ctl(Of DataGridView)(f, "PrcGrd")
                Assert.Equal(2.0, CDbl(Ctl(Of ToolStripTextBox)(f, "ElvFld").Text))
                ' Grid row 1 is the second vertex: x 10, y 0 and bulge 0.5.
                Assert.Equal({10.0, 0.0, 0.5}, {CDbl(grd("VtxHor", 1).Value), CDbl(grd("VtxVer", 1).Value), CDbl(grd("BulFac", 1).Value)})
                ' Row 2 is the third vertex; its y goes from 5 to 7 while the elevation becomes 3,
                ' and PlnSav writes both back to the polyline.
                grd("VtxVer", 2).Value = 7.0
                Ctl(Of ToolStripTextBox)(f, "ElvFld").Text = "3"
                Ctl(Of ToolStripButton)(f, "PlnSav").PerformClick()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim p As Polyline = tr.GetObject(s.Database.GetObjectId(False, New Handle(&H60), 0), OpenMode.ForRead)
                Assert.Equal(New Point2d(10, 7), p.GetPoint2dAt(2))
                ' The untouched bulge survives the save.
                Assert.Equal(0.5, p.GetBulgeAt(1), 9)
                Assert.Equal(3.0, p.Elevation, 9)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The DWF is the text (DWF V06.00) followed by a zip archive. Its manifest lists two ePlot
    ''' sections, Plan and Elev, each pointing at a descriptor that gives its paper width and
    ''' height.
    ''' </summary>
    <Fact>
    Public Sub LyoFrmUndMakesALayoutWithTheUnderlayOfEachTickedSheet()
        Using s As New HostSession({})
            Dim dwf = IO.Path.Combine(s.Folder, "sheets.dwf")
            Using ms As New IO.MemoryStream(), z As New Ionic.Zip.ZipFile()
                z.AddEntry("manifest.xml", "<Manifest><Section type='com.autodesk.dwf.ePlot' title='Plan'><Resource role='descriptor' href='p.xml'/></Section>" &
                                           "<Section type='com.autodesk.dwf.ePlot' title='Elev'><Resource role='descriptor' href='e.xml'/></Section></Manifest>")
                z.AddEntry("p.xml", "<Page><Paper width='420' height='297'/></Page>")
                z.AddEntry("e.xml", "<Page><Paper width='297' height='210'/></Page>")
                z.Save(ms)
                ' Concat puts the ASCII prefix ahead of the zip bytes taken from the memory
                ' stream.
                IO.File.WriteAllBytes(dwf, Text.Encoding.ASCII.GetBytes("(DWF V06.00)").Concat(ms.ToArray()).ToArray())
            End Using
            Using f As New LyoUnderlay()
                f.Show()
                ' Clicking FilSel opens the file dialog, which the answer fills with the DWF path
                ' while f stays open.
                Answering(f, Sub() Ctl(Of Button)(f, "FilSel").PerformClick(), dwf)
                Dim grd = Ctl(Of DataGridView)(f, "PrcGrd")
                ' Columns 2, 5 and 6 of each grid row hold the section title, the paper width and
                ' the paper height, read from the two descriptors.
                Assert.Equal({"Plan", "420", "297", "Elev", "297", "210"}, Enumerable.Range(0, 2).SelectMany(Function(r) {grd(2, r).Value, grd(5, r).Value, grd(6, r).Value}).Select(Function(v) CStr(v)))
                ' Unticking the first column of row 1 leaves Elev out, so only Plan gets a layout.
                grd(0, 1).Value = False
                ' The underlay goes in at 5,6 with scale 2 and no rotation.
                Ctl(Of TextBox)(f, "InsHor").Text = "5"
                Ctl(Of TextBox)(f, "InsVer").Text = "6"
                Ctl(Of TextBox)(f, "InsScl").Text = "2"
                Ctl(Of TextBox)(f, "InsRot").Text = "0"
                f.Accept.PerformClick()
            End Using
            Assert.False(LayoutManager.Current.LayoutExists("Elev"))
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim lay As Layout = tr.GetObject(LayoutManager.Current.GetLayoutId("Plan"), OpenMode.ForRead)
                Dim u = CType(tr.GetObject(lay.BlockTableRecordId, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)().
                    Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of DwfReference)().Single()
                Assert.Equal(New Point3d(5, 6, 0), u.Position)
                Assert.Equal(2.0, u.ScaleFactors.X, 9)
                ' The underlay's definition refers to the Plan sheet by its item name.
                Assert.Equal("Plan", CType(tr.GetObject(u.DefinitionId, OpenMode.ForRead), DwfDefinition).ItemName)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Reference 50 has an empty owner field while the owner of 51 is C. Only Layout1 is ticked,
    ''' and only 51 is expected to be erased, so deletion touches the ticked layout alone.
    ''' </summary>
    <Fact>
    Public Sub LyoBatPrcDeletesTheChosenBlockFromTheTickedLayoutsOnly()
        Using s As New HostSession({"BlockTableRecord|40|1|Name=DOOR",
                                    "BlockReference|50||BlockTableRecord=40|Position=5,5,0|ScaleX=1|ScaleY=1|ScaleZ=1",
                                    "BlockReference|51|C|BlockTableRecord=40|Position=9,5,0|ScaleX=1|ScaleY=1|ScaleZ=1"})
            Using f As New LyoBatchProc()
                f.Show()
                ' Layout1 is the only layout ticked when the dialog opens.
                Assert.Equal({"Layout1"}, f.LyoLst.CheckedItems.Cast(Of String)())
                Dim tabs = Ctl(Of TabControl)(f, "TabCon")
                ' Selecting the BlkDel tab sets which job Process runs.
                tabs.SelectedTab = tabs.TabPages("BlkDel")
                Ctl(Of ListBox)(f, "BlkLst").SelectedItem = "DOOR"
                f.Process.PerformClick()
            End Using
            Assert.False(s.Database.GetObjectId(False, New Handle(&H50), 0).IsErased)
            Assert.True(s.Database.GetObjectId(False, New Handle(&H51), 0).IsErased)
        End Using
    End Sub

    ''' <summary>
    ''' The library holds a blank line, a title, a 1 and another blank line before its layer rows.
    ''' Each row is one layer per line, with fields split by |.
    ''' </summary>
    <Fact>
    Public Sub LayTblLibCreatesTheSelectedLibraryLayersOnOk()
        Using s As New HostSession({})
            Dim library = IO.Path.Combine(s.Folder, "std.lld")
            IO.File.WriteAllLines(library, {"", "ToolPac Layer Librarian", "1", "", "Walls|Y|N|Y|1|Continuous|Default|Y|50|Outer walls|Arch",
                                        "Doors|N|Y|N|10,20,30|Continuous|Default|N||Doors|Arch"})
            Using f As New LayLibrarian()
                f.Show()
                Answering(f, Sub() Ctl(Of Button)(f, "FilLod").PerformClick(), library)
                Dim grd = Ctl(Of DataGridView)(f, "PrcGrd")
                ' Only row 0, Walls, is selected before CreSel, so Doors is never created.
                grd.ClearSelection()
                grd(0, 0).Selected = True
                Ctl(Of Button)(f, "CreSel").PerformClick()
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim lt As LayerTable = tr.GetObject(s.Database.LayerTableId, OpenMode.ForRead)
                Assert.False(lt.Has("Doors"))
                Dim w As LayerTableRecord = tr.GetObject(lt("Walls"), OpenMode.ForRead)
                ' Walls reads Y|N|Y for its first three flags yet ends on, thawed and locked; the
                ' eighth field, Y, makes it plottable.
                Assert.Equal({False, False, True, True}, {w.IsOff, w.IsFrozen, w.IsLocked, w.IsPlottable})
                Assert.Equal(1S, w.Color.ColorIndex)
                ' The transparency field 50 becomes alpha 127, half of 255 with the fraction
                ' dropped.
                Assert.Equal(CByte(127), w.Transparency.Alpha)
                Assert.Equal("Outer walls", w.Description)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The grid has one row, Walls, and no selection before the search.
    ''' </summary>
    <Fact>
    Public Sub LayTblLibFindsALayerWhileTheGridTakesNewRows()
        Using s As New HostSession({})
            Dim library = IO.Path.Combine(s.Folder, "std.lld")
            IO.File.WriteAllLines(library, {"", "ToolPac Layer Librarian", "1", "", "Walls|Y|N|Y|1|Continuous|Default|Y|50|Outer walls|Arch"})
            Using f As New LayLibrarian()
                f.Show()
                Answering(f, Sub() Ctl(Of Button)(f, "FilLod").PerformClick(), library)
                Dim grd = Ctl(Of DataGridView)(f, "PrcGrd")
                grd.ClearSelection()
                ' Every window but f is taken as the find prompt: its box gets wall and it closes
                ' with OK. This is expected to select the Walls row even though the letter case
                ' differs.
                RunAnswering(Sub() Ctl(Of Button)(f, "RecFnd").PerformClick(), Sub(w)
                                                                                  If w Is f Then Return
                                                                                  Ctl(Of TextBox)(w, "TxtBox").Text = "wall"
                                                                                  w.DialogResult = DialogResult.OK
                                                                              End Sub)
                Assert.True(grd.Rows(0).Selected)
                Ctl(Of Button)(f, "Cancel").PerformClick()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The manager runs inside a palette set. The layout created with a space and lower case is the
    ''' one ticked and renamed.
    ''' </summary>
    <Fact>
    Public Sub LyoMgrDiaListsTheLayoutsAndUppercasesTheTickedOnes()
        Using s As New HostSession({})
            LayoutManager.Current.CreateLayout("plan view")
            Using pal As New Bricscad.Windows.PaletteSet("LyoMgrDia", Guid.NewGuid()), mgr As New LyoManager()
                pal.Add("LyoMgrDia", mgr)
                pal.Visible = True
                ' DoEvents lets the palette finish showing so that the grid is filled before it is
                ' read.
                System.Windows.Forms.Application.DoEvents()
                Dim grd = Ctl(Of DataGridView)(mgr, "PrcGrd")
                Assert.Equal({"Layout1", "plan view"}, grd.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(2).Value)))
                ' Column 0 of row 1 ticks plan view, and EdtCau then uppercases the ticked layout
                ' names.
                grd(0, 1).Value = True
                Ctl(Of ToolStripItem)(mgr, "EdtCau").PerformClick()
                pal.Close()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim d As DBDictionary = tr.GetObject(s.Database.LayoutDictionaryId, OpenMode.ForRead)
                ' The new name is checked as a key in the layout dictionary.
                Assert.Contains("PLAN VIEW", d.Cast(Of DBDictionaryEntry)().Select(Function(e) e.Key))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LayTblManFreezesAndLocksTheSelectedLayersOnOk()
        Using s As New HostSession({"LayerTableRecord|40|2|Name=Walls", "LayerTableRecord|41|2|Name=Doors"})
            Using f As New LayManager()
                f.Show()
                Dim grd = Ctl(Of DataGridView)(f, "PrcGrd")
                ' LayNam holds each row's layer name, and the rows come sorted by name.
                Dim names = grd.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("LayNam").Value)).ToList()
                Assert.Equal({"0", "Doors", "Walls"}, names)
                grd.ClearSelection()
                ' The Walls row is found by name, so the selection does not rely on the grid's
                ' order.
                grd.Rows(names.IndexOf("Walls")).Selected = True
                ' FrzTru and LokTru are expected to act on the selected row only, so Doors must
                ' stay thawed and unlocked.
                Ctl(Of ToolStripMenuItem)(f, "FrzTru").PerformClick()
                Ctl(Of ToolStripMenuItem)(f, "LokTru").PerformClick()
                f.Accept.PerformClick()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim lt As LayerTable = tr.GetObject(s.Database.LayerTableId, OpenMode.ForRead)
                Dim w As LayerTableRecord = tr.GetObject(lt("Walls"), OpenMode.ForRead), d As LayerTableRecord = tr.GetObject(lt("Doors"), OpenMode.ForRead)
                Assert.Equal({True, True, False, False}, {w.IsFrozen, w.IsLocked, d.IsFrozen, d.IsLocked})
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' [W opens a bracket that is never closed. After it, W* must still filter, leaving Walls as
    ''' the only visible row.
    ''' </summary>
    <Fact>
    Public Sub LayTblManFiltersAgainAfterAnUnclosedBracket()
        Using s As New HostSession({"LayerTableRecord|40|2|Name=Walls"})
            Using f As New LayManager()
                f.Show()
                Dim flt = Ctl(Of TextBox)(f, "NamFlt")
                flt.Text = "[W"
                flt.Text = "W*"
                ' Hidden rows stay in the grid, so only Visible ones count as shown.
                Dim shown = Ctl(Of DataGridView)(f, "PrcGrd").Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Visible)
                Assert.Equal({"Walls"}, shown.Select(Function(r) CStr(r.Cells("LayNam").Value)))
                f.Cancel.PerformClick()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Only layer 0 exists, so X* hides every row. Clicking TbrTbl and then OK must complete
    ''' without an exception for the test to pass.
    ''' </summary>
    <Fact>
    Public Sub LayTblManSendsNoTableWhileTheFilterHidesEveryLayer()
        Using s As New HostSession({})
            Using f As New LayManager()
                f.Show()
                Ctl(Of TextBox)(f, "NamFlt").Text = "X*"
                Ctl(Of ToolStripButton)(f, "TbrTbl").PerformClick()
                f.Accept.PerformClick()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The polyline runs 20 along the x axis, and the width grows with distance from 2 at the start
    ''' to 6 at the end. At x = 10 the width is 2 + (6 − 2) × 10/20 = 4. Each edge lies half a width
    ''' from the axis: 1, 2 and 3 at the three vertices.
    ''' </summary>
    <Fact>
    Public Sub PlnProWidOffsetsEdgesWideningFromTheBeginToTheEndWidth()
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;20,0|Bulges=0;0;0"}, "60", "Offsets", "2", "6")
            PolyCmdUtils.Proportional()
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ms As BlockTableRecord = tr.GetObject(s.Database.CurrentSpaceId, OpenMode.ForRead)
                ' The original is excluded by its handle, leaving only the two new edges.
                Dim edges = ms.Cast(Of ObjectId)().Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of Polyline)().Where(Function(p) p.Handle.Value <> &H60).ToList()
                Assert.Equal(2, edges.Count)
                ' Abs covers both sides, one edge above the axis and one below, and rounding to
                ' nine places absorbs arithmetic error.
                Assert.All(edges, Sub(p) Assert.Equal({1.0, 2.0, 3.0}, Enumerable.Range(0, 3).Select(Function(i) Math.Round(Math.Abs(p.GetPoint2dAt(i).Y), 9))))
            End Using
        End Using
    End Sub

End Class
