Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports ToolPac

''' Jobs that run through the entity and editor helpers (SupExtEntity, SupExtEditor).
Public Class EntityEditorHelperTests

    ' a leader without text among the selection is passed over, and the multileader is relabelled
    <Fact>
    Public Sub DrwLeaCruGoesOnPastALeaderWithoutText()
        Using s As New HostSession({"Leader|31||Layer=0|Vertices=1,1,0;5,5,0",
                                    "MLeader|30||Layer=0|LineLeader=0|LineCounts=2|LineVertices=7,2,0;10,10,0|LeaderDoglegs=1,0,0|TextContents=old"}, "31 30")
            DrawCmdUtils.LeaderCoordUpd()
            Assert.Equal("N:2.0000\PE:7.0000", Obj(Of MLeader)(s.Database, &H30).MText.Contents)
        End Using
    End Sub

    ' the search path lists a subfolder of the plug-in's folder, so the folder itself is added
    <Fact>
    Public Sub StartupAddsThePluginFolderBesideItsSubfolderOnTheSearchPath()
        Dim oldPth = Application.GetSystemVariable("SRCHPATH")
        Dim plgDir = Path.GetDirectoryName(GetType(AppStartup).Assembly.Location)
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"})
            Try
                Application.SetSystemVariable("SRCHPATH", plgDir & "/Blocks")
                HostProgram.LoadPlugin(GetType(AppStartup).Assembly.Location)
                HostProgram.Unload()
                Assert.Equal({plgDir & "/Blocks", plgDir}, CStr(Application.GetSystemVariable("SRCHPATH")).Split(";"c))
            Finally
                Application.SetSystemVariable("SRCHPATH", oldPth)
            End Try
        End Using
    End Sub
End Class
