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

    <Fact>
    Public Sub HostStartedOnAMissingDrawingSaysTheFileIsNotFound()
        ' The host runs in a domain of its own, as HostProgram.Main runs it: its error crosses back to the caller.
        Dim host = AppDomain.CreateDomain("BricsCAD", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Dim ex = Assert.Throws(Of Teigha.Runtime.Exception)(Sub() host.DoCallBack(AddressOf StartOnMissingDrawing))
        AppDomain.Unload(host)
        Assert.Contains("FileNotFound", ex.Message)
        Assert.Equal(Teigha.Runtime.ErrorStatus.FileNotFound, ex.ErrorStatus)
    End Sub

    Private Shared Sub StartOnMissingDrawing()
        HostProgram.Main({GetType(ToolPac.AppStartup).Assembly.Location, Path.Combine(Path.GetTempPath(), "nosuch.dwg")})
    End Sub
End Class
