Imports System.Drawing
Imports System.Text.RegularExpressions
Imports Teigha.DatabaseServices
Imports ToolPac

''' Images, imports and inquiries, each through its command as AppCommands calls it behind the licence gate.
Public Class ImageInquiryTests

    ''' <summary>
    ''' The picture's top half is red and its bottom half blue (the fill covers rows 10 to 19), so a
    ''' half turn must swap them. A left-right mirror would leave red at the top, and pixel (10,4)
    ''' would then fail the blue check.
    ''' </summary>
    <Fact>
    Public Sub ImgBatPrcTurnsTheImageWithoutMirroringIt()
        Using s As New HostSession({})
            Dim file = Path.Combine(s.Folder, "top.png")
            Using bmp As New Bitmap(20, 20)
                Using g = Graphics.FromImage(bmp)
                    g.Clear(Color.Red)
                    g.FillRectangle(Brushes.Blue, 0, 10, 20, 10)
                End Using
                bmp.Save(file, Imaging.ImageFormat.Png)
            End Using
            Using f As New ImgProcessor()
                f.Show()
                f.PrcLst.Items.Add(file)
                f.RotApp.Checked = True
                f.RotVal.Text = "180"
                ' The result is read back from the same path, so the test expects the processor to
                ' rewrite each listed file in place.
                f.StartStop.PerformClick()
                f.Close()
            End Using
            ' turned half a turn, the red top goes to the bottom
            Using result As New Bitmap(file)
                Assert.Equal(Color.Blue.ToArgb(), result.GetPixel(10, 4).ToArgb())
                Assert.Equal(Color.Red.ToArgb(), result.GetPixel(10, 15).ToArgb())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ImpGraFilReadsEachSubpathOfAnSvgPathAndACircleWrittenWithADoubleSpace()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"}, "100,50")
            Dim svg = Path.Combine(s.Folder, "marks.svg")
            ' The double space between the cx and cy attributes of the circle is deliberate. The
            ' path holds two relative subpaths, each closed by z.
            File.WriteAllText(svg, "<svg xmlns=""http://www.w3.org/2000/svg""><circle cx=""50""  cy=""50"" r=""5"" />" &
                              "<path d=""m0,0 h10 v-5 z m20,0 h5 v-5 z"" /></svg>")
            ' SVG's y axis points down, so the expected polylines are flipped. In the first
            ' subpath, v-5 from (10,0) becomes vertex (10,5). After the first z closes back to
            ' (0,0), the relative m20,0 starts the second subpath at (20,0), then h5 reaches
            ' (25,0) and v-5 reaches (25,5).
            RunAnswering(Sub() Run("ImpCmdUtils", "VectorBlock"), svg)
            ' The drawing's existing Line stays a Line, so the only block reference is the one
            ' holding the imported geometry.
            Dim ref = ModelSpace(s.Database).OfType(Of BlockReference)().Single()
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ents = DirectCast(tr.GetObject(ref.BlockTableRecord, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)().
                    Select(Function(o) tr.GetObject(o, OpenMode.ForRead)).ToList()
                Assert.Single(ents.OfType(Of Circle)())
                ' the second subpath starts 20 to the right of where the first one closed
                Assert.Equal({"0,0 10,0 10,5 True", "20,0 25,0 25,5 True"}, ents.OfType(Of Polyline)().Select(
                    Function(p) String.Join(" ", Enumerable.Range(0, p.NumberOfVertices).Select(Function(i) p.GetPoint2dAt(i).X & "," & p.GetPoint2dAt(i).Y)) & " " & p.Closed))
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Handle 30 is a 10-unit line along the X axis; handle 32 is a closed 4 by 3 rectangle whose
    ''' first edge runs from (0,0) to (4,0).
    ''' </summary>
    Private Shared ReadOnly LineAndBox As String() = {
        "Line|30||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0",
        "Polyline|32||Layer=0|Points=0,0;4,0;4,3;0,3|Bulges=0;0;0;0|Closed=True"}

    <Fact>
    Public Sub InqDisCalMeasuresPicksBesideTheCurveAndTakesOnlyAPolylineSegment()
        Using s As New HostSession(LineAndBox, "Between", "30", "2,0.5", "5,0.5", "Fragment", "30", "32@4,1.5", "")
            InqCmdUtils.DistCalculator()
            Assert.Contains("Select only polylines !!!", s.Output)
            Assert.Contains("DS> Running Distance Value: 6.0", s.Output)
        End Using
        ' The picks lie 0.2 above and below the line; their projections at x=3.5 and x=1 are 2.5
        ' apart.
        Using s As New HostSession(LineAndBox, "30", "3.5,0.2", "1,-0.2")
            InqCmdUtils.DistOnObject()
            Assert.Contains("DS> Distance Between Points: 2.5", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub InqRecLstListsTheFirstEdgeAsTheWidth()
        ' The first edge, (0,0) to (4,0), gives the 4.00 width and the next edge gives the 3.00
        ' height.
        Using s As New HostSession(LineAndBox, "32", "No", "List")
            InqCmdUtils.RectangleList()
            Assert.Matches(New Regex("0\.0000 +4\.00 +3\.00 +Y"), s.Output)
        End Using
    End Sub

End Class
