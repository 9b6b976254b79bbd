Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.Geometry
Imports ToolPac

''' The host stand-in runs as the host does: window messages while the command line waits, errors in a dialog's
''' handler that don't end the session, transparent commands, and the folders and values that the plug-in asks of it.
''' Each through the command that showed the fault, behind the licence gate.
Public Class HostRuntimeTests

    ''' DO2's body, run transparently from a prompt as the host runs the command.
    <Teigha.Runtime.CommandMethod("DO2Body")>
    Public Shared Sub BehindTheGateDO2()
        InqCmdUtils.PntStaOffset()
    End Sub

    ' DisFltNum
    <Fact>
    Public Sub APaletteAnswersAClickWhileTheCommandLineWaits()
        Using s As New HostSession({}), pal As New Bricscad.Windows.PaletteSet("DisFltNum", Guid.NewGuid()), pad As New DisFltNumPad()
            pal.Add("NumPad", pad)
            pal.Visible = True
            Console.SetIn(New TypedLater(2000))
            pal.BeginInvoke(Sub()
                                Ctl(Of System.Windows.Forms.Button)(pad, "N1").PerformClick()
                                Ctl(Of System.Windows.Forms.Button)(pad, "NE").PerformClick()
                            End Sub)
            Assert.Equal("1", HostInput.ReadLine())
        End Using
    End Sub

    ' AnnKeyNot: keys typed into the palette's grid while the command line waits; Tab moves on, Enter commits the row
    <Fact>
    Public Sub KeysTypedIntoAPaletteActAsInADialogWhileTheCommandLineWaits()
        Using s As New HostSession({}), pal As New Bricscad.Windows.PaletteSet("AnnKeyNot", Guid.NewGuid()), keys As New AnnKeyNotes()
            pal.Add("AnnKeyNot", keys)
            pal.Visible = True
            Ctl(Of System.Windows.Forms.ToolStripButton)(keys, "DatNew").PerformClick()
            Dim grid = Ctl(Of System.Windows.Forms.DataGridView)(keys, "DatGrd")
            Dim p = grid.PointToScreen(grid.GetCellDisplayRectangle(0, 0, False).Location + New Drawing.Size(5, 5))
            Dim typing = Process.Start(New ProcessStartInfo("sh", $"-c ""xdotool mousemove --sync {p.X} {p.Y} click 1 sleep 0.5 type A1; sleep 0.3; xdotool key Tab; sleep 0.3; xdotool type 'Wall paint'; xdotool key Return; sleep 0.5; echo""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Console.SetIn(typing.StandardOutput) ' the command line's answer comes as the typing ends
            HostInput.ReadLine()
            Assert.False(grid.Rows(0).IsNewRow)
            Assert.Equal({"A1", "Wall paint"}, {CStr(grid(0, 0).Value), CStr(grid(1, 0).Value)})
        End Using
    End Sub

    ' DisFltDwg: the strip fills its tabs as it first paints, while the command line waits
    <Fact>
    Public Sub TheDrawingStripShowsTheOpenDrawingsTabAsItsPaletteOpens()
        Using s As New HostSession({}), pal As New Bricscad.Windows.PaletteSet("DisFltDwg", Guid.NewGuid()), strip As New DisFltDwgStrip()
            pal.Add("DwgStr", strip)
            pal.MinimumSize = New Drawing.Size(200, 25)
            pal.Visible = True
            Console.SetIn(New TypedLater(1000))
            HostInput.ReadLine()
            Assert.Contains("test", Ctl(Of System.Windows.Forms.TabControl)(strip, "TabStr").TabPages.Cast(Of System.Windows.Forms.TabPage)().Select(Function(t) t.Text))
        End Using
    End Sub

    ' PlnEdtElv: Apply adding to an emptied elevation cell throws in the dialog's click handler ("" + 2).
    <Fact>
    Public Sub AnErrorInADialogsHandlerIsReportedAndTheDialogAndSessionGoOn()
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;10,10;0,10|Bulges=0;0;0;0|Closed=True|Elevation=1"}, "60")
            Dim ticks = 0, picking = False, openAfterError = False
            DialogAnswers.RunAnswering(
                Sub() Application.ShowModalDialog(New PolyEditElev()),
                Sub(f)
                    If picking Then Return
                    ticks += 1
                    If ticks = 1 Then
                        picking = True
                        Ctl(Of System.Windows.Forms.ToolStripButton)(f, "TbrSel").PerformClick()
                        picking = False
                        Dim grid = Ctl(Of System.Windows.Forms.DataGridView)(f, "PrcGrd")
                        grid.ClearSelection()
                        grid.Item(3, 0).Selected = True
                        grid.Item(3, 0).Value = ""
                        Ctl(Of System.Windows.Forms.ToolStripComboBox)(f, "TbrCmd").Text = "Add"
                        Ctl(Of System.Windows.Forms.ToolStripTextBox)(f, "TbrVal").Text = "2"
                    ElseIf ticks = 3 Then
                        ' the user clicks Apply
                        Dim apply = Ctl(Of System.Windows.Forms.ToolStripButton)(f, "TbrPrc")
                        Dim p = apply.Owner.PointToScreen(New Drawing.Point(apply.Bounds.X + apply.Width \ 2, apply.Bounds.Y + apply.Height \ 2))
                        Process.Start("xdotool", $"mousemove --sync {p.X} {p.Y} click 1")
                    ElseIf s.Output.Contains("; error:") OrElse ticks > 40 Then
                        openAfterError = f.Visible
                        f.Close()
                    End If
                End Sub)
            Assert.Contains("; error: Conversion from string """" to type 'Double' is not valid.", s.Output)
            Assert.True(openAfterError)
        End Using
    End Sub

    ' ImgBndBlk: OK on the dialog that the host shows builds the block before the dialog closes.
    <Fact>
    Public Sub ImgBndBlkBuildsTheBlockWhenOKClosesItsDialog()
        Using s As New HostSession({})
            Dim file = Path.Combine(s.Folder, "pix.png")
            Using bmp As New Drawing.Bitmap(2, 1)
                bmp.Save(file, Drawing.Imaging.ImageFormat.Png)
            End Using
            Dim result As System.Windows.Forms.DialogResult
            DialogAnswers.RunAnswering(Sub() result = Application.ShowModalDialog(New ImgBindSng()),
                Sub(f)
                    DialogAnswers.RunAnswering(Sub() Ctl(Of System.Windows.Forms.ToolStripButton)(f, "ImgOpn").PerformClick(), file)
                    Ctl(Of System.Windows.Forms.Button)(f, "Accept").PerformClick()
                End Sub)
            Assert.Equal(System.Windows.Forms.DialogResult.OK, result)
            Assert.Contains("Block Complete: 0 Objects", s.Output)
        End Using
    End Sub

    ' DO2, typed as 'DO2Body while a point is asked
    <Fact>
    Public Sub ATransparentCommandAnswersThePromptInProgress()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"}, "'DO2Body", "20", "4", "2")
            HostProgram.LoadPlugin(GetType(HostRuntimeTests).Assembly.Location)
            Dim r = s.Document.Editor.GetPoint(New PromptPointOptions(vbLf & "Specify point: "))
            Assert.Equal(PromptStatus.OK, r.Status)
            Assert.Equal(4.0, r.Value.X, 9)
            Assert.Equal(-2.0, r.Value.Y, 9)
        End Using
    End Sub

    ' InqPstLst on a machine where the plot styles folder was never made
    <Fact>
    Public Sub InqPstLstListsTheTablesOfTheHostsPlotStylesFolder()
        Using s As New HostSession({})
            Dim plotters = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Plotters")
            If Directory.Exists(plotters) Then Directory.Delete(plotters, True)
            Dim table = Path.Combine(CStr(Application.GetSystemVariable("ROAMABLEROOTPREFIX")), "Plotters", "Plot Styles", "hostrun.ctb")
            File.WriteAllText(table, "")
            Try
                Using f As New InqPstList()
                    f.Show()
                    Assert.Equal({"hostrun.ctb"}, Ctl(Of System.Windows.Forms.ToolStripComboBox)(f, "FndLst").Items.Cast(Of String)())
                End Using
            Finally
                File.Delete(table)
            End Try
        End Using
    End Sub

    ''' ObjDatMgr's body, as the host runs the command.
    <Teigha.Runtime.CommandMethod("ObjDatMgrBody")>
    Public Shared Sub BehindTheGateObjDatMgr()
        Dim pal = New Bricscad.Windows.PaletteSet("ObjDatMgr", Guid.NewGuid())
        pal.Add("ObjDatMgr", New ObjDataEdit())
        pal.Visible = True
    End Sub

    ' ObjDatMgr: the source check boxes that its palette writes as the host's exit closes it
    <Fact>
    Public Sub SettingsThatAPaletteWritesAsTheHostEndsReachTheDisk()
        Dim home = Path.Combine(Path.GetTempPath(), "toolpac-home-" & Guid.NewGuid().ToString("N"))
        Dim info As New ProcessStartInfo("mono", $"""{GetType(HostProgram).Assembly.Location}"" ""{GetType(HostRuntimeTests).Assembly.Location}""") With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        info.EnvironmentVariables("HOME") = home
        Using host = Process.Start(info)
            host.StandardInput.WriteLine("ObjDatMgrBody")
            host.StandardInput.Close()
            host.StandardOutput.ReadToEnd()
            host.WaitForExit()
            Assert.Equal(0, host.ExitCode)
        End Using
        Assert.Contains("""BlkAtt""", File.ReadAllText(Path.Combine(home, ".mono/registry/CurrentUser/software/alremex/toolpac/objdatmgr/values.xml")))
        Directory.Delete(home, True)
    End Sub

    ' GenVarEdt (its own dialog, behind the gate)
    <Fact>
    Public Sub GenVarEdtChangesAVariableAndPrintsTheWholeList()
        Using s As New HostSession({})
            Dim report = Path.GetTempPath() & "default.htm", saved = Path.Combine(s.Folder, "saved.dwg")
            Using f As New VariableEdit()
                f.Show()
                Dim list = Ctl(Of System.Windows.Forms.ListBox)(f, "VarLst")
                list.SelectedItem = "TEXTSIZE"
                Assert.Equal("0.2", Ctl(Of System.Windows.Forms.TextBox)(f, "VarVal").Text)
                Ctl(Of System.Windows.Forms.TextBox)(f, "VarVal").Text = "0.35"
                Ctl(Of System.Windows.Forms.Button)(f, "VarChg").PerformClick()
                File.Delete(report)
                Ctl(Of System.Windows.Forms.Button)(f, "VarPrt").PerformClick()
                ' A row for each listed variable and the heading; one that the stand-in doesn't hold has an empty value.
                Dim html = File.ReadAllText(report)
                Assert.Equal(list.Items.Count + 1, Text.RegularExpressions.Regex.Matches(html, "<tr>").Count)
                Assert.Matches(">ANGBASE</td>\s*<td[^>]*></td>", html)
            End Using
            s.Database.SaveAs(saved, Teigha.DatabaseServices.DwgVersion.Current)
            Assert.Contains("|TEXTSIZE=0.35|", File.ReadAllText(saved))
        End Using
    End Sub

    ' GenVarEdt: the last variable of the list is listed too
    <Fact>
    Public Sub GenVarEdtListsTheLastVariable()
        Using s As New HostSession({}), f As New VariableEdit()
            f.Show()
            Assert.Equal("ZOOMWHEEL", Ctl(Of System.Windows.Forms.ListBox)(f, "VarLst").Items.Cast(Of String)().Last())
        End Using
    End Sub

    ' GenVarEdt: a text variable takes the text typed
    <Fact>
    Public Sub GenVarEdtChangesATextVariable()
        Using s As New HostSession({"LayerTableRecord|30|2|Name=Walls"}), f As New VariableEdit()
            f.Show()
            Ctl(Of System.Windows.Forms.ListBox)(f, "VarLst").SelectedItem = "CLAYER"
            Ctl(Of System.Windows.Forms.TextBox)(f, "VarVal").Text = "Walls"
            DialogAnswers.RunAnswering(Sub() Ctl(Of System.Windows.Forms.Button)(f, "VarChg").PerformClick())
            Assert.Equal(&H30L, s.Database.Clayer.Handle.Value)
        End Using
    End Sub

    ' DisZomCmd
    <Fact>
    Public Sub ZoomLimitsShowsTheDrawingLimits()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=100,0,0"}, "Limits")
            DisCmdUtils.ZoomCommand()
            Dim v = s.Document.Editor.GetCurrentView()
            Assert.Equal(New Point2d(6, 4.5), v.CenterPoint)
        End Using
    End Sub

End Class
