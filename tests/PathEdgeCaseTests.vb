Imports Teigha.DatabaseServices
Imports ToolPac

''' Path and polyline commands on a zero break distance, an ordinary MText picked as a tag, a pick off the vertices,
''' a closed polyline picked on its closing segment and a committed polyline's layer.
Public Class PathEdgeCaseTests

    Private Shared Function Ent(Of T As Entity)(s As HostSession, handle As Long) As T
        Return DirectCast(s.Database.GetObjectId(False, New Handle(handle), 0).GetObject(OpenMode.ForRead), T)
    End Function

    Private Shared Function Pts(p As Polyline) As String
        Return String.Join(" ", Enumerable.Range(0, p.NumberOfVertices).Select(Function(i) p.GetPoint2dAt(i).X & "," & p.GetPoint2dAt(i).Y))
    End Function

    ''' The live entities of model space of a given type.
    Private Shared Function Made(Of T As Entity)(s As HostSession) As List(Of T)
        Using tr = s.Database.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), OpenMode.ForRead)
            Return ms.Cast(Of ObjectId)().Select(Function(id) TryCast(tr.GetObject(id, OpenMode.ForRead), T)).Where(Function(e) e IsNot Nothing AndAlso Not e.IsErased).ToList()
        End Using
    End Function

    <Fact>
    Public Sub PthBrkOptAsksAgainForAZeroDistance()
        ' The answers pick the line, choose the Distance option, offer 0, which must be refused
        ' and asked again, and then give 4, which cuts 0..10 into 0-4, 4-8 and 8-10, so three
        ' lines.
        Using s As New HostSession({"Line|50||StartPoint=0,0,0|EndPoint=10,0,0"}, "50", "Distance", "0", "4")
            ' Runs on a task so that a command which keeps asking for the distance fails the test
            ' after 10 s instead of hanging it.
            Dim job = Threading.Tasks.Task.Run(Sub() PathCmdUtils.Break())
            Assert.True(job.Wait(10000), "Break never ends")
            Assert.Equal(3, Made(Of Line)(s).Count)
        End Using
    End Sub

    <Fact>
    Public Sub PthVtxTagGoesOnAfterAnOrdinaryMTextIsPickedAndErasesTheTags()
        ' The MText 40 carries no tag data, so picking it must neither end the command nor erase
        ' it; eXit then erases only the tags, and "note" survives as the single MText.
        Using s As New HostSession({"MText|40||Contents=note|Location=0,5,0|TextHeight=2.5", "Line|50||StartPoint=0,0,1|EndPoint=10,0,2"}, "50", "40", "eXit")
            PathCmdUtils.TagEdit()
            Assert.Equal("note", Made(Of MText)(s).Single().Contents)
        End Using
    End Sub

    <Fact>
    Public Sub PthSegStrLeavesTheFigureWhenAPickIsNoVertex()
        ' The pick 3,3 lies on no vertex and 6,0 does, and the command must then leave all five
        ' points untouched.
        Using s As New HostSession({"Polyline|60||Points=0,0;2,1;4,1;6,0;8,0|Bulges=0;0;0;0;0"}, "60", "3,3", "6,0")
            PathCmdUtils.Straighten()
            Assert.Equal("0,0 2,1 4,1 6,0 8,0", Pts(Ent(Of Polyline)(s, &H60)))
        End Using
    End Sub

    <Fact>
    Public Sub PlnVtxDelTakesTheFirstVertexForAPickOnTheClosingSegment()
        ' The pick 0,0.3 lies on the closing segment from 0,10 back to 0,0, whose nearer end is
        ' the first vertex, so 0,0 is the one removed.
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;10,10;0,10|Bulges=0;0;0;0|Closed=True"}, "60@0,0.3", "")
            PolyCmdUtils.VertexDelete()
            Assert.Equal("10,0 10,10 0,10", Pts(Ent(Of Polyline)(s, &H60)))
        End Using
    End Sub

    <Fact>
    Public Sub PlnSplComKeepsTheLayerAndColourOfTheReplacedPolyline()
        ' The commit makes a new 3d polyline, and it must carry over layer Road and colour index 3
        ' from the one it replaces.
        Using s As New HostSession({"LayerTableRecord|30|2|Name=Road", "Polyline3d|70||Layer=Road|Color=3|Positions=0,0,1;10,0,2;10,10,3"}, "70")
            PolyCmdUtils.Commit()
            Dim p = Made(Of Polyline3d)(s).Single()
            Assert.Equal({"Road", "3"}, {p.Layer, p.ColorIndex.ToString()})
        End Using
    End Sub

End Class
