Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports ToolPac

''' Report commands that show their HTML report in a WebBrowser: each runs its command body (behind the licence
''' gate) on input written here, a user sets the dialog and generates, and the report file is read back.
Public Class ReportTests

    ''' <summary>
    ''' Fixed path in the temp folder that every report test shares. Report deletes it before each
    ''' run, so a file found there later can only have come from the current run.
    ''' </summary>
    Private Shared ReadOnly ReportFile As String = IO.Path.GetTempPath() & "tempfile.htm"

    ''' A dialog's control or menu item (its designer fields are Friend).

    ''' Runs job (a command body that opens the report dialog of type T), answering its file dialogs. Once the dialog
    ''' shows (its second timer tick, so its Load has ended), act does what the user does; when the report file is
    ''' written, it is read and the dialog closed (after some 12 s at most). Returns the report's rows of cells,
    ''' each as its cell texts joined by spaces.
    Friend Shared Function Report(Of T As Form)(job As Action, act As Action(Of T), ParamArray answers As String()) As List(Of String)
        ' File.Delete raises no error when the file is absent, so this works on a first run.
        IO.File.Delete(ReportFile)
        ' These locals are captured by the tick callback below and persist across its calls: html
        ' holds the result, ticks counts only calls made for a form of type T, acted marks that
        ' the user's steps have finished, and failure carries any exception out of them.
        Dim html As String = "", ticks As Integer = 0, acted As Boolean = False, failure As Exception = Nothing
        DialogAnswers.RunAnswering(job, Sub(f)
                                            ' Any other form that opens beside the report dialog
                                            ' is closed at once, so it cannot block the modal
                                            ' loop, and it does not advance the tick count.
                                            If TypeOf f IsNot T Then
                                                f.Close()
                                                Return
                                            End If
                                            ticks += 1
                                            If ticks = 2 Then
                                                ' BeginInvoke posts act to the form's message loop
                                                ' and returns at once. The steps run after this
                                                ' callback ends, so later ticks still fire and can
                                                ' notice the written file.
                                                f.BeginInvoke(Sub()
                                                                  Try
                                                                      act(DirectCast(f, T))
                                                                  Catch ex As Exception
                                                                      ' An exception raised on the dialog's message loop
                                                                      ' would not reach the caller, so it is stored here
                                                                      ' and rethrown once the dialog has closed.
                                                                      failure = ex
                                                                  End Try
                                                                  ' acted is set even when act threw. The failure test
                                                                  ' below then closes the dialog on the next tick.
                                                                  acted = True
                                                              End Sub)
                                            ElseIf acted AndAlso IO.File.Exists(ReportFile) OrElse failure IsNot Nothing OrElse ticks > 40 Then
                                                ' On a failure or timeout the file may not exist.
                                                ' html then stays empty and the method returns an
                                                ' empty list.
                                                If IO.File.Exists(ReportFile) Then html = IO.File.ReadAllText(ReportFile)
                                                ' Closing the T form ends its modal loop, which lets
                                                ' job, and so RunAnswering, return.
                                                f.Close()
                                            End If
                                        End Sub, answers)
        ' Wraps the failure so the test reports the user's steps as the cause, with the original
        ' exception kept as the inner one.
        If failure IsNot Nothing Then Throw New Exception("The user's steps failed", failure)
        ' Splits the page at each <tr> and drops the text before the first one. In each row every
        ' <td> cell's inner tags are stripped, &nbsp; becomes a space, and entities are decoded
        ' and trimmed; the cells are then joined by spaces. For example,
        ' <tr><td><b>SITE</b></td><td>Resolved&nbsp;</td> gives "SITE Resolved". Rows that have no
        ' <td> text, such as heading rows, are dropped.
        Return Regex.Split(html, "<tr>").Skip(1).Select(
            Function(r) String.Join(" ", Regex.Matches(r, "<td[^>]*>(.*?)</td>").Cast(Of Match)().Select(
                Function(m) Net.WebUtility.HtmlDecode(Regex.Replace(m.Groups(1).Value, "<[^>]*>", "").Replace("&nbsp;", " ")).Trim()))).
            Where(Function(r) r <> "").ToList()
    End Function

    <Fact>
    Public Sub XrfDatRepListsEachXrefWithItsStatusAndInsertCount()
        ' Records take the form type|handle|owner|properties, with handles in hex (40 is opened
        ' below as &H40). SITE is inserted twice and GRID once, which gives the insert counts 2
        ' and 1. GRID's path points to a folder that does not exist.
        Using s As New HostSession({"BlockTableRecord|40|1|Name=SITE|PathName=site.dwg", "BlockTableRecord|42|1|Name=GRID|PathName=nowhere\\grid.dwg",
                                    "BlockReference|50||Layer=0|BlockTableRecord=40|Position=0,0,0",
                                    "BlockReference|51||Layer=0|BlockTableRecord=40|Position=9,0,0",
                                    "BlockReference|52||Layer=0|BlockTableRecord=42|Position=0,0,0"})
            Dim site = IO.Path.Combine(s.Folder, "site.dwg")
            ' The xref drawing is written in the same record form the session uses, so SITE can be
            ' found and resolved.
            IO.File.WriteAllLines(site, {"Line|30||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"})
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' Sets SITE's path to the full path of the file just written, so SITE resolves
                ' while GRID stays unresolved.
                DirectCast(tr.GetObject(s.Database.GetObjectId(False, New Handle(&H40), 0), OpenMode.ForWrite), BlockTableRecord).PathName = site
                tr.Commit()
            End Using
            ' No user steps are needed, because the report is produced without them. Report simply
            ' waits for the file to appear.
            Dim rows = Report(Of XrefReport)(Sub() Bricscad.ApplicationServices.Application.ShowModalDialog(New XrefReport()), Sub(f) Return)
            ' Only the first four words of each row are compared (name, status, kind and count),
            ' because each row's path follows them.
            Assert.Equal({"GRID FileNotFound Attach 1", "SITE Resolved Attach 2"}, rows.Select(Function(r) String.Join(" ", r.Split(" "c).Take(4))))
            ' The resolved xref's row ends with the full path set above.
            Assert.EndsWith(site, rows(1))
        End Using
    End Sub

    <Fact>
    Public Sub DwgCatGenListsEachDrawingOfTheChosenFolderWithVersionAndSize()
        Using s As New HostSession({})
            Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(s.Folder, "cat")).FullName
            ' The file starts with a six-character version code and is padded to 2048 bytes (6 +
            ' 2042). The expected row shows it as 2013 and 2KB.
            IO.File.WriteAllText(IO.Path.Combine(dir, "a.dwg"), "AC1027" & New String("x"c, 2042))
            ' b.dwg has no version header, which is why its row shows ??? where a version would
            ' appear.
            IO.File.WriteAllLines(IO.Path.Combine(dir, "b.dwg"), {"Line|30||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"})
            Dim day As New Date(2020, 3, 4, 5, 6, 7)
            ' A fixed write time makes a's date and time cells predictable. They are formatted
            ' with the current culture's short date ("d") and short time ("t").
            IO.File.SetLastWriteTime(IO.Path.Combine(dir, "a.dwg"), day)
            Dim rows = Report(Of DwgCatalog)(Sub() Bricscad.ApplicationServices.Application.ShowModalDialog(New DwgCatalog()),
                Sub(f)
                    ' the user opens the folder's parents in the tree and picks it, sets the columns, and selects all files
                    Dim tree = Ctl(Of TreeView)(Ctl(Of SupCtlDirTree)(f, "DirTre"), "FolTre")
                    ' Builds the list of folders from the root down to dir.
                    ' TreeNodeCollection.Find matches on a node's Name, so the tree's node names
                    ' are expected to be full paths.
                    Dim chain As New List(Of String), d = New IO.DirectoryInfo(dir)
                    While d IsNot Nothing
                        chain.Insert(0, d.FullName) : d = d.Parent
                    End While
                    ' Expands every ancestor except dir itself, top down, so dir's node is looked
                    ' up the way a user would reach it.
                    For Each p In chain.Take(chain.Count - 1)
                        tree.Nodes.Find(p, True).First().Expand()
                    Next
                    tree.SelectedNode = tree.Nodes.Find(dir, True).First()
                    ' Every option item is set, not only the four named ones. This leaves the
                    ' columns at exactly version, size, date and time, whatever was saved before.
                    For Each item As ToolStripMenuItem In Ctl(Of ToolStripDropDownButton)(f, "OptMnu").DropDownItems.OfType(Of ToolStripMenuItem)()
                        item.Checked = {"ShoVer", "ShoSiz", "ShoDat", "ShoTim"}.Contains(item.Name)
                    Next
                    Ctl(Of ToolStripComboBox)(f, "ColCnt").Text = "1"
                    Ctl(Of ToolStripButton)(f, "FilAll").PerformClick()
                End Sub)
            ' Rows are sorted so that order does not matter. b's row is cut to eight characters
            ' because its date and time are those of the test run.
            Assert.Equal({"a 2013 2KB " & day.ToString("d") & " " & day.ToString("t"), "b ??? KB"}, rows.Select(Function(r) If(r.StartsWith("b "), r.Substring(0, 8), r)).OrderBy(Function(r) r))
        End Using
    End Sub

    <Fact>
    Public Sub ImgCatGenListsEachChosenImageWithItsPixelsAndBitDepth()
        Using s As New HostSession({})
            Dim a = IO.Path.Combine(s.Folder, "a.png"), b = IO.Path.Combine(s.Folder, "b.png")
            ' A Bitmap made without a pixel format is 32 bits per pixel ARGB, which is what the
            ' expected "30x20 32bit" reflects.
            Using bmp As New Drawing.Bitmap(30, 20)
                bmp.Save(a, Drawing.Imaging.ImageFormat.Png)
            End Using
            ' Both images are small enough that their size shows as 0KB.
            Using bmp As New Drawing.Bitmap(8, 5, Drawing.Imaging.PixelFormat.Format24bppRgb)
                bmp.Save(b, Drawing.Imaging.ImageFormat.Png)
            End Using
            Dim day As New Date(2020, 3, 4, 5, 6, 7)
            IO.File.SetLastWriteTime(a, day)
            ' The answer "a|b" is what the file dialog returns for the add step, so both images
            ' are chosen at once.
            Dim rows = Report(Of ImgCatalog)(Sub() Bricscad.ApplicationServices.Application.ShowModalDialog(New ImgCatalog()),
                Sub(f)
                    For Each item As ToolStripMenuItem In Ctl(Of ToolStripDropDownButton)(f, "OptMnu").DropDownItems.OfType(Of ToolStripMenuItem)()
                        item.Checked = {"ShoSiz", "ShoDat", "ShoDim", "ShoBit"}.Contains(item.Name)
                    Next
                    ' New, Add and Gen are clicked in that order. The list is started, filled
                    ' through the answered file dialog, and then the report is generated.
                    Ctl(Of ToolStripButton)(f, "PrcNew").PerformClick()
                    Ctl(Of ToolStripButton)(f, "PrcAdd").PerformClick()
                    Ctl(Of ToolStripButton)(f, "PrcGen").PerformClick()
                End Sub, a & "|" & b)
            ' Only a has a fixed write time, so b's row is compared up to "b.png 0KB" and its
            ' trailing dimension and depth are checked separately.
            Assert.Equal({"a.png 0KB " & day.ToString("d") & " 30x20 32bit", "b.png 0KB"}, rows.Select(Function(r) If(r.StartsWith("b"), r.Substring(0, 9), r)))
            Assert.EndsWith(" 8x5 24bit", rows(1))
        End Using
    End Sub

    ' ImgCatGen with Preview on, the same image added twice: listed once, its preview cell holding the picture alone
    <Fact>
    Public Sub ImgCatGenListsAnImageAddedTwiceOnceWithItsPreview()
        Using s As New HostSession({})
            Dim a = IO.Path.Combine(s.Folder, "a.png")
            Using bmp As New Drawing.Bitmap(30, 20)
                bmp.Save(a, Drawing.Imaging.ImageFormat.Png)
            End Using
            ' The same path is given twice in one answer, so Add receives a duplicate.
            Dim rows = Report(Of ImgCatalog)(Sub() Bricscad.ApplicationServices.Application.ShowModalDialog(New ImgCatalog()),
                Sub(f)
                    For Each item As ToolStripMenuItem In Ctl(Of ToolStripDropDownButton)(f, "OptMnu").DropDownItems.OfType(Of ToolStripMenuItem)()
                        ' With only preview and dimensions checked, the row has name, preview and
                        ' size cells. The preview cell's image tag is stripped to empty text,
                        ' which adds just a space at the row's edge that Trim removes.
                        item.Checked = {"ShoBmp", "ShoDim"}.Contains(item.Name)
                    Next
                    Ctl(Of ToolStripButton)(f, "PrcNew").PerformClick()
                    Ctl(Of ToolStripButton)(f, "PrcAdd").PerformClick()
                    Ctl(Of ToolStripButton)(f, "PrcGen").PerformClick()
                End Sub, a & "|" & a)
            Assert.Equal({"a.png 30x20"}, rows.Select(Function(r) r.Trim()))
        End Using
    End Sub

    <Fact>
    Public Sub InqDetLstListsThePropertiesOfTheSelectedObject()
        ' A line from 1,1 to 4,5 spans 3 by 4, so its length is 5.
        Using s As New HostSession({"Line|30||Layer=0|StartPoint=1,1,0|EndPoint=4,5,0"})
            Dim rows = Report(Of InqDetailList)(Sub() Bricscad.ApplicationServices.Application.ShowModalDialog(New InqDetailList()),
                Sub(f)
                    ' the user picks a while after the dialog hides; shown again, it is activated and builds its report
                    Console.SetIn(New TypedLater(500, "30"))
                    Ctl(Of ToolStripButton)(f, "ObjSel").PerformClick()
                End Sub)
            ' The report's first row names the object's type. The later rows are "property :
            ' value" pairs.
            Assert.Equal("Line", rows(0))
            Assert.Contains("Length : 5", rows)
            Assert.Contains("StartPoint : 1,1,0", rows)
            Assert.Contains("EndPoint : 4,5,0", rows)
        End Using
    End Sub

    ''' <summary>
    ''' The test passes if changing the size raises nothing while no object has been picked.
    ''' </summary>
    <Fact>
    Public Sub InqDetLstTakesAnotherSizeBeforeAnyObjectIsPicked()
        Using s As New HostSession({})
            Using f As New InqDetailList()
                f.Show()
                Dim size = Ctl(Of ToolStripComboBox)(f, "HtmSiz")
                ' Moves to the next size, wrapping to the first with Mod. For example, with 3
                ' items index 2 becomes 0, and with no selection (-1) the index becomes 0.
                size.SelectedIndex = (size.SelectedIndex + 1) Mod size.Items.Count
                f.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DimStyRepSendsItsReportAsMTextToThePickedCorner()
        ' The answer "10,20" is the corner the MText is placed at. Arch sets only DIMASZ, so the
        ' other column shows the Standard style's value.
        Using s As New HostSession({"DimStyleTableRecord|60|9|Name=Arch|Dimasz=0.25"}, "10,20")
            ' The dialog runs on a thread of its own: where Mono's WebBrowser has no engine, the dialog's wait for its
            ' page never ends, and the test fails instead of holding the run.
            Dim failure As Exception = Nothing
            Dim dialog As New Threading.Thread(Sub()
                                                   Try
                                                       ' The returned rows are not used. What matters is
                                                       ' the MText that the TbrMtx button writes into the
                                                       ' drawing.
                                                       Report(Of DimReport)(Sub() Bricscad.ApplicationServices.Application.ShowModalDialog(New DimReport()),
                                                           Sub(f) Ctl(Of ToolStripButton)(Ctl(Of CtlDataReport)(f, "DatRep"), "TbrMtx").PerformClick())
                                                   Catch ex As Exception
                                                       failure = ex
                                                   End Try
                                               End Sub) With {.IsBackground = True}
            ' The thread is marked as background, so a dialog that never closes cannot keep the
            ' test process alive after the Join times out.
            dialog.Start()
            Assert.True(dialog.Join(60000), "the report's page never finished loading")
            ' Rethrows on the test thread, where xUnit records it.
            If failure IsNot Nothing Then Throw failure
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ms As BlockTableRecord = tr.GetObject(s.Database.CurrentSpaceId, OpenMode.ForRead)
                ' Single requires exactly one MText in the current space after the run.
                Dim text = ms.Cast(Of ObjectId)().Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of MText)().Single()
                Assert.Equal(New Teigha.Geometry.Point3d(10, 20, 0), text.Location)
                ' one paragraph a row of the report, its cells apart by tabs
                Dim lines = text.Contents.Replace(" ", "").Split({"\P"}, StringSplitOptions.None)
                ' Spaces are removed before the split, so cells are compared without their
                ' padding. This row holds the column heads: Arch and Standard.
                Assert.Contains("Variable" & vbTab & "Arch" & vbTab & "Standard", lines)
                Assert.Contains("DIMASZ" & vbTab & "0.25" & vbTab & "0.18", lines)
            End Using
        End Using
    End Sub

End Class
