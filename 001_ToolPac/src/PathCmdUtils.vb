' Editor commands for selected linear figures (arcs, lines, mlines, polylines, splines): checking,
' breaking, closing, converting, densifying, re-grading, marking, offsetting, reordering,
' reporting, projecting, scaling, extending, selecting, tagging and weeding. Most commands share
' one path. They make a DXF type filtered selection, then ask for an option whose default comes
' from RegGetValue and is saved back with RegPutValue. A transaction then reads each figure's
' vertices with SupExtFigures.GetData, changes them, and writes them back with SetData or
' SetElevList before Commit. The private Fig* helpers open objects through the caller's
' transaction, so they must run inside one. Draw* markers are temporary editor graphics, cleared
' by DrawClear or a regeneration.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Wt = Teigha.DatabaseServices
Imports Btr = Teigha.DatabaseServices.BlockTableRecord
Imports Ent = Teigha.DatabaseServices.Entity
Imports Drw = Bricscad.ApplicationServices.Application
Imports ToolPac.SupExtEditor
Imports Wfm = System.Windows.Forms
Public Module PathCmdUtils

    ''' <summary>
    ''' Runs the chosen checks over each selected figure. For every failure it records a label
    ''' paired with the figure's extents, and the labels are drawn only after the transaction ends.
    ''' Nothing in the drawing is changed; the transaction is used only to read the figures.
    ''' </summary>
    Public Sub Audit()

        ' Clears markers left by an earlier run so the new dots and labels are not mixed with old
        ' ones.
        DrawClear(ActEdt)
        ActEdt.SetCommandHelp("")

        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim selFilList As New List(Of TypedValue)
        Dim SelFil As SelectionFilter
        ' DXF group 0 (DxfCode.Start) with a comma separated list matches any one of the named
        ' entity types; other entities are left out of the selection.
        selFilList.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")) 'Filter to selectable entities
        SelFil = New SelectionFilter(selFilList.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If selRes.Status <> PromptStatus.OK Then Exit Sub

        Dim proKeyOpt As Bricscad.EditorInput.PromptKeywordOptions
        Dim proKeyRes As PromptResult
        proKeyOpt = New PromptKeywordOptions(vbCrLf & "DS> Option:")
        proKeyOpt.Keywords.Add("All")
        proKeyOpt.Keywords.Add("Closing")
        proKeyOpt.Keywords.Add("Duplicates")
        proKeyOpt.Keywords.Add("Intersects")
        proKeyOpt.Keywords.Add("Region")
        ' The default is the last option saved under FigGeoAud, falling back to All the first
        ' time.
        proKeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigGeoAud", "PriOpt", "All")

        proKeyRes = ActEdt.GetKeywords(proKeyOpt)
        ' Keyword as well as OK counts as an answer here; any other status, such as a cancel, ends
        ' the command before anything is stored.
        If proKeyRes.Status <> PromptStatus.OK And proKeyRes.Status <> PromptStatus.Keyword Then Exit Sub

        ' The choice is saved before any checking, so it becomes the default next time even if no
        ' error is found.
        RegPutValue("ToolPac", "FigGeoAud", "PriOpt", proKeyRes.StringResult)

        Dim actOpt As String = proKeyRes.StringResult

        ' A list rather than a dictionary, because one figure can fail several checks and gets one
        ' label per failure, all centred on the same extents. Example: a figure with duplicate
        ' vertices whose region check also fails adds two entries with the same Extents3d, so the
        ' two labels overlap.
        Dim mrkEntLib As New List(Of KeyValuePair(Of String, Extents3d))

        'Get Figures from Selection Set
        Dim varVtx3dList As List(Of Vertex3d)
        Dim edbEnt As Ent
        Dim thsId As ObjectId
        Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each thsId In selRes.Value.GetObjectIds
                Dim thsPnt3dLst As List(Of Point3d)
                Dim inxInt As Boolean = False
                ' ObjectId.GetObject works through the transaction opened above; the entity is
                ' only read.
                edbEnt = thsId.GetObject(OpenMode.ForRead)
                ' Two views of the figure are taken. The vertex list (points with bulges) feeds
                ' the Closing and Duplicates checks. The point list from SupExtEntity.Points feeds
                ' the segment-by-segment intersection test.
                varVtx3dList = SupExtFigures.GetData(edbEnt)
                thsPnt3dLst = SupExtEntity.Points(edbEnt, -1)
                If actOpt = "All" Or actOpt = "Closing" Then 'Show Unclosed Figures
                    ' A figure is reported only when both hold: the entity is not flagged as
                    ' closed, and ClosesBad is true for its vertex list. A figure whose closed
                    ' flag is set is never reported here.
                    If Not SupExtEntity.IsClosed(edbEnt) And Vertex3dList.ClosesBad(varVtx3dList) Then
                        mrkEntLib.Add(New KeyValuePair(Of String, Extents3d)("Improperly\PClosed\PFigure", edbEnt.GeometricExtents))
                    End If
                End If
                If actOpt = "All" Or actOpt = "Duplicates" Then 'Show Duplicate Vertices
                    If Vertex3dList.HasDuplicates(varVtx3dList) Then
                        mrkEntLib.Add(New KeyValuePair(Of String, Extents3d)("Duplicate\PVertices\PDetected", edbEnt.GeometricExtents))
                    End If
                End If

                ' inxInt was reset to False for this figure at the top of the loop, so the flag
                ' and the label below reflect only this figure's segments.
                If actOpt = "All" Or actOpt = "Intersects" Then
                    Dim pnt0 As Point3d = Point3d.Origin
                    ' Only return codes 1, 3 and 4 of PntIntDirDir count as a hit; any other code
                    ' is ignored. pnt0 is the point DrawDot marks after a hit.
                    Dim fndInt As New List(Of Integer)({1, 3, 4})
                    ' Each segment (point i to i+1) is tested against every segment, itself and
                    ' both orders of each pair included, so n points give (n-1) squared tests.
                    ' Example: 5 points give 4 segments and 16 calls.
                    For ediInt1 As Integer = 0 To thsPnt3dLst.Count - 2
                        Dim pntBeg1 As Point3d = thsPnt3dLst.Item(ediInt1 + 0)
                        Dim pntEnd1 As Point3d = thsPnt3dLst.Item(ediInt1 + 1)
                        For ediInt2 As Integer = 0 To thsPnt3dLst.Count - 2
                            Dim pntBeg2 As Point3d = thsPnt3dLst.Item(ediInt2 + 0)
                            Dim pntEnd2 As Point3d = thsPnt3dLst.Item(ediInt2 + 1)
                            Dim intFnd As Integer = SupGenMath.PntIntDirDir(pntBeg1, pntEnd1, pntBeg2, pntEnd2, pnt0)
                            If fndInt.Contains(intFnd) Then
                                ' Code 1 is always drawn and flags the figure, with no check on
                                ' shared endpoints.
                                If intFnd = 1 Then
                                    DrawDot(ActEdt, pnt0, 10)
                                    inxInt = True
                                ElseIf intFnd = 3 Or intFnd = 4 Then
                                    ' For codes 3 and 4, a hit is ignored when the two segments
                                    ' meet end to start in either order, which is how consecutive
                                    ' segments of one figure touch. Any other pair with those
                                    ' codes is marked.
                                    If pntEnd1.Equals(pntBeg2) Then 'Same Figure Connecting Segments 
                                    ElseIf pntBeg1.Equals(pntEnd2) Then 'Same Figure Connecting Segments 
                                    Else
                                        DrawDot(ActEdt, pnt0, 10)
                                        inxInt = True
                                    End If
                                End If
                            End If
                        Next
                    Next
                    ' One label per figure, however many dots were drawn for it.
                    If inxInt = True Then
                        mrkEntLib.Add(New KeyValuePair(Of String, Extents3d)("Self\PIntersecting\PFigure", edbEnt.GeometricExtents))
                    End If
                End If

                If actOpt = "All" Or actOpt = "Region" Then
                    ' The figure alone is handed to Region.CreateFromCurves. The created regions
                    ' are never added to the drawing and are disposed at once. Only whether the
                    ' call throws matters: any exception adds the Region label.
                    Dim cre3Dcol As New DBObjectCollection 'Create Condition
                    cre3Dcol.Add(edbEnt)
                    Try
                        Dim reg2dobj As DBObjectCollection = Region.CreateFromCurves(cre3Dcol)
                        reg2dobj.Dispose()
                    Catch ex As Exception
                        mrkEntLib.Add(New KeyValuePair(Of String, Extents3d)("Region\PCheck\PFailed", edbEnt.GeometricExtents))
                    End Try

                End If

            Next
            ' Commit only ends the read-only transaction; nothing was written.
            traVar.Commit()
        End Using

        If mrkEntLib.Count > 0 Then
            For Each cmpMrk As KeyValuePair(Of String, Extents3d) In mrkEntLib
                ' Labels are placed at the centre of each figure's extents with the drawing's
                ' current text size (ActDbs.Textsize).
                DrawText(ActEdt, SupExtExtents3d.Center(cmpMrk.Value), cmpMrk.Key, ActDbs.Textsize, 0.0, 1)
            Next
            ' The markers are editor graphics, not entities, so a regeneration is what removes
            ' them.
            EchoString(ActEdt, "DS> Use the REGENALL command to remove markers.", True)
        Else
            EchoString(ActEdt, "DS> No errors detected in selected geometry.", True)
        End If

    End Sub

    ''' <summary>
    ''' Splits each selected figure at points found by the chosen option and hands them to
    ''' SupExtEntity.Break. Distance and Elevation open and commit one transaction per figure;
    ''' Surface and Vertices handle all figures in a single transaction.
    ''' </summary>
    Public Sub Break()

        ActEdt.SetCommandHelp("")
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim selFilList As New List(Of TypedValue)
        Dim SelFil As SelectionFilter
        selFilList.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")) 'Filter to selectable entities
        SelFil = New SelectionFilter(selFilList.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If selRes.Status <> PromptStatus.OK Then Exit Sub

        Dim proKeyOpt As Bricscad.EditorInput.PromptKeywordOptions
        Dim proKeyRes As PromptResult
        proKeyOpt = New PromptKeywordOptions(vbCrLf & "DS> Option:")
        proKeyOpt.Keywords.Add("Distance")
        proKeyOpt.Keywords.Add("Elevation")
        proKeyOpt.Keywords.Add("Surface")
        proKeyOpt.Keywords.Add("Vertices")
        proKeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigBrkElv", "PriOpt", "Elevation")

        proKeyRes = ActEdt.GetKeywords(proKeyOpt)
        ' Keyword status is accepted as well as OK, as in Audit.
        If proKeyRes.Status <> PromptStatus.OK And proKeyRes.Status <> PromptStatus.Keyword Then Exit Sub

        RegPutValue("ToolPac", "FigBrkElv", "PriOpt", proKeyRes.StringResult)
        Select Case proKeyRes.StringResult
            Case "Distance"
                Dim disDouOpt As New PromptDoubleOptions(vbCrLf & "DS> Break Distance:")
                ' Zero is refused because the answer becomes the Step of the For loop below, and a
                ' zero step would never advance.
                disDouOpt.AllowZero = False
                Dim disDouRes As PromptDoubleResult = ActEdt.GetDouble(disDouOpt)
                If disDouRes.Status <> PromptStatus.OK Then Exit Sub
                ' Each figure gets its own transaction and commit, so figures already broken stay
                ' broken if a later one throws.
                For Each thsId In selRes.Value.GetObjectIds
                    Dim brkPnt3dLst As New List(Of Point3d)
                    Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim edbEnt As Ent = thsId.GetObject(OpenMode.ForRead)
                        ' The entity is cast to Curve to reach GetDistanceAtParameter and
                        ' GetPointAtDist.
                        Dim edbCrv As Wt.Curve = edbEnt
                        ' Break points are placed every step up to the length along the figure,
                        ' with the end included when it lands exactly. Example: length 100 and
                        ' step 30 break at 30, 60 and 90.
                        For ediDou As Double = disDouRes.Value To edbCrv.GetDistanceAtParameter(edbCrv.EndParam) Step disDouRes.Value
                            brkPnt3dLst.Add(edbCrv.GetPointAtDist(ediDou))
                        Next
                        SupExtEntity.Break(edbEnt, brkPnt3dLst, True)
                        traVar.Commit()
                    End Using
                Next
            ' Finds where each segment's straight line between its two vertices passes the entered
            ' elevation.
            Case "Elevation"
                Dim elvDou As New PromptDoubleOptions(vbCrLf & "DS> Break Elevation:")
                Dim elvRes As PromptDoubleResult = ActEdt.GetDouble(elvDou)
                If elvRes.Status <> PromptStatus.OK Then Exit Sub
                For Each thsObjId As ObjectId In selRes.Value.GetObjectIds
                    Dim brkPnt3dLst As New List(Of Point3d)
                    Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim edbEnt As Ent = thsObjId.GetObject(OpenMode.ForRead)
                        Dim thsVtx3dList As List(Of Vertex3d) = SupExtFigures.GetData(edbEnt)
                        Dim thsPnt3dLst As List(Of Point3d) = Vertex3dList.Points(thsVtx3dList)
                        ' A flat figure gets no break points, but Break is still called below with
                        ' the empty list.
                        If SupExtPoint3d.IsFlat(thsPnt3dLst, -1) = False Then 'Check for flat figure
                            If SupExtEntity.IsClosed(edbEnt) Then thsPnt3dLst.Add(thsPnt3dLst.Item(0)) 'Add First Point to close figure temporarily if necessary
                            ' Example: a closed square of 4 vertices now has 5 points, so the loop
                            ' tests 4 segments, the last being the closing one.
                            For varInt As Integer = 0 To thsPnt3dLst.Count - 2
                                Dim pntBeg0 As Point3d = thsPnt3dLst.Item(varInt + 0)
                                Dim pntEnd0 As Point3d = thsPnt3dLst.Item(varInt + 1)
                                ' Between decides whether the elevation lies within the two end
                                ' Zs. If so, DistOnLine gives a distance along the segment for
                                ' that elevation, and PntOnLine turns it into the break point.
                                ' Example: a segment from Z 10 to Z 20 and elevation 15 adds one
                                ' point; elevation 25 adds none.
                                If SupGenDouble.Between(elvRes.Value, pntBeg0.Z, pntEnd0.Z) Then
                                    Dim disOnLin As Double = SupExtPoint3d.DistOnLine(pntBeg0, pntEnd0, elvRes.Value)
                                    Dim pntNew As Point3d = SupGenMath.PntOnLine(pntBeg0, pntEnd0, disOnLin)
                                    brkPnt3dLst.Add(pntNew)
                                End If
                            Next
                        End If
                        SupExtEntity.Break(edbEnt, brkPnt3dLst, True)
                        traVar.Commit()
                    End Using
                Next
            ' One transaction covers all figures, and the surface is asked for once before the
            ' loop. An invalid answer from EditorSelect skips every figure, but the transaction is
            ' still committed.
            Case "Surface"
                Dim brkPnt3dLst As New List(Of Point3d)
                Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim supRes As String = Surfaces.EditorSelect
                    If SupExtStrings.IsValid(supRes) Then
                        For Each thsId As ObjectId In selRes.Value.GetObjectIds
                            Dim edbEnt As Ent = thsId.GetObject(OpenMode.ForRead)
                            Dim thsVtx3dList As List(Of Vertex3d) = SupExtFigures.GetData(edbEnt)
                            Dim thsPnt3dLst As List(Of Point3d) = Vertex3dList.Points(thsVtx3dList)
                            ' The break list is renewed per figure, so points of one figure never
                            ' reach another.
                            brkPnt3dLst = New List(Of Point3d)
                            ' Only consecutive vertex pairs are tested; unlike the Elevation
                            ' option, no closing segment is added for closed figures.
                            For varInt As Integer = 0 To thsPnt3dLst.Count - 2
                                Dim pntBeg0 As Point3d = thsPnt3dLst(varInt + 0)
                                Dim pntEnd0 As Point3d = thsPnt3dLst(varInt + 1)
                                Dim pntInt As Point3d = Surfaces.Intersection(supRes, pntBeg0, pntEnd0)
                                ' A point that fails IsValid means this segment gave no surface
                                ' intersection, so it adds nothing.
                                If Not SupExtPoint3d.IsValid(pntInt) Then Continue For
                                brkPnt3dLst.Add(pntInt)
                            Next
                            SupExtEntity.Break(edbEnt, brkPnt3dLst, True)
                        Next
                    End If
                    traVar.Commit()
                End Using
            ' Each figure is broken at every one of its own vertex points.
            Case "Vertices"
                Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
                    For Each thsId As ObjectId In selRes.Value.GetObjectIds
                        Dim edbEnt As Ent = thsId.GetObject(OpenMode.ForRead)
                        Dim thsVtx3dList As List(Of Vertex3d) = SupExtFigures.GetData(edbEnt)
                        Dim thsPnt3dLst As List(Of Point3d) = Vertex3dList.Points(thsVtx3dList)
                        SupExtEntity.Break(edbEnt, thsPnt3dLst, True)
                    Next
                    traVar.Commit()
                End Using
        End Select
    End Sub

    ''' <summary>
    ''' Closes each selected figure through FigClose. Standard only sets its closed flag; Building
    ''' first adds a computed closing vertex.
    ''' </summary>
    Public Sub Close()

        ActEdt.SetCommandHelp("")
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")

        Dim selFilList As New List(Of TypedValue)
        Dim SelFil As SelectionFilter
        ' ARC and LINE are missing from this filter, unlike the other commands, so only mlines,
        ' polylines and splines can be picked.
        selFilList.Add(New TypedValue(DxfCode.Start, "MLINE,POLYLINE,LWPOLYLINE,SPLINE")) 'Filter to selectable entities
        SelFil = New SelectionFilter(selFilList.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If selRes.Status <> PromptStatus.OK Then Exit Sub

        Dim proKeyOpt As Bricscad.EditorInput.PromptKeywordOptions
        Dim proKeyRes As PromptResult
        proKeyOpt = New PromptKeywordOptions(vbCrLf & "DS> Close Option ")
        proKeyOpt.Keywords.Add("Building")
        proKeyOpt.Keywords.Add("Standard")
        proKeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigEdtCls", "ClsOpt", "Standard")

        proKeyRes = ActEdt.GetKeywords(proKeyOpt)
        ' Only OK is accepted here; a Keyword status ends the command.
        If proKeyRes.Status <> PromptStatus.OK Then Exit Sub

        RegPutValue("ToolPac", "FigEdtCls", "ClsOpt", proKeyRes.StringResult)

        Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction()
            For Each thsId As ObjectId In selRes.Value.GetObjectIds()
                ' FigClose takes the top transaction, which is this one, so the call must stay
                ' inside the Using block; all figures are committed together.
                FigClose(thsId, proKeyRes.StringResult = "Building")
            Next
            traVar.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Replaces each selected figure with a new entity of the chosen kind built from its vertex
    ''' list, then erases the converted originals when DELOBJ asks for it.
    ''' </summary>
    Public Sub Convert()

        ActEdt.SetCommandHelp("")
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim selFilList As New List(Of TypedValue)
        Dim SelFil As SelectionFilter
        selFilList.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")) 'Filter to selectable entities
        SelFil = New SelectionFilter(selFilList.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If selRes.Status <> PromptStatus.OK Then Exit Sub

        Dim strLst As New List(Of String)
        ' The ids are copied into one collection that both passes below walk, so the type report
        ' and the conversion see the same figures in the same order.
        Dim objIdCol As New Teigha.DatabaseServices.ObjectIdCollection(selRes.Value.GetObjectIds)
        ' The first pass is read-only: it gathers the class names of the selected entities into
        ' strLst and echoes them joined by commas.
        Using trnCmm As Transaction = ActDbs.TransactionManager.StartTransaction()
            For Each thsId As Object In objIdCol
                Dim thsIdc As ObjectId = thsId
                Dim thsEnt As Ent = trnCmm.GetObject(thsIdc, OpenMode.ForRead)
                SupExtStrings.CheckAdd(strLst, SplitLast(thsEnt.GetType.ToString, ""))
            Next
            trnCmm.Commit()
        End Using
        EchoString(ActEdt, "DS> Selected Types: " & Joined(strLst, ","), True)

        Dim proKeyOpt As Bricscad.EditorInput.PromptKeywordOptions
        Dim proKeyRes As PromptResult
        proKeyOpt = New PromptKeywordOptions(vbCrLf & "DS> Convert to ")
        proKeyOpt.Keywords.Add("2dPoly")
        proKeyOpt.Keywords.Add("3dPoly")
        proKeyOpt.Keywords.Add("Mline")
        proKeyOpt.Keywords.Add("Spline")
        ' Unlike most prompts here, this default is fixed rather than read from stored settings,
        ' and the choice is not saved.
        proKeyOpt.Keywords.Default = "2dPoly"

        proKeyRes = ActEdt.GetKeywords(proKeyOpt)
        If proKeyRes.Status <> PromptStatus.OK Then Exit Sub

        ' Ids of converted figures are collected here and erased only after the loop, so no source
        ' entity is erased while it is still being read.
        Dim delObjIdLst As New List(Of ObjectId)
        Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction()
            ' New entities always go to model space, whatever space the originals were in.
            Dim thsBtr As Btr = ModelSpace(ActDbs, OpenMode.ForWrite) 'Model Space Current Space
            For Each thsId As Object In objIdCol
                Dim thsIdc As ObjectId = thsId
                Dim thsEnt As Ent = traVar.GetObject(thsIdc, OpenMode.ForWrite)
                Dim varVtx3dList As List(Of Vertex3d) = SupExtFigures.GetData(thsEnt)
                Dim clsFig As Boolean = SupExtEntity.IsClosed(thsEnt)
                ' Keywords are compared in upper case, so the capitals used in the keyword list do
                ' not matter.
                Select Case proKeyRes.StringResult.ToUpper
                    Case "2DPOLY"
                        ' A figure already of the target class is skipped and stays out of the
                        ' erase list. Type names match exactly: POLYLINE matches only the
                        ' lightweight Polyline class, so Polyline2d figures are converted too.
                        If thsEnt.GetType.Name.ToUpper = "POLYLINE" Then Continue For
                        ' The new entity is appended and registered with the transaction inside
                        ' the Using block; disposing the wrapper afterwards leaves it in the
                        ' drawing under the transaction.
                        Using thsNew As New Polyline(varVtx3dList.Count)
                            thsNew.SetPropertiesFrom(thsEnt)
                            For varInt As Integer = 0 To varVtx3dList.Count - 1
                                ' Vertices lose their Z through To2D; bulges are carried over, and
                                ' start and end widths are set to 0.
                                thsNew.AddVertexAt(varInt, SupExtPoint3d.To2D(varVtx3dList(varInt).Point), varVtx3dList(varInt).Bulge, 0, 0)
                            Next
                            ' The closed state of the source figure is kept.
                            thsNew.Closed = clsFig
                            ' Plinegen makes the linetype pattern run continuously through
                            ' vertices instead of restarting at each one.
                            thsNew.Plinegen = True
                            thsBtr.AppendEntity(thsNew)
                            traVar.AddNewlyCreatedDBObject(thsNew, True)
                        End Using
                        delObjIdLst.Add(thsIdc)
                    Case "3DPOLY"
                        If thsEnt.GetType.Name.ToUpper = "POLYLINE3D" Then Continue For
                        ' The 3D polyline is built from the vertex collection with the source's
                        ' closed state. SetData is then applied again with the same vertex list
                        ' after the entity is in the database.
                        Using thsNew As New Polyline3d(Poly3dType.SimplePoly, Vertex3dList.ToCollection(varVtx3dList), clsFig)
                            thsNew.SetPropertiesFrom(thsEnt)
                            thsBtr.AppendEntity(thsNew)
                            traVar.AddNewlyCreatedDBObject(thsNew, True)
                            SupExtFigures.SetData(thsNew, varVtx3dList)
                        End Using
                        delObjIdLst.Add(thsIdc)
                    Case "MLINE"
                        If thsEnt.GetType.Name.ToUpper = "MLINE" Then Continue For
                        ' Multiline: the style comes from the drawing's current multiline style,
                        ' the scale from CMLSCALE, and the normal is the Z axis. Only vertex
                        ' points are appended, so bulges are not carried over.
                        Using HolMln As New Wt.Mline()
                            HolMln.SetPropertiesFrom(thsEnt)
                            HolMln.Style = ActDbs.CmlstyleID
                            HolMln.Scale = Drw.GetSystemVariable("CMLSCALE")
                            HolMln.Normal = Vector3d.ZAxis
                            For varInt As Integer = 0 To varVtx3dList.Count - 1
                                HolMln.AppendSegment(varVtx3dList(varInt).Point)
                            Next
                            HolMln.IsClosed = clsFig
                            thsBtr.AppendEntity(HolMln)
                            traVar.AddNewlyCreatedDBObject(HolMln, True)
                        End Using
                        delObjIdLst.Add(thsIdc)
                    Case "SPLINE"
                        If thsEnt.GetType.Name.ToUpper = "SPLINE" Then Continue For
                        ' The spline is built from the vertex points with order 4 and fit
                        ' tolerance 0; bulges and the closed state are not carried over.
                        Using thsNew As New Spline(Vertex3dList.ToCollection(varVtx3dList), 4, 0)
                            thsNew.SetPropertiesFrom(thsEnt)
                            thsBtr.AppendEntity(thsNew)
                            traVar.AddNewlyCreatedDBObject(thsNew, True)
                        End Using
                        delObjIdLst.Add(thsIdc)
                End Select
            Next
            ' With DELOBJ at 0 the originals stay alongside the new entities; any positive value
            ' erases them.
            If Drw.GetSystemVariable("DELOBJ") > 0 Then ObjectErase(ActDbs, delObjIdLst)
            traVar.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Merges each figure's own vertices with the points SupExtEntity.Points returns for the target
    ''' distance. Every point is keyed by its distance along the curve in a SortedDictionary, which
    ''' orders them by station and drops points at an existing station. Only points are kept, so
    ''' bulges are lost, as the warning says.
    ''' </summary>
    Public Sub Densify()
        'Define Object Selection Factors
        ActEdt.SetCommandHelp("")
        EchoString(ActEdt, "DS> Warning: Removes arc segments in selected figures !!!", True)

        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim selFilList As New List(Of TypedValue)
        Dim SelFil As SelectionFilter
        selFilList.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")) 'Filter to selectable entities
        SelFil = New SelectionFilter(selFilList.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If selRes.Status <> PromptStatus.OK Then Exit Sub

        Dim disDouOpt As New PromptDistanceOptions(vbCrLf & "DS> Target Distance:")
        ' The prompt default is the last distance used under FigVtxDen, or 10 the first time.
        disDouOpt.DefaultValue = RegGetValue("ToolPac", "FigVtxDen", "MeaDis", 10.0)
        Dim disDouRes = ActEdt.GetDistance(disDouOpt)
        If disDouRes.Status <> PromptStatus.OK Then Exit Sub
        ' The distance is saved only after a valid answer, before the figures are changed.
        RegPutValue("ToolPac", "FigVtxDen", "MeaDis", disDouRes.Value)

        Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction()
            'Need to convert picked points to curve distances to sort and remove duplicates
            Dim thsBlk As Btr = ModelSpace(ActDbs, OpenMode.ForWrite) 'Model Space Current Space
            For Each thsId In selRes.Value.GetObjectIds
                ' The same id is opened twice: as a Curve for the distance queries, and as an
                ' Entity for reading and writing the vertex list.
                Dim thsCrv As Wt.Curve = thsId.GetObject(OpenMode.ForRead)
                Dim thsEnt As Ent = thsId.GetObject(OpenMode.ForWrite)
                Dim vtxDicOrg As New SortedDictionary(Of Double, Vertex3d)
                Dim thsDis As Double
                For Each thsVtx In SupExtFigures.GetData(thsEnt)
                    thsDis = thsCrv.GetDistAtPoint(thsVtx.Point)
                    ' Original vertices are added with Add, which throws on a key already present,
                    ' so they must lie at distinct distances; the sampled points below check with
                    ' ContainsKey instead.
                    vtxDicOrg.Add(thsDis, New Vertex3d(thsVtx.Point))
                Next thsVtx
                Dim pnt3dLst As List(Of Point3d) = SupExtEntity.Points(thsEnt, disDouRes.Value)
                For Each thsPnt As Point3d In pnt3dLst
                    thsDis = thsCrv.GetDistAtPoint(thsPnt)
                    ' Keys compare exactly, so a sampled point is skipped only when its distance
                    ' equals an existing key exactly. Example: vertices at 0 and 25 and samples at
                    ' 0, 10 and 20 give keys 0, 10, 20 and 25.
                    If vtxDicOrg.ContainsKey(thsDis) Then Continue For
                    vtxDicOrg.Add(thsDis, New Vertex3d(thsPnt))
                Next thsPnt
                ' Iterating the SortedDictionary yields vertices in increasing distance, so the
                ' new list runs from the start of the curve to its end.
                Dim varVtx3dList As New List(Of Vertex3d)(vtxDicOrg.Count)
                For Each thsVtx In vtxDicOrg
                    varVtx3dList.Add(thsVtx.Value)
                Next thsVtx
                ' SetData replaces the whole vertex list; the new Vertex3d objects were made from
                ' points only, so no arcs remain.
                SupExtFigures.SetData(thsEnt, varVtx3dList)
            Next thsId
            traVar.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Changes only the Z of every vertex of each selected figure. Flatten sets it to the value,
    ''' Lower subtracts the value, and Raise adds it. Example with value 2.5 on a vertex at Z 100:
    ''' Flatten gives 2.5, Lower 97.5 and Raise 102.5.
    ''' </summary>
    Public Sub Elevations()
        'Define Object Selection Factors
        ActEdt.SetCommandHelp("")
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim selFilList As New List(Of TypedValue)
        Dim SelFil As SelectionFilter
        selFilList.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")) 'Filter to selectable entities
        SelFil = New SelectionFilter(selFilList.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If selRes.Status <> PromptStatus.OK Then Exit Sub

        Dim proKeyOpt As Bricscad.EditorInput.PromptKeywordOptions
        Dim proKeyRes As PromptResult
        proKeyOpt = New PromptKeywordOptions(vbCrLf & "DS> Method:")
        proKeyOpt.Keywords.Add("Flatten")
        proKeyOpt.Keywords.Add("Lower")
        proKeyOpt.Keywords.Add("Raise")
        proKeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigElvOpt", "PrcMth", "Flatten")

        proKeyRes = ActEdt.GetKeywords(proKeyOpt)
        If proKeyRes.Status <> PromptStatus.OK Then Exit Sub

        Dim elvDouOpt As New PromptDoubleOptions(vbCrLf & "DS> Value:")
        elvDouOpt.AllowZero = True
        elvDouOpt.AllowNegative = True
        ' Zero, negative and empty answers are all permitted, with 0 as the default value.
        elvDouOpt.AllowNone = True
        elvDouOpt.DefaultValue = 0

        Dim elvDouRes As PromptDoubleResult = ActEdt.GetDouble(elvDouOpt)
        ' Anything other than OK ends the command. The method is saved only after the value is
        ' accepted, unlike most commands here.
        If elvDouRes.Status <> PromptStatus.OK Then Exit Sub
        RegPutValue("ToolPac", "FigElvOpt", "PrcMth", proKeyRes.StringResult)

        Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim thsBlk As Btr = ModelSpace(ActDbs, OpenMode.ForWrite) 'Model Space Current Space
            For Each thsId In selRes.Value.GetObjectIds
                Dim thsEnt As Ent = traVar.GetObject(thsId, OpenMode.ForWrite)
                Dim vtxLst As List(Of Vertex3d) = SupExtFigures.GetData(thsEnt)
                ' The new Z is written onto each vertex of vtxLst in turn; X and Y are rebuilt
                ' unchanged.
                For Each thsVtx In vtxLst
                    Dim vtxElv As Double = thsVtx.Point.Z
                    Select Case proKeyRes.StringResult
                        Case "Flatten"
                            vtxElv = elvDouRes.Value
                        Case "Lower"
                            vtxElv -= elvDouRes.Value
                        Case "Raise"
                            vtxElv += elvDouRes.Value
                    End Select
                    thsVtx.Point = New Point3d(thsVtx.Point.X, thsVtx.Point.Y, vtxElv)
                Next thsVtx
                ' Only the elevations are written back, through SetElevList, so the figure's plan
                ' geometry is untouched.
                SupExtFigures.SetElevList(thsEnt, Vertex3dList.Elevations(vtxLst))
            Next thsId
            traVar.Commit()
        End Using

    End Sub


    ''' <summary>
    ''' Works on one picked line, 3D polyline or spline. Report shows a table of stations and
    ''' per-segment grades. The other methods set vertex elevations between two picked vertices.
    ''' Elevations interpolates by distance, Project takes them from the straight line between the
    ''' picks, Grade applies a fixed percent slope, and Plane intersects a sloped plane.
    ''' </summary>
    Public Sub Grade()

        ActEdt.SetCommandHelp("")
        Dim entOpt As New PromptEntityOptions(vbLf & "DS> Select Figure:")
        entOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' The True argument allows only these exact classes, not classes derived from them.
        entOpt.AddAllowedClass(GetType(Line), True)
        entOpt.AddAllowedClass(GetType(Polyline3d), True)
        entOpt.AddAllowedClass(GetType(Spline), True)
        Dim entRes As PromptEntityResult = ActEdt.GetEntity(entOpt)
        If entRes.Status <> PromptStatus.OK Then Exit Sub
        Dim selOid As ObjectId = entRes.ObjectId

        Dim proKeyOpt As Bricscad.EditorInput.PromptKeywordOptions
        Dim proKeyRes As PromptResult
        proKeyOpt = New PromptKeywordOptions(vbCrLf & "DS> Method ")
        proKeyOpt.Keywords.Add("Elevations")
        proKeyOpt.Keywords.Add("Grade")
        proKeyOpt.Keywords.Add("Plane")
        proKeyOpt.Keywords.Add("proJect")
        proKeyOpt.Keywords.Add("Report")
        proKeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigGrdElv", "PrcMth", "Elevations")

        proKeyRes = ActEdt.GetKeywords(proKeyOpt)
        If proKeyRes.Status <> PromptStatus.OK Then Exit Sub
        RegPutValue("ToolPac", "FigGrdElv", "PrcMth", proKeyRes.StringResult)

        ' The database is taken from the active document directly here rather than through ActDbs.
        Dim thsDbs As Database = Drw.DocumentManager.MdiActiveDocument.Database

        Using traVar As Transaction = thsDbs.TransactionManager.StartTransaction()
            ' Opened for write up front because every method except Report writes elevations back
            ' through SetElevList.
            Dim selEnt As Ent = traVar.GetObject(selOid, OpenMode.ForWrite)
            Dim varVtx3dList As List(Of Vertex3d) = SupExtFigures.GetData(selEnt)
            If proKeyRes.StringResult.ToUpper = "REPORT" Then
                Dim dgdTbl As New Wfm.DataGridView
                Try
                    dgdTbl.AllowUserToAddRows = False
                    dgdTbl.RowHeadersVisible = False 'Don't show Row Heading Column
                    dgdTbl.Columns.Add("COL001", "Station") 'Don't use spaces in key.
                    dgdTbl.Columns.Add("COL002", "Elevation") 'Column Caption can have spaces
                    dgdTbl.Columns.Add("COL003", "Grade")
                    dgdTbl.Columns.Add("COL004", "Slope")
                    dgdTbl.Columns.Add("COL005", "Ratio")
                    dgdTbl.Columns.Add("COL006", "H-Dist")
                    dgdTbl.Columns.Add("COL007", "V-Dist")
                    dgdTbl.Columns.Add("COL008", "S-Dist")
                    ' jndInt counts vertex rows written so far; the first vertex gets no segment
                    ' row before it.
                    Dim jndInt As Integer = 0 'index
                    Dim slpPct As Double
                    Dim curEle As Double
                    Dim curDis As Double
                    Dim lstDis As Double
                    Dim lstEle As Double
                    ' Station is cumulative. Each vertex after the first adds the segment length
                    ' from Distance, using the previous vertex's bulge, since a segment's bulge is
                    ' stored on its start vertex.
                    For varInt As Integer = 0 To varVtx3dList.Count - 1
                        curEle = varVtx3dList.Item(varInt).Point.Z
                        ' For every vertex after the first, a segment row (grade, angle, ratio,
                        ' distances) is added before the vertex row, so the table alternates
                        ' vertex, segment, vertex.
                        If jndInt > 0 Then
                            curDis += SupGenMath.Distance(varVtx3dList(varInt - 1).Point, varVtx3dList(varInt).Point, varVtx3dList(varInt - 1).Bulge)
                            Dim disDif As Double = curDis - lstDis
                            Dim eleDif As Double = curEle - lstEle
                            ' Worked example: a segment with 100 horizontal and a rise of 2 gives
                            ' 2.0%, 1.15 degrees (atan 0.02), 50:1, H-Dist 100.00, V-Dist 2.00 and
                            ' S-Dist 100.020.
                            Dim hypInt As Double = Math.Sqrt(disDif ^ 2 + eleDif ^ 2)
                            ' IIf evaluates both arguments, so the division runs even when disDif
                            ' is 0. With doubles this gives Infinity or NaN rather than an
                            ' exception, and the 0 branch is returned.
                            slpPct = IIf(disDif > 0, eleDif / disDif * 100, 0)
                            Dim slpDeg As Double = IIf(disDif > 0, SupGenConvert.Rad2Deg(Math.Atan(eleDif / disDif)), 0) 'Degrees
                            ' The ratio is horizontal run over vertical rise. A flat segment
                            ' (eleDif 0) gives 0 and is shown as 0:1.
                            Dim rtoInt As Double = IIf(eleDif <> 0, Math.Abs(disDif) / Math.Abs(eleDif), 0)
                            Dim slpStr As String = Format(slpPct, "0.0") & "%"
                            Dim angStr As String = Format(slpDeg, "0.00") & "°"
                            ' Ratios of 9999 or more are shown as INF:1.
                            Dim ratStr As String = IIf(rtoInt < 9999, Format(rtoInt, "0") & ":1", "INF:1")
                            Dim offStr As String = Format(disDif, "0.00")
                            Dim rizStr As String = Format(eleDif, "0.00")
                            Dim hypStr As String = Format(hypInt, "0.000")
                            dgdTbl.Rows.Add("", "", slpStr, angStr, ratStr, offStr, rizStr, hypStr)
                            'Next Line Items to show as Gray
                            dgdTbl.Item(0, dgdTbl.Rows.Count - 1).Style.BackColor = Drawing.Color.Gainsboro
                            dgdTbl.Item(1, dgdTbl.Rows.Count - 1).Style.BackColor = Drawing.Color.Gainsboro
                        End If
                        Dim stnStr As String = Format(curDis, "0.00")
                        Dim eleStr As String = Format(curEle, "##,###.000")
                        ' Vertex rows fill only Station and Elevation; the loop below greys that
                        ' row's six segment columns, just as segment rows grey the first two.
                        dgdTbl.Rows.Add(stnStr, eleStr, "", "", "", "", "", "")
                        For varJnt As Integer = 2 To 7
                            dgdTbl.Item(varJnt, dgdTbl.Rows.Count - 1).Style.BackColor = Drawing.Color.Gainsboro
                        Next
                        ' lstDis and lstEle carry this vertex's station and elevation into the
                        ' next segment row.
                        lstDis = curDis
                        lstEle = curEle
                        jndInt += 1
                    Next
                    ' PromptOutput receives the filled grid; the Finally block disposes the grid
                    ' whether or not PromptOutput throws.
                    SupExtDataGrid.PromptOutput(dgdTbl)
                Finally
                    If dgdTbl IsNot Nothing Then dgdTbl.Dispose()
                End Try
            Else

                'Get good origin command setting
                Dim oldOsd As Short = Drw.GetSystemVariable("OSMODE") 'Store original system setting
                ' OSMODE is saved and set to 1 (endpoint snap) so picks land on vertices. The
                ' saved value is put back after the method branch below.
                EchoString(ActEdt, "DS> Osnap set to EndPoint ...", True)
                Drw.SetSystemVariable("OSMODE", 1) 'Endpoint Only

                ' Get two osnap points (pnt0, pnt1) on figure.
                Dim pnt0 As Point3d
                Dim pntOpt As New PromptPointOptions(vbCrLf & "DS> Figure Start Point (Enter for Beginning):")
                pntOpt.AllowNone = True ' Allow the return of an empty result object
                Dim pntRes As PromptPointResult = ActEdt.GetPoint(pntOpt)
                ' Any status other than OK, a cancel included, falls back to the figure's first
                ' vertex.
                If pntRes.Status = PromptStatus.OK Then 'User Input Segment Point
                    pnt0 = pntRes.Value
                Else           'Used beginning of Figure as start
                    pnt0 = varVtx3dList(0).Point
                End If
                If SupExtPoint3d.IsValid(pnt0) Then
                    DrawTriangle(ActEdt, pnt0, 10)

                    Dim pnt1 As Point3d
                    Dim pnpOpt As New PromptPointOptions(vbCrLf & "DS> Figure Ending Point (Enter for Last):")
                    pnpOpt.AllowNone = True ' Allow the return of an empty result object
                    Dim pnpRes As PromptPointResult = ActEdt.GetPoint(pnpOpt)
                    If pnpRes.Status = PromptStatus.OK Then 'User Input Segment Point
                        pnt1 = pnpRes.Value
                    Else           'Used End of Figure as End
                        ' As with the start point, any non-OK answer uses the last vertex.
                        pnt1 = varVtx3dList(varVtx3dList.Count - 1).Point
                    End If
                    If SupExtPoint3d.IsValid(pnt1) Then
                        DrawTriangle(ActEdt, pnt1, 10)

                        'Make Sure Both Picked Points were Vertices
                        Dim pnt0InLst As Boolean = False
                        Dim pnt1InLst As Boolean = False
                        ' The picks are compared with vertices using FuzzEquals here. Each method
                        ' below looks the picks up again with Vertex3dList.IndexOf and checks for
                        ' -1 before editing.
                        For Each varPnt As Point3d In Vertex3dList.Points(varVtx3dList)
                            If SupExtPoint3d.FuzzEquals(varPnt, pnt0) Then pnt0InLst = True
                            If SupExtPoint3d.FuzzEquals(varPnt, pnt1) Then pnt1InLst = True
                        Next
                        If Not pnt0InLst AndAlso Not pnt1InLst Then
                            EchoString(ActEdt, "DS> One or more picked points are not vertices of selected figure !!!", True)
                        Else
                            Select Case proKeyRes.StringResult.ToUpper
                                Case "ELEVATIONS", "PROJECT"
                                    ' The starting and ending elevations default to the picked
                                    ' points' own Z values.
                                    Dim begElvOpt As New PromptDoubleOptions(vbCrLf & "DS> Starting Elevation:")
                                    begElvOpt.AllowNone = True
                                    begElvOpt.DefaultValue = pnt0.Z
                                    Dim begElvRes As PromptDoubleResult = ActEdt.GetDouble(begElvOpt)
                                    If begElvRes.Status = PromptStatus.OK Then

                                        Dim endElvOpt As New PromptDoubleOptions(vbCrLf & "DS> Ending Elevation:")
                                        endElvOpt.AllowNone = True
                                        endElvOpt.DefaultValue = pnt1.Z
                                        Dim endElvRes As PromptDoubleResult = ActEdt.GetDouble(endElvOpt)
                                        If endElvRes.Status = PromptStatus.OK Then

                                            ' A result of -1 is not found; both picks must be
                                            ' vertices.
                                            Dim begVtxInx As Integer = Vertex3dList.IndexOf(varVtx3dList, pnt0)
                                            Dim endVtxInx As Integer = Vertex3dList.IndexOf(varVtx3dList, pnt1)

                                            Dim elvDif As Double
                                            Dim segLen As Double
                                            Dim begLen As Double
                                            If begVtxInx > -1 AndAlso endVtxInx > -1 Then
                                                ' After these calls, pnt0 and pnt1 carry the entered
                                                ' elevations, which the methods below read as pnt0.Z
                                                ' and pnt1.Z.
                                                SetElevAbsolute(pnt0, begElvRes.Value)
                                                SetElevAbsolute(pnt1, endElvRes.Value)
                                                ' Swapping points and indices together keeps each
                                                ' elevation with its pick while letting the loops
                                                ' below run in increasing index order.
                                                If begVtxInx > endVtxInx Then 'Look to make sure we proceed in increasing vertex index direction
                                                    AppSupport.SwapWith(pnt0, pnt1)
                                                    AppSupport.SwapWith(begVtxInx, endVtxInx)
                                                End If
                                                ' Elevations method: the ends get the entered
                                                ' values. Vertices between them get a share of the
                                                ' difference in proportion to their distance along
                                                ' the figure from the start pick.
                                                If proKeyRes.StringResult.ToUpper = "ELEVATIONS" Then
                                                    ' Assign selected points to vertex elevations
                                                    SetElevAbsolute(varVtx3dList(begVtxInx).Point, pnt0.Z)
                                                    SetElevAbsolute(varVtx3dList(endVtxInx).Point, pnt1.Z)
                                                    ' Calculate Intermediate Vertex Elevations
                                                    elvDif = pnt1.Z - pnt0.Z
                                                    segLen = 0
                                                    ' segLen is the full distance between the picks,
                                                    ' with arcs measured through their bulges.
                                                    For varInt As Integer = begVtxInx To endVtxInx - 1
                                                        segLen += SupGenMath.Distance(varVtx3dList(varInt).Point, varVtx3dList(varInt + 1).Point, varVtx3dList(varInt).Bulge)
                                                    Next
                                                    begLen = 0
                                                    ' The start vertex is visited with begLen 0, so it
                                                    ' receives pnt0.Z; the end vertex is not visited and
                                                    ' keeps the value set above. When both picks are the
                                                    ' same vertex the loop is empty, so a segLen of 0 is
                                                    ' never divided.
                                                    For varInt As Integer = begVtxInx To endVtxInx - 1
                                                        Dim perVal As Double = begLen / segLen
                                                        Dim newDif As Double = elvDif * perVal
                                                        Dim newElv As Double = pnt0.Z + newDif
                                                        SetElevAbsolute(varVtx3dList(varInt).Point, newElv)
                                                        begLen += SupGenMath.Distance(varVtx3dList(varInt).Point, varVtx3dList(varInt + 1).Point, varVtx3dList(varInt).Bulge)
                                                    Next

                                                ElseIf proKeyRes.StringResult.ToUpper = "PROJECT" Then
                                                    ' Assign selected points to vertex elevations
                                                    Using thsLin As New Line(pnt0, pnt1)
                                                        For vtxInx = begVtxInx To endVtxInx
                                                            Dim endPnt As Point3d = SupExtLine.SnapPoint(thsLin, varVtx3dList(vtxInx).Point)
                                                            SetElevAbsolute(varVtx3dList(vtxInx).Point, endPnt.Z)
                                                        Next
                                                    End Using
                                                End If
                                                ' Only elevations are written, leaving plan
                                                ' positions untouched; this one write covers both
                                                ' the Elevations and the Project branch.
                                                SupExtFigures.SetElevList(selEnt, Vertex3dList.Elevations(varVtx3dList))

                                            Else
                                                EchoString(ActEdt, "DS> One or more picks were not on figure vertices !!!", True)
                                            End If
                                        End If
                                    End If

                                ' Grade method: the start vertex gets the entered elevation, and
                                ' each following vertex adds its segment length times the percent
                                ' slope. The picks are not swapped here, so the slope runs from
                                ' the first pick toward the second.
                                Case "GRADE"
                                    Dim begElvOpt As New PromptDoubleOptions(vbCrLf & "DS> Starting Elevation:")
                                    begElvOpt.AllowNone = True
                                    begElvOpt.DefaultValue = pnt0.Z
                                    Dim begElvRes As PromptDoubleResult = ActEdt.GetDouble(begElvOpt)
                                    If begElvRes.Status = PromptStatus.OK Then

                                        ' begLen and elvDif from the two picks only set the
                                        ' default slope. Example: a distance of 200 with Z 50 and
                                        ' 54 suggests 2 percent.
                                        Dim begLen As Double = SupGenMath.Distance(pnt0, pnt1, False)
                                        Dim elvDif As Double = pnt1.Z - pnt0.Z

                                        Dim zerLenOpt As New PromptDoubleOptions(vbCrLf & "DS> Percent Slope:")
                                        zerLenOpt.DefaultValue = elvDif / begLen * 100
                                        Dim zerLenRes As PromptDoubleResult = ActEdt.GetDouble(zerLenOpt)
                                        If zerLenRes.Status = PromptStatus.OK Then

                                            'Set Important Values
                                            Dim perGrd As Double = zerLenRes.Value  'User input Percent Slope of flow line
                                            Dim begVtxInx As Integer = Vertex3dList.IndexOf(varVtx3dList, pnt0)
                                            Dim endVtxInx As Integer = Vertex3dList.IndexOf(varVtx3dList, pnt1)

                                            If begVtxInx > -1 AndAlso endVtxInx > -1 Then
                                                Dim segElv As Double = begElvRes.Value
                                                ' Example: a start of 100 at 2 percent with segments
                                                ' of 50 and 25 gives 100, 101 and 101.5.
                                                If begVtxInx < endVtxInx Then 'Figure beginning is first picked point
                                                    For varInt As Integer = begVtxInx To endVtxInx
                                                        SetElevAbsolute(varVtx3dList(varInt).Point, segElv)
                                                        If varInt < endVtxInx Then
                                                            Dim tmpLen As Double = SupGenMath.Distance(varVtx3dList(varInt).Point, varVtx3dList(varInt + 1).Point, varVtx3dList(varInt).Bulge)
                                                            ' The elevation is advanced after the current vertex
                                                            ' is set, and not past the last vertex.
                                                            segElv += tmpLen * (perGrd / 100.0)
                                                        End If
                                                    Next

                                                Else                              'User selected end segment first, work backwards to figure end
                                                    ' Backward walk for when the first pick comes later
                                                    ' in the list. The distance to the previous vertex
                                                    ' uses that vertex's bulge, since the segment starts
                                                    ' there. Equal indices also land here, and the loop
                                                    ' then only sets that one vertex.
                                                    For varInt As Integer = begVtxInx To endVtxInx Step -1 'end to beginning
                                                        SetElevAbsolute(varVtx3dList.Item(varInt).Point, segElv)
                                                        If varInt > endVtxInx Then 'don't add last length as it was done w/ the previous segment
                                                            Dim tmpLen As Double = SupGenMath.Distance(varVtx3dList.Item(varInt).Point, varVtx3dList.Item(varInt - 1).Point, varVtx3dList.Item(varInt - 1).Bulge)
                                                            segElv += tmpLen * (perGrd / 100.0)
                                                        End If
                                                    Next
                                                End If
                                                SupExtFigures.SetElevList(selEnt, Vertex3dList.Elevations(varVtx3dList))

                                            Else
                                                EchoString(ActEdt, "DS> One or more picks were not on figure vertices !!!", True)
                                            End If
                                        End If
                                    End If

                                ' Plane method: builds a plane through the start point and two
                                ' points beside the sloped direction point. Each vertex between
                                ' the picks gets the Z where a vertical line through it meets that
                                ' plane.
                                Case "PLANE"
                                    ' With OSNAPZ at 1, snapped points take the current elevation
                                    ' instead of their own Z. It is turned off for the picks and
                                    ' set back to the saved value at the end of this branch,
                                    ' whether or not it was changed.
                                    Dim varOsn As Short = Drw.GetSystemVariable("OSNAPZ") 'Store original system setting
                                    If varOsn = 1 Then
                                        EchoString(ActEdt, "DS> OSNAPZ set to 0 (Use Z-value of picked point) ...", True)
                                        Drw.SetSystemVariable("OSNAPZ", 0) 'Use Z of picked point
                                    End If

                                    'Get Two Points for plane definition
                                    Dim begPntOpt As New PromptPointOptions(vbCrLf & "DS> Plane Start:")
                                    Dim begPntRes As PromptPointResult = ActEdt.GetPoint(begPntOpt)
                                    If begPntRes.Status = PromptStatus.OK Then
                                        DrawSquare(ActEdt, begPntRes.Value, 10)
                                        EchoString(ActEdt, "", True)
                                        EchoString(ActEdt, "DS> Plane Start Elevation: " & begPntRes.Value.Z.ToString("0.000"), True)

                                        Dim enlPntOpt As New PromptPointOptions(vbCrLf & "DS> Plane Direction:")
                                        enlPntOpt.UseBasePoint = True
                                        enlPntOpt.BasePoint = begPntRes.Value
                                        Dim enlPntRes As PromptPointResult = ActEdt.GetPoint(enlPntOpt)
                                        If enlPntRes.Status = PromptStatus.OK Then
                                            DrawSquare(ActEdt, enlPntRes.Value, 10)

                                            Dim begPnt As Point3d = begPntRes.Value
                                            Dim enlPnt As Point3d = enlPntRes.Value
                                            Dim pntLen As Double = SupGenMath.Distance(begPnt, enlPnt, False)
                                            Dim elvDif As Double = enlPnt.Z - begPnt.Z

                                            Dim lenPerOpt As New PromptDoubleOptions(vbCrLf & "DS> Percent Slope:")
                                            lenPerOpt.DefaultValue = (elvDif) / pntLen * 100
                                            Dim lenPerRes As PromptDoubleResult = ActEdt.GetDouble(lenPerOpt)
                                            If lenPerRes.Status = PromptStatus.OK Then
                                                Dim slpPer As Double = lenPerRes.Value 'Percent Slope of Flow Line
                                                ' The direction point's Z is replaced so the line
                                                ' from start to direction point has the entered
                                                ' slope. Example: start Z 10, points 50 apart and 4
                                                ' percent give 12.
                                                SetElevAbsolute(enlPnt, begPnt.Z + pntLen * (slpPer / 100.0))

                                                'Define Plane of flow by two points and slope ray length
                                                Dim prpAzi As Double = SupGenMath.Azimuth(begPnt, enlPnt)
                                                ' Adding 270 and 90 to the azimuth gives the two
                                                ' perpendiculars to the direction. Both side points
                                                ' lie half the pick distance away at the direction
                                                ' point's Z, so the plane is level across the
                                                ' direction and sloped along it. In the example,
                                                ' they lie 25 to either side at Z 12.
                                                Dim pln1Pnt As Point3d = SupGenMath.PntPolar(enlPnt, prpAzi + 270, pntLen * 0.5, enlPnt.Z) 'Left Point away from beginning
                                                Dim pln2Pnt As Point3d = SupGenMath.PntPolar(enlPnt, prpAzi + 90, pntLen * 0.5, enlPnt.Z) 'Right Point away from beginning

                                                Dim begPntInx As Integer = Vertex3dList.IndexOf(varVtx3dList, pnt0)
                                                Dim endPntInx As Integer = Vertex3dList.IndexOf(varVtx3dList, pnt1)

                                                If begPntInx > -1 AndAlso endPntInx > -1 Then
                                                    If begPntInx > endPntInx Then 'Look to make sure we proceed in increasing vertex index direction
                                                        AppSupport.SwapWith(pnt0, pnt1)
                                                        AppSupport.SwapWith(begPntInx, endPntInx)
                                                    End If

                                                    For inxInt As Integer = begPntInx To endPntInx
                                                        Dim chkPnt As Point3d = varVtx3dList(inxInt).Point
                                                        ' Both ray points share the vertex X and Y, so the
                                                        ' ray is vertical; chkPnt is passed in and its Z is
                                                        ' then read as the plane elevation.
                                                        Dim ray1Pnt As Point3d = New Point3d(chkPnt.X, chkPnt.Y, 32000)
                                                        Dim ray2Pnt As Point3d = New Point3d(chkPnt.X, chkPnt.Y, 30000)
                                                        SupGenMath.RayPlaneIntersect(ray1Pnt, ray2Pnt, begPnt, pln1Pnt, pln2Pnt, chkPnt)
                                                        SetElevAbsolute(varVtx3dList(inxInt).Point, chkPnt.Z)
                                                    Next
                                                    SupExtFigures.SetElevList(selEnt, Vertex3dList.Elevations(varVtx3dList))
                                                Else
                                                    EchoString(ActEdt, "DS> One or more picks were not on figure vertices !!!", True)
                                                End If
                                            End If
                                        End If
                                    End If
                                    Drw.SetSystemVariable("OSNAPZ", varOsn) 'Set OSNAPZ to Original setting

                            End Select
                        End If 'Ends check if Picked Points were Vertices
                    End If

                End If 'Ends check of first picked points

                ' OSMODE is restored and markers are cleared on every non-Report path, including
                ' those that stop at a failed pick check.
                Drw.SetSystemVariable("OSMODE", oldOsd) 'Set OSNAP to Original setting
                DrawClear(ActEdt) 'Clear editor markers
            End If
            ' Commit also runs for Report, where nothing was changed.
            traVar.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Marks points derived from the selected figures with the stored symbol; the Type option only
    ''' changes the stored symbol and size. Points are collected in a reading transaction and drawn
    ''' once it has ended.
    ''' </summary>
    Public Sub Mark()
        DrawClear(ActEdt)
        ActEdt.SetCommandHelp("")

        'Select Figures From Which to Mark
        Dim selFilList As List(Of TypedValue)
        Dim SelFil As SelectionFilter
        Dim SelRes As PromptSelectionResult

        ' Symbol type and size are read before the prompts so the Type sub-prompt can offer them
        ' as defaults and the drawing step can use them.
        Dim markSym As String = RegGetValue("ToolPac", "FigMrkTmp", "SymTyp", "Point")
        Dim markSiz As Integer = RegGetValue("ToolPac", "FigMrkTmp", "SymSiz", 10)

        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        selFilList = New List(Of TypedValue)
        selFilList.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")) 'Filter to selectable entities
        SelFil = New SelectionFilter(selFilList.ToArray)
        SelRes = ActEdt.GetSelection(SelFil)
        If SelRes.Status <> PromptStatus.OK Then Exit Sub

        Dim proKeyOpt As Bricscad.EditorInput.PromptKeywordOptions
        Dim proKeyRes As PromptResult
        proKeyOpt = New PromptKeywordOptions(vbCrLf & "DS> Method:")
        proKeyOpt.Keywords.Add("Centroids")
        proKeyOpt.Keywords.Add("coMmon")
        proKeyOpt.Keywords.Add("Elevation")
        proKeyOpt.Keywords.Add("Origin")
        proKeyOpt.Keywords.Add("Surface")
        proKeyOpt.Keywords.Add("Type")
        proKeyOpt.Keywords.Add("Vertices")
        proKeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigMrkTmp", "PrcMth", "Vertices")
        proKeyRes = ActEdt.GetKeywords(proKeyOpt)
        If proKeyRes.Status <> PromptStatus.OK And proKeyRes.Status <> PromptStatus.Keyword Then Exit Sub

        ' Type only updates the stored symbol and size and ends the command; nothing is marked in
        ' that run.
        If proKeyRes.StringResult = "Type" Then 'Set the marker symbol type
            Dim symKeyOpt = New PromptKeywordOptions(vbCrLf & "DS> Symbol:")
            symKeyOpt.Keywords.Add("Dot")
            symKeyOpt.Keywords.Add("Point")
            symKeyOpt.Keywords.Add("Square")
            symKeyOpt.Keywords.Add("Triangle")
            symKeyOpt.Keywords.Default = markSym
            Dim symKeyRes As PromptResult = ActEdt.GetKeywords(symKeyOpt)
            If symKeyRes.Status <> PromptStatus.OK Then Exit Sub
            ' Point markers are drawing entities with no size setting, so the size prompt is
            ' skipped and the stored size is left as it was.
            If symKeyRes.StringResult = "Point" Then
                RegPutValue("ToolPac", "FigMrkTmp", "SymTyp", "Point")
            Else 'Get Marker Size if necessary
                Dim sizIntOpt = New PromptIntegerOptions(vbCrLf & "DS> Size:")
                sizIntOpt.DefaultValue = markSiz
                Dim sizIntRes As PromptIntegerResult = ActEdt.GetInteger(sizIntOpt)
                If sizIntRes.Status <> PromptStatus.OK Then Exit Sub
                RegPutValue("ToolPac", "FigMrkTmp", "SymTyp", symKeyRes.StringResult)
                RegPutValue("ToolPac", "FigMrkTmp", "SymSiz", sizIntRes.Value)
                markSym = symKeyRes.StringResult
                markSiz = sizIntRes.Value
            End If
            Exit Sub
        Else
            ' Only real marking methods are saved, so Type never becomes the method default.
            RegPutValue("ToolPac", "FigMrkTmp", "PrcMth", proKeyRes.StringResult)
        End If


        'Process Collected Point List
        Dim markPnt3dLst As New List(Of Point3d)
        Dim markSegLst As New List(Of Segment)
        ' The transaction is only read from and ends with the Using block without a Commit;
        ' nothing is written in it.
        Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
            Select Case proKeyRes.StringResult
                Case "Centroids" 'Obtain centroid for each selected figure
                    For Each thsId In SelRes.Value.GetObjectIds
                        Dim thsEnt As Ent = traVar.GetObject(thsId, OpenMode.ForRead)
                        ' One point per figure: the centroid of its vertex points with the
                        ' AlwaysInside method.
                        markPnt3dLst.Add(SupExtPoint3d.Centroid(Vertex3dList.Points(SupExtFigures.GetData(thsEnt)), SupExtPoint3d.CentroidMethod.AlwaysInside))
                    Next

                ' Marks vertex positions held by two or more vertices, whether across figures or
                ' within one, compared on X and Y only.
                Case "coMmon" 'Marks Points common to input figure vertices
                    Dim allPntLst As New List(Of Point3d)
                    For Each thsId In SelRes.Value.GetObjectIds
                        Dim thsEnt As Ent = traVar.GetObject(thsId, OpenMode.ForRead)
                        allPntLst.AddRange(Vertex3dList.Points(SupExtFigures.GetData(thsEnt)))
                    Next
                    ' The sort by XY is what lets equal points be counted as runs below; the run
                    ' logic compares each point only with the first point of the current run.
                    allPntLst.Sort(AddressOf SupExtPoint3d.Point3dByXY)
                    Dim begInx As Integer = 0
                    Dim cntInx As Integer = 0
                    ' cntInx counts repeats after the run's first point. A run ends at the first
                    ' point whose X or Y differs, and a run with any repeat marks its first point
                    ' once. Example: sorted (0,0), (0,0), (5,5), (7,7), (7,7), (7,7) marks (0,0)
                    ' and (7,7).
                    For ediInx As Integer = 1 To allPntLst.Count - 1
                        Dim tstFlg As Boolean = False
                        ' Coordinates are compared with = and no tolerance, and Z is ignored.
                        If allPntLst.Item(ediInx).X = allPntLst.Item(begInx).X Then
                            If allPntLst.Item(ediInx).Y = allPntLst.Item(begInx).Y Then
                                tstFlg = True
                            End If
                        End If
                        If tstFlg = True Then
                            cntInx += 1
                        Else
                            If cntInx > 0 Then
                                markPnt3dLst.Add(allPntLst.Item(begInx))
                            End If
                            begInx = ediInx
                            cntInx = 0
                        End If
                    Next ediInx
                    ' The last run has no following point to close it, so it is checked after the
                    ' loop.
                    If cntInx > 0 Then
                        markPnt3dLst.Add(allPntLst.Item(begInx))
                    End If

                ' Same segment test as the Elevation option of Break, marking points instead of
                ' breaking.
                Case "Elevation" 'Marks points common to selected figure segments and an elevation
                    Dim ckdElevOpt = New PromptDoubleOptions(vbCrLf & "DS> Elevation:")
                    Dim ckdElevRes As PromptDoubleResult = ActEdt.GetDouble(ckdElevOpt)
                    ' Exit Select leaves this Case without marking; the list stays empty, so
                    ' nothing is drawn.
                    If ckdElevRes.Status <> PromptStatus.OK Then Exit Select
                    Dim chkElev As Double = ckdElevRes.Value
                    For Each thsId In SelRes.Value.GetObjectIds
                        Dim thsEnt As Ent = traVar.GetObject(thsId, OpenMode.ForRead)
                        Dim pntInLst As List(Of Point3d) = Vertex3dList.Points(SupExtFigures.GetData(thsEnt))
                        If SupExtPoint3d.IsFlat(pntInLst, -1) = False Then 'Check for flat figure
                            If SupExtEntity.IsClosed(thsEnt) Then pntInLst.Add(pntInLst.Item(0)) 'Add First Point to close figure temporarily if necessary
                            For varInt As Integer = 0 To pntInLst.Count - 2
                                Dim pntBeg0 As Point3d = pntInLst.Item(varInt + 0)
                                Dim pntEnd0 As Point3d = pntInLst.Item(varInt + 1)
                                If SupGenDouble.Between(chkElev, pntBeg0.Z, pntEnd0.Z) Then
                                    Dim disOnLin As Double = SupExtPoint3d.DistOnLine(pntBeg0, pntEnd0, chkElev)
                                    Dim pntNew As Point3d = SupGenMath.PntOnLine(pntBeg0, pntEnd0, disOnLin)
                                    markPnt3dLst.Add(pntNew)
                                End If
                            Next
                        End If
                    Next

                ' Uses the first two points of each figure for an arrow at its start pointing
                ' along the first segment; index 1 must exist, so each figure needs at least two
                ' points.
                Case "Origin" 'Mark the origin of each figure
                    For Each thsId In SelRes.Value.GetObjectIds
                        Dim thsEnt As Ent = traVar.GetObject(thsId, OpenMode.ForRead)
                        Dim varPnt3dList As List(Of Point3d) = SupExtEntity.Points(thsEnt, 0)
                        markSegLst.Add(New Segment(varPnt3dList(0), varPnt3dList(1)))
                    Next

                ' Same per-segment surface test as the Surface option of Break; an invalid surface
                ' answer marks nothing.
                Case "Surface"
                    Dim supRes As String = Surfaces.EditorSelect
                    If Not SupExtStrings.IsValid(supRes) Then Exit Select
                    For Each thsId As ObjectId In SelRes.Value.GetObjectIds
                        Dim edbEnt As Ent = thsId.GetObject(OpenMode.ForRead)
                        Dim thsVtx3dList As List(Of Vertex3d) = SupExtFigures.GetData(edbEnt)
                        Dim thsPnt3dLst As List(Of Point3d) = Vertex3dList.Points(thsVtx3dList)
                        For varInt As Integer = 0 To thsPnt3dLst.Count - 2
                            Dim pntBeg0 As Point3d = thsPnt3dLst(varInt + 0)
                            Dim pntEnd0 As Point3d = thsPnt3dLst(varInt + 1)
                            Dim pntInt As Point3d = Surfaces.Intersection(supRes, pntBeg0, pntEnd0)
                            If Not SupExtPoint3d.IsValid(pntInt) Then Continue For
                            markPnt3dLst.Add(pntInt)
                        Next
                    Next

                Case "Vertices" 'Mark all figure vertices
                    For Each thsId In SelRes.Value.GetObjectIds
                        Dim thsEnt As Ent = traVar.GetObject(thsId, OpenMode.ForRead)
                        markPnt3dLst.AddRange(Vertex3dList.Points(SupExtFigures.GetData(thsEnt)))
                    Next

            End Select
        End Using

        'Output marker symbols to model space
        If markSegLst.Count > 0 Then
            ' Each arrow takes its direction from the segment's azimuth and its size from the
            ' stored marker size.
            For Each varSeg As Segment In markSegLst
                DrawArrow(ActEdt, varSeg.BegPnt, SupGenMath.Azimuth(varSeg.BegPnt, varSeg.EndPnt), markSiz)
            Next
        End If

        ' Dot, Square and Triangle are temporary editor graphics. Point instead creates DBPoint
        ' entities in model space with default properties, in its own transaction, so those
        ' markers stay in the drawing.
        If markPnt3dLst.Count > 0 Then
            Select Case markSym
                Case "Dot"
                    For Each varPnt In markPnt3dLst
                        DrawDot(ActEdt, varPnt, markSiz)
                    Next
                    EchoString(ActEdt, "DS> Use the REGENALL command to remove markers.", True)
                Case "Point"
                    Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim thsBlk As Btr = ModelSpace(ActDbs, OpenMode.ForWrite)
                        For Each varPnt In markPnt3dLst
                            Dim thsEnt As DBPoint = New DBPoint(varPnt)
                            thsEnt.SetDatabaseDefaults()
                            thsBlk.AppendEntity(thsEnt)
                            traVar.AddNewlyCreatedDBObject(thsEnt, True)
                        Next
                        traVar.Commit()
                    End Using
                Case "Square"
                    For Each varPnt In markPnt3dLst
                        DrawSquare(ActEdt, varPnt, markSiz)
                    Next
                    EchoString(ActEdt, "DS> Use the REGENALL command to remove markers.", True)
                Case "Triangle"
                    For Each varPnt In markPnt3dLst
                        DrawTriangle(ActEdt, varPnt, markSiz)
                    Next
                    EchoString(ActEdt, "DS> Use the REGENALL command to remove markers.", True)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Creates offset figures from each selected curve through SupExtCurve.Offsets with a
    ''' horizontal and a vertical distance; Both calls it twice, once with "N" and once with "R".
    ''' </summary>
    Public Sub Offsets()

        ActEdt.SetCommandHelp("")
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim selFilList As New List(Of TypedValue)
        Dim SelFil As SelectionFilter
        selFilList.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")) 'Filter to selectable entities
        SelFil = New SelectionFilter(selFilList.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If selRes.Status <> PromptStatus.OK Then Exit Sub

        Dim horDouOpt As New PromptDoubleOptions(vbCrLf & "DS> Horizontal Distance:")
        ' The horizontal and vertical distances default to their last values, or 10 and 0 the
        ' first time.
        horDouOpt.DefaultValue = RegGetValue("ToolPac", "FigDrwOfs", "HorDis", 10.0)
        Dim horDouRes As PromptDoubleResult = ActEdt.GetDouble(horDouOpt)
        If horDouRes.Status <> PromptStatus.OK Then Exit Sub
        Dim verDouOpt As New PromptDoubleOptions(vbCrLf & "DS> Vertical Distance:")
        verDouOpt.DefaultValue = RegGetValue("ToolPac", "FigDrwOfs", "VerDis", 0.0)
        Dim verDouRes As PromptDoubleResult = ActEdt.GetDouble(verDouOpt)
        If verDouRes.Status <> PromptStatus.OK Then Exit Sub

        Dim proKeyOpt As Bricscad.EditorInput.PromptKeywordOptions
        Dim proKeyRes As PromptResult
        proKeyOpt = New PromptKeywordOptions(vbCrLf & "DS> Flow Direction:")
        proKeyOpt.Keywords.Add("Both")
        proKeyOpt.Keywords.Add("Normal")
        proKeyOpt.Keywords.Add("Reversed")
        proKeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigDrwOfs", "FloDir", "Normal")

        proKeyRes = ActEdt.GetKeywords(proKeyOpt)
        If proKeyRes.Status <> PromptStatus.OK Then Exit Sub

        Dim objIdLst As New List(Of ObjectId)

        ' All three answers are saved before any offsets are made.
        RegPutValue("ToolPac", "FigDrwOfs", "FloDir", proKeyRes.StringResult) 'Direction
        RegPutValue("ToolPac", "FigDrwOfs", "HorDis", horDouRes.Value) 'HorDistance
        RegPutValue("ToolPac", "FigDrwOfs", "VerDis", verDouRes.Value) 'Vertical Distance
        Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each thsOid In selRes.Value.GetObjectIds()
                ' Each selected id is read as a Curve for SupExtCurve.Offsets.
                Dim thsCrv As Wt.Curve = thsOid.GetObject(OpenMode.ForRead)
                If proKeyRes.StringResult = "Both" Then
                    'Create two flow direction figures
                    objIdLst.AddRange(SupExtCurve.Offsets(thsCrv, "N", horDouRes.Value, verDouRes.Value))
                    objIdLst.AddRange(SupExtCurve.Offsets(thsCrv, "R", horDouRes.Value, verDouRes.Value))
                Else
                    objIdLst.AddRange(SupExtCurve.Offsets(thsCrv, proKeyRes.StringResult, horDouRes.Value, verDouRes.Value))
                End If
            Next
            traVar.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Makes a picked vertex the starting vertex of one closed figure, through FigOrigin; an open
    ''' figure is rejected with a message.
    ''' </summary>
    Public Sub Origin()

        ActEdt.SetCommandHelp("")
        Dim entOpt As New PromptEntityOptions(vbLf & "DS> Select Figure:")
        Dim selTyp As New List(Of TypedValue)
        selTyp.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim entRes As PromptEntityResult = ActEdt.GetEntity(entOpt)
        If entRes.Status <> PromptStatus.OK Then Exit Sub

        Dim thsDbs As Database = Drw.DocumentManager.MdiActiveDocument.Database

        Using traVar As Transaction = thsDbs.TransactionManager.StartTransaction()
            Dim selEnt As Ent = entRes.ObjectId.GetObject(OpenMode.ForWrite)
            If SupExtEntity.IsClosed(selEnt) Then

                'Get good origin command setting
                Dim oldOsd As Short = Drw.GetSystemVariable("OSMODE") 'Store original system setting
                EchoString(ActEdt, "DS> Osnap set to EndPoint ...", True)
                ' Endpoint snap helps the pick land exactly on a vertex, which FigOrigin needs
                ' because it finds the point by equality.
                Drw.SetSystemVariable("OSMODE", 1) 'Endpoint Only

                Dim pntOpt As New PromptPointOptions(vbCrLf & "DS> Pick New Origin Point:")
                Dim pntRes As PromptPointResult = ActEdt.GetPoint(pntOpt)

                If pntRes.Status = PromptStatus.OK Then
                    ' FigOrigin opens the entity again through this transaction.
                    FigOrigin(entRes.ObjectId, pntRes.Value)
                End If

                Drw.SetSystemVariable("OSMODE", oldOsd) 'Set OSNAP to Original setting

            Else
                EchoString(ActEdt, "DS> Selected Figure is Not Closed !!!", True)
            End If
            traVar.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Reports the vertices of each selected figure in a grid. Each figure starts with a row
    ''' holding its handle, followed by one row per vertex with northing (Y), easting (X) and
    ''' elevation. Between vertex rows, a radius row appears wherever the previous vertex starts an
    ''' arc.
    ''' </summary>
    Public Sub Output()

        ActEdt.SetCommandHelp("")
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim selFilList As New List(Of TypedValue)
        Dim SelFil As SelectionFilter
        selFilList.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")) 'Filter to selectable entities
        SelFil = New SelectionFilter(selFilList.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If selRes.Status <> PromptStatus.OK Then Exit Sub


        Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim dgdTbl As New Wfm.DataGridView
            Try
                dgdTbl.AllowUserToAddRows = False
                dgdTbl.RowHeadersVisible = False 'Don't show Row Heading Column
                dgdTbl.Columns.Add("COL001", "Name") 'Don't use spaces in key.
                dgdTbl.Columns.Add("COL002", "Northing") 'Column Caption can have spaces
                dgdTbl.Columns.Add("COL003", "Easting")
                dgdTbl.Columns.Add("COL004", "Elevation")
                dgdTbl.Columns.Add("COL005", "Radius")
                For Each thsId In selRes.Value.GetObjectIds
                    Dim thsEnt As Ent = traVar.GetObject(thsId, OpenMode.ForRead)
                    Dim varVtx3dList As List(Of Vertex3d) = SupExtFigures.GetData(thsEnt)

                    ' The handle string identifies the figure in the Name column.
                    Dim figNam As String = SupExtObjectId.HandleString(thsEnt.ObjectId)

                    dgdTbl.Rows.Add(figNam, "", "", "", "")

                    Dim bltBlg As Double = 0.0
                    ' bltPnt is read only once a previous vertex exists (varInt > 0).
                    Dim bltPnt As Point3d = Nothing

                    For varInt As Integer = 0 To varVtx3dList.Count - 1
                        Dim varVtx As Vertex3d = varVtx3dList(varInt)
                        ' A radius row is added for a segment only when its start vertex has a
                        ' bulge; the last vertex's bulge, which would start a closing arc,
                        ' produces no row.
                        If varInt > 0 AndAlso bltBlg <> 0 Then
                            Dim chrDis As Double = SupGenMath.Distance(bltPnt, varVtx.Point, False)
                            ' Bulge is the tangent of a quarter of the arc's included angle, so
                            ' 2·atan(|bulge|) is half that angle and radius = chord / 2 / sin(half
                            ' angle). Example: bulge 1 (a half circle) with chord 20 gives
                            ' sin(π/2) = 1 and radius 10.
                            Dim radDbl As Double = Math.Abs(chrDis / 2 / Math.Sin(Math.Atan(Math.Abs(bltBlg)) * 2))
                            dgdTbl.Rows.Add("", "", "", "", radDbl)
                        End If

                        ' Northing is Y and Easting is X, so the columns show Y before X.
                        dgdTbl.Rows.Add("", varVtx.Point.Y, varVtx.Point.X, varVtx.Point.Z, "")
                        bltPnt = varVtx.Point
                        bltBlg = varVtx.Bulge
                    Next
                Next
                SupExtDataGrid.PromptOutput(dgdTbl)
            Finally
                If dgdTbl IsNot Nothing Then dgdTbl.Dispose()
            End Try
            traVar.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Runs a ProjectJig again and again from a base curve or point toward the chosen surface at a
    ''' percent slope. Each accepted result is drawn as a two-point 3D polyline, until the jig
    ''' returns anything other than OK.
    ''' </summary>
    Public Sub Project()

        ActEdt.SetCommandHelp("")

        Dim objIdLst As New List(Of ObjectId)
        Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim thsBlk As Btr = ModelSpace(ActDbs, OpenMode.ForWrite) 'Model Space Current Space
            ' The surface is chosen before the base object; without a valid one, the command only
            ' reports that.
            Dim supRes As String = Surfaces.EditorSelect
            If SupExtStrings.IsValid(supRes) Then

                Dim crvObj As Wt.Curve = Nothing
                Dim entOpt As New PromptEntityOptions(vbLf & "DS> Base Object:")
                entOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
                ' The Point keyword lets the user give a point instead of an object; it is wrapped
                ' in a zero-length Line that is never added to the drawing.
                entOpt.Keywords.Add("Point")
                Dim entRes As PromptEntityResult = ActEdt.GetEntity(entOpt)
                If entRes.Status = PromptStatus.OK Then
                    crvObj = entRes.ObjectId.GetObject(OpenMode.ForRead)
                ElseIf entRes.Status = PromptStatus.Keyword Then
                    Dim pntOpt As New PromptPointOptions(vbCrLf & "DS> Base Point:")
                    Dim pntRes As PromptPointResult = ActEdt.GetPoint(pntOpt)
                    If pntRes.Status = PromptStatus.OK Then
                        crvObj = New Line(pntRes.Value, pntRes.Value)
                    End If
                End If

                ' Nothing further happens unless a base was obtained in one of the two ways.
                If crvObj IsNot Nothing Then

                    'Get Percent Slope
                    Dim slpOpt As New PromptDoubleOptions(vbCrLf & "DS> Percent Slope:")
                    slpOpt.DefaultValue = RegGetValue("ToolPac", "FigPrjSur", "PerSlp", 10.0)
                    Dim slpRes As PromptDoubleResult = ActEdt.GetDouble(slpOpt)
                    If slpRes.Status = PromptStatus.OK Then
                        RegPutValue("ToolPac", "FigPrjSur", "PerSlp", slpRes.Value)

                        'Begin Locating Figure Points
                        Dim chkDif As Boolean = False
                        ' Each pass builds a fresh jig; OK adds a polyline and loops again, and
                        ' any other status ends the loop.
                        Do Until chkDif = True
                            ' The new Line is handed to the jig and disposed at the end of each
                            ' pass.
                            Dim baseObj As New Wt.Line 'This initiates the connection to the Base Object
                            Dim projJig As New ProjectJig(baseObj)
                            projJig.PrjCrvObj = crvObj
                            projJig.PrjSurNam = supRes
                            projJig.PrjUseSlp = slpRes.Value
                            Select Case projJig.Run
                                Case PromptStatus.OK
                                    Dim newPnt As New List(Of Point3d)
                                    newPnt.Add(projJig.PrjRefPnt)
                                    newPnt.Add(projJig.PrjUsePnt)
                                    ' The polyline runs open from PrjRefPnt to PrjUsePnt, with
                                    ' database default properties.
                                    Using varPln As New Wt.Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(newPnt), False)
                                        varPln.SetDatabaseDefaults()
                                        thsBlk.AppendEntity(varPln)
                                        traVar.AddNewlyCreatedDBObject(varPln, True)
                                        objIdLst.Add(varPln.ObjectId)
                                        ' The vector gives immediate feedback in the polyline's
                                        ' colour, while the new polylines themselves are committed
                                        ' only after the loop.
                                        ActEdt.DrawVector(projJig.PrjRefPnt, projJig.PrjUsePnt, varPln.ColorIndex, False)
                                    End Using
                                Case Else
                                    chkDif = True
                            End Select
                            baseObj.Dispose()
                        Loop
                        DrawClear(ActEdt)
                    End If
                End If

            Else
                EchoString(ActEdt, "DS> No Surfaces or Invalid Surface Selected !!!", True)
            End If
            traVar.Commit()
        End Using

        ' Markers are cleared again after the transaction, so the vectors go whichever branch was
        ' taken.
        DrawClear(ActEdt)

    End Sub

    ''' <summary>
    ''' Replaces arcs in each selected figure with straight segments through Vertex3dList.RemoveArcs
    ''' and the entered middle ordinate.
    ''' </summary>
    Public Sub RemoveArcs()
        'Define Object Selection Factors
        ActEdt.SetCommandHelp("")
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim selFilList As New List(Of TypedValue)
        Dim SelFil As SelectionFilter
        selFilList.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")) 'Filter to selectable entities
        SelFil = New SelectionFilter(selFilList.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If selRes.Status <> PromptStatus.OK Then Exit Sub

        Dim midOrdOpt As New PromptDoubleOptions(vbCrLf & "DS> Middle Ordinate:")
        ' The default is the last middle ordinate used, or 0.25 the first time.
        midOrdOpt.DefaultValue = RegGetValue("ToolPac", "FigRemArc", "MidOrd", 0.25)
        Dim midOrdRes As PromptDoubleResult = ActEdt.GetDouble(midOrdOpt)
        If midOrdRes.Status <> PromptStatus.OK Then Exit Sub
        RegPutValue("ToolPac", "FigRemArc", "MidOrd", midOrdRes.Value)

        Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction()
            For Each thsId In selRes.Value.GetObjectIds
                Dim thsEnt As Ent = traVar.GetObject(thsId, OpenMode.ForRead)
                Dim varVtx3dList As List(Of Vertex3d) = SupExtFigures.GetData(thsEnt)
                ' Only figures with at least one bulge are rewritten.
                If Vertex3dList.HasBulges(varVtx3dList) Then
                    Vertex3dList.RemoveArcs(varVtx3dList, midOrdRes.Value)
                    SupExtFigures.SetData(thsEnt, varVtx3dList)
                End If
            Next thsId
            traVar.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Reverses the vertex order of each selected figure through FigReverse, all in one
    ''' transaction.
    ''' </summary>
    Public Sub Reverse()
        'Define Object Selection Factors
        ActEdt.SetCommandHelp("")
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim selFilList As New List(Of TypedValue)
        Dim SelFil As SelectionFilter
        selFilList.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")) 'Filter to selectable entities
        SelFil = New SelectionFilter(selFilList.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If selRes.Status <> PromptStatus.OK Then Exit Sub

        Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each thsId In selRes.Value.GetObjectIds
                ' FigReverse opens the figure through this transaction.
                FigReverse(thsId)
            Next
            traVar.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Scales one line or polyline about a picked base point so that its area or length reaches a
    ''' target. Length uses the exact ratio. Area searches for the factor by repeatedly scaling a
    ''' copy of the vertex list, then applies the found factor to the entity.
    ''' </summary>
    Public Sub Scale()

        ActEdt.SetCommandHelp("")

        Dim entOpt As New PromptEntityOptions(vbLf & "DS> Select Figure:")
        entOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        entOpt.AddAllowedClass(GetType(Line), True)
        entOpt.AddAllowedClass(GetType(Polyline), True)
        entOpt.AddAllowedClass(GetType(Polyline3d), True)
        Dim entRes As PromptEntityResult = ActEdt.GetEntity(entOpt)
        If entRes.Status <> PromptStatus.OK Then Exit Sub

        Dim itmValOpt As New PromptPointOptions(vbCrLf & "DS> Base Point:")
        Dim itmValRes As PromptPointResult = ActEdt.GetPoint(itmValOpt)
        ' The base point is asked for before the method so the triangle marker can show it during
        ' the later prompts.
        If itmValRes.Status <> PromptStatus.OK Then Exit Sub

        Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim selOid As ObjectId = entRes.ObjectId
            Dim selEnt As Ent = traVar.GetObject(selOid, OpenMode.ForWrite)
            Dim vtxLst As List(Of Vertex3d) = SupExtFigures.GetData(selEnt)

            Dim proKeyOpt = New PromptKeywordOptions(vbCrLf & "DS> Method:")
            proKeyOpt.Keywords.Add("Area")
            proKeyOpt.Keywords.Add("Length")
            proKeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigSclOpt", "PrcMth", "Area")
            Dim proKeyRes As PromptResult = ActEdt.GetKeywords(proKeyOpt)
            If proKeyRes.Status = PromptStatus.OK Then
                RegPutValue("ToolPac", "FigSclOpt", "PrcMth", proKeyRes.StringResult)

                DrawTriangle(ActEdt, itmValRes.Value, 10)
                Select Case proKeyRes.StringResult
                    Case "Area"
                        'Get point collection area
                        Dim begEdl As Double = Vertex3dList.Area(vtxLst)

                        Dim ediOpt = New PromptDoubleOptions(vbCrLf & "DS> Target Area:")
                        ediOpt.DefaultValue = begEdl
                        Dim ediRes As PromptDoubleResult = ActEdt.GetDouble(ediOpt)
                        If ediRes.Status = PromptStatus.OK Then

                            Dim endEdl As Double = ediRes.Value
                            ' A target equal to the current area within 1e-8 leaves the figure
                            ' unchanged.
                            If Not SupGenDouble.FuzzEqual(endEdl, begEdl, 0.00000001) Then


                                Dim rstInt As Integer = 0 'Iteration Loop Count
                                Dim newEdl As Double = 0 'Area of Target Figure
                                Dim fndSuc As Boolean = False 'Set to True When Close To Target
                                ' The starting factor is the target over the current area, times
                                ' 1.5. Example: an area of 100 and a target of 400 start at 6,
                                ' which gives an area of 3600, since area grows with the square of
                                ' the factor.
                                Dim varVtz As Double = endEdl / begEdl * 1.5 'Ratio of Area needed for scale by area

                                EchoString(ActEdt, "DS> Finding Scale Factor ... ", False)
                                SupGenSystem.DoEvents()


                                ' Each iteration scales a fresh clone of the original vertices, so
                                ' steps do not compound; at most 100000 tries are made.
                                For varInt As Integer = 1 To 100000 'set maximum iterations
                                    Dim newLst As List(Of Vertex3d) = Vertex3dList.Clone(vtxLst) 'Copy Original Figure Vertices
                                    Vertex3dList.Scale(newLst, itmValRes.Value, varVtz) 'Scale Figure Vertex Coordinates
                                    newEdl = Vertex3dList.Area(newLst) 'New figure area
                                    Dim difEdl As Double = newEdl - endEdl ' difference in figure area
                                    ' The step is the area difference relative to the trial area,
                                    ' divided by 10, and is always applied toward the target. In
                                    ' the example, 3600 against 400 gives 3200/3600/10 ≈ 0.089,
                                    ' lowering the factor from 6 to about 5.911; repeated steps
                                    ' move it toward 2.
                                    Dim ratEdl As Double = difEdl / newEdl / 10 'Ratio of difference to target area
                                    ' Success means an area within 0.001 of the target by
                                    ' FuzzEqual; rstInt then holds the number of failed tries
                                    ' reported below.
                                    If SupGenDouble.FuzzEqual(newEdl, endEdl, 0.001) Then
                                        fndSuc = True
                                        Exit For  'Lines up within acceptable distance, so we're done
                                    Else
                                        If newEdl < endEdl Then
                                            varVtz += Math.Abs(ratEdl)
                                        ElseIf newEdl > endEdl Then
                                            varVtz -= Math.Abs(ratEdl)
                                        End If
                                        rstInt += 1
                                    End If
                                Next varInt
                                If fndSuc = True Then
                                    EchoString(ActEdt, "DS> Final Area " & newEdl.ToString("0.0000") & " (" & SupGenDouble.Variance(newEdl, endEdl).ToString("0.00") & "% Variance) in " & rstInt & " Iterations", True)
                                    ' The entity itself is transformed only after success, with
                                    ' the same factor and base point the trial scaling used.
                                    selEnt.TransformBy(Matrix3d.Scaling(varVtz, itmValRes.Value))
                                Else
                                    EchoString(ActEdt, "DS> Scale By Area Failed!", True)
                                End If

                            End If
                        End If

                    Case "Length"
                        'Get point collection length
                        Dim begLen As Double = Vertex3dList.Length(vtxLst)

                        Dim ediOpt = New PromptDoubleOptions(vbCrLf & "DS> Target Length:")
                        ediOpt.DefaultValue = begLen
                        Dim ediRes As PromptDoubleResult = ActEdt.GetDouble(ediOpt)
                        If ediRes.Status = PromptStatus.OK Then

                            Dim endLen As Double = ediRes.Value
                            If Not SupGenDouble.FuzzEqual(endLen, begLen, 0.00000001) Then
                                ' Length grows linearly with scale, so the ratio is the factor.
                                ' Example: 50 to 75 scales by 1.5.
                                Dim disRat As Double = endLen / begLen
                                selEnt.TransformBy(Matrix3d.Scaling(disRat, itmValRes.Value))
                            End If
                        End If

                End Select
            End If

            ' The base point marker is cleared on every path through the method choice.
            DrawClear(ActEdt)
            traVar.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Moves one end vertex of the picked segment of an open figure along that segment's direction.
    ''' The vertex goes to a new 3D length, a new elevation or the surface intersection. The vertex
    ''' nearer the pick moves; the other end stays fixed and gives the bearing.
    ''' </summary>
    Public Sub Segment()

        ActEdt.SetCommandHelp("")
        Dim entOpt As New PromptEntityOptions(vbLf & "DS> Select Figure Segment:")
        entOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        entOpt.AddAllowedClass(GetType(Line), True)
        entOpt.AddAllowedClass(GetType(Polyline3d), True)
        Dim entRes As PromptEntityResult = ActEdt.GetEntity(entOpt)
        If entRes.Status <> PromptStatus.OK Then Exit Sub
        Dim begEnl As Boolean = True
        Dim selOid As ObjectId = entRes.ObjectId
        Dim pntPck As Point3d = entRes.PickedPoint

        Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim selEnt As Ent = traVar.GetObject(selOid, OpenMode.ForWrite)
            ' Closed figures are refused, and so are open ones for which ClosesBad holds.
            If Not SupExtEntity.IsClosed(selEnt) Then
                Dim vtxLst As List(Of Vertex3d) = SupExtFigures.GetData(selEnt)

                If Not Vertex3dList.ClosesBad(vtxLst) Then

                    ' pckDis is used as a segment index plus a fraction. The whole part picks the
                    ' segment and the fraction says which end the pick is nearer. Example: 2.3
                    ' moves vertex 2 with vertex 3 fixed; 2.7 moves vertex 3 with vertex 2 fixed.
                    Dim pckDis As Double = SupExtCurve.Segment(selEnt, pntPck)
                    Dim ftnDis As Double = pckDis - Fix(pckDis)
                    Dim begInt As Integer
                    Dim endInt As Integer
                    If ftnDis < 0.5 Then
                        begInt = Fix(pckDis) + 0
                        endInt = Fix(pckDis) + 1
                    Else
                        begInt = Fix(pckDis) + 1
                        endInt = Fix(pckDis) + 0
                    End If

                    Dim begEnlPoint As Point3d = vtxLst(begInt).Point
                    Dim endEl2dPoint As Point3d = vtxLst(endInt).Point
                    ' Bearing, horizontal distance and slope all run from the fixed vertex to the
                    ' moving one, so the new point lies on the same line, extended or shortened.
                    Dim begEndBearing As Double = SupGenMath.Azimuth(endEl2dPoint, begEnlPoint)
                    Dim begEndDistance As Double = SupGenMath.Distance(endEl2dPoint, begEnlPoint, False)
                    Dim begEndRizSpc As Double = SupExtPoint3d.SlopeTo(endEl2dPoint, begEnlPoint)
                    'Obtain pick direction based on nearest point of figure and direction to end point of figure beginning from closest elevation

                    'Draw preliminary helper arrows (Remove after function)
                    DrawDot(ActEdt, endEl2dPoint, 10)
                    ' The dot marks the fixed vertex, the plus the pick, and the arrow the moving
                    ' vertex and its direction; all are cleared after the method has run.
                    DrawPlus(ActEdt, pntPck, 10)
                    DrawArrow(ActEdt, begEnlPoint, begEndBearing, 10)

                    Dim proKeyOpt = New PromptKeywordOptions(vbCrLf & "DS> Method:")
                    proKeyOpt.Keywords.Add("Distance")
                    proKeyOpt.Keywords.Add("Elevation")
                    proKeyOpt.Keywords.Add("Surface")
                    proKeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigExtEnd", "PrcMth", "Elevation")
                    Dim proKeyRes As PromptResult = ActEdt.GetKeywords(proKeyOpt)
                    If proKeyRes.Status = PromptStatus.OK Then
                        RegPutValue("ToolPac", "FigExtEnd", "PrcMth", proKeyRes.StringResult)
                        Select Case proKeyRes.StringResult.ToUpper

                            Case "DISTANCE"
                                ' begEndLen is the length echoed as the current 3D segment;
                                ' begEndDistance above is the horizontal one.
                                Dim begEndLen As Double = SupGenMath.Distance(endEl2dPoint, begEnlPoint, True)
                                EchoString(ActEdt, "DS> Current Segment (3D): " & begEndLen.ToString("0.000"), True)

                                Dim distOpt = New PromptDoubleOptions(vbCrLf & "DS> Distance (3D):")
                                Dim distRes As PromptDoubleResult = ActEdt.GetDouble(distOpt)
                                If distRes.Status = PromptStatus.OK Then
                                    ' The entered 3D length becomes a horizontal one through the
                                    ' 3D-to-plan ratio, and the rise is scaled by the same
                                    ' proportion. Example: a fixed vertex at (0,0,0) and a moving
                                    ' vertex 50 away in plan at Z 5 give a 3D length of about
                                    ' 50.249. Entering about 100.499 gives a horizontal 100 and Z
                                    ' 10.
                                    Dim begEndPerLen As Double = begEndLen / begEndDistance 'Ratio of 3D Distance to 2D Distance
                                    Dim begEndRizDif As Double = begEnlPoint.Z - endEl2dPoint.Z
                                    Dim begDisDif As Double = distRes.Value / begEndPerLen
                                    Dim newRisDif As Double = endEl2dPoint.Z + begEndRizDif * (begDisDif / begEndDistance)
                                    vtxLst(begInt).Point = SupGenMath.PntPolar(endEl2dPoint, begEndBearing, begDisDif, newRisDif)
                                End If

                            Case "ELEVATION"
                                ' A zero slope leaves no elevation to solve for; begEnl is cleared
                                ' so the figure is not rewritten.
                                If begEndRizSpc <> 0 Then
                                    Dim distOpt = New PromptDoubleOptions(vbCrLf & "DS> Elevation:")
                                    distOpt.DefaultValue = begEnlPoint.Z
                                    Dim distRes As PromptDoubleResult = ActEdt.GetDouble(distOpt)
                                    If distRes.Status = PromptStatus.OK Then

                                        Dim begEndRifDif = distRes.Value - begEnlPoint.Z
                                        ' The rise is converted to horizontal distance through the
                                        ' slope and added to the current length. Example:
                                        ' begEndRizSpc 0.1, length 50 and a rise of 5 give 50 +
                                        ' 5/0.1 = 100.
                                        Dim begEndHrzDif = begEndRifDif / begEndRizSpc
                                        Dim begEndSegLen = begEndDistance + begEndHrzDif
                                        Dim endEnlNewPnt = SupGenMath.PntPolar(endEl2dPoint, begEndBearing, begEndSegLen, distRes.Value)
                                        vtxLst(begInt).Point = endEnlNewPnt
                                    End If
                                Else
                                    EchoString(ActEdt, "DS> Flat Segment, Elevation Option Not Applicable !!!", True)
                                    begEnl = False
                                End If

                            Case "SURFACE"
                                Dim supRes As String = Surfaces.EditorSelect
                                If SupExtStrings.IsValid(supRes) Then
                                    ' The surface is intersected with the segment from the fixed
                                    ' vertex to the moving one. An invalid point leaves the vertex
                                    ' in place, though the unchanged list is still written back.
                                    Dim begEndSppPnt = Surfaces.Intersection(supRes, endEl2dPoint, begEnlPoint)
                                    If SupExtPoint3d.IsValid(begEndSppPnt) Then vtxLst(begInt).Point = begEndSppPnt
                                End If

                        End Select
                        ' SetData replaces the whole list, with only the moving vertex changed.
                        If begEnl = True Then SupExtFigures.SetData(selEnt, vtxLst)
                    End If

                Else
                    EchoString(ActEdt, "DS> Selected Figure Is Improperly Closed !!!", True)
                End If
                DrawClear(ActEdt)
            Else
                EchoString(ActEdt, "DS> Selected Figure Is Closed !!!", True)
            End If
            traVar.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Narrows the selection to figures whose 2D area, vertex elevations or 2D length fall within
    ''' entered limits. The result becomes the implied (pick-first) selection.
    ''' </summary>
    Public Sub SelectBy()

        ActEdt.SetCommandHelp("")
        Dim elvLst As New List(Of ObjectId)

        'Select Figures To Evaluate
        Dim selFilList As List(Of TypedValue)
        Dim SelFil As SelectionFilter
        Dim SelRes As PromptSelectionResult
        ActEdt.WriteMessage(vbLf & "DS> Select Figures To Evaluate ...")
        selFilList = New List(Of TypedValue)
        selFilList.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")) 'Filter to selectable entities
        SelFil = New SelectionFilter(selFilList.ToArray)
        SelRes = ActEdt.GetSelection(SelFil)
        If SelRes.Status = PromptStatus.OK Then

            Dim proKeyOpt As Bricscad.EditorInput.PromptKeywordOptions
            Dim proKeyRes As PromptResult
            proKeyOpt = New PromptKeywordOptions(vbCrLf & "DS> Method:")
            proKeyOpt.Keywords.Add("Area")
            proKeyOpt.Keywords.Add("Elevation")
            proKeyOpt.Keywords.Add("Length")
            proKeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigSelCmd", "PriOpt", "Area")

            proKeyRes = ActEdt.GetKeywords(proKeyOpt)
            If proKeyRes.Status = PromptStatus.OK Then
                RegPutValue("ToolPac", "FigSelCmd", "PriOpt", proKeyRes.StringResult)
                Select Case proKeyRes.StringResult.ToUpper
                    Case "AREA"
                        Dim minSet As Double : Dim maxSet As Double
                        Dim setOkd As Boolean = False
                        Dim minOpt As New PromptDoubleOptions(vbCrLf & "DS> Minimum Area:")
                        minOpt.DefaultValue = 0
                        Dim minRes As PromptDoubleResult = ActEdt.GetDouble(minOpt)
                        If minRes.Status = PromptStatus.OK Then
                            Dim maxOpt As New PromptDoubleOptions(vbCrLf & "DS> Maximum Area:")
                            ' The defaults span 0 to Int32.MaxValue; both limits are inclusive.
                            maxOpt.DefaultValue = Int32.MaxValue
                            Dim maxRes As PromptDoubleResult = ActEdt.GetDouble(maxOpt)
                            If maxRes.Status = PromptStatus.OK Then
                                minSet = minRes.Value
                                maxSet = maxRes.Value
                                setOkd = True
                            End If
                        End If
                        If setOkd = True Then
                            Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
                                For Each thsId In SelRes.Value.GetObjectIds
                                    Dim thsCrv As Wt.Curve = thsId.GetObject(OpenMode.ForRead)
                                    Dim varDbl As Double = SupExtCurve.Area2D(thsCrv)
                                    If varDbl >= minSet AndAlso varDbl <= maxSet Then
                                        elvLst.Add(thsId)
                                    End If
                                Next
                                traVar.Commit()
                            End Using
                        End If

                    Case "ELEVATION"
                        ' Flat selects figures whose vertices all share exactly one elevation.
                        ' Range selects figures whose lowest and highest vertex elevations both
                        ' lie inside the limits.
                        Dim optKeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Option:")
                        optKeyOpt.Keywords.Add("Flat")
                        optKeyOpt.Keywords.Add("Range")
                        Dim optKeyRes As PromptResult = ActEdt.GetKeywords(optKeyOpt)
                        If optKeyRes.Status = PromptStatus.OK Then
                            Dim setOkd As Boolean = True
                            Dim minSet As Double : Dim maxSet As Double
                            If optKeyRes.StringResult.ToUpper = "RANGE" Then
                                ' Range counts as ready only once both limits are given; Flat
                                ' needs no limits.
                                setOkd = False
                                Dim minOpt As New PromptDoubleOptions(vbCrLf & "DS> Minimum Elevation:")
                                minOpt.DefaultValue = Int32.MinValue
                                Dim minRes As PromptDoubleResult = ActEdt.GetDouble(minOpt)
                                If minRes.Status = PromptStatus.OK Then

                                    Dim maxOpt As New PromptDoubleOptions(vbCrLf & "DS> Maximum Elevation:")
                                    maxOpt.DefaultValue = Int32.MaxValue
                                    Dim maxRes As PromptDoubleResult = ActEdt.GetDouble(maxOpt)
                                    If maxRes.Status = PromptStatus.OK Then
                                        minSet = minRes.Value
                                        maxSet = maxRes.Value
                                        setOkd = True
                                    End If
                                End If
                            End If
                            If setOkd = True Then
                                Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction()
                                    For Each thsOid As ObjectId In SelRes.Value.GetObjectIds
                                        Dim edbEnt As Ent = thsOid.GetObject(OpenMode.ForRead)
                                        Dim vec3Lst As List(Of Vertex3d) = SupExtFigures.GetData(edbEnt)
                                        Dim elvLowLst As List(Of Double) = Vertex3dList.Elevations(vec3Lst)
                                        Dim minDblLow As Double = SupGenDouble.Minimum(elvLowLst)
                                        Dim maxDblLow As Double = SupGenDouble.Maximum(elvLowLst)
                                        If optKeyRes.StringResult.ToUpper = "FLAT" Then
                                            ' Equals compares exactly, so a figure with any vertex
                                            ' off by even a tiny amount is not flat.
                                            If minDblLow.Equals(maxDblLow) Then
                                                elvLst.Add(thsOid)
                                            End If
                                        ElseIf optKeyRes.StringResult.ToUpper = "RANGE" Then
                                            If minDblLow >= minSet Then
                                                If maxDblLow <= maxSet Then
                                                    elvLst.Add(thsOid)
                                                End If
                                            End If
                                        End If
                                    Next
                                    traVar.Commit()
                                End Using
                            End If
                        End If

                    Case "LENGTH"

                        Dim setOkd As Boolean = False
                        Dim minSet As Double : Dim maxSet As Double
                        Dim minOpt As New PromptDoubleOptions(vbCrLf & "DS> Minimum Length:")
                        minOpt.DefaultValue = 0
                        Dim minRes As PromptDoubleResult = ActEdt.GetDouble(minOpt)
                        If minRes.Status = PromptStatus.OK Then
                            Dim maxOpt As New PromptDoubleOptions(vbCrLf & "DS> Maximum Length:")
                            maxOpt.DefaultValue = Int32.MaxValue
                            Dim maxRes As PromptDoubleResult = ActEdt.GetDouble(maxOpt)
                            If maxRes.Status = PromptStatus.OK Then
                                minSet = minRes.Value
                                maxSet = maxRes.Value
                                setOkd = True
                            End If
                        End If
                        If setOkd = True Then
                            Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
                                For Each thsId In SelRes.Value.GetObjectIds
                                    Dim thsCrv As Wt.Curve = thsId.GetObject(OpenMode.ForRead)
                                    Dim varDbl As Double = SupExtCurve.Length2D(thsCrv)
                                    If varDbl >= minSet AndAlso varDbl <= maxSet Then
                                        elvLst.Add(thsId)
                                    End If
                                Next
                                traVar.Commit()
                            End Using
                        End If

                End Select
            End If
        End If

        ' Shared by all three methods: the qualifying ids become the implied selection for the
        ' next command.
        If elvLst.Count > 0 Then
            ActEdt.SetImpliedSelection(elvLst.ToArray)
            EchoString(ActEdt, "DS> Total of (" & elvLst.Count & ") Figures Selected", True)
        Else
            EchoString(ActEdt, "DS> No Qualifying Figures Found !!!", True)
        End If


    End Sub

    ''' <summary>
    ''' Reverses the selected figures whose vertex order does not already run in the chosen
    ''' direction, as judged by SupExtPoint3d.Clockwise on the vertex points.
    ''' </summary>
    Public Sub SetClkWise()
        'Define Object Selection Factors
        ActEdt.SetCommandHelp("")

        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim selFilList As New List(Of TypedValue)
        Dim SelFil As SelectionFilter
        selFilList.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")) 'Filter to selectable entities
        SelFil = New SelectionFilter(selFilList.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If selRes.Status <> PromptStatus.OK Then Exit Sub

        Dim proKeyOpt As Bricscad.EditorInput.PromptKeywordOptions
        Dim proKeyRes As PromptResult
        proKeyOpt = New PromptKeywordOptions(vbCrLf & "DS> Set Direction to:")
        proKeyOpt.Keywords.Add("clockWise")
        proKeyOpt.Keywords.Add("Counterclockwise")
        proKeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigSetClk", "PriOpt", "clockWise")

        proKeyRes = ActEdt.GetKeywords(proKeyOpt)
        If proKeyRes.Status <> PromptStatus.OK And proKeyRes.Status <> PromptStatus.Keyword Then Exit Sub

        RegPutValue("ToolPac", "FigSetClk", "PriOpt", proKeyRes.StringResult)

        ' True means clockwise is wanted; any other keyword means counterclockwise.
        Dim dirTrgBln As Boolean = IIf(proKeyRes.StringResult = "clockWise", True, False)

        Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each varOid As ObjectId In selRes.Value.GetObjectIds
                Dim edbEnt As Ent = traVar.GetObject(varOid, OpenMode.ForWrite)
                Dim thsPnt3dLst As List(Of Point3d) = Vertex3dList.Points(SupExtFigures.GetData(edbEnt))
                Dim dirSrcBln As Boolean = SupExtPoint3d.Clockwise(thsPnt3dLst)
                If dirSrcBln <> dirTrgBln Then
                    ' FigReverse opens the figure again through this transaction after it was
                    ' opened for write above.
                    FigReverse(varOid)
                End If
            Next
            traVar.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Removes every vertex strictly between two picked vertices of one figure, leaving a straight
    ''' segment between them.
    ''' </summary>
    Public Sub Straighten()

        ActEdt.SetCommandHelp("")
        Dim entOpt As New PromptEntityOptions(vbLf & "DS> Select Figure:")
        Dim selTyp As New List(Of TypedValue)
        selTyp.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim entRes As PromptEntityResult = ActEdt.GetEntity(entOpt)
        If entRes.Status <> PromptStatus.OK Then Exit Sub

        Dim thsDbs As Database = Drw.DocumentManager.MdiActiveDocument.Database

        Using traVar As Transaction = thsDbs.TransactionManager.StartTransaction()

            'Get good origin command setting
            Dim oldOsd As Short = Drw.GetSystemVariable("OSMODE") 'Store original system setting
            EchoString(ActEdt, "DS> Osnap set to EndPoint ...", True)
            ' OSMODE 1 limits snapping to endpoints so the picks land on vertex positions; the
            ' saved value is put back after the picks.
            Drw.SetSystemVariable("OSMODE", 1) 'Endpoint Only

            'Set Straighten First Candidate Point
            Dim begOpt As New PromptPointOptions(vbCrLf & "DS> Start Point:")
            Dim begRes As PromptPointResult = ActEdt.GetPoint(begOpt)
            If begRes.Status = PromptStatus.OK Then
                DrawTriangle(ActEdt, begRes.Value, 10)
                Dim endOpt As New PromptPointOptions(vbCrLf & "DS> Ending Point:")
                ' The rubber band from the start point shows the span being straightened.
                endOpt.UseBasePoint = True
                endOpt.BasePoint = begRes.Value
                Dim endRes As PromptPointResult = ActEdt.GetPoint(endOpt)
                If endRes.Status = PromptStatus.OK Then
                    DrawTriangle(ActEdt, endRes.Value, 10)
                    ' FigStraighten looks both picks up among the vertices by index.
                    FigStraighten(entRes.ObjectId, begRes.Value, endRes.Value)
                End If

            End If
            Drw.SetSystemVariable("OSMODE", oldOsd) 'Set OSNAP to Original setting
            DrawClear(ActEdt)
            traVar.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Places a temporary MText tag showing the elevation at every vertex of the selected figures,
    ''' then loops. Picking a tag edits that vertex's elevation; keywords change the decimals, move
    ''' or rotate tags, or exit. Each tag's xdata holds its figure's handle and vertex index, which
    ''' is how an edit finds the vertex. On exit, all tags are erased and the xdata application name
    ''' is removed.
    ''' </summary>
    Public Sub TagEdit()

        ActEdt.SetCommandHelp("")
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim selFilList As New List(Of TypedValue)
        Dim SelFil As SelectionFilter
        selFilList.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")) 'Filter to selectable entities
        SelFil = New SelectionFilter(selFilList.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If selRes.Status <> PromptStatus.OK Then Exit Sub

        'Define Program Constants
        Dim ramId As String = "DSMW_TEMPTAG"
        Dim digInt As Integer
        Dim tmpIds As New List(Of ObjectId)

        ' The decimal places start from LUPREC and are used in the text format of every tag.
        digInt = Drw.GetSystemVariable("LUPREC")

        'Write Temporary MText Elevation Objects
        Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim thsBtr As Btr = ModelSpace(ActDbs, OpenMode.ForWrite) 'Model Space Current Space
            ' The application name must be registered before any xdata naming it is attached.
            RegAppAdd(ActDbs, ramId)
            For Each varOid As ObjectId In selRes.Value.GetObjectIds
                Dim varEnt As Ent = varOid.GetObject(OpenMode.ForRead)
                Dim varVtz As List(Of Point3d) = Vertex3dList.Points(SupExtFigures.GetData(varEnt))
                For varInt As Integer = 0 To varVtz.Count - 1
                    Using thsTxt As New Wt.MText
                        'Set Default Properties (assign color, layer and linetype)
                        thsTxt.SetDatabaseDefaults()
                        thsTxt.Location = varVtz(varInt)
                        ' The format is "F" plus the digit count; for example, F3 shows 101.5 as
                        ' 101.500.
                        thsTxt.Contents = varVtz(varInt).Z.ToString("F" & digInt.ToString)
                        thsBtr.AppendEntity(thsTxt)
                        traVar.AddNewlyCreatedDBObject(thsTxt, True)
                        'Write Xdata to Tag
                        Dim pkyKie(2) As Short
                        Dim pkyVal(2) As String
                        ' Group 1001 names the application, 1005 holds the figure's handle string,
                        ' and 1071 holds the vertex index. The edit step reads them back by
                        ' position: 1 for the handle and 2 for the index.
                        pkyKie(0) = 1001 : pkyVal(0) = ramId ' Added Record Id Name (temporary definition)
                        pkyKie(1) = 1005 : pkyVal(1) = SupExtObjectId.HandleString(varOid) ' Figure ObjectId
                        pkyKie(2) = 1071 : pkyVal(2) = varInt 'Figure Elevation Array Index
                        SupExtEntity.XdataSet(thsTxt, pkyKie, pkyVal)
                        ' The ids are kept for the Decimals refresh and the final erase.
                        tmpIds.Add(thsTxt.ObjectId)
                    End Using
                Next
            Next
            traVar.Commit()
        End Using


        Dim endFlg As Boolean = False
        ' The loop ends on eXit or on any status other than OK or Keyword, such as a cancel.
        Do Until endFlg = True

            'Select Temporary Point Object - Check if Object Selected
            Dim entOpt = New PromptEntityOptions(vbLf & "DS> Select Tag or :")
            entOpt.Keywords.Add("Decimals")
            entOpt.Keywords.Add("Move")
            entOpt.Keywords.Add("Rotate")
            entOpt.Keywords.Add("eXit")
            entOpt.SetRejectMessage("DS> Selected Object Was Not Mtext !!!")
            entOpt.AddAllowedClass(GetType(MText), True)
            Dim entRes As PromptEntityResult = ActEdt.GetEntity(entOpt)
            If entRes.Status = PromptStatus.OK Then
                Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
                    'Get Temp Text Object
                    Dim tmpOid As ObjectId = entRes.ObjectId
                    Dim ediTxt As MText = tmpOid.GetObject(OpenMode.ForWrite)
                    'Get Xdata values From Temp Object
                    Dim pkyKie() As Short = Nothing
                    Dim pkyVal() As Object = Nothing
                    ' A picked MText without this application's xdata is skipped. Continue Do
                    ' leaves the Using, so the transaction is disposed uncommitted and the prompt
                    ' repeats.
                    If Not XdataGet(ediTxt, ramId, pkyKie, pkyVal) Then Continue Do
                    'Get Figure ObjectId from Temp Xdata Values
                    Dim thsOid As ObjectId
                    ' Handles are stored as hex text. Parsing them as hex gives the Handle value,
                    ' and GetObjectId then finds the figure's id in the drawing.
                    Dim idfLng As Long = Long.Parse(pkyVal(1), System.Globalization.NumberStyles.HexNumber)

                    thsOid = ActDbs.GetObjectId(False, New Handle(idfLng), 0)
                    Dim thsEnt As Ent = thsOid.GetObject(OpenMode.ForRead)
                    'Get Associated Figure Vertex Elevations
                    Dim varDbl As List(Of Double) = Vertex3dList.Elevations(SupExtFigures.GetData(thsEnt))
                    'Get Element Index from Temp Xdata
                    Dim varInt As Integer = pkyVal(2)
                    'Show Selected Temp and Related Vertices
                    Dim elvOpt = New PromptDoubleOptions(vbCrLf & "DS> New Elevation:")
                    ' The default is the vertex's current elevation read from the figure, not the
                    ' tag text.
                    elvOpt.DefaultValue = varDbl(varInt)
                    Dim elvRes As PromptDoubleResult = ActEdt.GetDouble(elvOpt)
                    If elvRes.Status = PromptStatus.OK Then
                        ' Only the tagged index changes, though SetElevList writes the whole list
                        ' back. The tag's text and Z are updated too, so later Decimals refreshes,
                        ' which format Location.Z, show the new value.
                        varDbl(varInt) = elvRes.Value
                        SupExtFigures.SetElevList(thsEnt, varDbl)
                        ediTxt.Contents = elvRes.Value.ToString("F" & digInt.ToString)
                        SetElevAbsolute(ediTxt.Location, elvRes.Value)
                    End If
                    traVar.Commit()
                End Using

            ElseIf entRes.Status = PromptStatus.Keyword Then
                Select Case entRes.StringResult
                    Case "Decimals"
                        Dim digOpt As New PromptIntegerOptions(vbCrLf & "DS> Decimal Places:")
                        digOpt.DefaultValue = digInt
                        Dim digRes As PromptIntegerResult = ActEdt.GetInteger(digOpt)
                        If digRes.Status = PromptStatus.OK Then

                            ' The tags are rewritten only when the digit count actually changes.
                            If digRes.Value <> digInt Then
                                digInt = digRes.Value
                                Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
                                    For Each varOid As ObjectId In tmpIds
                                        Dim varTxt As MText = varOid.GetObject(OpenMode.ForWrite)
                                        varTxt.Contents = varTxt.Location.Z.ToString("F" & digInt.ToString)
                                    Next
                                    traVar.Commit()
                                End Using
                            End If
                        End If
                    Case "Move"
                        'Get Temporary Selection Set
                        Dim tagLst As New List(Of TypedValue)
                        tagLst.Add(New TypedValue(DxfCode.Start, "MTEXT"))
                        ' Filtering on MTEXT plus group 1001 with the application name limits the
                        ' selection to the temporary tags.
                        tagLst.Add(New TypedValue(1001, ramId))
                        Dim tagFil As New SelectionFilter(tagLst.ToArray)
                        Dim tagRes As PromptSelectionResult = ActEdt.GetSelection(tagFil)
                        If tagRes.Status = PromptStatus.OK Then
                            'Get cursor position adjusted snap points
                            Dim symOpt As New PromptPointOptions(vbCrLf & "DS> Starting Point:")
                            Dim symRes As PromptPointResult = ActEdt.GetPoint(symOpt)
                            If symRes.Status = PromptStatus.OK Then
                                Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
                                    ActEdt.DragMove(tagRes.Value, symRes.Value)
                                    traVar.Commit()
                                End Using
                            End If
                        End If
                    Case "Rotate"
                        Dim tagLst As New List(Of TypedValue)
                        tagLst.Add(New TypedValue(DxfCode.Start, "MTEXT"))
                        tagLst.Add(New TypedValue(1001, ramId))
                        Dim tagFil As New SelectionFilter(tagLst.ToArray)
                        Dim tagRes As PromptSelectionResult = ActEdt.GetSelection(tagFil)
                        If tagRes.Status = PromptStatus.OK Then
                            Dim angOpt As New PromptDoubleOptions(vbCrLf & "DS> New Angle (Azimuth):")
                            Dim angRes As PromptDoubleResult = ActEdt.GetDouble(angOpt)
                            If angRes.Status = PromptStatus.OK Then
                                ' The entered azimuth is converted with Azimuth2Math before it is
                                ' set as the Rotation of every selected tag.
                                Dim angVar As Double = SupGenMath.Azimuth2Math(angRes.Value)
                                Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
                                    For Each thsOid As ObjectId In tagRes.Value.GetObjectIds
                                        Dim ediTxt As MText = thsOid.GetObject(OpenMode.ForWrite)
                                        ediTxt.Rotation = angVar
                                    Next
                                    traVar.Commit()
                                End Using
                            End If
                        End If

                    Case "eXit"
                        endFlg = True
                End Select
            Else
                endFlg = True
            End If
        Loop

        'Erase Temporary Objects
        Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
            ' All tags are erased in one transaction after the loop. The application name is
            ' removed in a separate transaction once that erase is committed.
            SupExtDatabase.ObjectErase(ActDbs, tmpIds)
            traVar.Commit()
        End Using
        Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
            RegAppDel(ActDbs, ramId)
            traVar.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Removes vertices from each figure for which SupExtEntity.MultiPoint holds, using
    ''' SupExtPoint3d.Weed with a deflection angle and minimum and maximum distances. It then
    ''' reports the reduction in vertex count.
    ''' </summary>
    Public Sub Weed()
        'Define Object Selection Factors
        ActEdt.SetCommandHelp("")
        EchoString(ActEdt, "DS> Warning: Removes arc segments contained in polylines.", True)

        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim selFilList As New List(Of TypedValue)
        Dim SelFil As SelectionFilter
        selFilList.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")) 'Filter to selectable entities
        SelFil = New SelectionFilter(selFilList.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If selRes.Status <> PromptStatus.OK Then Exit Sub

        Dim defAngOpt As New PromptDoubleOptions(vbCrLf & "DS> Deflection Angle:")
        defAngOpt.AllowNone = True
        ' The defaults are the last values used, or 2, 5 and 10 the first time.
        defAngOpt.DefaultValue = RegGetValue("ToolPac", "FigVtxWed", "DefAng", 2.0)
        Dim defAngRes As PromptDoubleResult = ActEdt.GetDouble(defAngOpt)
        If defAngRes.Status <> PromptStatus.OK Then Exit Sub
        Dim minDisOpt As New PromptDoubleOptions(vbCrLf & "DS> Minimum Distance:")
        minDisOpt.AllowNone = True
        minDisOpt.DefaultValue = RegGetValue("ToolPac", "FigVtxWed", "MinDis", 5.0)
        Dim minDisRes As PromptDoubleResult = ActEdt.GetDouble(minDisOpt)
        If minDisRes.Status <> PromptStatus.OK Then Exit Sub
        Dim maxDisOpt As New PromptDoubleOptions(vbCrLf & "DS> Maximum Distance:")
        maxDisOpt.AllowNone = True ' Allow empty result object. 
        maxDisOpt.DefaultValue = RegGetValue("ToolPac", "FigVtxWed", "MaxDis", 10.0)
        Dim maxDisRes As PromptDoubleResult = ActEdt.GetDouble(maxDisOpt)
        If maxDisRes.Status <> PromptStatus.OK Then Exit Sub

        ' All three values are saved together only after every prompt has succeeded.
        RegPutValue("ToolPac", "FigVtxWed", "DefAng", defAngRes.Value)
        RegPutValue("ToolPac", "FigVtxWed", "MinDis", minDisRes.Value)
        RegPutValue("ToolPac", "FigVtxWed", "MaxDis", maxDisRes.Value)
        Dim oldCnt As UInt32 : Dim newCnt As UInt32
        Using traVar As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim thsBtr As Btr = ModelSpace(ActDbs, OpenMode.ForWrite) 'Model Space Current Space
            Dim varOid As ObjectId
            Dim pnt3dLst As List(Of Point3d)
            For Each varOid In selRes.Value.GetObjectIds
                Dim varEnt As Ent = traVar.GetObject(varOid, OpenMode.ForWrite)
                pnt3dLst = Vertex3dList.Points(SupExtFigures.GetData(varEnt))
                ' Only figures for which MultiPoint holds are rewritten and counted.
                If SupExtEntity.MultiPoint(varEnt) Then
                    ' The before and after counts cover only the figures that are rewritten.
                    oldCnt += pnt3dLst.Count
                    Dim varVtz As New List(Of Vertex3d)
                    ' Weed changes pnt3dLst itself; its count after the call is the new vertex
                    ' count.
                    SupExtPoint3d.Weed(pnt3dLst, defAngRes.Value, minDisRes.Value, maxDisRes.Value)
                    For Each thsPnt As Point3d In pnt3dLst
                        ' Vertices are rebuilt from points only, so any arcs are gone.
                        varVtz.Add(New Vertex3d(thsPnt))
                    Next thsPnt
                    SupExtFigures.SetData(varEnt, varVtz)
                    newCnt += pnt3dLst.Count
                End If
            Next
            traVar.Commit()
        End Using
        ' Reduction percent = (1 − new/old) × 100. Example: 200 vertices weeded to 150 reports
        ' 25.0%.
        Dim cmpVlu As Single = (1 - (newCnt / oldCnt)) * 100
        EchoString(ActEdt, "DS> Weeded " & oldCnt.ToString & " vertices to " & newCnt.ToString & " vertices ... " & Format(cmpVlu, "0.0") & "% Reduction", True)

    End Sub

#Region "   Sub Routines"

    ''' <summary>
    ''' Closes one figure within the caller's top transaction. With BldCls, the closing point from
    ''' PolyBldgClose is appended as a new vertex before the closed flag is set. Otherwise only the
    ''' flag is set, or, for a spline, the SPLINEDIT command closes it.
    ''' </summary>
    Private Sub FigClose(ByVal FigOid As ObjectId, Optional ByVal BldCls As Boolean = False)

        ' TopTransaction is the caller's open transaction; the entity is opened for write through
        ' it.
        Dim trnVar As Transaction = ActDbs.TransactionManager.TopTransaction
        Dim thsEnt As Ent = trnVar.GetObject(FigOid, OpenMode.ForWrite)

        ' Figures that are already closed are left untouched.
        If Not SupExtEntity.IsClosed(thsEnt) Then 'Only operate on figures that are not closed
            If BldCls = True Then
                Dim varVtz As List(Of Vertex3d) = SupExtFigures.GetData(thsEnt)
                Dim clsPnt As Point3d = SupExtPolyline.PolyBldgClose(Vertex3dList.Points(varVtz))
                ' An invalid point from PolyBldgClose means nothing is changed.
                If SupExtPoint3d.IsValid(clsPnt) Then
                    ' Dispatch is on the exact class name; the building branch has no Spline case,
                    ' so splines are not changed by it.
                    Select Case thsEnt.GetType.Name
                        Case "Mline"
                            Dim thsMln As Wt.Mline = thsEnt
                            thsMln.AppendSegment(clsPnt)
                            thsMln.IsClosed = True
                        Case "Polyline"
                            Dim thsPln As Wt.Polyline = thsEnt
                            ' Inserting at NumberOfVertices appends the point at the end, as a
                            ' straight segment with zero widths.
                            thsPln.AddVertexAt(thsPln.NumberOfVertices, SupExtPoint3d.To2D(clsPnt), 0, 0, 0)
                            thsPln.Closed = True
                        Case "Polyline2d"
                            Dim thsPln As Wt.Polyline2d = thsEnt
                            Using varVtx As New Wt.Vertex2d
                                varVtx.SetPropertiesFrom(thsPln)
                                varVtx.Position = clsPnt
                                ' The vertex is appended to the polyline before it is registered
                                ' with the transaction; the 2D and 3D cases both keep that order.
                                thsPln.AppendVertex(varVtx)
                                trnVar.AddNewlyCreatedDBObject(varVtx, True)
                            End Using
                            thsPln.Closed = True
                        Case "Polyline3d"
                            Dim thsPln As Wt.Polyline3d = thsEnt
                            Using varVtx As New Wt.PolylineVertex3d
                                varVtx.SetPropertiesFrom(thsPln)
                                varVtx.Position = clsPnt
                                thsPln.AppendVertex(varVtx)
                                trnVar.AddNewlyCreatedDBObject(varVtx, True)
                            End Using
                            thsPln.Closed = True
                    End Select

                End If

            Else ' set close flag to closed
                Select Case thsEnt.GetType.Name
                    Case "Mline"
                        Dim thsMln As Wt.Mline = thsEnt
                        thsMln.IsClosed = True
                    Case "Polyline"
                        Dim thsPln As Wt.Polyline = thsEnt
                        thsPln.Closed = True
                    Case "Polyline2d"
                        Dim thsPln As Wt.Polyline2d = thsEnt
                        thsPln.Closed = True
                    Case "Polyline3d"
                        Dim thsPln As Wt.Polyline3d = thsEnt
                        thsPln.Closed = True
                    Case "Spline"
                        ' The spline is set back to read so the command that follows can open it
                        ' itself.
                        thsEnt.DowngradeOpen()
                        Using varRbf As New ResultBuffer
                            ' Result buffer codes 5005 and 5006 are the text and entity-name types
                            ' of a command call. The calls run SPLINEDIT on this spline with the
                            ' _C option, then an empty string to end the command.
                            varRbf.Add(New TypedValue(5005, "_SPLINEDIT"))
                            varRbf.Add(New TypedValue(5006, FigOid))
                            varRbf.Add(New TypedValue(5005, "_C")) ' Close Option
                            varRbf.Add(New TypedValue(5005, "")) '- exit
                            RunCommand(varRbf)
                        End Using
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rotates a figure's vertex list so the vertex at NewOrg comes first, each vertex keeping its
    ''' own bulge. Example: A, B, C, D with NewOrg at C become C, D, A, B. If no vertex equals
    ''' NewOrg through List.Contains, nothing changes.
    ''' </summary>
    Private Sub FigOrigin(ByVal FigOid As ObjectId, ByVal NewOrg As Point3d)

        ' GetObject needs the caller's open transaction.
        Dim thsEnt As Ent = FigOid.GetObject(OpenMode.ForWrite)
        Dim varVtz As List(Of Vertex3d) = SupExtFigures.GetData(thsEnt)
        Dim varPnts As List(Of Point3d) = Vertex3dList.Points(varVtz)
        'Need to code only upon change of origin.
        If varPnts.Contains(NewOrg) = True Then
            ' IndexOf returns the first match, so with repeated points the earliest one becomes
            ' the start.
            Dim begInx As Integer = varPnts.IndexOf(NewOrg)

            Dim newVtx3lst As New List(Of Vertex3d)
            For varInt As Integer = begInx To varVtz.Count - 1
                newVtx3lst.Add(varVtz(varInt))
            Next
            For varInt As Integer = 0 To begInx - 1
                newVtx3lst.Add(varVtz(varInt))
            Next
            SupExtFigures.SetData(thsEnt, newVtx3lst)
        End If

    End Sub

    ''' <summary>
    ''' Reverses a figure's vertex order and gives each new vertex the inverted bulge of the old
    ''' vertex that started the same segment. For a closed figure, the original first vertex is then
    ''' made the start again.
    ''' </summary>
    Private Sub FigReverse(ByVal FigOid As ObjectId)

        Dim thsEnt As Ent = FigOid.GetObject(OpenMode.ForWrite)
        Dim oldVtx3lst As List(Of Vertex3d) = SupExtFigures.GetData(thsEnt)
        ' The loop below reads only oldVtx3lst and writes only newVtx3lst; each comes from its own
        ' GetData call.
        Dim newVtx3lst As List(Of Vertex3d) = SupExtFigures.GetData(thsEnt)
        'Figure is reversed by copying the original data by reverse index position.
        For varInt As Integer = 0 To oldVtx3lst.Count - 1
            ' Example with A, B, C carrying bulges b0, b1, b2: the result is C with Inverted(b1),
            ' B with Inverted(b0), then A with Inverted(b2).
            newVtx3lst(varInt).Point = oldVtx3lst(oldVtx3lst.Count - varInt - 1).Point
            'Copy Arc Direction from next vertex (e.g. Bulge Negative = Right Bending Arc)
            If varInt < oldVtx3lst.Count - 1 Then
                newVtx3lst(varInt).Bulge = SupGenDouble.Inverted(oldVtx3lst(oldVtx3lst.Count - varInt - 2).Bulge)
            Else
                ' The last new vertex is the old first one and takes the inverted bulge of the old
                ' last vertex, the start of the closing segment. For a closed A, B, C, the
                ' rotation below turns C, B, A into A, C, B.
                newVtx3lst(varInt).Bulge = SupGenDouble.Inverted(oldVtx3lst(oldVtx3lst.Count - 1).Bulge)
            End If
        Next
        ' FigOrigin below reads the figure again, so the reversed data is written first. A closed
        ' figure's list is then rotated so the former first vertex leads again; an open figure keeps
        ' its reversed order (rotating it would join its old ends).
        SupExtFigures.SetData(thsEnt, newVtx3lst) 'Assign New Vertex Object to Figure
        'Set Old Origin
        If SupExtEntity.IsClosed(thsEnt) Then FigOrigin(FigOid, oldVtx3lst(0).Point)

    End Sub

    ''' <summary>
    ''' Drops the vertices strictly between two vertex points of a figure so they are joined
    ''' directly. Example: picks at indices 6 and 2 are swapped to 2 and 6, and indices 5, 4 and 3
    ''' are removed.
    ''' </summary>
    Private Sub FigStraighten(ByVal FigOid As ObjectId, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d)

        Dim thsEnt As Ent = FigOid.GetObject(OpenMode.ForWrite)
        Dim varVtx3lst As List(Of Vertex3d) = SupExtFigures.GetData(thsEnt)
        Dim begInx As Integer = Vertex3dList.IndexOf(varVtx3lst, BegPnt)
        Dim endInx As Integer = Vertex3dList.IndexOf(varVtx3lst, EndPnt)
        ' A pick that matches no vertex stops with a message and no change.
        If begInx = -1 OrElse endInx = -1 Then
            EchoString(ActEdt, "DS> One or more picks were not on figure vertices !!!", True)
            Exit Sub
        End If
        If begInx > endInx Then
            AppSupport.SwapWith(BegPnt, EndPnt)
            AppSupport.SwapWith(begInx, endInx)
        End If
        'Remove from last to first so the indices stay valid
        For varInt As Integer = endInx - 1 To begInx + 1 Step -1
            varVtx3lst.RemoveAt(varInt)
        Next
        ' Adjacent or equal picks remove nothing, and the unchanged list is still written back.
        SupExtFigures.SetData(thsEnt, varVtx3lst) 'Assign New Vertex Object to Figure

    End Sub

#End Region

End Module
