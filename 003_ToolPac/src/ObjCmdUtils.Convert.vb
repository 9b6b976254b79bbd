' Converts drawing entities of one type into another, as one interactive command. A first keyword
' picks the source type and, for most types, a second keyword picks the target. Each accepted
' answer goes back to SupExtRegistry under its own key in the "ObjCnvTyp" section, and the same
' key supplies the prompt default. Entities are picked with a selection filter on the DXF type
' name. One transaction then creates each replacement in the current space, copies properties,
' usually swaps object IDs with the source and erases it, while a progress meter is started,
' bumped per entity and stopped before commit. Arc to 3D polyline instead works on one picked arc
' and asks for elevations.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Module ObjCmdUtils

    ''' <summary>
    ''' Each source type has its own Case below. A cancelled keyword prompt ends the Sub at once. A
    ''' cancelled selection only leaves the current Select, which likewise ends the routine with
    ''' nothing changed.
    ''' </summary>
    Public Sub Convert()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' This section name is shared by every saved option. The keys PriOpt, ArcOpt, CirOpt,
        ' FacOpt, LinOpt, PlnOpt, SplOpt and SplInt each receive one prompt's accepted answer.
        Dim DlgNam As String = "ObjCnvTyp"

        Dim Pko As New PromptKeywordOptions _
            ("" & vbLf & "DS> Source Object Type:")
        ' These keyword strings must match the Case labels below exactly, because the Select
        ' compares Pkr.StringResult against those labels as plain strings.
        Pko.Keywords.Add("Arc")
        Pko.Keywords.Add("Circle")
        Pko.Keywords.Add("Ellipse")
        Pko.Keywords.Add("Face")
        Pko.Keywords.Add("Line")
        Pko.Keywords.Add("Polyline")
        Pko.Keywords.Add("Spline")

        ' The default is read through RegGetValue with "Arc" as its fallback argument, from the
        ' same key that RegPutValue writes below, so both calls must keep the same section and
        ' key.
        Pko.Keywords.Default = SupExtRegistry.RegGetValue _
             ("ToolPac", DlgNam, "PriOpt", "Arc")

        Dim Pkr As PromptResult = SupExtEditor.ActEdt.GetKeywords(Pko)
        ' A cancelled or failed primary prompt ends the command before anything is stored, so the
        ' saved value changes only on an accepted answer.
        If Pkr.Status <> PromptStatus.OK Then Exit Sub
        SupExtRegistry.RegPutValue _
            ("ToolPac", DlgNam, "PriOpt", Pkr.StringResult)

        ' Each Case handles one source type end to end: the optional target prompt, then the
        ' selection, then its own transaction.
        Select Case Pkr.StringResult


            Case "Arc"

                'get secondary keyword options
                Dim Pko1 As New PromptKeywordOptions _
                       ("" & vbLf & "DS> Convert " & Pkr.StringResult & " To:")
                ' "3dpoly" has its own single-arc path, while "2dpoly" and "Circle" share the Case
                ' Else path that converts a whole selection set in a loop.
                Pko1.Keywords.Add("2dpoly")
                Pko1.Keywords.Add("3dpoly")
                Pko1.Keywords.Add("Circle")

                Pko1.Keywords.Default = SupExtRegistry.RegGetValue _
                             ("ToolPac", DlgNam, "ArcOpt", "Circle")

                'get a valid keyword result
                Dim Pkr1 As PromptResult = SupExtEditor.ActEdt.GetKeywords(Pko1)
                If Pkr1.Status <> PromptStatus.OK Then Exit Sub
                SupExtRegistry.RegPutValue _
                    ("ToolPac", DlgNam, "ArcOpt", Pkr1.StringResult)

                Select Case Pkr1.StringResult

                    ' Only one arc is converted here, because each arc needs its own begin and end
                    ' elevations typed in.
                    Case "3dpoly"

                        'select arc object
                        Dim Pko3 As New PromptEntityOptions _
                            ("" & vbLf & "DS> Select Arc Object:")
                        Pko3.SetRejectMessage _
                            ("" & vbLf & "Select only supported objects !!!")
                        ' Passing True for exact match allows Arc itself but not classes derived
                        ' from it, and the reject message is shown for anything else picked.
                        Pko3.AddAllowedClass(GetType(Arc), True)
                        Dim Per3 As PromptEntityResult = _
                            SupExtEditor.ActEdt.GetEntity(Pko3)
                        If Per3.Status <> PromptStatus.OK Then Exit Sub

                        'erase any prior ucs graphic
                        SupExtEditor.DrawClear(SupExtEditor.ActEdt)

                        'get interval distance
                        Dim Pdo3 As New PromptDoubleOptions("" & vbLf & "DS> Middle Ordinate:")
                        ' The value typed here is only passed on as the middle-ordinate argument
                        ' to SupExtCircularArc.Points below; 0.05 is used when the user just
                        ' presses Enter.
                        Pdo3.DefaultValue = 0.05
                        Dim Pdr3 As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(Pdo3)
                        If Pdr3.Status <> PromptStatus.OK Then Exit Sub

                        ' The elevation and direction prompts below run while this transaction is
                        ' open. Cancelling any of them skips creation, but the transaction is
                        ' still committed and the markers cleared, leaving the drawing unchanged.
                        Using Trx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            ' CurrentSpaceId refers to whichever space is active, so the new
                            ' entities go into model space or the current layout.
                            Dim Ms3 As BlockTableRecord = CType _
                                       (Trx.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                            'get appropriate objects rec(limited for now)
                            Dim Arc3 As Arc = CType(Per3.ObjectId.GetObject(OpenMode.ForWrite), Arc)

                            'mark arc start point
                            SupExtEditor.DrawSquare(SupExtEditor.ActEdt, Arc3.StartPoint, 10)

                            'get begin elevation
                            Dim Pdo5 As New PromptDoubleOptions("" & vbLf & "DS> Begin Elevation:")
                            ' The square drawn at the start point just before this prompt shows
                            ' the user which end the begin elevation applies to. The triangle
                            ' drawn before the next prompt marks the end point in the same way.
                            Dim Pdr5 As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(Pdo5)
                            If Pdr5.Status = PromptStatus.OK Then

                                'mark arc end point
                                SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, Arc3.EndPoint, 10)

                                'get ending elevation
                                Dim Pdo6 As New PromptDoubleOptions("" & vbLf & "DS> Ending Elevation:")
                                Dim Pdr6 As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(Pdo6)
                                If Pdr6.Status = PromptStatus.OK Then

                                    'see whether to reverse it or not..
                                    Dim Pko7 As New PromptKeywordOptions _
                                           ("" & vbLf & "DS> Reverse Direction:")
                                    Pko7.Keywords.Add("Yes")
                                    Pko7.Keywords.Add("No")
                                    ' With the default "No", the vertices stay in the arc's
                                    ' start-to-end order.
                                    Pko7.Keywords.Default = "No"
                                    Dim Pkr7 As PromptResult = SupExtEditor.ActEdt.GetKeywords(Pko7)
                                    If Pkr7.Status = PromptStatus.OK Then

                                        Dim Pnt5 As Point3d = Arc3.StartPoint
                                        ' SetElevAbsolute's result isn't kept, so it works on the
                                        ' Point3d variable passed in. The middle point's height is
                                        ' computed from Pnt5.Z and Pnt6.Z only after both calls
                                        ' have run.
                                        SupExtPoint3d.SetElevAbsolute(Pnt5, Pdr5.Value)
                                        Dim Pnt6 As Point3d = Arc3.EndPoint
                                        SupExtPoint3d.SetElevAbsolute(Pnt6, Pdr6.Value)
                                        ' The arc's midpoint gets the mean of the two end
                                        ' elevations, so the grade is even. For example, a begin
                                        ' elevation of 100 and an ending elevation of 110 give a
                                        ' midpoint Z of (100 + 110) × 0.5 = 105.
                                        Dim Pnt7 As Point3d = SupExtArc.MidPoint(Arc3)
                                        SupExtPoint3d.SetElevAbsolute _
                                                   (Pnt7, SupGenDouble.MultiplyBy(SupGenDouble.Add(Pnt5.Z, Pnt6.Z), 0.5))
                                        ' Three points with different Z values define an arc in an
                                        ' inclined plane. SupExtCircularArc.Points then takes the
                                        ' intermediate points from that arc, using the
                                        ' middle-ordinate value.
                                        Dim Arc7 As New CircularArc3d(Pnt5, Pnt7, Pnt6)
                                        Dim Pln3 As List(Of Point3d) = SupExtCircularArc.Points(Arc7, Pdr3.Value)

                                        'return adjusted points according to reverse setting..
                                        Dim Plys As New List(Of Point3d)
                                        ' The endpoints are added around the returned points so
                                        ' the polyline starts and ends exactly at the elevated arc
                                        ' ends. Reverse then flips the whole list, endpoints
                                        ' included, when the answer was Yes.
                                        Plys.Add(Pnt5)
                                        Plys.AddRange(Pln3.ToArray)
                                        Plys.Add(Pnt6)
                                        If Pkr7.StringResult = "Yes" Then Plys.Reverse()

                                        'create a polyline3d and populate it with appropriate vertex data...
                                        Dim Pl3d As Polyline3d = SupExtBlockRec.Add3dPolyline _
                                                (Ms3, Plys)
                                        ' SetPropertiesFrom copies the arc's common entity
                                        ' properties, such as layer, color and linetype, onto the
                                        ' new 3D polyline.
                                        Pl3d.SetPropertiesFrom(Arc3)

                                        ' SwapIdWith exchanges object IDs and handles, with xdata
                                        ' and extension dictionary swapped too. The new 3D
                                        ' polyline therefore keeps the arc's identity for anything
                                        ' referring to it, and erasing Arc3 afterwards removes
                                        ' only the old geometry.
                                        Arc3.SwapIdWith(Pl3d.ObjectId, True, True)
                                        Arc3.Erase()

                                    End If
                                End If
                            End If

                            ' Commit runs whether or not the elevation prompts were answered, and
                            ' DrawClear afterwards removes the start and end markers.
                            Trx.Commit()
                            SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                        End Using

                    ' Reached for "2dpoly" and "Circle". Both convert every arc in a selection
                    ' set, so the inner Select on Pkr1 picks the target for each entity.
                    Case Else

                        'select entities..
                        Dim Tvs3 As New List(Of TypedValue)
                        ' DXF group code 0 is the entity type name, so only ARC entities can be
                        ' selected.
                        Tvs3.Add(New TypedValue(0, "ARC"))
                        Dim Slc3 As New SelectionFilter(Tvs3.ToArray)
                        Dim Psr3 As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(Slc3)
                        ' Exit Select here leaves only the inner Select, after which the Arc case
                        ' and the Sub end with nothing changed.
                        If Psr3.Status <> PromptStatus.OK Then Exit Select

                        Using Trx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim Ms3 As BlockTableRecord = CType _
                                    (Trx.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                            Dim Nms3 As New List(Of ObjectId) _
                                    (Psr3.Value.GetObjectIds)
                            ' The meter is sized to the selection count and bumped once per arc,
                            ' so each loop pass reaches ProgressBump exactly once.
                            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", Nms3.Count)
                            For Each Idt3 As ObjectId In Nms3
                                ' Each arc is opened for write through Trx because the loop erases
                                ' it after its replacement is appended.
                                Dim Crc3 As Arc = CType(Trx.GetObject(Idt3, OpenMode.ForWrite), Arc)
                                Select Case Pkr1.StringResult
                                    Case "2dpoly"

                                        Dim Lng3 As Double = 0
                                        ' Arc angles run counterclockwise, so an end angle smaller
                                        ' than the start means the arc crosses angle zero, and the
                                        ' included angle is 2π minus start plus end. For start
                                        ' 4.712 (270°) and end 1.571 (90°) that gives 6.283 −
                                        ' 4.712 + 1.571 = 3.142, a half circle.
                                        If Crc3.EndAngle > Crc3.StartAngle Then Lng3 = Crc3.EndAngle - Crc3.StartAngle Else _
                                        Lng3 = (2 * Math.PI) - Crc3.StartAngle + Crc3.EndAngle
                                        ' A polyline bulge is the tangent of a quarter of the
                                        ' included angle. The half circle above gives tan(π/4) =
                                        ' 1, and a quarter arc from 0 to π/2 gives tan(π/8) ≈
                                        ' 0.414.
                                        Dim Blg3 As Double = Math.Tan(Lng3 / 4)


                                        Using Ply As New Polyline(2)
                                            Ply.SetDatabaseDefaults()
                                            'Create polyline and populate with 2 vertices
                                            Ply.AddVertexAt(0, SupExtPoint3d.To2D(Crc3.StartPoint), Blg3, 0, 0)
                                            Ply.AddVertexAt(1, SupExtPoint3d.To2D(Crc3.EndPoint), 0, 0, 0)
                                            ' Point2d vertices carry no Z, so the polyline's
                                            ' height comes from the start point's Z through
                                            ' Elevation.
                                            Ply.Elevation = Crc3.StartPoint.Z
                                            Ply.Layer = Crc3.Layer
                                            Ply.Color = Crc3.Color

                                            ' Add the new object to the block table record and the transaction
                                            Ms3.AppendEntity(Ply)
                                            Trx.AddNewlyCreatedDBObject(Ply, True)
                                        End Using
                                    Case "Circle"

                                        ' The circle reuses the arc's center, normal and radius,
                                        ' so the arc's start and end angles are dropped and the
                                        ' full circle is drawn.
                                        Using Crc As New Circle(Crc3.Center, Crc3.Normal, Crc3.Radius)
                                            Crc.SetDatabaseDefaults()
                                            ' Layer, color, linetype and thickness are copied one
                                            ' by one after SetDatabaseDefaults, so they override
                                            ' the defaults it set.
                                            Crc.LayerId = Crc3.LayerId
                                            Crc.Color = Crc3.Color
                                            Crc.LinetypeId = Crc3.LinetypeId
                                            Crc.Thickness = Crc3.Thickness

                                            ' Add the new object to the block table record and the transaction
                                            Ms3.AppendEntity(Crc)
                                            Trx.AddNewlyCreatedDBObject(Crc, True)
                                        End Using


                                End Select

                                'erase old object
                                Crc3.Erase()
                                ' No SwapIdWith is used in this path, so the erased arc's ID is
                                ' not handed on and the new polyline or circle has a fresh ID.
                                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                            Next
                            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                            Trx.Commit()
                        End Using

                End Select


            ' Circle sources can become an ellipse or a closed two-segment polyline.
            Case "Circle"

                'get secondary keyword options
                Dim Pko1 As New PromptKeywordOptions _
                       ("" & vbLf & "DS> Convert " & Pkr.StringResult & " To:")
                Pko1.Keywords.Add("Ellipse")
                Pko1.Keywords.Add("Polyline")

                Pko1.Keywords.Default = SupExtRegistry.RegGetValue _
                             ("ToolPac", DlgNam, "CirOpt", "Polyline")

                'get a valid keyword result
                Dim Pkr1 As PromptResult = SupExtEditor.ActEdt.GetKeywords(Pko1)
                If Pkr1.Status <> PromptStatus.OK Then Exit Sub
                SupExtRegistry.RegPutValue _
                    ("ToolPac", DlgNam, "CirOpt", Pkr1.StringResult)

                'select entities..
                Dim Tvs3 As New List(Of TypedValue)
                ' Only entities whose DXF type name is CIRCLE pass the filter.
                Tvs3.Add(New TypedValue(0, "CIRCLE"))
                Dim Slc3 As New SelectionFilter(Tvs3.ToArray)
                Dim Psr3 As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(Slc3)
                If Psr3.Status <> PromptStatus.OK Then Exit Select

                Using Trx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim Ms3 As BlockTableRecord = CType _
                            (Trx.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    Dim Nms3 As ObjectId() = Psr3.Value.GetObjectIds
                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", Nms3.Length)
                    For Each Idt3 As ObjectId In Nms3
                        Dim Crc3 As Circle = CType(Trx.GetObject(Idt3, OpenMode.ForWrite), Circle)
                        Select Case Pkr1.StringResult
                            Case "Ellipse"

                                Dim maj = Crc3.Normal.GetPerpendicularVector().MultiplyBy(Crc3.Radius)
                                ' The major axis runs perpendicular to the normal with the circle's radius, and a
                                ' ratio of 1 makes the minor radius equal to it. The range 0 to 2π
                                ' makes the ellipse closed.
                                Using ele = New Ellipse(Crc3.Center, Crc3.Normal, maj, 1, 0, 2 * Math.PI)
                                    ' Database defaults are applied first so the copied layer,
                                    ' color and linetype take effect over them.
                                    ele.SetDatabaseDefaults()
                                    ele.LayerId = Crc3.LayerId
                                    ele.Color = Crc3.Color
                                    ele.LinetypeId = Crc3.LinetypeId
                                    ' Add the new object to the block table record and the transaction
                                    Ms3.AppendEntity(ele)
                                    Trx.AddNewlyCreatedDBObject(ele, True)
                                End Using

                            Case "Polyline"

                                ' tan(2π/8) = tan(π/4) = 1 is the bulge of a half circle, so two
                                ' such segments together make the full circle.
                                Dim dblt As Double = Math.Tan((2 * Math.PI) / 8)
                                Using Ply As New Polyline(2)
                                    Ply.SetDatabaseDefaults()
                                    Ply.AddVertexAt(0, New Point2d(Crc3.Center.X, Crc3.Center.Y - Crc3.Radius), dblt, 0, 0)
                                    ' Both vertices are inserted at index 0, so this call pushes
                                    ' the bottom point to index 1. For center (5,5) and radius 2
                                    ' the list becomes (5,7) then (5,3). With bulge 1 on each
                                    ' vertex and the polyline closed, the two segments are the
                                    ' left and right halves.
                                    Ply.AddVertexAt(0, New Point2d(Crc3.Center.X, Crc3.Center.Y + Crc3.Radius), dblt, 0, 0)
                                    Ply.Closed = True
                                    ' The vertices use only the center's X and Y, so the circle's
                                    ' Z has to reach the polyline through Elevation.
                                    Ply.Elevation = Crc3.Center.Z
                                    Ply.Layer = Crc3.Layer
                                    Ply.Color = Crc3.Color
                                    ' Add the new object to the block table record and the transaction
                                    Ms3.AppendEntity(Ply)
                                    Trx.AddNewlyCreatedDBObject(Ply, True)
                                End Using
                        End Select
                        'erase old object
                        Crc3.Erase()
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    Next
                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                    Trx.Commit()
                End Using

            ' Ellipses have no target prompt; each one becomes a lightweight polyline through the
            ' points returned by SupExtEntity.Points.
            Case "Ellipse"

                'select entities..
                Dim Tvs3 As New List(Of TypedValue)
                Tvs3.Add(New TypedValue(0, "ELLIPSE"))
                Dim Slc3 As New SelectionFilter(Tvs3.ToArray)
                Dim Psr3 As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(Slc3)
                If Psr3.Status <> PromptStatus.OK Then Exit Select

                Using Trx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim Ms3 As BlockTableRecord = CType _
                            (Trx.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    Dim Nms3 As New List(Of ObjectId) _
                        (Psr3.Value.GetObjectIds)
                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", Nms3.Count)
                    For Each Idt3 As ObjectId In Nms3
                        ' ObjectId.GetObject opens through the top transaction, which is Trx here,
                        ' so the ellipse is committed together with the rest.
                        Dim Elp3 As Ellipse = CType(Idt3.GetObject(OpenMode.ForWrite), Ellipse)
                        Dim Pnt3 As List(Of Point3d) = SupExtEntity.Points(Elp3, -1)
                        Dim Ply3 As Polyline = SupExtBlockRec.AddLwPolyline(Ms3, Pnt3, Nothing)
                        Ply3.SetPropertiesFrom(Elp3)
                        ' A full ellipse has start angle 0 and end angle 2π. The end is compared
                        ' within 1e-8 because the stored value may not equal 2 * Math.PI bit for
                        ' bit. Only a full ellipse gets a closed polyline, and partial ones stay
                        ' open.
                        If Elp3.StartAngle = 0 And _
                            SupGenDouble.FuzzEqual(Elp3.EndAngle, (2 * Math.PI), 0.00000001) Then
                            Ply3.Closed = True
                        End If
                        ' The polyline takes over the ellipse's ID, xdata and extension dictionary
                        ' before the ellipse is erased below.
                        Elp3.SwapIdWith(Ply3.ObjectId, True, True)
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        Elp3.Erase()
                    Next
                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                    Trx.Commit()
                End Using


            ' A 3D face can become a flat polyline, a 3D polyline, boundary polylines taken from a
            ' region, or a 2D solid.
            Case "Face"


                'get secondary keyword options
                Dim Pko1 As New PromptKeywordOptions _
                       ("" & vbLf & "DS> Convert " & Pkr.StringResult & " To:")
                Pko1.Keywords.Add("2dpoly")
                Pko1.Keywords.Add("3dpoly")
                Pko1.Keywords.Add("Extruded")
                Pko1.Keywords.Add("Solid")

                Pko1.Keywords.Default = SupExtRegistry.RegGetValue _
                             ("ToolPac", DlgNam, "FacOpt", "Extruded")

                'get a valid keyword result
                Dim Pkr1 As PromptResult = SupExtEditor.ActEdt.GetKeywords(Pko1)
                If Pkr1.Status <> PromptStatus.OK Then Exit Sub
                SupExtRegistry.RegPutValue _
                    ("ToolPac", DlgNam, "FacOpt", Pkr1.StringResult)

                'select entities..
                Dim Tvs3 As New List(Of TypedValue)
                ' 3DFACE is the DXF type name of a 3D face entity.
                Tvs3.Add(New TypedValue(0, "3DFACE"))
                Dim Slc3 As New SelectionFilter(Tvs3.ToArray)
                Dim Psr3 As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(Slc3)
                If Psr3.Status <> PromptStatus.OK Then Exit Select

                Using Trx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim Ms3 As BlockTableRecord = CType _
                            (Trx.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    Dim Nms3 As ObjectId() = Psr3.Value.GetObjectIds
                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", Nms3.Length)
                    For Each Idt3 As ObjectId In Nms3

                        Dim Fac3 As Face = CType(Trx.GetObject(Idt3, OpenMode.ForWrite), Face)
                        ' The point list from UniquePoints feeds every target below.
                        Dim Pth3 As List(Of Point3d) = SupExtFace.UniquePoints(Fac3)

                        Select Case Pkr1.StringResult


                            Case "2dpoly"
                                ' Flattened is given 0, and Elevation is set to 0 below, so the
                                ' result lies at height 0 whatever the face's corner heights were.
                                Dim Ply3 As Polyline = SupExtBlockRec.AddLwPolyline(Ms3, SupExtPoint3d.Flattened(Pth3, 0), Nothing)
                                Ply3.SetPropertiesFrom(Fac3)
                                Ply3.Closed = True
                                Ply3.Elevation = 0
                                Fac3.SwapIdWith(Ply3.ObjectId, True, True)

                            Case "3dpoly"
                                Dim Pl3d As Polyline3d = SupExtBlockRec.Add3dPolyline(Ms3, Pth3)
                                Pl3d.SetPropertiesFrom(Fac3)
                                ' Closing adds the edge from the last point back to the first, so
                                ' the outline returns to where it started.
                                Pl3d.Closed = True
                                Fac3.SwapIdWith(Pl3d.ObjectId, True, True)


                            Case "Extruded"

                                ' The 3D polyline is built closed and only in memory. It is never
                                ' appended, and the Using block disposes it once the region is
                                ' made.
                                Using Pl3d As New Polyline3d _
                                (Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(Pth3), True)

                                    Dim PlBs As New DBObjectCollection
                                    PlBs.Add(Pl3d)
                                    ' CreateFromCurves takes the collection holding the single
                                    ' closed 3D polyline, and only the first region in its result
                                    ' is used.
                                    Dim PlCrvs As DBObjectCollection = Region.CreateFromCurves(PlBs)

                                    Using Reg3 As Region = CType(PlCrvs(0), Region)
                                        ' Only the polylines from ToPolylines are added to the
                                        ' drawing, each taking the face's properties. This target
                                        ' does no SwapIdWith, so they get fresh IDs while the face
                                        ' is still erased below.
                                        Dim PlyLns As DBObjectCollection = SupExtRegion.ToPolylines(Reg3)
                                        For Each PlcDpl As Entity In PlyLns
                                            PlcDpl.SetPropertiesFrom(Fac3)
                                            Ms3.AppendEntity(PlcDpl)
                                            Trx.AddNewlyCreatedDBObject(PlcDpl, True)
                                        Next
                                    End Using
                                End Using
                            Case "Solid"

                                'create an optional solid from face points
                                Dim Sld3 As Solid = SupExtBlockRec.AddSolid(Ms3, Pth3)
                                Sld3.SetPropertiesFrom(Fac3)
                                Fac3.SwapIdWith(Sld3.ObjectId, True, True)

                        End Select

                        ' The bump comes before the erase; only one bump per face matters to the
                        ' meter.
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                        'erase old object
                        Fac3.Erase()

                    Next
                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                    Trx.Commit()
                End Using


            ' Lines can become a 2D polyline, a 3D polyline, a ray or an xline.
            Case "Line"

                'get secondary keyword options
                Dim Pko1 As New PromptKeywordOptions _
                       ("" & vbLf & "DS> Convert " & Pkr.StringResult & " To:")
                Pko1.Keywords.Add("2dpoly")
                Pko1.Keywords.Add("3dpoly")
                Pko1.Keywords.Add("Ray")
                Pko1.Keywords.Add("Xline")

                Pko1.Keywords.Default = SupExtRegistry.RegGetValue _
                             ("ToolPac", DlgNam, "LinOpt", "Ray")

                'get a valid keyword result
                Dim Pkr1 As PromptResult = SupExtEditor.ActEdt.GetKeywords(Pko1)
                If Pkr1.Status <> PromptStatus.OK Then Exit Sub
                SupExtRegistry.RegPutValue _
                    ("ToolPac", DlgNam, "LinOpt", Pkr1.StringResult)

                'select entities..
                Dim Tvs3 As New List(Of TypedValue)
                ' Only entities whose DXF type name is LINE pass the filter.
                Tvs3.Add(New TypedValue(0, "LINE"))
                Dim Slc3 As New SelectionFilter(Tvs3.ToArray)
                Dim Psr3 As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(Slc3)
                If Psr3.Status <> PromptStatus.OK Then Exit Select

                Using Trx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim Ms3 As BlockTableRecord = CType _
                            (Trx.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    ' GetObjectIds is called once here for the count and again for the loop; both
                    ' calls read the same selection set.
                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", Psr3.Value.GetObjectIds.Length)
                    For Each Idt3 As ObjectId In Psr3.Value.GetObjectIds

                        Dim Lin3 As Line = CType(Idt3.GetObject(OpenMode.ForWrite), Line)
                        Select Case Pkr1.StringResult

                            Case "2dpoly"
                                Dim Ply3 As New List(Of Point3d)
                                Ply3.Add(Lin3.StartPoint)
                                Ply3.Add(Lin3.EndPoint)
                                ' Flatten's result isn't kept, so it works on Ply3 itself. The
                                ' height given is the start point's Z, so a sloped line takes its
                                ' start elevation.
                                SupExtPoint3d.Flatten(Ply3, Lin3.StartPoint.Z)
                                Dim Lwp3 As Polyline = SupExtBlockRec.AddLwPolyline(Ms3, Ply3, Nothing)
                                Lwp3.SetPropertiesFrom(Lin3)
                                Lin3.SwapIdWith(Lwp3.ObjectId, True, True)

                            Case "3dpoly"
                                Dim Pck As New Point3dCollection
                                Pck.Add(Lin3.StartPoint)
                                Pck.Add(Lin3.EndPoint)
                                ' False keeps the 3D polyline open, and both vertices keep their
                                ' own Z, so slope survives here, unlike the 2dpoly target. There
                                ' is no SwapIdWith, so it gets a fresh ID.
                                Dim Pl3d As New Polyline3d(Poly3dType.SimplePoly, Pck, False)
                                Pl3d.SetDatabaseDefaults()
                                Pl3d.SetPropertiesFrom(Lin3)
                                Ms3.AppendEntity(Pl3d)
                                Trx.AddNewlyCreatedDBObject(Pl3d, True)

                            Case "Ray"
                                Dim Ray3 As New Ray
                                ' SetDatabaseDefaults runs before SetPropertiesFrom so the line's
                                ' properties overwrite the defaults.
                                Ray3.SetDatabaseDefaults()
                                Ray3.SetPropertiesFrom(Lin3)
                                ' The ray starts at the line's start point and passes through its
                                ' end point, running on without limit past the end.
                                Ray3.BasePoint = Lin3.StartPoint
                                Ray3.SecondPoint = Lin3.EndPoint
                                Ms3.AppendEntity(Ray3)
                                Trx.AddNewlyCreatedDBObject(Ray3, True)

                            Case "Xline"
                                Dim Xln As New Xline
                                Xln.SetDatabaseDefaults()
                                Xln.SetPropertiesFrom(Lin3)
                                ' An xline is unbounded both ways, so only the line through these
                                ' two points matters, not which of them comes first.
                                Xln.StartPoint = Lin3.StartPoint
                                Xln.EndPoint = Lin3.EndPoint
                                Ms3.AppendEntity(Xln)
                                Trx.AddNewlyCreatedDBObject(Xln, True)

                        End Select

                        'erase old line
                        Lin3.Erase()
                        ' Like the 3dpoly target, the Ray and Xline targets swap no IDs, so the
                        ' erased line's ID is not carried over to its replacement.
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    Next
                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                    Trx.Commit()
                End Using


            ' Lightweight polylines can become an arc, circle, ellipse, 3D face, multiline, 2D
            ' solid or spline.
            Case "Polyline"

                'get secondary keyword options
                Dim Pko1 As New PromptKeywordOptions _
                       ("" & vbLf & "DS> Convert " & Pkr.StringResult & " To:")
                Pko1.Keywords.Add("Arc")
                Pko1.Keywords.Add("Circle")
                Pko1.Keywords.Add("Ellipse")
                Pko1.Keywords.Add("Face")
                Pko1.Keywords.Add("Mline")
                ' The capital O makes O this keyword's shortcut, since Spline also starts with S.
                Pko1.Keywords.Add("sOlid")
                Pko1.Keywords.Add("Spline")

                Pko1.Keywords.Default = SupExtRegistry.RegGetValue _
                             ("ToolPac", DlgNam, "PlnOpt", "Arc")

                'get a valid keyword result
                Dim Pkr1 As PromptResult = SupExtEditor.ActEdt.GetKeywords(Pko1)
                If Pkr1.Status <> PromptStatus.OK Then Exit Sub
                SupExtRegistry.RegPutValue _
                    ("ToolPac", DlgNam, "PlnOpt", Pkr1.StringResult)

                'select entities..
                Dim Tvs3 As New List(Of TypedValue)
                ' Only LWPOLYLINE entities pass the filter, so polylines stored under the POLYLINE
                ' type name are not selectable.
                Tvs3.Add(New TypedValue(0, "LWPOLYLINE"))
                Dim Slc3 As New SelectionFilter(Tvs3.ToArray)
                Dim Psr3 As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(Slc3)
                If Psr3.Status <> PromptStatus.OK Then Exit Select

                Using Trx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim Ms3 As BlockTableRecord = CType _
                            (Trx.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", Psr3.Value.GetObjectIds.Length)
                    For Each Idt3 As ObjectId In Psr3.Value.GetObjectIds

                        'get string data from polyline entity
                        Dim Ply3 As Polyline = CType(Idt3.GetObject(OpenMode.ForWrite), Polyline)

                        'collect string vertices from polyline entity
                        Dim Pth3 As List(Of Point3d) = SupExtEntity.Points(Ply3, -1)

                        Select Case Pkr1.StringResult

                            Case "Arc"

                                '   Errors in order of precedence:
                                '   (proportionally)index beyond array bounds
                                '   (proportionally)zero length between vertices
                                Pth3 = SupExtPoint3d.Flattened(Pth3, 0)
                                Dim Pn1 As Point3d = Pth3.Item(0)
                                ' The arc runs through the first, middle and last vertex, with
                                ' integer division picking the middle. Seven vertices give indices
                                ' 0, 3 and 6; four vertices give 0, 2 and 3. Two vertices have no
                                ' middle one, so the point halfway along the polyline is taken.
                                Dim Pn2 As Point3d = If(Pth3.Count = 2, SupExtPoint3d.Flattened(Ply3.GetPointAtDist(Ply3.Length / 2), 0), Pth3.Item(Pth3.Count \ 2))
                                Dim Pn3 As Point3d = Pth3.Item(Pth3.Count - 1)
                                ' The arc runs from the first vertex to the last through Pn2, so
                                ' its direction follows the polyline's vertex order. ToArc gives
                                ' an Arc that is only appended to the drawing on the next lines.
                                Dim Arc7 As New CircularArc3d(Pn1, Pn2, Pn3)
                                Dim Acr3 As Arc = SupExtCircularArc.ToArc(Arc7)
                                Acr3.SetPropertiesFrom(Ply3)
                                Ms3.AppendEntity(Acr3)
                                Trx.AddNewlyCreatedDBObject(Acr3, True)
                                ' SwapIdWith comes after AppendEntity and AddNewlyCreatedDBObject,
                                ' because the new arc needs a database ID before it can trade IDs
                                ' with the polyline.
                                Ply3.SwapIdWith(Acr3.ObjectId, True, True)

                            Case "3dpoly"

                            Case "Circle"

                                'see if circular..
                                Pth3 = SupExtPoint3d.Flattened(Pth3, 0)
                                'error if Point3d does not lie on circle
                                Dim Pn1 As Point3d = Pth3.Item(0)
                                ' This is the same three-point pick as the Arc target, and only
                                ' the circle's center and radius are kept, so other vertices do
                                ' not affect the result.
                                Dim Pn2 As Point3d = If(Pth3.Count = 2, SupExtPoint3d.Flattened(Ply3.GetPointAtDist(Ply3.Length / 2), 0), Pth3.Item(Pth3.Count \ 2))
                                Dim Pn3 As Point3d = Pth3.Item(Pth3.Count - 1)
                                ' For example, vertices (0,0), (1,1) and (2,0) give Count \ 2 = 1,
                                ' so Pn2 is (1,1), and the circle through the three points has
                                ' center (1,0) and radius 1.
                                Dim Arc7 As New CircularArc3d(Pn1, Pn2, Pn3)
                                Dim Crc3 As Circle = SupExtBlockRec.AddCircle(Ms3, Arc7.Center, Arc7.Radius)
                                Crc3.SetPropertiesFrom(Ply3)
                                Ply3.SwapIdWith(Crc3.ObjectId, True, True)

                            Case "Ellipse"

                                'first get the apparent center

                                Dim CtrPnt As Point3d = SupExtPoint3d.Centroid _
                                    (Pth3, SupExtPoint3d.CentroidMethod.Standard)
                                'Then use the greatest and smallest distance from the
                                'apparent center to large and small major/DSs respectively..
                                Dim CurDst As Double
                                ' Seeding the maximum with Double.MinValue and the minimum with
                                ' Double.MaxValue lets the first vertex set both, so on a
                                ' non-empty list MaxMaj and MinMaj always come from its points.
                                Dim MaxDst As Double = Double.MinValue
                                Dim MaxMaj As Point3d
                                Dim MinDst As Double = Double.MaxValue
                                Dim MinMaj As Point3d
                                For Each Pn3 As Point3d In Pth3
                                    CurDst = SupExtPoint3d.DistanceTo(CtrPnt, Pn3, False)
                                    If CurDst < MinDst Then

                                        'set minor DS
                                        MinMaj = Pn3
                                        MinDst = CurDst
                                    End If
                                    If CurDst > MaxDst Then

                                        'set major DS
                                        MaxMaj = Pn3
                                        MaxDst = CurDst
                                    End If
                                Next

                                ' The major axis vector runs from the centroid to the farthest
                                ' vertex, so its length equals MaxDst.
                                Dim MjrVct As Vector3d = CtrPnt.GetVectorTo(MaxMaj)
                                Dim MjrDst As Double = CtrPnt.DistanceTo(MaxMaj)
                                ' The radius ratio is the nearest distance divided by the
                                ' farthest, so it never exceeds 1. For example, a nearest distance
                                ' of 2 and a farthest of 4 give 0.5.
                                Dim MnrDst As Double = SupGenDouble.DivideBy(MinDst, MjrDst)

                                Dim Elp3 As Ellipse = SupExtBlockRec.AddEllipse(Ms3, CtrPnt, MjrVct, MnrDst)
                                Elp3.SetPropertiesFrom(Ply3)
                                Ply3.SwapIdWith(Elp3.ObjectId, True, True)

                            Case "Face"

                                ' A face needs four corners, and only the first four points are
                                ' used when there are more. With fewer, ProgressBump is called
                                ' first to keep the meter count, and Continue For skips the erase,
                                ' leaving the polyline in place.
                                If Pth3.Count >= 4 Then
                                    Dim Fac3 As Face = SupExtBlockRec.AddFace _
                                        (Ms3, Pth3.Item(0), Pth3.Item(1), Pth3.Item(2), Pth3.Item(3))
                                    Fac3.SetPropertiesFrom(Ply3)
                                    Ply3.SwapIdWith(Fac3.ObjectId, True, True)
                                Else
                                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                    Continue For
                                End If

                            Case "Mline"

                                Dim Mln3 As Mline = SupExtBlockRec.AddMline(Ms3, Pth3)
                                Mln3.SetPropertiesFrom(Ply3)
                                ' A constant width above 0 becomes the multiline scale; a width of
                                ' 0 leaves the scale that AddMline gave.
                                If Ply3.ConstantWidth > 0 Then Mln3.Scale = Ply3.ConstantWidth
                                Ply3.SwapIdWith(Mln3.ObjectId, True, True)

                            Case "sOlid"

                                ' This is the same rule as the Face target: fewer than four points
                                ' leaves the polyline untouched and still bumps the meter once.
                                If Pth3.Count >= 4 Then
                                    Dim Sld3 As Solid = SupExtBlockRec.AddSolid(Ms3, Pth3)
                                    Sld3.SetPropertiesFrom(Ply3)
                                    Ply3.SwapIdWith(Sld3.ObjectId, True, True)
                                Else
                                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                    Continue For
                                End If

                            Case "Spline"

                                ' The spline is built from the same vertex list read above, and it
                                ' then takes over the polyline's ID.
                                Dim Spl3 As Spline = SupExtBlockRec.AddSpline(Ms3, Pth3)
                                Spl3.SetPropertiesFrom(Ply3)
                                Ply3.SwapIdWith(Spl3.ObjectId, True, True)

                        End Select

                        'erase old object
                        Ply3.Erase()
                        ' The Face and sOlid skips never reach here, which is why they bump before
                        ' Continue For.
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt) 'bump use
                    Next
                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt) 'stop use
                    Trx.Commit()
                End Using


            ' Splines become a multiline or a lightweight polyline, taken either from control
            ' points or at a fixed interval.
            Case "Spline"

                'get secondary keyword options
                Dim Pko1 As New PromptKeywordOptions _
                       ("" & vbLf & "DS> Convert " & Pkr.StringResult & " To:")
                Pko1.Keywords.Add("Mline")
                Pko1.Keywords.Add("Polyline")

                Pko1.Keywords.Default = SupExtRegistry.RegGetValue _
                             ("ToolPac", DlgNam, "SplOpt", "Mline")

                'get a valid keyword result
                Dim Pkr1 As PromptResult = SupExtEditor.ActEdt.GetKeywords(Pko1)
                If Pkr1.Status <> PromptStatus.OK Then Exit Sub
                SupExtRegistry.RegPutValue _
                    ("ToolPac", DlgNam, "SplOpt", Pkr1.StringResult)

                'select entities..
                Dim Tvs3 As New List(Of TypedValue)
                Tvs3.Add(New TypedValue(0, "SPLINE"))
                Dim Slc3 As New SelectionFilter(Tvs3.ToArray)
                Dim Psr3 As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(Slc3)
                If Psr3.Status <> PromptStatus.OK Then Exit Select

                'get vertex interval distance
                Dim Pdo3 As New PromptDistanceOptions("" & vbLf & "DS> Vertex Interval (0.0 for Control Points)")
                ' Zero is allowed as the control-point choice and negatives are refused, so the
                ' interval is never below 0. Only2d measures a picked distance in the XY plane
                ' only.
                Pdo3.AllowZero = True
                Pdo3.AllowNegative = False
                ' The default is read with 0.0 as the fallback argument, from the key that
                ' RegPutValue writes after an accepted answer.
                Pdo3.DefaultValue = SupExtRegistry.RegGetValue("ToolPac", DlgNam, "SplInt", 0.0)
                Pdo3.Only2d = True
                Dim Pdr3 As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(Pdo3)
                ' A cancel here leaves the Select before any transaction starts, and the interval
                ' is saved only on an accepted answer.
                If Pdr3.Status <> PromptStatus.OK Then Exit Select
                SupExtRegistry.RegPutValue("ToolPac", DlgNam, "SplInt", Pdr3.Value)

                Using Trx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim Ms3 As BlockTableRecord = CType _
                            (Trx.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    Dim Nms3 As List(Of ObjectId) = _
                        New List(Of ObjectId)(Psr3.Value.GetObjectIds)
                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", Nms3.Count)
                    For Each Idt3 As ObjectId In Nms3
                        Dim Pth3 As New List(Of Point3d)
                        ' This GetObject overload opens the spline even if it is erased, and even
                        ' when it sits on a locked layer.
                        Dim Spl3 As Spline = Idt3.GetObject(OpenMode.ForWrite, True, True)
                        ' An interval of exactly 0 selects GetPoints, matching the prompt's
                        ' control-point choice. Any positive value goes to Points as the interval.
                        If Pdr3.Value = 0 Then
                            Pth3 = SupExtEntity.GetPoints(Spl3)
                        Else
                         Pth3 = SupExtEntity.Points(Spl3, Pdr3.Value)
                        End If

                        Select Case Pkr1.StringResult

                            Case "Mline"

                                ' Both targets take over the spline's ID, xdata and extension
                                ' dictionary through SwapIdWith before the spline is erased below.
                                Dim Mln3 As Mline = SupExtBlockRec.AddMline(Ms3, Pth3)
                                Mln3.SetPropertiesFrom(Spl3)
                                Spl3.SwapIdWith(Mln3.ObjectId, True, True)

                            Case "Polyline"

                                Dim Ply3 As Polyline = SupExtBlockRec.AddLwPolyline(Ms3, Pth3, Nothing)
                                Ply3.SetPropertiesFrom(Spl3)
                                Spl3.SwapIdWith(Ply3.ObjectId, True, True)

                        End Select

                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        Spl3.Erase()
                    Next
                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                    Trx.Commit()
                End Using

        End Select

    End Sub


End Module
