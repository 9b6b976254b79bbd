Imports System.Windows.Forms
Imports ToolPac

''' Documents, links and folders handed to the system: Mono 6.8 can't start them, so the plug-in hands them to
''' the desktop's opener, xdg-open, by name. Here xdg-open is a script first on PATH that writes down what it is given;
''' each job runs behind the licence gate, or as AppCommands runs it where it has none.
Public Class OpenerTests
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "toolpac-opener-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly OldPath As String = Environment.GetEnvironmentVariable("PATH")

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Dim opener = Path.Combine(Folder, "xdg-open")
        File.WriteAllText(opener, "#!/bin/sh" & vbLf & "echo ""$1"" > """ & opener & ".part"" && mv """ & opener & ".part"" """ & opener & ".txt""" & vbLf)
        Diagnostics.Process.Start("chmod", "+x """ & opener & """").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", Folder & Path.PathSeparator & OldPath)
    End Sub

    ''' What xdg-open was given, once it has run (some 10 s at most), else Nothing.
    Private Function Opened() As String
        Dim record = Path.Combine(Folder, "xdg-open.txt")
        For i = 1 To 100
            If File.Exists(record) Then Return File.ReadAllText(record).TrimEnd(ControlChars.Lf)
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PATH", OldPath)
        Directory.Delete(Folder, True)
    End Sub

    ' DimStyRep's toolbar "Export to Browser"
    <Fact>
    Public Sub DimStyRepExportToBrowserOpensTheReportFile()
        Using s As New HostSession({"DimStyleTableRecord|60|9|Name=Arch|Dimasz=0.25"})
            ReportTests.Report(Of DimReport)(Sub() Bricscad.ApplicationServices.Application.ShowModalDialog(New DimReport()),
                Sub(f) Ctl(Of ToolStripButton)(Ctl(Of CtlDataReport)(f, "DatRep"), "TbrBro").PerformClick())
        End Using
        Assert.Equal(Path.GetTempPath() & "tempfile.htm", Opened())
    End Sub

    ' LnkRunApp
    <Fact>
    Public Sub LnkRunAppOpensTheLinkedSourceFile()
        Using s As New HostSession({"MText|31||Layer=0|Contents=old|Location=0,0,0|TextHeight=2.5|XData=1001:s:DSTP_LINKED;1000:s:1.0;1000:s:DOC;" &
                                    "1000:s:note.txt;1000:s:;1000:s:;1000:s:2000-01-01 00:00:00Z;1000:s:N"}, "31")
            File.WriteAllText(Path.Combine(s.Folder, "note.txt"), "first line")
            LinkSupport.RunApplication()
            Assert.Equal(Path.Combine(s.Folder, "note.txt"), Opened())
        End Using
    End Sub

    ' ObjDatMgr palette, Settings tab, "Need More Properties?"
    <Fact>
    Public Sub ObjDatMgrNeedMorePropertiesWritesAMailToSupport()
        Using s As New HostSession({}), f As New Form(), c As New ObjDataEdit()
            f.Controls.Add(c)
            f.Show()
            Ctl(Of TabControl)(c, "TabCon").SelectedTab = Ctl(Of TabPage)(c, "TabSet")
            Ctl(Of Button)(c, "SndEml").PerformClick()
            Assert.Equal("mailto:support@vendor.example?subject=ToolPac%20Data%20Connection%20Fields%20Needed", Opened())
        End Using
    End Sub

    ' InqPstLst's "Explore Folder ..."
    <Fact>
    Public Sub InqPstLstExploreFolderOpensThePlotStylesFolder()
        Using s As New HostSession({}), f As New InqPstList()
            f.Show()
            Ctl(Of ToolStripButton)(f, "FolOpn").PerformClick()
            Assert.Equal(Bricscad.ApplicationServices.Application.GetSystemVariable("ROAMABLEROOTPREFIX") & "Plotters/Plot Styles", Opened())
        End Using
    End Sub

End Class
