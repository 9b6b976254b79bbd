Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices

Public Class StartupTests
    <Fact>
    Public Sub HostLoadsPluginAndInitializeRegistersAndAnnounces()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0", "Line|21||Layer=0|StartPoint=0,0,0|EndPoint=0,5,0"})
            HostProgram.LoadPlugin(GetType(ToolPac.AppStartup).Assembly.Location)
            Assert.Contains("ToolPac", s.Output)
            Assert.Contains("Loaded.", s.Output)
            Dim key = My.Computer.Registry.CurrentUser.OpenSubKey(ToolPac.SupExtEditor.ProductKeyFull(ToolPac.SupExtEditor.ActEdt) & "\Applications\ToolPac")
            Assert.NotNull(key)
            Assert.EndsWith("ToolPac.dll", CStr(key.GetValue("LOADER")))
            HostProgram.Unload()
        End Using
    End Sub

    ''' A drawing opened beside a LISP file of its own name doesn't load it while "Load ToolPac LISP in every drawing"
    ''' was never set, as the settings dialog shows it unchecked.
    <Fact>
    Public Sub OpenedDrawingLoadsNoLispOfItsNameByDefault()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"}, "LINE")
            My.Computer.Registry.CurrentUser.CreateSubKey("Software\AlreMex\ToolPac\AppGenSet").DeleteValue("DwgLsp", False)
            Dim other = Path.Combine(s.Folder, "other.dwg")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), other)
            File.WriteAllText(Path.Combine(s.Folder, "test.lsp"), "(princ)")
            File.WriteAllText(Path.Combine(s.Folder, "other.lsp"), "(princ)")
            Call New ToolPac.AppStartup().Initialize()
            HostProgram.OpenDrawing(other)
            Assert.Equal("LINE", HostInput.ReadLine()) ' the user's next line, with no (load "...") sent ahead of it
        End Using
    End Sub
End Class
