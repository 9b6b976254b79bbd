Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac
Imports Application = Bricscad.ApplicationServices.Application
Imports System.Windows.Forms

''' More drawing-file and display commands (Dwg*, Dis*), most behind file or folder dialogs, called behind the licence gate as AppCommands calls them.
Public Class DwgDialogTests
    ''' <summary>
    ''' Two lines from the origin, 10 along X and 5 along Y, with handles 20 and 21.
    ''' </summary>
    Private Shared ReadOnly TwoLines As String() = {"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0", "Line|21||Layer=0|StartPoint=0,0,0|EndPoint=0,5,0"}

    ''' <summary>
    ''' Opens every model-space object for read in the caller's transaction, in the block record's
    ''' iteration order. Tests that compare arrays, such as layers or radii, rely on that order.
    ''' </summary>
    Private Shared Function ModelSpace(db As Database, tr As Transaction) As List(Of DBObject)
        Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForRead), BlockTableRecord)
        Return ms.Cast(Of ObjectId)().Select(Function(i) tr.GetObject(i, OpenMode.ForRead)).ToList()
    End Function

    ''' <summary>
    ''' The database is built without a default drawing and without a document; the caller must
    ''' dispose it.
    ''' </summary>
    Private Shared Function ReadBack(dwg As String) As Database
        Dim db As New Database(False, True)
        db.ReadDwgFile(dwg, FileShare.Read, False, "")
        Return db
    End Function

    ''' <summary>
    ''' A set file is two header lines followed by one path per line, each with "¦Model" appended.
    ''' It is written in Encoding.Default, the same encoding the save test reads with, since "¦" is
    ''' not ASCII.
    ''' </summary>
    Private Shared Function WriteSet(folder As String, ParamArray dwgs As String()) As String
        Dim dfc = Path.Combine(folder, "set.dfc")
        File.WriteAllLines(dfc, {"ToolPac Drawing Set", "1.0"}.Concat(dwgs.Select(Function(d) d & "¦Model")), Text.Encoding.Default)
        Return dfc
    End Function

    ''' A toolbar or menu item of the form (drop-down items included), found by name.
    Private Shared Function Item(Of T As ToolStripItem)(f As Control, name As String) As T
        ' First throws if no item anywhere has that name.
        Return Strips(f).SelectMany(Function(b) Items(b.Items)).OfType(Of T)().First(Function(i) i.Name = name)
    End Function

    ''' <summary>
    ''' Walks depth first, yielding each item before the items of its drop-down, so nested menu
    ''' entries are found as well.
    ''' </summary>
    Private Shared Iterator Function Items(list As ToolStripItemCollection) As IEnumerable(Of ToolStripItem)
        For Each i As ToolStripItem In list
            Yield i
            If TypeOf i Is ToolStripDropDownItem Then
                For Each d In Items(DirectCast(i, ToolStripDropDownItem).DropDownItems)
                    Yield d
                Next
            End If
        Next
    End Function

    ''' <summary>
    ''' Recurses into every child control, so tool strips inside panels, or inside other strips, are
    ''' returned as well.
    ''' </summary>
    Private Shared Iterator Function Strips(c As Control) As IEnumerable(Of ToolStrip)
        For Each child As Control In c.Controls
            If TypeOf child Is ToolStrip Then Yield DirectCast(child, ToolStrip)
            For Each s In Strips(child)
                Yield s
            Next
        Next
    End Function

    ''' Picks a folder in the plug-in's folder tree as a user does: expands the root, then each folder down to it.
    Private Shared Sub PickFolder(f As Control, folder As String)
        ' Builds the chain of folders from the root down, because Path.GetDirectoryName returns
        ' Nothing at the root. For example, "/a/b" gives "/", "/a", "/a/b".
        Dim parts As New List(Of String), d = folder
        While d IsNot Nothing
            parts.Insert(0, d)
            d = Path.GetDirectoryName(d)
        End While
        ' Tree nodes are keyed by full path under the node keyed "Root"; a missing key yields
        ' Nothing and fails at the next step.
        Dim tree = Ctl(Of TreeView)(f, "FolTre"), node As TreeNode = tree.Nodes("Root")
        For Each part In parts
            node = node.Nodes(part)
            ' Each node is expanded before its child is looked up in the next pass.
            node.Expand()
        Next
        tree.SelectedNode = node
    End Sub

    ' DwgBakFol
    <Fact>
    Public Sub BackupFolderStoresTheChosenFolder()
        Using s As New HostSession(TwoLines)
            ' BakFol is a private shared field read by reflection, so that the Finally block can
            ' reset it to "" and later tests start without a cached folder.
            Dim cache = GetType(DwgCmdUtils).GetField("BakFol", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
            Try
                DialogAnswers.RunAnswering(Sub() DwgCmdUtils.BackupFol(), s.Folder)
                ' The chosen folder is also stored under ToolPac\AppGenSet\BakFol.
                Assert.Equal(s.Folder, SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "BakFol", ""))
            Finally
                cache.SetValue(Nothing, "")
            End Try
        End Using
    End Sub

    ' DwgColSav
    <Fact>
    Public Sub CollectionSaveWritesTheOpenDrawingsToTheSetFile()
        Using s As New HostSession(TwoLines)
            Dim dfc = Path.Combine(s.Folder, "mine.dfc")
            ' The file dialog is answered with the path of the set file to write.
            DialogAnswers.RunAnswering(Sub() DwgCmdUtils.CollectionSave(), dfc)
            Dim lines = File.ReadAllLines(dfc, Text.Encoding.Default)
            Assert.Equal({"ToolPac Drawing Set", "1.0"}, lines.Take(2).ToArray())
            ' Each open drawing is written as its name followed by "¦Model".
            Assert.Contains(s.Document.Name & "¦Model", lines)
            ' The set path is remembered as the last set used.
            Assert.Equal(dfc, SupExtRegistry.RegGetValue("ToolPac", "DwgColSet", "LstSet", ""))
        End Using
    End Sub

    ' DwgColLod
    <Fact>
    Public Sub CollectionLoadOpensTheDrawingsOfTheChosenSetOnce()
        Using s As New HostSession(TwoLines)
            Dim other = Path.Combine(s.Folder, "b.dwg")
            File.WriteAllLines(other, TwoLines)
            ' The set lists b.dwg twice and also the session's own open drawing.
            Dim dfc = WriteSet(s.Folder, other, other, s.Document.Name)
            DialogAnswers.RunAnswering(Sub() DwgCmdUtils.CollectionLoad(), dfc)
            ' Only one drawing is counted as loaded: the duplicate entry and the drawing that is
            ' already open add nothing.
            Assert.Contains("Set With (1) Drawings Loaded from " & dfc, s.Output)
            Assert.Contains(other, Application.DocumentManager.Cast(Of Document)().Select(Function(d) d.Name))
        End Using
    End Sub

    ' DwgColXrf
    <Fact>
    Public Sub CollectionAttachAttachesEachDrawingOfTheSetAsAnXref()
        Using s As New HostSession(TwoLines)
            Dim site = Path.Combine(s.Folder, "site.dwg")
            File.WriteAllLines(site, {"Circle|30||Center=0,0,0|Radius=2"})
            DialogAnswers.RunAnswering(Sub() DwgCmdUtils.CollectionAttach(), WriteSet(s.Folder, site))
            ' The set holds a single drawing, site.dwg, which holds one circle.
            Assert.Contains("Attachment of [" & site & "] Succeeded.", s.Output)
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ref = ModelSpace(s.Database, tr).OfType(Of BlockReference)().Single()
                Dim def = DirectCast(tr.GetObject(ref.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                ' The xref block is named after the file without its extension and is inserted at
                ' the origin.
                Assert.Equal("site", def.Name)
                Assert.True(def.IsFromExternalReference)
                Assert.Equal(Point3d.Origin, ref.Position)
            End Using
        End Using
    End Sub

    ' DwgOpnBak
    <Fact>
    Public Sub OpenBackupRenamesTheBackupToADrawingAndOpensIt()
        Using s As New HostSession(TwoLines)
            Dim bak = Path.Combine(s.Folder, "plan.bak")
            File.WriteAllLines(bak, TwoLines)
            ' The file dialog is answered with the .bak file.
            DialogAnswers.RunAnswering(Sub() DwgCmdUtils.OpenBackup(), bak)
            Dim dwg = Path.Combine(s.Folder, "plan.dwg")
            ' The backup is renamed rather than copied, so plan.bak no longer exists.
            Assert.False(File.Exists(bak))
            Assert.True(File.Exists(dwg))
            Assert.Equal(dwg, Application.DocumentManager.MdiActiveDocument.Name)
        End Using
    End Sub

    ' DwgRecFil
    <Fact>
    Public Sub RecoverCopiesTheEntitiesOfTheChosenDrawingIntoThisOne()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"})
            Dim old = Path.Combine(s.Folder, "old.dwg")
            File.WriteAllLines(old, {"Circle|30||Center=4,3,0|Radius=2"})
            ' The other drawing's single circle is copied into this one.
            DialogAnswers.RunAnswering(Sub() DwgCmdUtils.Recover(), old)
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ents = ModelSpace(s.Database, tr)
                ' The line that was already there plus the copied circle make two entities.
                Assert.Equal(2, ents.Count)
                Assert.Equal(New Point3d(4, 3, 0), ents.OfType(Of Circle)().Single().Center)
            End Using
        End Using
    End Sub

    ' DwgEduScn (the scan is for AutoCAD before 2015 only; the command checks the host before the licence)
    <Fact>
    Public Sub EducationalScanSaysItDoesNotApplyToThisHost()
        Using s As New HostSession(TwoLines)
            ' RunAnswering returns the messages it was shown; one of them names this host.
            Dim seen = DialogAnswers.RunAnswering(AddressOf AppCommands.DwgEduScn)
            Assert.Contains(seen, Function(m) m.Contains("Not Applicable [BricsCAD]"))
        End Using
    End Sub

    ' DwgImpUcs
    <Fact>
    Public Sub ImportUcsCopiesTheSelectedUcsFromThePickedDrawing()
        Using s As New HostSession(TwoLines)
            Dim src = Path.Combine(s.Folder, "site.dwg")
            ' The source drawing holds two UCS records: Office, whose X axis points along +Y, and
            ' Yard.
            File.WriteAllLines(src, {"UcsTableRecord|50|6|Name=Office|Origin=5,5,0|XAxis=0,1,0|YAxis=-1,0,0",
                                     "UcsTableRecord|51|6|Name=Yard|Origin=9,0,0|XAxis=1,0,0|YAxis=0,1,0"})
            Using f As New DwgImpUCS()
                f.Show()
                DialogAnswers.RunAnswering(Sub() f.FilSel.PerformClick(), Sub(x) Return, src)
                ' Both UCS names are listed in the order they are stored.
                Assert.Equal({"Office", "Yard"}, f.UcsLst.Items.Cast(Of String)().ToArray())
                f.UcsLst.SelectedIndex = 0
                ' Selecting Office shows its origin X of 5.
                Assert.Equal("5", f.OrgHor.Text)
                f.Accept.PerformClick()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ut = DirectCast(tr.GetObject(s.Database.UcsTableId, OpenMode.ForRead), UcsTable)
                ' Only the selected Office is copied; Yard stays behind.
                Assert.False(ut.Has("Yard"))
                Assert.Equal(New Vector3d(0, 1, 0), DirectCast(tr.GetObject(ut("Office"), OpenMode.ForRead), UcsTableRecord).XAxis)
            End Using
        End Using
    End Sub

    ' DwgImpVue
    <Fact>
    Public Sub ImportViewsCopiesTheSelectedViewsFromThePickedDrawing()
        Using s As New HostSession(TwoLines)
            Dim src = Path.Combine(s.Folder, "site.dwg")
            ' The source drawing holds two views, Front and Back.
            File.WriteAllLines(src, {"ViewTableRecord|40|5|Name=Front|Height=10|Width=20", "ViewTableRecord|41|5|Name=Back|Height=4|Width=8"})
            Using f As New DwgImpView()
                f.Show()
                DialogAnswers.RunAnswering(Sub() f.FilSel.PerformClick(), Sub(x) Return, src)
                Assert.Equal(2, f.VueLst.Items.Count)
                f.VueLst.SelectedItem = "Back"
                f.Accept.PerformClick()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim vt = DirectCast(tr.GetObject(s.Database.ViewTableId, OpenMode.ForRead), ViewTable)
                Assert.False(vt.Has("Front"))
                ' Only Back is copied, keeping its width of 8.
                Assert.Equal(8.0, DirectCast(tr.GetObject(vt("Back"), OpenMode.ForRead), ViewTableRecord).Width)
            End Using
        End Using
    End Sub

    ' DwgOpnFil
    <Fact>
    Public Sub OpenFilesQueuesTheDrawingChosenInTheFolderList()
        Using s As New HostSession(TwoLines)
            File.WriteAllLines(Path.Combine(s.Folder, "plan.dwg"), TwoLines)
            ' Files with upper-case and lower-case extensions are both listed.
            File.WriteAllLines(Path.Combine(s.Folder, "OLD.DWG"), TwoLines)
            ' The queue is emptied first, so the check below sees only what this dialog adds.
            AppSupport.OpnCol.Clear()
            Using f As New DwgOpen()
                f.Show()
                PickFolder(f, s.Folder)
                Dim list = Ctl(Of ListView)(f, "LstVue")
                ' test.dwg is the session's own drawing file in the same folder; the names are
                ' sorted before comparing.
                Assert.Equal({"OLD.DWG", "plan.dwg", "test.dwg"}, list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).OrderBy(Function(t) t).ToArray())
                list.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "plan.dwg").Selected = True
                f.Accept.PerformClick()
            End Using
            ' Only the selected drawing is queued, under its full path.
            Assert.Equal({Path.Combine(s.Folder, "plan.dwg")}, AppSupport.OpnCol.ToArray())
        End Using
    End Sub

    ' DisFltDwg
    <Fact>
    Public Sub DrawingStripShowsATabPerOpenDrawingAndItsTabActivatesThatDrawing()
        Using s As New HostSession(TwoLines)
            ' Other open documents are closed first, so the strip shows exactly two tabs.
            For Each d In Application.DocumentManager.Cast(Of Document)().Where(Function(x) x IsNot s.Document).ToList()
                d.CloseAndDiscard()
            Next
            Dim other = Path.Combine(s.Folder, "b.dwg")
            File.WriteAllLines(other, TwoLines)
            Application.DocumentManager.MdiActiveDocument = Application.DocumentManager.Open(other, False)
            Using f As New Form(), strip As New DisFltDwgStrip()
                f.Controls.Add(strip)
                f.Show()
                strip.Refresh()
                Dim tabs = Ctl(Of TabControl)(f, "TabStr")
                ' Each tab is named by its drawing's file name without the extension.
                Assert.Equal({"b", "test"}, tabs.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text).OrderBy(Function(t) t).ToArray())
                tabs.SelectedTab = tabs.TabPages("test")
                ' OnClick is protected on Control, so it is invoked by reflection to raise the tab
                ' control's click.
                GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(tabs, {EventArgs.Empty})
            End Using
            ' Clicking the test tab makes the session's drawing the active document again.
            Assert.Same(s.Document, Application.DocumentManager.MdiActiveDocument)
        End Using
    End Sub

    ' DisFltSta
    <Fact>
    Public Sub LayerStatePaletteListsTheStatesAndRestoresTheChosenOne()
        Using s As New HostSession({"LayerTableRecord|30|2|Name=Walls|Color=1"})
            Using m = s.Database.LayerStateManager
                ' The state Plan is saved while Walls is on, recording the On setting only.
                m.SaveLayerState("Plan", LayerStateMasks.On, ObjectId.Null)
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' Walls is then switched off, so restoring Plan has something to undo.
                CType(tr.GetObject(s.Database.GetObjectId(False, New Handle(&H30), 0), OpenMode.ForWrite), LayerTableRecord).IsOff = True
                tr.Commit()
            End Using
            Using f As New Form(), palette As New DisFltLayerState()
                f.Controls.Add(palette)
                f.Show()
                Dim states = Ctl(Of ComboBox)(f, "StaLst")
                ' The list starts with an empty entry, followed by the saved states.
                Assert.Equal({"", "Plan"}, states.Items.Cast(Of String)().ToArray())
                states.SelectedIndex = 1
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' Choosing Plan turns Walls back on.
                Assert.False(CType(tr.GetObject(s.Database.GetObjectId(False, New Handle(&H30), 0), OpenMode.ForRead), LayerTableRecord).IsOff)
            End Using
        End Using
    End Sub

    ' DwgPusObj
    <Fact>
    Public Sub PushObjectsCopiesTheCheckedLayerIntoTheListedDrawing()
        Using s As New HostSession({"LayerTableRecord|30|2|Name=Walls|Color=1", "LayerTableRecord|31|2|Name=Doors"})
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            File.WriteAllLines(dwg, {"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"})
            Using f As New DwgPushObjs()
                f.Show()
                ' Under the LayTop node, only Walls is checked; Doors is not.
                Ctl(Of TreeView)(f, "ObjTre").Nodes("LayTop").Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Walls").Checked = True
                Ctl(Of CheckBox)(f, "DwgBak").Checked = False
                Dim grid = Ctl(Of DataGridView)(f, "PrcLst")
                ' The target drawing is added as a row with three empty cells; cell 3 later
                ' receives the status.
                grid.Rows.Add(dwg, "", "", "")
                f.StartStop.PerformClick()
                Assert.Equal("Processed, Drawing File Updated!", CStr(grid.Rows(0).Cells(3).Value))
            End Using
            Using db = ReadBack(dwg), tr = db.TransactionManager.StartTransaction()
                Dim lt = DirectCast(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                ' Doors, which was not checked, is not copied, while Walls arrives with color
                ' index 1.
                Assert.False(lt.Has("Doors"))
                Assert.Equal(1, DirectCast(tr.GetObject(lt("Walls"), OpenMode.ForRead), LayerTableRecord).Color.ColorIndex)
            End Using
        End Using
    End Sub

    ' DwgFndRep: the dialog holds only its own Replace tab, and the job runs through it
    <Fact>
    Public Sub FindReplaceMovesTheLinesFoundOnALayerToTheNewLayer()
        Using s As New HostSession({"LayerTableRecord|30|2|Name=Old", "Line|20||Layer=Old|StartPoint=0,0,0|EndPoint=10,0,0", "Line|21||Layer=0|StartPoint=0,0,0|EndPoint=0,5,0"})
            Dim dwg = Path.Combine(s.Folder, "job.dwg"), rules = Path.Combine(s.Folder, "rules.frd")
            ' The session's drawing is copied so the job runs on a separate file.
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            ' The rules file gives the entry count, then for each entry an object type, a find
            ' line and a replace line, with "»=»" between property and value.
            File.WriteAllLines(rules, {"1", "ObjLine", "Layer»=»Old", "Layer»=»New"}, Text.Encoding.Default)
            AppSupport.FrmOpt = "Replace"
            Using f As New DwgProcess()
                ' The tab pages are captured before Show because the dialog keeps only the Replace
                ' tab. Pages taken out of a form are not disposed with it, so the Finally block
                ' disposes them.
                Dim pages = Ctl(Of TabControl)(f, "TabCon").TabPages.Cast(Of TabPage)().ToList()
                Try
                    f.Show()
                    ' After Show, only the Replace tab remains.
                    Assert.Equal({"Replace"}, Ctl(Of TabControl)(f, "TabCon").TabPages.Cast(Of TabPage)().Select(Function(p) p.Text).ToArray())
                    Ctl(Of CheckBox)(f, "DwgBak").Checked = False
                    DialogAnswers.RunAnswering(Sub() Ctl(Of Button)(f, "ReplaceLoad").PerformClick(), Sub(x) Return, rules)
                    Assert.Equal({"ObjLine"}, Ctl(Of ListBox)(f, "ReplacePrcLst").Items.Cast(Of String)().ToArray())
                    Dim grid = Ctl(Of DataGridView)(f, "PrcLst")
                    grid.Rows.Add(dwg, "", "", "")
                    Ctl(Of Button)(f, "StartStop").PerformClick()
                    Assert.Equal("Processed, Drawing File Updated!", CStr(grid.Rows(0).Cells(3).Value))
                Finally
                    For Each p In pages
                        p.Dispose()
                    Next
                End Try
            End Using
            Using db = ReadBack(dwg), tr = db.TransactionManager.StartTransaction()
                Assert.Equal({"New", "0"}, ModelSpace(db, tr).Cast(Of Entity)().Select(Function(e) e.Layer).ToArray())
                Assert.True(DirectCast(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable).Has("New"))
            End Using
        End Using
    End Sub

    ' DwgFndRep on a line without hyperlinks: a Hyperlink find entry after another entry fails, and a Hyperlink replace sets one
    <Fact>
    Public Sub FindReplaceJudgesAndSetsTheHyperlinkOfALineThatHasNone()
        Using s As New HostSession({"LayerTableRecord|30|2|Name=Old", "Line|20||Layer=Old|StartPoint=0,0,0|EndPoint=10,0,0"})
            Dim dwg = Path.Combine(s.Folder, "job.dwg"), rules = Path.Combine(s.Folder, "rules.frd")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            ' Two entries are given. The first find line joins Layer=Old and Hyperlink=Old with
            ' "¦"; the line has no hyperlink, so that entry does not apply and Layer=Wrong is
            ' never set. The second entry matches on the layer alone and sets a hyperlink.
            File.WriteAllLines(rules, {"2", "ObjLine", "Layer»=»Old¦Hyperlink»=»Old", "Layer»=»Wrong", "ObjLine", "Layer»=»Old", "Hyperlink»=»plan.htm"}, Text.Encoding.Default)
            AppSupport.FrmOpt = "Replace"
            Using f As New DwgProcess()
                Dim pages = Ctl(Of TabControl)(f, "TabCon").TabPages.Cast(Of TabPage)().ToList()
                Try
                    f.Show()
                    Ctl(Of CheckBox)(f, "DwgBak").Checked = False
                    DialogAnswers.RunAnswering(Sub() Ctl(Of Button)(f, "ReplaceLoad").PerformClick(), Sub(x) Return, rules)
                    Dim grid = Ctl(Of DataGridView)(f, "PrcLst")
                    grid.Rows.Add(dwg, "", "", "")
                    Ctl(Of Button)(f, "StartStop").PerformClick()
                    Assert.Equal("Processed, Drawing File Updated!", CStr(grid.Rows(0).Cells(3).Value))
                Finally
                    For Each p In pages
                        p.Dispose()
                    Next
                End Try
            End Using
            Using db = ReadBack(dwg), tr = db.TransactionManager.StartTransaction()
                Dim ln = ModelSpace(db, tr).OfType(Of Line)().Single()
                ' The layer stays Old, which shows the first entry's replace did not run.
                Assert.Equal("Old", ln.Layer)
                ' The second entry added the hyperlink plan.htm.
                Assert.Equal("plan.htm", ln.Hyperlinks(0).Name)
            End Using
        End Using
    End Sub

    ' DwgCmpMul
    <Fact>
    Public Sub CompareMultipleReportsChangedMissingAndExtraDrawingsOfTheTwoFolders()
        Using s As New HostSession(TwoLines)
            Dim org = Path.Combine(s.Folder, "org"), cmp = Path.Combine(s.Folder, "cmp")
            Directory.CreateDirectory(org)
            Directory.CreateDirectory(cmp)
            File.WriteAllLines(Path.Combine(org, "plan.dwg"), TwoLines)
            ' The compare copy of plan.dwg has only the first line, so the two files differ.
            File.WriteAllLines(Path.Combine(cmp, "plan.dwg"), TwoLines.Take(1))
            ' gone.dwg exists only in org and new.dwg exists only in cmp.
            File.WriteAllLines(Path.Combine(org, "gone.dwg"), TwoLines)
            File.WriteAllLines(Path.Combine(cmp, "new.dwg"), TwoLines)
            Using f As New DwgCompMulti()
                f.Show()
                DialogAnswers.RunAnswering(Sub()
                                               Ctl(Of Button)(f, "OrgSel").PerformClick()
                                               Ctl(Of Button)(f, "CmpSel").PerformClick()
                                           End Sub, Sub(x) Return, org, cmp)
                Ctl(Of Button)(f, "StartStop").PerformClick()
                ' Unlike Rows in the other class, this keeps every grid row and uses CStr, so the
                ' expected array lists exactly three rows.
                Dim rows = Ctl(Of DataGridView)(f, "PrcGrd").Rows.Cast(Of DataGridViewRow)().
                    Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)))).ToArray()
                ' A file missing from the compare folder and an extra file in it each get a "?"
                ' row.
                Assert.Equal({"?|No Matching File.|gone.dwg", "N|Compared, No Match|plan.dwg", "?|Extra File in Compare|new.dwg"}, rows)
            End Using
        End Using
    End Sub

    ' DwgEdtMul
    <Fact>
    Public Sub MultiEditorWritesTheEditedCircleRadiusBackToItsDrawing()
        Using s As New HostSession(TwoLines)
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            ' Two circles: radius 2 at (4,3) and radius 1 at the origin.
            File.WriteAllLines(dwg, {"Circle|30||Layer=0|Center=4,3,0|Radius=2", "Circle|31||Layer=0|Center=0,0,0|Radius=1"})
            Using f As New DwgEditor()
                f.Show()
                ' TogCir is switched on so circles are loaded into CirGrd.
                Item(Of ToolStripMenuItem)(f, "TogCir").Checked = True
                Item(Of ToolStripMenuItem)(f, "DwgBak").Checked = False
                DialogAnswers.RunAnswering(Sub() Item(Of ToolStripButton)(f, "FilOpn").PerformClick(), Sub(x) Return, dwg)
                Dim grid = Ctl(Of DataGridView)(f, "CirGrd")
                Assert.Equal({"1|48", "1|49"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)).ToArray())
                ' Column 2 holds the radius, read from the file as "2".
                Assert.Equal("2", CStr(grid(2, 0).Value))
                Ctl(Of TabControl)(f, "TabCon").SelectedIndex = 2
                grid.CurrentCell = grid(2, 0)
                grid.BeginEdit(True)
                ' The first circle's radius is edited to 5.
                grid.EditingControl.Text = "5"
                grid.EndEdit()
                Item(Of ToolStripButton)(f, "FilSav").PerformClick()
            End Using
            Assert.Contains("[" & dwg & "] Processed, Drawing File Updated!", s.Output)
            Using db = ReadBack(dwg), tr = db.TransactionManager.StartTransaction()
                ' The edited first circle is saved with radius 5; the second keeps 1.
                Assert.Equal({5.0, 1.0}, ModelSpace(db, tr).Cast(Of Circle)().Select(Function(c) c.Radius).ToArray())
            End Using
        End Using
    End Sub

    ' DwgEdtMul: the edited title of a drawing with no custom properties is saved
    <Fact>
    Public Sub MultiEditorWritesTheEditedTitleOfADrawingWithNoCustomProperties()
        Using s As New HostSession(TwoLines)
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            File.WriteAllLines(dwg, TwoLines)
            Using f As New DwgEditor()
                f.Show()
                Item(Of ToolStripMenuItem)(f, "DwgBak").Checked = False
                DialogAnswers.RunAnswering(Sub() Item(Of ToolStripButton)(f, "FilOpn").PerformClick(), Sub(x) Return, dwg)
                Dim grid = Ctl(Of DataGridView)(f, "PrpGrd")
                ' Cell (1,0) of the properties grid is the one edited; the saved title shows it as
                ' the title field.
                grid.CurrentCell = grid(1, 0)
                grid.BeginEdit(True)
                grid.EditingControl.Text = "Plan"
                grid.EndEdit()
                Item(Of ToolStripButton)(f, "FilSav").PerformClick()
            End Using
            Using db = ReadBack(dwg)
                ' The title is saved even though the drawing has no custom properties.
                Assert.Equal("Plan", db.SummaryInfo.Title)
            End Using
        End Using
    End Sub

    ' DisVueSel (a chosen view is restored through the host's command line, which is not answered here; this is the branch before it)
    <Fact>
    Public Sub ViewSelectSaysSoWhenTheDrawingHasNoViews()
        Using s As New HostSession(TwoLines)
            ' ViewSelect is looked up by name in the plug-in assembly and invoked as a shared
            ' method with no arguments.
            GetType(AppCommands).Assembly.GetType("ToolPac.LyoCmdUtils").GetMethod("ViewSelect").Invoke(Nothing, Nothing)
            ' A drawing with no views stops at this message.
            Assert.Contains("DS> No Views Defined !!!", s.Output)
        End Using
    End Sub

    ' DwgClsMul (reading another drawing's DBMOD needs the host's COM object, which Mono lacks; this is the branch without it)
    <Fact>
    Public Sub CloseMultipleLeavesTheActiveDrawingOutOfItsList()
        Using s As New HostSession(TwoLines)
            ' Closing every other document leaves only the active one open.
            For Each d In Application.DocumentManager.Cast(Of Document)().Where(Function(x) x IsNot s.Document).ToList()
                d.CloseAndDiscard()
            Next
            ' FrmOpt chooses the close mode, which shows in the title.
            AppSupport.FrmOpt = "Close"
            Using f As New DwgSaveClose()
                f.Show()
                Assert.EndsWith("Close", f.Text)
                ' The active drawing is left out of the list, so the list is empty.
                Assert.Equal(0, Ctl(Of DataGridView)(f, "DwgGrd").Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow))
            End Using
            ' The active document is still open afterwards.
            Assert.Contains(s.Document, Application.DocumentManager.Cast(Of Document)())
        End Using
    End Sub

    ' DwgCnvFil (the conversion itself runs through the host's COM object, which Mono lacks; Esc at the format prompt stops before it)
    <Fact>
    Public Sub ConvertAsksForTheTargetFormatAndEscLeavesTheFileAlone()
        ' "*CANCEL*" answers the format prompt as Esc would.
        Using s As New HostSession(TwoLines, "*CANCEL*")
            Dim dwg = Path.Combine(s.Folder, "test.dwg"), before = File.ReadAllText(dwg)
            DialogAnswers.RunAnswering(Sub() DwgCmdUtils.Convert(), dwg)
            ' The prompt offers the listed target formats.
            Assert.Contains("DS> Convert to [BMP/DGN/DWG/DXF/EPS/WMF]", s.Output)
            Assert.Equal(before, File.ReadAllText(dwg))
            ' No converted file is written next to the drawing.
            Assert.False(File.Exists(Path.ChangeExtension(dwg, ".dxf")))
        End Using
    End Sub

    ' DwgImpFlt
    <Fact>
    Public Sub ImportFiltersAddsTheFilterAndTheGroupWithItsLayerFromThePickedDrawing()
        Using s As New HostSession(TwoLines)
            Dim src = Path.Combine(s.Folder, "site.dwg")
            File.WriteAllLines(src, {"LayerTableRecord|30|2|Name=Trees"})
            Using db = ReadBack(src)
                ' The source drawing is given a property filter Red with the expression COLOR=="1"
                ' and a group Plants holding layer Trees (handle 30).
                Dim tree = db.LayerFilters, plants As New Teigha.LayerManager.LayerGroup With {.Name = "Plants"}
                plants.LayerIds.Add(db.GetObjectId(False, New Handle(&H30), 0))
                tree.Root.NestedFilters.Add(New Teigha.LayerManager.LayerFilter With {.Name = "Red", .FilterExpression = "COLOR==""1"""})
                tree.Root.NestedFilters.Add(plants)
                db.LayerFilters = tree
                ' The filter tree is saved back to site.dwg so the dialog reads it from the file.
                db.SaveAs(src, DwgVersion.Current)
            End Using
            Using f As New DwgImpFilter()
                f.Show()
                DialogAnswers.RunAnswering(Sub() Item(Of ToolStripButton)(f, "FilOpn").PerformClick(), Sub(x) Return, src)
                Dim rows = Ctl(Of DataGridView)(f, "PrcGrd").Rows.Cast(Of DataGridViewRow)().
                    Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)))).ToArray()
                ' Each row reads: checked, name, kind, and then the expression for a filter or the
                ' layer names for a group.
                Assert.Equal({"True|Red|Filter|COLOR==""1""", "True|Plants|Group|Trees"}, rows)
                Item(Of ToolStripButton)(f, "Accept").PerformClick()
            End Using
            ' Host-built filters are flagged DynamicallyGenerated and are skipped, leaving only
            ' the imported ones in order.
            Dim added = s.Database.LayerFilters.Root.NestedFilters.Where(Function(x) Not x.DynamicallyGenerated).ToList()
            Assert.Equal({"Red", "Plants"}, added.Select(Function(x) x.Name).ToArray())
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' The imported group holds exactly one layer, which opens in this drawing's
                ' transaction as Trees.
                Dim id = DirectCast(added(1), Teigha.LayerManager.LayerGroup).LayerIds.Cast(Of ObjectId)().Single()
                Assert.Equal("Trees", DirectCast(tr.GetObject(id, OpenMode.ForRead), LayerTableRecord).Name)
            End Using
        End Using
    End Sub
End Class
