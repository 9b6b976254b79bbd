Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports ToolPac

''' The multi-drawing editor, multiple insert and batch processor on an unreadable drawing, same-named underlays, block lists and leader rules.
Public Class DwgMultiDrawingTests

    ''' Opens the batch processor with only the task named, runs body on the shown form, then disposes the pages its Load took off.
    Friend Shared Sub WithProcess(task As String, body As Action(Of DwgProcess))
        ' The task is stored in AppSupport.FrmOpt before the form is created, so the value is
        ' already in place while DwgProcess is constructed and shown.
        AppSupport.FrmOpt = task
        Using f As New DwgProcess()
            ' The list is taken before Show, so it holds every page the form starts with,
            ' including any that are later removed from the TabControl and so are no longer
            ' disposed along with the form.
            Dim pages = Ctl(Of TabControl)(f, "TabCon").TabPages.Cast(Of TabPage)().ToList()
            Try
                f.Show()
                Ctl(Of CheckBox)(f, "DwgBak").Checked = False
                body(f)
            Finally
                ' This runs in Finally, so the pages are disposed even when an assertion inside
                ' body throws.
                For Each p In pages
                    p.Dispose()
                Next
            End Try
        End Using
    End Sub

    ''' Runs the task on one listed drawing and returns the status shown for it.
    Private Shared Function RunProcess(f As DwgProcess, dwg As String) As String
        Dim grid = Ctl(Of DataGridView)(f, "PrcLst")
        ' The row holds the drawing path and three empty cells. Only row 0 is read back, so this
        ' helper expects the drawing to be the first and only row in the list.
        grid.Rows.Add(dwg, "", "", "")
        Ctl(Of Button)(f, "StartStop").PerformClick()
        ' The status is read as soon as PerformClick returns, so the test relies on the whole run
        ' finishing inside that click. The status is in the fourth cell, index 3.
        Return CStr(grid.Rows(0).Cells(3).Value)
    End Function

    Private Shared Function ReadBack(dwg As String) As Database
        ' The database is created empty and without a document, and then filled from the file,
        ' which is opened with FileShare.Read. The caller owns the result and disposes it with
        ' Using.
        Dim db As New Database(False, True)
        db.ReadDwgFile(dwg, FileShare.Read, False, "")
        Return db
    End Function

    ' DwgEdtMul: a picked file that is no drawing fails to load, and the edit of the next drawing is still saved
    <Fact>
    Public Sub MultiEditorSavesTheNextDrawingAfterOneFailedToLoad()
        Using s As New HostSession({})
            Dim bad = Path.Combine(s.Folder, "bad.dwg"), dwg = Path.Combine(s.Folder, "job.dwg")
            File.WriteAllText(bad, "not a drawing")
            File.WriteAllLines(dwg, {"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"})
            Using f As New DwgEditor()
                f.Show()
                Ctl(Of ToolStripMenuItem)(f, "DwgBak").Checked = False
                ' Both paths are given as one answer, joined by "|", with the unreadable file
                ' first. The failed load therefore happens before the good drawing is opened.
                DialogAnswers.RunAnswering(Sub() Ctl(Of ToolStripButton)(f, "FilOpn").PerformClick(), Sub(x) Return, bad & "|" & dwg)
                Dim grid = Ctl(Of DataGridView)(f, "PrpGrd")
                ' Cell (1, 0) is the value column of the first property row. The later check on
                ' SummaryInfo.Title shows that this row is expected to hold the title.
                grid.CurrentCell = grid(1, 0)
                ' The edit goes through BeginEdit, the editing control and EndEdit, as a typed
                ' entry would, rather than setting the cell's Value directly.
                grid.BeginEdit(True)
                grid.EditingControl.Text = "Plan"
                grid.EndEdit()
                Ctl(Of ToolStripButton)(f, "FilSav").PerformClick()
            End Using
            ' The message includes the bracketed path, so it can match only the good drawing and
            ' never the one that failed.
            Assert.Contains("[" & dwg & "] Processed, Drawing File Updated!", s.Output)
            Using db = ReadBack(dwg)
                Assert.Equal("Plan", db.SummaryInfo.Title)
            End Using
        End Using
    End Sub

    ' DwgInsMul: two PDF files of the same name from two folders each keep their own definition
    <Fact>
    Public Sub InsertMultipleGivesEachSameNamedPdfItsOwnDefinition()
        Using s As New HostSession({})
            For Each sub1 In {"a", "b"}
                Directory.CreateDirectory(Path.Combine(s.Folder, sub1))
                ' Both folders get a file with the same name, plan.pdf, so the folder is the only
                ' difference between them.
                File.WriteAllText(Path.Combine(s.Folder, sub1, "plan.pdf"), "%PDF-1.4")
            Next
            Using f As New DwgInsMulti()
                f.Show()
                Ctl(Of CheckBox)(f, "UseArr").Checked = False
                For Each sub1 In {"a", "b"}
                    ' The third cell is the folder, which is the only value that tells the two
                    ' rows apart.
                    Ctl(Of DataGridView)(f, "PrcGrd").Rows.Add("Model", "plan.pdf", Path.Combine(s.Folder, sub1))
                Next
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            Dim refs = ModelSpace(s.Database).OfType(Of PdfReference)().ToList()
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim nod = DirectCast(tr.GetObject(s.Database.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
                Dim defs = DirectCast(tr.GetObject(nod.GetAt("ACAD_PDFDEFINITIONS"), OpenMode.ForRead), DBDictionary)
                ' A reference whose DefinitionId is missing from ACAD_PDFDEFINITIONS maps to "",
                ' so the test fails on a mismatch rather than throwing. For example, if both
                ' references shared folder a's definition, the result would be {a\plan.pdf,
                ' a\plan.pdf} and would not equal the expected pair. The comparison also relies on
                ' model space keeping the references in the same order as the rows.
                Dim files = refs.Select(Function(r) If(defs.Contains(r.DefinitionId), DirectCast(tr.GetObject(r.DefinitionId, OpenMode.ForRead), PdfDefinition).SourceFileName, "")).ToArray()
                Assert.Equal({Path.Combine(s.Folder, "a", "plan.pdf"), Path.Combine(s.Folder, "b", "plan.pdf")}, files)
            End Using
        End Using
    End Sub

    ' DwgLayRen: the layer pick list is made from the listed drawings that read, one that doesn't is passed over
    <Fact>
    Public Sub LayerPickListsTheLayersOfTheDrawingsThatRead()
        Using s As New HostSession({"LayerTableRecord|30|2|Name=Walls"})
            Dim bad = Path.Combine(s.Folder, "bad.dwg"), dwg = Path.Combine(s.Folder, "job.dwg")
            File.WriteAllText(bad, "not a drawing")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            WithProcess("Layer", Sub(f)
                                     Dim list = Ctl(Of DataGridView)(f, "PrcLst")
                                     ' The unreadable drawing is listed before the good one, so
                                     ' the pick list must still be built after skipping it.
                                     list.Rows.Add(bad, "", "", "")
                                     list.Rows.Add(dwg, "", "", "")
                                     Dim grid = Ctl(Of DataGridView)(f, "LayerPrcGrd")
                                     grid.Rows.Add()
                                     ' The current cell, column 0 of the empty row, is where the
                                     ' picked name is written.
                                     grid.CurrentCell = grid(0, 0)
                                     DialogAnswers.RunAnswering(Sub() Ctl(Of Button)(f, "LayerDatSel").PerformClick(),
                                                                Sub(w)
                                                                    ' Only the GenSelectCls window is answered. Any
                                                                    ' other window that appears is left as it is.
                                                                    If TypeOf w Is GenSelectCls Then
                                                                        Ctl(Of ListBox)(w, "LstBox").SelectedItem = "Walls"
                                                                        Ctl(Of Button)(w, "Accept").PerformClick()
                                                                    End If
                                                                End Sub)
                                     Assert.Equal("Walls", CStr(grid(0, 0).Value))
                                 End Sub)
        End Using
    End Sub

    ' DwgDelObj: block names typed one a line are each deleted
    <Fact>
    Public Sub DeleteBlocksErasesEachBlockNamedOnItsOwnLine()
        ' Each block definition holds one circle and is referenced once from model space.
        Using s As New HostSession({"BlockTableRecord|40|1|Name=Tag", "Circle|41|40|Center=0,0,0|Radius=1",
                                    "BlockTableRecord|42|1|Name=Door", "Circle|43|42|Center=0,0,0|Radius=2",
                                    "BlockReference|50||BlockTableRecord=40|Position=5,5,0", "BlockReference|51||BlockTableRecord=42|Position=9,5,0"})
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            WithProcess("Delete", Sub(f)
                                      f.DelBlkTog.Checked = True
                                      ' The names are typed in lower case, in the reverse order,
                                      ' and separated by vbCrLf, while the blocks are named "Tag"
                                      ' and "Door". Both must be gone afterwards, so the matching
                                      ' has to ignore case and line order.
                                      Ctl(Of TextBox)(f, "DelBlkFld").Text = "door" & vbCrLf & "tag"
                                      Assert.Equal("Processed, Drawing File Updated!", RunProcess(f, dwg))
                                  End Sub)
            Using db = ReadBack(dwg), tr = db.TransactionManager.StartTransaction()
                Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Assert.False(bt.Has("Tag"))
                Assert.False(bt.Has("Door"))
            End Using
        End Using
    End Sub

    ' DwgFndRep: a leader rule that finds by layer and by its text, and sets its text
    <Fact>
    Public Sub FindReplaceSetsTheTextOfALeaderFoundByLayerAndText()
        Using s As New HostSession({"LayerTableRecord|30|2|Name=Notes",
                                    "MLeader|32||Layer=Notes|LineLeader=0|LineCounts=2|LineVertices=7,2,0;10,10,0|LeaderDoglegs=1,0,0|TextContents=DRAFT A|TextLocation=20,10,0"})
            Dim dwg = Path.Combine(s.Folder, "job.dwg"), rules = Path.Combine(s.Folder, "rules.frd")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            ' Encoding.Default writes the non-ASCII separators » and ¦ in the system's ANSI code
            ' page rather than as UTF-8. The assertion below expects the replace to turn "DRAFT A"
            ' into "FINAL A", so only the matched part of the text is swapped and " A" is kept.
            File.WriteAllLines(rules, {"1", "ObjMLeader", "Layer»=»Notes¦MText.Contents»SB»DRAFT", "MText.Contents»SR»DRAFT|FINAL"}, Text.Encoding.Default)
            WithProcess("Replace", Sub(f)
                                       ' The rules file path is the answer given to the dialog
                                       ' that the load button opens.
                                       DialogAnswers.RunAnswering(Sub() Ctl(Of Button)(f, "ReplaceLoad").PerformClick(), Sub(x) Return, rules)
                                       Assert.Equal("Processed, Drawing File Updated!", RunProcess(f, dwg))
                                   End Sub)
            ' The output is checked for this message so that a rule whose property fails to set
            ' makes the test fail, even if the status line reads as updated.
            Assert.DoesNotContain("One or more properties not set", s.Output)
            Using db = ReadBack(dwg), tr = db.TransactionManager.StartTransaction()
                ' The leader is looked up by handle &H32, which matches the 32 in its set-up
                ' record.
                Assert.Equal("FINAL A", DirectCast(tr.GetObject(db.GetObjectId(False, New Handle(&H32), 0), OpenMode.ForRead), MLeader).MText.Contents)
            End Using
        End Using
    End Sub
End Class
