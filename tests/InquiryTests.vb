Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports System.Windows.Forms
Imports ToolPac

''' Inquiry commands: each runs its own code behind the licence gate against a drawing written here.
Public Class InquiryTests

    Private Shared ReadOnly Lines As String() = {
        "Line|30||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0",
        "Line|31||Layer=0|StartPoint=0,5,0|EndPoint=10,5,0",
        "Polyline|32||Layer=0|Points=0,0;4,0;4,3;0,3|Bulges=0;0;0;0|Closed=True"}

    <Fact>
    Public Sub InqAreTwoMeasuresTheBoxOfTheTwoCorners()
        ' The corners (10,2) and (4,6) give a width of 10 - 4 = 6, a height of 6 - 2 = 4 and an
        ' area of 24.
        Using s As New HostSession({}, "10,2", "4,6")
            InqCmdUtils.Area2Point()
            Assert.Contains("6.00 width", s.Output)
            Assert.Contains("4.00 height", s.Output)
            Assert.Contains("24.000", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub InqDisHvsReportsHorizontalVerticalAndSlope()
        ' From the origin to (3,4,12), the plan distance is sqrt(9+16) = 5, the rise is 12 and the
        ' 3D length is sqrt(25+144) = 13.
        Using s As New HostSession({}, "0,0,0", "3,4,12")
            InqCmdUtils.Dist2Point()
            Assert.Contains("DS> Horz: 5", s.Output)
            Assert.Contains("DS> Vert: 12", s.Output)
            Assert.Contains("DS> Slope: 13", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub InqDisHvsShowsFeetInArchitecturalUnits()
        Using s As New HostSession({}, "0,0", "120,0")
            ' LUNITS 4 selects architectural units, so 120 shows as 10'-0". The Finally block sets
            ' it back to 2 so later tests read decimal output.
            Bricscad.ApplicationServices.Application.SetSystemVariable("LUNITS", 4)
            Try
                InqCmdUtils.Dist2Point()
            Finally
                Bricscad.ApplicationServices.Application.SetSystemVariable("LUNITS", 2)
            End Try
            Assert.Contains("DS> Horz: 10'-0""", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub InqDisPreShowsSixteenDecimals()
        Using s As New HostSession({}, "0,0", "3,4")
            InqCmdUtils.DistPrecision()
            ' The distance from (0,0) to (3,4) is 5, printed with sixteen decimals.
            Assert.Contains("DS> Distance: 5.0000000000000000", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub InqDisObjMeasuresAlongTheCurveBetweenTwoPicks()
        Using s As New HostSession(Lines, "30", "3.5,0", "1,0")
            InqCmdUtils.DistOnObject()
            Assert.Contains("DS> Distance Between Points: 2.5", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub InqCrdPrePrintsTheCoordinatesWithSixteenDecimals()
        Using s As New HostSession({}, "1.25,2,3")
            InqCmdUtils.CoordPrecision()
            Assert.Contains("X: 1.2500000000000000 Y: 2.0000000000000000 Z: 3.0000000000000000", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub InqDisCalAddsAndSubtractsDistances()
        Using s As New HostSession(Lines, "Points", "0,0", "3,4", "", "Subtract", "Between", "31", "2,5", "3,5", "")
            InqCmdUtils.DistCalculator()
            Assert.Contains("DS> Running Distance Value: 4.0", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub InqObjCloFindsTheNearestObjectAndSetsLastPoint()
        Using s As New HostSession(Lines, "5,4", "30 31")
            InqCmdUtils.ClosestObject()
            Assert.Contains("DS> Closest Object: 1.0", s.Output)
            Assert.Equal(New Point3d(5, 5, 0), CType(Bricscad.ApplicationServices.Application.GetSystemVariable("LASTPOINT"), Point3d))
            SupExtEditor.DrawClear(SupExtEditor.ActEdt) ' the command leaves its markers drawn
        End Using
    End Sub

    <Fact>
    Public Sub InqRecLstListsTheRectangleSizes()
        ' Rectangle 32 is 4 x 3, which gives an area of 12 and a perimeter of 14.
        Using s As New HostSession(Lines, "32", "No", "List")
            InqCmdUtils.RectangleList()
            Assert.Contains("12.000", s.Output)
            Assert.Contains("14.000", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub InqColPtsNumbersThePickedPointsAndListsThem()
        ' Numbering starts at 5, so the two picks become 5 and 6; the empty answer ends picking
        ' before List.
        Using s As New HostSession({}, "5", "1,2", "3,4", "", "List")
            InqCmdUtils.CollectPoints()
            Assert.Contains("5", s.Output)
            Assert.Contains("6", s.Output)
            Assert.Contains("3.0", s.Output)
        End Using
    End Sub
    ''' A control of a dialog by its field name (the designer declares them Friend).

    Private Shared Function Cells(grid As DataGridView) As List(Of String)
        ' Each row becomes its cell values joined by "|". Convert.ToString turns an empty
        ' (Nothing) cell into an empty string, so a row always gives one entry per cell.
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) System.Convert.ToString(c.Value)))).ToList()
    End Function

    ''' <summary>
    ''' Both lines carry colour 1 but sit on different layers, 0 and WALL. The circle sets no
    ''' colour.
    ''' </summary>
    Private Shared ReadOnly Colored As String() = {
        "LayerTableRecord|60|2|Name=WALL",
        "Line|30||Layer=0|Color=1|StartPoint=0,0,0|EndPoint=10,0,0",
        "Line|31||Layer=WALL|Color=1|StartPoint=0,5,0|EndPoint=10,5,0",
        "Circle|33||Layer=WALL|Center=0,0,0|Radius=2"}

    <Fact>
    Public Sub InqColUseListsEachColourWithTheLayersUsingIt()
        Using s As New HostSession(Colored)
            Using f As New InqColorsUsed()
                f.Show()
                Dim rows = Cells(Ctl(Of DataGridView)(f, "PrcGrd"))
                Assert.Equal(1, rows.Count)
                ' The single row is colour 1, listing both layers that use it.
                Assert.Contains("0,WALL", rows(0))
                f.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub InqDotNetListsTheLoadedAssemblies()
        Using s As New HostSession({})
            Using f As New InqDotNet()
                f.Show()
                Dim rows = Cells(Ctl(Of DataGridView)(f, "DisGrd"))
                ' The test assembly's process has ToolPac loaded, so its file name must head one
                ' row.
                Assert.Contains(rows, Function(r) r.StartsWith("ToolPac.dll|"))
                f.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub InqDwgStaCountsTheObjectsOfTheLayoutByType()
        Using s As New HostSession(Colored)
            Using f As New InqDwgStatus()
                f.Show()
                Dim rows = Cells(Ctl(Of DataGridView)(f, "PrcGrd"))
                ' Colored holds two lines and one circle, and each type is counted in its own row.
                Assert.Contains("2|Line", rows)
                Assert.Contains("1|Circle", rows)
                f.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub InqDwgStaCountsTheNamedViewsOfTheDrawing()
        Using s As New HostSession(Colored)
            Using f As New InqDwgStatus()
                f.Show()
                Dim sym = Ctl(Of ToolStripButton)(f, "IncSym")
                sym.Checked = False
                sym.PerformClick()
                ' The drawing defines no named views, so the row reads 0 once symbol tables are
                ' included.
                Assert.Contains("0|Named Views", Cells(Ctl(Of DataGridView)(f, "PrcGrd")))
                sym.Checked = False
                f.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub InqGrdLstTabulatesThePropertiesOfTheSelectedType()
        Using s As New HostSession(Colored, "30 31 33")
            Using f As New InqGridList()
                f.Show()
                Ctl(Of ToolStripButton)(f, "SelObj").PerformClick()
                Dim types = Ctl(Of ToolStripComboBox)(f, "ObjTyp")
                Assert.Equal({"Circle", "Line"}, types.Items.Cast(Of String)().ToArray())
                types.SelectedIndex = 1
                Dim grid = Ctl(Of DataGridView)(f, "PrcGrd")
                Assert.Equal(2, grid.Rows.Count)
                Assert.Equal("10,5,0", System.Convert.ToString(grid.Rows(1).Cells("EndPoint").Value))
                f.Close()
            End Using
        End Using
    End Sub
    <Fact>
    Public Sub InqPntCloListsEachInsertByTagWithItsDistanceToTheLine()
        Dim dwg = Lines.Concat({
            "BlockTableRecord|40|1|Name=MARK",
            "BlockReference|50||Layer=0|BlockTableRecord=40|Position=2,3,0|ScaleX=1|ScaleY=1|ScaleZ=1",
            "AttributeReference|51|50|Layer=0|Tag=NUM|TextString=A|Position=2,3,0|Height=1",
            "BlockReference|52||Layer=0|BlockTableRecord=40|Position=6,-1.5,0|ScaleX=1|ScaleY=1|ScaleZ=1",
            "AttributeReference|53|52|Layer=0|Tag=NUM|TextString=B|Position=6,-1.5,0|Height=1"}).ToArray()
        Using s As New HostSession(dwg, "30", "50 52", "List")
            InqCmdUtils.ClosestTo()
            Assert.Contains("A  3.0000  2.0000  3.0000   0.0000", s.Output)
            Assert.Contains("B  1.5000  6.0000  -1.5000  0.0000", s.Output)
        End Using
    End Sub
End Class
