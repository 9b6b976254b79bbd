Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Drawing-file and display commands (Dwg*, Dis*), called behind the licence gate as AppCommands calls them.
Public Class DwgTests
    ''' <summary>
    ''' The two lines share the origin, one 10 long on X and one 5 long on Y, with handles 20 and
    ''' 21. ZoomObjects selects them by those handles.
    ''' </summary>
    Private Shared ReadOnly TwoLines As String() = {"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0", "Line|21||Layer=0|StartPoint=0,0,0|EndPoint=0,5,0"}

    ' DwgBakCur / DwgBakAll
    <Fact>
    Public Sub BackupCopiesTheCurrentAndEveryOpenDrawingToTheBackupFolder()
        Using s As New HostSession(TwoLines)
            Dim bak = Path.Combine(s.Folder, "bak")
            Directory.CreateDirectory(bak)
            ' The backup folder comes from this registry value. The next test clears DwgCmdUtils'
            ' private static BakFol as well, since that field can hold a folder from an earlier
            ' read.
            SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "BakFol", bak)
            DwgCmdUtils.BackupCur()
            ' The backup must be an exact copy of the session's drawing, compared as text.
            Assert.Equal(File.ReadAllText(Path.Combine(s.Folder, "test.dwg")), File.ReadAllText(Path.Combine(bak, "test.dwg")))
            ' The first copy is deleted, so the File.Exists check after BackupAll can only pass if
            ' BackupAll writes the file again.
            File.Delete(Path.Combine(bak, "test.dwg"))
            ' ToList takes a snapshot first, because closing documents changes the collection
            ' being walked. Afterwards only the session's drawing is open.
            For Each d In Application.DocumentManager.Cast(Of Document)().Where(Function(x) x IsNot s.Document).ToList()
                d.CloseAndDiscard()
            Next
            DwgCmdUtils.BackupAll()
            Assert.True(File.Exists(Path.Combine(bak, "test.dwg")))
            Assert.Contains("Backing up all open drawings", s.Output)
        End Using
    End Sub

    ' DwgBakAll with a new drawing that was never saved
    <Fact>
    Public Sub BackupAllPassesOverADrawingThatWasNeverSaved()
        Using s As New HostSession(TwoLines)
            Dim bak = Path.Combine(s.Folder, "bak")
            Directory.CreateDirectory(bak)
            SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "BakFol", bak)
            ' BakFol is reached through reflection as a private static field. It is cleared before
            ' and after the run, so no value carries in from an earlier test or out to a later
            ' one.
            Dim cache = GetType(DwgCmdUtils).GetField("BakFol", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
            cache.SetValue(Nothing, "")
            ' Add("") opens a new drawing that has never been saved and so has no file to copy.
            Dim unsaved = Application.DocumentManager.Add("")
            Try
                DwgCmdUtils.BackupAll()
            Finally
                ' The unsaved drawing is closed in Finally, so a throw from BackupAll cannot leave
                ' it open for other tests.
                unsaved.CloseAndDiscard()
                cache.SetValue(Nothing, "")
            End Try
            ' The saved drawing is still backed up, so the unsaved one did not stop BackupAll.
            Assert.True(File.Exists(Path.Combine(bak, "test.dwg")))
        End Using
    End Sub

    ' DwgOpnNxt / DwgOpnPrv
    <Fact>
    Public Sub OpenNextAndPreviousStepThroughTheFolderAndWrap()
        Using s As New HostSession(TwoLines)
            ' The folder now holds a.dwg, test.dwg and z.dwg, which sort in that order around the
            ' current test.dwg.
            File.WriteAllLines(Path.Combine(s.Folder, "a.dwg"), TwoLines)
            File.WriteAllLines(Path.Combine(s.Folder, "z.dwg"), TwoLines)
            ' From test.dwg, one step forward is z.dwg. The next step forward wraps round to
            ' a.dwg, and one step back from a.dwg wraps to z.dwg.
            DwgCmdUtils.OpenMove(1)
            Assert.Equal("z.dwg", Path.GetFileName(Application.DocumentManager.MdiActiveDocument.Name))
            DwgCmdUtils.OpenMove(1)
            Assert.Equal("a.dwg", Path.GetFileName(Application.DocumentManager.MdiActiveDocument.Name))
            DwgCmdUtils.OpenMove(-1)
            Assert.Equal("z.dwg", Path.GetFileName(Application.DocumentManager.MdiActiveDocument.Name))
        End Using
    End Sub

    Private Shared Function Find(Of T As Windows.Forms.Control)(f As Windows.Forms.Form, name As String) As T
        ' The search goes through nested containers. A missing control fails the test with its
        ' name, and when several match, the first one found is used.
        Dim found = f.Controls.Find(name, True)
        Assert.True(found.Length > 0, name & " not on the form")
        Return DirectCast(found(0), T)
    End Function

    ''' Opens the batch processor with only the task named (as the DwgPurFil, DwgLayRen... commands open it), runs body on the
    ''' shown form, then disposes it with the task pages its Load took off the form (left undisposed, Mono's finalizers trip on them).
    Private Shared Sub WithProcess(task As String, body As Action(Of DwgProcess))
        ' FrmOpt has to be set before construction, because the form chooses its task pages from
        ' it while loading.
        AppSupport.FrmOpt = task
        Using f As New DwgProcess()
            ' The pages are captured before Show, because Load takes some of them off TabCon.
            Dim pages = Find(Of Windows.Forms.TabControl)(f, "TabCon").TabPages.Cast(Of Windows.Forms.TabPage)().ToList()
            Try
                f.Show()
                body(f)
            Finally
                For Each p In pages
                    p.Dispose()
                Next
            End Try
        End Using
    End Sub

    ''' Runs the batch processor on one drawing and returns the status it shows for it.
    Private Shared Function RunProcess(task As String, dwg As String, setup As Action(Of DwgProcess)) As String
        ' The status is passed out of the lambda through this local, since WithProcess returns
        ' nothing.
        Dim res As String = Nothing
        WithProcess(task, Sub(f)
                              Find(Of Windows.Forms.CheckBox)(f, "DwgBak").Checked = False
                              setup(f)
                              Dim grid = Find(Of Windows.Forms.DataGridView)(f, "PrcLst")
                              grid.Rows.Add(dwg, "", "", "")
                              Find(Of Windows.Forms.Button)(f, "StartStop").PerformClick()
                              res = CStr(grid.Rows(0).Cells(3).Value)
                          End Sub)
        Return res
    End Function

    ''' <summary>
    ''' The database is returned open; callers own it and dispose it with Using.
    ''' </summary>
    Private Shared Function ReadDrawing(path As String) As Database
        Dim db As New Database(False, True)
        db.ReadDwgFile(path, FileShare.Read, False, "")
        Return db
    End Function

    ' DwgPurFil
    <Fact>
    Public Sub PurgeErasesUnusedLayersOfTheListedDrawingAndSavesIt()
        ' Unused has no entities on it, while Walls carries the line at handle 20. The purge
        ' should remove the first and keep the second.
        Using s As New HostSession({"LayerTableRecord|30|2|Name=Unused", "LayerTableRecord|31|2|Name=Walls", "Line|20||Layer=Walls|StartPoint=0,0,0|EndPoint=10,0,0"})
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            Dim res = RunProcess("Purge", dwg, Sub(f)
                                                   ' Every purge option except PurLay is cleared, so
                                                   ' layers are the only thing the run can erase.
                                                   For Each c In f.Controls.Find("PurTbl", True)(0).Controls.OfType(Of Windows.Forms.CheckBox)()
                                                       c.Checked = (c.Name = "PurLay")
                                                   Next
                                               End Sub)
            Assert.Equal("Processed, Drawing File Updated!", res)
            Using db = ReadDrawing(dwg), tr = db.TransactionManager.StartTransaction()
                Dim lt = DirectCast(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                Assert.False(lt.Has("Unused"))
                Assert.True(lt.Has("Walls"))
            End Using
        End Using
    End Sub

    ' DisVueLyo
    <Fact>
    Public Sub ViewSetLayoutTiesTheSelectedViewsToTheChosenLayout()
        Using s As New HostSession({"ViewTableRecord|40|5|Name=Front|Height=10|Width=20", "ViewTableRecord|41|5|Name=Back|Height=10|Width=20"})
            Using f As New DisVueSetLayout()
                f.Show()
                Dim vues = Find(Of Windows.Forms.ListBox)(f, "VueLst")
                ' Back is listed before Front even though Front is seeded first, so the list is
                ' sorted by name.
                Assert.Equal({"Back", "Front"}, vues.Items.Cast(Of String)().ToArray())
                ' Index 1 is Front, so only that view is tied to the layout, and Back must keep a
                ' null layout.
                vues.SetSelected(1, True)
                Find(Of Windows.Forms.ListBox)(f, "LyoLst").SelectedItem = "Layout1"
                Find(Of Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim vt = DirectCast(tr.GetObject(s.Database.ViewTableId, OpenMode.ForRead), ViewTable)
                Dim front = DirectCast(tr.GetObject(vt("Front"), OpenMode.ForRead), ViewTableRecord)
                Dim back = DirectCast(tr.GetObject(vt("Back"), OpenMode.ForRead), ViewTableRecord)
                Assert.Equal("Layout1", DirectCast(tr.GetObject(front.Layout, OpenMode.ForRead), Layout).LayoutName)
                Assert.True(back.Layout.IsNull)
            End Using
        End Using
    End Sub

    ' DisFltPik
    <Fact>
    Public Sub PickListSetsTheUcsAndFreezesUncheckedLayers()
        ' Office puts its origin at 5,5 and its X axis along world Y. UCS point 1,0,0 therefore
        ' lies at 5,5,0 plus 1 along world Y, which is 5,6,0.
        Using s As New HostSession({"UcsTableRecord|50|6|Name=Office|Origin=5,5,0|XAxis=0,1,0|YAxis=-1,0,0", "LayerTableRecord|30|2|Name=Walls"})
            Using f As New Windows.Forms.Form(), pick As New DisFltPickList()
                f.Controls.Add(pick)
                f.Show()
                Dim opt = Find(Of Windows.Forms.ComboBox)(f, "OptPop")
                opt.Text = "UCS List"
                Dim lst = Find(Of Windows.Forms.ListBox)(f, "LstBox")
                ' *World* comes first, then the named UCS entries.
                Assert.Equal({"*World*", "Office"}, lst.Items.Cast(Of String)().ToArray())
                ' Selecting the entry is enough to set the UCS; no button is pressed before the
                ' check.
                lst.SelectedIndex = 1
                Dim ucs = s.Document.Editor.CurrentUserCoordinateSystem
                Assert.Equal(New Point3d(5, 6, 0), New Point3d(1, 0, 0).TransformBy(ucs))
                ' Switching the option fills ChkBox with the drawing's layers for freezing.
                opt.Text = "Layer Freeze"
                Dim chk = Find(Of Windows.Forms.CheckedListBox)(f, "ChkBox")
                ' Unchecking Walls freezes it straight away, and the transaction after the form
                ' closes confirms it.
                chk.SetItemChecked(chk.Items.IndexOf("Walls"), False)
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim lt = DirectCast(tr.GetObject(s.Database.LayerTableId, OpenMode.ForRead), LayerTable)
                Assert.True(DirectCast(tr.GetObject(lt("Walls"), OpenMode.ForRead), LayerTableRecord).IsFrozen)
            End Using
        End Using
    End Sub

    ' DisFltPik: unchecking the current layer in Layer Freeze
    <Fact>
    Public Sub PickListKeepsTheCurrentLayerThawed()
        Using s As New HostSession({})
            Using f As New Windows.Forms.Form(), pick As New DisFltPickList()
                f.Controls.Add(pick)
                f.Show()
                Find(Of Windows.Forms.ComboBox)(f, "OptPop").Text = "Layer Freeze"
                Dim chk = Find(Of Windows.Forms.CheckedListBox)(f, "ChkBox")
                ' Layer 0 is the current layer of this empty session. The list puts the check
                ' back, so it is never frozen.
                chk.SetItemChecked(chk.Items.IndexOf("0"), False)
                Assert.True(chk.GetItemChecked(chk.Items.IndexOf("0")))
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Assert.False(DirectCast(tr.GetObject(s.Database.Clayer, OpenMode.ForRead), LayerTableRecord).IsFrozen)
            End Using
        End Using
    End Sub

    ' DwgRenSym
    <Fact>
    Public Sub RenameSymbolsRenamesTheLayerInTheListedDrawing()
        Using s As New HostSession({"LayerTableRecord|31|2|Name=Walls", "Line|20||Layer=Walls|StartPoint=0,0,0|EndPoint=10,0,0"})
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            ' A rename row holds the kind, the old name and the new name.
            Dim res = RunProcess("Rename", dwg, Sub(f) Find(Of Windows.Forms.DataGridView)(f, "RenGrd").Rows.Add("Layer", "Walls", "A-Wall"))
            Assert.Equal("Processed, Drawing File Updated!", res)
            Using db = ReadDrawing(dwg), tr = db.TransactionManager.StartTransaction()
                Dim lt = DirectCast(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                Assert.False(lt.Has("Walls"))
                Assert.True(lt.Has("A-Wall"))
                Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForRead), BlockTableRecord)
                ' Model space holds only the one line, and it now reports A-Wall, so the rename
                ' carried its entities over to the new name.
                Assert.Equal("A-Wall", DirectCast(tr.GetObject(ms.Cast(Of ObjectId)().Single(), OpenMode.ForRead), Entity).Layer)
            End Using
        End Using
    End Sub

    ' DwgExtTbl
    <Fact>
    Public Sub ExtractTablesListsTheUcsAndLayersOfTheListedDrawing()
        ' Walls is seeded frozen, so the Layer table in the results has a True to show.
        Using s As New HostSession({"UcsTableRecord|50|6|Name=Office|Origin=5,5,0|XAxis=0,1,0|YAxis=-1,0,0", "LayerTableRecord|31|2|Name=Walls|IsFrozen=True"})
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            WithProcess("Tables", Sub(f)
                Find(Of Windows.Forms.DataGridView)(f, "PrcLst").Rows.Add(dwg, "", "", "")
                Find(Of Windows.Forms.Button)(f, "StartStop").PerformClick()
                ' The Tables run ends with "Read" rather than "Updated", because it only lists the
                ' drawing's tables.
                Assert.Equal("Processed, Drawing File Read!", CStr(Find(Of Windows.Forms.DataGridView)(f, "PrcLst").Rows(0).Cells(3).Value))
                Dim typ = DirectCast(Find(Of Windows.Forms.ToolStrip)(f, "TblBar").Items("TablesObjTyp"), Windows.Forms.ToolStripComboBox)
                Dim grid = Find(Of Windows.Forms.DataGridView)(f, "TablesResGrd")
                ' Setting the combo's text switches TablesResGrd to that table's rows.
                typ.Text = "UCS"
                Assert.Equal("Office", CStr(grid.Rows(0).Cells(0).Value))
                ' The expected text comes from Point3d.ToString itself, so the check holds
                ' whatever format that method produces.
                Assert.Equal(New Point3d(5, 5, 0).ToString(), CStr(grid.Rows(0).Cells(1).Value))
                typ.Text = "Layer"
                Dim walls = grid.Rows.Cast(Of Windows.Forms.DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "Walls")
                ' The third cell of the Walls row shows its frozen flag.
                Assert.Equal("True", CStr(walls.Cells(2).Value))
            End Sub)
        End Using
    End Sub

    ' DwgPrpCpy / DwgPrpPst
    <Fact>
    Public Sub PropertiesCopiedFromOneDrawingPasteIntoAnother()
        Using s As New HostSession(TwoLines)
            ' The builder starts from the drawing's current summary info and replaces only Title
            ' and Author.
            Dim info As New DatabaseSummaryInfoBuilder(s.Database.SummaryInfo) With {.Title = "Site Plan", .Author = "Ann"}
            info.CustomPropertyTable.Add("Client", "North")
            ' The built info has to be assigned back to SummaryInfo before PropsCopy reads it.
            s.Database.SummaryInfo = info.ToDatabaseSummaryInfo()
            DwgCmdUtils.PropsCopy()
            Assert.Contains("Drawing Properties Copied", s.Output)
            ' The assertions show the paste lands in this newly added drawing.
            Dim other = Application.DocumentManager.Add("")
            Using f As New DwgPropsPaste()
                f.Show()
                Find(Of Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            Assert.Equal("Site Plan", other.Database.SummaryInfo.Title)
            Assert.Equal("Ann", other.Database.SummaryInfo.Author)
            Assert.Equal("North", other.Database.SummaryInfo.GetCustomSummaryInfo("Client"))
        End Using
    End Sub

    ' DwgPurBak
    <Fact>
    Public Sub PurgeBackupsListsDrawingsWithABackupAndDeletesTheBackup()
        Using s As New HostSession(TwoLines)
            Dim root = Path.Combine(s.Folder, "jobs")
            Directory.CreateDirectory(root)
            File.WriteAllLines(Path.Combine(root, "a.dwg"), TwoLines)
            ' Only a.dwg gets a backup beside it; b.dwg has none.
            File.WriteAllLines(Path.Combine(root, "a.bak"), TwoLines.Take(1))
            File.WriteAllLines(Path.Combine(root, "b.dwg"), TwoLines)
            Using f As New DwgPurgeBak()
                f.Show()
                ' The root folder is written into the RooTxt label, and SrcFol then searches that
                ' folder.
                Find(Of Windows.Forms.Label)(f, "RooTxt").Text = root
                Find(Of Windows.Forms.Button)(f, "SrcFol").PerformClick()
                Dim grid = Find(Of Windows.Forms.DataGridView)(f, "FilGrd")
                Assert.Equal(3, grid.RowCount)
                ' Rows 0 and 1 are a.dwg and its a.bak, in that order.
                Assert.Equal("a.dwg", CStr(grid("_Name", 0).Value))
                Assert.Equal("a.bak", CStr(grid("_Name", 1).Value))
                ' Accept must delete a.bak and leave both drawings in place.
                Find(Of Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            Assert.False(File.Exists(Path.Combine(root, "a.bak")))
            Assert.True(File.Exists(Path.Combine(root, "a.dwg")))
            Assert.True(File.Exists(Path.Combine(root, "b.dwg")))
        End Using
    End Sub

    ' DwgRenFil
    <Fact>
    Public Sub RenameFilesCopiesEachDrawingUnderTheNameMadeOfItsProperties()
        Using s As New HostSession(TwoLines)
            Dim info As New DatabaseSummaryInfoBuilder(s.Database.SummaryInfo) With {.Title = "Plan", .RevisionNumber = "B"}
            s.Database.SummaryInfo = info.ToDatabaseSummaryInfo()
            Dim job = Path.Combine(s.Folder, "job.dwg")
            ' SaveAs writes the properties into job.dwg, and the rename reads them from that file.
            s.Database.SaveAs(job, DwgVersion.Current)
            Dim target = Path.Combine(s.Folder, "out")
            Directory.CreateDirectory(target)
            Using f As New DwgRename()
                f.Show()
                Find(Of Windows.Forms.RadioButton)(f, "OptPrp").Checked = True
                ' TarCpy makes copies, so job.dwg has to remain where it was.
                Find(Of Windows.Forms.RadioButton)(f, "TarCpy").Checked = True
                Find(Of Windows.Forms.TextBox)(f, "PrpTxt").Text = "[Title]-[Revision]"
                Find(Of Windows.Forms.TextBox)(f, "FolNam").Text = target
                Find(Of Windows.Forms.DataGridView)(f, "PrcLst").Rows.Add(job, "", "", "")
                ' The report then goes to the desktop's opener (xdg-open); a machine without one refuses that last step only.
                Dim ex = Xunit.Record.Exception(Sub() Find(Of Windows.Forms.Button)(f, "Accept").PerformClick())
                ' The click may either succeed or fail with a Win32Exception; any other exception
                ' is printed in the failure message.
                Assert.True(ex Is Nothing OrElse TypeOf ex Is ComponentModel.Win32Exception, ex?.ToString())
            End Using
            Assert.True(File.Exists(Path.Combine(target, "Plan-B.dwg")))
            Assert.True(File.Exists(job))
        End Using
    End Sub

    ' DwgCmpDet
    <Fact>
    Public Sub CompareDetailReportsLayersMissingAddedAndChanged()
        Using s As New HostSession(TwoLines)
            Dim oldDwg = Path.Combine(s.Folder, "old.dwg"), newDwg = Path.Combine(s.Folder, "new.dwg")
            ' The old drawing has Walls and Doors. The new one has Walls frozen and Roof, so each
            ' of the three outcomes appears once.
            File.WriteAllLines(oldDwg, {"LayerTableRecord|30|2|Name=Walls", "LayerTableRecord|31|2|Name=Doors"})
            File.WriteAllLines(newDwg, {"LayerTableRecord|30|2|Name=Walls|IsFrozen=True", "LayerTableRecord|32|2|Name=Roof"})
            Using f As New DwgCompDetail()
                f.Show()
                ' Every check is cleared except ChkLay, so the report can only contain layer rows.
                For Each c In {f.ChkAid, f.ChkBlk, f.ChkDim, f.ChkGrp, f.ChkLyo, f.ChkLtp, f.ChkPcf, f.ChkTxt, f.ChkUcs, f.ChkVar, f.ChkVue, Find(Of Windows.Forms.CheckBox)(f, "ChkObj")}
                    c.Checked = False
                Next
                f.ChkLay.Checked = True
                Find(Of Windows.Forms.TextBox)(f, "OldFil").Text = oldDwg
                Find(Of Windows.Forms.TextBox)(f, "NewFil").Text = newDwg
                f.Accept.PerformClick()
                Dim rows = Find(Of Windows.Forms.DataGridView)(f, "ResGrd").Rows.Cast(Of Windows.Forms.DataGridViewRow)().
                    Select(Function(r) String.Join("|", r.Cells.Cast(Of Windows.Forms.DataGridViewCell)().Select(Function(c) CStr(c.Value)))).ToList()
                ' Each row is joined with "|". A missing layer puts its name in the third cell, a
                ' changed one shows its name with the old and new freeze flags, and an added one
                ' puts its name in the fourth cell.
                Assert.Contains("Layers||Doors||Not Found", rows)
                Assert.Contains("Layers|Walls|False|True|Freeze Varies", rows)
                Assert.Contains("Layers|||Roof|Added", rows)
                ' Exactly three rows means layers that match in both drawings, such as 0, are not
                ' reported.
                Assert.Equal(3, rows.Count)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' DwgCmpDet: a variable that changes from 1 to 2, compared while the thread culture is German.
    ''' </summary>
    <Fact>
    Public Sub CompareDetailReportsAChangedVariableUnderACommaDecimalCulture()
        ' The culture is saved first, so the Finally can put it back for the rest of the test run.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Using s As New HostSession(TwoLines)
            Dim oldDwg = Path.Combine(s.Folder, "old.dwg"), newDwg = Path.Combine(s.Folder, "new.dwg")
            File.WriteAllLines(oldDwg, {"Variables|0|0|LTSCALE=1"})
            File.WriteAllLines(newDwg, {"Variables|0|0|LTSCALE=2"})
            Using f As New DwgCompDetail()
                f.Show()
                ' Every check except ChkVar is cleared, so only variables are compared.
                For Each c In {f.ChkAid, f.ChkBlk, f.ChkDim, f.ChkGrp, f.ChkLay, f.ChkLyo, f.ChkLtp, f.ChkPcf, f.ChkTxt, f.ChkUcs, f.ChkVue, Find(Of Windows.Forms.CheckBox)(f, "ChkObj")}
                    c.Checked = False
                Next
                f.ChkVar.Checked = True
                Find(Of Windows.Forms.TextBox)(f, "OldFil").Text = oldDwg
                Find(Of Windows.Forms.TextBox)(f, "NewFil").Text = newDwg
                Try
                    ' de-DE writes decimals with a comma, and the run must still report LTSCALE as
                    ' changed.
                    Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
                    f.Accept.PerformClick()
                Finally
                    ' The culture is restored even if Accept throws, so later tests are not left
                    ' running in German.
                    Threading.Thread.CurrentThread.CurrentCulture = culture
                End Try
                Dim rows = Find(Of Windows.Forms.DataGridView)(f, "ResGrd").Rows.Cast(Of Windows.Forms.DataGridViewRow)().
                    Select(Function(r) String.Join("|", r.Cells.Cast(Of Windows.Forms.DataGridViewCell)().Select(Function(c) String.Concat(c.Value)))).ToList()
                Assert.Contains("Variables|LTSCALE|1|2|Variable Differs", rows)
            End Using
        End Using
    End Sub

    ' DisOrdLay
    <Fact>
    Public Sub OrderByLayerStoresTheOrderAndBringsTheFirstCheckedLayerToTheTop()
        Using s As New HostSession({"LayerTableRecord|30|2|Name=A", "LayerTableRecord|31|2|Name=B",
                                    "Line|20||Layer=A|StartPoint=0,0,0|EndPoint=10,0,0", "Line|21||Layer=B|StartPoint=0,0,0|EndPoint=0,5,0"})
            Using f As New DisOrderByLayer()
                f.Show()
                Dim bar = Find(Of Windows.Forms.ToolStrip)(f, "OrdBar")
                ' AddNam takes the name Set1, and OrdAdd then adds it to OrdLst.
                bar.Items("AddNam").Text = "Set1"
                DirectCast(bar.Items("OrdAdd"), Windows.Forms.ToolStripButton).PerformClick()
                Find(Of Windows.Forms.ListBox)(f, "OrdLst").SelectedItem = "Set1"
                Dim lays = Find(Of Windows.Forms.CheckedListBox)(f, "LayLst")
                ' A is checked before B, and that is the order the set stores: A first.
                lays.SetItemChecked(lays.Items.IndexOf("A"), True)
                lays.SetItemChecked(lays.Items.IndexOf("B"), True)
                ' OrdSav stores the checked order in the selected set. Accept then writes it and
                ' applies the draw order.
                DirectCast(Find(Of Windows.Forms.ToolStrip)(f, "PrcBar").Items("OrdSav"), Windows.Forms.ToolStripButton).PerformClick()
                Find(Of Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim nod = DirectCast(tr.GetObject(s.Database.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
                Dim sets = DirectCast(tr.GetObject(nod.GetAt("DSDOBYLAYER"), OpenMode.ForRead), DBDictionary)
                Dim rec = DirectCast(tr.GetObject(sets.GetAt("Set1"), OpenMode.ForRead), Xrecord)
                ' The Xrecord under DSDOBYLAYER holds the layer names in their checked order.
                Assert.Equal({"A", "B"}, rec.Data.AsArray().Select(Function(v) CStr(v.Value)).ToArray())
                Dim ms = DirectCast(tr.GetObject(s.Database.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
                Dim dot = DirectCast(tr.GetObject(ms.DrawOrderTableId, OpenMode.ForRead), DrawOrderTable)
                Assert.Equal({&H21L, &H20L}, dot.GetFullDrawOrder(0).Cast(Of ObjectId)().Select(Function(i) i.Handle.Value).ToArray())
            End Using
        End Using
    End Sub

    ' DisOrdLay: a save with no set selected, then another set added
    <Fact>
    Public Sub OrderByLayerSaveWithNoSetSelectedAddsNoNamelessSet()
        Using s As New HostSession(TwoLines)
            Using f As New DisOrderByLayer()
                f.Show()
                Dim bar = Find(Of Windows.Forms.ToolStrip)(f, "OrdBar")
                ' Each pass adds a set and then presses OrdSav with no set selected in OrdLst.
                For Each nam In {"Set1", "Set2"}
                    bar.Items("AddNam").Text = nam
                    DirectCast(bar.Items("OrdAdd"), Windows.Forms.ToolStripButton).PerformClick()
                    DirectCast(Find(Of Windows.Forms.ToolStrip)(f, "PrcBar").Items("OrdSav"), Windows.Forms.ToolStripButton).PerformClick()
                Next
                ' The list ends as exactly Set1 and Set2, so neither save added a nameless entry.
                Assert.Equal({"Set1", "Set2"}, Find(Of Windows.Forms.ListBox)(f, "OrdLst").Items.Cast(Of String)().ToArray())
            End Using
        End Using
    End Sub

    ' DisOrdLay: the old sets converted, then Cancel
    <Fact>
    Public Sub OrderByLayerKeepsTheOldSetsWhenCancelFollowsTheirConversion()
        Using s As New HostSession(TwoLines)
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' A set named Old1 is stored in the older DSDOBYLAY dictionary, inside a committed
                ' transaction.
                SupExtDatabase.XRecordSet(s.Database, "DSDOBYLAY", "Old1", New ResultBuffer(New TypedValue(1000, "2.0"), New TypedValue(1003, "0")))
                tr.Commit()
            End Using
            Using f As New DisOrderByLayer()
                f.Show()
                ' CnvOld lists the old set in OrdLst.
                DirectCast(Find(Of Windows.Forms.ToolStrip)(f, "OrdBar").Items("CnvOld"), Windows.Forms.ToolStripButton).PerformClick()
                Assert.Equal({"Old1"}, Find(Of Windows.Forms.ListBox)(f, "OrdLst").Items.Cast(Of String)().ToArray())
                Find(Of Windows.Forms.Button)(f, "Cancel").PerformClick()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim nod = DirectCast(tr.GetObject(s.Database.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
                ' After Cancel, the old DSDOBYLAY dictionary is still in the root dictionary.
                Assert.True(nod.Contains("DSDOBYLAY"))
            End Using
        End Using
    End Sub

    ' DisOrdLay: a stored set deleted, then OK
    <Fact>
    Public Sub OrderByLayerTakesADeletedSetOutOfTheDrawing()
        Using s As New HostSession(TwoLines)
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' Set1 is stored under DSDOBYLAYER before the form opens, so the form starts with
                ' it listed.
                SupExtDatabase.XRecordSet(s.Database, "DSDOBYLAYER", "Set1", New ResultBuffer(New TypedValue(1003, "0")))
                tr.Commit()
            End Using
            Using f As New DisOrderByLayer()
                f.Show()
                Find(Of Windows.Forms.ListBox)(f, "OrdLst").SelectedItem = "Set1"
                DirectCast(Find(Of Windows.Forms.ToolStrip)(f, "OrdBar").Items("OrdDel"), Windows.Forms.ToolStripButton).PerformClick()
                ' The deletion is written to the drawing when Accept is clicked.
                Find(Of Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim nod = DirectCast(tr.GetObject(s.Database.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
                Dim sets = DirectCast(tr.GetObject(nod.GetAt("DSDOBYLAYER"), OpenMode.ForRead), DBDictionary)
                Assert.False(sets.Contains("Set1"))
            End Using
        End Using
    End Sub

    ' DwgDelObj
    <Fact>
    Public Sub DeleteBlocksErasesTheNamedBlockInsertsAndDefinition()
        Using s As New HostSession({"BlockTableRecord|40|1|Name=Tag", "Circle|41|40|Center=0,0,0|Radius=1",
                                    "BlockReference|50||BlockTableRecord=40|Position=5,5,0", "Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"})
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            Dim res = RunProcess("Delete", dwg, Sub(f)
                                                    f.DelBlkTog.Checked = True
                                                    ' The field gets lowercase "tag", yet block Tag is
                                                    ' removed, so the name match ignores case.
                                                    Find(Of Windows.Forms.TextBox)(f, "DelBlkFld").Text = "tag"
                                                End Sub)
            Assert.Equal("Processed, Drawing File Updated!", res)
            Using db = ReadDrawing(dwg), tr = db.TransactionManager.StartTransaction()
                Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Assert.False(bt.Has("Tag"))
                Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForRead), BlockTableRecord)
                ' Model space ends with only the line, so the insert went along with the
                ' definition.
                Assert.Equal({"Line"}, ms.Cast(Of ObjectId)().Select(Function(i) tr.GetObject(i, OpenMode.ForRead).GetType().Name).ToArray())
            End Using
        End Using
    End Sub

    ' DwgExtTxt
    <Fact>
    Public Sub ExtractTextListsTheTextsOfTheListedDrawing()
        Using s As New HostSession({"DBText|60||TextString=NORTH WING|Position=0,0,0", "MText|61||Contents=Level 2|Location=0,5,0"})
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            WithProcess("Extract", Sub(f)
                ' Both ExtTxt and ExtMtx are checked, so plain text and multiline text are both
                ' extracted.
                For Each c In {"ExtTxt", "ExtMtx"}
                    Find(Of Windows.Forms.CheckBox)(f, c).Checked = True
                Next
                Find(Of Windows.Forms.DataGridView)(f, "PrcLst").Rows.Add(dwg, "", "", "")
                Find(Of Windows.Forms.Button)(f, "StartStop").PerformClick()
                Dim text = Find(Of Windows.Forms.RichTextBox)(f, "ExtractResults").Text
                Assert.Contains("NORTH WING", text)
                Assert.Contains("Level 2", text)
                ' The results also name the drawing's full path next to its texts.
                Assert.Contains(dwg, text)
            End Sub)
        End Using
    End Sub

    ' DwgLayRen
    <Fact>
    Public Sub LayerProcessSetsTheLayerPropertiesGivenInTheGrid()
        Using s As New HostSession({"LayerTableRecord|31|2|Name=Walls"})
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            ' Going by the assertions, this row renames Walls to A-Wall, turns it off with "N",
            ' freezes it with "Y", sets colour 1, turns plotting off with "N" and sets the
            ' description.
            Dim res = RunProcess("Layer", dwg, Sub(f) Find(Of Windows.Forms.DataGridView)(f, "LayerPrcGrd").Rows.Add("Walls", "A-Wall", "N", "Y", "", "1", "", "", "", "N", "Exterior"))
            Assert.Equal("Processed, Drawing File Updated!", res)
            Using db = ReadDrawing(dwg), tr = db.TransactionManager.StartTransaction()
                Dim lt = DirectCast(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                Dim lay = DirectCast(tr.GetObject(lt("A-Wall"), OpenMode.ForRead), LayerTableRecord)
                Assert.True(lay.IsOff)
                Assert.True(lay.IsFrozen)
                Assert.False(lay.IsPlottable)
                Assert.Equal(1, lay.Color.ColorIndex)
                Assert.Equal("Exterior", lay.Description)
            End Using
        End Using
    End Sub

    ' DwgLaySta
    <Fact>
    Public Sub LayerStatesProcessRenamesAndDeletesStatesOfTheListedDrawing()
        Using s As New HostSession({"LayerTableRecord|31|2|Name=Walls"})
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' Both states are saved in one committed transaction and then written out with
                ' SaveAs.
                s.Database.LayerStateManager.SaveLayerState("Draft", LayerStateMasks.On, ObjectId.Null)
                s.Database.LayerStateManager.SaveLayerState("Old", LayerStateMasks.On, ObjectId.Null)
                tr.Commit()
            End Using
            s.Database.SaveAs(dwg, DwgVersion.Current)
            Dim res = RunProcess("States", dwg, Sub(f)
                                                    Dim grid = Find(Of Windows.Forms.DataGridView)(f, "StaGrd")
                                                    ' Rename takes old=new, so Draft becomes Plot.
                                                    grid.Rows.Add("Rename", "Draft=Plot")
                                                    grid.Rows.Add("Delete", "Old")
                                                End Sub)
            Assert.Equal("Processed, Drawing File Updated!", res)
            Using db = ReadDrawing(dwg)
                ' Only Plot is left: Draft was renamed and Old deleted.
                Assert.Equal({"Plot"}, db.LayerStateManager.GetLayerStateNames(False, False))
            End Using
        End Using
    End Sub

    Private Shared Function InPalette(Of T As Windows.Forms.UserControl)(ctl As T) As Windows.Forms.Form
        ' The user control is hosted in a plain form that is already shown. The caller disposes
        ' the form, and the control is disposed with it.
        Dim f As New Windows.Forms.Form()
        f.Controls.Add(ctl)
        f.Show()
        Return f
    End Function

    ' DisFltOsn
    <Fact>
    Public Sub OsnapPaletteWritesTheCheckedSnapsToOsmode()
        Using s As New HostSession(TwoLines)
            Using f = InPalette(New DisFltOsnaps())
                ' ClrAll sets OSMODE to 0 before any snap is checked, so the later value comes
                ' only from the two checks.
                Find(Of Windows.Forms.Button)(f, "ClrAll").PerformClick()
                Assert.Equal(0, CInt(Application.GetSystemVariable("OSMODE")))
                Find(Of Windows.Forms.CheckBox)(f, "Endpoint").Checked = True
                Find(Of Windows.Forms.CheckBox)(f, "Center").Checked = True
                ' Endpoint is bit 1 and Center is bit 4 of OSMODE, so checking both gives 1 + 4 =
                ' 5.
                Assert.Equal(5, CInt(Application.GetSystemVariable("OSMODE")))
            End Using
        End Using
    End Sub

    ' DisFltNum
    <Fact>
    Public Sub NumberPadTypesItsKeysOnTheCommandLineAndItsEnterSubmitsThem()
        Using s As New HostSession(TwoLines)
            Using f = InPalette(New DisFltNumPad())
                ' Going by the line read back, N1 types 1, NA types *, and NE submits the line.
                For Each key In {"N1", "NA", "NE"}
                    Find(Of Windows.Forms.Button)(f, key).PerformClick()
                Next
            End Using
            ' The line is read only after the palette is disposed, so it has to have been queued
            ' already.
            Assert.Equal("1*", HostInput.ReadLine())
        End Using
    End Sub

    ' DwgPrpSet
    <Fact>
    Public Sub PropertySetWritesTheCheckedPropertiesIntoTheListedDrawing()
        Using s As New HostSession(TwoLines)
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            Dim res = RunProcess("PropSet", dwg, Sub(f)
                                                     ' Only PrpTit and PrpAut are checked, so only Title
                                                     ' and Author are written from their fields.
                                                     For Each c In {"PrpTit", "PrpSub", "PrpAut", "PrpKey", "PrpCom", "PrpHlb", "PrpLsb", "PrpRev"}
                                                         Find(Of Windows.Forms.CheckBox)(f, c).Checked = (c = "PrpTit" OrElse c = "PrpAut")
                                                     Next
                                                     ' Per the assertions, PrpFL1 feeds Title and PrpFL3
                                                     ' feeds Author.
                                                     Find(Of Windows.Forms.Control)(f, "PrpFL1").Text = "Ground Floor"
                                                     Find(Of Windows.Forms.Control)(f, "PrpFL3").Text = "Ann"
                                                     ' The grid row adds the custom property Client with
                                                     ' the value North.
                                                     Find(Of Windows.Forms.DataGridView)(f, "PrpGrd").Rows.Add("Client", "North")
                                                 End Sub)
            Assert.Equal("Processed, Drawing File Updated!", res)
            Using db = ReadDrawing(dwg)
                Assert.Equal("Ground Floor", db.SummaryInfo.Title)
                Assert.Equal("Ann", db.SummaryInfo.Author)
                Assert.Equal("North", db.SummaryInfo.GetCustomSummaryInfo("Client"))
            End Using
        End Using
    End Sub

    ' DwgExtAtt
    <Fact>
    Public Sub BlockExtractCountsTheInsertsOfEachBlock()
        ' Tag is inserted twice (references 50 and 51) and Door once (reference 52).
        Using s As New HostSession({"BlockTableRecord|40|1|Name=Tag", "Circle|41|40|Center=0,0,0|Radius=1",
                                    "BlockTableRecord|42|1|Name=Door", "Circle|43|42|Center=0,0,0|Radius=1",
                                    "BlockReference|50||BlockTableRecord=40|Position=5,5,0", "BlockReference|51||BlockTableRecord=40|Position=9,5,0",
                                    "BlockReference|52||BlockTableRecord=42|Position=0,0,0"})
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            WithProcess("Blocks", Sub(f)
                Find(Of Windows.Forms.DataGridView)(f, "PrcLst").Rows.Add(dwg, "", "", "")
                Find(Of Windows.Forms.Button)(f, "StartStop").PerformClick()
                Dim counts = Find(Of Windows.Forms.DataGridView)(f, "BlocksCntGrd").Rows.Cast(Of Windows.Forms.DataGridViewRow)().
                    Where(Function(r) Not r.IsNewRow).ToDictionary(Function(r) CStr(r.Cells(0).Value), Function(r) CInt(r.Cells(1).Value))
                ' The keys are TAG and DOOR, while the blocks are named Tag and Door, so the grid
                ' shows the names in upper case.
                Assert.Equal(2, counts("TAG"))
                Assert.Equal(1, counts("DOOR"))
            End Sub)
        End Using
    End Sub

    ' DwgSrcFil
    <Fact>
    Public Sub SearchFilesListsTheDrawingsHoldingTheWord()
        Using s As New HostSession(TwoLines)
            Dim a = Path.Combine(s.Folder, "a.dwg"), b = Path.Combine(s.Folder, "b.dwg")
            File.WriteAllLines(a, {"DBText|60||TextString=PUMP 1|Position=0,0,0"})
            File.WriteAllLines(b, {"DBText|60||TextString=VALVE 2|Position=0,0,0"})
            Using f As New DwgSearch()
                f.Show()
                ' MatCas is cleared, so "pump" matches "PUMP 1".
                f.SrcStr.Text = "pump"
                f.MatCas.Checked = False
                f.PatMat.Checked = False
                f.HolOnl.Checked = False
                Find(Of Windows.Forms.RadioButton)(f, "SrcAny").Checked = True
                Find(Of Windows.Forms.CheckBox)(f, "SrcTxt").Checked = True
                Dim grid = Find(Of Windows.Forms.DataGridView)(f, "PrcGrd")
                grid.Rows.Add(a)
                grid.Rows.Add(b)
                Find(Of Windows.Forms.Button)(f, "StartStop").PerformClick()
                ' Only a.dwg is listed; b.dwg holds VALVE and so does not match.
                Assert.Equal({a}, f.SrcRes.Items.Cast(Of String)().ToArray())
            End Using
        End Using
    End Sub

    ' DwgSrcFil: a trailing comma leaves an empty term that matches nothing, and an unreadable drawing is skipped
    <Fact>
    Public Sub SearchFilesSkipsAnUnreadableDrawingAndAnEmptyTerm()
        Using s As New HostSession(TwoLines)
            Dim a = Path.Combine(s.Folder, "a.dwg"), b = Path.Combine(s.Folder, "b.dwg"), c = Path.Combine(s.Folder, "c.dwg")
            File.WriteAllLines(a, {"DBText|60||TextString=PUMP 1|Position=0,0,0"})
            ' b.dwg contains no drawing data, so it cannot be read.
            File.WriteAllLines(b, {"damaged"})
            File.WriteAllLines(c, {"DBText|60||TextString=VALVE 2|Position=0,0,0"})
            Using f As New DwgSearch()
                f.Show()
                ' The trailing comma leaves an empty second term. c.dwg staying out of the results
                ' shows the empty term matches nothing.
                f.SrcStr.Text = "pump,"
                f.MatCas.Checked = False
                f.PatMat.Checked = False
                f.HolOnl.Checked = False
                Find(Of Windows.Forms.RadioButton)(f, "SrcAny").Checked = True
                Find(Of Windows.Forms.CheckBox)(f, "SrcTxt").Checked = True
                Dim grid = Find(Of Windows.Forms.DataGridView)(f, "PrcGrd")
                grid.Rows.Add(a)
                grid.Rows.Add(b)
                grid.Rows.Add(c)
                Find(Of Windows.Forms.Button)(f, "StartStop").PerformClick()
                Assert.Equal({a}, f.SrcRes.Items.Cast(Of String)().ToArray())
                ' The status of b.dwg is written in cell 1 of its row, and the search carries on
                ' to c.dwg.
                Assert.Equal("Skipped, Drawing Could Not Be Read!", CStr(grid.Rows(1).Cells(1).Value))
            End Using
        End Using
    End Sub

    ' DwgInsMul
    <Fact>
    Public Sub InsertMultipleInsertsEachListedDrawingAsABlock()
        Using s As New HostSession(TwoLines)
            Dim part = Path.Combine(s.Folder, "pump.dwg")
            File.WriteAllLines(part, {"Circle|30||Center=0,0,0|Radius=2"})
            Using f As New DwgInsMulti()
                f.Show()
                Find(Of Windows.Forms.CheckBox)(f, "InsExp").Checked = False
                Find(Of Windows.Forms.CheckBox)(f, "UseArr").Checked = False
                ' The insert goes at 10,20 with scale 2 on both axes.
                Find(Of Windows.Forms.Control)(f, "InsHor").Text = "10"
                Find(Of Windows.Forms.Control)(f, "InsVer").Text = "20"
                Find(Of Windows.Forms.Control)(f, "SclHor").Text = "2"
                Find(Of Windows.Forms.Control)(f, "SclVer").Text = "2"
                ' The row gives the space, the file name and its folder.
                Find(Of Windows.Forms.DataGridView)(f, "PrcGrd").Rows.Add("Model", "pump.dwg", s.Folder)
                Find(Of Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim bt = DirectCast(tr.GetObject(s.Database.BlockTableId, OpenMode.ForRead), BlockTable)
                ' The block is named after the file without its extension.
                Assert.True(bt.Has("pump"))
                Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), OpenMode.ForRead), BlockTableRecord)
                Dim ref = ms.Cast(Of ObjectId)().Select(Function(i) tr.GetObject(i, OpenMode.ForRead)).OfType(Of BlockReference)().Single()
                ' The single reference in model space inserts pump at 10,20 with X scale 2.
                Assert.Equal("pump", ref.Name)
                Assert.Equal(New Point3d(10, 20, 0), ref.Position)
                Assert.Equal(2.0, ref.ScaleFactors.X)
            End Using
        End Using
    End Sub

    ' DwgInsMul with Explode: a second run in the same drawing explodes again, and the rotation turns the entities
    <Fact>
    Public Sub InsertMultipleExplodedTwiceLeavesTheRotatedEntities()
        Using s As New HostSession(TwoLines)
            File.WriteAllLines(Path.Combine(s.Folder, "pump.dwg"), {"Line|30||StartPoint=0,0,0|EndPoint=1,0,0"})
            ' Two runs go into the same drawing, so the second explode meets what the first one
            ' left behind.
            For Run As Integer = 1 To 2
                Using f As New DwgInsMulti()
                    f.Show()
                    Find(Of Windows.Forms.CheckBox)(f, "InsExp").Checked = True
                    Find(Of Windows.Forms.CheckBox)(f, "UseArr").Checked = False
                    Find(Of Windows.Forms.Control)(f, "InsHor").Text = "10"
                    Find(Of Windows.Forms.Control)(f, "InsVer").Text = "20"
                    Find(Of Windows.Forms.Control)(f, "SclHor").Text = "1"
                    Find(Of Windows.Forms.Control)(f, "SclVer").Text = "1"
                    ' Rotating the 0,0 to 1,0 line by 90 degrees and placing it at 10,20 gives a
                    ' start of 10,20 and an end of 10,21.
                    Find(Of Windows.Forms.Control)(f, "RotAng").Text = "90"
                    Find(Of Windows.Forms.DataGridView)(f, "PrcGrd").Rows.Add("Model", "pump.dwg", s.Folder)
                    Find(Of Windows.Forms.Button)(f, "Accept").PerformClick()
                End Using
            Next
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), OpenMode.ForRead), BlockTableRecord)
                Dim ents = ms.Cast(Of ObjectId)().Select(Function(i) tr.GetObject(i, OpenMode.ForRead)).ToList()
                Assert.Empty(ents.OfType(Of BlockReference)())
                Dim parts = ents.OfType(Of Line)().Where(Function(l) l.StartPoint = New Point3d(10, 20, 0)).ToList()
                ' There is one exploded line per run, and the tolerance allows for rounding in the
                ' rotated end point.
                Assert.Equal(2, parts.Count)
                Assert.All(parts, Sub(l) Assert.True(l.EndPoint.DistanceTo(New Point3d(10, 21, 0)) < 0.000001))
                ' No block named ERASED-0 is left in the block table after the two runs.
                Assert.False(DirectCast(tr.GetObject(s.Database.BlockTableId, OpenMode.ForRead), BlockTable).Has("ERASED-0"))
            End Using
        End Using
    End Sub

    ' DwgQueImp
    <Fact>
    Public Sub QueryImportCopiesTheObjectsOfTheChosenLayersIntoTheDrawing()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"})
            Dim src = Path.Combine(s.Folder, "site.dwg")
            ' The source has a circle on Trees and a line on Roads, and only Trees is picked.
            File.WriteAllLines(src, {"LayerTableRecord|30|2|Name=Trees", "LayerTableRecord|31|2|Name=Roads",
                                     "Circle|40||Layer=Trees|Center=5,5,0|Radius=1", "Line|41||Layer=Roads|StartPoint=0,0,0|EndPoint=50,0,0"})
            Using f As New DwgQuery()
                f.Show()
                Find(Of Windows.Forms.CheckBox)(f, "ObjRes").Checked = False
                Find(Of Windows.Forms.CheckBox)(f, "LayRes").Checked = True
                Dim lays = Find(Of Windows.Forms.CheckedListBox)(f, "LayLst")
                ' Trees is added to LayLst already checked, so it is the only layer imported.
                lays.Items.Add("Trees", True)
                Find(Of Windows.Forms.DataGridView)(f, "PrcGrd").Rows.Add(src)
                Find(Of Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), OpenMode.ForRead), BlockTableRecord)
                Dim ents = ms.Cast(Of ObjectId)().Select(Function(i) DirectCast(tr.GetObject(i, OpenMode.ForRead), Entity)).ToList()
                ' Two entities means the drawing's own line plus the imported circle, with the
                ' Roads line left out.
                Assert.Equal(2, ents.Count)
                Dim c = ents.OfType(Of Circle)().Single()
                Assert.Equal("Trees", c.Layer)
                Assert.Equal(New Point3d(5, 5, 0), c.Center)
            End Using
        End Using
    End Sub

    ' DisFltKey: keys typed on the command line (Shift changes them, Bs takes one back) until Ent answers the prompt;
    ' what the user types after the clicked keys ends the same line.
    <Fact>
    Public Sub KeyboardTypesItsKeysOnTheCommandLineUntilEnterAnswersThePrompt()
        ' The session has "ne" pending as typed input, and it finishes the second line.
        Using s As New HostSession(TwoLines, "ne")
            Using f = InPalette(New DisFltKeyboard())
                ' K1 gives 1, KShift then K1 gives !, K2 is taken back by KBSP, and KENT answers
                ' Name: with 1!. KL and KI then start the next line.
                For Each key In {"K1", "KShift", "K1", "K2", "KBSP", "KENT", "KL", "KI"}
                    Find(Of Windows.Forms.Button)(f, key).PerformClick()
                Next
            End Using
            Assert.Equal("1!", s.Document.Editor.GetString("Name: ").StringResult)
            Assert.Equal("LIne", s.Document.Editor.GetString("Command name: ").StringResult)
        End Using
    End Sub

    ' DwgColQui / DwgColRel
    <Fact>
    Public Sub QuickSavedCollectionReopensTheDrawingsOfTheSet()
        Using s As New HostSession(TwoLines)
            ' Every other drawing is closed, so the set holds test.dwg and b.dwg only.
            For Each d In Application.DocumentManager.Cast(Of Document)().Where(Function(x) x IsNot s.Document).ToList()
                d.CloseAndDiscard()
            Next
            Dim other = Path.Combine(s.Folder, "b.dwg")
            File.WriteAllLines(other, TwoLines)
            Application.DocumentManager.Open(other, False)
            ' The quick save records both open drawings, hence (2).
            DwgCmdUtils.CollectionQuickSave()
            Assert.Contains("Set With (2) Drawings Saved", s.Output)
            ' b.dwg is closed before loading, so the load has to open it again.
            Application.DocumentManager.Cast(Of Document)().Single(Function(d) d.Name = other).CloseAndDiscard()
            DwgCmdUtils.CollectionQuickLoad()
            Assert.Contains("Set With (1) Drawings Loaded", s.Output)
            ' b.dwg is open again after the load.
            Assert.Contains(other, Application.DocumentManager.Cast(Of Document)().Select(Function(d) d.Name))
        End Using
    End Sub

    ' DwgSetVar
    <Fact>
    Public Sub SetVariablesWritesTheDrawingVariablesOfTheListedDrawing()
        Using s As New HostSession(TwoLines)
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            Dim res = RunProcess("SetVar", dwg, Sub(f)
                                                    Dim grid = Find(Of Windows.Forms.DataGridView)(f, "VarGrd")
                                                    ' DIMSCALE is given as 2.5 and read back from the
                                                    ' saved file as a Double.
                                                    grid.Rows.Add("DIMSCALE", "2.5")
                                                End Sub)
            Assert.Equal("Processed, Drawing File Updated!", res)
            Using db = ReadDrawing(dwg)
                Assert.Equal(2.5, db.Dimscale)
            End Using
        End Using
    End Sub

    ' DisFmtScr
    <Fact>
    Public Sub FormatScreenSetsTheDisplayVariablesFromTheChecks()
        Using s As New HostSession(TwoLines)
            Using f As New DisFormatScreen()
                f.Show()
                For Each c In {"DynMod", "MnuBar", "NavBar", "NavCub", "RibBar", "UcsIco", "VptCon"}
                    ' Only DynMod and UcsIco stay checked; the other five are cleared.
                    Find(Of Windows.Forms.CheckBox)(f, c).Checked = (c = "DynMod" OrElse c = "UcsIco")
                Next
                Find(Of Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            ' DYNMODE 3 means pointer input and dimensional input are both on.
            Assert.Equal(3, CInt(Application.GetSystemVariable("DYNMODE")))
            Assert.Equal(1, CInt(Application.GetSystemVariable("UCSICON")))
            Assert.Equal(0, CInt(Application.GetSystemVariable("MENUBAR")))
            Assert.Equal(0, CInt(Application.GetSystemVariable("NAVBARDISPLAY")))
            ' The cleared RibBar check sends RIBBONCLOSE as a command line rather than setting a
            ' variable.
            Assert.Equal("RIBBONCLOSE", HostInput.ReadLine())
        End Using
    End Sub

    ' DwgPrcMul
    <Fact>
    Public Sub MultiProcessRunsEachListedTaskOnTheDrawingInTurn()
        Using s As New HostSession({"LayerTableRecord|30|2|Name=Unused", "LayerTableRecord|31|2|Name=Walls", "Line|20||Layer=Walls|StartPoint=0,0,0|EndPoint=10,0,0"})
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            ' With no task preset, Rename is added before Purge, and the tasks run in that order.
            ' Walls is renamed to A-Wall, and the purge takes only the empty layer Unused.
            Dim res = RunProcess("", dwg, Sub(f)
                                              Dim add = Find(Of Windows.Forms.ToolStrip)(f, "CmdBar").Items("CmdAdd")
                                              For Each task In {"Rename", "Purge"}
                                                  Find(Of Windows.Forms.ComboBox)(f, "CmdNam").Text = task
                                                  add.PerformClick()
                                              Next
                                              Find(Of Windows.Forms.DataGridView)(f, "RenGrd").Rows.Add("Layer", "Walls", "A-Wall")
                                              For Each c In f.Controls.Find("PurTbl", True)(0).Controls.OfType(Of Windows.Forms.CheckBox)()
                                                  c.Checked = (c.Name = "PurLay")
                                              Next
                                          End Sub)
            Assert.Equal("Processed, Drawing File Updated!", res)
            Using db = ReadDrawing(dwg), tr = db.TransactionManager.StartTransaction()
                Dim lt = DirectCast(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                Assert.False(lt.Has("Unused"))
                Assert.False(lt.Has("Walls"))
                Assert.True(lt.Has("A-Wall"))
            End Using
        End Using
    End Sub

    ' The batch processor's skip rules: missing drawing, drawing locked by its .dwl
    <Fact>
    Public Sub ProcessSkipsMissingAndLockedDrawingsAndLeavesThemUntouched()
        Using s As New HostSession(TwoLines)
            ' A path that does not exist is skipped without opening anything; the setup does
            ' nothing.
            Assert.Equal("Skipped, Drawing File Missing!", RunProcess("Purge", Path.Combine(s.Folder, "gone.dwg"), Sub(f) Return))
            Dim dwg = Path.Combine(s.Folder, "Job.dwg")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            ' Job.dwl shares the drawing's base name, and finding it makes the run skip Job.dwg.
            File.WriteAllText(Path.Combine(s.Folder, "Job.dwl"), "user")
            Dim before = File.ReadAllText(dwg)
            ' The rename of layer 0 must not reach the file, which the compare below confirms.
            Assert.Equal("Skipped, Drawing Lock Found!", RunProcess("Rename", dwg, Sub(f) Find(Of Windows.Forms.DataGridView)(f, "RenGrd").Rows.Add("Layer", "0", "Zero")))
            Assert.Equal(before, File.ReadAllText(dwg))
        End Using
    End Sub

    ' The batch processor on this version 19 host reads a drawing of the 2018 format, the newest it saves
    <Fact>
    Public Sub ProcessReadsADrawingOfTheNewestFormatThisHostSaves()
        Using s As New HostSession(TwoLines)
            Dim dwg = Path.Combine(s.Folder, "Job.dwg")
            ' The AC1032 header line is placed before the text of test.dwg.
            File.WriteAllText(dwg, "AC1032" & vbLf & File.ReadAllText(Path.Combine(s.Folder, "test.dwg")))
            ' Either "Updated" or "Read" passes, as long as the drawing was processed.
            Assert.StartsWith("Processed, Drawing File", RunProcess("Purge", dwg, Sub(f) Return))
        End Using
    End Sub

    ' DisZomCmd
    <Fact>
    Public Sub ZoomObjectsFitsTheViewAroundTheSelection()
        ' "Objects" picks the zoom option and "20 21" selects both lines. Their extents run from 0
        ' to 10 in X and 0 to 5 in Y, so the view centres on 5,2.5 and is at least 10 wide.
        Using s As New HostSession(TwoLines, "Objects", "20 21")
            DisCmdUtils.ZoomCommand()
            Dim v = s.Document.Editor.GetCurrentView()
            Assert.Equal(5.0, v.CenterPoint.X, 6)
            Assert.Equal(2.5, v.CenterPoint.Y, 6)
            Assert.True(v.Width >= 10.0)
        End Using
    End Sub

    ' DisSpcTog
    <Fact>
    Public Sub SpaceToggleInModelSpaceAsksForTilemodeZero()
        Using s As New HostSession(TwoLines)
            ' The session starts in model space, so the toggle reports that TILEMODE must be set
            ' to 0.
            DisCmdUtils.SpaceToggle()
            Assert.Contains("Set TILEMODE Variable to 0", s.Output)
        End Using
    End Sub

    ' DisFltRel
    <Fact>
    Public Sub RelativePadAnswersThePointPromptAtTheDistanceAndAngleFromTheLastPoint()
        Using s As New HostSession(TwoLines, "10,0")
            ' The queued "10,0" answers this prompt, which makes 10,0 the last point.
            s.Document.Editor.GetPoint("First point: ")
            Using f = InPalette(New DisFltRelative())
                Find(Of Windows.Forms.TextBox)(f, "RelDis").Text = "25"
                ' BUR with distance 25 lands 45 degrees up and to the right, at 10 + 25·√0.5 in X
                ' and 25·√0.5 in Y.
                Find(Of Windows.Forms.Button)(f, "BUR").PerformClick()
            End Using
            Dim p = s.Document.Editor.GetPoint("Next point: ").Value
            Assert.Equal(10 + 25 * Math.Sqrt(0.5), p.X, 9)
            Assert.Equal(25 * Math.Sqrt(0.5), p.Y, 9)
        End Using
    End Sub

    ' DwgHisDia
    <Fact>
    Public Sub HistoryPaletteRecordsADrawingOpenedAndClosedWhileShown()
        Using s As New HostSession(TwoLines)
            Using f = InPalette(New DwgHistory())
                Dim plan = Path.Combine(s.Folder, "plan.dwg")
                File.WriteAllLines(plan, TwoLines)
                ' The drawing is opened and closed at once, so its row shows a total time of
                ' 00:00.
                Application.DocumentManager.Open(plan, False).CloseAndDiscard()
                Dim rows = Find(Of Windows.Forms.DataGridView)(f, "PrcGrd").Rows.Cast(Of Windows.Forms.DataGridViewRow)()
                ' The row is found by its folder, which is the session's folder.
                Dim row = rows.Single(Function(r) CStr(r.Cells("Path").Value) = s.Folder)
                Assert.Equal("plan.dwg", CStr(row.Cells("File").Value))
                Assert.Equal("00:00", CStr(row.Cells("Total").Value))
            End Using
        End Using
    End Sub

    ' DwgHisDia: Last Month shows a drawing opened in the afternoon of that month's last day
    <Fact>
    Public Sub HistoryPaletteLastMonthShowsADrawingOpenedOnItsLastDay()
        ' The history file sits in the Data folder beside the assembly. Its content is kept so the
        ' Finally can restore it or delete it.
        Dim history = Path.Combine(Path.GetDirectoryName(GetType(DwgHistory).Assembly.Location), "Data", "dwghist.xml")
        Dim kept = If(File.Exists(history), File.ReadAllText(history), Nothing)
        ' The first of this month at midnight minus 9 hours falls at 15:00 on the last day of the
        ' previous month.
        Dim opened = New Date(Now.Year, Now.Month, 1).AddHours(-9)
        ' Two entries are written, one at that time and one nine days earlier. Each closes an hour
        ' later with Total 01:00, and the dates use the sortable "s" format.
        File.WriteAllText(history, "<DocumentElement>" & String.Concat({opened, opened.AddDays(-9)}.Select(Function(d) $"<DwgHistory><File>plan.dwg</File><Path>/tmp</Path><Opened>{d:s}</Opened><Closed>{d.AddHours(1):s}</Closed><Total>01:00</Total><GUID /></DwgHistory>")) & "</DocumentElement>")
        Try
            Using s As New HostSession(TwoLines)
                Using f = InPalette(New DwgHistory())
                    Find(Of Windows.Forms.ComboBox)(f, "RngLst").Text = "Last Month"
                    Find(Of Windows.Forms.Button)(f, "RngApp").PerformClick()
                    ' Row 0 must stay visible under Last Month, so an afternoon time on the
                    ' month's last day still counts as inside the range.
                    Assert.True(Find(Of Windows.Forms.DataGridView)(f, "PrcGrd").Rows(0).Visible)
                End Using
            End Using
        Finally
            ' The earlier history file is put back if there was one; otherwise the test's file is
            ' deleted.
            If kept Is Nothing Then File.Delete(history) Else File.WriteAllText(history, kept)
        End Try
    End Sub

    ' DwgHisDia: the host's exit closes the drawings, then the palette, which writes its log
    <Fact>
    Public Sub HistoryPaletteLogsTheDrawingsThatTheHostsExitCloses()
        ' The host exits in a domain of its own, as HostProgram.Main runs it: the other tests keep their main window.
        Dim host = AppDomain.CreateDomain("BricsCAD", Nothing, AppDomain.CurrentDomain.SetupInformation)
        ' DoCallBack runs the exit in the new domain, and the plan path comes back through the
        ' domain's data slot.
        host.DoCallBack(AddressOf OpenHistoryAndPlanThenExit)
        Dim plan = CStr(host.GetData("plan"))
        ' The log is read only after the host's domain has been unloaded.
        AppDomain.Unload(host)
        Dim log = Path.Combine(Path.GetDirectoryName(GetType(DwgHistory).Assembly.Location), "Data", "dwghist.xml")
        ' Exactly one log row must carry the folder of plan.dwg.
        Dim row = Xml.Linq.XElement.Load(log).Elements("DwgHistory").Single(Function(r) r.Element("Path").Value = Path.GetDirectoryName(plan))
        Assert.Equal("plan.dwg", row.Element("File").Value)
        ' The closing time must not come before the opening time.
        Assert.True(CDate(row.Element("Closed").Value) >= CDate(row.Element("Opened").Value))
    End Sub

    Private Shared Sub OpenHistoryAndPlanThenExit()
        Using s As New HostSession(TwoLines)
            ' The history palette is shown in a palette set, so the host's exit closes it after
            ' the drawings.
            Dim DwgHis = New Bricscad.Windows.PaletteSet("DwgHisDia", New Guid("A64DDD72-8920-4487-BBE1-73A9DFAD1BA4"))
            DwgHis.MinimumSize = New Drawing.Size(180, 200)
            DwgHis.Add("DwgHistory", New DwgHistory)
            DwgHis.Visible = True
            Dim keys = New Bricscad.Windows.PaletteSet("AnnKeyNot", Guid.NewGuid()) ' a palette that follows the current drawing
            keys.Add("AnnKeyNot", New AnnKeyNotes)
            keys.Visible = True
            Dim plan = Path.Combine(s.Folder, "plan.dwg")
            File.WriteAllLines(plan, TwoLines)
            Application.DocumentManager.Open(plan, False)
            ' SetData stores the path under "plan", where the calling domain reads it back with
            ' GetData.
            AppDomain.CurrentDomain.SetData("plan", plan)
            ' Quit is called inside the session's Using block, while plan.dwg is still open.
            HostProgram.Quit()
        End Using
    End Sub
End Class
