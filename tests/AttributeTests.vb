Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports ToolPac

''' The start-up reactors' save log and variables file, and leaders converted whatever their annotation.
Public Class AttributeTests

    Private Shared ReadOnly Plain As String() = {"Line|30||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"}

    ''' Log modifications: a second save updates this session's log entry, and a property added since keeps its value.
    <Fact>
    Public Sub SaveLogUpdatesItsOwnEntryAndKeepsAPropertyAddedSince()
        Using s As New HostSession(Plain)
            Dim app As New AppStartup()
            SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaLogMod", "1")
            Try
                app.Initialize()
                HostProgram.RunCommand("QSAVE")
                Dim info As New DatabaseSummaryInfoBuilder(s.Database.SummaryInfo)
                info.CustomPropertyTable.Add("Client", "North")
                s.Database.SummaryInfo = info.ToDatabaseSummaryInfo()
                HostProgram.RunCommand("QSAVE")
                Assert.Equal("North", s.Database.SummaryInfo.GetCustomSummaryInfo("Client"))
                Assert.Equal(2, s.Database.SummaryInfo.NumCustomInfo)
            Finally
                SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaLogMod", "0")
                app.Initialize()
            End Try
        End Using
    End Sub

    ''' Load variables: a drawing opened takes each variable of toolpac.vsf with the variable's own type, and a line
    ''' without a value is passed over.
    <Fact>
    Public Sub OpenedDrawingTakesTheVariablesFileValuesTyped()
        Dim vsf = Path.Combine(Path.GetDirectoryName(GetType(AppStartup).Assembly.Location), "Data", "toolpac.vsf")
        Using s As New HostSession(Plain)
            Dim app As New AppStartup()
            File.WriteAllLines(vsf, {"FILLETRAD" & ChrW(166) & "2.5", ""})
            SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LodVar", "1")
            Try
                app.Initialize()
                Dim other = Path.Combine(s.Folder, "other.dwg")
                File.WriteAllLines(other, Plain)
                HostProgram.OpenDrawing(other)
                Assert.Equal(2.5, Assert.IsType(Of Double)(Application.GetSystemVariable("FILLETRAD")))
            Finally
                File.Delete(vsf)
                SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LodVar", "0")
                app.Initialize()
                Application.SetSystemVariable("FILLETRAD", 0.0)
            End Try
        End Using
    End Sub

    ''' CnvLeaMle: a leader annotated by a block becomes a multileader too, and the others of the selection go on.
    <Fact>
    Public Sub CnvLeaMleConvertsALeaderAnnotatedByABlock()
        Using s As New HostSession({"BlockTableRecord|40|1|Name=TAG", "Circle|41|40|Layer=0|Center=0,0,0|Radius=1",
                                    "BlockReference|50||Layer=0|BlockTableRecord=40|Position=6,6,0|ScaleX=1|ScaleY=1|ScaleZ=1",
                                    "Leader|31||Layer=0|Vertices=0,0,0;5,5,0|Annotation=50",
                                    "Leader|32||Layer=0|Vertices=20,0,0;25,5,0",
                                    "MText|33||Layer=0|Contents=B|Location=25.2,5.3,0|TextHeight=1"}, "31 32")
            Conversions.LeaderToMleader()
            Dim made = ModelSpace(s.Database).OfType(Of MLeader)().OrderBy(Function(m) m.Handle.Value).ToList()
            Assert.Equal({"???", "B"}, made.Select(Function(m) m.MText.Contents))
            Assert.False(Obj(Of BlockReference)(s.Database, &H50).IsErased)
        End Using
    End Sub
End Class
