Imports System.Drawing
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Image commands: each runs its own code behind the licence gate against a drawing written here
''' holding a small image file made by the test.
Public Class ImageTests

    ''' Writes a w x h PNG into the session's folder and places it in model space at origin, size units wide.
    Private Shared Function AddImage(s As HostSession, name As String, origin As Point3d, size As Double, Optional w As Integer = 20, Optional h As Integer = 10) As ObjectId
        Dim file = Path.Combine(s.Folder, name & ".png")
        Using bmp As New Bitmap(w, h)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.Red)
            End Using
            bmp.Save(file, Imaging.ImageFormat.Png)
        End Using
        Dim db = s.Database
        Using tr = db.TransactionManager.StartTransaction()
            ' The image dictionary is taken from CreateImageDictionary, so the definition can be
            ' stored under the given name.
            Dim dictId = RasterImageDef.CreateImageDictionary(db)
            Dim dict = DirectCast(tr.GetObject(dictId, OpenMode.ForWrite), DBDictionary)
            Dim def As New RasterImageDef() With {.SourceFileName = file}
            ' Load reads the picture file that was just saved, so the definition knows its pixel
            ' size.
            def.Load()
            Dim defId = dict.SetAt(name, def)
            tr.AddNewlyCreatedDBObject(def, True)
            Dim img As New RasterImage()
            img.ImageDefId = defId
            ' The Y axis is scaled by h/w to keep the picture's proportions. With the defaults 20
            ' x 10 and size 10, the axes are (10,0,0) and (0,5,0), so the image covers 10 by 5
            ' units from the origin.
            img.SetOrientation(origin, New Vector3d(size, 0, 0), New Vector3d(0, size * h / w, 0))
            Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForWrite), BlockTableRecord)
            Dim id = ms.AppendEntity(img)
            tr.AddNewlyCreatedDBObject(img, True)
            tr.Commit()
            Return id
        End Using
    End Function

    ''' <summary>
    ''' The entity is opened for reading in its own transaction; callers then read Orientation or
    ''' IsClipped from the returned object.
    ''' </summary>
    Private Shared Function Image(s As HostSession, id As ObjectId) As RasterImage
        Using tr = s.Database.TransactionManager.StartTransaction()
            Return DirectCast(tr.GetObject(id, OpenMode.ForRead), RasterImage)
        End Using
    End Function

    Private Shared Function Hex(id As ObjectId) As String
        ' The handle is written in hexadecimal, the form in which the console answers name an
        ' entity.
        Return id.Handle.Value.ToString("X")
    End Function

    Private Shared Sub Answers(ParamArray lines As String())
        ' Every answer, the last one included, ends with a line feed, so each prompt reads exactly
        ' one line.
        Console.SetIn(New StringReader(String.Join(vbLf, lines) & vbLf))
    End Sub

    <Fact>
    Public Sub ImgAliFltMovesScalesAndTurnsTheImageOntoTheNewPoints()
        Using s As New HostSession({})
            Dim id = AddImage(s, "a", New Point3d(0, 0, 0), 10)
            ' The source pair, (0,0) to (10,0), is 10 long along X. The target pair, (5,5) to
            ' (5,25), is 20 long along Y. So the image is moved to (5,5), scaled by 2 and turned
            ' 90 degrees, and the X axis (10,0,0) becomes (0,20,0).
            Answers("0,0", "10,0", "5,5", "5,25", "No", Hex(id))
            ImgCmdUtils.AlignFloat()
            Dim img = Image(s, id)
            Assert.Equal(New Point3d(5, 5, 0), img.Orientation.Origin)
            Assert.True(img.Orientation.Xaxis.IsEqualTo(New Vector3d(0, 20, 0)), img.Orientation.Xaxis.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub ImgClpBndClipsTheImageToTheBoundaryAndImgGenBndDrawsItBack()
        Using s As New HostSession({"Polyline|70||Points=2,1;8,1;8,4;2,4|Bulges=0;0;0;0|Closed=True"})
            Dim id = AddImage(s, "a", New Point3d(0, 0, 0), 10)
            ' The answers are consumed in order: the image and boundary 70 for BoundClip, then the
            ' image again for BoundGen.
            Answers(Hex(id), "70", Hex(id))
            ImgCmdUtils.BoundClip()
            Assert.True(Image(s, id).IsClipped)
            ImgCmdUtils.BoundGen()
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), OpenMode.ForRead), BlockTableRecord)
                Dim polys = ms.Cast(Of ObjectId)().Select(Function(o) tr.GetObject(o, OpenMode.ForRead)).OfType(Of Polyline)().ToList()
                Assert.Equal(2, polys.Count)
                ' The boundary drawn back is the polyline other than 70. It spans x 2 to 8 and y 1
                ' to 4, which is 6 x 3 = 18, and it starts at the clip's first corner (2,1).
                Dim made = polys.Single(Function(p) p.ObjectId.Handle.Value <> &H70)
                Assert.Equal(18.0, made.Area, 6)
                Assert.True(made.GetPoint2dAt(0).GetDistanceTo(New Point2d(2, 1)) < 0.000001, made.GetPoint2dAt(0).ToString())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ImgLabNamLabelsTheImageWithItsFileAndSize()
        Using s As New HostSession({})
            ' With the default 20 x 10 picture and size 10, the image is 10 by 5 units. The label
            ' is expected to show "10x5" and to sit at the image's centre, (5,2.5).
            Dim id = AddImage(s, "pic", New Point3d(0, 0, 0), 10)
            Answers(Hex(id))
            ImgCmdUtils.InfoLabel()
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), OpenMode.ForRead), BlockTableRecord)
                Dim label = ms.Cast(Of ObjectId)().Select(Function(o) tr.GetObject(o, OpenMode.ForRead)).OfType(Of MText)().Single()
                Assert.Contains("pic.png", label.Contents)
                Assert.Contains("10x5", label.Contents)
                Assert.Equal(New Point3d(5, 2.5, 0), label.Location)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ImgSclRotScalesAndTurnsAboutTheLowerLeftCorner()
        Using s As New HostSession({})
            Dim id = AddImage(s, "a", New Point3d(1, 1, 0), 10)
            ' With the lower left corner as the base, the origin (1,1) stays put. Scale 2 makes
            ' the X axis (20,0,0), and the 90 degree turn makes it (0,20,0).
            Answers(Hex(id), "lowerLeft", "2", "90")
            ImgCmdUtils.ScaleRotate()
            Dim img = Image(s, id)
            Assert.True(img.Orientation.Origin.IsEqualTo(New Point3d(1, 1, 0)), img.Orientation.Origin.ToString())
            Assert.True(img.Orientation.Xaxis.IsEqualTo(New Vector3d(0, 20, 0)), img.Orientation.Xaxis.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub ImgSclIndScalesWidthAndHeightApart()
        Using s As New HostSession({})
            Dim id = AddImage(s, "a", New Point3d(0, 0, 0), 10)
            ' The X factor 3 turns (10,0,0) into (30,0,0); the Y factor 0.5 turns (0,5,0) into
            ' (0,2.5,0).
            Answers(Hex(id), "3", "0.5")
            ImgCmdUtils.ScaleXY()
            Dim img = Image(s, id)
            Assert.Equal(New Vector3d(30, 0, 0), img.Orientation.Xaxis)
            Assert.Equal(New Vector3d(0, 2.5, 0), img.Orientation.Yaxis)
        End Using
    End Sub

    ''' Runs a job while a timer presses the OK button of each dialog it opens.
    Private Shared Sub RunAccepting(job As Action)
        ' A dialog with no OK button is closed instead, so the job never waits on it.
        RunAnswering(job, Sub(f) If f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick() Else f.Close())
    End Sub

    <Fact>
    Public Sub ImgPurDefErasesTheChosenDefinitionAndItsImages()
        Using s As New HostSession({})
            Dim id = AddImage(s, "a", New Point3d(0, 0, 0), 10)
            ' The one image references the one definition, so the count is 1 referenced and 0
            ' orphaned, and the image entity itself is erased.
            RunAccepting(AddressOf ImgCmdUtils.PurgeByDefs)
            Assert.Contains("DS> Total of (1) Referenced, (0) Orphaned Images Removed", s.Output)
            Assert.True(id.IsErased)
        End Using
    End Sub
    <Fact>
    Public Sub ImgFltGeoBringsTheGeometryOverTheImageToTheTop()
        Using s As New HostSession({"Line|70||StartPoint=2,2,0|EndPoint=8,2,0", "Line|71||StartPoint=50,50,0|EndPoint=60,50,0"})
            Dim id = AddImage(s, "a", New Point3d(0, 0, 0), 10)
            Answers(Hex(id))
            ImgCmdUtils.FloatGeo()
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), OpenMode.ForRead), BlockTableRecord)
                Dim order = DirectCast(tr.GetObject(ms.DrawOrderTableId, OpenMode.ForRead), DrawOrderTable).GetFullDrawOrder(0).Cast(Of ObjectId)().Select(Function(o) o.Handle.Value).ToList()
                Assert.Equal(New List(Of Long) From {&H71, id.Handle.Value, &H70}, order)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ImgWldFilWritesTheWorldFileBesideTheImage()
        Using s As New HostSession({})
            ' The 20 pixel picture spans 10 units, so one pixel is 0.5 units; the Y step is -0.5
            ' because rows run downward. The last two lines give the image's upper-left corner: x
            ' 100 and y 200 + 5 = 205.
            Dim id = AddImage(s, "site", New Point3d(100, 200, 0), 10)
            Answers(Hex(id))
            ImgCmdUtils.WorldMakeFile()
            Assert.Contains("DS> Total of (1) world files created.", s.Output)
            ' The file is parsed with the invariant culture because world files are written with
            ' dot decimals.
            Dim lines = File.ReadAllLines(Path.Combine(s.Folder, "site.pgw")).Select(Function(l) Double.Parse(l, Globalization.CultureInfo.InvariantCulture)).ToArray()
            Assert.Equal({0.5, 0, 0, -0.5, 100, 205}, lines)
        End Using
    End Sub

    <Fact>
    Public Sub ImgAppEdtSaysWhenNoEditorIsSetForTheFileType()
        Using s As New HostSession({})
            Dim id = AddImage(s, "a", New Point3d(0, 0, 0), 10)
            Answers(Hex(id))
            ImgCmdUtils.LaunchEditor()
            ' The message names the file's extension in upper case.
            Assert.Contains("DS> No Editor Application Defined For [PNG] Extension !!!", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub ImageCommandsRefuseADrawingWithoutImages()
        Using s As New HostSession({})
            ' An empty drawing is refused before any prompt is read.
            ImgCmdUtils.ScaleXY()
            Assert.Contains("DS> Current Drawing Contains No Images !!!", s.Output)
        End Using
    End Sub
    <Fact>
    Public Sub ImgJoiMulJoinsTheGridOfTilesIntoOneImage()
        Using s As New HostSession({})
            ' The left tile is 20 x 10 pixels and the right tile is 30 x 15, both red. Their place
            ' in the drawing does not matter because the grid is filled by path.
            AddImage(s, "left", Point3d.Origin, 10, 20, 10)
            AddImage(s, "right", Point3d.Origin, 10, 30, 15)
            Using f As New ImgJoin()
                f.Show()
                ' PrcGrd and ResGen are reached through reflection as non-public instance
                ' properties, and TmpBmp as a non-public field.
                Dim grid = DirectCast(GetType(ImgJoin).GetProperty("PrcGrd", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f), System.Windows.Forms.DataGridView)
                grid.Columns.Add("_C01", "C01")
                grid.Columns.Add("_C02", "C02")
                grid.Rows.Add(Path.Combine(s.Folder, "left.png"), Path.Combine(s.Folder, "right.png"))
                DirectCast(GetType(ImgJoin).GetProperty("ResGen", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f), System.Windows.Forms.ToolStripButton).PerformClick()
                Dim joined = DirectCast(GetType(ImgJoin).GetField("TmpBmp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f), Bitmap)
                ' The row joins its tiles side by side: the width is 20 + 30 = 50 and the height
                ' is the taller tile's 15. Pixel (5,12) lies below the 10-row left tile, so it is
                ' white fill; pixel (25,12) falls inside the right tile, so it is red.
                Assert.Equal(New Size(50, 15), joined.Size)
                Assert.Equal(Color.White.ToArgb(), joined.GetPixel(5, 12).ToArgb())
                Assert.Equal(Color.Red.ToArgb(), joined.GetPixel(25, 12).ToArgb())
                f.Close()
            End Using
        End Using
    End Sub
    <Fact>
    Public Sub ImgJoiMulMakesNoImageFromAnEmptyGrid()
        Using s As New HostSession({})
            Using f As New ImgJoin()
                f.Show()
                ' With no rows or columns in the grid, generating must leave TmpBmp as Nothing.
                DirectCast(GetType(ImgJoin).GetProperty("ResGen", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f), System.Windows.Forms.ToolStripButton).PerformClick()
                Assert.Null(GetType(ImgJoin).GetField("TmpBmp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f))
                f.Close()
            End Using
        End Using
    End Sub
    <Fact>
    Public Sub ImgBatPrcScalesAndTurnsTheListedFiles()
        Using s As New HostSession({})
            Dim file = Path.Combine(s.Folder, "half.png")
            ' The left half is red and the right half blue. Scale 2 gives 40 x 20, and the half
            ' turn moves blue to the left, so (5,10) is blue and (35,10) is red.
            Using bmp As New Bitmap(20, 10)
                Using g = Graphics.FromImage(bmp)
                    g.Clear(Color.Red)
                    g.FillRectangle(Brushes.Blue, 10, 0, 10, 10)
                End Using
                bmp.Save(file, Imaging.ImageFormat.Png)
            End Using
            Using f As New ImgProcessor()
                f.Show()
                f.PrcLst.Items.Add(file)
                f.SclApp.Checked = True
                f.SclVal.Text = "2"
                f.RotApp.Checked = True
                f.RotVal.Text = "180"
                f.StartStop.PerformClick()
                f.Close()
            End Using
            Using result As New Bitmap(file)
                Assert.Equal(New Size(40, 20), result.Size)
                Assert.Equal(Color.Blue.ToArgb(), result.GetPixel(5, 10).ToArgb())
                Assert.Equal(Color.Red.ToArgb(), result.GetPixel(35, 10).ToArgb())
            End Using
        End Using
    End Sub
End Class
