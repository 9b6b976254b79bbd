Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Object commands (Obj*, DS_*), called behind the licence gate as AppCommands calls them,
''' against stand-in drawings written here.
Public Class ObjectTests
    ''' <summary>
    ''' Opens the object by its handle with the open-erased flag set, so tests can read IsErased on
    ''' objects a command has erased. The transaction ends without a commit because nothing is
    ''' changed.
    ''' </summary>
    Private Shared Function Obj(s As HostSession, handle As Long) As DBObject
        Using tr = s.Database.TransactionManager.StartTransaction()
            Return tr.GetObject(s.Database.GetObjectId(False, New Handle(handle), 0), OpenMode.ForRead, True)
        End Using
    End Function

    ''' <summary>
    ''' Two equal lines (20, 21), a line of length 0 (22), an empty text (23), an empty multiline
    ''' text (24), a text reading 12.5 at Z 2 (25), a circle at Z 3 (26) and a proxy (27), all on
    ''' layer 0.
    ''' </summary>
    Private Shared ReadOnly Shapes As String() = {
        "Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0",
        "Line|21||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0",
        "Line|22||Layer=0|StartPoint=5,5,0|EndPoint=5,5,0",
        "DBText|23||Layer=0|TextString=|Position=1,1,0",
        "MText|24||Layer=0|Contents=|Location=2,2,0",
        "DBText|25||Layer=0|TextString=12.5|Position=3,3,2",
        "Circle|26||Layer=0|Center=0,0,3|Radius=2",
        "ProxyEntity|27||Layer=0"}

    Private Shared ReadOnly Layers As String() = {
        "LayerTableRecord|30|2|Name=Walls|IsLocked=True",
        "LayerTableRecord|31|2|Name=Doors",
        "RegAppTableRecord|32|8|Name=MYAPP",
        "Line|40||Layer=Walls|Color=1|StartPoint=0,0,0|EndPoint=10,0,0",
        "Line|41||Layer=Doors|Color=3|StartPoint=0,5,0|EndPoint=10,5,0",
        "Circle|42||Layer=Doors|Center=20,0,0|Radius=2|Normal=0,1,0",
        "Line|43||Layer=0|StartPoint=0,10,0|EndPoint=10,10,0|XData=1001:s:MYAPP;1000:s:hello"}

    <Fact>
    Public Sub ObjDelDupErasesTheSecondOfTwoEqualLines()
        ' The selection holds both equal lines and the circle. Only the later of the equal pair,
        ' 21, is expected to go, the circle has no twin, and the report counts one duplicate.
        Using s As New HostSession(Shapes, "20 21 26")
            ObjCmdUtils.DeleteDups()
            Assert.False(Obj(s, &H20).IsErased)
            Assert.True(Obj(s, &H21).IsErased)
            Assert.False(Obj(s, &H26).IsErased)
            Assert.Contains("(1) Duplicate", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub ObjDelDupKeepsAnEqualLineOnAnotherLayer()
        Using s As New HostSession({"LayerTableRecord|31|2|Name=Doors", "Line|40||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0",
                                    "Line|41||Layer=Doors|StartPoint=0,0,0|EndPoint=10,0,0"}, "40 41")
            ObjCmdUtils.DeleteDups()
            Assert.False(Obj(s, &H41).IsErased)
            Assert.Contains("No Duplicate", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub ObjDelZerErasesOnlyTheZeroLengthLine()
        Using s As New HostSession(Shapes, "20 22", "")
            ObjCmdUtils.DelZeroLen()
            Assert.True(Obj(s, &H22).IsErased)
            Assert.False(Obj(s, &H20).IsErased)
            Assert.Contains("(1) Qualifying objects removed", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub ObjDelNulErasesEmptyTextAndMText()
        ' ALL selects the whole drawing. Texts 23 and 24 have empty content, while 25 holds 12.5
        ' and must stay.
        Using s As New HostSession(Shapes, "ALL")
            ObjCmdUtils.DelNullText()
            Assert.True(Obj(s, &H23).IsErased)
            Assert.True(Obj(s, &H24).IsErased)
            Assert.False(Obj(s, &H25).IsErased)
        End Using
    End Sub

    <Fact>
    Public Sub ObjDelPrxErasesProxiesAndCountsThemPerLayout()
        ' No answers are given, so the command finds proxy 27 by itself. The report names the
        ' layout Model with a count of 1.
        Using s As New HostSession(Shapes)
            ObjCmdUtils.DelProxies()
            Assert.True(Obj(s, &H27).IsErased)
            Assert.False(Obj(s, &H26).IsErased)
            Assert.Contains("Model (1) Proxy Objects Erased", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub ObjElvTxtMovesNumericTextToTheElevationItReads()
        ' Text 25 reads 12.5 and sits at Z 2. Afterwards its Z must equal the number it reads.
        Using s As New HostSession(Shapes, "25")
            ObjCmdUtils.ElevateAnno()
            Assert.Equal(12.5, DirectCast(Obj(s, &H25), DBText).Position.Z, 9)
        End Using
    End Sub

    <Fact>
    Public Sub ObjModFltSetsTheEnteredElevation()
        Using s As New HostSession(Shapes, "20 26", "No", "7")
            ObjCmdUtils.Flatten()
            Assert.Equal(7.0, DirectCast(Obj(s, &H20), Line).EndPoint.Z, 9)
            Assert.Equal(7.0, DirectCast(Obj(s, &H26), Circle).Center.Z, 9)
            Assert.Equal(0.0, DirectCast(Obj(s, &H21), Line).EndPoint.Z, 9)
        End Using
    End Sub

    <Fact>
    Public Sub ObjModFltSetsTheElevationOfAnAlignedDimension()
        ' All three defining points of the dimension start at Z 3, and each must end at 7.
        Using s As New HostSession({"AlignedDimension|50||Layer=0|XLine1Point=0,0,3|XLine2Point=10,0,3|DimLinePoint=5,5,3"}, "50", "No", "7")
            ObjCmdUtils.Flatten()
            Dim d = DirectCast(Obj(s, &H50), AlignedDimension)
            Assert.Equal({7.0, 7.0, 7.0}, {d.XLine1Point.Z, d.XLine2Point.Z, d.DimLinePoint.Z})
        End Using
    End Sub

    <Fact>
    Public Sub ObjModFltCancelledAtTheElevationLeavesTheDrawing()
        Using s As New HostSession(Shapes, "20", "No", "*CANCEL*")
            ObjCmdUtils.Flatten()
            Assert.Equal(0.0, DirectCast(Obj(s, &H20), Line).EndPoint.Z, 9)
        End Using
    End Sub

    <Fact>
    Public Sub ObjSclXyzScalesEachAxisAboutTheBasePoint()
        ' With base point 0,0 and factors 2, 3 and 1 for X, Y and Z, the end 10,0,0 goes to
        ' 20,0,0. Its Y and Z are 0, so the other two factors leave no trace on it.
        Using s As New HostSession(Shapes, "20", "0,0", "2", "3", "1")
            ObjCmdUtils.ScaleXYZ()
            Assert.Equal(New Point3d(20, 0, 0), DirectCast(Obj(s, &H20), Line).EndPoint)
        End Using
    End Sub

    <Fact>
    Public Sub ObjSclXyzScalesAnEllipsesSizeAndKeepsItsShape()
        ' Equal X and Y factors of 2 double the major axis from 4,0,0 to 8,0,0, while the ratio of
        ' minor to major axis stays 0.5.
        Using s As New HostSession({"Ellipse|46||Layer=0|Center=0,0,0|MajorAxis=4,0,0|RadiusRatio=0.5"}, "46", "0,0", "2", "2", "1")
            ObjCmdUtils.ScaleXYZ()
            Dim el = DirectCast(Obj(s, &H46), Ellipse)
            Assert.Equal(New Vector3d(8, 0, 0), el.MajorAxis)
            Assert.Equal(0.5, el.RadiusRatio, 9)
        End Using
    End Sub

    <Fact>
    Public Sub DsSelectNonPicksObjectsWhoseNormalIsNotZ()
        ' In the Layers drawing only circle 42 has a normal other than Z, so the count is 1.
        Using s As New HostSession(Layers)
            ObjCmdUtils.SelectNon()
            Assert.Contains("Total of (1) Objects Selected", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub DsSetCurrentAppliesCurrentPropertiesButSkipsLockedLayers()
        Using s As New HostSession(Layers, "40 41")
            ObjCmdUtils.SetCurrent()
            Dim locked = DirectCast(Obj(s, &H40), Entity), moved = DirectCast(Obj(s, &H41), Entity)
            Assert.Equal("Walls", locked.Layer)
            Assert.Equal("0", moved.Layer)
            Assert.True(moved.Color.IsByLayer)
            Assert.Contains("(1) Locked Objects Ignored", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub DsXDataStripRemovesExtendedData()
        Using s As New HostSession(Layers, "43", "")
            ObjCmdUtils.XDataStrip()
            Assert.Null(Obj(s, &H43).XData)
        End Using
    End Sub
    Private Shared ReadOnly Curves As String() = {
        "LayerTableRecord|31|2|Name=Doors",
        "Line|41||Layer=Doors|Color=3|StartPoint=0,5,0|EndPoint=10,5,0",
        "Line|44||Layer=Doors|StartPoint=0.1,0.1,0|EndPoint=5,7,0",
        "Polyline|50||Layer=0|Points=0,0;10,0;10,10;0,10|Bulges=0;0;0;0|Closed=True",
        "Circle|52||Layer=0|Center=40,0,5|Radius=1",
        "DBText|60||Layer=0|TextString=HELLO|Position=1,1,0|Height=2.5"}

    ''' <summary>
    ''' Gathers the model-space entities whose handle is at least first. Tests pass the handle after
    ''' their drawing's highest (&amp;H61 after 60, &amp;H65 after 64), so the list holds what the
    ''' command added.
    ''' </summary>
    Private Shared Function Added(s As HostSession, first As Long) As List(Of Entity)
        Dim res As New List(Of Entity)
        Using tr = s.Database.TransactionManager.StartTransaction()
            Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), OpenMode.ForRead), BlockTableRecord)
            For Each id As ObjectId In ms
                If id.Handle.Value >= first Then res.Add(DirectCast(tr.GetObject(id, OpenMode.ForRead), Entity))
            Next
        End Using
        Return res
    End Function

    <Fact>
    Public Sub ObjLayColMovesObjectsToALayerNamedByTheirColour()
        Using s As New HostSession(Curves, "41", "C_")
            ObjCmdUtils.LayerByColor()
            Dim ln = DirectCast(Obj(s, &H41), Entity)
            Assert.Equal("C_003", ln.Layer)
            Assert.True(ln.Color.IsByLayer)
        End Using
    End Sub

    <Fact>
    Public Sub ObjLayColLeavesAByLayerObjectOnItsLayer()
        Using s As New HostSession(Curves, "41 44", "C_")
            ObjCmdUtils.LayerByColor()
            Assert.Equal("C_003", DirectCast(Obj(s, &H41), Entity).Layer)
            Assert.Equal("Doors", DirectCast(Obj(s, &H44), Entity).Layer)
        End Using
    End Sub

    <Fact>
    Public Sub ObjRotCtrTurnsALineAboutItsCentre()
        Using s As New HostSession(Curves, "41", "90")
            ObjCmdUtils.RotateMiddle()
            Dim ln = DirectCast(Obj(s, &H41), Line)
            Assert.Equal(5.0, ln.StartPoint.X, 9)
            Assert.Equal(0.0, ln.StartPoint.Y, 9)
            Assert.Equal(10.0, ln.EndPoint.Y, 9)
        End Using
    End Sub

    <Fact>
    Public Sub ObjSclCtrScalesALineAboutItsCentre()
        ' Scaling by 2 about the centre 5,5 moves the start 0,5 out to -5,5 and the end to 15,5.
        Using s As New HostSession(Curves, "41", "2")
            ObjCmdUtils.ScaleMiddle()
            Assert.Equal(New Point3d(-5, 5, 0), DirectCast(Obj(s, &H41), Line).StartPoint)
        End Using
    End Sub

    <Fact>
    Public Sub DsSnapEndsToPointMovesTheNearestEnds()
        Using s As New HostSession(Curves, "41 44", "0,0")
            ObjCmdUtils.SnapEndsToPoint()
            Assert.Equal(Point3d.Origin, DirectCast(Obj(s, &H41), Line).StartPoint)
            Assert.Equal(Point3d.Origin, DirectCast(Obj(s, &H44), Line).StartPoint)
            Assert.Equal(New Point3d(10, 5, 0), DirectCast(Obj(s, &H41), Line).EndPoint)
        End Using
    End Sub

    <Fact>
    Public Sub DsSnapEndsToPointMovesTheStartOfASplineWithoutFitPoints()
        ' The spline's first control point 0,0 is nearer to 0,-1 than its last, 15,5, so the start
        ' moves there.
        Using s As New HostSession({"Spline|45||Layer=0|ControlPoints=0,0,0;5,5,0;10,0,0;15,5,0|Knots=0;0;0;0;1;1;1;1|Degree=3"}, "45", "0,-1")
            ObjCmdUtils.SnapEndsToPoint()
            Assert.Equal(New Point3d(0, -1, 0), DirectCast(Obj(s, &H45), Spline).StartPoint)
        End Using
    End Sub

    <Fact>
    Public Sub ObjBrkDivBreaksALineIntoEqualPieces()
        Using s As New HostSession(Curves, "41", "4")
            ObjCmdUtils.BreakDivide()
            Assert.True(Obj(s, &H41).IsErased)
            Dim parts = Added(s, &H61).Cast(Of Line)().ToList()
            Assert.Equal(4, parts.Count)
            Assert.All(parts, Sub(p) Assert.Equal(2.5, p.Length, 9))
        End Using
    End Sub

    <Fact>
    Public Sub ObjBrkMeaBreaksALineIntoMeasuredPiecesAndARest()
        ' Measuring the length 10 in steps of 3 leaves three pieces of 3 and a rest of 1, expected
        ' in that order.
        Using s As New HostSession(Curves, "41", "3")
            ObjCmdUtils.BreakMeasure()
            Dim lengths = Added(s, &H61).Cast(Of Line)().Select(Function(p) Math.Round(p.Length, 9)).ToList()
            Assert.Equal(New Double() {3, 3, 3, 1}, lengths)
        End Using
    End Sub

    <Fact>
    Public Sub ObjBrkPntBreaksALineAtThePickPoint()
        Using s As New HostSession(Curves, "Pick", "41@4,5")
            ObjCmdUtils.BreakAtPoint()
            Dim parts = Added(s, &H61).Cast(Of Line)().ToList()
            Assert.Equal(New Point3d(4, 5, 0), parts(0).EndPoint)
            Assert.Equal(New Point3d(4, 5, 0), parts(1).StartPoint)
        End Using
    End Sub

    <Fact>
    Public Sub ObjSelArePicksObjectsWithinTheAreaRange()
        ' The bounds 5 and 200 take in the square polyline of area 100 but not the circle of
        ' radius 1, whose area is about 3.14, so one object is selected.
        Using s As New HostSession(Curves, "50 52", "5", "200")
            ObjCmdUtils.SelectByArea()
            Assert.Contains("Total of (1) Objects Selected", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub DrwBndBoxDrawsABoxAroundEachObject()
        ' The circle of radius 1 has extents 2 by 2, so the box is a four-vertex polyline of area
        ' 4.
        Using s As New HostSession(Curves, "52", "Box")
            DrawCmdUtils.BoundBox()
            Dim box = DirectCast(Added(s, &H61).Single(), Polyline)
            Assert.Equal(4, box.NumberOfVertices)
            Assert.Equal(4.0, box.Area, 9)
        End Using
    End Sub

    <Fact>
    Public Sub DrwConCirDrawsCirclesSpacedFromTheFirstRadius()
        ' Centre 0,0, a first radius of 3 and the answers 3 and 2 give radii 3, 5 and 7: three
        ' circles spaced 2 apart, starting at the first radius.
        Using s As New HostSession(Curves, "0,0", "3", "3", "2")
            DrawCmdUtils.Concentric()
            Dim radii = Added(s, &H61).Cast(Of Circle)().Select(Function(c) c.Radius).ToList()
            Assert.Equal(New Double() {3, 5, 7}, radii)
        End Using
    End Sub

    <Fact>
    Public Sub CnvTxtMtxReplacesTextByMText()
        ' Text 60 is erased, and the single new MText keeps its content HELLO and height 2.5.
        Using s As New HostSession(Curves, "60")
            Conversions.TextToMtext()
            Assert.True(Obj(s, &H60).IsErased)
            Dim mt = DirectCast(Added(s, &H61).Single(), MText)
            Assert.Equal("HELLO", mt.Contents)
            Assert.Equal(2.5, mt.TextHeight, 9)
        End Using
    End Sub
    ''' A control or tool-strip item of a shown dialog, by its field name.

    <Fact>
    Public Sub GenLtpSclSetsLtscaleFromTheDialog()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"})
            Using f As New LtypeScale()
                f.Show()
                ' Entering 2.5 and pressing Process must write 2.5 into LTSCALE.
                Ctl(Of System.Windows.Forms.TextBox)(f, "TxtScl").Text = "2.5"
                Ctl(Of System.Windows.Forms.Button)(f, "Process").PerformClick()
            End Using
            Assert.Equal(2.5, CDbl(Bricscad.ApplicationServices.Application.GetSystemVariable("LTSCALE")), 9)
        End Using
    End Sub

    <Fact>
    Public Sub GenLtpSclStepsByNothingWhenTheIncrementIsNoNumber()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"})
            Using f As New LtypeScale()
                f.Show()
                ' An empty increment steps the scale by nothing, so the box keeps 1.00 and LTSCALE
                ' stays 1.0.
                Ctl(Of System.Windows.Forms.TextBox)(f, "TxtInc").Text = ""
                Ctl(Of System.Windows.Forms.Button)(f, "ValInc").PerformClick()
                Assert.Equal("1.00", Ctl(Of System.Windows.Forms.TextBox)(f, "TxtScl").Text)
            End Using
            Assert.Equal(1.0, CDbl(Bricscad.ApplicationServices.Application.GetSystemVariable("LTSCALE")), 9)
        End Using
    End Sub

    <Fact>
    Public Sub GenLtpSclKeepsTheScaleWhenTheScaleTextIsNoNumber()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"})
            Using f As New LtypeScale()
                f.Show()
                ' abc is no number, so the box shows 1.00 again and LTSCALE is left at 1.0.
                Ctl(Of System.Windows.Forms.TextBox)(f, "TxtScl").Text = "abc"
                Ctl(Of System.Windows.Forms.Button)(f, "Process").PerformClick()
                Assert.Equal("1.00", Ctl(Of System.Windows.Forms.TextBox)(f, "TxtScl").Text)
            End Using
            Assert.Equal(1.0, CDbl(Bricscad.ApplicationServices.Application.GetSystemVariable("LTSCALE")), 9)
        End Using
    End Sub

    Private Shared ReadOnly Mixed As String() = {
        "Line|63||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0|XData=1001:s:ACAD;1000:s:hello",
        "Arc|62||Layer=0|Center=50,0,0|Radius=5|StartAngle=0|EndAngle=1.5707963267948966",
        "Circle|64||Layer=0|Center=20,20,0|Radius=3",
        "DBText|60||Layer=0|TextString=HELLO|Position=1,1,0|Height=2.5"}

    <Fact>
    Public Sub DrwArcCmpDrawsTheComplementOfAnArc()
        ' The arc runs from 0 to π/2, so its complement runs from π/2 round to 0 at the same
        ' radius 5 and covers the other 270 degrees.
        Using s As New HostSession(Mixed, "62")
            DrawCmdUtils.Complement()
            Dim arc = DirectCast(Added(s, &H65).Single(), Arc)
            Assert.Equal(Math.PI / 2, arc.StartAngle, 9)
            Assert.Equal(0.0, arc.EndAngle, 9)
            Assert.Equal(5.0, arc.Radius, 9)
        End Using
    End Sub

    <Fact>
    Public Sub DrwBndCptPlacesAPointAtEachExtentsCentre()
        Using s As New HostSession(Mixed, "64 63")
            DrawCmdUtils.BoundCenter()
            Dim pts = Added(s, &H65).Cast(Of DBPoint)().Select(Function(p) p.Position).ToList()
            Assert.Contains(New Point3d(20, 20, 0), pts)
            Assert.Contains(New Point3d(5, 0, 0), pts)
        End Using
    End Sub

    <Fact>
    Public Sub DrwPntPerPlacesAPointAtAPercentOfTheLength()
        Using s As New HostSession(Mixed, "63", "25", "")
            DrawCmdUtils.PointsAtPerc()
            Assert.Equal(New Point3d(2.5, 0, 0), DirectCast(Added(s, &H65).Single(), DBPoint).Position)
        End Using
    End Sub

    <Fact>
    Public Sub DrwLabCrdLabelsNorthingAndEasting()
        ' The point 3,4 is labelled with northing 4 (its Y) and easting 3 (its X), each to four
        ' decimals.
        Using s As New HostSession(Mixed, "3,4", "5,6")
            DrawCmdUtils.LabelCoord()
            Dim dm = DirectCast(Added(s, &H65).Single(), OrdinateDimension)
            Assert.Equal(New Point3d(3, 4, 0), dm.DefiningPoint)
            Assert.Contains("N:4.0000", dm.DimensionText)
            Assert.Contains("E:3.0000", dm.DimensionText)
        End Using
    End Sub

    <Fact>
    Public Sub GenAidLstPrintsTheApplicationNamesOfExtendedData()
        Using s As New HostSession(Mixed, "63 64")
            MiscCmdUtils.AppIdList()
            Assert.Contains("ACAD", s.Output)
            Assert.Contains("DS> Object has no extended entity data", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub CnvTxtDefTurnsTextIntoAnAttributeDefinition()
        ' The text HELLO becomes the tag, and the blank answer is given at the following prompt.
        Using s As New HostSession(Mixed, "60", "")
            Conversions.TextToAttDef()
            Assert.True(Obj(s, &H60).IsErased)
            Assert.Equal("HELLO", DirectCast(Added(s, &H65).Single(), AttributeDefinition).Tag)
        End Using
    End Sub

    <Fact>
    Public Sub ObjCnvTypTurnsACircleIntoAClosedPolyline()
        ' A circle of radius 3 becomes a closed polyline of length 2·π·3, about 18.85, checked to
        ' six places.
        Using s As New HostSession(Mixed, "Circle", "Polyline", "64")
            ObjCmdUtils.Convert()
            Assert.True(Obj(s, &H64).IsErased)
            Dim pl = DirectCast(Added(s, &H65).Single(), Polyline)
            Assert.True(pl.Closed)
            Assert.Equal(2 * Math.PI * 3, pl.Length, 6)
        End Using
    End Sub

    <Fact>
    Public Sub ObjCnvTypTurnsACircleOffTheXYPlaneIntoAnEllipseInItsPlane()
        ' The normal is the X axis, so the circle lies in the YZ plane. The ellipse's major axis
        ' must lie in that plane, with a dot product of 0 with X, and have the radius 3 as its
        ' length.
        Using s As New HostSession({"Circle|64||Layer=0|Center=20,20,0|Radius=3|Normal=1,0,0"}, "Circle", "Ellipse", "64")
            ObjCmdUtils.Convert()
            Dim el = DirectCast(Added(s, &H65).Single(), Ellipse)
            Assert.Equal(0.0, el.MajorAxis.DotProduct(Vector3d.XAxis), 9)
            Assert.Equal(3.0, el.MajorAxis.Length, 9)
        End Using
    End Sub

    <Fact>
    Public Sub ObjCnvTypTurnsAClosedPolylineIntoAClosedSpline()
        ' The 10 by 10 square has perimeter 40. The spline is read back under the polyline's own
        ' handle 60, closed, with a length of 40 up to its end parameter.
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;10,10;0,10|Bulges=0;0;0;0|Closed=True"}, "Polyline", "Spline", "60")
            ObjCmdUtils.Convert()
            Dim sp = DirectCast(Obj(s, &H60), Spline)
            Assert.True(sp.Closed)
            Assert.Equal(40.0, sp.GetDistanceAtParameter(sp.EndParam), 6)
        End Using
    End Sub

    <Fact>
    Public Sub ObjCnvTypKeepsAPolylineTooShortForASolid()
        ' The polyline has only three vertices and is open. The answer sOlid is in mixed case, and
        ' polyline 60 must not be erased.
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;10,10|Bulges=0;0;0"}, "Polyline", "sOlid", "60")
            ObjCmdUtils.Convert()
            Assert.False(Obj(s, &H60).IsErased)
        End Using
    End Sub

    <Fact>
    Public Sub ObjCnvTypTurnsAOneSegmentArcPolylineIntoThatArc()
        ' Chord 2 and bulge 0.2 give a sagitta of 0.2·2/2 = 0.2 and a radius of (1² +
        ' 0.2²)/(2·0.2) = 2.6. The centre lies 2.6 − 0.2 = 2.4 above the chord's midpoint 1,0. The
        ' arc is read back under handle 60.
        Using s As New HostSession({"Polyline|60||Points=0,0;2,0|Bulges=0.2;0"}, "Polyline", "Arc", "60")
            ObjCmdUtils.Convert()
            Dim arc = DirectCast(Obj(s, &H60), Arc)
            Assert.Equal(2.6, arc.Radius, 9)
            Assert.True(arc.Center.IsEqualTo(New Point3d(1, 2.4, 0)))
        End Using
    End Sub

    <Fact>
    Public Sub ObjCnvTypTurnsAOneSegmentArcPolylineIntoItsCircle()
        ' The same bulge yields the full circle of that arc, with radius 2.6 and centre 1,2.4,
        ' under handle 60.
        Using s As New HostSession({"Polyline|60||Points=0,0;2,0|Bulges=0.2;0"}, "Polyline", "Circle", "60")
            ObjCmdUtils.Convert()
            Dim circle = DirectCast(Obj(s, &H60), Circle)
            Assert.Equal(2.6, circle.Radius, 9)
            Assert.True(circle.Center.IsEqualTo(New Point3d(1, 2.4, 0)))
        End Using
    End Sub
    <Fact>
    Public Sub DrwPlnTrvDrawsThePolylineOfTheTraverse()
        ' From 0,0, North 10 reaches 0,10 and East 5 reaches 5,10. The blank answer ends the
        ' traverse, leaving three vertices.
        Using s As New HostSession(Mixed, "0,0", "North", "10", "East", "5", "")
            DrawCmdUtils.Traverse()
            Dim pl = DirectCast(Added(s, &H65).Single(), Polyline)
            Assert.Equal(3, pl.NumberOfVertices)
            Assert.Equal(New Point3d(0, 10, 0), pl.GetPoint3dAt(1))
            Assert.Equal(New Point3d(5, 10, 0), pl.GetPoint3dAt(2))
        End Using
    End Sub
    <Fact>
    Public Sub DrwPlnTrvKeepsTheDirectionWhenTheAnglePromptIsCancelled()
        ' Angle is chosen and then cancelled, so the direction stays North and the distance 10
        ' still reaches 0,10.
        Using s As New HostSession(Mixed, "0,0", "North", "Angle", "*CANCEL*", "10", "")
            DrawCmdUtils.Traverse()
            Assert.Equal(New Point3d(0, 10, 0), DirectCast(Added(s, &H65).Single(), Polyline).GetPoint3dAt(1))
        End Using
    End Sub

    <Fact>
    Public Sub ObjUndDelListsErasedObjectsAndUnerasesTheTickedOnes()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0|Erased=True",
                                    "Line|21||Layer=0|StartPoint=0,5,0|EndPoint=10,5,0"})
            Using f As New ObjUnErase()
                f.Show()
                Ctl(Of System.Windows.Forms.ToolStripButton)(f, "ObjScn").PerformClick()
                Assert.Equal(1, Ctl(Of System.Windows.Forms.DataGridView)(f, "ResGrd").RowCount)
                Ctl(Of System.Windows.Forms.ToolStripButton)(f, "ObjUne").PerformClick()
            End Using
            Assert.False(Obj(s, &H20).IsErased)
        End Using
    End Sub

    <Fact>
    Public Sub ObjUndDelListsAnErasedConstructionLineAndTheObjectsAfterIt()
        ' Both records are erased, and the scan must list both the construction line and the line
        ' that follows it.
        Using s As New HostSession({"Xline|20||Layer=0|BasePoint=0,0,0|UnitDir=1,0,0|Erased=True",
                                    "Line|21||Layer=0|StartPoint=0,5,0|EndPoint=10,5,0|Erased=True"})
            Using f As New ObjUnErase()
                f.Show()
                Ctl(Of System.Windows.Forms.ToolStripButton)(f, "ObjScn").PerformClick()
                Assert.Equal(2, Ctl(Of System.Windows.Forms.DataGridView)(f, "ResGrd").RowCount)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ObjMgrDiaPurgesUnusedLayersOnAccept()
        Using s As New HostSession({"LayerTableRecord|30|2|Name=Unused", "LayerTableRecord|31|2|Name=Used",
                                    "Line|40||Layer=Used|StartPoint=0,0,0|EndPoint=10,0,0"})
            Using f As New ObjManager()
                f.Show()
                Ctl(Of System.Windows.Forms.ToolStripComboBox)(f, "PurLvl").SelectedIndex = 0
                Ctl(Of System.Windows.Forms.ToolStripButton)(f, "PurAll").PerformClick()
                Ctl(Of System.Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            Assert.True(Obj(s, &H30).IsErased)
            Assert.False(Obj(s, &H31).IsErased)
        End Using
    End Sub

    <Fact>
    Public Sub ObjMgrDiaPurgeLocksAgainOnlyTheLayersThatWereLocked()
        Using s As New HostSession({"LayerTableRecord|31|2|Name=Used", "LayerTableRecord|32|2|Name=Held|IsLocked=True",
                                    "Line|40||Layer=Used|StartPoint=0,0,0|EndPoint=10,0,0", "Line|41||Layer=Held|StartPoint=0,5,0|EndPoint=10,5,0"})
            Using f As New ObjManager()
                f.Show()
                Ctl(Of System.Windows.Forms.ToolStripComboBox)(f, "PurLvl").SelectedIndex = 0
                Ctl(Of System.Windows.Forms.ToolStripButton)(f, "PurAll").PerformClick()
                Ctl(Of System.Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            Assert.False(DirectCast(Obj(s, &H31), LayerTableRecord).IsLocked)
            Assert.True(DirectCast(Obj(s, &H32), LayerTableRecord).IsLocked)
        End Using
    End Sub

    <Fact>
    Public Sub ObjMgrDiaAttachesADrawingByItsRelativePathTurnedByTheAngleInDegrees()
        ' The answers are Relative, insertion 0,0, scale 1 and rotation 90. Ninety degrees is
        ' stored as π/2 radians.
        Using s As New HostSession({}, "Relative", "0,0", "1", "90")
            Dim site = IO.Path.Combine(s.Folder, "site.dwg")
            ' site.dwg is written as drawing records in the session folder, and its full path is
            ' the dialog's answer. The block keeps only the bare file name.
            IO.File.WriteAllLines(site, {"Circle|30||Layer=0|Center=0,0,0|Radius=3"})
            Using f As New ObjManager()
                f.Show()
                DialogAnswers.RunAnswering(Sub() Ctl(Of System.Windows.Forms.ToolStripMenuItem)(f, "XrfAtt").PerformClick(), site)
                Ctl(Of System.Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            Dim ref = ModelSpace(s.Database).OfType(Of BlockReference)().Single()
            Assert.Equal(Math.PI / 2, ref.Rotation, 9)
            Assert.Equal("site.dwg", DirectCast(Obj(s, ref.BlockTableRecord.Handle.Value), BlockTableRecord).PathName)
        End Using
    End Sub
    <Fact>
    Public Sub ObjOfsTwoOffsetsAPolylineToBothSides()
        ' The 10 by 10 square offset by 1 to each side gives 12 by 12 (144) and 8 by 8 (64).
        ' Sorting the areas makes the check independent of the order of creation.
        Using s As New HostSession(Curves, "50", "1", "Object")
            ObjCmdUtils.OffsetsDual()
            Dim areas = Added(s, &H61).Cast(Of Polyline)().Select(Function(p) Math.Round(p.Area, 9)).OrderBy(Function(a) a).ToList()
            Assert.Equal(New Double() {64, 144}, areas)
        End Using
    End Sub

    <Fact>
    Public Sub DrwLinFraDrawsTheFractionOfTheDistance()
        ' The distance from 0,0 to 10,0 is 10, and the fraction 1 over 4 of it is 2.5.
        Using s As New HostSession(Mixed, "0,0", "10,0", "1", "4")
            DrawCmdUtils.Fractional()
            Assert.Equal(2.5, DirectCast(Added(s, &H65).Single(), Line).Length, 9)
        End Using
    End Sub

    <Fact>
    Public Sub DrwBezSplDrawsASplineOnTheFourControlPoints()
        ' Four picks become four control points. The test expects the spline to start at the first
        ' pick and end at the third, 10,0.
        Using s As New HostSession(Mixed, "0,0", "5,5", "10,0", "15,5")
            DrawCmdUtils.BezierSpline()
            Dim sp = DirectCast(Added(s, &H65).Single(), Spline)
            Assert.Equal(4, sp.NumControlPoints)
            Assert.Equal(New Point3d(0, 0, 0), sp.StartPoint)
            Assert.Equal(New Point3d(10, 0, 0), sp.EndPoint)
        End Using
    End Sub

    <Fact>
    Public Sub DrwLabDisDimensionsTheSegment()
        Using s As New HostSession(Mixed, "63")
            DrawCmdUtils.LabelDistance()
            Dim dm = DirectCast(Added(s, &H65).Single(), AlignedDimension)
            Assert.Equal(10.0, dm.XLine1Point.DistanceTo(dm.XLine2Point), 9)
        End Using
    End Sub

    <Fact>
    Public Sub DrwLabAzdLabelsAzimuthAndLengthOfTheSegment()
        Using s As New HostSession(Mixed, "63@1,0")
            DrawCmdUtils.LabelDirDis("A")
            Dim texts = Added(s, &H65).Cast(Of MText)().Select(Function(m) m.Contents).ToList()
            Assert.Contains("10.0000", texts)
            Assert.Contains("270°00'00""", texts)
        End Using
    End Sub

    <Fact>
    Public Sub ObjOidCmdObtainPrintsTheObjectId()
        ' Handle 63 is hexadecimal, and 99 is its decimal value.
        Using s As New HostSession(Mixed, "Obtain", "63")
            ObjCmdUtils.ObjectIdCmds()
            Assert.Contains("ObjectID: 99", s.Output)
        End Using
    End Sub
    <Fact>
    Public Sub ObjNudMovMovesTheSelectionByTheRelativeDistance()
        Using s As New HostSession(Curves, "41")
            Using f As New ObjNudge()
                f.Show()
                Ctl(Of System.Windows.Forms.Button)(f, "SelObj").PerformClick()
                Ctl(Of System.Windows.Forms.TextBox)(f, "RelDis").Text = "2"
                Ctl(Of System.Windows.Forms.Button)(f, "BRT").PerformClick()
            End Using
            Assert.Equal(New Point3d(2, 5, 0), DirectCast(Obj(s, &H41), Line).StartPoint)
        End Using
    End Sub

    <Fact>
    Public Sub ObjHypEdtListsHyperlinksAndSavesAnEditedRow()
        Using s As New HostSession({"RegAppTableRecord|32|8|Name=PE_URL",
                                    "Line|40||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0|XData=1001:s:PE_URL;1000:s:http://a;1000:s:first;1000:s:"})
            Using f As New ObjHyperEdit()
                f.Show()
                Dim grd = Ctl(Of System.Windows.Forms.DataGridView)(f, "PrcGrd")
                Assert.Equal(1, grd.RowCount)
                Assert.Equal("http://a", grd("UrlNam", 0).Value)
                ' The cell gets both a new value and a red fore colour before Accept is pressed.
                grd("UrlDes", 0).Value = "changed"
                grd("UrlDes", 0).Style.ForeColor = System.Drawing.Color.Red
                Ctl(Of System.Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ent = DirectCast(Obj(s, &H40), Entity)
                Assert.Equal("changed", ent.Hyperlinks(0).Description)
            End Using
        End Using
    End Sub
    <Fact>
    Public Sub DrwGrdGenDrawsTheGridLinesAsABlockAtTheLowCorner()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"})
            Using f As New DrawGridGen()
                f.Show()
                ' Eastings 1000 to 1200 at 100 give lines at 1000, 1100 and 1200. Northings 500 to
                ' 600 at 100 give lines at 500 and 600, five in all.
                For Each kv In {"LowEas=1000", "HghEas=1200", "LowNor=500", "HghNor=600", "HorInt=100", "VerInt=100"}
                    Ctl(Of System.Windows.Forms.TextBox)(f, kv.Split("="c)(0)).Text = kv.Split("="c)(1)
                Next
                Ctl(Of System.Windows.Forms.RadioButton)(f, "IntLin").Checked = True
                ' With all four label boxes cleared, the block is expected to hold only the grid
                ' lines.
                For Each box In {"LabTop", "LabBot", "LabLft", "LabRgt"}
                    Ctl(Of System.Windows.Forms.CheckBox)(f, box).Checked = False
                Next
                Ctl(Of System.Windows.Forms.Button)(f, "Accept").PerformClick()
            End Using
            Dim ins = DirectCast(Added(s, &H21).OfType(Of BlockReference)().Single(), BlockReference)
            Assert.Equal(New Point3d(1000, 500, 0), ins.Position)
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim blk = DirectCast(tr.GetObject(ins.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                Dim lines = blk.Cast(Of ObjectId)().Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of Line)().ToList()
                Assert.Equal(5, lines.Count)
            End Using
        End Using
    End Sub
End Class
