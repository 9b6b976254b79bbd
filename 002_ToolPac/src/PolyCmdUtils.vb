' Polyline editing commands for the active IntelliCAD drawing: rebuilding curved polylines from
' their vertices, converting to 3D by matching points or intersections, continuing, offsetting,
' projecting, widening, sloping and editing single vertices. Most commands prompt through AcdApp
' or the active editor. They then either work on database objects inside a transaction, or read a
' polyline into a DsPolylineX record with PolyGetX, change its vertex array and write it back with
' PolyUpdateX or PolyAddX. DrawContinue is the one command that spans several calls. It stores the
' source handle, the last handle and the command name in module fields, saves the current layer,
' color, linetype and lineweight, starts the native PLINE or 3DPOLY command and hooks the
' document's CommandEnded and CommandCancelled events. Those handlers join or delete the new
' polyline, then unhook themselves and restore the saved settings, so the fields only hold meaning
' between DrawContinue and its wrap-up.
Imports Teigha.DatabaseServices
Imports IntelliCAD.EditorInput
Imports Teigha.Geometry
Imports Teigha.Colors
Imports IntelliCAD.ApplicationServices

Public Module PolyCmdUtils

    ' Private variables for Continue
    Private ComPnt As PointXYZ
    ''' <summary>
    ''' True only from the end of DrawContinue until drawContWrapUp runs; both event handlers ignore
    ''' every command event while it is False.
    ''' </summary>
    Private CmdAct As Boolean = False
    ''' <summary>
    ''' Native command started by DrawContinue ("PLINE" or "3DPOLY"); DrawContFinish compares it
    ''' case-insensitively with the ended command's global name.
    ''' </summary>
    Private CmdNam As String = ""
    ''' <summary>
    ''' Drawing's last handle taken just before the native command starts; a different last handle
    ''' afterwards shows that the command created a new entity.
    ''' </summary>
    Private LstHnd As Long = 0
    ''' <summary>
    ''' Handle of the polyline being continued; DrawContFinish joins the new polyline onto it, and
    ''' it is reset to 0 on wrap-up.
    ''' </summary>
    Private SrcHnd As Long = 0
    ''' <summary>
    ''' Current color, layer, linetype and lineweight saved by DefaultSave and written back by
    ''' DefaultRestore around the continue command.
    ''' </summary>
    Private DefCol As Teigha.Colors.Color
    Private DefLay As ObjectId
    Private DefLtp As ObjectId
    Private DefLwt As LineWeight

    ''' <summary>Replaces selected curved or splined Polylines with Polylines through their vertices</summary>
    ''' <remarks></remarks>
    Public Sub Commit()
        ' Each vertex position is copied out and a new straight polyline is built through those
        ' points. Originals are erased only after every selected entity has been examined.
        SetCommandHelp(ActEdt, "")
        ' Setup for Polylines
        Dim lstTypedValues As New List(Of TypedValue)
        ' DXF name POLYLINE selects heavy 2D and 3D polylines; lightweight polylines are not
        ' offered.
        lstTypedValues.Add(New TypedValue(DxfCode.Start, "POLYLINE"))
        EchoString(ActEdt, "DS> Select Curved/Splined Polyline(s) to Commit ...", True)
        Dim selFilter As New SelectionFilter(lstTypedValues.ToArray())
        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(selFilter)
        If Not selRes.Status = PromptStatus.OK Then Return
        Dim selIds As New List(Of ObjectId)
        ' The selected ids are the replace candidates; only those that actually produced a
        ' replacement are copied into selIds and erased later.
        Dim delIds As New List(Of ObjectId)(selRes.Value.GetObjectIds)
        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim mSpace As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            ' xPnts is rebuilt for each entity, so a polyline that yields fewer than two points is
            ' left untouched.
            For Each enx As ObjectId In delIds ' Get vertex points of Polyline(s)
                Dim xPnts As New List(Of Point3d)
                Dim ent As Entity = CType(enx.GetObject(OpenMode.ForWrite), Entity)
                If TypeOf ent Is Polyline2d Then
                    Dim plyL As Polyline2d = CType(ent, Polyline2d)
                    ' Simple 2D polylines yield no points here, so they pass through unchanged;
                    ' only fit or splined ones are rebuilt.
                    If Not plyL.PolyType = Poly2dType.SimplePoly Then
                        For Each vex As Object In plyL
                            Dim vDs As ObjectId
                            ' A Nothing item becomes the default ObjectId before the erased check,
                            ' so the cast never sees Nothing.
                            If vex Is Nothing Then vDs = New ObjectId Else vDs = CType(vex, ObjectId)
                            If vDs.IsErased = False Then
                                Dim vXd As Vertex2d = DirectCast(vDs.GetObject(OpenMode.ForRead), Vertex2d)
                                xPnts.Add(vXd.Position)
                            End If
                        Next
                    End If
                ElseIf TypeOf ent Is Polyline3d Then
                    Dim plyH As Polyline3d = CType(ent, Polyline3d)
                    ' 3D polylines are rebuilt whatever their type, unlike the 2D branch.
                    For Each vex As Object In plyH
                        Dim vDs As ObjectId
                        If vex Is Nothing Then vDs = New ObjectId Else vDs = CType(vex, ObjectId)
                        If vDs.IsErased = False Then
                            Dim nVex As PolylineVertex3d = DirectCast(vDs.GetObject(OpenMode.ForRead), PolylineVertex3d)
                            xPnts.Add(nVex.Position)
                        End If
                    Next
                End If
                If xPnts.Count > 1 Then
                    ' IsFlat decides the result type: a flat point set is cast to a lightweight
                    ' Polyline, anything else to a Polyline3d, so ToPolyline is expected to return
                    ' the matching type.
                    If IsFlat(xPnts, -1) Then
                        Dim flatE As Polyline = CType(ToPolyline(xPnts), Polyline)
                        ' Layer, color, linetype and similar properties are copied from the
                        ' original so the replacement looks like it.
                        flatE.SetPropertiesFrom(ent)
                        mSpace.AppendEntity(flatE)
                        trans.AddNewlyCreatedDBObject(flatE, True)
                    Else
                        Dim flat3ds As Polyline3d = CType(ToPolyline(xPnts), Polyline3d)
                        flat3ds.SetPropertiesFrom(ent)
                        mSpace.AppendEntity(flat3ds)
                        trans.AddNewlyCreatedDBObject(flat3ds, True)
                    End If
                    ' Recorded only after a replacement was appended, which keeps originals
                    ' without a replacement in the drawing.
                    selIds.Add(enx)
                End If
            Next
            ' Erasing happens once, after the loop and inside the same transaction, so the erase
            ' and the new entities are committed together.
            If Not selIds.Count = 0 Then ObjectErase(ActDbs, selIds)
            trans.Commit()
        End Using
    End Sub
    ''' <summary>Converts Polylines to 3dPolylines using matching drawing points</summary>
    ''' <remarks></remarks>
    Public Sub ConvTo3dByNodes()
        ' Every drawing point entity is read once, then each vertex of each selected polyline is
        ' swapped for the first point that PntEqualX matches within 1e-8, so the vertex takes that
        ' point's coordinates, Z included.
        SetCommandHelp(ActEdt, "")
        Dim typAry(0) As Short
        Dim namAry(0) As String
        typAry(0) = 0
        namAry(0) = "LWPOLYLINE,POLYLINE"
        ' Type code 0 with a comma-separated name list filters the selection to both lightweight
        ' and heavy polylines.
        Dim srcSelect As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Polylines to Convert ...", typAry, namAry)
        If (srcSelect.Count > 0) Then
            Dim nodList As New List(Of PointXYZ)
            EchoString(ActEdt, "DS> Obtaining AutoCAD Points ... ", False)
            Using trans As Transaction = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                Dim ed As Editor = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
                Dim PntFilt As TypedValue() = {New TypedValue(DxfCode.Start, "POINT")}
                Dim selFilt As New SelectionFilter(PntFilt)
                ' SelectAll scans the whole drawing, not the user's selection, so every POINT
                ' entity is a matching candidate; if none exist nodList stays empty and vertices
                ' keep their coordinates.
                Dim selRes As PromptSelectionResult = ed.SelectAll(selFilt)
                If selRes.Status = PromptStatus.OK Then
                    Dim selPnts As ObjectId() = selRes.Value.GetObjectIds
                    For Each enx As ObjectId In selPnts
                        Dim dotPnt As DBPoint = DirectCast(trans.GetObject(enx, OpenMode.ForRead, False), DBPoint)
                        nodList.Add(XYZ2PNT(dotPnt.Position.X, dotPnt.Position.Y, dotPnt.Position.Z))
                    Next
                End If
            End Using
            EchoString(ActEdt, "DS> Obtaining AutoCAD Points ... Done.", True)
            ProgressInit(ActEdt, "Processing: ", srcSelect.Count)
            For Each objX As Int64 In srcSelect
                ObjTypeX(objX)
                Dim dsPoly As New DsPolylineX
                Dim tmpPts As New List(Of PointXYZ)
                PolyGetX(objX, dsPoly)
                tmpPts.AddRange(dsPoly.VtxPts)
                For idx As Integer = 0 To tmpPts.Count - 1 Step 1
                    For ind As Integer = 0 To nodList.Count - 1 Step 1
                        ' The first match wins: the inner loop stops at the first point within
                        ' tolerance, so with duplicate points at one spot the earlier one in
                        ' selection order is used.
                        If PntEqualX(tmpPts.Item(idx), nodList.Item(ind), False, 0.00000001) Then
                            tmpPts.Item(idx) = nodList.Item(ind)
                            Exit For
                        End If
                    Next
                Next
                ' Extended data is backed up before the delete and restored onto the handle
                ' PolyAddX returns, so the rebuilt polyline keeps the original's xdata.
                ObjXdataBackupX(objX)
                ObjDeleteX(objX)
                ' The record read by PolyGetX keeps its other properties; only its vertex array is
                ' replaced before it is added to model space as a new entity.
                dsPoly.VtxPts = tmpPts.ToArray
                ObjXdataRestoreX(PolyAddX("Model", dsPoly))
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
        End If
    End Sub
    ''' <summary>Converts Polylines to 3dPolylines using intersections with other Polylines</summary>
    ''' <remarks></remarks>
    Public Sub ConvTo3dByIsect()
        SetCommandHelp(ActEdt, "")
        Dim typAry(0) As Short
        Dim namAry(0) As String
        typAry(0) = 0
        namAry(0) = "LWPOLYLINE,POLYLINE"
        Dim srcSelect As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Polylines to Convert ...", typAry, namAry)
        If (srcSelect.Count > 0) Then
            ' The second selection reuses the type code but swaps the name list for
            ' ObjPointsLinear's, so the targets may be a different set of entity types.
            namAry(0) = ObjPointsLinear()
            Dim tgtSelect As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Intersecting Polylines ...", typAry, namAry)
            If (tgtSelect.Count > 0) Then
                ' Answer is stored as text and compared with "Yes" when each source is processed.
                Dim delSrc As String = AcdApp.PmtGetKeyWord("DS> Delete Original Objects ", "Yes No", "Yes", False)
                ProgressInit(ActEdt, "Evaluating: ", srcSelect.Count)
                ' For each source, all intersections with every target are collected, ordered into
                ' a chain and drawn as a new polyline carrying the source's layer and color.
                For Each srcPly As Long In srcSelect
                    Dim cmnInt As New List(Of PointXYZ)
                    Dim WrkSrc As New DsPolylineClass(srcPly)
                    For Each tgtPly As Long In tgtSelect
                        ' A target that is also in the source set is skipped, so sources never
                        ' intersect themselves or each other.
                        If Not srcSelect.Contains(tgtPly) Then
                            Dim WrkTgt As New DsPolylineClass(tgtPly)
                            Dim tmpInt As List(Of PointXYZ) = WrkSrc.IntersectWithX(WrkTgt)
                            cmnInt.AddRange(tmpInt.ToArray)
                            WrkTgt = Nothing
                        End If
                    Next
                    ' The ordering is greedy nearest neighbour: starting at the source's start
                    ' point, the closest remaining intersection is taken, removed and becomes the
                    ' new reference. For example, with the start at 0,0 and intersections at 5,0,
                    ' 2,0 and 9,0 the order is 2,0 then 5,0 then 9,0.
                    If cmnInt.Count > 1 Then
                        Dim newPnt As New List(Of PointXYZ)
                        Dim cChk As PointXYZ = Nothing
                        Dim tPnt As PointXYZ = WrkSrc.StartPoint
                        ' Each pass removes one point, so the loop ends with cmnInt empty after as
                        ' many passes as there were intersections.
                        Do While cmnInt.Count > 0
                            Dim tLen As Double = Double.MaxValue
                            For Each xPt As PointXYZ In cmnInt
                                Dim xLen As Double = DistanceX(tPnt, xPt, False)
                                If xLen < tLen Then
                                    tLen = xLen
                                    cChk = xPt
                                End If
                            Next
                            newPnt.Add(cChk)
                            ' Remove drops the first equal entry, so duplicate intersections each
                            ' get their own pass and both appear in the chain.
                            cmnInt.Remove(cChk)
                            tPnt = cChk
                        Loop
                        Dim newPly As New DsPolylineClass(newPnt)
                        newPly.LayerX = WrkSrc.LayerX
                        newPly.ColorX = WrkSrc.ColorX
                        newPly.AddToDrawingX("Model")
                        ' The source is deleted only when a new polyline was drawn for it.
                        If delSrc = "Yes" Then ObjDeleteX(srcPly)
                    End If
                    WrkSrc = Nothing
                    Dim dsPoint As New DsPointX
                    ' After a chain is built cmnInt is empty, so point entities are only added
                    ' when a source had exactly one intersection; that lone point is drawn as a
                    ' point instead of a polyline.
                    For Each xPnt As PointXYZ In cmnInt
                        dsPoint.NodPnt = xPnt
                        PointAddX("", dsPoint)
                    Next
                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)
            End If
        End If
    End Sub
    ''' <summary>Draws a polyline continuing from an existing polyline</summary>
    ''' <remarks></remarks>
    Public Sub DrawContinue()
        Dim ComDis As PointXYZ = Nothing
        ' SrcHnd is set here and read by the event handlers; ComDis holds the picked point used to
        ' choose which end to continue from.
        If Not AcdApp.PmtGetObject("Select Polyline: ", SrcHnd, ComDis, "POLYLINE,LWPOLYLINE", "") Then Return
        Dim comSpc As String = ""
        Dim comBul As Double = 0.0
        Dim prvVtx As PointXYZ = Nothing
        Dim srcRec As New DsPolylineX
        If Not PolyGetX(SrcHnd, srcRec) Then Return
        ' A closed polyline has no free end, so the command stops before any events are hooked or
        ' settings saved.
        If srcRec.Closed Then
            EchoString(ActEdt, "DS> Cannot Continue ... Polyline Closed !!!", True)
            Return
        End If
        ' Taken before the native command runs; the handlers compare against it to detect that a
        ' new entity was made.
        LstHnd = ActDwg.LastHandleX()
        ' The end nearer the pick point is continued. For a pick 2 units from the last vertex and
        ' 40 from the first, the last vertex becomes ComPnt and the second-to-last is the previous
        ' vertex.
        Dim delDif As Double = DistanceX(ComDis, srcRec.VtxPts(0), False)
        If (DistanceX(ComDis, srcRec.VtxPts(srcRec.VtxPts.Length - 1), False) < delDif) Then ' Last point
            ComPnt = srcRec.VtxPts(srcRec.VtxPts.Length - 1)
            prvVtx = srcRec.VtxPts(srcRec.VtxPts.Length - 2)
            ' At the last end the bulge of the final segment, stored at the second-to-last index,
            ' is used as it stands.
            comBul = srcRec.HorBul(srcRec.HorBul.Length - 2)
        Else
            ComPnt = srcRec.VtxPts(0)
            prvVtx = srcRec.VtxPts(1)
            ' At the first end the first segment is walked backwards, so its bulge goes through
            ' Inverted.
            comBul = Inverted(srcRec.HorBul(0))
        End If
        ' Record types below 3 start PLINE with an X,Y start; other types start 3DPOLY with an
        ' X,Y,Z start so elevation carries over.
        If srcRec.Type < 3 Then
            CmdNam = "PLINE"
            comSpc = String.Format("{0},{1}", ComPnt.X, ComPnt.Y)
        Else
            CmdNam = "3DPOLY"
            comSpc = String.Format("{0},{1},{2}", ComPnt.X, ComPnt.Y, ComPnt.Z)
        End If
        ' A straight end segment just starts the command at ComPnt and leaves the user drawing
        ' from there.
        If comBul = 0.0 Then
            Dim plyCmd As String = "_" & CmdNam & vbCr & comSpc
            SendCommand(ActEdt, plyCmd & vbCr, False, True, True)
        Else
            ' A curved end segment starts PLINE in arc mode with the Direction option, giving as
            ' direction a point 10 units from ComPnt along the azimuth from piePlc.IntPnt to
            ' ComPnt, so the new arc leaves in line with that azimuth. This branch always uses
            ' PLINE even though CmdNam may say 3DPOLY.
            Using piePlc As New DsCurve(prvVtx, ComPnt, comBul)
                Dim tstPnt As PointXYZ = PntPolarX(ComPnt, AzimuthX(piePlc.IntPnt, ComPnt), 10)
                Dim tstSpc As String = String.Format("{0},{1}", tstPnt.X, tstPnt.Y)
                Dim plyCmd As String = "_PLINE" & vbCr & comSpc & vbCr & "_A _D " & tstSpc
                SendCommand(ActEdt, plyCmd & vbCr, False, True, True)
            End Using
        End If
        ' Current settings are saved before they are changed to the source's layer, color and
        ' linetype, so DefaultRestore can put back what the user had.
        DefaultSave()
        IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("CLAYER", srcRec.Layer)
        IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("CECOLOR", Value2String(srcRec.Color))
        IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("CELTYPE", srcRec.Linetype)
        ' The handlers are attached after SendCommand; they act only once CmdAct is True, which is
        ' set as the last step below.
        AddHandler IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.CommandEnded, AddressOf DrawContFinish
        AddHandler IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.CommandCancelled, AddressOf DrawContCancel
        EchoString(ActEdt, "DS> Continue Polyline Now ...", True)
        CmdAct = True
    End Sub
    ''' <summary>Perform wrap ups when the New polyline is cancelled</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DrawContCancel(ByVal sender As Object, ByVal e As IntelliCAD.ApplicationServices.CommandEventArgs)
        ' On cancel, an entity created since LstHnd is highlighted and the user decides whether to
        ' delete it; either way the handlers are unhooked and the settings restored.
        If CmdAct Then
            Dim newPly As Long = ActDwg.LastHandleX()
            If (Not newPly = LstHnd) Then
                ObjHighlightX(newPly, True)
                ActEdt.UpdateScreen()
                If MsgBox("Cancel Detected - Delete Highlighted Object ?", MsgBoxStyle.YesNo, "ToolPac Polyline Continue") = MsgBoxResult.Yes Then
                    ' The handle is read again here and is the same one highlighted above unless
                    ' the drawing changed while the message box was open.
                    ObjDeleteX(ActDwg.LastHandleX())
                Else
                    ObjHighlightX(newPly, False)
                    ActEdt.UpdateScreen()
                End If
            End If
            drawContWrapUp()
        End If
    End Sub
    ''' <summary>Perform finishing tasks when the New polyline is added</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DrawContFinish(ByVal sender As Object, ByVal e As IntelliCAD.ApplicationServices.CommandEventArgs)
        If CmdAct Then
            ' Other commands that end while the continue is pending are ignored; only the command
            ' this module started leads to the join and wrap-up.
            If e.GlobalCommandName.ToUpper() = CmdNam.ToUpper Then
                Dim newPly As Long = ActDwg.LastHandleX()
                If (Not newPly = LstHnd) Then
                    Dim srcPly As New DsPolylineClass(SrcHnd)
                    Dim tgtPly As New DsPolylineClass(newPly)
                    ' The new polyline is joined onto the source, which is then rewritten and the
                    ' separate new entity deleted; on failure both stay in the drawing and only a
                    ' message is shown.
                    If srcPly.JoinPolyX(tgtPly) Then
                        srcPly.UpdateDrawingX()
                        ObjDeleteX(newPly)
                    Else
                        MsgBox("Polyline Join Failed!", CType(MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgBoxStyle), "ToolPac Polyline Continue")
                    End If
                End If
                drawContWrapUp()
            End If
        End If
    End Sub
    ''' <summary>Performs drawing event unbinding and reset for selection filters</summary>
    ''' <remarks></remarks>
    Private Sub drawContWrapUp()
        ' Both handlers are removed from the current active document, which is expected to be the
        ' one they were added to in DrawContinue.
        RemoveHandler IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.CommandCancelled, AddressOf DrawContCancel
        RemoveHandler IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.CommandEnded, AddressOf DrawContFinish
        ' Restores the values DefaultSave captured, then clears the fields so a later continue
        ' starts fresh.
        DefaultRestore()
        CmdAct = False
        CmdNam = ""
        SrcHnd = 0
    End Sub
    ''' <summary>Draws a new polyline at the midway between two selected polylines</summary>
    ''' <remarks></remarks>
    Public Sub DrawMidway()
        ' Each of the two polylines is divided into the same number of equal-length steps, and the
        ' new polyline's vertices are the midpoints of matching division points.
        SetCommandHelp(ActEdt, "")
        Dim selPly As New List(Of Long)
        Dim typAry(0) As Short
        Dim namAry(0) As String
        typAry(0) = 0
        namAry(0) = "LWPOLYLINE,POLYLINE"
        selPly = AcdApp.PmtGetSelection("DS> Select Two Polylines ...", typAry, namAry)
        ' Exactly two entities are needed; any other count only prints a message.
        If selPly.Count = 2 Then
            Dim plyChk As Boolean = False
            For idx As Integer = 0 To 1 Step 1
                ' Heavy 2D polylines are refused, so both inputs must be lightweight or 3D
                ' polylines.
                If ObjTypeX(selPly(idx)) = "Polyline2d" Then plyChk = True
            Next
            If plyChk Then
                EchoString(ActEdt, "DS> Only Lightweight or 3dPolylines objects are supported.", True)
                EchoString(ActEdt, "DS> Use CONVERTPOLY with the Light option to convert them.", True)
            Else
                ' The division count defaults to 100 and the user can change it.
                Dim nSets As Short = 100
                If AcdApp.PmtGetInteger("DS> Number of Divisions", nSets, nSets) Then
                    ' Polyline 1
                    Dim len1 As Double = ObjLengthX(selPly(0), True)
                    ' A count of n gives n + 1 distances, from 0 to the full length. For n = 4 and
                    ' a length of 100 the list is 0, 25, 50, 75, 100.
                    Dim iSp1 As Double = len1 / nSets
                    Dim dst1 As New List(Of Double)
                    dst1.Add(0.0)
                    For sd1 As Integer = 1 To nSets - 1 Step 1
                        dst1.Add(sd1 * iSp1)
                    Next
                    ' The full length is added directly, not as n times the step, so the last
                    ' distance lands on the end without rounding drift.
                    dst1.Add(len1)
                    Dim pnt1 As List(Of PointXYZ) = ObjPointsAtDistX(selPly(0), dst1)
                    ' Polyline 2
                    Dim len2 As Double = ObjLengthX(selPly(1), True)
                    Dim iSp2 As Double = len2 / nSets
                    Dim dst2 As New List(Of Double)
                    dst2.Add(0.0)
                    For sd2 As Integer = 1 To nSets - 1 Step 1
                        dst2.Add(sd2 * iSp2)
                    Next
                    dst2.Add(len2)
                    Dim pnt2 As List(Of PointXYZ) = ObjPointsAtDistX(selPly(1), dst2)
                    ' The second point list is reversed when its end lies nearer the first
                    ' polyline's start than its own start does, so both lists run the same way
                    ' before pairing.
                    If DistanceX(pnt1(0), pnt2(0), False) > DistanceX(pnt1(0), pnt2(pnt2.Count - 1), False) Then
                        pnt2.Reverse()
                    End If

                    ' Prepare for new polyline
                    Dim vPnt As New List(Of PointXYZ)
                    ' Pairs are taken by index, so both lists must hold the same number of points;
                    ' pnt2 is read at every index of pnt1.
                    For idx As Short = 0 To pnt1.Count - 1 Step 1
                        vPnt.Add(P3D2XYZ(HalfWayTo(XYZ2P3D(pnt1.Item(idx)), XYZ2P3D(pnt2.Item(idx)))))
                    Next
                    Dim newPly As New DsPolylineX()
                    PolylineResizeX(newPly, vPnt.Count, False)
                    newPly.VtxPts = vPnt.ToArray()
                    ' Color 256 is ByLayer in the color index system, so the new polyline takes
                    ' its layer's color.
                    newPly.Color = 256
                    PolyAddX("Model", newPly)
                End If
            End If
        Else
            EchoString(ActEdt, "Incorrect Number Selected!", True)
        End If
    End Sub
    ''' <summary>Checks if open Polyline objects are closed</summary>
    Public Sub FixClose()
        ' Each selected polyline is read, handed to PolylineCloseX with the user's tolerance, and
        ' written back only when that call returns True; the count of such writes is reported.
        SetCommandHelp(ActEdt, "")
        Dim typAry(0) As Short
        Dim namAry(0) As String
        typAry(0) = 0
        namAry(0) = "LWPOLYLINE,POLYLINE"
        Dim pySelrd As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Polylines to Check Closing ...", typAry, namAry)
        Dim pyTolrd As Double
        If pySelrd.Count > 0 Then
            ' Default tolerance is 1e-8 drawing units; the user can type a new value.
            pyTolrd = 0.00000001
            If AcdApp.PmtGetReal("DS> Tolerance Value: ", pyTolrd, pyTolrd) Then
                Dim fixCnt As Integer = 0
                ' One record is reused for every handle; PolyGetX fills it again for each polyline
                ' before it is checked.
                Dim cndsPly As New DsPolylineX
                ProgressInit(ActEdt, "Evaluating: ", pySelrd.Count)
                For Each linx As Long In pySelrd
                    If PolyGetX(linx, cndsPly) Then
                        If PolylineCloseX(cndsPly, False, pyTolrd) Then
                            PolyUpdateX(linx, cndsPly)
                            fixCnt += 1
                        End If
                    End If
                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)
                EchoString(ActEdt, fixCnt.ToString & " Polyline Closings Corrected.", True)
            End If
        End If
    End Sub
    ''' <summary>Offsets the selected Polyline at a specified Distance</summary>
    ''' <remarks></remarks>
    Public Sub Offset3d()
        ' Makes an offset copy of a 3D polyline in plan at a set horizontal distance, then lifts
        ' each offset vertex to the source's elevation at the matching spot plus the vertical
        ' distance.
        SetCommandHelp(ActEdt, "")
        ' The last-used horizontal and vertical distances come from the registry as prompt
        ' defaults, 0 when none are stored.
        Dim hrzOff As Double = CDbl(RegGetValue("ToolPac", "PlnOfs3dp", "HorDis", 0.0))
        Dim verOff As Double = CDbl(RegGetValue("ToolPac", "PlnOfs3dp", "VerDis", 0.0))
        Dim plyHnd As Long
        Dim selPnt As PointXYZ
        Dim segPnt As PointXYZ
        If Not AcdApp.PmtGetDistance("DS> Horizontal Distance: ", Nothing, hrzOff, False) Then Return
        If Not AcdApp.PmtGetDistance("DS> Vertical Distance: ", Nothing, verOff, False) Then Return
        If Not AcdApp.PmtGetObject("DS> Select 3dPolyline: ", plyHnd, selPnt, "POLYLINE", "") Then Return
        If Not AcdApp.PmtGetPoint("DS> Side to Offset: ", selPnt, segPnt, True, False) Then Return
        ' Distances are stored only after all four prompts succeed, so a cancelled run keeps the
        ' old defaults.
        RegPutValue("ToolPac", "PlnOfs3dp", "HorDis", hrzOff)
        RegPutValue("ToolPac", "PlnOfs3dp", "VerDis", verOff)
        Dim srcPly As New DsPolylineClass(plyHnd)
        ' A second copy of the same polyline is flattened to elevation 0 and added to the drawing
        ' so the plan offset works on a flat curve; it is deleted at the end.
        Dim pjrPly As New DsPolylineClass(plyHnd)
        pjrPly.ElevationX = 0
        Dim ofsDis, ofsEle As Double
        ' ObjDistOffsetX measures the side point against the flat copy; the sign of ofsEle picks
        ' the offset sign, so the side the user picked decides which way the offset goes.
        If pjrPly.AddToDrawingX("Model") AndAlso ObjDistOffsetX(pjrPly.HandleX, segPnt, ofsDis, ofsEle) Then
            Dim setDis As Double = IIf(ofsEle > 0, hrzOff, -hrzOff)
            Dim ofsLst As List(Of Long) = ObjOffsetX(pjrPly.HandleX, setDis, False)
            ' The same direction flag is passed to AzBisectX so each bisector points back toward
            ' the source side.
            Dim ofsDir As Boolean = (setDis > 0)
            For Each ofsHnd As Long In ofsLst
                Dim wrkPly As New DsPolylineClass(ofsHnd)
                For ptIdx As Integer = 0 To wrkPly.PointsX.Count - 1
                    Dim fndInt As Boolean = False
                    Dim joiPnt, newPnt As PointXYZ
                    joiPnt = wrkPly.PointsX(ptIdx)
                    ' For each offset vertex the bisector azimuth is computed, and any source
                    ' vertex lying on exactly that azimuth, within 0.0001, is a candidate; the
                    ' nearest one supplies Z plus the vertical distance.
                    Dim redPnt As Double = wrkPly.AzBisectX(ptIdx, ofsDir)
                    Dim sRange As Double = Double.MaxValue
                    For Each srcPnt As PointXYZ In srcPly.PointsX
                        Dim tstPnt As Double = AzimuthX(joiPnt, srcPnt)
                        ' 360 is added to both azimuths before the tolerance test.
                        If FuzzEqual(redPnt + 360, tstPnt + 360, 0.0001) Then
                            Dim sLen As Double = DistanceX(joiPnt, srcPnt, False)
                            If sLen < sRange Then
                                joiPnt.Z = srcPnt.Z + verOff
                                wrkPly.PointsX(ptIdx) = joiPnt
                                sRange = sLen
                            End If
                            fndInt = True
                        End If
                    Next
                    ' Check for no intersect
                    If Not fndInt Then
                        newPnt = PntPolarX(joiPnt, redPnt, hrzOff * 10)
                        Dim offLin As New DsLineClass(joiPnt, newPnt)
                        Dim cmnInt As List(Of PointXYZ) = srcPly.IntersectWithX(offLin, Nothing)
                        If cmnInt.Count = 1 Then
                            newPnt = wrkPly.PointsX(ptIdx)
                            Dim joiElv As Double = srcPly.ElevationAtX(cmnInt(0))
                            newPnt.Z = joiElv + verOff
                            wrkPly.PointsX(ptIdx) = newPnt
                        End If
                        offLin = Nothing
                    End If
                Next
                ' The offset entity is deleted and the edited record is added again with TypeX set
                ' to 3.
                ObjDeleteX(wrkPly.HandleX())
                wrkPly.TypeX = 3
                wrkPly.AddToDrawingX("Model")
            Next
        End If
        ' The flattened working copy is deleted even when the offset step failed.
        ObjDeleteX(pjrPly.HandleX)
        pjrPly = Nothing
        srcPly = Nothing
    End Sub
    ''' <summary>Projects specified Polyline vertices to target Polyline</summary>
    ''' <remarks></remarks>
    Public Sub Project()
        ' Moves vertices of a source polyline onto a target polyline along a chosen direction for
        ' each vertex, then rewrites the source.
        SetCommandHelp(ActEdt, "")
        Dim srcPlyHnd, tgtPlyHnd As Long
        Dim srcSel, tgtSel As New PointXYZ
        If Not AcdApp.PmtGetObject("DS> Select Source Polyline: ", srcPlyHnd, srcSel, "LWPOLYLINE,POLYLINE", "") Then Return
        If Not AcdApp.PmtGetObject("DS> Select Target Polyline: ", tgtPlyHnd, tgtSel, "LWPOLYLINE,POLYLINE", "") Then Return
        Dim chkAng As Double = 0
        ' Maps vertex index to the azimuth along which that vertex is projected; only vertices in
        ' this map are moved.
        Dim azmDic As New Generic.Dictionary(Of Integer, Double)

        Dim srcPly As New DsPolylineClass(srcPlyHnd)
        Dim tgtPly As New DsPolylineClass(tgtPlyHnd)
        ' On a closed polyline the first vertex is projected along half the angle between its
        ' neighbours, added to the azimuth toward the next vertex; an open polyline uses that
        ' azimuth plus 90 instead.
        If srcPly.ClosedX() Then
            Dim prePnt As PointXYZ = srcPly.PointX(srcPly.CountX - 1)
            Dim wrkPnt As PointXYZ = srcPly.PointX(0)
            Dim posPnt As PointXYZ = srcPly.PointX(1)
            chkAng = Angle3P(XYZ2P3D(wrkPnt), XYZ2P3D(posPnt), XYZ2P3D(prePnt), True)
            azmDic.Add(0, AzimuthX(wrkPnt, posPnt) + (chkAng * 0.5))
        Else
            azmDic.Add(0, AzimuthX(srcPly.PointX(0), srcPly.PointX(1)) + 90)
        End If
        ' Interior vertices use the same half-angle rule. For a corner whose Angle3P gives 90 and
        ' whose azimuth to the next vertex is 0, the projection azimuth is 45.
        For i As Integer = 1 To srcPly.CountX - 2 Step 1
            Dim prePnt As PointXYZ = srcPly.PointX(i - 1)
            Dim wrkPnt As PointXYZ = srcPly.PointX(i - 0)
            Dim posPnt As PointXYZ = srcPly.PointX(i + 1)
            ' A vertex already found on the target by IndexOfX is skipped and stays where it is;
            ' only interior vertices are checked this way.
            If Not tgtPly.IndexOfX(wrkPnt) = -1 Then Continue For
            chkAng = Angle3P(XYZ2P3D(wrkPnt), XYZ2P3D(posPnt), XYZ2P3D(prePnt), True)
            azmDic.Add(i, AzimuthX(wrkPnt, posPnt) + (chkAng / 2))
        Next
        If srcPly.ClosedX() Then
            Dim prePnt As PointXYZ = srcPly.PointX(srcPly.CountX - 2)
            Dim wrkPnt As PointXYZ = srcPly.PointX(srcPly.CountX - 1)
            Dim posPnt As PointXYZ = srcPly.PointX(0)
            chkAng = Angle3P(XYZ2P3D(wrkPnt), XYZ2P3D(posPnt), XYZ2P3D(prePnt), True)
            azmDic.Add(srcPly.CountX - 1, AzimuthX(wrkPnt, posPnt) + (chkAng / 2))
        Else
            ' On an open polyline the last vertex uses the azimuth back to the previous vertex
            ' plus 270, the counterpart of the +90 used at the start.
            azmDic.Add(srcPly.CountX - 1, AzimuthX(srcPly.PointX(srcPly.CountX - 1), srcPly.PointX(srcPly.CountX - 2)) + 270)
        End If

        For Each aziKvp As KeyValuePair(Of Integer, Double) In azmDic
            Dim wrkVtx As PointXYZ
            wrkVtx = srcPly.PointX(aziKvp.Key)
            ' A 32000-unit line is cast from the vertex; among its intersections with the target
            ' the closest to the vertex becomes the new position, and without any intersection the
            ' vertex is kept.
            Dim prjVtx As PointXYZ = PntPolarX(wrkVtx, aziKvp.Value, 32000)
            Dim prjLin As New DsLineClass(wrkVtx, prjVtx)
            Dim prjInt As List(Of PointXYZ) = tgtPly.IntersectWithX(prjLin, Nothing)
            If prjInt.Count > 0 Then
                Dim setVtx As PointXYZ = PntClosestX(wrkVtx, prjInt)
                srcPly.PointX(aziKvp.Key) = setVtx
            End If
        Next
        srcPly.UpdateDrawingX()
        srcPly = Nothing
        tgtPly = Nothing
    End Sub
    ''' <summary>Replaces selected Polyline with a variedly wide Polyline</summary>
    ''' <remarks></remarks>
    Public Sub Proportional()
        ' Works only on lightweight polylines and either draws two side offsets whose spacing
        ' grows from the begin width to the end width, or sets segment widths on the polyline
        ' itself.
        SetCommandHelp(ActEdt, "")
        Const rgyKey As String = "PlnProWid" ' Registry Key
        ' Obtain Source Polylines
        Dim lstTypedValues As New List(Of TypedValue)
        lstTypedValues.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        Dim selFilter As New SelectionFilter(lstTypedValues.ToArray())
        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(selFilter)
        If Not selRes.Status = PromptStatus.OK Then Return

        Dim pymOptns As New PromptKeywordOptions(vbCrLf & "DS> Create Offsets or Widen Existing:")
        pymOptns.Keywords.Add("Offsets")
        pymOptns.Keywords.Add("Widen")
        ' The method and both widths default to the last stored values, or Widen, 5 and 10 when
        ' nothing is stored.
        pymOptns.Keywords.Default = CStr(RegGetValue("ToolPac", rgyKey, "PrcMth", "Widen"))
        Dim pymRslt As PromptResult = ActEdt.GetKeywords(pymOptns)
        If Not pymRslt.Status = PromptStatus.OK Then Return

        Dim oBgrWid As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Begin Width:")
        oBgrWid.DefaultValue = CDbl(RegGetValue("ToolPac", rgyKey, "BegWid", 5.0))
        Dim bWidth As PromptDoubleResult = ActEdt.GetDistance(oBgrWid)
        If Not bWidth.Status = PromptStatus.OK Then Return
        Dim oEndWid As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Ending Width:")
        oEndWid.DefaultValue = CDbl(RegGetValue("ToolPac", rgyKey, "EndWid", 10.0))
        Dim eWidth As PromptDoubleResult = ActEdt.GetDistance(oEndWid)
        If Not eWidth.Status = PromptStatus.OK Then Return
        ' Widths summing to zero or less end the command before anything is stored.
        If (bWidth.Value + eWidth.Value) <= 0.0 Then Return

        ' Choices are stored only after every prompt succeeded, so a cancel leaves the old
        ' defaults.
        RegPutValue("ToolPac", rgyKey, "PrcMth", pymRslt.StringResult)
        RegPutValue("ToolPac", rgyKey, "BegWid", bWidth.Value)
        RegPutValue("ToolPac", rgyKey, "EndWid", eWidth.Value)

        Dim pymSets As New List(Of ObjectId)(selRes.Value.GetObjectIds)

        Select Case pymRslt.StringResult
            Case "Offsets"
                Using trans As Transaction = ActDbs.TransactionManager.StartTransaction()
                    Dim mSpace As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    For Each enx As ObjectId In pymSets
                        Dim maxPnts As New List(Of Point3d)
                        Dim minPnts As New List(Of Point3d)
                        Dim ofsBul As New List(Of Double)()
                        Dim oPly As Polyline = CType(enx.GetObject(OpenMode.ForWrite), Polyline)
                        ' The increment spreads the width change over the spans between
                        ' vertices; 5 to 10 over 5 vertices gives 1.25.
                        Dim pInc As Double = (eWidth.Value - bWidth.Value) / (oPly.NumberOfVertices - 1)
                        Dim nWid As Double = bWidth.Value
                        For idx As Integer = 0 To oPly.NumberOfVertices() - 1 Step 1
                            Const eps As Double = 0.01
                            Dim pt1 As Point3d = oPly.GetPoint3dAt(idx)
                            ' At each vertex the direction of the polyline is measured and points
                            ' are placed half the current width to each side, at the direction
                            ' plus 90 and plus 270 degrees.
                            Dim cAng As Double = DirectionAtPoint(oPly, pt1, eps)
                            Dim minPt As Point3d = PntPolar(pt1, cAng + 270.0, nWid * 0.5, Double.MinValue)
                            Dim maxPt As Point3d = PntPolar(pt1, cAng + 90.0, nWid * 0.5, Double.MinValue)
                            maxPnts.Add(minPt)
                            minPnts.Add(maxPt)
                            ' The bulge of each vertex is kept so the side polylines follow arcs
                            ' of the source as well.
                            ofsBul.Add(oPly.GetBulgeAt(idx))
                            ' Width grows by one increment per vertex, so the last vertex gets the
                            ' end width.
                            nWid += pInc
                        Next
                        Dim maxEnt As Polyline = CType(ToPolyline(maxPnts), Polyline)
                        Dim minEnt As Polyline = CType(ToPolyline(minPnts), Polyline)
                        For idx As Integer = 0 To ofsBul.Count - 1 Step 1
                            maxEnt.SetBulgeAt(idx, ofsBul(idx))
                            minEnt.SetBulgeAt(idx, ofsBul(idx))
                        Next
                        mSpace.AppendEntity(maxEnt)
                        trans.AddNewlyCreatedDBObject(maxEnt, True)
                        mSpace.AppendEntity(minEnt)
                        trans.AddNewlyCreatedDBObject(minEnt, True)
                    Next
                    trans.Commit()
                End Using
            Case "Widen"
                Using trans As Transaction = ActDbs.TransactionManager.StartTransaction()
                    For Each enx As ObjectId In pymSets
                        Dim oPly As Polyline = CType(enx.GetObject(OpenMode.ForWrite), Polyline)
                        ' For a lightweight polyline the parameter at vertex idx is idx, so
                        ' segment idx starts at begin + idx × pInc and ends at begin + (idx + 1) ×
                        ' pInc. With widths 5 to 10 over 3 vertices pInc is 2.5, giving 5 to 7.5
                        ' then 7.5 to 10.
                        Dim pInc As Double = (eWidth.Value - bWidth.Value) / (oPly.NumberOfVertices - 1)
                        ' The loop stops one before the last vertex because widths belong to
                        ' segments and an open polyline has one fewer segment than vertices.
                        For idx As Integer = 0 To oPly.NumberOfVertices() - 2 Step 1
                            Dim pt1 As Point3d = oPly.GetPoint3dAt(idx)
                            Dim ofs1 As Double = oPly.GetParameterAtPoint(pt1)
                            Dim bgnWid As Double = bWidth.Value + ((ofs1 + 0) * pInc)
                            Dim endWid As Double = bWidth.Value + ((ofs1 + 1) * pInc)
                            oPly.SetStartWidthAt(idx, bgnWid)
                            oPly.SetEndWidthAt(idx, endWid)
                        Next
                    Next
                    trans.Commit()
                End Using
        End Select
    End Sub
    ''' <summary>Sets the elevations of a selected Polyline</summary>
    ''' <remarks></remarks>
    Public Sub Slant()
        ' Sets new elevations at two chosen vertices of an open 3D polyline, passes the array and
        ' both indices to GradeApplyX, then writes the polyline back.
        SetCommandHelp(ActEdt, "")
        Dim slnHnd As Long
        Dim begElv, endElv As Double
        If Not AcdApp.PmtGetObject("DS> Select Open 3dPolyline: ", slnHnd, Nothing, "POLYLINE", "") Then Return
        Dim begNdx, endNdx As Integer
        Dim begPnt, endPnt As New PointXYZ
        ' OSMODE is saved and forced to 1, endpoint snap, so picks land on vertices; it is set
        ' back at the end on every path after this point.
        Dim sysOsm As Short = CShort(IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("OSMODE"))
        EchoString(ActEdt, "DS> Osnap Temporarily Set to EndPoint ...", True)
        IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("OSMODE", 1)
        Dim sln3d As New DsPolylineX
        ' Only open 3D polylines of record type 3 are handled; anything else skips straight to
        ' restoring OSMODE.
        If PolyGetX(slnHnd, sln3d) AndAlso sln3d.Type = 3 AndAlso Not sln3d.Closed Then
            If AcdApp.PmtGetPoint("DS> Starting Point (Enter for Beginning): ", Nothing, begPnt, False, True) Then
                ' A valid pick is matched to a vertex index with PntArrIndexX; pressing Enter
                ' gives an invalid point and index 0.
                begNdx = CInt(IIf(PntIsValidX(begPnt), PntArrIndexX(begPnt, sln3d.VtxPts, False, False, -1, -1), 0))
                ' The prompt default is the chosen vertex's current elevation.
                If AcdApp.PmtGetReal("DS> Starting Elevation ", sln3d.VtxPts(begNdx).Z, begElv) Then
                    If AcdApp.PmtGetPoint("DS> Ending Point (Enter for Last): ", Nothing, endPnt, False, True) Then
                        ' Enter at this prompt picks the last vertex.
                        endNdx = CInt(IIf(PntIsValidX(endPnt), PntArrIndexX(endPnt, sln3d.VtxPts, False, False, -1, -1), (sln3d.VtxPts.Length - 1)))
                        If AcdApp.PmtGetReal("DS> Ending Elevation ", sln3d.VtxPts(endNdx).Z, endElv) Then
                            ' Both elevations are written into the array before GradeApplyX runs
                            ' on the index range.
                            sln3d.VtxPts(begNdx).Z = begElv
                            sln3d.VtxPts(endNdx).Z = endElv
                            GradeApplyX(sln3d.VtxPts, begNdx, endNdx)
                            PolyUpdateX(slnHnd, sln3d)
                        End If
                    End If
                End If
            End If
        End If
        IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("OSMODE", sysOsm)
    End Sub
    ''' <summary>Sets the elevations of a Polyline segment</summary>
    ''' <remarks></remarks>
    Public Sub SlopeGenerate()
        ' Takes a start point and elevation, then a next location and an elevation method; only
        ' Grade leads to further work here, with SetElevByGrade given the next point, the start
        ' point and the percent grade.
        SetCommandHelp(ActEdt, "")
        'Get start point
        Dim pymOptns As New PromptPointOptions(vbCrLf & "DS> Starting Point:")
        Dim pymRslt As PromptPointResult = ActEdt.GetPoint(pymOptns)
        If Not pymRslt.Status = PromptStatus.OK Then Exit Sub

        'Get start elevation
        Dim pymEvns As New PromptDoubleOptions(vbCrLf & "DS> Starting Elevation:")
        pymEvns.AllowNone = True
        pymEvns.DefaultValue = pymRslt.Value.Z
        Dim pymEslt As PromptDoubleResult = ActEdt.GetDouble(pymEvns)
        If Not pymEslt.Status = PromptStatus.OK Then Exit Sub

        Dim pntStk As New List(Of Point3d)
        ' The stored start point keeps the picked X and Y but uses the typed elevation; the last
        ' item of pntStk is the reference for the next point.
        pntStk.Add(New Point3d(pymRslt.Value.X, pymRslt.Value.Y, pymEslt.Value))

        Dim nxtOptn As New PromptPointOptions(vbCrLf & "DS> Next Location:")
        nxtOptn.AllowNone = True
        Dim nxtRslt As PromptPointResult = ActEdt.GetPoint(nxtOptn)
        ' Although Enter is allowed at the prompt, any status other than OK ends the command, so
        ' Enter exits here.
        If Not nxtRslt.Status = PromptStatus.OK Then Exit Sub
        Dim xyzPnt As Point3d = nxtRslt.Value

        Dim elvOptn As New PromptKeywordOptions(vbCrLf & "DS> " & nxtRslt.Value.Z.ToString("0.00") & ":")
        elvOptn.Keywords.Add("Grade")
        elvOptn.Keywords.Add("Ratio")
        elvOptn.Keywords.Add("Slope")
        elvOptn.Keywords.Add("Vertical")
        elvOptn.Keywords.Add("Elevation")
        elvOptn.Keywords.Default = CStr(RegGetValue("ToolPac", "PlnSloGen", "ElvMth", "Grade"))
        elvOptn.AllowNone = True
        Dim elvRslt As PromptResult = ActEdt.GetKeywords(elvOptn)
        If Not elvRslt.Status = PromptStatus.OK Then Exit Sub
        ' The keyword is stored before the branch, so it becomes the next default whichever method
        ' was chosen.
        RegPutValue("ToolPac", "PlnSloGen", "ElvMth", elvRslt.StringResult)
        Select Case elvRslt.StringResult
            Case "Grade"
                Dim gradOpts As New PromptDoubleOptions(vbCrLf & "DS> Percent Grade:")
                Dim gradRslt As PromptDoubleResult = ActEdt.GetDouble(gradOpts)
                If Not gradRslt.Status = PromptStatus.OK Then Exit Sub
                SetElevByGrade(xyzPnt, pntStk.Item(pntStk.Count - 1), gradRslt.Value, SupExtPoint3d.GradeMethod.Percent)
        End Select
    End Sub
    ''' <summary>Prompts the user to pick a Polyline vertex, then deletes it</summary>
    ''' <remarks></remarks>
    Public Sub VertexDelete()
        ' Repeats until the pick returns anything other than OK: each pick is matched to the
        ' nearest vertex, which is then removed, unless the polyline has too few vertices.
        SetCommandHelp(ActEdt, "")
        Dim dlgStat As Boolean = False
        Do Until dlgStat = True
            Dim curVtx As PromptEntityOptions = New PromptEntityOptions(vbCrLf & "DS> Select Polyline Vertex:")
            curVtx.SetRejectMessage("DS> Pick Failed, Select Only Polyline Vertices !!!")
            curVtx.AddAllowedClass(GetType(Polyline), True)
            curVtx.AddAllowedClass(GetType(Polyline2d), True)
            curVtx.AddAllowedClass(GetType(Polyline3d), True)
            curVtx.AllowNone = True
            curVtx.AllowObjectOnLockedLayer = True
            Dim vtxPick As PromptEntityResult = ActEdt.GetEntity(curVtx)
            If vtxPick.Status = PromptStatus.OK Then
                Using trans As Transaction = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                    ' The entity is opened for write, allowing erased objects and locked layers; a
                    ' second read-only Curve view is used only to find the vertex.
                    Dim polyEnt As Entity = DirectCast(trans.GetObject(vtxPick.ObjectId, OpenMode.ForWrite, True, True), Entity)
                    Dim polyCrv As Curve = DirectCast(trans.GetObject(vtxPick.ObjectId, OpenMode.ForRead), Curve)
                    ' A 3D polyline is projected onto the XY plane along Z, so the vertex is found
                    ' by its plan position.
                    If TypeOf polyCrv Is Polyline3d Then
                        Dim norVtr As New Vector3d(0, 0, 1)
                        Dim iniPnt As New Point3d(0, 0, 0)
                        Using plan As New Plane(iniPnt, norVtr)
                            Using plyPrj As Curve = polyCrv.GetProjectedCurve(plan, norVtr)
                                polyCrv = CType(plyPrj.Clone, Curve)
                            End Using
                        End Using
                    End If
                    Dim sltPnt As Point3d = polyCrv.GetClosestPointTo(vtxPick.PickedPoint, False)
                    ' The curve parameter at the closest point is rounded to a vertex index. A
                    ' pick at parameter 2.6 selects vertex 3.
                    Dim sltInd As Integer = CInt(Math.Round(polyCrv.GetParameterAtPoint(sltPnt)))
                    ' On a closed curve an index at the end parameter is the same place as vertex
                    ' 0, so it wraps to 0.
                    If polyCrv.Closed AndAlso sltInd >= CInt(Math.Round(polyCrv.EndParam)) Then sltInd = 0
                    ' An end parameter of at least 2 means the open curve has three or more
                    ' vertices, so removing one still leaves a line.
                    If Math.Round(polyCrv.EndParam) >= 2 Then
                        Dim vrtyCrd As New Point3d()
                        If TypeOf (polyEnt) Is Polyline Then ' Handle Polyline
                            Dim oldPoly2d As Polyline = DirectCast(polyEnt, Polyline)
                            vrtyCrd = oldPoly2d.GetPoint3dAt(sltInd)
                            oldPoly2d.RemoveVertexAt(sltInd)
                        Else
                            Dim ctr As Integer = 0
                            Dim polylineVertices As Object = Nothing
                            If TypeOf polyEnt Is Polyline2d Then ' Handle Polyline2d
                                polylineVertices = DirectCast(polyEnt, Polyline2d)
                                Dim vertex2D As New Vertex2d()
                            ElseIf TypeOf polyEnt Is Polyline3d Then ' Handle Polyline3d
                                polylineVertices = DirectCast(polyEnt, Polyline3d)
                                Dim vertex3D As New PolylineVertex3d()
                            End If
                            ' Heavy polylines enumerate vertex ids; the counter advances for each
                            ' id, and the vertex at the chosen position is erased, provided it is
                            ' not already erased.
                            For Each item As ObjectId In CType(polylineVertices, System.Collections.IEnumerable)
                                If ctr = sltInd AndAlso Not item.IsErased Then
                                    Dim obj As Object = trans.GetObject(item, OpenMode.ForWrite, False, True)
                                    vrtyCrd = CType(obj.Position, Point3d)
                                    obj.Erase()
                                    Exit For
                                End If
                                ctr = ctr + 1
                            Next
                        End If
                        ' The message shows the index counting from 1.
                        EchoString(ActEdt, "DS> Deleted Vertex (" & (sltInd + 1) & ") at " & vrtyCrd.ToString(), True)
                    Else
                        ActEdt.WriteMessage(vbLf & "DS> Polyline Contains Only Two Vertices !!!")
                    End If
                    polyEnt.Visible = False : polyEnt.Visible = True
                    trans.Commit()
                End Using
            Else
                dlgStat = True ' Cancel detected, break out of do loop
            End If
        Loop 'Do Until
    End Sub
    ''' <summary>Adjust the coordinates of a selected vertex</summary>
    Public Sub VertexEdit()
        ' Repeats until a pick is cancelled: the vertex nearest the pick point is marked, its
        ' coordinates are shown in a dialog, and the edited values are written back on OK.
        SetCommandHelp(ActEdt, "")
        Dim plySel As Long
        Dim plyVtx As PointXYZ
        Dim cdsPly As DsPolylineX
        Dim pntCnt As Long
        Dim pntDis As Double
        Dim minDis As Double
        Dim minInd As Integer
        Dim dlgVtx As PolyVtxEditDia
        Dim dlgStat As Boolean = False
        Do Until dlgStat = True
            If AcdApp.PmtGetObject("DS> Select Polyline Vertex: ", plySel, plyVtx, "LWPOLYLINE,POLYLINE", "") Then
                cdsPly = New DsPolylineX
                If PolyGetX(plySel, cdsPly) Then
                    pntCnt = cdsPly.VtxPts.GetUpperBound(0) + 1
                    ' Polylines with two or fewer vertices are refused.
                    If pntCnt > 2 Then
                        ' Vertices farther than this starting distance from the pick are never
                        ' chosen; minInd stays -1 and nothing opens.
                        minDis = 99999999.0
                        minInd = -1
                        For pntIdx As Integer = 0 To pntCnt - 1 Step 1
                            pntDis = DistanceX(plyVtx, cdsPly.VtxPts(pntIdx), False)
                            If pntDis < minDis Then
                                minDis = pntDis
                                minInd = pntIdx
                            End If
                        Next
                        If minInd > -1 Then
                            ' The marker is drawn at the vertex before the dialog and GrMarker is
                            ' called again at the same point after it closes.
                            GrMarker(AppSupport.O2N(cdsPly.VtxPts(minInd)), -1)
                            dlgVtx = New PolyVtxEditDia()
                            dlgVtx.VtxNor.Text = Format(cdsPly.VtxPts(minInd).Y, FormatStr(8, False))
                            dlgVtx.VtxEas.Text = Format(cdsPly.VtxPts(minInd).X, FormatStr(8, False))
                            dlgVtx.VtxElv.Text = Format(cdsPly.VtxPts(minInd).Z, FormatStr(8, False))
                            ' Elevation is read-only unless the entity is a 3D polyline, and its
                            ' value is written back only in that case.
                            If Not (ObjTypeX(plySel) = "Polyline3d") Then
                                dlgVtx.VtxElv.Enabled = False
                                dlgVtx.VtxElv.BackColor = System.Drawing.SystemColors.Window
                            End If
                            dlgVtx.ShowDialog()
                            GrMarker(AppSupport.O2N(cdsPly.VtxPts(minInd)), -1)
                            If dlgVtx.DialogResult = System.Windows.Forms.DialogResult.OK Then
                                ' CDbl reads the text with the current culture, so the fields must
                                ' hold numbers it can parse.
                                cdsPly.VtxPts(minInd).Y = CDbl(dlgVtx.VtxNor.Text)
                                cdsPly.VtxPts(minInd).X = CDbl(dlgVtx.VtxEas.Text)
                                If ObjTypeX(plySel) = "Polyline3d" Then
                                    cdsPly.VtxPts(minInd).Z = CDbl(dlgVtx.VtxElv.Text)
                                End If
                                If Not PolyUpdateX(plySel, cdsPly) Then
                                    EchoString(ActEdt, "DS> Error Modifying Polyline!", True)
                                End If
                            End If
                            dlgVtx.Dispose()
                            dlgVtx = Nothing
                        End If
                    Else
                        EchoString(ActEdt, "DS> Cannot Process 2-Point Polyline!", True)
                    End If
                End If
            Else
                dlgStat = True ' Cancel detected, break out of do loop
            End If
        Loop 'Do Until
    End Sub
    ''' <summary>Insert a new vertex to an existing Polyline</summary>
    Public Sub VertexInsert()
        ' Repeats until either pick is cancelled: the first pick is the new vertex position and
        ' the second selects the polyline, whose vertex nearest that second pick decides where the
        ' new vertex goes.
        Dim plySel As Long
        Dim insPnt As PointXYZ
        Dim plyVtx As PointXYZ
        Dim srcRec As DsPolylineX
        Dim pntCnt As Long
        Dim pntDis As Double
        Dim minDis As Double
        Dim minInd As Integer
        Dim newElv As Double
        Dim dlgStat As Boolean = False
        Do Until dlgStat = True
            If AcdApp.PmtGetPoint("DS> Pick Point to Insert: ", plyVtx, insPnt, False, False) Then
                If AcdApp.PmtGetObject("DS> Select Polyline Vertex: ", plySel, plyVtx, "LWPOLYLINE,POLYLINE", "") Then
                    srcRec = New DsPolylineX
                    If PolyGetX(plySel, srcRec) Then
                        pntCnt = srcRec.VtxPts.GetUpperBound(0) + 1
                        minDis = 99999999.0
                        minInd = -1
                        For pntIdx As Integer = 0 To pntCnt - 1 Step 1
                            pntDis = DistanceX(plyVtx, srcRec.VtxPts(pntIdx), False)
                            If pntDis < minDis Then
                                minDis = pntDis
                                minInd = pntIdx
                            End If
                        Next
                        If minInd > -1 Then
                            Dim plvElv As Double
                            ' A 3D polyline takes the Z of the nearest-snap point at the polyline
                            ' pick, which the user may override; other polylines use the first
                            ' vertex's Z.
                            If ObjTypeX(plySel) = "Polyline3d" Then
                                plvElv = P3D2XYZ(GetOsnap(ActEdt, XYZ2P3D(plyVtx), "_nea", True)).Z
                                If AcdApp.PmtGetReal("DS> 3DPolyline Vertex Elevation <" & Format(plvElv, "0.000") & ">: ", plvElv, newElv) Then
                                    plvElv = newElv
                                End If
                            Else
                                plvElv = srcRec.VtxPts(0).Z
                            End If
                            ' The shift below reads the old entries after the resize, so the
                            ' resize must keep them. With 4 vertices and nearest index 1, entries
                            ' move 3 to 4 and 2 to 3, then the new point goes in at index 2.
                            PolylineResizeX(srcRec, pntCnt + 1, True)
                            For idx As Integer = pntCnt To minInd + 1 Step -1
                                srcRec.VtxPts(idx) = srcRec.VtxPts(idx - 1)
                            Next
                            insPnt.Z = plvElv
                            srcRec.VtxPts(minInd + 1) = insPnt
                            If Not PolyUpdateX(plySel, srcRec) Then
                                EchoString(ActEdt, "DS> Error Modifying Polyline!", True)
                            End If
                        End If
                    End If
                Else
                    dlgStat = True ' Cancel detected, break out of do loop
                End If
            Else
                dlgStat = True ' Cancel detected, break out of do loop
            End If
        Loop 'Do Until
    End Sub


    ''' <summary>Default Settings Restore</summary>
    ''' <remarks></remarks>
    Private Sub DefaultRestore()

        ' Writes the saved settings straight back to the active database, undoing the layer, color
        ' and linetype set by DrawContinue.
        With IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            .Cecolor = DefCol
            .Clayer = DefLay
            .Celtype = DefLtp
            .Celweight = DefLwt
        End With

    End Sub

    ''' <summary>Default Setting Save</summary>
    ''' <remarks></remarks>
    Private Sub DefaultSave()

        ' Must run before DrawContinue changes the system variables; otherwise the restore would
        ' return the continue settings instead of the user's.
        With IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            DefCol = .Cecolor
            DefLay = .Clayer
            DefLtp = .Celtype
            DefLwt = .Celweight
        End With

    End Sub

End Module
