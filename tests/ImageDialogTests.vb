Imports System.Drawing
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Image and inquiry commands whose dialogs are driven as a user would, files made by the test.
Public Class ImageDialogTests

    ''' Writes a w x h image, red with its last column blue, into the session's folder.
    Private Shared Function Picture(s As HostSession, name As String, w As Integer, h As Integer, Optional format As Imaging.ImageFormat = Nothing) As String
        ' Writes into the session folder, so the file goes when the session's folder is deleted.
        ' The blue last column marks where the image's right edge ends up after binding, turning
        ' or splitting: a 4 x 2 picture has red columns 0 to 2 and a blue column 3.
        Dim file = Path.Combine(s.Folder, name)
        Using bmp As New Bitmap(w, h)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.Red)
                g.FillRectangle(Brushes.Blue, w - 1, 0, 1, h)
            End Using
            ' A format of Nothing saves as PNG. The name's extension does not pick the format, so
            ' callers that name a .tif or .jpg file also pass the matching format.
            bmp.Save(file, If(format, Imaging.ImageFormat.Png))
        End Using
        Return file
    End Function

    ''' Places the image file in model space at origin, size units wide, under its dictionary key.
    Private Shared Function PlaceImage(s As HostSession, file As String, key As String, origin As Point3d, size As Double) As ObjectId
        ' Everything is added in one transaction and committed at the end; the image and its
        ' definition appear together in the drawing.
        Using tr = s.Database.TransactionManager.StartTransaction()
            Dim dict = DirectCast(tr.GetObject(RasterImageDef.CreateImageDictionary(s.Database), OpenMode.ForWrite), DBDictionary)
            Dim def As New RasterImageDef() With {.SourceFileName = file}
            ' Loading the definition from the file fills def.Size, which sets the image's height
            ' below.
            def.Load()
            ' The key is the name under which the image dictionary holds the definition; the
            ' binding tests expect it as the name of the resulting block.
            Dim defId = dict.SetAt(key, def)
            tr.AddNewlyCreatedDBObject(def, True)
            Dim img As New RasterImage() With {.ImageDefId = defId}
            ' Height keeps the picture's aspect: a 4 x 2 picture placed 10 wide gets axes (10,0,0)
            ' and (0,5,0), so one pixel is 2.5 units.
            img.SetOrientation(origin, New Vector3d(size, 0, 0), New Vector3d(0, size * def.Size.Y / def.Size.X, 0))
            ' The new image's id is returned so that a test can check afterwards whether the
            ' command erased it.
            Dim id = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), OpenMode.ForWrite), BlockTableRecord).AppendEntity(img)
            tr.AddNewlyCreatedDBObject(img, True)
            tr.Commit()
            Return id
        End Using
    End Function

    ''' The entities of a block (model space when name is Nothing) of type T.
    Private Shared Function Entities(Of T As Entity)(db As Database, Optional name As String = Nothing) As List(Of T)
        Using tr = db.TransactionManager.StartTransaction()
            Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            ' A name of Nothing falls back to the model space record; any other name must be a
            ' block already in the table.
            Dim btr = DirectCast(tr.GetObject(bt(If(name, BlockTableRecord.ModelSpace)), OpenMode.ForRead), BlockTableRecord)
            ' Objects of other types are dropped, so a block holding lines and inserts yields only
            ' the type asked for.
            Return btr.Cast(Of ObjectId)().Select(Function(o) tr.GetObject(o, OpenMode.ForRead)).OfType(Of T)().ToList()
        End Using
    End Function

    ''' A control of a dialog by its field name (the designers declare them Friend or Public).

    Private Shared Sub Click(form As Object, name As String, ParamArray answers As String())
        ' The click runs inside RunAnswering so that a file dialog the button opens takes the
        ' given answers. PerformClick is called late-bound on Object, so one helper serves a
        ' Button and a tool strip item alike.
        DialogAnswers.RunAnswering(Sub() Ctl(Of Object)(form, name).PerformClick(), answers)
    End Sub

    ''' <summary>
    ''' The handle in hexadecimal, the form in which a test feeds an object to a selection prompt on
    ''' standard input.
    ''' </summary>
    Private Shared Function Hex(id As ObjectId) As String
        Return id.Handle.Value.ToString("X")
    End Function

    ''' <summary>
    ''' A 4 x 2 picture becomes three cells: the six red pixels merge into one cell at 0,0 scaled 3
    ''' x 2, while the blue column stays as two 1 x 1 cells at 3,0 and 3,-1, so rows run down in
    ''' negative Y.
    ''' </summary>
    <Fact>
    Public Sub ImgBndBlkBuildsABlockOfMergedPixelCells()
        Using s As New HostSession({})
            Dim file = Picture(s, "pix.png", 4, 2)
            Using f As New ImgBindSng()
                f.Show()
                Click(f, "ImgOpn", file)
                ' Here the method list is a tool strip combo box, unlike the plain ComboBox of the
                ' multiple-image form.
                Ctl(Of ToolStripComboBox)(f, "OptMth").SelectedIndex = 0
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            Assert.Contains("Block Complete: 3 Objects", s.Output)
            Dim cells = Entities(Of BlockReference)(s.Database, "pix").Select(Function(r) $"{r.Position.X},{r.Position.Y} {r.ScaleFactors.X}x{r.ScaleFactors.Y} {r.Color.Blue}").ToList()
            Assert.Equal({"0,0 3x2 0", "3,0 1x1 255", "3,-1 1x1 255"}, cells)
        End Using
    End Sub

    ''' <summary>
    ''' The placed image is erased and replaced by one insert at its origin. The scale is 10 units
    ''' over 4 pixels, 2.5, and the block holds the same three cells as above.
    ''' </summary>
    <Fact>
    Public Sub ImgBndMulTurnsEachImageIntoAnInsertOfItsPixelBlock()
        Using s As New HostSession({})
            Dim id = PlaceImage(s, Picture(s, "tile.png", 4, 2), "tile", New Point3d(5, 5, 0), 10)
            Using f As New ImgBindMul()
                f.Show()
                ' The form starts with every image definition of the drawing selected.
                Assert.Equal({"tile"}, Ctl(Of ListBox)(f, "DefLst").SelectedItems.Cast(Of String)().ToArray())
                Ctl(Of ComboBox)(f, "OptMth").SelectedIndex = 0
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            Assert.True(id.IsErased)
            Dim ins = Entities(Of BlockReference)(s.Database).Single()
            Assert.Equal("tile", ins.Name)
            Assert.Equal(New Point3d(5, 5, 0), ins.Position)
            Assert.Equal(2.5, ins.ScaleFactors.X, 6)
            Assert.Equal(3, Entities(Of BlockReference)(s.Database, "tile").Count)
        End Using
    End Sub

    ' ImgBndMul: the Tolerance list offers the tolerances 0 to 128 and nothing else
    <Fact>
    Public Sub ImgBndMulOffersOnlyTolerancesInTheToleranceList()
        ' Both resources are disposed at the end, the form before the session that opened the
        ' drawing.
        Using s As New HostSession({}), f As New ImgBindMul()
            f.Show()
            ' Range(0, 129) yields 0 through 128, 129 entries. Items are compared by their text,
            ' whatever their type.
            Assert.Equal(Enumerable.Range(0, 129).Select(Function(i) CStr(i)), Ctl(Of ComboBox)(f, "ColTol").Items.Cast(Of Object)().Select(Function(o) CStr(o)))
        End Using
    End Sub

    ' ImgBndMul: an image turned clockwise gives an insert turned the same way
    <Fact>
    Public Sub ImgBndMulTurnsTheInsertAsTheImageIsTurned()
        Using s As New HostSession({})
            Dim id = PlaceImage(s, Picture(s, "tile.png", 4, 2), "tile", New Point3d(5, 5, 0), 10)
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' The U axis now points down (0,-10,0) and V points right: the picture is turned a
                ' quarter turn clockwise, which the insert must show as 1.5 pi radians.
                DirectCast(tr.GetObject(id, OpenMode.ForWrite), RasterImage).SetOrientation(New Point3d(5, 5, 0), New Vector3d(0, -10, 0), New Vector3d(5, 0, 0))
                tr.Commit()
            End Using
            Using f As New ImgBindMul()
                f.Show()
                Ctl(Of ComboBox)(f, "OptMth").SelectedIndex = 0
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            Assert.Equal(1.5 * Math.PI, Entities(Of BlockReference)(s.Database).Single().Rotation, 6)
        End Using
    End Sub

    ' ImgBndMul: an image whose file is gone is skipped, and the other images are still bound
    <Fact>
    Public Sub ImgBndMulSkipsAnImageWhoseFileIsGone()
        ' The file exists while its definition is loaded and placed, and is deleted only
        ' afterwards, so the drawing still refers to it.
        Using s As New HostSession({})
            Dim gone = Picture(s, "gone.png", 4, 2)
            Dim goneId = PlaceImage(s, gone, "gone", New Point3d(0, 0, 0), 10)
            Dim id = PlaceImage(s, Picture(s, "tile.png", 4, 2), "tile", New Point3d(5, 5, 0), 10)
            IO.File.Delete(gone)
            Using f As New ImgBindMul()
                f.Show()
                ' The image whose file is gone is still listed and selected; skipping it is left
                ' to the Accept step.
                Assert.Equal(2, Ctl(Of ListBox)(f, "DefLst").SelectedItems.Count)
                Ctl(Of ComboBox)(f, "OptMth").SelectedIndex = 0
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            Assert.False(goneId.IsErased)
            Assert.True(id.IsErased)
            Assert.Equal("tile", Entities(Of BlockReference)(s.Database).Single().Name)
        End Using
    End Sub

    ''' <summary>
    ''' An 8 x 4 TIFF page is listed as page 01. Inserted at 10,20 with scale 0.5, its X axis is 8 x
    ''' 0.5 = 4 units long, and the page is written as a PNG named after the source and page.
    ''' </summary>
    <Fact>
    Public Sub ImgFaxInsWritesEachPageAndInsertsItScaled()
        Using s As New HostSession({})
            Dim fax = Picture(s, "fax.tif", 8, 4, Imaging.ImageFormat.Tiff)
            Using f As New ImgFax()
                f.Show()
                Click(f, "FilLod", fax)
                Assert.Equal({"01: 8 x 4"}, f.PagLst.Items.Cast(Of String)().ToArray())
                ' These controls are reached as members of the form directly rather than through
                ' Ctl.
                f.InsHor.Text = "10" : f.InsVer.Text = "20" : f.InsScl.Text = "0.5"
                f.InsSelected.PerformClick()
                f.Close()
            End Using
            Dim img = Entities(Of RasterImage)(s.Database).Single()
            Assert.Equal(New Point3d(10, 20, 0), img.Orientation.Origin)
            Assert.Equal(4.0, img.Orientation.Xaxis.Length, 6)
            Assert.True(IO.File.Exists(Path.Combine(s.Folder, "fax-01.png")))
        End Using
    End Sub

    ''' <summary>
    ''' The 20 x 10 picture's blue column is x = 19. Turned clockwise, the picture is 10 x 20 and
    ''' that column becomes the bottom row, so pixel (5,19) is blue. Saving over the file leaves the
    ''' old one as edit.png.bak.
    ''' </summary>
    <Fact>
    Public Sub ImgPikEdtTurnsThePickedImageAndSavesItWithABackup()
        Using s As New HostSession({})
            Dim file = Picture(s, "edit.png", 20, 10)
            Dim id = PlaceImage(s, file, "edit", Point3d.Origin, 10)
            ' The session's answers are replaced by the image's handle, which the pick tool reads
            ' as the selected object; Dispose restores the original input afterwards.
            Console.SetIn(New StringReader(Hex(id) & vbLf))
            Using f As New ImgEditor()
                f.Show()
                Ctl(Of ToolStripButton)(f, "ImgPik").PerformClick()
                Ctl(Of ToolStripMenuItem)(f, "MnuClk").PerformClick()
                Click(f, "ImgSav", file)
                f.Close()
            End Using
            Using saved As New Bitmap(file)
                Assert.Equal(New Size(10, 20), saved.Size)
                Assert.Equal(Color.Blue.ToArgb(), saved.GetPixel(5, 19).ToArgb())
            End Using
            Assert.True(IO.File.Exists(file & ".bak"))
        End Using
    End Sub

    ''' <summary>
    ''' The split lines found for the 20 x 10 picture are listed with five-digit positions, H at 5
    ''' and V at 10. Each tile is saved beside the picture, named by its row and column.
    ''' </summary>
    <Fact>
    Public Sub ImgSplMulCutsTheImageIntoTilesAtTheSplitLines()
        Using s As New HostSession({})
            Dim file = Picture(s, "big.png", 20, 10)
            Using f As New ImgSplit()
                f.Show()
                Click(f, "FilOpn", file)
                Ctl(Of ToolStripButton)(f, "AppSpl").PerformClick()
                Assert.Equal({"H:00005", "V:00010"}, Ctl(Of ListBox)(f, "SplLst").Items.Cast(Of String)().ToArray())
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            Using part As New Bitmap(Path.Combine(s.Folder, "big (R02-C02).png"))
                ' The test expects this tile to be 9 x 4, with its top-right pixel from the blue
                ' column.
                Assert.Equal(New Size(9, 4), part.Size)
                Assert.Equal(Color.Blue.ToArgb(), part.GetPixel(8, 0).ToArgb())
            End Using
        End Using
    End Sub

    ''' A 20 x 10 image with a world file: pixels 0.5 units, top-left pixel centre at 100,205.
    Private Shared Function WorldImage(s As HostSession) As String
        ' World file lines are pixel width, two rotation terms, negative pixel height and the
        ' centre of the top-left pixel. The lower-left corner is then 100 - 0.25 = 99.75 and 205 +
        ' 0.25 - 10 x 0.5 = 200.25.
        Dim file = Picture(s, "site.png", 20, 10)
        IO.File.WriteAllLines(Path.Combine(s.Folder, "site.pgw"), {"0.5", "0", "0", "-0.5", "100", "205"})
        Return file
    End Function

    ''' <summary>
    ''' The session's "Yes" answers the command's prompt. The axes sum to (10,5,0), 20 and 10 pixels
    ''' at 0.5 units each.
    ''' </summary>
    <Fact>
    Public Sub ImgWldInsPlacesTheImageByItsWorldFile()
        Using s As New HostSession({}, "Yes")
            DialogAnswers.RunAnswering(AddressOf ImgCmdUtils.WorldInsert, WorldImage(s))
            Assert.Contains("DS> Total of (1) images inserted", s.Output)
            Dim img = Entities(Of RasterImage)(s.Database).Single()
            Assert.True(img.Orientation.Origin.IsEqualTo(New Point3d(99.75, 200.25, 0)), img.Orientation.Origin.ToString())
            Assert.Equal(New Vector3d(10, 5, 0), img.Orientation.Xaxis + img.Orientation.Yaxis)
        End Using
    End Sub

    <Fact>
    Public Sub ImgWldKeyWritesADrawingHoldingTheImageByItsWorldFile()
        Using s As New HostSession({})
            DialogAnswers.RunAnswering(AddressOf ImgCmdUtils.WorldMakeDwgs, WorldImage(s))
            Assert.Contains("DS> Total of (1) drawings created from world files.", s.Output)
            ' The written drawing is read into a separate database with no document, disposed at
            ' the end of its block, so the open session is untouched.
            Using db As New Database(False, True)
                db.ReadDwgFile(Path.Combine(s.Folder, "site.dwg"), FileShare.Read, False, "")
                Dim img = Entities(Of RasterImage)(db).Single()
                Assert.True(img.Orientation.Origin.IsEqualTo(New Point3d(99.75, 200.25, 0)), img.Orientation.Origin.ToString())
            End Using
        End Using
    End Sub

    ' ImgWldKey: an image that can't be read is reported and the next file is still done
    <Fact>
    Public Sub ImgWldKeyGoesOnPastAnImageThatCantBeRead()
        ' The answer lists two files separated by "|", which RunAnswering sets as the dialog's
        ' file names. The bad file comes first, so the good one can be processed only if the
        ' command goes on past the failure.
        Using s As New HostSession({})
            Dim bad = Path.Combine(s.Folder, "bad.png")
            IO.File.WriteAllText(bad, "not an image")
            IO.File.WriteAllLines(Path.Combine(s.Folder, "bad.pgw"), {"0.5", "0", "0", "-0.5", "100", "205"})
            DialogAnswers.RunAnswering(AddressOf ImgCmdUtils.WorldMakeDwgs, bad & "|" & WorldImage(s))
            Assert.Contains("DS> Total of (1) drawings created from world files.", s.Output)
            Assert.True(IO.File.Exists(Path.Combine(s.Folder, "site.dwg")))
            Assert.False(IO.File.Exists(Path.Combine(s.Folder, "bad.dwg")))
        End Using
    End Sub

    <Fact>
    Public Sub ImgLnkBroShowsTheImageLinkedToTheObjectUnderTheCursor()
        ' The drawing line gives a line with handle 70 and an empty owner. The prompt answer 5,0
        ' lies on that line, so the point read later falls on it.
        Using s As New HostSession({"Line|70||StartPoint=0,0,0|EndPoint=10,0,0"}, "5,0")
            Picture(s, "linked.png", 6, 3)
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' Handle &H70 is the "70" of the drawing line, which shows that handles are
                ' written there in hexadecimal. The link holds a bare file name.
                DirectCast(tr.GetObject(s.Database.GetObjectId(False, New Handle(&H70), 0), OpenMode.ForWrite), Entity).Hyperlinks.Add(New HyperLink With {.Name = "linked.png"})
                tr.Commit()
            End Using
            Using pal As New Bricscad.Windows.PaletteSet("ImgLnkBro", Guid.NewGuid())
                Dim browse As New ImgBrowse
                pal.Add("ImageBrowse", browse)
                pal.Visible = True
                ' Reading a point plays the cursor moving over the line, which the palette follows
                ' to show the linked image.
                s.Document.Editor.GetPoint("Move the cursor: ")
                Assert.EndsWith("linked.png", Ctl(Of ToolStripStatusLabel)(browse, "FilLbl").Text) ' relative to the drawing's folder
                Assert.Equal(New Size(6, 3), Ctl(Of PictureBox)(browse, "PicBox").Image.Size)
                pal.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub InqProPrpSaysTheEngineLacksIt()
        ' No session is opened here. The message box is recorded as its title, ": ", then its
        ' text, so the check expects a "ToolPac" titled box whose text starts with the engine
        ' message.
        Dim seen = DialogAnswers.RunAnswering(AddressOf AppCommands.InqProPrp)
        Assert.Contains(seen, Function(m) m.StartsWith("ToolPac: CAD engine does not support this function."))
    End Sub

    ''' Writes a plot-style table as the host stores it: a 60-byte header, then the zlib-packed text.
    Private Shared Function StyleTable(folder As String, name As String, description As String, endStyle As Integer) As String
        ' One style, number 0 named Color_1; only the description and end style vary from table to
        ' table.
        Dim text = "plot_style{" & vbLf & " 0{" & vbLf & "  localized_name=""Color_1""" & vbLf & "  description=""" & description & """" & vbLf &
            "  color=-1" & vbLf & "  color_policy=1" & vbLf & "  physical_pen_number=3" & vbLf & "  end_style=" & endStyle & vbLf &
            "  join_style=1" & vbLf & "  fill_style=64" & vbLf & "  lineweight=0" & vbLf & " }" & vbLf & "}" & vbLf
        Dim file = Path.Combine(folder, name)
        ' Sixty zero bytes stand before the stream that the Ionic zlib library packs from the
        ' text.
        IO.File.WriteAllBytes(file, New Byte(59) {}.Concat(Ionic.Zlib.ZlibStream.CompressString(text)).ToArray())
        Return file
    End Function

    ''' The host's plot-styles folder (under ROAMABLEROOTPREFIX), made if missing; the test's tables are removed afterwards.
    Private Shared Sub WithStyleFolder(job As Action(Of String), ParamArray names As String())
        Dim folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Plotters", "Plot Styles")
        Directory.CreateDirectory(folder)
        ' The named tables are deleted in Finally, even when the job throws; the folder itself
        ' stays. With no names, nothing is deleted.
        Try
            job(folder)
        Finally
            For Each n In names
                IO.File.Delete(Path.Combine(folder, n))
            Next
        End Try
    End Sub

    Private Shared Function Row(grid As DataGridView, index As Integer) As String
        ' Convert.ToString turns a cell value of Nothing into an empty string, so empty cells show
        ' as nothing between two bars.
        Return String.Join("|", grid.Rows(index).Cells.Cast(Of DataGridViewCell)().Select(Function(c) System.Convert.ToString(c.Value)))
    End Function

    <Fact>
    Public Sub InqPstLstListsTheStylesOfTheChosenTable()
        Using s As New HostSession({})
            WithStyleFolder(Sub(folder)
                                StyleTable(folder, "t2test.stb", "first", 2)
                                Using f As New InqPstList()
                                    f.Show()
                                    Dim list = Ctl(Of ToolStripComboBox)(f, "FndLst")
                                    ' Selecting the table by its file name is what loads its
                                    ' styles into the grid.
                                    list.SelectedIndex = list.Items.IndexOf("t2test.stb")
                                    Assert.Equal("███|Color_1|███|ByObject|On|Off|3|?|?|?|?|ByObject|Round|Bevel|Solid|first", Row(Ctl(Of DataGridView)(f, "PrcGrd"), 0))
                                    f.Close()
                                End Using
                            End Sub, "t2test.stb")
        End Using
    End Sub

    <Fact>
    Public Sub InqPstCmpSetsTheStylesOfTwoTablesSideBySide()
        Using s As New HostSession({})
            WithStyleFolder(Sub(folder)
                                StyleTable(folder, "t2one.ctb", "first", 2)
                                StyleTable(folder, "t2two.ctb", "second", 3)
                                Using f As New InqPstComp()
                                    f.Show()
                                    ' Each entry names a list and the table it selects, split at
                                    ' "|".
                                    For Each side In {"PriLst|t2one.ctb", "SecLst|t2two.ctb"}
                                        Dim list = Ctl(Of ToolStripComboBox)(f, side.Split("|"c)(0))
                                        list.SelectedIndex = list.Items.IndexOf(side.Split("|"c)(1))
                                    Next
                                    Ctl(Of ToolStripButton)(f, "PrcCmp").PerformClick()
                                    Dim grid = Ctl(Of DataGridView)(f, "PrcGrd")
                                    Assert.StartsWith("000-P|███|Color_1|███|ByObject|", Row(grid, 0))
                                    Assert.EndsWith("|Round|Bevel|Solid|first", Row(grid, 0))
                                    Assert.EndsWith("|Diamond|Bevel|Solid|second", Row(grid, 1))
                                    f.Close()
                                End Using
                            End Sub, "t2one.ctb", "t2two.ctb")
        End Using
    End Sub
    <Fact>
    Public Sub InqPstCmpComparesNothingBeforeATableIsChosen()
        Using s As New HostSession({})
            WithStyleFolder(Sub(folder)
                                Using f As New InqPstComp()
                                    f.Show()
                                    ' the message asking for the tables is closed
                                    RunAnswering(Sub() Ctl(Of ToolStripButton)(f, "PrcCmp").PerformClick(), Sub(w) If w IsNot f Then w.Close())
                                    f.Close()
                                End Using
                            End Sub)
        End Using
    End Sub
    <Fact>
    Public Sub ImgCapInsSplitsTheDrawingExtentsIntoViewSizedTiles()
        Using s As New HostSession({"Line|70||StartPoint=0,0,0|EndPoint=250,100,0"})
            Using f As New ImgCaptureIns()
                f.Show()
                ' The expected values are worked from whatever view size the form shows, so the
                ' check does not depend on its default.
                Dim w = CDbl(Ctl(Of TextBox)(f, "VueWid").Text), h = CDbl(Ctl(Of TextBox)(f, "VueHgt").Text)
                ' Fix truncates and one is always added, so an extent that divides exactly still
                ' gets a further tile: 250 / 50 gives 6 columns.
                Dim rows = Fix(100 / h) + 1, cols = Fix(250 / w) + 1
                Dim want = {rows, cols, -(cols * w - 250) / 2, -(rows * h - 100) / 2}
                Dim got = {"ResRow", "ResCol", "ResLLX", "ResLLY"}.Select(Function(n) CDbl(Ctl(Of TextBox)(f, n).Text)).ToArray()
                For i = 0 To 3
                    Assert.Equal(want(i), got(i), 9)
                Next
                f.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ImgExiEdtLoadsAnUntaggedImageOffersTheFieldsAndSavesWithABackup()
        Using s As New HostSession({})
            Dim file = Picture(s, "photo.jpg", 8, 4, Imaging.ImageFormat.Jpeg)
            Using f As New ImgExifEditor()
                f.Show()
                Click(f, "TbrLod", file)
                Assert.Contains("ImageDescription", Ctl(Of ListBox)(f, "FldLst").Items.Cast(Of String)())
                Assert.Equal("8x4", Ctl(Of Label)(f, "SngDim").Text)
                Click(f, "TbrSav", file)
                f.Close()
            End Using
            Assert.True(IO.File.Exists(Path.Combine(s.Folder, "photo.bak")))
        End Using
    End Sub
End Class
