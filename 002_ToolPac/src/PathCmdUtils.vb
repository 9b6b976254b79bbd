' Provides drafting commands that inspect and reshape linear figures (arcs, lines, mlines, 2D and
' 3D polylines and splines) in the active drawing. Most commands follow one pattern. They prompt
' for a selection filtered by entity type, then ask for an option whose last choice is stored with
' RegPutValue and offered again through RegGetValue. They open a transaction on ActDbs, read each
' figure's vertex list with GetData, and write the result back with SetData or SetElevList. The
' private helpers FigClose, FigOrigin, FigReverse and FigStraighten open figures through the
' caller's transaction, so they must run inside one. Transient markers from the Draw* calls stay
' until DrawClear or a REGENALL.
Imports System.Math
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports IntelliCAD.EditorInput
Imports IntelliCAD.ApplicationServices.Core
Imports System.Globalization

''' <summary>
''' Holds only command bodies and helpers. The editor and database are reached through ActEdt and
''' ActDbs, so every command works on whichever drawing those return when it runs.
''' </summary>
Public Module PathCmdUtils
    ''' <summary>
    ''' Checks each selected figure for the faults picked by keyword and labels every faulty figure
    ''' with text at the centre of its extents. No figure is modified. DrawClear runs first so dots
    ''' left by an earlier audit are not confused with this run's results.
    ''' </summary>
    Public Sub Audit()
        DrawClear(ActEdt)
        SetCommandHelp(ActEdt, "")

        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim Filters As New List(Of TypedValue)
        ' DxfCode.Start filters on the entity type name, and the comma list accepts any of the
        ' named types. The same filter is repeated in most commands below.
        Filters.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FltObj As New SelectionFilter(Filters.ToArray)
        Dim SSPrompt As PromptSelectionResult = ActEdt.GetSelection(FltObj)
        If SSPrompt.Status <> PromptStatus.OK Then Exit Sub
        Dim PrmOpt As New PromptKeywordOptions(vbCrLf & "DS> Option:")
        PrmOpt.Keywords.Add("All")
        PrmOpt.Keywords.Add("Closing")
        PrmOpt.Keywords.Add("Duplicates")
        PrmOpt.Keywords.Add("Intersects")
        PrmOpt.Keywords.Add("Region")
        PrmOpt.Keywords.Default = RegGetValue("ToolPac", "FigGeoAud", "PriOpt", "All")
        Dim PrmRes As PromptResult = ActEdt.GetKeywords(PrmOpt)
        ' GetKeywords can report a typed keyword with status Keyword rather than OK, so both are
        ' accepted here.
        If PrmRes.Status <> PromptStatus.OK And PrmRes.Status <> PromptStatus.Keyword Then Exit Sub
        RegPutValue("ToolPac", "FigGeoAud", "PriOpt", PrmRes.StringResult)
        Dim Option1 As String = PrmRes.StringResult
        Dim Markers As New List(Of KeyValuePair(Of String, Extents3d))
        ' One transaction covers the whole audit. Figures are only opened for read, and the Region
        ' test disposes whatever it creates, so committing adds nothing to the drawing.
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each ID As ObjectId In SSPrompt.Value.GetObjectIds
                Dim FigOk As Boolean = False
                Dim Fig As Entity = CType(ID.GetObject(OpenMode.ForRead), Entity)
                ' Vtxs feeds the closing and duplicate tests, while Pnts (from SupExtEntity.Points
                ' with -1.0) feeds the segment crossing test, so the two tests may see different
                ' point sets.
                Dim Vtxs As List(Of Vertex3d) = GetData(Fig)
                Dim Pnts As List(Of Point3d) = SupExtEntity.Points(Fig, -1.0#)
                ' Each check is gated on its own keyword or on All, so All runs all four and any
                ' other keyword runs exactly one.
                If Option1 = "All" Or Option1 = "Closing" Then
                    ' The closing fault is only looked for on figures that are not flagged closed.
                    If Not SupExtEntity.IsClosed(Fig) And Vertex3dList.ClosesBad(Vtxs) Then Markers.Add(New KeyValuePair(Of String, Extents3d)("Improperly\PClosed\PFigure", Fig.GeometricExtents))
                End If
                If Option1 = "All" Or Option1 = "Duplicates" Then
                    If Vertex3dList.HasDuplicates(Vtxs) Then Markers.Add(New KeyValuePair(Of String, Extents3d)("Duplicate\PVertices\PDetected", Fig.GeometricExtents))
                End If
                If Option1 = "All" Or Option1 = "Intersects" Then
                    Dim Pi1 As Point3d = Point3d.Origin
                    ' Only these PntIntDirDir return codes count as a crossing; any other result
                    ' from the call is ignored.
                    Dim Res As New List(Of Integer)(New Integer() {1, 3, 4})
                    ' Every segment is tested against every segment, including itself, so a figure
                    ' of n points makes (n-1)² calls: 101 points give 10,000 calls.
                    For L0 As Integer = 0 To Pnts.Count - 2
                        Dim P1 As Point3d = Pnts(L0 + 0)
                        Dim P2 As Point3d = Pnts(L0 + 1)
                        For L1 As Integer = 0 To Pnts.Count - 2
                            Dim P3 As Point3d = Pnts(L1 + 0)
                            Dim P4 As Point3d = Pnts(L1 + 1)
                            Dim IntTyp As Integer = PntIntDirDir(P1, P2, P3, P4, Pi1)
                            If Res.Contains(IntTyp) Then
                                Select Case IntTyp
                                    Case 1
                                        DrawDot(ActEdt, Pi1, 10)
                                        FigOk = True
                                    ' For results 3 and 4 the hit is dropped when P2 equals P3 or
                                    ' P1 equals P4, so the joint where one segment ends and
                                    ' another starts at the same point is not flagged.
                                    Case 3, 4
                                        If Not P2.Equals(P3) And Not P1.Equals(P4) Then
                                            DrawDot(ActEdt, Pi1, 10)
                                            FigOk = True
                                        End If
                                End Select
                            End If
                        Next
                    Next
                    ' A figure gets at most one crossing label however many dots were drawn for
                    ' it, because FigOk only records that at least one hit occurred.
                    If FigOk = True Then Markers.Add(New KeyValuePair(Of String, Extents3d)("Self\PIntersecting\PFigure", Fig.GeometricExtents))
                End If
                If Option1 = "All" Or Option1 = "Region" Then
                    ' The figure alone is handed to Region.CreateFromCurves; if that throws, the
                    ' figure is labelled. A region that is built is disposed at once and never
                    ' added to the database.
                    Dim FigCur As New DBObjectCollection
                    FigCur.Add(Fig)
                    Try
                        Region.CreateFromCurves(FigCur).Dispose()
                    Catch ex As System.Exception
                        Markers.Add(New KeyValuePair(Of String, Extents3d)("Region\PCheck\PFailed", Fig.GeometricExtents))
                    End Try
                End If
            Next
            Trans.Commit()
        End Using
        ' Labels are drawn after the transaction closes, each at the centre of the stored extents
        ' at the database text size. They are transient, hence the REGENALL hint.
        If Markers.Count > 0 Then
            For Each Marker As KeyValuePair(Of String, Extents3d) In Markers
                DrawText(ActEdt, SupExtExtents3d.Center(Marker.Value), Marker.Key, ActDbs.Textsize, 0.0#, 1)
            Next
            EchoString(ActEdt, "DS> Use the REGENALL command to remove markers.", True)
        Else
            EchoString(ActEdt, "DS> No errors detected in selected geometry.", True)
        End If
    End Sub
    ''' <summary>
    ''' Splits each selected figure at points found by one of four methods and hands every point
    ''' list to SupExtEntity.Break with True. Distance and Elevation commit per figure; Surface and
    ''' Vertices use one transaction for all figures.
    ''' </summary>
    Public Sub Break()
        SetCommandHelp(ActEdt, "")

        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim Filters As New List(Of TypedValue)
        Filters.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FltObj As New SelectionFilter(Filters.ToArray)
        Dim SSPrompt As PromptSelectionResult = ActEdt.GetSelection(FltObj)
        If SSPrompt.Status <> PromptStatus.OK Then Exit Sub

        Dim PrmOpt As New PromptKeywordOptions(vbCrLf & "DS> Option:")
        PrmOpt.Keywords.Add("Distance")
        PrmOpt.Keywords.Add("Elevation")
        PrmOpt.Keywords.Add("Surface")
        PrmOpt.Keywords.Add("Vertices")
        ' The stored default lives under the FigBrkElv key, separate from the other commands'
        ' keys.
        PrmOpt.Keywords.Default = RegGetValue("ToolPac", "FigBrkElv", "PriOpt", "Elevation")
        Dim PrmRes As PromptResult = ActEdt.GetKeywords(PrmOpt)
        If PrmRes.Status <> PromptStatus.OK And PrmRes.Status <> PromptStatus.Keyword Then Exit Sub
        RegPutValue("ToolPac", "FigBrkElv", "PriOpt", PrmRes.StringResult)
        Select Case PrmRes.StringResult
            Case "Distance"
                Dim PrmDst As New PromptDoubleOptions(vbCrLf & "DS> Break Distance:")
                ' A zero distance would make the stepping loop below use Step 0, which never ends,
                ' so zero is refused at the prompt.
                PrmDst.AllowZero = False
                Dim DstVal As PromptDoubleResult = ActEdt.GetDouble(PrmDst)
                If DstVal.Status <> PromptStatus.OK Then Exit Sub
                For Each ID As ObjectId In SSPrompt.Value.GetObjectIds
                    Dim BrkPnts As New List(Of Point3d)
                    ' Each figure gets its own transaction, so breaks already made stay committed
                    ' if a later figure fails.
                    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim Fig As Entity = CType(ID.GetObject(OpenMode.ForRead), Entity)
                        Dim Crv As Curve = CType(Fig, Curve)
                        Dim ChnLen As Double = SupExtCurve.Length2D(Crv)
                        Dim ChnInc As Double = DstVal.Value
                        ' Break points start one increment in and repeat while the distance does
                        ' not pass the 2D length. For a length of 25 and a distance of 10, the
                        ' breaks fall at 10 and 20 along the curve.
                        For Dst As Double = DstVal.Value To ChnLen Step ChnInc
                            BrkPnts.Add(Crv.GetPointAtDist(Dst))
                        Next
                        SupExtEntity.Break(Fig, BrkPnts, True)
                        Trans.Commit()
                    End Using
                Next
            Case "Elevation"
                Dim PrmEle As New PromptDoubleOptions(vbCrLf & "DS> Break Elevation:")
                Dim EleVal As PromptDoubleResult = ActEdt.GetDouble(PrmEle)
                If EleVal.Status <> PromptStatus.OK Then Exit Sub
                For Each ID As ObjectId In SSPrompt.Value.GetObjectIds
                    Dim BrkPnts As New List(Of Point3d)
                    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim Fig As Entity = CType(ID.GetObject(OpenMode.ForRead), Entity)
                        ' Only vertex positions matter here, so the bulges from GetData are
                        ' dropped by Vertex3dList.Points.
                        Dim Vtxs As List(Of Point3d) = Vertex3dList.Points(GetData(Fig))
                        ' A figure judged flat by IsFlat is not scanned, so BrkPnts stays empty
                        ' and Break receives an empty list.
                        If SupExtPoint3d.IsFlat(Vtxs, -1) = False Then
                            If SupExtEntity.IsClosed(Fig) Then
                                ' For a closed figure the first vertex is appended so the closing
                                ' segment from the last vertex back to the first is also tested.
                                Vtxs.Add(Vtxs(0))
                            End If
                            For L0 As Integer = 0 To Vtxs.Count - 2
                                Dim P1 As Point3d = Vtxs(L0 + 0)
                                Dim P2 As Point3d = Vtxs(L0 + 1)
                                ' A segment is broken only when the requested elevation lies
                                ' between its two end elevations as tested by Between. DistOnLine
                                ' turns that elevation into a distance along P1–P2, and PntOnLine
                                ' places the point.
                                If SupGenDouble.Between(EleVal.Value, P1.Z, P2.Z) Then
                                    Dim BrkDst As Double = SupExtPoint3d.DistOnLine(P1, P2, EleVal.Value)
                                    Dim BrkPnt As Point3d = PntOnLine(P1, P2, BrkDst)
                                    BrkPnts.Add(BrkPnt)
                                End If
                            Next
                        End If
                        SupExtEntity.Break(Fig, BrkPnts, True)
                        Trans.Commit()
                    End Using
                Next
            Case "Surface"
                ' A single transaction covers the surface pick and every figure. If no valid
                ' surface name comes back, no figure is broken, but the empty transaction is still
                ' committed.
                Dim Points As New List(Of Point3d)
                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim Surface As String = Surfaces.EditorSelect()
                    If SupExtStrings.IsValid(Surface) Then
                        For Each ID As ObjectId In SSPrompt.Value.GetObjectIds
                            Dim Fig As Entity = ID.GetObject(OpenMode.ForRead)
                            Dim Vtxs As List(Of Point3d) = Vertex3dList.Points(GetData(Fig))
                            ' Points is reset for each figure so one figure's intersections are
                            ' never applied to the next.
                            Points = New List(Of Point3d)
                            ' Unlike the Elevation method, no closing segment is added here, so a
                            ' closed figure's last-to-first segment is not tested against the
                            ' surface.
                            For L0 As Integer = 0 To Vtxs.Count - 2
                                Dim P1 As Point3d = Vtxs(L0 + 0)
                                Dim P2 As Point3d = Vtxs(L0 + 1)
                                Dim P3 As Point3d = Surfaces.Intersection(Surface, P1, P2)
                                ' Segments that miss the surface yield a point IsValid rejects and
                                ' add no break.
                                If SupExtPoint3d.IsValid(P3) Then Points.Add(P3)
                            Next
                            SupExtEntity.Break(Fig, Points, True)
                        Next
                    End If
                    Trans.Commit()
                End Using
            Case "Vertices"
                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                    For Each ID As ObjectId In SSPrompt.Value.GetObjectIds
                        Dim Fig As Entity = ID.GetObject(OpenMode.ForRead)
                        Dim Vtxs As List(Of Point3d) = Vertex3dList.Points(GetData(Fig))
                        ' Passing every vertex as a break point asks Break to split the figure at
                        ' each vertex.
                        SupExtEntity.Break(Fig, Vtxs, True)
                    Next
                    Trans.Commit()
                End Using
        End Select
    End Sub
    ''' <summary>
    ''' Closes each open figure of the selected types, either by setting its closed flag (Standard)
    ''' or by appending a computed corner point first (Building). ARC and LINE are left out of the
    ''' filter.
    ''' </summary>
    Public Sub Close()
        SetCommandHelp(ActEdt, "")

        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim Filters As New List(Of TypedValue)
        Filters.Add(New TypedValue(DxfCode.Start, "MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FltObj As New SelectionFilter(Filters.ToArray)
        Dim SSPrompt As PromptSelectionResult = ActEdt.GetSelection(FltObj)
        If SSPrompt.Status <> PromptStatus.OK Then Exit Sub

        Dim PrmOpt As New PromptKeywordOptions(vbCrLf & "DS> Close Option ")
        PrmOpt.Keywords.Add("Building")
        PrmOpt.Keywords.Add("Standard")
        PrmOpt.Keywords.Default = RegGetValue("ToolPac", "FigEdtCls", "ClsOpt", "Standard")
        Dim PrmRes As PromptResult = ActEdt.GetKeywords(PrmOpt)
        ' Only status OK continues; the Keyword status accepted by Audit and Mark ends the command
        ' here.
        If PrmRes.Status <> PromptStatus.OK Then Exit Sub
        RegPutValue("ToolPac", "FigEdtCls", "ClsOpt", PrmRes.StringResult)
        ' The transaction must be open before FigClose runs, because FigClose fetches it as the
        ' top transaction.
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each ID As ObjectId In SSPrompt.Value.GetObjectIds
                ' The keyword string selects the mode: exactly Building gives the building close,
                ' and anything else gives the standard close.
                FigClose(ID, PrmRes.StringResult = "Building")
            Next
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Builds a new entity of the chosen type from each selected figure's vertices, copies the
    ''' source properties onto it, and erases the sources when DELOBJ is above zero. Sources already
    ''' of the target type are skipped and kept.
    ''' </summary>
    Public Sub Convert()
        SetCommandHelp(ActEdt, "")

        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim Filters As New List(Of TypedValue)
        Filters.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FltObj As New SelectionFilter(Filters.ToArray)
        Dim SSPrompt As PromptSelectionResult = ActEdt.GetSelection(FltObj)
        If SSPrompt.Status <> PromptStatus.OK Then Exit Sub

        Dim FigList As New List(Of String)
        ' SelSet holds the ids for both passes. The first pass only reads type names so the user
        ' can see what was picked before choosing a target.
        Dim SelSet As New ObjectIdCollection(SSPrompt.Value.GetObjectIds)
        Dim SelID As ObjectId
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each SelID In SelSet
                Dim Ent As Entity = Trans.GetObject(SelID, OpenMode.ForRead)
                SupExtStrings.CheckAdd(FigList, SupExtStrings.SplitLast(Ent.GetType.ToString, ""))
            Next
            Trans.Commit()
        End Using
        EchoString(ActEdt, "DS> Selected Types: " & SupExtStrings.Joined(FigList, ","), True)
        Dim PrmOpt As New PromptKeywordOptions(vbCrLf & "DS> Convert to ")
        PrmOpt.Keywords.Add("2dPoly")
        PrmOpt.Keywords.Add("3dPoly")
        PrmOpt.Keywords.Add("Mline")
        PrmOpt.Keywords.Add("Spline")
        ' The default here is always 2dPoly; unlike most prompts in this module, this choice is
        ' not stored.
        PrmOpt.Keywords.Default = "2dPoly"
        Dim PrmRes As PromptResult = ActEdt.GetKeywords(PrmOpt)
        If PrmRes.Status <> PromptStatus.OK Then Exit Sub

        Dim Erase2 As New List(Of ObjectId)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Model space is opened for write because every new entity is appended to it, whatever
            ' space the source is in.
            Dim MS As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            For Each SelID In SelSet
                Dim Ent As Entity = Trans.GetObject(SelID, OpenMode.ForWrite)
                Dim EntVtxs As List(Of Vertex3d) = GetData(Ent)
                Dim EntClod As Boolean = SupExtEntity.IsClosed(Ent)
                ' The keyword is compared in upper case, so the Case labels must be upper case as
                ' well.
                Select Case PrmRes.StringResult.ToUpper
                    Case "2DPOLY"
                        ' The skip test compares the .NET class name, so only a lightweight
                        ' Polyline is left alone; a Polyline2d source is still converted.
                        If (Ent.GetType.Name.ToUpper <> "POLYLINE") Then
                            ' The Using block disposes the managed wrapper only after the entity
                            ' has been appended and registered with the transaction, so the new
                            ' object survives in the drawing.
                            Using NewFig As New Polyline(EntVtxs.Count)
                                ' Set the properties of the new object
                                NewFig.SetPropertiesFrom(Ent)
                                For New1 As Integer = 0 To EntVtxs.Count - 1
                                    ' To2D discards the vertex Z while the bulge is kept, so arcs
                                    ' survive the conversion but elevations do not. Start and end
                                    ' widths are zero.
                                    NewFig.AddVertexAt(New1, SupExtPoint3d.To2D(EntVtxs(New1).Point), EntVtxs(New1).Bulge, 0, 0)
                                Next
                                NewFig.Closed = EntClod
                                ' Plinegen on makes the linetype pattern run continuously along
                                ' the whole polyline instead of restarting at each vertex.
                                NewFig.Plinegen = True
                                ' Add the new object to the block table record and the transaction
                                MS.AppendEntity(NewFig)
                                Trans.AddNewlyCreatedDBObject(NewFig, True)
                            End Using
                            Erase2.Add(SelID)
                        End If
                    Case "3DPOLY"
                        If (Ent.GetType.Name.ToUpper <> "POLYLINE3D") Then
                            ' A simple 3D polyline holds only straight segments, so the bulges in
                            ' EntVtxs are not used by the constructor.
                            Using NewFig As New Polyline3d(Poly3dType.SimplePoly, Vertex3dList.ToCollection(EntVtxs), EntClod)
                                ' Set the properties of the new object
                                NewFig.SetPropertiesFrom(Ent)
                                ' Add the new object to the block table record and the transaction
                                MS.AppendEntity(NewFig)
                                Trans.AddNewlyCreatedDBObject(NewFig, True)
                                ' SetData is applied only after the new polyline has been appended
                                ' and registered with the transaction.
                                SetData(NewFig, EntVtxs)
                            End Using
                            Erase2.Add(SelID)
                        End If
                    Case "MLINE"
                        If (Ent.GetType.Name.ToUpper <> "MLINE") Then
                            Using NewFig As New Mline
                                ' Set the properties of the new object
                                NewFig.SetPropertiesFrom(Ent)
                                ' Style comes from the database's current mline style and scale
                                ' from CMLSCALE, not from the source. The Z axis normal places the
                                ' mline in the world XY plane.
                                NewFig.Style = ActDbs.CmlstyleID
                                NewFig.Scale = CDbl(Application.GetSystemVariable("CMLSCALE"))
                                NewFig.Normal = Vector3d.ZAxis
                                For New1 As Integer = 0 To EntVtxs.Count - 1
                                    ' Each vertex point becomes one mline segment point in order;
                                    ' bulges cannot be represented and are dropped.
                                    NewFig.AppendSegment(EntVtxs(New1).Point)
                                Next
                                NewFig.IsClosed = EntClod
                                ' Add the new object to the block table record and the transaction
                                MS.AppendEntity(NewFig)
                                Trans.AddNewlyCreatedDBObject(NewFig, True)
                            End Using
                            Erase2.Add(SelID)
                        End If
                    Case "SPLINE"
                        If (Ent.GetType.Name.ToUpper <> "SPLINE") Then
                            ' The vertex points become fit points of a spline of order 4 with zero
                            ' fit tolerance, so the spline passes through every vertex.
                            Using NewFig As New Spline(Vertex3dList.ToCollection(EntVtxs), 4, 0)
                                ' Set the properties of the new object
                                NewFig.SetPropertiesFrom(Ent)
                                ' Add the new object to the block table record and the transaction
                                MS.AppendEntity(NewFig)
                                Trans.AddNewlyCreatedDBObject(NewFig, True)
                            End Using
                            Erase2.Add(SelID)
                        End If
                End Select
            Next
            ' Only sources that actually produced a new entity are in Erase2, so skipped figures
            ' are never erased even when DELOBJ is set.
            If Application.GetSystemVariable("DELOBJ") > 0 Then
                ObjectErase(ActDbs, Erase2)
            End If
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Adds vertices along each figure at the target spacing and merges them with the existing
    ''' vertices in order of distance along the curve. New and old vertices are built from points
    ''' only, which is why the warning says arc segments are removed.
    ''' </summary>
    Public Sub Densify()
        SetCommandHelp(ActEdt, "")

        EchoString(ActEdt, "DS> Warning: Removes arc segments in selected figures !!!", True)
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim Filters As New List(Of TypedValue)
        Filters.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FltObj As New SelectionFilter(Filters.ToArray)
        Dim SSPrompt As PromptSelectionResult = ActEdt.GetSelection(FltObj)
        If SSPrompt.Status <> PromptStatus.OK Then Exit Sub

        Dim DstOpt As New PromptDistanceOptions(vbCrLf & "DS> Target Distance:")
        ' The spacing defaults to 10 until a value has been stored, and each accepted value
        ' becomes the next default.
        DstOpt.DefaultValue = RegGetValue("ToolPac", "FigVtxDen", "MeaDis", 10.0#)
        Dim DstRes As PromptDoubleResult = ActEdt.GetDistance(DstOpt)
        If DstRes.Status <> PromptStatus.OK Then Exit Sub
        RegPutValue("ToolPac", "FigVtxDen", "MeaDis", DstRes.Value)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim MS As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            For Each FigID As ObjectId In SSPrompt.Value.GetObjectIds
                ' The same object is opened twice: FigCur for distance queries on the curve and
                ' FigEnt for writing the merged vertex list.
                Dim FigCur As Curve = CType(FigID.GetObject(OpenMode.ForRead), Curve)
                Dim FigEnt As Entity = FigID.GetObject(OpenMode.ForWrite)
                ' Keys are distances along the curve, so the sorted dictionary yields vertices in
                ' travel order. Original vertices at 0 and 25 with generated points at 0, 10 and
                ' 20 merge to 0, 10, 20, 25; the generated 0 is dropped as a duplicate key.
                Dim VtxDst As New SortedDictionary(Of Double, Vertex3d)
                For Each FigVtx As Vertex3d In GetData(FigEnt)
                    Dim VtxDst1 As Double = FigCur.GetDistAtPoint(FigVtx.Point)
                    VtxDst.Add(VtxDst1, New Vertex3d(FigVtx.Point))
                Next
                Dim FigPnts As List(Of Point3d) = SupExtEntity.Points(FigEnt, DstRes.Value)
                For Each FigPnt As Point3d In FigPnts
                    Dim FigDst As Double = FigCur.GetDistAtPoint(FigPnt)
                    ' Only an exactly equal distance counts as already present, so a generated
                    ' point a hair away from an existing vertex still becomes an extra vertex.
                    If VtxDst.ContainsKey(FigDst) = False Then VtxDst.Add(FigDst, New Vertex3d(FigPnt))
                Next
                Dim FigVtxs As New List(Of Vertex3d)(VtxDst.Count)
                For Each FigKVP As KeyValuePair(Of Double, Vertex3d) In VtxDst
                    FigVtxs.Add(FigKVP.Value)
                Next
                ' The rebuilt list replaces all of the figure's vertices.
                SetData(FigEnt, FigVtxs)
            Next
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Sets, lowers or raises the elevation of every vertex of each selected figure by one value
    ''' and writes back only the elevations.
    ''' </summary>
    Public Sub Elevations()
        SetCommandHelp(ActEdt, "")

        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim Filters As New List(Of TypedValue)
        Filters.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FltObj As New SelectionFilter(Filters.ToArray)
        Dim SSPrompt As PromptSelectionResult = ActEdt.GetSelection(FltObj)
        If SSPrompt.Status <> PromptStatus.OK Then Exit Sub

        Dim PrmOpt As New PromptKeywordOptions(vbCrLf & "DS> Method:")
        PrmOpt.Keywords.Add("Flatten")
        PrmOpt.Keywords.Add("Lower")
        PrmOpt.Keywords.Add("Raise")
        PrmOpt.Keywords.Default = RegGetValue("ToolPac", "FigElvOpt", "PrcMth", "Flatten")
        Dim PrmRes As PromptResult = ActEdt.GetKeywords(PrmOpt)
        If PrmRes.Status <> PromptStatus.OK Then Exit Sub

        Dim PrmVal As New PromptDoubleOptions(vbCrLf & "DS> Value:")
        ' The value may be zero or negative, and Enter is allowed with zero as the default. Only
        ' Flatten uses the value as an absolute elevation.
        PrmVal.AllowZero = True
        PrmVal.AllowNegative = True
        PrmVal.AllowNone = True
        PrmVal.DefaultValue = 0.0#
        Dim ValRes As PromptDoubleResult = ActEdt.GetDouble(PrmVal)
        If ValRes.Status <> PromptStatus.OK Then Exit Sub
        ' The method is stored only after a value has been accepted; the value itself is never
        ' stored.
        RegPutValue("ToolPac", "FigElvOpt", "PrcMth", PrmRes.StringResult)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim MS As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            For Each FigID As ObjectId In SSPrompt.Value.GetObjectIds
                Dim FigEnt As Entity = Trans.GetObject(FigID, OpenMode.ForWrite)
                Dim FigVtxs As List(Of Vertex3d) = GetData(FigEnt)
                For Each FigVtx As Vertex3d In FigVtxs
                    Dim FigElv As Double = FigVtx.Point.Z
                    Select Case PrmRes.StringResult
                        Case "Flatten" : FigElv = ValRes.Value
                        Case "Lower" : FigElv = FigElv - ValRes.Value
                        Case "Raise" : FigElv = FigElv + ValRes.Value
                    End Select
                    ' X and Y are kept and only Z changes: Lower 2.5 turns Z 100 into 97.5, while
                    ' Flatten 50 sets every vertex to 50.
                    FigVtx.Point = New Point3d(FigVtx.Point.X, FigVtx.Point.Y, FigElv)
                Next
                ' Only the elevation list is written back through SetElevList, so the figure's
                ' plan geometry is left as it was.
                SetElevList(FigEnt, Vertex3dList.Elevations(FigVtxs))
            Next
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Assigns elevations to the vertices of one figure between two picked vertices. The figure is
    ''' a Line, 3D polyline or spline. Elevations interpolates between two elevations by distance
    ''' along the figure, Project takes heights from the straight 3D line between the picks, Grade
    ''' applies a percent slope from a start elevation, and Plane takes heights from a sloped plane.
    ''' Report shows stations, grades and distances in a grid.
    ''' </summary>
    Public Sub Grade()
        SetCommandHelp(ActEdt, "")

        Dim PrmEnt As New PromptEntityOptions(vbLf & "DS> Select Figure:")
        PrmEnt.SetRejectMessage(vbLf & "DS> Selection Error !")
        PrmEnt.AddAllowedClass(GetType(Line), True)
        PrmEnt.AddAllowedClass(GetType(Polyline3d), True)
        PrmEnt.AddAllowedClass(GetType(Spline), True)
        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(PrmEnt)
        If EntRes.Status <> PromptStatus.OK Then Exit Sub

        Dim FigOid As ObjectId = EntRes.ObjectId
        Dim PrmOpt As New PromptKeywordOptions(vbCrLf & "DS> Method ")
        PrmOpt.Keywords.Add("Elevations")
        PrmOpt.Keywords.Add("Grade")
        PrmOpt.Keywords.Add("Plane")
        PrmOpt.Keywords.Add("proJect")
        PrmOpt.Keywords.Add("Report")
        PrmOpt.Keywords.Default = RegGetValue("ToolPac", "FigGrdElv", "PrcMth", "Elevations")
        Dim PrmRes As PromptResult = ActEdt.GetKeywords(PrmOpt)
        If PrmRes.Status <> PromptStatus.OK Then Exit Sub

        RegPutValue("ToolPac", "FigGrdElv", "PrcMth", PrmRes.StringResult)
        Using Trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            ' The figure is opened for write even for Report, which only reads it.
            Dim FigEnt As Entity = Trans.GetObject(FigOid, OpenMode.ForWrite)
            Dim FigVtxs As List(Of Vertex3d) = GetData(FigEnt)
            If PrmRes.StringResult.ToUpper <> "REPORT" Then
                Dim Osnap As Short = Application.GetSystemVariable("OSMODE")
                EchoString(ActEdt, "DS> Osnap set to EndPoint ...", True)
                Application.SetSystemVariable("OSMODE", 1)
                Dim PrmPnt1 As New PromptPointOptions(vbCrLf & "DS> Figure Start Point (Enter for Beginning):")
                PrmPnt1.AllowNone = True
                Dim PntRes1 As PromptPointResult = ActEdt.GetPoint(PrmPnt1)
                Dim Pnt1 As Point3d
                If PntRes1.Status = PromptStatus.OK Then Pnt1 = PntRes1.Value Else Pnt1 = FigVtxs(0).Point
                If SupExtPoint3d.IsValid(Pnt1) Then
                    DrawTriangle(ActEdt, Pnt1, 10)
                    Dim PrmPnt2 As New PromptPointOptions(vbCrLf & "DS> Figure Ending Point (Enter for Last):")
                    PrmPnt2.AllowNone = True
                    Dim PntRes2 As PromptPointResult = ActEdt.GetPoint(PrmPnt2)
                    Dim Pnt2 As Point3d
                    If PntRes2.Status = PromptStatus.OK Then Pnt2 = PntRes2.Value Else Pnt2 = FigVtxs(FigVtxs.Count - 1).Point
                    If SupExtPoint3d.IsValid(Pnt2) Then
                        DrawTriangle(ActEdt, Pnt2, 10)
                        Dim TmpBeg As Boolean = False
                        Dim TmpEnd As Boolean = False
                        ' The picks are matched against the vertices with FuzzEquals. Work goes on
                        ' if either pick matched, but each method below also requires both IndexOf
                        ' lookups to succeed.
                        For Each ChkVtx As Point3d In Vertex3dList.Points(FigVtxs)
                            If SupExtPoint3d.FuzzEquals(ChkVtx, Pnt1) Then TmpBeg = True
                            If SupExtPoint3d.FuzzEquals(ChkVtx, Pnt2) Then TmpEnd = True
                        Next
                        If TmpBeg = True Or TmpEnd = True Then
                            Select Case PrmRes.StringResult.ToUpper
                                Case "ELEVATIONS", "PROJECT"
                                    Dim PrmElv1 As New PromptDoubleOptions(vbCrLf & "DS> Starting Elevation:")
                                    PrmElv1.AllowNone = True
                                    PrmElv1.DefaultValue = Pnt1.Z
                                    Dim ElvRes1 As PromptDoubleResult = ActEdt.GetDouble(PrmElv1)
                                    If ElvRes1.Status <> PromptStatus.OK Then Exit Select
                                    Dim PrmElv2 As New PromptDoubleOptions(vbCrLf & "DS> Ending Elevation:")
                                    PrmElv2.AllowNone = True
                                    PrmElv2.DefaultValue = Pnt2.Z
                                    Dim ElvRes2 As PromptDoubleResult = ActEdt.GetDouble(PrmElv2)
                                    If ElvRes2.Status <> PromptStatus.OK Then Exit Select
                                    ' A result of -1 means the pick is not one of the vertices,
                                    ' and the method then reports the bad pick instead of editing.
                                    Dim FigBeg As Integer = Vertex3dList.IndexOf(FigVtxs, Pnt1)
                                    Dim FigEnd As Integer = Vertex3dList.IndexOf(FigVtxs, Pnt2)
                                    If FigBeg > -1 AndAlso FigEnd > -1 Then
                                        SupExtPoint3d.SetElevAbsolute(Pnt1, ElvRes1.Value)
                                        SupExtPoint3d.SetElevAbsolute(Pnt2, ElvRes2.Value)
                                        ' The picks are swapped when the start lies later in the
                                        ' list, so the loops below always run from the lower index
                                        ' to the higher one while each pick keeps its own
                                        ' elevation.
                                        If FigBeg > FigEnd Then
                                            SwapWith(Pnt1, Pnt2)
                                            SwapWith(FigBeg, FigEnd)
                                        End If
                                        If PrmRes.StringResult.ToUpper = "ELEVATIONS" Then
                                            Dim VtxFB As Vertex3d = FigVtxs(FigBeg)
                                            SupExtPoint3d.SetElevAbsolute(VtxFB.Point, Pnt1.Z)
                                            Dim VtxFE As Vertex3d = FigVtxs(FigEnd)
                                            SupExtPoint3d.SetElevAbsolute(VtxFE.Point, Pnt2.Z)
                                            Dim ElvDif As Double = Pnt2.Z - Pnt1.Z
                                            Dim FigDst As Double = 0.0#
                                            ' The total run is measured segment by segment with
                                            ' each segment's bulge, so arc segments contribute
                                            ' their arc length.
                                            For L0 As Integer = FigBeg To FigEnd - 1
                                                FigDst += Distance(FigVtxs(L0).Point, FigVtxs(L0 + 1).Point, FigVtxs(L0).Bulge)
                                            Next
                                            Dim FigDst1 As Double = 0.0#
                                            For L0 As Integer = FigBeg To FigEnd - 1
                                                Dim DstPrct As Double = FigDst1 / FigDst
                                                Dim VtxElv As Double = ElvDif * DstPrct
                                                Dim VtxElv1 As Double = Pnt1.Z + VtxElv
                                                Dim VtxPt As Vertex3d = FigVtxs(L0)
                                                SupExtPoint3d.SetElevAbsolute(VtxPt.Point, VtxElv1)
                                                FigDst1 += Distance(FigVtxs(L0).Point, FigVtxs(L0 + 1).Point, FigVtxs(L0).Bulge)
                                            Next
                                        ElseIf PrmRes.StringResult.ToUpper = "PROJECT" Then
                                            ' Project makes a temporary 3D line between the two
                                            ' picks carrying their new elevations. Each vertex in
                                            ' the range is snapped onto it, and the snapped
                                            ' point's Z becomes the vertex elevation.
                                            Using FigLin As New Line(Pnt1, Pnt2)
                                                For L0 As Integer = FigBeg To FigEnd
                                                    Dim CrvPnt As Point3d = SupExtLine.SnapPoint(FigLin, FigVtxs(L0).Point)
                                                    Dim CrvVtx As Vertex3d = FigVtxs(L0)
                                                    SupExtPoint3d.SetElevAbsolute(CrvVtx.Point, CrvPnt.Z)
                                                Next
                                            End Using
                                        End If
                                        SetElevList(FigEnt, Vertex3dList.Elevations(FigVtxs))
                                    Else
                                        EchoString(ActEdt, "DS> One or more picks were not on figure vertices !!!", True)
                                    End If
                                Case "GRADE"
                                    Dim PrmElv As New PromptDoubleOptions(vbCrLf & "DS> Starting Elevation:")
                                    PrmElv.AllowNone = True
                                    PrmElv.DefaultValue = Pnt1.Z
                                    Dim ElvRes As PromptDoubleResult = ActEdt.GetDouble(PrmElv)
                                    If ElvRes.Status <> PromptStatus.OK Then Exit Select
                                    ' The default percent slope is the picks' own rise over the
                                    ' distance between them: a rise of 2 over 100 offers 2.
                                    Dim FigDst As Double = Distance(Pnt1, Pnt2, False)
                                    Dim VtxElv As Double = Pnt2.Z - Pnt1.Z
                                    Dim PrmDst1 As New PromptDoubleOptions(vbCrLf & "DS> Percent Slope:")
                                    PrmDst1.DefaultValue = (VtxElv / FigDst) * 100.0#
                                    Dim DstRes1 As PromptDoubleResult = ActEdt.GetDouble(PrmDst1)
                                    If DstRes1.Status <> PromptStatus.OK Then Exit Select
                                    Dim FigDst1 As Double = DstRes1.Value
                                    Dim FigBeg As Integer = Vertex3dList.IndexOf(FigVtxs, Pnt1)
                                    Dim FigEnd As Integer = Vertex3dList.IndexOf(FigVtxs, Pnt2)
                                    If FigBeg > -1 AndAlso FigEnd > -1 Then
                                        Dim FigElv As Double = ElvRes.Value
                                        ' Walking forward, each vertex takes the running
                                        ' elevation, which then changes by the next segment's
                                        ' length times the slope. A start of 100 at -1.5 % over
                                        ' segments of 20 and 40 gives 100, 99.7 and 99.1.
                                        If FigBeg < FigEnd Then
                                            For L0 As Integer = FigBeg To FigEnd
                                                Dim VtxPnt As Vertex3d = FigVtxs(L0)
                                                SupExtPoint3d.SetElevAbsolute(VtxPnt.Point, FigElv)
                                                If L0 < FigEnd Then
                                                    Dim VtxDst As Double = Distance(FigVtxs(L0).Point, FigVtxs(L0 + 1).Point, FigVtxs(L0).Bulge)
                                                    FigElv = FigElv + VtxDst * (FigDst1 / 100.0#)
                                                End If
                                            Next
                                        Else
                                            ' Walking backward, the segment between L0 and L0 - 1
                                            ' is described by the bulge stored on vertex L0 - 1,
                                            ' which is why that vertex's bulge is used.
                                            For L0 As Integer = FigBeg To FigEnd Step -1
                                                Dim VtxPnt As Vertex3d = FigVtxs(L0)
                                                SupExtPoint3d.SetElevAbsolute(VtxPnt.Point, FigElv)
                                                If L0 > FigEnd Then
                                                    Dim VtxDst As Double = Distance(FigVtxs(L0).Point, FigVtxs(L0 - 1).Point, FigVtxs(L0 - 1).Bulge)
                                                    FigElv = FigElv + VtxDst * (FigDst1 / 100.0#)
                                                End If
                                            Next
                                        End If
                                        SetElevList(FigEnt, Vertex3dList.Elevations(FigVtxs))
                                    Else
                                        EchoString(ActEdt, "DS> One or more picks were not on figure vertices !!!", True)
                                    End If
                                Case "PLANE"
                                    Dim OldOs As Short = Application.GetSystemVariable("OSNAPZ")
                                    If OldOs = 1 Then
                                        EchoString(ActEdt, "DS> OSNAPZ set to 0 (Use Z-value of picked point) ...", True)
                                        Application.SetSystemVariable("OSNAPZ", 0)
                                    End If
                                    Dim PrmPnt As New PromptPointOptions(vbCrLf & "DS> Plane Start:")
                                    Dim PntRes As PromptPointResult = ActEdt.GetPoint(PrmPnt)
                                    If PntRes.Status = PromptStatus.OK Then
                                        DrawSquare(ActEdt, PntRes.Value, 10)
                                        EchoString(ActEdt, "", True)
                                        EchoString(ActEdt, "DS> Plane Start Elevation: " & PntRes.Value.Z.ToString("0.000"), True)
                                        Dim LinPnt1 As New PromptPointOptions(vbCrLf & "DS> Plane Direction:")
                                        LinPnt1.UseBasePoint = True
                                        LinPnt1.BasePoint = PntRes.Value
                                        Dim LinRes1 As PromptPointResult = ActEdt.GetPoint(LinPnt1)
                                        If LinRes1.Status = PromptStatus.OK Then
                                            DrawSquare(ActEdt, LinRes1.Value, 10)
                                            Dim VtxPnt1 As Point3d = PntRes.Value
                                            Dim VtxPnt2 As Point3d = LinRes1.Value
                                            Dim FigDst As Double = Distance(VtxPnt1, VtxPnt2, False)
                                            Dim ElvDif As Double = VtxPnt2.Z - VtxPnt1.Z
                                            Dim PrmDst As New PromptDoubleOptions(vbCrLf & "DS> Percent Slope:")
                                            PrmDst.DefaultValue = (ElvDif / FigDst) * 100.0#
                                            Dim DstRes As PromptDoubleResult = ActEdt.GetDouble(PrmDst)
                                            If DstRes.Status = PromptStatus.OK Then
                                                Dim FigDst1 As Double = DstRes.Value
                                                ' The direction pick's Z is replaced by the start Z
                                                ' plus the distance times the slope. A 5 % slope
                                                ' over 40 units puts it 2.0 above the start.
                                                SupExtPoint3d.SetElevAbsolute(VtxPnt2, VtxPnt1.Z + FigDst * (FigDst1 / 100.0#))
                                                Dim FigDir As Double = Azimuth(VtxPnt1, VtxPnt2)
                                                ' Two points half the pick distance to either side
                                                ' of the direction point, at right angles and at its
                                                ' elevation, give the plane through the start point
                                                ' no cross slope.
                                                Dim FigCns1 As Point3d = PntPolar(VtxPnt2, FigDir + 270, FigDst * 0.5, VtxPnt2.Z)
                                                Dim FigCns2 As Point3d = PntPolar(VtxPnt2, FigDir + 90, FigDst * 0.5, VtxPnt2.Z)
                                                ' The vertex range comes from the two earlier figure
                                                ' picks (Pnt1 and Pnt2), not from the two plane
                                                ' picks.
                                                Dim FigBeg As Integer = Vertex3dList.IndexOf(FigVtxs, Pnt1)
                                                Dim FigEnd As Integer = Vertex3dList.IndexOf(FigVtxs, Pnt2)
                                                If FigBeg > -1 AndAlso FigEnd > -1 Then
                                                If FigBeg > FigEnd Then
                                                    SwapWith(Pnt1, Pnt2)
                                                    SwapWith(FigBeg, FigEnd)
                                                End If
                                                For L0 As Integer = FigBeg To FigEnd
                                                    Dim FigPnt As Point3d = FigVtxs(L0).Point
                                                    ' A vertical ray through the vertex's X and Y is
                                                    ' intersected with the plane. FigPnt receives the
                                                    ' intersection, and its Z becomes the vertex
                                                    ' elevation.
                                                    Dim VtxDn As Point3d = New Point3d(FigPnt.X, FigPnt.Y, 32000.0#)
                                                    Dim VtxUp As Point3d = New Point3d(FigPnt.X, FigPnt.Y, 30000.0#)
                                                    RayPlaneIntersect(VtxDn, VtxUp, VtxPnt1, FigCns1, FigCns2, FigPnt)
                                                    Dim VtxPts As Vertex3d = FigVtxs(L0)
                                                    SupExtPoint3d.SetElevAbsolute(VtxPts.Point, FigPnt.Z)
                                                Next
                                                SetElevList(FigEnt, Vertex3dList.Elevations(FigVtxs))
                                                Else
                                                    EchoString(ActEdt, "DS> One or more picks were not on figure vertices !!!", True)
                                                End If
                                            End If
                                        End If
                                    End If
                                    Application.SetSystemVariable("OSNAPZ", OldOs)
                            End Select
                        Else
                            EchoString(ActEdt, "DS> One or more picked points are not vertices of selected figure !!!", True)
                        End If
                    End If
                End If
                Application.SetSystemVariable("OSMODE", Osnap)
                DrawClear(ActEdt)
            Else
                ' Report builds a grid with one row per vertex (station and elevation) and,
                ' between vertex rows, one row holding the grade, slope angle, ratio and
                ' horizontal, vertical and slope distances of the segment.
                Using FigDGV As New DataGridView
                    FigDGV.AllowUserToAddRows = False
                    FigDGV.RowHeadersVisible = False
                    FigDGV.Columns.Add("COL001", "Station")
                    FigDGV.Columns.Add("COL002", "Elevation")
                    FigDGV.Columns.Add("COL003", "Grade")
                    FigDGV.Columns.Add("COL004", "Slope")
                    FigDGV.Columns.Add("COL005", "Ratio")
                    FigDGV.Columns.Add("COL006", "H-Dist")
                    FigDGV.Columns.Add("COL007", "V-Dist")
                    FigDGV.Columns.Add("COL008", "S-Dist")
                    Dim FigCnt As Integer = 0
                    Dim FigDst As Double
                    Dim FigDst0 As Double
                    Dim FigElv0 As Double
                    For L0 As Integer = 0 To FigVtxs.Count - 1
                        Dim VtxPnt As Point3d = FigVtxs(L0).Point
                        Dim VtxElv As Double = VtxPnt.Z
                        If FigCnt > 0 Then
                            ' FigDst is the running station along the figure, using each segment's
                            ' bulge, so stations follow arcs.
                            FigDst = FigDst + Distance(FigVtxs(L0 - 1).Point, FigVtxs(L0).Point, FigVtxs(L0 - 1).Bulge)
                            Dim DstHor As Double = FigDst - FigDst0
                            Dim DltElv As Double = VtxElv - FigElv0
                            Dim DstTot As Double = Sqrt(Pow(DstHor, 2) + Pow(DltElv, 2))
                            ' IIf evaluates both branches, but a Double divided by zero gives
                            ' Infinity or NaN rather than an exception, and the zero branch is
                            ' returned anyway. For a run of 100 and a rise of 2, the grade is 2.0
                            ' % and the slope is about 1.15°.
                            Dim VtxGrd As Double = IIf(DstHor > 0, DltElv / DstHor * 100, 0)
                            Dim VtxSlp As Double = IIf(DstHor > 0, Rad2Deg(Atan(DltElv / DstHor)), 0)
                            ' The ratio is run over rise: 100 over 2 shows 50:1. A level segment
                            ' gives 0, and ratios of 9999 or more show INF:1.
                            Dim VtxRat As Double = IIf(DltElv <> 0, Abs(DstHor) / Abs(DltElv), 0)
                            Dim FLGrde As String = Format(VtxGrd, "0.0") & "%"
                            Dim FLSlpe As String = Format(VtxSlp, "0.00") & "°"
                            Dim FLRtio As String = IIf(VtxRat < 9999, Format(VtxRat, "0") & ":1", "INF:1")
                            Dim FLHdis As String = Format(DstHor, "0.00")
                            Dim FLVdis As String = Format(DltElv, "0.00")
                            ' The slope distance is the hypotenuse of run and rise: 100 and 2 give
                            ' 100.020.
                            Dim FLSdis As String = Format(DstTot, "0.000")
                            FigDGV.Rows.Add("", "", FLGrde, FLSlpe, FLRtio, FLHdis, FLVdis, FLSdis, "")
                            ' Station and elevation cells of a segment row are shaded to show they
                            ' are empty by design.
                            FigDGV(0, FigDGV.Rows.Count - 1).Style.BackColor = Color.Gainsboro
                            FigDGV(1, FigDGV.Rows.Count - 1).Style.BackColor = Color.Gainsboro
                            If FigDGV.ColumnCount > 8 Then FigDGV(8, FigDGV.Rows.Count - 1).Style.BackColor = Color.Gainsboro
                        End If
                        Dim FLData1 As String = Format(FigDst, "0.00")
                        Dim FLElev1 As String = Format(VtxElv, "##,###.000")
                        FigDGV.Rows.Add(FLData1, FLElev1, "", "", "", "", "", "")
                        For L2 As Integer = 2 To 7
                            ' In a vertex row, columns 2 to 7 are shaded because only station and
                            ' elevation apply to a vertex.
                            FigDGV(L2, FigDGV.Rows.Count - 1).Style.BackColor = Color.Gainsboro
                        Next
                        FigDst0 = FigDst
                        FigElv0 = VtxElv
                        FigCnt = FigCnt + 1
                    Next
                    ' The filled grid is handed to PromptOutput for display before the Using block
                    ' disposes it.
                    PromptOutput(FigDGV)
                End Using
            End If
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Marks points found on the selected figures by one method, using the stored symbol type and
    ''' size. Choosing Type only changes the symbol settings and marks nothing.
    ''' </summary>
    Public Sub Mark()
        DrawClear(ActEdt)
        SetCommandHelp(ActEdt, "")

        Dim SymTyp As String = RegGetValue("ToolPac", "FigMrkTmp", "SymTyp", "Point")
        ' Symbol type and size come from the stored settings, defaulting to Point and 10; the Type
        ' keyword is the only way to change them.
        Dim SymSiz As Integer = RegGetValue("ToolPac", "FigMrkTmp", "SymSiz", 10)
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim Filters As New List(Of TypedValue)
        Filters.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FltObj As New SelectionFilter(Filters.ToArray)
        Dim SSPrompt As PromptSelectionResult = ActEdt.GetSelection(FltObj)
        If SSPrompt.Status <> PromptStatus.OK Then Exit Sub
        Dim PrmOpt As New PromptKeywordOptions(vbCrLf & "DS> Method:")
        PrmOpt.Keywords.Add("Centroids")
        PrmOpt.Keywords.Add("coMmon")
        PrmOpt.Keywords.Add("Elevation")
        PrmOpt.Keywords.Add("Origin")
        PrmOpt.Keywords.Add("Surface")
        PrmOpt.Keywords.Add("Type")
        PrmOpt.Keywords.Add("Vertices")
        PrmOpt.Keywords.Default = RegGetValue("ToolPac", "FigMrkTmp", "PrcMth", "Vertices")
        Dim PrmRes As PromptResult = ActEdt.GetKeywords(PrmOpt)
        If PrmRes.Status <> PromptStatus.OK And PrmRes.Status <> PromptStatus.Keyword Then Exit Sub
        ' The Type branch ends the command after updating the settings, so no figure is marked in
        ' that run.
        If PrmRes.StringResult = "Type" Then
            Dim PrmTyp As New PromptKeywordOptions(vbCrLf & "DS> Symbol:")
            PrmTyp.Keywords.Add("Dot")
            PrmTyp.Keywords.Add("Point")
            PrmTyp.Keywords.Add("Square")
            PrmTyp.Keywords.Add("Triangle")
            PrmTyp.Keywords.Default = SymTyp
            Dim SymRes As PromptResult = ActEdt.GetKeywords(PrmTyp)
            If SymRes.Status <> PromptStatus.OK Then Exit Sub
            ' Point needs no size, so only the type is stored before leaving.
            If SymRes.StringResult = "Point" Then
                RegPutValue("ToolPac", "FigMrkTmp", "SymTyp", "Point")
                Exit Sub
            Else
                Dim PrmSiz As New PromptIntegerOptions(vbCrLf & "DS> Size:")
                PrmSiz.DefaultValue = SymSiz
                Dim SizRes As PromptIntegerResult = ActEdt.GetInteger(PrmSiz)
                If SizRes.Status <> PromptStatus.OK Then Exit Sub
                RegPutValue("ToolPac", "FigMrkTmp", "SymTyp", SymRes.StringResult)
                RegPutValue("ToolPac", "FigMrkTmp", "SymSiz", SizRes.Value)
                SymTyp = SymRes.StringResult
                SymSiz = SizRes.Value
            End If
        Else
            ' Only marking methods are stored as the default, so Type never becomes the
            ' preselected method.
            RegPutValue("ToolPac", "FigMrkTmp", "PrcMth", PrmRes.StringResult)
            Dim MrkPnts As New List(Of Point3d)
            Dim MrkSegs As New List(Of Segment)
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                Select Case PrmRes.StringResult
                    Case "Centroids"
                        For Each ID As ObjectId In SSPrompt.Value.GetObjectIds
                            Dim Ent As Entity = Trans.GetObject(ID, OpenMode.ForRead)
                            ' One point per figure, from the vertex centroid computed with the
                            ' AlwaysInside method.
                            MrkPnts.Add(SupExtPoint3d.Centroid(Vertex3dList.Points(GetData(Ent)), SupExtPoint3d.CentroidMethod.AlwaysInside))
                        Next
                    Case "coMmon"
                        Dim Pnts As New List(Of Point3d)
                        For Each ID As ObjectId In SSPrompt.Value.GetObjectIds
                            Dim Ent As Entity = Trans.GetObject(ID, OpenMode.ForRead)
                            Pnts.AddRange(Vertex3dList.Points(GetData(Ent)))
                        Next
                        ' Sorting by X and Y brings equal plan positions next to each other, so
                        ' the loop can find repeats in one pass.
                        Pnts.Sort(AddressOf SupExtPoint3d.Point3dByXY)
                        Dim LastPnt As Integer = 0
                        Dim DupPnts As Integer = 0
                        For L0 As Integer = 1 To Pnts.Count - 1
                            Dim Duplicate As Boolean = False
                            ' Points count as common only when X and Y are exactly equal; Z is
                            ' ignored.
                            If Pnts(L0).X = Pnts(LastPnt).X Then
                                If Pnts(L0).Y = Pnts(LastPnt).Y Then Duplicate = True
                            End If
                            If Duplicate Then
                                DupPnts = DupPnts + 1
                            Else
                                ' Each run of equal points adds one mark when the run closes. For
                                ' the sorted points A, A, B, C, C, C the marks are A and C; B is
                                ' alone and is not marked.
                                If DupPnts > 0 Then MrkPnts.Add(Pnts(LastPnt))
                                LastPnt = L0
                                DupPnts = 0
                            End If
                        Next
                        ' The last run has no following point to close it, so it is checked after
                        ' the loop.
                        If DupPnts > 0 Then MrkPnts.Add(Pnts(LastPnt))
                    Case "Elevation"
                        Dim PrmDst As New PromptDoubleOptions(vbCrLf & "DS> Elevation:")
                        Dim DstRes As PromptDoubleResult = ActEdt.GetDouble(PrmDst)
                        ' A cancelled elevation prompt leaves MrkPnts empty, so nothing is drawn.
                        If DstRes.Status <> PromptStatus.OK Then Exit Select
                        Dim FigElv As Double = DstRes.Value
                        For Each ID As ObjectId In SSPrompt.Value.GetObjectIds
                            Dim Ent As Entity = Trans.GetObject(ID, OpenMode.ForRead)
                            Dim Pnts As List(Of Point3d) = Vertex3dList.Points(GetData(Ent))
                            If SupExtPoint3d.IsFlat(Pnts, -1) = False Then
                                ' The closing segment of a closed figure is tested too, as in the
                                ' Break command.
                                If SupExtEntity.IsClosed(Ent) Then
                                    Pnts.Add(Pnts(0))
                                End If
                                For L0 As Integer = 0 To Pnts.Count - 2
                                    Dim P1 As Point3d = Pnts(L0 + 0)
                                    Dim P2 As Point3d = Pnts(L0 + 1)
                                    If SupGenDouble.Between(FigElv, P1.Z, P2.Z) Then
                                        Dim BrkDst As Double = SupExtPoint3d.DistOnLine(P1, P2, FigElv)
                                        Dim BrkPnt As Point3d = PntOnLine(P1, P2, BrkDst)
                                        MrkPnts.Add(BrkPnt)
                                    End If
                                Next
                            End If
                        Next
                    Case "Origin"
                        For Each ID As ObjectId In SSPrompt.Value.GetObjectIds
                            Dim Pnts As List(Of Point3d) = SupExtEntity.Points(Trans.GetObject(ID, OpenMode.ForRead), 0.0#)
                            ' The first two points of each figure give an arrow at the start
                            ' pointing along the first segment, showing the figure's direction.
                            MrkSegs.Add(New Segment(Pnts(0), Pnts(1)))
                        Next
                    Case "Surface"
                        Dim Surface As String = Surfaces.EditorSelect()
                        If SupExtStrings.IsValid(Surface) Then
                            For Each ID As ObjectId In SSPrompt.Value.GetObjectIds
                                Dim Pnts As List(Of Point3d) = Vertex3dList.Points(GetData(ID.GetObject(OpenMode.ForRead)))
                                For L0 As Integer = 0 To Pnts.Count - 2
                                    Dim P1 As Point3d = Pnts(L0 + 0)
                                    Dim P2 As Point3d = Pnts(L0 + 1)
                                    Dim P3 As Point3d = Surfaces.Intersection(Surface, P1, P2)
                                    ' Only segments that meet the selected surface produce a mark,
                                    ' at the intersection point.
                                    If SupExtPoint3d.IsValid(P3) Then MrkPnts.Add(P3)
                                Next
                            Next
                        End If
                    Case "Vertices"
                        For Each ID As ObjectId In SSPrompt.Value.GetObjectIds
                            Dim Ent As Entity = Trans.GetObject(ID, OpenMode.ForRead)
                            MrkPnts.AddRange(Vertex3dList.Points(GetData(Ent)))
                        Next
                End Select
            End Using
            ' Direction arrows are drawn whatever the symbol type, at the stored symbol size.
            If MrkSegs.Count > 0 Then
                For Each MrkSeg As Segment In MrkSegs
                    DrawArrow(ActEdt, MrkSeg.BegPnt, Azimuth(MrkSeg.BegPnt, MrkSeg.EndPnt), SymSiz)
                Next
            End If
            If MrkPnts.Count > 0 Then
                Select Case SymTyp
                    Case "Dot"
                        For Each MrkPnt As Point3d In MrkPnts
                            DrawDot(ActEdt, MrkPnt, SymSiz)
                        Next
                        EchoString(ActEdt, "DS> Use the REGENALL command to remove markers.", True)
                        Exit Sub
                    ' Point is the only symbol that creates permanent DBPoint entities in model
                    ' space, which is why no REGENALL hint follows it.
                    Case "Point"
                        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                            Dim MS As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                            For Each MrkPnt As Point3d In MrkPnts
                                Dim DBPnt1 As New DBPoint(MrkPnt)
                                DBPnt1.SetDatabaseDefaults()
                                MS.AppendEntity(DBPnt1)
                                Trans.AddNewlyCreatedDBObject(DBPnt1, True)
                            Next
                            Trans.Commit()
                        End Using
                    Case "Square"
                        For Each MrkPnt As Point3d In MrkPnts
                            DrawSquare(ActEdt, MrkPnt, SymSiz)
                        Next
                        EchoString(ActEdt, "DS> Use the REGENALL command to remove markers.", True)
                        Exit Sub
                    Case "Triangle"
                        For Each MrkPnt As Point3d In MrkPnts
                            DrawTriangle(ActEdt, MrkPnt, SymSiz)
                        Next
                        EchoString(ActEdt, "DS> Use the REGENALL command to remove markers.", True)
                        Exit Sub
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates offset figures for each selected curve at a horizontal and a vertical distance, on
    ''' one side or both, through SupExtCurve.Offsets. All three answers are stored only after every
    ''' prompt has been accepted.
    ''' </summary>
    Public Sub Offsets()
        SetCommandHelp(ActEdt, "")

        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim Filters As New List(Of TypedValue)
        Filters.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FltObj As New SelectionFilter(Filters.ToArray)
        Dim SSPrompt As PromptSelectionResult = ActEdt.GetSelection(FltObj)
        If SSPrompt.Status <> PromptStatus.OK Then Exit Sub
        Dim PrmDst1 As New PromptDoubleOptions(vbCrLf & "DS> Horizontal Distance:")
        PrmDst1.DefaultValue = RegGetValue("ToolPac", "FigDrwOfs", "HorDis", 10.0#)
        Dim DstRes1 As PromptDoubleResult = ActEdt.GetDouble(PrmDst1)
        If DstRes1.Status <> PromptStatus.OK Then Exit Sub
        Dim PrmDst2 As New PromptDoubleOptions(vbCrLf & "DS> Vertical Distance:")
        PrmDst2.DefaultValue = RegGetValue("ToolPac", "FigDrwOfs", "VerDis", 0.0#)
        Dim DstRes2 As PromptDoubleResult = ActEdt.GetDouble(PrmDst2)
        If DstRes2.Status <> PromptStatus.OK Then Exit Sub
        Dim PrmDir As New PromptKeywordOptions(vbCrLf & "DS> Flow Direction:")
        PrmDir.Keywords.Add("Both")
        PrmDir.Keywords.Add("Normal")
        PrmDir.Keywords.Add("Reversed")
        PrmDir.Keywords.Default = RegGetValue("ToolPac", "FigDrwOfs", "FloDir", "Normal")
        Dim DirRes As PromptResult = ActEdt.GetKeywords(PrmDir)
        If DirRes.Status <> PromptStatus.OK Then Exit Sub
        Dim CrvOids As New List(Of ObjectId)
        RegPutValue("ToolPac", "FigDrwOfs", "FloDir", DirRes.StringResult)
        RegPutValue("ToolPac", "FigDrwOfs", "HorDis", DstRes1.Value)
        RegPutValue("ToolPac", "FigDrwOfs", "VerDis", DstRes2.Value)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each CrvOid As ObjectId In SSPrompt.Value.GetObjectIds
                Dim CrvObj As Curve = CrvOid.GetObject(OpenMode.ForRead)
                Select Case DirRes.StringResult
                    Case "Both"
                        ' Both makes two calls, one with N and one with R, so each curve gets an
                        ' offset on each side.
                        CrvOids.AddRange(SupExtCurve.Offsets(CrvObj, "N", DstRes1.Value, DstRes2.Value))
                        CrvOids.AddRange(SupExtCurve.Offsets(CrvObj, "R", DstRes1.Value, DstRes2.Value))
                    Case Else
                        CrvOids.AddRange(SupExtCurve.Offsets(CrvObj, DirRes.StringResult, DstRes1.Value, DstRes2.Value))
                End Select
            Next
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Lets the user pick a vertex of one closed figure to become its first vertex. The picked
    ''' figure must be closed; otherwise only a message is shown.
    ''' </summary>
    Public Sub Origin()
        SetCommandHelp(ActEdt, "")

        Dim PrmEnt As New PromptEntityOptions(vbLf & "DS> Select Figure:")
        Dim Filters As New List(Of TypedValue)
        Filters.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(PrmEnt)
        If EntRes.Status <> PromptStatus.OK Then Exit Sub

        Using Trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            If SupExtEntity.IsClosed(EntRes.ObjectId.GetObject(OpenMode.ForWrite)) Then
                Dim Osnap As Short = Application.GetSystemVariable("OSMODE")
                EchoString(ActEdt, "DS> Osnap set to EndPoint ...", True)
                ' OSMODE is forced to 1 (reported as EndPoint) because FigOrigin only acts when
                ' the pick equals a vertex point; the saved setting is restored afterwards.
                Application.SetSystemVariable("OSMODE", 1)
                Dim PrmPnt As New PromptPointOptions(vbCrLf & "DS> Pick New Origin Point:")
                Dim PntRes As PromptPointResult = ActEdt.GetPoint(PrmPnt)
                If PntRes.Status = PromptStatus.OK Then FigOrigin(EntRes.ObjectId, PntRes.Value)
                Application.SetSystemVariable("OSMODE", Osnap)
            Else
                EchoString(ActEdt, "DS> Selected Figure is Not Closed !!!", True)
            End If
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Lists each selected figure's handle followed by its vertex coordinates in a grid. A radius
    ''' row is inserted before every vertex that ends an arc segment.
    ''' </summary>
    Public Sub Output()
        SetCommandHelp(ActEdt, "")

        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim Filters As New List(Of TypedValue)
        Filters.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FltObj As New SelectionFilter(Filters.ToArray)
        Dim SSPrompt As PromptSelectionResult = ActEdt.GetSelection(FltObj)
        If SSPrompt.Status <> PromptStatus.OK Then Exit Sub
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Using PtsIDG As New DataGridView
                PtsIDG.AllowUserToAddRows = False
                PtsIDG.RowHeadersVisible = False
                PtsIDG.Columns.Add("COL001", "Name")
                PtsIDG.Columns.Add("COL002", "Northing")
                PtsIDG.Columns.Add("COL003", "Easting")
                PtsIDG.Columns.Add("COL004", "Elevation")
                PtsIDG.Columns.Add("COL005", "Radius")
                For Each FigID As ObjectId In SSPrompt.Value.GetObjectIds
                    Dim FigEnt As Entity = Trans.GetObject(FigID, OpenMode.ForRead)
                    Dim FigVtxs As List(Of Vertex3d) = GetData(FigEnt)
                    Dim HndVal As String = SupExtObjectId.HandleString(FigEnt.ObjectId)
                    ' A header row carries the handle, and the following rows up to the next
                    ' handle belong to that figure.
                    PtsIDG.Rows.Add(New Object() {HndVal, "", "", "", ""})
                    Dim PrevBlg As Double = 0.0#
                    Dim PrevPnt As New Point3d
                    For L0 As Integer = 0 To FigVtxs.Count - 1
                        Dim VtxPnt As Vertex3d = FigVtxs(L0)
                        ' The bulge of the previous vertex describes the segment ending at this
                        ' vertex, so a radius row is only added when that bulge is nonzero.
                        If L0 > 0 And PrevBlg <> 0 Then
                            Dim VtxLen As Double = Distance(PrevPnt, VtxPnt.Point, False)
                            ' The radius is half the chord over the sine of half the arc's
                            ' included angle, which is 2·atan of the bulge. A bulge of 1 on a
                            ' chord of 10 gives an angle of 90°, a sine of 1 and a radius of 5.
                            Dim RadVal As Double = Abs(VtxLen / 2.0# / Sin(Atan(Abs(PrevBlg)) * 2.0#))
                            PtsIDG.Rows.Add(New Object() {"", "", "", "", RadVal})
                        End If
                        ' Northing is Y and Easting is X, so Y is written before X.
                        PtsIDG.Rows.Add(New Object() {"", VtxPnt.Point.Y, VtxPnt.Point.X, VtxPnt.Point.Z, ""})
                        PrevPnt = VtxPnt.Point
                        PrevBlg = VtxPnt.Bulge
                    Next
                Next
                PromptOutput(PtsIDG)
            End Using
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Repeatedly projects from a base object or point down a percent slope to a selected surface
    ''' through ProjectJig. Each accepted result is kept as a two-point 3D polyline until the jig
    ''' returns anything but OK.
    ''' </summary>
    Public Sub Project()
        SetCommandHelp(ActEdt, "")

        Dim PrjComps As New List(Of ObjectId)
        ' The whole interaction runs in one transaction, so every polyline created in the loop is
        ' committed together at the end.
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim MS As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim PrjSur As String = Surfaces.EditorSelect()
            If SupExtStrings.IsValid(PrjSur) Then
                Dim CrvBas As Curve = Nothing
                Dim PrmBas As New PromptEntityOptions(vbLf & "DS> Base Object:")
                PrmBas.SetRejectMessage(vbLf & "DS> Selection Error !")
                PrmBas.Keywords.Add("Point")
                Dim ResBas As PromptEntityResult = ActEdt.GetEntity(PrmBas)
                If ResBas.Status = PromptStatus.OK Then
                    CrvBas = ResBas.ObjectId.GetObject(OpenMode.ForRead)
                ElseIf ResBas.Status = PromptStatus.Keyword Then
                    Dim PrmBas1 As New PromptPointOptions(vbCrLf & "DS> Base Point:")
                    Dim ResBas1 As PromptPointResult = ActEdt.GetPoint(PrmBas1)
                    If ResBas1.Status = PromptStatus.OK Then
                        ' The Point keyword turns a picked point into a zero-length Line so the
                        ' jig always receives a Curve as its base.
                        Dim Line1 As New Line
                        Line1.StartPoint = ResBas1.Value
                        Line1.EndPoint = ResBas1.Value
                        CrvBas = Line1
                    End If
                End If
                If CrvBas IsNot Nothing Then
                    Dim PrmPro As New PromptDoubleOptions(vbCrLf & "DS> Percent Slope:")
                    PrmPro.DefaultValue = RegGetValue("ToolPac", "FigPrjSur", "PerSlp", 10.0#)
                    Dim ProRes As PromptDoubleResult = ActEdt.GetDouble(PrmPro)
                    If ProRes.Status = PromptStatus.OK Then
                        RegPutValue("ToolPac", "FigPrjSur", "PerSlp", ProRes.Value)
                        Dim DoneIt As Boolean = False
                        ' Each pass creates a fresh Line for the jig. It is disposed at the end of
                        ' the pass and never added to the drawing.
                        While DoneIt = False
                            Dim Prjval As New Line
                            Dim ProJig As New ProjectJig(Prjval)
                            ProJig.PrjCrvObj = CrvBas
                            ProJig.PrjSurNam = PrjSur
                            ProJig.PrjUseSlp = ProRes.Value
                            If ProJig.Run = PromptStatus.OK Then
                                Dim VarPnts As New List(Of Point3d)
                                VarPnts.Add(ProJig.PrjRefPnt)
                                VarPnts.Add(ProJig.PrjUsePnt)
                                ' The kept polyline joins the jig's reference point to its
                                ' projected point, is open, and takes the database defaults.
                                Using FigPln As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(VarPnts), False)
                                    FigPln.SetDatabaseDefaults()
                                    MS.AppendEntity(FigPln)
                                    Trans.AddNewlyCreatedDBObject(FigPln, True)
                                    PrjComps.Add(FigPln.ObjectId)
                                    ' DrawVector shows the new polyline in its own colour;
                                    ' DrawClear removes these vectors once the loop ends.
                                    ActEdt.DrawVector(ProJig.PrjRefPnt, ProJig.PrjUsePnt, FigPln.ColorIndex, False)
                                End Using
                            Else
                                DoneIt = True
                            End If
                            Prjval.Dispose()
                        End While
                        DrawClear(ActEdt)
                    End If
                End If
            Else
                EchoString(ActEdt, "DS> No Surfaces or Invalid Surface Selected !!!", True)
            End If
            Trans.Commit()
        End Using
        DrawClear(ActEdt)
    End Sub
    ''' <summary>
    ''' Replaces the arc segments in each selected figure, using the Middle Ordinate value the user
    ''' enters.
    ''' </summary>
    Public Sub RemoveArcs()
        SetCommandHelp(ActEdt, "")

        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim Filters As New List(Of TypedValue)
        Filters.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FltObj As New SelectionFilter(Filters.ToArray)
        Dim SSPrompt As PromptSelectionResult = ActEdt.GetSelection(FltObj)
        If SSPrompt.Status <> PromptStatus.OK Then Exit Sub
        Dim PrmMid As New PromptDoubleOptions(vbCrLf & "DS> Middle Ordinate:")
        ' The stored value defaults to 0.25 and is updated with each accepted value.
        PrmMid.DefaultValue = RegGetValue("ToolPac", "FigRemArc", "MidOrd", 0.25)
        Dim MidRes As PromptDoubleResult = ActEdt.GetDouble(PrmMid)
        If MidRes.Status <> PromptStatus.OK Then Exit Sub

        RegPutValue("ToolPac", "FigRemArc", "MidOrd", MidRes.Value)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each FigID As ObjectId In SSPrompt.Value.GetObjectIds
                Dim FigEnt As Entity = Trans.GetObject(FigID, OpenMode.ForRead)
                Dim FigVtxs As List(Of Vertex3d) = GetData(FigEnt)
                ' Figures without bulges are skipped, so their vertex data is never rewritten.
                If Vertex3dList.HasBulges(FigVtxs) Then
                    Vertex3dList.RemoveArcs(FigVtxs, MidRes.Value)
                    SetData(FigEnt, FigVtxs)
                End If
            Next
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Reverses the vertex order of every selected figure through FigReverse within one
    ''' transaction.
    ''' </summary>
    Public Sub Reverse()
        SetCommandHelp(ActEdt, "")

        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim Filters As New List(Of TypedValue)
        Filters.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FltObj As New SelectionFilter(Filters.ToArray)
        Dim SSPrompt As PromptSelectionResult = ActEdt.GetSelection(FltObj)
        If SSPrompt.Status <> PromptStatus.OK Then Exit Sub

        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each FigID As ObjectId In SSPrompt.Value.GetObjectIds
                FigReverse(FigID)
            Next
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Scales one figure about a picked base point, either to a target area by iteration or to a
    ''' target length by direct ratio.
    ''' </summary>
    Public Sub Scale()
        SetCommandHelp(ActEdt, "")

        Dim PrmEnt As New PromptEntityOptions(vbLf & "DS> Select Figure:")
        PrmEnt.SetRejectMessage(vbLf & "DS> Selection Error !")
        PrmEnt.AddAllowedClass(GetType(Line), True)
        PrmEnt.AddAllowedClass(GetType(Polyline), True)
        PrmEnt.AddAllowedClass(GetType(Polyline3d), True)
        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(PrmEnt)
        If EntRes.Status <> PromptStatus.OK Then Exit Sub

        Dim PrmPnt As New PromptPointOptions(vbCrLf & "DS> Base Point:")
        Dim PntRes As PromptPointResult = ActEdt.GetPoint(PrmPnt)
        If PntRes.Status <> PromptStatus.OK Then Exit Sub

        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim EntOid As ObjectId = EntRes.ObjectId
            Dim FigEnt As Entity = Trans.GetObject(EntOid, OpenMode.ForWrite)
            Dim FigVtxs As List(Of Vertex3d) = GetData(FigEnt)
            Dim PrmOpt As New PromptKeywordOptions(vbCrLf & "DS> Method:")
            PrmOpt.Keywords.Add("Area")
            PrmOpt.Keywords.Add("Length")
            PrmOpt.Keywords.Default = RegGetValue("ToolPac", "FigSclOpt", "PrcMth", "Area")
            Dim PrmRes As PromptResult = ActEdt.GetKeywords(PrmOpt)
            If PrmRes.Status = PromptStatus.OK Then
                RegPutValue("ToolPac", "FigSclOpt", "PrcMth", PrmRes.StringResult)
                DrawTriangle(ActEdt, PntRes.Value, 10)
                Select Case PrmRes.StringResult
                    Case "Area"
                        Dim CrvAre As Double = Vertex3dList.Area(FigVtxs)
                        Dim PrmVal As New PromptDoubleOptions(vbCrLf & "DS> Target Area:")
                        PrmVal.DefaultValue = CrvAre
                        Dim ValRes As PromptDoubleResult = ActEdt.GetDouble(PrmVal)
                        If ValRes.Status <> PromptStatus.OK Then Exit Select
                        Dim DbSfA As Double = ValRes.Value
                        ' A target equal to the current value within 1e-8 leaves the figure
                        ' untouched.
                        If SupGenDouble.FuzzEqual(DbSfA, CrvAre, 0.00000001) Then Exit Select
                        Dim Niter As Integer = 0
                        Dim SfArea As Double = 0.0#
                        Dim SfDone As Boolean = False
                        ' Area grows with the square of a uniform scale factor. The start value of
                        ' target/current × 1.5 is therefore corrected step by step rather than
                        ' used directly.
                        Dim DefSf1 As Double = DbSfA / CrvAre * 1.5
                        EchoString(ActEdt, "DS> Finding Scale Factor ... ", False)
                        SupGenSystem.DoEvents()
                        ' Each pass scales a fresh clone of the original vertices by the trial
                        ' factor and compares its area. The factor moves by a tenth of the
                        ' relative area error. For area 100 and target 200, the first trial of 3.0
                        ' gives 900, and the factor drops by 0.078 toward about 1.414.
                        For L0 As Integer = 1 To 100000
                            Dim FigVts As List(Of Vertex3d) = Vertex3dList.Clone(FigVtxs)
                            Vertex3dList.Scale(FigVts, PntRes.Value, DefSf1)
                            SfArea = Vertex3dList.Area(FigVts)
                            Dim VarFac As Double = (SfArea - DbSfA) / SfArea / 10.0#
                            ' The search stops once the trial area matches the target within
                            ' FuzzEqual's 0.001. After 100,000 passes without a match, the scale
                            ' is reported as failed and the figure is left unchanged.
                            If SupGenDouble.FuzzEqual(SfArea, DbSfA, 0.001) Then
                                SfDone = True
                                Exit For
                            ElseIf SfArea < DbSfA Then
                                DefSf1 = DefSf1 + Abs(VarFac)
                            ElseIf SfArea > DbSfA Then
                                DefSf1 = DefSf1 - Abs(VarFac)
                            End If
                            Niter = Niter + 1
                        Next
                        If SfDone = True Then
                            EchoString(ActEdt, "DS> Final Area " & SfArea.ToString("0.0000") & " (" & SupGenDouble.Variance(SfArea, DbSfA).ToString("0.00") & "% Variance) in " & Niter & " Iterations", True)
                            ' The factor found is applied to the real entity as a uniform scaling
                            ' about the base point.
                            FigEnt.TransformBy(Matrix3d.Scaling(DefSf1, PntRes.Value))
                        Else
                            EchoString(ActEdt, "DS> Scale By Area Failed!", True)
                        End If
                    Case "Length"
                        Dim CrvLen As Double = Vertex3dList.Length(FigVtxs)
                        Dim PrmVal As New PromptDoubleOptions(vbCrLf & "DS> Target Length:")
                        PrmVal.DefaultValue = CrvLen
                        Dim ValRes As PromptDoubleResult = ActEdt.GetDouble(PrmVal)
                        If ValRes.Status <> PromptStatus.OK Then Exit Select
                        Dim DbSfL As Double = ValRes.Value
                        If SupGenDouble.FuzzEqual(DbSfL, CrvLen, 0.00000001) Then Exit Select
                        ' Length scales linearly, so one division is enough: length 50 and target
                        ' 75 give a factor of 1.5.
                        Dim DefSf2 As Double = DbSfL / CrvLen
                        FigEnt.TransformBy(Matrix3d.Scaling(DefSf2, PntRes.Value))
                End Select
            End If
            DrawClear(ActEdt)
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Changes the vertex at the end of the picked segment nearest the pick, keeping the segment's
    ''' direction from the other end. The new position is set by a 3D length, a target elevation or
    ''' a surface intersection.
    ''' </summary>
    Public Sub Segment()
        SetCommandHelp(ActEdt, "")

        Dim PrmEnt As New PromptEntityOptions(vbLf & "DS> Select Figure Segment:")
        PrmEnt.SetRejectMessage(vbLf & "DS> Selection Error !")
        PrmEnt.AddAllowedClass(GetType(Line), True)
        PrmEnt.AddAllowedClass(GetType(Polyline3d), True)
        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(PrmEnt)
        If EntRes.Status <> PromptStatus.OK Then Exit Sub

        Dim FigDne As Boolean = True
        Dim FigOid As ObjectId = EntRes.ObjectId
        Dim PckPnt As Point3d = EntRes.PickedPoint
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim FigEnt As Entity = Trans.GetObject(FigOid, OpenMode.ForWrite)
            ' Closed figures are refused because the edit moves an end vertex of the picked
            ' segment; a figure flagged by ClosesBad is refused too.
            If SupExtEntity.IsClosed(FigEnt) = False Then
                Dim FigVtxs As List(Of Vertex3d) = GetData(FigEnt)
                If Vertex3dList.ClosesBad(FigVtxs) = False Then
                    Dim VtxSeg As Double = SupExtCurve.Segment(CType(FigEnt, Curve), PckPnt)
                    Dim VtxIdx1, VtxIdx2 As Integer
                    ' The fractional part of the segment value decides which end moves. At 2.3
                    ' vertex 2 moves and vertex 3 is the anchor; at 2.7 vertex 3 moves and vertex
                    ' 2 is the anchor.
                    If (VtxSeg - Fix(VtxSeg)) < 0.5 Then
                        VtxIdx1 = Fix(VtxSeg) + 0.0#
                        VtxIdx2 = Fix(VtxSeg) + 1.0#
                    Else
                        VtxIdx1 = Fix(VtxSeg) + 1.0#
                        VtxIdx2 = Fix(VtxSeg) + 0.0#
                    End If
                    Dim VtxPnt1 As Point3d = FigVtxs(VtxIdx1).Point
                    Dim VtxPnt2 As Point3d = FigVtxs(VtxIdx2).Point
                    ' Direction, plan distance and slope all run from the fixed anchor (VtxPnt2)
                    ' toward the vertex being moved (VtxPnt1).
                    Dim VtxDir As Double = Azimuth(VtxPnt2, VtxPnt1)
                    Dim VtxDst As Double = Distance(VtxPnt2, VtxPnt1, False)
                    Dim VtxSlp As Double = SupExtPoint3d.SlopeTo(VtxPnt2, VtxPnt1)
                    DrawDot(ActEdt, VtxPnt2, 10)
                    ' Dot, plus and arrow show the anchor, the pick and the end that will move.
                    DrawPlus(ActEdt, PckPnt, 10)
                    DrawArrow(ActEdt, VtxPnt1, VtxDir, 10)
                    Dim PrmMtd As New PromptKeywordOptions(vbCrLf & "DS> Method:")
                    PrmMtd.Keywords.Add("Distance")
                    PrmMtd.Keywords.Add("Elevation")
                    PrmMtd.Keywords.Add("Surface")
                    PrmMtd.Keywords.Default = RegGetValue("ToolPac", "FigExtEnd", "PrcMth", "Elevation")
                    Dim PrmRes As PromptResult = ActEdt.GetKeywords(PrmMtd)
                    If PrmRes.Status = PromptStatus.OK Then
                        RegPutValue("ToolPac", "FigExtEnd", "PrcMth", PrmRes.StringResult)
                        Select Case PrmRes.StringResult.ToUpper
                            Case "DISTANCE"
                                Dim PrmDst1 As Double = Distance(VtxPnt2, VtxPnt1, True)
                                EchoString(ActEdt, "DS> Current Segment (3D): " & PrmDst1.ToString("0.000"), True)
                                Dim PrmOpt As New PromptDoubleOptions(vbCrLf & "DS> Distance (3D):")
                                Dim PrmRes1 As PromptDoubleResult = ActEdt.GetDouble(PrmOpt)
                                If PrmRes1.Status <> PromptStatus.OK Then Exit Select

                                ' RefFac is the 3D length over the plan length. The new 3D length
                                ' is turned back into a plan distance, and the grade is kept.
                                ' Anchor Z 100, moved Z 110 and plan 20 give a 3D length of 22.36;
                                ' asking for 44.72 gives a plan distance of 40 and a Z of 120.
                                Dim RefFac As Double = PrmDst1 / VtxDst
                                Dim RefDif As Double = VtxPnt1.Z - VtxPnt2.Z
                                Dim VtxPer As Double = PrmRes1.Value / RefFac
                                Dim VtxElv As Double = VtxPnt2.Z + RefDif * (VtxPer / VtxDst)
                                FigVtxs(VtxIdx1).Point = PntPolar(VtxPnt2, VtxDir, VtxPer, VtxElv)
                            Case "ELEVATION"
                                ' A level segment cannot reach a different elevation along its own
                                ' direction, so this method is refused and nothing is written.
                                If VtxSlp <> 0.0# Then
                                    Dim PrmOpt As New PromptDoubleOptions(vbCrLf & "DS> Elevation:")
                                    PrmOpt.DefaultValue = VtxPnt1.Z
                                    Dim PrmRes1 As PromptDoubleResult = ActEdt.GetDouble(PrmOpt)
                                    If PrmRes1.Status <> PromptStatus.OK Then Exit Select

                                    ' The elevation change divided by VtxSlp is the extra plan
                                    ' distance beyond the current end, added to the segment's plan
                                    ' length to place the vertex along the same direction.
                                    Dim VarPer As Double = (PrmRes1.Value - VtxPnt1.Z) / VtxSlp
                                    Dim VarDst As Double = VtxDst + VarPer
                                    Dim VarPnt As Point3d = PntPolar(VtxPnt2, VtxDir, VarDst, PrmRes1.Value)
                                    FigVtxs(VtxIdx1).Point = VarPnt
                                Else
                                    EchoString(ActEdt, "DS> Flat Segment, Elevation Option Not Applicable !!!", True)
                                    FigDne = False
                                End If
                            Case "SURFACE"
                                Dim VtxSur As String = Surfaces.EditorSelect()
                                If SupExtStrings.IsValid(VtxSur) Then
                                    ' The line from anchor through the current end is intersected
                                    ' with the surface; if there is no hit, the vertex is left
                                    ' where it was.
                                    Dim VtxPnt3 As Point3d = Surfaces.Intersection(VtxSur, VtxPnt2, VtxPnt1)
                                    If SupExtPoint3d.IsValid(VtxPnt3) Then
                                        FigVtxs(VtxIdx1).Point = VtxPnt3
                                    End If
                                End If
                        End Select
                        ' FigDne only turns False on the level-segment refusal, so every other
                        ' outcome writes the list back, even when no vertex was changed.
                        If FigDne = True Then SetData(FigEnt, FigVtxs)
                    End If
                Else
                    EchoString(ActEdt, "DS> Selected Figure Is Improperly Closed !!!", True)
                End If
                DrawClear(ActEdt)
            Else
                EchoString(ActEdt, "DS> Selected Figure Is Closed !!!", True)
            End If
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Filters the selected figures by area, elevation or length range and makes the survivors the
    ''' editor's implied selection.
    ''' </summary>
    Public Sub SelectBy()
        SetCommandHelp(ActEdt, "")

        Dim SelSet As New List(Of ObjectId)
        ActEdt.WriteMessage(vbLf & "DS> Select Figures To Evaluate ...")
        Dim Filters As New List(Of TypedValue)
        Filters.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FltObj As New SelectionFilter(Filters.ToArray)
        Dim SSPrompt As PromptSelectionResult = ActEdt.GetSelection(FltObj)
        If SSPrompt.Status = PromptStatus.OK Then
            Dim PrmOpt As New PromptKeywordOptions(vbCrLf & "DS> Method:")
            PrmOpt.Keywords.Add("Area")
            PrmOpt.Keywords.Add("Elevation")
            PrmOpt.Keywords.Add("Length")
            PrmOpt.Keywords.Default = RegGetValue("ToolPac", "FigSelCmd", "PriOpt", "Area")
            Dim PrmRes As PromptResult = ActEdt.GetKeywords(PrmOpt)
            If PrmRes.Status = PromptStatus.OK Then
                RegPutValue("ToolPac", "FigSelCmd", "PriOpt", PrmRes.StringResult)
                Select Case PrmRes.StringResult.ToUpper
                    Case "AREA"
                        Dim ValMin As Double
                        Dim ValMax As Double
                        Dim ValSet As Boolean = False
                        Dim VarOpt As New PromptDoubleOptions(vbCrLf & "DS> Minimum Area:")
                        VarOpt.DefaultValue = 0.0#
                        Dim VarRes As PromptDoubleResult = ActEdt.GetDouble(VarOpt)
                        If VarRes.Status = PromptStatus.OK Then
                            Dim VarMxo As New PromptDoubleOptions(vbCrLf & "DS> Maximum Area:")
                            ' The maximum defaults to Integer.MaxValue, so accepting both defaults
                            ' keeps every figure with an area of zero or more.
                            VarMxo.DefaultValue = Integer.MaxValue
                            Dim VarMxr As PromptDoubleResult = ActEdt.GetDouble(VarMxo)
                            If VarMxr.Status = PromptStatus.OK Then
                                ValMin = VarRes.Value
                                ValMax = VarMxr.Value
                                ValSet = True
                            End If
                        End If
                        If ValSet = False Then Exit Select
                        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                            For Each FigID As ObjectId In SSPrompt.Value.GetObjectIds
                                Dim FigVal As Double = SupExtCurve.Area2D(CType(FigID.GetObject(OpenMode.ForRead), Curve))
                                ' Both limits are inclusive.
                                If FigVal >= ValMin And FigVal <= ValMax Then SelSet.Add(FigID)
                            Next
                            Trans.Commit()
                        End Using
                    Case "ELEVATION"
                        Dim VarOpt As New PromptKeywordOptions(vbCrLf & "DS> Option:")
                        VarOpt.Keywords.Add("Flat")
                        VarOpt.Keywords.Add("Range")
                        Dim VarRes As PromptResult = ActEdt.GetKeywords(VarOpt)
                        If VarRes.Status <> PromptStatus.OK Then Exit Select
                        Dim ValMin As Double
                        Dim ValMax As Double
                        ' Flat needs no limits, so ValSet starts True; Range resets it until both
                        ' limits have been entered.
                        Dim ValSet As Boolean = True
                        If VarRes.StringResult.ToUpper = "RANGE" Then
                            ValSet = False
                            Dim VarMnv As New PromptDoubleOptions(vbCrLf & "DS> Minimum Elevation:")
                            VarMnv.DefaultValue = Integer.MinValue
                            Dim VarMnr As PromptDoubleResult = ActEdt.GetDouble(VarMnv)
                            If VarMnr.Status = PromptStatus.OK Then
                                Dim VarMxv As New PromptDoubleOptions(vbCrLf & "DS> Maximum Elevation:")
                                VarMxv.DefaultValue = Integer.MaxValue
                                Dim VarMxr As PromptDoubleResult = ActEdt.GetDouble(VarMxv)
                                If VarMxr.Status = PromptStatus.OK Then
                                    ValMin = VarMnr.Value
                                    ValMax = VarMxr.Value
                                    ValSet = True
                                End If
                            End If
                        End If
                        If ValSet = False Then Exit Select
                        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                            For Each FigID As ObjectId In SSPrompt.Value.GetObjectIds
                                Dim FigElv As List(Of Double) = Vertex3dList.Elevations(GetData(FigID.GetObject(OpenMode.ForRead)))
                                Dim ElvMin As Double = SupGenDouble.Minimum(FigElv)
                                Dim ElvMax As Double = SupGenDouble.Maximum(FigElv)
                                If VarRes.StringResult.ToUpper = "FLAT" Then
                                    ' Flat requires the lowest and highest vertex elevations to be
                                    ' exactly equal, with no tolerance.
                                    If ElvMin.Equals(ElvMax) Then SelSet.Add(FigID)
                                ElseIf VarRes.StringResult.ToUpper = "RANGE" Then
                                    ' Range needs the whole figure inside the limits: its lowest
                                    ' vertex at or above the minimum and its highest at or below
                                    ' the maximum.
                                    If ElvMin >= ValMin And ElvMax <= ValMax Then SelSet.Add(FigID)
                                End If
                            Next
                            Trans.Commit()
                        End Using
                    Case "LENGTH"
                        Dim ValMin As Double
                        Dim ValMax As Double
                        Dim ValSet As Boolean = False
                        Dim VarOpt As New PromptDoubleOptions(vbCrLf & "DS> Minimum Length:")
                        VarOpt.DefaultValue = 0.0#
                        Dim VarRes As PromptDoubleResult = ActEdt.GetDouble(VarOpt)
                        If VarRes.Status = PromptStatus.OK Then
                            Dim VarMxo As New PromptDoubleOptions(vbCrLf & "DS> Maximum Length:")
                            VarMxo.DefaultValue = Integer.MaxValue
                            Dim VarMxr As PromptDoubleResult = ActEdt.GetDouble(VarMxo)
                            If VarMxr.Status = PromptStatus.OK Then
                                ValMin = VarRes.Value
                                ValMax = VarMxr.Value
                                ValSet = True
                            End If
                        End If
                        If ValSet = False Then Exit Select
                        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                            For Each FigID As ObjectId In SSPrompt.Value.GetObjectIds
                                Dim FigVal As Double = SupExtCurve.Length2D(CType(FigID.GetObject(OpenMode.ForRead), Curve))
                                If FigVal >= ValMin And FigVal <= ValMax Then SelSet.Add(FigID)
                            Next
                            Trans.Commit()
                        End Using
                End Select
            End If
        End If
        If SelSet.Count > 0 Then
            ' The qualifying ids become the implied selection, ready for the next command to use
            ' as its preselection.
            ActEdt.SetImpliedSelection(SelSet.ToArray)
            EchoString(ActEdt, "DS> Total of (" & SelSet.Count & ") Figures Selected", True)
        Else
            EchoString(ActEdt, "DS> No Qualifying Figures Found !!!", True)
        End If
    End Sub
    ''' <summary>
    ''' Gives each selected figure the chosen winding by reversing only the figures whose vertex
    ''' order runs the other way.
    ''' </summary>
    Public Sub SetClkWise()
        SetCommandHelp(ActEdt, "")

        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim Filters As New List(Of TypedValue)
        Filters.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FltObj As New SelectionFilter(Filters.ToArray)
        Dim SSPrompt As PromptSelectionResult = ActEdt.GetSelection(FltObj)
        If SSPrompt.Status <> PromptStatus.OK Then Exit Sub

        Dim PrmOpt As New PromptKeywordOptions(vbCrLf & "DS> Set Direction to:")
        PrmOpt.Keywords.Add("clockWise")
        PrmOpt.Keywords.Add("Counterclockwise")
        PrmOpt.Keywords.Default = RegGetValue("ToolPac", "FigSetClk", "PriOpt", "clockWise")
        Dim PrmRes As PromptResult = ActEdt.GetKeywords(PrmOpt)
        If PrmRes.Status <> PromptStatus.OK And PrmRes.Status <> PromptStatus.Keyword Then Exit Sub

        RegPutValue("ToolPac", "FigSetClk", "PriOpt", PrmRes.StringResult)
        ' True means clockwise is wanted; any answer other than the exact keyword clockWise means
        ' counterclockwise.
        Dim Option1 As Boolean = IIf(PrmRes.StringResult = "clockWise", True, False)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each ID As ObjectId In SSPrompt.Value.GetObjectIds
                Dim Fig As Entity = Trans.GetObject(ID, OpenMode.ForWrite)
                Dim Vtxs As List(Of Vertex3d) = GetData(Fig)
                Dim Pnts As List(Of Point3d) = Vertex3dList.Points(Vtxs)
                Dim Clkw As Boolean = SupExtPoint3d.Clockwise(Pnts)
                ' Figures already running the chosen way are not touched; the others go through
                ' FigReverse, which also restores the start vertex of closed figures.
                If Clkw <> Option1 Then FigReverse(ID)
            Next
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Removes the vertices lying between two picked vertices of one figure, replacing them with a
    ''' straight segment between the picks.
    ''' </summary>
    Public Sub Straighten()
        SetCommandHelp(ActEdt, "")

        Dim PrmEnt As New PromptEntityOptions(vbLf & "DS> Select Figure:")
        Dim Filters As New List(Of TypedValue)
        Filters.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(PrmEnt)
        If EntRes.Status <> PromptStatus.OK Then Exit Sub

        Using Trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Dim Osnap As Short = Application.GetSystemVariable("OSMODE")
            EchoString(ActEdt, "DS> Osnap set to EndPoint ...", True)
            ' OSMODE is forced to 1 (reported as EndPoint) so picks land on vertices. It is
            ' restored after the picks whether or not they succeeded.
            Application.SetSystemVariable("OSMODE", 1)
            Dim PrmPnt1 As New PromptPointOptions(vbCrLf & "DS> Start Point:")
            Dim PntRes1 As PromptPointResult = ActEdt.GetPoint(PrmPnt1)
            If PntRes1.Status = PromptStatus.OK Then
                DrawTriangle(ActEdt, PntRes1.Value, 10)
                Dim PrmPnt2 As New PromptPointOptions(vbCrLf & "DS> Ending Point:")
                PrmPnt2.UseBasePoint = True
                PrmPnt2.BasePoint = PntRes1.Value
                Dim PntRes2 As PromptPointResult = ActEdt.GetPoint(PrmPnt2)
                If PntRes2.Status = PromptStatus.OK Then
                    DrawTriangle(ActEdt, PntRes2.Value, 10)
                    ' FigStraighten itself reports and stops when either pick is not a vertex of
                    ' the figure.
                    FigStraighten(EntRes.ObjectId, PntRes1.Value, PntRes2.Value)
                End If
            End If
            Application.SetSystemVariable("OSMODE", Osnap)
            DrawClear(ActEdt)
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Places a temporary MText tag showing the elevation at every vertex of the selected figures.
    ''' Picking a tag edits that vertex's elevation, and keywords change the decimals, move tags or
    ''' rotate tags. On exit all tags are erased and the temporary registered application is
    ''' removed.
    ''' </summary>
    Public Sub TagEdit()
        SetCommandHelp(ActEdt, "")

        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim Filters As New List(Of TypedValue)
        Filters.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FltObj As New SelectionFilter(Filters.ToArray)
        Dim SSPrompt As PromptSelectionResult = ActEdt.GetSelection(FltObj)
        If SSPrompt.Status <> PromptStatus.OK Then Exit Sub

        Dim FigApp As String = "DSMW_TEMPTAG"
        Dim TagOid As New List(Of ObjectId)
        ' Tag text starts with the drawing's LUPREC precision: with LUPREC 3, Z 101.5 shows as
        ' 101.500.
        Dim VtxDec As Integer = Application.GetSystemVariable("LUPREC")
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim MS As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            SupExtDatabase.RegAppAdd(ActDbs, FigApp)
            For Each FigOid As ObjectId In SSPrompt.Value.GetObjectIds
                Dim VtxTxt As List(Of Point3d) = Vertex3dList.Points(GetData(FigOid.GetObject(OpenMode.ForRead)))
                For L0 As Integer = 0 To VtxTxt.Count - 1
                    Using VtxEnt As New MText
                        VtxEnt.SetDatabaseDefaults()
                        VtxEnt.Location = VtxTxt(L0)
                        VtxEnt.Contents = VtxTxt(L0).Z.ToString("F" & VtxDec.ToString)
                        MS.AppendEntity(VtxEnt)
                        Trans.AddNewlyCreatedDBObject(VtxEnt, True)
                        ' The xdata holds the application name, the figure's handle and the vertex
                        ' index, under DXF group codes 1001, 1005 and 1071. This link is what lets
                        ' a picked tag find its figure and vertex later.
                        Dim EntType(2) As Short
                        Dim EntData(2) As String
                        EntType(0) = 1001 : EntData(0) = FigApp
                        EntType(1) = 1005 : EntData(1) = SupExtObjectId.HandleString(FigOid)
                        EntType(2) = 1071 : EntData(2) = L0
                        SupExtEntity.XdataSet(VtxEnt, EntType, EntData)
                        ' Every tag id is kept, so the Decimals option and the final erase reach
                        ' all tags even after some have been moved.
                        TagOid.Add(VtxEnt.ObjectId)
                    End Using
                Next
            Next
            Trans.Commit()
        End Using
        Dim TagDne As Boolean = False
        While TagDne = False
            Dim TagEnt As New PromptEntityOptions(vbLf & "DS> Select Tag or :")
            TagEnt.Keywords.Add("Decimals")
            TagEnt.Keywords.Add("Move")
            TagEnt.Keywords.Add("Rotate")
            TagEnt.Keywords.Add("eXit")
            TagEnt.SetRejectMessage("DS> Selected Object Was Not Mtext !!!")
            TagEnt.AddAllowedClass(GetType(MText), True)
            Dim TxtRes As PromptEntityResult = ActEdt.GetEntity(TagEnt)
            If TxtRes.Status = PromptStatus.OK Then
                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim VtxTag As MText = TxtRes.ObjectId.GetObject(OpenMode.ForWrite)
                    Dim XData() As Short = Nothing
                    Dim VData() As Object = Nothing
                    ' MText without this application's xdata is ignored. Continue While leaves the
                    ' Using block without committing, so nothing is saved for that pick.
                    If Not SupExtEntity.XdataGet(VtxTag, FigApp, XData, VData) Then Continue While
                    ' The stored handle text is read as hexadecimal and turned back into the
                    ' figure's ObjectId.
                    Dim FigId As Long = Integer.Parse(VData(1), Globalization.NumberStyles.HexNumber)
                    Dim FigEnt As ObjectId = ActDbs.GetObjectId(False, New Handle(FigId), 0)
                    Dim FigVtx As Entity = FigEnt.GetObject(OpenMode.ForRead)
                    Dim VtxElv As List(Of Double) = Vertex3dList.Elevations(GetData(FigVtx))
                    Dim VtxIdx As Integer = VData(2)
                    Dim PrmElv As New PromptDoubleOptions(vbCrLf & "DS> New Elevation:")
                    PrmElv.DefaultValue = VtxElv(VtxIdx)
                    Dim ElvRes As PromptDoubleResult = ActEdt.GetDouble(PrmElv)
                    If ElvRes.Status = PromptStatus.OK Then
                        ' Only the picked vertex's entry changes; the whole elevation list is
                        ' written back through SetElevList.
                        VtxElv(VtxIdx) = ElvRes.Value
                        SetElevList(FigVtx, VtxElv)
                        VtxTag.Contents = ElvRes.Value.ToString("F" & VtxDec.ToString)
                        ' The tag's location Z is updated as well, because the Decimals option
                        ' rebuilds tag text from Location.Z.
                        SupExtPoint3d.SetElevAbsolute(VtxTag.Location, ElvRes.Value)
                    End If
                    Trans.Commit()
                End Using
            ElseIf TxtRes.Status = PromptStatus.Keyword Then
                Select Case TxtRes.StringResult
                    Case "Decimals"
                        Dim LudPrm As New PromptIntegerOptions(vbCrLf & "DS> Decimal Places:")
                        LudPrm.DefaultValue = VtxDec
                        Dim LudRes As PromptIntegerResult = ActEdt.GetInteger(LudPrm)
                        If LudRes.Status = PromptStatus.OK AndAlso LudRes.Value <> VtxDec Then
                            VtxDec = LudRes.Value
                            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                                For Each TagId As ObjectId In TagOid
                                    Dim VtxTag As MText = TagId.GetObject(OpenMode.ForWrite)
                                    VtxTag.Contents = VtxTag.Location.Z.ToString("F" & VtxDec.ToString)
                                Next
                                Trans.Commit()
                            End Using
                        End If
                    Case "Move"
                        Dim FltTmp As New List(Of TypedValue)
                        FltTmp.Add(New TypedValue(DxfCode.Start, "MTEXT"))
                        ' The filter also requires this application's xdata, so only tags can be
                        ' moved or rotated, never other MText.
                        FltTmp.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, FigApp))
                        Dim FltObj1 As New SelectionFilter(FltTmp.ToArray)
                        Dim SSPrompt1 As PromptSelectionResult = ActEdt.GetSelection(FltObj1)
                        If SSPrompt1.Status = PromptStatus.OK Then
                            Dim PtsMov As New PromptPointOptions(vbCrLf & "DS> Starting Point:")
                            Dim PtsPnt As PromptPointResult = ActEdt.GetPoint(PtsMov)
                            If PtsPnt.Status = PromptStatus.OK Then
                                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                                    SupExtEditor.DragMove(ActEdt, SSPrompt1.Value, PtsPnt.Value)
                                    Trans.Commit()
                                End Using
                            End If
                        End If
                    Case "Rotate"
                        Dim FltTmp As New List(Of TypedValue)
                        FltTmp.Add(New TypedValue(DxfCode.Start, "MTEXT"))
                        FltTmp.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, FigApp))
                        Dim FltObj1 As New SelectionFilter(FltTmp.ToArray)
                        Dim SSPrompt1 As PromptSelectionResult = ActEdt.GetSelection(FltObj1)
                        If SSPrompt1.Status = PromptStatus.OK Then
                            Dim PrmRot As New PromptDoubleOptions(vbCrLf & "DS> New Angle (Azimuth):")
                            Dim RotRes As PromptDoubleResult = ActEdt.GetDouble(PrmRot)
                            If RotRes.Status = PromptStatus.OK Then
                                ' The azimuth entered is converted with Azimuth2Math before it is
                                ' set as the MText rotation.
                                Dim ActAng As Double = Azimuth2Math(RotRes.Value)
                                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                                    For Each Objid As ObjectId In SSPrompt1.Value.GetObjectIds
                                        Dim Txt1 As MText = Objid.GetObject(OpenMode.ForWrite)
                                        Txt1.Rotation = ActAng
                                    Next
                                    Trans.Commit()
                                End Using
                            End If
                        End If
                    Case "eXit"
                        TagDne = True
                End Select
            Else
                ' Any status other than OK or Keyword, such as a cancel, ends the loop the same
                ' way as eXit.
                TagDne = True
            End If
        End While
        ' Tags are erased first and the registered application is deleted in a later transaction,
        ' so the application is removed only after the tags carrying its xdata are gone.
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            ObjectErase(ActDbs, TagOid)
            Trans.Commit()
        End Using
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            SupExtDatabase.RegAppDel(ActDbs, FigApp)
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Thins the vertices of each multi-point figure by deflection angle and minimum and maximum
    ''' distance, then reports the overall reduction.
    ''' </summary>
    Public Sub Weed()
        SetCommandHelp(ActEdt, "")

        EchoString(ActEdt, "DS> Warning: Removes arc segments contained in polylines.", True)
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim Filters As New List(Of TypedValue)
        Filters.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FltObj As New SelectionFilter(Filters.ToArray)
        Dim SSPrompt As PromptSelectionResult = ActEdt.GetSelection(FltObj)
        If SSPrompt.Status <> PromptStatus.OK Then Exit Sub

        Dim PrmAng As New PromptDoubleOptions(vbCrLf & "DS> Deflection Angle:")
        PrmAng.AllowNone = True
        PrmAng.DefaultValue = RegGetValue("ToolPac", "FigVtxWed", "DefAng", 2.0#)
        Dim AngRes As PromptDoubleResult = ActEdt.GetDouble(PrmAng)
        If AngRes.Status <> PromptStatus.OK Then Exit Sub

        Dim PrmMin As New PromptDoubleOptions(vbCrLf & "DS> Minimum Distance:")
        PrmMin.AllowNone = True
        PrmMin.DefaultValue = RegGetValue("ToolPac", "FigVtxWed", "MinDis", 5.0#)
        Dim MinRes As PromptDoubleResult = ActEdt.GetDouble(PrmMin)
        If MinRes.Status <> PromptStatus.OK Then Exit Sub

        Dim PrmMax As New PromptDoubleOptions(vbCrLf & "DS> Maximum Distance:")
        PrmMax.AllowNone = True
        PrmMax.DefaultValue = RegGetValue("ToolPac", "FigVtxWed", "MaxDis", 10.0#)
        Dim MaxRes As PromptDoubleResult = ActEdt.GetDouble(PrmMax)
        If MaxRes.Status <> PromptStatus.OK Then Exit Sub

        RegPutValue("ToolPac", "FigVtxWed", "DefAng", AngRes.Value)
        RegPutValue("ToolPac", "FigVtxWed", "MinDis", MinRes.Value)
        RegPutValue("ToolPac", "FigVtxWed", "MaxDis", MaxRes.Value)
        Dim VtxTtl As UInteger
        Dim VtxWed As UInteger
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim MS As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            For Each FigOid As ObjectId In SSPrompt.Value.GetObjectIds
                Dim FigEnt As Entity = Trans.GetObject(FigOid, OpenMode.ForWrite)
                Dim VtxPts As List(Of Point3d) = Vertex3dList.Points(GetData(FigEnt))
                ' Only figures SupExtEntity.MultiPoint accepts are counted and rewritten; the
                ' others keep their vertices and stay out of both totals.
                If SupExtEntity.MultiPoint(FigEnt) Then
                    VtxTtl = VtxTtl + VtxPts.Count
                    Dim WeedPts As New List(Of Vertex3d)
                    ' SupExtPoint3d.Weed works on VtxPts itself, so its Count afterwards is the
                    ' number of vertices kept.
                    SupExtPoint3d.Weed(VtxPts, AngRes.Value, MinRes.Value, MaxRes.Value)
                    For Each VtxPt As Point3d In VtxPts
                        ' The rebuilt vertices are made from points alone, which is why the
                        ' warning says arc segments are lost.
                        WeedPts.Add(New Vertex3d(VtxPt))
                    Next
                    SetData(FigEnt, WeedPts)
                    VtxWed = VtxWed + VtxPts.Count
                End If
            Next
            Trans.Commit()
        End Using
        ' The reduction is one minus kept over original: 200 vertices weeded to 150 report 25.0 %.
        Dim VtxPrct As Single = ((1.0# - (VtxWed / VtxTtl)) * 100)
        EchoString(ActEdt, "DS> Weeded " & VtxTtl.ToString & " vertices to " & VtxWed.ToString & " vertices ... " & Format(VtxPrct, "0.0") & "% Reduction", True)
    End Sub
    ''' <summary>
    ''' Closes one figure inside the caller's open transaction. Figures already flagged closed are
    ''' left alone.
    ''' </summary>
    Private Sub FigClose(ByVal FigOid As ObjectId, Optional ByVal BldCls As Boolean = False)
        ' TopTransaction is the transaction the caller started, so FigClose must only run while
        ' one is open.
        Dim OpnTrn As Transaction = ActDbs.TransactionManager.TopTransaction
        Dim FigEnt As Entity = OpnTrn.GetObject(FigOid, OpenMode.ForWrite)
        If SupExtEntity.IsClosed(FigEnt) = True Then Exit Sub
        Dim SetPnt As Point3d
        If BldCls = True Then
            Dim FigPnts As List(Of Point3d) = Vertex3dList.Points(GetData(FigEnt))
            ' For a building close, PolyBldgClose computes one extra corner from the vertex
            ' points; if the point is not valid, the figure is left open.
            SetPnt = SupExtPolyline.PolyBldgClose(FigPnts)
            If SupExtPoint3d.IsValid(SetPnt) = False Then Exit Sub
            ' The Case labels match the exact .NET class name. A spline has no Building branch, so
            ' a building close computes a point but leaves a spline unchanged.
            Select Case FigEnt.GetType.Name
                Case "Mline"
                    Dim Mline1 As Mline = CType(FigEnt, Mline)
                    Mline1.AppendSegment(SetPnt)
                    Mline1.IsClosed = True
                Case "Polyline"
                    Dim Polyline1 As Polyline = CType(FigEnt, Polyline)
                    Polyline1.AddVertexAt(Polyline1.NumberOfVertices, SupExtPoint3d.To2D(SetPnt), 0, 0, 0)
                    Polyline1.Closed = True
                Case "Polyline2d"
                    Dim Polyline2d1 As Polyline2d = CType(FigEnt, Polyline2d)
                    ' A new 2D vertex takes the polyline's properties and is appended before it is
                    ' registered with the transaction.
                    Using Vertex2d1 As New Vertex2d
                        Vertex2d1.SetPropertiesFrom(Polyline2d1)
                        Vertex2d1.Position = SetPnt
                        Polyline2d1.AppendVertex(Vertex2d1)
                        OpnTrn.AddNewlyCreatedDBObject(Vertex2d1, True)
                    End Using
                    Polyline2d1.Closed = True
                Case "Polyline3d"
                    Dim Polyline3d1 As Polyline3d = CType(FigEnt, Polyline3d)
                    Using Vertex3d1 As New PolylineVertex3d
                        Vertex3d1.SetPropertiesFrom(Polyline3d1)
                        Vertex3d1.Position = SetPnt
                        Polyline3d1.AppendVertex(Vertex3d1)
                        OpnTrn.AddNewlyCreatedDBObject(Vertex3d1, True)
                    End Using
                    Polyline3d1.Closed = True
            End Select
        Else
            Select Case FigEnt.GetType.Name
                Case "Mline"
                    Dim Mline1 As Mline = CType(FigEnt, Mline)
                    Mline1.IsClosed = True
                Case "Polyline"
                    Dim Polyline1 As Polyline = CType(FigEnt, Polyline)
                    Polyline1.Closed = True
                Case "Polyline2d"
                    Dim Polyline2d1 As Polyline2d = CType(FigEnt, Polyline2d)
                    Polyline2d1.Closed = True
                Case "Polyline3d"
                    Dim Polyline3d1 As Polyline3d = CType(FigEnt, Polyline3d)
                    Polyline3d1.Closed = True
                Case "Spline"
                    ' The spline is downgraded to read before SPLINEDIT runs, so the command can
                    ' open it itself.
                    FigEnt.DowngradeOpen()
                    Using Result1 As New ResultBuffer
                        ' The command sequence is SPLINEDIT, the spline, the close option, and an
                        ' empty string to end the command.
                        Result1.Add(New TypedValue(LispDataType.Text, "_SPLINEDIT"))
                        Result1.Add(New TypedValue(LispDataType.ObjectId, FigOid))
                        Result1.Add(New TypedValue(LispDataType.Text, "_C"))
                        Result1.Add(New TypedValue(LispDataType.Text, ""))
                        RunCommand(Result1)
                    End Using
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Makes the vertex equal to NewOrg the first vertex of the figure by rotating the vertex list.
    ''' Nothing changes when no vertex equals NewOrg.
    ''' </summary>
    Private Sub FigOrigin(ByVal FigOid As ObjectId, ByVal NewOrg As Point3d)
        Dim FigEnt As Entity = FigOid.GetObject(OpenMode.ForWrite)
        Dim FigVtxs As List(Of Vertex3d) = GetData(FigEnt)
        Dim FigPnts As List(Of Point3d) = Vertex3dList.Points(FigVtxs)
        ' Matching uses Point3d equality on the vertex points. For vertices A, B, C, D and NewOrg
        ' equal to C, the list becomes C, D, A, B with each bulge staying on its own vertex.
        If FigPnts.Contains(NewOrg) Then
            Dim NewIdx As Integer = FigPnts.IndexOf(NewOrg)
            Dim NewVtxs As New List(Of Vertex3d)
            For L0 As Integer = NewIdx To FigVtxs.Count - 1
                NewVtxs.Add(FigVtxs(L0))
            Next
            For L0 As Integer = 0 To NewIdx - 1
                NewVtxs.Add(FigVtxs(L0))
            Next
            SetData(FigEnt, NewVtxs)
        End If
    End Sub
    ''' <summary>
    ''' Reverses the vertex order of one figure, moving bulges so each arc stays on its segment, and
    ''' writes the result back with SetData.
    ''' </summary>
    Private Sub FigReverse(ByVal FigOid As ObjectId)
        Dim FigEnt As Entity = FigOid.GetObject(OpenMode.ForWrite)
        Dim FigVtxs1 As List(Of Vertex3d) = GetData(FigEnt)
        ' GetData is read twice, so the loop can read original values from FigVtxs1 while writing
        ' reversed ones into FigVtxs2.
        Dim FigVtxs2 As List(Of Vertex3d) = GetData(FigEnt)
        For L0 As Integer = 0 To FigVtxs1.Count - 1
            ' New vertex L0 takes the point of original vertex Count-1-L0 and the inverted bulge
            ' of original vertex Count-2-L0. With four vertices, new vertex 0 gets point 3 and the
            ' bulge of original vertex 2, which described the segment from 2 to 3.
            FigVtxs2(L0).Point = FigVtxs1(FigVtxs1.Count - L0 - 1).Point
            If L0 < FigVtxs1.Count - 1 Then
                FigVtxs2(L0).Bulge = SupGenDouble.Inverted(FigVtxs1(FigVtxs1.Count - L0 - 2).Bulge)
            Else
                ' The last new vertex takes the inverted bulge of the original last vertex, which
                ' on a closed figure describes the closing segment.
                FigVtxs2(L0).Bulge = SupGenDouble.Inverted(FigVtxs1(FigVtxs1.Count - 1).Bulge)
            End If
        Next
        SetData(FigEnt, FigVtxs2)
        ' After reversal the original start point sits last, and for a closed figure FigOrigin
        ' moves it back to the front.
        If SupExtEntity.IsClosed(FigEnt) Then FigOrigin(FigOid, FigVtxs1(0).Point)
    End Sub
    ''' <summary>
    ''' Removes every vertex strictly between the two vertices equal to BegPnt and EndPnt, so those
    ''' two become neighbours joined by one segment.
    ''' </summary>
    Private Sub FigStraighten(ByVal FigOid As ObjectId, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d)
        Dim FigEnt As Entity = FigOid.GetObject(OpenMode.ForWrite)
        Dim FigVtxs As List(Of Vertex3d) = GetData(FigEnt)
        Dim BegIdx As Integer = Vertex3dList.IndexOf(FigVtxs, BegPnt)
        Dim EndIdx As Integer = Vertex3dList.IndexOf(FigVtxs, EndPnt)
        If BegIdx = -1 OrElse EndIdx = -1 Then
            EchoString(ActEdt, "DS> One or more picks were not on figure vertices !!!", True)
            Exit Sub
        End If
        ' Picks given in reverse order are swapped, so the removal loop always runs between the
        ' lower and higher index.
        If BegIdx > EndIdx Then
            SwapWith(BegPnt, EndPnt)
            SwapWith(BegIdx, EndIdx)
        End If
        ' Removal runs from the high index downward so earlier indexes stay valid. Picks at
        ' indexes 1 and 4 remove vertex 3, then vertex 2.
        For L0 As Integer = EndIdx - 1 To BegIdx + 1 Step -1
            FigVtxs.RemoveAt(L0)
        Next
        SetData(FigEnt, FigVtxs)
    End Sub
End Module
