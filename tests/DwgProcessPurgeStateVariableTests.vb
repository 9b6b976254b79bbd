Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports ToolPac

''' The batch processor's dictionary purge patterns, layer state export and variable read.
Public Class DwgProcessPurgeStateVariableTests
    ''' <summary>
    ''' The root dictionary holds four keys, and Keys and Values pair up by position, so MYAPP_DATA
    ''' points at 80 and OTHER_DATA at 81. Each of those two has a DBDictionary line of its own,
    ''' owned by A. The two ACAD_ keys are what the exclusion patterns below have to keep.
    ''' </summary>
    Private Shared ReadOnly Dictionaries As String() = {
        "DBDictionary|A|0|Keys=ACAD_GROUP;ACAD_LAYOUT;MYAPP_DATA;OTHER_DATA|Values=14;15;80;81",
        "DBDictionary|80|A", "DBDictionary|81|A"}

    ''' Purges the named-object dictionary entries that the include and exclude lists pick, and returns the keys left.
    Private Shared Function PurgeDictionaries(include As String, exclude As String) As String()
        ' The session is seeded with the dictionary fixture, so its test.dwg holds the four
        ' named-object entries before any purge.
        Using s As New HostSession(Dictionaries)
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            ' The batch runs on job.dwg, a copy of the session's test.dwg, and only that copy is
            ' read back after the run.
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            DwgMultiDrawingTests.WithProcess("Purge", Sub(f)
                                     ' Every purge option in PurTbl is cleared except PurDic, so
                                     ' dictionary entries are the only thing the run can remove.
                                     For Each c In Ctl(Of TableLayoutPanel)(f, "PurTbl").Controls.OfType(Of CheckBox)()
                                         c.Checked = (c.Name = "PurDic")
                                     Next
                                     Ctl(Of RadioButton)(f, "PurSpc").Checked = True
                                     ' The include and exclude lists go in exactly as given,
                                     ' trailing comma and wildcards included, because those
                                     ' spellings are what the tests vary.
                                     Ctl(Of TextBox)(f, "PurInc").Text = include
                                     Ctl(Of TextBox)(f, "PurExc").Text = exclude
                                     Dim grid = Ctl(Of DataGridView)(f, "PrcLst")
                                     grid.Rows.Add(dwg, "", "", "")
                                     Ctl(Of Button)(f, "StartStop").PerformClick()
                                     ' The status is checked inside the form's callback, so a
                                     ' failed run stops the test before the file is read back.
                                     Assert.Equal("Processed, Drawing File Updated!", CStr(grid.Rows(0).Cells(3).Value))
                                 End Sub)
            ' Database(False, True) builds no default objects and has no document, so everything
            ' it holds comes from the ReadDwgFile call that follows.
            Using db As New Database(False, True)
                db.ReadDwgFile(dwg, FileShare.Read, False, "")
                Using tr = db.TransactionManager.StartTransaction()
                    Dim nod = DirectCast(tr.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
                    ' Only the four fixture keys are tested, in fixture order, so callers compare
                    ' against an ordered array. For example, after purging MYAPP_DATA this returns
                    ' ACAD_GROUP, ACAD_LAYOUT, OTHER_DATA.
                    Return {"ACAD_GROUP", "ACAD_LAYOUT", "MYAPP_DATA", "OTHER_DATA"}.Where(Function(k) nod.Contains(k)).ToArray()
                End Using
            End Using
        End Using
    End Function

    ' DwgPurFil: an include list typed with a trailing comma removes only the entry it names
    <Fact>
    Public Sub PurgeDictionariesWithATrailingCommaRemovesOnlyTheNamedEntry()
        ' "MYAPP_DATA," leaves an empty term after the comma, and the expected keys show that the
        ' empty term purges nothing more.
        Assert.Equal({"ACAD_GROUP", "ACAD_LAYOUT", "OTHER_DATA"}, PurgeDictionaries("MYAPP_DATA,", ""))
    End Sub

    ' DwgPurFil: a single asterisk includes every entry, and the exclusions still keep theirs
    <Fact>
    Public Sub PurgeDictionariesWithASingleAsteriskRemovesAllButTheExcluded()
        ' "*" picks all four entries and "*ACAD_*" then spares ACAD_GROUP and ACAD_LAYOUT, so only
        ' those two survive.
        Assert.Equal({"ACAD_GROUP", "ACAD_LAYOUT"}, PurgeDictionaries("*", "*ACAD_*"))
    End Sub

    ' DwgLaySta: an export into a folder that does not exist is reported on the command line
    <Fact>
    Public Sub LayerStatesExportIntoAMissingFolderIsReported()
        Using s As New HostSession({"LayerTableRecord|31|2|Name=Walls"})
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' The layer state Plot is saved in a committed transaction and the database is
                ' then written with SaveAs, so job.dwg carries it on disk.
                s.Database.LayerStateManager.SaveLayerState("Plot", LayerStateMasks.On, ObjectId.Null)
                tr.Commit()
            End Using
            s.Database.SaveAs(dwg, DwgVersion.Current)
            ' This folder is never created, so the Export row below points into a path that does
            ' not exist.
            Dim missing = Path.Combine(s.Folder, "missing")
            DwgMultiDrawingTests.WithProcess("States", Sub(f)
                                      Ctl(Of DataGridView)(f, "StaGrd").Rows.Add("Export", missing)
                                      Dim grid = Ctl(Of DataGridView)(f, "PrcLst")
                                      grid.Rows.Add(dwg, "", "", "")
                                      Ctl(Of Button)(f, "StartStop").PerformClick()
                                  End Sub)
            ' The status cell is not checked here; the failure must appear as this line in the
            ' session's command output, naming the drawing without its extension.
            Assert.Contains("DS> Error Processing [job] while exporting to [" & missing & "]", s.Output)
        End Using
    End Sub

    ' DwgSetVar: reading a point variable shows its coordinates
    <Fact>
    Public Sub SetVariablesReadsAPointVariableAsItsCoordinates()
        Using s As New HostSession({"LayerTableRecord|31|2|Name=Walls"})
            DwgMultiDrawingTests.WithProcess("SetVar", Sub(f)
                                      Dim grid = Ctl(Of DataGridView)(f, "VarGrd")
                                      ' Rows.Add returns the new row's index, and making its first
                                      ' cell current marks LIMMAX as the row VarGet reads.
                                      grid.CurrentCell = grid(0, grid.Rows.Add("LIMMAX", ""))
                                      ' RunAnswering returns the dialogs it met, so the empty
                                      ' result below means the read raised no message box.
                                      Dim seen = DialogAnswers.RunAnswering(Sub() Ctl(Of ToolStripButton)(f, "VarGet").PerformClick())
                                      Assert.Empty(seen)
                                      ' The point comes back as its X and Y joined by a comma,
                                      ' each with one decimal place.
                                      Assert.Equal("12.0,9.0", CStr(grid(1, 0).Value))
                                  End Sub)
        End Using
    End Sub
End Class
