' Provides interactive polyline commands for BricsCAD. They rebuild curved or spline-fit polylines
' from their vertices, snap or rebuild polylines from point objects and intersections, and
' continue drawing from an open end. They also draw a midway polyline, close polylines within a
' tolerance, build a 3D offset, project vertices onto another polyline, apply proportional widths,
' slant elevations and edit individual vertices. Most commands prompt for input, read entities by
' ObjectId or by Long handle, compute new vertex lists, and write them back through a transaction
' or the Gen* helper routines. DrawContinue is the only command that keeps state across calls. It
' fills the module fields, calls DefaultSave, hooks the document's CommandEnded and
' CommandCancelled events, and relies on DrawContCancel or DrawContFinish to call DrawContWrapUp,
' which unhooks both events and calls DefaultRestore.
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Imports Bricscad.ApplicationServices

Public Module PolyCmdUtils

    'These values are for single polyline commands
    Private CmdNam As String = ""
    ''' <summary>
    ''' True only from the end of DrawContinue's setup until DrawContWrapUp, so both event handlers
    ''' do nothing while no continuation is active.
    ''' </summary>
    Private CmdAct As Boolean = False
    ''' <summary>
    ''' Handle of the polyline being continued, received through PmtGetObject in DrawContinue;
    ''' DrawContFinish joins the newly drawn piece onto it, and DrawContWrapUp resets it to 0.
    ''' </summary>
    Private SrcHnd As Long = 0
    ''' <summary>
    ''' Drawing's last handle taken just before the continuation command runs; if ActDwg.LastHandleX
    ''' differs from it afterwards, the handlers treat that newer handle as the entity the user just
    ''' drew.
    ''' </summary>
    Private LstHnd As Long = 0
    ''' <summary>
    ''' Vertex at the chosen open end, where the sent PLINE or 3DPOLY command starts so the new
    ''' piece shares this point with the source polyline.
    ''' </summary>
    Private ComPnt As PointXYZ
    ''' <summary>
    ''' Together with the three fields below, holds the database's current color, layer, linetype
    ''' and lineweight as captured by DefaultSave, so DefaultRestore can put them back after
    ''' DrawContinue changed them.
    ''' </summary>
    Private DefCol As Teigha.Colors.Color
    Private DefLay As ObjectId
    Private DefLtp As ObjectId
    Private DefLwt As LineWeight

    ''' <summary>
    ''' Replaces each selected old-style polyline with a new entity built only from its vertex
    ''' positions: a lightweight Polyline when SupExtPoint3d.IsFlat accepts the points, otherwise a
    ''' Polyline3d. The replacement copies the source's entity properties and goes into model space,
    ''' and an original is erased only when a replacement was created for it.
    ''' </summary>
    Public Sub Commit()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim TypVal As New List(Of TypedValue)
        ' The DXF name POLYLINE matches old-style 2D and 3D polylines but not LWPOLYLINE entities,
        ' so lightweight polylines cannot be picked here.
        TypVal.Add(New TypedValue(DxfCode.Start, "POLYLINE"))

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Curved/Splined Polyline(s) to Commit ...", _
                                True)
        Dim SelFil As New SelectionFilter(TypVal.ToArray)
        Dim PROSSN As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFil)
        If PROSSN.Status = PromptStatus.OK Then
            Dim ErsIds As New List(Of ObjectId)
            Dim SelIds As New List(Of ObjectId)(PROSSN.Value.GetObjectIds)
            ' All replacements and erasures happen inside this one transaction, so an exception
            ' before Commit leaves the drawing unchanged when the Using block disposes it.
            Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim AcBlkTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                For Each SelId As ObjectId In SelIds
                    Dim PntLst As New List(Of Point3d)

                    Dim DbObj As Entity = SelId.GetObject(mode:=OpenMode.ForWrite)
                    If TypeOf (DbObj) Is Polyline2d Then
                        Dim Pl2d As Polyline2d = DbObj
                        ' A simple 2D polyline leaves PntLst empty, so it fails the count test
                        ' below and is neither replaced nor erased.
                        If Not Pl2d.PolyType = Poly2dType.SimplePoly Then
                            Dim Pl2dVtxId As ObjectId
                            ' Enumerating a Polyline2d yields its vertex ObjectIds in order;
                            ' erased ids are skipped so only live vertex positions feed the new
                            ' polyline.
                            For Each Pl2dVtxId In Pl2d
                                If Not Pl2dVtxId.IsErased Then
                                    Dim AcVtx As Vertex2d = Pl2dVtxId.GetObject(mode:=OpenMode.ForRead)
                                    PntLst.Add(AcVtx.Position)
                                End If
                            Next
                        End If
                    ElseIf TypeOf (DbObj) Is Polyline3d Then
                        ' Unlike the 2D branch, a Polyline3d is read whatever its type, so a
                        ' simple 3D polyline is also rebuilt and its original erased.
                        Dim Pl3d As Polyline3d = DbObj
                        Dim Pl3dVtxId As ObjectId
                        For Each Pl3dVtxId In Pl3d
                            If Not Pl3dVtxId.IsErased Then
                                Dim Pl3dVtx As PolylineVertex3d = Pl3dVtxId.GetObject(mode:=OpenMode.ForRead)
                                PntLst.Add(Pl3dVtx.Position)
                            End If
                        Next

                    End If
                    ' At least two points are needed to form a polyline; an entity giving fewer
                    ' keeps its original and is not queued for erasure.
                    If PntLst.Count > 1 Then
                        If SupExtPoint3d.IsFlat(PntLst, -1) Then
                            Dim PolObj As Polyline = SupExtPoint3d.ToPolyline(PntLst)
                            ' SetPropertiesFrom copies the source's common entity properties
                            ' (layer, color, linetype and similar) onto the new polyline before it
                            ' is appended.
                            PolObj.SetPropertiesFrom(DbObj)
                            AcBlkTblRec.AppendEntity(PolObj)
                            AcTrans.AddNewlyCreatedDBObject(PolObj, True)
                        Else
                            Dim PolObj As Polyline3d = SupExtPoint3d.ToPolyline(PntLst)
                            PolObj.SetPropertiesFrom(DbObj)
                            AcBlkTblRec.AppendEntity(PolObj)
                            AcTrans.AddNewlyCreatedDBObject(PolObj, True)
                        End If
                        ' The id is queued only after its replacement has been added, so every
                        ' erased original has a replacement in the same transaction.
                        ErsIds.Add(SelId)
                    End If

                Next

                'Erase original objects
                If ErsIds.Count > 0 Then SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, ErsIds)

                ' Commit runs only after the erase step, so the replacements and the removals
                ' become permanent together.
                AcTrans.Commit()
            End Using

        End If

    End Sub

    ''' <summary>
    ''' For each selected polyline, replaces any vertex that matches a POINT entity within
    ''' 0.00000001 with that point's coordinates. The polyline is then redrawn as a new entity
    ''' carrying the original's xdata.
    ''' </summary>
    Public Sub ConvTo3dByNodes()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim PolIdLst As List(Of Long) = _
            AcdApp.PmtGetSelection("DS> Select Polylines to Convert ...", _
                                   New Short() {DxfCode.Start}, _
                                   New String() {"LWPOLYLINE,POLYLINE"})

        ' An empty selection skips the whole command, including the scan of point objects.
        If PolIdLst.Count > 0 Then

            ' Collected once and shared by all selected polylines, so the drawing's points are
            ' read a single time per run.
            Dim PntLst As New List(Of PointXYZ)

            'Obtain all associated autocad points
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining AutoCAD Points ... ", False)
            Dim AcDocDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using AcTrans As Transaction = AcDocDbs.TransactionManager.StartTransaction
                Dim AcDocEdt As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                Dim SelFlt() As TypedValue = {New TypedValue(DxfCode.Start, "POINT")}
                ' SelectAll gathers POINT entities from the whole drawing, not from a user pick.
                ' If it returns no OK status, PntLst stays empty and every polyline is redrawn
                ' with its vertices unchanged.
                Dim Pnts As PromptSelectionResult = AcDocEdt.SelectAll(New SelectionFilter(SelFlt))
                If Pnts.Status = PromptStatus.OK Then
                    For Each Id As ObjectId In Pnts.Value.GetObjectIds
                        Dim AcPnt As DBPoint = AcTrans.GetObject(Id, OpenMode.ForRead, False)
                        ' Each DBPoint position is copied into a PointXYZ so it can be compared
                        ' directly with the PointXYZ vertices returned by PolyGetX.
                        PntLst.Add(GenTypeDef.XYZ2PNT(AcPnt.Position.X, AcPnt.Position.Y, AcPnt.Position.Z))
                    Next
                End If
            End Using
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining AutoCAD Points ... Done.", True)

            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", PolIdLst.Count)
            For Each PlnId As Long In PolIdLst
                Dim PlnTyp As String = GenOther.ObjTypeX(PlnId)
                Dim PlnDat As New DsPolylineX
                Dim PlnPts As New List(Of PointXYZ)
                ' PlnDat is filled from the existing entity and keeps all its other data; only
                ' VtxPts is replaced before PolyAddX redraws it.
                GenOther.PolyGetX(PlnId, PlnDat)

                PlnPts.AddRange(PlnDat.VtxPts)
                'Find and replace nodes with point object coordinates
                For PlnPnt As Integer = 0 To PlnPts.Count - 1
                    ' The first point object that PntEqualX accepts wins, because of Exit For. If
                    ' two points lie within tolerance of one vertex, the one SelectAll returned
                    ' earlier is used.
                    For PntInd As Integer = 0 To PntLst.Count - 1
                        If GenMath.PntEqualX(PlnPts(PlnPnt), PntLst(PntInd), False, 0.00000001) Then
                            ' The whole PointXYZ is copied, including its Z. A vertex at (10,20,0)
                            ' matched to a point at (10,20,5.5) becomes (10,20,5.5); that is how
                            ' elevations from point objects reach the polyline.
                            PlnPts(PlnPnt) = PntLst(PntInd)
                            Exit For
                        End If
                    Next
                Next

                ' The xdata backup has to run before the entity is deleted, and the restore after
                ' PolyAddX returns the new handle; the new polyline never reuses the old handle.
                GenOther.ObjXdataBackupX(PlnId)
                GenOther.ObjDeleteX(PlnId)

                'Draw polyline
                PlnDat.VtxPts = PlnPts.ToArray
                ' The replacement always goes to model space under a new handle, even when the
                ' source polyline was elsewhere.
                Dim NewPlnId As Long = GenOther.PolyAddX("Model", PlnDat)
                GenOther.ObjXdataRestoreX(NewPlnId)

                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

        End If

    End Sub

    ''' <summary>
    ''' For each source polyline, collects its intersections with a second selection and orders them
    ''' by a nearest-neighbour walk from the source's start point. It then draws a new polyline
    ''' through them with the source's layer and color, optionally deleting the source.
    ''' </summary>
    Public Sub ConvTo3dByIsect()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim PlnSrcLst As List(Of Long) = _
            AcdApp.PmtGetSelection("DS> Select Polylines to Convert ...", _
                                   New Short() {DxfCode.Start}, _
                                   New String() {"LWPOLYLINE,POLYLINE"})

        If PlnSrcLst.Count > 0 Then
            Dim PlnIsectLst As List(Of Long)
            ' The second selection is filtered by the type list in GenOther.ObjPointsLinear rather
            ' than by the polyline names used for the first selection.
            PlnIsectLst = AcdApp.PmtGetSelection("DS> Select Intersecting Polylines ...", _
                                   New Short() {DxfCode.Start}, _
                                   New String() {GenOther.ObjPointsLinear})

            If PlnIsectLst.Count > 0 Then
                ' Asked once for the whole run; the answer applies to every source polyline that
                ' yields a new polyline.
                Dim DelOrg As String = AcdApp.PmtGetKeyWord("DS> Delete Original Objects ", "Yes No", "Yes", False)

                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", PlnSrcLst.Count)
                For Each PlnSrcId As Long In PlnSrcLst
                    Dim GenPntLst As New List(Of PointXYZ)
                    Dim SrcPlnObj As New DsPolylineClass(PlnSrcId)
                    For Each PlnIsectId As Long In PlnIsectLst
                        ' An object picked in both selections is skipped, so a polyline is never
                        ' intersected with itself.
                        If Not PlnSrcLst.Contains(PlnIsectId) Then
                            Dim IsectPlnObj As New DsPolylineClass(PlnIsectId)

                            Dim TemPntLst As List(Of PointXYZ) = SrcPlnObj.IntersectWithX(IsectPlnObj)
                            GenPntLst.AddRange(TemPntLst.ToArray)
                            IsectPlnObj = Nothing
                        End If
                    Next

                    ' Fewer than two intersections produce no new polyline, and the source is kept
                    ' even when the answer was Yes.
                    If GenPntLst.Count > 1 Then
                        Dim FinPntLst As New List(Of PointXYZ)
                        Dim ClsPnt As New PointXYZ
                        Dim CurPnt As PointXYZ = SrcPlnObj.StartPoint

                        ' Greedy ordering starting from the source's StartPoint. Starting at (0,0)
                        ' with points (5,0), (1,0) and (3,0), the loop takes (1,0), then (3,0),
                        ' then (5,0); the strict < keeps the first of equally distant candidates.
                        Do Until GenPntLst.Count = 0
                            Dim DisMin As Double = Double.MaxValue
                            For Each LTmpPntLst As PointXYZ In GenPntLst
                                Dim LNewDis As Double = GenMath.DistanceX(CurPnt, LTmpPntLst, False)
                                If LNewDis < DisMin Then
                                    DisMin = LNewDis
                                    ClsPnt = LTmpPntLst
                                End If
                            Next
                            FinPntLst.Add(ClsPnt)
                            ' Remove drops only the first equal entry, so a duplicated
                            ' intersection stays in the list and is taken next at distance zero;
                            ' the new polyline then holds both copies.
                            GenPntLst.Remove(ClsPnt)
                            CurPnt = ClsPnt
                        Loop

                        Dim TmpPlnObj As DsPolylineClass
                        TmpPlnObj = New DsPolylineClass(FinPntLst)
                        TmpPlnObj.LayerX = SrcPlnObj.LayerX
                        TmpPlnObj.ColorX = SrcPlnObj.ColorX
                        TmpPlnObj.AddToDrawingX("Model")
                        TmpPlnObj = Nothing

                        ' Deletion happens only after the new polyline was added, and only in the
                        ' branch where one was built.
                        If DelOrg = "Yes" Then GenOther.ObjDeleteX(PlnSrcId)

                    End If
                    SrcPlnObj = Nothing

                    Dim NodDat As New DsPointX
                    ' When two or more intersections were found, the ordering loop has already
                    ' emptied GenPntLst. Point entities are therefore added here only for a source
                    ' with exactly one intersection.
                    For Each IntPnt As PointXYZ In GenPntLst
                        NodDat.NodPnt = IntPnt
                        GenOther.PointAddX("", NodDat)
                    Next

                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                Next
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Continue drawing of polyline 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DrawContinue()

        'This command will continue the polyline from the end of the already drawn polyline

        'Initialize starting point
        Dim BasPnt As New PointXYZ

        'Prompt for polyline selection
        If AcdApp.PmtGetObject("Select Polyline: ", SrcHnd, BasPnt, "POLYLINE,LWPOLYLINE", "") Then

            'Get polyline data
            Dim NxtCmd As String = ""
            ' Bulge of the end segment next to the chosen end; zero means that segment is
            ' straight.
            Dim NxtBul As Double = 0.0
            Dim TmpCmd As String = ""

            Dim NxtPnt As New PointXYZ
            Dim SrcDat As New DsPolylineX

            ' Nothing is set up unless the polyline data can be read; a failed read leaves no
            ' handlers attached.
            If GenOther.PolyGetX(SrcHnd, SrcDat) Then

                'Test for closed status
                If Not SrcDat.Closed Then

                    'Get last handle before continuing the polyline
                    LstHnd = ActDwg.LastHandleX

                    ' The pick point decides which end to continue from: the nearer of the first
                    ' and last vertex. On a tie the start end is used.
                    Dim StrDis As Double = GenMath.DistanceX(BasPnt, SrcDat.VtxPts(0), False)
                    Dim EndDis As Double = GenMath.DistanceX(BasPnt, SrcDat.VtxPts(SrcDat.VtxPts.Length - 1), False)

                    ' Continuing from the last vertex: NxtPnt is the vertex before it and the
                    ' bulge belongs to the final segment, stored at index Length-2. The code
                    ' assumes at least two vertices here and in the start branch.
                    If EndDis < StrDis Then
                        ComPnt = SrcDat.VtxPts(SrcDat.VtxPts.Length - 1)
                        NxtPnt = SrcDat.VtxPts(SrcDat.VtxPts.Length - 2)
                        NxtBul = SrcDat.HorBul(SrcDat.HorBul.Length - 2)
                    Else
                        ' Continuing from the first vertex walks the first segment backwards, so
                        ' its bulge is passed through SupGenDouble.Inverted before use.
                        ComPnt = SrcDat.VtxPts(0)
                        NxtPnt = SrcDat.VtxPts(1)
                        NxtBul = SupGenDouble.Inverted(SrcDat.HorBul(0))
                    End If

                    'Define next draw point
                    If SrcDat.Type < 3 Then
                        CmdNam = "PLINE"
                        ' The invariant culture always writes a period as the decimal separator,
                        ' e.g. "12.5,7.25", which the command line parses as two coordinates
                        ' whatever the regional settings.
                        NxtCmd = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1}", ComPnt.X, ComPnt.Y)
                    Else
                        CmdNam = "3DPOLY"
                        NxtCmd = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}", ComPnt.X, ComPnt.Y, ComPnt.Z)
                    End If

                    ' A straight end segment only needs the command and the start point; the user
                    ' goes on picking the following points.
                    If NxtBul = 0.0 Then

                        'Define next draw command
                        TmpCmd = "_" & CmdNam & vbCr & NxtCmd

                        'Final draw command
                        SupExtEditor.SendCommand(SupExtEditor.ActEdt, TmpCmd & vbCr, False, True, True)

                    Else

                        ' For a curved end segment, the PLINE arc option starts the new piece.
                        ' DsCurve is built from the two end vertices and the bulge, and the
                        ' Direction option gets a point 10 units from ComPnt along the azimuth
                        ' from AcArcObj.IntPnt to ComPnt.
                        Using AcArcObj As New DsCurve(NxtPnt, ComPnt, NxtBul)
                            Dim InsPnt As PointXYZ = GenMath.PntPolarX(ComPnt, _
                                                            GenMath.AzimuthX(AcArcObj.IntPnt, ComPnt), _
                                                            10)
                            ' Only X,Y are sent for the direction point, and the command text here
                            ' always starts with _PLINE, whatever CmdNam was set to.
                            Dim InsCmd As String = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1}", InsPnt.X, InsPnt.Y)

                            'Define next draw command
                            TmpCmd = "_PLINE" & vbCr & NxtCmd & vbCr & "_A _D " & InsCmd

                            'Final draw command
                            SupExtEditor.SendCommand(SupExtEditor.ActEdt, TmpCmd & vbCr, False, True, True)
                        End Using

                    End If

                    'Save default settings
                    DefaultSave()

                    'Set LAYER Property
                    Application.SetSystemVariable("CLAYER", SrcDat.Layer)

                    'Set COLOR Property
                    Application.SetSystemVariable("CECOLOR", GenOther.Value2String(SrcDat.Color))

                    'Set LINETYPE Property
                    Application.SetSystemVariable("CELTYPE", SrcDat.Linetype)

                    'Add handles
                    AddHandler Application.DocumentManager.MdiActiveDocument.CommandEnded, AddressOf DrawContFinish
                    ' CommandEnded is hooked just above, and this adds CommandCancelled. Both stay
                    ' attached until DrawContWrapUp removes them, and they act only after CmdAct
                    ' below becomes True.
                    AddHandler Application.DocumentManager.MdiActiveDocument.CommandCancelled, AddressOf DrawContCancel
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Continue Polyline Now ...", True)
                    ' Set last, after the command is sent, the defaults saved, the current
                    ' properties matched to the source and both handlers attached.
                    CmdAct = True

                Else

                    ' A closed polyline has no free end, so no command is sent and no state or
                    ' handler is set up.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Cannot Continue ... Polyline Closed !!!", True)

                End If

            End If

        End If


    End Sub

    ''' <summary>
    ''' Event to trap polyline continue cancel
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DrawContCancel(sender As Object, e As CommandEventArgs)

        ' Ignores cancels while no continuation is active. When one is active, it offers to delete
        ' anything drawn before the cancel and then always runs DrawContWrapUp.
        If CmdAct Then

            'Check if new entity was drawn
            Dim NewHnd As Long = ActDwg.LastHandleX
            ' A different last handle means the cancelled command still created an entity, which
            ' is highlighted so the user can see what the question refers to.
            If NewHnd <> LstHnd Then

                'Highlight the polyline
                GenOther.ObjHighlightX(NewHnd, True)
                SupExtEditor.ActEdt.UpdateScreen()

                'Ask user for deletion
                Dim MsgRes As MsgBoxResult = _
                    MsgBox(Prompt:="Cancel Detected - Delete Highlighted Object ?", _
                           Buttons:=MsgBoxStyle.YesNo, _
                           Title:="ToolPac Polyline Continue")

                If MsgRes = MsgBoxResult.Yes Then
                    ' The handle is read again at deletion time rather than reusing NewHnd.
                    GenOther.ObjDeleteX(ActDwg.LastHandleX)
                Else
                    ' Keeping the object only removes the highlight and refreshes the screen; the
                    ' entity stays as drawn and is not joined to the source.
                    GenOther.ObjHighlightX(NewHnd, False)
                    SupExtEditor.ActEdt.UpdateScreen()
                End If

            End If

            ' Runs whether or not anything was drawn, so a cancel always detaches both handlers
            ' and restores the saved defaults.
            DrawContWrapUp()
        End If

    End Sub

    ''' <summary>
    ''' Event to reset variables after polyline continue
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DrawContFinish(sender As Object, e As CommandEventArgs)

        ' Reacts only while a continuation is active and only to the command stored in CmdNam,
        ' compared case-insensitively; any other command ending leaves the handlers attached and
        ' the continuation waiting.
        If CmdAct Then
            If e.GlobalCommandName.ToUpper = CmdNam.ToUpper Then

                'Check if new entity was drawn
                Dim NewHnd As Long = ActDwg.LastHandleX
                ' If no new entity appeared, there is nothing to join and the method goes straight
                ' to cleanup.
                If NewHnd <> LstHnd Then

                    'Handle new polyline join
                    Dim PolFin As DsPolylineClass
                    Dim PolSrc As New DsPolylineClass(SrcHnd)
                    PolFin = New DsPolylineClass(NewHnd)
                    ' On a successful join, the source gets the combined geometry and the
                    ' separately drawn piece is deleted, leaving one polyline. On failure both
                    ' entities remain and only a message is shown.
                    If PolSrc.JoinPolyX(PolFin) Then
                        PolSrc.UpdateDrawingX()
                        GenOther.ObjDeleteX(NewHnd)
                    Else
                        MsgBox(Prompt:="Polyline Join Failed!", _
                        Buttons:=MsgBoxStyle.Exclamation, _
                        Title:="ToolPac Polyline Continue")
                    End If

                End If

                ' Reached for every matching command end, joined or not, so state is reset exactly
                ' once per continuation.
                DrawContWrapUp()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shared cleanup for both event handlers. RemoveHandler for a delegate that is not attached
    ''' does nothing, so calling it twice is harmless.
    ''' </summary>
    Private Sub DrawContWrapUp()

        'Clean up handles
        RemoveHandler Application.DocumentManager.MdiActiveDocument.CommandCancelled, AddressOf DrawContCancel
        ' Both handlers are detached before the state fields are cleared, so a later command event
        ' cannot run against reset values.
        RemoveHandler Application.DocumentManager.MdiActiveDocument.CommandEnded, AddressOf DrawContFinish

        ' Puts back the color, layer, linetype and lineweight captured by DefaultSave in
        ' DrawContinue.
        DefaultRestore()

        'Reset module level variables
        CmdAct = False
        ' LstHnd and ComPnt are not reset here; DrawContinue sets them again before the next use.
        CmdNam = ""
        SrcHnd = 0

    End Sub

    ''' <summary>
    ''' Samples two selected polylines at the same number of equal length steps and pairs the
    ''' samples by index. It then draws a new polyline through the midpoints of each pair.
    ''' </summary>
    Public Sub DrawMidway()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Get two polylines
        Dim SrcPolIdLst As New List(Of Long)
        ' Exactly two entities must be chosen; any other count only prints a message.
        SrcPolIdLst = AcdApp.PmtGetSelection("DS> Select Two Polylines ...", _
                                       New Short() {DxfCode.Start}, _
                                       New String() {"LWPOLYLINE,POLYLINE"})


        'Only process if two objects are selected
        If SrcPolIdLst.Count = 2 Then

            'Test for 2D polylines
            Dim FlgTyp As Boolean = False
            ' If either picked entity reports Polyline2d, the command stops with the CONVERTPOLY
            ' hint instead of sampling.
            For i As Integer = 0 To 1
                If GenOther.ObjTypeX(SrcPolIdLst(i)) = "Polyline2d" Then
                    FlgTyp = True
                End If
            Next

            If Not FlgTyp Then

                'Get number of divisions
                Dim Ndv As Short = 100
                ' Number of equal steps along each polyline, offered with a default of 100; each
                ' polyline then yields Ndv+1 stations.
                If AcdApp.PmtGetInteger("DS> Number of Divisions", Ndv, Ndv) Then

                    'Method one for getting rough midway points between polylines
                    Dim PolLen1 As Double = GenOther.ObjLengthX(SrcPolIdLst(0), True)
                    ' With a length of 250 and 100 divisions the step is 2.5, giving distances 0,
                    ' 2.5, ... 247.5. The exact length is appended last instead of 100*2.5, so
                    ' rounding never leaves the final station short of the end.
                    Dim LAvPln1 As Double = PolLen1 / Ndv
                    Dim DisLst1 As New List(Of Double)
                    DisLst1.Add(0.0)
                    For Interval As Integer = 1 To Ndv - 1
                        DisLst1.Add(LAvPln1 * Interval)
                    Next
                    DisLst1.Add(PolLen1)
                    Dim BasPntLst As List(Of PointXYZ) = GenOther.ObjPointsAtDistX(SrcPolIdLst(0), DisLst1)

                    Dim PolLen2 As Double = GenOther.ObjLengthX(SrcPolIdLst(1), True)
                    Dim LAvPln2 As Double = PolLen2 / Ndv
                    Dim DisLst2 As New List(Of Double)
                    DisLst2.Add(0.0)
                    For Interval As Integer = 1 To Ndv - 1
                        DisLst2.Add(LAvPln2 * Interval)
                    Next
                    DisLst2.Add(PolLen2)
                    Dim IntPntLst As List(Of PointXYZ) = GenOther.ObjPointsAtDistX(SrcPolIdLst(1), DisLst2)

                    ' If the second polyline's start is farther from the first's start than its
                    ' end is, the second list is reversed so that pairs run in the same direction.
                    ' Otherwise the midpoints would cross between opposite ends.
                    If GenMath.DistanceX(BasPntLst(0), IntPntLst(0), False) > GenMath.DistanceX(BasPntLst(0), IntPntLst(IntPntLst.Count - 1), False) Then
                        IntPntLst.Reverse()
                    End If

                    Dim MidPntLst As New List(Of PointXYZ)
                    ' Pairs points by index and assumes both lists have the same count, which
                    ' holds when ObjPointsAtDistX returns one point per requested distance.
                    For Index As Short = 0 To BasPntLst.Count - 1
                        MidPntLst.Add(GenTypeDef.P3D2XYZ(SupExtPoint3d.HalfWayTo(GenTypeDef.XYZ2P3D(BasPntLst(Index)), _
                                                                                 GenTypeDef.XYZ2P3D(IntPntLst(Index)))))
                    Next

                    'Draw polyline from midway points
                    Dim PolNew As New DsPolylineX
                    ' The vertex array is sized before being replaced, so the other per-vertex
                    ' arrays in DsPolylineX match the midpoint count.
                    GenPolyline.PolylineResizeX(PolNew, MidPntLst.Count, False)
                    PolNew.VtxPts = MidPntLst.ToArray
                    ' Only the color is set explicitly, to ByLayer; the new polyline is added to
                    ' model space.
                    PolNew.Color = ColorByLayer
                    GenOther.PolyAddX("Model", PolNew)

                End If

            Else

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Only Lightweight or 3dPolylines objects are supported.", True)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Use CONVERTPOLY with the Light option to convert them.", True)

            End If

        Else

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "Incorrect Number Selected!", True)

        End If

    End Sub

    ''' <summary>
    ''' Checks polyline closing
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub FixClose()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Get user selected polylines
        Dim PlnLst As List(Of Long) = _
            AcdApp.PmtGetSelection("DS> Select Polylines to Check Closing ...", _
                                   New Short() {DxfCode.Start}, _
                                   New String() {"LWPOLYLINE,POLYLINE"})

        ' Checks each selected polyline against a user tolerance (default 0.00000001) and writes
        ' back only those that PolylineCloseX reports as changed, then prints how many were
        ' written.
        If PlnLst.Count > 0 Then

            'Get tolerance value
            Dim TolVal As Double = 0.00000001
            If AcdApp.PmtGetReal("DS> Tolerance Value: ", TolVal, TolVal) Then

                Dim IntCnt As Integer = 0
                ' One DsPolylineX is reused for every polyline; each PolyGetX call refills it
                ' before it is tested.
                Dim PlnDat As New DsPolylineX

                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", PlnLst.Count)
                For Each Pln As Long In PlnLst

                    If GenOther.PolyGetX(Pln, PlnDat) Then
                        ' Only a True result triggers the write-back and the count, so polylines
                        ' already closed within tolerance are left untouched.
                        If GenPolyline.PolylineCloseX(PlnDat, False, TolVal) Then
                            GenOther.PolyUpdateX(Pln, PlnDat)
                            IntCnt += 1
                        End If
                    End If
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                Next
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, IntCnt.ToString & " Polyline Closings Corrected.", True)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds a 3D polyline offset from a source 3D polyline. A flat copy at elevation 0 is offset
    ''' sideways, then each offset vertex gets an elevation from the source plus the vertical
    ''' distance. Both distances are remembered in the registry between runs.
    ''' </summary>
    Public Sub Offset3d()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Get offset distances
        Dim OfsVal As Double = _
            CType(SupExtRegistry.RegGetValue("ToolPac", "PlnOfs3dp", "HorDis", 0.0), Double)
        ' Base point passed with both distance prompts.
        Dim DisBas As New PointXYZ
        Dim OfsEvl As Double = _
            CType(SupExtRegistry.RegGetValue("ToolPac", "PlnOfs3dp", "VerDis", 0.0), Double)
        ' Both distance prompts show the values last saved in the registry, which start at 0.0 the
        ' first time.
        If AcdApp.PmtGetDistance("DS> Horizontal Distance: ", DisBas, OfsVal, False) Then
            If AcdApp.PmtGetDistance("DS> Vertical Distance: ", DisBas, OfsEvl, False) Then

                'Get offset side point
                Dim OfsSid As New PointXYZ
                Dim PolId As Long
                Dim DirPnt As New PointXYZ
                If AcdApp.PmtGetObject("DS> Select 3dPolyline: ", PolId, DirPnt, "POLYLINE", "") Then
                    If AcdApp.PmtGetPoint("DS> Side to Offset: ", DirPnt, OfsSid, True, False) Then

                        'Save current distances
                        SupExtRegistry.RegPutValue("ToolPac", "PlnOfs3dp", "HorDis", OfsVal)
                        ' Distances are saved only after both prompts, the object pick and the
                        ' side pick succeed, so a cancelled run keeps the previous defaults.
                        SupExtRegistry.RegPutValue("ToolPac", "PlnOfs3dp", "VerDis", OfsEvl)

                        'Initialize polyline objects
                        Dim AcPlnSrc As New DsPolylineClass(PolId)

                        'Create temporary flat polyline for offsetting
                        Dim AcPlnOfs As New DsPolylineClass(PolId)
                        ' Two DsPolylineClass objects read the same handle: AcPlnSrc keeps the
                        ' original elevations for lookups, while this one is flattened to
                        ' elevation 0 and added as a separate working entity that is offset.
                        AcPlnOfs.ElevationX = 0.0

                        'Get points side direction for offset
                        Dim OfsDis As Double
                        Dim OfsSide As Double
                        Dim OfsDirPnt As Double
                        ' AndAlso means the side test runs only if the flat copy was added.
                        ' OfsSide from ObjDistOffsetX then picks the side: positive keeps OfsVal,
                        ' otherwise it is negated. With OfsVal 2 and OfsSide -1 the offset
                        ' distance is -2.
                        If AcPlnOfs.AddToDrawingX("Model") AndAlso GenOther.ObjDistOffsetX(AcPlnOfs.HandleX, OfsSid, OfsDis, OfsSide) Then
                            OfsDirPnt = CDbl(IIf(OfsSide > 0.0, OfsVal, -OfsVal))

                            'Get polyline offsets
                            Dim OfsPlnLst As List(Of Long) = GenOther.ObjOffsetX(AcPlnOfs.HandleX, OfsDirPnt, False)
                            ' The offset direction also tells AzBisectX which side the bisector at
                            ' each vertex points to.
                            Dim OfsDir As Boolean = OfsDirPnt > 0.0
                            For Each OfsPln As Long In OfsPlnLst

                                'Initialize execution object
                                Dim TmpPlnObj As New DsPolylineClass(OfsPln)

                                ' Start looking for midway points
                                ' Output 3dpolyline object
                                For i As Integer = 0 To TmpPlnObj.PointsX.Count - 1

                                    ' Becomes True when at least one source vertex lies along this
                                    ' offset vertex's bisector; only then is the intersection
                                    ' search below skipped.
                                    Dim FndBis As Boolean = False
                                    Dim InsPnt As PointXYZ = TmpPlnObj.PointsX(i)

                                    'Get bisecting angle
                                    Dim PntBisAng As Double = TmpPlnObj.AzBisectX(i, OfsDir)

                                    'Look for previous existing point
                                    Dim PntPrvDis As Double = Double.MaxValue
                                    ' Scans every source vertex for one whose azimuth from the
                                    ' offset vertex matches the bisector within 0.0001. Among
                                    ' matches the nearest wins, because PntPrvDis keeps the
                                    ' smallest distance so far, and its Z plus the vertical
                                    ' distance becomes the vertex's Z.
                                    For Each SrcPnt As PointXYZ In AcPlnSrc.PointsX
                                        Dim PntAzm As Double = GenMath.AzimuthX(InsPnt, SrcPnt)

                                        ' Both azimuths get the same 360 added before FuzzEqual
                                        ' compares them with tolerance 0.0001.
                                        If SupGenDouble.FuzzEqual(PntBisAng + 360.0, PntAzm + 360.0, 0.0001) Then

                                            Dim PntDis As Double = GenMath.DistanceX(InsPnt, SrcPnt, False)
                                            'It is similar to an existing node !!!
                                            If PntDis < PntPrvDis Then
                                                'It is closer than any other nodes, replace with previous
                                                InsPnt.Z = SrcPnt.Z + OfsEvl
                                                TmpPlnObj.PointsX(i) = InsPnt
                                                PntPrvDis = PntDis
                                            End If
                                            FndBis = True

                                        End If

                                    Next

                                    'Found previous existing midpoint !!!
                                    If Not FndBis Then

                                        'No match to standard azimuth, look further for intersect
                                        Dim NewPntEnd As PointXYZ = GenMath.PntPolarX(InsPnt, PntBisAng, OfsVal * 10)
                                        ' No source vertex lies along the bisector, so a line ten
                                        ' times the horizontal distance long is cast along it from
                                        ' the offset vertex and intersected with the source
                                        ' polyline.
                                        Dim NewLinObj As New DsLineClass(InsPnt, NewPntEnd)

                                        'Look for new point projection on original polyline
                                        Dim IntPnt As List(Of PointXYZ) = AcPlnSrc.IntersectWithX(NewLinObj, Nothing)
                                        ' Only a single intersection is used; zero or several
                                        ' leave this vertex with the elevation the offset
                                        ' produced.
                                        If IntPnt.Count = 1 Then

                                            'Add new point to original polyline
                                            NewPntEnd = TmpPlnObj.PointsX(i)
                                            ' Elevation is taken from the source at the
                                            ' intersection point, so a vertex facing the middle of
                                            ' a sloped segment gets that segment's interpolated
                                            ' height plus the vertical offset.
                                            Dim NewElv As Double = AcPlnSrc.ElevationAtX(IntPnt(0))
                                            NewPntEnd.Z = NewElv + OfsEvl
                                            TmpPlnObj.PointsX(i) = NewPntEnd

                                        End If
                                        'Clean up LINE object
                                        NewLinObj = Nothing

                                    End If

                                Next

                                'Delete the offset polyline
                                GenOther.ObjDeleteX(TmpPlnObj.HandleX)

                                'Change the temporary offset polyline into a 3dPolyline object
                                TmpPlnObj.TypeX = 3
                                ' The 2D offset entity has just been deleted; changing TypeX to 3
                                ' and adding the object again writes its adjusted vertices out as
                                ' a new 3D polyline.
                                TmpPlnObj.AddToDrawingX("Model")

                            Next

                        End If

                        'Clean up working polyline
                        GenOther.ObjDeleteX(AcPlnOfs.HandleX)
                        ' The flat working copy is deleted in every path after the side pick
                        ' succeeds, including when adding it or the side test failed.
                        AcPlnOfs = Nothing

                        'Clean up source polyline
                        AcPlnSrc = Nothing

                    End If

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Moves vertices of the first picked polyline onto the second picked polyline. Each vertex is
    ''' pushed along a ray, bisecting the corner at interior vertices and square to the end segment
    ''' at open ends, to the nearest intersection with the second polyline.
    ''' </summary>
    Public Sub Project()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim PntPrjKey As String = "PlnVtxPrj"

        Dim SrcPlnId As Long
        Dim SrcPlnPnt As New PointXYZ

        If AcdApp.PmtGetObject("DS> Select Source Polyline: ", _
                               SrcPlnId, _
                               SrcPlnPnt, _
                               "LWPOLYLINE,POLYLINE", _
                               "") Then

            Dim TgtPlnId As Long
            Dim TgtPlnPnt As New PointXYZ

            If AcdApp.PmtGetObject("DS> Select Target Polyline: ", _
                                   TgtPlnId, _
                                   TgtPlnPnt, _
                                   "LWPOLYLINE,POLYLINE", _
                                   "") Then

                Dim AngRef As Double = 0.0
                Dim AngVerLst As New Dictionary(Of Integer, Double)

                ' TgtPlnObj wraps the first pick (SrcPlnId) and is the polyline that gets
                ' modified; RefPlnObj wraps the second pick and only provides intersections.
                Dim TgtPlnObj As New DsPolylineClass(SrcPlnId)
                Dim RefPlnObj As New DsPolylineClass(TgtPlnId)

                ' On a closed polyline the first vertex is a real corner between the last and
                ' second vertices, so it gets a bisector like the interior vertices.
                If TgtPlnObj.ClosedX Then

                    'Get first line vector
                    Dim VerPnt1 As PointXYZ = TgtPlnObj.PointX(TgtPlnObj.CountX - 1)
                    Dim VerPnt2 As PointXYZ = TgtPlnObj.PointX(0)
                    Dim VerPnt3 As PointXYZ = TgtPlnObj.PointX(1)

                    'Get source angle
                    AngRef = SupGenMath.Angle3P(GenTypeDef.XYZ2P3D(VerPnt2), GenTypeDef.XYZ2P3D(VerPnt3), GenTypeDef.XYZ2P3D(VerPnt1), True)

                    'Save initial vertex angle
                    AngVerLst.Add(0, GenMath.AzimuthX(VerPnt2, VerPnt3) + (AngRef * 0.5))

                Else

                    ' An open start has only one segment, so its ray is square to it: the azimuth
                    ' to the second vertex plus 90.
                    AngVerLst.Add(0, GenMath.AzimuthX(TgtPlnObj.PointX(0), TgtPlnObj.PointX(1)) + 90.0)

                End If

                'Loop through vertices storing azimuth and vertex information
                For Cnt As Integer = 1 To TgtPlnObj.CountX - 2

                    'Get vertex azimuths from previous and next, and bisect them
                    Dim VerPnt1 As PointXYZ = TgtPlnObj.PointX(Cnt - 1)
                    Dim VerPnt2 As PointXYZ = TgtPlnObj.PointX(Cnt - 0)
                    Dim VerPnt3 As PointXYZ = TgtPlnObj.PointX(Cnt + 1)

                    'Ignore already defined vertex
                    If RefPlnObj.IndexOfX(VerPnt2) = -1 Then

                        'Get source angle
                        AngRef = SupGenMath.Angle3P(GenTypeDef.XYZ2P3D(VerPnt2), GenTypeDef.XYZ2P3D(VerPnt3), GenTypeDef.XYZ2P3D(VerPnt1), True)

                        'Save interior vertex angle
                        AngVerLst.Add(Cnt, GenMath.AzimuthX(VerPnt2, VerPnt3) + (AngRef * 0.5))

                    End If

                Next

                ' Closing vertex of a closed polyline: its corner wraps to vertex 0 as the next
                ' point. Keys 0 and CountX-1 never clash with the interior keys 1 to CountX-2.
                If TgtPlnObj.ClosedX Then

                    'Get last line vector
                    Dim VerPnt1 As PointXYZ = TgtPlnObj.PointX(TgtPlnObj.CountX - 2)
                    Dim VerPnt2 As PointXYZ = TgtPlnObj.PointX(TgtPlnObj.CountX - 1)
                    Dim VerPnt3 As PointXYZ = TgtPlnObj.PointX(0)

                    'Get source angle
                    AngRef = SupGenMath.Angle3P(GenTypeDef.XYZ2P3D(VerPnt2), GenTypeDef.XYZ2P3D(VerPnt3), GenTypeDef.XYZ2P3D(VerPnt1), True)

                    'Save final vertex angle
                    AngVerLst.Add(TgtPlnObj.CountX - 1, GenMath.AzimuthX(VerPnt2, VerPnt3) + (AngRef * 0.5))

                Else

                    'Save final vertex angle
                    AngVerLst.Add(TgtPlnObj.CountX - 1, GenMath.AzimuthX(TgtPlnObj.PointX(TgtPlnObj.CountX - 1), TgtPlnObj.PointX(TgtPlnObj.CountX - 2)) + 270)

                End If

                'Process all the vertices
                For Each VerItm As KeyValuePair(Of Integer, Double) In AngVerLst
                    'Initialize projection point and distance
                    Dim InsTmp As PointXYZ = TgtPlnObj.PointX(VerItm.Key)
                    ' The ray is 32000 units long and runs one way only, so reference geometry
                    ' behind the vertex or beyond that reach is never hit.
                    Dim InsPnt As PointXYZ = GenMath.PntPolarX(InsTmp, VerItm.Value, 32000)
                    Dim InsDir As New DsLineClass(InsTmp, InsPnt)
                    Dim IntPnt As List(Of PointXYZ) = RefPlnObj.IntersectWithX(InsDir, Nothing)

                    ' A vertex whose ray misses the reference polyline keeps its position.
                    If IntPnt.Count > 0 Then

                        'Get closest intersection point
                        Dim IntClsPnt As PointXYZ = GenMath.PntClosestX(InsTmp, IntPnt)

                        'Update point at vertex
                        TgtPlnObj.PointX(VerItm.Key) = IntClsPnt

                    End If

                Next

                ' All moved vertices are written back together after the loop.
                TgtPlnObj.UpdateDrawingX()

                'Clean up active polyline objects
                TgtPlnObj = Nothing
                RefPlnObj = Nothing

            End If

        End If

    End Sub

    ''' <summary>
    ''' Applies a width that grows linearly from a begin value at the first vertex to an end value
    ''' at the last vertex of each selected lightweight polyline. Offsets draws two new polylines at
    ''' half the width on each side; Widen sets segment widths on the polyline itself.
    ''' </summary>
    Public Sub Proportional()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim ProRegKey As String = "PlnProWid"
        Dim SelFil As SelectionFilter
        Dim TypVal As New List(Of TypedValue)

        With TypVal
            .Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        End With
        SelFil = New SelectionFilter(TypVal.ToArray)

        Dim TarObj As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFil)

        'Process valid selection
        If TarObj.Status = PromptStatus.OK Then

            'Get processing method
            Dim PrcOpt As New PromptKeywordOptions(vbCrLf & "DS> Create Offsets or Widen Existing:")
            With PrcOpt
                .Keywords.Add("Offsets")
                .Keywords.Add("Widen")
                ' Method, begin width and end width all default to the values last saved under the
                ' PlnProWid registry key.
                .Keywords.Default = CType(SupExtRegistry.RegGetValue("ToolPac", ProRegKey, "PrcMth", "Widen"), String)
            End With
            Dim PrcVal As PromptResult = SupExtEditor.ActEdt.GetKeywords(PrcOpt)

            If PrcVal.Status = PromptStatus.OK Then

                Dim BegOpt As New PromptDistanceOptions(vbCrLf & "DS> Begin Width:")
                BegOpt.DefaultValue = CType(SupExtRegistry.RegGetValue("ToolPac", ProRegKey, "BegWid", 5.0), Double)
                Dim InsBeg As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(BegOpt)

                If InsBeg.Status = PromptStatus.OK Then

                    Dim EndOpt As New PromptDistanceOptions(vbCrLf & "DS> Ending Width:")
                    EndOpt.DefaultValue = CType(SupExtRegistry.RegGetValue("ToolPac", ProRegKey, "EndWid", 10.0), Double)
                    Dim InsEnd As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(EndOpt)

                    ' The run needs a positive sum of begin and end widths; the registry is
                    ' updated only after this check passes.
                    If InsEnd.Status = PromptStatus.OK AndAlso InsBeg.Value + InsEnd.Value > 0 Then

                        SupExtRegistry.RegPutValue("ToolPac", ProRegKey, "PrcMth", PrcVal.StringResult)
                        SupExtRegistry.RegPutValue("ToolPac", ProRegKey, "BegWid", InsBeg.Value)
                        SupExtRegistry.RegPutValue("ToolPac", ProRegKey, "EndWid", InsEnd.Value)

                        'Process polylines
                        Dim SelLst As New List(Of ObjectId)(TarObj.Value.GetObjectIds)

                        Select Case PrcVal.StringResult
                            Case "Offsets"

                                Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    Dim AcBlkTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                                    For Each SelObjId As ObjectId In SelLst

                                        'Create the polylines
                                        Dim StrPly As Polyline
                                        Dim EndPly As Polyline

                                        Dim StrPnt As New List(Of Point3d)
                                        Dim EndPnt As New List(Of Point3d)
                                        Dim BulLst As New List(Of Double)

                                        Dim SrcPly As Polyline = SelObjId.GetObject(OpenMode.ForWrite)

                                        'Width step from vertex to vertex, begin to end width
                                        Dim TotWid As Double = InsEnd.Value - InsBeg.Value
                                        ' Width step per vertex. With a begin of 5, an end of 10
                                        ' and six vertices, the step is 1, so the widths run 5, 6,
                                        ' 7, 8, 9, 10 and each side line sits 2.5 up to 5 units
                                        ' from the centre line.
                                        Dim WidDif As Double = TotWid / (SrcPly.NumberOfVertices - 1)

                                        Dim BegVal As Double = InsBeg.Value
                                        For SrcVtx As Integer = 0 To SrcPly.NumberOfVertices - 1
                                            Dim NewPnt As Point3d = SrcPly.GetPoint3dAt(SrcVtx)
                                            ' Direction along the polyline at the vertex; the side
                                            ' points are placed at that angle plus 270 and plus
                                            ' 90, each half the current width away.
                                            Dim NewAng As Double = SupExtCurve.DirectionAtPoint(SrcPly, NewPnt, 0.01)

                                            Dim StrVtx As Point3d = SupGenMath.PntPolar(NewPnt, NewAng + 270, BegVal * 0.5, Double.MinValue)
                                            Dim EndVtx As Point3d = SupGenMath.PntPolar(NewPnt, NewAng + 90, BegVal * 0.5, Double.MinValue)

                                            StrPnt.Add(StrVtx)
                                            EndPnt.Add(EndVtx)
                                            ' The source bulge at each vertex is kept and applied
                                            ' unchanged to both side polylines after they are
                                            ' built.
                                            BulLst.Add(SrcPly.GetBulgeAt(SrcVtx))
                                            BegVal += WidDif
                                        Next

                                        StrPly = SupExtPoint3d.ToPolyline(StrPnt)
                                        EndPly = SupExtPoint3d.ToPolyline(EndPnt)
                                        For Cnt As Integer = 0 To BulLst.Count - 1
                                            StrPly.SetBulgeAt(Cnt, BulLst(Cnt))
                                            EndPly.SetBulgeAt(Cnt, BulLst(Cnt))
                                        Next

                                        'Save the polylines to the database
                                        AcBlkTblRec.AppendEntity(StrPly)
                                        AcTrans.AddNewlyCreatedDBObject(StrPly, True)
                                        AcBlkTblRec.AppendEntity(EndPly)
                                        AcTrans.AddNewlyCreatedDBObject(EndPly, True)

                                    Next

                                    ' Both side polylines of every selected entity are committed
                                    ' together; the source polylines are not modified in this
                                    ' branch.
                                    AcTrans.Commit()
                                End Using


                            Case "Widen"

                                'Iterate through all polylines
                                Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    For Each SelObjId As ObjectId In SelLst
                                        Dim AcSrcPly As Polyline = SelObjId.GetObject(OpenMode.ForWrite)

                                        'Width step from vertex to vertex, begin to end width
                                        Dim WidDif As Double = (InsEnd.Value - InsBeg.Value) / (AcSrcPly.NumberOfVertices - 1)

                                        ' Covers the segments from vertex 0 to vertex count-2; on
                                        ' a closed polyline the closing segment keeps its existing
                                        ' widths.
                                        For i As Integer = 0 To AcSrcPly.NumberOfVertices - 2

                                            'Iterate through all segments, set other properties
                                            Dim SegPnt As Point3d = AcSrcPly.GetPoint3dAt(i)
                                            Dim SegPar As Double = AcSrcPly.GetParameterAtPoint(SegPnt)

                                            ' The parameter at vertex i of a lightweight polyline
                                            ' is i. With a begin of 5 and a step of 1, segment 2
                                            ' runs from width 7 to 8, so neighbouring segments
                                            ' meet at equal widths.
                                            Dim SegBeg As Double = InsBeg.Value + ((SegPar + 0) * WidDif)
                                            Dim SegEnd As Double = InsBeg.Value + ((SegPar + 1) * WidDif)
                                            AcSrcPly.SetStartWidthAt(i, SegBeg)
                                            AcSrcPly.SetEndWidthAt(i, SegEnd)

                                        Next

                                    Next

                                    AcTrans.Commit()
                                End Using

                        End Select

                    End If

                End If

            End If

        End If


    End Sub

    ''' <summary>
    ''' Lets the user set the elevations of two vertices of an open 3D polyline and hands the vertex
    ''' array to GradeApplyX between them. Object snap is forced to Endpoint during the prompts and
    ''' put back afterwards.
    ''' </summary>
    Public Sub Slant()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Get starting and ending points
        Dim SrcId As Long
        Dim StrPnt As PointXYZ
        Dim StrElv As Double
        Dim EndPnt As PointXYZ
        Dim EndElv As Double

        If AcdApp.PmtGetObject("DS> Select Open 3dPolyline: ", _
                               SrcId, Nothing, "POLYLINE", "") Then

            ' The current OSMODE is kept so that it can be restored once the prompts finish.
            Dim OrgOsmVal As Short = CShort(Application.GetSystemVariable("OSMODE"))

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Osnap Temporarily Set to EndPoint ...", True)
            Application.SetSystemVariable("OSMODE", 1)

            'Get source polyline data
            Dim TmpPlnDat As New DsPolylineX
            ' Only a readable, open polyline of Type 3 continues; any other case skips to the
            ' OSMODE restore.
            If GenOther.PolyGetX(SrcId, TmpPlnDat) Then
                'Make sure it is a 3dpolyline object
                If TmpPlnDat.Type = 3 Then

                    'Test for closed entity
                    If Not TmpPlnDat.Closed Then

                        Dim StrInd As Integer
                        If AcdApp.PmtGetPoint("DS> Starting Point (Enter for Beginning): ", Nothing, StrPnt, False, True) Then
                            ' Enter gives an invalid point, which selects vertex 0. IIf evaluates
                            ' both arguments, so PntArrIndexX is called even then and its result
                            ' is discarded.
                            StrInd = CType(IIf(GenMath.PntIsValidX(StrPnt), _
                                                            GenMath.PntArrIndexX(StrPnt, TmpPlnDat.VtxPts, False, False, -1, -1), 0), Integer)
                            ' The prompt's default is the chosen vertex's current Z, so Enter
                            ' keeps that elevation.
                            If AcdApp.PmtGetReal("DS> Starting Elevation ", TmpPlnDat.VtxPts(StrInd).Z, StrElv) Then

                                Dim EndInd As Integer
                                If AcdApp.PmtGetPoint("DS> Ending Point (Enter for Last): ", Nothing, EndPnt, False, True) Then
                                    ' Enter here selects the last vertex, index Length-1.
                                    EndInd = CType(IIf(GenMath.PntIsValidX(EndPnt), _
                                                        GenMath.PntArrIndexX(EndPnt, TmpPlnDat.VtxPts, False, False, -1, -1), TmpPlnDat.VtxPts.Length - 1), Integer)
                                    If AcdApp.PmtGetReal("DS> Ending Elevation ", TmpPlnDat.VtxPts(EndInd).Z, EndElv) Then

                                        'Slant the polyline
                                        TmpPlnDat.VtxPts(StrInd).Z = StrElv
                                        TmpPlnDat.VtxPts(EndInd).Z = EndElv
                                        ' Both end elevations are written into the array first,
                                        ' then GradeApplyX recomputes the vertices between the two
                                        ' indexes before the polyline is updated.
                                        GenMath.GradeApplyX(TmpPlnDat.VtxPts, StrInd, EndInd)
                                        GenOther.PolyUpdateX(SrcId, TmpPlnDat)

                                    End If

                                End If

                            End If

                        End If

                    End If

                End If

            End If

            ' Reached after a successful pick regardless of how the later prompts ended, so the
            ' user's object snap setting comes back.
            Application.SetSystemVariable("OSMODE", OrgOsmVal)

        End If

    End Sub

    ''' <summary>
    ''' Collects a start point with an elevation, a next location and an elevation method, then for
    ''' the Grade method applies a percent grade through SupExtPoint3d.SetElevByGrade.
    ''' </summary>
    Public Sub SlopeGenerate()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim StrOpt As New PromptPointOptions(vbCrLf & "DS> Starting Point:")
        Dim StrTmp As PromptPointResult = SupExtEditor.ActEdt.GetPoint(StrOpt)

        If StrTmp.Status = PromptStatus.OK Then

            Dim ElvOpt As New Bricscad.EditorInput.PromptDoubleOptions(vbCrLf & "DS> Starting Elevation:")
            With ElvOpt
                .AllowNone = True
                ' The picked point's Z is offered as the default starting elevation.
                .DefaultValue = StrTmp.Value.Z
            End With
            Dim ElvXyz As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(ElvOpt)

            If ElvXyz.Status = PromptStatus.OK Then

                'Ask user for step point
                Dim ExiPnt As Boolean = False
                Dim PntLst As New List(Of Point3d)
                ' The first stored point keeps the picked X,Y but uses the elevation from the
                ' prompt rather than the picked Z.
                PntLst.Add(New Point3d(StrTmp.Value.X, StrTmp.Value.Y, ElvXyz.Value))

                Dim NodOpt As New PromptPointOptions(vbCrLf & "DS> Next Location:")
                With NodOpt
                    .AllowNone = True
                End With

                Dim NodPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(NodOpt)
                If NodPnt.Status = PromptStatus.OK Then

                    Dim ElvDat As Point3d = NodPnt.Value
                    Dim StpOpt As New PromptKeywordOptions(vbCrLf & _
                                                           "DS> " & NodPnt.Value.Z.ToString("0.00") & ":")
                    With StpOpt
                        .Keywords.Add("Grade")
                        .Keywords.Add("Ratio")
                        .Keywords.Add("Slope")
                        .Keywords.Add("Vertical")
                        .Keywords.Add("Elevation")
                        ' The last method used, read from the PlnSloGen registry key, is offered
                        ' as the default, falling back to Grade.
                        .Keywords.Default = CType(SupExtRegistry.RegGetValue("ToolPac", "PlnSloGen", "ElvMth", "Grade"), String)
                        .AllowNone = True
                    End With

                    Dim ElvAns As PromptResult = SupExtEditor.ActEdt.GetKeywords(StpOpt)
                    If ElvAns.Status = PromptStatus.OK Then

                        ' The chosen keyword is saved before the Select runs, so it becomes next
                        ' run's default.
                        SupExtRegistry.RegPutValue("ToolPac", "PlnSloGen", "ElvMth", ElvAns.StringResult)
                        Select Case ElvAns.StringResult

                            Case "Grade"

                                Dim GraOpt As New PromptDoubleOptions(vbCrLf & "DS> Percent Grade:")
                                Dim GraVal As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(GraOpt)
                                If GraVal.Status = PromptStatus.OK Then
                                    ' The grade runs from the last point in PntLst toward the next
                                    ' pick held in ElvDat, using the entered value as a
                                    ' percentage.
                                    SupExtPoint3d.SetElevByGrade(ElvDat, PntLst(PntLst.Count - 1), GraVal.Value, SupExtPoint3d.GradeMethod.Percent)
                                End If

                        End Select

                    End If

                Else

                    ExiPnt = True

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Repeatedly deletes the vertex nearest to each pick on a lightweight, 2D or 3D polyline until
    ''' the user presses Enter or cancels. Each pick is handled in its own transaction.
    ''' </summary>
    Public Sub VertexDelete()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim ExiPnt As Boolean = False
        Do While Not ExiPnt


            Dim PlnOpt As New PromptEntityOptions(vbCrLf & "DS> Select Polyline Vertex:")
            With PlnOpt
                .SetRejectMessage("DS> Pick Failed, Select Only Polyline Vertices !!!")
                ' All three polyline classes are accepted, and AllowObjectOnLockedLayer permits
                ' picks on locked layers; the GetObject call below also forces such objects open.
                .AddAllowedClass(GetType(Polyline), True)
                .AddAllowedClass(GetType(Polyline2d), True)
                .AddAllowedClass(GetType(Polyline3d), True)
                .AllowNone = True
                .AllowObjectOnLockedLayer = True
            End With
            Dim PlnRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(PlnOpt)

            If PlnRes.Status = PromptStatus.OK Then

                Dim AcCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
                Using AcTrans As Transaction = AcCurDb.TransactionManager.StartTransaction

                    Dim AcEnt As Entity = AcTrans.GetObject(PlnRes.ObjectId, OpenMode.ForWrite, True, True)
                    ' The same object is also read as a Curve, which is used only to find the
                    ' vertex index from the pick.
                    Dim AcPlnCrv As Curve = AcTrans.GetObject(PlnRes.ObjectId, OpenMode.ForRead)
                    If TypeOf (AcPlnCrv) Is Polyline3d Then
                        Dim AcPln3d As Polyline3d = AcPlnCrv
                        Dim AcVtyVec As New Vector3d(0, 0, 1)
                        Dim AcVtyOrg As New Point3d(0, 0, 0)
                        ' A 3D polyline is projected onto the XY plane at elevation 0 along Z, so
                        ' the pick is matched by plan position whatever the vertex heights. The
                        ' projection is cloned because the Using block disposes the projected
                        ' curve.
                        Using AcPlnLck As New Plane(AcVtyOrg, AcVtyVec)
                            Using AcCrvPrj As Curve = AcPln3d.GetProjectedCurve(AcPlnLck, AcVtyVec)
                                AcPlnCrv = AcCrvPrj.Clone
                            End Using
                        End Using
                    End If

                    Dim SelPnt3d As Point3d = AcPlnCrv.GetClosestPointTo(PlnRes.PickedPoint, False)
                    ' Rounding the curve parameter gives the nearest vertex index: 2.4 gives
                    ' vertex 2 and 2.6 gives vertex 3. Math.Round rounds halves to even, so 2.5
                    ' gives 2 and 3.5 gives 4.
                    Dim SelPrm As Integer = CInt(Math.Round(AcPlnCrv.GetParameterAtPoint(SelPnt3d)))
                    ' On a closed polyline a pick near the start on the closing segment rounds to
                    ' the end parameter, which is the first vertex again.
                    If AcPlnCrv.Closed AndAlso SelPrm >= CInt(Math.Round(AcPlnCrv.EndParam)) Then SelPrm = 0


                    ' On an open polyline EndParam is the vertex count minus 1, so at least three
                    ' vertices are needed. On a closed polyline EndParam equals the vertex count.
                    If Math.Round(AcPlnCrv.EndParam) >= 2 Then

                        Dim DelPnt3d = New Point3d

                        If TypeOf (AcEnt) Is Polyline Then
                            Dim AcPln As Polyline = AcEnt
                            ' A lightweight polyline's vertices are addressed directly by index,
                            ' so the rounded parameter is used as is.
                            DelPnt3d = AcPln.GetPoint3dAt(SelPrm)
                            AcPln.RemoveVertexAt(SelPrm)
                        Else

                            ' Vertex ids, Position and Erase are reached through late-bound Object
                            ' references, so one loop serves both Polyline2d and Polyline3d.
                            Dim AcPlyCol As Object
                            Dim VtxInd As Integer = 0
                            AcPlyCol = Nothing
                            Dim AcVtxCol As Object = Nothing

                            If TypeOf (AcEnt) Is Polyline2d Then
                                AcPlyCol = CType(AcEnt, Polyline2d)
                                Dim AcVtx As New Vertex2d
                            ElseIf TypeOf (AcEnt) Is Polyline3d Then
                                AcPlyCol = CType(AcEnt, Polyline3d)
                                Dim AcVtx As New PolylineVertex3d
                            End If

                            'Search for the vertex to be deleted
                            For Each AcVerObjId As ObjectId In AcPlyCol
                                ' VtxInd counts every id in enumeration order, and only an id that
                                ' is not erased can match the rounded parameter.
                                If VtxInd = SelPrm AndAlso Not AcVerObjId.IsErased Then
                                    AcVtxCol = AcTrans.GetObject(AcVerObjId, OpenMode.ForWrite, False, True)
                                    DelPnt3d = AcVtxCol.Position
                                    AcVtxCol.Erase()
                                    Exit For
                                End If
                                VtxInd += 1
                            Next

                        End If

                        ' The reported vertex number is one-based: index 0 prints as vertex 1.
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Deleted Vertex (" & CStr(SelPrm + 1) & _
                                                ") at " & DelPnt3d.ToString, True)

                    Else
                        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Polyline Contains Only Two Vertices !!!")

                    End If

                    ' Switching visibility off and on is done before the commit whatever branch
                    ' ran, including the too-few-vertices case.
                    AcEnt.Visible = False
                    AcEnt.Visible = True
                    AcTrans.Commit()

                End Using

            Else

                ExiPnt = True

            End If

        Loop


    End Sub

    ''' <summary>
    ''' Repeatedly lets the user pick a polyline near a vertex, shows that vertex's coordinates in
    ''' PolyVtxEditDia and writes back the edited values. It ends when a pick is cancelled.
    ''' </summary>
    Public Sub VertexEdit()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim ExiPnt As Boolean = False
        Dim Plnvtx As Long
        Dim InsPnt As PointXYZ
        Do While Not ExiPnt

            If AcdApp.PmtGetObject("DS> Select Polyline Vertex: ", _
                                         Plnvtx, _
                                         InsPnt, _
                                         "LWPOLYLINE,POLYLINE", _
                                         "") Then

                'Get all vertex points
                Dim PolDat As New DsPolylineX
                ' A polyline that cannot be read is skipped silently, and the loop asks for the
                ' next pick.
                If GenOther.PolyGetX(Plnvtx, PolDat) Then
                    Dim PlnVrtCnt As Long = PolDat.VtxPts.GetUpperBound(0) + 1

                    'Find closest vertex to insertion point
                    If PlnVrtCnt > 2 Then
                        Dim VtxDis As Double
                        ' Starting distance for the nearest-vertex search; only a pick 99999999 or
                        ' more from every vertex leaves InsInd at -1.
                        Dim InsTmp As Double = 99999999
                        Dim InsInd As Integer = -1
                        For Index As Integer = 0 To PlnVrtCnt - 1
                            VtxDis = GenMath.DistanceX(InsPnt, PolDat.VtxPts(Index), False)
                            If VtxDis < InsTmp Then
                                InsTmp = VtxDis
                                InsInd = Index
                            End If
                        Next

                        If InsInd > -1 Then

                            SupExtEditor.GrMarker(AppSupport.O2N(PolDat.VtxPts(InsInd)), -1)
                            Dim EditDia As New PolyVtxEditDia
                            ' Northing is shown from Y and Easting from X, each formatted with the
                            ' string from SupGenFormat.FormatStr(8, False).
                            EditDia.VtxNor.Text = Format(PolDat.VtxPts(InsInd).Y, CStr(SupGenFormat.FormatStr(8, False)))
                            EditDia.VtxEas.Text = Format(PolDat.VtxPts(InsInd).X, CStr(SupGenFormat.FormatStr(8, False)))
                            EditDia.VtxElv.Text = Format(PolDat.VtxPts(InsInd).Z, CStr(SupGenFormat.FormatStr(8, False)))
                            ' The elevation box is disabled unless the polyline is a Polyline3d,
                            ' because only a 3D polyline keeps a separate Z per vertex.
                            If Not (GenOther.ObjTypeX(Plnvtx) = "Polyline3d") Then
                                EditDia.VtxElv.Enabled = False
                                EditDia.VtxElv.BackColor = System.Drawing.SystemColors.Window
                            End If
                            EditDia.ShowDialog()
                            SupExtEditor.GrMarker(AppSupport.O2N(PolDat.VtxPts(InsInd)), -1)
                            If EditDia.DialogResult = Windows.Forms.DialogResult.OK Then
                                ' Values are parsed with CDbl using the current culture; text that
                                ' is not a number raises an exception.
                                PolDat.VtxPts(InsInd).Y = CDbl(EditDia.VtxNor.Text)
                                PolDat.VtxPts(InsInd).X = CDbl(EditDia.VtxEas.Text)
                                If GenOther.ObjTypeX(Plnvtx) = "Polyline3d" Then
                                    PolDat.VtxPts(InsInd).Z = CDbl(EditDia.VtxElv.Text)
                                End If
                                ' The write-back is attempted only when the dialog closes with OK,
                                ' and a False result is reported on the command line.
                                If Not GenOther.PolyUpdateX(Plnvtx, PolDat) Then
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Modifying Polyline!", True)
                                End If
                            End If
                            EditDia.Dispose()
                            EditDia = Nothing

                        End If

                    Else
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Cannot Process 2-Point Polyline!", True)
                    End If

                End If

            Else

                ExiPnt = True

            End If

        Loop

    End Sub

    ''' <summary>
    ''' Repeatedly inserts a picked point as a new vertex right after the vertex nearest to where
    ''' the polyline was selected. The new vertex's elevation comes from the polyline at that spot
    ''' for 3D polylines, or from the first vertex otherwise. Cancelling either prompt ends the
    ''' loop.
    ''' </summary>
    Public Sub VertexInsert()

        Dim ExiPnt As Boolean = False
        Dim Plnvtx As Long
        Dim InsPnt As PointXYZ
        Dim NewElv As Double
        Do While Not ExiPnt

            Dim InsXyz As PointXYZ
            ' InsXyz receives the coordinates of the new vertex; InsPnt is overwritten by the
            ' polyline pick below and then only locates the nearest vertex.
            If AcdApp.PmtGetPoint("DS> Pick Point to Insert: ", InsPnt, InsXyz, False, False) Then

                If AcdApp.PmtGetObject("DS> Select Polyline Vertex: ", _
                                             Plnvtx, _
                                             InsPnt, _
                                             "LWPOLYLINE,POLYLINE", _
                                             "") Then

                    'Get all vertex points
                    Dim PolDat As New DsPolylineX
                    If GenOther.PolyGetX(Plnvtx, PolDat) Then
                        Dim PlnVrtCnt As Long = PolDat.VtxPts.GetUpperBound(0) + 1

                        'Find closest vertex next to insertion value
                        Dim VtxDis As Double
                        Dim InsTmp As Double = 99999999
                        Dim InsInd As Integer = -1
                        ' The closest existing vertex to the polyline pick decides where the new
                        ' vertex goes: right after it.
                        For Index As Integer = 0 To PlnVrtCnt - 1
                            VtxDis = GenMath.DistanceX(InsPnt, PolDat.VtxPts(Index), False)
                            If VtxDis < InsTmp Then
                                InsTmp = VtxDis
                                InsInd = Index
                            End If
                        Next
                        If InsInd > -1 Then

                            Dim InsElv As Double
                            If GenOther.ObjTypeX(Plnvtx) = "Polyline3d" Then
                                ' A nearest object snap at the polyline pick gives a 3D polyline
                                ' elevation, which is offered as the default that the user may
                                ' override.
                                Dim NodXyz As PointXYZ = GenTypeDef.P3D2XYZ(SupExtEditor.GetOsnap(SupExtEditor.ActEdt, GenTypeDef.XYZ2P3D(InsPnt), "_nea", True))
                                InsElv = NodXyz.Z
                                If AcdApp.PmtGetReal("DS> 3DPolyline Vertex Elevation <" & Format(InsElv, "0.000") & ">: ", InsElv, NewElv) Then
                                    InsElv = NewElv
                                End If
                            Else
                                ' For other polyline types the first vertex's Z is used.
                                InsElv = PolDat.VtxPts(0).Z
                            End If

                            ' The shift loop below reads the old entries after resizing, so the
                            ' resize has to keep the existing data. With four vertices and InsInd
                            ' 1, the array grows to five, entries 3 to 4, 2 to 3 and 1 to 2 are
                            ' copied, and slot 2 gets the new point.
                            GenPolyline.PolylineResizeX(PolDat, PlnVrtCnt + 1, True)
                            For InsCnt As Integer = PlnVrtCnt To InsInd + 1 Step -1
                                PolDat.VtxPts(InsCnt) = PolDat.VtxPts(InsCnt - 1)
                                ' Bulges move with their vertices; the inserted vertex carries a
                                ' copy of the bulge of the vertex before it.
                                PolDat.HorBul(InsCnt) = PolDat.HorBul(InsCnt - 1)
                            Next
                            ' Only Z is replaced; X and Y stay as picked.
                            InsXyz.Z = InsElv
                            PolDat.VtxPts(InsInd + 1) = InsXyz
                            If Not GenOther.PolyUpdateX(Plnvtx, PolDat) Then
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Modifying Polyline!", True)
                            End If
                        End If

                    End If

                Else

                    ExiPnt = True

                End If

            Else

                ExiPnt = True

            End If

        Loop

    End Sub

    ''' <summary>
    ''' Writes the four saved values back to the active database's current color, layer, linetype
    ''' and lineweight. It relies on DefaultSave having filled the fields earlier in the same
    ''' continuation.
    ''' </summary>
    Private Sub DefaultRestore()

        'Set local database variable
        Dim AcDwgDbs As Database = Application.DocumentManager.MdiActiveDocument.Database

        'Set color, layer, line type and line width to default
        AcDwgDbs.Cecolor = DefCol
        ' The layer and linetype are restored as ObjectIds, so they refer to the same records that
        ' were current when DefaultSave ran.
        AcDwgDbs.Clayer = DefLay
        AcDwgDbs.Celtype = DefLtp
        AcDwgDbs.Celweight = DefLwt

    End Sub

    ''' <summary>
    ''' Captures the active database's current color, layer, linetype and lineweight into the module
    ''' fields. DrawContinue calls it before changing CLAYER, CECOLOR and CELTYPE.
    ''' </summary>
    Private Sub DefaultSave()

        'Set local database variable
        Dim AcDwgDbs As Database = Application.DocumentManager.MdiActiveDocument.Database

        'Save current color, layer, line type and line width
        DefCol = AcDwgDbs.Cecolor
        DefLay = AcDwgDbs.Clayer
        DefLtp = AcDwgDbs.Celtype
        DefLwt = AcDwgDbs.Celweight

    End Sub

End Module
