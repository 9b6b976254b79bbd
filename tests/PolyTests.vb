Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Nudge, path, PDF import and polyline editing jobs with input that they refuse or must keep apart.
Public Class PolyTests

    ''' <summary>
    ''' A flat square surface with handle 90, its four corners at ±100 in X and Y and Z = 0, so the
    ''' Z = 0 plane is the only place a figure can cross it.
    ''' </summary>
    Private Shared ReadOnly Plate As String = "Surface|90||Vertices=-100,-100,0;100,-100,0;100,100,0;-100,100,0|FaceArray=4;0;1;2;3"

    ''' <summary>
    ''' Skips erased entities so that, after a command replaces figures, only what is still live in
    ''' model space is counted.
    ''' </summary>
    Private Shared Function Made(Of T As Entity)(s As HostSession) As List(Of T)
        Return DrawingObjects.ModelSpace(s.Database).OfType(Of T)().Where(Function(e) Not e.IsErased).ToList()
    End Function

    ''' <summary>
    ''' Joins the Z of every vertex from SupExtFigures.GetData with spaces, so a flat three-vertex
    ''' figure reads "0 0 0".
    ''' </summary>
    Private Shared Function Zs(e As Entity) As String
        Return String.Join(" ", SupExtFigures.GetData(e).Select(Function(v) v.Point.Z))
    End Function

    <Fact>
    Public Sub ObjNudMovMovesNothingForADistanceOrAngleThatIsNoNumber()
        Using s As New HostSession({"Line|41||Layer=0|StartPoint=0,5,0|EndPoint=10,5,0"}, "41")
            Using f As New ObjNudge()
                f.Show()
                Ctl(Of Button)(f, "SelObj").PerformClick()
                ' Each bad text is followed by the button that uses it: "abc" as distance with
                ' BRT, then "abc" as angle with RotCtr.
                Ctl(Of TextBox)(f, "RelDis").Text = "abc"
                Ctl(Of Button)(f, "BRT").PerformClick()
                Ctl(Of TextBox)(f, "RotAng").Text = "abc"
                Ctl(Of Button)(f, "RotCtr").PerformClick()
                ' Valid values are put back before the form is disposed, so only the two clicks
                ' above ran with text that is no number.
                Ctl(Of TextBox)(f, "RelDis").Text = "0.1" : Ctl(Of TextBox)(f, "RotAng").Text = "1.0"
            End Using
            Dim l = DrawingObjects.Obj(Of Line)(s.Database, &H41)
            Assert.Equal({New Point3d(0, 5, 0), New Point3d(10, 5, 0)}, {l.StartPoint, l.EndPoint})
        End Using
    End Sub

    <Fact>
    Public Sub PthGrdElvRefusesAPickOffTheFigureVertices()
        ' One answer set runs the Elevations mode and one runs the Plane mode. In both, the pick
        ' 50,10 lies between the vertices at X = 40 and X = 60, so each run has to be refused.
        For Each answers In {({"70", "Elevations", "10,10", "50,10", "100", "104"}), ({"70", "Plane", "10,10", "50,10", "0,0", "10,0", "1"})}
            Using s As New HostSession({"Polyline3d|70||Positions=10,10,0;40,10,0;60,10,0"}, answers)
                PathCmdUtils.Grade()
                Assert.Contains("One or more picks were not on figure vertices", s.Output)
                ' All three Z values still at zero shows that the refused run changed no vertex.
                Assert.Equal("0 0 0", Zs(DrawingObjects.Obj(Of Polyline3d)(s.Database, &H70)))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub PthBrkOptBreaksEachFigureOnlyWhereItCrossesTheSurface()
        Using s As New HostSession({Plate, "Line|60||StartPoint=0,0,-10|EndPoint=20,0,10", "Line|61||StartPoint=0,20,-10|EndPoint=40,20,10"}, "60 61", "Surface", "90")
            PathCmdUtils.Break()
            Dim ends = Made(Of Line)(s).Where(Function(l) l.StartPoint.Y = 20).Select(Function(l) l.StartPoint.X & "-" & l.EndPoint.X).OrderBy(Function(t) t)
            Assert.Equal({"0-20", "20-40"}, ends)
        End Using
    End Sub

    <Fact>
    Public Sub PthVtxWedCountsOnlyTheWeededFiguresInItsReport()
        ' The polyline's four collinear points can lose an interior point, while the line's two
        ' end points are not in the report.
        Using s As New HostSession({"Line|50||StartPoint=0,20,0|EndPoint=10,20,0", "Polyline|60||Points=0,0;5,0;10,0;15,0|Bulges=0;0;0;0"}, "50 60", "1", "0.1", "100")
            PathCmdUtils.Weed()
            ' 4 to 3 is the polyline alone, and (4 − 3) / 4 = 25%.
            Assert.Contains("Weeded 4 vertices to 3 vertices ... 25.0% Reduction", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub ImpPdfFilKeepsTheViewWhenNoPageGivesObjects()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"})
            Dim pdf = Path.Combine(s.Folder, "blank.pdf")
            Using doc As New PdfSharp.Pdf.PdfDocument()
                ' A single blank page, so processing has no objects to extract.
                doc.AddPage()
                doc.Save(pdf)
            End Using
            ' The view centre is kept so it can be compared after a run that has Zoom Extents
            ' switched on.
            Dim view = Bricscad.ApplicationServices.Application.GetSystemVariable("VIEWCTR")
            ' Set before the manager is built.
            AppSupport.FrmOpt = "TabIns"
            Using f As New PdfManager()
                f.Show()
                RunAnswering(Sub() Ctl(Of Button)(f, "FilLod").PerformClick(), pdf)
                f.ZomExt.Checked = True : f.ClsCom.Checked = False
                ' The texts that RunAnswering returns are joined so that the message can be found
                ' among them.
                Assert.Contains("No Objects Extracted", String.Join(" ", RunAnswering(Sub() Ctl(Of Button)(f, "Process").PerformClick())))
            End Using
            Assert.Equal(view, Bricscad.ApplicationServices.Application.GetSystemVariable("VIEWCTR"))
        End Using
    End Sub

    <Fact>
    Public Sub ImpPdfFilJoinsNoImagesThatAGapKeepsApart()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"})
            Dim pdf = Path.Combine(s.Folder, "tiles.pdf")
            Using doc As New PdfSharp.Pdf.PdfDocument()
                Using g = PdfSharp.Drawing.XGraphics.FromPdfPage(doc.AddPage())
                    ' Images of 50 units are placed at X = 10 and X = 100, so they cover 10–60 and
                    ' 100–150 with a 40-unit gap. Each pixel gets a different red (10 or 100), so
                    ' the two JPEG files differ.
                    For Each x In {10, 100}
                        Dim jpg = Path.Combine(s.Folder, x & ".jpg")
                        Using bmp As New Drawing.Bitmap(20, 20)
                            bmp.SetPixel(0, 0, Drawing.Color.FromArgb(x, 0, 0))
                            bmp.Save(jpg, Drawing.Imaging.ImageFormat.Jpeg)
                        End Using
                        g.DrawImage(PdfSharp.Drawing.XImage.FromFile(jpg), x, 10, 50, 50)
                    Next
                End Using
                doc.Save(pdf)
            End Using
            AppSupport.FrmOpt = "TabIns"
            Using f As New PdfManager()
                f.Show()
                RunAnswering(Sub() Ctl(Of Button)(f, "FilLod").PerformClick(), pdf)
                f.ImpImg.Checked = True : f.ImgCon.Checked = True : f.ImgOcr.Checked = False : f.ImgVec.Checked = False
                f.InsExp.Checked = False : f.ClsCom.Checked = False : f.TotPix.Text = "0"
                RunAnswering(Sub() Ctl(Of Button)(f, "Process").PerformClick())
                f.ImgCon.Checked = False
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' Single() requires that processing made exactly one block reference in model
                ' space.
                Dim ref = DrawingObjects.ModelSpace(s.Database).OfType(Of BlockReference)().Single()
                Dim blk As BlockTableRecord = tr.GetObject(ref.BlockTableRecord, OpenMode.ForRead)
                ' The length of each raster image's X axis is its placed width. Two widths of 50
                ' mean the images stayed apart and were not merged into one 140-unit image.
                Dim widths = blk.Cast(Of ObjectId)().Select(Function(i) tr.GetObject(i, OpenMode.ForRead)).OfType(Of RasterImage)().Select(Function(r) Math.Round(r.Orientation.Xaxis.Length, 6))
                Assert.Equal({50.0, 50.0}, widths)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub PlnEdtDiaRefusesToSaveAnElevationThatIsNoNumber()
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;10,5|Bulges=0;0;0|Elevation=2"}, "60")
            Using f As New PolyEditor()
                f.Show()
                ' Lets the shown form handle its pending messages before the load button is
                ' clicked.
                Application.DoEvents()
                Ctl(Of ToolStripButton)(f, "PlnLod").PerformClick()
                Ctl(Of ToolStripTextBox)(f, "ElvFld").Text = "abc"
                Assert.Contains("Invalid Elevation", String.Join(" ", RunAnswering(Sub() Ctl(Of ToolStripButton)(f, "PlnSav").PerformClick())))
            End Using
            ' Compared to 9 digits, the elevation has to still be the 2 it was drawn with.
            Assert.Equal(2.0, DrawingObjects.Obj(Of Polyline)(s.Database, &H60).Elevation, 9)
        End Using
    End Sub

End Class
