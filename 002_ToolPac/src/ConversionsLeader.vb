' Turns curves, text and classic leaders into leader entities, each command working inside one
' transaction that erases the source entities before Commit. A curve becomes a classic Leader
' whose vertices come from GetPoints, with a new MText attached at its end. Text and old leaders
' become MLeaders that share one placement rule. MtextRectangleX supplies the text's corner
' points, and the side whose corner lies nearer the arrow point sets the dogleg direction. The
' last leader vertex is then placed a dogleg length plus landing gap beyond the middle of that
' side.
Imports System.Collections.Generic
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.EditorInput
Imports IntelliCAD.GraphicsInterface
Imports IntelliCAD.ApplicationServices
Partial Public Module Conversions

    ''' <summary>
    ''' Asks for an arc, line, multiline, polyline or spline and a text string. The curve is then
    ''' replaced by a Leader that runs through the points GetPoints returns for it, annotated by a
    ''' new MText at the last point.
    ''' </summary>
    Public Sub LinearToLeader()
        SetCommandHelp(ActEdt, "")
        Dim pointOptions As PromptEntityOptions = New PromptEntityOptions(vbCrLf & "DS> Linear Object to Convert:")
        pointOptions.SetRejectMessage(vbCrLf & "Select only supported objects !!!")
        pointOptions.AddAllowedClass(GetType(Arc), True)
        pointOptions.AddAllowedClass(GetType(Line), True)
        pointOptions.AddAllowedClass(GetType(Mline), True)
        pointOptions.AddAllowedClass(GetType(Polyline), True)
        pointOptions.AddAllowedClass(GetType(Spline), True)

        Dim pr As PromptEntityResult = ActEdt.GetEntity(pointOptions)
        If pr.Status = PromptStatus.OK Then
            Dim pStr As PromptStringOptions = New PromptStringOptions(vbCrLf & "DS> Leader Text:")
            Dim pCh As PromptResult = ActEdt.GetString(pStr)
            If pCh.Status = PromptStatus.OK Then
                Using act As Transaction = ActDbs.TransactionManager.StartTransaction()
                    Dim bTr As BlockTableRecord = act.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
                    Dim oId As ObjectId = pr.ObjectId
                    Dim oEnt As Entity = oId.GetObject(OpenMode.ForWrite)
                    Dim plPts As List(Of Point3d) = GetPoints(oEnt)
                    Dim plPx0 As Point3d = plPts.Item(0)
                    ' Only the first and last points are used here to choose the text side.
                    ' GetPoints has to yield at least one point, or Item(0) fails.
                    Dim plPx1 As Point3d = plPts.Item(plPts.Count - 1)
                    Dim mText As New MText
                    mText.SetDatabaseDefaults()
                    ' A path running rightward (last X greater than first X) gets the text
                    ' attached middle-left at its end, so the text reads away from the line;
                    ' otherwise it is attached middle-right. PntPolar moves the location off the
                    ' end point by half the default text height, using 0 in this branch and 270 in
                    ' the other.
                    If plPx1.X > plPx0.X Then
                        mText.Attachment = AttachmentPoint.MiddleLeft
                        mText.Location = PntPolar(plPx1, 0, mText.TextHeight * 0.5, Double.MinValue)
                    Else
                        mText.Attachment = AttachmentPoint.MiddleRight
                        mText.Location = PntPolar(plPx1, 270, mText.TextHeight * 0.5, Double.MinValue)
                    End If
                    SetContents(mText, pCh.StringResult)
                    ' Width 0 leaves the MText without wrapping, so the entered text stays on its
                    ' own lines.
                    mText.Width = 0.0
                    ' The MText must be in the database first, because the Leader later refers to
                    ' it by ObjectId.
                    bTr.AppendEntity(mText)
                    act.AddNewlyCreatedDBObject(mText, True)
                    Dim Leader As New Leader
                    Leader.SetDatabaseDefaults()
                    Leader.Dimscale = ActDbs.Dimscale
                    For Each pt As Point3d In plPts
                        Leader.AppendVertex(pt)
                    Next
                    Leader.HasArrowHead = True
                    ' SetPropertiesFrom copies the curve's common properties such as layer, color
                    ' and linetype to the leader.
                    Leader.SetPropertiesFrom(oEnt)
                    bTr.AppendEntity(Leader)
                    act.AddNewlyCreatedDBObject(Leader, True)
                    ' Annotation is set only once the leader is in the database, and
                    ' EvaluateLeader then recomputes the leader against its text.
                    Leader.Annotation = mText.ObjectId
                    Leader.EvaluateLeader()
                    ' SwapIdWith exchanges ids so that whatever referred to the curve now refers
                    ' to the leader. The curve, now holding the leader's former id, is what gets
                    ' erased.
                    oEnt.SwapIdWith(Leader.ObjectId, True, True)
                    oEnt.Erase()
                    act.Commit()
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks for a TEXT or MTEXT and an arrow point, then builds an MLeader carrying that MText, or
    ''' an MText converted from the text, and erases the picked entity.
    ''' </summary>
    Public Sub TextToLeader()
        Dim pointOptions As PromptEntityOptions = New PromptEntityOptions(vbCrLf & "DS> Select Text/Mtext Object:")
        pointOptions.SetRejectMessage(vbCrLf & "Select only TEXT/MTEXT objects !!!")
        pointOptions.AddAllowedClass(GetType(DBText), True)
        pointOptions.AddAllowedClass(GetType(MText), True)

        Dim pr As PromptEntityResult = ActEdt.GetEntity(pointOptions)
        If pr.Status = PromptStatus.OK Then
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim pPr As PromptPointResult = ActEdt.GetPoint(vbLf & "DS> Arrow Point")
            If pPr.Status = PromptStatus.OK Then
                ' GetPoint returns UCS coordinates, and transforming by the current UCS matrix
                ' gives the WCS point the leader needs.
                Dim pnArrow As Point3d = pPr.Value.TransformBy(ActEdt.CurrentUserCoordinateSystem)
                Using act As Transaction = ActDbs.TransactionManager.StartTransaction()
                    Dim bTr As BlockTableRecord = act.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
                    Dim mTx As New MText
                    ' The two extra True arguments open the entity even if it is erased or on a
                    ' locked layer.
                    Dim entI As Entity = act.GetObject(pr.ObjectId, OpenMode.ForWrite, True, True)
                    If TypeOf entI Is MText Then
                        ' An existing MText is reused directly as content, while a DBText is
                        ' converted into the fresh MText instead.
                        mTx = entI
                    ElseIf TypeOf entI Is DBText Then
                        MtextFromTextX(entI, mTx)
                    End If
                    Dim plMtxRec As List(Of PointXYZ) = MtextRectangleX(mTx)

                    Dim Leader As New MLeader
                    Leader.SetDatabaseDefaults()
                    Dim LeadInx As Integer = Leader.AddLeader
                    Dim linInx As Integer = Leader.AddLeaderLine(LeadInx)
                    Dim dogPnt As PointXYZ
                    Dim LeadPnt As PointXYZ = P3D2XYZ(pnArrow)
                    ' The end vertex is pushed this far off the text edge so that the dogleg and
                    ' landing gap fit between line and text.
                    Dim bufLen As Double = Leader.DoglegLength + Leader.LandingGap
                    Dim lnPnt As Point3d
                    ' Corners 1 and 2 are compared against the arrow point. If corner 1 is nearer,
                    ' the end point is the midpoint of corners 0 and 1, moved bufLen along
                    ' AzimuthX from corner 2 to corner 1, and the dogleg points along +X.
                    ' Otherwise the midpoint of corners 2 and 3 is moved the opposite way, with
                    ' the dogleg along -X.
                    If DistanceX(plMtxRec(1), LeadPnt, False) < DistanceX(plMtxRec(2), LeadPnt, False) Then
                        dogPnt = PntPolarX(P3D2XYZ(HalfWayTo(XYZ2P3D(plMtxRec(0)), XYZ2P3D(plMtxRec(1)))), AzimuthX(plMtxRec(2), plMtxRec(1)), bufLen)
                        Leader.SetDogleg(LeadInx, Vector3d.XAxis)
                    Else
                        dogPnt = PntPolarX(P3D2XYZ(HalfWayTo(XYZ2P3D(plMtxRec(2)), XYZ2P3D(plMtxRec(3)))), AzimuthX(plMtxRec(1), plMtxRec(2)), bufLen)
                        Leader.SetDogleg(LeadInx, Vector3d.XAxis.MultiplyBy(-1))
                    End If
                    lnPnt = XYZ2P3D(dogPnt)
                    Leader.AddFirstVertex(linInx, pnArrow)
                    Leader.AddLastVertex(linInx, lnPnt)
                    Leader.MText = mTx
                    bTr.AppendEntity(Leader)
                    act.AddNewlyCreatedDBObject(Leader, True)
                    entI.Erase()
                    act.Commit()
                    ' mTx is disposed only after Commit, once the leader already holds its
                    ' content.
                    mTx.Dispose()
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts each selected classic Leader into an MLeader that keeps the old start point as its
    ''' arrow. Text comes from the leader's annotation when that is an MTEXT; otherwise the nearest
    ''' free MTEXT in the drawing is used, and failing that a placeholder.
    ''' </summary>
    Public Sub LeaderToMleader()
        SetCommandHelp(ActEdt, "")
        Dim ssTypeValues As New List(Of TypedValue)
        ssTypeValues.Add(New TypedValue(DxfCode.Start, "LEADER"))
        Dim general As New SelectionFilter(ssTypeValues.ToArray)
        Dim pr As PromptSelectionResult = ActEdt.GetSelection(general)
        If pr.Status = PromptStatus.OK Then
            Dim ssTypeValuesA As TypedValue() = {New TypedValue(DxfCode.Start, "MTEXT")}
            Dim generalA As New SelectionFilter(ssTypeValuesA)
            ' SelectAll gathers every MTEXT in the drawing as candidates for leaders without
            ' attached text; when none are found, the candidate list starts empty.
            Dim prMTxt As PromptSelectionResult = ActEdt.SelectAll(generalA)
            Using act As Transaction = ActDbs.TransactionManager.StartTransaction()
                Dim bTr As BlockTableRecord = act.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
                Dim olLead As New List(Of ObjectId)(pr.Value.GetObjectIds)
                Dim olMTxt As New List(Of ObjectId)(If(prMTxt.Status = PromptStatus.OK, prMTxt.Value.GetObjectIds, New ObjectId() {}))
                ProgressInit(ActEdt, "Processing: ", olLead.Count)
                For Each oLead As ObjectId In olLead
                    Dim ldrCh As Leader = act.GetObject(oLead, OpenMode.ForWrite)
                    ' tmpId collects what is erased for this leader: the leader itself plus
                    ' whichever MText it ends up reusing.
                    Dim tmpId As New List(Of ObjectId)(New ObjectId() {ldrCh.ObjectId})
                    Dim mText As New MText
                    mText.SetDatabaseDefaults()
                    ' The bare format code doubles as a marker, since Contents still equals it
                    ' afterwards only if no text has been taken yet.
                    mText.Contents = "\A1;"
                    If ldrCh.Annotation.IsValid AndAlso ldrCh.Annotation.ObjectClass.DxfName = "MTEXT" Then
                        mText = act.GetObject(ldrCh.Annotation, OpenMode.ForWrite, False, True)
                        ' Removing the claimed MText from the candidates stops a later leader from
                        ' also choosing it as nearest text.
                        olMTxt.Remove(ldrCh.Annotation)
                        tmpId.Add(ldrCh.Annotation)
                    End If
                    If mText.Contents = "\A1;" Then
                        Dim oText As ObjectId = ObjectId.Null
                        Dim minDist As Double = Double.MaxValue
                        ' Search radius is 2.5 default text heights, e.g. 1.25 units for a 0.5
                        ' height. A corner wins only if it is inside that radius and closer than
                        ' every earlier hit.
                        Dim maxDist As Double = mText.TextHeight * 2.5
                        ' Distances run from the leader's last vertex, the end away from the
                        ' arrow, to each corner of every remaining candidate.
                        Dim pnLdr As PointXYZ = P3D2XYZ(ldrCh.LastVertex)
                        For Each oMTxt As ObjectId In olMTxt
                            For Each Corner As PointXYZ In MtextRectangleX(act.GetObject(oMTxt, OpenMode.ForRead))
                                Dim LenLead As Double = DistanceX(pnLdr, Corner, False)
                                If LenLead < maxDist AndAlso LenLead < minDist Then
                                    oText = oMTxt
                                    minDist = LenLead
                                End If
                            Next
                        Next
                        If Not oText.IsNull Then
                            mText = act.GetObject(oText, OpenMode.ForWrite, False, True)
                            olMTxt.Remove(oText)
                            tmpId.Add(oText)
                        Else
                            ' With no text nearby, the fresh MText keeps default properties and
                            ' shows "???" as its content.
                            mText.Contents = "???"
                        End If
                    End If

                    Using Leader As New MLeader
                        Leader.SetDatabaseDefaults()
                        Dim LeadInx As Integer = Leader.AddLeader
                        Dim linInx As Integer = Leader.AddLeaderLine(LeadInx)
                        Dim plMtextRec As List(Of PointXYZ) = MtextRectangleX(mText)
                        Dim dogPnt As PointXYZ
                        ' The arrow stays at the old leader's start point, and the dogleg side and
                        ' end vertex are chosen by the same corner comparison as for picked text.
                        Dim lnStart As Point3d = ldrCh.StartPoint
                        Dim pnArrow As PointXYZ = P3D2XYZ(lnStart)
                        Dim bufLen As Double = Leader.DoglegLength + Leader.LandingGap
                        Dim lnPnt As Point3d
                        If DistanceX(plMtextRec(1), pnArrow, False) < DistanceX(plMtextRec(2), pnArrow, False) Then
                            dogPnt = PntPolarX(P3D2XYZ(HalfWayTo(XYZ2P3D(plMtextRec(0)), XYZ2P3D(plMtextRec(1)))), AzimuthX(plMtextRec(2), plMtextRec(1)), bufLen)
                            Leader.SetDogleg(LeadInx, Vector3d.XAxis)
                        Else
                            dogPnt = PntPolarX(P3D2XYZ(HalfWayTo(XYZ2P3D(plMtextRec(2)), XYZ2P3D(plMtextRec(3)))), AzimuthX(plMtextRec(1), plMtextRec(2)), bufLen)
                            Leader.SetDogleg(LeadInx, Vector3d.XAxis.MultiplyBy(-1))
                        End If
                        lnPnt = XYZ2P3D(dogPnt)
                        Leader.AddFirstVertex(linInx, lnStart)
                        Leader.AddLastVertex(linInx, lnPnt)
                        Leader.MText = mText
                        bTr.AppendEntity(Leader)
                        act.AddNewlyCreatedDBObject(Leader, True)
                        For Each oId As ObjectId In tmpId
                            ' Opening with the force flag lets the old leader and reused text be
                            ' erased even on locked layers.
                            CType(act.GetObject(oId, OpenMode.ForWrite, False, True), Entity).Erase()
                        Next
                    End Using
                    mText.Dispose()
                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)
                act.Commit()
            End Using
        End If
    End Sub

End Module
