' Interactive AutoCAD commands that inspect and edit selected linear figures (arcs, lines,
' multilines, polylines and splines). Each figure's vertex list is read through GetData and
' changes go back through SetData or SetElevList. Most commands follow one path: prompt for a
' filtered selection, offer keyword options whose default is read from the registry and saved
' back, then open a transaction on ActDbs, change each figure and commit. The private helpers
' FigClose, FigOrigin, FigReverse and FigStraighten take an ObjectId and open it through the
' caller's transaction, so they must run while one is open. Marker routines such as DrawDot and
' DrawText leave transient graphics that the commands tell the user to clear with REGENALL.
' Commands that change OSMODE or OSNAPZ save the old value and set it back after their picks.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Forms

''' <summary>
''' The module holds no fields; each command keeps its state in locals, and only the registry
''' defaults and the drawing itself carry over from one run to the next.
''' </summary>
Public Module PathCmdUtils

    ''' <summary>
    ''' Audit figure geometry for errors. Errors are displayed and may be removed using the REGENALL command
    ''' </summary>
    Public Sub Audit()
        ' Clear the editor and set menu text
        DrawClear(ActEdt)
        SetCommandHelp(ActEdt, "")
        ' Prompt user for selected figures
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FigFltLst As New List(Of TypedValue)
        ' The DxfCode.Start filter keeps only entities whose DXF names appear in the comma list,
        ' so other objects are dropped from the selection before any code opens them; most
        ' commands below reuse this same list.
        FigFltLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FigFlt As SelectionFilter = New SelectionFilter(FigFltLst.ToArray())
        Dim FigPsr As PromptSelectionResult = ActEdt.GetSelection(FigFlt)
        ' A cancelled or empty selection leaves the status other than OK, so the command ends
        ' before the option prompt and before any registry value is written.
        If FigPsr.Status <> PromptStatus.OK Then Exit Sub
        ' Prompt for audit option
        Dim KeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Option:")
        KeyOpt.Keywords.Add("All")
        KeyOpt.Keywords.Add("Closing")
        KeyOpt.Keywords.Add("Duplicates")
        KeyOpt.Keywords.Add("Intersects")
        KeyOpt.Keywords.Add("Region")
        ' The default keyword is the option saved under FigGeoAud by the last run, falling back to
        ' All; the result is written back right after the prompt so the next run offers the same
        ' choice.
        KeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigGeoAud", "PriOpt", "All")
        Dim KeyRes As PromptResult = ActEdt.GetKeywords(KeyOpt)
        ' Both OK and Keyword statuses are taken as a chosen option; a cancel or any other status
        ' exits before the choice is stored.
        If KeyRes.Status <> PromptStatus.OK And KeyRes.Status <> PromptStatus.Keyword Then Exit Sub
        RegPutValue("ToolPac", "FigGeoAud", "PriOpt", KeyRes.StringResult)
        ' Selected audit option
        Dim FigAdt As String = KeyRes.StringResult
        ' List to hold error points for display
        Dim ErrMrk As New List(Of KeyValuePair(Of String, Extents3d))
        ' One transaction covers the reading of every figure and nothing is written to the
        ' figures. Intersection dots are drawn as they are found, while the text labels are placed
        ' only after the transaction closes, from the extents collected in ErrMrk.
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Each figure runs through the checks chosen by FigAdt on its own and can add one
            ' ErrMrk entry per failed check. With All, a single figure may get up to four labels,
            ' all at the centre of the same extents.
            For Each FigId As ObjectId In FigPsr.Value.GetObjectIds
                Dim ErrAdd As Boolean = False
                Dim FigObj As Entity = FigId.GetObject(OpenMode.ForRead)
                ' FigCrd keeps vertices with their bulges and feeds the closure and duplicate
                ' checks, while FigPts, from Points with -1.0, is the point list whose consecutive
                ' pairs are tested as segments for intersections.
                Dim FigCrd As List(Of Vertex3d) = FigObj.GetData
                Dim FigPts As List(Of Point3d) = FigObj.Points(-1.0)
                ' Check for closure
                If FigAdt = "All" Or FigAdt = "Closing" Then
                    ' A figure is labelled only when its closed flag is not set and ClosesBad is
                    ' true, so a figure already flagged closed is never labelled by this check.
                    If Not FigObj.IsClosed And FigCrd.ClosesBad Then ErrMrk.Add(New KeyValuePair(Of String, Extents3d)("Improperly\PClosed\PFigure", FigObj.GeometricExtents))
                End If
                ' Check for duplicate vertices
                If FigAdt = "All" Or FigAdt = "Duplicates" Then
                    ' Duplicates are judged by HasDuplicates on the full vertex list, and one
                    ' label is added however many duplicates it finds.
                    If FigCrd.HasDuplicates Then
                        ErrMrk.Add(New KeyValuePair(Of String, Extents3d)("Duplicate\PVertices\PDetected", FigObj.GeometricExtents))
                    End If
                End If
                ' Check for intersections
                If FigAdt = "All" Or FigAdt = "Intersects" Then
                    Dim PtiInt As Point3d = Point3d.Origin
                    ' Only these result codes of PntIntDirDir are acted on; any other code
                    ' returned for a pair of segments is ignored.
                    Dim PtiVal As List(Of Integer) = New List(Of Integer)({1, 3, 4})
                    ' Every segment is paired with every segment, itself included, so a figure
                    ' with n points makes (n-1)² calls. For example, 5 points give 4 segments and
                    ' 16 calls, and each crossing pair is tested twice, once in each order.
                    For BegInt = 0 To FigPts.Count - 2 ' first segment point for intersection
                        Dim End1 As Point3d = FigPts(BegInt + 0)
                        Dim End2 As Point3d = FigPts(BegInt + 1)
                        For BeglLp = 0 To FigPts.Count - 2 ' second segment point for intersection
                            Dim Bseg1 As Point3d = FigPts(BeglLp + 0)
                            Dim Bseg2 As Point3d = FigPts(BeglLp + 1)
                            ' PtiInt is handed to PntIntDirDir for each pair, and its value after
                            ' the call is where the dot is drawn when the code is accepted.
                            Dim Result As Integer = PntIntDirDir(End1, End2, Bseg1, Bseg2, PtiInt)
                            If PtiVal.Contains(Result) Then
                                ' Code 1 always counts. Codes 3 and 4 count only when the first
                                ' segment's end is not the second's start and the first's start is
                                ' not the second's end. This leaves out neighbouring segments
                                ' meeting at their shared vertex in either order, such as segments
                                ' 2 and 3 of a figure.
                                If Result = 1 Then
                                    DrawDot(ActEdt, PtiInt, 10)
                                    ' ErrAdd only records that at least one crossing was found; a
                                    ' dot is drawn for each accepted pair, but the figure gets a
                                    ' single label.
                                    ErrAdd = True
                                ElseIf (Result = 3 Or Result = 4) AndAlso
                                                   Not End2.Equals(Bseg1) AndAlso
                                                   Not End1.Equals(Bseg2) Then
                                    DrawDot(ActEdt, PtiInt, 10)
                                    ErrAdd = True
                                End If
                            End If
                        Next BeglLp ' second segment
                    Next BegInt ' first segment
                    ' If intersection(s) was found, add to marker list
                    If ErrAdd Then
                        ErrMrk.Add(New KeyValuePair(Of String, Extents3d)("Self\PIntersecting\PFigure", FigObj.GeometricExtents))
                    End If
                End If
                ' Check if region can be created
                If FigAdt = "All" Or FigAdt = "Region" Then
                    ' The figure itself is the only curve given to Region.CreateFromCurves, which
                    ' raises an exception when the curves cannot form a region. The returned
                    ' collection is disposed at once because only success or failure matters and
                    ' nothing is added to the drawing.
                    Dim RgnCrv = New DBObjectCollection : RgnCrv.Add(FigObj)
                    Try
                        Region.CreateFromCurves(RgnCrv).Dispose()
                    Catch RgnErr As System.Exception
                        ErrMrk.Add(New KeyValuePair(Of String, Extents3d)("Region\PCheck\PFailed", FigObj.GeometricExtents))
                    End Try
                End If
            Next FigId ' figure id
            ActTrn.Commit()
        End Using
        ' Place error markers in current drawing
        If ErrMrk.Count > 0 Then
            ' Labels are placed only when at least one check failed; otherwise the user gets a
            ' single message that nothing was found.
            For Each ChkPnt As KeyValuePair(Of String, Extents3d) In ErrMrk
                ' The key text carries \P, the MText paragraph-break code, between its words, and
                ' is placed at the centre of the figure's extents at the drawing's current text
                ' size.
                DrawText(ActEdt, ChkPnt.Value.Center, ChkPnt.Key, ActDbs.Textsize, 0.0, 1)
            Next
            EchoString(ActEdt, "DS> Use the REGENALL command to remove markers.", True)
        Else
            EchoString(ActEdt, "DS> No errors detected in selected geometry.", True)
        End If
    End Sub

    ''' <summary>
    ''' Break figures at a specified distance, elevation, intersection with a surface or at it's vertices
    ''' </summary>
    Public Sub Break()
        ' Clear the editor and set menu text
        SetCommandHelp(ActEdt, "")
        ' Prompt user for selected figures
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FigFltLst As New List(Of TypedValue)
        FigFltLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FigFlt As SelectionFilter = New SelectionFilter(FigFltLst.ToArray())
        Dim FigPsr As PromptSelectionResult = ActEdt.GetSelection(FigFlt)
        If FigPsr.Status <> PromptStatus.OK Then Exit Sub
        ' Prompt for break method
        Dim KeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Option:")
        KeyOpt.Keywords.Add("Distance")
        KeyOpt.Keywords.Add("Elevation")
        KeyOpt.Keywords.Add("Surface")
        KeyOpt.Keywords.Add("Vertices")
        ' The last option used is read from the FigBrkElv registry entry with Elevation as
        ' fallback. The new choice is stored before the option-specific prompts, so a later cancel
        ' still keeps it as the default.
        KeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigBrkElv", "PriOpt", "Elevation")
        Dim KeyRes As PromptResult = ActEdt.GetKeywords(KeyOpt)
        If KeyRes.Status <> PromptStatus.OK And KeyRes.Status <> PromptStatus.Keyword Then Exit Sub
        RegPutValue("ToolPac", "FigBrkElv", "PriOpt", KeyRes.StringResult)
        ' Each option builds a list of points per figure and passes it to Break with True.
        ' Distance and Elevation open a transaction for each figure, while Surface and Vertices
        ' use one transaction for the whole selection.
        Select Case KeyRes.StringResult
            Case "Distance"
                Dim BrkDis As New PromptDoubleOptions(vbCrLf & "DS> Break Distance:")
                ' A zero step would leave the For loop below with a loop variable that never
                ' advances, so zero is refused at the prompt.
                BrkDis.AllowZero = False
                Dim DblRes As PromptDoubleResult = ActEdt.GetDouble(BrkDis)
                If DblRes.Status <> PromptStatus.OK Then Exit Sub
                For Each FigId As ObjectId In FigPsr.Value.GetObjectIds
                    Dim CrvLst As New List(Of Point3d)
                    Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim FigObj As Entity = FigId.GetObject(OpenMode.ForRead)
                        ' The Entity is cast to Curve because the total length and the points
                        ' along it come from the Curve methods GetDistanceAtParameter and
                        ' GetPointAtDist.
                        Dim FigCrv As Curve = CType(FigObj, Curve)
                        ' The loop bound is the length along the figure and the step is the break
                        ' distance. For example, a distance of 25 on a figure with a length of 60
                        ' breaks at 25 and 50.
                        For BrkDst = DblRes.Value To FigCrv.GetDistanceAtParameter(FigCrv.EndParam) Step DblRes.Value
                            CrvLst.Add(FigCrv.GetPointAtDist(BrkDst))
                        Next
                        ' The points go to Break only after the loop has covered the whole length,
                        ' so all breaks for a figure are passed in one call.
                        FigObj.Break(CrvLst, True)
                        ActTrn.Commit()
                    End Using
                Next FigId
            Case "Elevation"
                Dim BrkElv As New PromptDoubleOptions(vbCrLf & "DS> Break Elevation:")
                Dim ElvRes As PromptDoubleResult = ActEdt.GetDouble(BrkElv)
                If ElvRes.Status <> PromptStatus.OK Then Exit Sub
                For Each FigId As ObjectId In FigPsr.Value.GetObjectIds
                    Dim BrkLst As New List(Of Point3d)
                    Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim FigObj As Entity = FigId.GetObject(OpenMode.ForRead)
                        ' Only vertex points are used here, so the elevation is searched on the
                        ' straight pairs between consecutive vertices.
                        Dim FigPts As List(Of Point3d) = FigObj.GetData.Points
                        ' Close figures that have not been explcitly closed with a "Z" vertex
                        If Not FigPts.IsFlat(-1) Then
                            ' For a closed figure the first point is appended so the closing
                            ' segment from the last vertex back to the first is also tested; four
                            ' vertices then give four segments instead of three.
                            If FigObj.IsClosed Then FigPts.Add(FigPts(0))
                            For BegPts = 0 To FigPts.Count - 2 ' first point for possible break
                                ' Break points
                                Dim Point1 As Point3d = FigPts(BegPts + 0)
                                Dim Point2 As Point3d = FigPts(BegPts + 1)
                                ' A segment qualifies when Between accepts the target elevation
                                ' against the Z of its two ends. DistOnLine then gives a distance
                                ' from Point1, and PntOnLine turns it into the point on the
                                ' segment where the break is made.
                                If Between(ElvRes.Value, Point1.Z, Point2.Z) Then
                                    Dim BrkDsp As Double = Point1.DistOnLine(Point2, ElvRes.Value)
                                    Dim BrkPnt As Point3d = PntOnLine(Point1, Point2, BrkDsp)
                                    BrkLst.Add(BrkPnt)
                                End If
                            Next BegPts
                        End If
                        FigObj.Break(BrkLst, True)
                        ActTrn.Commit()
                    End Using
                Next FigId
            Case "Surface"
                Dim SegLst As New List(Of Point3d)
                Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' The surface is chosen inside the transaction. When IsValid rejects the
                    ' returned name no figure is touched, though the empty transaction is still
                    ' committed.
                    Dim SurNam As String = Surfaces.EditorSelect()
                    If SupExtStrings.IsValid(SurNam) Then
                        For Each FigId As ObjectId In FigPsr.Value.GetObjectIds
                            Dim FigObj As Entity = FigId.GetObject(OpenMode.ForRead)
                            Dim FigPts As List(Of Point3d) = Vertex3dList.Points(FigObj.GetData)
                            ' SegLst is renewed for each figure so the intersections found on one
                            ' figure are never applied to the next.
                            SegLst = New List(Of Point3d)
                            For SegCrd = 0 To FigPts.Count - 2
                                Dim FigPt1 As Point3d = FigPts(SegCrd + 0)
                                Dim FigPt2 As Point3d = FigPts(SegCrd + 1)
                                ' Each straight segment between consecutive vertices is
                                ' intersected with the surface on its own, so a segment adds at
                                ' most one point, and only points that pass IsValid are kept.
                                Dim IntPnt As Point3d = Surfaces.Intersection(SurNam, FigPt1, FigPt2)
                                If IntPnt.IsValid Then SegLst.Add(IntPnt)
                            Next 'figure coordinate
                            FigObj.Break(SegLst, True)
                        Next FigId 'figure identifier
                    End If
                    ActTrn.Commit()
                End Using
            Case "Vertices"
                Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    For Each FigId As ObjectId In FigPsr.Value.GetObjectIds
                        Dim FigObj As Entity = FigId.GetObject(OpenMode.ForRead)
                        Dim FigPts As List(Of Point3d) = Vertex3dList.Points(FigObj.GetData)
                        ' Every vertex point, the two ends included, is passed to Break as a break
                        ' point.
                        FigObj.Break(FigPts, True)
                    Next FigId
                    ActTrn.Commit()
                End Using
        End Select
    End Sub

    ''' <summary>
    ''' Close figures with "L" vertex or adjust bulge to force closure for "Z" vertexed figures
    ''' </summary>
    Public Sub Close()
        ' Clear the editor and set menu text
        SetCommandHelp(ActEdt, "")
        ' Prompt user for selected figures
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FigFltLst As New List(Of TypedValue)
        ' ARC and LINE are left out of this filter, so only the four listed types can be picked
        ' for closing.
        FigFltLst.Add(New TypedValue(DxfCode.Start, "MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FigFlt As SelectionFilter = New SelectionFilter(FigFltLst.ToArray())
        Dim FigPsr As PromptSelectionResult = ActEdt.GetSelection(FigFlt)
        If FigPsr.Status <> PromptStatus.OK Then Exit Sub
        ' Prompt for close option
        Dim KeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Close Option ")
        KeyOpt.Keywords.Add("Building")
        KeyOpt.Keywords.Add("Standard")
        ' The close style is stored under FigEdtCls and offered as the default next time, with
        ' Standard as fallback.
        KeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigEdtCls", "ClsOpt", "Standard")
        Dim KeyRes As PromptResult = ActEdt.GetKeywords(KeyOpt)
        ' Unlike the Audit and Break prompts, only an OK status continues here.
        If KeyRes.Status <> PromptStatus.OK Then Exit Sub
        RegPutValue("ToolPac", "FigEdtCls", "ClsOpt", KeyRes.StringResult)
        ' FigClose gets this transaction through TopTransaction, so it has to be called while this
        ' Using block is open; all figures are changed and committed together.
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each FigOid As ObjectId In FigPsr.Value.GetObjectIds
                ' Building is the only keyword that turns on the corner vertex; any other result
                ' calls FigClose with False, which only sets the closed state.
                FigClose(FigOid, KeyRes.StringResult = "Building")
            Next 'figure object identifier
            ActTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Convert figures to the specified object type
    ''' </summary>
    Public Sub Convert()
        ' Clear the editor and set menu text
        SetCommandHelp(ActEdt, "")
        ' Prompt user for selected figures
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FigFltLst As New List(Of TypedValue)
        FigFltLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FigFlt As SelectionFilter = New SelectionFilter(FigFltLst.ToArray())
        Dim FigPsr As PromptSelectionResult = ActEdt.GetSelection(FigFlt)
        If FigPsr.Status <> PromptStatus.OK Then Exit Sub
        ' Display selected types in command line
        Dim FigTyp As New List(Of String)
        ' The ids are copied into one ObjectIdCollection so the type report and the conversion
        ' below walk the same set in the same order.
        Dim FigSet As New ObjectIdCollection(FigPsr.Value.GetObjectIds)
        ' This first transaction only reads the entities to report their types before the user
        ' picks a target; it is separate from the transaction that writes.
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
            For Each FigOid As ObjectId In FigSet
                Dim FigElm As Entity = ActTrn.GetObject(FigOid, OpenMode.ForRead)
                FigTyp.CheckAdd(FigElm.GetType().ToString.SplitLast(""))
            Next 'object pointer
            ActTrn.Commit()
        End Using
        EchoString(ActEdt, "DS> Selected Types: " & FigTyp.Joined(","), True)
        ' Prompt for object conversion type
        Dim KeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Convert to ")
        KeyOpt.Keywords.Add("2dPoly")
        KeyOpt.Keywords.Add("3dPoly")
        KeyOpt.Keywords.Add("Mline")
        KeyOpt.Keywords.Add("Spline")
        ' Unlike the other commands, the target type is neither read from nor saved to the
        ' registry, and 2dPoly is the fixed default.
        KeyOpt.Keywords.Default = "2dPoly"
        Dim KeyRes As PromptResult = ActEdt.GetKeywords(KeyOpt)
        If KeyRes.Status <> PromptStatus.OK Then Exit Sub
        ' FigErs gathers only the figures that were converted; a figure already of the target type
        ' is skipped and so is never erased.
        Dim FigErs As New List(Of ObjectId)
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Model space is opened for write once, and every new entity is appended there,
            ' whatever space the original was in.
            Dim ActBlk As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            For Each FigOid As ObjectId In FigSet
                Dim FigCrv As Entity = ActTrn.GetObject(FigOid, OpenMode.ForWrite)
                Dim FigVrt As List(Of Vertex3d) = FigCrv.GetData
                ' FigOpn holds the closed state of the source and is passed on as the closed flag
                ' of the new 2D polyline, 3D polyline and multiline.
                Dim FigOpn As Boolean = FigCrv.IsClosed
                Select Case KeyRes.StringResult.ToUpper
                    Case "2DPOLY"
                        ' The class name Polyline is the lightweight polyline, so a selected
                        ' LWPOLYLINE is skipped while older 2D polylines and the other types are
                        ' rebuilt.
                        If Not FigCrv.GetType().Name.ToUpper = "POLYLINE" Then
                            Using FigCct As Polyline = New Polyline(FigVrt.Count)
                                FigCct.SetPropertiesFrom(FigCrv)
                                For FigVtx = 0 To FigVrt.Count - 1
                                    ' Each vertex is added at its own index with its bulge, its Z
                                    ' dropped by To2D and both widths zero; the number given to
                                    ' the constructor is only the vertex count.
                                    FigCct.AddVertexAt(FigVtx, FigVrt(FigVtx).Point.To2D, FigVrt(FigVtx).Bulge, 0.0, 0.0)
                                Next
                                FigCct.Closed = FigOpn
                                ' Plinegen makes the linetype pattern run continuously across
                                ' vertices instead of restarting at each one.
                                FigCct.Plinegen = True
                                ActBlk.AppendEntity(FigCct)
                                ActTrn.AddNewlyCreatedDBObject(FigCct, True)
                            End Using
                            FigErs.Add(FigOid)
                        End If
                    Case "3DPOLY"
                        If Not FigCrv.GetType().Name.ToUpper = "POLYLINE3D" Then
                            ' The 3D polyline is built from the points, appended and added to the
                            ' transaction, and only then given the full vertex list through
                            ' SetData.
                            Using FigCct As Polyline3d = New Polyline3d(Poly3dType.SimplePoly, FigVrt.ToCollection, FigOpn)
                                FigCct.SetPropertiesFrom(FigCrv)
                                ActBlk.AppendEntity(FigCct)
                                ActTrn.AddNewlyCreatedDBObject(FigCct, True)
                                FigCct.SetData(FigVrt)
                            End Using
                            FigErs.Add(FigOid)
                        End If
                    Case "MLINE"
                        If Not FigCrv.GetType().Name.ToUpper = "MLINE" Then
                            Using FigCct As Mline = New Mline
                                FigCct.SetPropertiesFrom(FigCrv)
                                ' The multiline takes the drawing's current multiline style and
                                ' the CMLSCALE value, with the world Z axis as its normal. Only
                                ' vertex points are appended, so bulges are not carried over.
                                FigCct.Style = ActDbs.CmlstyleID
                                FigCct.Scale = GetSystemVariable("CMLSCALE")
                                FigCct.Normal = Vector3d.ZAxis
                                For FigVtx = 0 To FigVrt.Count - 1
                                    FigCct.AppendSegment(FigVrt(FigVtx).Point)
                                Next
                                FigCct.IsClosed = FigOpn
                                ActBlk.AppendEntity(FigCct)
                                ActTrn.AddNewlyCreatedDBObject(FigCct, True)
                            End Using
                            FigErs.Add(FigOid)
                        End If
                    Case "SPLINE"
                        If Not FigCrv.GetType().Name.ToUpper = "SPLINE" Then
                            ' The spline is fitted through the vertex points with order 4 and a
                            ' fit tolerance of 0.0; bulges are not used.
                            Using FigCct As Spline = New Spline(FigVrt.ToCollection, 4, 0.0)
                                FigCct.SetPropertiesFrom(FigCrv)
                                ActBlk.AppendEntity(FigCct)
                                ActTrn.AddNewlyCreatedDBObject(FigCct, True)
                            End Using
                            FigErs.Add(FigOid)
                        End If
                End Select
            Next 'figure identifier
            ' Remove original figures
            If GetSystemVariable("DELOBJ") > 0 Then ObjectErase(ActDbs, FigErs)
            ActTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Add vertices to selected figures where the distance bewtween vertices is greater than the target or user specified values
    ''' </summary>
    Public Sub Densify()
        ' Clear the editor and set menu text
        SetCommandHelp(ActEdt, "")
        ' Echo warning
        EchoString(ActEdt, "DS> Warning: Removes arc segments in selected figures !!!", True)
        ' Prompt user for selected figures
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FigFltLst As New List(Of TypedValue)
        FigFltLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FigFlt As SelectionFilter = New SelectionFilter(FigFltLst.ToArray())
        Dim FigPsr As PromptSelectionResult = ActEdt.GetSelection(FigFlt)
        If FigPsr.Status <> PromptStatus.OK Then Exit Sub
        ' Prompt for starting distance
        Dim MeaDis As New PromptDistanceOptions(vbCrLf & "DS> Target Distance:")
        ' The spacing default comes from the FigVtxDen registry entry, 10.0 if none is stored, and
        ' is saved back only after a distance is accepted.
        MeaDis.DefaultValue = RegGetValue("ToolPac", "FigVtxDen", "MeaDis", 10.0)
        ' GetDistance lets the user type the spacing or show it with two picks.
        Dim MeaVal As PromptDoubleResult = ActEdt.GetDistance(MeaDis)
        If MeaVal.Status <> PromptStatus.OK Then Exit Sub
        ' Save defaults to registry
        RegPutValue("ToolPac", "FigVtxDen", "MeaDis", MeaVal.Value)
        ' Loop through selection set adding points
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim BlkRcd As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            For Each FigOid As ObjectId In FigPsr.Value.GetObjectIds
                ' Cast figure object to curve and polyline for original coordinates
                Dim FigCrv As Curve = FigOid.GetObject(OpenMode.ForRead)
                ' The same object is fetched twice in one transaction: as a Curve for distance
                ' queries along it and as an Entity for GetData and SetData.
                Dim FigPly As Entity = FigOid.GetObject(OpenMode.ForWrite)
                ' Create a sorted list to collect the original and new vertices
                Dim DenCrd As New SortedDictionary(Of Double, Vertex3d)
                For Each FigVtx As Vertex3d In FigPly.GetData
                    Dim FigDst As Double = FigCrv.GetDistAtPoint(FigVtx.Point)
                    ' Only the point is carried into each new Vertex3d and the bulge is not
                    ' passed, in line with the opening warning. The original vertices are added
                    ' with Add, which raises an exception if two of them share a distance.
                    DenCrd.Add(FigDst, New Vertex3d(FigVtx.Point))
                Next 'figure vertex
                ' Points is called with the target spacing, and each point it returns is placed on
                ' the curve by its distance along it.
                Dim DenPnt As List(Of Point3d) = FigPly.Points(MeaVal.Value)
                For Each DenVtx As Point3d In DenPnt
                    Dim DenDst As Double = FigCrv.GetDistAtPoint(DenVtx)
                    ' A new point whose distance matches one already in the list is skipped, so
                    ' existing vertices are kept and not duplicated.
                    If Not DenCrd.ContainsKey(DenDst) Then DenCrd.Add(DenDst, New Vertex3d(DenVtx))
                Next 'point
                Dim FigVrt As New List(Of Vertex3d)(DenCrd.Count)
                For Each DenVrt As KeyValuePair(Of Double, Vertex3d) In DenCrd
                    FigVrt.Add(DenVrt.Value)
                Next 'kvp
                ' The merged, ordered list replaces the figure's vertices in one SetData call.
                FigPly.SetData(FigVrt)
            Next 'figure object identifier
            ActTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Assign specified elevations to a figures vertices
    ''' </summary>
    Public Sub Elevations()
        ' Clear the editor and set menu text
        SetCommandHelp(ActEdt, "")
        ' Prompt user for selected figures
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FigFltLst As New List(Of TypedValue)
        FigFltLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FigFlt As SelectionFilter = New SelectionFilter(FigFltLst.ToArray())
        Dim FigPsr As PromptSelectionResult = ActEdt.GetSelection(FigFlt)
        If FigPsr.Status <> PromptStatus.OK Then Exit Sub
        ' Prompt for elevation adjust method
        Dim KeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Method:")
        KeyOpt.Keywords.Add("Flatten")
        KeyOpt.Keywords.Add("Lower")
        KeyOpt.Keywords.Add("Raise")
        ' The method defaults to the last one used, kept under FigElvOpt, with Flatten as
        ' fallback.
        KeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigElvOpt", "PrcMth", "Flatten")
        Dim KeyRes As PromptResult = ActEdt.GetKeywords(KeyOpt)
        If KeyRes.Status <> PromptStatus.OK Then Exit Sub
        ' Prompt for elevation value
        Dim ElvNum As New PromptDoubleOptions(vbCrLf & "DS> Value:")
        ' Zero and negative values are accepted, so Flatten can set 0 or a negative elevation and
        ' Lower or Raise can take a signed amount; the default shown is 0.
        ElvNum.AllowZero = True : ElvNum.AllowNegative = True : ElvNum.AllowNone = True
        ElvNum.DefaultValue = 0
        Dim NumStr As PromptDoubleResult = ActEdt.GetDouble(ElvNum)
        If NumStr.Status <> PromptStatus.OK Then Exit Sub
        ' Save defaults to registry
        RegPutValue("ToolPac", "FigElvOpt", "PrcMth", KeyRes.StringResult)
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Get the current figure
            Dim ActBlk As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            For Each FigOid As ObjectId In FigPsr.Value.GetObjectIds
                ' Cast figure object ID to polyline object
                Dim FigObj As Entity = ActTrn.GetObject(FigOid, OpenMode.ForWrite)
                Dim FigCrd As List(Of Vertex3d) = FigObj.GetData
                ' Each vertex's Z is rebuilt: Flatten sets the value, Lower subtracts it and Raise
                ' adds it. For a vertex at 102.5 and a value of 2 the results are 2, 100.5 and
                ' 104.5.
                For Each FigVtx As Vertex3d In FigCrd
                    Dim FigElv As Double = FigVtx.Point.Z
                    Select Case KeyRes.StringResult
                        Case "Flatten" : FigElv = NumStr.Value
                        Case "Lower" : FigElv = FigElv - NumStr.Value
                        Case "Raise" : FigElv = FigElv + NumStr.Value
                    End Select
                    FigVtx.Point = New Point3d(FigVtx.Point.X, FigVtx.Point.Y, FigElv)
                Next 'vertex
                ' Only the elevations are written back through SetElevList, so X, Y and bulges are
                ' left as they were.
                FigObj.SetElevList(FigCrd.Elevations)
            Next 'object identifier
            ActTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Grade a figure between two direct line of sight vertices verifed to exist in the figure geometry
    ''' </summary>
    Public Sub Grade()
        ' Clear the editor and set menu text
        SetCommandHelp(ActEdt, "")
        ' Prompt user for entity selection
        Dim EntOpt As New PromptEntityOptions(vbLf & "DS> Select Figure:")
        EntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Passing True admits subclasses of each class as well; a lightweight polyline is refused
        ' with the reject message.
        EntOpt.AddAllowedClass(GetType(Line), True)
        EntOpt.AddAllowedClass(GetType(Polyline3d), True)
        EntOpt.AddAllowedClass(GetType(Spline), True)
        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(EntOpt)
        If EntRes.Status <> PromptStatus.OK Then Exit Sub
        Dim FigOid As ObjectId = EntRes.ObjectId
        ' Prompt for grade method
        Dim KeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Method ")
        KeyOpt.Keywords.Add("Elevations")
        KeyOpt.Keywords.Add("Grade")
        KeyOpt.Keywords.Add("Plane")
        KeyOpt.Keywords.Add("proJect")
        KeyOpt.Keywords.Add("Report")
        ' The method is stored under FigGrdElv, default Elevations, as soon as it is chosen and
        ' before any point is picked.
        KeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigGrdElv", "PrcMth", "Elevations")
        Dim KeyRes As PromptResult = ActEdt.GetKeywords(KeyOpt)
        If KeyRes.Status <> PromptStatus.OK Then Exit Sub
        RegPutValue("ToolPac", "FigGrdElv", "PrcMth", KeyRes.StringResult)
        Using ActTrn As Transaction = DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            ' Get the current figure
            Dim FigObj As Entity = CType(ActTrn.GetObject(FigOid, OpenMode.ForWrite), Entity)
            Dim FigCrv As List(Of Vertex3d) = FigObj.GetData
            ' Define start and end points
            Dim BegPnt As Point3d, EndPnt As Point3d, OsmSav As Int16
            ' Adjust elevations unless a report was requested
            If KeyRes.StringResult.ToUpper <> "REPORT" Then
                ' OSMODE is saved and set to 1, the endpoint snap, so picks land on vertices. It
                ' is set back after the whole branch, which every early way out below reaches,
                ' since they use Exit Select rather than leaving the Sub.
                OsmSav = GetSystemVariable("OSMODE")
                EchoString(ActEdt, "DS> Osnap set to EndPoint ...", True)
                SetSystemVariable("OSMODE", 1I)
                ' Prompt for segment start point
                Dim BegOpt As New PromptPointOptions(vbLf & "DS> Figure Start Point (Enter for Beginning):")
                ' Any status other than OK, whether Enter or a cancel, falls back to the first
                ' vertex of the figure; the end pick below falls back to the last vertex the same
                ' way.
                BegOpt.AllowNone = True
                Dim BegRes As PromptPointResult = ActEdt.GetPoint(BegOpt)
                If BegRes.Status = PromptStatus.OK Then
                    BegPnt = BegRes.Value
                Else
                    BegPnt = FigCrv.Points.First
                End If
                If BegPnt.IsValid Then
                    DrawTriangle(ActEdt, BegPnt, 10)
                    ' Prompt for segment end point
                    Dim EndOpt As New PromptPointOptions(vbLf & "DS> Figure Ending Point (Enter for Last):")
                    EndOpt.AllowNone = True
                    Dim EndRes As PromptPointResult = ActEdt.GetPoint(EndOpt)
                    If EndRes.Status = PromptStatus.OK Then
                        EndPnt = EndRes.Value
                    Else
                        EndPnt = FigCrv.Points.Last
                    End If
                    If EndPnt.IsValid Then
                        DrawTriangle(ActEdt, EndPnt, 10)
                        ' Determine if range is valid, show error if not and exit
                        Dim BegPntExt As Boolean = False
                        Dim EndPntExt As Boolean = False
                        Dim CrvPntLst As List(Of Point3d) = Vertex3dList.Points(FigCrv)
                        ' A pick counts as found when any vertex matches it within FuzzEquals, and
                        ' one match is enough to go on. Each method below then looks up both picks
                        ' with IndexOf and changes nothing unless both are found.
                        For Each CrvPnt As Point3d In CrvPntLst
                            If CrvPnt.FuzzEquals(BegPnt) Then BegPntExt = True
                            If CrvPnt.FuzzEquals(EndPnt) Then EndPntExt = True
                        Next
                        If BegPntExt Or EndPntExt Then
                            ' If picks were acceptable, forward to respective method
                            Select Case KeyRes.StringResult.ToUpper
                                ' proJect shares the elevation prompts and index checks with
                                ' Elevations; the branch further down then chooses between
                                ' interpolating by distance and projecting onto the line between
                                ' the picks.
                                Case "ELEVATIONS", "PROJECT" ' Project option substituted
                                    Dim SegLen As Double
                                    Dim BegElvOpt As New PromptDoubleOptions(vbLf & "DS> Starting Elevation:")
                                    BegElvOpt.AllowNone = True
                                    ' Each elevation prompt offers the current Z of its pick as
                                    ' the default.
                                    BegElvOpt.DefaultValue = BegPnt.Z
                                    Dim BegElvRes As PromptDoubleResult = ActEdt.GetDouble(BegElvOpt)
                                    If BegElvRes.Status <> PromptStatus.OK Then Exit Select
                                    Dim EndElvOpt As New PromptDoubleOptions(vbLf & "DS> Ending Elevation:")
                                    EndElvOpt.AllowNone = True
                                    EndElvOpt.DefaultValue = EndPnt.Z
                                    Dim EndElvRes As PromptDoubleResult = ActEdt.GetDouble(EndElvOpt)
                                    If EndElvRes.Status <> PromptStatus.OK Then Exit Select
                                    Dim BegPntIdx As Integer = Vertex3dList.IndexOf(FigCrv, BegPnt)
                                    Dim EndPntIdx As Integer = Vertex3dList.IndexOf(FigCrv, EndPnt)
                                    If BegPntIdx > -1 AndAlso EndPntIdx > -1 Then
                                        ' The entered elevations are put on the picked points
                                        ' before any swap, so each stays with its own pick if the
                                        ' order is reversed below.
                                        BegPnt.SetElevAbsolute(BegElvRes.Value)
                                        EndPnt.SetElevAbsolute(EndElvRes.Value)
                                        ' Reverse the points if they are not in order
                                        If BegPntIdx > EndPntIdx Then
                                            ' Picks made against the vertex order are swapped,
                                            ' points and indices together, so the loops always run
                                            ' from the lower index to the higher. Picks at vertex
                                            ' 7 and then vertex 2 are processed as 2 to 7, with
                                            ' their elevations exchanged.
                                            AppSupport.SwapWith(BegPnt, EndPnt)
                                            AppSupport.SwapWith(BegPntIdx, EndPntIdx)
                                        End If
                                        If KeyRes.StringResult.ToUpper = "ELEVATIONS" Then
                                            Dim BegVtx As Vertex3d, EndVtx As Vertex3d
                                            BegVtx = FigCrv(BegPntIdx) : BegVtx.Point.SetElevAbsolute(BegPnt.Z)
                                            EndVtx = FigCrv(EndPntIdx) : EndVtx.Point.SetElevAbsolute(EndPnt.Z)
                                            ' SegLen holds the rise from the start pick to the end
                                            ' pick, which is shared out along the path in
                                            ' proportion to distance.
                                            SegLen = EndPnt.Z - BegPnt.Z
                                            Dim CrvDst As Double = 0
                                            ' CrvDst is the path length from start to end vertex,
                                            ' adding up each segment's Distance with that
                                            ' segment's bulge passed in.
                                            For SegLst = BegPntIdx To EndPntIdx - 1
                                                CrvDst += FigCrv(SegLst).Point.Distance(FigCrv(SegLst + 1).Point, FigCrv(SegLst).Bulge)
                                            Next
                                            Dim SegDst As Double = 0
                                            For VtxLst = BegPntIdx To EndPntIdx - 1
                                                ' Each vertex gets the start Z plus the rise times
                                                ' its share of the path so far. With segments of 30
                                                ' and 70 rising from 100 to 110, the middle vertex
                                                ' gets 100 + 10 × 0.3 = 103. The end vertex is not
                                                ' visited by this loop.
                                                Dim SegRat As Double = SegDst / CrvDst
                                                Dim SegDlt As Double = SegLen * SegRat
                                                Dim NewElv As Double = BegPnt.Z + SegDlt
                                                FigCrv(VtxLst).Point.SetElevAbsolute(NewElv)
                                                SegDst += FigCrv(VtxLst).Point.Distance(FigCrv(VtxLst + 1).Point, FigCrv(VtxLst).Bulge)
                                            Next
                                        Else
                                            ' For proJect, a straight line from start to end pick
                                            ' stands for the grade. Each vertex from start to end,
                                            ' both included, takes the Z of SnapPoint on that line
                                            ' for its own position.
                                            Using SegLin As Line = New Line(BegPnt, EndPnt)
                                                For NewElv = BegPntIdx To EndPntIdx
                                                    Dim PrjPnt As Point3d = SegLin.SnapPoint(FigCrv(NewElv).Point)
                                                    FigCrv(NewElv).Point.SetElevAbsolute(PrjPnt.Z)
                                                Next
                                            End Using
                                        End If
                                        FigObj.SetElevList(FigCrv.Elevations)
                                    Else
                                        EchoString(ActEdt, "DS> One or more picks were not on figure vertices !!!", True)
                                    End If
                                    Exit Select
                                Case "GRADE"
                                    Dim BegElvOpt1 As New PromptDoubleOptions(vbLf & "DS> Starting Elevation:")
                                    BegElvOpt1.AllowNone = True
                                    BegElvOpt1.DefaultValue = BegPnt.Z
                                    Dim BegElvRes1 As PromptDoubleResult = ActEdt.GetDouble(BegElvOpt1)
                                    If BegElvRes1.Status <> PromptStatus.OK Then Exit Select
                                    ' The default percent slope is rise over the distance between
                                    ' the picks times 100; a rise of 2 over 50 offers 4.
                                    Dim SegLen1 As Double = BegPnt.Distance(EndPnt, False)
                                    Dim SegDlt1 As Double = EndPnt.Z - BegPnt.Z
                                    Dim SegSlp1 As New PromptDoubleOptions(vbLf & "DS> Percent Slope:")
                                    SegSlp1.DefaultValue = SegDlt1 / SegLen1 * 100
                                    Dim SegSlp2 As PromptDoubleResult = ActEdt.GetDouble(SegSlp1)
                                    If SegSlp2.Status <> PromptStatus.OK Then Exit Select
                                    Dim SegPct As Double = SegSlp2.Value
                                    Dim BegPntIdx As Integer = Vertex3dList.IndexOf(FigCrv, BegPnt)
                                    Dim EndPntIdx As Integer = Vertex3dList.IndexOf(FigCrv, EndPnt)
                                    If BegPntIdx > -1 AndAlso EndPntIdx > -1 Then
                                        Dim CrvElv As Double = BegElvRes1.Value
                                        ' Walking forward, each vertex takes CrvElv, and then
                                        ' CrvElv grows by the next segment's distance times the
                                        ' percent. From 100 at 2% over segments of 25 and 50, the
                                        ' vertices get 100, 100.5 and 101.5.
                                        If BegPntIdx < EndPntIdx Then
                                            For VtxLst = BegPntIdx To EndPntIdx
                                                FigCrv(VtxLst).Point.SetElevAbsolute(CrvElv)
                                                If VtxLst < EndPntIdx Then CrvElv += FigCrv(VtxLst).Point.Distance(FigCrv(VtxLst + 1).Point, FigCrv(VtxLst).Bulge) * (SegPct / 100)
                                            Next
                                        Else
                                            ' Walking backward, the same steps run from the start
                                            ' pick down to the end pick, using the bulge held by
                                            ' the lower vertex of each segment. There is no swap
                                            ' here, so in both directions the start pick keeps the
                                            ' entered elevation.
                                            For VtxLst = BegPntIdx To EndPntIdx Step -1
                                                FigCrv(VtxLst).Point.SetElevAbsolute(CrvElv)
                                                If VtxLst > EndPntIdx Then CrvElv += FigCrv(VtxLst).Point.Distance(FigCrv(VtxLst - 1).Point, FigCrv(VtxLst - 1).Bulge) * (SegPct / 100)
                                            Next
                                        End If
                                        FigObj.SetElevList(FigCrv.Elevations)
                                    Else
                                        EchoString(ActEdt, "DS> One or more picks were not on figure vertices !!!", True)
                                    End If
                                    Exit Select
                                Case "PLANE"
                                    ' With OSNAPZ at 1, snapped points take the current elevation
                                    ' instead of their own Z. It is switched to 0 so the plane
                                    ' picks keep their Z, and the saved value is set back at the
                                    ' end of this case on every path through it.
                                    Dim AsmSav As Int16 = GetSystemVariable("OSNAPZ")
                                    If AsmSav = 1 Then
                                        EchoString(ActEdt, "DS> OSNAPZ set to 0 (Use Z-value of picked point) ...", True)
                                        SetSystemVariable("OSNAPZ", 0I)
                                    End If
                                    Dim PlnOpt1 As New PromptPointOptions(vbLf & "DS> Plane Start:")
                                    Dim PlnRes1 As PromptPointResult = ActEdt.GetPoint(PlnOpt1)
                                    If PlnRes1.Status = PromptStatus.OK Then
                                        DrawSquare(ActEdt, PlnRes1.Value, 10)
                                        EchoString(ActEdt, "", True)
                                        EchoString(ActEdt, "DS> Plane Start Elevation: " & CType(PlnRes1.Value, Point3d).Z.ToString("0.000"), True)
                                        Dim PlnOpt2 As New PromptPointOptions(vbLf & "DS> Plane Direction:")
                                        ' The direction pick rubber-bands from the plane start.
                                        PlnOpt2.UseBasePoint = True
                                        PlnOpt2.BasePoint = PlnRes1.Value
                                        Dim PlnRes2 As PromptPointResult = ActEdt.GetPoint(PlnOpt2)
                                        If PlnRes2.Status = PromptStatus.OK Then
                                            DrawSquare(ActEdt, PlnRes2.Value, 10)
                                            ' Define the plane from its start, direction and slope
                                            Dim PlnBeg As Point3d = PlnRes1.Value
                                            Dim PlnEnd As Point3d = PlnRes2.Value
                                            Dim SegLen2 As Double = PlnBeg.Distance(PlnEnd, False)
                                            Dim SegDlt2 As Double = PlnEnd.Z - PlnBeg.Z
                                            Dim SegSlp3 As New PromptDoubleOptions(vbLf & "DS> Percent Slope:")
                                            ' The default slope comes from the two plane picks,
                                            ' rise over distance times 100.
                                            SegSlp3.DefaultValue = SegDlt2 / SegLen2 * 100
                                            Dim SegSlp4 As PromptDoubleResult = ActEdt.GetDouble(SegSlp3)
                                            If SegSlp4.Status = PromptStatus.OK Then
                                                Dim SegPct1 As Double = SegSlp4.Value
                                                ' The plane end is raised or lowered to match the
                                                ' entered slope; with a start at 100, a distance of
                                                ' 40 and 5%, it is set to 102.
                                                PlnEnd.SetElevAbsolute(PlnBeg.Z + SegLen2 * (SegPct1 / 100))
                                                Dim PlnAzm As Double = PlnBeg.Azimuth(PlnEnd)
                                                Dim PlnPln1 As Point3d = PntPolar(PlnEnd, PlnAzm + 270, SegLen2 * 0.5, PlnEnd.Z)
                                                ' Two points at half the pick distance on either
                                                ' side of the plane end are offset by 90 and 270
                                                ' from the azimuth, both at its Z. With the start
                                                ' point they give three points for the plane, which
                                                ' rises along the picked direction and stays level
                                                ' across it.
                                                Dim PlnPln2 As Point3d = PntPolar(PlnEnd, PlnAzm + 90, SegLen2 * 0.5, PlnEnd.Z)
                                                ' These indices are for the figure picks made
                                                ' earlier, not the plane picks, and they bound the
                                                ' run of vertices that is changed.
                                                Dim FigInx1 As Integer = Vertex3dList.IndexOf(FigCrv, BegPnt)
                                                Dim FigInx2 As Integer = Vertex3dList.IndexOf(FigCrv, EndPnt)
                                                If FigInx1 > -1 AndAlso FigInx2 > -1 Then
                                                    If FigInx1 > FigInx2 Then
                                                        AppSupport.SwapWith(BegPnt, EndPnt)
                                                        AppSupport.SwapWith(FigInx1, FigInx2)
                                                    End If
                                                    ' Project each vertex vertically onto the plane
                                                    For FigInx = FigInx1 To FigInx2
                                                        Dim CrPp As Point3d = FigCrv(FigInx).Point
                                                        ' Two points straight above the vertex, at Z 32000
                                                        ' and 30000, make a vertical ray. CrPp is passed to
                                                        ' RayPlaneIntersect, and its Z after the call
                                                        ' becomes the vertex elevation.
                                                        Dim CrPa As New Point3d(CrPp.X, CrPp.Y, 32000)
                                                        Dim CrPb As New Point3d(CrPp.X, CrPp.Y, 30000)
                                                        RayPlaneIntersect(CrPa, CrPb, PlnBeg, PlnPln1, PlnPln2, CrPp)
                                                        FigCrv(FigInx).Point.SetElevAbsolute(CrPp.Z)
                                                    Next
                                                    FigObj.SetElevList(FigCrv.Elevations)
                                                Else
                                                    EchoString(ActEdt, "DS> One or more picks were not on figure vertices !!!", True)
                                                End If
                                            End If
                                        End If
                                    End If
                                    SetSystemVariable("OSNAPZ", AsmSav)
                                    Exit Select
                            End Select
                        Else
                            EchoString(ActEdt, "DS> One or more picked points are not vertices of selected figure !!!", True)
                        End If
                    End If
                End If
                ' OSMODE is set back here for every grading method; the Report branch never
                ' changed it.
                SetSystemVariable("OSMODE", OsmSav)
                ' DrawClear removes the triangles and squares drawn at the picks.
                DrawClear(ActEdt)
            Else
                ' The report fills a grid with alternating rows. Each vertex gets a row with
                ' station and elevation, and each pair of vertices gets a row between them with
                ' grade, slope angle, ratio and the horizontal, vertical and slope distances.
                Using SlrGrd As New DataGridView
                    SlrGrd.AllowUserToAddRows = False
                    SlrGrd.RowHeadersVisible = False
                    SlrGrd.Columns.Add("COL001", "Station")
                    SlrGrd.Columns.Add("COL002", "Elevation")
                    SlrGrd.Columns.Add("COL003", "Grade")
                    SlrGrd.Columns.Add("COL004", "Slope")
                    SlrGrd.Columns.Add("COL005", "Ratio")
                    SlrGrd.Columns.Add("COL006", "H-Dist")
                    SlrGrd.Columns.Add("COL007", "V-Dist")
                    SlrGrd.Columns.Add("COL008", "S-Dist")
                    Dim Vtx As Integer = 0
                    Dim SegStr As Double, SegSta As Double, SegElv As Double, SegElo As Double
                    Dim VerDis As Double, HorDis As Double
                    Dim SlpPct As String, SlpDeg As String, SlpRat As String, HorStr As String, VerStr As String, SlpStr As String
                    For CrvLst = 0 To FigCrv.Count - 1
                        SegElv = FigCrv(CrvLst).Point.Z
                        If Vtx > 0 Then
                            ' Station runs along the path, adding each segment's Distance with the
                            ' bulge of its first vertex.
                            SegSta += FigCrv(CrvLst - 1).Point.Distance(FigCrv(CrvLst).Point, FigCrv(CrvLst - 1).Bulge)
                            ' HorDis is the station difference, the segment's path length, and
                            ' VerDis is the change in elevation from the previous vertex.
                            HorDis = SegSta - SegStr : VerDis = SegElv - SegElo
                            ' For HorDis 40 and VerDis 3, the row shows an S-Dist of 40.112, a
                            ' grade of 7.5%, an angle of 4.29° and a ratio of 13:1.
                            Dim FigSlp As Double = Math.Sqrt(HorDis ^ 2 + VerDis ^ 2)
                            ' IIf evaluates both branches, so the division also runs when HorDis
                            ' is 0. With Double values that gives an infinity or NaN rather than
                            ' an exception, and IIf then returns 0.
                            Dim SegPrc As Double = IIf(HorDis > 0, VerDis / HorDis * 100, 0)
                            Dim SegAng As Double = IIf(HorDis > 0, Rad2Deg(Math.Atan(VerDis / HorDis)), 0)
                            ' A level segment gets a ratio of 0 and shows 0:1; INF:1 appears only
                            ' when the ratio reaches 9999 or more.
                            Dim SegRto As Double = IIf(Not VerDis = 0.0, Math.Abs(HorDis) / Math.Abs(VerDis), 0)
                            SlpPct = Format(SegPrc, "0.0") & "%"
                            SlpDeg = Format(SegAng, "0.00") & "°"
                            SlpRat = IIf(SegRto < 9999, Format(SegRto, "0") & ":1", "INF:1")
                            HorStr = Format(HorDis, "0.00")
                            VerStr = Format(VerDis, "0.00")
                            SlpStr = Format(FigSlp, "0.000")
                            SlrGrd.Rows.Add("", "", SlpPct, SlpDeg, SlpRat, HorStr, VerStr, SlpStr, "")
                            ' Grade rows shade the Station and Elevation cells, and vertex rows
                            ' shade columns 2 to 7, so each row type leaves only its own values
                            ' unshaded.
                            SlrGrd(0, SlrGrd.Rows.Count - 1).Style.BackColor = System.Drawing.Color.Gainsboro
                            SlrGrd(1, SlrGrd.Rows.Count - 1).Style.BackColor = System.Drawing.Color.Gainsboro
                        End If
                        Dim StrSta As String = Format(SegSta, "0.00")
                        Dim StrElv As String = Format(SegElv, "##,###.000")
                        SlrGrd.Rows.Add(StrSta, StrElv, "", "", "", "", "", "")
                        For Clm As Integer = 2 To 7
                            SlrGrd(Clm, SlrGrd.Rows.Count - 1).Style.BackColor = System.Drawing.Color.Gainsboro
                        Next
                        ' The current station and elevation become the previous ones for the next
                        ' segment; Vtx only marks the first vertex, which has no segment row
                        ' before it.
                        SegStr = SegSta : SegElo = SegElv : Vtx += 1
                    Next
                    SlrGrd.PromptOutput()
                End Using
            End If
            ' Report leaves the figure as it was; for the other methods this commit keeps the
            ' elevation changes.
            ActTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Place markers at figure vertices, centroids, common vertices, elevation or surface crossings and origins
    ''' </summary>
    Public Sub Mark()
        ' Markers left from an earlier run are cleared before anything is asked.
        DrawClear(ActEdt)
        ' Clear the editor and set menu text
        SetCommandHelp(ActEdt, "")
        ' Set saved defaults
        Dim MrkSymTyp As String = RegGetValue("ToolPac", "FigMrkTmp", "SymTyp", "Point")
        ' The symbol and its size are read before the prompts and used only when drawing at the
        ' end, with Point and 10 as fallbacks.
        Dim MrkSymSiz As Integer = RegGetValue("ToolPac", "FigMrkTmp", "SymSiz", 10)
        ' Prompt user for selected figures
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FigFltLst As New List(Of TypedValue)
        FigFltLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FigFlt As SelectionFilter = New SelectionFilter(FigFltLst.ToArray())
        Dim FigPsr As PromptSelectionResult = ActEdt.GetSelection(FigFlt)
        If FigPsr.Status <> PromptStatus.OK Then Exit Sub
        ' Prompt for marker method
        Dim KeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Method:")
        KeyOpt.Keywords.Add("Centroids")
        KeyOpt.Keywords.Add("coMmon")
        KeyOpt.Keywords.Add("Elevation")
        KeyOpt.Keywords.Add("Origin")
        KeyOpt.Keywords.Add("Surface")
        KeyOpt.Keywords.Add("Type")
        KeyOpt.Keywords.Add("Vertices")
        KeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigMrkTmp", "PrcMth", "Vertices")
        Dim KeyRes As PromptResult = ActEdt.GetKeywords(KeyOpt)
        If KeyRes.Status <> PromptStatus.OK And KeyRes.Status <> PromptStatus.Keyword Then Exit Sub
        ' If symbol prompt for symbol
        If KeyRes.StringResult = "Type" Then
            ' Type only changes the stored symbol and size and then ends the command without
            ' marking; the next run draws with them.
            Dim KeySym As New PromptKeywordOptions(vbCrLf & "DS> Symbol:")
            KeySym.Keywords.Add("Dot")
            KeySym.Keywords.Add("Point")
            KeySym.Keywords.Add("Square")
            KeySym.Keywords.Add("Triangle")
            KeySym.Keywords.Default = MrkSymTyp
            Dim KeyPat As PromptResult = ActEdt.GetKeywords(KeySym)
            If KeyPat.Status <> PromptStatus.OK Then Exit Sub
            ' If not point, prompt for size and save defaults to registry
            If KeyPat.StringResult <> "Point" Then
                ' A size is asked for only for the drawn symbols; for Point only the symbol name
                ' is stored.
                Dim DefSiz As New PromptIntegerOptions(vbCrLf & "DS> Size:")
                DefSiz.DefaultValue = MrkSymSiz
                Dim SizRes As PromptIntegerResult = ActEdt.GetInteger(DefSiz)
                If SizRes.Status <> PromptStatus.OK Then Exit Sub
                ' Update defaults
                RegPutValue("ToolPac", "FigMrkTmp", "SymTyp", KeyPat.StringResult)
                RegPutValue("ToolPac", "FigMrkTmp", "SymSiz", SizRes.Value)
                MrkSymTyp = KeyPat.StringResult : MrkSymSiz = SizRes.Value
            Else
                RegPutValue("ToolPac", "FigMrkTmp", "SymTyp", "Point")
            End If
            Exit Sub
        Else
            ' Save defaults to registry
            RegPutValue("ToolPac", "FigMrkTmp", "PrcMth", KeyRes.StringResult)
        End If
        ' Collect marker locations
        Dim NewPnt As New List(Of Point3d)
        ' NewSeg is filled only by Origin, which places arrows; all other methods fill NewPnt.
        Dim NewSeg As New List(Of Segment)
        ' This transaction only reads figures and is closed before any marker is placed; Point
        ' markers open a second one to add entities.
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
            Select Case KeyRes.StringResult
                Case "Centroids"
                    For Each FigId As ObjectId In FigPsr.Value.GetObjectIds
                        Dim FigObj As Entity = ActTrn.GetObject(FigId, OpenMode.ForRead)
                        ' Each figure gives one centroid point, taken from its vertex points with
                        ' the AlwaysInside method.
                        NewPnt.Add(FigObj.GetData.Points.Centroid(SupExtPoint3d.CentroidMethod.AlwaysInside))
                    Next
                Case "coMmon"
                    ' Vertex points from all selected figures go into one list, so a vertex
                    ' repeated within a single figure is also reported as common.
                    Dim FigAll As New List(Of Point3d)
                    For Each FigOid As ObjectId In FigPsr.Value.GetObjectIds
                        Dim FigObj As Entity = ActTrn.GetObject(FigOid, OpenMode.ForRead)
                        FigAll.AddRange(Vertex3dList.Points(FigObj.GetData))
                    Next 'figure object identifier
                    ' Sorting by XY puts equal points next to each other, which the single pass
                    ' below depends on.
                    FigAll.Sort(AddressOf SupExtPoint3d.Point3dByXY)
                    Dim RecCnt1 As Integer = 0 'current
                    Dim RecCnt2 As Integer = 0 'matched
                    ' RecCnt1 points at the first point of the current run of equal points, and
                    ' RecCnt2 counts how many more followed it. A run is recorded once, when a
                    ' different point or the end of the list ends it. For example, A,A,A,B records
                    ' A a single time, when B is reached.
                    For RecLst1 = 1 To FigAll.Count - 1
                        Dim RecFlg As Boolean = False
                        ' Points match only on exactly equal X and Y. Z is not compared, so
                        ' vertices at the same plan position but different elevations count as
                        ' common.
                        If FigAll(RecLst1).X = FigAll(RecCnt1).X Then
                            If FigAll(RecLst1).Y = FigAll(RecCnt1).Y Then RecFlg = True
                        End If
                        If RecFlg Then
                            RecCnt2 += 1 ' increment match counter
                        Else
                            If RecCnt2 > 0 Then NewPnt.Add(FigAll(RecCnt1)) ' record was matched, so save it
                            RecCnt1 = RecLst1 : RecCnt2 = 0 ' save the current record for future comparisons
                        End If
                    Next 'figure point counter
                    If RecCnt2 > 0 Then NewPnt.Add(FigAll(RecCnt1)) ' last run was matched, so save it
                Case "Elevation"
                    Dim ElvOpt As New PromptDoubleOptions(vbCrLf & "DS> Elevation:")
                    Dim ElvRes As PromptDoubleResult = ActEdt.GetDouble(ElvOpt)
                    ' A cancelled elevation prompt ends this case with no points, and the command
                    ' then ends without markers.
                    If ElvRes.Status <> PromptStatus.OK Then Exit Select
                    Dim BrkElv As Double = ElvRes.Value
                    For Each FigId As ObjectId In FigPsr.Value.GetObjectIds
                        ' Cast the object to polyline
                        Dim FigObj As Entity = ActTrn.GetObject(FigId, OpenMode.ForRead)
                        Dim FigPts As List(Of Point3d) = Vertex3dList.Points(FigObj.GetData)
                        ' Close figures that have not been explcitly closed with a "Z" vertex
                        If Not FigPts.IsFlat(-1) Then
                            If FigObj.IsClosed Then FigPts.Add(FigPts(0))
                            For BegPts = 0 To FigPts.Count - 2 ' first point for possible break
                                ' Break points
                                Dim Point1 As Point3d = FigPts(BegPts + 0)
                                Dim Point2 As Point3d = FigPts(BegPts + 1)
                                If Between(BrkElv, Point1.Z, Point2.Z) Then
                                    Dim BrkDsp As Double = Point1.DistOnLine(Point2, BrkElv)
                                    Dim BrkPnt As Point3d = PntOnLine(Point1, Point2, BrkDsp)
                                    NewPnt.Add(BrkPnt)
                                End If
                            Next BegPts
                        End If
                    Next
                Case "Origin"
                    For Each FigOid As ObjectId In FigPsr.Value.GetObjectIds
                        Dim FigObj As Entity = ActTrn.GetObject(FigOid, OpenMode.ForRead)
                        ' The first two points from Points(0.0) give the start of the figure and
                        ' the direction its arrow points from there.
                        Dim FigPts As List(Of Point3d) = FigObj.Points(0.0)
                        NewSeg.Add(New Segment(FigPts(0), FigPts(1)))
                    Next 'figure object identifier
                Case "Surface"
                    Dim SurNam As String = Surfaces.EditorSelect()
                    If Not SupExtStrings.IsValid(SurNam) Then Exit Select
                    For Each FigOid As ObjectId In FigPsr.Value.GetObjectIds
                        Dim FigPts As List(Of Point3d) = Vertex3dList.Points(CType(FigOid.GetObject(OpenMode.ForRead), Entity).GetData)
                        For SegCrd = 0 To FigPts.Count - 2
                            Dim FigPt1 As Point3d = FigPts(SegCrd + 0)
                            Dim FigPt2 As Point3d = FigPts(SegCrd + 1)
                            Dim IntPnt As Point3d = Surfaces.Intersection(SurNam, FigPt1, FigPt2)
                            If IntPnt.IsValid Then NewPnt.Add(IntPnt)
                        Next 'figure coordinate
                    Next 'figure object identifier
                Case "Vertices"
                    For Each FigOid As ObjectId In FigPsr.Value.GetObjectIds
                        Dim FigObj As Entity = ActTrn.GetObject(FigOid, OpenMode.ForRead)
                        NewPnt.AddRange(Vertex3dList.Points(FigObj.GetData))
                    Next 'figure object identifier
            End Select
        End Using
        ' Place segment markers
        If NewSeg.Count > 0 Then
            For Each MrkSmt As Segment In NewSeg
                ' Each arrow sits at the figure's first point and points by azimuth toward its
                ' second, at the stored size.
                DrawArrow(ActEdt, MrkSmt.BegPnt, MrkSmt.BegPnt.Azimuth(MrkSmt.EndPnt), MrkSymSiz)
            Next
        End If
        ' Place point markers
        If NewPnt.Count > 0 Then
            ' Dot, Square and Triangle draw transient graphics that REGENALL removes, while Point
            ' adds DBPoint entities to model space that stay in the drawing.
            Select Case MrkSymTyp
                Case "Dot"
                    For Each MrkPnt As Point3d In NewPnt
                        DrawDot(ActEdt, MrkPnt, MrkSymSiz)
                    Next
                    EchoString(ActEdt, "DS> Use the REGENALL command to remove markers.", True)
                Case "Point"
                    Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim Model As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                        For Each MrkPnt As Point3d In NewPnt
                            ' SetDatabaseDefaults gives each point the current layer, color and
                            ' other settings of the working database before it is appended.
                            Dim DbsPnt As DBPoint = New DBPoint(MrkPnt) : DbsPnt.SetDatabaseDefaults()
                            Model.AppendEntity(DbsPnt)
                            ActTrn.AddNewlyCreatedDBObject(DbsPnt, True)
                        Next 'pointer
                        ActTrn.Commit()
                    End Using
                Case "Square"
                    For Each MrkPnt As Point3d In NewPnt
                        DrawSquare(ActEdt, MrkPnt, MrkSymSiz)
                    Next
                    EchoString(ActEdt, "DS> Use the REGENALL command to remove markers.", True)
                Case "Triangle"
                    For Each MrkPnt As Point3d In NewPnt
                        DrawTriangle(ActEdt, MrkPnt, MrkSymSiz)
                    Next
                    EchoString(ActEdt, "DS> Use the REGENALL command to remove markers.", True)
            End Select
        End If
    End Sub


    ''' <summary>
    ''' Make a duplicate figure offset by a specified horizontal and vertical distance
    ''' </summary>
    Public Sub Offsets()
        ' Clear the editor and set menu text
        SetCommandHelp(ActEdt, "")
        ' Prompt user for selected figures
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FigFltLst As New List(Of TypedValue)
        FigFltLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FigFlt As SelectionFilter = New SelectionFilter(FigFltLst.ToArray())
        Dim FigPsr As PromptSelectionResult = ActEdt.GetSelection(FigFlt)
        If FigPsr.Status <> PromptStatus.OK Then Exit Sub
        Dim HorDis As New PromptDoubleOptions(vbCrLf & "DS> Horizontal Distance:")
        ' Both distances default to their last values under FigDrwOfs, 10.0 horizontal and 0.0
        ' vertical if none are stored.
        HorDis.DefaultValue = RegGetValue("ToolPac", "FigDrwOfs", "HorDis", 10.0)
        Dim HorVal As PromptDoubleResult = ActEdt.GetDouble(HorDis)
        If HorVal.Status <> PromptStatus.OK Then Exit Sub
        Dim VerDis As New PromptDoubleOptions(vbCrLf & "DS> Vertical Distance:")
        VerDis.DefaultValue = RegGetValue("ToolPac", "FigDrwOfs", "VerDis", 0.0)
        Dim VerVal As PromptDoubleResult = ActEdt.GetDouble(VerDis)
        If VerVal.Status <> PromptStatus.OK Then Exit Sub
        Dim FlwOpt As New PromptKeywordOptions(vbCrLf & "DS> Flow Direction:")
        FlwOpt.Keywords.Add("Both")
        FlwOpt.Keywords.Add("Normal")
        FlwOpt.Keywords.Add("Reversed")
        FlwOpt.Keywords.Default = RegGetValue("ToolPac", "FigDrwOfs", "FloDir", "Normal")
        Dim FlwRes As PromptResult = ActEdt.GetKeywords(FlwOpt)
        If FlwRes.Status <> PromptStatus.OK Then Exit Sub
        Dim OfpBeg1 As New List(Of ObjectId)
        ' Save defaults to registry
        RegPutValue("ToolPac", "FigDrwOfs", "FloDir", FlwRes.StringResult)
        RegPutValue("ToolPac", "FigDrwOfs", "HorDis", HorVal.Value)
        RegPutValue("ToolPac", "FigDrwOfs", "VerDis", VerVal.Value)
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each FigOid As ObjectId In FigPsr.Value.GetObjectIds
                ' Cast figure object to curve for original coordinates
                Dim FigCrv As Curve = FigOid.GetObject(OpenMode.ForRead)
                ' Both calls Offsets twice, with N and with R; the other two keywords are passed
                ' as their full text, Normal or Reversed.
                If FlwRes.StringResult = "Both" Then
                    OfpBeg1.AddRange(FigCrv.Offsets("N", HorVal.Value, VerVal.Value))
                    OfpBeg1.AddRange(FigCrv.Offsets("R", HorVal.Value, VerVal.Value))
                Else
                    OfpBeg1.AddRange(FigCrv.Offsets(FlwRes.StringResult, HorVal.Value, VerVal.Value))
                End If
            Next
            ActTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Set the origin point (starting vertex) of a selected figure
    ''' </summary>
    Public Sub Origin()
        ' Clear the editor and set menu text
        SetCommandHelp(ActEdt, "")
        Dim EntOpt As New PromptEntityOptions(vbLf & "DS> Select Figure:")
        Dim FigFltLst As New List(Of TypedValue)
        FigFltLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(EntOpt)
        If EntRes.Status <> PromptStatus.OK Then Exit Sub
        Using ActTrn As Transaction = DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            ' Only a closed figure can take a new origin; an open one gets a message and stays
            ' unchanged.
            If CType(EntRes.ObjectId.GetObject(OpenMode.ForWrite), Entity).IsClosed Then
                Dim OsmSav As Int16 = GetSystemVariable("OSMODE")
                EchoString(ActEdt, "DS> Osnap set to EndPoint ...", True)
                ' OSMODE is saved and set to the endpoint snap so the pick lands on a vertex, then
                ' set back after the pick whatever its status.
                SetSystemVariable("OSMODE", 1I)
                Dim FigOpt As New PromptPointOptions(vbCrLf & "DS> Pick New Origin Point:")
                Dim FigRes As PromptPointResult = ActEdt.GetPoint(FigOpt)
                If FigRes.Status = PromptStatus.OK Then
                    ' FigOrigin looks for the picked point among the vertices by exact equality; a
                    ' point that misses every vertex leaves the figure as it was, with no message.
                    FigOrigin(EntRes.ObjectId, FigRes.Value)
                End If
                SetSystemVariable("OSMODE", OsmSav)
            Else
                EchoString(ActEdt, "DS> Selected Figure is Not Closed !!!", True)
            End If
            ActTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' List the vertex coordinates and arc radii of selected figures in a grid
    ''' </summary>
    Public Sub Output()
        ' Clear the editor and set menu text
        SetCommandHelp(ActEdt, "")
        ' Prompt user for selected figures
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FigFltLst As New List(Of TypedValue)
        FigFltLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FigFlt As SelectionFilter = New SelectionFilter(FigFltLst.ToArray())
        Dim FigPsr As PromptSelectionResult = ActEdt.GetSelection(FigFlt)
        If FigPsr.Status <> PromptStatus.OK Then Exit Sub
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
            Using SlrGrd As New DataGridView
                SlrGrd.AllowUserToAddRows = False
                SlrGrd.RowHeadersVisible = False
                ' Columns hold the figure handle, then northing, easting, elevation and arc
                ' radius; each figure starts with a row holding only its handle.
                SlrGrd.Columns.Add("COL001", "Name")
                SlrGrd.Columns.Add("COL002", "Northing")
                SlrGrd.Columns.Add("COL003", "Easting")
                SlrGrd.Columns.Add("COL004", "Elevation")
                SlrGrd.Columns.Add("COL005", "Radius")
                For Each FigOid As ObjectId In FigPsr.Value.GetObjectIds
                    Dim FigPly As Entity = ActTrn.GetObject(FigOid, OpenMode.ForRead)
                    Dim FigCrd As List(Of Vertex3d) = FigPly.GetData
                    Dim ObjHdl As String = FigPly.ObjectId.HandleString
                    SlrGrd.Rows.Add(ObjHdl, "", "", "", "")
                    ' The previous vertex and its bulge are carried across iterations so the
                    ' radius of the arc between two vertices can be written between their rows.
                    Dim VtxBul As Double = 0.0
                    Dim VtxCrd As Point3d = Nothing
                    For VtxLst = 0 To FigCrd.Count - 1
                        Dim VtxRcd As Vertex3d = FigCrd(VtxLst)
                        If VtxLst > 0 Then
                            If Not VtxBul = 0 Then
                                ' With bulge b, the arc's included angle is 4·atan|b|, so the
                                ' radius is half the chord over sin(2·atan|b|). A half circle,
                                ' bulge 1, on a chord of 20 gives 10 / sin 90° = 10.
                                Dim CnvRad As Double = Math.Abs(VtxCrd.Distance(VtxRcd.Point, False) / 2.0 / Math.Sin(Math.Atan(Math.Abs(VtxBul)) * 2.0))
                                SlrGrd.Rows.Add("", "", "", "", CnvRad)
                            End If
                        End If
                        ' Northing is the Y value and easting the X value, so Y is written before
                        ' X.
                        SlrGrd.Rows.Add("", VtxRcd.Point.Y, VtxRcd.Point.X, VtxRcd.Point.Z, "")
                        VtxCrd = VtxRcd.Point : VtxBul = VtxRcd.Bulge
                    Next
                Next
                SlrGrd.PromptOutput()
            End Using
            ActTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Project a specified curve onto a stored surface at user specified slope
    ''' </summary>
    Public Sub Project()
        ' Clear the editor and set menu text
        SetCommandHelp(ActEdt, "")
        Dim PrjSegOid As New List(Of ObjectId)
        Using PrjTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim PrjMsp As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            ' The surface is picked first; without a valid name the command only shows a message.
            Dim PrjSurNam As String = Surfaces.EditorSelect()
            If SupExtStrings.IsValid(PrjSurNam) Then
                ' Prompt for entity selection
                Dim PrjCrvObj As Curve = Nothing
                Dim PrjEntOpt As New PromptEntityOptions(vbLf & "DS> Base Object:")
                PrjEntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
                ' The Point keyword lets the user give a base point instead of picking an object.
                PrjEntOpt.Keywords.Add("Point")
                Dim PrjEntRes As PromptEntityResult = ActEdt.GetEntity(PrjEntOpt)
                If PrjEntRes.Status = PromptStatus.OK Then
                    PrjCrvObj = PrjEntRes.ObjectId.GetObject(OpenMode.ForRead)
                ElseIf PrjEntRes.Status = PromptStatus.Keyword Then
                    Dim PrjRefPnt As New PromptPointOptions(vbCrLf & "DS> Base Point:")
                    Dim PrjPntRes As PromptPointResult = ActEdt.GetPoint(PrjRefPnt)
                    If PrjPntRes.Status = PromptStatus.OK Then
                        ' The line made for a base point is never added to the drawing.
                        Dim PrjPnt As New Line
                        ' A zero-length line from the point to itself gives PrjCrvObj a Curve even
                        ' when only a point was given, so the code below handles both cases alike.
                        PrjPnt.StartPoint = PrjPntRes.Value
                        PrjPnt.EndPoint = PrjPntRes.Value
                        PrjCrvObj = PrjPnt
                    End If
                End If
                ' If an object was selected, do projection
                If Not PrjCrvObj Is Nothing Then
                    ' Prompt for slope
                    Dim PrjUseSlp As New PromptDoubleOptions(vbCrLf & "DS> Percent Slope:")
                    ' The slope default comes from FigPrjSur, 10.0 if none is stored, and is saved
                    ' once accepted.
                    PrjUseSlp.DefaultValue = RegGetValue("ToolPac", "FigPrjSur", "PerSlp", 10.0)
                    Dim PrjSlpRes As PromptDoubleResult = ActEdt.GetDouble(PrjUseSlp)
                    If PrjSlpRes.Status = PromptStatus.OK Then
                        RegPutValue("ToolPac", "FigPrjSur", "PerSlp", PrjSlpRes.Value)
                        Dim PrjFlg As Boolean = False
                        ' The jig runs again and again, with one projected segment for each
                        ' accepted run, until it returns any status other than OK.
                        While Not PrjFlg
                            Dim PrjSeg As Line = New Line
                            ' A fresh Line is given to each jig run and disposed at the end of the
                            ' pass, since it is never added to the drawing.
                            Dim PrjJig As New ProjectJig(PrjSeg)
                            PrjJig.PrjCrvObj = PrjCrvObj
                            PrjJig.PrjSurNam = PrjSurNam
                            PrjJig.PrjUseSlp = PrjSlpRes.Value
                            If PrjJig.Run = PromptStatus.OK Then
                                Dim PrjPnt As New List(Of Point3d)
                                PrjPnt.Add(PrjJig.PrjRefPnt)
                                PrjPnt.Add(PrjJig.PrjUsePnt)
                                ' Each accepted run adds an open two-vertex 3D polyline from
                                ' PrjRefPnt to PrjUsePnt to model space and records its id.
                                Using NewPly As Polyline3d = New Polyline3d(Poly3dType.SimplePoly, PrjPnt.ToCollection(), False)
                                    NewPly.SetDatabaseDefaults()
                                    PrjMsp.AppendEntity(NewPly)
                                    PrjTrn.AddNewlyCreatedDBObject(NewPly, True)
                                    PrjSegOid.Add(NewPly.ObjectId)
                                    ' A transient vector in the polyline's color is drawn along
                                    ' the new segment.
                                    ActEdt.DrawVector(PrjJig.PrjRefPnt, PrjJig.PrjUsePnt, NewPly.ColorIndex, False)
                                End Using
                            Else
                                PrjFlg = True
                            End If
                            PrjSeg.Dispose()
                        End While
                        DrawClear(ActEdt)
                    End If
                End If
            Else
                EchoString(ActEdt, "DS> No Surfaces or Invalid Surface Selected !!!", True)
            End If
            ' The transaction commits on every path, so polylines added before the jig ended are
            ' kept.
            PrjTrn.Commit()
        End Using
        DrawClear(ActEdt)
    End Sub

    ''' <summary>
    ''' Remove arc segments from figures
    ''' </summary>
    Public Sub RemoveArcs()
        ' Clear the editor and set menu text
        SetCommandHelp(ActEdt, "")
        ' Prompt user for selected figures
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FigFltLst As New List(Of TypedValue)
        FigFltLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FigFlt As SelectionFilter = New SelectionFilter(FigFltLst.ToArray())
        Dim FigPsr As PromptSelectionResult = ActEdt.GetSelection(FigFlt)
        If FigPsr.Status <> PromptStatus.OK Then Exit Sub
        Dim OptDst As New PromptDoubleOptions(vbCrLf & "DS> Middle Ordinate:")
        ' The middle ordinate default, 0.25 if none is stored, is kept under FigRemArc and saved
        ' once accepted.
        OptDst.DefaultValue = RegGetValue("ToolPac", "FigRemArc", "MidOrd", 0.25)
        Dim DblRes As PromptDoubleResult = ActEdt.GetDouble(OptDst)
        If DblRes.Status <> PromptStatus.OK Then Exit Sub
        RegPutValue("ToolPac", "FigRemArc", "MidOrd", DblRes.Value)
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
            For Each FigId As ObjectId In FigPsr.Value.GetObjectIds
                Dim FigObj As Entity = ActTrn.GetObject(FigId, OpenMode.ForRead)
                Dim FigVrt As List(Of Vertex3d) = FigObj.GetData
                ' Figures without bulges are not rewritten; the others have their arcs replaced by
                ' RemoveArcs with the entered middle ordinate before SetData.
                If FigVrt.HasBulges Then
                    FigVrt.RemoveArcs(DblRes.Value)
                    FigObj.SetData(FigVrt)
                End If
            Next 'figure object identifier
            ActTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Reverse the traverse direction of a figure
    ''' </summary>
    Public Sub Reverse()
        ' Clear the editor and set menu text
        SetCommandHelp(ActEdt, "")
        ' Prompt user for selected figures
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FigFltLst As New List(Of TypedValue)
        FigFltLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FigFlt As SelectionFilter = New SelectionFilter(FigFltLst.ToArray())
        Dim FigPsr As PromptSelectionResult = ActEdt.GetSelection(FigFlt)
        If FigPsr.Status <> PromptStatus.OK Then Exit Sub
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each FigOid As ObjectId In FigPsr.Value.GetObjectIds
                ' FigReverse opens each figure through this transaction, and for closed figures it
                ' also calls FigOrigin inside it.
                FigReverse(FigOid)
            Next 'figure object identifier
            ActTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Scale figure uniformly about a point
    ''' </summary>
    Public Sub Scale()
        ' Clear the editor and set menu text and marker
        SetCommandHelp(ActEdt, "")
        ' Prompt user for entity selection
        Dim EntOpt As New PromptEntityOptions(vbLf & "DS> Select Figure:")
        EntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        EntOpt.AddAllowedClass(GetType(Line), True)
        EntOpt.AddAllowedClass(GetType(Polyline), True)
        ' Only lines, lightweight polylines and 3D polylines, with their subclasses, can be
        ' picked.
        EntOpt.AddAllowedClass(GetType(Polyline3d), True)
        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(EntOpt)
        If EntRes.Status <> PromptStatus.OK Then Exit Sub
        ' Prompt user for scale basepoint
        Dim RefPtm As New PromptPointOptions(vbCrLf & "DS> Base Point:")
        ' The base point is fixed before the method prompt and is the centre of the scaling for
        ' both methods.
        Dim RefPtr As PromptPointResult = ActEdt.GetPoint(RefPtm)
        If RefPtr.Status <> PromptStatus.OK Then Exit Sub
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Get the selected figure
            Dim FigOid As ObjectId = EntRes.ObjectId
            Dim FigObj As Entity = ActTrn.GetObject(FigOid, OpenMode.ForWrite)
            Dim FigCrd As List(Of Vertex3d) = FigObj.GetData
            ' Prompt for scaling method
            Dim KeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Method:")
            KeyOpt.Keywords.Add("Area")
            KeyOpt.Keywords.Add("Length")
            ' The method is kept under FigSclOpt with Area as fallback.
            KeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigSclOpt", "PrcMth", "Area")
            Dim KeyRes As PromptResult = ActEdt.GetKeywords(KeyOpt)
            If KeyRes.Status = PromptStatus.OK Then
                ' Save defaults to registry
                RegPutValue("ToolPac", "FigSclOpt", "PrcMth", KeyRes.StringResult)
                ' Draw marker at base point
                DrawTriangle(ActEdt, RefPtr.Value, 10)
                Select Case KeyRes.StringResult
                    Case "Area"
                        Dim SltArc As Double = FigCrd.Area
                        Dim NewArc As New PromptDoubleOptions(vbCrLf & "DS> Target Area:") : NewArc.DefaultValue = SltArc
                        Dim NewAge As PromptDoubleResult = ActEdt.GetDouble(NewArc)
                        If NewAge.Status <> PromptStatus.OK Then Exit Select
                        Dim TarArc As Double = NewAge.Value
                        ' A target within 1e-8 of the current area leaves the figure unchanged.
                        If TarArc.FuzzEqual(SltArc, 0.00000001) Then Exit Select
                        Dim ArcItr As Integer = 0
                        Dim TmpArc As Double = 0.0
                        Dim IncFlg As Boolean = False
                        ' Area grows with the square of the factor, so the exact factor is the
                        ' square root of the ratio, and the search starts from 1.5 times the
                        ' ratio. To double an area it starts at 3, while the answer is about
                        ' 1.414.
                        Dim TmpScl As Double = (TarArc / SltArc) * 1.5
                        EchoString(ActEdt, "DS> Finding Scale Factor ... ", False)
                        DoEvents()
                        Dim RelVpr As Integer = 1
                        Dim TmpCrd As List(Of Vertex3d)
                        ' The loop gives up after 100000 trials; IncFlg is set only when a trial
                        ' area comes within the FuzzEqual tolerance of the target.
                        Do Until RelVpr > 100000
                            ' Each trial scales a fresh clone, so FigCrd keeps the original
                            ' vertices between trials.
                            TmpCrd = FigCrd.Clone
                            TmpCrd.Scale(RefPtr.Value, TmpScl)
                            TmpArc = TmpCrd.Area
                            ' The step is the relative error divided by 10. For a trial area of
                            ' 900 against a target of 200 it is (900-200)/900/10 ≈ 0.078, which is
                            ' taken off the factor.
                            Dim TmpVar As Double = (TmpArc - TarArc) / TmpArc / 10
                            If TmpArc.FuzzEqual(TarArc, 0.001) Then
                                IncFlg = True
                                Exit Do
                            Else
                                If TmpArc < TarArc Then TmpScl += Math.Abs(TmpVar)
                                If TmpArc > TarArc Then TmpScl -= Math.Abs(TmpVar)
                            End If
                            ArcItr += 1 : RelVpr += 1
                        Loop
                        If IncFlg Then
                            EchoString(ActEdt, "DS> Final Area " & TmpArc.ToString("0.0000") & " (" & TmpArc.Variance(TarArc).ToString("0.00") & "% Variance) in " & ArcItr & " Iterations", True)
                            ' Only the factor found is applied, to the entity itself with
                            ' Matrix3d.Scaling about the base point; a failed search leaves the
                            ' figure as it was.
                            FigObj.TransformBy(Matrix3d.Scaling(TmpScl, RefPtr.Value))
                        Else
                            EchoString(ActEdt, "DS> Scale By Area Failed!", True)
                        End If
                    Case "Length"
                        Dim SltLen As Double = FigCrd.Length
                        Dim NewLen As New PromptDoubleOptions(vbCrLf & "DS> Target Length:") : NewLen.DefaultValue = SltLen
                        Dim NewRes2 As PromptDoubleResult = ActEdt.GetDouble(NewLen)
                        If NewRes2.Status <> PromptStatus.OK Then Exit Select
                        Dim TarLen As Double = NewRes2.Value
                        If TarLen.FuzzEqual(SltLen, 0.00000001) Then Exit Select
                        ' Length scales in direct proportion, so the factor is the plain ratio;
                        ' going from 80 to 100 gives 1.25.
                        Dim ActScl As Double = TarLen / SltLen
                        FigObj.TransformBy(Matrix3d.Scaling(ActScl, RefPtr.Value))
                End Select
            End If
            ' DrawClear removes the base point triangle whether or not the figure was scaled.
            DrawClear(ActEdt)
            ActTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Extend or reduce the line, spline or polyline figure segment slect by nearest vertex
    ''' </summary>
    Public Sub Segment()
        ' Clear the editor and set menu text and marker
        SetCommandHelp(ActEdt, "")
        ' Prompt user for segement selection
        Dim SegOpt As New PromptEntityOptions(vbLf & "DS> Select Figure Segment:")
        SegOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        SegOpt.AddAllowedClass(GetType(Line), True)
        ' Only lines and 3D polylines can be picked; the pick point is kept to decide which end of
        ' the segment moves.
        SegOpt.AddAllowedClass(GetType(Polyline3d), True)
        Dim SegRes As PromptEntityResult = ActEdt.GetEntity(SegOpt)
        If SegRes.Status <> PromptStatus.OK Then Exit Sub
        Dim SegPrt As Boolean = True
        Dim SegFig As ObjectId = SegRes.ObjectId
        Dim SegMvP As Point3d = SegRes.PickedPoint
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim FigEnt As Entity = ActTrn.GetObject(SegFig, OpenMode.ForWrite)
            ' Only open figures that ClosesBad accepts are edited; a closed or improperly closed
            ' figure gets its own message.
            If Not FigEnt.IsClosed Then
                Dim FigCrd As List(Of Vertex3d) = FigEnt.GetData
                If Not FigCrd.ClosesBad Then
                    ' Find the segment vertices nearest the picked point
                    Dim NxtVtx As Double = CType(FigEnt, Curve).Segment(SegMvP)
                    Dim VtxDn0, VtxDn1 As Integer
                    ' The fractional part of NxtVtx picks the moving vertex: under 0.5 the lower
                    ' index moves and the next one stays fixed. So 2.3 moves vertex 2 about vertex
                    ' 3, and 2.7 moves vertex 3 about vertex 2.
                    If NxtVtx - Fix(NxtVtx) < 0.5 Then
                        VtxDn0 = CInt(Fix(NxtVtx) + 0.0)
                        VtxDn1 = CInt(Fix(NxtVtx) + 1.0)
                    Else
                        VtxDn0 = CInt(Fix(NxtVtx) + 1.0)
                        VtxDn1 = CInt(Fix(NxtVtx) + 0.0)
                    End If
                    ' SegPt2 is the vertex that moves and SegPt1 the fixed one; azimuth, distance
                    ' and slope are all measured from the fixed vertex toward the moving one.
                    Dim SegPt2 As Point3d = FigCrd(VtxDn0).Point
                    Dim SegPt1 As Point3d = FigCrd(VtxDn1).Point
                    Dim SegAzm As Double = SegPt1.Azimuth(SegPt2)
                    Dim SegDis As Double = SegPt1.Distance(SegPt2, False)
                    Dim SegSlp As Double = SegPt1.SlopeTo(SegPt2)
                    ' A dot marks the fixed vertex, a plus the pick, and an arrow the moving end
                    ' and its direction.
                    DrawDot(ActEdt, SegPt1, 10)
                    DrawPlus(ActEdt, SegMvP, 10)
                    DrawArrow(ActEdt, SegPt2, SegAzm, 10)
                    ' Prompt for method
                    Dim KeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Method:")
                    KeyOpt.Keywords.Add("Distance")
                    KeyOpt.Keywords.Add("Elevation")
                    KeyOpt.Keywords.Add("Surface")
                    ' The method is kept under FigExtEnd with Elevation as fallback.
                    KeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigExtEnd", "PrcMth", "Elevation")
                    Dim KeyRes As PromptResult = ActEdt.GetKeywords(KeyOpt)
                    If KeyRes.Status = PromptStatus.OK Then
                        ' Save defaults to registry
                        RegPutValue("ToolPac", "FigExtEnd", "PrcMth", KeyRes.StringResult)
                        ' Forward to selected method for processing
                        Dim FigPnt As Point3d
                        Select Case KeyRes.StringResult.ToUpper
                            Case "DISTANCE"
                                Dim Azm3d As Double = SegPt1.Distance(SegPt2, True)
                                EchoString(ActEdt, "DS> Current Segment (3D): " & Azm3d.ToString("0.000"), True)
                                Dim DstOpt As New PromptDoubleOptions(vbCrLf & "DS> Distance (3D):")
                                Dim DstRes As PromptDoubleResult = ActEdt.GetDouble(DstOpt)
                                If DstRes.Status <> PromptStatus.OK Then Exit Select
                                ' The ratio of 3D length to SegDis converts the entered 3D
                                ' distance to a plan distance. With a plan length of 40 and a rise
                                ' of 30, the 3D length is 50, so entering 100 gives 80 in plan and
                                ' an elevation 30 × 80/40 = 60 above the fixed vertex.
                                Dim DstTot As Double = Azm3d / SegDis
                                Dim DstElv As Double = SegPt2.Z - SegPt1.Z
                                Dim DstNew As Double = DstRes.Value / DstTot
                                Dim NewElv As Double = SegPt1.Z + (DstElv * (DstNew / SegDis))
                                FigCrd(VtxDn0).Point = PntPolar(SegPt1, SegAzm, DstNew, NewElv)
                            Case "ELEVATION"
                                ' A level segment has no slope to extend along, so this method is
                                ' refused and SegPrt stops the write below.
                                If Not SegSlp = 0 Then
                                    Dim ElvOpt As New PromptDoubleOptions(vbCrLf & "DS> Elevation:") : ElvOpt.DefaultValue = SegPt2.Z
                                    Dim ElvRes As PromptDoubleResult = ActEdt.GetDouble(ElvOpt)
                                    If ElvRes.Status <> PromptStatus.OK Then Exit Select
                                    ' The extra plan distance is the elevation change past the
                                    ' moving end divided by the slope. It is added to the current
                                    ' plan length before the new point is set along the same
                                    ' azimuth.
                                    Dim DstTot As Double = (ElvRes.Value - SegPt2.Z) / SegSlp
                                    Dim DstNew As Double = SegDis + DstTot
                                    FigPnt = PntPolar(SegPt1, SegAzm, DstNew, ElvRes.Value)
                                    FigCrd(VtxDn0).Point = FigPnt
                                Else
                                    EchoString(ActEdt, "DS> Flat Segment, Elevation Option Not Applicable !!!", True)
                                    SegPrt = False
                                    Exit Select
                                End If
                            Case "SURFACE"
                                Dim SurNam As String = Surfaces.EditorSelect()
                                If SupExtStrings.IsValid(SurNam) Then
                                    ' The moving vertex goes to the point Surfaces.Intersection
                                    ' returns for the two segment ends; if no valid point comes
                                    ' back, or no surface is chosen, the vertex stays where it
                                    ' was.
                                    Dim SegInt As Point3d = Surfaces.Intersection(SurNam, SegPt1, SegPt2)
                                    If SegInt.IsValid Then FigCrd(VtxDn0).Point = SegInt
                                End If
                        End Select
                        ' SetData runs unless the flat-segment case cleared SegPrt; a cancelled
                        ' prompt inside a method still writes back the unchanged vertex list.
                        If SegPrt Then FigEnt.SetData(FigCrd)
                    End If
                Else
                    EchoString(ActEdt, "DS> Selected Figure Is Improperly Closed !!!", True)
                End If
                DrawClear(ActEdt)
            Else
                EchoString(ActEdt, "DS> Selected Figure Is Closed !!!", True)
            End If
            ActTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Select figures by their area, vertex 'z' coordinates (elevations) or length
    ''' </summary>
    Public Sub SelectBy()
        ' The bounds are declared outside the Select so the qualifying tests can use them after
        ' the prompts.
        Dim AreMin1, AreMax1, ElvMin1, ElvMax1, LenMin1, LenMax1 As Double
        ' Clear the editor and set menu text
        SetCommandHelp(ActEdt, "")
        ' Create variables to hold qualifying objects
        Dim FigQlf As New List(Of ObjectId)
        ' Prompt user for selected figures
        ActEdt.WriteMessage(vbLf & "DS> Select Figures To Evaluate ...")
        Dim FigFltLst As New List(Of TypedValue)
        FigFltLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FigFlt As SelectionFilter = New SelectionFilter(FigFltLst.ToArray())
        ' A failed selection skips every prompt and drops to ExitSub, which then reports that no
        ' figures qualified.
        Dim FigPsr As PromptSelectionResult = ActEdt.GetSelection(FigFlt)
        ' Process selected figures, save figures within the specified range
        If FigPsr.Status = PromptStatus.OK Then
            ' Prompt for method
            Dim KeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Method:")
            KeyOpt.Keywords.Add("Area")
            KeyOpt.Keywords.Add("Elevation")
            KeyOpt.Keywords.Add("Length")
            KeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigSelCmd", "PriOpt", "Area")
            Dim KeyRes As PromptResult = ActEdt.GetKeywords(KeyOpt)
            If KeyRes.Status = PromptStatus.OK Then
                RegPutValue("ToolPac", "FigSelCmd", "PriOpt", KeyRes.StringResult)
                Select Case KeyRes.StringResult.ToUpper
                    Case "AREA"
                        Dim AreFlg As Boolean = False
                        ' Prompt for starting area
                        Dim AreMin As New PromptDoubleOptions(vbCrLf & "DS> Minimum Area:") : AreMin.DefaultValue = 0.0
                        Dim MinAre As PromptDoubleResult = ActEdt.GetDouble(AreMin)
                        If MinAre.Status = PromptStatus.OK Then
                            ' Prompt for ending area
                            Dim AreMax As New PromptDoubleOptions(vbCrLf & "DS> Maximum Area:") : AreMax.DefaultValue = Integer.MaxValue
                            ' The upper default is Integer.MaxValue, so accepting it leaves the
                            ' range open above for any ordinary area.
                            Dim MaxAre As PromptDoubleResult = ActEdt.GetDouble(AreMax)
                            If MaxAre.Status = PromptStatus.OK Then AreMin1 = MinAre.Value : AreMax1 = MaxAre.Value : AreFlg = True
                        End If
                        ' If area range is valid, search through selected figures for matches
                        If Not AreFlg Then GoTo ExitSub
                        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                            For Each FigOid As ObjectId In FigPsr.Value.GetObjectIds
                                ' Area2D is compared against both bounds inclusively.
                                Dim AreSrc As Double = CType(FigOid.GetObject(OpenMode.ForRead), Curve).Area2D
                                If AreSrc >= AreMin1 AndAlso AreSrc <= AreMax1 Then FigQlf.Add(FigOid)
                            Next 'object identifier
                            ActTrn.Commit()
                        End Using
                    Case "ELEVATION"
                        Dim ElvOpt As New PromptKeywordOptions(vbCrLf & "DS> Option:")
                        ElvOpt.Keywords.Add("Flat")
                        ElvOpt.Keywords.Add("Range")
                        ' This prompt has no default, so the user has to choose Flat or Range.
                        Dim ElvKey As PromptResult = ActEdt.GetKeywords(ElvOpt)
                        ' If option was flat, search for figures flat in whole
                        If ElvKey.Status = PromptStatus.OK Then
                            ' Flat needs no bounds, so the flag starts true and is cleared only
                            ' while Range waits for both values.
                            Dim ElvFlg As Boolean = True
                            If ElvKey.StringResult.ToUpper = "RANGE" Then
                                ElvFlg = False
                                ' Prompt for starting elevation
                                Dim ElvMin As New PromptDoubleOptions(vbCrLf & "DS> Minimum Elevation:") : ElvMin.DefaultValue = Integer.MinValue
                                Dim MinElv As PromptDoubleResult = ActEdt.GetDouble(ElvMin)
                                If MinElv.Status = PromptStatus.OK Then
                                    ' Prompt for ending elevation
                                    Dim ElvMax As New PromptDoubleOptions(vbCrLf & "DS> Maximum Elevation:") : ElvMax.DefaultValue = Integer.MaxValue
                                    Dim MaxElv As PromptDoubleResult = ActEdt.GetDouble(ElvMax)
                                    If MaxElv.Status = PromptStatus.OK Then ElvMin1 = MinElv.Value : ElvMax1 = MaxElv.Value : ElvFlg = True
                                End If
                            End If
                            ' If elevation range is valid, search through selected figures for matches
                            If Not ElvFlg Then GoTo ExitSub
                            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                                For Each FigOid As ObjectId In FigPsr.Value.GetObjectIds
                                    Dim FigElv As List(Of Double) = CType(FigOid.GetObject(OpenMode.ForRead), Entity).GetData.Elevations
                                    ' Flat keeps figures whose lowest and highest vertex
                                    ' elevations are exactly equal. Range keeps figures lying
                                    ' wholly within the bounds, so vertices from 98 to 103 pass 95
                                    ' to 105 but fail 100 to 105.
                                    Dim ElvSrc As Double = FigElv.Minimum
                                    Dim ElvMax As Double = FigElv.Maximum
                                    If ElvKey.StringResult.ToUpper = "FLAT" Then
                                        If ElvSrc.Equals(ElvMax) Then FigQlf.Add(FigOid)
                                    ElseIf ElvKey.StringResult.ToUpper = "RANGE" Then
                                        If ElvSrc >= ElvMin1 AndAlso ElvMax <= ElvMax1 Then FigQlf.Add(FigOid)
                                    End If
                                Next 'figure object
                                ActTrn.Commit()
                            End Using
                        End If
                    Case "LENGTH"
                        Dim LenFlg As Boolean = False
                        ' Prompt for starting length
                        Dim LenMin As New PromptDoubleOptions(vbCrLf & "DS> Minimum Length:") : LenMin.DefaultValue = 0.0
                        Dim MinLen As PromptDoubleResult = ActEdt.GetDouble(LenMin)
                        If MinLen.Status = PromptStatus.OK Then
                            ' Prompt for ending length
                            Dim LenMax As New PromptDoubleOptions(vbCrLf & "DS> Maximum Length:") : LenMax.DefaultValue = Integer.MaxValue
                            Dim MaxLen As PromptDoubleResult = ActEdt.GetDouble(LenMax)
                            If MaxLen.Status = PromptStatus.OK Then LenMin1 = MinLen.Value : LenMax1 = MaxLen.Value : LenFlg = True
                        End If
                        ' If length range is valid, search through selected figures for matches
                        If LenFlg Then
                            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                                For Each FigOid As ObjectId In FigPsr.Value.GetObjectIds
                                    ' Length2D is compared with both bounds inclusively.
                                    Dim LenSrc As Double = CType(FigOid.GetObject(OpenMode.ForRead), Curve).Length2D
                                    If LenSrc >= LenMin1 AndAlso LenSrc <= LenMax1 Then FigQlf.Add(FigOid)
                                Next 'object identifier
                                ActTrn.Commit()
                            End Using
                        End If
                End Select
            End If
        End If
' Every path ends here, including the jumps from cancelled range prompts; qualifying figures
' become the implied selection for the next command.
ExitSub:
        ' After searching the selection set, if one or more qualifying figures, select them, else display message
        If FigQlf.Count > 0 Then
            ActEdt.SetImpliedSelection(FigQlf.ToArray)
            EchoString(ActEdt, "DS> Total of (" & FigQlf.Count & ") Figures Selected", True)
        Else
            EchoString(ActEdt, "DS> No Qualifying Figures Found !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Set the direction of figures to clockwise or counterclockwise
    ''' </summary>
    Public Sub SetClkWise()
        ' Clear the editor and set menu text
        SetCommandHelp(ActEdt, "")
        ' Prompt user for selected figures
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FigFltLst As New List(Of TypedValue)
        FigFltLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FigFlt As SelectionFilter = New SelectionFilter(FigFltLst.ToArray())
        Dim FigPsr As PromptSelectionResult = ActEdt.GetSelection(FigFlt)
        If FigPsr.Status <> PromptStatus.OK Then Exit Sub
        ' Prompt for direction method
        Dim KeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Set Direction to:")
        KeyOpt.Keywords.Add("clockWise")
        KeyOpt.Keywords.Add("Counterclockwise")
        ' The direction is kept under FigSetClk, with clockWise as the default.
        KeyOpt.Keywords.Default = RegGetValue("ToolPac", "FigSetClk", "PriOpt", "clockWise")
        Dim KeyRes As PromptResult = ActEdt.GetKeywords(KeyOpt)
        If KeyRes.Status <> PromptStatus.OK And KeyRes.Status <> PromptStatus.Keyword Then Exit Sub
        RegPutValue("ToolPac", "FigSetClk", "PriOpt", KeyRes.StringResult)
        ' Any result other than clockWise, Counterclockwise included, asks for counter-clockwise.
        Dim IsClk As Boolean = IIf(KeyRes.StringResult = "clockWise", True, False)
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each FigOid As ObjectId In FigPsr.Value.GetObjectIds
                ' A figure is reversed only when its Clockwise result differs from the request, so
                ' figures already going the requested way are untouched.
                If CType(ActTrn.GetObject(FigOid, OpenMode.ForWrite), Entity).GetData.Points.Clockwise <> IsClk Then FigReverse(FigOid)
            Next
            ActTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Straighten a figure at a specified vertex
    ''' </summary>
    Public Sub Straighten()
        ' Clear the editor and set menu text
        SetCommandHelp(ActEdt, "")
        Dim EntOpt As New PromptEntityOptions(vbLf & "DS> Select Figure:")
        Dim FigFltLst As New List(Of TypedValue)
        FigFltLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(EntOpt)
        If EntRes.Status <> PromptStatus.OK Then Exit Sub
        Using ActTrn As Transaction = DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            ' Save the current osnap setting and set to end point
            Dim OsmSav As Int16 = GetSystemVariable("OSMODE")
            ' OSMODE is set to the endpoint snap so both picks land on vertices, and is set back
            ' after the picks whatever their outcome.
            EchoString(ActEdt, "DS> Osnap set to EndPoint ...", True)
            SetSystemVariable("OSMODE", 1I)
            ' Prompt for segment end points
            Dim BegSeg As New PromptPointOptions(vbCrLf & "DS> Start Point:")
            Dim BegRes As PromptPointResult = ActEdt.GetPoint(BegSeg)
            If BegRes.Status = PromptStatus.OK Then
                DrawTriangle(ActEdt, BegRes.Value, 10)
                Dim EndSeg As New PromptPointOptions(vbCrLf & "DS> Ending Point:")
                EndSeg.UseBasePoint = True
                EndSeg.BasePoint = BegRes.Value
                Dim EndRes As PromptPointResult = ActEdt.GetPoint(EndSeg)
                If EndRes.Status = PromptStatus.OK Then
                    DrawTriangle(ActEdt, EndRes.Value, 10)
                    ' FigStraighten removes the vertices between the two picks when both are found
                    ' on the figure.
                    FigStraighten(EntRes.ObjectId, BegRes.Value, EndRes.Value)
                End If
            End If
            SetSystemVariable("OSMODE", OsmSav)
            DrawClear(ActEdt)
            ActTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Edit or dynamically modify figure text attached as mtext tags
    ''' </summary>
    Public Sub TagEdit()
        ' Clear the editor and set menu text
        SetCommandHelp(ActEdt, "")
        ' Prompt user for selected figures
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FigFltLst As New List(Of TypedValue)
        FigFltLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FigFlt As SelectionFilter = New SelectionFilter(FigFltLst.ToArray())
        Dim FigPsr As PromptSelectionResult = ActEdt.GetSelection(FigFlt)
        If FigPsr.Status <> PromptStatus.OK Then Exit Sub
        ' RegApp names the xdata that marks the temporary tags; it is registered before the tags
        ' are made and removed after they are erased.
        Dim RegApp As String = "DSMW_TEMPTAG"
        Dim TxtLst As New List(Of ObjectId)
        ' CurPrc starts from LUPREC and sets the decimals shown on the tags; the Decimals option
        ' changes only this local value, not the system variable.
        Dim CurPrc As Integer = GetSystemVariable("LUPREC"), DlgFin As Boolean = False
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ActBlk As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            ActDbs.RegAppAdd(RegApp)
            For Each FigOid As ObjectId In FigPsr.Value.GetObjectIds
                Dim FigCrd As List(Of Point3d) = CType(FigOid.GetObject(OpenMode.ForRead), Entity).GetData.Points
                ' One MText tag is made at each vertex, showing its Z in fixed-point form; with
                ' LUPREC 2, a vertex at 102.347 shows 102.35.
                For VtxLst = 0 To FigCrd.Count - 1
                    Using NewTxt As MText = New MText()
                        NewTxt.SetDatabaseDefaults()
                        NewTxt.Location = FigCrd(VtxLst)
                        NewTxt.Contents = FigCrd(VtxLst).Z.ToString("F" & CurPrc.ToString)
                        ActBlk.AppendEntity(NewTxt)
                        ActTrn.AddNewlyCreatedDBObject(NewTxt, True)
                        ' The xdata holds three entries under the standard DXF codes: 1001 for the
                        ' application name, 1005 for the figure's handle and 1071 for the vertex
                        ' index. This is how a picked tag finds its figure and vertex later.
                        Dim DatVal(2) As Short, DatStr(2) As String
                        DatVal(0) = 1001 : DatStr(0) = RegApp
                        DatVal(1) = 1005 : DatStr(1) = FigOid.HandleString
                        DatVal(2) = 1071 : DatStr(2) = VtxLst
                        NewTxt.XdataSet(DatVal, DatStr)
                        ' Every tag id is kept so Decimals can reformat them all and the clean-up
                        ' can erase them all.
                        TxtLst.Add(NewTxt.ObjectId)
                    End Using
                Next
            Next
            ' The tags are committed before the loop so they exist in the drawing and can be
            ' picked.
            ActTrn.Commit()
        End Using
        ' The loop runs until eXit is chosen or the prompt ends with a status other than OK or
        ' Keyword.
        While Not DlgFin
            Dim TxtOpt As New PromptEntityOptions(vbLf & "DS> Select Tag or :")
            TxtOpt.Keywords.Add("Decimals")
            TxtOpt.Keywords.Add("Move")
            TxtOpt.Keywords.Add("Rotate")
            TxtOpt.Keywords.Add("eXit")
            TxtOpt.SetRejectMessage("DS> Selected Object Was Not Mtext !!!")
            TxtOpt.AddAllowedClass(GetType(MText), True)
            Dim TxtRes As PromptEntityResult = ActEdt.GetEntity(TxtOpt)
            If TxtRes.Status = PromptStatus.OK Then
                Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim TagTxt As MText = TxtRes.ObjectId.GetObject(OpenMode.ForWrite)
                    Dim DatTyp As Short() = Nothing
                    Dim DatTmp As Object() = Nothing
                    ' A picked MText without this application's xdata is skipped. Continue While
                    ' leaves the Using block without Commit, so the transaction is rolled back as
                    ' it is disposed.
                    If Not TagTxt.XdataGet(RegApp, DatTyp, DatTmp) Then Continue While
                    ' The second xdata entry is the figure handle in hexadecimal, parsed to a
                    ' number to build the Handle; for example, 2A3 becomes 675.
                    Dim DatOid As Long = Integer.Parse(DatTmp(1), System.Globalization.NumberStyles.HexNumber)
                    Dim FigOid As ObjectId = ActDbs.GetObjectId(False, New Handle(DatOid), 0)
                    Dim FigObj As Entity = FigOid.GetObject(OpenMode.ForRead)
                    Dim FigCrd As List(Of Double) = FigObj.GetData.Elevations
                    ' The third entry is the vertex index stored when the tag was made, used to
                    ' read and set that vertex's elevation.
                    Dim VtxLst As Integer = DatTmp(2)
                    Dim EntOpt As New PromptDoubleOptions(vbCrLf & "DS> New Elevation:")
                    EntOpt.DefaultValue = FigCrd(VtxLst)
                    Dim EntRes As PromptDoubleResult = ActEdt.GetDouble(EntOpt)
                    If EntRes.Status = PromptStatus.OK Then
                        ' The new elevation goes into the list at the tag's index, the whole list
                        ' is written back with SetElevList, and the tag's text is updated to
                        ' match.
                        FigCrd(VtxLst) = EntRes.Value
                        FigObj.SetElevList(FigCrd)
                        TagTxt.Contents = EntRes.Value.ToString("F" & CurPrc.ToString)
                        TagTxt.Location.SetElevAbsolute(EntRes.Value)
                    End If
                    ActTrn.Commit()
                End Using
            ElseIf TxtRes.Status = PromptStatus.Keyword Then
                Select Case TxtRes.StringResult
                    Case "Decimals"
                        Dim DecOpt As New PromptIntegerOptions(vbCrLf & "DS> Decimal Places:") : DecOpt.DefaultValue = CurPrc
                        Dim EntRes As PromptIntegerResult = ActEdt.GetInteger(DecOpt)
                        If EntRes.Status = PromptStatus.OK Then
                            If Not EntRes.Value = CurPrc Then
                                CurPrc = EntRes.Value
                                Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                                    For Each TagOid As ObjectId In TxtLst
                                        Dim TagTxt As MText = TagOid.GetObject(OpenMode.ForWrite)
                                        ' Each tag is reformatted from the Z of its own location,
                                        ' not from the figure, with the new number of decimals.
                                        TagTxt.Contents = TagTxt.Location.Z.ToString("F" & CurPrc.ToString)
                                    Next
                                    ActTrn.Commit()
                                End Using
                            End If
                        End If
                    Case "Move"
                        Dim MovFlt As New List(Of TypedValue)
                        MovFlt.Add(New TypedValue(DxfCode.Start, "MTEXT"))
                        ' Move and Rotate filter the selection to MText carrying this
                        ' application's xdata, so only the temporary tags can be picked.
                        MovFlt.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, RegApp))
                        Dim MovSry As New SelectionFilter(MovFlt.ToArray)
                        Dim MovSpt As PromptSelectionResult = ActEdt.GetSelection(MovSry)
                        If MovSpt.Status <> PromptStatus.OK Then Exit Select
                        ' Prompt for starting point
                        Dim StrOpt As New PromptPointOptions(vbCrLf & "DS> Starting Point:")
                        Dim StrPrt As PromptPointResult = ActEdt.GetPoint(StrOpt)
                        If StrPrt.Status <> PromptStatus.OK Then Exit Select
                        ' Move tags from the selected point
                        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                            Call ActEdt.DragMove(MovSpt.Value, StrPrt.Value)
                            ActTrn.Commit()
                        End Using
                    Case "Rotate"
                        Dim RotFlt As New List(Of TypedValue)
                        RotFlt.Add(New TypedValue(DxfCode.Start, "MTEXT"))
                        RotFlt.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, RegApp))
                        Dim RotSry As New SelectionFilter(RotFlt.ToArray)
                        Dim RotSpt As PromptSelectionResult = ActEdt.GetSelection(RotSry)
                        If RotSpt.Status <> PromptStatus.OK Then Exit Select
                        ' Prompt for rotation value
                        Dim AngOpt As New PromptDoubleOptions(vbCrLf & "DS> New Angle (Azimuth):")
                        Dim AngSet As PromptDoubleResult = ActEdt.GetDouble(AngOpt)
                        If AngSet.Status <> PromptStatus.OK Then Exit Select
                        ' The azimuth typed in is converted by Azimuth2Math before being set as
                        ' the MText rotation of every selected tag.
                        Dim AngNew As Double = AngSet.Value.Azimuth2Math
                        ' Rotate selected text
                        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                            For Each TagOid As ObjectId In RotSpt.Value.GetObjectIds
                                CType(TagOid.GetObject(OpenMode.ForWrite), MText).Rotation = AngNew
                            Next
                            ActTrn.Commit()
                        End Using
                    Case "eXit"
                        DlgFin = True
                End Select
            Else
                ' Any other status, such as a cancel, also ends the loop, and the clean-up below
                ' still runs.
                DlgFin = True
            End If
        End While
        ' Remove the temporary tags and application name
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            ' All tags made by this run are erased, whether or not they were edited.
            ObjectErase(ActDbs, TxtLst)
            ActTrn.Commit()
        End Using
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            ' The application name is removed in its own transaction after the erase is committed,
            ' so no tag still carries xdata under it.
            ActDbs.RegAppDel(RegApp)
            ActTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Weed redundent vertices in polylines
    ''' </summary>
    Public Sub Weed()
        ' Clear the editor and set menu text
        SetCommandHelp(ActEdt, "")
        ' Echo warning
        EchoString(ActEdt, "DS> Warning: Removes arc segments contained in polylines.", True)
        ' Prompt user for selected figures
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FigFltLst As New List(Of TypedValue)
        FigFltLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FigFlt As SelectionFilter = New SelectionFilter(FigFltLst.ToArray())
        Dim FigPsr As PromptSelectionResult = ActEdt.GetSelection(FigFlt)
        If FigPsr.Status <> PromptStatus.OK Then Exit Sub
        ' Prompt for weeding criteria
        Dim FigAgl As New PromptDoubleOptions(vbCrLf & "DS> Deflection Angle:")
        ' Each of the three criteria defaults to its last value under FigVtxWed, or to 2.0, 5.0
        ' and 10.0 if none is stored.
        FigAgl.AllowNone = True : FigAgl.DefaultValue = RegGetValue("ToolPac", "FigVtxWed", "DefAng", 2.0)
        Dim AglVal As PromptDoubleResult = ActEdt.GetDouble(FigAgl)
        If AglVal.Status <> PromptStatus.OK Then Exit Sub
        Dim FigDis As New PromptDoubleOptions(vbCrLf & "DS> Minimum Distance:")
        FigDis.AllowNone = True : FigDis.DefaultValue = RegGetValue("ToolPac", "FigVtxWed", "MinDis", 5.0)
        Dim DisVal As PromptDoubleResult = ActEdt.GetDouble(FigDis)
        If DisVal.Status <> PromptStatus.OK Then Exit Sub
        Dim FigMax As New PromptDoubleOptions(vbCrLf & "DS> Maximum Distance:")
        FigMax.AllowNone = True : FigMax.DefaultValue = RegGetValue("ToolPac", "FigVtxWed", "MaxDis", 10.0)
        Dim MaxVal As PromptDoubleResult = ActEdt.GetDouble(FigMax)
        If MaxVal.Status <> PromptStatus.OK Then Exit Sub
        ' Save defaults to registry
        RegPutValue("ToolPac", "FigVtxWed", "DefAng", AglVal.Value)
        RegPutValue("ToolPac", "FigVtxWed", "MinDis", DisVal.Value)
        RegPutValue("ToolPac", "FigVtxWed", "MaxDis", MaxVal.Value)
        ' FigTot and FigNew count vertices before and after weeding, across all figures, for the
        ' summary.
        Dim FigTot As UInteger = 0, FigNew As UInteger = 0
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ActBlk As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            For Each FigOid As ObjectId In FigPsr.Value.GetObjectIds
                Dim FigObj As Entity = ActTrn.GetObject(FigOid, OpenMode.ForWrite)
                Dim FigPts As List(Of Point3d) = FigObj.GetData.Points
                ' Only figures for which MultiPoint is true are weeded and counted; the others are
                ' neither changed nor counted.
                If FigObj.MultiPoint Then
                    FigTot += FigPts.Count
                    Dim NewVrt As New List(Of Vertex3d)
                    ' Weed changes FigPts itself, and its count afterwards is what is added to
                    ' FigNew.
                    FigPts.Weed(AglVal.Value, DisVal.Value, MaxVal.Value)
                    For Each NewPnt As Point3d In FigPts
                        ' Each kept point becomes a new Vertex3d with no bulge passed, as the
                        ' opening warning says.
                        NewVrt.Add(New Vertex3d(NewPnt))
                    Next
                    FigObj.SetData(NewVrt)
                    FigNew += FigPts.Count
                End If
            Next
            ActTrn.Commit()
        End Using
        ' The reduction is one minus new over old, as a percentage; weeding 200 vertices to 150
        ' reports 25.0%.
        Dim DifPct As Single = CSng(((1.0 - CDbl(FigNew) / CDbl(FigTot)) * 100.0))
        EchoString(ActEdt, "DS> Weeded " & FigTot.ToString & " vertices to " & FigNew.ToString & " vertices ... " & Format(DifPct, "0.0") & "% Reduction", True)
    End Sub

    ''' <summary>
    ''' Close a figure, optionally adding a square building corner vertex
    ''' </summary>
    Private Sub FigClose(FigOid As ObjectId, Optional BldCls As Boolean = False)
        ' The transaction is not opened here but taken from TopTransaction, so the caller must
        ' have one open, as Close does around its loop.
        Dim ActTrn As Transaction = ActDbs.TransactionManager.TopTransaction
        Dim FigEnt As Entity = ActTrn.GetObject(FigOid, OpenMode.ForWrite)
        ' A figure that is already closed is left alone, whatever the building flag.
        If Not FigEnt.IsClosed Then
            If BldCls Then
                Dim ClsPnt As Point3d
                Dim FigPts As List(Of Point3d) = Vertex3dList.Points(FigEnt.GetData)
                ' PolyBldgClose works out a corner point from the vertex points; when the result
                ' does not pass IsValid the figure is left open.
                ClsPnt = SupExtPolyline.PolyBldgClose(FigPts)
                If ClsPnt.IsValid Then
                    ' The branch is chosen by the runtime class name, so a type with no case here,
                    ' such as a spline with the building option, is left unchanged.
                    Select Case FigEnt.GetType().Name
                        Case "Mline"
                            Dim FigMln As Mline = FigEnt
                            FigMln.AppendSegment(ClsPnt)
                            FigMln.IsClosed = True
                        Case "Polyline"
                            Dim FigPly As Polyline = FigEnt
                            ' The corner is appended after the last vertex as a 2D point with zero
                            ' bulge and zero widths, then the polyline is closed.
                            FigPly.AddVertexAt(FigPly.NumberOfVertices, ClsPnt.To2D, 0.0, 0.0, 0.0)
                            FigPly.Closed = True
                        Case "Polyline2d"
                            Dim FigP2d As Polyline2d = FigEnt
                            Using NewVtx As Vertex2d = New Vertex2d()
                                NewVtx.SetPropertiesFrom(FigP2d)
                                NewVtx.Position = ClsPnt
                                FigP2d.AppendVertex(NewVtx)
                                ' 2D and 3D polyline vertices are database objects owned by the
                                ' polyline, so each appended vertex is also registered with the
                                ' transaction.
                                ActTrn.AddNewlyCreatedDBObject(NewVtx, True)
                            End Using
                            FigP2d.Closed = True
                        Case "Polyline3d"
                            Dim FigP3d As Polyline3d = FigEnt
                            Using NewVtx As PolylineVertex3d = New PolylineVertex3d()
                                NewVtx.SetPropertiesFrom(FigP3d)
                                NewVtx.Position = ClsPnt
                                FigP3d.AppendVertex(NewVtx)
                                ActTrn.AddNewlyCreatedDBObject(NewVtx, True)
                            End Using
                            FigP3d.Closed = True
                    End Select
                End If
            Else
                Select Case FigEnt.GetType().Name
                    Case "Mline"
                        CType(FigEnt, Mline).IsClosed = True
                    Case "Polyline"
                        CType(FigEnt, Polyline).Closed = True
                    Case "Polyline2d"
                        CType(FigEnt, Polyline2d).Closed = True
                    Case "Polyline3d"
                        CType(FigEnt, Polyline3d).Closed = True
                    Case "Spline"
                        ' Splines are closed through the editing command
                        FigEnt.DowngradeOpen()
                        Using CmdBuf As ResultBuffer = New ResultBuffer()
                            CmdBuf.Add(New TypedValue(LispDataType.Text, "_SPLINEDIT"))
                            CmdBuf.Add(New TypedValue(LispDataType.ObjectId, FigOid))
                            CmdBuf.Add(New TypedValue(LispDataType.Text, "_C"))
                            CmdBuf.Add(New TypedValue(LispDataType.Text, ""))
                            RunCommand(CmdBuf)
                        End Using
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reorder the figure vertices to start at the specified point
    ''' </summary>
    Private Sub FigOrigin(FigOid As ObjectId, NewOrg As Point3d)
        ' ObjectId.GetObject goes through the top transaction, so this must run inside the
        ' caller's transaction.
        Dim FigEnt As Entity = FigOid.GetObject(OpenMode.ForWrite)
        Dim FigVrt As List(Of Vertex3d) = FigEnt.GetData
        Dim FigPts As List(Of Point3d) = Vertex3dList.Points(FigVrt)
        ' The point must equal a vertex exactly. IndexOf then gives its first occurrence, and a
        ' point that is not found leaves the figure as it was.
        If FigPts.Contains(NewOrg) Then
            Dim OrgIdx As Integer = FigPts.IndexOf(NewOrg)
            Dim NewVrt As New List(Of Vertex3d)
            ' The new list starts at the picked vertex and runs to the end of the list, then
            ' continues from the first vertex up to just before the picked one.
            For VtxIdx = OrgIdx To FigVrt.Count - 1
                ' Whole vertices move, bulges included; with 5 vertices and the origin at index 2,
                ' the order becomes 2, 3, 4, 0, 1.
                NewVrt.Add(FigVrt(VtxIdx))
            Next
            For VtxIdx = 0 To OrgIdx - 1
                NewVrt.Add(FigVrt(VtxIdx))
            Next
            FigEnt.SetData(NewVrt)
        End If
    End Sub

    ''' <summary>
    ''' Reverse the vertex order and bulges of a figure
    ''' </summary>
    Private Sub FigReverse(FigOid As ObjectId)
        Dim FigEnt As Entity = FigOid.GetObject(OpenMode.ForWrite)
        Dim OldVrt As List(Of Vertex3d) = FigEnt.GetData
        ' Two lists are read from the figure: OldVrt is only read from, while NewVrt is
        ' overwritten index by index.
        Dim NewVrt As List(Of Vertex3d) = FigEnt.GetData
        For VtxIdx = 0 To OldVrt.Count - 1
            ' Point i takes the point at the mirrored index; with 4 vertices, new 0 gets old 3 and
            ' new 3 gets old 0.
            NewVrt(VtxIdx).Point = OldVrt(OldVrt.Count - VtxIdx - 1).Point
            If VtxIdx < OldVrt.Count - 1 Then
                ' The bulge of new vertex i comes from old vertex n-2-i, the start of the same
                ' segment walked the other way, passed through Inverted. With 4 vertices, new 0
                ' takes old 2's bulge.
                NewVrt(VtxIdx).Bulge = OldVrt(OldVrt.Count - VtxIdx - 2).Bulge.Inverted
            Else
                ' The last new vertex takes the old last vertex's bulge, which for a closed figure
                ' belongs to the closing segment from the last vertex back to the first.
                NewVrt(VtxIdx).Bulge = OldVrt(OldVrt.Count - 1).Bulge.Inverted
            End If
        Next
        FigEnt.SetData(NewVrt)
        ' After reversal the old first point is the last vertex. For a closed figure FigOrigin
        ' rotates the list so the figure starts at that same point again, and only the direction
        ' changes.
        If FigEnt.IsClosed Then FigOrigin(FigOid, OldVrt(0).Point)
    End Sub

    ''' <summary>
    ''' Remove the vertices between two figure vertices
    ''' </summary>
    Private Sub FigStraighten(FigOid As ObjectId, BegPnt As Point3d, EndPnt As Point3d)
        Dim FigEnt As Entity = FigOid.GetObject(OpenMode.ForWrite)
        Dim FigVrt As List(Of Vertex3d) = FigEnt.GetData
        Dim BegIdx As Integer = Vertex3dList.IndexOf(FigVrt, BegPnt)
        Dim EndIdx As Integer = Vertex3dList.IndexOf(FigVrt, EndPnt)
        ' Both picks must be found among the vertices by IndexOf; otherwise a message is shown and
        ' nothing changes.
        If BegIdx = -1 OrElse EndIdx = -1 Then
            EchoString(ActEdt, "DS> One or more picks were not on figure vertices !!!", True)
            Exit Sub
        End If
        ' Picks given against the vertex order are swapped so the removal always runs from the
        ' higher index down.
        If BegIdx > EndIdx Then
            AppSupport.SwapWith(BegPnt, EndPnt)
            AppSupport.SwapWith(BegIdx, EndIdx)
        End If
        ' Removing from the highest index down keeps the lower indices still to be removed in
        ' place; with start 2 and end 6 the loop removes 5, 4 and 3. Neighbouring picks, or the
        ' same vertex picked twice, remove nothing.
        For VtxIdx = EndIdx - 1 To BegIdx + 1 Step -1
            FigVrt.RemoveAt(VtxIdx)
        Next
        FigEnt.SetData(FigVrt)
    End Sub

End Module
