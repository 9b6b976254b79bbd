' Converts selected drawing entities into other entity types for BricsCAD or AutoCAD, chosen by
' the BRX_APP compile constant: classic leaders to multileaders, linear objects to leaders with
' text, regions to polylines, 2D solids to polylines or faces, and single-line text to attribute
' definitions, multileaders or multiline text. Each command prompts through the active editor and
' opens one transaction on the active database. It appends the new entities to the current space
' (model space for regions), erases the sources and commits at the end. An Exit Sub inside a
' transaction disposes it without commit, so nothing is changed. LeaderToMleader and TextToLeader
' share the same landing geometry, built from the four corners that MtextRectangleX returns for
' the text.
#If BRX_APP Then
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Windows
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.GraphicsInterface
Imports Teigha.Runtime
#Else
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
#End If

''' <summary>
''' Public, parameterless command bodies; each one works on the active editor and database through
''' the SupExt helpers.
''' </summary>
Public Module Conversions

    ''' <summary>
    ''' Replaces each selected LEADER with an MLeader that carries the leader's text. If the leader
    ''' has no attached MTEXT, the nearest free MTEXT found in the drawing is used instead.
    ''' </summary>
    Public Sub LeaderToMleader()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim lstFilterType As New List(Of TypedValue)
        With lstFilterType
            .Add(New TypedValue(DxfCode.Start, "LEADER"))
        End With
        Dim lstFilter As New SelectionFilter(lstFilterType.ToArray)
        Dim selResult As PromptSelectionResult
        selResult = SupExtEditor.ActEdt.GetSelection(lstFilter)
        If selResult.Status <> PromptStatus.OK Then Exit Sub

        Dim selResultLEN As PromptSelectionResult
        Dim lstFLTvlus(0) As TypedValue
        lstFLTvlus(0) = New TypedValue(DxfCode.Start, "MTEXT")

        Dim filterOption As New SelectionFilter(lstFLTvlus)
        ' Every MTEXT in the drawing becomes the candidate pool for leaders whose annotation is
        ' not attached MTEXT.
        selResultLEN = SupExtEditor.ActEdt.SelectAll(filterOption)

        Dim ta As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        Using ta
            Dim ms As BlockTableRecord = ta.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)
            Dim idsLeader As New List(Of ObjectId)(selResult.Value.GetObjectIds())
            ' Each text a leader takes is removed from this pool, so two leaders never share the
            ' same MTEXT.
            Dim idsMtext As New List(Of ObjectId)(selResultLEN.Value.GetObjectIds)

            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", idsLeader.Count)
            For Each idLED As ObjectId In idsLeader
                Dim led As Leader = ta.GetObject(idLED, OpenMode.ForWrite)
                ' Collects the source objects to erase once the MLeader exists: the leader itself
                ' plus whichever MText it takes over.
                Dim tmplIds As New List(Of ObjectId)(New ObjectId() {led.ObjectId})
                Dim mText As New MText
                mText.SetDatabaseDefaults()
                ' "\A1;" acts as a marker. If the contents still equal it below, no MTEXT annotation was
                ' attached and a nearby MTEXT must be searched for.
                mText.Contents = "\A1;"
                If led.Annotation.IsValid AndAlso led.Annotation.ObjectClass.DxfName = "MTEXT" Then
                    ' Arguments: openErased False, forceOpenOnLockedLayer True, so annotations on
                    ' locked layers can still be taken and later erased.
                    mText = ta.GetObject(led.Annotation, OpenMode.ForWrite, False, True)
                    idsMtext.Remove(led.Annotation)
                    tmplIds.Add(led.Annotation)
                End If
                '------- mText --------------------------------------------------------------
                If mText.Contents = "\A1;" Then
                    Dim idMtext As ObjectId = ObjectId.Null
                    Dim minDist As Double = Double.MaxValue
                    ' The search radius comes from the placeholder's default text height. For a
                    ' height of 2.5 it is 6.25 drawing units from the leader's last vertex.
                    Dim dist2Find As Double = mText.TextHeight * 2.5
                    Dim pntLast As PointXYZ = GenTypeDef.P3D2XYZ(led.LastVertex)

                    ' Tests every corner of every remaining candidate rectangle and keeps the
                    ' single closest one inside the radius. Example: corners at 3.0 and 5.0 both
                    ' qualify, and the text owning the 3.0 corner wins.
                    For Each idRef As ObjectId In idsMtext
                        Dim txtRef As MText = ta.GetObject(idRef, OpenMode.ForRead)
                        Dim lstVerts As List(Of PointXYZ) = GenOther.MtextRectangleX(txtRef)

                        For Each pntRef As PointXYZ In lstVerts
                            Dim dist As Double = GenMath.DistanceX(pntLast, pntRef, False)
                            If dist < dist2Find AndAlso dist < minDist Then
                                idMtext = idRef
                                minDist = dist
                            End If
                        Next
                    Next

                    If Not idMtext.IsNull Then
                        mText = ta.GetObject(idMtext, OpenMode.ForWrite, False, True)
                        idsMtext.Remove(idMtext)
                        tmplIds.Add(idMtext)
                    Else
                        ' With no text nearby, the MLeader still gets visible content instead of
                        ' the marker string.
                        mText.Contents = "???"
                    End If
                End If
                '------- MLeader ------------------------------------------------------------
                Using mld As New MLeader
                    mld.SetDatabaseDefaults()
                    Dim idx As Integer = mld.AddLeader
                    Dim lineidx As Integer = mld.AddLeaderLine(idx)
                    ' Corners of the text's bounding rectangle. The code relies on indices 0 to 3,
                    ' with edges 0–1 and 2–3 being the two sides the landing can attach to.
                    Dim dlgPathCoords As List(Of PointXYZ) = GenOther.MtextRectangleX(mText)
                    Dim pnt0_XYZ, pnt1_XYZ, pntEndDogLeg_XYZ As PointXYZ
                    Dim pnt0_P3D As Point3d = led.StartPoint
                    pnt0_XYZ = GenTypeDef.P3D2XYZ(pnt0_P3D)
                    ' Distance from the text edge to the end of the leader line. For example, a
                    ' dogleg of 8 and a gap of 2 place the vertex 10 units out.
                    Dim doglegPlus As Double = mld.DoglegLength + mld.LandingGap

                    ' When corner 1 is nearer the arrowhead than corner 2, the landing attaches at
                    ' the midpoint of edge 0–1. The last vertex is pushed away from the text along
                    ' the azimuth from corner 2 to corner 1, and the dogleg points +X. Otherwise
                    ' edge 2–3 is used with the reverse direction and a −X dogleg.
                    If GenMath.DistanceX(dlgPathCoords(1), pnt0_XYZ, False) < GenMath.DistanceX(dlgPathCoords(2), pnt0_XYZ, False) Then
                        pntEndDogLeg_XYZ = GenTypeDef.P3D2XYZ(SupExtPoint3d.HalfWayTo(GenTypeDef.XYZ2P3D(dlgPathCoords(0)), GenTypeDef.XYZ2P3D(dlgPathCoords(1))))
                        pnt1_XYZ = GenMath.PntPolarX(pntEndDogLeg_XYZ, GenMath.AzimuthX(dlgPathCoords(2), dlgPathCoords(1)), doglegPlus)
                        mld.SetDogleg(idx, Vector3d.XAxis)
                    Else
                        pntEndDogLeg_XYZ = GenTypeDef.P3D2XYZ(SupExtPoint3d.HalfWayTo(GenTypeDef.XYZ2P3D(dlgPathCoords(2)), GenTypeDef.XYZ2P3D(dlgPathCoords(3))))
                        pnt1_XYZ = GenMath.PntPolarX(pntEndDogLeg_XYZ, GenMath.AzimuthX(dlgPathCoords(1), dlgPathCoords(2)), doglegPlus)
                        mld.SetDogleg(idx, Vector3d.XAxis.MultiplyBy(-1))
                    End If

                    Dim pnt1_P3D As Point3d = GenTypeDef.XYZ2P3D(pnt1_XYZ)
                    ' The first vertex is the old leader's start point, where its arrowhead was;
                    ' the computed point becomes the landing end.
                    mld.AddFirstVertex(lineidx, pnt0_P3D)
                    mld.AddLastVertex(lineidx, pnt1_P3D)
                    ' The MLeader takes its own copy of the text's contents and formatting. This
                    ' is why the source MText can be erased below.
                    mld.MText = mText

                    ms.AppendEntity(mld)
                    ta.AddNewlyCreatedDBObject(mld, True)
                    '--- erase old stuff ------------------------------------------------------
                    For Each idRem As ObjectId In tmplIds
                        Dim tmpEnt As Entity = ta.GetObject(idRem, OpenMode.ForWrite, False, True)
                        tmpEnt.Erase()
                    Next
                End Using
                mText.Dispose()
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            ' One commit covers every leader. An exception part-way through discards all
            ' conversions rather than leaving some done.
            ta.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Builds a classic Leader through the vertices of one picked arc, line, mline, polyline or
    ''' spline. The new MText sits past the last vertex, and the Leader then takes over the source
    ''' object's identity.
    ''' </summary>
    Public Sub LinearToLeader()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim pntOpts As New PromptEntityOptions(vbCrLf & "DS> Linear Object to Convert:")
        pntOpts.SetRejectMessage(vbCrLf & "Select only supported objects !!!")
        pntOpts.AddAllowedClass(GetType(Arc), True)
        pntOpts.AddAllowedClass(GetType(Line), True)
        pntOpts.AddAllowedClass(GetType(Mline), True)
        pntOpts.AddAllowedClass(GetType(Polyline), True)
        pntOpts.AddAllowedClass(GetType(Spline), True)
        Dim selResult As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(pntOpts)
        If selResult.Status <> PromptStatus.OK Then Exit Sub

        Dim promptStrOpt As PromptStringOptions = New PromptStringOptions(vbCrLf & "DS> Leader Text:")
        Dim proStrRes As PromptResult = SupExtEditor.ActEdt.GetString(promptStrOpt)
        If proStrRes.Status <> PromptStatus.OK Then Exit Sub

        Using ta As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim ms As BlockTableRecord = ta.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)
            Dim selId As ObjectId = selResult.ObjectId
            Dim ent As Entity = selId.GetObject(OpenMode.ForWrite)
            ' The first point becomes the leader's first vertex, where the arrowhead is drawn. The
            ' last point is where the text is anchored.
            Dim points As List(Of Point3d) = SupExtEntity.GetPoints(ent)
            Dim firstPnt As Point3d = points(0)
            Dim lastPnt As Point3d = points(points.Count - 1)

            'create mtext first
            Dim mtx As New MText
            mtx.SetDatabaseDefaults()
            ' The text sits past the end the object runs toward: left-attached when the path ends
            ' further right, otherwise right-attached. It is offset by half the text height (1.25
            ' for a height of 2.5), at azimuth 0 or 270 (west): PntPolar takes degrees clockwise
            ' from north.
            If lastPnt.X > firstPnt.X Then
                mtx.Attachment = AttachmentPoint.MiddleLeft
                mtx.Location = SupGenMath.PntPolar(lastPnt, 0, mtx.TextHeight * 0.5, Double.MinValue)
            Else
                mtx.Attachment = AttachmentPoint.MiddleRight
                mtx.Location = SupGenMath.PntPolar(lastPnt, 270, mtx.TextHeight * 0.5, Double.MinValue)
            End If
            SupExtText.SetContents(mtx, proStrRes.StringResult)
            ' A width of zero keeps the text on one line with no wrapping.
            mtx.Width = 0.0
            ms.AppendEntity(mtx)
            ta.AddNewlyCreatedDBObject(mtx, True)

            'start creating the leader
            Dim led As New Leader()
            led.SetDatabaseDefaults()
            ' Copies the drawing's DIMSCALE so the arrowhead size matches the current dimension
            ' scale.
            led.Dimscale = SupExtDatabase.ActDbs.Dimscale
            For Each pnt As Point3d In points
                led.AppendVertex(pnt)
            Next
            led.HasArrowHead = True

            'set props and erase original
            led.SetPropertiesFrom(ent)
            ms.AppendEntity(led)
            ta.AddNewlyCreatedDBObject(led, True)
            ' The MText's ObjectId is valid only after it was appended above. EvaluateLeader then
            ' recomputes the leader geometry against the attached annotation.
            led.Annotation = mtx.ObjectId
            led.EvaluateLeader()
            ' The new leader takes over the source's ObjectId and handle, so references to the
            ' original now resolve to the leader. The object erased next is the original, now
            ' holding the leader's former id.
            ent.SwapIdWith(led.ObjectId, True, True)
            ent.Erase()

            ta.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Explodes each selected REGION into polylines with SupExtRegion.ToPolylines and then erases
    ''' the region.
    ''' </summary>
    Public Sub RegionToPoly()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim lstFilterType As New List(Of TypedValue)
        With lstFilterType
            .Add(New TypedValue(DxfCode.Start, "REGION"))
        End With
        Dim lstFilter As New SelectionFilter(lstFilterType.ToArray)
        Dim selResult As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(lstFilter)
        If selResult.Status <> PromptStatus.OK Then Exit Sub

        Using ta As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim bt As BlockTable = SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
            ' Unlike the other commands, the results always go to model space, whatever the
            ' current space is.
            Dim ms As BlockTableRecord =
                bt(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForWrite)
            For Each id As ObjectId In selResult.Value.GetObjectIds
                ' Opened through the top transaction, so the region's erase is committed or
                ' discarded together with the new polylines.
                Dim reg As Region = CType(id.GetObject(OpenMode.ForWrite), Region)
                If reg Is Nothing Then Continue For
                Dim coll As DBObjectCollection = SupExtRegion.ToPolylines(reg)
                For Each pline As DBObject In coll
                    ms.AppendEntity(CType(pline, Entity))
                    ta.AddNewlyCreatedDBObject(pline, True)
                Next
                reg.Erase()
            Next
            ta.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Replaces each selected 2D SOLID: option 1 gives a closed lightweight polyline, option 2
    ''' gives a 3D Face. Any other value creates nothing, but the solid is still erased.
    ''' </summary>
    Public Sub SolidToOther(CnvOpt As Integer)
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim lstFilterType As New List(Of TypedValue)
        With lstFilterType
            .Add(New TypedValue(DxfCode.Start, "SOLID"))
        End With
        Dim lstFilter As New SelectionFilter(lstFilterType.ToArray)
        Dim selResult As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(lstFilter)
        If selResult.Status <> PromptStatus.OK Then Exit Sub

        Using ta As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim ms As BlockTableRecord = ta.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)
            Dim ids As ObjectId() = selResult.Value.GetObjectIds
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", ids.Length)

            For Each id As ObjectId In ids
                Dim sld As Solid = ta.GetObject(id, OpenMode.ForWrite)
                Select Case CnvOpt
                    Case 1
                        Using pl As New Polyline(4)
                            pl.SetDatabaseDefaults()
                            ' A SOLID stores its third and fourth corners crosswise, so reading
                            ' them in the order 0, 1, 3, 2 walks the perimeter without a bow-tie.
                            ' To2D drops Z and elevation is set to 0, so the outline lies on the
                            ' XY plane.
                            pl.AddVertexAt(0, SupExtPoint3d.To2D(sld.GetPointAt(0)), 0, 0, 0)
                            pl.AddVertexAt(1, SupExtPoint3d.To2D(sld.GetPointAt(1)), 0, 0, 0)
                            pl.AddVertexAt(2, SupExtPoint3d.To2D(sld.GetPointAt(3)), 0, 0, 0)
                            pl.AddVertexAt(3, SupExtPoint3d.To2D(sld.GetPointAt(2)), 0, 0, 0)
                            pl.Layer = sld.Layer
                            pl.Color = sld.Color
                            pl.Closed = True
                            pl.Elevation = 0
                            ms.AppendEntity(pl)
                            ta.AddNewlyCreatedDBObject(pl, True)
                        End Using
                    Case 2
                        ' The same 0, 1, 3, 2 order is used here, but full 3D points are kept, and
                        ' all four edges are made visible.
                        Using fce As New Face(sld.GetPointAt(0),
                                              sld.GetPointAt(1),
                                              sld.GetPointAt(3),
                                              sld.GetPointAt(2),
                                              True, True, True, True)
                            fce.SetDatabaseDefaults()
                            fce.LayerId = sld.LayerId
                            fce.Color = sld.Color
                            ms.AppendEntity(fce)
                            ta.AddNewlyCreatedDBObject(fce, True)
                        End Using
                End Select
                sld.Erase()
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            ta.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Turns one picked TEXT into an attribute definition. The tag, prompt and default value all
    ''' come from the entered tag, and style, height, rotation and justification are copied from the
    ''' text.
    ''' </summary>
    Public Sub TextToAttDef()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim pntOpts As New PromptEntityOptions(vbCrLf & "DS> Text Object:")
        pntOpts.SetRejectMessage(vbCrLf & "Select only TEXT objects !!!")
        pntOpts.AddAllowedClass(GetType(DBText), True)
        Dim selResult As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(pntOpts)
        If selResult.Status <> PromptStatus.OK Then Exit Sub

        Using ta As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim ms As BlockTableRecord = ta.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)
            Using dbText As DBText = CType(ta.GetObject(selResult.ObjectId, OpenMode.ForWrite), DBText)
                Dim pntOpt As PromptStringOptions = New PromptStringOptions(vbCrLf & "DS> Tag Name:")
                pntOpt.AllowSpaces = False
                ' Spaces are not allowed in the tag, so the default is the text with its spaces
                ' removed. For example, "PART NO" offers "PARTNO".
                pntOpt.DefaultValue = dbText.TextString.Replace(" ", "")
                pntOpt.UseDefaultValue = True
                Dim pntRes As PromptResult = SupExtEditor.ActEdt.GetString(pntOpt)
                ' Leaving here disposes the transaction uncommitted, so the text is kept
                ' unchanged.
                If pntRes.Status <> PromptStatus.OK Then Exit Sub

                Dim attTag As String = pntRes.StringResult
                If Not SupExtStrings.IsValid(attTag) Then Exit Sub

                Using attDef As New AttributeDefinition()
                    attDef.SetDatabaseDefaults()
                    attDef.Color = dbText.Color
                    attDef.Layer = dbText.Layer
                    attDef.Prompt = attTag
                    attDef.Rotation = dbText.Rotation
                    attDef.Tag = attTag
                    attDef.TextStyleId = dbText.TextStyleId
                    attDef.TextString = attTag
                    attDef.Position = dbText.Position
                    attDef.Height = dbText.Height
                    attDef.HorizontalMode = dbText.HorizontalMode
                    attDef.VerticalMode = dbText.VerticalMode
                    ' Left/baseline text is placed by Position alone. Every other justification is
                    ' placed by AlignmentPoint, which therefore has to be copied too.
                    If attDef.HorizontalMode <> TextHorizontalMode.TextLeft OrElse attDef.VerticalMode <> TextVerticalMode.TextBase Then
                        attDef.AlignmentPoint = dbText.AlignmentPoint
                    End If
                    ms.AppendEntity(attDef)
                    ta.AddNewlyCreatedDBObject(attDef, True)
                End Using

                dbText.Erase()
                ta.Commit()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Builds an MLeader from a picked TEXT or MTEXT and a picked arrow point, using the same
    ''' landing rules as LeaderToMleader, then erases the source text.
    ''' </summary>
    Public Sub TextToLeader()
        Dim pntOpts As New PromptEntityOptions(vbCrLf & "DS> Select Text/Mtext Object:")
        pntOpts.SetRejectMessage(vbCrLf & "Select only TEXT/MTEXT objects !!!")
        pntOpts.AddAllowedClass(GetType(DBText), True)
        pntOpts.AddAllowedClass(GetType(MText), True)
        Dim selResult As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(pntOpts)
        If selResult.Status <> PromptStatus.OK Then Exit Sub

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim pntLed As PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbLf & "DS> Arrow Point")
        If pntLed.Status <> PromptStatus.OK Then Exit Sub
        ' The picked point is in UCS coordinates and is converted to WCS, because the leader
        ' vertices are stored in world coordinates.
        Dim wcsLed As Point3d = pntLed.Value.TransformBy(SupExtEditor.ActEdt.CurrentUserCoordinateSystem)

        Using ta As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim ms As BlockTableRecord = ta.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)
            Dim mText As New MText

            ' Arguments: openErased True, forceOpenOnLockedLayer True.
            Dim ent As Entity = ta.GetObject(selResult.ObjectId, OpenMode.ForWrite, True, True)
            If TypeOf (ent) Is MText Then
                mText = CType(ent, MText)
            ElseIf TypeOf (ent) Is DBText Then
                ' Single-line text is first rebuilt as a temporary MText, so the rectangle and
                ' landing logic below only ever handles MText.
                GenOther.MtextFromTextX(CType(ent, DBText), mText)
            End If
            Dim lstVerts As List(Of PointXYZ) = GenOther.MtextRectangleX(mText)
            Dim mld As New MLeader
            mld.SetDatabaseDefaults()
            Dim idx As Integer = mld.AddLeader
            Dim lineidx As Integer = mld.AddLeaderLine(idx)

            Dim pnt0_XYZ, pnt1_XYZ, EndExtLine_XYZ As PointXYZ
            Dim pnt0_P3D As Point3d = wcsLed
            pnt0_XYZ = GenTypeDef.P3D2XYZ(pnt0_P3D)
            Dim doglegPlus As Double = mld.DoglegLength + mld.LandingGap
            ' Nearer corner 1 means edge 0–1 and a +X dogleg. Otherwise edge 2–3 and a −X dogleg,
            ' with the landing end placed dogleg length plus landing gap away from the edge
            ' midpoint.
            If GenMath.DistanceX(lstVerts(1), pnt0_XYZ, False) < GenMath.DistanceX(lstVerts(2), pnt0_XYZ, False) Then
                EndExtLine_XYZ = GenTypeDef.P3D2XYZ(SupExtPoint3d.HalfWayTo(GenTypeDef.XYZ2P3D(lstVerts(0)), GenTypeDef.XYZ2P3D(lstVerts(1))))
                pnt1_XYZ = GenMath.PntPolarX(EndExtLine_XYZ, GenMath.AzimuthX(lstVerts(2), lstVerts(1)), doglegPlus)
                mld.SetDogleg(idx, Vector3d.XAxis)
            Else
                EndExtLine_XYZ = GenTypeDef.P3D2XYZ(SupExtPoint3d.HalfWayTo(GenTypeDef.XYZ2P3D(lstVerts(2)), GenTypeDef.XYZ2P3D(lstVerts(3))))
                pnt1_XYZ = GenMath.PntPolarX(EndExtLine_XYZ, GenMath.AzimuthX(lstVerts(1), lstVerts(2)), doglegPlus)
                mld.SetDogleg(idx, Vector3d.XAxis.MultiplyBy(-1))
            End If

            Dim pnt1_P3D As Point3d = GenTypeDef.XYZ2P3D(pnt1_XYZ)
            mld.AddFirstVertex(lineidx, wcsLed)
            mld.AddLastVertex(lineidx, pnt1_P3D)
            mld.MText = mText

            ms.AppendEntity(mld)
            ta.AddNewlyCreatedDBObject(mld, True)
            ent.Erase()
            ta.Commit()
            mText.Dispose()
        End Using
    End Sub
    ''' <summary>
    ''' Rebuilds every selected TEXT as an MText with MtextFromTextX and erases the original, all in
    ''' one transaction.
    ''' </summary>
    Public Sub TextToMtext()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim lstFilterType As New List(Of TypedValue)
        With lstFilterType
            .Add(New TypedValue(DxfCode.Start, "TEXT"))
        End With
        Dim lstFilter As New SelectionFilter(lstFilterType.ToArray)
        Dim selResult As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(lstFilter)
        If selResult.Status <> PromptStatus.OK Then Exit Sub

        Using ta As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim ms As BlockTableRecord = ta.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)
            Dim ids As ObjectId() = selResult.Value.GetObjectIds

            For Each id As ObjectId In ids
                Dim txt As DBText = ta.GetObject(id, OpenMode.ForWrite)
                Using mtx As New MText
                    ' MtextFromTextX fills the new MText from the text before it is appended, so
                    ' it enters the database already carrying the text's content.
                    GenOther.MtextFromTextX(txt, mtx)
                    ms.AppendEntity(mtx)
                    ta.AddNewlyCreatedDBObject(mtx, True)
                End Using
                txt.Erase()
            Next
            ta.Commit()
        End Using

    End Sub

End Module
