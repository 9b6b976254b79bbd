' Defines the AutoCAD drawing commands of the ToolPac toolset. Each public Sub prompts through the
' active editor and stops early if the user cancels. It then builds entities inside a transaction
' on the active database, adds them to model space or the current space, and commits. The commands
' rely on shared helpers in the SupExt*, SupGen* and Gen* modules for prompts, geometry,
' formatting and entity creation. BoundBox and CoordLabel keep their last keyword choice in the
' registry under "ToolPac", so the next run offers it as the default. Most commands finish every
' prompt before the transaction opens; PointsAtPerc and Traverse keep prompting while a
' transaction is open.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' A Module makes every Sub here shared and callable without an instance, so command registrations
''' elsewhere can call these routines directly.
''' </summary>
Public Module DrawCmdUtils

    ''' <summary>
    ''' Draws one cubic Bezier curve as a Spline entity. P1 and P4 are the ends of the curve. P2 and
    ''' P3 are the reference points that set the tangent directions at those ends.
    ''' </summary>
    Public Sub BezierSpline()
        '---------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
        'BEZIER SPLINE _ DOES
        'BEZIER SPLINE _ HOW2
        '---------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
        'BEZIER SPLINE _ DECLARATIONS

        'BEZIER SPLINE _ [STANDARD VARIABLES & OBJECTS]
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        'BEZIER SPLINE _ [STANDARD VARIABLES & OBJECTS]

        'BEZIER SPLINE _ [CUSTOM VARIABLES & OBJECTS]
        Dim P1 As GenTypeDef.PointXYZ
        ' P2 and P3 are never on the curve; they only pull it. Their distance from P1 and P4
        ' controls how far the curve bulges toward them.
        Dim P2 As GenTypeDef.PointXYZ
        Dim P3 As GenTypeDef.PointXYZ
        Dim P4 As GenTypeDef.PointXYZ
        'BEZIER SPLINE _ [CUSTOM VARIABLES & OBJECTS]
        'BEZIER SPLINE _ DECLARATIONS

        'BEZIER SPLINE _ FIRST POINT
        If AcdApp.PmtGetPoint("DS> Beginning Point: ", New GenTypeDef.PointXYZ, P1, False, False) = False Then Exit Sub
        ' The reference prompt passes P1 where the first prompt passed a fresh PointXYZ, so the
        ' start tangent runs from P1 toward P2. A False return at any prompt leaves the Sub before
        ' the database is touched.
        If AcdApp.PmtGetPoint("DS> Beginning Reference: ", P1, P2, True, False) = False Then Exit Sub
        'BEZIER SPLINE _ FIRST POINT

        'BEZIER SPLINE _ LAST POINT
        If AcdApp.PmtGetPoint("DS> Ending Point: ", New GenTypeDef.PointXYZ, P4, False, False) = False Then Exit Sub
        ' The end is asked before its reference so that P4 can be passed in the same way. The end
        ' tangent then runs from P3 into P4.
        If AcdApp.PmtGetPoint("DS> Ending Reference: ", P4, P3, True, False) = False Then Exit Sub
        'BEZIER SPLINE _ LAST POINT

        'BEZIER SPLINE _ CREATION

        'BEZIER SPLINE _ GET DBASE & CURRENT LAYOUT
        Dim LdbDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        'BEZIER SPLINE _ GET DBASE & CURRENT LAYOUT

        'BEZIER SPLINE _ DBASE TRANSACTION: OPEN
        Using LtrDbs As Transaction = LdbDbs.TransactionManager.StartTransaction

            'BEZIER SPLINE _ BLOCK TABLE: OPEN
            Dim LtbBtr As BlockTable = LdbDbs.BlockTableId.GetObject(OpenMode.ForWrite)
            'BEZIER SPLINE _ BLOCK TABLE: OPEN

            'CREATE POINT COLLECTION CONTAINING THE CONTROL POINTS
            Dim LolCtr As New Point3dCollection
            ' Control points must stay in the order P1, P2, P3, P4. Swapping P2 and P3 would cross
            ' the tangents and twist the curve.
            LolCtr.Add(GenTypeDef.XYZ2P3D(P1))
            LolCtr.Add(GenTypeDef.XYZ2P3D(P2))
            LolCtr.Add(GenTypeDef.XYZ2P3D(P3))
            LolCtr.Add(GenTypeDef.XYZ2P3D(P4))

            ' Creating the DoubleCollection containing the knots
            Dim LolFit As New DoubleCollection(New Double() {0.0R, 0.0R, 0.0R, 0.0R, 1.0R, 1.0R, 1.0R, 1.0R})

            ' The arguments are degree 3, non-rational, not closed, not periodic, then the 4
            ' control points, the knots and empty weights (a non-rational spline needs none), with
            ' zero tolerances. The knot vector has 8 entries, which is 4 control points plus
            ' degree 3 plus 1. Its four 0s and four 1s clamp both ends, so the spline is exactly
            ' one Bezier segment through P1 and P4.
            Dim LliSpl As New Spline(3, False, False, False, LolCtr, LolFit, New DoubleCollection(), 0.0, 0.0)

            ' Applies the database's current layer, color and linetype to the spline before it is
            ' appended. Otherwise it would keep the entity constructor defaults.
            LliSpl.SetDatabaseDefaults(LdbDbs)
            ' The spline goes into the current space (ActSpc) rather than into a record taken from
            ' the block table opened above.
            SupExtEditor.ActSpc.AppendEntity(LliSpl)
            ' Registers the new object with the transaction so that the commit keeps it and an
            ' abort discards it.
            LtrDbs.AddNewlyCreatedDBObject(LliSpl, True)
            ' Without this commit, disposing the transaction at End Using would abort it and the
            ' spline would vanish.
            LtrDbs.Commit()
        End Using 'BEZIER SPLINE _ DBASE TRANSACTION: CLOSE
        'BEZIER SPLINE _ CREATION

    End Sub 'BEZIER SPLINE _ EXIT

    ''' <summary>
    ''' For every selected entity, draws the footprint of its world-axis extents as a closed
    ''' polyline at the extents' lowest Z. With the Cube option, it extrudes that footprint into a
    ''' Solid3d as tall as the extents and then erases the construction polyline and region. All
    ''' entities are handled in one transaction, so a failure on any of them rolls back every shape
    ''' created so far.
    ''' </summary>
    Public Sub BoundBox()

        '-------------------------------------------------------------------------------------------------------------BOUNDBOX_DOES
        'BOUNDBOX_HOW2

        '----------------------------------------------------------------------------------------------------DECLARATION
        'BOUNDBOX_[STANDARD_VARIABLES_&_OBJECTS]
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' Registry key name under "ToolPac" where the chosen option is remembered between runs.
        Const LscCms As String = "DrwBndBox"
        Dim LflLst As New List(Of TypedValue)

        'SETUP SELECTION FILTER.
        Dim LtvRes As TypedValue
        ' DxfCode.Start is DXF group 0, the entity type name, and "*" matches every type. The
        ' filter therefore accepts any entity.
        LtvRes = New TypedValue(CType(DxfCode.Start, Integer), "*")
        LflLst.Add(LtvRes)
        Dim LsfFlt As New SelectionFilter(LflLst.ToArray)

        'DISPLAY SELECTION PROMPT.
        Dim LprSsr As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(LsfFlt)
        'BOUNDBOX_[STANDARD_VARIABLES_&_OBJECTS]
        If LprSsr.Status <> PromptStatus.OK Then Exit Sub

        'BOUNDBOX_[CUSTOM_VARIABLES_&_OBJECTS]
        Dim LproKym As PromptKeywordOptions = New PromptKeywordOptions(ControlChars.CrLf + "DS> Bounding:")
        LproKym.Keywords.Add("Box")
        LproKym.Keywords.Add("Cube")
        ' The default comes from the last saved choice and falls back to "Box" on the first run,
        ' so pressing Enter repeats the previous mode.
        LproKym.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", LscCms, "PriOpt", "Box")
        Dim LproPmt As PromptResult = SupExtEditor.ActEdt.GetKeywords(LproKym)
        If LproPmt.Status <> PromptStatus.OK Then Exit Sub
        ' The choice is saved only after a successful prompt, so a cancel keeps the old default.
        SupExtRegistry.RegPutValue("ToolPac", LscCms, "PriOpt", LproPmt.StringResult)
        ' The selection's ids are copied into a list before the transaction opens. The loop below
        ' reads entities through this list.
        Dim LlbIds As List(Of ObjectId) = New List(Of ObjectId)(LprSsr.Value.GetObjectIds)

        'START THE TRANSACTION
        Using LtrAct As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

            'PROCESS BOUNDING BOX
            For Each LidEnt As ObjectId In LlbIds

                'GET THE ENTITY
                Dim LenEnt As Entity = LidEnt.GetObject(OpenMode.ForRead)
                ' GeometricExtents is an axis-aligned box in world coordinates. For example, a
                ' line from (0,0,5) to (10,4,5) gives MinPoint (0,0,5) and MaxPoint (10,4,5), so
                ' the outline spans 0..10 by 0..4 at elevation 5.
                Dim LexBnd As Extents3d = LenEnt.GeometricExtents 'bounding box of the entity

                'GET THE CURRENT BLOCK TABLE RECORD
                Dim LbtRec As BlockTableRecord = LenEnt.BlockId.GetObject(OpenMode.ForWrite)

                'BOUND BOX.
                Dim LpyBnd As Polyline
                LpyBnd = SupExtPoint3d.ToPolyline(SupExtExtents3d.Points2D(LexBnd)) 'create square polyline
                ' Copies layer, color, linetype and similar display properties, so each outline
                ' reads as belonging to its source.
                LpyBnd.SetPropertiesFrom(LenEnt) 'copy props from original entity
                ' A Polyline is planar with 2D vertices. Elevation places that plane at the bottom
                ' of the extents; it would otherwise stay at Z 0.
                LpyBnd.Elevation = LexBnd.MinPoint.Z 'bring to current elevation
                ' The loop must be closed, because the Cube branch turns it into a region and a
                ' region needs a closed boundary.
                LpyBnd.Closed = True
                LbtRec.AppendEntity(LpyBnd) 'add the new entity to the drawing
                LtrAct.AddNewlyCreatedDBObject(LpyBnd, True) 'update the transaction

                'CUBE OPTION: EXTRUDE THE BOUNDBOX TO THE HEIGHT OF THE EXTENTS
                If LproPmt.StringResult = "Cube" Then

                    'CONVERT THE POLYLINE BOUNDBOX INTO REGION
                    Dim LrgEnt As Region = SupExtBlockRec.AddRegion(LbtRec, SupExtObjectId.ToList(LpyBnd.ObjectId))

                    'ADD THE 3D SOLID TO THE DRAWING
                    Dim LsdBas As New Solid3d
                    ' Extrudes the footprint region by the extents' thickness with a taper of 0,
                    ' which gives vertical walls and a box-shaped solid.
                    LsdBas.Extrude(LrgEnt, SupExtExtents3d.Thickness(LexBnd), 0.0)
                    LbtRec.AppendEntity(LsdBas)
                    LtrAct.AddNewlyCreatedDBObject(LsdBas, True)

                    'ERASE REGION AND SQUARE POLYLINES.
                    LrgEnt.Erase()
                    ' Erasing inside the same transaction leaves only the solid when Cube is
                    ' chosen. The Box option skips this block and keeps the polyline.
                    LpyBnd.Erase()

                End If  'CUBE OPTION

            Next

            ' One commit covers every selected entity.
            LtrAct.Commit()

        End Using 'START THE TRANSACTION
        'BOUNDBOX_EXIT

    End Sub 'BOUNDBOX_END

    ''' <summary>
    ''' Places a DBPoint at the center of each selected entity's world-axis extents and gives it the
    ''' entity's display properties. The points go into the current space, whatever space the source
    ''' entity is in.
    ''' </summary>
    Public Sub BoundCenter()
        '----------------------------------------------------------------------------------------BOUNDCENTER_START
        'BOUNDCENTER_DECLARATIONS
        '----------------------------------------------------------------------------------------BOUNDCENTER_DOES
        'BOUNDCENTER_HOW2

        'BOUNDCENTER_[STANDARD_VARIABLES_&_OBJECTS]
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim LflLst As New List(Of TypedValue)

        'SETUP SELECTION FILTER.
        Dim LtvRes As TypedValue
        ' The "*" value on DxfCode.Start accepts every entity type, as in BoundBox.
        LtvRes = New TypedValue(CType(DxfCode.Start, Integer), "*")
        LflLst.Add(LtvRes)
        Dim LsfFlt As New SelectionFilter(LflLst.ToArray)

        'DISPLAY SELECTION PROMPT.
        Dim LprSsr As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(LsfFlt)
        'BOUNDCENTER_[STANDARD_VARIABLES_&_OBJECTS]
        If LprSsr.Status <> PromptStatus.OK Then Exit Sub
        'BOUNDCENTER_DECLARATIONS_[CUSTOM_VARIABLES_&_OBJECTS]
        Dim LstLst As List(Of ObjectId) = New List(Of ObjectId)(LprSsr.Value.GetObjectIds)

        'START THE TRANSACTION
        Using LtrAct As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

            'PROCESS BOUNDING BOX
            For Each LidEnt As ObjectId In LstLst

                'GET THE ENTITY
                Dim LenEnt As Entity = LidEnt.GetObject(OpenMode.ForRead)
                ' For a circle of radius 3 at (2,2,0), the extents run from (-1,-1,0) to (5,5,0).
                ' Their center is the circle's center, while for irregular shapes it is only the
                ' center of the box.
                Dim LexBnd As Extents3d = LenEnt.GeometricExtents 'bounding box of the entity

                'CENTER POINT.
                Dim LptBnd As DBPoint = SupExtBlockRec.AddPoint(SupExtEditor.ActSpc, SupExtExtents3d.Center(LexBnd))
                ' Properties are copied after AddPoint has created the point, so the point takes
                ' the source's layer and color rather than the current ones.
                LptBnd.SetPropertiesFrom(LenEnt)

            Next

            ' Points created by AddPoint are kept only by this commit.
            LtrAct.Commit()

        End Using 'START THE TRANSACTION
        'BOUNDCENTER_EXIT

    End Sub 'BOUNDCENTER_END

    ''' <summary>
    ''' The header comment describes the buffer steps. The offset defaults to the current TEXTSIZE,
    ''' every construction piece goes into model space, and the final result is a set of polylines
    ''' with the intermediate region erased.
    ''' </summary>
    Public Sub Buffer()
        '-------------------------------------------------------------------------------------------------------BUFFER_START
        '-----------------------------------------------------------------------------------------------------------BUFFER_DOES
        'Creates a buffer around the selected objects: every node gets a circle and every segment between
        'two consecutive nodes gets a rectangle, both sized by the offset distance. The pieces are united
        'into one Region, which is then converted back into Polylines.
        '-----------------------------------------------------------------------------------------------------------BUFFER_HOW2
        'BUFFER_[STANDARD_VARIABLES_&_OBJECTS]
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' The echo comes before GetSelection so that the command line shows what to pick.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Objects ...", True)
        Dim LflLst As New List(Of TypedValue)

        'SETUP SELECTION FILTER.
        Dim LtvRes As TypedValue
        LtvRes = New TypedValue(CType(DxfCode.Start, Integer), "*")
        LflLst.Add(LtvRes)
        Dim LsfFlt As New SelectionFilter(LflLst.ToArray)

        'DISPLAY SELECTION PROMPT.
        Dim LprSsr As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(LsfFlt)
        'BUFFER_[STANDARD_VARIABLES_&_OBJECTS]
        If LprSsr.Status <> PromptStatus.OK Then Exit Sub

        'BUFFER_[CUSTOM_VARIABLES_&_OBJECTS]
        Dim LpdOff As PromptDistanceOptions = New PromptDistanceOptions(ControlChars.CrLf + "DS> Offset Distance:")
        ' TEXTSIZE serves only as the default offset; pressing Enter accepts it.
        LpdOff.DefaultValue = CDbl(Core.Application.GetSystemVariable("TEXTSIZE"))
        Dim LprOff As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(LpdOff)
        If LprOff.Status <> PromptStatus.OK Then Exit Sub
        ' Collects the ids of every construction circle and rectangle. They are turned into
        ' regions and erased afterwards.
        Dim LlbTmp As New List(Of ObjectId)

        'GET DBASE
        Dim LdbDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

        'START THE TRANSACTION
        Using LtrDbs As Transaction = LdbDbs.TransactionManager.StartTransaction()

            'GET THE MODELSPACE
            Dim LbtRec As BlockTableRecord = CType(LtrDbs.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(LdbDbs), OpenMode.ForWrite), BlockTableRecord)

            'CIRCLES ON THE NODES, RECTANGLES ON THE SEGMENTS
            For Each LidObj As ObjectId In LprSsr.Value.GetObjectIds
                ' The points come from the object through GenOther.ObjPointsGetX. Consecutive
                ' points in the returned collection are joined by rectangles, so their order
                ' decides which segments are buffered.
                Dim LpcPts As Point3dCollection = GenOther.ObjPointsGetX(CType(LtrDbs.GetObject(LidObj, OpenMode.ForRead), Entity).Database, LtrDbs, LidObj, -1.0)
                ' LblFst marks that no previous node has been seen. It is reset for each
                ' object, so rectangles never join nodes of two different objects.
                Dim LpoPrv As Point3d = Point3d.Origin
                ' With a single point, the object gets only a circle.
                Dim LblFst As Boolean = True
                For Each LpoCur As Point3d In LpcPts

                    'CIRCLE AROUND THE NODE
                    Dim LpyCir As New Polyline(2)
                    LpyCir.SetDatabaseDefaults()
                    ' The vertices are X minus and X plus the offset on the node's Y, with bulge 1
                    ' on both. Bulge 1 makes each segment a half circle, so the closed two-vertex
                    ' polyline is a full circle of radius offset. For example, node (10,5) and
                    ' offset 2 give vertices (8,5) and (12,5).
                    LpyCir.AddVertexAt(0, New Point2d(LpoCur.X - LprOff.Value, LpoCur.Y), 1.0, 0.0, 0.0)
                    ' Point2d drops the node's Z, so every buffer piece lies in the polyline's
                    ' plane at its default elevation.
                    LpyCir.AddVertexAt(1, New Point2d(LpoCur.X + LprOff.Value, LpoCur.Y), 1.0, 0.0, 0.0)
                    LpyCir.Closed = True
                    LbtRec.AppendEntity(LpyCir)
                    LtrDbs.AddNewlyCreatedDBObject(LpyCir, True)
                    ' The id is kept so the circle can become a region and later be erased.
                    LlbTmp.Add(LpyCir.ObjectId)

                    'RECTANGLE ALONG THE SEGMENT FROM THE PREVIOUS NODE
                    If Not LblFst Then
                        Dim LpyRec As New Polyline(4)
                        LpyRec.SetDatabaseDefaults()
                        ' Azimuth of the segment from the previous node to the current one. The
                        ' corners below are offset at this angle plus 270 and plus 90, both
                        ' perpendicular to the segment.
                        Dim LdbAzm As Double = GenMath.AzimuthX(GenTypeDef.P3D2XYZ(LpoPrv), GenTypeDef.P3D2XYZ(LpoCur))
                        ' Corners are added in the order previous node on side A, current node on
                        ' side A, current node on side B, previous node on side B. This order
                        ' traces a rectangle without crossing itself.
                        LpyRec.AddVertexAt(0, GenTypeDef.XYZ2P2D(GenMath.PntPolarX(GenTypeDef.P3D2XYZ(LpoPrv), LdbAzm + 270.0, LprOff.Value)), 0.0, 0.0, 0.0)
                        ' For a segment 10 long with offset 2, the rectangle is 10 by 4. Its
                        ' square ends are covered by the node circles, so the union has rounded
                        ' ends.
                        LpyRec.AddVertexAt(1, GenTypeDef.XYZ2P2D(GenMath.PntPolarX(GenTypeDef.P3D2XYZ(LpoCur), LdbAzm + 270.0, LprOff.Value)), 0.0, 0.0, 0.0)
                        ' The current node's side B corner.
                        LpyRec.AddVertexAt(2, GenTypeDef.XYZ2P2D(GenMath.PntPolarX(GenTypeDef.P3D2XYZ(LpoCur), LdbAzm + 90.0, LprOff.Value)), 0.0, 0.0, 0.0)
                        ' The previous node's side B corner closes the loop back toward vertex 0.
                        LpyRec.AddVertexAt(3, GenTypeDef.XYZ2P2D(GenMath.PntPolarX(GenTypeDef.P3D2XYZ(LpoPrv), LdbAzm + 90.0, LprOff.Value)), 0.0, 0.0, 0.0)
                        ' Closed, so Region.CreateFromCurves can form a loop from it.
                        LpyRec.Closed = True
                        LbtRec.AppendEntity(LpyRec)
                        LtrDbs.AddNewlyCreatedDBObject(LpyRec, True)
                        ' The rectangle is tracked for region creation and erasure like the
                        ' circles.
                        LlbTmp.Add(LpyRec.ObjectId)
                    End If
                    ' The current node becomes the start of the next segment.
                    LpoPrv = LpoCur
                    ' From now on every node of this object also produces a rectangle back to the
                    ' one before it.
                    LblFst = False
                Next
            Next

            'CREATE THE REGIONS FROM THE CURVES
            Dim LocCrv As New DBObjectCollection
            ' Every tracked curve is read back and gathered for Region.CreateFromCurves.
            For Each LidTmp As ObjectId In LlbTmp
                Dim LenTmp As Entity = CType(LtrDbs.GetObject(LidTmp, OpenMode.ForRead), Entity)
                ' The collection holds the database-resident curves themselves, not copies.
                LocCrv.Add(LenTmp)
            Next
            ' CreateFromCurves makes one region per closed loop, so each circle and rectangle
            ' yields its own region. These regions are not in the database yet.
            Dim LocReg As DBObjectCollection = Region.CreateFromCurves(LocCrv)

            'UNITE ALL THE REGIONS INTO THE FIRST ONE
            Dim LrgBuf As Region = CType(LocReg(0), Region)
            ' The first region takes the database defaults because it is the only region that will
            ' be appended.
            LrgBuf.SetDatabaseDefaults()
            ' Unites every other region into the first one. Overlapping circles and rectangles
            ' merge into a single outline.
            For LitReg As Integer = 1 To LocReg.Count - 1
                ' BoolUnite merges the argument into LrgBuf.
                LrgBuf.BooleanOperation(BooleanOperationType.BoolUnite, CType(LocReg(LitReg), Region))
                ' The merged regions were never added to the database, so disposing them releases
                ' them.
                LocReg(LitReg).Dispose()
            Next
            ' Only the united region is appended, so that SupExtRegion.ToPolylines can work from a
            ' region known to the database.
            LbtRec.AppendEntity(LrgBuf)
            LtrDbs.AddNewlyCreatedDBObject(LrgBuf, True)

            'ERASE THE CONSTRUCTION CURVES
            For Each LidTmp As ObjectId In LlbTmp
                ' The construction curves are erased only after the regions were built from them.
                CType(LidTmp.GetObject(OpenMode.ForWrite), Entity).Erase()
            Next

            'CONVERT THE BUFFER REGION INTO POLYLINES
            Dim LocPly As DBObjectCollection = SupExtRegion.ToPolylines(LrgBuf)
            ' Each polyline from the region's boundary becomes a database entity in model space.
            For Each LenPly As Entity In LocPly
                LbtRec.AppendEntity(LenPly)
                ' Registered so that the commit keeps it.
                LtrDbs.AddNewlyCreatedDBObject(LenPly, True)
            Next
            ' The region was only needed to derive the polylines and is removed before the commit.
            LrgBuf.Erase()

            ' Everything, including the erasures, takes effect at this single commit.
            LtrDbs.Commit()

        End Using 'START THE TRANSACTION
        'BUFFER_EXIT

    End Sub 'BUFFER_END


    ''' <summary>
    ''' Adds a copy of the picked arc with its start and end angles swapped. Arcs run
    ''' counterclockwise from start to end, so the copy covers the remaining part of the same
    ''' circle. For example, an arc from 0 to 90 degrees gets a companion from 90 back round to 0,
    ''' spanning 270 degrees.
    ''' </summary>
    Public Sub Complement()
        '-----------------------------------------------------------------------------COMPLEMENT_DOES
        'COMPLEMENT_HOW2

        'COMPLEMENT_[STANDARD_VARIABLES_&_OBJECTS]
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        'COMPLEMENT_[STANDARD_VARIABLES_&_OBJECTS]

        'COMPLEMENT_[CUSTOM_VARIABLES_&_OBJECTS]
        Dim LpeAsk As PromptEntityOptions
        ' The Lf prefix starts the prompt on a new command line.
        LpeAsk = New PromptEntityOptions(ControlChars.Lf + "DS> Select Existing Arc:")
        LpeAsk.SetRejectMessage(ControlChars.Lf + "DS> Selection Error !")
        ' True means an exact class match, so only Arc entities can be picked and the cast to Arc
        ' below holds.
        LpeAsk.AddAllowedClass(GetType(DatabaseServices.Arc), True)
        ' A non-OK status skips the whole body and nothing is written.
        Dim LperRes As PromptEntityResult = ActEdt.GetEntity(LpeAsk)
        'COMPLEMENT_[CUSTOM_VARIABLES_&_OBJECTS]
        If LperRes.Status = PromptStatus.OK Then

            'START DBASE TRANSACTION
            Using LtrDbs As Transaction = ActDbs.TransactionManager.StartTransaction()

                'GET THE MODELSPACE
                Dim LbtRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                'GET THE ARC TO RECOPY
                Dim LarcBase As Arc = CType(LperRes.ObjectId.GetObject(OpenMode.ForRead).Clone, Arc)
                ' Clone makes a new in-memory Arc that is not in any database, which is why it is
                ' appended as a new entity below.
                With LarcBase
                    ' Swapping both angles keeps the center and radius and reverses which part of
                    ' the circle is drawn.
                    AppSupport.SwapWith(.StartAngle, .EndAngle)
                End With
                ' The copy always goes to model space, whatever space the original arc is in.
                LbtRec.AppendEntity(LarcBase)
                LtrDbs.AddNewlyCreatedDBObject(LarcBase, True)
                ' The commit keeps the new arc; the original arc is untouched.
                LtrDbs.Commit()
            End Using
        End If

    End Sub 'COMPLEMENT_EXIT

    ''' <summary>
    ''' The header explains the intent. Radii grow by a fixed step from the first radius, and the
    ''' circles go into the current space.
    ''' </summary>
    Public Sub Concentric()
        '-------------------------------------------------------------------------------------------------------CONCENTRIC_START
        '-----------------------------------------------------------------------------------------------------------CONCENTRIC_DOES
        'Makes in current space a linear series of circles, with same given center and dimensions.
        '-----------------------------------------------------------------------------------------------------------CONCENTRIC_HOW2
        '-----------------------------------------------------------------------------------------------------------CONCENTRIC_CODE
        'CONCENTRIC_[STANDARD_VARIABLES_&_OBJECTS]
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        'CONCENTRIC_[STANDARD_VARIABLES_&_OBJECTS]

        'CONCENTRIC_[CUSTOM_VARIABLES_&_OBJECTS]
        Dim LpoGet As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf + "DS> Center Point:")
        ' The center is picked first because the radius prompt uses it as its base point.
        Dim LprPnt As PromptPointResult = ActEdt.GetPoint(LpoGet)
        'CONCENTRIC_[CUSTOM_VARIABLES_&_OBJECTS]
        If LprPnt.Status <> PromptStatus.OK Then Exit Sub

        Dim LdsDis02 As PromptDistanceOptions = New PromptDistanceOptions(ControlChars.CrLf + "DS> Radius of First:")
        ' With a base point the user sees a rubber band from the center, so a picked point gives
        ' the radius directly.
        LdsDis02.BasePoint = LprPnt.Value
        LdsDis02.UseBasePoint = True
        ' The radius of the innermost circle.
        Dim LprLec01 As PromptDoubleResult = ActEdt.GetDistance(LdsDis02)
        If LprLec01.Status <> PromptStatus.OK Then Exit Sub

        Dim LwlAsk As PromptIntegerOptions = New PromptIntegerOptions(ControlChars.CrLf + "DS> Number of Circles:")
        ' No bounds are set on the count. A count below 1 makes the For loop run zero times, so no
        ' circles are drawn.
        Dim LprNui As PromptIntegerResult = ActEdt.GetInteger(LwlAsk)
        If LprNui.Status <> PromptStatus.OK Then Exit Sub
        Dim LdsDis01 As PromptDistanceOptions = New PromptDistanceOptions(ControlChars.CrLf + "DS> Distance Between:")
        ' No base point is set here, so the step is typed or measured between two picked points.
        Dim LprLec02 As PromptDoubleResult = ActEdt.GetDistance(LdsDis01)
        If LprLec02.Status <> PromptStatus.OK Then Exit Sub
        Dim LdbRag As Double

        ' LdbRag holds the radius of the next circle and grows by the step on each pass.
        LdbRag = LprLec01.Value

        'ciclo per numero ripetizioni cerchi da fare
        Using LtrDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim LitPra As Integer 'contatore 
            ' Runs once per requested circle.
            For LitPra = 1 To LprNui.Value
                ' For example, a first radius of 5, a step of 2 and a count of 3 give radii 5, 7
                ' and 9.
                SupExtBlockRec.AddCircle(ActSpc, LprPnt.Value, LdbRag)
                ' A negative step shrinks the radii instead.
                LdbRag += LprLec02.Value
            Next

            ' The circles added by AddCircle are kept only by this commit.
            LtrDbs.Commit()

        End Using

    End Sub 'CONCENTRIC_EXIT

    ''' <summary>
    ''' Creates an ordinate dimension at a picked point with a text override. The label lists X and
    ''' Y, X, Y and Z, or only Z, using the editor's decimal setting. The chosen option is saved
    ''' under the registry key DrwLabXyz.
    ''' </summary>
    Public Sub CoordLabel()

        '-----------------------------------------------------------------------------------------------dimynfo_xy_HOW2
        '-----------------------------------------------------------------------------------------------dimynfo_xy_CODE
        'COORDLABEL_[STANDARD_VARIABLES_&_OBJECTS]
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' Registry key under "ToolPac" that remembers the label option.
        Const LscCms As String = "DrwLabXyz"
        'COORDLABEL_[STANDARD_VARIABLES_&_OBJECTS]

        'COORDLABEL_[CUSTOM_VARIABLES_&_OBJECTS]
        Dim LproKym As PromptKeywordOptions = New PromptKeywordOptions(ControlChars.CrLf + "DS> Label Option:")
        ' The branching below reads only the first character of the chosen keyword: "2", "3" or
        ' "E".
        LproKym.Keywords.Add("2dimensions")
        LproKym.Keywords.Add("3dimensions")
        LproKym.Keywords.Add("Elevation")
        ' The first run defaults to Elevation; later runs offer the last choice.
        LproKym.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", LscCms, "PriOpt", "Elevation")
        Dim LproPmt As PromptResult = SupExtEditor.ActEdt.GetKeywords(LproKym)
        'COORDLABEL_[CUSTOM_VARIABLES_&_OBJECTS]
        If LproPmt.Status <> PromptStatus.OK Then Exit Sub
        ' Saved only after OK, so a cancel does not change the stored default.
        SupExtRegistry.RegPutValue("ToolPac", LscCms, "PriOpt", LproPmt.StringResult)

        'POINT
        Dim LpoGet As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf + "DS> Coordinate Point:")
        ' The coordinates in the label come from this point.
        Dim LprPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(LpoGet)
        If LprPnt.Status <> PromptStatus.OK Then Exit Sub

        'TEXT-POINT
        Dim LpoGe2 As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf + "DS> Label Point:")
        ' The label point is picked with a rubber band from the coordinate point.
        LpoGe2.UseBasePoint = True
        LpoGe2.BasePoint = LprPnt.Value
        ' The leader end of the ordinate dimension is placed here.
        Dim LprPn2 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(LpoGe2)
        If LprPn2.Status <> PromptStatus.OK Then Exit Sub

        'LABELVALUE
        Dim LstLab As String = ""
        ' Builds a fixed-point format such as "F3" from the editor's decimal count. With "F3",
        ' 12.3456 prints as "12.346".
        Dim LsdFmt As String = "F" + SupExtEditor.Decimals(SupExtEditor.ActEdt).ToString
        ' For a point (100,250,12.5) with two decimals, this branch gives "X:100.00  Y:250.00".
        If LproPmt.StringResult.StartsWith("2") = True Then
            LstLab = String.Format("X:{0}  Y:{1}", LprPnt.Value.X.ToString(LsdFmt), LprPnt.Value.Y.ToString(LsdFmt))
        ElseIf LproPmt.StringResult.StartsWith("3") Then
            ' The same point gives "X:100.00  Y:250.00  Z:12.50".
            LstLab = String.Format("X:{0}  Y:{1}  Z:{2}", LprPnt.Value.X.ToString(LsdFmt), LprPnt.Value.Y.ToString(LsdFmt), LprPnt.Value.Z.ToString(LsdFmt))
        ElseIf LproPmt.StringResult.StartsWith("E") Then
            ' Here only "Z:12.50".
            LstLab = String.Format("Z:{0}", LprPnt.Value.Z.ToString(LsdFmt))
        End If

        'DIMORDINATE
        Using LtrDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            ' The label replaces the measured ordinate value as the dimension text. The dimension
            ' goes into the current space.
            SupExtBlockRec.AddDimOrd(SupExtEditor.ActSpc, LprPnt.Value, LprPn2.Value, LstLab)
            ' The commit keeps the dimension created by AddDimOrd.
            LtrDbs.Commit()
        End Using

    End Sub
    ''' <summary>
    ''' Draws a line from the first point toward the second. Its length is set by the fraction
    ''' numerator divided by denominator of the way between them; for example, 3 and 4 give the
    ''' ratio 0.75.
    ''' </summary>
    Public Sub Fractional()
        '-----------------------------------------------------------------------------FRACTIONAL_DOES
        'FRACTIONAL_HOW2

        'FRACTIONAL_[STANDARD_VARIABLES_&_OBJECTS]
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        'FRACTIONAL_[STANDARD_VARIABLES_&_OBJECTS]

        'FRACTIONAL_[CUSTOM_VARIABLES_&_OBJECTS]
        'END> Declare or do retrieve all Variables and Objects required by the Code below.
        'END> Declare Variables and Objects

        'PROMPT FOR THE FIRST POINT
        Dim LpoFirs = New PromptPointOptions(ControlChars.CrLf + "DS> First Point:")
        ' The start of both the reference segment and the drawn line.
        Dim LprFirs As PromptPointResult = SupExtEditor.ActEdt.GetPoint(LpoFirs)
        If LprFirs.Status <> PromptStatus.OK Then Exit Sub

        'PROMPT FOR THE SECOND POINT
        Dim LpoSeco As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf + "DS> Second Point:")
        ' A rubber band from the first point shows the reference segment while picking.
        LpoSeco.BasePoint = LprFirs.Value
        LpoSeco.UseBasePoint = True
        Dim LprSeco As PromptPointResult = SupExtEditor.ActEdt.GetPoint(LpoSeco)
        If LprSeco.Status <> PromptStatus.OK Then Exit Sub

        'PROMPT FOR THE NUMERATOR
        Dim LpiRapp As PromptIntegerOptions = New PromptIntegerOptions(ControlChars.CrLf + "DS> Integer Numerator:")
        ' The numerator is taken as an integer and converted to Double before the division.
        Dim LpiRpre As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(LpiRapp)
        If LpiRpre.Status <> PromptStatus.OK Then Exit Sub

        'PROMPT FOR THE DENOMINATOR
        Dim LpiRapp1 As PromptIntegerOptions = New PromptIntegerOptions(ControlChars.CrLf + "DS> Integer Denominator:")
        ' The denominator is the second operand of SupGenDouble.DivideBy.
        Dim LpiRpre1 As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(LpiRapp1)
        If LpiRpre1.Status <> PromptStatus.OK Then Exit Sub

        'START DBASE TRANSACTION
        Using LtrDbs As Transaction = ActDbs.TransactionManager.StartTransaction()

            'TRACK THE ORIGINAL
            Dim LdbLn1 As Double = SupGenMath.Distance(LprFirs.Value, LprSeco.Value, False)

            'TRACK THE PARTIAL
            Dim LdbLn2 As Double = SupGenDouble.DivideBy(SupExtInteger.ToDouble(LpiRpre.Value), SupExtInteger.ToDouble(LpiRpre1.Value))
            ' The ratio is handed to PartWayTo together with both picked points to find where the
            ' line ends.
            Dim LpopAmt As Point3d = SupExtPoint3d.PartWayTo(LprFirs.Value, LprSeco.Value, LdbLn2)

            'TRACK THE PARTIAL
            SupExtBlockRec.AddLine(SupExtEditor.ActSpc, LprFirs.Value, LpopAmt)
            ' The line added by AddLine is kept only by this commit.
            LtrDbs.Commit()

        End Using

        'END DBASE TRANSACTION

        'FRACTIONAL_EXIT
    End Sub 'FRACTIONAL_[EXIT_|_UNDO]
    'FRACTIONAL_SOURCC

    Public Sub LabelCoord()
        'LABELCOORD_HOW2
        'LABELCOORD_[STANDARD_VARIABLES_&_OBJECTS]
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        'LABELCOORD_[STANDARD_VARIABLES_&_OBJECTS]

        'LABELCOORD_[CUSTOM_VARIABLES_&_OBJECTS]
        Dim LpoCoor As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf + "DS> Coordinate Point:")
        ' Its Y becomes the northing and its X the easting.
        Dim LprCoor As PromptPointResult = SupExtEditor.ActEdt.GetPoint(LpoCoor)
        'LABELCOORD_[CUSTOM_VARIABLES_&_OBJECTS]
        If LprCoor.Status <> PromptStatus.OK Then Exit Sub

        ' The second point sets where the label text sits.
        Dim LpoText As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf + "DS> Label Point:")
        ' A rubber band from the coordinate point.
        LpoText.UseBasePoint = True
        LpoText.BasePoint = LprCoor.Value
        Dim LprText As PromptPointResult = SupExtEditor.ActEdt.GetPoint(LpoText)
        ' A cancel here leaves before any transaction opens.
        If LprText.Status <> PromptStatus.OK Then Exit Sub

        ' The label is built as northing, then easting.
        Dim LstLab As String = ""
        ' Y is written with the "N:" prefix in fixed-point format using the editor's decimal
        ' count.
        LstLab = LstLab + "N:" + LprCoor.Value.Y.ToString("F" + SupExtEditor.Decimals(SupExtEditor.ActEdt).ToString)
        ' "\P" is the MText paragraph break, so the easting goes on a second line.
        LstLab = LstLab + "\P"
        ' For example, the point (500,1200) with two decimals gives "N:1200.00", a break, then
        ' "E:500.00".
        LstLab = LstLab + "E:" + LprCoor.Value.X.ToString("F" + SupExtEditor.Decimals(SupExtEditor.ActEdt).ToString)
        Using LtrDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            ' Unlike CoordLabel, the dimension always goes into model space.
            SupExtBlockRec.AddDimOrd(ModelSpace(ActDbs, OpenMode.ForWrite), LprCoor.Value, LprText.Value, LstLab)
            ' The commit keeps the ordinate dimension.
            LtrDbs.Commit()
        End Using

        'LABELCOORD_SOURCC
    End Sub 'LABELCOORD_DECLARATION_[INLINE_CODE]
    '
    Public Sub LabelDirDis(ByVal LabOpt As String)
        'LABELDIRDIS_HOW2
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        'LABELCOORD_[PICKTODIMENSION]
        Dim LporDim As PromptEntityOptions = New PromptEntityOptions(ControlChars.CrLf + "DS> Select Segment to Label:")
        ' Any entity can be picked. Its geometry is found only through object snaps at the pick
        ' point.
        Dim LproPnt As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(LporDim)
        If LproPnt.Status <> PromptStatus.OK Then Exit Sub
        ' The nearest snap projects the pick onto the object. That projected point seeds the
        ' midpoint and endpoint snaps.
        Dim LpopPsa As Point3d = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, LproPnt.PickedPoint, "_nea", True)
        ' The midpoint of the segment under the pick.
        Dim LpomPsa As Point3d = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, LpopPsa, "_mid", True)
        ' The endpoint snap from the projected point returns the end closer to the pick.
        Dim LpoePsa As Point3d = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, LpopPsa, "_end", True)
        ' The far end is found by going from the near end toward the midpoint for twice their
        ' distance. For example, near end (0,0) and midpoint (5,0) give the far end (10,0).
        Dim LpoxPsa As Point3d = SupGenMath.PntPolar(LpoePsa, SupGenMath.Azimuth(LpoePsa, LpomPsa), SupGenMath.Distance(LpoePsa, LpomPsa, False) * 2, Double.MinValue)
        ' The direction runs from the far end to the near end, and both labels use it.
        Dim LazdTst As Double = SupGenMath.Azimuth(LpoxPsa, LpoePsa)
        ' For the example above, the length is 10.
        Dim LsdDis As Double = SupGenMath.Distance(LpoxPsa, LpoePsa, False)
        Dim LndRnd As Integer = SupExtEditor.Decimals(SupExtEditor.ActEdt)
        ' The direction as a degrees-minutes-seconds string.
        Dim LsdBea As String = SupGenFormat.FmtDmsAng(LazdTst, 0)
        ' The same direction as a bearing string. LabOpt "B" picks this form.
        Dim LsdBrn As String = SupGenFormat.FmtBearing(LazdTst, 0, 0)
        ' The length in fixed-point format with the editor's decimal count.
        Dim LsdLin As String = LsdDis.ToString("F" + LndRnd.ToString)

        'TEXT SIZE
        Dim LsdTxt As Double = Core.Application.GetSystemVariable("TEXTSIZE")
        ' Both MText entities are created in one transaction.
        Using LtrDbs As Transaction = ActDbs.TransactionManager.StartTransaction()
            ' The labels always go to model space.
            Dim LbtTrb As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
            ' The direction text is placed 0.35 × TEXTSIZE from the midpoint at azimuth plus 270.
            ' Its BottomMid attachment keeps it on that side of the line, and it is rotated to the
            ' segment's math angle. For example, TEXTSIZE 2.5 gives an offset of 0.875.
            SupExtBlockRec.AddMtext(LbtTrb, SupGenMath.PntPolar(LpomPsa, LazdTst + 270, (LsdTxt * 0.35), Double.MinValue), SupGenMath.AngleMath(LpoxPsa, LpoePsa), AttachmentPoint.BottomMid, CStr(IIf(LabOpt = "B", LsdBrn, LsdBea)))
            ' The length text sits the same distance away at azimuth plus 90 with TopMid
            ' attachment, so it lies on the opposite side of the segment from the direction text.
            SupExtBlockRec.AddMtext(LbtTrb, SupGenMath.PntPolar(LpomPsa, LazdTst + 90, (LsdTxt * 0.35), Double.MinValue), SupGenMath.AngleMath(LpoxPsa, LpoePsa), AttachmentPoint.TopMid, LsdLin)
            ' The commit keeps both labels.
            LtrDbs.Commit()
        End Using
        'LABELDIRDIS_SOURCC
    End Sub 'LABELDIRDIS_GETLINEDIMYN
    '
    Public Sub LabelDisObj()
        'LABELDISOBJ_HOW2
        'LABELDISPOI_DECLARATION_[STANDARD_VARIABLES_&_OBJECTS]
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        'LABELDISPOI_DECLARATION_[STANDARD_VARIABLES_&_OBJECTS]
        'LABELDISPOI_CODE_GET_THE_CONSTRUCTION_POINT
        Dim LpoGet As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf + "DS> Point to measure from:")
        ' The point from which every perpendicular distance is measured.
        Dim LprPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(LpoGet)
        'LABELDISPOI_CODE_GET_THE_CONSTRUCTION_POINT
        If LprPnt.Status <> PromptStatus.OK Then Exit Sub
        'LABELDISPOI_CODE_GET_MULTIPLE_SELECTED_POINTS
        Dim LflLst As New List(Of TypedValue)
        'TYPES OF FILTER.
        Dim LtvRes As TypedValue
        ' The "*" value on DxfCode.Start accepts any entity, and non-linear ones are reported in
        ' the loop.
        LtvRes = New TypedValue(CType(DxfCode.Start, Integer), "*")
        LflLst.Add(LtvRes)
        ' The hint is echoed before the selection prompt appears.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Linear Objects ...", True)
        'SETUP SELECTION FILTER.
        Dim LsfFlt As New SelectionFilter(LflLst.ToArray)
        'DISPLAY SELECTION PROMPT.
        Dim LprSsr As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(LsfFlt)
        ' A non-OK status ends the Sub before any transaction opens.
        If LprSsr.Status <> PromptStatus.OK Then Exit Sub
        ' The ids are copied into a list that the loop walks.
        Dim LstLst As List(Of ObjectId) = New List(Of ObjectId)(LprSsr.Value.GetObjectIds)
        'LABELDISPOI_CODE_GET_MULTIPLE_SELECTED_POINTS
        'LABELDISPOI_CODE_FILTERS_&_PROCESSING
        Using LtrDbs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            ' Each selected object gets its own dimension.
            For Each LidSgm As ObjectId In LstLst
                Dim LenChk As Entity
                ' Read-only access is enough, because only geometry queries are made on the
                ' object.
                LenChk = LidSgm.GetObject(OpenMode.ForRead)
                'THE SEGMENT TO LABEL
                If SupExtEntity.IsLinear(LenChk) = True Then
                    ' The cast is reached only after IsLinear accepted the entity.
                    Dim LcuObj As Curve = CType(LenChk, Curve)
                    ' True extends the curve, so a point beyond the curve's ends projects onto the
                    ' curve's extension.
                    Dim LpoClo As Point3d = LcuObj.GetClosestPointTo(LprPnt.Value, True)
                    ' Distance along the curve from its start to the projected point.
                    Dim LdbPar As Double = LcuObj.GetDistAtPoint(LpoClo)
                    ' "<>" in dimension text is replaced by the measured value, so the second line
                    ' shows the actual offset. "N3" adds group separators and three decimals; for
                    ' example, 1234.5 prints as "1,234.500" in a culture that uses commas for
                    ' grouping.
                    Dim LsdLab As String = "D:" + LdbPar.ToString("N3") + "\PO:<>"
                    ' The aligned dimension runs from the measuring point to its foot on the curve
                    ' and goes into the current space.
                    Dim LadObj As AlignedDimension = SupExtBlockRec.AddDimAli(SupExtEditor.ActSpc, LprPnt.Value, LpoClo, LsdLab)
                    ' Both extension lines are suppressed, so only the dimension line and text
                    ' remain.
                    LadObj.Dimse1 = True
                    LadObj.Dimse2 = True

                Else
                    ' Non-linear objects are reported by their id and skipped; the loop continues.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Object [" + SupExtObjectId.AsString(LidSgm) + "] Not Linear !!!", True)

                End If
            Next
            ' The commit keeps all dimensions created so far in one step.
            LtrDbs.Commit()
        End Using
        'LABELDISPOI_CODE_FILTERS_&_PROCESSING
        'LABELDISOBJ_SOURCC
    End Sub
    '
    Public Sub LabelDisOff()
        '-------------------------------------------------------------------------------------------------------------------------LABELDISOFF_HOW2
        '-----------------------------------------------------------------------------------------------------------------------LABELDISOFF_[SOURCC]
        'LABELDISOFF_[STANDARD_VARIABLES_&_OBJECTS]
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        'LABELDISOFF_[STANDARD_VARIABLES_&_OBJECTS]

        'LABELDISOFF_[CUSTOM_VARIABLES_&_OBJECTS]
        Dim LporObj As PromptEntityOptions = New PromptEntityOptions(ControlChars.CrLf + "DS> Select Linear Object:")
        ' The curve that all distances are measured along.
        Dim LproObj As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(LporObj)
        'LABELDISOFF_[CUSTOM_VARIABLES_&_OBJECTS]
        If LproObj.Status <> PromptStatus.OK Then Exit Sub
        'LABELDISOFF_GET_MULTIPLE_SELECTED_POINTS
        'NOTE: Selection set with an array of ObjectIds to be populated by the user.
        Dim LflLst As New List(Of TypedValue)
        'DECLARES_COUPLE_MEMBER_THAT_EVERY_ELEMENT_OF_ARRAY_IS_MADE_BOTH_BY_ObjectId_AND_DxfCode.Start.
        Dim LtvRes As TypedValue
        ' Only block references (INSERT) and point entities (POINT) can be selected. These are the
        ' only two types whose positions the loop reads.
        LtvRes = New TypedValue(CInt(DxfCode.Start), "INSERT,POINT")
        LflLst.Add(LtvRes)

        ' Tells the user which objects the second selection wants.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Nodal Objects ...", True)

        'DECLARES_SELECTION_FILTER_OBJECT_WITH_A_Dim_ARRAY.
        Dim LsfFlt As New SelectionFilter(LflLst.ToArray)

        'NOTE: Selection set with an array of ObjectIds to be populated by the user.
        Dim LprSsr As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(LsfFlt)
        'LABELDISPOI_GET_MULTIPLE_SELECTED_POINTS

        'LABELDISOFF_GET_AND_ELABORATE_DATA
        If LprSsr.Status <> PromptStatus.OK Then Exit Sub
        ' The ids are copied before the transaction opens.
        Dim LstLst As List(Of ObjectId) = New List(Of ObjectId)(LprSsr.Value.GetObjectIds)
        Using LtrDbs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Dim LenChk As Entity
            ' The curve is checked once, outside the loop.
            LenChk = LproObj.ObjectId.GetObject(OpenMode.ForRead)
            ' If the curve is not linear, no nodes are processed and only a message is shown.
            If SupExtEntity.IsLinear(LenChk) = True Then
                Dim LcuObj As Curve = CType(LenChk, Curve)
                ' Each selected node gets its own dimension.
                For Each LidOri As ObjectId In LstLst
                    ' Nothing for a Point3d gives the zero point (0,0,0), because Point3d is a
                    ' structure.
                    Dim LpoOri As Point3d = Nothing
                    Dim LenPoi As Entity
                    ' Each node is read once to get its position.
                    LenPoi = LidOri.GetObject(OpenMode.ForRead)
                    ' For a block reference, the insertion point is the node's position.
                    If TypeOf LenPoi Is BlockReference Then
                        LpoOri = CType(LenPoi, BlockReference).Position
                    ElseIf TypeOf LenPoi Is DBPoint Then
                        ' For a point entity, its own position is used.
                        LpoOri = CType(LenPoi, DBPoint).Position
                    End If

                    ' The position is checked with SupExtPoint3d.IsValid before measuring.
                    If SupExtPoint3d.IsValid(LpoOri) = True Then
                        ' True extends the curve, as in LabelDisObj.
                        Dim LpoClo As Point3d = LcuObj.GetClosestPointTo(LpoOri, True)
                        ' Distance along the curve from its start to the foot of the
                        ' perpendicular.
                        Dim LdbPar As Double = LcuObj.GetDistAtPoint(LpoClo)
                        ' The same two-line label as LabelDisObj: distance along the curve, then
                        ' the measured offset through "<>".
                        Dim LsdLab As String = "D:" + LdbPar.ToString("N3") + "\PO:<>"
                        ' The dimension runs from the node to its foot on the curve and goes into
                        ' the current space.
                        Dim LadObj As AlignedDimension = SupExtBlockRec.AddDimAli(SupExtEditor.ActSpc, LpoOri, LpoClo, LsdLab)
                        ' Extension lines are suppressed on both sides.
                        LadObj.Dimse1 = True
                        LadObj.Dimse2 = True

                    End If
                Next
            Else
                ' The message names no object because only one curve was picked.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Object Not Linear !!!", True)

            End If
            ' The commit runs in both branches; in the non-linear case nothing was created.
            LtrDbs.Commit()
        End Using
        'LABELDISOFF_GET_AND_ELABORATE_DATA

        'LABELDISOFF_SOURCC
    End Sub
    '
    Public Sub LabelDistance()
        'LABELDISTANCE_HOW2
        'LABELDISTANCE_[STANDARD_VARIABLES_&_OBJECTS]
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' DIMTAD controls where dimension text sits relative to the dimension line. The echo
        ' reminds the user of its current value.
        Dim LndTad As Integer = CType(Core.Application.GetSystemVariable("DIMTAD"), Integer)
        ' 1 and 4 are the two settings the message suggests, above and below the line.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> DIMTAD 1=Above, 4=Below, Current=" & LndTad, True)
        'LABELDISTANCE_GET_THE_LINEDIM
        Dim LplObj As PromptEntityOptions = New PromptEntityOptions(ControlChars.Lf + "DS> Select Segment to Label:")
        ' Shown when the picked entity is not one of the allowed classes.
        LplObj.SetRejectMessage(ControlChars.Lf + "DS> Selection Error !")
        ' True means exact class matches, so only Line, Polyline, Polyline2d and Polyline3d can be
        ' picked.
        LplObj.AddAllowedClass(GetType(Line), True)
        LplObj.AddAllowedClass(GetType(Polyline), True)
        LplObj.AddAllowedClass(GetType(Polyline2d), True)
        LplObj.AddAllowedClass(GetType(Polyline3d), True)
        Dim LprObj As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(LplObj)
        If LprObj.Status <> PromptStatus.OK Then Exit Sub
        ' The end snap at the pick gives the segment end nearest the pick.
        Dim LpoBeg As Point3d = SupExtEditor.ActEdt.Snap("_END", LprObj.PickedPoint)
        ' The midpoint of the picked segment.
        Dim LpoMid As Point3d = SupExtEditor.ActEdt.Snap("_MID", LprObj.PickedPoint)
        ' The point is derived from the end and the midpoint with a factor of 2 and becomes the
        ' dimension's second definition point. The dimension therefore measures from the picked
        ' end through the midpoint.
        Dim LpoText As Point3d = SupExtPoint3d.PartWayTo(LpoBeg, LpoMid, 2)
        'LABELDISTANCE_SOURCC
        'LABELDISTANCE_GET_THE_LINEDIM
        Using LtrDbs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Dim LadOdm As AlignedDimension
            ' "<>" shows the measured length without an override. The dimension goes into the
            ' current space.
            LadOdm = SupExtBlockRec.AddDimAli(SupExtEditor.ActSpc, LpoBeg, LpoText, "<>")
            ' Dimsd1 and Dimsd2 suppress both halves of the dimension line.
            LadOdm.Dimsd1 = True
            LadOdm.Dimsd2 = True
            ' Dimse1 and Dimse2 suppress both extension lines, so only the text remains.
            LadOdm.Dimse1 = True
            LadOdm.Dimse2 = True
            ' With both turned off, the text follows the dimension's direction rather than staying
            ' horizontal, inside and outside the extension lines.
            LadOdm.Dimtih = False
            LadOdm.Dimtoh = False
            ' The text placement follows the drawing's current DIMTAD, the value echoed at the
            ' start.
            LadOdm.Dimtad = SupExtDatabase.ActDbs.Dimtad
            ' The commit keeps the dimension.
            LtrDbs.Commit()
        End Using

    End Sub
    '
    Public Sub LeaderBasic()
        'LEADERBASIC_HOW2
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        'LEADERBASIC_[STANDARD_VARIABLES_&_OBJECTS]
        Dim LpoFir As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf + "DS> Leader Start Point:")
        ' The first point is passed to AddMleader as the leader's start.
        Dim LprFir As PromptPointResult = SupExtEditor.ActEdt.GetPoint(LpoFir)
        If LprFir.Status <> PromptStatus.OK Then Exit Sub
        Dim LpoSec As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf + "DS> Leader End Point:")
        ' A rubber band from the start while picking the end.
        LpoSec.UseBasePoint = True
        LpoSec.BasePoint = LprFir.Value
        Dim LprSec As PromptPointResult = SupExtEditor.ActEdt.GetPoint(LpoSec)
        ' A cancel here leaves before any transaction opens.
        If LprSec.Status <> PromptStatus.OK Then Exit Sub
        'LEADERBASIC_[STANDARD_VARIABLES_&_OBJECTS]
        Using LtrStd As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            ' An empty string gives a multileader with no text. It goes into the current space.
            SupExtBlockRec.AddMleader(SupExtEditor.ActSpc, LprFir.Value, LprSec.Value, "")
            ' The commit keeps the multileader.
            LtrStd.Commit()
        End Using
        'LEADERBASIC_SOURCC
    End Sub
    '
    Public Sub LeaderCoordAdd()
        'LEADERADD_HOW2
        'LEADERADD_[STANDARD_VARIABLES_&_OBJECTS]
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' The coordinates in the leader text come from this point.
        Dim LpoCoo As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf + "DS> Coordinate Point:")
        Dim LprCoo As PromptPointResult = SupExtEditor.ActEdt.GetPoint(LpoCoo)
        If LprCoo.Status <> PromptStatus.OK Then Exit Sub
        ' The second point is where the leader ends and the text sits.
        Dim LpoLab As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf + "DS> Label Point:")
        LpoLab.UseBasePoint = True
        LpoLab.BasePoint = LprCoo.Value
        Dim LprLab As PromptPointResult = SupExtEditor.ActEdt.GetPoint(LpoLab)
        ' A cancel here leaves before any transaction opens.
        If LprLab.Status <> PromptStatus.OK Then Exit Sub
        'LEADERADD_[STANDARD_VARIABLES_&_OBJECTS]
        'CREATE A LEADER BETWEEN THE TWO POINTS
        Dim LsdVal As String = ""
        ' The easting and northing prefixes come from the "AppGenSet" registry key and default to
        ' "E:" and "N:".
        Dim LsvPr1 As String = CStr(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "LeaPrx", "E:"))
        Dim LsvPr2 As String = CStr(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "LeaPry", "N:"))
        ' Northing comes first only when the Y prefix starts with "N" and the X prefix with "E".
        ' With the defaults and the point (500,1200) at two decimals, the text is "N:1200.00", a
        ' break, then "E:500.00".
        If LsvPr2.StartsWith("N") = True AndAlso LsvPr1.StartsWith("E") = True Then
            LsdVal = LsdVal + LsvPr2 + LprCoo.Value.Y.ToString("F" + SupExtEditor.Decimals(SupExtEditor.ActEdt).ToString)
            LsdVal = LsdVal + "\P"
            LsdVal = LsdVal + LsvPr1 + LprCoo.Value.X.ToString("F" + SupExtEditor.Decimals(SupExtEditor.ActEdt).ToString)
        Else
            ' Any other prefix pair puts X first; for example, "X=" and "Y=" give "X=500.00", a
            ' break, then "Y=1200.00".
            LsdVal = LsdVal + LsvPr1 + LprCoo.Value.X.ToString("F" + SupExtEditor.Decimals(SupExtEditor.ActEdt).ToString)
            LsdVal = LsdVal + "\P"
            LsdVal = LsdVal + LsvPr2 + LprCoo.Value.Y.ToString("F" + SupExtEditor.Decimals(SupExtEditor.ActEdt).ToString)
        End If

        ' The leader is created in model space in this transaction.
        Using LtrAdd As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            'GET THE PARENT CONTAINER
            Dim LbtRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            'CREATE THE LEADER PROCESSING
            SupExtBlockRec.AddMleader(LbtRec, LprCoo.Value, LprLab.Value, LsdVal)
            ' The commit keeps the multileader.
            LtrAdd.Commit()
        End Using
        'LEADERADD_SOURCC
    End Sub
    'LEADERADD_HOW2
    'LEADERADD_UPDATE_COORDINATE
    Public Sub LeaderCoordUpd()
        'INITIALIZES_STANDARD_VARIABLES.
        'LEADERADD_[STANDARD_VARIABLES_&_OBJECTS]
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        'GET MULTIPLE SELECTED POINTS
        'DECLARES A TypedValue ARRAY FILTER.
        Dim LflLst As New List(Of TypedValue)
        'TYPES OF FILTER.
        Dim LtvRes As TypedValue
        ' Lets the user select dimensions, classic leaders and multileaders. Of the dimensions,
        ' only ordinate ones are updated.
        LtvRes = New TypedValue(CInt(DxfCode.Start), "DIMENSION,LEADER,MULTILEADER")
        LflLst.Add(LtvRes)
        'SETUP SELECTION FILTER.
        Dim LsfFlt As New SelectionFilter(LflLst.ToArray)
        'DISPLAY SELECTION PROMPT.
        Dim LprSsr As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(LsfFlt)
        ' A non-OK status ends the Sub before any transaction opens.
        If LprSsr.Status <> PromptStatus.OK Then Exit Sub
        ' All texts are rewritten in one transaction.
        Using LtrStd As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            ' Each selected object gets a fresh coordinate text.
            For Each LidObj As ObjectId In LprSsr.Value.GetObjectIds
                ' Nothing gives (0,0,0), the value used for any object that matches none of the
                ' branches below.
                Dim LpoRef As Point3d = Nothing
                ' Opened for write because SetText changes the object's text.
                Dim LenObj As DatabaseServices.Entity = LidObj.GetObject(OpenMode.ForWrite)
                ' A dimension is relabeled only if it is an ordinate dimension.
                If TypeOf LenObj Is Dimension Then
                    Dim LdmObj As Dimension = CType(LenObj, Dimension)
                    If TypeOf LdmObj Is OrdinateDimension Then
                        ' The ordinate dimension's Origin is used as the point whose coordinates
                        ' are written.
                        LpoRef = CType(LdmObj, OrdinateDimension).Origin
                    Else
                        ' Other dimension kinds keep their text and are skipped.
                        Continue For
                    End If
                ElseIf TypeOf LenObj Is Leader Then
                    ' A classic leader's StartPoint is the point whose coordinates are written.
                    LpoRef = CType(LenObj, Leader).StartPoint
                ElseIf TypeOf LenObj Is MLeader Then
                    LpoRef = CType(LenObj, MLeader).GetFirstVertex(0)
                End If

                ' The text is built from scratch for each object.
                Dim LsdVal As String = ""
                ' The prefixes are read again for each object with the same defaults as
                ' LeaderCoordAdd, so both commands produce matching text.
                Dim LsvPr1 As String = CStr(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "LeaPrx", "E:"))
                Dim LsvPr2 As String = CStr(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "LeaPry", "N:"))
                ' Same ordering rule as LeaderCoordAdd: northing first only for an "N" prefix on Y
                ' and an "E" prefix on X.
                If LsvPr2.StartsWith("N") = True AndAlso LsvPr1.StartsWith("E") = True Then
                    LsdVal = LsdVal + LsvPr2 + LpoRef.Y.ToString("F" + SupExtEditor.Decimals(SupExtEditor.ActEdt).ToString)
                    LsdVal = LsdVal + "\P"
                    LsdVal = LsdVal + LsvPr1 + LpoRef.X.ToString("F" + SupExtEditor.Decimals(SupExtEditor.ActEdt).ToString)
                Else
                    ' Otherwise X comes first.
                    LsdVal = LsdVal + LsvPr1 + LpoRef.X.ToString("F" + SupExtEditor.Decimals(SupExtEditor.ActEdt).ToString)
                    LsdVal = LsdVal + "\P"
                    LsdVal = LsdVal + LsvPr2 + LpoRef.Y.ToString("F" + SupExtEditor.Decimals(SupExtEditor.ActEdt).ToString)
                End If
                ' The built text replaces the object's text through SupExtEntity.SetText.
                SupExtEntity.SetText(LenObj, LsdVal)

            Next
            ' The commit applies every rewritten text at once.
            LtrStd.Commit()
        End Using
        'LEADERADD_UPDATE_COORDINATE
    End Sub
    '
    Public Sub LeaderDist()

        'LEADERDIST_HOW2
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        'LEADERDIST_[STANDARD_VARIABLES_&_OBJECTS]
        Dim LpeObj As PromptEntityOptions = New PromptEntityOptions(ControlChars.CrLf + "DS> Select Segment to Label:")
        ' Any entity can be picked; the segment is found through object snaps at the pick point.
        Dim LpERES As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(LpeObj)
        If LpERES.Status <> PromptStatus.OK Then Exit Sub
        'GET THE LABEL POINT
        Dim LpoLab As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf + "DS> Label Point:")
        ' The label point is picked with a rubber band from the pick on the segment.
        LpoLab.UseBasePoint = True
        LpoLab.BasePoint = LpERES.PickedPoint
        Dim LprLab As PromptPointResult = SupExtEditor.ActEdt.GetPoint(LpoLab)
        ' A cancel here leaves before any transaction opens.
        If LprLab.Status <> PromptStatus.OK Then Exit Sub
        'GET THE ANCHOR POINT
        Dim LpoPse As Point3d = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, LpERES.PickedPoint, "_nea", True)
        ' The midpoint snap, seeded from the nearest-point projection of the pick.
        Dim LpoPme As Point3d = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, LpoPse, "_mid", True)
        ' The endpoint snap from the same projection gives the end closer to the pick.
        Dim LpoPee As Point3d = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, LpoPse, "_end", True)
        ' The length is found by doubling the end-to-midpoint distance toward the far end and
        ' measuring back. For example, end (0,0) and midpoint (3,4) give the far end (6,8) and a
        ' length of 10.
        Dim LdbDis As Double = SupGenMath.Distance(SupGenMath.PntPolar(LpoPee, SupGenMath.Azimuth(LpoPee, LpoPme), SupGenMath.Distance(LpoPee, LpoPme, False) * 2.0, Double.MinValue), LpoPee, False)
        ' The length in fixed-point format with the editor's decimal count.
        Dim LstLab As String = LdbDis.ToString("F" + SupExtEditor.Decimals(SupExtEditor.ActEdt).ToString)
        Using LtrLdr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            ' The leader starts at the raw pick point rather than at a snapped point and goes into
            ' model space.
            SupExtBlockRec.AddMleader(ModelSpace(ActDbs, OpenMode.ForWrite), LpERES.PickedPoint, LprLab.Value, LstLab)
            ' The commit keeps the multileader.
            LtrLdr.Commit()
        End Using
        'LEADERDIST_SOURCC
    End Sub
    '
    Public Sub LeaderSplined()
        '--------------------------------------------------------------------------------------------------------LEADERSPLINED_HOW2
        'LEADERSPLINED_STANDARD_VARIABLES_OBJECTS
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        '-----------------------------------------------------------------------------------------------------LEADERSPLINED_DATA_ENTRY
        Dim LpoBeg As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf + "DS> Begin Point:")
        ' The leader's start point.
        Dim LprBeg As PromptPointResult = SupExtEditor.ActEdt.GetPoint(LpoBeg)
        If LprBeg.Status <> PromptStatus.OK Then Exit Sub
        Dim LpoEnd As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf + "DS> End Point:")
        ' A rubber band from the start point.
        LpoEnd.UseBasePoint = True
        LpoEnd.BasePoint = LprBeg.Value
        Dim LprEnd As PromptPointResult = SupExtEditor.ActEdt.GetPoint(LpoEnd)
        If LprEnd.Status <> PromptStatus.OK Then Exit Sub
        Dim LpsTxt As PromptStringOptions = New PromptStringOptions(ControlChars.CrLf + "DS> Leader Text:")
        ' The typed text becomes the leader's content.
        Dim LprTxt As PromptResult = SupExtEditor.ActEdt.GetString(LpsTxt)
        ' A cancel at any of the three prompts leaves before any transaction opens.
        If LprTxt.Status <> PromptStatus.OK Then Exit Sub
        '-----------------------------------------------------------------------------------------------------LEADERSPLINED_STANDARD_VARIABLES_OBJECTS
        Using LtrStd As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            ' AddMleader returns the new multileader, and its line type is switched to a spline
            ' while the transaction is still open, so the change is saved with it.
            SupExtBlockRec.AddMleader(ModelSpace(ActDbs, OpenMode.ForWrite), LprBeg.Value, LprEnd.Value, LprTxt.StringResult).LeaderLineType = LeaderType.SplineLeader
            ' The commit keeps the leader and its spline line type.
            LtrStd.Commit()
        End Using
        '----------------------------------------------------------------------------------------------------------LEADERSPLINED_SOURCC
    End Sub
    '
    Public Sub LeaderText()
        'LEADERTEXT_HOW2
        'LEADERTEXT_[STANDARD_VARIABLES_&_OBJECTS]
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' The first point is passed to AddMleader as the leader's start.
        Dim LpoBeg As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf + "DS> Leader Start Point:")
        Dim LprBeg As PromptPointResult = SupExtEditor.ActEdt.GetPoint(LpoBeg)
        If LprBeg.Status <> PromptStatus.OK Then Exit Sub
        Dim LpoEnd As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf + "DS> Leader End Point:")
        ' A rubber band from the start point.
        LpoEnd.UseBasePoint = True
        LpoEnd.BasePoint = LprBeg.Value
        Dim LprEnd As PromptPointResult = SupExtEditor.ActEdt.GetPoint(LpoEnd)
        If LprEnd.Status <> PromptStatus.OK Then Exit Sub
        Dim LpsTxt As PromptStringOptions = New PromptStringOptions(ControlChars.CrLf + "DS> Leader Text:")
        ' The user's text becomes the leader content, unlike LeaderBasic's empty text.
        Dim LprTxt As PromptResult = SupExtEditor.ActEdt.GetString(LpsTxt)
        ' A cancel at any prompt leaves before any transaction opens.
        If LprTxt.Status <> PromptStatus.OK Then Exit Sub
        'LEADERTEXT_[STANDARD_VARIABLES_&_OBJECTS]
        Using LtrStd As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            ' The leader goes into model space with straight lines.
            SupExtBlockRec.AddMleader(ModelSpace(ActDbs, OpenMode.ForWrite), LprBeg.Value, LprEnd.Value, LprTxt.StringResult)
            ' The commit keeps the multileader.
            LtrStd.Commit()
        End Using
        'LEADERTEXT_SOURCC
    End Sub
    '
    Public Sub PointsAtPerc()
        'PNTSDIVP_HOW2
        'END> Declare Variables and Objects
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        '
        Dim LpeObj As PromptEntityOptions = New PromptEntityOptions(ControlChars.CrLf + "DS> Select Linear Object:")
        ' Any entity can be picked. Only linear ones get points in the loop.
        Dim LprObj As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(LpeObj)
        ' A cancel here leaves before any loop starts.
        If LprObj.Status <> PromptStatus.OK Then Exit Sub

        'ITERATE TO EVERY MEASURE POINT REQUIRED
        Dim LblCon As Boolean = False
        ' Repeats until the percentage prompt returns anything other than OK. This allows many
        ' points to be placed on the same object.
        While LblCon = False

            'PROMPT THE DISTANCE.
            Dim LpdGetter As PromptDoubleOptions = New PromptDoubleOptions(ControlChars.CrLf + "DS> Percent Distance (0.0 to 100.0):")
            ' AllowNone lets Enter return a non-OK status, which ends the loop without an error.
            LpdGetter.AllowNone = True
            ' No range is enforced on the value; the prompt text only suggests 0 to 100.
            Dim LprGetDist As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(LpdGetter)
            If LprGetDist.Status <> PromptStatus.OK Then
                ' Enter or Esc sets the exit flag.
                LblCon = True
            Else

                'START DBASE TRANSACTION
                Using LtrDbs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                    'GET THE REQUIRED ENTITY
                    Dim LenObj As Entity = CType(LprObj.ObjectId.GetObject(OpenMode.ForRead), Entity)

                    'ACT ONLY IF LINEAR
                    If SupExtEntity.IsLinear(LenObj) = True Then
                        ' Holds the point returned by SupExtCurve.PointAtPerc.
                        Dim LpoTmp As New Point3d
                        ' Percent is turned into a fraction, for example 25 to 0.25, before being
                        ' passed with the curve.
                        LpoTmp = SupExtCurve.PointAtPerc(CType(LenObj, Curve), LprGetDist.Value / 100.0, True)
                        ' Only a point that passes SupExtPoint3d.IsValid is drawn and reported.
                        If SupExtPoint3d.IsValid(LpoTmp) = True Then
                            ' The point goes into the current space.
                            SupExtBlockRec.AddPoint(SupExtEditor.ActSpc, LpoTmp)
                            ' Echoes the coordinates so the user can read them without inspecting
                            ' the point.
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Point At: " + SupExtPoint3d.ToStringXYZ(LpoTmp, ""), True)
                        End If
                    End If

                    ' Commits this single point before the next prompt.
                    LtrDbs.Commit()

                End Using
            End If

        End While

        'PNTSDIVP_SOURCC
    End Sub
    '
    Public Sub ShrinkPoints()
        '------------------------------------------------------------------------------------------------------SHRINKPOINTS_HOW2
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        '---------------------------------------------------------------------------------------------------------SHRINKPOINTS_ASK
        Dim LiaKeyTyp(0) As Short
        ' These parallel arrays form a one-entry selection filter: type code 0 is the DXF
        ' entity-type group.
        Dim LsaKeyVal(0) As String
        LiaKeyTyp(0) = CShort(0)
        ' GenOther.ObjPointsNodal supplies the entity-type value for the filter.
        LsaKeyVal(0) = GenOther.ObjPointsNodal()
        ' Returns the ids of the selected objects as Long values. An empty list skips everything
        ' below.
        Dim LlnIde As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Nodal Objects to Process ...", LiaKeyTyp, LsaKeyVal)
        ' Will hold the leftmost node, where the contour starts.
        Dim LpsBtm2 As New GenTypeDef.PointXYZ
        If LlnIde.Count > 0 Then
            Dim LlpSmb As List(Of GenTypeDef.PointXYZ)
            ' One point per selected object, sized to the selection count.
            Dim LpsaSmb(LlnIde.Count - 1) As GenTypeDef.PointXYZ
            ' The progress bar is initialised with one step per object.
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating Nodes: ", LlnIde.Count)
            ' Starts the search for the smallest X at Double.MaxValue, so the first node always
            ' replaces it.
            Dim LdbAmn As Double = Double.MaxValue
            For LilSmb As Long = 0 To LlnIde.Count - 1
                ' Only the first point returned for each object is kept as that object's node.
                LlpSmb = GenOther.ObjPointsGetX(LlnIde(CInt(LilSmb)), -1.0)
                LpsaSmb(CInt(LilSmb)) = LlpSmb(0)
                If LlpSmb(0).X < LdbAmn Then
                    LdbAmn = LlpSmb(0).X
                    ' The node with the smallest X is kept as the start. Ties keep the earlier
                    ' node, because the test is strict.
                    LpsBtm2 = LlpSmb(0)
                End If

                ' One progress step per evaluated object.
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next
            ' The bar is closed before the contour search begins.
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

            ' The message shows while the contour search runs.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing ... Please Wait", True)
            'ARRANGE FOR MINIUM ANGLE.
            'DEF.AS BINGO A PASS IN WHICH NO POINT OF CONTOUR IS PICKED.
            Dim LblBng As Boolean = False
            'RPS CONTAINS THE POINTS OF CONTOUR.
            'RPS LENGTH IS DEFINED BY BINGO SO IT IS DYNAMIC.
            Dim LlpRps As New List(Of GenTypeDef.PointXYZ)
            ' The contour starts at the leftmost node.
            LlpRps.Add(LpsBtm2)
            ' A reference point 1 unit from the start at angle 0 gives the first angle comparison
            ' a direction to measure from.
            Dim LpsBas As GenTypeDef.PointXYZ = GenMath.PntPolarX(LlpRps(LlpRps.Count - 1), 0, 1.0)
            'BASE NODE FOR ANGULAR SEARCH TO GO NEXT FORWARD ON CONTOUR.
            Dim LilNxt As Long = CType(0, Long)
            Do
                ' Reset on every pass so that a pass without a candidate ends the loop.
                LilNxt = CType(-1, Long)
                'MAX RADIAL VALUE SEARCHED IS 360.
                Dim LdeRdl As Double = CType(360, Double)
                Dim LdgRdl As Double
                ' Every node is tested as a possible next contour point.
                For LilRps As Long = 0 To LpsaSmb.Length - 1
                    ' Nodes that coincide within 1E-8 with the current contour end or with the
                    ' reference point are skipped, so neither can be chosen as the next node.
                    If GenMath.PntEqualX(LpsaSmb(CInt(LilRps)), LlpRps(LlpRps.Count - 1), False, 0.00000001) = True OrElse GenMath.PntEqualX(LpsaSmb(CInt(LilRps)), LpsBas, False, 0.00000001) = True Then
                    Else
                        ' The angle Angle3P returns for the current contour end, the reference
                        ' point and the candidate. This is the value compared across candidates.
                        LdgRdl = CDbl(SupGenMath.Angle3P(GenTypeDef.XYZ2P3D(LlpRps(LlpRps.Count - 1)), GenTypeDef.XYZ2P3D(LpsBas), GenTypeDef.XYZ2P3D(LpsaSmb(CInt(LilRps))), True))
                        ' The candidate with the smallest angle wins. Ties keep the earlier index,
                        ' because the test is strict.
                        If LdgRdl < LdeRdl Then
                            LdeRdl = LdgRdl
                            LilNxt = LilRps
                        End If

                    End If
                Next
                ' A candidate was found on this pass.
                If LilNxt > -1 Then
                    ' Unless the winner is the starting node again, it is appended and the
                    ' reference point moves to the previous contour end. The next search therefore
                    ' measures from the last leg.
                    If GenMath.PntEqualX(LpsaSmb(CInt(LilNxt)), LlpRps(0), True, 0.00000001) = False Then
                        LpsBas = LlpRps(LlpRps.Count - 1)
                        LlpRps.Add(LpsaSmb(CInt(LilNxt)))
                    Else
                        ' Returning to the start ends the search with the contour complete.
                        LblBng = True
                    End If
                Else
                    ' No candidate left also ends the search.
                    LblBng = True
                End If

            Loop While LblBng = False
            ' At least two contour points are needed for a polyline.
            If LlpRps.Count >= 2 Then
                ' The polyline record handed to GenOther.PolyAddX.
                Dim LdpPl2 As New GenTypeDef.DsPolylineX
                'SET DEFLT POLYLINE COLOR CONSISTENT WITH CONTOUR COLOR.
                LdpPl2.Layer = SupExtEditor.ActiveLayer
                LdpPl2.Color = CInt(SupExtEditor.ActiveColor)
                ' Sized to the number of contour points before the vertices are assigned.
                GenPolyline.PolylineResizeX(LdpPl2, LlpRps.Count, True)
                ' The vertices follow the order in which the contour was traced.
                LdpPl2.VtxPts = LlpRps.ToArray
                ' Closed, so the last contour point joins back to the start.
                LdpPl2.Closed = True
                ' The polyline is written to model space.
                GenOther.PolyAddX("Model", LdpPl2)
            End If

        End If
    End Sub
    '
    Public Sub Traverse()

        '--------------------------------------------------------------------------------------------------------------------TRAVERS_HOW2
        '
        'TRAVERSE_[STANDARD_VARIABLES_&_OBJECTS]
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' The azimuth starts at 0, which is North, matching the North keyword below.
        Dim LdbAzm As Double = 0.0
        ' -1 means cancelled and create nothing; 0 means an open polyline; 1 means a closed
        ' polyline.
        Dim LitRes As Integer = -1
        ' Set by Close, Enter or Esc to leave the prompt loop.
        Dim LblExt As Boolean = False
        '
        'GET THE STARTING POINT
        Dim LpoBeg As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf + "DS> Starting Point:")
        Dim LprBeg As PromptPointResult = SupExtEditor.ActEdt.GetPoint(LpoBeg)
        ' A cancel here leaves before any transaction opens.
        If LprBeg.Status <> PromptStatus.OK Then Exit Sub
        'TRAVERSE_[STANDARD_VARIABLES_&_OBJECTS]

        Dim LpoCur As Point3d = LprBeg.Value
        ' Draws a transient pointer at the current point along the current azimuth.
        SupExtEditor.DrawPointer(SupExtEditor.ActEdt, LpoCur, LdbAzm, 10)
        ' The list starts with the starting point, so n legs give n + 1 vertices.
        Dim LlpPts As List(Of Point3d) = New List(Of Point3d)(New Point3d() {LpoCur})
        '
        Using LtrDbs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            'GET A DISTANCE OR AN ANGLE POINT.
            '
            While LblExt = False

                '[SELECT THE DISTANCE OR ANGLE RESPONSE]
                Dim LpdTrv As PromptDistanceOptions = New PromptDistanceOptions(ControlChars.CrLf + "DS> Enter Distance or :")
                ' Asks for a new direction through GetAngle.
                LpdTrv.Keywords.Add("Angle")
                ' Ends the traverse and makes a closed polyline.
                LpdTrv.Keywords.Add("Close")
                ' Turns the direction round by 180 degrees.
                LpdTrv.Keywords.Add("Flip")
                ' Left and Right turn the direction 90 degrees from the current one.
                LpdTrv.Keywords.Add("Left")
                LpdTrv.Keywords.Add("Right")
                ' North, South, East and West set a fixed direction.
                LpdTrv.Keywords.Add("North")
                LpdTrv.Keywords.Add("South")
                LpdTrv.Keywords.Add("East")
                LpdTrv.Keywords.Add("West")
                ' Undo is offered only once at least one leg exists.
                If LlpPts.Count > 1 Then LpdTrv.Keywords.Add("Undo")
                ' Enter returns None and ends with an open polyline.
                LpdTrv.AllowNone = True
                '
                Dim LprDis As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(LpdTrv)
                ' Clears transient graphics before the legs are redrawn.
                SupExtEditor.DrawClear(SupExtEditor.ActEdt)

                'DRAW THE TRAVERSE LINES
                If LlpPts.Count > 1 Then
                    ' Redraws every leg, from vertex i to vertex i + 1.
                    For LitPtr As Integer = 0 To LlpPts.Count - 2
                        SupExtEditor.DrawLine(SupExtEditor.ActEdt, LlpPts.Item(LitPtr + 0), LlpPts.Item(LitPtr + 1), 1)
                    Next
                End If

                'LOOP THROUGH THE POINT PICKING PROCESSING
                If LprDis.Status = PromptStatus.Keyword Then
                    Select Case LprDis.StringResult.ToUpper
                        ' Case-insensitive matching through ToUpper.
                        Case "ANGLE"
                            Dim LpaAng As PromptAngleOptions = New PromptAngleOptions(ControlChars.CrLf + "DS> Enter or Pick Two Points for New Angle Direction:")
                            ' A rubber band from the current point, so two picks can set the
                            ' direction.
                            LpaAng.BasePoint = LpoCur
                            LpaAng.UseBasePoint = True
                            Dim LprAng As PromptDoubleResult = SupExtEditor.ActEdt.GetAngle(LpaAng)
                            ' Converts the math angle from GetAngle into the azimuth convention
                            ' the legs use. A cancelled angle prompt keeps the old direction.
                            If LprAng.Status = PromptStatus.OK Then LdbAzm = SupGenMath.Math2Azimuth(LprAng.Value)

                        ' Close sets result code 1 for a closed polyline.
                        Case "CLOSE"
                            LblExt = True
                            ' Close does not add a leg; the closed polyline joins the last vertex
                            ' to the start.
                            LitRes = 1

                        ' 90 means East, consistent with North at 0.
                        Case "EAST"
                            LdbAzm = 90.0

                        ' Turns the direction round; values above 360 are wrapped below.
                        Case "FLIP"
                            LdbAzm = LdbAzm + 180.0

                        ' Subtracts 90; values below 0 are wrapped below.
                        Case "LEFT"
                            LdbAzm = LdbAzm - 90.0

                        ' Resets the direction to 0.
                        Case "NORTH"
                            LdbAzm = 0.0

                        ' Adds 90 to the current azimuth.
                        Case "RIGHT"
                            LdbAzm = LdbAzm + 90.0

                        ' 180 means South.
                        Case "SOUTH"
                            LdbAzm = 180.0

                        ' Removes the last vertex and steps back to the previous one.
                        Case "UNDO"
                            If LlpPts.Count > 0 Then
                                ' Drops the end of the last leg.
                                LlpPts.RemoveAt(LlpPts.Count - 1)
                                ' The current point becomes the new last vertex.
                                LpoCur = LlpPts.Item(LlpPts.Count - 1)
                                ' Clears and redraws only the remaining legs.
                                SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                                If LlpPts.Count > 1 Then
                                    ' Redraws from vertex i to vertex i + 1, as in the main
                                    ' redraw.
                                    For LitPtr As Integer = 0 To LlpPts.Count - 2
                                        SupExtEditor.DrawLine(SupExtEditor.ActEdt, LlpPts.Item(LitPtr + 0), LlpPts.Item(LitPtr + 1), 1)
                                    Next
                                End If
                            End If

                        ' 270 means West.
                        Case "WEST"
                            LdbAzm = 270.0

                    End Select

                    ' Normalisation is skipped on Close, because no more legs follow.
                    If LblExt = False Then
                        ' A negative azimuth is wrapped; for example, North followed by Left gives
                        ' -90, which becomes 270.
                        If LdbAzm < 0.0R Then
                            LdbAzm = (360.0R - System.Math.Abs(LdbAzm))
                        ElseIf LdbAzm > 360.0R Then
                            LdbAzm = LdbAzm - 360.0R
                        End If
                    End If

                    '[COMPUTE END POINT, CREATE THE LINE, RE-DRAW THE POINTER]
                ElseIf LprDis.Status = PromptStatus.OK Then
                    ' A typed or picked distance extends the traverse by one leg.
                    Dim LdbDst As Double = LprDis.Value
                    ' The new vertex lies that distance from the current point along the current
                    ' azimuth. For example, from (0,0) with azimuth 90 and distance 10, the leg
                    ' runs 10 units due East.
                    Dim LpoEnd As Point3d = SupGenMath.PntPolar(LpoCur, LdbAzm, LdbDst, Double.MinValue)
                    'LNE>LINEA
                    SupExtEditor.DrawLine(SupExtEditor.ActEdt, LpoCur, LpoEnd, 1)
                    ' The vertex is stored for the final polyline and for Undo.
                    LlpPts.Add(LpoEnd)
                    ' The next leg starts here.
                    LpoCur = LpoEnd

                    'EXIT LOOP ON ESC WITHOUT CREATING THE POLYLINE.
                ElseIf LprDis.Status = PromptStatus.Cancel Then
                    ' Esc ends the traverse and discards it.
                    LblExt = True
                    ' Result code -1 means nothing is created.
                    LitRes = -1

                    'EXIT LOOP ON ENTER CREATING AN OPEN POLYLINE.
                Else
                    ' Enter, or any other status, ends the traverse and keeps it open.
                    LblExt = True
                    ' Result code 0 means an open polyline.
                    LitRes = 0
                End If

                '[RE-DRAW THE POINTER]
                SupExtEditor.DrawPointer(SupExtEditor.ActEdt, LpoCur, LdbAzm, 10)

            End While

            '[CREATE A POLYLINE FROM THE LIST PTS.]
            'CHECK IF THERE IS SOMETHING TO CREATE.
            If (LitRes > -1 AndAlso LlpPts.Count > 1) Then
                ' Holds the new polyline's id once it is appended.
                Dim LidPl1 As ObjectId = ObjectId.Null
                ' A nested transaction inside the session transaction. Its commit is kept when the
                ' outer one commits.
                Using LtrPly As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                    'GET THE MODELSPACE
                    Dim LbtRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    'CREATE POLYLINE.
                    Using LpyNew As New Polyline(LlpPts.Count)
                        ' Applies the database's current layer and color defaults.
                        LpyNew.SetDatabaseDefaults()
                        Dim LitIdx As Integer = 0
                        ' One 2D vertex per traverse point. The Z values are dropped, so the
                        ' polyline is flat.
                        For LitIdx = 0 To LlpPts.Count - 1
                            'PLP>POLI_LINEA 
                            LpyNew.AddVertexAt(LitIdx, SupExtPoint3d.To2D(LlpPts.Item(LitIdx)), 0.0, 0.0, 0.0)
                        Next
                        ' Plinegen runs the linetype pattern continuously across vertices instead
                        ' of restarting it at each vertex.
                        LpyNew.Plinegen = True
                        ' Closed only for result code 1, the Close keyword.
                        LpyNew.Closed = CType(IIf(LitRes = 1, True, False), Boolean)
                        ' Appended to model space.
                        LbtRec.AppendEntity(LpyNew)
                        ' Registered so that the commit keeps it.
                        LtrPly.AddNewlyCreatedDBObject(LpyNew, True)
                        ' The id is read before the Using block disposes the managed wrapper.
                        LidPl1 = LpyNew.ObjectId
                    End Using
                    ' Commits the nested transaction.
                    LtrPly.Commit()
                End Using
            End If
            ' Commits the session transaction.
            LtrDbs.Commit()
        End Using

        ' Removes the temporary legs and pointer, whether or not a polyline was created.
        SupExtEditor.DrawClear(SupExtEditor.ActEdt)

    End Sub
End Module
