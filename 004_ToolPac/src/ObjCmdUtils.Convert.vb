' Implements an interactive command that turns selected drawing entities of one type into another
' type in the current space. The user picks a source type and then, for every type except Ellipse,
' a target type. Each answer is read from and written back to the ToolPac registry area under
' ObjCnvTyp, so the last choice becomes the next default. Converting an arc to a 3D polyline works
' on one picked arc with elevation prompts; every other path filters a multiple selection by DXF
' type name and loops over it inside one transaction with a progress meter. In each loop the new
' entity is added to the current space, many paths copy properties and swap object ids so the
' replacement takes over the original's identity, and the source is erased before the commit.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Runtime.InteropServices


Partial Public Module ObjCmdUtils

    ''' <summary>
    ''' Entry point of the conversion command. Prompts run in a fixed order: source type, target
    ''' type, selection, then any extra values. Only then is a transaction opened, except for the
    ''' single-arc 3D polyline path. A cancel at any of these earlier stages exits before the
    ''' drawing is touched.
    ''' </summary>
    Public Sub Convert()

        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' Registry subkey shared by every remembered answer in this command; the value names
        ' PriOpt, ArcOpt, CirOpt, FacOpt, LinOpt, PlnOpt, SplOpt and SplInt keep the last answer
        ' of each prompt apart.
        Dim strKey As String = "ObjCnvTyp"
        Dim kwoTypFm As New PromptKeywordOptions(vbCrLf & "DS> Source Object Type:") : With kwoTypFm
            .Keywords.Add("Arc")
            .Keywords.Add("Circle")
            .Keywords.Add("Ellipse")
            .Keywords.Add("Face")
            .Keywords.Add("Line")
            .Keywords.Add("Polyline")
            .Keywords.Add("Spline")
            ' The last source type picked becomes the default, falling back to Arc when nothing is
            ' stored yet, so pressing Enter repeats the previous conversion.
            .Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", strKey, "PriOpt", "Arc")
        End With

        ' Esc or any other non-OK status ends the command here, before the choice is stored.
        Dim keyTypFm As PromptResult = SupExtEditor.ActEdt.GetKeywords(kwoTypFm) : If keyTypFm.Status <> PromptStatus.OK Then Exit Sub
        ' Saved right after a valid answer and before any selection, so the choice is remembered
        ' even if a later prompt is cancelled.
        SupExtRegistry.RegPutValue("ToolPac", strKey, "PriOpt", keyTypFm.StringResult)
        ' Each branch matches the exact keyword text, so the spelling in a Case must stay
        ' identical to the keyword added to the options.
        Select Case keyTypFm.StringResult
            Case "Arc"

                Dim kwoConvTo As New PromptKeywordOptions(vbCrLf & "DS> Convert " & keyTypFm.StringResult & " To:") : With kwoConvTo
                    .Keywords.Add("2dpoly")
                    .Keywords.Add("3dpoly")
                    .Keywords.Add("Circle")
                    .Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", strKey, "ArcOpt", "Circle")
                End With

                ' The answer is stored only on OK; it is then kept even if the selection or a
                ' later value prompt is cancelled.
                Dim kwrConvrTo As PromptResult = SupExtEditor.ActEdt.GetKeywords(kwoConvTo) : If kwrConvrTo.Status <> PromptStatus.OK Then Exit Sub
                SupExtRegistry.RegPutValue("ToolPac", strKey, "ArcOpt", kwrConvrTo.StringResult)
                Select Case kwrConvrTo.StringResult
                    ' This target works on a single picked arc, because each arc gets its own
                    ' begin and end elevations and its own direction choice.
                    Case "3dpoly"
                        Dim peoArcObj As New PromptEntityOptions(vbCrLf & "DS> Select Arc Object:") : With peoArcObj
                            .SetRejectMessage(vbCrLf & "Select only supported objects !!!")
                            ' True asks for an exact Arc class match; any other pick shows the
                            ' reject message and the pick is asked again.
                            .AddAllowedClass(GetType(Arc), True)
                        End With
                        Dim perArcObj As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(peoArcObj) : If perArcObj.Status <> PromptStatus.OK Then Exit Sub
                        ' Removes temporary markers left on screen before new ones are drawn for
                        ' this arc.
                        Call SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                        ' The middle ordinate is passed to CircularArc3d.Points below, which uses
                        ' it to sample the arc into vertices; 0.05 is used when the user just
                        ' presses Enter.
                        Dim pdoMoOrd As New PromptDoubleOptions(vbCrLf & "DS> Middle Ordinate:") : pdoMoOrd.DefaultValue = 0.05
                        Dim pdrMoOrd As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pdoMoOrd) : If pdrMoOrd.Status <> PromptStatus.OK Then Exit Sub
                        ' This transaction stays open across the elevation and direction prompts.
                        ' If any of them is cancelled, the nested If blocks are skipped, and the
                        ' commit below saves no change.
                        Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            ' The current space is opened for write because every new entity in
                            ' this command is appended to it.
                            Dim acOwnBlkRec As BlockTableRecord = CType(acTrans.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                            Dim arcArcObj As Arc = CType(acTrans.GetObject(perArcObj.ObjectId, OpenMode.ForWrite), Arc)
                            ' The square marks the arc's start point so the user knows which end
                            ' the begin elevation applies to; the triangle drawn next marks the
                            ' end point for the ending elevation.
                            Call SupExtEditor.DrawSquare(SupExtEditor.ActEdt, arcArcObj.StartPoint, 10)
                            Dim pdoBegElv As New PromptDoubleOptions(vbCrLf & "DS> Begin Elevation:")
                            Dim pdrBegElv As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pdoBegElv)
                            If pdrBegElv.Status = PromptStatus.OK Then
                                Call SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, arcArcObj.EndPoint, 10)
                                Dim pdoEndElv As New PromptDoubleOptions(vbCrLf & "DS> Ending Elevation:")
                                Dim pdrEndElv As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pdoEndElv)
                                If pdrEndElv.Status = PromptStatus.OK Then
                                    Dim kwoRevDir As New PromptKeywordOptions(vbCrLf & "DS> Reverse Direction:")
                                    kwoRevDir.Keywords.Add("Yes")
                                    kwoRevDir.Keywords.Add("No")
                                    kwoRevDir.Keywords.Default = "No"
                                    Dim kwrRevDir As PromptResult = SupExtEditor.ActEdt.GetKeywords(kwoRevDir)
                                    If kwrRevDir.Status = PromptStatus.OK Then
                                        Dim p3dSttPnt As Point3d = arcArcObj.StartPoint : Call p3dSttPnt.SetElevAbsolute(pdrBegElv.Value)
                                        Dim p3dEndPnt As Point3d = arcArcObj.EndPoint : Call p3dEndPnt.SetElevAbsolute(pdrEndElv.Value)
                                        ' The mid point takes the mean of the start and end Z
                                        ' values, for example 100 and 110 give 105, so the
                                        ' three-point arc rebuilt below rises evenly from start to
                                        ' end.
                                        Dim p3dMidPnt As Point3d = arcArcObj.MidPoint : Call p3dMidPnt.SetElevAbsolute(SupGenDouble.MultiplyBy(SupGenDouble.Add(p3dSttPnt.Z, p3dEndPnt.Z), 0.5))
                                        ' A CircularArc3d is built through the start, middle and
                                        ' end points, then sampled at the given middle ordinate to
                                        ' supply the inner vertices.
                                        Dim p3lPnt3ds As List(Of Point3d) = (New CircularArc3d(p3dSttPnt, p3dMidPnt, p3dEndPnt)).Points(pdrMoOrd.Value)
                                        Dim p3lPntsF As New List(Of Point3d) : With p3lPntsF
                                            ' Start and end are added explicitly around the
                                            ' sampled points; answering Yes reverses the whole
                                            ' list so the polyline runs from the arc's end back to
                                            ' its start.
                                            .Add(p3dSttPnt) : .AddRange(p3lPnt3ds.ToArray) : .Add(p3dEndPnt) : If kwrRevDir.StringResult = "Yes" Then .Reverse()
                                        End With
                                        ' The new 3D polyline takes the arc's properties. Through
                                        ' SwapIdWith, with Xdata and extension dictionary swapped
                                        ' too, it also takes the arc's object id, so references to
                                        ' the arc now reach the polyline. The object erased
                                        ' afterwards holds the old arc geometry.
                                        Dim acPolyObj As Polyline3d = acOwnBlkRec.Add3dPolyline(p3lPntsF) : acPolyObj.SetPropertiesFrom(arcArcObj) : arcArcObj.SwapIdWith(acPolyObj.ObjectId, True, True) : arcArcObj.Erase()
                                    End If
                                End If
                            End If
                            ' The commit runs whether or not the nested prompts were answered, and
                            ' the markers are cleared afterwards in every case.
                            acTrans.Commit() : Call SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                        End Using

                    Case Else
                        ' 2dpoly and Circle act on a multiple selection; the DXF start code ARC
                        ' limits the picks to arcs.
                        Dim flrObjLst As New List(Of TypedValue) : flrObjLst.Add(New TypedValue(DxfCode.Start, "ARC"))
                        Dim sfrObjFtr As New SelectionFilter(flrObjLst.ToArray)
                        ' An empty or cancelled selection exits before any transaction is opened.
                        Dim sprObjSls As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sfrObjFtr) : If sprObjSls.Status <> PromptStatus.OK Then Exit Sub
                        Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim acOwnBlkRec As BlockTableRecord = CType(acTrans.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                            ' The progress meter is sized to the number of selected arcs and is
                            ' bumped once per processed arc.
                            Dim arcObjLst As New List(Of ObjectId) : arcObjLst = sprObjSls.Value.GetObjectIds.ToList : Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", arcObjLst.Count)
                            For Each arcObjId As ObjectId In arcObjLst
                                Dim arcObjAc As Arc = CType(acTrans.GetObject(arcObjId, OpenMode.ForWrite), Arc)
                                Select Case kwrConvrTo.StringResult
                                    Case "2dpoly"
                                        ' The bulge uses the arc's included angle, measured
                                        ' counterclockwise from the start angle to the end angle.
                                        ' When the end angle is smaller, the sweep crosses angle
                                        ' zero: start 3π/2 and end π/2 give (2π − 3π/2) + π/2 = π.
                                        Dim bulge As Double = 0.0 : If arcObjAc.EndAngle > arcObjAc.StartAngle Then
                                            bulge = arcObjAc.EndAngle - arcObjAc.StartAngle
                                        Else
                                            bulge = (2 * Math.PI - arcObjAc.StartAngle) + arcObjAc.EndAngle
                                        End If
                                        ' The bulge is the tangent of a quarter of the included
                                        ' angle: π/2 gives tan(π/8) ≈ 0.414, and π gives tan(π/4)
                                        ' = 1, a half circle. It sits on the first vertex because
                                        ' it describes the segment that starts there.
                                        Dim value As Double = Math.Tan(bulge * 0.25)

                                        Using polyline As Polyline = New Polyline(2) : polyline.SetDatabaseDefaults()
                                            ' To2D drops Z, so the vertices hold X and Y only; the
                                            ' Elevation set below restores the height from the
                                            ' start point.
                                            polyline.AddVertexAt(0, arcObjAc.StartPoint.To2D(), value, 0, 0)
                                            polyline.AddVertexAt(1, arcObjAc.EndPoint.To2D(), 0, 0, 0)
                                            ' Only layer and color are copied here, not the full
                                            ' property set. No id swap takes place, so the
                                            ' polyline gets a new id.
                                            polyline.Elevation = arcObjAc.StartPoint.Z : polyline.Layer = arcObjAc.Layer : polyline.Color = arcObjAc.Color
                                            ' Appending to the owner and registering with the
                                            ' transaction makes the polyline part of the database
                                            ' when the transaction commits.
                                            acOwnBlkRec.AppendEntity(polyline) : acTrans.AddNewlyCreatedDBObject(polyline, True)
                                        End Using

                                    Case "Circle"
                                        ' Reusing the arc's center, normal and radius gives the
                                        ' full circle the arc lies on; properties are copied one
                                        ' at a time instead of through SetPropertiesFrom.
                                        Using circle As Circle = New Circle(arcObjAc.Center, arcObjAc.Normal, arcObjAc.Radius) : circle.SetDatabaseDefaults()
                                            circle.LayerId = arcObjAc.LayerId : circle.Color = arcObjAc.Color : circle.LinetypeId = arcObjAc.LinetypeId : circle.Thickness = arcObjAc.Thickness
                                            acOwnBlkRec.AppendEntity(circle) : acTrans.AddNewlyCreatedDBObject(circle, True)
                                        End Using

                                End Select
                                ' The source arc is erased whichever target was built, and the new
                                ' entity keeps its own fresh id.
                                arcObjAc.Erase() : Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                            Next : Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt) : acTrans.Commit()
                        End Using
                End Select

            Case "Circle"

                Dim kwoConvTo As New PromptKeywordOptions(vbCrLf & "DS> Convert " & keyTypFm.StringResult & " To:") : With kwoConvTo
                    .Keywords.Add("Ellipse")
                    .Keywords.Add("Polyline")
                    .Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", strKey, "CirOpt", "Polyline")
                End With

                Dim kwrConvrTo As PromptResult = SupExtEditor.ActEdt.GetKeywords(kwoConvTo) : If kwrConvrTo.Status <> PromptStatus.OK Then Exit Sub
                SupExtRegistry.RegPutValue("ToolPac", strKey, "CirOpt", kwrConvrTo.StringResult)
                ' The DXF start code CIRCLE limits the selection to circles.
                Dim flrObjLst As New List(Of TypedValue) : flrObjLst.Add(New TypedValue(DxfCode.Start, "CIRCLE"))
                Dim sfrObjFtr As New SelectionFilter(flrObjLst.ToArray)
                Dim sprObjSls As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sfrObjFtr) : If sprObjSls.Status <> PromptStatus.OK Then Exit Sub
                Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim acOwnBlkRec As BlockTableRecord = CType(acTrans.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    Dim cirObjLst() As ObjectId = sprObjSls.Value.GetObjectIds : Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", cirObjLst.Length)
                    For Each cirObjId As ObjectId In cirObjLst
                        Dim cirObjAc As Circle = CType(acTrans.GetObject(cirObjId, OpenMode.ForWrite), Circle)
                        Select Case kwrConvrTo.StringResult
                            Case "Ellipse"
                                ' The major axis vector runs along X with length equal to the
                                ' radius; for example, radius 5 gives (5, 0, 0). With ratio 1 and
                                ' parameters 0 to 2π, this makes a closed ellipse of the circle's
                                ' exact shape.
                                Dim v3dMaxisVc As New Vector3d(cirObjAc.Radius, 0.0, 0.0)
                                Using ellipse As Ellipse = New Ellipse(cirObjAc.Center, cirObjAc.Normal, v3dMaxisVc, 1, 0, 2 * Math.PI) : ellipse.SetDatabaseDefaults()
                                    ellipse.LayerId = cirObjAc.LayerId : ellipse.Color = cirObjAc.Color : ellipse.LinetypeId = cirObjAc.LinetypeId
                                    acOwnBlkRec.AppendEntity(ellipse) : acTrans.AddNewlyCreatedDBObject(ellipse, True)
                                End Using
                            Case "Polyline"
                                ' 2π/8 is π/4, whose tangent is 1, the bulge of a half circle; two
                                ' such segments close into the full circle.
                                Dim value As Double = Math.Tan((2 * Math.PI) / 8)
                                Using polyline As Polyline = New Polyline(2) : polyline.SetDatabaseDefaults()
                                    ' The first vertex is the bottom of the circle. The next
                                    ' AddVertexAt also inserts at index 0 and pushes it to index
                                    ' 1, so the order ends as top, then bottom.
                                    polyline.AddVertexAt(0, New Point2d(cirObjAc.Center.X, cirObjAc.Center.Y - cirObjAc.Radius), value, 0, 0)
                                    polyline.AddVertexAt(0, New Point2d(cirObjAc.Center.X, cirObjAc.Center.Y + cirObjAc.Radius), value, 0, 0)
                                    ' Closed adds the second half circle from the bottom back to
                                    ' the top; the elevation comes from the center's Z.
                                    polyline.Closed = True : polyline.Elevation = cirObjAc.Center.Z : polyline.Layer = cirObjAc.Layer : polyline.Color = cirObjAc.Color
                                    acOwnBlkRec.AppendEntity(polyline) : acTrans.AddNewlyCreatedDBObject(polyline, True)
                                End Using
                        End Select
                        ' The circle is erased for both targets; neither swaps ids, so the new
                        ' entity is a new object.
                        cirObjAc.Erase() : Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    Next : Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt) : acTrans.Commit()
                End Using

            ' Ellipse has only one target, so no second keyword prompt appears and no target
            ' choice is stored.
            Case "Ellipse"

                Dim flrObjLst As New List(Of TypedValue) : flrObjLst.Add(New TypedValue(DxfCode.Start, "ELLIPSE"))
                Dim sfrObjFtr As New SelectionFilter(flrObjLst.ToArray)
                Dim sprObjSls As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sfrObjFtr) : If sprObjSls.Status <> PromptStatus.OK Then Exit Sub
                Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim acOwnBlkRec As BlockTableRecord = CType(acTrans.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    Dim elpObjLst As New List(Of ObjectId) : elpObjLst = sprObjSls.Value.GetObjectIds.ToList : Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", elpObjLst.Count)
                    For Each elpObjId As ObjectId In elpObjLst
                        ' GetObject on the id itself works through the top transaction, which here
                        ' is acTrans.
                        Dim elpObjAc As Ellipse = elpObjId.GetObject(OpenMode.ForWrite)
                        ' The Points extension supplies the vertices that AddLwPolyline strings
                        ' into the new polyline.
                        Dim plnObjPnt As List(Of Point3d) = elpObjAc.Points
                        Dim acPolyObj As Polyline = acOwnBlkRec.AddLwPolyline(plnObjPnt) : acPolyObj.SetPropertiesFrom(elpObjAc)

                        ' Only a full ellipse gives a closed polyline: start angle exactly 0 and
                        ' end angle within 1e-8 of 2π. An elliptical arc stays open.
                        If (elpObjAc.StartAngle = 0 And SupGenDouble.FuzzEqual(elpObjAc.EndAngle, (2 * Math.PI), 0.00000001)) Then acPolyObj.Closed = True

                        ' The polyline takes over the ellipse's id before the old geometry is
                        ' erased; the progress bump comes first here.
                        elpObjAc.SwapIdWith(acPolyObj.ObjectId, True, True) : Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt) : elpObjAc.Erase()
                    Next : Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt) : acTrans.Commit()
                End Using

            Case "Face"
                Dim kwoConvTo As New PromptKeywordOptions(vbCrLf & "DS> Convert " & keyTypFm.StringResult & " To:") : With kwoConvTo
                    .Keywords.Add("2dpoly")
                    .Keywords.Add("3dpoly")
                    .Keywords.Add("Extruded")
                    .Keywords.Add("Solid")
                    .Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", strKey, "FacOpt", "Extruded")
                End With

                Dim kwrConvrTo As PromptResult = SupExtEditor.ActEdt.GetKeywords(kwoConvTo) : If kwrConvrTo.Status <> PromptStatus.OK Then Exit Sub
                SupExtRegistry.RegPutValue("ToolPac", strKey, "FacOpt", kwrConvrTo.StringResult)
                ' The DXF name 3DFACE limits the selection to Face entities.
                Dim flrObjLst As New List(Of TypedValue) : flrObjLst.Add(New TypedValue(DxfCode.Start, "3DFACE"))
                Dim sfrObjFtr As New SelectionFilter(flrObjLst.ToArray)
                Dim sprObjSls As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sfrObjFtr) : If sprObjSls.Status <> PromptStatus.OK Then Exit Sub
                Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim acOwnBlkRec As BlockTableRecord = CType(acTrans.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    Dim fceObjLst() As ObjectId = sprObjSls.Value.GetObjectIds : Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", fceObjLst.Length)
                    For Each fceObjId As ObjectId In fceObjLst
                        Dim fceObjAc As Face = CType(acTrans.GetObject(fceObjId, OpenMode.ForWrite), Face)
                        ' All four targets are built from the point list that UniquePoints returns
                        ' for the face.
                        Dim p3lUnqPnts As List(Of Point3d) = fceObjAc.UniquePoints
                        Select Case kwrConvrTo.StringResult
                            Case "2dpoly"
                                ' Points are flattened to Z 0 and the elevation is set to 0, so
                                ' the closed outline lies at zero height; it then takes the face's
                                ' id.
                                Dim acPolyObj As Polyline = acOwnBlkRec.AddLwPolyline((p3lUnqPnts.Flattened(0))) : acPolyObj.SetPropertiesFrom(fceObjAc) : acPolyObj.Closed = True : acPolyObj.Elevation = 0.0 : fceObjAc.SwapIdWith(acPolyObj.ObjectId, True, True)
                            Case "3dpoly"
                                ' The 3D polyline keeps the face's Z values, is closed, and takes
                                ' the face's id.
                                Dim acPolyObj As Polyline3d = acOwnBlkRec.Add3dPolyline((p3lUnqPnts)) : acPolyObj.SetPropertiesFrom(fceObjAc) : acPolyObj.Closed = True : fceObjAc.SwapIdWith(acPolyObj.ObjectId, True, True)
                            Case "Extruded"
                                ' The temporary closed 3D polyline and the region made from it are
                                ' never added to the database; Using disposes both once the
                                ' region's outlines have been copied out.
                                Using acPolyObj As Polyline3d = New Polyline3d(Poly3dType.SimplePoly, p3lUnqPnts.ToCollection, True)
                                    Dim dbObjCol As New DBObjectCollection : dbObjCol.Add(acPolyObj)
                                    ' Only the first region returned by CreateFromCurves is used.
                                    Using acRgnObj As Region = CType(Region.CreateFromCurves(dbObjCol)(0), Region)
                                        Dim dbObjCll As DBObjectCollection = acRgnObj.ToPolylines
                                        ' Each entity from ToPolylines gets the face's properties
                                        ' and is added to the current space; nothing swaps ids
                                        ' here, so the face's id is not carried over.
                                        For Each acEntObj As Entity In dbObjCll
                                            acEntObj.SetPropertiesFrom(fceObjAc) : acOwnBlkRec.AppendEntity(acEntObj) : acTrans.AddNewlyCreatedDBObject(acEntObj, True)
                                        Next
                                    End Using

                                End Using

                            Case "Solid"
                                ' AddSolid builds the solid from the same point list, and the
                                ' solid takes the face's id.
                                Dim solidAc As Solid = acOwnBlkRec.AddSolid((p3lUnqPnts)) : solidAc.SetPropertiesFrom(fceObjAc) : fceObjAc.SwapIdWith(solidAc.ObjectId, True, True)
                        End Select
                        ' The progress meter is bumped before the erase; the face is erased for
                        ' every target.
                        Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt) : fceObjAc.Erase()
                    Next : Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt) : acTrans.Commit()
                End Using

            Case "Line"
                Dim kwoConvTo As New PromptKeywordOptions(vbCrLf & "DS> Convert " & keyTypFm.StringResult & " To:") : With kwoConvTo
                    .Keywords.Add("2dpoly")
                    .Keywords.Add("3dpoly")
                    .Keywords.Add("Ray")
                    .Keywords.Add("Xline")
                    .Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", strKey, "LinOpt", "Ray")
                End With

                Dim kwrConvrTo As PromptResult = SupExtEditor.ActEdt.GetKeywords(kwoConvTo) : If kwrConvrTo.Status <> PromptStatus.OK Then Exit Sub
                SupExtRegistry.RegPutValue("ToolPac", strKey, "LinOpt", kwrConvrTo.StringResult)
                ' The DXF name LINE limits the selection to lines.
                Dim flrObjLst As New List(Of TypedValue) : flrObjLst.Add(New TypedValue(DxfCode.Start, "LINE"))
                Dim sfrObjFtr As New SelectionFilter(flrObjLst.ToArray)
                Dim sprObjSls As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sfrObjFtr) : If sprObjSls.Status <> PromptStatus.OK Then Exit Sub
                Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    ' The progress meter is sized from the selection's id count, and the loop
                    ' below reads the same ids again.
                    Dim acOwnBlkRec As BlockTableRecord = CType(acTrans.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord) : Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", sprObjSls.Value.GetObjectIds.Length)
                    For Each lneObjId As ObjectId In sprObjSls.Value.GetObjectIds
                        Dim lneObjAc As Line = CType(acTrans.GetObject(lneObjId, OpenMode.ForWrite), Line)
                        Select Case kwrConvrTo.StringResult
                            Case "2dpoly"
                                ' Both ends are flattened to the start point's Z, so the 2D
                                ' polyline lies at the line's starting height.
                                Dim p3lListPnts As New List(Of Point3d) : p3lListPnts.Add(lneObjAc.StartPoint) : p3lListPnts.Add(lneObjAc.EndPoint) : p3lListPnts.Flatten(lneObjAc.StartPoint.Z)
                                ' Only this target takes over the line's id through SwapIdWith.
                                Dim acPolyObj As Polyline = acOwnBlkRec.AddLwPolyline(p3lListPnts) : acPolyObj.SetPropertiesFrom(lneObjAc) : lneObjAc.SwapIdWith(acPolyObj.ObjectId, True, True)
                            Case "3dpoly"
                                Dim scgPntsCol As New Point3dCollection : scgPntsCol.Add(lneObjAc.StartPoint) : scgPntsCol.Add(lneObjAc.EndPoint)
                                ' The 3D polyline keeps both Z values and is open (False); it gets
                                ' a new id because no swap is done.
                                Dim acPolyObj As New Polyline3d(Poly3dType.SimplePoly, scgPntsCol, False) : acPolyObj.SetDatabaseDefaults() : acPolyObj.SetPropertiesFrom(lneObjAc)
                                acOwnBlkRec.AppendEntity(acPolyObj) : acTrans.AddNewlyCreatedDBObject(acPolyObj, True)
                            Case "Ray"
                                ' The ray starts at the line's start point and runs through its
                                ' end point without limit.
                                Dim rayObj As New Ray : rayObj.SetDatabaseDefaults() : rayObj.SetPropertiesFrom(lneObjAc) : rayObj.BasePoint = lneObjAc.StartPoint : rayObj.SecondPoint = lneObjAc.EndPoint
                                acOwnBlkRec.AppendEntity(rayObj) : acTrans.AddNewlyCreatedDBObject(rayObj, True)
                            Case "Xline"
                                ' The construction line passes through both end points and extends
                                ' without limit both ways.
                                Dim xliObj As New Xline : xliObj.SetDatabaseDefaults() : xliObj.SetPropertiesFrom(lneObjAc) : xliObj.StartPoint = lneObjAc.StartPoint : xliObj.EndPoint = lneObjAc.EndPoint
                                acOwnBlkRec.AppendEntity(xliObj) : acTrans.AddNewlyCreatedDBObject(xliObj, True)
                        End Select
                        ' Every target erases the source line.
                        lneObjAc.Erase() : Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    Next : Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt) : acTrans.Commit()
                End Using

            Case "Polyline"

                Dim kwoConvTo As New PromptKeywordOptions(vbCrLf & "DS> Convert " & keyTypFm.StringResult & " To:") : With kwoConvTo
                    .Keywords.Add("Arc")
                    .Keywords.Add("Circle")
                    .Keywords.Add("Ellipse")
                    .Keywords.Add("Face")
                    .Keywords.Add("Mline")
                    ' The capital O makes O the shortcut, since S already belongs to Spline.
                    .Keywords.Add("sOlid")
                    .Keywords.Add("Spline")
                    .Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", strKey, "PlnOpt", "Arc")
                End With

                Dim kwrConvrTo As PromptResult = SupExtEditor.ActEdt.GetKeywords(kwoConvTo) : If kwrConvrTo.Status <> PromptStatus.OK Then Exit Sub
                SupExtRegistry.RegPutValue("ToolPac", strKey, "PlnOpt", kwrConvrTo.StringResult)
                ' LWPOLYLINE admits only lightweight polylines; 2D and 3D heavy polylines are not
                ' selectable here.
                Dim flrObjLst As New List(Of TypedValue) : flrObjLst.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
                Dim sfrObjFtr As New SelectionFilter(flrObjLst.ToArray)
                Dim sprObjSls As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sfrObjFtr) : If sprObjSls.Status <> PromptStatus.OK Then Exit Sub
                Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim acOwnBlkRec As BlockTableRecord = CType(acTrans.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord) : Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", sprObjSls.Value.GetObjectIds.Length)
                    For Each plnObjId As ObjectId In sprObjSls.Value.GetObjectIds
                        Dim plnObjAc As Polyline = CType(acTrans.GetObject(plnObjId, OpenMode.ForWrite), Polyline)
                        ' The vertex positions from the Points extension are shared by every
                        ' target below.
                        Dim p3lPoints As List(Of Point3d) = plnObjAc.Points
                        Select Case kwrConvrTo.StringResult
                            Case "Arc"
                                p3lPoints = p3lPoints.Flattened(0.0)
                                Dim p3dStart As Point3d = p3lPoints.Item(0)
                                ' Integer division picks the middle vertex. With 5 vertices it
                                ' takes index 2, and with 4 vertices it takes index 2. Two vertices
                                ' have no middle one, so the point halfway along the polyline is taken.
                                Dim p3dMiddle As Point3d = If(p3lPoints.Count = 2, SupExtPoint3d.Flattened(plnObjAc.GetPointAtDist(plnObjAc.Length / 2), 0.0), p3lPoints.Item(p3lPoints.Count \ 2))
                                Dim p3dAEnd As Point3d = p3lPoints.Item(p3lPoints.Count - 1)
                                ' The three points define the arc that passes through them; ToArc
                                ' turns that geometry into an Arc entity, which is added and then
                                ' takes the polyline's id.
                                Dim arcObjAc As Arc = SupExtCircularArc.ToArc(New CircularArc3d(p3dStart, p3dMiddle, p3dAEnd))
                                arcObjAc.SetPropertiesFrom(plnObjAc) : acOwnBlkRec.AppendEntity(arcObjAc) : acTrans.AddNewlyCreatedDBObject(arcObjAc, True) : plnObjAc.SwapIdWith(arcObjAc.ObjectId, True, True)
                            Case "Circle"
                                ' As for Arc, the circle passes through the first, middle and last
                                ' vertices after they are flattened to Z = 0, or for two vertices
                                ' through the point halfway along the polyline.
                                p3lPoints = p3lPoints.Flattened(0.0)
                                Dim p3dStart As Point3d = p3lPoints.Item(0)
                                Dim p3dMiddle As Point3d = If(p3lPoints.Count = 2, SupExtPoint3d.Flattened(plnObjAc.GetPointAtDist(plnObjAc.Length / 2), 0.0), p3lPoints.Item(p3lPoints.Count \ 2))
                                Dim p3dAEnd As Point3d = p3lPoints.Item(p3lPoints.Count - 1)
                                Dim cirObjAr As New CircularArc3d(p3dStart, p3dMiddle, p3dAEnd)
                                ' Only the center and radius of the fitted arc reach AddCircle;
                                ' the center has Z 0 because of the flattening above.
                                Dim cirObjAc As Circle = acOwnBlkRec.AddCircle(cirObjAr.Center, cirObjAr.Radius) : cirObjAc.SetPropertiesFrom(plnObjAc)
                                plnObjAc.SwapIdWith(cirObjAc.ObjectId, True, True)
                            Case "Ellipse"
                                ' The ellipse is centered on the vertices' centroid from the
                                ' Standard method; its axes come from the nearest and farthest
                                ' vertices.
                                Dim p3dCentroid As Point3d = p3lPoints.Centroid(SupExtPoint3d.CentroidMethod.Standard)
                                Dim maxDistance As Double = Double.MinValue : Dim minDistance As Double = Double.MaxValue
                                Dim p3dFarPoint As Point3d = Nothing
                                For Each p3dPoint As Point3d In p3lPoints
                                    ' Each vertex's distance to the centroid updates the smallest
                                    ' and largest distance seen; the farthest vertex is kept for
                                    ' the axis direction.
                                    Dim currDist As Double = SupExtPoint3d.DistanceTo(p3dCentroid, p3dPoint, False)
                                    If currDist < minDistance Then minDistance = currDist
                                    If currDist > maxDistance Then p3dFarPoint = p3dPoint : maxDistance = currDist
                                Next
                                ' The major axis points from the centroid to the farthest vertex,
                                ' and the nearest distance becomes the minor semi-axis. If
                                ' vertices (4,0), (0,2), (−4,0) and (0,−2) give a centroid at the
                                ' origin, the major semi-axis is 4, the minor is 2, and the ratio
                                ' is 0.5.
                                Dim majorAxis As Vector3d = p3dCentroid.GetVectorTo(p3dFarPoint)
                                Dim majorSemiAxis As Double = p3dCentroid.DistanceTo(p3dFarPoint)
                                Dim minorSemiAxisRatio As Double = SupGenDouble.DivideBy(minDistance, majorSemiAxis)
                                Dim elpObjAc As Ellipse = acOwnBlkRec.AddEllipse(p3dCentroid, majorAxis, minorSemiAxisRatio)
                                elpObjAc.SetPropertiesFrom(plnObjAc) : plnObjAc.SwapIdWith(elpObjAc.ObjectId, True, True)
                            Case "Face"
                                ' A face needs four corners. Polylines with fewer vertices are
                                ' counted in the progress meter and skipped, so they stay in the
                                ' drawing; with more than four, only the first four are used.
                                If p3lPoints.Count < 4 Then Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt) : Continue For
                                Dim fceObjAc As Face = acOwnBlkRec.AddFace(p3lPoints.Item(0), p3lPoints.Item(1), p3lPoints.Item(2), p3lPoints.Item(3)) : fceObjAc.SetPropertiesFrom(plnObjAc)
                                plnObjAc.SwapIdWith(fceObjAc.ObjectId, True, True)
                            Case "Mline"
                                Dim mlnObjAc As Mline = (acOwnBlkRec.AddMline(p3lPoints)) : mlnObjAc.SetPropertiesFrom(plnObjAc)
                                ' A positive constant width becomes the multiline scale; otherwise
                                ' the scale AddMline gave it is kept.
                                If plnObjAc.ConstantWidth > 0 Then mlnObjAc.Scale = plnObjAc.ConstantWidth
                                plnObjAc.SwapIdWith(mlnObjAc.ObjectId, True, True)
                            Case "sOlid"
                                ' Same four-vertex minimum as Face; shorter polylines are left
                                ' unchanged.
                                If p3lPoints.Count < 4 Then Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt) : Continue For
                                Dim solidAc As Solid = acOwnBlkRec.AddSolid(p3lPoints) : solidAc.SetPropertiesFrom(plnObjAc)
                                plnObjAc.SwapIdWith(solidAc.ObjectId, True, True)
                            Case "Spline"
                                ' The spline is fitted through the polyline's vertices and takes
                                ' its id.
                                Dim splObjAc As Spline = acOwnBlkRec.AddSpline(p3lPoints) : splObjAc.SetPropertiesFrom(plnObjAc) : plnObjAc.SwapIdWith(splObjAc.ObjectId, True, True)
                        End Select
                        ' The erase runs for every polyline that did not leave through Continue
                        ' For.
                        plnObjAc.Erase() : Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    Next : Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt) : acTrans.Commit()
                End Using

            Case "Spline"

                Dim kwoConvTo As New PromptKeywordOptions(vbCrLf & "DS> Convert " & keyTypFm.StringResult & " To:") : With kwoConvTo
                    .Keywords.Add("Mline")
                    .Keywords.Add("Polyline")
                    .Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", strKey, "SplOpt", "Mline")
                End With

                Dim kwrConvrTo As PromptResult = SupExtEditor.ActEdt.GetKeywords(kwoConvTo) : If kwrConvrTo.Status <> PromptStatus.OK Then Exit Sub
                SupExtRegistry.RegPutValue("ToolPac", strKey, "SplOpt", kwrConvrTo.StringResult)
                ' The DXF name SPLINE limits the selection to splines.
                Dim flrObjLst As New List(Of TypedValue) : flrObjLst.Add(New TypedValue(DxfCode.Start, "SPLINE"))
                Dim sfrObjFtr As New SelectionFilter(flrObjLst.ToArray)
                Dim sprObjSls As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sfrObjFtr) : If sprObjSls.Status <> PromptStatus.OK Then Exit Sub
                ' Zero is allowed and means control points; negative values are refused. Only2d
                ' measures a picked distance in the plane, and the default is the last stored
                ' interval.
                Dim pdoVtrInt As New PromptDistanceOptions(vbCrLf & "DS> Vertex Interval (0.0 for Control Points)") : With pdoVtrInt : .AllowZero = True : .AllowNegative = False : .DefaultValue = SupExtRegistry.RegGetValue("ToolPac", strKey, "SplInt", 0.0)
                    .Only2d = True
                End With

                Dim pdrVtrInt As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(pdoVtrInt) : If pdrVtrInt.Status <> PromptStatus.OK Then Exit Sub
                ' The interval is stored only after a valid answer, just before the transaction
                ' opens.
                SupExtRegistry.RegPutValue("ToolPac", strKey, "SplInt", pdrVtrInt.Value)
                Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim acOwnBlkRec As BlockTableRecord = CType(acTrans.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    Dim splObjLst As New List(Of ObjectId) : splObjLst = sprObjSls.Value.GetObjectIds.ToList : Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", splObjLst.Count)
                    For Each splObjId As ObjectId In splObjLst
                        ' The two True flags open the spline even if it is erased or on a locked
                        ' layer. An interval of exactly 0.0 takes GetPoints; any other value
                        ' samples the spline with Points at that interval.
                        Dim p3lPoints As New List(Of Point3d) : Dim splObjAc As Spline = CType(splObjId.GetObject(OpenMode.ForWrite, True, True), Spline) : If pdrVtrInt.Value = 0.0 Then p3lPoints = splObjAc.GetPoints() Else p3lPoints = splObjAc.Points(pdrVtrInt.Value)
                        Select Case kwrConvrTo.StringResult
                            Case "Mline"
                                ' The multiline is built through the chosen points, copies the
                                ' spline's properties, and takes its id.
                                Dim mlnObjAc As Mline = (acOwnBlkRec.AddMline(p3lPoints)) : mlnObjAc.SetPropertiesFrom(splObjAc) : splObjAc.SwapIdWith(mlnObjAc.ObjectId, True, True)
                            Case "Polyline"
                                ' The lightweight polyline is built through the chosen points and
                                ' takes the spline's id.
                                Dim plnObjAc As Polyline = acOwnBlkRec.AddLwPolyline(p3lPoints) : plnObjAc.SetPropertiesFrom(splObjAc) : splObjAc.SwapIdWith(plnObjAc.ObjectId, True, True)
                        End Select
                        ' The progress meter is bumped, and then the spline, which now holds the
                        ' new id, is erased.
                        Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt) : splObjAc.Erase()
                    Next : Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt) : acTrans.Commit()
                End Using

        End Select

    End Sub

End Module
