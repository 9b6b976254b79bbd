Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports ToolPac

''' The batch processor (DwgProcess) on listed drawings: lock checks, Replace runs and its rename list files.
Public Class DwgProcessRenameReplaceTests

    ''' Runs the batch processor opened as the command opens it (FrmOpt = task) on one drawing, setup filling the task's page,
    ''' and returns the status it shows for it; disposes the task pages its Load took off the form.
    Private Shared Function RunProcess(task As String, dwg As String, setup As Action(Of DwgProcess)) As String
        ' FrmOpt must be set before the form is built, because the form's Load picks the task
        ' pages from it. The Replace test passes an empty string and adds its tasks through CmdNam
        ' and CmdAdd instead.
        AppSupport.FrmOpt = task
        Using f As New DwgProcess()
            ' The pages are listed before Show because Load removes some of them from TabCon. The
            ' list keeps hold of every page so the Finally can dispose each one.
            Dim pages = Ctl(Of TabControl)(f, "TabCon").TabPages.Cast(Of TabPage)().ToList()
            Try
                f.Show()
                ' DwgBak is cleared before setup runs, so each caller starts from the same setting
                ' and can still change it in setup.
                Ctl(Of CheckBox)(f, "DwgBak").Checked = False
                setup(f)
                Dim grid = Ctl(Of DataGridView)(f, "PrcLst")
                ' A PrcLst row has four cells: the drawing path first, then three cells the run
                ' fills. Cell 3 is returned as the status.
                grid.Rows.Add(dwg, "", "", "")
                ' The status is read right after PerformClick, so this relies on the run having
                ' finished by the time the click returns.
                Ctl(Of Button)(f, "StartStop").PerformClick()
                Return CStr(grid.Rows(0).Cells(3).Value)
            Finally
                ' The pages are disposed in Finally, so a failed assertion inside setup or the run
                ' still releases them.
                For Each p In pages
                    p.Dispose()
                Next
            End Try
        End Using
    End Function

    ''' <summary>
    ''' The database is returned undisposed; the caller owns it and closes it, as the Using blocks
    ''' in the tests do.
    ''' </summary>
    Private Shared Function ReadBack(dwg As String) As Database
        Dim db As New Database(False, True)
        db.ReadDwgFile(dwg, FileShare.Read, False, "")
        Return db
    End Function

    ' DwgLayRen on a drawing kept in a folder named "dwg", with its .dwl lock beside it
    <Fact>
    Public Sub ProcessSkipsALockedDrawingKeptInAFolderNamedDwg()
        Using s As New HostSession({"LayerTableRecord|30|2|Name=Walls"})
            ' The drawing sits in a folder whose name matches its own extension, with the .dwl
            ' written beside it under the same base name.
            Dim dir = Path.Combine(s.Folder, "dwg"), dwg = Path.Combine(dir, "job.dwg")
            Directory.CreateDirectory(dir)
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            File.WriteAllText(Path.Combine(dir, "job.dwl"), "user")
            ' The text is captured before the run so the last assertion can show the skipped
            ' drawing was left exactly as it was.
            Dim before = File.ReadAllText(dwg)
            Assert.Equal("Skipped, Drawing Lock Found!", RunProcess("Rename", dwg, Sub(f) Ctl(Of DataGridView)(f, "RenGrd").Rows.Add("Layer", "Walls", "A-Wall")))
            Assert.Equal(before, File.ReadAllText(dwg))
        End Using
    End Sub

    ' DwgPrcMul: Replace with an ellipse rule on a locked layer, then Blocks
    <Fact>
    Public Sub ReplaceAppliesEllipseRulesAndRelocksTheLayerWhenAnotherTaskFollows()
        ' Layer Walls is locked, and the ellipse at handle 20 sits on it; that same handle is read
        ' back later as &H20.
        Using s As New HostSession({"LayerTableRecord|30|2|Name=Walls|IsLocked=True", "Ellipse|20||Layer=Walls|Center=0,0,0|MajorAxis=4,0,0|RadiusRatio=0.5"})
            Dim dwg = Path.Combine(s.Folder, "job.dwg"), rules = Path.Combine(s.Folder, "rules.frd")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            ' The rule file is written with Text.Encoding.Default, so the » separators in the
            ' Layer pairs are stored in that code page.
            File.WriteAllLines(rules, {"1", "ObjEllipse", "Layer»=»Walls", "Layer»=»New"}, Text.Encoding.Default)
            Dim res = RunProcess("", dwg, Sub(f)
                                              ' Replace is added first and Blocks second, so
                                              ' another task follows the Replace step within the
                                              ' same run.
                                              For Each task In {"Replace", "Blocks"}
                                                  Ctl(Of ComboBox)(f, "CmdNam").Text = task
                                                  Ctl(Of ToolStrip)(f, "CmdBar").Items("CmdAdd").PerformClick()
                                              Next
                                              Ctl(Of ListBox)(f, "CmdLst").SelectedItem = "Replace"
                                              ' ReplaceLoad is clicked with Replace selected in
                                              ' CmdLst, and the file dialog it opens is answered
                                              ' with the rules path.
                                              DialogAnswers.RunAnswering(Sub() Ctl(Of Button)(f, "ReplaceLoad").PerformClick(), Sub(x) Return, rules)
                                          End Sub)
            Assert.Equal("Processed, Drawing File Updated!", res)
            Using db = ReadBack(dwg), tr = db.TransactionManager.StartTransaction()
                ' The ellipse is found again by its handle, and its new layer shows the
                ' Walls-to-New rule was applied.
                Assert.Equal("New", DirectCast(tr.GetObject(db.GetObjectId(False, New Handle(&H20), 0), OpenMode.ForRead), Entity).Layer)
                Dim lt = DirectCast(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                ' Walls is still locked in the saved file, even though the ellipse was moved off
                ' it during the run.
                Assert.True(DirectCast(tr.GetObject(lt("Walls"), OpenMode.ForRead), LayerTableRecord).IsLocked)
            End Using
        End Using
    End Sub

    ' DwgLayRen: a rename list saved from an empty grid loads back, and a later list still loads
    <Fact>
    Public Sub RenameListSavedEmptyLoadsBackAndLeavesTheNextLoadWorking()
        Using s As New HostSession({})
            Dim empty = Path.Combine(s.Folder, "empty.rda"), one = Path.Combine(s.Folder, "one.rda")
            AppSupport.FrmOpt = "Rename"
            Using f As New DwgProcess()
                Dim pages = Ctl(Of TabControl)(f, "TabCon").TabPages.Cast(Of TabPage)().ToList()
                Try
                    f.Show()
                    Dim grid = Ctl(Of DataGridView)(f, "RenGrd")
                    grid.Rows.Add("Layer", "Walls", "A-Wall")
                    ' The one-row list is saved first, so a non-empty file exists to load after
                    ' the empty one.
                    DialogAnswers.RunAnswering(Sub() Ctl(Of Button)(f, "RenSav").PerformClick(), Sub(x) Return, one)
                    grid.Rows.Clear()
                    ' The grid is cleared before this second save, so empty.rda holds a list with
                    ' no rows.
                    DialogAnswers.RunAnswering(Sub() Ctl(Of Button)(f, "RenSav").PerformClick(), Sub(x) Return, empty)
                    ' Loading the empty list must leave the grid empty rather than keep rows or
                    ' fail.
                    DialogAnswers.RunAnswering(Sub() Ctl(Of Button)(f, "RenLod").PerformClick(), Sub(x) Return, empty)
                    Assert.Equal(0, grid.RowCount)
                    ' Loading one.rda after the empty file must restore the single row, which
                    ' shows the empty load did not break later loads.
                    DialogAnswers.RunAnswering(Sub() Ctl(Of Button)(f, "RenLod").PerformClick(), Sub(x) Return, one)
                    Assert.Equal({"Layer", "Walls", "A-Wall"}, grid.Rows(0).Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)).ToArray())
                Finally
                    For Each p In pages
                        p.Dispose()
                    Next
                End Try
            End Using
        End Using
    End Sub
End Class
