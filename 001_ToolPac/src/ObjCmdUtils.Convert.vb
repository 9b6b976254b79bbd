' Implements an interactive command that replaces drawing entities of one type with entities of
' another type in the current space. Convert first asks for a source type. In every branch except
' Ellipse it then asks for a target type, reading each keyword default from the registry under
' ToolPac and the ObjCnvTyp section and writing the accepted choice back so it is offered next
' time. Each branch selects entities by DXF type, opens the current space for write inside one
' transaction, builds each replacement, often hands it the original's identity with SwapIdWith,
' erases the original and commits once after the loop. A prompt that does not return OK leaves the
' drawing unchanged.
Imports Bricscad.Geometry
Imports Teigha.Geometry
Imports Bricscad.Windows
Imports Bricscad.Runtime
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Bricscad.EditorInput
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Partial Public Module ObjCmdUtils


    '=========================================================================================================================================================================================================
    '  OBJECTS
    '=========================================================================================================================================================================================================
    Public Sub Convert()
        '''' <summary>
        '''' TP_OBJECTSCONVERT - Convert objects as needed
        '''' </summary>



        '---------------------------------------------------------------------------------------------------------------------------------------------------------

        'CODE
        'Include any initialization actions and validations
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Dialog display options
        Dim strRegHead As String = "ObjCnvTyp"

        'Select object type to convert
        Dim promptSourceObjectType As PromptKeywordOptions =
            New PromptKeywordOptions(vbLf & "DS> Source Object Type:")
        ' The seven source keywords are matched literally against StringResult by the Select Case
        ' further down, so renaming a keyword here means renaming its Case label as well, or that
        ' branch can no longer be reached.
        promptSourceObjectType.Keywords.Add("Arc")
        promptSourceObjectType.Keywords.Add("Circle")
        promptSourceObjectType.Keywords.Add("Ellipse")
        promptSourceObjectType.Keywords.Add("Face")
        promptSourceObjectType.Keywords.Add("Line")
        promptSourceObjectType.Keywords.Add("Polyline")
        promptSourceObjectType.Keywords.Add("Spline")
        ' The default is the value stored under PriOpt by the previous run, and the last argument,
        ' "Arc", is the fallback passed when nothing is stored. The chosen keyword is written back
        ' to PriOpt only after the prompt returns OK.
        promptSourceObjectType.Keywords.Default =
            SupExtRegistry.RegGetValue("ToolPac", strRegHead, "PriOpt", "Arc")

        Dim resultSourceObjectType As PromptResult =
            SupExtEditor.ActEdt.GetKeywords(promptSourceObjectType)
        ' Only PromptStatus.OK is handled. Cancel, Escape or any other status matches no Case, so
        ' the command ends without touching the drawing. The same pattern repeats at every prompt
        ' below.
        Select Case resultSourceObjectType.Status
            Case PromptStatus.OK

                'Record last selection
                SupExtRegistry.RegPutValue("ToolPac", strRegHead,
                    "PriOpt", resultSourceObjectType.StringResult)

                'Convert based on object type selected
                Select Case resultSourceObjectType.StringResult
                    ' Arcs offer three targets. "3dpoly" works on one picked arc and asks for
                    ' elevations so the result can slope. "2dpoly" and "Circle" work on a whole
                    ' filtered selection set in a batch.
                    Case "Arc"

                        '-----------------------------------------------------------------------------------
                        'SINGLE ARC OBJECT CONVERSIONS
                        '-----------------------------------------------------------------------------------

                        'Dialog display options
                        'Keep as is!!!

                        'Select object type to convert to
                        Dim promptconversionTpe As PromptKeywordOptions =
                            New PromptKeywordOptions(vbLf & "DS> Convert " +
                            resultSourceObjectType.StringResult + " To:")
                        ' StringResult returns these exact strings. The Case Else below relies on
                        ' "2dpoly" and "Circle" being the only keywords besides "3dpoly".
                        promptconversionTpe.Keywords.Add("2dpoly")
                        promptconversionTpe.Keywords.Add("3dpoly")
                        promptconversionTpe.Keywords.Add("Circle")
                        ' The remembered arc target is kept under its own value name, ArcOpt, so
                        ' each source type recalls its own last target independently of the
                        ' others.
                        promptconversionTpe.Keywords.Default =
                            SupExtRegistry.RegGetValue("ToolPac", strRegHead, "ArcOpt", "Circle")

                        Dim conversionType As PromptResult =
                            SupExtEditor.ActEdt.GetKeywords(promptconversionTpe)
                        Select Case conversionType.Status
                            Case PromptStatus.OK

                                'Record last selection
                                SupExtRegistry.RegPutValue("ToolPac", strRegHead,
                                    "ArcOpt", conversionType.StringResult)

                                'Carry out specified conversion
                                Select Case conversionType.StringResult
                                    ' Converts a single arc into a 3D polyline that climbs from a
                                    ' begin elevation to an end elevation. The user supplies a
                                    ' middle ordinate that controls how finely the arc is divided,
                                    ' both elevations and an optional direction reversal, in that
                                    ' order.
                                    Case "3dpoly"

                                        'Dialog display options
                                        Dim promptObject As New PromptEntityOptions(vbLf & "DS> Select Arc Object:")
                                        ' The reject message is shown when the pick is not an Arc.
                                        ' AddAllowedClass with exactMatch True accepts the Arc
                                        ' class itself and not classes derived from it.
                                        promptObject.SetRejectMessage(vbLf & "Select only supported objects !!!")
                                        promptObject.AddAllowedClass(GetType(Teigha.DatabaseServices.Arc), True)

                                        'Get entity
                                        Dim resultObject As PromptEntityResult =
                                            SupExtEditor.ActEdt.GetEntity(promptObject)

                                        'Act on result
                                        Select Case resultObject.Status
                                            ' From here on every prompt is nested inside the OK
                                            ' case of the previous one, so cancelling any later
                                            ' prompt skips all remaining steps.
                                            Case PromptStatus.OK

                                                'Get arc properties
                                                Call SupExtEditor.DrawClear(SupExtEditor.ActEdt)

                                                'Ask for arc middle ordinate
                                                Dim promptMidOrdinate As PromptDoubleOptions =
                                                    New PromptDoubleOptions(vbLf & "DS> Middle Ordinate:")
                                                ' The default of 0.05 is offered when the user just
                                                ' presses Enter. The value is only consumed later as
                                                ' the second argument of SupExtCircularArc.Points.
                                                promptMidOrdinate.DefaultValue = 0.05
                                                Dim resultMidOrdinate As PromptDoubleResult =
                                                    SupExtEditor.ActEdt.GetDouble(promptMidOrdinate)
                                                Select Case resultMidOrdinate.Status
                                                    Case PromptStatus.OK

                                                        'Point to start of select arc
                                                        Using tr As Transaction =
                                                            SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                                            ' The current space, whether model or paper space,
                                                            ' is opened for write because the new polyline is
                                                            ' added to it.
                                                            Dim btr As BlockTableRecord =
                                                                tr.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)
                                                            ' ObjectId.GetObject opens through the top
                                                            ' transaction, which is tr here. Write mode is
                                                            ' required because the arc is later swapped and
                                                            ' erased.
                                                            Dim arc As Arc = resultObject.ObjectId.GetObject(OpenMode.ForWrite)
                                                            ' Marks the arc's start point, with size argument
                                                            ' 10, while the Begin Elevation prompt is shown, so
                                                            ' the user can tell which end that elevation belongs
                                                            ' to.
                                                            Call SupExtEditor.DrawSquare(SupExtEditor.ActEdt, arc.StartPoint, 10)

                                                            'Get starting and ending elevation, whether to reverse
                                                            Dim promptStartElev As PromptDoubleOptions =
                                                                New PromptDoubleOptions(vbLf & "DS> Begin Elevation:")
                                                            Dim resultStartElev As PromptDoubleResult =
                                                                SupExtEditor.ActEdt.GetDouble(promptStartElev)
                                                            ' If this or a later prompt is cancelled, the nested
                                                            ' Select Case blocks fall through to tr.Commit with
                                                            ' nothing modified, so the commit leaves the drawing
                                                            ' as it was.
                                                            Select Case resultStartElev.Status
                                                                Case PromptStatus.OK

                                                                    'Point to end of selected arc
                                                                    Call SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, arc.EndPoint, 10)

                                                                    'Get ending elevation
                                                                    Dim promptEndElev As PromptDoubleOptions =
                                                                        New PromptDoubleOptions(vbLf & "DS> Ending Elevation:")
                                                                    Dim resultEndElev As PromptDoubleResult =
                                                                        SupExtEditor.ActEdt.GetDouble(promptEndElev)
                                                                    Select Case resultEndElev.Status
                                                                        Case PromptStatus.OK

                                                                            'Determine whether to reverse
                                                                            Dim promptReverse As PromptKeywordOptions =
                                                                                New PromptKeywordOptions(vbLf & "DS> Reverse Direction:")
                                                                            promptReverse.Keywords.Add("Yes")
                                                                            promptReverse.Keywords.Add("No")
                                                                            ' "No" is the default, so pressing Enter keeps the
                                                                            ' polyline running from the arc's start point to its
                                                                            ' end point.
                                                                            promptReverse.Keywords.Default = "No"

                                                                            Dim resultReverse As PromptResult =
                                                                                SupExtEditor.ActEdt.GetKeywords(promptReverse)
                                                                            Select Case resultReverse.Status
                                                                                Case PromptStatus.OK

                                                                                    'Get start, middle, and end points of arc and set elevation
                                                                                    Dim ptStart As Point3d = arc.StartPoint
                                                                                    ' SetElevAbsolute receives the start point with the
                                                                                    ' Begin Elevation and the end point with the Ending
                                                                                    ' Elevation. ptStart.Z and ptEnd.Z are then read
                                                                                    ' back to place the midpoint.
                                                                                    SupExtPoint3d.SetElevAbsolute(ptStart, resultStartElev.Value)
                                                                                    Dim ptEnd As Point3d = arc.EndPoint
                                                                                    SupExtPoint3d.SetElevAbsolute(ptEnd, resultEndElev.Value)
                                                                                    ' The midpoint's elevation is the mean of the two
                                                                                    ' end elevations. For example, Z values of 100 and
                                                                                    ' 110 give (100 + 110) × 0.5 = 105, so the middle of
                                                                                    ' the arc sits halfway up the slope.
                                                                                    Dim ptMid As Point3d = SupExtArc.MidPoint(arc)
                                                                                    SupExtPoint3d.SetElevAbsolute(ptMid,
                                                                                        SupGenDouble.MultiplyBy(SupGenDouble.Add(ptStart.Z, ptEnd.Z), 0.5))

                                                                                    'Find points along the arc at a given offset
                                                                                    Dim circArc As CircularArc3d = New CircularArc3d(ptStart, ptMid, ptEnd)
                                                                                    ' Only the points that SupExtCircularArc.Points
                                                                                    ' returns for this arc and middle ordinate are used
                                                                                    ' as interior vertices.
                                                                                    Dim lstArcPts As List(Of Point3d) =
                                                                                        SupExtCircularArc.Points(circArc, resultMidOrdinate.Value)

                                                                                    'Combine two points
                                                                                    Dim lstPts As List(Of Point3d) = New List(Of Point3d)
                                                                                    ' The entered start and end points are added around
                                                                                    ' the interior points so the vertex list always
                                                                                    ' begins and ends exactly at the elevated arc ends.
                                                                                    ' For example, four interior points give six
                                                                                    ' vertices.
                                                                                    lstPts.Add(ptStart)
                                                                                    lstPts.AddRange(lstArcPts.ToArray())
                                                                                    lstPts.Add(ptEnd)
                                                                                    ' Reversing only changes the vertex order, so the
                                                                                    ' polyline runs from the end point to the start
                                                                                    ' point. Each vertex keeps the elevation it was
                                                                                    ' given above.
                                                                                    If resultReverse.StringResult = "Yes" Then lstPts.Reverse()

                                                                                    'Draw 3d polyline
                                                                                    Dim newPoly As Polyline3d = SupExtBlockRec.Add3dPolyline(btr, lstPts)
                                                                                    ' Entity.SetPropertiesFrom copies the arc's common
                                                                                    ' entity properties, such as layer, color and
                                                                                    ' linetype, onto the new polyline.
                                                                                    newPoly.SetPropertiesFrom(arc)
                                                                                    ' After SwapIdWith the new polyline holds the arc's
                                                                                    ' former ObjectId and handle, so anything that
                                                                                    ' referred to the arc now refers to the polyline.
                                                                                    ' The two True arguments also swap xdata and
                                                                                    ' extension dictionaries.
                                                                                    arc.SwapIdWith(newPoly.ObjectId, True, True)
                                                                                    ' The arc object is erased while holding the
                                                                                    ' polyline's former id, so only the new geometry
                                                                                    ' remains under the original identity.
                                                                                    arc.Erase()

                                                                            End Select

                                                                    End Select

                                                            End Select

                                                            'Commit to database
                                                            tr.Commit()

                                                            'Clear dot
                                                            Call SupExtEditor.DrawClear(SupExtEditor.ActEdt)

                                                        End Using

                                                End Select

                                        End Select

                                    ' Covers "2dpoly" and "Circle". Both act on every selected
                                    ' arc, and the inner Select Case picks which entity to build.
                                    Case Else ' "2dpoly", "Circle"

                                        'Dialog display options
                                        Dim FsFilterList As List(Of TypedValue) = New List(Of TypedValue)
                                        ' A DxfCode.Start (entity type) filter of "ARC" means
                                        ' GetSelection returns only arcs, so the CType to Arc
                                        ' inside the loop matches every selected id.
                                        FsFilterList.Add(New TypedValue(CInt(DxfCode.Start), "ARC"))
                                        Dim FtypeFilter As SelectionFilter = New SelectionFilter(FsFilterList.ToArray)

                                        'Select objects with filter
                                        Dim FselectionResult As PromptSelectionResult =
                                            SupExtEditor.ActEdt.GetSelection(FtypeFilter)
                                        Select Case FselectionResult.Status
                                            Case PromptStatus.OK

                                                'Carry out conversions
                                                Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                                    ' One transaction holds the whole batch. If an
                                                    ' exception escapes the loop, tr is disposed without
                                                    ' Commit and every conversion made so far is rolled
                                                    ' back together.
                                                    Dim btr As BlockTableRecord =
                                                        tr.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)

                                                    'Build object list from selection set
                                                    Dim ids As List(Of ObjectId) =
                                                        New List(Of ObjectId)(FselectionResult.Value.GetObjectIds())
                                                    'Start progress meter
                                                    Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", ids.Count())
                                                    ' The progress meter was started with ids.Count, and
                                                    ' each pass through this loop bumps it once.
                                                    For Each FobjectId As ObjectId In ids

                                                        'Read in arc object
                                                        Dim oldObject As Arc =
                                                            CType(tr.GetObject(FobjectId, OpenMode.ForWrite), Arc)

                                                        'Convert based on conversion type selected
                                                        Select Case conversionType.StringResult
                                                            Case "2dpoly"

                                                                'Get bulge
                                                                Dim dblArcLength As Double = 0.0
                                                                ' Arc angles are in radians. When the end angle is
                                                                ' larger, the sweep is their difference. Otherwise
                                                                ' the arc crosses angle zero and the sweep wraps
                                                                ' round, e.g. start 300° (5.236) and end 30° (0.524)
                                                                ' give 2π − 5.236 + 0.524 ≈ 1.571, i.e. 90°.
                                                                If oldObject.EndAngle > oldObject.StartAngle Then
                                                                    dblArcLength = oldObject.EndAngle - oldObject.StartAngle
                                                                Else
                                                                    dblArcLength = (Math.PI * 2) - oldObject.StartAngle + oldObject.EndAngle
                                                                End If
                                                                ' A polyline bulge is the tangent of a quarter of
                                                                ' the included angle. A 90° sweep (1.571) gives
                                                                ' tan(0.393) ≈ 0.414, and a 180° sweep gives
                                                                ' tan(π/4) = 1.
                                                                Dim dblBulge As Double = Math.Tan(dblArcLength / 4)

                                                                'Convert
                                                                Using newObject As Polyline = New Polyline(2)
                                                                    newObject.SetDatabaseDefaults()
                                                                    ' The bulge goes on the first vertex because it
                                                                    ' shapes the segment that starts there. Nothing
                                                                    ' passed for the two widths becomes 0.0, giving zero
                                                                    ' start and end widths.
                                                                    newObject.AddVertexAt(0, SupExtPoint3d.To2D(oldObject.StartPoint), dblBulge, Nothing, Nothing)
                                                                    ' The last vertex of an open polyline starts no
                                                                    ' segment, so its bulge is left at 0.
                                                                    newObject.AddVertexAt(1, SupExtPoint3d.To2D(oldObject.EndPoint), Nothing, Nothing, Nothing)
                                                                    ' The vertices are 2D, so the height is carried by
                                                                    ' Elevation, taken from the arc's start point.
                                                                    newObject.Elevation = oldObject.StartPoint.Z
                                                                    ' Only layer and color are copied. Other properties
                                                                    ' come from SetDatabaseDefaults. No SwapIdWith is
                                                                    ' done, so the polyline gets a new handle.
                                                                    newObject.Layer = oldObject.Layer
                                                                    newObject.Color = oldObject.Color
                                                                    btr.AppendEntity(newObject)
                                                                    tr.AddNewlyCreatedDBObject(newObject, True)
                                                                End Using

                                                            Case "Circle"

                                                                'Convert
                                                                Using newObject As Circle = New Circle(oldObject.Center, oldObject.Normal, oldObject.Radius)
                                                                    newObject.SetDatabaseDefaults()
                                                                    newObject.LayerId = oldObject.LayerId
                                                                    newObject.Color = oldObject.Color
                                                                    newObject.LinetypeId = oldObject.LinetypeId
                                                                    ' Thickness is copied along with layer, linetype and
                                                                    ' color, so an extruded arc becomes an equally
                                                                    ' extruded circle.
                                                                    newObject.Thickness = oldObject.Thickness
                                                                    btr.AppendEntity(newObject)
                                                                    tr.AddNewlyCreatedDBObject(newObject, True)
                                                                End Using
                                                        End Select

                                                        'Erase old object
                                                        oldObject.Erase()

                                                        'Increment progress bar
                                                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                                                    Next FobjectId

                                                    'Stop progress meter
                                                    Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                                                    'Commit to database
                                                    tr.Commit()
                                                End Using
                                        End Select
                                End Select
                        End Select

                    ' Circles offer two targets, and the selection set is gathered only after the
                    ' target has been accepted.
                    Case "Circle"

                        '-----------------------------------------------------------------------------------
                        'SINGLE CIRCLE OBJECT CONVERSIONS
                        '-----------------------------------------------------------------------------------

                        'Dialog display options
                        'Keep as is!!!

                        'Select object type to convert to
                        Dim promptconversionTpe As PromptKeywordOptions =
                            New PromptKeywordOptions(vbLf & "DS> Convert " +
                            resultSourceObjectType.StringResult + " To:")
                        promptconversionTpe.Keywords.Add("Ellipse")
                        promptconversionTpe.Keywords.Add("Polyline")
                        ' The remembered circle target is stored under CirOpt, with "Polyline" as
                        ' the fallback.
                        promptconversionTpe.Keywords.Default =
                            SupExtRegistry.RegGetValue("ToolPac", strRegHead, "CirOpt", "Polyline")

                        Dim conversionType As PromptResult =
                            SupExtEditor.ActEdt.GetKeywords(promptconversionTpe)
                        Select Case conversionType.Status
                            Case PromptStatus.OK

                                'Record last selection
                                SupExtRegistry.RegPutValue("ToolPac", strRegHead,
                                    "CirOpt", conversionType.StringResult)

                                'Dialog display options
                                Dim CsFilterList As List(Of TypedValue) = New List(Of TypedValue)
                                ' The "CIRCLE" type filter means the cast to Circle inside the
                                ' loop matches every selected id.
                                CsFilterList.Add(New TypedValue(CInt(DxfCode.Start), "CIRCLE"))
                                Dim CtypeFilter As SelectionFilter = New SelectionFilter(CsFilterList.ToArray)

                                'Select objects with filter
                                Dim CselectionResult As PromptSelectionResult =
                                    SupExtEditor.ActEdt.GetSelection(CtypeFilter)
                                Select Case CselectionResult.Status
                                    Case PromptStatus.OK

                                        'Carry out conversions
                                        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                            Dim btr As BlockTableRecord =
                                                tr.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)

                                            'Build object list from selection set
                                            Dim objectIds As ObjectId() = CselectionResult.Value.GetObjectIds()
                                            'Start progress meter
                                            Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", objectIds.Length)
                                            ' Each circle is replaced in turn inside the single
                                            ' transaction, and all replacements are committed
                                            ' together after the loop.
                                            For Each CobjectId As ObjectId In objectIds

                                                'Read in circle object
                                                Dim oldCObject As Teigha.DatabaseServices.Circle =
                                                    CType(tr.GetObject(CobjectId, OpenMode.ForWrite), Teigha.DatabaseServices.Circle)

                                                'Convert based on conversion type selected
                                                Select Case conversionType.StringResult
                                                    Case "Ellipse"

                                                        'Convert to ellipse
                                                        Dim pMajorAxis =
                                                            Vector3d.XAxis.TransformBy(Matrix3d.PlaneToWorld(oldCObject.Normal)).MultiplyBy(oldCObject.Radius)
                                                        ' A radius ratio of 1.0 makes the minor axis equal
                                                        ' the major one. Angles from 0 to 2π make a closed
                                                        ' full ellipse that traces the same curve as the
                                                        ' circle.
                                                        Using newObject As Teigha.DatabaseServices.Ellipse =
                                                    New Teigha.DatabaseServices.Ellipse(oldCObject.Center,
                                                    oldCObject.Normal, pMajorAxis, 1.0, 0.0, 2 * Math.PI)
                                                            newObject.SetDatabaseDefaults()
                                                            newObject.LayerId = oldCObject.LayerId
                                                            newObject.Color = oldCObject.Color
                                                            newObject.LinetypeId = oldCObject.LinetypeId
                                                            btr.AppendEntity(newObject)
                                                            tr.AddNewlyCreatedDBObject(newObject, True)
                                                        End Using
                                                    Case "Polyline"

                                                        'Convert to polyline
                                                        Dim dblBulge As Double = Math.Tan(Math.PI / 4)
                                                        Using newObject As Polyline = New Polyline(2)
                                                            newObject.SetDatabaseDefaults()
                                                            ' The bottom point (center Y − radius) is inserted
                                                            ' first, at index 0.
                                                            newObject.AddVertexAt(0, New Point2d(oldCObject.Center.X,
                                                                oldCObject.Center.Y - oldCObject.Radius), dblBulge, Nothing, Nothing)
                                                            ' This is also inserted at index 0, so the top point
                                                            ' moves to vertex 0 and the bottom point to vertex
                                                            ' 1. For center (0,0) and radius 2, the polyline
                                                            ' runs (0,2) → (0,−2) → back to (0,2), each half
                                                            ' with bulge 1.
                                                            newObject.AddVertexAt(0, New Point2d(oldCObject.Center.X,
                                                                oldCObject.Center.Y + oldCObject.Radius), dblBulge, Nothing, Nothing)
                                                            ' Closed adds the second half-circle segment from
                                                            ' the bottom vertex back to the top, and that
                                                            ' segment uses the bottom vertex's bulge.
                                                            newObject.Closed = True
                                                            ' The 2D vertices use only X and Y of the center, so
                                                            ' the circle's Z is kept through Elevation.
                                                            newObject.Elevation = oldCObject.Center.Z
                                                            newObject.Layer = oldCObject.Layer
                                                            newObject.Color = oldCObject.Color
                                                            btr.AppendEntity(newObject)
                                                            tr.AddNewlyCreatedDBObject(newObject, True)
                                                        End Using
                                                End Select

                                                'Erase old object
                                                oldCObject.Erase()

                                                'Increment progress bar
                                                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                                            Next CobjectId

                                            'Stop progress meter
                                            Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                                            'Commit to database
                                            tr.Commit()
                                        End Using

                                End Select

                        End Select

                    ' Ellipses have a single target and no target prompt. Every selected ellipse,
                    ' whether a full ellipse or an elliptical arc, becomes a lightweight polyline
                    ' through the points SupExtEntity.Points returns for it.
                    Case "Ellipse"

                        '-----------------------------------------------------------------------------------
                        'SINGLE ELLIPSE OBJECT CONVERSIONS
                        '-----------------------------------------------------------------------------------

                        'Dialog display options
                        Dim EsFilterList As List(Of TypedValue) = New List(Of TypedValue)
                        ' The "ELLIPSE" type filter means the cast to Ellipse below matches every
                        ' selected id. GetObject on the id opens the ellipse through tr, the top
                        ' transaction.
                        EsFilterList.Add(New TypedValue(CInt(DxfCode.Start), "ELLIPSE"))
                        Dim EtypeFilter As SelectionFilter = New SelectionFilter(EsFilterList.ToArray)

                        'Select object type to convert
                        Dim EselectionResult As PromptSelectionResult =
                            SupExtEditor.ActEdt.GetSelection(EtypeFilter)
                        Select Case EselectionResult.Status
                            Case PromptStatus.OK

                                'Carry out conversions
                                Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    Dim btr As BlockTableRecord =
                                        tr.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)

                                    'Build object list from selection set
                                    Dim eids =
                                            New List(Of ObjectId)(EselectionResult.Value.GetObjectIds())
                                    'Start progress meter
                                    Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", eids.Count())
                                    For Each eobjectId As ObjectId In eids

                                        'Read in ellipse object
                                        Dim oldEObject As Teigha.DatabaseServices.Ellipse =
                                                CType(eobjectId.GetObject(OpenMode.ForWrite), Teigha.DatabaseServices.Ellipse)

                                        'Convert to polyline
                                        Dim pts As List(Of Point3d) = SupExtEntity.Points(oldEObject, -1.0)
                                        ' AddLwPolyline receives the current space record and
                                        ' returns a polyline with an ObjectId, which SwapIdWith
                                        ' below needs.
                                        Dim newObject As Polyline = SupExtBlockRec.AddLwPolyline(btr, pts, Nothing)
                                        newObject.SetPropertiesFrom(oldEObject)
                                        ' Only a full ellipse, with start angle 0 and end angle
                                        ' within 1e−8 of 2π, gives a closed polyline. An
                                        ' elliptical arc, e.g. 0 to π, stays open.
                                        If oldEObject.StartAngle = 0.0 And
                                                SupGenDouble.FuzzEqual(oldEObject.EndAngle, 2 * Math.PI, 0.00000001) Then
                                            newObject.Closed = True
                                        End If
                                        ' The polyline takes over the ellipse's ObjectId, handle,
                                        ' xdata and extension dictionary. The ellipse object
                                        ' erased afterwards then carries the polyline's former id.
                                        oldEObject.SwapIdWith(newObject.ObjectId, True, True)

                                        'Increment progress bar
                                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                                        'Erase old object
                                        oldEObject.Erase()

                                    Next eobjectId

                                    'Stop progress meter
                                    Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                                    'Commit to database
                                    tr.Commit()

                                End Using

                        End Select

                    ' 3D faces offer four targets. Every target starts from the same point list
                    ' read from each face.
                    Case "Face"

                        '-----------------------------------------------------------------------------------
                        'SINGLE FACE OBJECT CONVERSIONS
                        '-----------------------------------------------------------------------------------

                        'Dialog display options
                        'Keep as is!!!

                        'Select object type to convert to
                        Dim promptconversionTpe As PromptKeywordOptions =
                            New PromptKeywordOptions(vbLf & "DS> Convert " +
                            resultSourceObjectType.StringResult + " To:")
                        promptconversionTpe.Keywords.Add("2dpoly")
                        promptconversionTpe.Keywords.Add("3dpoly")
                        promptconversionTpe.Keywords.Add("Extruded")
                        promptconversionTpe.Keywords.Add("Solid")
                        ' The remembered face target is stored under FacOpt, with "Extruded" as
                        ' the fallback.
                        promptconversionTpe.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", strRegHead, "FacOpt", "Extruded")

                        'Get conversion type
                        Dim conversionType As PromptResult =
                            SupExtEditor.ActEdt.GetKeywords(promptconversionTpe)
                        Select Case conversionType.Status
                            Case PromptStatus.OK

                                'Record last selection
                                SupExtRegistry.RegPutValue("ToolPac", strRegHead,
                                    "FacOpt", conversionType.StringResult)

                                'Dialog display options
                                Dim FsFilterList As List(Of TypedValue) = New List(Of TypedValue)
                                ' The "3DFACE" type filter means the cast to Face inside the loop
                                ' matches every selected id.
                                FsFilterList.Add(New TypedValue(CInt(DxfCode.Start), "3DFACE"))
                                Dim FtypeFilter As SelectionFilter = New SelectionFilter(FsFilterList.ToArray)

                                'Select objects with filter
                                Dim FselectionResult As PromptSelectionResult =
                                    SupExtEditor.ActEdt.GetSelection(FtypeFilter)
                                Select Case FselectionResult.Status
                                    Case PromptStatus.OK

                                        'Carry out conversions
                                        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                            Dim btr As BlockTableRecord =
                                                tr.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)

                                            'Build object list from selection set
                                            Dim FobjectIds As ObjectId() = FselectionResult.Value.GetObjectIds
                                            'Start progress meter
                                            Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", FobjectIds.Length)
                                            For Each FobjectId As ObjectId In FobjectIds

                                                'Read in face object
                                                Dim oldFObject As Teigha.DatabaseServices.Face =
                                                    CType(tr.GetObject(FobjectId, OpenMode.ForWrite), Teigha.DatabaseServices.Face)
                                                ' The list is named pts2d but holds 3D points with
                                                ' their Z values. Only the "2dpoly" case flattens
                                                ' it.
                                                Dim pts2d As List(Of Point3d) =
                                                    SupExtFace.UniquePoints(oldFObject)

                                                'Convert based on conversion type selected
                                                Select Case conversionType.StringResult
                                                    ' The points are flattened to Z 0, the polyline is
                                                    ' closed and its elevation is set to 0, so a tilted
                                                    ' face becomes its outline projected onto the XY
                                                    ' plane.
                                                    Case "2dpoly"

                                                        'Draw 2d polyline
                                                        Dim newObject As Polyline = SupExtBlockRec.AddLwPolyline(btr, SupExtPoint3d.Flattened(pts2d, 0.0), Nothing)
                                                        newObject.SetPropertiesFrom(oldFObject)
                                                        newObject.Closed = True
                                                        newObject.Elevation = 0.0
                                                        oldFObject.SwapIdWith(newObject.ObjectId, True, True)

                                                    ' Keeps the face's true corner heights and closes
                                                    ' the polyline back to the first corner.
                                                    Case "3dpoly"

                                                        'Draw 3d polyline
                                                        Dim newObject As Polyline3d = SupExtBlockRec.Add3dPolyline(btr, pts2d)
                                                        newObject.SetPropertiesFrom(oldFObject)
                                                        newObject.Closed = True
                                                        oldFObject.SwapIdWith(newObject.ObjectId, True, True)

                                                    ' This case uses no SwapIdWith. The face is still
                                                    ' erased after the Select Case, so the polylines
                                                    ' appended here get new handles.
                                                    Case "Extruded"

                                                        'Convert outline to polyline and transform to region
                                                        Using newObject As Polyline3d = New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(pts2d), True)
                                                            Dim cs As New DBObjectCollection
                                                            cs.Add(newObject)
                                                            ' Region.CreateFromCurves returns a collection of
                                                            ' regions, and only the first one is used as the
                                                            ' face outline.
                                                            Dim lstRegions = Region.CreateFromCurves(cs)
                                                            Using reg As Region = CType(lstRegions(0), Region)

                                                                'Explode region back to polylines
                                                                Dim pls As DBObjectCollection = SupExtRegion.ToPolylines(reg)
                                                                For Each ent As Entity In pls
                                                                    ent.SetPropertiesFrom(oldFObject)
                                                                    btr.AppendEntity(ent)
                                                                    tr.AddNewlyCreatedDBObject(ent, True)
                                                                Next
                                                            End Using 'end region
                                                        End Using 'end newObject

                                                    Case "Solid"

                                                        'Draw solid
                                                        Dim newObject As Teigha.DatabaseServices.Solid =
                                                            SupExtBlockRec.AddSolid(btr, pts2d)
                                                        ' The solid receives the face's properties and then
                                                        ' takes over its identity before the face object is
                                                        ' erased.
                                                        newObject.SetPropertiesFrom(oldFObject)
                                                        oldFObject.SwapIdWith(newObject.ObjectId, True, True)

                                                End Select

                                                'Increment progress bar
                                                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                                                'Erase old object
                                                oldFObject.Erase()

                                            Next FobjectId

                                            'Stop progress meter
                                            Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                                            'Commit to database
                                            tr.Commit()
                                        End Using

                                End Select

                        End Select

                    ' Lines offer four targets. Only "2dpoly" swaps identities. The other three
                    ' create entities with new handles and erase the line.
                    Case "Line"

                        '-----------------------------------------------------------------------------------
                        'SINGLE LINE OBJECT CONVERSIONS
                        '-----------------------------------------------------------------------------------

                        'Dialog display options
                        'Keep as is!!!

                        'Select conversion type
                        Dim promptconversionTpe As PromptKeywordOptions =
                            New PromptKeywordOptions(vbLf & "DS> Convert " +
                            resultSourceObjectType.StringResult + " To:")
                        promptconversionTpe.Keywords.Add("2dpoly")
                        promptconversionTpe.Keywords.Add("3dpoly")
                        promptconversionTpe.Keywords.Add("Ray")
                        promptconversionTpe.Keywords.Add("Xline")
                        ' The remembered line target is stored under LinOpt, with "Ray" as the
                        ' fallback.
                        promptconversionTpe.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", strRegHead, "LinOpt", "Ray")

                        'Get conversion type
                        Dim conversionType As PromptResult =
                            SupExtEditor.ActEdt.GetKeywords(promptconversionTpe)
                        Select Case conversionType.Status
                            Case PromptStatus.OK

                                'Record last selection
                                SupExtRegistry.RegPutValue("ToolPac", strRegHead,
                                    "LinOpt", conversionType.StringResult)

                                'Dialog display options
                                Dim LsFilterList As List(Of TypedValue) = New List(Of TypedValue)
                                ' The "LINE" type filter means the CType to Line in the loop
                                ' matches every selected id.
                                LsFilterList.Add(New TypedValue(CInt(DxfCode.Start), "LINE"))
                                Dim LtypeFilter As SelectionFilter = New SelectionFilter(LsFilterList.ToArray)

                                'Select objects with filter
                                Dim LselectionResult As PromptSelectionResult =
                                    SupExtEditor.ActEdt.GetSelection(LtypeFilter)
                                Select Case LselectionResult.Status
                                    Case PromptStatus.OK

                                        'Carry out conversions
                                        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                                            'Open block table record for write
                                            Dim btr As BlockTableRecord =
                                                tr.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)

                                            'Start progress meter
                                            Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", LselectionResult.Value.GetObjectIds.Length())
                                            ' GetObjectIds is read again from the same selection
                                            ' value, so this loop visits the ids that were counted
                                            ' for the progress meter.
                                            For Each LobjectId As ObjectId In LselectionResult.Value.GetObjectIds

                                                'Read in line object
                                                Dim oldObject As Line = CType(LobjectId.GetObject(OpenMode.ForWrite), Line)

                                                'Convert based on conversion type selected
                                                Select Case conversionType.StringResult
                                                    Case "2dpoly"

                                                        'Draw 2d polyline
                                                        Dim pts As List(Of Point3d) = New List(Of Point3d)
                                                        pts.Add(oldObject.StartPoint)
                                                        pts.Add(oldObject.EndPoint)
                                                        ' Both points are flattened to the start point's Z.
                                                        ' For example, (0,0,5)–(10,0,8) becomes
                                                        ' (0,0,5)–(10,0,5), so the rise of a sloped line is
                                                        ' lost.
                                                        SupExtPoint3d.Flatten(pts, oldObject.StartPoint.Z)
                                                        Dim newObject As Polyline = SupExtBlockRec.AddLwPolyline(btr, pts, Nothing)
                                                        newObject.SetPropertiesFrom(oldObject)
                                                        oldObject.SwapIdWith(newObject.ObjectId, True, True)

                                                    ' A SimplePoly 3D polyline through the two end
                                                    ' points keeps both Z values. The False argument
                                                    ' leaves it open.
                                                    Case "3dpoly"
                                                        'Draw 3d polyline
                                                        Dim newObject As Polyline3d
                                                        Dim ptsCollection As Point3dCollection = New Point3dCollection
                                                        ptsCollection.Add(oldObject.StartPoint)
                                                        ptsCollection.Add(oldObject.EndPoint)
                                                        newObject = New Polyline3d(Poly3dType.SimplePoly, ptsCollection, False)
                                                        newObject.SetDatabaseDefaults()
                                                        newObject.SetPropertiesFrom(oldObject)
                                                        btr.AppendEntity(newObject)
                                                        tr.AddNewlyCreatedDBObject(newObject, True)
                                                    ' A ray starts at the line's start point and extends
                                                    ' without end through the end point. The part behind
                                                    ' the start point is not drawn.
                                                    Case "Ray"
                                                        'Draw ray
                                                        Dim newObject As Ray = New Ray()
                                                        newObject.SetDatabaseDefaults()
                                                        newObject.SetPropertiesFrom(oldObject)
                                                        newObject.BasePoint = oldObject.StartPoint
                                                        newObject.SecondPoint = oldObject.EndPoint
                                                        btr.AppendEntity(newObject)
                                                        tr.AddNewlyCreatedDBObject(newObject, True)
                                                    ' An Xline passes through both points and extends
                                                    ' without end in both directions.
                                                    Case "Xline"
                                                        'Draw Xline
                                                        Dim newObject As Xline = New Xline()
                                                        newObject.SetDatabaseDefaults()
                                                        newObject.SetPropertiesFrom(oldObject)
                                                        newObject.BasePoint = oldObject.StartPoint
                                                        newObject.SecondPoint = oldObject.EndPoint
                                                        btr.AppendEntity(newObject)
                                                        tr.AddNewlyCreatedDBObject(newObject, True)

                                                End Select

                                                'Erase old object
                                                oldObject.Erase()

                                                'Increment progress bar
                                                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                                            Next LobjectId

                                            'Stop progress meter
                                            Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                                            'Commit to database
                                            tr.Commit()

                                        End Using

                                End Select

                        End Select

                    ' Lightweight polylines offer seven targets. Each target derives its geometry
                    ' from the polyline's point list.
                    Case "Polyline"

                        '-----------------------------------------------------------------------------------
                        'SINGLE POLYLINE OBJECT CONVERSIONS
                        '-----------------------------------------------------------------------------------

                        'Dialog display options
                        'Keep as is!!!

                        'Select conversion type
                        Dim promptconversionTpe As PromptKeywordOptions =
                            New PromptKeywordOptions(vbLf & "DS> Convert " +
                            resultSourceObjectType.StringResult + " To:")
                        ' Capital letters mark the keyword shortcuts typed at the prompt. "sOlid"
                        ' uses O because Spline already claims S, and the same spelling is matched
                        ' in the Case labels and in the erase test below.
                        promptconversionTpe.Keywords.Add("Arc")
                        promptconversionTpe.Keywords.Add("Circle")
                        promptconversionTpe.Keywords.Add("Ellipse")
                        promptconversionTpe.Keywords.Add("Face")
                        promptconversionTpe.Keywords.Add("Mline")
                        promptconversionTpe.Keywords.Add("sOlid")
                        promptconversionTpe.Keywords.Add("Spline")
                        ' The remembered polyline target is stored under PlnOpt, with "Arc" as the
                        ' fallback.
                        promptconversionTpe.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", strRegHead, "PlnOpt", "Arc")

                        'Get conversion type
                        Dim conversionType As PromptResult =
                            SupExtEditor.ActEdt.GetKeywords(promptconversionTpe)
                        Select Case conversionType.Status
                            Case PromptStatus.OK

                                'Record last selection
                                SupExtRegistry.RegPutValue("ToolPac", strRegHead,
                                        "PlnOpt", conversionType.StringResult)

                                'Set up object selection filter
                                Dim lwplsFilterList As List(Of TypedValue) = New List(Of TypedValue)
                                ' The "LWPOLYLINE" type filter selects lightweight polylines only,
                                ' matching the cast to Polyline in the loop.
                                lwplsFilterList.Add(New TypedValue(CInt(DxfCode.Start), "LWPOLYLINE"))
                                Dim plntypeFilter As SelectionFilter = New SelectionFilter(lwplsFilterList.ToArray)

                                'Get object selection
                                Dim plnselectionResult As PromptSelectionResult =
                                    SupExtEditor.ActEdt.GetSelection(plntypeFilter)
                                Select Case plnselectionResult.Status
                                    Case PromptStatus.OK

                                        'Get polyline points
                                        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                            Dim btr As BlockTableRecord =
                                                tr.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)

                                            'Start progress meter
                                            Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", plnselectionResult.Value.GetObjectIds.Length)

                                            'Establish new path for processing
                                            For Each lwPolyObjectId As ObjectId In plnselectionResult.Value.GetObjectIds
                                                Dim lwpolypath As Polyline =
                                                        CType(lwPolyObjectId.GetObject(OpenMode.ForWrite), Polyline)
                                                ' pts is built once per polyline and shared by every
                                                ' target case. The erase test after the Select Case
                                                ' also reads its count.
                                                Dim pts As List(Of Point3d) = SupExtEntity.Points(lwpolypath, -1.0)

                                                Select Case conversionType.StringResult

                                                    'Arc
                                                    Case "Arc"
                                                        ' The points are flattened to Z 0 before the arc is
                                                        ' fitted, so the resulting arc lies in the XY plane.
                                                        pts = SupExtPoint3d.Flattened(pts, 0.0)
                                                        Dim startpt As Point3d = pts.Item(0)
                                                        ' Integer division picks the middle index. For
                                                        ' example, 5 points give index 2, and 4 points also
                                                        ' give index 2. Two points have no middle one, so the
                                                        ' point halfway along the polyline is taken instead.
                                                        Dim midpt As Point3d = If(pts.Count = 2,
                                                            SupExtPoint3d.Flattened(lwpolypath.GetPointAtDist(lwpolypath.Length / 2), 0.0),
                                                            pts.Item(pts.Count \ 2))
                                                        Dim endpt As Point3d = pts.Item(pts.Count - 1)
                                                        ' The arc is fitted through the first, middle and
                                                        ' last points, so any vertices between them are
                                                        ' ignored.
                                                        Dim newarc As CircularArc3d =
                                                            New CircularArc3d(startpt, midpt, endpt)
                                                        ' SupExtCircularArc.ToArc returns a database Arc,
                                                        ' which is then appended and registered with tr here
                                                        ' before the swap.
                                                        Dim arc As Teigha.DatabaseServices.Arc =
                                                            SupExtCircularArc.ToArc(newarc)
                                                        arc.SetPropertiesFrom(lwpolypath)
                                                        btr.AppendEntity(arc)
                                                        tr.AddNewlyCreatedDBObject(arc, True)
                                                        ' The arc takes over the polyline's identity, and
                                                        ' the polyline object is erased after the Select
                                                        ' Case.
                                                        lwpolypath.SwapIdWith(arc.ObjectId, True, True)

                                                    Case "3dpoly"

                                                    'Circle
                                                    Case "Circle"
                                                        ' Only the center and radius of the fitted arc are
                                                        ' kept. The circle therefore passes through the
                                                        ' first, middle and last flattened points, or for two
                                                        ' points through the point halfway along the polyline.
                                                        pts = SupExtPoint3d.Flattened(pts, 0.0)
                                                        Dim newA As CircularArc3d =
                                                            New CircularArc3d(pts.Item(0),
                                                            If(pts.Count = 2, SupExtPoint3d.Flattened(lwpolypath.GetPointAtDist(lwpolypath.Length / 2), 0.0), pts.Item(pts.Count \ 2)),
                                                            pts.Item(pts.Count - 1))
                                                        ' Only the fitted center and radius are used, so
                                                        ' AddCircle builds a full circle whatever the
                                                        ' polyline's extent was.
                                                        Dim circle As Teigha.DatabaseServices.Circle =
                                                            SupExtBlockRec.AddCircle(btr, newA.Center, newA.Radius)
                                                        circle.SetPropertiesFrom(lwpolypath)
                                                        lwpolypath.SwapIdWith(circle.ObjectId, True, True)

                                                    Case "Ellipse"
                                                        ' The ellipse is centered on the centroid of the
                                                        ' polyline points, computed with the Standard
                                                        ' method. These points are not flattened first.
                                                        Dim ellcenterpt As Point3d =
                                                            SupExtPoint3d.Centroid(pts, SupExtPoint3d.CentroidMethod.Standard)
                                                        ' The sentinels guarantee that the first point sets
                                                        ' both the nearest and the farthest distance.
                                                        Dim maxdist As Double = Double.MinValue
                                                        Dim mindist As Double = Double.MaxValue
                                                        Dim farthestpt, closestpt As Point3d
                                                        ' One pass finds both the vertex nearest to the
                                                        ' centroid and the vertex farthest from it. When
                                                        ' distances tie, the earlier point is kept because
                                                        ' the comparisons are strict.
                                                        For Each pt As Point3d In pts
                                                            Dim aboutdist As Double = SupExtPoint3d.DistanceTo(ellcenterpt, pt, False)
                                                            If aboutdist < mindist Then
                                                                closestpt = pt
                                                                mindist = aboutdist
                                                            End If
                                                            If aboutdist > maxdist Then
                                                                farthestpt = pt
                                                                maxdist = aboutdist
                                                            End If
                                                        Next
                                                        ' The major axis points from the centroid to the
                                                        ' farthest vertex, so its direction follows that
                                                        ' vertex.
                                                        Dim majoraxis As Vector3d = ellcenterpt.GetVectorTo(farthestpt)
                                                        Dim majordist As Double = ellcenterpt.DistanceTo(farthestpt)
                                                        ' The radius ratio is the nearest distance over the
                                                        ' farthest. For example, 4 and 10 give 0.4, so the
                                                        ' minor radius is 40% of the major.
                                                        Dim ratio As Double =
                                                            SupGenDouble.DivideBy(mindist, majordist)
                                                        Dim newellipse As Teigha.DatabaseServices.Ellipse =
                                                            SupExtBlockRec.AddEllipse(btr, ellcenterpt, majoraxis, ratio)
                                                        newellipse.SetPropertiesFrom(lwpolypath)
                                                        lwpolypath.SwapIdWith(newellipse.ObjectId, True, True)
                                                    'Face
                                                    Case "Face"
                                                        Dim polyface As Teigha.DatabaseServices.Face
                                                        ' Fewer than four points create no face, and the
                                                        ' erase test below then keeps the polyline. With
                                                        ' more than four points, only the first four become
                                                        ' corners.
                                                        If pts.Count >= 4 Then
                                                            polyface =
                                                           SupExtBlockRec.AddFace(btr, pts(0), pts(1), pts(2), pts(3))
                                                            polyface.SetPropertiesFrom(lwpolypath)
                                                            lwpolypath.SwapIdWith(polyface.ObjectId, True, True)
                                                        End If

                                                    Case "Mline"
                                                        Dim mline As Mline = SupExtBlockRec.AddMline(btr, pts)
                                                        mline.SetPropertiesFrom(lwpolypath)
                                                        ' A positive constant width becomes the mline scale.
                                                        ' With zero width the scale set by AddMline stays.
                                                        If lwpolypath.ConstantWidth > 0.0 Then
                                                            mline.Scale = lwpolypath.ConstantWidth
                                                        End If
                                                        lwpolypath.SwapIdWith(mline.ObjectId, True, True)
                                                    Case "sOlid"
                                                        ' As with Face, a polyline with fewer than four
                                                        ' points gets no solid and is not erased.
                                                        If pts.Count >= 4 Then
                                                            Dim solid As Teigha.DatabaseServices.Solid = SupExtBlockRec.AddSolid(btr, pts)
                                                            solid.SetPropertiesFrom(lwpolypath)
                                                            lwpolypath.SwapIdWith(solid.ObjectId, True, True)
                                                        End If
                                                    Case "Spline"
                                                        ' The spline is built through the polyline's point
                                                        ' list and then takes over the polyline's identity.
                                                        Dim spline As Spline = SupExtBlockRec.AddSpline(btr, pts)
                                                        spline.SetPropertiesFrom(lwpolypath)
                                                        lwpolypath.SwapIdWith(spline.ObjectId, True, True)
                                                End Select

                                                'Erase old object
                                                If Not ((conversionType.StringResult = "Face" OrElse conversionType.StringResult = "sOlid") AndAlso pts.Count < 4) Then
                                                    lwpolypath.Erase()
                                                End If

                                                'Increment progress bar
                                                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                            Next

                                            'Stop progress meter
                                            Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                                            'Commit to database
                                            tr.Commit()
                                        End Using

                                End Select

                        End Select

                    ' Splines offer two targets, and a vertex interval prompt follows the
                    ' selection.
                    Case "Spline"

                        '-----------------------------------------------------------------------------------
                        'SINGLE SPLINE OBJECT CONVERSIONS
                        '-----------------------------------------------------------------------------------

                        'Dialog display options
                        'Keep as is!!!

                        'Select conversion type
                        Dim promptconversionTpe As PromptKeywordOptions =
                            New PromptKeywordOptions(vbLf & "DS> Convert " +
                            resultSourceObjectType.StringResult + " To:")
                        promptconversionTpe.Keywords.Add("Mline")
                        promptconversionTpe.Keywords.Add("Polyline")
                        ' The remembered spline target is stored under SplOpt, with "Mline" as the
                        ' fallback.
                        promptconversionTpe.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", strRegHead, "SplOpt", "Mline")

                        'Get conversion type
                        Dim conversionType As PromptResult =
                            SupExtEditor.ActEdt.GetKeywords(promptconversionTpe)
                        Select Case conversionType.Status
                            Case PromptStatus.OK

                                'Record last selection
                                SupExtRegistry.RegPutValue("ToolPac", strRegHead,
                                    "SplOpt", conversionType.StringResult)

                                'Set up object selection filter
                                Dim SsFilterList As List(Of TypedValue) = New List(Of TypedValue)
                                ' The "SPLINE" type filter means the CType to Spline in the loop
                                ' matches every selected id.
                                SsFilterList.Add(New TypedValue(CInt(DxfCode.Start), "SPLINE"))
                                Dim StypeFilter As SelectionFilter = New SelectionFilter(SsFilterList.ToArray)

                                'Get object selection
                                Dim SselectionResult As PromptSelectionResult =
                                    SupExtEditor.ActEdt.GetSelection(StypeFilter)
                                Select Case SselectionResult.Status
                                    Case PromptStatus.OK

                                        'Get vertex spacing
                                        Dim VdistanceOpts As PromptDistanceOptions =
                                            New PromptDistanceOptions(vbLf & "DS> Vertex Interval (0.0 for Control Points)")
                                        ' Zero is allowed and negative values are refused. Zero
                                        ' chooses the control-point mode, as the prompt text says.
                                        VdistanceOpts.AllowZero = True
                                        VdistanceOpts.AllowNegative = False
                                        ' The last interval, stored under SplInt, is offered as
                                        ' the default, falling back to 0.0.
                                        VdistanceOpts.DefaultValue = SupExtRegistry.RegGetValue("ToolPac", strRegHead, "SplInt", 0.0)
                                        ' With Only2d set, a distance picked by two points on
                                        ' screen ignores their Z difference.
                                        VdistanceOpts.Only2d = True
                                        Dim Vdistance As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(VdistanceOpts)
                                        Select Case Vdistance.Status
                                            Case PromptStatus.OK

                                                'Record last selection
                                                SupExtRegistry.RegPutValue("ToolPac", strRegHead, "SplInt", Vdistance.Value)

                                                'Carry out conversions
                                                Using tr As Transaction =
                                                    SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                                    Dim btr As BlockTableRecord =
                                                        tr.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)

                                                    'Build object list from selection set
                                                    Dim sids = New List(Of ObjectId)(SselectionResult.Value.GetObjectIds())

                                                    'Start progress meter
                                                    Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", sids.Count())
                                                    For Each sobjectId As ObjectId In sids

                                                        'Read in spline object
                                                        Dim pts As List(Of Point3d) = New List(Of Point3d)
                                                        ' The two True arguments open the spline even if it
                                                        ' is erased and even if it sits on a locked layer.
                                                        Dim oldObject As Spline = CType(sobjectId.GetObject(OpenMode.ForWrite, True, True), Spline)
                                                        ' An interval of exactly 0 takes the points from
                                                        ' SupExtEntity.GetPoints. Any positive interval
                                                        ' passes that value to SupExtEntity.Points.
                                                        If Vdistance.Value = 0 Then
                                                            pts = SupExtEntity.GetPoints(oldObject)
                                                        Else
                                                            pts = SupExtEntity.Points(oldObject, Vdistance.Value)
                                                        End If
                                                        Select Case conversionType.StringResult

                                                            'Mline conversion
                                                            Case "Mline"
                                                                ' The mline runs through the chosen points and then
                                                                ' takes over the spline's identity.
                                                                Dim newObject As Mline = SupExtBlockRec.AddMline(btr, pts)
                                                                newObject.SetPropertiesFrom(oldObject)
                                                                oldObject.SwapIdWith(newObject.ObjectId, True, True)

                                                            'Polyline conversion
                                                            Case "Polyline"
                                                                ' The lightweight polyline gets the spline's
                                                                ' properties and identity. The spline object is
                                                                ' erased after the progress bump.
                                                                Dim newObject As Polyline = SupExtBlockRec.AddLwPolyline(btr, pts, Nothing)
                                                                newObject.SetPropertiesFrom(oldObject)
                                                                oldObject.SwapIdWith(newObject.ObjectId, True, True)

                                                        End Select

                                                        'Increment progress bar
                                                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                                                        'Erase old object
                                                        oldObject.Erase()

                                                    Next sobjectId

                                                    'Stop progress meter
                                                    Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                                                    'Commit to database
                                                    tr.Commit()

                                                End Using

                                        End Select

                                End Select

                        End Select

                End Select

        End Select

    End Sub

End Module
#Disable Warning IDE1006 ' Naming Styles
#Enable Warning IDE1006 ' Naming Styles
