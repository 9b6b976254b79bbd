Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Path (Pth*) commands, run behind the licence gate as AppCommands calls them.
Public Class PathTests

    ''' <summary>
    ''' Looks an entity up by the handle given in its session record and casts it to T; a wrong T
    ''' throws InvalidCastException.
    ''' </summary>
    Private Shared Function Ent(Of T As Entity)(s As HostSession, handle As Long) As T
        Return DirectCast(s.Database.GetObjectId(False, New Handle(handle), 0).GetObject(OpenMode.ForRead), T)
    End Function

    ''' The live entities of model space of a given type.
    Private Shared Function Made(Of T As Entity)(s As HostSession) As List(Of T)
        Using tr = s.Database.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), OpenMode.ForRead)
            ' TryCast gives Nothing for other types, and those are dropped together with erased
            ' entities; ToList runs before the transaction is disposed.
            Return ms.Cast(Of ObjectId)().Select(Function(id) TryCast(tr.GetObject(id, OpenMode.ForRead), T)).Where(Function(e) e IsNot Nothing AndAlso Not e.IsErased).ToList()
        End Using
    End Function

    ''' <summary>
    ''' The Z of each point that SupExtFigures.GetData returns, joined by spaces, e.g. "1 5" for a
    ''' line from z 1 to z 2 whose end was raised to 5.
    ''' </summary>
    Private Shared Function Zs(e As Entity) As String
        Return String.Join(" ", SupExtFigures.GetData(e).Select(Function(v) v.Point.Z))
    End Function

    <Fact>
    Public Sub PthBrkOptBreaksALineEveryDistance()
        Using s As New HostSession({"Line|50||StartPoint=0,0,0|EndPoint=10,0,0"}, "50", "Distance", "4")
            PathCmdUtils.Break()
            Dim ends = Made(Of Line)(s).Select(Function(l) l.StartPoint.X & "-" & l.EndPoint.X).OrderBy(Function(t) t)
            ' Breaking 0..10 every 4 gives pieces 0-4, 4-8 and the 8-10 remainder; they are sorted
            ' as text, so the order does not depend on handles.
            Assert.Equal({"0-4", "4-8", "8-10"}, ends)
        End Using
    End Sub

    <Fact>
    Public Sub PthCnvTypRebuildsALineAsA2dPolyline()
        Using s As New HostSession({"Line|50||StartPoint=1,2,0|EndPoint=11,2,0"}, "50", "2dPoly")
            PathCmdUtils.Convert()
            ' The line is replaced rather than kept beside the new polyline.
            Assert.Empty(Made(Of Line)(s))
            Dim p = Made(Of Polyline)(s).Single()
            Assert.Equal({New Point2d(1, 2), New Point2d(11, 2)}, {p.GetPoint2dAt(0), p.GetPoint2dAt(1)})
            Assert.Contains("Selected Types: Line", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub PthDatOutSavesVerticesAndArcRadiiToACsvFile()
        Using s As New HostSession({"Polyline|60||Points=0,5;20,5|Bulges=1;0"}, "60", "Save")
            Dim csv = Path.Combine(s.Folder, "out.csv")
            DialogAnswers.RunAnswering(Sub() PathCmdUtils.Output(), csv)
            ' The 20-long chord with bulge 1 is a half circle, so its radius is 10; each vertex
            ' row gives northing y, easting x and elevation, and the arc's radius comes on a row
            ' of its own between them.
            Assert.Equal({"Name,Northing,Easting,Elevation,Radius", "60,,,,", ",5,0,0,", ",,,,10", ",5,20,0,"}, File.ReadAllLines(csv))
            ' Stores List as the output choice so that a later Enter does not open a save dialog.
            SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "TblOut", "List") ' no later Enter opens a save dialog
        End Using
    End Sub

    <Fact>
    Public Sub PthDrwOfsDrawsRaisedOffsetsOnBothSides()
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0|Bulges=0;0"}, "60", "2", "1", "Both")
            PathCmdUtils.Offsets()
            ' Answers 2, 1 and Both give offsets at y -2 and +2, each at elevation 1; the source
            ' 60 is left out by its handle.
            Dim offs = Made(Of Polyline)(s).Where(Function(p) p.Handle.Value <> &H60).OrderBy(Function(p) p.GetPoint3dAt(0).Y).Select(Function(p) p.GetPoint3dAt(0).Y & "/" & p.Elevation)
            Assert.Equal({"-2/1", "2/1"}, offs)
        End Using
    End Sub

    <Fact>
    Public Sub PthGeoAudLabelsOnlyTheFigureWithDuplicateVertices()
        ' Polyline 60 repeats the vertex 10,0, and 61 has no repeat, so one marker is expected.
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;10,0;10,10|Bulges=0;0;0;0", "Polyline|61||Points=0,0;10,0|Bulges=0;0"}, "60 61", "Duplicates")
            PathCmdUtils.Audit()
            Assert.Equal(1, SupExtEditor.DrawCount(SupExtEditor.ActEdt))
            Assert.Contains("Use the REGENALL command to remove markers.", s.Output)
            ' Clears the markers so that the draw count does not carry into other tests.
            SupExtEditor.DrawClear(SupExtEditor.ActEdt)
        End Using
    End Sub

    <Fact>
    Public Sub PthGrdElvInterpolatesElevationsByDistanceAlongTheFigure()
        ' The stations lie at 0, 30 and 50 along the figure; from 100 to 104 over 50, the middle
        ' gets 100 + 4 × 30/50 = 102.4.
        Using s As New HostSession({"Polyline3d|70||Positions=10,10,0;40,10,0;60,10,0"}, "70", "Elevations", "", "", "100", "104")
            PathCmdUtils.Grade()
            Assert.Equal("100 102.4 104", Zs(Ent(Of Polyline3d)(s, &H70)))
        End Using
    End Sub

    <Fact>
    Public Sub PthMrkOptMarksPointsSharedByFigures()
        Using s As New HostSession({"Line|50||StartPoint=0,0,0|EndPoint=10,0,0", "Line|51||StartPoint=10,0,0|EndPoint=10,5,0"},
                                   "50 51", "Type", "Point", "50 51", "coMmon")
            PathCmdUtils.Mark()
            ' The scripted answers are consumed over both runs: the first sets the marker type to
            ' Point, the second marks the common points of 50 and 51.
            PathCmdUtils.Mark()
            ' 10,0,0 is the only point that the two lines share.
            Assert.Equal(New Point3d(10, 0, 0), Made(Of DBPoint)(s).Single().Position)
        End Using
    End Sub

    <Fact>
    Public Sub PthPrjSurDrawsASlopedLineFromTheBaseObjectToTheSurface()
        Using s As New HostSession({"Surface|90||Vertices=-100,-100,0;100,-100,0;100,100,0;-100,100,0|FaceArray=4;0;1;2;3",
                                    "Line|50||StartPoint=0,0,10|EndPoint=100,0,10"}, "90", "50", "-50", "50,30", "")
            ' The answers are: surface 90, base object 50, slope -50 and side point 50,30; 50,30
            ' falls at x 50 on the line at z 10, and at -50 % the drop of 10 to the surface at z 0
            ' takes 20 across, which ends at 50,20,0.
            PathCmdUtils.Project()
            Dim p = Made(Of Polyline3d)(s).Single()
            Assert.Equal(New Point3d(50, 0, 10), p.StartPoint)
            Assert.Equal(New Point3d(50, 20, 0), p.EndPoint)
        End Using
    End Sub

    <Fact>
    Public Sub PthPrjSurTakesATypedBasePointInsteadOfAnObject()
        ' With the Point option the typed point 0,0,10 is the base, and the same -50 % slope
        ' toward 0,30 meets z 0 at 0,20,0.
        Using s As New HostSession({"Surface|90||Vertices=-100,-100,0;100,-100,0;100,100,0;-100,100,0|FaceArray=4;0;1;2;3"}, "90", "Point", "0,0,10", "-50", "0,30", "")
            PathCmdUtils.Project()
            Dim p = Made(Of Polyline3d)(s).Single()
            Assert.Equal(New Point3d(0, 0, 10), p.StartPoint)
            Assert.Equal(New Point3d(0, 20, 0), p.EndPoint)
        End Using
    End Sub

    <Fact>
    Public Sub PthSelCmdSelectsFiguresWithinALengthRange()
        ' The lines are 10 and 20 long; only 10 lies in the range 5..15.
        Using s As New HostSession({"Line|50||StartPoint=0,0,0|EndPoint=10,0,0", "Line|51||StartPoint=0,0,0|EndPoint=20,0,0"}, "50 51", "Length", "5", "15")
            PathCmdUtils.SelectBy()
            ' The command leaves its result as the implied selection, which is read back here.
            Assert.Equal({&H50L}, SupExtEditor.ActEdt.SelectImplied().Value.GetObjectIds().Select(Function(id) id.Handle.Value))
            Assert.Contains("Total of (1) Figures Selected", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub PthSegAdjExtendsThePickedEndToAnElevationOnTheSameGrade()
        ' The grade is 3 over 40; rising from 103 to 106 needs 3 more, or 40 more along the run,
        ' so the picked end at x 40 moves to x 80.
        Using s As New HostSession({"Polyline3d|70||Positions=0,0,100;40,0,103"}, "70@35,0", "Elevation", "106")
            PathCmdUtils.Segment()
            Assert.Equal(New Point3d(80, 0, 106), Ent(Of Polyline3d)(s, &H70).EndPoint)
        End Using
    End Sub

    <Fact>
    Public Sub PthVtxTagSetsAVertexElevationThroughItsTagAndErasesTheTags()
        ' The tags take the next handles after the registered application (51): 52 and 53.
        Using s As New HostSession({"Line|50||StartPoint=0,0,1|EndPoint=10,0,2"}, "50", "53", "5", "eXit")
            PathCmdUtils.TagEdit()
            ' Tag 53 belongs to the line's second vertex, so its Z becomes 5 and the first stays
            ' 1.
            Assert.Equal("1 5", Zs(Ent(Of Line)(s, &H50)))
            ' eXit erases every tag MText the command made.
            Assert.Empty(Made(Of MText)(s))
        End Using
    End Sub

End Class
