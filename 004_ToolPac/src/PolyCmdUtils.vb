' Provides AutoCAD polyline commands. They turn fitted polylines into plain ones and rebuild
' polylines from drawing points or from intersections. They also continue a polyline, draw a
' midway line, fix closings, offset in 3D, project vertices onto another polyline, set
' proportional widths and elevations, and delete, edit or insert vertices. Most commands run in
' one pass: prompt for objects and values, read the vertices into a GenTypeDef.DsPolylineX record
' or a DsPolylineClass wrapper, change them, then update the source or add a replacement.
' DrawContinue spans several calls: it keeps the source handle, last handle, command name and
' saved drawing defaults in module fields and hooks document command events. DrawContWrapUp,
' reached from either handler, unhooks them and restores the defaults.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Drawing
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Module PolyCmdUtils
    ' Global Variables ========================================================
    Dim CmdAct As Boolean = False
    ''' <summary>
    ''' Native command started by DrawContinue ("PLINE" or "3DPOLY"); DrawContFinish compares it
    ''' without regard to case against the name of each ending command, so other commands finishing
    ''' in the meantime are ignored.
    ''' </summary>
    Dim CmdNam As String = ""

    ''' <summary>
    ''' LastHandleX value taken just before the native command is sent; if the value differs after
    ''' the command ends, the code treats the newest entity as the one the user just drew.
    ''' </summary>
    Dim LstHnd As Long = 0
    ''' <summary>
    ''' Handle of the polyline being continued, filled by the pick in DrawContinue, used by
    ''' DrawContFinish as the join target, and reset to 0 in DrawContWrapUp.
    ''' </summary>
    Dim SrcHnd As Long = 0
    ''' <summary>
    ''' End vertex of the source polyline where drawing resumes, chosen in DrawContinue as the end
    ''' nearer the pick point.
    ''' </summary>
    Dim ComPnt As GenTypeDef.PointXYZ

    ''' <summary>
    ''' These four hold the active database's current color, layer, linetype and lineweight,
    ''' captured by DefaultSave before DrawContinue overrides them and written back by
    ''' DefaultRestore.
    ''' </summary>
    Dim DefCol As Autodesk.AutoCAD.Colors.Color
    Dim DefLay As ObjectId
    Dim DefLtp As ObjectId
    Dim DefLwt As Autodesk.AutoCAD.DatabaseServices.LineWeight

    ''' <summary>
    ''' Replaces each selected curve-fit or splined 2D polyline, and each 3D polyline, with a new
    ''' entity through the same vertex positions. The new entity is a lightweight Polyline when
    ''' IsFlat accepts the points, otherwise a Polyline3d. The source's properties are copied, and
    ''' each converted source is erased. All creation and erasure happen in one transaction, so
    ''' nothing is saved unless the loop and erasure reach Commit.
    ''' </summary>
    Public Sub Commit()
        SetCommandHelp(ActEdt, "")

        'Database Checking ---------------------------------------------------------------------------------------------------
        Dim TypVal As New List(Of TypedValue)
        ' The DXF type name POLYLINE matches old-style 2D and 3D polylines but not LWPOLYLINE, so
        ' lightweight polylines cannot be picked here; other POLYLINE-named entities fail both
        ' TypeOf tests below, leave PtsArr empty and are skipped.
        TypVal.Add(New TypedValue(DxfCode.Start, "POLYLINE"))

        EchoString(ActEdt, "DS> Select Curved/Splined Polyline(s) to Commit ...", True)
        Dim Selfil As New SelectionFilter(TypVal.ToArray)
        Dim Selres As PromptSelectionResult = ActEdt.GetSelection(Selfil)
        If Selres.Status = PromptStatus.OK Then
            Dim DelLst As New List(Of ObjectId)
            Dim SelLst As New List(Of ObjectId)(Selres.Value.GetObjectIds())

            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                For Each PolId As ObjectId In SelLst
                    Dim PtsArr As New List(Of Point3d)

                    ' Opened for write because the same entity is later a property source for
                    ' SetPropertiesFrom and may be erased through DelLst within this transaction.
                    Dim SelEnt As Entity = PolId.GetObject(OpenMode.ForWrite)
                    If TypeOf SelEnt Is Polyline2d Then
                        Dim TmpPly As Polyline2d = SelEnt
                        ' Simple (unfitted) 2D polylines are left alone: PtsArr stays empty, the
                        ' count check below fails, and the entity is neither replaced nor erased.
                        If TmpPly.PolyType <> Poly2dType.SimplePoly Then
                            For Each VtxId As ObjectId In TmpPly
                                ' Erased vertex objects are skipped so only live vertex positions
                                ' end up in the rebuilt polyline.
                                If VtxId.IsErased = False Then
                                    Dim TmpVtx As Vertex2d = VtxId.GetObject(OpenMode.ForRead)
                                    PtsArr.Add(TmpVtx.Position)
                                End If
                            Next
                        End If
                    ElseIf TypeOf SelEnt Is Polyline3d Then
                        Dim TmpPly As Polyline3d = SelEnt
                        For Each VtxId As ObjectId In TmpPly
                            If VtxId.IsErased = False Then
                                Dim TmpVtx As PolylineVertex3d = VtxId.GetObject(OpenMode.ForRead)
                                PtsArr.Add(TmpVtx.Position)
                            End If
                        Next
                    End If

                    ' A polyline needs at least two points; a source with zero or one collected
                    ' vertex keeps its original entity untouched.
                    If PtsArr.Count > 1 Then
                        ' The same ToPolyline call feeds both branches; its result is assigned to
                        ' a Polyline when the points are flat and to a Polyline3d otherwise, so
                        ' the returned object must match the branch type for the assignment to
                        ' succeed at run time.
                        If IsFlat(PtsArr) = True Then
                            Dim TmpPln As Polyline = ToPolyline(PtsArr)
                            ' SetPropertiesFrom copies the source entity's layer, color, linetype
                            ' and similar properties, so the replacement keeps the look of the
                            ' original.
                            TmpPln.SetPropertiesFrom(SelEnt)
                            ModSpc.AppendEntity(TmpPln)
                            ActTrn.AddNewlyCreatedDBObject(TmpPln, True)
                        Else
                            Dim TmpPly As Polyline3d = ToPolyline(PtsArr)
                            TmpPly.SetPropertiesFrom(SelEnt)
                            ModSpc.AppendEntity(TmpPly)
                            ActTrn.AddNewlyCreatedDBObject(TmpPly, True)
                        End If
                        ' Only sources that produced a replacement are queued, so skipped
                        ' polylines are never erased.
                        DelLst.Add(PolId)
                    End If
                Next

                If DelLst.Count > 0 Then
                    ' Erasure runs inside the same transaction as the additions; if an exception
                    ' escapes before Commit, disposing the transaction discards both the new
                    ' entities and the erasures.
                    ObjectErase(ActDbs, DelLst)
                End If

                ActTrn.Commit()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds each selected polyline so that any vertex matching a POINT entity (as judged by
    ''' PntEqualX) takes that point's full coordinates, including Z. All POINT entities are read
    ''' once up front, and each polyline is then compared vertex by vertex against that list. The
    ''' source is deleted and a new polyline is added from the same data with the updated vertices,
    ''' carrying its Xdata across.
    ''' </summary>
    Public Sub ConvTo3dByNodes()
        SetCommandHelp(ActEdt, "")

        '/////////////////////////////////////////////////////////////////////
        Dim FltTyp(0) As Short
        Dim FltVal(0) As String
        ' Filter code 0 is the DXF entity-type code; the comma-separated value accepts either
        ' lightweight or old-style polylines in one selection.
        FltTyp(0) = 0
        FltVal(0) = "LWPOLYLINE,POLYLINE"

        ' Descriptors (Header) ///////////////////////////////////////////////////////////////
        Dim PolLst As List(Of Long) = PmtGetSelection("DS> Select Polylines to Convert ...", FltTyp, FltVal)
        If PolLst.Count > 0 Then
            Dim NodLst As New List(Of GenTypeDef.PointXYZ)()

            EchoString(ActEdt, "DS> Obtaining AutoCAD Points ... ", False)

            'Select and Save Point Entities ---------------------------------------------------------------------------------------------------------
            Using TmpTrn As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                Dim ActEdr As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                Dim PntFlt() As TypedValue = {New TypedValue(DxfCode.Start, "POINT")}
                Dim FltSet As New SelectionFilter(PntFlt)
                ' SelectAll gathers every POINT in the drawing without user picks; if none exist,
                ' NodLst stays empty, no vertex changes, but each selected polyline is still
                ' deleted and re-added.
                Dim SelRes As PromptSelectionResult = ActEdr.SelectAll(FltSet)

                If SelRes.Status = PromptStatus.OK Then
                    For Each TmpId As ObjectId In SelRes.Value.GetObjectIds
                        Dim TmpPnt As DBPoint = TmpTrn.GetObject(TmpId, OpenMode.ForRead, False)
                        NodLst.Add(XYZ2PNT(TmpPnt.Position.X, TmpPnt.Position.Y, TmpPnt.Position.Z))
                    Next
                End If
            End Using

            EchoString(ActEdt, "DS> Obtaining AutoCAD Points ... Done.", True)

            '---Process Polylines ---------------------------------------------------------------------------------------------------------
            ProgressInit(ActEdt, "Processing: ", PolLst.Count)
            For Each PolEnt As Long In PolLst
                Dim PolTyp As String = ObjTypeX(PolEnt)
                Dim PolDat As GenTypeDef.DsPolylineX = Nothing

                Dim VtxLst As New List(Of GenTypeDef.PointXYZ)

                'Get Polyline Information ---------------------------------------------------------------------------------------------------------
                PolyGetX(PolEnt, PolDat)
                VtxLst.AddRange(PolDat.VtxPts)

                'Mark Common Points ---------------------------------------------------------------------------------------------------------
                For KX = 0 To VtxLst.Count - 1  'Loop through Polyline Vertices
                    ' Linear scan per vertex, so the cost is vertices × points; the first point
                    ' that matches wins, and the vertex takes that point's X, Y and Z, not just
                    ' its elevation.
                    For LX = 0 To NodLst.Count - 1
                        If PntEqualX(VtxLst.Item(KX), NodLst.Item(LX)) Then
                            VtxLst.Item(KX) = NodLst.Item(LX)
                            Exit For
                        End If
                    Next
                Next

                'Mark Original Polyline for deletion and Create New Polyline ---------------------------------------------------------------------------------------------------------
                ObjXdataBackupX(PolEnt)
                ' Xdata is backed up from the source before it is deleted, then restored onto the
                ' handle PolyAddX returns, so the order backup, delete, add, restore has to hold.
                ObjDeleteX(PolEnt)
                ' PolDat still carries every other field PolyGetX read from the source, so only
                ' the vertex array differs on the new polyline.
                PolDat.VtxPts = VtxLst.ToArray
                ObjXdataRestoreX(PolyAddX("Model", PolDat))

                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
        End If
    End Sub
    ''' <summary>
    ''' For each selected polyline, collects its intersections with a second selection of linear
    ''' objects and orders them by nearest neighbour, starting from the polyline's start point. A
    ''' new polyline is drawn through them on the source's layer and color. The source is deleted if
    ''' the user answered Yes. Polylines with fewer than two intersections get no new line.
    ''' </summary>
    Public Sub ConvTo3dByIsect()
        SetCommandHelp(ActEdt, "")

        '/////////////////////////////////////////////////////////////////////
        Dim FltTyp(0) As Short
        Dim FltVal(0) As String
        FltTyp(0) = 0
        FltVal(0) = "LWPOLYLINE,POLYLINE"

        ' Descriptors (Header) ///////////////////////////////////////////////////////////////
        Dim PolLst As List(Of Long) = PmtGetSelection("DS> Select Polylines to Convert ...", FltTyp, FltVal)
        If PolLst.Count > 0 Then
            ' The second selection reuses the filter arrays; FltTyp(0) stays 0 (entity type) while
            ' the type list is replaced by what ObjPointsLinear returns.
            FltVal(0) = ObjPointsLinear()
            Dim ExtLst As List(Of Long) = PmtGetSelection("DS> Select Intersecting Polylines ...", FltTyp, FltVal)
            If ExtLst.Count > 0 Then
                ' The keyword answer is kept as text and compared with "Yes" after each new line
                ' is drawn.
                Dim DelAns As String = PmtGetKeyWord("DS> Delete Original Objects ", "Yes No", "Yes", False)

                ProgressInit(ActEdt, "Evaluating: ", PolLst.Count)
                For Each PolEnt As Long In PolLst
                    Dim IscLst As New List(Of GenTypeDef.PointXYZ)

                    Dim PolHan As New DsPolylineClass(PolEnt)
                    For Each ExtEnt As Long In ExtLst
                        ' Objects present in both selections are skipped, so a polyline is never
                        ' intersected with itself or with another polyline being converted.
                        If PolLst.Contains(ExtEnt) = False Then
                            Dim ExtHan As New DsPolylineClass(ExtEnt)

                            Dim TmpLst As List(Of GenTypeDef.PointXYZ) = PolHan.IntersectWithX(ExtHan)
                            IscLst.AddRange(TmpLst.ToArray)

                            ExtHan = Nothing
                        End If
                    Next

                    ' With zero or one intersection no chain is built and the source polyline is
                    ' not deleted.
                    If IscLst.Count > 1 Then
                        Dim PrvPnt As New GenTypeDef.PointXYZ
                        Dim IscPnt As New GenTypeDef.PointXYZ
                        Dim SrtLst As New List(Of GenTypeDef.PointXYZ)

                        PrvPnt = PolHan.StartPoint
                        ' Greedy nearest-neighbour ordering that empties IscLst. Example: start
                        ' (0,0) with points (5,0), (1,0), (3,0) gives (1,0), then (3,0), then
                        ' (5,0). Remove drops one equal copy per pass, so a duplicated
                        ' intersection point ends up as two consecutive equal vertices.
                        Do While IscLst.Count > 0
                            Dim CurDis As Double = Double.MaxValue
                            For Each TmpPnt As GenTypeDef.PointXYZ In IscLst
                                Dim ThsDis As Double = DistanceX(PrvPnt, TmpPnt)
                                If ThsDis < CurDis Then
                                    CurDis = ThsDis
                                    IscPnt = TmpPnt
                                End If
                            Next
                            SrtLst.Add(IscPnt)
                            IscLst.Remove(IscPnt)
                            PrvPnt = IscPnt
                        Loop

                        ' Only layer and color are copied from the source; linetype and other
                        ' properties come from the wrapper's defaults.
                        Dim SrcLin As New DsPolylineClass(SrtLst)
                        SrcLin.LayerX = PolHan.LayerX
                        SrcLin.ColorX = PolHan.ColorX
                        SrcLin.AddToDrawingX("Model")

                        ' Deletion happens only after the replacement has been added, and only for
                        ' polylines that produced a chain.
                        If DelAns = "Yes" Then ObjDeleteX(PolEnt)
                    End If
                    PolHan = Nothing

                    Dim PtsDat As New GenTypeDef.DsPointX
                    ' After the sort loop IscLst is empty whenever it held two or more points, so
                    ' this loop adds POINT entities only for a polyline with exactly one
                    ' intersection.
                    For Each IscPnt As GenTypeDef.PointXYZ In IscLst
                        PtsDat.NodPnt = IscPnt
                        PointAddX("", PtsDat)
                    Next

                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Continues an open polyline from the end nearer the pick point by starting the native PLINE
    ''' or 3DPOLY command at that end. When the end segment is an arc, PLINE's arc Direction option
    ''' is used instead. Current layer, color and linetype are set to the source's and two document
    ''' command events are hooked. The user draws freely, and DrawContFinish later joins the new
    ''' piece to the source.
    ''' </summary>
    Public Sub DrawContinue()
        Dim temPnt As New GenTypeDef.PointXYZ
        ' The pick fills SrcHnd and the pick point temPnt; the point decides which end to continue
        ' from.
        If PmtGetObject("Select Polyline: ", SrcHnd, temPnt, "POLYLINE,LWPOLYLINE") = False Then Exit Sub

        Dim strCom As String = ""
        Dim dblBlg As Double = 0
        Dim temNod As New GenTypeDef.PointXYZ
        Dim temPly As New GenTypeDef.DsPolylineX


        If PolyGetX(SrcHnd, temPly) = True Then
            ' A closed polyline has no free end, so the command stops before any state or event is
            ' touched.
            If temPly.Closed = True Then
                EchoString(ActEdt, "DS> Cannot Continue ... Polyline Closed !!!", True)
                Exit Sub
            End If

            ' Captured before the command is sent so the handlers can tell whether the user
            ' created anything.
            LstHnd = LastHandleX()

            Dim sngDis As Double = DistanceX(temPnt, temPly.VtxPts(0))
            ' Needs at least two vertices. At the end, the bulge at HorBul index Length-2 is read
            ' as the last segment's; at the start, the first bulge is inverted because that
            ' segment is travelled in reverse.
            If DistanceX(temPnt, temPly.VtxPts(temPly.VtxPts.Length - 1)) < sngDis Then
                ComPnt = temPly.VtxPts(temPly.VtxPts.Length - 1)
                temNod = temPly.VtxPts(temPly.VtxPts.Length - 2)
                dblBlg = temPly.HorBul(temPly.HorBul.Length - 2)
            Else
                ComPnt = temPly.VtxPts(0)
                temNod = temPly.VtxPts(1)
                dblBlg = Inverted(temPly.HorBul(0))
            End If

            ' Type values below 3 use PLINE with an X,Y start; other values use 3DPOLY with X,Y,Z.
            If temPly.Type < 3 Then
                CmdNam = "PLINE"
                ' Invariant culture forces a period decimal separator; with a comma-decimal
                ' culture the command line would read the text as extra coordinate fields.
                strCom = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1}", ComPnt.X, ComPnt.Y)
            Else
                CmdNam = "3DPOLY"
                strCom = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}", ComPnt.X, ComPnt.Y, ComPnt.Z)
            End If

            ' For a straight end segment the command is only given its start point and left
            ' waiting for the user's next pick.
            If dblBlg = 0 Then
                Dim strTmp As String = "_" & CmdNam & vbCr & strCom

                SendCommand(ActEdt, strTmp & vbCr, False, True, True)
            Else
                ' The direction point lies 10 units from ComPnt along the azimuth from
                ' temCrv.IntPnt to ComPnt; the PLINE arc Direction option uses only the bearing
                ' from the start point, so the length 10 does not change the result.
                Using temCrv As DsCurve = New DsCurve(temNod, ComPnt, dblBlg)
                    Dim TmpPnt = PntPolarX(ComPnt, AzimuthX(temCrv.IntPnt, ComPnt), 10)
                    Dim PtsStr As String = String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1}", TmpPnt.X, TmpPnt.Y)

                    Dim strTmp As String = "_PLINE" & vbCr & strCom & vbCr & "_A _D " & PtsStr

                    SendCommand(ActEdt, strTmp & vbCr, False, True, True)
                End Using
            End If

            ' Defaults must be saved before the three system variables are overwritten, so
            ' DrawContWrapUp can put them back.
            DefaultSave()
            Application.SetSystemVariable("CLAYER", temPly.Layer)
            Application.SetSystemVariable("CECOLOR", Value2String(temPly.Color))
            Application.SetSystemVariable("CELTYPE", temPly.Linetype)

            ' Both handlers stay attached across commands until DrawContWrapUp removes them;
            ' CmdAct is set afterwards so they act only once the setup is complete.
            AddHandler Application.DocumentManager.MdiActiveDocument.CommandEnded, AddressOf DrawContFinish
            AddHandler Application.DocumentManager.MdiActiveDocument.CommandCancelled, AddressOf DrawContCancel

            EchoString(ActEdt, "DS> Continue Polyline Now ...", True)
            CmdAct = True
        End If
    End Sub
    ''' <summary>
    ''' Runs when any command is cancelled while a continuation is active. If a new entity exists,
    ''' it is highlighted and the user chooses whether to delete it. The continuation is wrapped up
    ''' either way, so a cancel ends the session.
    ''' </summary>
    Private Sub DrawContCancel(sender As Object, e As CommandEventArgs)
        If CmdAct = True Then
            Dim CurHan As Long = LastHandleX()

            ' Equal handles mean nothing was drawn before the cancel, so there is nothing to offer
            ' for deletion.
            If Not CurHan = LstHnd Then
                ObjHighlightX(CurHan, True)

                ActEdt.UpdateScreen()

                If MsgBox("Cancel Detected - Delete Highlighted Object ?", MsgBoxStyle.YesNo, "ToolPac Polyline Continue") = MsgBoxResult.Yes Then
                    ' LastHandleX is read again here; it refers to the same highlighted entity
                    ' unless another object was created in between.
                    ObjDeleteX(LastHandleX())
                Else
                    ObjHighlightX(CurHan, False)
                    ActEdt.UpdateScreen()
                End If
            End If

            ' Reached on every path while CmdAct is True, so handlers and defaults are always
            ' cleaned up after a cancel.
            DrawContWrapUp()
        End If
    End Sub
    ''' <summary>
    ''' Joins the newly drawn polyline into the source when the matching native command ends. On
    ''' success the source is redrawn and the temporary piece deleted; on failure both entities are
    ''' kept and a message is shown.
    ''' </summary>
    Private Sub DrawContFinish(sender As Object, e As CommandEventArgs)
        If CmdAct = True Then
            ' Ends of differently named commands leave the handlers attached and state unchanged,
            ' keeping the continuation armed.
            If e.GlobalCommandName.ToUpper = CmdNam.ToUpper Then
                Dim curHan As Long = LastHandleX()

                If Not (curHan = LstHnd) Then
                    Dim SrcPly As DsPolylineClass = New DsPolylineClass(SrcHnd)
                    Dim TmpPly As DsPolylineClass = New DsPolylineClass(curHan)
                    ' The join works on the DsPolylineClass data; UpdateDrawingX writes the merged
                    ' source back before the separate new entity is removed.
                    If SrcPly.JoinPolyX(TmpPly) = True Then
                        SrcPly.UpdateDrawingX()
                        ObjDeleteX(curHan)
                    Else
                        MsgBox("Polyline Join Failed!", MsgBoxStyle.Exclamation, "ToolPac Polyline Continue")
                    End If
                End If

                DrawContWrapUp()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Detaches both document handlers, restores the saved drawing defaults, then clears the shared
    ''' state so a later DrawContinue starts fresh.
    ''' </summary>
    Private Sub DrawContWrapUp()
        RemoveHandler Application.DocumentManager.MdiActiveDocument.CommandCancelled, AddressOf DrawContCancel
        RemoveHandler Application.DocumentManager.MdiActiveDocument.CommandEnded, AddressOf DrawContFinish

        ' Restoring here undoes the CLAYER, CECOLOR and CELTYPE changes made when the continuation
        ' began.
        DefaultRestore()

        CmdAct = False
        CmdNam = ""
        SrcHnd = 0
    End Sub
    ''' <summary>
    ''' Draws a polyline halfway between two lightweight or 3D polylines. Each is sampled at
    ''' divLng+1 stations spread evenly over its own length, stations are paired by index, and their
    ''' midpoints become the new vertices. Example: lengths 100 and 80 with 4 divisions give
    ''' stations 0, 25, 50, 75, 100 and 0, 20, 40, 60, 80.
    ''' </summary>
    Public Sub DrawMidway()
        SetCommandHelp(ActEdt, "")

        '/////////////////////////////////////////////////////////////////////
        Dim objLst As New List(Of Long)
        Dim flrTyp(0) As Short
        Dim flrVal(0) As String

        flrTyp(0) = 0
        flrVal(0) = "LWPOLYLINE,POLYLINE"
        objLst = PmtGetSelection("DS> Select Two Polylines ...", flrTyp, flrVal)
        If Not (objLst.Count() = 2) Then
            EchoString(ActEdt, "Incorrect Number Selected!", True)
            Exit Sub
        End If

        Dim objTty As Boolean = False
        For IX As Integer = 0 To 1
            ' Only the type string "Polyline2d" is rejected; any other type returned for the two
            ' handles passes.
            Select Case ObjTypeX(objLst.Item(IX))
                Case "Polyline2d"
                    objTty = True
            End Select
        Next
        If objTty = True Then
            EchoString(ActEdt, "DS> Only Lightweight or 3dPolylines objects are supported.", True)
            EchoString(ActEdt, "DS> Use CONVERTPOLY with the Light option to convert them.", True)
            Exit Sub
        End If

        ' 100 is both the offered default and the initial value of the output variable.
        Dim divLng As Short = 100
        If PmtGetInteger("DS> Number of Divisions", divLng, divLng) = False Then Exit Sub


        Dim pllLen As Double = 0L
        Dim divInc As Double = 0L
        Dim pllPnt As New List(Of GenTypeDef.PointXYZ)
        Dim divPnt As New List(Of Double)

        pllLen = ObjLengthX(objLst.Item(0), True)
        divInc = pllLen / divLng

        ' The last station is the exact length rather than divLng times the increment, so
        ' floating-point drift cannot leave the final sample short of the end.
        divPnt.Add(0)
        For DX As Integer = 1 To divLng - 1
            divPnt.Add(DX * divInc)
        Next
        divPnt.Add(pllLen)

        pllPnt = ObjPointsAtDistX(objLst.Item(0), divPnt)

        pllLen = ObjLengthX(objLst.Item(1), True)
        divInc = pllLen / divLng

        divPnt = New List(Of Double)
        divPnt.Add(0)
        For DX As Integer = 1 To divLng - 1
            divPnt.Add(DX * divInc)
        Next
        divPnt.Add(pllLen)

        Dim mdwPnt As New List(Of GenTypeDef.PointXYZ)
        mdwPnt = ObjPointsAtDistX(objLst.Item(1), divPnt)
        ' If the second polyline's start is farther from the first's start than its end is, it is
        ' reversed so that start pairs with start. Example: first starts at (0,0), second runs
        ' from (100,5) to (0,5), so it is reversed.
        If DistanceX(pllPnt(0), mdwPnt(0)) > DistanceX(pllPnt(0), mdwPnt(mdwPnt.Count - 1)) Then mdwPnt.Reverse()

        Dim lnePnt As New List(Of GenTypeDef.PointXYZ)
        For LX As Short = 0 To pllPnt.Count - 1
            ' HalfWayTo gives the 3D midpoint, so elevations are averaged as well as X and Y;
            ' pairing by index requires both lists to have the same count.
            lnePnt.Add(P3D2XYZ(XYZ2P3D(pllPnt(LX)).HalfWayTo(XYZ2P3D(mdwPnt(LX)))))
        Next

        Dim plyDat As New GenTypeDef.DsPolylineX
        PolylineResizeX(plyDat, lnePnt.Count)
        plyDat.VtxPts = lnePnt.ToArray
        ' Color 256 is ByLayer in the AutoCAD color index.
        plyDat.Color = 256
        PolyAddX("Model", plyDat)
    End Sub
    ''' <summary>
    ''' Checks the closing of each selected polyline with a user-set tolerance. Polylines for which
    ''' PolylineCloseX returns True are written back and counted. The count is reported at the end.
    ''' </summary>
    Public Sub FixClose()
        SetCommandHelp(ActEdt, "")

        '/////////////////////////////////////////////////////////////////////
        Dim FltTyp(0) As Short
        Dim FltVal(0) As String
        FltTyp(0) = 0
        FltVal(0) = "LWPOLYLINE,POLYLINE"

        ' Descriptors (Header) ///////////////////////////////////////////////////////////////
        Dim PolLst As List(Of Long) = PmtGetSelection("DS> Select Polylines to Check Closing ...", FltTyp, FltVal)
        If PolLst.Count > 0 Then
            ' Default tolerance of 1e-8 drawing units, offered as the prompt default.
            Dim defTol As Double = 0.00000001
            If Not PmtGetReal("DS> Tolerance Value: ", defTol, defTol) Then Exit Sub

            Dim nbrCnt As Integer = 0
            Dim temPly As New GenTypeDef.DsPolylineX

            ProgressInit(ActEdt, "Evaluating: ", PolLst.Count)
            For Each PolEnt As Long In PolLst
                If PolyGetX(PolEnt, temPly) Then
                    ' The record is reused for every polyline; PolyGetX refills it first, and a
                    ' True result from PolylineCloseX is taken as a correction to write back.
                    If PolylineCloseX(temPly, False, defTol) = True Then
                        PolyUpdateX(PolEnt, temPly)
                        nbrCnt += 1
                    End If
                End If
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)

            EchoString(ActEdt, nbrCnt.ToString & " Polyline Closings Corrected.", True)
        End If
    End Sub
    ''' <summary>
    ''' Makes a 3D offset of a 3D polyline. A copy flattened to elevation 0 is offset sideways by
    ''' the horizontal distance. Each offset vertex then takes the elevation of the source vertex
    ''' found along its bisector, or of the source point where a bisector line crosses it, plus the
    ''' vertical distance. Offset pieces are re-added as new polylines, and the flat copy is
    ''' deleted.
    ''' </summary>
    Public Sub Offset3d()
        SetCommandHelp(ActEdt, "")

        '/////////////////////////////////////////////////////////////////////
        Dim offHrz As Double = SupExtRegistry.RegGetValue("ToolPac", "PlnOfs3dp", "HorDis", 0.0)
        Dim offVrt As Double = SupExtRegistry.RegGetValue("ToolPac", "PlnOfs3dp", "VerDis", 0.0)
        If PmtGetDistance("DS> Horizontal Distance: ", New GenTypeDef.PointXYZ, offHrz) = False Then Exit Sub
        If PmtGetDistance("DS> Vertical Distance: ", New GenTypeDef.PointXYZ, offVrt) = False Then Exit Sub


        Dim src3dp As Long
        Dim src3pp As New GenTypeDef.PointXYZ
        Dim sidPnt As New GenTypeDef.PointXYZ
        If PmtGetObject("DS> Select 3dPolyline: ", src3dp, src3pp, "POLYLINE") = False Then Exit Sub
        If PmtGetPoint("DS> Side to Offset: ", src3pp, sidPnt, True, False) = False Then Exit Sub
        SupExtRegistry.RegPutValue("ToolPac", "PlnOfs3dp", "HorDis", offHrz)
        SupExtRegistry.RegPutValue("ToolPac", "PlnOfs3dp", "VerDis", offVrt)


        ' Two wrappers of the same source: sou2dp keeps the original elevations for lookups,
        ' sou3dp is flattened and added as a temporary entity to offset.
        Dim sou2dp As New DsPolylineClass(src3dp)
        Dim sou3dp As New DsPolylineClass(src3dp)
        Dim soucrv As Double
        Dim soudir As Double

        sou3dp.ElevationX = 0 'Reset 3dp Elevation to Zero for Offset Calculations
        ' The flat copy is added so ObjOffsetX can work on its handle; it is deleted after the If
        ' block whether or not the offset succeeded.
        If sou3dp.AddToDrawingX("Model") Then
            If ObjDistOffsetX(sou3dp.HandleX, sidPnt, soucrv, soudir) Then
                ' The side reported by ObjDistOffsetX sets the sign: a positive direction value
                ' uses +offHrz, otherwise -offHrz.
                Dim offDis As Double = IIf(soudir > 0, offHrz, -offHrz)
                Dim offId3 As List(Of Long) = ObjOffsetX(sou3dp.HandleX, offDis, False)

                ' offSid records the sign of the offset and is passed to AzBisectX for each
                ' vertex's bisector azimuth.
                Dim offSid As Boolean = offDis > 0

                For Each offId As Long In offId3
                    Dim tar3dp As New DsPolylineClass(offId)

                    For VX As Integer = 0 To tar3dp.PointsX.Count - 1
                        Dim bisInx As Boolean = False
                        Dim bisPnt As GenTypeDef.PointXYZ = tar3dp.PointsX.Item(VX)
                        Dim bisAzm As Double = tar3dp.AzBisectX(VX, offSid)

                        Dim nexDis2d As Double = Double.MaxValue
                        For Each src2p As GenTypeDef.PointXYZ In sou2dp.PointsX 'Plugin Elevations:
                            Dim srcAzm As Double = AzimuthX(bisPnt, src2p)
                            ' A source vertex matches when its azimuth from the offset vertex
                            ' equals the bisector azimuth within 0.0001; among matches the nearest
                            ' in plan wins. Example: source Z 12.0 with offVrt 0.5 gives 12.5.
                            If FuzzEqual(bisAzm + 360, srcAzm + 360, 0.0001) Then
                                Dim thsDis2d As Double = DistanceX(bisPnt, src2p)
                                If thsDis2d < nexDis2d Then
                                    bisPnt.Z = src2p.Z + offVrt
                                    tar3dp.PointsX.Item(VX) = bisPnt
                                    nexDis2d = thsDis2d
                                End If
                                bisInx = True
                            End If
                        Next

                        ' Fallback line runs 10 × offHrz from the vertex along the bisector, e.g.
                        ' 20 units for a 2-unit offset; the elevation is taken only when exactly
                        ' one crossing is found, otherwise the vertex keeps the Z the offset
                        ' produced.
                        If bisInx = False Then 'Line Intersections
                            Dim lenLin As Double = offHrz * 10
                            Dim pntLin As GenTypeDef.PointXYZ = PntPolarX(bisPnt, bisAzm, lenLin)

                            Dim bisLin As New DsLineClass(bisPnt, pntLin)
                            Dim ipnArr As List(Of GenTypeDef.PointXYZ) = sou2dp.IntersectWithX(bisLin)
                            If ipnArr.Count = 1 Then
                                pntLin = tar3dp.PointsX.Item(VX)
                                Dim thsEle As Double = sou2dp.ElevationAtX(ipnArr.Item(0)) + offVrt
                                pntLin.Z = thsEle
                                tar3dp.PointsX.Item(VX) = pntLin
                            End If
                            bisLin = Nothing
                        End If
                    Next

                    ' The offset entity is deleted and its edited data added back with TypeX 3, so
                    ' the result is a new entity with a new handle.
                    ObjDeleteX(tar3dp.HandleX)
                    tar3dp.TypeX = 3
                    tar3dp.AddToDrawingX("Model")
                Next

            End If
        End If
        ObjDeleteX(sou3dp.HandleX)
        sou3dp = Nothing
        sou2dp = Nothing
    End Sub
    ''' <summary>
    ''' Moves vertices of a source polyline onto a target polyline. Each vertex gets a ray
    ''' direction, and where the ray from the vertex meets the target, the vertex moves to the
    ''' nearest hit. Interior vertices use the bisector of their corner, and the ends of an open
    ''' polyline use a perpendicular. A closed polyline's first and last vertices use the bisector
    ''' with wrap-around neighbours. Changes are written once after all vertices are processed.
    ''' </summary>
    Public Sub Project()
        SetCommandHelp(ActEdt, "")

        '/////////////////////////////////////////////////////////////////////
        Dim srcHan, tarHan As Long
        Dim srcPnt As New GenTypeDef.PointXYZ
        If PmtGetObject("DS> Select Source Polyline: ", srcHan, srcPnt, "LWPOLYLINE,POLYLINE") = False Then Exit Sub
        If PmtGetObject("DS> Select Target Polyline: ", tarHan, srcPnt, "LWPOLYLINE,POLYLINE") = False Then Exit Sub


        Dim segAng As Double = 0
        Dim segLst As New Dictionary(Of Integer, Double)
        Dim p1, p2, config As New GenTypeDef.PointXYZ

        Dim srcPly As New DsPolylineClass(srcHan)
        Dim tarPly As New DsPolylineClass(tarHan)

        If srcPly.ClosedX = True Then
            p1 = srcPly.PointX(srcPly.CountX - 1)
            p2 = srcPly.PointX(0)
            config = srcPly.PointX(1)
            ' Bisector azimuth: azimuth to the next vertex plus half of the angle from Angle3P;
            ' for example azimuth 90 and angle 90 give a ray at 135.
            segAng = Angle3P(XYZ2P3D(p2), XYZ2P3D(config), XYZ2P3D(p1), True)
            segLst.Add(0, AzimuthX(p2, config) + (segAng * 0.5))
        Else
            ' Open start: first segment's azimuth plus 90, a perpendicular to the first segment.
            segLst.Add(0, AzimuthX(srcPly.PointX(0), srcPly.PointX(1)) + 90)
        End If

        ' Keys are vertex indices, so each vertex has at most one direction; the interior loop
        ' covers indices 1 to CountX-2.
        For VX As Integer = 1 To srcPly.CountX - 2
            p1 = srcPly.PointX(VX - 1)
            p2 = srcPly.PointX(VX - 0)
            config = srcPly.PointX(VX + 1)

            ' Interior vertices already found on the target by IndexOfX get no entry and stay
            ' where they are; the end vertices are not checked this way.
            If tarPly.IndexOfX(p2) = -1 Then
                segAng = Angle3P(XYZ2P3D(p2), XYZ2P3D(config), XYZ2P3D(p1), True)
                segLst.Add(VX, AzimuthX(p2, config) + (segAng * 0.5))
            End If
        Next

        If srcPly.ClosedX = True Then
            p1 = srcPly.PointX(srcPly.CountX - 2)
            p2 = srcPly.PointX(srcPly.CountX - 1)
            config = srcPly.PointX(0)
            segAng = Angle3P(XYZ2P3D(p2), XYZ2P3D(config), XYZ2P3D(p1), True)
            segLst.Add(srcPly.CountX - 1, AzimuthX(p2, config) + (segAng * 0.5))
        Else
            ' Azimuth from the last vertex back to the previous one plus 270 equals the forward
            ' azimuth plus 90, the same side as the start's perpendicular.
            segLst.Add(srcPly.CountX - 1, AzimuthX(srcPly.PointX(srcPly.CountX - 1), srcPly.PointX(srcPly.CountX - 2)) + 270)
        End If


        Dim polPnt, linPnt1, linPnt2 As GenTypeDef.PointXYZ
        For Each prjNod As KeyValuePair(Of Integer, Double) In segLst
            polPnt = srcPly.PointX(prjNod.Key)
            ' The ray is 32000 units long and runs in one direction only, so a target behind the
            ' vertex or farther away is not found and the vertex is kept.
            linPnt2 = PntPolarX(polPnt, prjNod.Value, 32000)
            Dim prjLin As New DsLineClass(polPnt, linPnt2)
            Dim prjInc As List(Of GenTypeDef.PointXYZ) = tarPly.IntersectWithX(prjLin)
            If prjInc.Count > 0 Then
                ' With several crossings the one nearest the original vertex is used.
                linPnt1 = PntClosestX(polPnt, prjInc)
                srcPly.PointX(prjNod.Key) = linPnt1
            End If
        Next
        srcPly.UpdateDrawingX()
        srcPly = Nothing
        tarPly = Nothing
    End Sub
    ''' <summary>
    ''' Gives selected lightweight polylines a width that varies linearly from a begin to an end
    ''' value. "Offsets" adds two new polylines, each half the current width to either side. "Widen"
    ''' sets each segment's start and end widths on the source. Method and widths are remembered in
    ''' the registry under ToolPac/PlnProWid.
    ''' </summary>
    Public Sub Proportional()
        SetCommandHelp(ActEdt, "")

        '/////////////////////////////////////////////////////////////////////
        Dim memKey As String = "PlnProWid"

        ' Set Objects ///////////////////////////////////////////////////////////////
        Dim flrLst As New List(Of TypedValue)
        ' Restricting the selection to LWPOLYLINE lets the later assignments to Polyline succeed.
        flrLst.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))

        Dim selFil As New SelectionFilter(flrLst.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(selFil)
        If Not selRes.Status = PromptStatus.OK Then Exit Sub


        ' Descriptors (Header) ///////////////////////////////////////////////////////////////
        Dim valOpt As New PromptKeywordOptions(vbCrLf & "DS> Create Offsets or Widen Existing:")
        valOpt.Keywords.Add("Offsets")
        valOpt.Keywords.Add("Widen")
        ' The stored method, "Widen" by default, becomes the keyword default.
        valOpt.Keywords.Default = RegGetValue("ToolPac", memKey, "PrcMth", "Widen")

        Dim perWid As PromptResult = ActEdt.GetKeywords(valOpt)
        If Not perWid.Status = PromptStatus.OK Then Exit Sub

        Dim srtWid As New PromptDistanceOptions(vbCrLf & "DS> Begin Width:")
        srtWid.DefaultValue = RegGetValue("ToolPac", memKey, "BegWid", 5.0)
        Dim begWid As PromptDoubleResult = ActEdt.GetDistance(srtWid)
        If Not begWid.Status = PromptStatus.OK Then Exit Sub

        Dim endWid As PromptDoubleResult
        Dim nxtWid As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Ending Width:")
        nxtWid.DefaultValue = RegGetValue("ToolPac", memKey, "EndWid", 10.0)
        endWid = ActEdt.GetDistance(nxtWid)

        If Not endWid.Status = PromptStatus.OK Then Exit Sub
        ' A width sum of zero or less is rejected, e.g. both widths 0.
        If begWid.Value + endWid.Value <= 0 Then Exit Sub

        ' Settings are stored only after all prompts succeed, so a cancelled run leaves the
        ' previous defaults.
        RegPutValue("ToolPac", memKey, "PrcMth", perWid.StringResult)
        RegPutValue("ToolPac", memKey, "BegWid", begWid.Value)
        RegPutValue("ToolPac", memKey, "EndWid", endWid.Value)


        '--- Regen ----------------------------------------------------------------------------------------------------------------------------
        Dim selLst As New List(Of ObjectId)(selRes.Value.GetObjectIds())
        Select Case perWid.StringResult
            Case "Offsets"
                Using actTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim modSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    For Each polId As ObjectId In selLst
                        Dim idxLst As New List(Of Point3d)
                        Dim rawPly As New List(Of Point3d)
                        Dim bulArr As New List(Of Double)
                        Dim selPly As Polyline = polId.GetObject(OpenMode.ForWrite)
                        ' The width runs from begWid to endWid over the segments. For example,
                        ' widths 5 and 10 on 3 vertices give an increment of 2.5.
                        Dim sngInc As Double = (endWid.Value - begWid.Value) / (selPly.NumberOfVertices - 1)

                        Dim sngOfs As Double = begWid.Value
                        For IX As Integer = 0 To selPly.NumberOfVertices - 1
                            Dim perPnt As Point3d = selPly.GetPoint3dAt(IX)
                            ' +270 and +90 from the vertex direction put the two points on
                            ' opposite sides, each half the current width away; a width of 5
                            ' places them 2.5 either side.
                            Dim perAng As Double = DirectionAtPoint(selPly, perPnt, 0.01)

                            Dim lftPnt As Point3d = PntPolar(perPnt, perAng + 270, (sngOfs * 0.5))
                            Dim rgtPnt As Point3d = PntPolar(perPnt, perAng + 090, (sngOfs * 0.5))

                            idxLst.Add(lftPnt)
                            rawPly.Add(rgtPnt)
                            ' Bulges are copied unchanged; since a bulge fixes an arc's included
                            ' angle, the offset arcs keep the source arcs' angles.
                            bulArr.Add(selPly.GetBulgeAt(IX))
                            ' The offset width grows by sngInc at each vertex. With a start of 5
                            ' and an increment of 2.5, the widths are 5, 7.5 and 10.
                            sngOfs += sngInc
                        Next

                        Dim lftPly As Polyline = ToPolyline(idxLst)
                        Dim rgtPly As Polyline = ToPolyline(rawPly)
                        ' bulArr holds one bulge per source vertex, matching the vertex count of
                        ' both new polylines.
                        For IX As Integer = 0 To bulArr.Count - 1
                            lftPly.SetBulgeAt(IX, bulArr.Item(IX))
                            rgtPly.SetBulgeAt(IX, bulArr.Item(IX))
                        Next
                        modSpc.AppendEntity(lftPly)
                        actTrn.AddNewlyCreatedDBObject(lftPly, True)
                        modSpc.AppendEntity(rgtPly)
                        actTrn.AddNewlyCreatedDBObject(rgtPly, True)
                    Next
                    actTrn.Commit()
                End Using
            Case "Widen"
                Using actTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    For Each PolId As ObjectId In selLst
                        Dim selPly As Polyline = PolId.GetObject(OpenMode.ForWrite)
                        ' Segment IX runs from begWid + par×inc to begWid + (par+1)×inc, with par
                        ' the vertex parameter, which equals the index on a lightweight polyline.
                        ' Example: 5 to 10 over 3 vertices gives 5→7.5 and 7.5→10.
                        Dim sngInc As Double = (endWid.Value - begWid.Value) / (selPly.NumberOfVertices - 1)
                        ' The loop stops at the second-last vertex, so only segments between
                        ' consecutive vertices are set; a closing segment keeps its widths.
                        For IX As Integer = 0 To selPly.NumberOfVertices() - 2
                            Dim vtxPnt As Point3d = selPly.GetPoint3dAt(IX)
                            Dim curPar As Double = selPly.GetParameterAtPoint(vtxPnt)

                            Dim begVal As Double = begWid.Value + ((curPar + 0) * sngInc)
                            Dim endVal As Double = begWid.Value + ((curPar + 1) * sngInc)

                            selPly.SetStartWidthAt(IX, begVal)
                            selPly.SetEndWidthAt(IX, endVal)
                        Next
                    Next
                    actTrn.Commit()
                End Using
        End Select
    End Sub
    ''' <summary>
    ''' Sets elevations along a range of an open 3D polyline. The user picks start and end vertices
    ''' (Enter means first or last) and elevations for both, then GradeApplyX grades the vertices
    ''' between. OSMODE is switched to Endpoint during the prompts and restored at the end.
    ''' </summary>
    Public Sub Slant()
        SetCommandHelp(ActEdt, "")

        '/////////////////////////////////////////////////////////////////////
        Dim SrcId As Long
        Dim PntPnt As New GenTypeDef.PointXYZ
        If PmtGetObject("DS> Select Open 3dPolyline: ", SrcId, PntPnt, "POLYLINE") = False Then Exit Sub

        ' The current OSMODE is saved here; no path after this point leaves the Sub early, so the
        ' restore at the end always runs.
        Dim defOsm As Short = Application.GetSystemVariable("OSMODE")
        EchoString(ActEdt, "DS> Osnap Temporarily Set to EndPoint ...", True)
        ' OSMODE 1 is Endpoint snap, so picks land on existing vertices.
        Application.SetSystemVariable("OSMODE", 1)


        Dim sngBeg, sngEnd As Double
        Dim ptmBeg, ptmEnd, defPnt As New GenTypeDef.PointXYZ
        Dim temPly As New GenTypeDef.DsPolylineX
        If PolyGetX(SrcId, temPly) = True Then
            If temPly.Type = 3 Then
                If temPly.Closed = False Then
                    If PmtGetPoint("DS> Starting Point (Enter for Beginning): ", defPnt, ptmBeg, False, True) = True Then
                        ' If the pick is not valid per PntIsValidX (Enter), index 0 is used;
                        ' otherwise PntArrIndexX locates the picked vertex in the vertex array.
                        Dim begInx As Integer = IIf(PntIsValidX(ptmBeg), PntArrIndexX(ptmBeg, temPly.VtxPts), 0)
                        If PmtGetReal("DS> Starting Elevation ", temPly.VtxPts(begInx).Z, sngBeg) = True Then
                            If PmtGetPoint("DS> Ending Point (Enter for Last): ", defPnt, ptmEnd, False, True) = True Then
                                Dim endInx As Integer = IIf(PntIsValidX(ptmEnd), PntArrIndexX(ptmEnd, temPly.VtxPts), temPly.VtxPts.Length - 1)
                                If PmtGetReal("DS> Ending Elevation ", temPly.VtxPts(endInx).Z, sngEnd) = True Then
                                    temPly.VtxPts(begInx).Z = sngBeg
                                    temPly.VtxPts(endInx).Z = sngEnd
                                    ' Both end elevations are set first, so GradeApplyX has the
                                    ' two anchor values when it fills the vertices between the two
                                    ' indices.
                                    GradeApplyX(temPly.VtxPts, begInx, endInx)
                                    PolyUpdateX(SrcId, temPly)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Application.SetSystemVariable("OSMODE", defOsm)
    End Sub
    ''' <summary>
    ''' Prompts for a start point and elevation, a next point and an elevation method; the chosen
    ''' method is saved in the registry. Only "Grade" has a branch: it passes the next point, the
    ''' last recorded point and a percent grade to SetElevByGrade.
    ''' </summary>
    Public Sub SlopeGenerate()
        SetCommandHelp(ActEdt, "")

        '/////////////////////////////////////////////////////////////////////
        Dim pntOpt As New PromptPointOptions(vbCrLf & "DS> Starting Point:")
        Dim begPnt As PromptPointResult = ActEdt.GetPoint(pntOpt)
        If Not begPnt.Status = PromptStatus.OK Then Exit Sub

        Dim dblOpt As New PromptDoubleOptions(vbCrLf & "DS> Starting Elevation:")
        dblOpt.AllowNone = True
        dblOpt.DefaultValue = begPnt.Value.Z
        Dim begEle As PromptDoubleResult = ActEdt.GetDouble(dblOpt)
        If Not begEle.Status = PromptStatus.OK Then Exit Sub

        Dim endPnt As PromptPointOptions
        Dim nxtPnt As PromptPointResult

        Dim ptrLst As New List(Of Point3d)
        ptrLst.Add(New Point3d(begPnt.Value.X, begPnt.Value.Y, begEle.Value))
        endPnt = New PromptPointOptions(vbCrLf & "DS> Next Location:")
        endPnt.AllowNone = True
        nxtPnt = ActEdt.GetPoint(endPnt)
        If Not nxtPnt.Status = PromptStatus.OK Then Exit Sub

        Dim tmpPnt As Point3d = nxtPnt.Value
        ' The prompt shows the next point's Z with two decimals as context for choosing a method.
        Dim keyOpt As New PromptKeywordOptions(vbCrLf & "DS> " & nxtPnt.Value.Z.ToString("0.00") & ":")
        keyOpt.Keywords.Add("Grade")
        keyOpt.Keywords.Add("Ratio")
        keyOpt.Keywords.Add("Slope")
        keyOpt.Keywords.Add("Vertical")
        keyOpt.Keywords.Add("Elevation")
        keyOpt.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", "PlnSloGen", "ElvMth", "Grade")
        keyOpt.AllowNone = True
        Dim keyVal As PromptResult = ActEdt.GetKeywords(keyOpt)
        If Not keyVal.Status = PromptStatus.OK Then Exit Sub

        ' The method is saved before the method's own value prompt, so it is remembered even if
        ' that prompt is cancelled.
        SupExtRegistry.RegPutValue("ToolPac", "PlnSloGen", "ElvMth", keyVal.StringResult)
        Select Case keyVal.StringResult
            Case "Grade"
                Dim grdOpt As New PromptDoubleOptions(vbCrLf & "DS> Percent Grade:")
                Dim prgGrd As PromptDoubleResult = ActEdt.GetDouble(grdOpt)
                If Not prgGrd.Status = PromptStatus.OK Then Exit Sub
                ' The grade is measured from the last point in ptrLst, which here is the start
                ' point carrying the entered elevation.
                SetElevByGrade(tmpPnt, ptrLst.Item(ptrLst.Count - 1), prgGrd.Value, SupExtPoint3d.GradeMethod.Percent)
        End Select
    End Sub
    ''' <summary>
    ''' Deletes polyline vertices one pick at a time until the user picks nothing or cancels. The
    ''' pick is moved to the nearest point on the curve, and that point's parameter is rounded to a
    ''' vertex index. Lightweight polylines remove the vertex directly. Old-style 2D and 3D
    ''' polylines have the matching vertex object erased. Polylines with fewer than two segments are
    ''' refused.
    ''' </summary>
    Public Sub VertexDelete()
        SetCommandHelp(ActEdt, "")

        '/////////////////////////////////////////////////////////////////////
        Dim repDlg As Boolean = False

        Do
            Dim polOpt As New PromptEntityOptions(vbCrLf & "DS> Select Polyline Vertex:")
            polOpt.SetRejectMessage("DS> Pick Failed, Select Only Polyline Vertices !!!")
            polOpt.AddAllowedClass(GetType(Polyline), True)
            polOpt.AddAllowedClass(GetType(Polyline2d), True)
            polOpt.AddAllowedClass(GetType(Polyline3d), True)
            polOpt.AllowNone = True
            polOpt.AllowObjectOnLockedLayer = True
            ' A status other than OK, including an empty Enter allowed by AllowNone, sets repDlg
            ' and ends the loop.
            Dim polRes As PromptEntityResult = ActEdt.GetEntity(polOpt)
            If polRes.Status = PromptStatus.OK Then
                Using actTrn As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                    ' The entity is opened twice: selEnt for write (also when erased or on a
                    ' locked layer), pljObj read-only for geometry queries.
                    Dim selEnt As Entity = actTrn.GetObject(polRes.ObjectId, OpenMode.ForWrite, True, True)
                    Dim pljObj As Curve = actTrn.GetObject(polRes.ObjectId, OpenMode.ForRead)

                    If TypeOf pljObj Is Polyline3d Then
                        ' A 3D polyline is projected along +Z onto the plane through the origin,
                        ' so a pick made in plan matches its footprint.
                        Dim XTnorm As Vector3d = New Vector3d(0.0, 0.0, 1.0)
                        Dim voriPnt As New Point3d(0, 0, 0)

                        Using Pln As Plane = New Plane(voriPnt, XTnorm)
                            Using newCrv As Curve = pljObj.GetProjectedCurve(Pln, XTnorm)
                                ' The projection is cloned because newCrv is disposed at the end
                                ' of its Using block; selEnt still refers to the database entity.
                                pljObj = newCrv.Clone
                            End Using
                        End Using
                    End If

                    Dim polPnt As Point3d = pljObj.GetClosestPointTo(polRes.PickedPoint, False)
                    ' Assigning the Double parameter to Integer rounds to nearest (half to even),
                    ' so a pick at parameter 2.4 targets vertex 2 and at 2.6 vertex 3.
                    Dim intDex As Integer = pljObj.GetParameterAtPoint(polPnt)
                    ' On a closed polyline the end parameter lies at the start point, so rounding
                    ' up to EndParam maps to vertex 0; e.g. 4 vertices, EndParam 4 → 0.
                    If pljObj.Closed AndAlso intDex >= CInt(Math.Round(pljObj.EndParam)) Then intDex = 0
                    ' EndParam counts segments; fewer than two means the polyline has too few
                    ' vertices to lose one.
                    If Math.Round(pljObj.EndParam) >= 2 Then

                        Dim vtxPnt As New Point3d
                        If TypeOf selEnt Is Polyline Then
                            Dim tmpPly As Polyline = selEnt
                            vtxPnt = tmpPly.GetPoint3dAt(intDex)
                            tmpPly.RemoveVertexAt(intDex)
                        Else
                            Dim plyNmb As Integer = 0
                            Dim plyObj As Object = Nothing
                            Dim tmpV2d As Vertex2d
                            Dim tmpV3d As PolylineVertex3d
                            If TypeOf selEnt Is Polyline2d Then
                                Dim tmpP2d As Polyline2d = selEnt
                                plyObj = tmpP2d
                                tmpV2d = New Vertex2d
                            ElseIf TypeOf selEnt Is Polyline3d Then
                                Dim tmpP3d As Polyline3d = selEnt
                                tmpV3d = New PolylineVertex3d
                                plyObj = tmpP3d
                            End If

                            Dim plyVtx As ObjectId
                            ' plyObj is typed Object, so the vertex enumeration binds at run time;
                            ' vertex ids are counted in order until the count equals intDex.
                            For Each plyVtx In plyObj
                                If plyNmb = intDex Then
                                    If plyVtx.IsErased = False Then
                                        ' dblPnt is typed DBObject, so .Position resolves at run
                                        ' time against the actual vertex type.
                                        Dim dblPnt As DBObject = actTrn.GetObject(plyVtx, OpenMode.ForWrite, False, True)
                                        vtxPnt = dblPnt.Position
                                        dblPnt.Erase()
                                        Exit For
                                    End If
                                End If
                                plyNmb += 1
                            Next
                        End If

                        ' The index is shown 1-based, so vertex 0 is reported as 1.
                        EchoString(ActEdt, "DS> Deleted Vertex (" & intDex + 1 & ") at " & vtxPnt.ToString, True)
                    Else
                        ActEdt.WriteMessage(vbLf & "DS> Polyline Contains Only Two Vertices !!!")
                    End If

                    selEnt.Visible = False 'Make Invisible
                    selEnt.Visible = True 'Make Visible again
                    actTrn.Commit()
                End Using
            Else
                repDlg = True
            End If
        Loop While repDlg = False
    End Sub
    ''' <summary>
    ''' Edits one vertex per pass until an object pick fails. The vertex nearest the pick point is
    ''' found, marked with GrMarker, and its coordinates are shown in PolyVtxEditDia. On OK the
    ''' values are written back. Elevation can be changed only for Polyline3d entities.
    ''' </summary>
    Public Sub VertexEdit()
        SetCommandHelp(ActEdt, "")

        '/////////////////////////////////////////////////////////////////////
        Dim doWork As Boolean = False
        Dim TmpHan, TmpCnt As Long
        Dim srcPnt As New GenTypeDef.PointXYZ

        Do
            If PmtGetObject("DS> Select Polyline Vertex: ", TmpHan, srcPnt, "LWPOLYLINE,POLYLINE") = True Then
                Dim tmpPly As New GenTypeDef.DsPolylineX()
                If PolyGetX(TmpHan, tmpPly) = True Then
                    TmpCnt = tmpPly.VtxPts.GetUpperBound(0) + 1
                    ' Polylines with two or fewer vertices are refused.
                    If TmpCnt > 2 Then
                        Dim tmpSel As Double

                        ' 99999999 is a distance cap; pind stays -1 only if every vertex is at
                        ' least that far from the pick point.
                        Dim ddis As Double = 99999999
                        Dim pind As Integer = -1
                        For IX As Integer = 0 To TmpCnt - 1
                            tmpSel = DistanceX(srcPnt, tmpPly.VtxPts(IX))
                            If tmpSel < ddis Then ddis = tmpSel : pind = IX
                        Next

                        If pind > -1 Then
                            GrMarker(O2N(tmpPly.VtxPts(pind)), -1)

                            With New PolyVtxEditDia
                                ' Northing shows Y and easting shows X, with FormatStr(8)
                                ' formatting; they are read back into the same axes.
                                .VtxNor.Text = Format(tmpPly.VtxPts(pind).Y, FormatStr(8))
                                .VtxEas.Text = Format(tmpPly.VtxPts(pind).X, FormatStr(8))
                                .VtxElv.Text = Format(tmpPly.VtxPts(pind).Z, FormatStr(8))

                                If Not ObjTypeX(TmpHan) = "Polyline3d" Then
                                    .VtxElv.Enabled = False
                                    .VtxElv.BackColor = SystemColors.Window
                                End If

                                .ShowDialog()
                                GrMarker(O2N(tmpPly.VtxPts(pind)), -1)

                                If .DialogResult = DialogResult.OK Then
                                    ' CDbl parses with the current culture and throws on text that
                                    ' is not a number.
                                    tmpPly.VtxPts(pind).Y = CDbl(.VtxNor.Text)
                                    tmpPly.VtxPts(pind).X = CDbl(.VtxEas.Text)
                                    ' Other types keep their original Z even if the disabled
                                    ' elevation box changed.
                                    If ObjTypeX(TmpHan) = "Polyline3d" Then tmpPly.VtxPts(pind).Z = CDbl(.VtxElv.Text)

                                    If Not PolyUpdateX(TmpHan, tmpPly) = True Then
                                        EchoString(ActEdt, "DS> Error Modifying Polyline!", True)
                                    End If
                                End If
                            End With
                        End If
                    Else
                        EchoString(ActEdt, "DS> Cannot Process 2-Point Polyline!", True)
                    End If
                End If
            Else
                doWork = True
            End If
        Loop Until doWork = True
    End Sub
    ''' <summary>
    ''' Inserts points into polylines until a point or object pick fails. Each pass finds the vertex
    ''' nearest the object pick point and inserts the new point right after it. For a Polyline3d the
    ''' new Z comes from a Nearest osnap at the pick point, which the user can override. Other types
    ''' take the first vertex's elevation.
    ''' </summary>
    Public Sub VertexInsert()
        Dim doWork As Boolean = False
        Dim tmpHan, tmpCnt As Long
        Dim tmpPnt, srcPnt As New GenTypeDef.PointXYZ
        Dim tmpPly As GenTypeDef.DsPolylineX
        Dim tmpDis As Double
        Dim ddis As Double
        Dim pind As Integer

        Dim polEle As Double

        Do
            ' A failed point pick leaves the loop at once; a failed object pick sets doWork, which
            ' also ends it.
            If PmtGetPoint("DS> Pick Point to Insert: ", srcPnt, tmpPnt, False) = False Then Exit Do

            If PmtGetObject("DS> Select Polyline Vertex: ", tmpHan, srcPnt, "LWPOLYLINE,POLYLINE") = True Then
                tmpPly = New GenTypeDef.DsPolylineX()
                If PolyGetX(tmpHan, tmpPly) = True Then
                    tmpCnt = tmpPly.VtxPts.GetUpperBound(0) + 1
                    ddis = 99999999
                    pind = -1

                    For IX As Integer = 0 To tmpCnt - 1
                        tmpDis = DistanceX(srcPnt, tmpPly.VtxPts(IX))
                        If tmpDis < ddis Then ddis = tmpDis : pind = IX
                    Next

                    If pind > -1 Then
                        Dim vtxEle As Double
                        If ObjTypeX(tmpHan) = "Polyline3d" Then
                            ' The Nearest osnap at the object pick gives a Z on the polyline; a
                            ' True result from PmtGetReal replaces it with the typed value.
                            vtxEle = P3D2XYZ(GetOsnap(ActEdt, XYZ2P3D(srcPnt), "_nea", True)).Z
                            If PmtGetReal("DS> 3DPolyline Vertex Elevation <" & Format(vtxEle, "0.000") & ">: ", vtxEle, polEle) = True Then vtxEle = polEle
                        Else
                            vtxEle = tmpPly.VtxPts(0).Z
                        End If

                        ' The record grows by one slot, then entries move one place right from the
                        ' end down to pind+1. Example: 4 vertices with pind 1 move 3→4 and 2→3,
                        ' and the new point goes to index 2.
                        PolylineResizeX(tmpPly, tmpCnt + 1, True)
                        For IX As Integer = tmpCnt To pind + 1 Step -1
                            tmpPly.VtxPts(IX) = tmpPly.VtxPts(IX - 1)
                            ' Bulges move with their vertices, so the slot at pind+1 holds a copy
                            ' of the bulge at pind, and both halves of the split segment carry the
                            ' original bulge.
                            tmpPly.HorBul(IX) = tmpPly.HorBul(IX - 1)
                        Next
                        tmpPnt.Z = vtxEle
                        ' Only X and Y come from the inserted pick; Z was replaced just before.
                        tmpPly.VtxPts(pind + 1) = tmpPnt

                        If Not PolyUpdateX(tmpHan, tmpPly) = True Then
                            EchoString(ActEdt, "DS> Error Modifying Polyline!", True)
                        End If
                    End If
                End If
            Else
                doWork = True
            End If
        Loop Until doWork = True
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private Sub DefaultRestore()
        ' Writes the four saved defaults back into whichever document is active at call time;
        ' values are those captured by the last DefaultSave.
        Dim curDbs As Autodesk.AutoCAD.DatabaseServices.Database = Application.DocumentManager.MdiActiveDocument.Database

        curDbs.Cecolor = DefCol
        curDbs.Clayer = DefLay
        curDbs.Celtype = DefLtp
        curDbs.Celweight = DefLwt
    End Sub
    ''' <summary>
    ''' Captures the active database's current color, layer, linetype and lineweight into the module
    ''' fields, to be restored later by DefaultRestore.
    ''' </summary>
    Private Sub DefaultSave()
        Dim curDbs As Autodesk.AutoCAD.DatabaseServices.Database = Application.DocumentManager.MdiActiveDocument.Database

        DefCol = curDbs.Cecolor
        DefLay = curDbs.Clayer
        DefLtp = curDbs.Celtype
        DefLwt = curDbs.Celweight
    End Sub


End Module
