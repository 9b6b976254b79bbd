Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Xref, link and import commands: each runs its own code (behind the licence gate, or from
''' the host's prompt where AppCommands runs it without one) against drawings written here.
Public Class XrefLinkTests

    ''' <summary>
    ''' One model-space line with handle 30. Its fields are type, handle, owner (left empty here)
    ''' and then name=value properties. Tests use it both as a drawing file's content and as a
    ''' session's starting drawing.
    ''' </summary>
    Private Shared ReadOnly Plain As String() = {"Line|30||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"}

    ''' <summary>
    ''' Writes the lines to name in the session folder and returns the full path. Objects later
    ''' reads such files back with ReadDwgFile, so these text lines stand as the drawings the
    ''' commands open.
    ''' </summary>
    Private Shared Function Dwg(s As HostSession, name As String, ParamArray lines As String()) As String
        Dim file = Path.Combine(s.Folder, name)
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    ''' The objects of a drawing file, read as the code reads other drawings.
    Private Shared Function Objects(file As String) As List(Of DBObject)
        ' With no default objects and no document, the database holds only what the file supplies.
        Dim db As New Database(False, True)
        db.ReadDwgFile(file, FileShare.Read, True, "")
        Return All(db)
    End Function

    ''' Every block of a drawing and the entities each holds.
    Private Shared Function All(db As Database) As List(Of DBObject)
        ' Block table records are added as well as the entities they own, so callers filter with
        ' OfType. Model space, paper space and xref blocks all land in the same list.
        Dim found As New List(Of DBObject)
        ' The transaction only reads and is disposed without Commit. The objects it returns are
        ' still read after it ends, as every caller here does.
        Using tr = db.TransactionManager.StartTransaction()
            Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            For Each id As ObjectId In bt
                Dim btr = DirectCast(tr.GetObject(id, OpenMode.ForRead), BlockTableRecord)
                found.Add(btr)
                For Each e As ObjectId In btr
                    found.Add(tr.GetObject(e, OpenMode.ForRead))
                Next
            Next
        End Using
        Return found
    End Function

    ' ---- xrefs

    <Fact>
    Public Sub XrfPthTypMakesRelativeXrefPathsAbsoluteAndKeepsABackup()
        Using s As New HostSession(Plain, "Absolute")
            ' The relative path sub/site.dwg must come back as Path.Combine(folder, "sub",
            ' "site.dwg"), resolved against the folder that host.dwg sits in.
            Dim host = Dwg(s, "host.dwg", "BlockTableRecord|40|1|Name=SITE|PathName=sub/site.dwg")
            RunAnswering(AddressOf XrefCmdUtils.ChangePathType, host)
            Dim site = Objects(host).OfType(Of BlockTableRecord)().Single(Function(b) b.Name = "SITE")
            Assert.Equal(Path.Combine(s.Folder, "sub", "site.dwg"), site.PathName)
            ' Besides rewriting host.dwg, the command must leave host.bak in the same folder.
            Assert.True(File.Exists(Path.Combine(s.Folder, "host.bak")))
        End Using
    End Sub

    <Fact>
    Public Sub XrfAttMulAttachesTheListedDrawingToEachDrawingProcessed()
        Using s As New HostSession(Plain)
            Dim host = Dwg(s, "host.dwg", Plain)
            Dim site = Dwg(s, "site.dwg", "Circle|30||Layer=0|Center=0,0,0|Radius=3")
            Using f As New XrefAttach()
                f.Show()
                ' A PrcGrd row names a drawing and its folder; host.dwg is the only drawing
                ' processed.
                Ctl(Of DataGridView)(f, "PrcGrd").Rows.Add("host.dwg", s.Folder)
                ' The asserts read back four of this row's values: 1,2,0 as the position, 2,2,2 as
                ' the X scale, XREF as the layer and site as the block's path.
                Ctl(Of DataGridView)(f, "AttGrd").Rows.Add("SITE", "Attach", "Model", "XREF", "1,2,0", "2,2,2", "0", "Full", site)
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            ' Read from the file on disk after the form is disposed, so the changes must have been
            ' saved.
            Dim objs = Objects(host)
            Assert.Equal(site, objs.OfType(Of BlockTableRecord)().Single(Function(b) b.Name = "SITE").PathName)
            ' Single holds because the host's own line is not a BlockReference, so the new insert
            ' is the only one.
            Dim ref = objs.OfType(Of BlockReference)().Single()
            Assert.Equal(New Point3d(1, 2, 0), ref.Position)
            Assert.Equal("XREF", ref.Layer)
            Assert.Equal(2.0, ref.ScaleFactors.X)
        End Using
    End Sub

    <Fact>
    Public Sub XrfDetMulDetachesOnlyTheListedXrefAndItsInserts()
        Using s As New HostSession(Plain)
            ' Two xref blocks with handles 40 and 42, each with one insert, 50 and 51.
            Dim host = Dwg(s, "host.dwg", "BlockTableRecord|40|1|Name=SITE|PathName=/proj/site.dwg",
                           "BlockTableRecord|42|1|Name=GRID|PathName=/proj/grid.dwg",
                           "BlockReference|50||Layer=0|BlockTableRecord=40|Position=0,0,0",
                           "BlockReference|51||Layer=0|BlockTableRecord=42|Position=0,0,0")
            Using f As New XrefDetach()
                f.Show()
                Ctl(Of RadioButton)(f, "DetSel").Checked = True
                Ctl(Of DataGridView)(f, "PrcGrd").Rows.Add("host.dwg", s.Folder)
                ' Only site.dwg under /proj is listed. GRID and its insert 51 must survive, while
                ' SITE and insert 50 go.
                Ctl(Of DataGridView)(f, "DetGrd").Rows.Add("site.dwg", "/proj")
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            Dim objs = Objects(host)
            Assert.Equal({"GRID"}, objs.OfType(Of BlockTableRecord)().Where(Function(b) b.IsFromExternalReference).Select(Function(b) b.Name))
            ' The handle field is read as hex, so handle 51 in the lines is &H51 here.
            Assert.Equal(&H51L, objs.OfType(Of BlockReference)().Single().Handle.Value)
        End Using
    End Sub

    <Fact>
    Public Sub XrfExtMulCopiesTheXrefObjectsOfTheCheckedLayersAndDetachesIt()
        Dim lines = {"LayerTableRecord|60|2|Name=SITE\|WALL", "LayerTableRecord|61|2|Name=SITE\|DOOR",
                     "BlockTableRecord|40|1|Name=SITE|PathName=C:\\proj\\site.dwg",
                     "Line|41|40|Layer=SITE\|WALL|StartPoint=0,0,0|EndPoint=5,0,0",
                     "Circle|42|40|Layer=SITE\|DOOR|Center=0,0,0|Radius=1",
                     "BlockReference|50||Layer=0|BlockTableRecord=40|Position=0,0,0"}
        Using s As New HostSession(lines)
            Using f As New XrefExtract()
                f.Show()
                Dim layers = Ctl(Of CheckedListBox)(f, "LayLst")
                ' Only SITE|DOOR is unchecked, so only the line on SITE|WALL should be copied into
                ' model space.
                layers.SetItemChecked(layers.Items.IndexOf("SITE|DOOR"), False)
                Ctl(Of CheckBox)(f, "DetXrf").Checked = True
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            ' The result is read from the session's open database, not from a file.
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), OpenMode.ForRead), BlockTableRecord)
                Dim kept = ms.Cast(Of ObjectId)().Select(Function(id) DirectCast(tr.GetObject(id, OpenMode.ForRead), Entity)).ToList()
                Dim line = Assert.Single(kept.OfType(Of Line)().Where(Function(l) l.Layer = "SITE|WALL"))
                Assert.Equal(New Point3d(5, 0, 0), line.EndPoint)
                Assert.Empty(kept.OfType(Of Circle)())
                Assert.Empty(kept.OfType(Of BlockReference)())
                ' Passing openErased True is needed to open block 40 at all once it is detached.
                ' IsErased then shows the block was removed, not just left without inserts.
                Assert.True(tr.GetObject(s.Database.GetObjectId(False, New Handle(&H40), 0), OpenMode.ForRead, True).IsErased)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub XrfRevRefFindsTheDrawingsThatReferenceTheLookupFile()
        Using s As New HostSession(Plain)
            ' a.dwg has the exact path and name. b.dwg has the same file name under another
            ' folder. c.dwg names a different file and must not appear.
            Dwg(s, "a.dwg", "BlockTableRecord|40|1|Name=SITE|PathName=/proj/site.dwg")
            Dwg(s, "b.dwg", "BlockTableRecord|40|1|Name=PLAN|PathName=/old/site.dwg")
            Dwg(s, "c.dwg", "BlockTableRecord|40|1|Name=GRID|PathName=/proj/grid.dwg")
            Using f As New XrefLookup()
                f.Show()
                Ctl(Of DataGridView)(f, "FndGrd").Rows.Add("site.dwg", "/proj")
                Ctl(Of TextBox)(f, "SrcFol").Text = s.Folder
                Ctl(Of Button)(f, "PrcTog").PerformClick()
                ' Each result row is reduced to its first two cells and the file name of its
                ' third, so the folder does not enter the comparison.
                Dim rows = Ctl(Of DataGridView)(f, "ResGrd").Rows.Cast(Of DataGridViewRow)().
                    Select(Function(r) r.Cells(0).Value & " " & r.Cells(1).Value & " " & Path.GetFileName(CStr(r.Cells(2).Value))).ToList()
                ' a.dwg matches on path and file, b.dwg on name only, and nothing is listed for
                ' c.dwg.
                Assert.Equal({"Path+File site a.dwg", "Name=Name site b.dwg"}, rows)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub XrfRevRefFindsAnXrefBlockNamedAfterTheLookupFile()
        Using s As New HostSession(Plain)
            ' The path points at base.dwg elsewhere, so only the block name SITE ties d.dwg to
            ' site.dwg. The result is reported as Name=Block.
            Dwg(s, "d.dwg", "BlockTableRecord|40|1|Name=SITE|PathName=/other/base.dwg")
            Using f As New XrefLookup()
                f.Show()
                Ctl(Of DataGridView)(f, "FndGrd").Rows.Add("site.dwg", "/proj")
                Ctl(Of TextBox)(f, "SrcFol").Text = s.Folder
                Ctl(Of Button)(f, "PrcTog").PerformClick()
                Dim rows = Ctl(Of DataGridView)(f, "ResGrd").Rows.Cast(Of DataGridViewRow)().
                    Select(Function(r) r.Cells(0).Value & " " & r.Cells(1).Value & " " & Path.GetFileName(CStr(r.Cells(2).Value))).ToList()
                Assert.Equal({"Name=Block site d.dwg"}, rows)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub XrfOpnDwgOpensTheTickedXrefDrawings()
        ' The session drawing has SITE with two inserts, at the origin and at 9,0,0, and GRID with
        ' none.
        Using s As New HostSession({"BlockTableRecord|40|1|Name=SITE|PathName=site.dwg",
                                    "BlockTableRecord|42|1|Name=GRID|PathName=grid.dwg",
                                    "BlockReference|50||Layer=0|BlockTableRecord=40|Position=0,0,0",
                                    "BlockReference|51||Layer=0|BlockTableRecord=40|Position=9,0,0"})
            Dim site = Dwg(s, "site.dwg", Plain)
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' SITE's path is rewritten to the file just written so the open step finds a real
                ' drawing; grid.dwg is never written.
                DirectCast(tr.GetObject(s.Database.GetObjectId(False, New Handle(&H40), 0), OpenMode.ForWrite), BlockTableRecord).PathName = site
                tr.Commit()
            End Using
            ' OpnCol is shared static state, cleared so the assert below sees only this run's
            ' opens.
            AppSupport.OpnCol.Clear()
            Using f As New XrefOpen()
                f.Show()
                Dim grid = Ctl(Of DataGridView)(f, "PrcGrd")
                ' A single row with quantity "2" counts inserts 50 and 51. GRID, with no insert,
                ' is not listed.
                Assert.Equal(1, grid.RowCount)
                Assert.Equal("2", grid.Item("_Qty", 0).Value)
                ' Ticking the _Select cell is what chooses the row for Accept.
                grid.Item("_Select", 0).Value = True
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            Assert.Equal({site}, AppSupport.OpnCol.Cast(Of String)())
            ' Opening the recorded path then makes it the active document.
            SupExtEditor.DwgOpen(SupExtEditor.ActEdt, site, False)
            Assert.Equal(site, Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Name)
        End Using
    End Sub

    ' ---- links (run from the host's prompt without the licence gate)

    ''' A text linked to note.txt (relative to the drawing) as LinkSupport stores it, with the source time given.
    Private Shared Function LinkedText(time As String) As String()
        ' The XData values run in this order: the application name, "1.0", the link type DOC, the
        ' source note.txt, two empty strings, the source time, then "N". Tests read index 6 as the
        ' stored time and index 7 as the lock flag.
        Return {"MText|31||Layer=0|Contents=old|Location=0,0,0|TextHeight=2.5|XData=1001:s:DSTP_LINKED;1000:s:1.0;1000:s:DOC;" &
                "1000:s:note.txt;1000:s:;1000:s:;1000:s:" & time & ";1000:s:N"}
    End Function

    Private Shared Function Linked(ent As Entity) As Object()
        ' Values keep their order with the application name first, so the indices match the order
        ' written in LinkedText.
        Return ent.GetXDataForApplication("DSTP_LINKED").AsArray().Select(Function(v) v.Value).ToArray()
    End Function

    Private Shared Function RunAtPrompt(command As String, onForm As Action(Of Form), ParamArray answers As String()) As List(Of String)
        ' Loads the plugin assembly into the host so the command name resolves at the prompt.
        HostProgram.LoadPlugin(GetType(AppStartup).Assembly.Location)
        Try
            Return RunAnswering(Sub() HostProgram.RunCommand(command), onForm, answers)
        Finally
            ' Unloading in Finally keeps a failing command from leaving the plugin loaded for the
            ' next test.
            HostProgram.Unload()
        End Try
    End Function

    <Fact>
    Public Sub LnkAddDocPlacesTheTextFileAsLinkedMText()
        ' The session strings feed the prompts. 0,10 becomes the text's location, and the asserted
        ' width of 20 is 20 minus 0 between the two points.
        Using s As New HostSession(Plain, "0,10", "20,10")
            Dim note = Path.Combine(s.Folder, "note.txt")
            File.WriteAllText(note, "first line")
            RunAtPrompt("LnkAddDoc", Nothing, note)
            Dim m = All(s.Database).OfType(Of MText)().Single()
            Assert.Equal("first line", m.Contents)
            Assert.Equal(New Point3d(0, 10, 0), m.Location)
            Assert.Equal(20.0, m.Width, 6)
            Dim data = Linked(m)
            Assert.Equal({"DSTP_LINKED", "1.0", "DOC"}, data.Take(3))
            Assert.EndsWith("note.txt", CStr(data(3)))
            ' Index 6 must equal the time SupGenSystem.FileTime gives for note.txt.
            Assert.Equal(SupGenSystem.FileTime(note), data(6))
        End Using
    End Sub

    <Fact>
    Public Sub LnkAddTblPlacesTheCsvFileAsALinkedTable()
        Using s As New HostSession(Plain, "5,5")
            Dim csv = Path.Combine(s.Folder, "parts.csv")
            File.WriteAllLines(csv, {"name,qty", "bolt,4", "nut,10"})
            Dim clicked = False
            ' The handler sees the forms shown during the command. The flag lets only the first
            ' TblMakeNew be driven.
            RunAtPrompt("LnkAddTbl", Sub(f)
                                         Dim d = TryCast(f, TblMakeNew)
                                         If d Is Nothing OrElse clicked Then Return
                                         clicked = True
                                         ' BeginInvoke queues the clicks to run once the dialog's
                                         ' message loop is running, not inside the callback that
                                         ' reports the form.
                                         f.BeginInvoke(Sub()
                                                           d.ActSel.PerformClick()
                                                           d.Accept.PerformClick()
                                                       End Sub)
                                     End Sub, csv)
            Dim t = All(s.Database).OfType(Of Table)().Single()
            Assert.Equal(New Point3d(5, 5, 0), t.Position)
            ' The CSV header "name" lands in row 1 rather than row 0. So nut, the third CSV line,
            ' is in row 3, with its quantity 10 in column 1.
            Assert.Equal("name", t.Cells(1, 0).TextString)
            Assert.Equal("nut", t.Cells(3, 0).TextString)
            Assert.Equal(10, CInt(t.Cells(3, 1).Value))
            ' Index 2 is the link type, TBL for a table.
            Assert.Equal("TBL", Linked(t)(2))
        End Using
    End Sub

    <Fact>
    Public Sub LnkUpdTblFitsTheTableToASourceWithFewerColumns()
        Using s As New HostSession(Plain)
            Dim dt As New System.Data.DataTable("parts")
            dt.Columns.Add("name") : dt.Columns.Add("qty")
            dt.Rows.Add("bolt", "4")
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ms = DirectCast(tr.GetObject(s.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                Dim t As New Table
                ' Starts with 3 rows and 4 columns, more columns than the two in dt.
                t.SetSize(3, 4)
                ms.AppendEntity(t) : tr.AddNewlyCreatedDBObject(t, True)
                Dim st = DirectCast(tr.GetObject(s.Database.Tablestyle, OpenMode.ForWrite), TableStyle)
                ' With the title suppressed the header sits in row 0. That is why "name" and "qty"
                ' are read from row 0 and "bolt" from row 1.
                st.IsTitleSuppressed = True
                ' The transaction is never committed; the asserts run on the open table inside it.
                LinkSupport.UpdateTblObject(t, st, dt)
                ' The four columns must shrink to dt's two.
                Assert.Equal(2, t.Columns.Count)
                Assert.Equal({"name", "qty", "bolt"}, {t.Cells(0, 0).TextString, t.Cells(0, 1).TextString, t.Cells(1, 0).TextString})
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LnkAddSprPlacesTheSheetAsALinkedBlockOfCellTexts()
        Using s As New HostSession(Plain, "5,5")
            Dim xlsx = Path.Combine(s.Folder, "parts.xlsx")
            ' The parts of a workbook as Excel writes them (no namespace prefixes): one sheet, two text cells.
            Using z As New Ionic.Zip.ZipFile()
                ' There are no namespaces and no relationships part, so the sheet name Sheet1
                ' comes from workbook.xml alone.
                z.AddEntry("xl/workbook.xml", "<workbook><sheets><sheet name=""Sheet1""/></sheets></workbook>")
                z.AddEntry("xl/sharedStrings.xml", "<sst><si><t>bolt</t></si><si><t>nut</t></si></sst>")
                z.AddEntry("xl/styles.xml", "<styleSheet><fonts><font><sz val=""10""/><name val=""Arial""/></font></fonts>" &
                           "<fills><fill><patternFill patternType=""none""/></fill></fills><borders><border/></borders>" &
                           "<cellXfs><xf fontId=""0"" fillId=""0"" borderId=""0"" numFmtId=""0""/></cellXfs></styleSheet>")
                ' A1 and B1 are shared-string cells with indices 0 and 1, which map to bolt and
                ' nut in sharedStrings.xml.
                z.AddEntry("xl/worksheets/sheet1.xml", "<worksheet><cols><col min=""1"" max=""2"" width=""12""/></cols><sheetData>" &
                           "<row r=""1""><c r=""A1"" t=""s"" s=""0""><v>0</v></c><c r=""B1"" t=""s"" s=""0""><v>1</v></c></row></sheetData></worksheet>")
                z.Save(xlsx)
            End Using
            Dim clicked = False
            RunAtPrompt("LnkAddSpr", Sub(f)
                                         Dim d = TryCast(f, SprMakeNew)
                                         If d Is Nothing OrElse clicked Then Return
                                         clicked = True
                                         f.BeginInvoke(Sub()
                                                           d.ActSel.PerformClick()
                                                           ' The scale of 2 entered here is asserted as the
                                                           ' insert's X scale factor.
                                                           d.SclFac.Text = "2"
                                                           d.Accept.PerformClick()
                                                       End Sub)
                                     End Sub, xlsx)
            Dim ref = All(s.Database).OfType(Of BlockReference)().Single()
            Assert.Equal(New Point3d(5, 5, 0), ref.Position)
            Assert.Equal(2.0, ref.ScaleFactors.X)
            ' After the application name and version come the type SPR, the file name parts.xlsx
            ' and the sheet name.
            Assert.Equal({"SPR", "parts.xlsx", "Sheet1"}, Linked(ref).Skip(2).Take(3))
            ' The cell texts live in the block definition the reference points to, not in model
            ' space.
            Dim texts = All(s.Database).OfType(Of MText)().Where(Function(m) m.OwnerId = ref.BlockTableRecord).Select(Function(m) m.Text)
            Assert.Equal({"bolt", "nut"}, texts.OrderBy(Function(t) t))
        End Using
    End Sub

    <Fact>
    Public Sub LnkAddSprReadsASheetStoredUnderItsOwnPartName()
        Using s As New HostSession(Plain, "5,5")
            Dim xlsx = Path.Combine(s.Folder, "parts.xlsx")
            ' Excel stores the sheet "Parts" as sheet1.xml and names that part in the workbook's relationships.
            Using z As New Ionic.Zip.ZipFile()
                ' The sheet Parts carries r:id rId1, which workbook.xml.rels resolves to
                ' worksheets/sheet1.xml. Index 4 must read Parts, the workbook's name for the
                ' sheet, not the part's file name.
                z.AddEntry("xl/workbook.xml", "<workbook xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships"">" &
                           "<sheets><sheet name=""Parts"" sheetId=""1"" r:id=""rId1""/></sheets></workbook>")
                z.AddEntry("xl/_rels/workbook.xml.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships"">" &
                           "<Relationship Id=""rId1"" Target=""worksheets/sheet1.xml""/></Relationships>")
                z.AddEntry("xl/sharedStrings.xml", "<sst><si><t>bolt</t></si></sst>")
                z.AddEntry("xl/styles.xml", "<styleSheet><fonts><font><sz val=""10""/><name val=""Arial""/></font></fonts>" &
                           "<fills><fill><patternFill patternType=""none""/></fill></fills><borders><border/></borders>" &
                           "<cellXfs><xf fontId=""0"" fillId=""0"" borderId=""0"" numFmtId=""0""/></cellXfs></styleSheet>")
                ' The single cell A1 holds shared-string index 0, which is bolt.
                z.AddEntry("xl/worksheets/sheet1.xml", "<worksheet><cols><col min=""1"" max=""1"" width=""12""/></cols><sheetData>" &
                           "<row r=""1""><c r=""A1"" t=""s"" s=""0""><v>0</v></c></row></sheetData></worksheet>")
                z.Save(xlsx)
            End Using
            Dim clicked = False
            RunAtPrompt("LnkAddSpr", Sub(f)
                                         Dim d = TryCast(f, SprMakeNew)
                                         If d Is Nothing OrElse clicked Then Return
                                         clicked = True
                                         f.BeginInvoke(Sub()
                                                           d.ActSel.PerformClick()
                                                           d.Accept.PerformClick()
                                                       End Sub)
                                     End Sub, xlsx)
            Dim ref = All(s.Database).OfType(Of BlockReference)().Single()
            Assert.Equal("Parts", Linked(ref)(4))
            Assert.Equal({"bolt"}, All(s.Database).OfType(Of MText)().Where(Function(m) m.OwnerId = ref.BlockTableRecord).Select(Function(m) m.Text))
        End Using
    End Sub

    <Fact>
    Public Sub LnkAddDocReadsAnOdtListWithoutAStyleName()
        Using s As New HostSession(Plain, "0,10", "20,10")
            Dim odt = Path.Combine(s.Folder, "note.odt")
            Using z As New Ionic.Zip.ZipFile()
                ' The list element carries no style-name attribute, and the paragraph inside it
                ' must still be read.
                z.AddEntry("content.xml", "<office:document-content xmlns:office=""urn:oasis:names:tc:opendocument:xmlns:office:1.0"" " &
                           "xmlns:text=""urn:oasis:names:tc:opendocument:xmlns:text:1.0""><office:body><office:text>" &
                           "<text:list><text:list-item><text:p>bolt</text:p></text:list-item></text:list></office:text></office:body></office:document-content>")
                z.Save(odt)
            End Using
            RunAtPrompt("LnkAddDoc", Nothing, odt)
            Assert.Contains("bolt", All(s.Database).OfType(Of MText)().Single().Contents)
        End Using
    End Sub

    <Fact>
    Public Sub LnkUpdSelRefreshesTheTextFromItsNewerSource()
        ' The source time in 2000 is older than note.txt as written just now. The answer "31"
        ' picks the MText by its handle.
        Using s As New HostSession(LinkedText("2000-01-01 00:00:00Z"), "31")
            Dim note = Path.Combine(s.Folder, "note.txt")
            File.WriteAllText(note, "new text")
            RunAtPrompt("LnkUpdSel", Nothing)
            ' The count message goes to the session output.
            Assert.Contains("DS> Total of (1) Objects Updated !!!", s.Output)
            Dim m = All(s.Database).OfType(Of MText)().Single()
            Assert.Equal("new text", m.Contents)
            ' After the refresh, index 6 holds the source file's new time.
            Assert.Equal(SupGenSystem.FileTime(note), Linked(m)(6))
        End Using
    End Sub

    <Fact>
    Public Sub LnkObjPrpShowsTheLinkAndStoresTheLockChosen()
        Using s As New HostSession(LinkedText("2000-01-01 00:00:00Z"), "31")
            Dim shown As String = Nothing
            RunAtPrompt("LnkObjPrp", Sub(f)
                                         ' Only the first ComPropEdit is handled; any other form
                                         ' passes through untouched.
                                         If Not TypeOf f Is ComPropEdit OrElse shown IsNot Nothing Then Return
                                         shown = Ctl(Of Label)(f, "LnkTyp").Text & " " & Ctl(Of Label)(f, "LnkFil").Text
                                         ' With update off and lock on, the text keeps "old" while
                                         ' index 7 changes from N to Y.
                                         Ctl(Of CheckBox)(f, "UpdLnk").Checked = False
                                         Ctl(Of CheckBox)(f, "ObjLok").Checked = True
                                         Ctl(Of Button)(f, "Accept").PerformClick()
                                     End Sub)
            ' The labels show DOC as Document, followed by the file name.
            Assert.Equal("Document note.txt", shown)
            Dim m = All(s.Database).OfType(Of MText)().Single()
            Assert.Equal("Y", Linked(m)(7))
            Assert.Equal("old", m.Contents)
        End Using
    End Sub

    <Fact>
    Public Sub LnkRunAppRefusesSourcesOfNoLinkedFormatAndObjectsWithoutALink()
        ' The first object is the linked text pointing at plan.dwg instead of note.txt; the second
        ' is the plain line with no link data. The answers 31 then 30 select them in turn for the
        ' two runs.
        Dim lines = {LinkedText("2000-01-01 00:00:00Z")(0).Replace("note.txt", "plan.dwg"), Plain(0)}
        Using s As New HostSession(lines, "31", "30")
            RunAtPrompt("LnkRunApp", Nothing)
            RunAtPrompt("LnkRunApp", Nothing)
            ' Each run prints its own refusal, one per selected object.
            Assert.Contains("DS> Linked Source Is Not A Supported File Type !!!", s.Output)
            Assert.Contains("DS> Object Does Not Contain Link2CAD XData !!!", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub LnkSysDefOpensTheSettingsDialog()
        Using s As New HostSession(Plain)
            Dim shown As Form = Nothing
            RunAtPrompt("LnkSysDef", Sub(f)
                                         ' Records the dialog and closes it so the command can
                                         ' return.
                                         shown = f
                                         f.Close()
                                     End Sub)
            Assert.IsType(Of AppSettings)(shown)
        End Using
    End Sub

    <Fact>
    Public Sub TesttpIsACommandThatDoesNothing()
        Using s As New HostSession(Plain)
            HostProgram.LoadPlugin(GetType(AppStartup).Assembly.Location)
            ' Output length is taken after loading, so plugin load messages are not counted.
            Dim before = s.Output.Length
            HostProgram.RunCommand("TESTTP")
            Dim printed = s.Output.Substring(before)
            HostProgram.Unload()
            ' At most whitespace may have been printed.
            Assert.Equal("", printed.Trim())
        End Using
    End Sub

    ' ---- import and export

    ''' ImpCmdUtils is a Friend module: its bodies are called as AppCommands calls them, by name.
    Private Shared Sub RunImport(name As String, file As String)
        ' ImpCmdUtils is found by its full name in the assembly of AppCommands. GetMethod with a
        ' name alone finds only public members, and Invoke with Nothing as target calls the shared
        ' method with no arguments.
        Dim m = GetType(AppCommands).Assembly.GetType("ToolPac.ImpCmdUtils").GetMethod(name)
        RunAnswering(Sub() m.Invoke(Nothing, Nothing), file)
    End Sub

    <Fact>
    Public Sub ImpShpFilDrawsEachShapefilePolylineOnTheFilesLayer()
        Using s As New HostSession(Plain)
            Dim shp = Path.Combine(s.Folder, "roads.shp")
            ' Integers written through big are byte-reversed from BinaryWriter's little-endian
            ' order; all other values are written as is.
            Using w As New BinaryWriter(File.Create(shp))
                Dim big = Sub(v As Integer) w.Write(BitConverter.GetBytes(v).Reverse().ToArray())
                big(9994)
                For i = 1 To 5 : w.Write(0) : Next
                big(0) : w.Write(1000) : w.Write(3)
                For i = 1 To 8 : w.Write(0.0) : Next
                big(1) : big(48)
                w.Write(3)
                For Each v In {0.0, 0.0, 10.0, 5.0} : w.Write(v) : Next
                w.Write(1) : w.Write(3) : w.Write(0)
                ' The record holds one part starting at point 0, followed by three points (0,0),
                ' (10,0) and (10,5), the vertices the asserts expect.
                For Each v In {0.0, 0.0, 10.0, 0.0, 10.0, 5.0} : w.Write(v) : Next
            End Using
            RunImport("ShapeFile", shp)
            Dim pl = All(s.Database).OfType(Of Polyline)().Single()
            ' The layer is named after the file's base name, roads.
            Assert.Equal("roads", pl.Layer)
            Assert.Equal({New Point2d(0, 0), New Point2d(10, 0), New Point2d(10, 5)}, Enumerable.Range(0, pl.NumberOfVertices).Select(Function(i) pl.GetPoint2dAt(i)))
        End Using
    End Sub

    <Fact>
    Public Sub ImpGraFilMakesABlockOfTheSlideAndInsertsIt()
        Using s As New HostSession(Plain, "100,50")
            Dim sld = Path.Combine(s.Folder, "plan.sld")
            Using w As New BinaryWriter(File.Create(sld))
                w.Write(System.Text.Encoding.ASCII.GetBytes("AutoCAD Slide" & vbCrLf & Chr(26) & Chr(0)))
                w.Write(New Byte() {&H56, 2})
                For Each v As Short In {100, 100} : w.Write(v) : Next
                w.Write(0)
                ' The last four values, 10, 20, 30 and 40, are the endpoints asserted below for
                ' the line inside the block.
                For Each v As Short In {0, &H1234, 10, 20, 30, 40} : w.Write(v) : Next
                w.Write(New Byte() {0, &HFC})
            End Using
            RunImport("VectorBlock", sld)
            Dim ref = All(s.Database).OfType(Of BlockReference)().Single()
            ' The session answer 100,50 becomes the insertion point; the block takes the file's
            ' base name, plan.
            Assert.Equal(New Point3d(100, 50, 0), ref.Position)
            Assert.Equal("plan", ref.Name)
            Dim line = All(s.Database).OfType(Of Line)().Single(Function(l) l.OwnerId = ref.BlockTableRecord)
            Assert.Equal(New Point3d(10, 20, 0), line.StartPoint)
            Assert.Equal(New Point3d(30, 40, 0), line.EndPoint)
        End Using
    End Sub

    <Fact>
    Public Sub ExpGraFilWritesTheSelectedObjectsAsSvg()
        ' The session answer "30 31" selects both the line and the circle by handle.
        Using s As New HostSession({Plain(0), "Circle|31||Layer=0|Center=5,5,0|Radius=2"}, "30 31", "1")
            Dim svg = Path.Combine(s.Folder, "out.svg")
            RunAnswering(AddressOf MiscCmdUtils.SvgExport, svg)
            Dim text = File.ReadAllText(svg)
            ' Coordinates are written with three decimals, so 5 becomes "5.000" and 2 becomes
            ' "2.000".
            Assert.Contains("<circle cx=""5.000""", text)
            Assert.Contains("r=""2.000""", text)
            Assert.Contains("<line", text)
        End Using
    End Sub

    <Fact>
    Public Sub ImpPdfFilInsertsThePdfPageAsABlock()
        Using s As New HostSession(Plain)
            Dim pdf = Path.Combine(s.Folder, "sheet.pdf")
            Using doc As New PdfSharp.Pdf.PdfDocument()
                ' The content stream moves to 10,10, draws a line to 100,10 and strokes it: one
                ' segment 90 long.
                doc.AddPage().Contents.AppendContent().CreateStream(System.Text.Encoding.ASCII.GetBytes("10 10 m 100 10 l S"))
                doc.Save(pdf)
            End Using
            ' FrmOpt is set before PdfManager is created.
            AppSupport.FrmOpt = "TabIns"
            Using f As New PdfManager()
                f.Show()
                Dim others As New List(Of String)
                ' Any form other than the manager is recorded and closed. An empty list then shows
                ' that neither loading nor processing raised another dialog.
                Dim other = Sub(g As Form)
                                If g Is f Then Return
                                others.Add(g.Text)
                                g.Close()
                            End Sub
                ' The pdf path answers the file prompt raised by the load button.
                RunAnswering(Sub() Ctl(Of Button)(f, "FilLod").PerformClick(), other, pdf)
                ' Offsets 5 and 6 come back as the reference position (5,6,0).
                f.InsHor.Text = "5" : f.InsVer.Text = "6"
                f.ImpPth.Checked = True : f.InsExp.Checked = False : f.ClsCom.Checked = False
                RunAnswering(Sub() Ctl(Of Button)(f, "Process").PerformClick(), other)
                Assert.Empty(others)
            End Using
            Dim ref = All(s.Database).OfType(Of BlockReference)().Single()
            Assert.Equal(New Point3d(5, 6, 0), ref.Position)
            Dim curve = All(s.Database).OfType(Of Curve)().Single(Function(c) c.OwnerId = ref.BlockTableRecord)
            ' The length 90 is 100 minus 10 from the content stream, checked to six decimals.
            Assert.Equal(90.0, curve.GetDistanceAtParameter(curve.EndParam), 6)
        End Using
    End Sub
End Class
