Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports ToolPac

''' The command table: palettes, LISP functions, settings dialogs and the ungated
''' commands, each run through its own code (behind the licence gate where there is one).
Public Class CommandTableTests

    Private Shared ReadOnly Drawing As String() = {
        "RegAppTableRecord|32|8|Name=MYAPP",
        "RegAppTableRecord|33|8|Name=OLDAPP",
        "RegAppTableRecord|34|8|Name=USEDAPP",
        "Line|40||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0|XData=1001:s:USEDAPP;1000:s:hello"}

    Private Shared Function AppNames(db As Database) As List(Of String)
        Using tr = db.TransactionManager.StartTransaction()
            Dim table = DirectCast(tr.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
            Return table.Cast(Of ObjectId)().Select(Function(id) DirectCast(tr.GetObject(id, OpenMode.ForRead), RegAppTableRecord).Name).ToList()
        End Using
    End Function

    ''' Runs work while a timer hands each form it opens to onForm (which closes or answers it).
    Private Shared Sub WithDialogs(onForm As Action(Of Form), work As Action)
        Using t As New Timer() With {.Interval = 300}
            AddHandler t.Tick, Sub()
                                   For Each f In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
                                       onForm(f)
                                   Next
                               End Sub
            t.Start()
            work()
        End Using
    End Sub

    ' ---- palettes: each command's body (behind the gate) shows a palette window holding its control

    <Fact>
    Public Sub PaletteCommandsShowTheirWindowsWithTheirControls()
        Dim palettes As New List(Of Tuple(Of String, Control)) From {
            Tuple.Create(Of String, Control)("AnnKeyNot", New AnnKeyNotes),
            Tuple.Create(Of String, Control)("BlkAttEva", New AttEvaluation),
            Tuple.Create(Of String, Control)("DisFltDwg", New DisFltDwgStrip),
            Tuple.Create(Of String, Control)("DisFltKey", New DisFltKeyboard),
            Tuple.Create(Of String, Control)("DisFltNum", New DisFltNumPad),
            Tuple.Create(Of String, Control)("DisFltOsn", New DisFltOsnaps),
            Tuple.Create(Of String, Control)("DisFltPik", New DisFltPickList),
            Tuple.Create(Of String, Control)("DisFltRel", New DisFltRelative),
            Tuple.Create(Of String, Control)("DisFltSta", New DisFltLayerState),
            Tuple.Create(Of String, Control)("DwgHisDia", New DwgHistory),
            Tuple.Create(Of String, Control)("ImgLnkBro", New ImgBrowse),
            Tuple.Create(Of String, Control)("LyoMgrDia", New LyoManager),
            Tuple.Create(Of String, Control)("ObjDatMgr", New ObjDataEdit)}
        Using s As New HostSession(Drawing)
            For Each p In palettes
                Using pal As New Bricscad.Windows.PaletteSet(p.Item1, Guid.NewGuid())
                    pal.Add(p.Item1, p.Item2)
                    pal.Visible = True
                    System.Windows.Forms.Application.DoEvents()
                    Dim shown = System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text = p.Item1)
                    Assert.Contains(p.Item2, AllControls(shown))
                    Assert.True(p.Item2.Visible, p.Item1)
                    pal.Close()
                End Using
            Next
        End Using
    End Sub

    ' ---- LISP functions, called as the host calls them

    <Fact>
    Public Sub DstpIsvalidAsksForTheLicenceAndAnswersNilWithoutOne()
        Using s As New HostSession(Drawing)
            HostProgram.LoadPlugin(GetType(AppStartup).Assembly.Location)
            AppLicense.SysLicValReset()
            Dim answer As String = Nothing
            Dim seen As New List(Of String)
            WithDialogs(Sub(f)
                            seen.Add(f.Text)
                            f.Close()
                        End Sub, Sub() answer = HostProgram.RunLisp("(dstp_isvalid)"))
            HostProgram.Unload()
            Assert.Contains(seen, Function(d) d.StartsWith("ToolPac License"))
            Assert.Equal("nil", answer)
        End Using
    End Sub

    <Fact>
    Public Sub DstpGetfontsListsTheInstalledFonts()
        Using s As New HostSession(Drawing)
            HostProgram.LoadPlugin(GetType(AppStartup).Assembly.Location)
            Dim answer = HostProgram.RunLisp("(dstp_getfonts)")
            HostProgram.Unload()
            Dim first = System.Drawing.FontFamily.Families(0).Name
            Assert.StartsWith("(""" & first & """", answer)
            Assert.Equal(System.Drawing.FontFamily.Families.Length * 2, answer.Count(Function(c) c = """"c))
        End Using
    End Sub

    <Fact>
    Public Sub DstpShowhelpShowsTheTopicWithoutItsExtension()
        Using s As New HostSession(Drawing)
            HostProgram.LoadPlugin(GetType(AppStartup).Assembly.Location)
            Dim answer = HostProgram.RunLisp("(dstp_showhelp ""GenAidRen.htm"")")
            HostProgram.Unload()
            Assert.Equal("T", answer)
            Assert.Contains("ToolPac.chm [GenAidRen]", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub DstpTexteditReturnsTheEditedText()
        Using s As New HostSession(Drawing)
            HostProgram.LoadPlugin(GetType(AppStartup).Assembly.Location)
            Dim answer As String = Nothing
            WithDialogs(Sub(f)
                            Dim edit = TryCast(f, GenTextEdit)
                            If edit Is Nothing Then Return
                            Assert.Equal("first draft", Ctl(Of TextBox)(edit, "TxtBox").Text)
                            Ctl(Of TextBox)(edit, "TxtBox").Text = "final text"
                            Ctl(Of Button)(edit, "Accept").PerformClick()
                        End Sub, Sub() answer = HostProgram.RunLisp("(dstp_textedit ""first draft"")"))
            HostProgram.Unload()
            Assert.Equal("""final text""", answer)
        End Using
    End Sub

    <Fact>
    Public Sub DstpGetfolderReturnsTheFolderChosen()
        Using s As New HostSession(Drawing)
            HostProgram.LoadPlugin(GetType(AppStartup).Assembly.Location)
            Dim answer As String = Nothing
            WithDialogs(Sub(f)
                            Dim ok = AllControls(f).OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "OK")
                            If ok IsNot Nothing Then ok.PerformClick()
                        End Sub, Sub() answer = HostProgram.RunLisp("(dstp_getfolder ""Pick a folder"" """ & s.Folder & """)"))
            HostProgram.Unload()
            Assert.Equal("""" & s.Folder & """", answer)
        End Using
    End Sub

    <Fact>
    Public Sub DstpGetfilemWritesTheChosenFilesToATempFile()
        Using s As New HostSession(Drawing)
            HostProgram.LoadPlugin(GetType(AppStartup).Assembly.Location)
            Dim answer As String = Nothing
            WithDialogs(Sub(f)
                            Dim name = AllControls(f).OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                            Dim open = AllControls(f).OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Open")
                            If name Is Nothing OrElse open Is Nothing Then Return
                            name.Text = "test.dwg"
                            open.PerformClick()
                        End Sub, Sub() answer = HostProgram.RunLisp("(dstp_getfilem ""Pick drawings"" """ & s.Folder & """ ""dwg"")"))
            HostProgram.Unload()
            Dim lines = File.ReadAllLines(answer.Trim(""""c))
            Assert.Equal({"1", Path.Combine(s.Folder, "test.dwg")}, lines)
        End Using
    End Sub

    ' ---- settings dialogs

    <Fact>
    Public Sub AppSettingsSavesToTheRegistryAndReadsBack()
        Dim keys = {"LodQks", "LeaBub", "ReaSavCnt"}
        Dim old = keys.Select(Function(k) SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", k, Nothing)).ToArray()
        Using s As New HostSession(Drawing)
            Try
                Using dlg As New AppSettings()
                    dlg.Show()
                    dlg.LodQks.Checked = False
                    dlg.LeaBub.Text = "2.5"
                    dlg.ReaSavCnt.Text = "25"
                    dlg.Accept.PerformClick()
                End Using
                Assert.Equal("0", Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\AlreMex\ToolPac\AppGenSet", "LodQks", Nothing))
                Assert.Equal("2.5", Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\AlreMex\ToolPac\AppGenSet", "LeaBub", Nothing))
                Using again As New AppSettings()
                    again.Show()
                    Assert.False(again.LodQks.Checked)
                    Assert.Equal("2.5", again.LeaBub.Text)
                    Assert.Equal("25", again.ReaSavCnt.Text)
                    again.Close()
                End Using
            Finally
                For i = 0 To keys.Length - 1
                    If old(i) IsNot Nothing Then
                        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", keys(i), old(i))
                    Else
                        Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\AlreMex\ToolPac\AppGenSet", True).DeleteValue(keys(i), False)
                    End If
                Next
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AppIdDeleteErasesTheTickedUnusedIds()
        Using s As New HostSession(Drawing)
            Using dlg As New AppIdDelete()
                dlg.Show()
                Ctl(Of RadioButton)(dlg, "PrcSel").Checked = True
                Assert.DoesNotContain("USEDAPP", dlg.AppLst.Items.Cast(Of String)())
                dlg.AppLst.SetItemChecked(dlg.AppLst.Items.IndexOf("OLDAPP"), True)
                dlg.Accept.PerformClick()
            End Using
            Assert.Equal({"ACAD", "MYAPP", "USEDAPP"}, AppNames(s.Database).OrderBy(Function(n) n))
            Assert.Contains("DS> 1 AppIDs Deleted", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub AppIdRenameRenamesTheChosenId()
        Using s As New HostSession(Drawing)
            Using dlg As New AppIdRename()
                dlg.Show()
                Ctl(Of ComboBox)(dlg, "OldNam").SelectedItem = "OLDAPP"
                Ctl(Of TextBox)(dlg, "NewNam").Text = "NEWAPP"
                dlg.Accept.PerformClick()
            End Using
            Assert.Equal({"ACAD", "MYAPP", "NEWAPP", "USEDAPP"}, AppNames(s.Database).OrderBy(Function(n) n))
            Assert.Contains("DS> AppID [OLDAPP] renamed to [NEWAPP]", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub AppIdRenameRenamesNothingUntilAnOldNameIsChosen()
        Using s As New HostSession(Drawing)
            Using dlg As New AppIdRename()
                dlg.Show()
                Ctl(Of TextBox)(dlg, "NewNam").Text = "NEWAPP"
                dlg.Accept.PerformClick()
            End Using
            Assert.Equal({"ACAD", "MYAPP", "OLDAPP", "USEDAPP"}, AppNames(s.Database).OrderBy(Function(n) n))
        End Using
    End Sub

    ' ---- ungated commands at the host's prompt

    <Fact>
    Public Sub SupShoHlpShowsTheHelpIndex()
        Using s As New HostSession(Drawing)
            HostProgram.LoadPlugin(GetType(AppStartup).Assembly.Location)
            HostProgram.RunCommand("SupShoHlp")
            HostProgram.Unload()
            Assert.Contains("ToolPac.chm [@index.htm]", s.Output)
        End Using
    End Sub
End Class
