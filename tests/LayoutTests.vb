Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports ToolPac

''' The layout panel, the SVG export and the flatten and scale commands, each through its
''' command or panel as AppCommands calls it behind the licence gate, on the input that showed the fault.
Public Class LayoutTests

    <Fact>
    Public Sub LyoMgrDiaKeepsItsGridTrueAfterARefusedRenameAndAReorder()
        Using s As New HostSession({})
            LayoutManager.Current.CreateLayout("Plan")
            Using pal As New Bricscad.Windows.PaletteSet("LyoMgrDia", Guid.NewGuid()), mgr As New LyoManager()
                pal.Add("LyoMgrDia", mgr)
                pal.Visible = True
                System.Windows.Forms.Application.DoEvents()
                Dim grd = Ctl(Of DataGridView)(mgr, "PrcGrd")
                ' The name cell of "Plan" edited to empty text: the rename is refused.
                Dim hidden = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
                mgr.GetType().GetMethod("PrcGrd_CellBeginEdit", hidden).Invoke(mgr, {grd, New DataGridViewCellCancelEventArgs(2, 1)})
                grd(2, 1).Value = ""
                mgr.GetType().GetMethod("PrcGrd_CellEndEdit", hidden).Invoke(mgr, {grd, New DataGridViewCellEventArgs(2, 1)})
                For i = 1 To 5
                    System.Windows.Forms.Application.DoEvents()
                    Threading.Thread.Sleep(50)
                Next
                Ctl(Of ToolStripItem)(mgr, "LstSel").PerformClick()
                Ctl(Of ToolStripItem)(mgr, "OrdMup").PerformClick()
                Assert.Equal({"Layout1|False", "Plan|False"}, grd.Rows.Cast(Of DataGridViewRow)().Select(Function(r) $"{r.Cells(2).Value}|{r.Cells(0).Value}"))
                ' Copy reads the first ticked layout, and the reorder left none ticked.
                Assert.False(Ctl(Of ToolStripItem)(mgr, "CreCpy").Enabled)
                pal.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ExpGraFilDrawsLongArcsTurnedEllipsesAndOpenBulgedPolylinesAsInTheDrawing()
        Using s As New HostSession({"Arc|30||Layer=0|Center=0,0,0|Radius=5|StartAngle=0|EndAngle=4.71238898038469",
                                    "Ellipse|31||Layer=0|Center=20,0,0|MajorAxis=0,4,0|RadiusRatio=0.5",
                                    "Polyline|32||Layer=0|Points=30,0;40,0;50,0|Bulges=0;2;0"}, "30 31 32", "1")
            Dim svg = Path.Combine(s.Folder, "out.svg")
            RunAnswering(AddressOf MiscCmdUtils.SvgExport, svg)
            Dim text = File.ReadAllText(svg)
            ' Three quarters of a circle, and a bulge of 2, take the large arc.
            Assert.Contains("A 5.000 5.000 0 1 0 ", text)
            Assert.Contains("A 6.250 6.250 0 1 ", text)
            Assert.Contains("rx=""4.000"" ry=""2.000"" transform=""rotate(-90.000 ", text)
            ' The open polyline has its two segments and none back to its start.
            Dim bulged = text.Split({vbLf}, StringSplitOptions.None).Single(Function(l) l.Contains("A 6.250"))
            Assert.Equal(1, bulged.Split({" L "}, StringSplitOptions.None).Length - 1)
            Assert.DoesNotContain(" Z", bulged)
        End Using
    End Sub

    <Fact>
    Public Sub ObjModFltFlattensRightJustifiedText()
        Using s As New HostSession({"DBText|60||Layer=0|TextString=Hi|Position=0,0,5|AlignmentPoint=10,0,5|HorizontalMode=TextRight"}, "60", "No", "0")
            ObjCmdUtils.Flatten()
            Dim t = Obj(Of DBText)(s.Database, &H60)
            Assert.Equal({0.0, 0.0}, {t.Position.Z, t.AlignmentPoint.Z})
        End Using
    End Sub

    <Fact>
    Public Sub ObjSclXyzScalesAPolylinesElevationAboutTheBasePoint()
        Using s As New HostSession({"Polyline|60||Layer=0|Points=0,0;10,0|Bulges=0;0|Elevation=5"}, "60", "0,0,1", "2", "3", "2")
            ObjCmdUtils.ScaleXYZ()
            ' 1 + (5 - 1) * 2
            Assert.Equal(9.0, Obj(Of Polyline)(s.Database, &H60).Elevation, 9)
        End Using
    End Sub
End Class
