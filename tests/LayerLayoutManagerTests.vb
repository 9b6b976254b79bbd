Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports ToolPac

''' The layer manager, the layout manager and linked tables.
Public Class LayerLayoutManagerTests

    ''' <summary>
    ''' Instance and non-public flags, used to reach the forms' private event handlers so the tests
    ''' can call them directly with event arguments they build.
    ''' </summary>
    Private Shared ReadOnly Hidden As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic

    Private Shared Function RowOf(grd As DataGridView, name As String) As Integer
        ' Single throws unless exactly one row's LayNam cell equals the name, so a missing or
        ' doubled layer fails the test here.
        Return grd.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells("LayNam").Value) = name).Index
    End Function

    <Fact>
    Public Sub LayTblManMakesTheViewOfALayerWithAConstructionLine()
        ' The Grid layer holds a line from 100,100 to 300,200 and an infinite construction line.
        Using s As New HostSession({"LayerTableRecord|40|2|Name=Grid", "Line|50||Layer=Grid|StartPoint=100,100,0|EndPoint=300,200,0",
                                    "Xline|51||Layer=Grid|BasePoint=0,0,0|UnitDir=1,0,0"})
            Using f As New LayManager()
                f.Show()
                Dim grd = Ctl(Of DataGridView)(f, "PrcGrd")
                grd.ClearSelection()
                grd.Rows(RowOf(grd, "Grid")).Selected = True
                ' Only the Grid row is selected before ExtVue runs, so exactly one view should be
                ' reported.
                Dim seen = RunAnswering(Sub() Ctl(Of ToolStripItem)(f, "ExtVue").PerformClick())
                Assert.Contains("Total of (1) views", String.Join(vbLf, seen))
                ' Accept closes the manager before the view table is read in a fresh transaction.
                f.Accept.PerformClick()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim vt = DirectCast(tr.GetObject(s.Database.ViewTableId, OpenMode.ForRead), ViewTable)
                Dim v = DirectCast(tr.GetObject(vt("Grid"), OpenMode.ForRead), ViewTableRecord)
                ' The center is the line's midpoint, (100+300)/2 = 200 and (100+200)/2 = 150, so
                ' the construction line adds nothing to the extents. The width of 210 is 10 more
                ' than the line's 200 span in X.
                Assert.Equal("200,150 210", $"{v.CenterPoint.X},{v.CenterPoint.Y} {v.Width}")
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LayTblManKeepsItsRowsWhenAFileIsDraggedOverThem()
        Using s As New HostSession({"LayerTableRecord|40|2|Name=Walls", "LayerTableRecord|41|2|Name=Doors"})
            Using f As New LayManager()
                f.Show()
                Dim grd = Ctl(Of DataGridView)(f, "PrcGrd")
                Ctl(Of ToolStripButton)(f, "OrdTog").Checked = True
                Dim before = grd.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("LayNam").Value)).ToList()
                ' The drop point sits 5 pixels inside the cell at column 1, row 1, and is
                ' converted to screen coordinates because DragEventArgs carries screen positions.
                Dim cell = grd.GetCellDisplayRectangle(1, 1, False)
                Dim over = grd.PointToScreen(New Drawing.Point(cell.X + 5, cell.Y + 5))
                Dim drag As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {"plan.dwg"}), 0, over.X, over.Y, DragDropEffects.All, DragDropEffects.None)
                ' The handler is private, so it is invoked by reflection with the grid as sender.
                ' Dragging a file over the rows while OrdTog is checked must leave their order as
                ' it was.
                f.GetType().GetMethod("LayGrd_DragOver", Hidden).Invoke(f, {grd, drag})
                Assert.Equal(before, grd.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("LayNam").Value)).ToList())
                f.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LnkAddTblSaysSoWhenTheXmlFileHoldsNoTable()
        Using s As New HostSession({}, "5,5")
            Dim xml = Path.Combine(s.Folder, "parts.xml")
            ' The XML file holds only an empty root element, with no table in it.
            File.WriteAllText(xml, "<parts/>")
            Dim clicked = False
            RunAnswering(Sub() LinkSupport.AddTable(),
                         Sub(f)
                             Dim d = TryCast(f, TblMakeNew)
                             ' Acts only on the first TblMakeNew dialog; BeginInvoke lets the
                             ' callback return before the buttons are pressed.
                             If d Is Nothing OrElse clicked Then Return
                             clicked = True
                             f.BeginInvoke(Sub()
                                               d.ActSel.PerformClick()
                                               d.Accept.PerformClick()
                                           End Sub)
                         End Sub, xml)
            ' The failure must be reported at the prompt, and nothing may be placed in model
            ' space.
            Assert.Contains("Sheet or Table Not Found", s.Output)
            Assert.Empty(ModelSpace(s.Database))
        End Using
    End Sub

    <Fact>
    Public Sub LyoMgrDiaTakesAHeaderClickAndCountsTheTickedLayoutAfterARefill()
        Using s As New HostSession({})
            LayoutManager.Current.CreateLayout("Plan")
            ' The manager is hosted in a real palette set, and DoEvents lets the palette finish
            ' showing before its grid is read.
            Using pal As New Bricscad.Windows.PaletteSet("LyoMgrDia", Guid.NewGuid()), mgr As New LyoManager()
                pal.Add("LyoMgrDia", mgr)
                pal.Visible = True
                System.Windows.Forms.Application.DoEvents()
                Dim grd = Ctl(Of DataGridView)(mgr, "PrcGrd")
                Dim up = mgr.GetType().GetMethod("PrcGrd_CellMouseUp", Hidden)
                ' Column 0 with row -1 is a header click, which must be handled without error.
                up.Invoke(mgr, {grd, New DataGridViewCellMouseEventArgs(0, -1, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))})
                ' "Plan" ticked, then a new layout refills the grid
                grd(0, 1).Value = True
                up.Invoke(mgr, {grd, New DataGridViewCellMouseEventArgs(0, 1, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))})
                LayoutManager.Current.CreateLayout("Site")
                ' After the new Site layout refills the grid, EdtRen being enabled shows that the
                ' tick on Plan was still counted.
                Assert.True(Ctl(Of ToolStripItem)(mgr, "EdtRen").Enabled)
                pal.Close()
            End Using
        End Using
    End Sub

End Class
