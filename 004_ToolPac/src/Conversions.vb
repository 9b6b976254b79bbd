' Implements AutoCAD commands that replace drawing entities with equivalent ones. Legacy leaders
' and picked text become multileaders, and a picked line, arc, polyline, multiline or spline
' becomes a leader with new MText. Regions become polylines, 2D solids become closed polylines or
' 3D faces, and text becomes attribute definitions or MText. Each command first prompts on ActEdt,
' then does all its work inside one transaction on ActDbs: it appends the replacement to a block
' table record, erases the source and commits once at the end. A cancelled prompt or an exception
' therefore leaves the drawing unchanged. The two multileader conversions share the same dogleg
' placement steps, built on the point list from MtextRectangleX.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Module Conversions
#Region "Leader"
    '---------------------------------------------- LEADER convert to Mleader ----------------------------------------------
    ''' <summary>Converts Legacy Leader Entity to MLeader.</summary> 
    Sub LeaderToMleader()
        SetCommandHelp(ActEdt, "") ' F1 Help
        ' Group code 0 in a selection filter matches the entity's DXF type name, so the user can
        ' pick only legacy LEADER entities. Cancelling or an empty pick exits before any
        ' transaction starts.
        Dim Lngflags As New List(Of TypedValue)
        Lngflags.Add(New TypedValue(0, "LEADER"))
        Dim Leaderflt = New SelectionFilter(Lngflags.ToArray())
        Dim Leaderres As PromptSelectionResult = ActEdt.GetSelection(Leaderflt)
        If Leaderres.Status <> PromptStatus.OK Then Exit Sub ' ----------->>

        ' Every MTEXT in the drawing is gathered without prompting, as candidates for leaders
        ' whose own annotation is not an MText. If the drawing has none, the status is not OK and
        ' the candidate list below stays empty.
        Dim flags As TypedValue() = {New TypedValue(0, "MTEXT")}
        Dim mtextflt = New SelectionFilter(flags)
        Dim mtextres As PromptSelectionResult = ActEdt.SelectAll(mtextflt)
        '----------------------------------------------------------------
        Using tx As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim btrMsps As BlockTableRecord = tx.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
            ' Candidates sit in a mutable list so that each MText that gets used is removed and
            ' cannot be attached to a second leader.
            Dim Ldrs As New List(Of ObjectId)(Leaderres.Value.GetObjectIds())
            Dim Mtxs As New List(Of ObjectId)
            If mtextres.Status = PromptStatus.OK Then Mtxs.AddRange(mtextres.Value.GetObjectIds())
            ProgressInit(ActEdt, "Processing: ", Ldrs.Count)
            For Each ObjId As ObjectId In Ldrs
                Dim Ldr As Leader = tx.GetObject(ObjId, OpenMode.ForWrite)
                ' Newsel collects what is erased once the new multileader exists: the old leader
                ' and whichever MText it ends up using.
                Dim Newsel As New List(Of ObjectId)(New ObjectId() {Ldr.ObjectId})
                '---------------------------------------------------------------------------------------  
                Dim Mtx As MText = New MText()
                Mtx.SetDatabaseDefaults()
                Mtx.Contents = "\A1;"
                ' The attached annotation is opened with forceOpenOnLockedLayer set, so text on a
                ' locked layer can still be taken over and later erased.
                If Ldr.Annotation.IsValid AndAlso Ldr.Annotation.ObjectClass.DxfName = "MTEXT" Then
                    Mtx = tx.GetObject(Ldr.Annotation, OpenMode.ForWrite, False, True)
                    Mtxs.Remove(Ldr.Annotation)
                    Newsel.Add(Ldr.Annotation)
                End If
                If Mtx.Contents = "\A1;" Then
                    Dim clpsid As ObjectId = ObjectId.Null
                    Dim mindist As Double = Double.MaxValue
                    ' The search radius is two and a half text heights of the MText in hand. For
                    ' example, a height of 2.5 gives 6.25 drawing units, and any MText with no
                    ' point within that distance of the leader end is ignored.
                    Dim maxdist As Double = Mtx.TextHeight * 2.5
                    Dim pnt3d As GenTypeDef.PointXYZ = P3D2XYZ(Ldr.LastVertex)
                    ' For each remaining candidate, every point from MtextRectangleX is measured
                    ' against the old leader's last vertex. The candidate owning the closest point
                    ' under the radius wins, and because the test is strict, a tie keeps the first
                    ' one found.
                    For Each ID As ObjectId In Mtxs
                        Dim mtxrect As List(Of GenTypeDef.PointXYZ) = MtextRectangleX(tx.GetObject(ID, OpenMode.ForRead))
                        For Each rp As GenTypeDef.PointXYZ In mtxrect
                            Dim dx As Double = DistanceX(pnt3d, rp, False)
                            If dx < maxdist AndAlso dx < mindist Then
                                clpsid = ID
                                mindist = dx
                            End If
                        Next
                    Next
                    If clpsid.IsNull = False Then
                        Mtx = tx.GetObject(clpsid, OpenMode.ForWrite, False, True)
                        Mtxs.Remove(clpsid)
                        Newsel.Add(clpsid)
                    Else
                        ' With no text nearby, the marker MText gets "???", so the multileader is
                        ' still created with visible text the user can spot and edit.
                        Mtx.Contents = "???"
                    End If
                End If
                '---------------------------------------------------------------------------------------  
                Using Mldr As MLeader = New MLeader()
                    Mldr.SetDatabaseDefaults()
                    Dim LdrIdx As Integer = Mldr.AddLeader() ' New Leader in this MLeader 
                    Dim LineIdx As Integer = Mldr.AddLeaderLine(LdrIdx) ' New Line in this Leader 
                    '-------------------------------------
                    '   FirstVertex = AutoCAD Arrow
                    '   LastVertex = near Mtext Edge = dogleg start
                    '   Avoid crossing Mtext
                    Dim mtxrect As List(Of GenTypeDef.PointXYZ) = MtextRectangleX(Mtx)
                    Dim doglegend As GenTypeDef.PointXYZ
                    Dim Vtx0 = Ldr.StartPoint
                    Dim Vtx0xyz As GenTypeDef.PointXYZ = P3D2XYZ(Vtx0)
                    ' The leader line stops one dogleg length plus landing gap away from the text.
                    ' For example, a dogleg of 0.36 and a gap of 0.09 put the last vertex 0.45 out
                    ' from the chosen side.
                    Dim DoglegLength As Double = Mldr.DoglegLength + Mldr.LandingGap
                    Dim Vtx1 As Point3d
                    '-------------------------------------
                    If DistanceX(mtxrect(1), Vtx0xyz, False) < DistanceX(mtxrect(2), Vtx0xyz, False) Then
                        doglegend = PntPolarX(P3D2XYZ(HalfWayTo(XYZ2P3D(mtxrect(0)), XYZ2P3D(mtxrect(1)))), AzimuthX(mtxrect(2), mtxrect(1)), DoglegLength)
                        Mldr.SetDogleg(LdrIdx, Vector3d.XAxis)
                    Else
                        doglegend = PntPolarX(P3D2XYZ(HalfWayTo(XYZ2P3D(mtxrect(2)), XYZ2P3D(mtxrect(3)))), AzimuthX(mtxrect(1), mtxrect(2)), DoglegLength)
                        Mldr.SetDogleg(LdrIdx, Vector3d.XAxis.MultiplyBy(-1))
                    End If
                    Vtx1 = XYZ2P3D(doglegend)
                    '-------------------------------------
                    Mldr.AddFirstVertex(LineIdx, Vtx0)
                    Mldr.AddLastVertex(LineIdx, Vtx1)
                    '-----------------------------------------
                    Mldr.MText = Mtx
                    btrMsps.AppendEntity(Mldr)
                    tx.AddNewlyCreatedDBObject(Mldr, True)
                    For Each OI As ObjectId In Newsel
                        ' Each entity in Newsel is opened with forceOpenOnLockedLayer set, so
                        ' sources on locked layers are still removed.
                        Dim MEntBox As Entity = tx.GetObject(OI, OpenMode.ForWrite, False, True)
                        MEntBox.Erase()
                    Next
                End Using
                ' Mtx is either the marker that never entered the database or an MText opened in
                ' this transaction. It is disposed before the next leader is processed.
                Mtx.Dispose()
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
            ' Nothing is written until this single commit after every leader is converted, so an
            ' exception on any one leader discards the whole batch.
            tx.Commit()
        End Using
    End Sub

    '--------------------------------------------- Linear convert to Leader -----------------------------------------------
    ''' <summary>Converts Linear Entity [ Line| Polyline| Arc| Mline | Spline] to Leader </summary> 
    Sub LinearToLeader()
        SetCommandHelp(ActEdt, "") ' F1 Help
        ' Each AddAllowedClass with True accepts only that exact class, not derived ones, and the
        ' reject message is shown for anything else.
        Dim Entity1O As New PromptEntityOptions(vbCrLf + "DS> Linear Object to Convert:")
        Entity1O.SetRejectMessage(vbCrLf + "Select only supported objects !!!")
        Entity1O.AddAllowedClass(GetType(Arc), True)
        Entity1O.AddAllowedClass(GetType(Line), True)
        Entity1O.AddAllowedClass(GetType(Mline), True)
        Entity1O.AddAllowedClass(GetType(Polyline), True)
        Entity1O.AddAllowedClass(GetType(Spline), True)
        '----------------------------------------------------------------
        Dim Item1 As PromptEntityResult = ActEdt.GetEntity(Entity1O)
        If Item1.Status <> PromptStatus.OK Then Exit Sub ' ----------->>
        Dim Text1O As New PromptStringOptions(vbCrLf + "DS> Leader Text:")
        Dim textitm1 As PromptResult = ActEdt.GetString(Text1O)
        ' A cancelled text prompt also exits before the transaction, leaving the picked object
        ' untouched.
        If textitm1.Status <> PromptStatus.OK Then Exit Sub ' ----------->>
        '----------------------------------------------------------------
        Using tx As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim btrMsps As BlockTableRecord = tx.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
            '-----------------------------------------------------------------------------------------------
            Dim itm1Id As ObjectId = Item1.ObjectId
            Dim itm1 As Entity = itm1Id.GetObject(OpenMode.ForWrite)
            ' SupExtEntity.GetPoints supplies the points in order. The first becomes the arrow end
            ' and the last is where the text goes, so at least one point is required.
            Dim pts As List(Of Point3d) = SupExtEntity.GetPoints(itm1)
            Dim pt0 As Point3d = pts(0)
            Dim ptn As Point3d = pts(pts.Count - 1)
            '--------------------------- Mtext
            Dim mtxt As New MText()
            mtxt.SetDatabaseDefaults()
            ' The text goes on the side the object heads toward. When the last point lies right of
            ' the first, the text is left-attached and placed half a text height from it at angle
            ' 0; otherwise it is right-attached and placed at angle 270. For example, a start X of
            ' 0 and an end X of 10 give MiddleLeft.
            If ptn.X > pt0.X Then
                mtxt.Attachment = AttachmentPoint.MiddleLeft
                mtxt.Location = SupGenMath.PntPolar(ptn, 0, mtxt.TextHeight * 0.5, Double.MinValue)
            Else
                mtxt.Attachment = AttachmentPoint.MiddleRight
                mtxt.Location = SupGenMath.PntPolar(ptn, 270, mtxt.TextHeight * 0.5, Double.MinValue)
            End If
            SupExtText.SetContents(mtxt, textitm1.StringResult)
            mtxt.Width = 0 ' Assures single line
            ' The MText is made database-resident before the leader, so it has an ObjectId that
            ' can be assigned as the leader's annotation.
            btrMsps.AppendEntity(mtxt)
            tx.AddNewlyCreatedDBObject(mtxt, True)
            '--------------------------- Leader
            Dim newleader As New Leader
            newleader.SetDatabaseDefaults()
            ' The leader takes the drawing's current DIMSCALE, and SetPropertiesFrom below copies
            ' layer, colour and other common entity properties from the source object.
            newleader.Dimscale = ActDbs.Dimscale
            ' All points are appended in order, so the leader follows the same path. Arcs and
            ' splines are represented only by the points GetPoints returns.
            For Each Pnt As Point3d In pts
                newleader.AppendVertex(Pnt)
            Next
            newleader.HasArrowHead = True
            newleader.SetPropertiesFrom(itm1)
            btrMsps.AppendEntity(newleader)
            tx.AddNewlyCreatedDBObject(newleader, True)
            ' EvaluateLeader recomputes the leader geometry after the annotation is linked, so the
            ' leader attaches to the text.
            newleader.Annotation = mtxt.ObjectId
            newleader.EvaluateLeader()
            ' SwapIdWith gives the new leader the source object's identity, with xdata and
            ' extension dictionaries swapped too, so references to the original now reach the
            ' leader. itm1 then carries the leader's former id, and erasing it removes the old
            ' geometry.
            itm1.SwapIdWith(newleader.ObjectId, True, True)
            itm1.Erase()
            tx.Commit()
        End Using
    End Sub
#End Region
#Region "Misc."
    '--------------------------------------------- Region convert to Polyline -------------------------------------------------------
    ''' <summary>Converts AutoCad REGION objects to Polylines. </summary> 
    Sub RegionToPoly()
        SetCommandHelp(ActEdt, "") ' F1 Help
        Dim Rgnflags As New List(Of TypedValue)
        ' Only REGION entities can be selected.
        Rgnflags.Add(New TypedValue(0, "REGION"))
        Dim Rgnflt = New SelectionFilter(Rgnflags.ToArray())
        Dim Rgnsel As PromptSelectionResult = ActEdt.GetSelection(Rgnflt)
        If Rgnsel.Status <> PromptStatus.OK Then Exit Sub ' ----------->>

        Using tx As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim btrId As ObjectId = ActDbs.BlockTableId
            ' The model space record is fetched from the block table, so the polylines are always
            ' added to model space rather than the current space.
            btrId = CType(btrId.GetObject(OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace)
            Dim btrMsps As BlockTableRecord = btrId.GetObject(OpenMode.ForWrite)
            Dim EID As ObjectId() = Rgnsel.Value.GetObjectIds
            For Each ENO As ObjectId In EID
                Dim Rgn As Region = ENO.GetObject(OpenMode.ForWrite)
                If Rgn IsNot Nothing Then
                    ' SupExtRegion.ToPolylines returns objects that are appended and registered
                    ' with the transaction one by one; the region is erased only after all of them
                    ' are added.
                    Dim Plns As DBObjectCollection = SupExtRegion.ToPolylines(Rgn)
                    For Each Obj As DBObject In Plns
                        btrMsps.AppendEntity(Obj)
                        tx.AddNewlyCreatedDBObject(Obj, True)
                    Next
                    Rgn.Erase()
                End If
            Next
            tx.Commit()
        End Using
    End Sub

    '--------------------------------------------- Solid convert to -------------------------------------------------------
    ''' <summary>Converts AutoCad SOLID object to: POLY, FACE.. </summary> 
    Sub SolidToOther(ByVal CnvOpt As Integer)
        SetCommandHelp(ActEdt, "") ' F1 Help
        ' CnvOpt 1 makes a closed lightweight polyline and 2 makes a 3D face. For any other value
        ' no replacement is created, yet each selected solid is still erased at the end of the
        ' loop.
        Dim Lngflags As New List(Of TypedValue)
        Lngflags.Add(New TypedValue(0, "SOLID"))
        Dim Lnglflt = New SelectionFilter(Lngflags.ToArray())
        Dim Lngsel As PromptSelectionResult = ActEdt.GetSelection(Lnglflt)
        If Lngsel.Status <> PromptStatus.OK Then Exit Sub ' ----------->>

        Using tx As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim btrMsps As BlockTableRecord = tx.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
            Dim EID As ObjectId() = Lngsel.Value.GetObjectIds
            ProgressInit(ActEdt, "Processing: ", EID.Length)
            For Each ENO As ObjectId In EID
                Dim SLD As Solid = tx.GetObject(ENO, OpenMode.ForWrite)
                Select Case CnvOpt
                    Case 1 ' Polyline
                        Using Newp As New Polyline(4)
                            Newp.SetDatabaseDefaults()
                            ' A SOLID stores its corners in zigzag order, so taking them as 0, 1,
                            ' 3, 2 gives an outline that runs around the shape instead of crossing
                            ' itself.
                            Newp.AddVertexAt(0, SLD.GetPointAt(0).To2D(), 0.0, 0.0, 0.0)
                            Newp.AddVertexAt(1, SLD.GetPointAt(1).To2D(), 0.0, 0.0, 0.0)
                            Newp.AddVertexAt(2, SLD.GetPointAt(3).To2D(), 0.0, 0.0, 0.0)
                            Newp.AddVertexAt(3, SLD.GetPointAt(2).To2D(), 0.0, 0.0, 0.0)
                            ' Only layer and colour are copied from the solid; every other
                            ' property keeps the database defaults.
                            Newp.Layer = SLD.Layer
                            Newp.Color = SLD.Color
                            Newp.Closed = True
                            ' To2D drops each corner's Z, and Elevation 0 places the outline at Z
                            ' 0 whatever the solid's own height.
                            Newp.Elevation = 0
                            btrMsps.AppendEntity(Newp)
                            tx.AddNewlyCreatedDBObject(Newp, True)
                        End Using
                    Case 2 ' Face
                        ' The face uses the same 0, 1, 3, 2 corner order with all four edges
                        ' visible, and it keeps the full 3D corner points.
                        Using NewFace As New Face(SLD.GetPointAt(0), SLD.GetPointAt(1), SLD.GetPointAt(3), SLD.GetPointAt(2), True, True, True, True)
                            NewFace.SetDatabaseDefaults()
                            NewFace.LayerId = SLD.LayerId
                            NewFace.Color = SLD.Color
                            btrMsps.AppendEntity(NewFace)
                            tx.AddNewlyCreatedDBObject(NewFace, True)
                        End Using
                End Select
                SLD.Erase()
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
            tx.Commit()
        End Using
    End Sub
#End Region
#Region "Text"
    '--------------------------------------------- Text convert to ATTDEF -------------------------------------------------------
    ''' <summary>Converts a Simple Text object to AttDef.</summary> 
    Sub TextToAttDef()
        SetCommandHelp(ActEdt, "") ' F1 Help
        Dim Entity1O As New PromptEntityOptions(vbCrLf + "DS> Text Object:")
        Entity1O.SetRejectMessage(vbCrLf + "Select only TEXT objects !!!")
        ' Only single-line DBText is accepted; the picked entity is replaced by an attribute
        ' definition at the same place.
        Entity1O.AddAllowedClass(GetType(DBText), True)
        '----------------------------------------------------------------
        Dim Item1 As PromptEntityResult = ActEdt.GetEntity(Entity1O)
        If Item1.Status <> PromptStatus.OK Then Exit Sub ' ----------->>
        '----------------------------------------------------------------
        Using tx As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim btrMsps As BlockTableRecord = tx.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
            Using itm1 As DBText = tx.GetObject(Item1.ObjectId, OpenMode.ForWrite)
                Dim ONO As New PromptStringOptions(vbCrLf + "DS> Tag Name:")
                ONO.AllowSpaces = False
                ' The default tag is the text's contents with spaces removed, matching AllowSpaces
                ' False, which stops spaces from being typed.
                ONO.DefaultValue = itm1.TextString.Replace(" ", "")
                Dim ONO1 As PromptResult = ActEdt.GetString(ONO)
                ' Leaving here inside the transaction without Commit disposes it with no changes,
                ' so the text survives a cancelled prompt or a name rejected by IsValid.
                If ONO1.Status <> PromptStatus.OK Then Exit Sub ' ----------->>
                Dim nName As String = ONO1.StringResult
                If Not IsValid(nName) Then Exit Sub ' ----------->>
                Using newAtr As New AttributeDefinition()
                    newAtr.SetDatabaseDefaults()
                    newAtr.Color = itm1.Color
                    newAtr.Layer = itm1.Layer
                    ' Prompt, tag and default value all become the entered name, so the original
                    ' text contents are not carried into the attribute definition.
                    newAtr.Prompt = nName
                    newAtr.Rotation = itm1.Rotation
                    newAtr.Tag = nName
                    newAtr.TextStyleId = itm1.TextStyleId
                    newAtr.TextString = nName
                    newAtr.Position = itm1.Position
                    newAtr.Height = itm1.Height
                    newAtr.HorizontalMode = itm1.HorizontalMode
                    newAtr.VerticalMode = itm1.VerticalMode
                    ' AlignmentPoint is copied only when the justification is not left and
                    ' baseline (both modes 0), since only then does the alignment point locate the
                    ' text.
                    If newAtr.HorizontalMode <> 0 OrElse newAtr.VerticalMode <> 0 Then
                        newAtr.AlignmentPoint = itm1.AlignmentPoint
                    End If
                    btrMsps.AppendEntity(newAtr)
                    tx.AddNewlyCreatedDBObject(newAtr, True)
                End Using
                itm1.Erase()
                ' Commit sits inside the DBText Using block, so the text is erased and the
                ' definition saved in the same transaction.
                tx.Commit()
            End Using
        End Using
    End Sub

    '--------------------------------------------- Text convert to Leader -------------------------------------------------------
    ''' <summary>Converts a Text or Mtext object to Mleader.</summary> 
    Sub TextToLeader()
        Dim Entity1O As New PromptEntityOptions(vbCrLf + "DS> Select Text/Mtext Object:")
        Entity1O.SetRejectMessage(vbCrLf + "Select only TEXT/MTEXT objects !!!")
        Entity1O.AddAllowedClass(GetType(DBText), True)
        Entity1O.AddAllowedClass(GetType(MText), True)
        '----------------------------------------------------------------
        Dim Item1 As PromptEntityResult = ActEdt.GetEntity(Entity1O)
        If Item1.Status <> PromptStatus.OK Then Exit Sub ' ----------->>
        '----------------------------------------------------------------
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim pnt2 As PromptPointResult = ActEdt.GetPoint(vbLf + "DS> Arrow Point")
        If pnt2.Status <> PromptStatus.OK Then Exit Sub ' ----------->>
        ' GetPoint returns a UCS point; transforming it by CurrentUserCoordinateSystem gives the
        ' world coordinates the database stores.
        Dim ar_pnt As Point3d = pnt2.Value.TransformBy(ActEdt.CurrentUserCoordinateSystem)


        '----------------------------------------------------------------
        Using tx As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim btrMsps As BlockTableRecord = tx.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
            Dim mtxt As New MText()
            ' The source is opened with openErased and forceOpenOnLockedLayer set, so text on a
            ' locked layer is accepted.
            Dim itm As Entity = tx.GetObject(Item1.ObjectId, OpenMode.ForWrite, True, True)
            ' An MText is used as it is, while a DBText is converted by MtextFromTextX into the
            ' new MText, which is never itself added to the database.
            If TypeOf itm Is MText Then
                mtxt = itm
            ElseIf TypeOf itm Is DBText Then
                MtextFromTextX(itm, mtxt)
            End If
            ' The same side choice as in LeaderToMleader follows, with the picked arrow point in
            ' place of the old leader's start.
            Dim mtxtP As List(Of GenTypeDef.PointXYZ) = MtextRectangleX(mtxt)
            '----------------------------------------------------------------   Mleader
            Dim Mldr As MLeader = New MLeader()
            Mldr.SetDatabaseDefaults()
            Dim LdrIdx As Integer = Mldr.AddLeader() ' New Leader in this MLeader 
            Dim LineIdx As Integer = Mldr.AddLeaderLine(LdrIdx) ' New Line in this Leader 
            '-------------------------------------
            '   FirstVertex = AutoCAD Arrow
            '   LastVertex = near Mtext Edge = dogleg start
            '   Avoid crossing Mtext
            Dim doglegend As GenTypeDef.PointXYZ
            '-------------------------------------
            Dim Vtx1xyz As GenTypeDef.PointXYZ = P3D2XYZ(ar_pnt)
            Dim DoglegLength As Double = Mldr.DoglegLength + Mldr.LandingGap
            Dim Vtx1 As Point3d
            '-------------------------------------
            If DistanceX(mtxtP(1), Vtx1xyz, False) < DistanceX(mtxtP(2), Vtx1xyz, False) Then
                doglegend = PntPolarX(P3D2XYZ(HalfWayTo(XYZ2P3D(mtxtP(0)), XYZ2P3D(mtxtP(1)))), AzimuthX(mtxtP(2), mtxtP(1)), DoglegLength)
                Mldr.SetDogleg(LdrIdx, Vector3d.XAxis)
            Else
                doglegend = PntPolarX(P3D2XYZ(HalfWayTo(XYZ2P3D(mtxtP(2)), XYZ2P3D(mtxtP(3)))), AzimuthX(mtxtP(1), mtxtP(2)), DoglegLength)
                Mldr.SetDogleg(LdrIdx, Vector3d.XAxis.MultiplyBy(-1))
            End If
            Vtx1 = XYZ2P3D(doglegend)
            '-------------------------------------
            Mldr.AddFirstVertex(LineIdx, ar_pnt)
            Mldr.AddLastVertex(LineIdx, Vtx1)
            '-----------------------------------------
            Mldr.MText = mtxt
            btrMsps.AppendEntity(Mldr)
            tx.AddNewlyCreatedDBObject(Mldr, True)
            ' The source text is erased only after the multileader has been appended and
            ' registered, and mtxt is disposed after the commit.
            itm.Erase()
            tx.Commit()
            mtxt.Dispose()
        End Using
    End Sub

    '--------------------------------------------- Text convert to MTEXT -------------------------------------------------------
    ''' <summary>Converts Simple Text object to Mtext. </summary> 
    Sub TextToMtext()
        SetCommandHelp(ActEdt, "") ' F1 Help
        Dim flags As New List(Of TypedValue)
        ' DXF type TEXT limits the selection to single-line text entities.
        flags.Add(New TypedValue(0, "TEXT"))
        Dim flt = New SelectionFilter(flags.ToArray())
        Dim mtres As PromptSelectionResult = ActEdt.GetSelection(flt)
        If mtres.Status <> PromptStatus.OK Then Exit Sub ' ----------->>
        '----------------------------------------------------------------
        Using tx As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim btrMsps As BlockTableRecord = tx.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
            Dim oID As ObjectId() = mtres.Value.GetObjectIds
            For Each eNo As ObjectId In oID
                Dim txt As DBText = tx.GetObject(eNo, OpenMode.ForWrite)
                Using mtxt As New MText()
                    ' MtextFromTextX fills the new MText from each DBText. The MText is appended
                    ' and registered before End Using disposes it, and the original text is then
                    ' erased.
                    MtextFromTextX(txt, mtxt)
                    btrMsps.AppendEntity(mtxt)
                    tx.AddNewlyCreatedDBObject(mtxt, True)
                End Using
                txt.Erase()
            Next
            tx.Commit()
        End Using
    End Sub
#End Region
End Module
