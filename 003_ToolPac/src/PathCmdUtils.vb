' Provides the interactive PS_ commands that inspect and edit linear figures (arcs, lines, mlines,
' polylines and splines) in the active drawing. Most commands follow the same path: a filtered
' selection, one or more keyword or value prompts whose last answers are read from and written
' back through SupExtRegistry, and then a transaction on the active database. Inside that
' transaction each figure's vertex list is read with SupExtFigures.GetData, changed with
' Vertex3dList or SupExtPoint3d helpers, and written back with SetData or SetElevList. The private
' Fig routines at the end work on one figure inside a transaction the calling command has already
' opened, and FigReverse hands closed figures on to FigOrigin. Markers drawn on screen only are
' cleared with DrawClear or by the user running REGENALL.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application


''' <summary>
''' Each public Sub is the body of the PS_ command named in its header comment and takes no
''' arguments; all input comes from editor prompts. The private routines in the last region open
''' figures inside whatever transaction is already running, so they are only called from within a
''' command's Using Transaction block.
''' </summary>
Public Module PathCmdUtils

#Region " PATHS LOCAL ROUTINES "

#End Region

#Region " PATHS LOCAL COMMANDS "


    ''' <summary>
    ''' Runs up to four checks on each selected figure (improper closing, duplicate vertices,
    ''' self-crossing segments and region creation) and records one labelled entry per failed check.
    ''' Entries are gathered inside a read-only pass and drawn after the transaction ends, so a
    ''' figure that fails several checks gets several labels stacked at the same spot. The chosen
    ''' keyword limits the run to one check, and "All" runs every check.
    ''' </summary>
    Public Sub Audit()
        '
        ' Command: PS_AUDIT
        '
        'Clear selection set and prompts
        SupExtEditor.DrawClear(SupExtEditor.ActEdt)
        ' The selection set and any old markers are cleared first so that labels from an earlier
        ' audit do not mix with the new results.
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Select Figure Entities
        SupExtEditor.ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")

        'Set the selection filter
        Dim SFilCol As New List(Of TypedValue)
        ' The DXF start-name filter keeps the selection to these six entity kinds, so the later
        ' DirectCast to Entity cannot fail for anything the user was able to pick.
        SFilCol.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SFil As New SelectionFilter(SFilCol.ToArray)

        'Ask user to select objects
        Dim SSetR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SFil)
        ' A cancelled or empty selection ends the command before the option prompt, so nothing is
        ' drawn and the stored option is left unchanged.
        If SSetR.Status <> PromptStatus.OK Then Exit Sub

        'Setup method
        Dim PriOptKwd As PromptKeywordOptions = _
            New PromptKeywordOptions(ControlChars.CrLf & "DS> Option:")
        PriOptKwd.Keywords.Add("All")
        PriOptKwd.Keywords.Add("Closing")
        PriOptKwd.Keywords.Add("Duplicates")
        PriOptKwd.Keywords.Add("Intersects")
        PriOptKwd.Keywords.Add("Region")
        ' The default keyword comes from the FigGeoAud/PriOpt registry value, falling back to
        ' "All". The answer is written back right after the prompt, so the next audit offers the
        ' last option used.
        PriOptKwd.Keywords.Default = CStr(ToolPac.SupExtRegistry.RegGetValue("ToolPac", "FigGeoAud", "PriOpt", "All"))

        'Solicit input
        Dim PriOptRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(PriOptKwd)
        ' Both OK and Keyword statuses are accepted; any other status, such as a cancel, leaves
        ' before the registry is updated.
        If (PriOptRes.Status <> PromptStatus.OK) And (PriOptRes.Status <> PromptStatus.Keyword) Then Exit Sub
        SupExtRegistry.RegPutValue("ToolPac", "FigGeoAud", "PriOpt", PriOptRes.StringResult)

        'Get the selection set contents
        Dim PriOpt As String = PriOptRes.StringResult
        ' Each entry pairs the label text with the offending figure's extents. Only these plain
        ' values are kept, not the entities, so they can still be used to place labels after the
        ' transaction has been disposed.
        Dim FigExtLst As New List(Of KeyValuePair(Of String, Extents3d))
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            For Each Soid As ObjectId In SSetR.Value.GetObjectIds
                Dim SelFig As Boolean = False
                Dim TxtVal As String
                ' Figures are opened for read only; the audit reports problems and never changes
                ' the drawing.
                Dim Fignt As Entity = DirectCast(Soid.GetObject(OpenMode.ForRead), Entity)                  'Pointer to figure entity

                ' Two views of the same figure are kept: the vertex list (with bulges) feeds the
                ' closing and duplicate checks, and the point list from SupExtEntity.Points with
                ' the -1.0 argument feeds the segment-crossing check.
                Dim VerLst As List(Of Vertex3d) = SupExtFigures.GetData(Fignt)
                Dim PntLst As List(Of Point3d) = SupExtEntity.Points(Fignt, -1.0)

                'Check figure for close to start (Improperly closed figures)
                If ((PriOpt = "All") Or (PriOpt = "Closing")) AndAlso
                    ((Not SupExtEntity.IsClosed(Fignt)) And Vertex3dList.ClosesBad(VerLst)) Then
                    ' This label is added only when the figure is not flagged closed and ClosesBad
                    ' also accepts its vertex list; a figure that is properly closed is never
                    ' reported here.
                    TxtVal = "Improperly\PClosed\PFigure"
                    ' The figure's GeometricExtents are stored so the label can later be centred
                    ' on the figure's bounding box.
                    FigExtLst.Add(New KeyValuePair(Of String, Extents3d)(TxtVal, Fignt.GeometricExtents))
                End If

                'Check figure for duplicate vertices
                If ((PriOpt = "All") Or (PriOpt = "Duplicates")) AndAlso
                    Vertex3dList.HasDuplicates(VerLst) Then
                    ' A figure with repeated vertices gets one label however many repeats
                    ' HasDuplicates finds.
                    TxtVal = "Duplicate\PVertices\PDetected"
                    FigExtLst.Add(New KeyValuePair(Of String, Extents3d)(TxtVal, Fignt.GeometricExtents))
                End If

                'Check figure for intersections (crosses)
                If (PriOpt = "All") Or (PriOpt = "Intersects") Then
                    ' Ipnt is passed to PntIntDirDir as the output location of the intersection
                    ' and is overwritten on each call; its starting value at the origin is never
                    ' used for drawing unless a test passes.
                    Dim Ipnt As Point3d = Point3d.Origin
                    ' Return codes 1, 3 and 4 are the only ones that can mark a crossing. Code 1
                    ' counts as soon as it appears. Codes 3 and 4 count only when neither
                    ' segment's end point equals the other's start point, which excludes every
                    ' pair of neighbouring segments, because they share a vertex.
                    Dim BadLst As New List(Of Integer)({1, 3, 4})
                    ' Every ordered pair of segments is tested, including each segment against
                    ' itself. A figure with 5 points has 4 segments and so 16 calls, and a real
                    ' crossing between two segments is found once for each order of the pair.
                    For Vtx1 As Integer = 0 To PntLst.Count - 2
                        Dim V1Bp As Point3d = PntLst.Item(Vtx1 + 0)
                        Dim V1Fp As Point3d = PntLst.Item(Vtx1 + 1)
                        For Vtx2 As Integer = 0 To PntLst.Count - 2
                            Dim V2Bp As Point3d = PntLst.Item(Vtx2 + 0)
                            Dim V2Fp As Point3d = PntLst.Item(Vtx2 + 1)
                            Dim PntIntRet As Integer = SupGenMath.PntIntDirDir(V1Bp, V1Fp, V2Bp, V2Fp, Ipnt)
                            If BadLst.Contains(PntIntRet) AndAlso
                                ((PntIntRet = 1) OrElse
                                 (((PntIntRet = 3) OrElse (PntIntRet = 4)) AndAlso (Not V1Fp.Equals(V2Bp)) AndAlso (Not V1Bp.Equals(V2Fp)))) Then
                                ' A dot of size 10 marks each accepted intersection as it is
                                ' found; a crossing found from both orders of a pair is drawn
                                ' twice at the same place.
                                SupExtEditor.DrawDot(SupExtEditor.ActEdt, Ipnt, 10)
                                ' SelFig only ever turns on, so one label is added per figure
                                ' however many crossings are found.
                                SelFig = True
                            End If
                        Next Vtx2
                    Next Vtx1
                    If SelFig Then
                        TxtVal = "Self\PIntersecting\PFigure"
                        FigExtLst.Add(New KeyValuePair(Of String, Extents3d)(TxtVal, Fignt.GeometricExtents))
                    End If
                End If

                'Check closed figure for region failure
                If (PriOpt = "All") Or (PriOpt = "Region") Then
                    ' The figure is wrapped in a one-item collection because
                    ' Region.CreateFromCurves takes a collection of curves.
                    Dim CrvCol As New DBObjectCollection                                                    'Create collection
                    CrvCol.Add(Fignt)                                                                       'Add figure to collection
                    Try
                        ' Any exception from CreateFromCurves counts as a failed region check;
                        ' this includes figures that cannot bound an area.
                        Dim RegCol As DBObjectCollection = Region.CreateFromCurves(CrvCol)                  'Check figure for region   
                        ' Regions that are created are never added to the database; they exist
                        ' only to prove that creation works.
                        RegCol.Dispose()                                                                    'Release region objects (else we get memory leaks)
                    Catch ex As System.Exception
                        TxtVal = "Region\PCheck\PFailed"
                        FigExtLst.Add(New KeyValuePair(Of String, Extents3d)(TxtVal, Fignt.GeometricExtents))
                    End Try
                End If
            Next Soid
            ' The transaction is committed even though nothing was changed, so it ends normally
            ' rather than being aborted on dispose.
            Trans.Commit()
        End Using

        'Display errors
        If FigExtLst.Count > 0 Then
            For Each Fignt As KeyValuePair(Of String, Extents3d) In FigExtLst
                ' Each label is drawn at the centre of its figure's stored extents, using the
                ' database Textsize as height; Nothing and 1 are passed through to DrawText
                ' unchanged.
                SupExtEditor.DrawText(SupExtEditor.ActEdt, SupExtExtents3d.Center(Fignt.Value), Fignt.Key, SupExtDatabase.ActDbs.Textsize, Nothing, 1)
            Next Fignt
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Use the REGENALL command to remove markers.", True)
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No errors detected in selected geometry.", True)
        End If

    End Sub

    ''' <summary>
    ''' Splits each selected figure at break points gathered in one of four ways, then passes the
    ''' whole list for that figure to SupExtEntity.Break in a single call. Distance and Elevation
    ''' open and commit a separate transaction for each figure. Surface and Vertices handle every
    ''' figure inside one transaction.
    ''' </summary>
    Public Sub Break()
        '
        ' Command: PS_BREAK
        '

        'Set command help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Select Figure Entities
        SupExtEditor.ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")

        'Set the selection filter
        Dim SFilCol As New List(Of TypedValue)
        SFilCol.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SFil As New SelectionFilter(SFilCol.ToArray)

        'Ask user to select objects
        Dim SSetR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SFil)
        If SSetR.Status <> PromptStatus.OK Then Exit Sub

        'Setup method
        Dim PriOptKwd As PromptKeywordOptions = _
            New PromptKeywordOptions(ControlChars.CrLf & "DS> Option:")
        PriOptKwd.Keywords.Add("Distance")
        PriOptKwd.Keywords.Add("Elevation")
        PriOptKwd.Keywords.Add("Surface")
        PriOptKwd.Keywords.Add("Vertices")
        ' The default option comes from the FigBrkElv/PriOpt registry value, falling back to
        ' "Elevation", and the answer is stored back right after the prompt.
        PriOptKwd.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "FigBrkElv", "PriOpt", "Elevation"))

        'Solicit input
        Dim PriOptRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(PriOptKwd)
        ' Keyword and OK statuses both continue; a cancel leaves before the option is saved.
        If (PriOptRes.Status <> PromptStatus.OK) AndAlso (PriOptRes.Status <> PromptStatus.Keyword) Then Exit Sub
        SupExtRegistry.RegPutValue("ToolPac", "FigBrkElv", "PriOpt", PriOptRes.StringResult)

        ' The cases compare the returned string with the keyword names exactly as they were added,
        ' including case.
        Select Case PriOptRes.StringResult
            Case "Distance"
                Dim DistOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Break Distance:")
                ' A zero distance is refused at the prompt because it would be the loop step
                ' below, and a zero step would never move the loop forward.
                DistOpt.AllowZero = False
                Dim DistGet As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(DistOpt)
                If DistGet.Status = PromptStatus.OK Then
                    For Each AcdOid As ObjectId In SSetR.Value.GetObjectIds
                        Dim BrkPnts As New List(Of Point3d)
                        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim AcdEnt As Entity = DirectCast(AcdOid.GetObject(OpenMode.ForRead), Entity)                   'Pointer to figure Autodesk entity
                            ' The entity is cast to Curve because GetPointAtDist, which turns
                            ' distances into break points, is defined on Curve.
                            Dim AcdCur As Curve = DirectCast(AcdEnt, Curve)                                                 'Convert entity to a Autodesk curve
                            ' Break points are taken at each multiple of the distance up to the 2D
                            ' length, and the end bound is included. A length of 100 with a
                            ' distance of 25 gives points at 25, 50, 75 and 100.
                            For Dval As Double = DistGet.Value To SupExtCurve.Length2D(AcdCur) Step DistGet.Value
                                BrkPnts.Add(AcdCur.GetPointAtDist(Dval))
                            Next Dval
                            ' Break runs once per figure, after all of that figure's points have
                            ' been gathered, and inside the same transaction that is committed
                            ' next.
                            SupExtEntity.Break(AcdEnt, BrkPnts, True)                                                       'Execute break method
                            Trans.Commit()
                        End Using
                    Next
                End If
            Case "Elevation"
                Dim ElevOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Break Elevation:")
                Dim ElevGet As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(ElevOpt)
                If ElevGet.Status = PromptStatus.OK Then
                    For Each AcdOid As ObjectId In SSetR.Value.GetObjectIds
                        Dim BrkPnts As New List(Of Point3d)
                        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim AcdEnt As Entity = DirectCast(AcdOid.GetObject(OpenMode.ForRead), Entity)                   'Pointer to figure Autodesk entity
                            ' The vertex list is turned into plain points because only the
                            ' positions and their Z values are needed to find where segments cross
                            ' the break elevation.
                            Dim VerLst As List(Of Vertex3d) = SupExtFigures.GetData(AcdEnt)                                 'Create Vertex3dList
                            Dim PntLst As List(Of Point3d) = Vertex3dList.Points(VerLst)                                    'Create Point3d List
                            ' When IsFlat reports the points as flat, no points are collected and
                            ' Break is still called with an empty list.
                            If Not SupExtPoint3d.IsFlat(PntLst, -1) Then
                                ' For a closed figure the first point is added again at the end,
                                ' so the closing segment from the last vertex back to the first is
                                ' also tested.
                                If SupExtEntity.IsClosed(AcdEnt) Then PntLst.Add(PntLst.Item(0))                             'Add closure point (closed figures)
                                For Vertex As Integer = 0 To PntLst.Count - 2                                               'For each vertex in point.list (minus last one) ...
                                    Dim Sts As Point3d = PntLst.Item(Vertex + 0)                                            'Beginning point of current segment
                                    Dim St2 As Point3d = PntLst.Item(Vertex + 1)                                            'Ending point of current segment
                                    ' A segment is broken only when Between accepts the elevation
                                    ' against its two end Z values. DistOnLine gives the distance
                                    ' along that segment where the elevation occurs, and PntOnLine
                                    ' turns that distance into the break point. A segment running
                                    ' from Z 100 to Z 110 checked against 104 gives one point
                                    ' somewhere inside it.
                                    If SupGenDouble.Between(ElevGet.Value, Sts.Z, St2.Z) Then
                                        Dim seglen As Double = SupExtPoint3d.DistOnLine(Sts, St2, ElevGet.Value)            'Get distance on segment at elevation
                                        Dim inpnt As Point3d = SupGenMath.PntOnLine(Sts, St2, seglen)
                                        BrkPnts.Add(inpnt)                                    'Get point on segment at length
                                    End If
                                Next Vertex
                            End If
                            ' Break is called even when the list is empty, for example for flat
                            ' figures or when no segment spans the elevation.
                            SupExtEntity.Break(AcdEnt, BrkPnts, True)
                            Trans.Commit()
                        End Using
                    Next
                End If
            ' The surface is chosen once through Surfaces.EditorSelect, inside the transaction,
            ' and every segment of every figure is then intersected with it. Only results that
            ' IsValid accepts become break points, so segments that do not meet the surface add
            ' nothing.
            Case "Surface"
                ' The list made here is replaced with a fresh one for each figure, so points from
                ' one figure are never passed to the next figure's Break.
                Dim iSrfPnt As New List(Of Point3d)                                             'Make a list for intersect points
                Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                    Dim PriNam As String = Surfaces.EditorSelect                                'Set surface name
                    ' When no valid surface name comes back, nothing is broken, but the
                    ' transaction is still committed.
                    If SupExtStrings.IsValid(PriNam) Then
                        For Each CrvOid As ObjectId In SSetR.Value.GetObjectIds
                            iSrfPnt = New List(Of Point3d)
                            'Get Point List
                            Dim CrvEnt As Entity = DirectCast(CrvOid.GetObject(OpenMode.ForRead), Entity)               'Pointer to figure Autodesk entity
                            Dim CrvVerLst As List(Of Vertex3d) = SupExtFigures.GetData(CrvEnt)                          'Create Vertex3dList
                            Dim CrvPntLst As List(Of Point3d) = Vertex3dList.Points(CrvVerLst)                          'Create Point3d List
                            For Vertex As Integer = 0 To CrvPntLst.Count - 2                                            'Fetch points from each run.list entry
                                Dim Sts As Point3d = CrvPntLst.Item(Vertex + 0)                                         'From point 
                                Dim St2 As Point3d = CrvPntLst.Item(Vertex + 1)                                         'To point
                                'Set over dummy point at same location if not above surface
                                Dim SrfPnt As Point3d = Surfaces.Intersection(PriNam, Sts, St2)                         'Get intersection of line with surface
                                ' Surfaces.Intersection returns a point that IsValid rejects when
                                ' the segment does not meet the surface; those results are
                                ' dropped.
                                If SupExtPoint3d.IsValid(SrfPnt) Then iSrfPnt.Add(SrfPnt)
                            Next Vertex
                            SupExtEntity.Break(CrvEnt, iSrfPnt, True)
                        Next CrvOid
                    End If
                    Trans.Commit()
                End Using
            ' Breaks each figure at every one of its vertex locations, including the first and
            ' last, all within one transaction.
            Case "Vertices"
                Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                    For Each CrvOid As ObjectId In SSetR.Value.GetObjectIds
                        'Get Point List
                        Dim CrvEnt As Entity = DirectCast(CrvOid.GetObject(OpenMode.ForRead), Entity)               'Pointer to figure Autodesk entity
                        Dim CrvVerLst As List(Of Vertex3d) = SupExtFigures.GetData(CrvEnt)                          'Create Vertex3dList
                        Dim CrvPntLst As List(Of Point3d) = Vertex3dList.Points(CrvVerLst)                          'Create Point3d List
                        SupExtEntity.Break(CrvEnt, CrvPntLst, True)
                    Next CrvOid
                    Trans.Commit()
                End Using
        End Select

    End Sub

    ''' <summary>
    ''' Closes each selected figure that is not already closed, either by setting its closed flag
    ''' ("Standard") or by first adding an end point that PolyBldgClose works out from the vertices
    ''' ("Building"). The work for each figure is done in FigClose, which relies on the transaction
    ''' opened here.
    ''' </summary>
    Public Sub Close()
        '
        ' Command: PS_CLOSE
        '

        'Set command help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Select Figure Entities
        SupExtEditor.ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")

        'Set the selection filter
        Dim SFilCol As New List(Of TypedValue)
        ' ARC and LINE are left out of this filter; FigClose has cases only for Mline, the
        ' polyline types and Spline.
        SFilCol.Add(New TypedValue(DxfCode.Start, "MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SFil As New SelectionFilter(SFilCol.ToArray)

        'Ask user to select objects
        Dim SSetR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SFil)
        If SSetR.Status <> PromptStatus.OK Then Exit Sub

        'Setup method
        Dim PriOptKwd As PromptKeywordOptions = _
                New PromptKeywordOptions(ControlChars.CrLf & "DS> Close Option ")
        PriOptKwd.Keywords.Add("Building")
        PriOptKwd.Keywords.Add("Standard")
        ' The default comes from FigEdtCls/ClsOpt, falling back to "Standard"; the answer is
        ' stored back only after an OK status.
        PriOptKwd.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "FigEdtCls", "ClsOpt", "Standard"))

        'Solicit input
        Dim PriOptRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(PriOptKwd)
        If PriOptRes.Status <> PromptStatus.OK Then Exit Sub
        SupExtRegistry.RegPutValue("ToolPac", "FigEdtCls", "ClsOpt", PriOptRes.StringResult)

        'Execute subcommand
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            For Each FigOid As ObjectId In SSetR.Value.GetObjectIds
                ' FigClose opens the figure through the top transaction, so it must be called
                ' inside this Using block. The flag is true only when the keyword is exactly
                ' "Building".
                FigClose(FigOid, (PriOptRes.StringResult = "Building"))
            Next FigOid
            Trans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Builds a new entity of the chosen kind from each selected figure's vertex list, copies its
    ''' display properties with SetPropertiesFrom, and appends it to model space. Figures whose .NET
    ''' type already matches the target are skipped and left in place. The ids of converted
    ''' originals are collected and erased together at the end, but only when the DELOBJ system
    ''' variable is positive.
    ''' </summary>
    Public Sub Convert()
        '
        ' Command: PS_CONVERT
        '

        'Set command help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Select Figure Entities
        SupExtEditor.ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")

        'Set the selection filter
        Dim SFilCol As New List(Of TypedValue)
        SFilCol.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SFil As New SelectionFilter(SFilCol.ToArray)

        'Ask user to select objects
        Dim SSetR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SFil)
        If SSetR.Status <> PromptStatus.OK Then Exit Sub

        '< IDENTIFY FIGURES >

        'Determine list of entities from selection set
        Dim FigLst As New List(Of String)                                   'Make a list for entity types
        ' The selection is copied once into an ObjectIdCollection so the type-listing pass and the
        ' conversion pass walk the same ids in the same order.
        Dim SSetCol As New ObjectIdCollection(SSetR.Value.GetObjectIds)     'Convert SelectionSet to ObjectIdCollection
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction            'Begin transaction
            For Each Soid As ObjectId In SSetCol                            'For each entity in the selection set ...
                Dim Fig As Entity = DirectCast(Trans.GetObject(Soid, OpenMode.ForRead), Entity)        'AutoCAD figure entity pointer
                ' The full .NET type name of each figure is cut down by SplitLast and passed to
                ' CheckAdd, which builds the list of type names that is echoed to the user before
                ' the convert prompt.
                SupExtStrings.CheckAdd(FigLst, SupExtStrings.SplitLast(Fig.GetType.ToString, ""))    'String split, check for existence, and add to list
            Next Soid
            Trans.Commit()
        End Using

        'Display selected entity types
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Types: " & SupExtStrings.Joined(FigLst, ","), True)

        'Setup method
        Dim PriOptKwd As PromptKeywordOptions = _
            New PromptKeywordOptions(ControlChars.CrLf & "DS> Convert to ")
        PriOptKwd.Keywords.Add("2dPoly")
        PriOptKwd.Keywords.Add("3dPoly")
        PriOptKwd.Keywords.Add("Mline")
        PriOptKwd.Keywords.Add("Spline")
        ' The default target is always "2dPoly"; this command neither reads nor stores a registry
        ' value.
        PriOptKwd.Keywords.Default = "2dPoly"

        'Solicit input
        Dim PriOptRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(PriOptKwd)
        If PriOptRes.Status <> PromptStatus.OK Then Exit Sub

        'Convert figures
        Dim FigErsLst As New List(Of ObjectId)                                              'Figure erase list
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction      'Begin transaction
            ' Model space is opened for write because every converted figure is appended to it.
            Dim BdbRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            For Each SolId As ObjectId In SSetCol
                Dim FigEnt As Entity = DirectCast(Trans.GetObject(SolId, OpenMode.ForWrite), Entity)
                Dim VerLst As List(Of Vertex3d) = SupExtFigures.GetData(FigEnt)
                Dim Closed As Boolean = SupExtEntity.IsClosed(FigEnt)
                ' The keyword is upper-cased so it matches the upper-case case labels.
                Select Case PriOptRes.StringResult.ToUpper
                    Case "2DPOLY"
                        ' A lightweight polyline reports the .NET type name "Polyline" and an
                        ' old-style 2D polyline reports "Polyline2d", so this target skips
                        ' lightweight polylines but still converts old 2D polylines.
                        If FigEnt.GetType.Name.ToUpper <> "POLYLINE" Then
                            ' The vertex count is given as the initial capacity. The Using block
                            ' only disposes the managed wrapper after the polyline has been handed
                            ' to the database and the transaction.
                            Using Plin2d As New Polyline(VerLst.Count)                                          'Create an empty polyline
                                Plin2d.SetPropertiesFrom(FigEnt)                                                'Set similar properties as original figure
                                For I As Integer = 0 To VerLst.Count - 1                                        'Loop over all vertices
                                    ' Each vertex is flattened with To2D and keeps its bulge, so
                                    ' arc segments survive; start and end widths are set to zero.
                                    Plin2d.AddVertexAt(I, SupExtPoint3d.To2D(VerLst.Item(I).Point), VerLst.Item(I).Bulge, 0.0, 0.0)  'Add new vertex locations
                                Next I
                                ' The original's closed state is copied so a closed figure stays
                                ' closed.
                                Plin2d.Closed = Closed
                                ' Plinegen is turned on so the linetype pattern runs continuously
                                ' through the vertices.
                                Plin2d.Plinegen = True
                                BdbRec.AppendEntity(Plin2d)                                                     'Add polyline to model space
                                Trans.AddNewlyCreatedDBObject(Plin2d, True)                                     'Add to transaction
                            End Using
                            FigErsLst.Add(SolId)                                                                'Add to erase list
                        End If
                    Case "3DPOLY"
                        If FigEnt.GetType.Name.ToUpper <> "POLYLINE3D" Then
                            ' The 3D polyline is built from the vertex points with the original
                            ' closed state. SetData is applied only after the polyline is in the
                            ' database and the transaction, so the vertex data is written to a
                            ' database-resident entity.
                            Using Plin3d As New Polyline3d(Poly3dType.SimplePoly, Vertex3dList.ToCollection(VerLst), Closed)
                                Plin3d.SetPropertiesFrom(FigEnt)                                                'Set similar properties as original figure
                                BdbRec.AppendEntity(Plin3d)                                                     'Add line3d to model space
                                Trans.AddNewlyCreatedDBObject(Plin3d, True)                                     'Add to transaction
                                SupExtFigures.SetData(Plin3d, VerLst)
                            End Using
                            ' The original's id is queued for erasure only once its replacement
                            ' has been added.
                            FigErsLst.Add(SolId)
                        End If
                    Case "MLINE"
                        If FigEnt.GetType.Name.ToUpper <> "MLINE" Then
                            Using MlinLin As New Mline                                                          'Create mline
                                MlinLin.SetPropertiesFrom(FigEnt)                                               'Set similar properties as original figure
                                ' The multiline takes the drawing's current multiline style and
                                ' the CMLSCALE value, and its normal is the world Z axis.
                                MlinLin.Style = SupExtDatabase.ActDbs.CmlstyleID                                'Set style
                                MlinLin.Scale = CType(AcadApp.GetSystemVariable("CMLSCALE"), System.Double)     'Set scale
                                MlinLin.Normal = Vector3d.ZAxis                                                 'Set normal
                                For I As Integer = 0 To VerLst.Count - 1                                        'Loop over all vertices
                                    ' AppendSegment takes points only, so bulges from the source
                                    ' vertices are not carried into the multiline.
                                    MlinLin.AppendSegment(VerLst.Item(I).Point)                                 'Add new vertex locations
                                Next I
                                MlinLin.IsClosed = Closed                                                       'Set closure
                                BdbRec.AppendEntity(MlinLin)                                                    'Add mline to model space
                                Trans.AddNewlyCreatedDBObject(MlinLin, True)                                    'Add to transaction
                            End Using
                            FigErsLst.Add(SolId)
                        End If
                    Case "SPLINE"
                        If FigEnt.GetType.Name.ToUpper <> "SPLINE" Then
                            ' The spline is fitted through the vertex points with order 4 and a
                            ' fit tolerance of 0.0; bulges are not used.
                            Using SplinGen As New Spline(Vertex3dList.ToCollection(VerLst), 4, 0.0)             'Create spline
                                SplinGen.SetPropertiesFrom(FigEnt)                                              'Set similar properties as original figure
                                BdbRec.AppendEntity(SplinGen)                                                   'Add spline to model space
                                Trans.AddNewlyCreatedDBObject(SplinGen, True)                                   'Add to transaction
                            End Using
                            FigErsLst.Add(SolId)
                        End If
                End Select
            Next SolId

            'Erase old objects if enabled
            If (AcadApp.GetSystemVariable("DELOBJ") > 0) Then
                ' Erasing happens after every figure has been converted, in the same transaction,
                ' so either all originals are removed or, when DELOBJ is zero, all of them stay
                ' next to their replacements.
                SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, FigErsLst)
            End If

            'Commit transaction
            Trans.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Adds vertices along each figure at a target spacing while keeping its existing vertex
    ''' positions, and rewrites the figure from the merged list. Each position is keyed by its
    ''' distance along the curve in a SortedDictionary, which both puts the vertices in order along
    ''' the figure and drops new points that land exactly on a distance already present. New
    ''' Vertex3d objects are built from points alone, with no bulges copied.
    ''' </summary>
    Public Sub Densify()
        '
        ' Command: PS_DENSIFY
        '
        'Remove all segments from arcs

        'Set command help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' The warning is echoed before selection because rebuilding from points alone gives up the
        ' original bulge values.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Warning: Removes arc segments in selected figures !!!", True)

        '< SELECT FIGURE >

        'Select Figure Entities
        SupExtEditor.ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")

        'Set the selection filter
        Dim SFilCol As New List(Of TypedValue)
        SFilCol.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SFil As New SelectionFilter(SFilCol.ToArray)

        'Ask user to select objects
        Dim SSetR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SFil)
        If SSetR.Status <> PromptStatus.OK Then Exit Sub

        'Solicit input
        Dim TgtDisOpt As New PromptDistanceOptions(ControlChars.CrLf & "DS> Target Distance:")
        ' The default spacing comes from FigVtxDen/MeaDis, falling back to 10.0. GetDistance lets
        ' the user either type a value or pick two points.
        TgtDisOpt.DefaultValue = CDbl(SupExtRegistry.RegGetValue("ToolPac", "FigVtxDen", "MeaDis", 10.0))
        Dim TgtDisRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(TgtDisOpt)
        If TgtDisRes.Status <> PromptStatus.OK Then Exit Sub
        ' The spacing is stored only after a valid distance has been entered.
        SupExtRegistry.RegPutValue("ToolPac", "FigVtxDen", "MeaDis", TgtDisRes.Value)

        'Get the selection set contents
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction   'Begin transaction
            Dim BdbRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            For Each Soid As ObjectId In SSetR.Value.GetObjectIds
                ' The same id is opened twice: as a Curve for GetDistAtPoint queries, and as an
                ' Entity for write so SetData can rewrite it.
                Dim Crv As Curve = DirectCast(Soid.GetObject(OpenMode.ForRead), Curve)                   'Pointer to figure curve
                Dim FigEnt As Entity = DirectCast(Soid.GetObject(OpenMode.ForWrite), Entity)    'Pointer to figure entity

                Dim VerSort As New SortedDictionary(Of Double, Vertex3d)                        'Create an empty dictionary

                'Get the existing vertices and their locations on the curve
                For Each Ver As Vertex3d In SupExtFigures.GetData(FigEnt)
                    Dim DofP As Double = Crv.GetDistAtPoint(Ver.Point)
                    ' Existing vertices are added with Add, which raises an exception if two of
                    ' them sit at the same distance along the curve.
                    VerSort.Add(DofP, New Vertex3d(Ver.Point))
                Next Ver

                'Get the new vertices and their locations on the curve
                Dim Pnts As List(Of Point3d) = SupExtEntity.Points(FigEnt, TgtDisRes.Value)
                For Each Pnt As Point3d In Pnts
                    Dim DofP As Double = Crv.GetDistAtPoint(Pnt)
                    ' Only an exact key match is skipped, so a new point a tiny distance away from
                    ' an existing vertex still becomes a separate vertex.
                    If Not VerSort.ContainsKey(DofP) Then VerSort.Add(DofP, New Vertex3d(Pnt))
                Next Pnt

                'Set the modified vertex list
                Dim NewVerLst As New List(Of Vertex3d)(VerSort.Count)
                ' A SortedDictionary lists its keys in ascending order, so the rebuilt list runs
                ' from the start of the curve to its end. Existing vertices at 0 and 30 plus new
                ' points at 10, 20 and 30 give the order 0, 10, 20, 30, with the new 30 dropped.
                For Each KVP As KeyValuePair(Of Double, Vertex3d) In VerSort
                    NewVerLst.Add(KVP.Value)
                Next KVP

                SupExtFigures.SetData(FigEnt, NewVerLst)
            Next Soid

            Trans.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Sets or shifts the Z value of every vertex of each selected figure. "Flatten" puts every
    ''' vertex at the entered value, "Lower" subtracts it and "Raise" adds it. Only the elevations
    ''' are written back, through SetElevList; X and Y are rebuilt unchanged.
    ''' </summary>
    Public Sub Elevations()
        '
        ' Command: PS_ELEVATIONS
        '

        'Set command help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '< SELECT FIGURE >

        'Select Figure Entities
        SupExtEditor.ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")

        'Set the selection filter
        Dim SFilCol As New List(Of TypedValue)
        SFilCol.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SFil As New SelectionFilter(SFilCol.ToArray)

        'Ask user to select objects
        Dim SSetR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SFil)
        If SSetR.Status <> PromptStatus.OK Then Exit Sub

        'Solicit input
        Dim PrcKwd As PromptKeywordOptions =
            New PromptKeywordOptions(ControlChars.CrLf & "DS> Method:")
        PrcKwd.Keywords.Add("Flatten")
        PrcKwd.Keywords.Add("Lower")
        PrcKwd.Keywords.Add("Raise")
        ' The default method comes from FigElvOpt/PrcMth, falling back to "Flatten".
        PrcKwd.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "FigElvOpt", "PrcMth", "Flatten"))
        Dim PrcRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(PrcKwd)
        If PrcRes.Status <> PromptStatus.OK Then Exit Sub
        Dim ValOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Value:")
        ' Zero and negative values are accepted, so "Raise" with -2 moves vertices down by 2 and
        ' "Flatten" with 0 puts every vertex at zero.
        ValOpt.AllowZero = True
        ValOpt.AllowNegative = True
        ValOpt.AllowNone = True
        ValOpt.DefaultValue = False
        Dim ValRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(ValOpt)
        If ValRes.Status <> PromptStatus.OK Then Exit Sub
        ' The method is stored only after both the method and the value prompts have returned OK.
        SupExtRegistry.RegPutValue("ToolPac", "FigElvOpt", "PrcMth", PrcRes.StringResult)

        'Get the selection set contents
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction    'Begin transaction
            ' The model-space record is opened here, but this command appends no entities to it.
            Dim BdbRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            For Each FigId As ObjectId In SSetR.Value.GetObjectIds
                Dim FigEnt As Entity = DirectCast(Trans.GetObject(FigId, OpenMode.ForWrite), Entity)            'Pointer to figure entity
                Dim VerLst As List(Of Vertex3d) = SupExtFigures.GetData(FigEnt)                     'Make a list of vertex information
                Dim Elev As Double
                For Each Ver As Vertex3d In VerLst
                    ' Elev starts from the vertex's current Z so "Lower" and "Raise" shift
                    ' relative to it; "Flatten" replaces it outright. A vertex at Z 100 becomes
                    ' 102.5 with Raise 2.5, 97.5 with Lower 2.5, and 50 with Flatten 50.
                    Elev = Ver.Point.Z
                    Select Case PrcRes.StringResult
                        Case "Flatten"
                            Elev = ValRes.Value
                        Case "Lower"
                            Elev -= ValRes.Value
                        Case "Raise"
                            Elev += ValRes.Value
                    End Select
                    ' A new Point3d is assigned because Point3d values are replaced whole; only Z
                    ' changes here.
                    Ver.Point = New Point3d(Ver.Point.X, Ver.Point.Y, Elev)
                Next Ver
                ' Vertex3dList.Elevations reads the Z values back out of the updated list, and
                ' SetElevList applies them to the figure's vertices.
                SupExtFigures.SetElevList(FigEnt, Vertex3dList.Elevations(VerLst))
            Next FigId
            Trans.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Rewrites vertex elevations of one Line, Polyline3d or Spline, or reports its profile. Except
    ''' for "Report", the user picks a start and end vertex with endpoint snap forced on.
    ''' "Elevations" interpolates Z by distance between the picks, "proJect" takes Z from a 3D line
    ''' between them, "Grade" steps Z by a percent slope, and "Plane" takes Z from a user-defined
    ''' sloping plane. "Report" builds a station and elevation table instead of changing anything.
    ''' OSMODE, and OSNAPZ for "Plane", are restored before the command ends.
    ''' </summary>
    Public Sub Grade()
        '
        ' Command: PS_GRADE
        '

        'Set command help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '< INPUT FIGURE >

        'Ask user to select an entity
        Dim Sopt As New PromptEntityOptions(ControlChars.Lf & "DS> Select Figure:")
        Sopt.SetRejectMessage(ControlChars.Lf & "DS> Selection Error !")
        Sopt.AddAllowedClass(GetType(Line), True)
        Sopt.AddAllowedClass(GetType(Polyline3d), True)
        Sopt.AddAllowedClass(GetType(Spline), True)
        Dim Sres As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(Sopt)
        If Sres.Status <> PromptStatus.OK Then Exit Sub
        Dim Foid As ObjectId = Sres.ObjectId

        'Setup method
        Dim PriOptKwd As PromptKeywordOptions =
            New PromptKeywordOptions(ControlChars.CrLf & "DS> Method ")
        PriOptKwd.Keywords.Add("Elevations")
        PriOptKwd.Keywords.Add("Grade")
        PriOptKwd.Keywords.Add("Plane")
        PriOptKwd.Keywords.Add("proJect")
        PriOptKwd.Keywords.Add("Report")
        ' The default method comes from FigGrdElv/PrcMth, falling back to "Elevations", and is
        ' stored back once an OK answer is given.
        PriOptKwd.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "FigGrdElv", "PrcMth", "Elevations"))

        'Solicit input
        Dim PriOptRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(PriOptKwd)
        If PriOptRes.Status <> PromptStatus.OK Then Exit Sub
        SupExtRegistry.RegPutValue("ToolPac", "FigGrdElv", "PrcMth", PriOptRes.StringResult)

        'Get the current database
        Dim AcdDb As Database = CType(AcadApp.DocumentManager.MdiActiveDocument.Database, Database)
        Using AcdTrn As Transaction = AcdDb.TransactionManager.StartTransaction            'Begin transaction
            ' The figure is opened for write even for "Report", which only reads it.
            Dim Fignt As Entity = DirectCast(AcdTrn.GetObject(Foid, OpenMode.ForWrite), Entity)     'Pointer to figure entity
            Dim VerLst As List(Of Vertex3d) = SupExtFigures.GetData(Fignt)

            If PriOptRes.StringResult.ToUpper <> "REPORT" Then

                'Get and draw start and end picks
                Dim OsSav As Short = CShort(AcadApp.GetSystemVariable("OSMODE"))                        'Save the osnap setting
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Osnap set to EndPoint ...", True)
                ' OSMODE 1 is endpoint snap, so picks land on vertex positions that the later
                ' vertex lookups can match.
                AcadApp.SetSystemVariable("OSMODE", 1)
                Dim BegOpt As New PromptPointOptions(ControlChars.CrLf & "DS> Figure Start Point (Enter for Beginning):")
                BegOpt.AllowNone = True
                Dim BegRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(BegOpt)
                Dim FigBeg As Point3d                                                                       'Figure start point
                ' Any status other than OK, including Enter (allowed by AllowNone) or a cancel,
                ' falls back to the figure's first vertex.
                If BegRes.Status = PromptStatus.OK Then
                    FigBeg = BegRes.Value
                Else
                    FigBeg = VerLst.Item(0).Point
                End If
                ' Work continues only when the start point is valid; otherwise the command drops
                ' straight to restoring OSMODE.
                If SupExtPoint3d.IsValid(FigBeg) Then
                    SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, FigBeg, 10)
                    Dim EndOpt As New PromptPointOptions(ControlChars.CrLf & "DS> Figure Ending Point (Enter for Last):")
                    EndOpt.AllowNone = True
                    Dim EndRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(EndOpt)
                    Dim FigEnd As Point3d                                                                   'Figure end point
                    If EndRes.Status = PromptStatus.OK Then
                        FigEnd = EndRes.Value
                    Else
                        ' With no OK pick, the end defaults to the last vertex in the list.
                        FigEnd = VerLst.Item(VerLst.Count - 1).Point
                    End If
                    If SupExtPoint3d.IsValid(FigEnd) Then
                        SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, FigEnd, 10)
                        Dim BegPntOn As Boolean = False
                        Dim EndPntOn As Boolean = False
                        Dim PntLst As List(Of Point3d) = Vertex3dList.Points(VerLst)
                        ' Each vertex point is compared with both picks using FuzzEquals, so a
                        ' pick only near a vertex can still count.
                        For Each Pt As Point3d In PntLst
                            If SupExtPoint3d.FuzzEquals(Pt, FigBeg) Then BegPntOn = True
                            If SupExtPoint3d.FuzzEquals(Pt, FigEnd) Then EndPntOn = True
                        Next Pt

                        ' The methods run when at least one pick matched a vertex; the IndexOf
                        ' lookups in each method then decide whether both picks can be used.
                        If BegPntOn OrElse EndPntOn Then

                            Select Case PriOptRes.StringResult.ToUpper
                                ' "Elevations" and "proJect" share the two elevation prompts,
                                ' whose defaults are the Z values of the picked points.
                                Case "ELEVATIONS", "PROJECT"
                                    Dim BegElvOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Starting Elevation:")
                                    BegElvOpt.AllowNone = True
                                    BegElvOpt.DefaultValue = FigBeg.Z
                                    Dim BegElvRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(BegElvOpt)
                                    If BegElvRes.Status = PromptStatus.OK Then
                                        Dim EndElvOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Ending Elevation:")
                                        EndElvOpt.AllowNone = True
                                        EndElvOpt.DefaultValue = FigEnd.Z
                                        Dim EndElvRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(EndElvOpt)
                                        If EndElvRes.Status = PromptStatus.OK Then
                                            ' Both picks must be found in the vertex list by
                                            ' Vertex3dList.IndexOf; otherwise the message below is
                                            ' shown and nothing changes.
                                            Dim BegInd As Integer = Vertex3dList.IndexOf(VerLst, FigBeg)
                                            Dim EndInd As Integer = Vertex3dList.IndexOf(VerLst, FigEnd)
                                            If (BegInd > -1) And (EndInd > -1) Then
                                                ' The entered elevations are applied to the pick
                                                ' points first, so after any swap FigBeg and FigEnd
                                                ' still carry the elevations that belong to them.
                                                SupExtPoint3d.SetElevAbsolute(FigBeg, BegElvRes.Value)
                                                SupExtPoint3d.SetElevAbsolute(FigEnd, EndElvRes.Value)
                                                ' When the picks were made against the vertex order,
                                                ' points and indices are swapped together, so the
                                                ' loops below always run from the lower index to the
                                                ' higher one.
                                                If BegInd > EndInd Then
                                                    AppSupport.SwapWith(FigBeg, FigEnd)
                                                    AppSupport.SwapWith(BegInd, EndInd)
                                                End If
                                                If PriOptRes.StringResult.ToUpper = "ELEVATIONS" Then
                                                    ' The two end vertices get their target elevations
                                                    ' directly. When both picks are the same vertex the
                                                    ' loops do not run and the end elevation, set
                                                    ' second, wins.
                                                    SupExtPoint3d.SetElevAbsolute(VerLst.Item(BegInd).Point, FigBeg.Z)
                                                    SupExtPoint3d.SetElevAbsolute(VerLst.Item(EndInd).Point, FigEnd.Z)
                                                    ' Elevation is interpolated by distance along the
                                                    ' figure. With segments of 30 and 70 between the
                                                    ' picks, start Z 100 and end Z 110, TotLen is 100
                                                    ' and the middle vertex gets 100 + 10 × 30/100 =
                                                    ' 103. The loop stops before EndInd, so the end
                                                    ' vertex keeps the value set just above.
                                                    Dim dElv As Double = FigEnd.Z - FigBeg.Z
                                                    Dim TotLen As Double, NewElv As Double
                                                    Dim Ddis As Double, PrcPntDis As Double
                                                    For Ipnt As Integer = BegInd To EndInd - 1
                                                        ' Segment lengths are measured with each segment's
                                                        ' starting-vertex bulge, so arc segments are
                                                        ' measured as Distance computes them with that
                                                        ' bulge.
                                                        TotLen += SupGenMath.Distance(VerLst.Item(Ipnt).Point, VerLst.Item(Ipnt + 1).Point, VerLst.Item(Ipnt).Bulge)
                                                    Next Ipnt
                                                    Ddis = 0
                                                    For Ipnt As Integer = BegInd To EndInd - 1
                                                        ' Ddis is the distance travelled before the current
                                                        ' vertex, so the first vertex in the range gets a
                                                        ' fraction of 0 and keeps the start elevation.
                                                        PrcPntDis = Ddis / TotLen
                                                        NewElv = dElv * PrcPntDis
                                                        Dim VerElv As Double = FigBeg.Z + NewElv
                                                        SupExtPoint3d.SetElevAbsolute(VerLst.Item(Ipnt).Point, VerElv)
                                                        Ddis += SupGenMath.Distance(VerLst.Item(Ipnt).Point, VerLst.Item(Ipnt + 1).Point, VerLst.Item(Ipnt).Bulge)
                                                    Next Ipnt
                                                ElseIf PriOptRes.StringResult.ToUpper = "PROJECT" Then
                                                    ' A temporary Line from the start pick to the end
                                                    ' pick is used only for snapping. It is never added
                                                    ' to the database and is disposed by the Using
                                                    ' block.
                                                    Using Lin As New Line(FigBeg, FigEnd)
                                                        For Ipnt As Integer = BegInd To EndInd
                                                            ' Each vertex from the start index to the end index,
                                                            ' both included, takes the Z of the point that
                                                            ' SupExtLine.SnapPoint returns for it on that line.
                                                            Dim LinSnp As Point3d = SupExtLine.SnapPoint(Lin, VerLst.Item(Ipnt).Point)
                                                            SupExtPoint3d.SetElevAbsolute(VerLst.Item(Ipnt).Point, LinSnp.Z)
                                                        Next Ipnt
                                                    End Using
                                                End If
                                                ' Only the elevation list is written back, so vertex
                                                ' X, Y and bulges stay as they were.
                                                SupExtFigures.SetElevList(Fignt, Vertex3dList.Elevations(VerLst))
                                            Else
                                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> One or more picks were not on figure vertices !!!", True)
                                            End If
                                        End If
                                    End If
                                ' Sets elevations by a fixed percent slope from an entered start
                                ' elevation. The default slope is the rise between the picks
                                ' divided by the value Distance returns with False, times 100; a
                                ' rise of 2 over 50 gives 4.
                                Case "GRADE"
                                    Dim BegElvOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Starting Elevation:")
                                    BegElvOpt.AllowNone = True
                                    BegElvOpt.DefaultValue = FigBeg.Z
                                    Dim BegElvRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(BegElvOpt)
                                    If BegElvRes.Status = PromptStatus.OK Then
                                        Dim FigLen As Double = SupGenMath.Distance(FigBeg, FigEnd, False)
                                        Dim dElv As Double = FigEnd.Z - FigBeg.Z
                                        Dim DefSlope As Double = (dElv / FigLen) * 100
                                        Dim PrcSlpOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Percent Slope:")
                                        PrcSlpOpt.DefaultValue = DefSlope
                                        Dim PrcSlpRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PrcSlpOpt)
                                        If PrcSlpRes.Status = PromptStatus.OK Then
                                            Dim PrcSlp As Double = PrcSlpRes.Value
                                            Dim BegInd As Integer = Vertex3dList.IndexOf(VerLst, FigBeg)
                                            Dim EndInd As Integer = Vertex3dList.IndexOf(VerLst, FigEnd)
                                            If (BegInd > -1) And (EndInd > -1) Then
                                                Dim CurElv As Double = BegElvRes.Value
                                                ' Walking forward, each vertex takes the current
                                                ' elevation and the next one adds segment length ×
                                                ' slope / 100. Start 100, slope 2 and segments of 10
                                                ' and 25 give 100, 100.2 and 100.7.
                                                If BegInd < EndInd Then
                                                    For Ipnt As Integer = BegInd To EndInd
                                                        SupExtPoint3d.SetElevAbsolute(VerLst.Item(Ipnt).Point, CurElv)
                                                        If Ipnt < EndInd Then
                                                            Dim CurLen As Double = SupGenMath.Distance(VerLst.Item(Ipnt).Point, VerLst.Item(Ipnt + 1).Point, VerLst.Item(Ipnt).Bulge)
                                                            CurElv = CurElv + (CurLen * (PrcSlp / 100))
                                                        End If
                                                    Next Ipnt
                                                Else
                                                    ' When the end pick comes before the start pick the
                                                    ' walk runs backwards from the start. The bulge of
                                                    ' vertex Ipnt - 1 is used because a segment's bulge
                                                    ' is stored on its lower-index vertex.
                                                    For Ipnt As Integer = BegInd To EndInd Step -1
                                                        SupExtPoint3d.SetElevAbsolute(VerLst.Item(Ipnt).Point, CurElv)
                                                        If Ipnt > EndInd Then
                                                            Dim CurLen As Double = SupGenMath.Distance(VerLst.Item(Ipnt).Point, VerLst.Item(Ipnt - 1).Point, VerLst.Item(Ipnt - 1).Bulge)
                                                            CurElv = CurElv + (CurLen * (PrcSlp / 100))
                                                        End If
                                                    Next Ipnt
                                                End If
                                                ' The stepped elevations are written back once the
                                                ' walk has finished.
                                                SupExtFigures.SetElevList(Fignt, Vertex3dList.Elevations(VerLst))
                                            Else
                                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> One or more picks were not on figure vertices !!!", True)
                                            End If
                                        End If
                                    End If
                                ' Takes elevations from a plane given by a start point, a
                                ' direction point and a percent slope. Every vertex between the
                                ' two figure picks gets the Z where a vertical ray through it
                                ' meets that plane.
                                Case "PLANE"
                                    Dim OsNpz As Short = CShort(AcadApp.GetSystemVariable("OSNAPZ"))
                                    ' With OSNAPZ at 1 snapped points take the current elevation,
                                    ' so it is set to 0 to keep the picked Z; the saved value is
                                    ' restored after the plane work.
                                    If OsNpz = 1 Then
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> OSNAPZ set to 0 (Use Z-value of picked point) ...", True)
                                        AcadApp.SetSystemVariable("OSNAPZ", 0)
                                    End If
                                    Dim StrPntOpt As New PromptPointOptions(ControlChars.CrLf & "DS> Plane Start:")
                                    Dim StrPntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(StrPntOpt)
                                    If StrPntRes.Status = PromptStatus.OK Then
                                        SupExtEditor.DrawSquare(SupExtEditor.ActEdt, StrPntRes.Value, 10)
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "", True)
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Plane Start Elevation: " & StrPntRes.Value.Z.ToString("0.000"), True)
                                        Dim EndPntOpt As New PromptPointOptions(ControlChars.CrLf & "DS> Plane Direction:")
                                        EndPntOpt.UseBasePoint = True
                                        EndPntOpt.BasePoint = StrPntRes.Value
                                        Dim EndPntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(EndPntOpt)
                                        If EndPntRes.Status = PromptStatus.OK Then
                                            SupExtEditor.DrawSquare(SupExtEditor.ActEdt, EndPntRes.Value, 10)
                                            Dim FigBeg2 As Point3d = StrPntRes.Value
                                            Dim FigEnd2 As Point3d = EndPntRes.Value
                                            Dim PlnLen As Double = SupGenMath.Distance(FigBeg2, FigEnd2, False)
                                            Dim dElv As Double = FigEnd2.Z - FigBeg2.Z
                                            ' The default slope is the rise between the two plane
                                            ' picks divided by their distance, times 100.
                                            Dim DefSlope As Double = (dElv / PlnLen) * 100
                                            Dim PrcSlpOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Percent Slope:")
                                            PrcSlpOpt.DefaultValue = DefSlope
                                            Dim PrcSlpRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PrcSlpOpt)
                                            If PrcSlpRes.Status = PromptStatus.OK Then
                                                Dim PrcSlp As Double = PrcSlpRes.Value
                                                ' The direction point's Z is replaced so the plane
                                                ' follows the entered slope. A distance of 40 at 5%
                                                ' from a start Z of 100 puts the direction point at
                                                ' 102.
                                                SupExtPoint3d.SetElevAbsolute(FigEnd2, FigBeg2.Z + (PlnLen * (PrcSlp / 100)))
                                                Dim PlnDir As Double = SupGenMath.Azimuth(FigBeg2, FigEnd2)
                                                ' Two points half the plane length to each side of
                                                ' the direction point, at azimuth plus 270 and plus
                                                ' 90 and at its new elevation, give the plane a
                                                ' level edge across the direction. Together with the
                                                ' start point they fix the plane.
                                                Dim PlnFp1 As Point3d = SupGenMath.PntPolar(FigEnd2, PlnDir + 270, PlnLen * 0.5, FigEnd2.Z)
                                                Dim PlnFp2 As Point3d = SupGenMath.PntPolar(FigEnd2, PlnDir + 90, PlnLen * 0.5, FigEnd2.Z)
                                                ' The vertex range comes from the earlier figure
                                                ' picks, FigBeg and FigEnd, not from the plane
                                                ' picks.
                                                Dim BegInd As Integer = Vertex3dList.IndexOf(VerLst, FigBeg)
                                                Dim EndInd As Integer = Vertex3dList.IndexOf(VerLst, FigEnd)
                                                If (BegInd > -1) And (EndInd > -1) Then
                                                    If BegInd > EndInd Then
                                                        AppSupport.SwapWith(FigBeg, FigEnd)
                                                        AppSupport.SwapWith(BegInd, EndInd)
                                                    End If
                                                    For Ipnt As Integer = BegInd To EndInd
                                                        Dim VerLoc As Point3d = VerLst.Item(Ipnt).Point
                                                        ' The two points at the vertex's X and Y only set up
                                                        ' a vertical line; their Z values of 32000 and 30000
                                                        ' just give it a direction.
                                                        Dim RayBeg As New Point3d(VerLoc.X, VerLoc.Y, 32000.0)
                                                        Dim RayEnd As New Point3d(VerLoc.X, VerLoc.Y, 30000.0)
                                                        ' VerLoc is passed as the output argument, and its Z
                                                        ' after the call is what the vertex receives.
                                                        SupGenMath.RayPlaneIntersect(RayBeg, RayEnd, FigBeg2, PlnFp1, PlnFp2, VerLoc)
                                                        SupExtPoint3d.SetElevAbsolute(VerLst.Item(Ipnt).Point, VerLoc.Z)
                                                    Next
                                                    SupExtFigures.SetElevList(Fignt, Vertex3dList.Elevations(VerLst))
                                                Else
                                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> One or more picks were not on figure vertices !!!", True)
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' OSNAPZ is put back to the value saved before the plane
                                    ' picks, whether or not they succeeded.
                                    AcadApp.SetSystemVariable("OSNAPZ", OsNpz)
                            End Select

                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> One or more picked points are not vertices of selected figure !!!", True)
                        End If
                    End If
                End If

                'Erase osnap point markers
                AcadApp.SetSystemVariable("OSMODE", OsSav)
                ' The triangle and square markers drawn during the picks are cleared after the
                ' osnap setting has been restored.
                SupExtEditor.DrawClear(SupExtEditor.ActEdt)

            Else

                ' For "Report" the profile is laid out in a DataGridView that is never shown in a
                ' form; PromptOutput receives the filled grid. Vertex rows carry station and
                ' elevation, and between each pair of vertices a segment row carries slope, grade,
                ' ratio and distances; shading marks the cells each kind of row leaves empty.
                Using Dgv As New System.Windows.Forms.DataGridView

                    Dgv.AllowUserToAddRows = False
                    Dgv.RowHeadersVisible = False
                    Dgv.Columns.Add("COL001", "Station")
                    Dgv.Columns.Add("COL002", "Elevation")
                    Dgv.Columns.Add("COL003", "Grade")
                    Dgv.Columns.Add("COL004", "Slope")
                    Dgv.Columns.Add("COL005", "Ratio")
                    Dgv.Columns.Add("COL006", "H-Dist")
                    Dgv.Columns.Add("COL007", "V-Dist")
                    Dgv.Columns.Add("COL008", "S-Dist")
                    Dim VerNum As Integer = 0
                    ' Elv0 and Hdis0 hold the previous vertex's elevation and station, and Sta1
                    ' accumulates the running station; all three carry over from one pass of the
                    ' loop to the next.
                    Dim Elv0 As Double, Sta1 As Double, Hdis0 As Double
                    For I As Integer = 0 To VerLst.Count - 1

                        Dim Elv1 As Double = VerLst(I).Point.Z
                        Dim Hdis1 As Double, Vdis1 As Double, HypLen As Double
                        Dim Slope1 As Double, Grade1 As Double, Ratio As Double
                        Dim Station As String, Elevation As String
                        Dim Slope As String, GradeTxt As String, Ratio1 As String
                        Dim Hdist As String, Vdist As String, Shyp As String

                        'General
                        If VerNum > 0 Then

                            ' Station grows by each segment's distance, worked out with the bulge
                            ' of the segment's starting vertex.
                            Sta1 += SupGenMath.Distance(VerLst(I - 1).Point, VerLst(I).Point, VerLst(I - 1).Bulge)
                            ' Because Hdis0 holds the previous station, Hdis1 is the length of the
                            ' current segment.
                            Hdis1 = Sta1 - Hdis0
                            Vdis1 = Elv1 - Elv0
                            ' For H 50 and V 2: the hypotenuse is 50.040, the slope is 4.0%, the
                            ' grade is atan(0.04), about 2.29°, and the ratio is 50/2, shown as
                            ' 25:1.
                            HypLen = Math.Sqrt((Hdis1 ^ 2) + (Vdis1 ^ 2))
                            ' IIf evaluates both of its value arguments, so the division runs even
                            ' when Hdis1 is zero; Double division by zero gives Infinity or NaN
                            ' without an exception, and the guarded arm then selects 0.
                            Slope1 = IIf((Hdis1 > 0.0), (Vdis1 / Hdis1) * 100, 0)           'The % rise or fall (rise / run).
                            Grade1 = IIf((Hdis1 > 0.0), SupGenConvert.Rad2Deg(Math.Atan(Vdis1 / Hdis1)), 0)  'Get the inscribed angle of the rise and fall (tangent of a right triangle)
                            Ratio = IIf(Vdis1 <> 0, Math.Abs(Hdis1) / Math.Abs(Vdis1), 0)                 'Get the slope ratio (run / rise)
                            Slope = Format(Slope1, "0.0") & "%"
                            GradeTxt = Format(Grade1, "0.00") & "°"
                            ' Ratios of 9999 or more are shown as "INF:1"; a level segment, where
                            ' Vdis1 is 0, gets a ratio of 0 and prints "0:1".
                            Ratio1 = IIf((Ratio < 9999.0), Format(Ratio, "0") & ":1", "INF:1")
                            Hdist = Format(Hdis1, "0.00")
                            Vdist = Format(Vdis1, "0.00")
                            Shyp = Format(HypLen, "0.000")

                            'Populate the grid row
                            Dgv.Rows.Add("", "", Slope, GradeTxt, Ratio1, Hdist, Vdist, Shyp, "")
                            ' On segment rows the Station and Elevation cells are empty and
                            ' shaded.
                            Dgv.Item(0, Dgv.Rows.Count - 1).Style.BackColor = System.Drawing.Color.Gainsboro
                            Dgv.Item(1, Dgv.Rows.Count - 1).Style.BackColor = System.Drawing.Color.Gainsboro

                        End If

                        Station = Format(Sta1, "0.00")
                        ' The "##,###.000" pattern groups thousands and keeps three decimals, so
                        ' 12345.6 prints as "12,345.600".
                        Elevation = Format(Elv1, "##,###.000")

                        'Populate the grid row
                        Dgv.Rows.Add(Station, Elevation, "", "", "", "", "", "")
                        ' On vertex rows the six measurement columns, indexes 2 to 7, are empty
                        ' and shaded.
                        For Icol As Integer = 2 To 7
                            Dgv.Item(Icol, Dgv.Rows.Count - 1).Style.BackColor = System.Drawing.Color.Gainsboro
                        Next

                        ' The current station and elevation become the reference for the next
                        ' segment row.
                        Hdis0 = Sta1
                        Elv0 = Elv1
                        VerNum += 1

                    Next I

                    ' The grid is handed over while the Using block still holds it; it is disposed
                    ' when the block ends.
                    SupExtDataGrid.PromptOutput(Dgv)

                End Using

            End If

            ' The transaction is committed on both the editing and the report paths.
            AcdTrn.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Marks locations derived from the selected figures, using one of several methods, and shows
    ''' them with the stored symbol. The symbol type and size are read from the registry before
    ''' selection. The "Type" keyword only changes and saves these settings and marks nothing. Dot,
    ''' Square and Triangle are screen-only markers, while Point adds DBPoint entities to model
    ''' space that stay in the drawing.
    ''' </summary>
    Public Sub Mark()
        '
        ' Command: PS_MARK
        '

        'Clear selection set and prompts
        SupExtEditor.DrawClear(SupExtEditor.ActEdt)
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Get symbol type and size
        Dim SymTyp As String = CStr(SupExtRegistry.RegGetValue("ToolPac", "FigMrkTmp", "SymTyp", "Point"))
        ' The stored symbol size defaults to 10 and is used for arrows as well as for Dot, Square
        ' and Triangle.
        Dim SymSiz As Integer = CInt(SupExtRegistry.RegGetValue("ToolPac", "FigMrkTmp", "SymSiz", 10))

        'Select Figure Entities
        SupExtEditor.ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")

        'Set the selection filter
        Dim SFilCol As New List(Of TypedValue)
        SFilCol.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SFil As New SelectionFilter(SFilCol.ToArray)

        'Ask user to select objects
        Dim SSetR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SFil)
        If SSetR.Status <> PromptStatus.OK Then Exit Sub

        '< Solicit Input >

        'Solicit method
        Dim PrcKwd As PromptKeywordOptions =
            New PromptKeywordOptions(ControlChars.CrLf & "DS> Method:")
        PrcKwd.Keywords.Add("Centroids")
        PrcKwd.Keywords.Add("coMmon")
        PrcKwd.Keywords.Add("Elevation")
        PrcKwd.Keywords.Add("Origin")
        PrcKwd.Keywords.Add("Surface")
        PrcKwd.Keywords.Add("Type")
        PrcKwd.Keywords.Add("Vertices")
        ' The default method comes from FigMrkTmp/PrcMth, falling back to "Vertices", and is saved
        ' for every method except "Type".
        PrcKwd.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "FigMrkTmp", "PrcMth", "Vertices"))
        Dim PrcRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(PrcKwd)
        If (PrcRes.Status <> PromptStatus.OK) AndAlso (PrcRes.Status <> PromptStatus.Keyword) Then Exit Sub

        'Solicit symbol type and size
        If PrcRes.StringResult = "Type" Then
            ' "Point" needs no size and is saved at once. Any other symbol asks for an integer
            ' size, and both type and size are saved only when that prompt returns OK.
            Dim SymKwd As PromptKeywordOptions =
                New PromptKeywordOptions(ControlChars.CrLf & "DS> Symbol:")
            SymKwd.Keywords.Add("Dot")
            SymKwd.Keywords.Add("Point")
            SymKwd.Keywords.Add("Square")
            SymKwd.Keywords.Add("Triangle")
            SymKwd.Keywords.Default = SymTyp
            Dim SymRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(SymKwd)
            If SymRes.Status = PromptStatus.OK Then
                If SymRes.StringResult = "Point" Then
                    SupExtRegistry.RegPutValue("ToolPac", "FigMrkTmp", "SymTyp", "Point")
                Else
                    Dim SizOpt As New PromptIntegerOptions(ControlChars.CrLf & "DS> Size:")
                    SizOpt.DefaultValue = SymSiz
                    Dim SizRes As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(SizOpt)
                    If SizRes.Status = PromptStatus.OK Then
                        SupExtRegistry.RegPutValue("ToolPac", "FigMrkTmp", "SymTyp", SymRes.StringResult)
                        SupExtRegistry.RegPutValue("ToolPac", "FigMrkTmp", "SymSiz", SizRes.Value)
                        SymTyp = SymRes.StringResult
                        SymSiz = SizRes.Value
                    End If
                End If
            End If

        Else

            'Save the method
            SupExtRegistry.RegPutValue("ToolPac", "FigMrkTmp", "PrcMth", PrcRes.StringResult)

            'Process points
            Dim Plst As New List(Of Point3d)
            ' Origin arrows are kept as segments separate from the plain point list, because they
            ' are drawn with a direction rather than as symbols.
            Dim SegLst As New List(Of Segment)
            ' This transaction is only read from and is disposed without a commit, which aborts
            ' it; nothing is lost because no object is changed inside it.
            Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Select Case PrcRes.StringResult
                    Case "Centroids"
                        For Each Soid As ObjectId In SSetR.Value.GetObjectIds
                            Dim ent As Entity = DirectCast(Trans.GetObject(Soid, OpenMode.ForRead), Entity) 'Pointer to selected figure
                            ' One centroid per figure, from its vertex points, using the
                            ' AlwaysInside method.
                            Plst.Add(SupExtPoint3d.Centroid(Vertex3dList.Points(SupExtFigures.GetData(ent)), SupExtPoint3d.CentroidMethod.AlwaysInside))
                        Next Soid
                    ' Gathers every vertex point of every selected figure, sorts them with
                    ' Point3dByXY, then scans for runs of points whose X and Y are exactly equal;
                    ' Z is ignored. One point is output for each run of two or more. Sorted points
                    ' A, A, B, C, C, C give A and C. Repeats within a single figure count as well.
                    Case "coMmon"
                        Dim TmpLst As New List(Of Point3d)
                        For Each Soid As ObjectId In SSetR.Value.GetObjectIds
                            Dim ent As Entity = DirectCast(Trans.GetObject(Soid, OpenMode.ForRead), Entity)     'Pointer to selected figure
                            TmpLst.AddRange(Vertex3dList.Points(SupExtFigures.GetData(ent)))
                        Next Soid
                        TmpLst.Sort(AddressOf SupExtPoint3d.Point3dByXY)
                        Dim BegInd As Integer = 0
                        Dim StrInd As Integer = 0
                        For Ind As Integer = 1 To TmpLst.Count - 1
                            Dim Dup As Boolean = False
                            ' StrInd marks the first point of the current run and BegInd counts
                            ' how many more points matched it.
                            If (TmpLst.Item(Ind).X = TmpLst.Item(StrInd).X) AndAlso (TmpLst.Item(Ind).Y = TmpLst.Item(StrInd).Y) Then Dup = True
                            If Dup Then
                                BegInd += 1
                            Else
                                ' When a run ends, its first point is kept only if at least one
                                ' other point matched it.
                                If BegInd > 0 Then Plst.Add(TmpLst.Item(StrInd))
                                StrInd = Ind
                                BegInd = 0
                            End If
                        Next Ind
                        ' The final run is checked after the loop, because no differing point
                        ' follows it to close it.
                        If BegInd > 0 Then Plst.Add(TmpLst.Item(StrInd))
                    ' Uses the same crossing search as the Elevation break option: closed figures
                    ' gain their closing segment, flat figures are skipped, and each segment whose
                    ' end Zs span the entered elevation gives one marked point.
                    Case "Elevation"
                        Dim ElevOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Elevation:")
                        Dim ElevGet As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(ElevOpt)
                        ' Exit Select leaves the method without collecting points when the
                        ' elevation prompt is cancelled.
                        If ElevGet.Status <> PromptStatus.OK Then Exit Select
                        Dim ElevVal As Double = ElevGet.Value
                        For Each Soid As ObjectId In SSetR.Value.GetObjectIds
                            Dim Ent As Entity = DirectCast(Trans.GetObject(Soid, OpenMode.ForRead), Entity)
                            Dim PntLst As List(Of Point3d) = Vertex3dList.Points(SupExtFigures.GetData(Ent))
                            If Not SupExtPoint3d.IsFlat(PntLst, -1) Then
                                If SupExtEntity.IsClosed(Ent) Then PntLst.Add(PntLst.Item(0))                             'Add closure point (closed figures)
                                For Vertex As Integer = 0 To PntLst.Count - 2                                               'For each vertex in point.list (minus last one) ...
                                    Dim Sts As Point3d = PntLst.Item(Vertex + 0)                                            'Beginning point of current segment
                                    Dim St2 As Point3d = PntLst.Item(Vertex + 1)                                            'Ending point of current segment
                                    If SupGenDouble.Between(ElevVal, Sts.Z, St2.Z) Then
                                        Dim iLen As Double = SupExtPoint3d.DistOnLine(Sts, St2, ElevVal)            'Get distance on segment at elevation
                                        Plst.Add(SupGenMath.PntOnLine(Sts, St2, iLen))                                      'Get point on segment at length
                                    End If
                                Next Vertex
                            End If
                        Next Soid
                    Case "Origin"
                        For Each Soid As ObjectId In SSetR.Value.GetObjectIds
                            Dim Ent As Entity = DirectCast(Trans.GetObject(Soid, OpenMode.ForRead), Entity)     'Pointer to selected figure
                            ' Nothing passed as a Double becomes 0.0 in Visual Basic; the first
                            ' two returned points define an arrow at the figure's start pointing
                            ' along its first segment.
                            Dim Pts As List(Of Point3d) = SupExtEntity.Points(Ent, Nothing)
                            ' Item(1) requires the returned list to hold at least two points.
                            SegLst.Add(New Segment(Pts.Item(0), Pts.Item(1)))                                   'Add a new segment (vertical arrow)
                        Next Soid
                    Case "Surface"
                        Dim PriNam As String = Surfaces.EditorSelect
                        ' Without a valid surface name no points are collected.
                        If Not SupExtStrings.IsValid(PriNam) Then Exit Select
                        For Each Soid As ObjectId In SSetR.Value.GetObjectIds
                            'Get Point List
                            Dim Ent As Entity = DirectCast(Soid.GetObject(OpenMode.ForRead), Entity)               'Pointer to figure Autodesk entity
                            Dim VerLst As List(Of Vertex3d) = SupExtFigures.GetData(Ent)                          'Create Vertex3dList
                            Dim PntLst As List(Of Point3d) = Vertex3dList.Points(VerLst)                          'Create Point3d List
                            For Vertex As Integer = 0 To PntLst.Count - 2                                            'Fetch points from each run.list entry
                                Dim Sts As Point3d = PntLst.Item(Vertex + 0)                                         'From point 
                                Dim St2 As Point3d = PntLst.Item(Vertex + 1)                                         'To point
                                'Set over dummy point at same location if not above surface
                                Dim SrfPnt As Point3d = Surfaces.Intersection(PriNam, Sts, St2)                         'Get intersection of line with surface
                                If SupExtPoint3d.IsValid(SrfPnt) Then Plst.Add(SrfPnt)
                            Next Vertex
                        Next Soid
                    Case "Vertices"
                        For Each Soid As ObjectId In SSetR.Value.GetObjectIds
                            Dim Ent As Entity = DirectCast(Trans.GetObject(Soid, OpenMode.ForRead), Entity)     'Pointer to selected figure
                            ' Every vertex point of every figure is marked, so shared vertices get
                            ' one marker per figure.
                            Plst.AddRange(Vertex3dList.Points(SupExtFigures.GetData(Ent)))
                        Next Soid
                End Select
            End Using

            'Draw the markers on the screen
            If SegLst.Count > 0 Then
                ' Arrows are drawn whatever symbol type is stored, using the stored size.
                For Each Sg As Segment In SegLst
                    SupExtEditor.DrawArrow(SupExtEditor.ActEdt, Sg.BegPnt, SupGenMath.Azimuth(Sg.BegPnt, Sg.EndPnt), SymSiz)
                Next Sg
            End If

            If Plst.Count > 0 Then
                ' The stored symbol type decides the drawing; a stored value other than these four
                ' draws nothing.
                Select Case SymTyp
                    Case "Dot"
                        For Each Pnt As Point3d In Plst
                            SupExtEditor.DrawDot(SupExtEditor.ActEdt, Pnt, SymSiz)
                        Next Pnt
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Use the REGENALL command to remove markers.", True)
                    Case "Point"
                        ' A new transaction is started because the one used for gathering points
                        ' has already ended; the DBPoints stay in model space once it commits.
                        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim BdbRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)         'Get the model space block table record
                            For Each Pnt As Point3d In Plst
                                Dim DbPnt As New DBPoint(Pnt)                                   'Create a point database entity
                                ' SetDatabaseDefaults gives each new point the drawing's current
                                ' layer, color and other defaults.
                                DbPnt.SetDatabaseDefaults()
                                BdbRec.AppendEntity(DbPnt)                                      'Add point to model space
                                Trans.AddNewlyCreatedDBObject(DbPnt, True)                      'Add to transaction
                            Next Pnt
                            Trans.Commit()
                        End Using
                    Case "Square"
                        For Each Pnt As Point3d In Plst
                            SupExtEditor.DrawSquare(SupExtEditor.ActEdt, Pnt, SymSiz)
                        Next Pnt
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Use the REGENALL command to remove markers.", True)
                    Case "Triangle"
                        For Each Pnt As Point3d In Plst
                            SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, Pnt, SymSiz)
                        Next Pnt
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Use the REGENALL command to remove markers.", True)
                End Select
            End If

        End If

    End Sub

    ''' <summary>
    ''' Creates offset copies of each selected figure through SupExtCurve.Offsets, using a
    ''' horizontal and a vertical distance and a flow direction. "Both" calls Offsets twice, with
    ''' "N" and then "R", while a single direction passes the whole keyword. All ids returned are
    ''' gathered into one list.
    ''' </summary>
    Public Sub Offsets()
        '
        ' Command: PS_OFFSET
        '
        'Set command help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Select Figure Entities
        SupExtEditor.ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")

        'Set the selection filter
        Dim SFilCol As New List(Of TypedValue)
        SFilCol.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SFil As New SelectionFilter(SFilCol.ToArray)

        'Ask user to select objects
        Dim SSetR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SFil)
        If SSetR.Status <> PromptStatus.OK Then Exit Sub

        'Solicit input
        Dim HorDisOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Horizontal Distance:")
        ' The horizontal distance defaults to the stored FigDrwOfs/HorDis value, falling back to
        ' 10.0.
        HorDisOpt.DefaultValue = CDbl(SupExtRegistry.RegGetValue("ToolPac", "FigDrwOfs", "HorDis", 10.0))
        Dim HorDisRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(HorDisOpt)
        If HorDisRes.Status <> PromptStatus.OK Then Exit Sub

        Dim VerDisOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Vertical Distance:")
        ' The vertical distance defaults to the stored FigDrwOfs/VerDis value, falling back to
        ' 0.0.
        VerDisOpt.DefaultValue = CDbl(SupExtRegistry.RegGetValue("ToolPac", "FigDrwOfs", "VerDis", 0.0))
        Dim VerDisRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(VerDisOpt)
        If VerDisRes.Status <> PromptStatus.OK Then Exit Sub

        Dim FloDirKwd As New PromptKeywordOptions(ControlChars.CrLf & "DS> Flow Direction:")
        FloDirKwd.Keywords.Add("Both")
        FloDirKwd.Keywords.Add("Normal")
        FloDirKwd.Keywords.Add("Reversed")
        FloDirKwd.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "FigDrwOfs", "FloDir", "Normal"))
        Dim FloDirRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(FloDirKwd)
        If FloDirRes.Status <> PromptStatus.OK Then Exit Sub

        'Save Registry Settings
        Dim OsfLst As New List(Of ObjectId)
        ' All three settings are saved together, only after every prompt has returned OK.
        SupExtRegistry.RegPutValue("ToolPac", "FigDrwOfs", "FloDir", FloDirRes.StringResult)
        SupExtRegistry.RegPutValue("ToolPac", "FigDrwOfs", "HorDis", HorDisRes.Value)
        SupExtRegistry.RegPutValue("ToolPac", "FigDrwOfs", "VerDis", VerDisRes.Value)

        'Get the selection set contents
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            For Each SobjId As ObjectId In SSetR.Value.GetObjectIds     'Loop over each selected object
                ' Each figure is opened for read as a Curve; the copies are made by
                ' SupExtCurve.Offsets inside this transaction.
                Dim Crv As Curve = DirectCast(SobjId.GetObject(OpenMode.ForRead), Curve)             'Pointer to figure curve entity 
                If FloDirRes.StringResult = "Both" Then
                    OsfLst.AddRange(SupExtCurve.Offsets(Crv, "N", HorDisRes.Value, VerDisRes.Value))
                    OsfLst.AddRange(SupExtCurve.Offsets(Crv, "R", HorDisRes.Value, VerDisRes.Value))
                Else
                    OsfLst.AddRange(SupExtCurve.Offsets(Crv, FloDirRes.StringResult, HorDisRes.Value, VerDisRes.Value))
                End If
            Next SobjId
            Trans.Commit()

        End Using          'End figure copy

    End Sub

    ''' <summary>
    ''' Makes a picked vertex the first vertex of one closed figure. Open figures are refused with a
    ''' message. Endpoint snap is forced on for the pick so the point can match a vertex exactly,
    ''' and the old OSMODE is restored afterwards.
    ''' </summary>
    Public Sub Origin()
        '
        ' Command: PS_ORIGIN
        '
        Dim PrmOpt As PromptEntityOptions
        Dim PrmRes As PromptEntityResult
        Dim AcdDb As Database
        Dim ObjEnt As Entity
        Dim PprKvp As PromptPointResult
        Dim Osv As Short

        'Clean up
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Ask user to select an entity
        PrmOpt = New PromptEntityOptions(ControlChars.Lf & "DS> Select Figure:")
        Dim Filter As New List(Of TypedValue)
        Filter.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        PrmRes = SupExtEditor.ActEdt.GetEntity(PrmOpt)
        If PrmRes.Status = PromptStatus.OK Then     'User selection OK ...
            AcdDb = CType(AcadApp.DocumentManager.MdiActiveDocument.Database, Database)
            Using AcdTrn As Transaction = AcdDb.TransactionManager.StartTransaction()                       'Begin transaction
                ' The figure is opened for write here, and FigOrigin opens the same id again
                ' inside the same transaction to rewrite it.
                ObjEnt = DirectCast(PrmRes.ObjectId.GetObject(OpenMode.ForWrite), Entity)                   'Pointer to figure entity
                If SupExtEntity.IsClosed(ObjEnt) Then
                    Osv = CShort(AcadApp.GetSystemVariable("OSMODE"))                                       'Save the osnap setting
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Osnap set to EndPoint ...", True)
                    ' OSMODE 1 (endpoint snap) is needed because FigOrigin only accepts a point
                    ' that equals a vertex location.
                    AcadApp.SetSystemVariable("OSMODE", 1)
                    PprKvp = SupExtEditor.ActEdt.GetPoint(New PromptPointOptions(ControlChars.CrLf & "DS> Pick New Origin Point:"))
                    ' A cancelled pick leaves the figure unchanged, but osnap is still restored
                    ' and the transaction committed.
                    If PprKvp.Status = PromptStatus.OK Then FigOrigin(PrmRes.ObjectId, PprKvp.Value)
                    AcadApp.SetSystemVariable("OSMODE", Osv)
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Figure is Not Closed !!!", True)
                End If
                AcdTrn.Commit()
            End Using

        End If
    End Sub

    ''' <summary>
    ''' Lists the vertices of each selected figure in a grid: a row with the figure's handle string,
    ''' then one row per vertex with Northing as Y, Easting as X and the elevation. After a vertex
    ''' that carries a bulge, a radius row is inserted before the next vertex row.
    ''' </summary>
    Public Sub Output()
        '
        ' Command: PS_OUTPUT
        '
        'Set command help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Select Figure Entities
        SupExtEditor.ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")

        'Set the selection filter
        Dim SFilCol As New List(Of TypedValue)
        SFilCol.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SFil As New SelectionFilter(SFilCol.ToArray)

        'Ask user to select objects
        Dim SSetR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SFil)
        If SSetR.Status <> PromptStatus.OK Then Exit Sub

        'Get the selection set contents
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Using Dgv As New System.Windows.Forms.DataGridView

                Dgv.AllowUserToAddRows = False
                Dgv.RowHeadersVisible = False
                Dgv.Columns.Add("COL001", "Name")
                Dgv.Columns.Add("COL002", "Northing")
                Dgv.Columns.Add("COL003", "Easting")
                Dgv.Columns.Add("COL004", "Elevation")
                Dgv.Columns.Add("COL005", "Radius")
                Dim FigNam As String

                'Loop over each selected object
                Dim FigEnt As Entity
                For Each SobjId As ObjectId In SSetR.Value.GetObjectIds
                    FigEnt = DirectCast(Trans.GetObject(SobjId, OpenMode.ForRead), Entity)          'Pointer to figure entity 
                    Dim VerLst As List(Of Vertex3d) = SupExtFigures.GetData(FigEnt)
                    FigNam = SupExtObjectId.HandleString(FigEnt.ObjectId)  'Get the figure name
                    ' The figure-name row holds only the handle string and leaves the coordinate
                    ' columns empty.
                    Dgv.Rows.Add(FigNam, "", "", "", "")                                            'Add new grid row figure name
                    ' Bul0 and Pnt0 hold the previous vertex, because a bulge describes the
                    ' segment that starts at its vertex.
                    Dim Bul0 As Double = 0.0
                    Dim Pnt0 As New Point3d
                    For I As Integer = 0 To VerLst.Count - 1
                        Dim Rad As Double, HypLen As Double
                        Dim Ver As Vertex3d = VerLst(I)
                        If (I > 0) AndAlso (Bul0 <> 0.0) Then
                            HypLen = SupGenMath.Distance(Pnt0, Ver.Point, False)
                            ' The radius comes from the chord and bulge: the included angle is 4 ×
                            ' atan(bulge), so R = chord / (2 × sin(2 × atan|bulge|)). A semicircle
                            ' with bulge 1 and chord 10 gives sin(π/2) = 1 and R = 5.
                            Rad = Math.Abs(CDbl(HypLen / 2.0 / Math.Sin(Math.Atan(Math.Abs(Bul0)) * 2.0)))
                            Dgv.Rows.Add("", "", "", "", Rad)
                        End If
                        ' Y is written before X because the grid columns are Northing then
                        ' Easting.
                        Dgv.Rows.Add("", Ver.Point.Y, Ver.Point.X, Ver.Point.Z, "")
                        Pnt0 = Ver.Point
                        Bul0 = Ver.Bulge
                    Next I
                Next SobjId
                ' PromptOutput receives the filled grid while it is still inside the Using block.
                SupExtDataGrid.PromptOutput(Dgv)
            End Using
            Trans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Draws 3D lines from a base object or point down to a chosen surface at a given percent
    ''' slope. After choosing the surface, base and slope, a ProjectJig runs again and again. Each
    ''' accepted run adds a two-point Polyline3d from PrjRefPnt to PrjUsePnt and draws a matching
    ''' vector. The loop ends when the jig returns anything but OK, and all new lines are committed
    ''' together.
    ''' </summary>
    Public Sub Project()
        '
        ' Command: PS_PROJECT
        '

        'Set command help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Begin editing figure
        Dim PrjSel As New List(Of ObjectId)
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction        'Begin transaction
            Dim BlkTabRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

            '< Setup Surface >

            Dim PriNam As String = Surfaces.EditorSelect                                'Set surface name
            ' When no valid surface name comes back, only the message is shown and the empty
            ' transaction is committed.
            If SupExtStrings.IsValid(PriNam) Then

                '< Setup Base Curve >
                Dim SrcCrv As Curve = Nothing
                Dim SrcEntOpt As New PromptEntityOptions(ControlChars.Lf & "DS> Base Object:")
                SrcEntOpt.SetRejectMessage(ControlChars.Lf & "DS> Selection Error !")
                ' The "Point" keyword lets the user give a base point instead of selecting an
                ' object.
                SrcEntOpt.Keywords.Add("Point")

                Dim SrcEntRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(SrcEntOpt)
                If SrcEntRes.Status = PromptStatus.OK Then
                    ' A selected base object is owned by the transaction and is left for it to
                    ' manage.
                    SrcCrv = DirectCast(SrcEntRes.ObjectId.GetObject(OpenMode.ForRead), Curve)
                ElseIf SrcEntRes.Status = PromptStatus.Keyword Then
                    Dim SrcPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(New PromptPointOptions(ControlChars.CrLf & "DS> Base Point:"))
                    If SrcPnt.Status = PromptStatus.OK Then
                        ' A picked base point is wrapped in a zero-length Line so the jig always
                        ' receives a Curve. This Line is never added to the database and is
                        ' disposed after the loop.
                        Dim InpLne As New Line
                        InpLne.StartPoint = SrcPnt.Value
                        InpLne.EndPoint = SrcPnt.Value
                        SrcCrv = InpLne
                    End If
                End If

                If SrcCrv IsNot Nothing Then

                    Dim PrjSlpOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Percent Slope:")
                    PrjSlpOpt.DefaultValue = CDbl(SupExtRegistry.RegGetValue("ToolPac", "FigPrjSur", "PerSlp", 10.0))
                    Dim PrjSlpRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PrjSlpOpt)
                    If PrjSlpRes.Status = PromptStatus.OK Then
                        ' The slope is stored before the loop, so the value is kept even if no
                        ' line is placed.
                        SupExtRegistry.RegPutValue("ToolPac", "FigPrjSur", "PerSlp", PrjSlpRes.Value)
                        Dim PrjDon As Boolean = False
                        While Not PrjDon
                            Dim Lin2 As New Line
                            ' A fresh Line is given to each jig run and disposed at the end of
                            ' that pass.
                            Dim Pjp As New ProjectJig(Lin2)
                            Pjp.PrjCrvObj = SrcCrv
                            Pjp.PrjSurNam = PriNam
                            Pjp.PrjUseSlp = PrjSlpRes.Value
                            If Pjp.Run = PromptStatus.OK Then
                                Dim PntCol As New List(Of Point3d)
                                PntCol.Add(Pjp.PrjRefPnt)
                                PntCol.Add(Pjp.PrjUsePnt)
                                ' The two jig points become a non-closed simple 3D polyline; the
                                ' Using block disposes only the wrapper once the polyline is owned
                                ' by the database.
                                Using Plin3 As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntCol), False)
                                    Plin3.SetDatabaseDefaults()
                                    BlkTabRec.AppendEntity(Plin3)                                                     'Add line3d to model space
                                    Trans.AddNewlyCreatedDBObject(Plin3, True)                                      'Add to transaction
                                    PrjSel.Add(Plin3.ObjectId)
                                    ' The vector is drawn in the new polyline's color index.
                                    SupExtEditor.ActEdt.DrawVector(Pjp.PrjRefPnt, Pjp.PrjUsePnt, Plin3.ColorIndex, False)
                                End Using
                            Else
                                PrjDon = True
                            End If
                            Lin2.Dispose()
                        End While
                        SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                    End If
                End If
                ' Only the zero-length Line made for a picked point is disposed here; a selected
                ' entity belongs to the transaction.
                If (SrcEntRes.Status = PromptStatus.Keyword) AndAlso (SrcCrv IsNot Nothing) Then SrcCrv.Dispose()
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Surfaces or Invalid Surface Selected !!!", True)
            End If

            'Commit transaction
            Trans.Commit()

        End Using

        'Prompt end command
        SupExtEditor.DrawClear(SupExtEditor.ActEdt)

    End Sub

    ''' <summary>
    ''' Replaces the arc segments of each selected figure through Vertex3dList.RemoveArcs, which
    ''' receives the middle ordinate entered by the user, and writes the vertices back. Figures with
    ''' no bulges are left untouched.
    ''' </summary>
    Public Sub RemoveArcs()
        '
        ' Command: PS_REMOVEARCS
        '

        'Set command help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '< SELECT FIGURE >

        'Select Figure Entities
        SupExtEditor.ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")

        'Set the selection filter
        Dim SFilCol As New List(Of TypedValue)
        SFilCol.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SFil As New SelectionFilter(SFilCol.ToArray)

        'Ask user to select objects
        Dim SSetR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SFil)
        If SSetR.Status <> PromptStatus.OK Then Exit Sub

        'Solicit input
        Dim MidRemOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Middle Ordinate:")
        ' The middle ordinate defaults to the stored FigRemArc/MidOrd value, falling back to 0.25,
        ' and the entered value is stored back.
        MidRemOpt.DefaultValue = CDbl(SupExtRegistry.RegGetValue("ToolPac", "FigRemArc", "MidOrd", 0.25))
        Dim MidRemRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(MidRemOpt)
        If MidRemRes.Status <> PromptStatus.OK Then Exit Sub
        SupExtRegistry.RegPutValue("ToolPac", "FigRemArc", "MidOrd", MidRemRes.Value)

        'Get the selection set contents
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction    'Begin transaction
            For Each Soid As ObjectId In SSetR.Value.GetObjectIds 'Loop through selection set (could be more than one)
                Dim FigEnt As Entity = DirectCast(Trans.GetObject(Soid, OpenMode.ForRead), Entity)      'Pointer to figure entity
                Dim VerLst As List(Of Vertex3d) = SupExtFigures.GetData(FigEnt)                         'Get vertex list
                ' HasBulges filters out figures without arcs, so they are never rewritten.
                If Vertex3dList.HasBulges(VerLst) = True Then
                    Vertex3dList.RemoveArcs(VerLst, MidRemRes.Value)
                    SupExtFigures.SetData(FigEnt, VerLst)
                End If
            Next Soid

            Trans.Commit()

        End Using          'End figure copy

    End Sub

    ''' <summary>
    ''' Reverses the vertex direction of each selected figure through FigReverse, all within one
    ''' transaction, which FigReverse uses when it opens each figure.
    ''' </summary>
    Public Sub Reverse()
        '
        ' Command: PS_REVERSE
        '
        Dim FigSlt As ObjectId
        Dim PrmOpt As PromptSelectionResult

        'Clean up
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        SupExtEditor.ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")

        'Set the selection filter
        Dim Filter As New List(Of TypedValue)
        Filter.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))

        'Setup selection filter and verify user input ...
        PrmOpt = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(Filter.ToArray))
        If PrmOpt.Status = PromptStatus.OK Then

            'Begin transaction    
            Using AcdTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                ' FigSlt is declared before the loop and reused as the loop variable.
                For Each FigSlt In PrmOpt.Value.GetObjectIds()
                    FigReverse(FigSlt)                                                          'Figure reversal 
                Next FigSlt
                AcdTrn.Commit()                                                                 'Commit transaction
            End Using

        End If

    End Sub

    ''' <summary>
    ''' Scales one Line, Polyline or Polyline3d about a picked base point so it reaches a target
    ''' area or a target length. "Length" uses the length ratio directly. "Area" searches for a
    ''' factor by scaling cloned vertex lists until the clone's area matches, then applies that
    ''' factor to the entity once. Nothing is changed when the target is within 1e-8 of the current
    ''' value.
    ''' </summary>
    Public Sub Scale()
        '
        ' Command: PS_SCALE
        '
        'Autodesk methods:
        '   Matrix3d.Scaling()

        'Set command help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '< SELECT FIGURE >

        'Ask user to select an entity
        Dim Sopt As New PromptEntityOptions(ControlChars.Lf & "DS> Select Figure:")
        Sopt.SetRejectMessage(ControlChars.Lf & "DS> Selection Error !")
        Sopt.AddAllowedClass(GetType(Line), True)
        Sopt.AddAllowedClass(GetType(Polyline), True)
        Sopt.AddAllowedClass(GetType(Polyline3d), True)
        Dim Sres As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(Sopt)
        If Sres.Status <> PromptStatus.OK Then Exit Sub

        Dim PntOpt As New PromptPointOptions(ControlChars.CrLf & "DS> Base Point:")
        Dim PntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PntOpt)
        ' The base point is asked for before the transaction starts; a cancel there leaves without
        ' opening the figure.
        If PntRes.Status <> PromptStatus.OK Then Exit Sub

        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction    'Begin transaction
            Dim FigId As ObjectId = Sres.ObjectId
            Dim VerLst As List(Of Vertex3d)
            Dim FigEnt As Entity = DirectCast(Trans.GetObject(FigId, OpenMode.ForWrite), Entity)        'Pointer to figure entity
            VerLst = SupExtFigures.GetData(FigEnt)                                          'Get vertex list

            Dim SclOpt As New PromptKeywordOptions(ControlChars.CrLf & "DS> Method:")
            SclOpt.Keywords.Add("Area")
            SclOpt.Keywords.Add("Length")
            ' The default method comes from FigSclOpt/PrcMth, falling back to "Area", and is
            ' stored once an OK answer is given.
            SclOpt.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "FigSclOpt", "PrcMth", "Area"))
            Dim SclRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(SclOpt)

            If SclRes.Status = PromptStatus.OK Then
                SupExtRegistry.RegPutValue("ToolPac", "FigSclOpt", "PrcMth", SclRes.StringResult)

                ' A triangle marks the base point while the target value is entered; DrawClear
                ' removes it at the end.
                SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, PntRes.Value, 10)

                'Select scale method
                Select Case SclRes.StringResult

                    Case "Area"
                        'Process area method
                        Dim curare As Double = Vertex3dList.Area(VerLst)                'Get current area of figure
                        Dim TarAreOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Target Area:")
                        TarAreOpt.DefaultValue = curare
                        Dim TarAreRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(TarAreOpt)
                        If TarAreRes.Status = PromptStatus.OK Then
                            Dim tarare As Double = TarAreRes.Value
                            If Not SupGenDouble.FuzzEqual(tarare, curare, 0.00000001) Then  'Scale only if need is present

                                Dim hitpcnt As Integer = 0                                  'Hit percentage per iteration
                                Dim figare As Double = 0.0                                  'Current figure area
                                Dim hitgot As Boolean = False                               'Hit found flag
                                ' The search starts at 1.5 times the area ratio. With a current
                                ' area of 100 and a target of 400 it starts at 6, where the
                                ' clone's area is 3600.
                                Dim figsclfac As Double = tarare / curare * 1.5             'Set initial scale factor (needs to have some weight to avoid large iterations)
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Finding Scale Factor ... ", False)
                                SupGenSystem.DoEvents()

                                'Loop on scale factors until solution found
                                For Iter As Integer = 1 To 100000
                                    ' Each pass clones the original vertices, so VerLst stays
                                    ' unscaled and each trial factor is applied to fresh vertices.
                                    Dim outlst As List(Of Vertex3d) = Vertex3dList.Clone(VerLst)        'Create a clone of the figure vertices
                                    Vertex3dList.Scale(outlst, PntRes.Value, figsclfac)                 'Scale the vertices by the current scale factor
                                    figare = Vertex3dList.Area(outlst)                                  'Get current are of figure clone
                                    Dim figvar As Double = figare - tarare                              'Calculate variance
                                    ' The step is the relative error divided by 10. In the
                                    ' example, (3600 - 400) / 3600 / 10 ≈ 0.089, so the factor
                                    ' drops to about 5.911 and keeps moving towards the factor
                                    ' that gives the target area.
                                    Dim figpro As Double = figvar / figare / 10.0                       'Calculate the proportion needed to converge on solution
                                    ' The search stops when FuzzEqual accepts the area against the
                                    ' target with 0.001, or after 100000 passes.
                                    If SupGenDouble.FuzzEqual(figare, tarare, 0.001) Then               'Check for solution
                                        hitgot = True                                                   'Mark solution found
                                        Exit For                                                        'Exit iterator
                                    Else
                                        If figare < tarare Then                                         'Figure area too small so increase scale factor
                                            figsclfac += Math.Abs(figpro)                               'by adding to the existing scale factor
                                        ElseIf figare > tarare Then                                     'Figure area too large so decrease scale factor
                                            figsclfac -= Math.Abs(figpro)                               'by subtracting from the existing scale factor
                                        End If
                                    End If
                                    hitpcnt = Iter                                                      'Save number of iterations
                                Next Iter

                                'Process acceptable results
                                If hitgot Then
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Final Area " &
                                                          figare.ToString("0.0000") & " (" &
                                                          SupGenDouble.Variance(figare, tarare).ToString("0.00") &
                                                          "% Variance) in " & CStr(hitpcnt) & " Iterations", True)
                                    ' The found factor is applied once to the real entity with a
                                    ' scaling matrix about the base point.
                                    FigEnt.TransformBy(Matrix3d.Scaling(figsclfac, PntRes.Value))
                                Else
                                    ' When no factor passes within the pass limit, the figure is
                                    ' left unscaled.
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Scale By Area Failed!", True)
                                End If
                            End If
                        End If

                    Case "Length"
                        'Process length method
                        Dim curlen As Double = Vertex3dList.Length(VerLst)                'Get current length of figure
                        Dim tarlenOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Target Length:")
                        tarlenOpt.DefaultValue = curlen
                        Dim tarlenRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(tarlenOpt)
                        If tarlenRes.Status = PromptStatus.OK Then
                            Dim tarlen As Double = tarlenRes.Value
                            If Not SupGenDouble.FuzzEqual(tarlen, curlen, 0.00000001) Then
                                ' Length scales linearly with the factor, so going from 80 to 100
                                ' uses a factor of 1.25.
                                Dim figsclfac As Double = tarlen / curlen                   'Set scale factor
                                FigEnt.TransformBy(Matrix3d.Scaling(figsclfac, PntRes.Value))            'Execute the scale transform
                            End If
                        End If

                End Select
            End If
            ' Markers are cleared and the transaction committed on every path inside the block,
            ' including cancelled prompts.
            SupExtEditor.DrawClear(SupExtEditor.ActEdt)
            Trans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Moves one end vertex of a picked segment of an open Line or Polyline3d. The half of the
    ''' segment nearest the pick decides which vertex moves (SegBeg); the other (SegEnd) stays fixed
    ''' and is the origin of the direction. The new position comes from a 3D length, a target
    ''' elevation along the same grade, or the segment's intersection with a surface. Closed figures
    ''' and figures that ClosesBad flags are refused.
    ''' </summary>
    Public Sub Segment()
        '
        ' Command: PS_SEGMENT
        '

        'Set command help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '< SELECT FIGURE >

        'Ask user to select an entity
        Dim Sopt As New PromptEntityOptions(ControlChars.Lf & "DS> Select Figure Segment:")
        Sopt.SetRejectMessage(ControlChars.Lf & "DS> Selection Error !")
        Sopt.AddAllowedClass(GetType(Line), True)
        Sopt.AddAllowedClass(GetType(Polyline3d), True)
        Dim Sres As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(Sopt)
        If Sres.Status <> PromptStatus.OK Then Exit Sub

        'Set the selection vertices
        Dim FigOk As Boolean = True
        Dim FigId As ObjectId = Sres.ObjectId
        ' The picked point is kept because its position along the curve decides which end of the
        ' segment moves.
        Dim FigPtp As Point3d = Sres.PickedPoint

        'Process figure
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction              'Get the current database
            Dim FigEnt As Entity = DirectCast(Trans.GetObject(FigId, OpenMode.ForWrite), Entity)    'Get figure pointer
            ' Closed figures are refused with a message, and the transaction is still committed.
            If Not SupExtEntity.IsClosed(FigEnt) Then
                Dim VerLst As List(Of Vertex3d) = SupExtFigures.GetData(FigEnt)
                If Not Vertex3dList.ClosesBad(VerLst) Then

                    ' SegIno is the value SupExtCurve.Segment returns for the pick. Its fraction
                    ' under 0.5 means the pick is in the first half of the segment. With 2.3,
                    ' vertex 2 moves and vertex 3 stays; with 2.7, vertex 3 moves and vertex 2
                    ' stays.
                    Dim SegIno As Double = SupExtCurve.Segment(DirectCast(FigEnt, Curve), FigPtp)
                    Dim SegFrc As Double = SegIno - Fix(SegIno)
                    Dim SegBeg As Integer
                    Dim SegEnd As Integer
                    If SegFrc < 0.5 Then
                        SegBeg = Fix(SegIno) + 0
                        SegEnd = Fix(SegIno) + 1
                    Else
                        SegBeg = Fix(SegIno) + 1
                        SegEnd = Fix(SegIno) + 0
                    End If

                    Dim PntBeg As Point3d = VerLst.Item(SegBeg).Point
                    Dim PntEnd As Point3d = VerLst.Item(SegEnd).Point
                    ' Azimuth, horizontal distance and slope are all measured from the fixed
                    ' vertex towards the moving one, so any extension continues in the same
                    ' direction.
                    Dim SegAzi As Double = SupGenMath.Azimuth(PntEnd, PntBeg)
                    Dim SegDis As Double = SupGenMath.Distance(PntEnd, PntBeg, False)
                    Dim SegPer As Double = SupExtPoint3d.SlopeTo(PntEnd, PntBeg)


                    ' The dot marks the fixed vertex, the plus marks the pick, and the arrow sits
                    ' on the vertex that will move, pointing along the segment.
                    SupExtEditor.DrawDot(SupExtEditor.ActEdt, PntEnd, 10)
                    SupExtEditor.DrawPlus(SupExtEditor.ActEdt, FigPtp, 10)
                    SupExtEditor.DrawArrow(SupExtEditor.ActEdt, PntBeg, SegAzi, 10)

                    'Get Method
                    Dim MtdOpt As New PromptKeywordOptions(ControlChars.CrLf & "DS> Method:")
                    MtdOpt.Keywords.Add("Distance")
                    MtdOpt.Keywords.Add("Elevation")
                    MtdOpt.Keywords.Add("Surface")
                    ' The default method comes from FigExtEnd/PrcMth, falling back to "Elevation",
                    ' and is stored once an OK answer is given.
                    MtdOpt.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "FigExtEnd", "PrcMth", "Elevation"))
                    Dim MtdRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(MtdOpt)

                    If MtdRes.Status = PromptStatus.OK Then
                        SupExtRegistry.RegPutValue("ToolPac", "FigExtEnd", "PrcMth", MtdRes.StringResult)
                        Select Case MtdRes.StringResult.ToUpper

                            Case "DISTANCE"

                                ' The current segment length worked out with the True flag is
                                ' echoed, so the user sees the value the new distance replaces.
                                Dim CerLen3 As Double = SupGenMath.Distance(PntEnd, PntBeg, True)
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Segment (3D): " & CerLen3.ToString("0.000"), True)
                                Dim SegLenOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Distance (3D):")
                                Dim SegLenRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(SegLenOpt)

                                If SegLenRes.Status = PromptStatus.OK Then
                                    ' The ratio of that length to the horizontal distance turns
                                    ' the entered length into a horizontal one. With SegDis 30 and
                                    ' a ratio of 1.01, entering 60 gives ExtVer ≈ 59.4, and Z
                                    ' rises in proportion: PntEnd.Z + AliVer × ExtVer / 30.
                                    Dim SegRat1 As Double = CerLen3 / SegDis
                                    Dim AliVer As Double = PntBeg.Z - PntEnd.Z
                                    Dim ExtVer As Double = (SegLenRes.Value / SegRat1)
                                    Dim ExtZed As Double = PntEnd.Z + (AliVer * (ExtVer / SegDis))
                                    ' The moving vertex is placed along the original azimuth from
                                    ' the fixed vertex at the new horizontal distance and Z.
                                    VerLst.Item(SegBeg).Point = SupGenMath.PntPolar(PntEnd, SegAzi, ExtVer, ExtZed)

                                End If

                            Case "ELEVATION"

                                ' A segment whose SlopeTo value is 0 cannot reach a different
                                ' elevation, so it gets a message and FigOk stops the write-back.
                                If SegPer <> 0 Then
                                    Dim ExtElvOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Elevation:")
                                    ExtElvOpt.DefaultValue = PntBeg.Z
                                    Dim ExtElvRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(ExtElvOpt)
                                    If ExtElvRes.Status = PromptStatus.OK Then
                                        Dim ElvRat As Double = ExtElvRes.Value - PntBeg.Z
                                        Dim SegRat As Double = ElvRat / SegPer
                                        ' The horizontal reach grows by the rise divided by
                                        ' SegPer: with SegDis 50, a rise of 1 and SegPer 0.02,
                                        ' ExtHor = 50 + 50 = 100.
                                        Dim ExtHor As Double = SegDis + SegRat
                                        Dim ExtPoint As Point3d = SupGenMath.PntPolar(PntEnd, SegAzi, ExtHor, ExtElvRes.Value)
                                        VerLst.Item(SegBeg).Point = ExtPoint
                                    End If
                                Else
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Flat Segment, Elevation Option Not Applicable !!!", True)
                                    ' FigOk false keeps SetData from running, so the figure stays
                                    ' as it was.
                                    FigOk = False
                                End If

                            Case "SURFACE"
                                Dim PriNam As String = Surfaces.EditorSelect                'See if user wants to select a surface model
                                If SupExtStrings.IsValid(PriNam) Then
                                    ' The surface is intersected along the line from the fixed
                                    ' vertex to the moving one; an invalid result leaves the
                                    ' vertex in place.
                                    Dim ExtPoint As Point3d = Surfaces.Intersection(PriNam, PntEnd, PntBeg)
                                    If SupExtPoint3d.IsValid(ExtPoint) Then
                                        VerLst.Item(SegBeg).Point = ExtPoint
                                    End If
                                End If

                        End Select
                        ' The updated vertex list is written back only when no method cleared
                        ' FigOk; the Distance and Surface paths never clear it.
                        If FigOk Then SupExtFigures.SetData(FigEnt, VerLst)

                    End If
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Figure Is Improperly Closed !!!", True)
                End If
                SupExtEditor.DrawClear(SupExtEditor.ActEdt)
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Figure Is Closed !!!", True)
            End If
            Trans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Narrows a selection to the figures whose 2D area, elevations or 2D length fall within the
    ''' ranges the user enters, and makes them the editor's implied selection. A cancel at any
    ''' prompt leaves the list empty and reports that nothing qualified. Bounds are inclusive at
    ''' both ends.
    ''' </summary>
    Public Sub SelectBy()
        '
        ' Command: PS_SELECTBY
        '

        'Clean up
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Define output list
        Dim OutLst As New List(Of ObjectId)

        'Clean up
        SupExtEditor.ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures To Evaluate ...")

        'Set the selection filter
        Dim SFilCol As New List(Of TypedValue)
        SFilCol.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SFil As New SelectionFilter(SFilCol.ToArray)

        'Ask user to select objects
        Dim SSetR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SFil)
        If SSetR.Status = PromptStatus.OK Then

            'Setup method
            Dim PriOptKwd As PromptKeywordOptions =
                New PromptKeywordOptions(ControlChars.CrLf & "DS> Method:")
            PriOptKwd.Keywords.Add("Area")
            PriOptKwd.Keywords.Add("Elevation")
            PriOptKwd.Keywords.Add("Length")
            ' The default method comes from FigSelCmd/PriOpt, falling back to "Area".
            PriOptKwd.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "FigSelCmd", "PriOpt", "Area"))

            'Solicit input
            Dim PriOptRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(PriOptKwd)
            If PriOptRes.Status = PromptStatus.OK Then
                SupExtRegistry.RegPutValue("ToolPac", "FigSelCmd", "PriOpt", PriOptRes.StringResult)

                'Execute subcommand
                Select Case PriOptRes.StringResult.ToUpper

                    Case "AREA"

                        'Solicit area range
                        Dim MinAreOfg As Boolean = False
                        Dim MinArealOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Minimum Area:")
                        MinArealOpt.DefaultValue = 0.0
                        Dim MinArealOres As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(MinArealOpt)
                        Dim MaxArea As Double, MinArea As Double
                        If MinArealOres.Status = PromptStatus.OK Then
                            Dim MaxArealOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Maximum Area:")
                            ' Integer.MaxValue as the default maximum leaves the upper bound open
                            ' unless the user enters one.
                            MaxArealOpt.DefaultValue = Integer.MaxValue
                            Dim MaxArealOres As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(MaxArealOpt)
                            If MaxArealOres.Status = PromptStatus.OK Then
                                MinArea = MinArealOres.Value
                                MaxArea = MaxArealOres.Value
                                MinAreOfg = True
                            End If
                        End If

                        'Select figures between specified areas
                        If MinAreOfg Then
                            Using AcdTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction            'Begin transaction
                                For Each AcdId As ObjectId In SSetR.Value.GetObjectIds 'Loop through selection set (could be more than one)
                                    Dim AcdCrv As Curve = DirectCast(AcdId.GetObject(OpenMode.ForRead), Curve)                        'Pointer to figure entity
                                    Dim CurAre As Double = SupExtCurve.Area2D(AcdCrv)
                                    ' SupExtCurve.Area2D is compared with both bounds inclusively;
                                    ' an area equal to either bound qualifies.
                                    If (CurAre >= MinArea) AndAlso (CurAre <= MaxArea) Then OutLst.Add(AcdId)
                                Next AcdId
                                AcdTrn.Commit()                                                                         'Commit transaction
                            End Using
                        End If

                    Case "ELEVATION"

                        'Solicit elevation range
                        Dim ValOfg As Boolean = False
                        Dim ElvOpt As New PromptKeywordOptions(ControlChars.CrLf & "DS> Option:")
                        ElvOpt.Keywords.Add("Flat")
                        ElvOpt.Keywords.Add("Range")
                        Dim ElvRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(ElvOpt)
                        Dim MaxVal As Double, MinVal As Double
                        If ElvRes.Status = PromptStatus.OK Then
                            ' "Flat" needs no values, so the flag is set at once; "Range" clears
                            ' it again until both bounds have been entered.
                            ValOfg = True
                            If ElvRes.StringResult.ToUpper = "RANGE" Then
                                ValOfg = False
                                Dim MinValOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Minimum Elevation:")
                                ' Integer.MinValue and Integer.MaxValue as defaults leave the
                                ' range open on either side.
                                MinValOpt.DefaultValue = Integer.MinValue
                                Dim MinValOres As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(MinValOpt)
                                If MinValOres.Status = PromptStatus.OK Then
                                    Dim MaxValOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Maximum Elevation:")
                                    MaxValOpt.DefaultValue = Integer.MaxValue
                                    Dim MaxValOres As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(MaxValOpt)
                                    If MaxValOres.Status = PromptStatus.OK Then
                                        MinVal = MinValOres.Value
                                        MaxVal = MaxValOres.Value
                                        ValOfg = True
                                    End If
                                End If
                            End If
                        End If

                        'Select figures with specified method
                        If ValOfg Then
                            Using AcdTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction            'Begin transaction
                                For Each AcdId As ObjectId In SSetR.Value.GetObjectIds 'Loop through selection set (could be more than one)
                                    Dim AcdEnt As Entity = DirectCast(AcdId.GetObject(OpenMode.ForRead), Entity)                        'Pointer to figure entity
                                    Dim VerLst As List(Of Vertex3d) = SupExtFigures.GetData(AcdEnt)
                                    Dim EleLst As List(Of Double) = Vertex3dList.Elevations(VerLst)
                                    ' The lowest and highest vertex elevations of the figure
                                    ' decide both tests.
                                    Dim AcdEle As Double = SupGenDouble.Minimum(EleLst)
                                    Dim AcdEld As Double = SupGenDouble.Maximum(EleLst)
                                    If ElvRes.StringResult.ToUpper = "FLAT" Then
                                        ' "Flat" needs the lowest and highest elevations to be
                                        ' exactly equal, with no tolerance.
                                        If AcdEle.Equals(AcdEld) Then
                                            OutLst.Add(AcdId)
                                        End If
                                    ElseIf ElvRes.StringResult.ToUpper = "RANGE" Then
                                        ' "Range" needs every vertex inside the bounds: with 100
                                        ' to 110, a figure whose elevations run from 99 to 105 is
                                        ' rejected.
                                        If (AcdEle >= MinVal) AndAlso (AcdEld <= MaxVal) Then
                                            OutLst.Add(AcdId)
                                        End If
                                    End If
                                Next AcdId
                                AcdTrn.Commit()                                                                         'Commit transaction
                            End Using
                        End If

                    Case "LENGTH"

                        'Solicit length range
                        Dim MinLenOfg As Boolean = False
                        Dim MinLengtOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Minimum Length:")
                        MinLengtOpt.DefaultValue = 0.0
                        Dim MinLenOres As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(MinLengtOpt)
                        Dim MaxLen As Double, MinLen As Double
                        If MinLenOres.Status = PromptStatus.OK Then
                            Dim MaxLenOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Maximum Length:")
                            MaxLenOpt.DefaultValue = Integer.MaxValue
                            Dim MaxLenOres As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(MaxLenOpt)
                            If MaxLenOres.Status = PromptStatus.OK Then
                                MinLen = MinLenOres.Value
                                MaxLen = MaxLenOres.Value
                                MinLenOfg = True
                            End If
                        End If

                        'Select figures between specified lengths
                        If MinLenOfg Then
                            Using AcdTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction            'Begin transaction
                                For Each AcdId As ObjectId In SSetR.Value.GetObjectIds 'Loop through selection set (could be more than one)
                                    Dim AcdCrv As Curve = DirectCast(AcdId.GetObject(OpenMode.ForRead), Curve)           'Pointer to figure entity
                                    ' Length is measured with SupExtCurve.Length2D and compared
                                    ' inclusively with both bounds.
                                    Dim CurLen As Double = SupExtCurve.Length2D(AcdCrv)
                                    If (CurLen >= MinLen) AndAlso (CurLen <= MaxLen) Then OutLst.Add(AcdId)
                                Next AcdId
                                AcdTrn.Commit()                                                                         'Commit transaction
                            End Using
                        End If

                End Select
            End If
        End If

        'Highlight qualifying figures
        If OutLst.Count > 0 Then
            ' The qualifying ids become the implied selection, so a following command can use them
            ' without a new pick.
            SupExtEditor.ActEdt.SetImpliedSelection(OutLst.ToArray)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & CStr(OutLst.Count) & ") Figures Selected", True)
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Qualifying Figures Found !!!", True)
        End If

    End Sub

    ''' <summary>
    ''' Makes each selected figure run clockwise or counterclockwise. The current winding of its
    ''' vertex points is measured with SupExtPoint3d.Clockwise, and FigReverse reverses only the
    ''' figures that differ from the chosen direction.
    ''' </summary>
    Public Sub SetClkWise()
        '
        ' Command: PS_SETCLKWISE
        '

        'Set command help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '< SELECT FIGURE >

        'Select Figure Entities
        SupExtEditor.ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")

        'Set the selection filter
        Dim SFilCol As New List(Of TypedValue)
        SFilCol.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SFil As New SelectionFilter(SFilCol.ToArray)

        'Ask user to select objects
        Dim SSetR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SFil)
        If SSetR.Status <> PromptStatus.OK Then Exit Sub

        'Setup method
        Dim PriOptKwd As PromptKeywordOptions =
            New PromptKeywordOptions(ControlChars.CrLf & "DS> Set Direction to:")
        PriOptKwd.Keywords.Add("clockWise")
        PriOptKwd.Keywords.Add("Counterclockwise")
        ' The default comes from FigSetClk/PriOpt, falling back to "clockWise", and the answer is
        ' stored right after the prompt.
        PriOptKwd.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "FigSetClk", "PriOpt", "clockWise"))

        'Solicit input
        Dim PriOptRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(PriOptKwd)
        If (PriOptRes.Status <> PromptStatus.OK) AndAlso (PriOptRes.Status <> PromptStatus.Keyword) Then Exit Sub

        SupExtRegistry.RegPutValue("ToolPac", "FigSetClk", "PriOpt", PriOptRes.StringResult)
        ' The target is clockwise only when the answer is exactly "clockWise".
        Dim WisDir As Boolean = IIf((PriOptRes.StringResult = "clockWise"), True, False)

        'Get the selection set contents
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction    'Begin transaction
            For Each Soid As ObjectId In SSetR.Value.GetObjectIds 'Loop through selection set (could be more than one)
                Dim FigEnt As Entity = DirectCast(Trans.GetObject(Soid, OpenMode.ForWrite), Entity)                      'Create entity pointer
                Dim PntLst As List(Of Point3d) = Vertex3dList.Points(SupExtFigures.GetData(FigEnt))            'Get vertex point list
                Dim CurDir As Boolean = SupExtPoint3d.Clockwise(PntLst)                          'Get the current polygon direction
                ' FigReverse opens the same id again inside this transaction to rewrite it.
                If CurDir <> WisDir Then FigReverse(Soid)											'Reverse the figure if direction is not specified
            Next Soid
            Trans.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Removes every vertex strictly between two picked vertices of one figure, so the figure runs
    ''' straight from one pick to the other. Picks are made with endpoint snap forced on, and
    ''' FigStraighten does the removal inside this command's transaction.
    ''' </summary>
    Public Sub Straighten()
        '
        ' Command: PS_STRAIGHTEN
        '
        'Set command help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '< INPUT FIGURE >

        'Ask user to select an entity
        Dim Sopt As New PromptEntityOptions(ControlChars.Lf & "DS> Select Figure:")
        Dim Filter As New List(Of TypedValue)
        Filter.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim Sres As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(Sopt)
        If Sres.Status <> PromptStatus.OK Then Exit Sub

        Dim AcdDb As Database = AcadApp.DocumentManager.MdiActiveDocument.Database
        Using Trans As Transaction = AcdDb.TransactionManager.StartTransaction              'Get the current database
            Dim Osv As Short = CShort(AcadApp.GetSystemVariable("OSMODE"))                              'Save the osnap setting
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Osnap set to EndPoint ...", True)
            ' OSMODE 1 is endpoint snap, so the picks can equal vertex locations as FigStraighten
            ' requires.
            AcadApp.SetSystemVariable("OSMODE", 1)
            Dim StrPnt As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf & "DS> Start Point:")
            Dim Fps As PromptPointResult = SupExtEditor.ActEdt.GetPoint(StrPnt)
            If Fps.Status = PromptStatus.OK Then
                SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, Fps.Value, 10)
                Dim EndPnt As PromptPointOptions = New PromptPointOptions(ControlChars.CrLf & "DS> Ending Point:")
                EndPnt.UseBasePoint = True
                ' The end prompt uses the start point as base, giving a rubber-band line from it.
                EndPnt.BasePoint = Fps.Value
                Dim Lps As PromptPointResult = SupExtEditor.ActEdt.GetPoint(EndPnt)
                If Lps.Status = PromptStatus.OK Then
                    SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, Lps.Value, 10)
                    ' Both picks are passed as they were picked; FigStraighten looks them up in
                    ' the vertex list and orders them.
                    FigStraighten(Sres.ObjectId, Fps.Value, Lps.Value)                                          'Figure straighten
                End If
            End If
            ' Osnap is restored and markers cleared on every path, including cancelled picks.
            AcadApp.SetSystemVariable("OSMODE", Osv)
            SupExtEditor.DrawClear(SupExtEditor.ActEdt)
            Trans.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Places a temporary MText tag at each vertex of the selected figures showing its Z, then
    ''' loops so the user can change the elevation behind a tag, the number of decimals, or the tag
    ''' positions and angles. Each tag carries xdata under its own application name with the figure
    ''' handle and vertex index, which is how an edited tag finds its vertex again. When the loop
    ''' ends, every tag created here is erased and the application name is removed.
    ''' </summary>
    Public Sub TagEdit()
        '
        ' Command: PS_TAGEDIT
        '

        'Set command help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '< SELECT FIGURE >

        'Select Figure Entities
        SupExtEditor.ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")

        'Set the selection filter
        Dim SFilCol As New List(Of TypedValue)
        SFilCol.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SFil As New SelectionFilter(SFilCol.ToArray)

        'Ask user to select objects
        Dim SSetR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SFil)
        If SSetR.Status <> PromptStatus.OK Then Exit Sub

        'Create elevation tagging of figures
        Dim AppNam As String = "DSMW_TEMPTAG"
        Dim TagMdrLst As New List(Of ObjectId)
        ' LUPREC supplies the starting number of decimal places for the tag text.
        Dim DecPlcNum As Integer = CInt(AcadApp.GetSystemVariable("LUPREC"))
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim BdbRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            ' The application name is registered before any xdata using it is attached.
            SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, AppNam)
            For Each FigOid As ObjectId In SSetR.Value.GetObjectIds
                Dim FigEnt As Entity = DirectCast(FigOid.GetObject(OpenMode.ForRead), Entity)              'Make figure Autodesk entity pointer
                Dim ElvLst As List(Of Point3d) = Vertex3dList.Points(SupExtFigures.GetData(FigEnt))          'Make a list of vertex locations
                For VerNum As Integer = 0 To ElvLst.Count - 1                                                 'Loop over the vertices on the figure
                    Using Txt As New MText                                                                      'Create the tag
                        Txt.SetDatabaseDefaults()                                                               'Set default settings
                        Txt.Location = ElvLst.Item(VerNum)                                                      'Add the tag insertion location
                        ' The "F" format with the decimal count gives fixed decimals; with 2, a Z
                        ' of 101.456 shows as "101.46".
                        Txt.Contents = (ElvLst.Item(VerNum).Z.ToString("F" & DecPlcNum.ToString))              'Add the tag value
                        BdbRec.AppendEntity(Txt)                                                                'Append entity to the block table record
                        Trans.AddNewlyCreatedDBObject(Txt, True)                                                'Append entity to the transaction
                        ' Three xdata items are built as parallel arrays of type codes and values:
                        ' the application name, the figure handle as a string, and the vertex
                        ' index.
                        Dim XdaTyp(2) As Short
                        Dim XdaVal(2) As String
                        XdaTyp(0) = CInt(DxfCode.ExtendedDataRegAppName) : XdaVal(0) = AppNam               'Set xdata application name
                        XdaTyp(1) = CInt(DxfCode.ExtendedDataHandle) : XdaVal(1) = SupExtObjectId.HandleString(FigOid)  'Set xdata Autodesk figure handle name
                        XdaTyp(2) = CInt(DxfCode.ExtendedDataInteger32) : XdaVal(2) = VerNum                'Set xdata vertex number
                        SupExtEntity.XdataSet(Txt, XdaTyp, XdaVal)                                          'Set xdata
                        ' Every tag id is kept so the tags can be reformatted and finally erased.
                        TagMdrLst.Add(Txt.ObjectId)                                                             'Add OBJECTID to tag marker list
                    End Using 'Txt
                Next VerNum
            Next FigOid
            ' The tags are committed before the loop so the user can select them in the editor.
            Trans.Commit()
        End Using
        Dim FifDon As Boolean = False
        While Not FifDon
            'Select the tag
            Dim PrmOpt As New PromptEntityOptions(ControlChars.Lf & "DS> Select Tag or :")
            PrmOpt.Keywords.Add("Decimals")
            PrmOpt.Keywords.Add("Move")
            PrmOpt.Keywords.Add("Rotate")
            PrmOpt.Keywords.Add("eXit")
            PrmOpt.SetRejectMessage("DS> Selected Object Was Not Mtext !!!")
            ' Only MText can be picked; other objects get the reject message.
            PrmOpt.AddAllowedClass(GetType(MText), True)
            Dim PrmSel As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(PrmOpt)

            If PrmSel.Status = PromptStatus.OK Then ' Process selected tag

                Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim TagOid As ObjectId = PrmSel.ObjectId                                    'Get tag objectId
                    Dim TagMtx As MText = DirectCast(TagOid.GetObject(OpenMode.ForWrite), MText)    'Make tag writable entity pointer
                    Dim DxrAry As Short() = Nothing
                    Dim DxvAry As Object() = Nothing
                    SupExtEntity.XdataGet(TagMtx, AppNam, DxrAry, DxvAry)                       'Get tag xdata vertex settings
                    ' Only MText carrying at least three xdata values under this application is
                    ' edited; other MText picks do nothing, and the empty transaction is still
                    ' committed.
                    If (DxvAry IsNot Nothing) AndAlso (DxvAry.Length > 2) Then
                        ' The stored handle string is parsed as hexadecimal and turned back into a
                        ' Handle, which the database resolves to the figure's ObjectId.
                        Dim FigAsw As Long = Integer.Parse(CStr(DxvAry.GetValue(1)), Globalization.NumberStyles.HexNumber)
                        Dim FigOid As ObjectId = SupExtDatabase.ActDbs.GetObjectId(False, New Handle(FigAsw), Nothing)
                        Dim FigEnt As Entity = DirectCast(FigOid.GetObject(OpenMode.ForRead), Entity)
                        Dim ElvLst As List(Of Double) = Vertex3dList.Elevations(SupExtFigures.GetData(FigEnt))
                        ' The vertex index stored in the xdata picks the matching entry in the
                        ' figure's elevation list, and that entry is also the prompt's default.
                        Dim VerNum As Integer = CInt(DxvAry.GetValue(2))
                        Dim ElvOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> New Elevation:")
                        ElvOpt.DefaultValue = ElvLst.Item(VerNum)
                        Dim ElvRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(ElvOpt)
                        If ElvRes.Status = PromptStatus.OK Then
                            ' The figure's elevation, the tag text and the tag's Z are all updated
                            ' together, so a later Decimals run, which reads the tag's Z, shows
                            ' the new value.
                            ElvLst.Item(VerNum) = ElvRes.Value
                            SupExtFigures.SetElevList(FigEnt, ElvLst)                                 'Save list with new elevation
                            TagMtx.Contents = ElvRes.Value.ToString("F" & DecPlcNum.ToString)   'Set text to new elevation
                            SupExtPoint3d.SetElevAbsolute(TagMtx.Location, ElvRes.Value)        'Set text elevation to new elevation
                        End If
                    End If
                    Trn.Commit()
                End Using

            ElseIf PrmSel.Status = PromptStatus.Keyword Then 'Process command entries

                Select Case PrmSel.StringResult

                    Case "Decimals"
                        Dim DecPlcOpt As New PromptIntegerOptions(ControlChars.CrLf & "DS> Decimal Places:")
                        DecPlcOpt.DefaultValue = DecPlcNum
                        Dim DecPlcRes As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(DecPlcOpt)
                        If DecPlcRes.Status = PromptStatus.OK Then
                            ' Tags are rewritten only when the count actually changes; each tag's
                            ' text is rebuilt from its own location Z.
                            If DecPlcRes.Value <> DecPlcNum Then
                                DecPlcNum = DecPlcRes.Value
                                Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    For Each objId As ObjectId In TagMdrLst
                                        Dim TagMtx As MText = DirectCast(objId.GetObject(OpenMode.ForWrite), MText)
                                        TagMtx.Contents = (TagMtx.Location.Z.ToString("F" & DecPlcNum.ToString))
                                    Next
                                    Trn.Commit()
                                End Using
                            End If
                        End If

                    Case "Move"
                        Dim MovFilCol As New List(Of TypedValue)
                        ' The filter combines the MTEXT type with this application's xdata, so
                        ' only tags from this command can be moved.
                        MovFilCol.Add(New TypedValue(DxfCode.Start, "MTEXT"))
                        MovFilCol.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))
                        Dim MovFil As New SelectionFilter(MovFilCol.ToArray)
                        Dim SSet As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(MovFil)
                        If SSet.Status = PromptStatus.OK Then
                            Dim MvbOpt As New PromptPointOptions(ControlChars.CrLf & "DS> Starting Point:")
                            Dim MvbSel As PromptPointResult = SupExtEditor.ActEdt.GetPoint(MvbOpt)
                            If MvbSel.Status = PromptStatus.OK Then
                                Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    ' The move is dragged from the picked start point inside its
                                    ' own transaction.
                                    SupExtEditor.DragMove(SupExtEditor.ActEdt, SSet.Value, MvbSel.Value)
                                    Trn.Commit()
                                End Using
                            End If
                        End If

                    Case "Rotate"
                        Dim RotFilCol As New List(Of TypedValue)
                        RotFilCol.Add(New TypedValue(DxfCode.Start, "MTEXT"))
                        RotFilCol.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))
                        Dim RotFil As New SelectionFilter(RotFilCol.ToArray)
                        Dim SSet As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(RotFil)
                        If SSet.Status = PromptStatus.OK Then
                            Dim RtaOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> New Angle (Azimuth):")
                            Dim RtaSel As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(RtaOpt)
                            If RtaSel.Status = PromptStatus.OK Then
                                ' The entered azimuth is converted by Azimuth2Math before it is
                                ' assigned to each tag's Rotation.
                                Dim NewAng As Double = SupGenMath.Azimuth2Math(RtaSel.Value)
                                Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    For Each ObjId As ObjectId In SSet.Value.GetObjectIds
                                        Dim TagMtx As MText = DirectCast(ObjId.GetObject(OpenMode.ForWrite), MText)
                                        TagMtx.Rotation = NewAng
                                    Next
                                    Trn.Commit()
                                End Using
                            End If
                        End If

                    Case "eXit"
                        ' "eXit" and any other status, such as Enter or a cancel, end the loop.
                        FifDon = True

                End Select

            Else ' Exit command
                FifDon = True
            End If
        End While

        'Clean up marker text entities
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' All tags created by this run are erased, including ones that were moved or rotated,
            ' because their ids stayed in TagMdrLst.
            SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, TagMdrLst)
            Trn.Commit()
        End Using

        'Unregister XDATA APPID from the database
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' The application name is removed only after the tags are erased, so none of this
            ' command's tags still carry xdata under it.
            SupExtDatabase.RegAppDel(SupExtDatabase.ActDbs, AppNam)
            Trn.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Thins the vertices of each selected figure with SupExtPoint3d.Weed, using a deflection angle
    ''' and minimum and maximum distances, and rebuilds the figure from the remaining points with no
    ''' bulges. Only figures that SupExtEntity.MultiPoint accepts are changed. The vertex counts
    ''' before and after, over all figures, are reported as a percent reduction.
    ''' </summary>
    Public Sub Weed()
        '
        ' Command: PS_WEED
        '

        'Set command help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Warning: Removes arc segments contained in polylines.", True)

        '< SELECT FIGURE >

        'Select Figure Entities
        SupExtEditor.ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Figures ...")

        'Set the selection filter
        Dim SFilCol As New List(Of TypedValue)
        SFilCol.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SFil As New SelectionFilter(SFilCol.ToArray)

        'Ask user to select objects
        Dim SSetR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SFil)
        If SSetR.Status <> PromptStatus.OK Then Exit Sub

        'Solicit input
        Dim DefAngOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Deflection Angle:")
        DefAngOpt.AllowNone = True
        DefAngOpt.DefaultValue = CDbl(SupExtRegistry.RegGetValue("ToolPac", "FigVtxWed", "DefAng", 2.0))
        Dim DefAngRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(DefAngOpt)
        ' Each of the three values must return OK; the stored defaults from FigVtxWed are used
        ' when the user presses Enter.
        If DefAngRes.Status <> PromptStatus.OK Then Exit Sub

        Dim MinDisOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Minimum Distance:")
        MinDisOpt.AllowNone = True
        MinDisOpt.DefaultValue = CDbl(SupExtRegistry.RegGetValue("ToolPac", "FigVtxWed", "MinDis", 5.0))
        Dim MinDisRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(MinDisOpt)
        If MinDisRes.Status <> PromptStatus.OK Then Exit Sub

        Dim MaxDisOpt As New PromptDoubleOptions(ControlChars.CrLf & "DS> Maximum Distance:")
        MaxDisOpt.AllowNone = True
        MaxDisOpt.DefaultValue = CDbl(SupExtRegistry.RegGetValue("ToolPac", "FigVtxWed", "MaxDis", 10.0))
        Dim MaxDisRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(MaxDisOpt)
        If MaxDisRes.Status <> PromptStatus.OK Then Exit Sub

        'Save settings
        SupExtRegistry.RegPutValue("ToolPac", "FigVtxWed", "DefAng", DefAngRes.Value)
        SupExtRegistry.RegPutValue("ToolPac", "FigVtxWed", "MinDis", MinDisRes.Value)
        SupExtRegistry.RegPutValue("ToolPac", "FigVtxWed", "MaxDis", MaxDisRes.Value)

        Dim VawCnt As UInteger, ToVCnt As UInteger
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction    'Begin transaction
            Dim BdbRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            For Each Soid As ObjectId In SSetR.Value.GetObjectIds
                Dim FigEnt As Entity = DirectCast(Trans.GetObject(Soid, OpenMode.ForWrite), Entity)         'Get figure read/write pointer
                Dim FigPnt As List(Of Point3d) = Vertex3dList.Points(SupExtFigures.GetData(FigEnt))
                ' Every figure's vertices count towards the total, whether or not it is weeded.
                ToVCnt += CUInt(FigPnt.Count)                                         'Add vertex count to total vertex count
                If SupExtEntity.MultiPoint(FigEnt) Then
                    Dim VerLst As New List(Of Vertex3d)
                    ' Weed changes FigPnt in place; the count after it is the number of points
                    ' kept.
                    SupExtPoint3d.Weed(FigPnt, DefAngRes.Value, MinDisRes.Value, MaxDisRes.Value)
                    For Each Loc As Point3d In FigPnt
                        VerLst.Add(New Vertex3d(Loc))
                    Next Loc
                    SupExtFigures.SetData(FigEnt, VerLst)
                    ' The weeded count adds the points kept for weeded figures and the full count
                    ' for figures left alone.
                    VawCnt += CUInt(FigPnt.Count)  'Add vertex count to weeded vertex count
                Else
                    VawCnt += CUInt(FigPnt.Count)
                End If
            Next Soid

            Trans.Commit()

        End Using
        ' VB's "/" on two UInteger values gives a Double, so the ratio keeps its fraction: 200
        ' vertices weeded to 150 gives (1 - 0.75) × 100 = 25.0%.
        Dim Fper As Single = CSng((1 - (VawCnt / ToVCnt)) * 100)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Weeded " & ToVCnt.ToString & " vertices to " & VawCnt.ToString & " vertices ... " & Format(Fper, "0.0") & "% Reduction", True)

    End Sub

#End Region

#Region " PATHS COMMAND UTILITY FUNCTIONS "


    ''' <summary>
    ''' Routine to close a figure.
    ''' </summary>
    ''' <param name="FigOid">ObjectID of figure to be closed.</param>
    ''' <remarks>
    ''' 
    ''' </remarks>
    Private Sub FigClose(ByVal FigOid As ObjectId, Optional ByVal BldCls As Boolean = False)

        'Set up AutoCAD elements
        Dim AcdDbt As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
        ' The figure is opened through TopTransaction, so a transaction must already be running;
        ' the Close command starts one around its calls.
        Dim ObjEnt As Entity = DirectCast(AcdDbt.GetObject(FigOid, OpenMode.ForWrite), Entity)

        'Close figure
        If Not SupExtEntity.IsClosed(ObjEnt) Then
            ' In "Building" mode PolyBldgClose works out one more point from the vertex positions.
            ' It is appended and the figure is then closed; if IsValid rejects that point the
            ' figure is left open. There is no Spline case here, so splines are not changed in
            ' this mode.
            If BldCls Then                                  'Building close specified
                Dim FigEnd As Point3d
                Dim FigVer As List(Of Vertex3d) = SupExtFigures.GetData(ObjEnt)
                FigEnd = SupExtPolyline.PolyBldgClose(Vertex3dList.Points(FigVer))              'Calculate an end point
                If SupExtPoint3d.IsValid(FigEnd) Then                                           'Set method based on object type
                    Select Case ObjEnt.GetType.Name                                             'AutoCAD NAME: MLN, LWP, POL, PO2, P3D, LIN, SPL, 3DF
                        Case "Mline"
                            Dim FigPlm As Mline = DirectCast(ObjEnt, Mline)
                            FigPlm.AppendSegment(FigEnd)
                            FigPlm.IsClosed = True
                        Case "Polyline"
                            Dim FigPly As Polyline = DirectCast(ObjEnt, Polyline)
                            ' Adding at NumberOfVertices puts the new vertex after the last one,
                            ' with zero bulge and zero widths, before the closed flag joins it
                            ' back to the first.
                            FigPly.AddVertexAt(FigPly.NumberOfVertices, SupExtPoint3d.To2D(FigEnd), 0.0, 0.0, 0.0)
                            FigPly.Closed = True
                        Case "Polyline2d"
                            Dim FigPl2 As Polyline2d = DirectCast(ObjEnt, Polyline2d)
                            ' The new vertex takes the polyline's properties, is appended, and is
                            ' then registered with the transaction; the Using block only disposes
                            ' the wrapper.
                            Using Ver2d As New Vertex2d
                                Ver2d.SetPropertiesFrom(FigPl2)
                                Ver2d.Position = FigEnd
                                FigPl2.AppendVertex(Ver2d)
                                AcdDbt.AddNewlyCreatedDBObject(Ver2d, True)
                            End Using
                            FigPl2.Closed = True
                        Case "Polyline3d"
                            Dim FigPl3 As Polyline3d = DirectCast(ObjEnt, Polyline3d)
                            Using Ver3d As New PolylineVertex3d
                                Ver3d.SetPropertiesFrom(FigPl3)
                                Ver3d.Position = FigEnd
                                FigPl3.AppendVertex(Ver3d)
                                AcdDbt.AddNewlyCreatedDBObject(Ver3d, True)
                            End Using
                            FigPl3.Closed = True
                    End Select
                End If
            Else   ' Normal close specified
                ' In normal mode only the closed flag is set, which joins the last vertex back to
                ' the first without adding a vertex.
                Select Case ObjEnt.GetType.Name

                    Case "Mline" ' Extension confirmed
                        Dim FigPlm As Mline = DirectCast(ObjEnt, Mline)
                        FigPlm.IsClosed = True

                    Case "Polyline" ' Extension confirmed
                        Dim FigPly As Polyline = DirectCast(ObjEnt, Polyline)
                        FigPly.Closed = True

                    Case "Polyline2d" ' Extension confirmed
                        Dim FigPl2 As Polyline2d = DirectCast(ObjEnt, Polyline2d)
                        FigPl2.Closed = True

                    Case "Polyline3d" ' Extension confirmed
                        Dim FigPl3 As Polyline3d = DirectCast(ObjEnt, Polyline3d)
                        FigPl3.Closed = True

                    Case "Spline"
                        ' The spline is downgraded to read and closed by running SPLINEDIT through
                        ' RunCommand.
                        ObjEnt.DowngradeOpen()                                              'to ReadOnly(forRead)
                        Using ArgRes As New ResultBuffer
                            ' The leading underscores choose the command's and option's global
                            ' names, so they work in any language version of AutoCAD.
                            ArgRes.Add(New TypedValue(CInt(Autodesk.AutoCAD.Runtime.LispDataType.Text), "_SPLINEDIT"))      'Add "SPLINEDIT" atom (close command)
                            ArgRes.Add(New TypedValue(CInt(Autodesk.AutoCAD.Runtime.LispDataType.ObjectId), FigOid))        'Add the OBJECTID
                            ArgRes.Add(New TypedValue(CInt(Autodesk.AutoCAD.Runtime.LispDataType.Text), "_C"))              'Add "Close" argument
                            ArgRes.Add(New TypedValue(CInt(Autodesk.AutoCAD.Runtime.LispDataType.Text), ""))                'Add "Exit" argument
                            SupExtEditor.RunCommand(ArgRes)                                     'Run command
                        End Using

                End Select

            End If
        End If
    End Sub

    ''' <summary>
    ''' Routine to set the starting vertex of a closed figure.
    ''' </summary>
    ''' <param name="FigOid">ObjectID of figure to be changed.</param>
    ''' <param name="NewOrg">Vertex location to become the new origin.</param>
    ''' <remarks>
    ''' 
    ''' </remarks>
    Private Sub FigOrigin(ByVal FigOid As ObjectId, ByVal NewOrg As Point3d)

        'Take out readOnly when running a transaction
        Dim AcdEnt As Entity = DirectCast(FigOid.GetObject(OpenMode.ForWrite), Entity)
        Dim VerLst As List(Of Vertex3d) = SupExtFigures.GetData(AcdEnt)
        Dim PntLst As List(Of Point3d) = Vertex3dList.Points(VerLst)
        ' List.Contains and IndexOf compare with Point3d's Equals, so NewOrg must equal a vertex
        ' point as Equals sees it; otherwise the figure is left unchanged.
        If PntLst.Contains(NewOrg) Then
            ' IndexOf returns the first match, so when two vertices share the position the earlier
            ' one becomes the origin.
            Dim NewInd As Integer = PntLst.IndexOf(NewOrg)
            Dim NewVerLst As New List(Of Vertex3d)
            ' The new list runs from NewInd to the end and then from 0 up to just before NewInd.
            ' With five vertices and NewInd 2 the order is 2 3 4 0 1, five
            ' entries in all.
            For NewSeg As Integer = NewInd To VerLst.Count - 1
                NewVerLst.Add(VerLst.Item(NewSeg))
            Next NewSeg
            For NewSeg As Integer = 0 To NewInd - 1
                NewVerLst.Add(VerLst.Item(NewSeg))
            Next NewSeg
            ' Vertices move with their bulges, so each segment keeps its arc as the order rotates.
            SupExtFigures.SetData(AcdEnt, NewVerLst)
        End If

    End Sub

    ''' <summary>
    ''' Reverses the vertex order of one figure, moving bulges onto the vertex that now starts each
    ''' segment, then, for a closed figure, hands the old first point to FigOrigin.
    ''' </summary>
    Private Sub FigReverse(ByVal FigOid As ObjectId)

        'Take out readOnly when running a transaction.
        Dim AcdEnt As Entity = DirectCast(FigOid.GetObject(OpenMode.ForWrite), Entity)
        ' VerLst is kept in its original order for reading, while VerRev, from a second GetData
        ' call, is overwritten vertex by vertex.
        Dim VerLst As List(Of Vertex3d) = SupExtFigures.GetData(AcdEnt)
        Dim VerRev As List(Of Vertex3d) = SupExtFigures.GetData(AcdEnt)
        For I As Integer = 0 To VerLst.Count - 1
            ' Points are taken from the far end. For P0, P1, P2 with bulges b0, b1, b2, the new
            ' order is P2, P1, P0.
            VerRev(I).Point = VerLst.Item(VerLst.Count - I - 1).Point
            If I < VerLst.Count - 1 Then
                ' Each new vertex takes the inverted bulge of the segment it now starts: in the
                ' example, P2 gets Inverted(b1) and P1 gets Inverted(b0).
                VerRev(I).Bulge = SupGenDouble.Inverted(VerLst.Item(VerLst.Count - I - 2).Bulge)
            Else
                ' The last new vertex, P0 in the example, takes the inverted bulge of the old last
                ' vertex, b2, which belongs to the closing segment.
                VerRev(I).Bulge = SupGenDouble.Inverted(VerLst.Item(VerLst.Count - 1).Bulge)
            End If
        Next I
        ' The reversed list is written before any origin change, so FigOrigin reads the reversed
        ' vertices.
        SupExtFigures.SetData(AcdEnt, VerRev)
        ' For a closed figure the old first point goes to FigOrigin, which rotates the list so that point leads again.
        If SupExtEntity.IsClosed(AcdEnt) Then FigOrigin(FigOid, VerLst.Item(0).Point)

    End Sub

    Private Sub FigStraighten(ByVal FigOid As ObjectId, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d)

        'take out readOnly when running a transaction
        Dim AcdEnt As Entity = DirectCast(FigOid.GetObject(OpenMode.ForWrite), Entity)
        ' The vertex list is read once, then trimmed and written back in one step.
        Dim VerLst As List(Of Vertex3d) = SupExtFigures.GetData(AcdEnt)
        ' Both picks have to match vertex locations; otherwise the figure is left unchanged.
        Dim BegInd As Integer = Vertex3dList.IndexOf(VerLst, BegPnt)
        Dim EndInd As Integer = Vertex3dList.IndexOf(VerLst, EndPnt)
        If (BegInd = -1) OrElse (EndInd = -1) Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> One or more picks were not on figure vertices !!!", True)
            Exit Sub
        End If
        ' After the swap BegInd is always the lower index, so the removal loop below can run
        ' downward between them.
        If BegInd > EndInd Then
            AppSupport.SwapWith(BegPnt, EndPnt)
            AppSupport.SwapWith(BegInd, EndInd)
        End If
        ' Removing from the higher index down keeps the lower indexes valid. With picks at 1 and
        ' 4, vertices 3 and 2 are removed and 0, 1, 4, 5 remain; adjacent picks remove nothing.
        For Ipnt As Integer = EndInd - 1 To BegInd + 1 Step -1
            VerLst.RemoveAt(Ipnt)
        Next Ipnt
        ' The shortened list is written back, leaving the two picked vertices joined by one
        ' straight segment plus whatever bulge the lower one carries.
        SupExtFigures.SetData(AcdEnt, VerLst)

    End Sub

#End Region

End Module
