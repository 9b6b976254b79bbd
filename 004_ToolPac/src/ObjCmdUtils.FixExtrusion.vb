' Normalizes the extrusion direction of selected drawing entities so that each one ends up with a
' normal of global +Z. The command prompts for a filtered selection and then works through every
' selected object inside one transaction. An entity whose normal IsInverted reports as inverted
' keeps its WCS geometry: its key points are saved, its normal is reset and the points are written
' back. Some other cases fill the per-entity point, bulge and closed-flag buffers instead. After
' each branch, a shared step turns those buffers into a lightweight polyline or a 3D polyline,
' swaps ObjectIds with the original and erases the original. Two counters report processed and
' converted totals once the transaction commits.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Module ObjCmdUtils


    Public Sub FixExtrusion()
        ' tme: Inverts Polyline Stored Coordinates so that Z_Extrusion >= 0 
        '      and Polyline Normal = Global Z Direction
        '      Update All Commands which Use Polyline Coordinates after using this Command 
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' The warning is echoed before the selection prompt, so the user sees it before choosing
        ' objects.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Warning: Converts Non-Ortho Objects to 3dPolylines !!!", True)

        Dim objTypedValueList As New List(Of TypedValue)
        ' POLYLINE matches both 2D and 3D polylines, but no branch below handles Polyline3d, so
        ' selected 3D polylines pass through unchanged and uncounted.
        objTypedValueList.Add(New TypedValue(DxfCode.Start, "ARC,CIRCLE,INSERT,LINE,LWPOLYLINE,POINT,POLYLINE,SOLID,TEXT"))
        Dim objSelFilter As New SelectionFilter(objTypedValueList.ToArray)
        ' On any status other than OK (for example a cancelled prompt), the whole command does
        ' nothing.
        Dim objSelStatus As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(objSelFilter)

        If (objSelStatus.Status = PromptStatus.OK) Then

            ' Counts every entity with a non-zero normal that entered a branch, whether it was
            ' corrected in place or replaced.
            Dim intCountEntI As Integer   ' Entities Fixed
            ' Incremented only on the 3D branch of the replacement step, so flat replacements
            ' built as lightweight polylines are not included.
            Dim intCountEntO As Integer   ' 3dPolylines Created

            Using BegTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                For Each ObjId As ObjectId In objSelStatus.Value.GetObjectIds  ' Iterates Objects
                    ' Opened read-only; each branch calls UpgradeOpen only after confirming the
                    ' normal is non-zero.
                    Dim objEntity As Entity = BegTrans.GetObject(ObjId, OpenMode.ForRead, False)
                    ' These three buffers are recreated for every object so that points from one
                    ' entity never reach the replacement of another; an empty point list means no
                    ' replacement.
                    Dim PlineClosedI As Boolean = False    ' Explicit Polyline Close (for Later Creation)
                    Dim PlineBulgesI As New List(Of Double)    ' Explicit Polyline Bulges (for Later Creation)
                    Dim PlinePointsI As New List(Of Point3d)   ' 3dPoints List (for Later Creation)

                    If TypeOf (objEntity) Is Arc Then ' Arc

                        Dim objArc As Arc = objEntity
                        Dim vecNormal As Vector3d = objArc.Normal
                        ' A zero-length normal skips the entity entirely, and it is not counted.
                        If vecNormal.Equals(New Vector3d) = False Then
                            objArc.UpgradeOpen()

                            If SupExtVector3d.IsInverted(objArc.Normal) = True Then ' Inverted Arc
                                Dim Center As Point3d = objArc.Center
                                Dim p0 As Point3d = objArc.StartPoint    ' Invert Arc X
                                Dim p1 As Point3d = objArc.EndPoint      ' Invert Arc Y
                                objArc.Normal = New Vector3d(0, 0, 1)
                                ' Start and end are swapped because mirroring the plane reverses
                                ' the arc's direction; angles come from 2D vectors center-to-end,
                                ' measured after the normal is reset.
                                objArc.StartAngle = SupExtPoint3d.To2D(Center).GetVectorTo(SupExtPoint3d.To2D(p1)).Angle ' Inverted Angles
                                objArc.EndAngle = SupExtPoint3d.To2D(Center).GetVectorTo(SupExtPoint3d.To2D(p0)).Angle
                            Else ' Convert to 3dPolyline
                                Dim objCArc As New CircularArc3d(objArc.StartPoint, SupExtArc.MidPoint(objArc), objArc.EndPoint)
                                ' The sampling tolerance scales with size, e.g. radius 10 gives
                                ' 0.01; the exact start and end points are then added at both
                                ' ends.
                                PlinePointsI = SupExtCircularArc.Points(objCArc, objArc.Radius * 0.001)
                                PlinePointsI.Insert(0, objArc.StartPoint)
                                PlinePointsI.Add(objArc.EndPoint)
                            End If
                            intCountEntI = intCountEntI + 1
                        End If

                    ElseIf TypeOf objEntity Is BlockReference Then ' Block Insert

                        Dim objBlockReference As BlockReference = objEntity
                        Dim vecNormal As Vector3d = objBlockReference.Normal
                        If vecNormal.Equals(New Vector3d) = False Then
                            objBlockReference.UpgradeOpen()
                            ' Only inverted inserts are changed; a non-inverted insert with a
                            ' non-zero normal is counted but left as it is.
                            If SupExtVector3d.IsInverted(objBlockReference.Normal) = True Then ' Inverted Insert
                                Dim iPoint3d As Point3d = objBlockReference.Position  ' Invert Insert
                                objBlockReference.Normal = New Vector3d(0, 0, 1)
                                ' The WCS insertion point saved before the normal change is
                                ' written back, so the block stays in place.
                                objBlockReference.Position = iPoint3d
                                ' Flipping the normal mirrors the OCS, so the X and Z scales are mirrored
                                ' and the rotation negated to keep the block's WCS geometry.
                                Dim iScale As Scale3d = objBlockReference.ScaleFactors
                                objBlockReference.ScaleFactors = New Scale3d(-iScale.X, iScale.Y, -iScale.Z)
                                objBlockReference.Rotation = -objBlockReference.Rotation
                            End If
                            intCountEntI = intCountEntI + 1
                        End If

                    ElseIf TypeOf objEntity Is Circle Then ' Circle

                        Dim objCircle As Circle = objEntity
                        Dim vecNormal As Vector3d = objCircle.Normal
                        If vecNormal.Equals(New Vector3d) = False Then
                            objCircle.UpgradeOpen()
                            ' A circle whose normal is not inverted is sampled into points and
                            ' later replaced, while an inverted one only has its normal reset
                            ' below.
                            If SupExtVector3d.IsInverted(objCircle.Normal) = False Then ' Convert to 3dPolyline
                                Dim objCArc As New CircularArc3d(objCircle.Center, objCircle.Normal, objCircle.Radius)
                                ' Tolerance is one thousandth of the radius, the same ratio used
                                ' for arcs.
                                PlinePointsI = SupExtCircularArc.Points(objCArc, objCircle.Radius * 0.001) ' Circle 3dPoints
                            End If
                            ' This runs for both cases; for a sampled circle it is replaced and
                            ' erased afterward anyway.
                            objCircle.Normal = New Vector3d(0, 0, 1)
                            intCountEntI = intCountEntI + 1
                        End If

                    ElseIf TypeOf objEntity Is Line Then ' Line

                        Dim objLine As Line = objEntity
                        Dim vecNormal As Vector3d = objLine.Normal
                        If vecNormal.Equals(New Vector3d) = False Then
                            objLine.UpgradeOpen()
                            If SupExtVector3d.IsInverted(objLine.Normal) = True Then ' Inverted Line
                                Dim iPointS As Point3d = objLine.StartPoint  ' Invert Line
                                Dim iPointE As Point3d = objLine.EndPoint
                                objLine.Normal = New Vector3d(0, 0, 1)
                                ' Reassigning the saved WCS endpoints after the normal change
                                ' keeps the line where it was.
                                objLine.StartPoint = iPointS
                                objLine.EndPoint = iPointE
                            Else ' Convert to 3dPolyline
                                Dim objCArc As New CircularArc3d(objLine.StartPoint, SupExtLine.MidPoint(objLine), objLine.EndPoint)
                                ' A fixed tolerance of 0.1 is used here, unlike the radius-scaled
                                ' value for arcs and circles, and the exact endpoints are added
                                ' around the sampled points.
                                PlinePointsI = SupExtCircularArc.Points(objCArc, 0.1) ' Line Midpoint Added
                                PlinePointsI.Insert(0, objLine.StartPoint)
                                PlinePointsI.Add(objLine.EndPoint)
                            End If
                            objLine.Normal = New Vector3d(0, 0, 1)
                            intCountEntI = intCountEntI + 1
                        End If

                    ElseIf TypeOf objEntity Is DBPoint Then ' Point

                        Dim objPoint As DBPoint = objEntity
                        Dim vecNormal As Vector3d = objPoint.Normal
                        If vecNormal.Equals(New Vector3d) = False Then
                            objPoint.UpgradeOpen()
                            ' Non-inverted points with a non-zero normal are counted but not
                            ' modified.
                            If SupExtVector3d.IsInverted(objPoint.Normal) = True Then ' Inverted Point
                                Dim iPoint3d As Point3d = objPoint.Position  ' Invert Point
                                objPoint.Normal = New Vector3d(0, 0, 1)
                                objPoint.Position = iPoint3d
                            End If
                            intCountEntI = intCountEntI + 1
                        End If

                    ElseIf TypeOf objEntity Is Polyline Then ' Polyline

                        Dim objPolyline As Polyline = objEntity
                        Dim vecNormal As Vector3d = objPolyline.Normal
                        If vecNormal.Equals(New Vector3d) = False Then
                            objPolyline.UpgradeOpen()

                            ' Vertices and bulges are captured before the normal changes, so they
                            ' reflect the original geometry.
                            Dim BulgeVertex3ds As New List(Of Vertex3d)
                            For i = 0 To objPolyline.NumberOfVertices - 1
                                BulgeVertex3ds.Add(New Vertex3d(objPolyline.GetPoint3dAt(i), objPolyline.GetBulgeAt(i)))
                            Next
                            ' Curve points are sampled only when the polyline has bulges, and
                            ' again before the normal is reset, for use if it turns out not to be
                            ' flat.
                            Dim BulgePoints3ds As List(Of Point3d) = If(objPolyline.HasBulges, SupExtEntity.Points(objPolyline, -1), Nothing)
                            objPolyline.Normal = New Vector3d(0, 0, 1)  ' Fix Z Invertion
                            For i = 0 To objPolyline.NumberOfVertices - 1
                                ' Each vertex is written back as its 2D XY from the saved point,
                                ' dropping the per-vertex Z; the single elevation then carries the
                                ' height.
                                objPolyline.SetPointAt(i, SupExtPoint3d.To2D(BulgeVertex3ds(i).Point)) ' Fix Z Invertion
                                objPolyline.SetBulgeAt(i, BulgeVertex3ds(i).Bulge)
                            Next
                            ' Flat case, e.g. vertex Z values that IsFlat accepts at precision 2:
                            ' elevation becomes the first vertex's Z rounded by RoundTo to 2
                            ' places, and no replacement is made.
                            If SupExtPoint3d.IsFlat(Vertex3dList.Points(BulgeVertex3ds), 2) = True Then
                                objPolyline.Elevation = SupGenDouble.RoundTo(BulgeVertex3ds.Item(0).Point.Z, 2)
                            Else
                                If objPolyline.HasBulges = True Then ' Conversion to 3dPolyline with Rounded Arcs  
                                    ' The arc-sampled points replace the vertices, so the 3D
                                    ' result approximates the bulges with straight segments.
                                    PlinePointsI = BulgePoints3ds
                                Else ' Conversion to 3dPolyline 
                                    PlinePointsI = Vertex3dList.Points(BulgeVertex3ds)
                                End If
                                ' Only the non-flat path carries the closed flag, because only
                                ' that path fills the point list and leads to a replacement.
                                PlineClosedI = objPolyline.Closed
                            End If
                            intCountEntI = intCountEntI + 1
                        End If

                    ElseIf TypeOf objEntity Is Polyline2d Then ' Polyline2d - Use Add Polyline Command

                        Dim objPolyline As Polyline2d = objEntity
                        Dim vecNormal As Vector3d = objPolyline.Normal
                        If vecNormal.Equals(New Vector3d) = False Then
                            ' Vertices are read through their ids; erased ones are skipped so they
                            ' add neither a point nor a bulge.
                            For Each id As ObjectId In objPolyline
                                If id.IsErased = False Then
                                    Dim vertex2d As Vertex2d = id.GetObject(OpenMode.ForRead)
                                    ' Bulges are collected only in this branch; only the flat
                                    ' lightweight path below uses them, and the 3D path keeps only
                                    ' the points.
                                    PlineBulgesI.Add(vertex2d.Bulge)
                                    PlinePointsI.Add(vertex2d.Position)
                                End If
                            Next
                            ' The Polyline2d itself is never upgraded; the replacement step
                            ' upgrades it just before erasing it.
                            PlineClosedI = objPolyline.Closed
                            intCountEntI = intCountEntI + 1
                        End If

                    ElseIf TypeOf objEntity Is Solid Then ' Solid
                        Dim objSolid As Solid = objEntity
                        Dim vecNormal As Vector3d = objSolid.Normal
                        If vecNormal.Equals(New Vector3d) = False Then
                            objSolid.UpgradeOpen()
                            If SupExtVector3d.IsInverted(objSolid.Normal) = True Then ' Inverted Solid
                                Dim iPoints As New List(Of Point3d)
                                ' A solid always has four corner points, indices 0 to 3, saved in
                                ' WCS before the normal reset.
                                For i As Integer = 0 To 3 ' Save Solid Points
                                    iPoints.Add(objSolid.GetPointAt(i))
                                Next
                                objSolid.Normal = New Vector3d(0, 0, 1)
                                For i As Integer = 0 To 3 ' Invert Solid Y
                                    ' Writing the saved corners back keeps the solid's shape and
                                    ' position under the new normal.
                                    objSolid.SetPointAt(i, iPoints(i))
                                Next
                            End If
                            intCountEntI = intCountEntI + 1
                        End If

                    ElseIf TypeOf objEntity Is DBText Then ' Text

                        Dim objDbText As DBText = objEntity
                        Dim vecNormal As Vector3d = objDbText.Normal
                        If vecNormal.Equals(New Vector3d) = False Then
                            objDbText.UpgradeOpen()
                            If SupExtVector3d.IsInverted(objDbText.Normal) = True Then ' Inverted Text  
                                Dim iPointP As Point3d = objDbText.Position  ' Invert Text X
                                Dim iPointA As Point3d = objDbText.AlignmentPoint
                                objDbText.Normal = New Vector3d(0, 0, 1)  ' Fix Z Invertion
                                objDbText.Position = iPointP
                                ' Both the position and the alignment point are restored, since
                                ' justified text keeps its placement through the alignment point.
                                objDbText.AlignmentPoint = iPointA
                            End If
                            intCountEntI = intCountEntI + 1
                        End If

                    End If

                    If PlinePointsI.Count > 0 Then ' Convert ent to *Pline3d
                        ' The block table record is the entity's own owner, so the replacement
                        ' lands in the same space or block definition.
                        Dim objBlockTableRecord As BlockTableRecord = objEntity.BlockId.GetObject(OpenMode.ForWrite) ' Add Polyline To Block Table Record
                        If SupExtPoint3d.IsFlat(PlinePointsI, 2) = True Then ' 2D Pline 
                            ' All points are moved to one Z, the first point's Z rounded by
                            ' RoundTo to 2 places, before building the lightweight polyline.
                            SupExtPoint3d.Flatten(PlinePointsI, SupGenDouble.RoundTo(PlinePointsI(0).Z, 2))
                            Dim ObjPolyline2d As Polyline = SupExtBlockRec.AddLwPolyline(objBlockTableRecord, PlinePointsI, PlineBulgesI)
                            ObjPolyline2d.Closed = PlineClosedI
                            ' Swapping ids makes anything that referenced the original ObjectId
                            ' refer to the new polyline; the original object is erased below.
                            ObjPolyline2d.SwapIdWith(objEntity.ObjectId, True, True)
                        Else ' 3D Pline
                            Dim ObjPolyline3d As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PlinePointsI), PlineClosedI)
                            ' Copies the original's common entity properties, such as layer and
                            ' color, before appending.
                            ObjPolyline3d.SetPropertiesFrom(objEntity)
                            objBlockTableRecord.AppendEntity(ObjPolyline3d)
                            ' Registering the new object with the transaction lets the commit
                            ' persist it.
                            BegTrans.AddNewlyCreatedDBObject(ObjPolyline3d, True)
                            ObjPolyline3d.SwapIdWith(objEntity.ObjectId, True, True)
                            intCountEntO = intCountEntO + 1
                        End If
                        ' Needed because the Polyline2d branch never opened the entity for write;
                        ' for the other branches the entity is already write-enabled.
                        If objEntity.IsWriteEnabled = False Then objEntity.UpgradeOpen()
                        objEntity.Erase()
                    End If
                Next
                ' Without this commit, every normal change, new polyline and erase would be rolled
                ' back when the transaction is disposed.
                BegTrans.Commit()
            End Using
            ' Reports both counters; the first includes entities corrected in place and replaced
            ' ones, the second only 3D polyline creations.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & intCountEntI & ") Objects Processed, (" & intCountEntO & ") Objects Converted to 3dPolylines.", True)
        End If

    End Sub


End Module
