Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Object, drawing and general commands whose work runs behind a dialog or a file (Obj*, Drw*, Gen*),
''' called behind the licence gate as AppCommands calls them.
Public Class ObjectDialogFileTests
    ''' <summary>
    ''' The True argument opens erased objects as well, which the IsErased checks depend on; the
    ''' object is opened for reading only.
    ''' </summary>
    Private Shared Function Obj(s As HostSession, handle As Long) As DBObject
        Using tr = s.Database.TransactionManager.StartTransaction()
            Return tr.GetObject(s.Database.GetObjectId(False, New Handle(handle), 0), OpenMode.ForRead, True)
        End Using
    End Function

    ''' <summary>
    ''' Only model-space entities whose handle is at least first are returned, so the seeded records
    ''' are excluded; for example, with one seeded line at 20, first = &amp;H21 leaves only what the
    ''' job added.
    ''' </summary>
    Private Shared Function Added(s As HostSession, first As Long) As List(Of Entity)
        Dim res As New List(Of Entity)
        Using tr = s.Database.TransactionManager.StartTransaction()
            Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), OpenMode.ForRead), BlockTableRecord)
            For Each id As ObjectId In ms
                If id.Handle.Value >= first Then res.Add(DirectCast(tr.GetObject(id, OpenMode.ForRead), Entity))
            Next
        End Using
        Return res
    End Function

    ''' The lines the job sent to the host's command line, read off so that no later prompt takes them.
    Private Shared Function Sent() As List(Of String)
        ' ReadLine is read until it returns Nothing, and blank lines are skipped.
        Dim res As New List(Of String), line = HostInput.ReadLine()
        While line IsNot Nothing
            If line <> "" Then res.Add(line)
            line = HostInput.ReadLine()
        End While
        Return res
    End Function

    <Fact>
    Public Sub GenPtsImpAddsAPointForEachThreeFieldLine()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"})
            Dim pts = Path.Combine(s.Folder, "pts.csv")
            ' The last line has only two fields, so it must not produce a point.
            File.WriteAllLines(pts, {"1,2,3", "4.5,6,-1", "7,8"})
            RunAnswering(AddressOf MiscCmdUtils.PointFile, pts)
            ' &H21 skips the seeded line at handle 20.
            Dim got = Added(s, &H21).OfType(Of DBPoint)().Select(Function(p) p.Position).ToList()
            ' The points come back in file order, and the two-field line adds nothing.
            Assert.Equal({New Point3d(1, 2, 3), New Point3d(4.5, 6, -1)}, got)
        End Using
    End Sub

    <Fact>
    Public Sub DrwTxtOutDrawsTheGlyphOutlinesScaledToTheCapitalHeight()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"})
            Using f As New DrawTextOutline()
                f.Show()
                Ctl(Of ComboBox)(f, "FntNam").Text = "DejaVu Sans"
                Ctl(Of TextBox)(f, "FntTxt").Text = "H"
                Ctl(Of TextBox)(f, "FntSiz").Text = "10"
                Ctl(Of TextBox)(f, "InsHor").Text = "100"
                Ctl(Of TextBox)(f, "InsVer").Text = "50"
                Ctl(Of RadioButton)(f, "OutPln").Checked = True
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            ' Single asserts that the letter H becomes exactly one outline polyline.
            Dim ext = Added(s, &H21).OfType(Of Polyline)().Single().GeometricExtents
            ' The outline's height must equal the 10 typed as the size, to six decimals.
            Assert.Equal(10.0, ext.MaxPoint.Y - ext.MinPoint.Y, 6)
            ' The outline lies to the right of the insertion X of 100 and no higher than its Y of
            ' 50.
            Assert.True(ext.MinPoint.X >= 100 AndAlso ext.MaxPoint.Y <= 50)
        End Using
    End Sub

    <Fact>
    Public Sub ObjPurExtDetachesXrefsAndErasesTheImageDictionary()
        ' The seeded block record has a PathName, and it is the xref that the purge must erase at
        ' handle 40.
        Using s As New HostSession({"BlockTableRecord|40|1|Name=SITE|PathName=site.dwg"})
            Dim imageDict As ObjectId
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' The image dictionary is added under the named objects dictionary and committed
                ' before the job runs, so its handle can be checked afterwards.
                Dim nod = DirectCast(tr.GetObject(s.Database.NamedObjectsDictionaryId, OpenMode.ForWrite), DBDictionary)
                Dim d As New DBDictionary()
                imageDict = nod.SetAt("ACAD_IMAGE_DICT", d)
                tr.AddNewlyCreatedDBObject(d, True)
                tr.Commit()
            End Using
            ' The confirmation box is answered Yes.
            RunAnswering(AddressOf ObjCmdUtils.PurgeExternals,
                         Sub(f) f.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick())
            Assert.True(Obj(s, &H40).IsErased)
            Assert.True(Obj(s, imageDict.Handle.Value).IsErased)
        End Using
    End Sub

    <Fact>
    Public Sub ObjHypOpnLaunchesTheHyperlinkOfThePickedObject()
        ' The line's PE_URL XData holds run.sh, the relative name of the script to launch.
        Using s As New HostSession({"RegAppTableRecord|32|8|Name=PE_URL",
                                    "Line|40||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0|XData=1001:s:PE_URL;1000:s:run.sh;1000:s:script;1000:s:"}, "40")
            Dim script = Path.Combine(s.Folder, "run.sh")
            ' The script creates a "ran" file in the session folder, which is the only sign that
            ' it actually ran.
            File.WriteAllText(script, "#!/bin/sh" & vbLf & "touch """ & s.Folder & "/ran""" & vbLf)
            ' chmod +x lets the script be started directly as a program.
            Diagnostics.Process.Start("chmod", "+x " & script).WaitForExit()
            ObjCmdUtils.HyperLaunch()
            ' The relative name is reported as the script's full path inside the session folder.
            Assert.Contains("DS> [" & script & "]", s.Output)
            Dim waited = 0
            ' The launched process runs on its own, so the test polls for up to 50 × 100 ms, or 5
            ' seconds.
            While Not File.Exists(Path.Combine(s.Folder, "ran")) AndAlso waited < 50
                Threading.Thread.Sleep(100) : waited += 1
            End While
            Assert.True(File.Exists(Path.Combine(s.Folder, "ran")))
        End Using
    End Sub

    <Fact>
    Public Sub ObjShrWrpFramesTheSelectionBeforeTheHostTracesTheBoundary()
        ' The two lines span x 0..10 and y 0..5.
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0",
                                    "Line|21||Layer=0|StartPoint=0,0,0|EndPoint=0,5,0"}, "20 21")
            ' BOUNDARY runs through the host's native acedCmd, which the stand-in does not answer; the view and
            ' CMDECHO that the job changed before it are put back for the tests that follow.
            Dim keep = {"VIEWCTR", "VIEWSIZE", "CMDECHO"}.ToDictionary(Function(n) n, Function(n) Bricscad.ApplicationServices.Application.GetSystemVariable(n))
            ' The job is expected to throw at the boundary step, but the frame drawn before that
            ' step stays in the drawing.
            Assert.ThrowsAny(Of Exception)(Sub() ObjCmdUtils.ShrinkWrap())
            For Each v In keep
                Bricscad.ApplicationServices.Application.SetSystemVariable(v.Key, v.Value)
            Next
            ' &H22 skips the two seeded lines.
            Dim frame = Added(s, &H22).OfType(Of Polyline)().Single()
            Assert.True(frame.Closed)
            ' The extents 0..10 by 0..5, grown by 1.1 on each side, give -1.1,-1.1 to 11.1,6.1.
            Assert.Equal(New Point3d(-1.1, -1.1, 0), frame.GeometricExtents.MinPoint)
            Assert.Equal(New Point3d(11.1, 6.1, 0), frame.GeometricExtents.MaxPoint)
        End Using
    End Sub

    <Fact>
    Public Sub GenVarEdtOpensTheHostVariableDialogFromVersion19()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"})
            AppCommands.GenVarEdt()
            ' Sent drains everything the job sent to the command line, and the dialog command must
            ' be among those lines.
            Assert.Contains("_.SYSVDLG", Sent())
        End Using
    End Sub

    <Fact>
    Public Sub GenSysDefShowsTheSavedSettingsAgain()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"})
            Dim horizontal As Boolean
            ' Accept in the first dialog stores the settings, and a fresh instance must show them
            ' again.
            Using f As New AppSettings()
                f.Show()
                Ctl(Of TextBox)(f, "BlkRot").Text = "45"
                ' LeaHor is only read, not changed, so the second dialog must show the same state.
                horizontal = Ctl(Of RadioButton)(f, "LeaHor").Checked
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            Using f As New AppSettings()
                f.Show()
                Assert.Equal("45", Ctl(Of TextBox)(f, "BlkRot").Text)
                Assert.Equal(horizontal, Ctl(Of RadioButton)(f, "LeaHor").Checked)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub GenQuiKeyWritesTheAliasFileAndLoadsIt()
        ' The three data files live beside the ToolPac assembly; the shipped source is kept so it
        ' can be put back.
        Dim folder = Path.GetDirectoryName(GetType(QuickKeys).Assembly.Location)
        Dim names = {"quiksrc.dat", "quikusr.dat", "quikrun.lsp"}.Select(Function(n) Path.Combine(folder, n)).ToArray()
        Dim shipped = File.ReadAllLines(names(0))
        ' The source starts with a count of 2, then three lines per key; the grid must show
        ' exactly two rows.
        File.WriteAllLines(names(0), {"2", "ZZ", "ObjDelDup", "duplicates", "QQ", "foo 1", "lisp"})
        Try
            Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"})
                Using f As New QuickKeys()
                    f.Show()
                    Assert.Equal(2, Ctl(Of DataGridView)(f, "PrcGrd").RowCount)
                    Ctl(Of Button)(f, "Accept").PerformClick()
                End Using
                Dim lsp = File.ReadAllText(names(2))
                ' The entry whose third line is not "lisp" is written as a (command ...) call.
                Assert.Contains("(defun C:ZZ ()" & vbCrLf & "  (command ""ObjDelDup"")", lsp)
                ' The entry whose third line is "lisp" is written as a direct (c:foo 1) call.
                Assert.Contains("(defun C:QQ ()" & vbCrLf & "  (c:foo 1)", lsp)
                ' After Accept, the user file holds the same lines as the source.
                Assert.Equal(File.ReadAllLines(names(0)), File.ReadAllLines(names(1)))
                ' Loading the generated file is sent to the command line.
                Assert.Contains("(load ""quikrun"")(princ)", Sent())
            End Using
        Finally
            ' All three files are deleted first, so only the shipped source comes back and no user
            ' or run file is left for other tests.
            For Each n In names
                File.Delete(n)
            Next
            File.WriteAllLines(names(0), shipped)
        End Try
    End Sub

    <Fact>
    Public Sub ObjDatMgrExportsTextToATableAndWritesItsEditBack()
        ' The replies "40 41" and "40" are queued for the export's selection and then the
        ' import's.
        Using s As New HostSession({"DBText|40||Layer=0|TextString=old|Position=0,0,0|Height=1",
                                    "Line|41||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"}, "40 41", "40")
            Using pal As New Bricscad.Windows.PaletteSet("ObjDatMgr", Guid.NewGuid()), c As New ObjDataEdit()
                pal.Add("ObjDatMgr", c)
                pal.Visible = True
                Ctl(Of ToolStripButton)(c, "DatNew").PerformClick()
                ' The export makes one sheet per entity type, named by the type.
                Ctl(Of ToolStripButton)(c, "DatExp").PerformClick()
                Dim sheets = Ctl(Of ComboBox)(c, "ShtSel")
                Assert.Equal({"DBText", "Line"}, sheets.Items.Cast(Of String)())
                ' The totals tab and the DBText sheet are chosen so that ShtGrd is bound to that
                ' sheet's table.
                Ctl(Of TabControl)(c, "TabCon").SelectedTab = Ctl(Of TabPage)(c, "TabTot")
                sheets.SelectedIndex = 0
                Dim grid = Ctl(Of DataGridView)(c, "ShtGrd")
                Dim table = DirectCast(grid.DataSource, System.Data.DataTable)
                Assert.Equal("40", table.Rows(0)("HANDLE"))
                Assert.Equal("old", table.Rows(0)("TEXT"))
                ' the user types into the sheet's last row and ends with Enter
                Dim p = grid.PointToScreen(grid.GetCellDisplayRectangle(1, 0, False).Location + New Drawing.Size(5, 5))
                ' xdotool clicks cell (1,0), types "new" and presses Enter; the final echo gives
                ' the shell's output a line to end on.
                Dim typing = Process.Start(New ProcessStartInfo("sh", $"-c ""xdotool mousemove --sync {p.X} {p.Y} click 1 sleep 0.5 type new; xdotool key Return; sleep 0.5; echo""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                ' The shell's output becomes the console input, so Sent keeps reading until the
                ' shell exits, and the host keeps pumping while the typing happens.
                Console.SetIn(typing.StandardOutput)
                Sent() ' the host pumps until the typing ends
                ' Enter in the last row must not add a new row to the table.
                Assert.Equal(1, table.Rows.Count)
                ' The "40" answers the import's selection prompt.
                Console.SetIn(New StringReader("40"))
                Ctl(Of ToolStripButton)(c, "DatImp").PerformClick()
            End Using
            Assert.Equal("new", DirectCast(Obj(s, &H40), DBText).TextString)
            ' Whatever the import sent to the command line is drained so that it does not reach
            ' later tests.
            Sent()
        End Using
    End Sub

    ' ObjDatMgr's "Save Drawing Connection Data" once a file is current
    <Fact>
    Public Sub ObjDatMgrSaveWritesTheCurrentFileAgain()
        Using s As New HostSession({"DBText|40||Layer=0|TextString=old|Position=0,0,0|Height=1"}, "40")
            Dim file = Path.Combine(s.Folder, "data.xlsx")
            Using f As New Form(), c As New ObjDataEdit()
                f.Controls.Add(c)
                f.Show()
                Ctl(Of ToolStripButton)(c, "DatNew").PerformClick()
                Ctl(Of ToolStripButton)(c, "DatExp").PerformClick()
                ' With no current file, the first save asks for a path, which is answered with
                ' data.xlsx.
                RunAnswering(Sub() Ctl(Of ToolStripButton)(c, "DatSav").PerformClick(), file)
                Ctl(Of ComboBox)(c, "ShtSel").SelectedIndex = 0
                DirectCast(Ctl(Of DataGridView)(c, "ShtGrd").DataSource, System.Data.DataTable).Rows(0)("TEXT") = "new"
                ' The second save must write to that same file without asking again, since no
                ' answer is queued for it.
                Ctl(Of ToolStripButton)(c, "DatSav").PerformClick()
            End Using
            Using book As New ClosedXML.Excel.XLWorkbook(file)
                ' Each sheet is named by its type; cell (2,2) is the first data row's second
                ' column, the TEXT edited above.
                Assert.Equal("new", book.Worksheet("DBText").Cell(2, 2).GetString())
            End Using
            Sent()
        End Using
    End Sub

    <Fact>
    Public Sub GenPdfManWritesTheTextOfEachChosenPage()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"})
            Dim pdf = Path.Combine(s.Folder, "doc.pdf")
            Using doc As New PdfSharp.Pdf.PdfDocument()
                For Each word In {"alpha", "beta"}
                    ' Each page gets a content stream that shows a single word, so the text of
                    ' each page is known.
                    doc.AddPage().Contents.AppendContent().CreateStream(System.Text.Encoding.ASCII.GetBytes("BT 72 700 Td (" & word & ") Tj ET"))
                Next
                doc.Save(pdf)
            End Using
            ' The option is set before the PdfManager is constructed.
            AppSupport.FrmOpt = "TabToo"
            Using f As New PdfManager()
                f.Show()
                RunAnswering(Sub() Ctl(Of ToolStripButton)(f, "TooOpn").PerformClick(), pdf)
                Ctl(Of ToolStripButton)(f, "TooPagSelAll").PerformClick()
                Ctl(Of ToolStripMenuItem)(f, "TopExtTxt").PerformClick()
            End Using
            ' One text file is written per page, named with the page number in three digits inside
            ' parentheses.
            Assert.Equal({"alpha"}, File.ReadAllLines(Path.Combine(s.Folder, "doc (001).txt")))
            Assert.Equal({"beta"}, File.ReadAllLines(Path.Combine(s.Folder, "doc (002).txt")))
        End Using
    End Sub
End Class
