Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports System.Windows.Forms
Imports ToolPac

' HostSession sets the process's Console in and out, so test classes must not run side by side.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' Layer, layout, path, polyline and surface commands, run behind the licence gate as AppCommands calls them.
Public Class LayerPathTests

    ''' <summary>
    ''' Two layers, with two lines on Walls (50, 51) and one on Doors (52), so a pick can be traced
    ''' to its layer and the layer's other objects checked.
    ''' </summary>
    Private Shared ReadOnly TwoLayers As String() = {
        "LayerTableRecord|40|2|Name=Walls", "LayerTableRecord|41|2|Name=Doors",
        "Line|50||Layer=Walls|StartPoint=0,0,0|EndPoint=10,0,0",
        "Line|51||Layer=Walls|StartPoint=0,5,0|EndPoint=10,5,0",
        "Line|52||Layer=Doors|StartPoint=0,0,0|EndPoint=0,5,0"}

    ''' <summary>
    ''' Finds a layer record by name, reading it in its own short transaction.
    ''' </summary>
    Private Shared Function Lay(s As HostSession, name As String) As LayerTableRecord
        Using tr = s.Database.TransactionManager.StartTransaction()
            Dim lt As LayerTable = tr.GetObject(s.Database.LayerTableId, OpenMode.ForRead)
            Return tr.GetObject(lt(name), OpenMode.ForRead)
        End Using
    End Function

    ''' <summary>
    ''' Resolves a handle to an object in the session's drawing and casts it to the expected type; a
    ''' wrong type throws.
    ''' </summary>
    Private Shared Function Ent(Of T As Entity)(s As HostSession, handle As Long) As T
        Return DirectCast(s.Database.GetObjectId(False, New Handle(handle), 0).GetObject(OpenMode.ForRead), T)
    End Function

    Private Shared Function Pts(p As Polyline) As String
        ' Writes the vertices as x,y pairs separated by spaces, for instance "0,0 10,0", so a
        ' whole vertex order can be compared as one string.
        Return String.Join(" ", Enumerable.Range(0, p.NumberOfVertices).Select(Function(i) p.GetPoint2dAt(i).X & "," & p.GetPoint2dAt(i).Y))
    End Function

    ''' A dialog's control (its designer fields are Friend).

    <Fact>
    Public Sub LayTblFrzFreezesPickedLayersAndLayTblThwThawsThem()
        ' Picking 50 and 52 selects Walls and Doors. As the assertions show, the argument 2 to
        ' TableProcess and TableRestore is the freeze case, while 1 locks and 3 turns off in the
        ' tests below.
        Using s As New HostSession(TwoLayers, "50", "52", "")
            LayCmdUtils.TableProcess(2)
            Assert.True(Lay(s, "Walls").IsFrozen)
            Assert.True(Lay(s, "Doors").IsFrozen)
            LayCmdUtils.TableRestore(2)
            Assert.False(Lay(s, "Walls").IsFrozen)
            Assert.False(Lay(s, "Doors").IsFrozen)
        End Using
    End Sub

    <Fact>
    Public Sub LayTblLokAndLayTblUnlLockThenUnlock()
        ' Picking 51 selects Walls only, so Doors must stay unlocked.
        Using s As New HostSession(TwoLayers, "51", "")
            LayCmdUtils.TableProcess(1)
            Assert.True(Lay(s, "Walls").IsLocked)
            Assert.False(Lay(s, "Doors").IsLocked)
            LayCmdUtils.TableRestore(1)
            Assert.False(Lay(s, "Walls").IsLocked)
        End Using
    End Sub

    ''' LayTblUnl after the drawing was saved, closed and opened again in the same session.
    <Fact>
    Public Sub LayTblUnlUnlocksTheLayerOfTheDrawingOpenedAgain()
        Using s As New HostSession(TwoLayers, "51", "")
            LayCmdUtils.TableProcess(1)
            Dim dwg = Path.Combine(s.Folder, "test.dwg")
            ' The lock is set, then the drawing is saved to the test folder and closed, and the
            ' restore runs against the copy opened again from that file.
            s.Document.CloseAndSave(dwg)
            Dim again = HostProgram.OpenDrawing(dwg)
            Try
                LayCmdUtils.TableRestore(1)
                Using tr = again.Database.TransactionManager.StartTransaction()
                    Dim lt As LayerTable = tr.GetObject(again.Database.LayerTableId, OpenMode.ForRead)
                    Assert.False(DirectCast(tr.GetObject(lt("Walls"), OpenMode.ForRead), LayerTableRecord).IsLocked)
                End Using
            Finally
                ' Discarding the reopened drawing in Finally closes it even when an assertion
                ' fails.
                again.CloseAndDiscard()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub LayTblOffAndLayTblOnnTurnOffThenOn()
        Using s As New HostSession(TwoLayers, "52", "")
            LayCmdUtils.TableProcess(3)
            Assert.True(Lay(s, "Doors").IsOff)
            LayCmdUtils.TableRestore(3)
            Assert.False(Lay(s, "Doors").IsOff)
            ' Repeating the restore must not print a processing line straight after its
            ' announcement.
            LayCmdUtils.TableRestore(3)
            Assert.DoesNotContain("Processing Previous Layers ..." & vbLf & "DS> Processing", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub LayTblSetMakesThePickedLayerCurrentAndUsable()
        ' Walls starts locked and off; making it current must clear both.
        Using s As New HostSession({"LayerTableRecord|40|2|Name=Walls|IsFrozen=False|IsLocked=True|IsOff=True",
                                    "Line|50||Layer=Walls|StartPoint=0,0,0|EndPoint=10,0,0"}, "50")
            LayCmdUtils.SetCurrent()
            Assert.Equal(Lay(s, "Walls").ObjectId, s.Database.Clayer)
            Assert.False(Lay(s, "Walls").IsLocked)
            Assert.False(Lay(s, "Walls").IsOff)
            Assert.Contains("Current Layer [Walls]", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub LayTblEraErasesEveryObjectOnThePickedLayer()
        ' Picking 50 selects Walls, so 51 goes with it while 52 on Doors stays.
        Using s As New HostSession(TwoLayers, "50")
            LayCmdUtils.EraseObjects()
            Assert.True(s.Database.GetObjectId(False, New Handle(&H50), 0).IsErased)
            Assert.True(s.Database.GetObjectId(False, New Handle(&H51), 0).IsErased)
            Assert.False(s.Database.GetObjectId(False, New Handle(&H52), 0).IsErased)
        End Using
    End Sub

    <Fact>
    Public Sub LayTblJoiMovesTheObjectsOfEachPickedLayerToTheFirst()
        ' Doors is picked first, so it is the target and both Walls lines move onto it.
        Using s As New HostSession(TwoLayers, "52", "50", "")
            LayCmdUtils.MoveObjects()
            Assert.Equal("Doors", Ent(Of Line)(s, &H50).Layer)
            Assert.Equal("Doors", Ent(Of Line)(s, &H51).Layer)
            Assert.Contains("Moving layer [Walls] to [Doors]", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub LayLitObjCountsTheObjectsOnThePickedLayer()
        ' 51 is on Walls, which holds two lines.
        Using s As New HostSession(TwoLayers, "51")
            LayCmdUtils.SelectObjects()
            Assert.Contains("Total of (2) objects on layer [Walls]", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub LayCmdOnnAndLayCmdOffSwitchTheCommandLayerReactor()
        ' Setting the flag on and then off must read back each value.
        AppSupport.CmdLay = True
        Assert.True(AppSupport.CmdLay)
        AppSupport.CmdLay = False
        Assert.False(AppSupport.CmdLay)
        ' Each line of the shipped data file must split into exactly two fields at ChrW(166).
        Dim dat = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(AppStartup).Assembly.Location), "Data", "CmdLayer.dat")
        Assert.All(IO.File.ReadAllLines(dat), Sub(l) Assert.Equal(2, l.Split(ChrW(166)).Length))
    End Sub

    ''' <summary>
    ''' A closed 10 by 10 square whose vertices run counterclockwise from 0,0, with area 100.
    ''' </summary>
    Private Shared ReadOnly Square As String = "Polyline|60||Points=0,0;10,0;10,10;0,10|Bulges=0;0;0;0|Closed=True"

    <Fact>
    Public Sub PthSegRevReversesVertexOrderKeepingTheOrigin()
        ' Only the first segment, 0,0 to 10,0, is an arc, with bulge 0.5.
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;10,10|Bulges=0.5;0;0"}, "60")
            PathCmdUtils.Reverse()
            Dim p = Ent(Of Polyline)(s, &H60)
            Assert.Equal("10,10 10,0 0,0", Pts(p))
            ' Reversed, that arc runs from 10,0 to 0,0, which is now segment 1, and its bulge
            ' changes sign to keep the same curve.
            Assert.Equal(-0.5, p.GetBulgeAt(1), 9)
        End Using
        Using s As New HostSession({Square}, "60")
            PathCmdUtils.Reverse()
            ' The closed figure keeps 0,0 as its first vertex and lists the rest in the opposite
            ' order.
            Assert.Equal("0,0 0,10 10,10 10,0", Pts(Ent(Of Polyline)(s, &H60)))
        End Using
    End Sub

    <Fact>
    Public Sub PthClsOptClosesOpenFigures()
        ' The three-vertex open outline must come back closed after the Standard option.
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;10,10|Bulges=0;0;0"}, "60", "Standard")
            PathCmdUtils.Close()
            Assert.True(Ent(Of Polyline)(s, &H60).Closed)
        End Using
    End Sub

    <Fact>
    Public Sub PthElvOptRaisesEveryVertexOfA3dPolyline()
        Using s As New HostSession({"Polyline3d|70||Positions=0,0,1;10,0,2;10,10,3"}, "70", "Raise", "2.5")
            PathCmdUtils.Elevations()
            Dim zs = SupExtFigures.GetData(Ent(Of Polyline3d)(s, &H70)).Select(Function(v) v.Point.Z).ToArray()
            ' Each Z of 1, 2 and 3 is raised by 2.5.
            Assert.Equal({3.5, 4.5, 5.5}, zs)
        End Using
    End Sub

    <Fact>
    Public Sub PthVtxWedWeedsInlineVertices()
        ' All four vertices lie on the X axis. The result keeps 0,0, 5,0 and 15,0, and the message
        ' gives the counts before and after.
        Using s As New HostSession({"Polyline|60||Points=0,0;5,0;10,0;15,0|Bulges=0;0;0;0"}, "60", "1", "0.1", "100")
            PathCmdUtils.Weed()
            Assert.Equal("0,0 5,0 15,0", Pts(Ent(Of Polyline)(s, &H60)))
            Assert.Contains("Weeded 4 vertices to 3 vertices", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub PthVtxDenAddsVerticesAtTheTargetDistance()
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0|Bulges=0;0"}, "60", "2.5")
            PathCmdUtils.Densify()
            ' A segment 10 long at a target of 2.5 gives four parts and five vertices.
            Assert.Equal("0,0 2.5,0 5,0 7.5,0 10,0", Pts(Ent(Of Polyline)(s, &H60)))
        End Using
    End Sub

    <Fact>
    Public Sub PthChgOrgStartsAClosedFigureAtThePickedVertex()
        Using s As New HostSession({Square}, "60", "10,10")
            PathCmdUtils.Origin()
            ' Picking 10,10 makes it the first vertex, and the order keeps its direction, only
            ' rotated: 10,10, then 0,10, 0,0 and 10,0.
            Assert.Equal("10,10 0,10 0,0 10,0", Pts(Ent(Of Polyline)(s, &H60)))
        End Using
    End Sub

    <Fact>
    Public Sub PthSegStrRemovesTheVerticesBetweenTwoPicks()
        ' The vertices 2,1 and 4,1 between the picks at 0,0 and 6,0 are dropped; 8,0, past the
        ' second pick, stays.
        Using s As New HostSession({"Polyline|60||Points=0,0;2,1;4,1;6,0;8,0|Bulges=0;0;0;0;0"}, "60", "0,0", "6,0")
            PathCmdUtils.Straighten()
            Assert.Equal("0,0 6,0 8,0", Pts(Ent(Of Polyline)(s, &H60)))
        End Using
    End Sub

    <Fact>
    Public Sub PthRemArcReplacesArcsByChordsWithinTheMiddleOrdinate()
        ' A bulge of 1 makes the segment a half circle of radius 5 about 5,0, so every chord
        ' vertex must lie on that circle to 6 places.
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0|Bulges=1;0"}, "60", "0.5")
            PathCmdUtils.RemoveArcs()
            Dim p = Ent(Of Polyline)(s, &H60)
            Assert.True(p.NumberOfVertices > 2)
            Assert.False(p.HasBulges)
            For i = 0 To p.NumberOfVertices - 1
                Assert.Equal(5.0, p.GetPoint2dAt(i).GetDistanceTo(New Point2d(5, 0)), 6)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub PthSclOptScalesAFigureToATargetArea()
        ' Scaling the square's area of 100 about 0,0 to 400 means each side doubles; the check
        ' rounds to whole units.
        Using s As New HostSession({Square}, "60", "0,0", "Area", "400")
            PathCmdUtils.Scale()
            Assert.Equal(400.0, SupExtEntity.Area2D(Ent(Of Polyline)(s, &H60)), 0)
        End Using
    End Sub

    <Fact>
    Public Sub PthSetClkMakesFiguresRunClockwise()
        ' The square starts counterclockwise, so the command must turn it around.
        Using s As New HostSession({Square}, "60", "clockWise")
            PathCmdUtils.SetClkWise()
            Assert.True(SupExtPolyline.Clockwise(Ent(Of Polyline)(s, &H60)))
        End Using
    End Sub

    ''' <summary>
    ''' TILEMODE 0 puts the session in paper space, where the viewport at handle 80 is centered at
    ''' 5,5, 4 wide and 3 high.
    ''' </summary>
    Private Shared ReadOnly PaperViewport As String() = {"Variables|0|0|TILEMODE=0", "Viewport|80|C|CenterPoint=5,5,0|Width=4|Height=3"}

    <Fact>
    Public Sub LyoVptTogLocksAndUnlocksTheViewport()
        ' The viewport is picked once for each toggle, so the second call undoes the first.
        Using s As New HostSession(PaperViewport, "80", "80")
            LyoViewPortCmds.ToggleLock()
            Assert.True(Ent(Of Viewport)(s, &H80).Locked)
            LyoViewPortCmds.ToggleLock()
            Assert.False(Ent(Of Viewport)(s, &H80).Locked)
            Assert.Contains("Viewport is now Unlocked", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub LyoVptTypClipsTheViewportWithAnOutlineOfItsExtents()
        Using s As New HostSession(PaperViewport, "80")
            LyoViewPortCmds.Polygonal()
            Dim vp = Ent(Of Viewport)(s, &H80)
            Assert.True(vp.NonRectClipOn)
            Dim outline = DirectCast(vp.NonRectClipEntityId.GetObject(OpenMode.ForRead), Polyline)
            ' The outline follows the viewport's extents: 5 ± 2 in X and 5 ± 1.5 in Y give 3 to 7
            ' and 3.5 to 6.5, listed from the lower left, going up first.
            Assert.Equal("3,3.5 3,6.5 7,6.5 7,3.5", Pts(outline))
        End Using
    End Sub

    <Fact>
    Public Sub LayStaQuiSavesTheLayerStateUnderTheGivenName()
        Using s As New HostSession(TwoLayers)
            Using f As New LayStateQsave()
                f.Show()
                Ctl(Of TextBox)(f, "StaNam").Text = "Plan"
                Ctl(Of TextBox)(f, "StaDes").Text = "First floor"
                ' The state is saved when Accept is pressed, under the typed name and with the
                ' typed description.
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            ' The manager is disposed once the checks are done.
            Using m = s.Database.LayerStateManager
                Assert.True(m.HasLayerState("Plan"))
                Assert.Equal("First floor", m.GetLayerStateDescription("Plan"))
            End Using
        End Using
    End Sub

End Class
