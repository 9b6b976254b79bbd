Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports ToolPac

''' The quick keys editor and the grid and table helpers (SupExtDataGrid, SupExtDataTable), run from the dialogs that use them.
Public Class QuickKeyGridTests
    ''' <summary>
    ''' The user list and the run file sit beside the plug-in assembly, not in the session folder,
    ''' so WithUserList has to remove them.
    ''' </summary>
    Private Shared ReadOnly PlugInFolder As String = Path.GetDirectoryName(GetType(QuickKeys).Assembly.Location)
    Private Shared ReadOnly UserList As String = Path.Combine(PlugInFolder, "quikusr.dat")
    Private Shared ReadOnly RunFile As String = Path.Combine(PlugInFolder, "quikrun.lsp")

    Private Shared Sub Click(f As Object, name As String)
        ' Any control that is neither a ToolStripItem nor a Button fails the cast.
        Dim c = Ctl(Of Object)(f, name)
        If TypeOf c Is ToolStripItem Then DirectCast(c, ToolStripItem).PerformClick() Else DirectCast(c, Button).PerformClick()
    End Sub

    ''' Clicks a button of the shown dialog while its file dialog takes the answer.
    Private Shared Sub ClickAnswering(f As Form, name As String, answer As String)
        ' The callback closes every window it gets other than f, while the answer goes to the file
        ' dialog.
        DialogAnswers.RunAnswering(Sub() Click(f, name), Sub(w) If w IsNot f Then w.Close(), answer)
    End Sub

    ''' Runs a job with the given user alias list, then removes the files that the quick keys editor writes.
    Private Shared Sub WithUserList(lines As String(), job As Action)
        File.WriteAllLines(UserList, lines)
        ' The Finally block deletes both files even when the job or one of its asserts throws, so
        ' one test's list never reaches the next.
        Try
            job()
        Finally
            File.Delete(UserList)
            File.Delete(RunFile)
        End Try
    End Sub

    <Fact>
    Public Sub GenQuiKeyOpensAndSavesAListSavedWithNoRows()
        ' A list whose count line is 0 has to open as an empty grid and be written back as just
        ' "0". The run file is created even with no rows.
        WithUserList({"0"}, Sub()
                                Using s As New HostSession({}), f As New QuickKeys()
                                    f.Show()
                                    Assert.Equal(0, Ctl(Of DataGridView)(f, "PrcGrd").RowCount)
                                    Click(f, "Accept")
                                    Assert.Equal({"0"}, File.ReadAllLines(UserList))
                                    Assert.True(File.Exists(RunFile))
                                End Using
                            End Sub)
    End Sub

    <Fact>
    Public Sub GenQuiKeyWritesALispExpressionAsItIs()
        ' The first line is the entry count, here one, and the alias ZE, its expression and one
        ' more text follow.
        WithUserList({"1", "ZE", "(command ""ZOOM"" ""E"")", "zoom extents"},
                     Sub()
                         Using s As New HostSession({}), f As New QuickKeys()
                             f.Show()
                             Click(f, "Accept")
                             ' The expression has to appear on its own line, indented two spaces,
                             ' with CRLF line ends.
                             Assert.Contains("(defun C:ZE ()" & vbCrLf & "  (command ""ZOOM"" ""E"")" & vbCrLf, File.ReadAllText(RunFile))
                         End Using
                     End Sub)
    End Sub

    <Fact>
    Public Sub GenQuiKeySavesAfterTheImportOfACutFileFailed()
        WithUserList({"0"}, Sub()
                                Using s As New HostSession({}), f As New QuickKeys()
                                    Dim cut = Path.Combine(s.Folder, "cut.qk1")
                                    ' The cut file carries the alias ZZ. C:ZZ in the run file
                                    ' shows that this alias reached the list before the import
                                    ' threw, and Accept still saves afterwards.
                                    File.WriteAllLines(cut, {"QK1", "", "", "2", "ZZ", "ObjDelDup"})
                                    f.Show()
                                    Assert.ThrowsAny(Of Exception)(Sub() ClickAnswering(f, "TbrImp", cut))
                                    Click(f, "Accept")
                                    Assert.Contains("(defun C:ZZ ()", File.ReadAllText(RunFile))
                                End Using
                            End Sub)
    End Sub

    <Fact>
    Public Sub GenQuiKeyExcelButtonLeavesTheGridsSelectionAsItWas()
        Using s As New HostSession({}), f As New QuickKeys()
            f.Show()
            Dim grid = Ctl(Of DataGridView)(f, "PrcGrd")
            ' Both settings are read before the Excel button so that the button can be shown to
            ' restore them.
            Dim mode = grid.SelectionMode, copy = grid.ClipboardCopyMode
            Click(f, "TbrExl")
            Assert.Equal(mode, grid.SelectionMode)
            Assert.Equal(copy, grid.ClipboardCopyMode)
        End Using
    End Sub

    <Fact>
    Public Sub BlkDatMgrReloadsASavedRowWithoutANameIntoItsColumns()
        Using s As New HostSession({}), f As New BlkDataLinkMgr()
            Dim tdl = Path.Combine(s.Folder, "links.tdl")
            f.Show()
            Dim grid = Ctl(Of DataGridView)(f, "PrcGrd")
            ' The first cell is Nothing. After a save and a load it reads as "", because
            ' Convert.ToString turns Nothing into an empty string, and the other four values have
            ' to stay in their own columns.
            grid.Rows.Add(Nothing, "DOOR", "NUM", "Doors", "parts")
            ClickAnswering(f, "TblSav", tdl)
            ClickAnswering(f, "TblLod", tdl)
            Assert.Equal({"", "DOOR", "NUM", "Doors", "parts"}, Enumerable.Range(0, 5).Select(Function(c) System.Convert.ToString(grid(c, 0).Value)))
        End Using
    End Sub

    <Fact>
    Public Sub BlkDatMgrLoadsASavedEmptyList()
        Using s As New HostSession({}), f As New BlkDataLinkMgr()
            Dim tdl = Path.Combine(s.Folder, "links.tdl")
            f.Show()
            Dim grid = Ctl(Of DataGridView)(f, "PrcGrd")
            ' An empty list is saved first. The row added afterwards has to be cleared when that
            ' empty list is loaded. Counting skips the grid's new-row placeholder.
            ClickAnswering(f, "TblSav", tdl)
            grid.Rows.Add("old", "DOOR", "NUM", "Doors", "parts")
            ClickAnswering(f, "TblLod", tdl)
            Assert.Equal(0, grid.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow))
        End Using
    End Sub

    <Fact>
    Public Sub BlkRedProKeepsTheLastRowAboveTheNewRowLine()
        Using s As New HostSession({}), f As New BlkRedefine()
            f.Show()
            Dim grid = Ctl(Of DataGridView)(f, "PrcGrd")
            grid.Rows.Add("DOOR", "a.dwg")
            grid.Rows.Add("WINDOW", "b.dwg")
            ' The current cell is on the last data row, so RowDnn has nothing to swap it with and
            ' must not move it past the new-row line at index 2.
            grid.CurrentCell = grid(0, 1)
            Click(f, "RowDnn")
            Assert.Equal({"DOOR", "WINDOW"}, {CStr(grid(0, 0).Value), CStr(grid(0, 1).Value)})
            Assert.True(grid.Rows(2).IsNewRow)
        End Using
    End Sub

    <Fact>
    Public Sub InqColUseTableStartsWithTheHeadersWhenTheStyleHasNoTitle()
        Using s As New HostSession({"Line|30||Layer=0|Color=1|StartPoint=0,0,0|EndPoint=10,0,0"}, "0,20")
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' The default table style loses its title row before the dialog draws its table.
                DirectCast(tr.GetObject(s.Database.Tablestyle, OpenMode.ForWrite), TableStyle).IsTitleSuppressed = True
                tr.Commit()
            End Using
            Using f As New InqColorsUsed()
                f.Show()
                Dim grid = Ctl(Of DataGridView)(f, "PrcGrd")
                Click(f, "DrwTbl")
                Dim t = ModelSpace(s.Database).OfType(Of Table)().Single()
                ' With no title, table row 0 has to hold the grid's column header, and row 1 the
                ' first grid row's shown value.
                Assert.Equal({grid.Columns(0).HeaderText, CStr(grid(0, 0).FormattedValue)}, {t.TextString(0, 0), t.TextString(1, 0)})
                f.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TblSrtRowKeepsTheFractionsOfACommaDecimalColumn()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' Under de-DE a comma is the decimal separator, so "1,6" and "2,4" read as 1.6 and 2.4.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            ' Row 0 is the title "List", row 1 the header "Qty", and rows 2 and 3 hold the data.
            Using s As New HostSession({"Table|50||Layer=0|Position=0,0,0|NumRows=4|NumColumns=1|RowHeights=1;1;1;1|ColumnWidths=5|CellTexts=List;Qty;1,6;2,4"}, "50"),
                  f As New TblSortRows()
                f.Show()
                Click(f, "TblSel")
                Dim key = Ctl(Of ComboBox)(f, "Sp1Val")
                key.SelectedIndex = key.Items.IndexOf("Qty")
                Ctl(Of RadioButton)(f, "Sp1Asc").Checked = True
                Click(f, "Accept")
                Dim t = Obj(Of Table)(s.Database, &H50)
                ' In ascending order 1.6 stays above 2.4, and both texts have to come back with
                ' their fractions.
                Assert.Equal({"1,6", "2,4"}, {t.TextString(2, 0), t.TextString(3, 0)})
            End Using
        Finally
            ' The thread's culture is restored whether the test passes or fails.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub
End Class
