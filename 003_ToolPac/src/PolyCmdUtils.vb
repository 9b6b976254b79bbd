' Commands that rebuild, join, project, widen or edit the vertices of AutoCAD polylines in the
' active drawing, each started from a prompt or selection on the active editor. Most commands read
' a polyline into a vertex array through PolyGetX or DsPolylineClass, change the points, then
' write it back with PolyUpdateX or UpdateDrawingX, or by deleting and re-adding it; the others
' work directly inside a database transaction. The polyline-continue command is the one part that
' holds state between calls. DrawContinue stores the source handle, the last handle, the command
' name and the current drawing defaults, then hooks the document's command events. DrawContFinish
' or DrawContCancel use that state and call DrawContWrapUp, which unhooks the events and resets
' it.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports CDS = Autodesk.AutoCAD.Colors
Public Module PolyCmdUtils
#Region "Declarations"
    ''' <summary>
    ''' True from the moment DrawContinue has prepared a continue session until DrawContWrapUp runs;
    ''' both event handlers do nothing while it is False, so unrelated commands pass through
    ''' untouched.
    ''' </summary>
    Private CmdAct As Boolean = False
    ''' <summary>
    ''' Native command name chosen by DrawContinue from the polyline type; DrawContFinish compares
    ''' it, ignoring case, with the name of the command that ended, so only that command triggers
    ''' the join.
    ''' </summary>
    Private CmdNam As String = ""
    ''' <summary>
    ''' Drawing's last handle recorded before the native command is sent; a later last handle that
    ''' differs from it shows the command created a new object.
    ''' </summary>
    Private LstHnd As Long = 0
    ''' <summary>
    ''' Handle of the polyline being continued; the newly drawn piece is joined onto it, and it is
    ''' reset to 0 at wrap-up.
    ''' </summary>
    Private SrcHnd As Long = 0
    ''' <summary>
    ''' Open end of the source polyline where drawing resumes.
    ''' </summary>
    Private ComPnt As PointXYZ
    ''' <summary>
    ''' Current color, layer, linetype and lineweight captured by DefaultSave and written back by
    ''' DefaultRestore, so the defaults set temporarily for continuing a polyline do not remain
    ''' after the session.
    ''' </summary>
    Private DefCol As CDS.Color
    Private DefLay As ObjectId
    Private DefLtp As ObjectId
    Private DefLwt As LineWeight
#End Region
#Region "Methods"
    Public Sub Commit()
        SetCommandHelp(ActEdt, "")
        '----------------------------------------------------
        Dim Filter As SelectionFilter
        Dim Values As New List(Of TypedValue)
        '----------------------------------------------------
        Values.Add(New TypedValue(0, "POLYLINE"))
        EchoString(ActEdt, "DS> Select Curved/Splined Polyline(s) to Commit ...", True)
        ' Group code 0 is the entity type; POLYLINE matches old-style 2D and 3D polylines and
        ' leaves lightweight polylines out of the selection.
        Filter = New SelectionFilter(Values.ToArray)
        Dim Selection As PromptSelectionResult = ActEdt.GetSelection(Filter)
        If Selection.Status = PromptStatus.OK Then
            Dim IdList As New List(Of ObjectId)
            Dim IdColl As New List(Of ObjectId)(Selection.Value.GetObjectIds)
            ' One transaction covers every rebuilt polyline and the erase of the sources, so all
            ' changes are committed together.
            Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction()
                Dim AcBloTbl As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                For Each AcObjId As ObjectId In IdColl
                    Dim PntList As New List(Of Point3d)
                    Dim AcEnt As Entity = CType(AcObjId.GetObject(OpenMode.ForWrite), Entity)
                    If TypeOf AcEnt Is Polyline2d Then
                        Dim AcPl2d As Polyline2d = CType(AcEnt, Polyline2d)
                        ' Simple 2D polylines contribute no points and are left unchanged; fitted
                        ' or splined ones give the position of each non-erased vertex the polyline
                        ' enumerates.
                        If AcPl2d.PolyType <> Poly2dType.SimplePoly Then
                            For Each VtxId As ObjectId In AcPl2d
                                If Not VtxId.IsErased Then
                                    Dim Vtx As Vertex2d = CType(VtxId.GetObject(OpenMode.ForRead), Vertex2d)
                                    PntList.Add(Vtx.Position)
                                End If
                            Next
                        End If
                    ElseIf TypeOf AcEnt Is Polyline3d Then
                        Dim AcPl3d As Polyline3d = CType(AcEnt, Polyline3d)
                        ' Every 3D polyline is read, whatever its spline state.
                        For Each VtxId As ObjectId In AcPl3d
                            If Not VtxId.IsErased Then
                                Dim PvtVtx As PolylineVertex3d = CType(VtxId.GetObject(OpenMode.ForRead), PolylineVertex3d)
                                PntList.Add(PvtVtx.Position)
                            End If
                        Next
                    End If
                    ' At least two points are needed to build a replacement; with fewer, the
                    ' source is neither rebuilt nor erased.
                    If PntList.Count > 1 Then
                        ' A flat point set becomes a lightweight Polyline, anything else a
                        ' Polyline3d; SetPropertiesFrom copies the source's layer, color, linetype
                        ' and other common entity properties onto the new object.
                        If SupExtPoint3d.IsFlat(PntList, -1) Then
                            Dim NewPoly As Polyline = CType(SupExtPoint3d.ToPolyline(PntList), Polyline)
                            NewPoly.SetPropertiesFrom(AcEnt)
                            AcBloTbl.AppendEntity(NewPoly)
                            AcTrans.AddNewlyCreatedDBObject(NewPoly, True)
                        Else
                            Dim Poly3d As Polyline3d = CType(SupExtPoint3d.ToPolyline(PntList), Polyline3d)
                            Poly3d.SetPropertiesFrom(AcEnt)
                            AcBloTbl.AppendEntity(Poly3d)
                            AcTrans.AddNewlyCreatedDBObject(Poly3d, True)
                        End If
                        ' Only sources that received a replacement are collected for erasing.
                        IdList.Add(AcObjId)
                    End If
                Next
                ' Erasing happens after the loop, so no source is removed while the selection is
                ' still being walked.
                If IdList.Count > 0 Then SupExtDatabase.ObjectErase(ActDbs, IdList)
                AcTrans.Commit()
            End Using
        End If
    End Sub

    Public Sub ConvTo3dByNodes()
        SetCommandHelp(ActEdt, "")
        ''---------------------------------------------------------
        Dim AcDbs As Database
        Dim PolId As Long
        Dim PolHnd As String
        Dim NewHnd As Long
        Dim PolCol As List(Of Long)
        Dim PolTyp() As Short = New Short(0 To 0) {}
        Dim PolNam() As String = New String(0 To 0) {}
        Dim PntArr As List(Of PointXYZ)
        Dim VtxIdx As Integer
        Dim AcIdx As Integer
        Dim PolVtx As PointXYZ
        Dim AcPnt As PointXYZ
        Dim AcVtx As PointXYZ
        ''---------------------------------------------------------
        PolTyp(0) = 0
        ' The type and name arrays form a one-entry filter on code 0 that admits both lightweight
        ' and old-style polylines.
        PolNam(0) = "LWPOLYLINE,POLYLINE"
        ''---------------------------------------------------------
        PolCol = PmtGetSelection("DS> Select Polylines to Convert ...", PolTyp, PolNam)
        If PolCol.Count > 0 Then
            PntArr = New List(Of PointXYZ)
            ''-----------------------------------------------------
            EchoString(ActEdt, "DS> Obtaining AutoCAD Points ... ", False)
            ' Every POINT object in the drawing, not only selected ones, is read once into PntArr
            ' as a candidate vertex position.
            AcDbs = Application.DocumentManager.MdiActiveDocument.Database
            Using Transact As Transaction = AcDbs.TransactionManager.StartTransaction
                Dim Aced As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                Dim TypVal() As TypedValue = {New TypedValue(DxfCode.Start, "POINT")}
                Dim SetFil As New SelectionFilter(TypVal)
                Dim PmtRes As PromptSelectionResult = Aced.SelectAll(SetFil)
                If PmtRes.Status = PromptStatus.OK Then
                    Dim PntIds As ObjectId() = PmtRes.Value.GetObjectIds
                    For Each PntId As ObjectId In PntIds
                        Dim DbPnt As DBPoint = CType(Transact.GetObject(PntId, OpenMode.ForRead, False), DBPoint)
                        PntArr.Add(XYZ2PNT(DbPnt.Position.X, DbPnt.Position.Y, DbPnt.Position.Z))
                    Next
                End If
            End Using
            EchoString(ActEdt, "DS> Obtaining AutoCAD Points ... Done.", True)
            ''-----------------------------------------------------
            ProgressInit(ActEdt, "Processing: ", PolCol.Count)
            ' Each vertex is compared with the points in list order and takes the coordinates, Z
            ' included, of the first one PntEqualX accepts at 1e-8 tolerance; a vertex with no
            ' match keeps its position. The cost grows with vertices times points.
            For Each PolId In PolCol
                PolHnd = ObjTypeX(PolId)
                Dim pPol As DsPolylineX = Nothing
                Dim VtxArr As New List(Of PointXYZ)
                PolyGetX(PolId, pPol)
                ''-------------------------------------------------
                VtxArr.AddRange(pPol.VtxPts)
                For VtxIdx = 0 To VtxArr.Count - 1
                    ''---------------------------------------------
                    For AcIdx = 0 To PntArr.Count - 1
                        PolVtx = VtxArr.Item(VtxIdx)
                        AcPnt = PntArr.Item(AcIdx)
                        If PntEqualX(PolVtx, AcPnt, False, 0.00000001) Then
                            AcVtx = PntArr.Item(AcIdx)
                            VtxArr.Item(VtxIdx) = AcVtx
                            Exit For
                        End If
                    Next
                Next
                ''-------------------------------------------------
                ObjXdataBackupX(PolId)
                ' XData is backed up before the source is deleted and restored onto the handle
                ' PolyAddX returns, so it carries over to the rebuilt polyline; the backup has to
                ' come before the delete.
                ObjDeleteX(PolId)

                ' pPol keeps the source's other properties; only its vertices are swapped before
                ' it is added to model space as a new object.
                pPol.VtxPts = VtxArr.ToArray
                NewHnd = PolyAddX("Model", pPol)
                ObjXdataRestoreX(NewHnd)
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
        End If
    End Sub

    Public Sub ConvTo3dByIsect()
        SetCommandHelp(ActEdt, "")
        ''------------------------------------------------------
        Dim PolCol As List(Of Long)
        Dim IsCol As List(Of Long)
        Dim PolId As Long
        Dim IsId As Long
        Dim AnsStr As String
        Dim IsArr As List(Of PointXYZ)
        Dim PolTyp() As Short = New Short(0 To 0) {}
        Dim PolNam() As String = New String(0 To 0) {}
        Dim ObjNew As DsPointX
        Dim Is2dp As DsPolylineClass
        Dim Is2dc As DsPolylineClass
        Dim Is3dp As DsPolylineClass
        Dim CrtDis As Double
        Dim PntCnt As PointXYZ
        Dim CrsPnt As PointXYZ
        Dim IsSpt As PointXYZ
        ''------------------------------------------------------
        PolTyp(0) = 0
        PolNam(0) = "LWPOLYLINE,POLYLINE"
        ''------------------------------------------------------
        PolCol = PmtGetSelection("DS> Select Polylines to Convert ...", PolTyp, PolNam)
        If PolCol.Count > 0 Then
            ' The second selection reuses the type array but swaps in the name filter that
            ' ObjPointsLinear returns.
            PolNam(0) = ObjPointsLinear()
            IsCol = PmtGetSelection("DS> Select Intersecting Polylines ...", PolTyp, PolNam)
            If IsCol.Count > 0 Then
                ' The answer is asked once and applies to every converted polyline.
                AnsStr = PmtGetKeyWord("DS> Delete Original Objects ", "Yes No", "Yes", False)
                ProgressInit(ActEdt, "Evaluating: ", PolCol.Count)
                For Each PolId In PolCol
                    IsArr = New List(Of PointXYZ)
                    Is2dp = New DsPolylineClass(PolId)
                    For Each IsId In IsCol
                        ' Objects that were also picked as polylines to convert are skipped, so a
                        ' target is not intersected with itself or with another target.
                        If Not PolCol.Contains(IsId) Then
                            Is2dc = New DsPolylineClass(IsId)
                            IsArr.AddRange(Is2dp.IntersectWithX(Is2dc).ToArray)
                            Is2dc = Nothing
                        End If
                    Next
                    ' A new polyline is built only when two or more intersections are found.
                    If IsArr.Count > 1 Then
                        Dim VtxArr As New List(Of PointXYZ)
                        Dim VtxPnt As PointXYZ
                        ''-------------------------------------
                        PntCnt = Is2dp.StartPoint
                        ' Points are chained by nearest neighbour from the source start: each
                        ' chosen point is removed and becomes the next search origin. For example,
                        ' start (0,0) and intersections (5,0), (2,0), (9,0) give the order (2,0),
                        ' (5,0), (9,0).
                        While IsArr.Count > 0
                            CrtDis = Double.MaxValue
                            For Each AcPnt As PointXYZ In IsArr
                                Dim AcDis As Double = DistanceX(PntCnt, AcPnt, False)
                                If AcDis < CrtDis Then
                                    CrtDis = AcDis
                                    CrsPnt = AcPnt
                                End If
                            Next
                            VtxArr.Add(CrsPnt)
                            ' Remove drops the first equal entry, so a duplicated intersection is
                            ' added once for each copy.
                            IsArr.Remove(CrsPnt)
                            PntCnt = CrsPnt
                        End While
                        ''-------------------------------------
                        Is3dp = New DsPolylineClass(VtxArr)
                        Is3dp.LayerX = Is2dp.LayerX
                        Is3dp.ColorX = Is2dp.ColorX
                        Is3dp.AddToDrawingX("Model")
                        Is3dp = Nothing
                        ''-------------------------------------
                        If AnsStr = "Yes" Then
                            ObjDeleteX(PolId)
                        End If
                    End If
                    Is2dp = Nothing
                    ''-----------------------------------------
                    ObjNew = Nothing
                    ' After a successful build the chaining loop has emptied IsArr, so point
                    ' objects are created only for the zero or one intersection of a polyline that
                    ' was not converted.
                    For Each IsSpt In IsArr
                        ObjNew.NodPnt = IsSpt
                        PointAddX("", ObjNew)
                    Next
                    ''-----------------------------------------
                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts the native PLINE or 3DPOLY command at the open end of the picked polyline nearer the
    ''' pick point. The event handlers then join the drawn piece back onto the source.
    ''' </summary>
    Public Sub DrawContinue()
        Dim PntLst As PointXYZ
        ''---------------------------------------------
        If PmtGetObject("Select Polyline: ", SrcHnd, PntLst, "POLYLINE,LWPOLYLINE", "") Then
            ''-----------------------------------------
            Dim TmpStr As String = ""
            Dim ComBul As Double = 0
            Dim LtsPnt As New PointXYZ
            Dim pPol As New DsPolylineX
            ''-----------------------------------------
            If PolyGetX(SrcHnd, pPol) Then
                ' A closed polyline has no free end to continue from.
                If Not pPol.Closed Then
                    ' The last handle is taken before any command is sent, so the handlers can
                    ' tell whether a new object appeared.
                    LstHnd = ActDwg.LastHandleX
                    Dim StrDsc As Double = DistanceX(PntLst, pPol.VtxPts(0), False)
                    Dim EndDsc As Double = DistanceX(PntLst, pPol.VtxPts(pPol.VtxPts.Length - 1), False)
                    ' The end nearer the pick is used, and the start wins on a tie. LtsPnt is the
                    ' neighbouring vertex and ComBul the bulge of the end segment, so an arc end
                    ' can be followed.
                    If EndDsc < StrDsc Then
                        ComPnt = pPol.VtxPts(pPol.VtxPts.Length - 1)
                        LtsPnt = pPol.VtxPts(pPol.VtxPts.Length - 2)
                        ComBul = pPol.HorBul(pPol.HorBul.Length - 2)
                    Else
                        ComPnt = pPol.VtxPts(0)
                        LtsPnt = pPol.VtxPts(1)
                        ' Leaving from the start vertex follows the first segment in reverse, so
                        ' its bulge goes through Inverted before it is used.
                        ComBul = SupGenDouble.Inverted(pPol.HorBul(0))
                    End If
                    ' Type values below 3 send PLINE with an X,Y start point; any other type sends
                    ' 3DPOLY with X,Y,Z.
                    If pPol.Type < 3 Then
                        CmdNam = "PLINE"
                        TmpStr = String.Format("{0},{1}", ComPnt.X, ComPnt.Y)
                    Else
                        CmdNam = "3DPOLY"
                        TmpStr = String.Format("{0},{1},{2}", ComPnt.X, ComPnt.Y, ComPnt.Z)
                    End If
                    ' A straight end segment needs only the start point typed into the command.
                    If ComBul = 0 Then
                        Dim CmdStr As String = "_" & CmdNam & vbCr & TmpStr
                        SendCommand(ActEdt, CmdStr & vbCr, False, True, True)
                    Else
                        ' For an arc end the new PLINE switches to Arc mode with the Direction
                        ' option. The direction point lies 10 units from ComPnt on the azimuth
                        ' from curObj.IntPnt to ComPnt.
                        Using curObj As New DsCurve(LtsPnt, ComPnt, ComBul)
                            Dim AziDeg As Double = AzimuthX(curObj.IntPnt, ComPnt)
                            Dim ExtPnt As PointXYZ = PntPolarX(ComPnt, AziDeg, 10)
                            Dim ExtStr As String = String.Format("{0},{1}", ExtPnt.X, ExtPnt.Y)
                            Dim CmdStr As String = "_PLINE" & vbCr & TmpStr & vbCr & "_A _D " & ExtStr
                            SendCommand(ActEdt, CmdStr & vbCr, False, True, True)
                        End Using
                    End If
                    ' Defaults are saved before CLAYER, CECOLOR and CELTYPE are set from the
                    ' source, so the drawn piece takes the source properties and DrawContWrapUp
                    ' can put the user's settings back.
                    DefaultSave()
                    Application.SetSystemVariable("CLAYER", pPol.Layer)
                    Application.SetSystemVariable("CECOLOR", GenOther.Value2String(pPol.Color))
                    Application.SetSystemVariable("CELTYPE", pPol.Linetype)
                    ' Both handlers attach to the active document; DrawContWrapUp detaches them
                    ' from the active document again.
                    AddHandler Application.DocumentManager.MdiActiveDocument.CommandEnded, AddressOf DrawContFinish
                    AddHandler Application.DocumentManager.MdiActiveDocument.CommandCancelled, AddressOf DrawContCancel
                    EchoString(ActEdt, "DS> Continue Polyline Now ...", True)
                    ' The flag is set last, so the handlers act only once the session is fully
                    ' prepared.
                    CmdAct = True
                Else
                    EchoString(ActEdt, "DS> Cannot Continue" & " ... " & "Polyline Closed !!!", True)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' On cancel, a last handle that differs from LstHnd means part of a polyline was drawn. The
    ''' user is asked whether to delete it, and the session is wrapped up either way.
    ''' </summary>
    Private Sub DrawContCancel(ByVal sender As Object, ByVal e As CommandEventArgs)
        If CmdAct Then
            Dim NewHnd As Long = ActDwg.LastHandleX
            If NewHnd <> LstHnd Then
                ' Highlighting the new object before the message box shows the user which object
                ' the question is about.
                ObjHighlightX(NewHnd, True)
                ActEdt.UpdateScreen()
                Dim UsrSel As MsgBoxResult = MsgBox("Cancel Detected - Delete Highlighted Object ?", MsgBoxStyle.YesNo, "ToolPac Polyline Continue")
                If UsrSel = MsgBoxResult.Yes Then
                    ObjDeleteX(ActDwg.LastHandleX)
                Else
                    ObjHighlightX(NewHnd, False)
                    ActEdt.UpdateScreen()
                End If
            End If
            DrawContWrapUp()
        End If
    End Sub

    ''' <summary>
    ''' Acts only on the command DrawContinue started; other commands that end during the session
    ''' are ignored and leave it active.
    ''' </summary>
    Private Sub DrawContFinish(ByVal sender As Object, ByVal e As CommandEventArgs)
        If CmdAct Then
            If e.GlobalCommandName.ToUpper = CmdNam.ToUpper Then
                Dim NewHnd As Long = ActDwg.LastHandleX
                If NewHnd <> LstHnd Then
                    Dim SrcObj As New DsPolylineClass(SrcHnd)
                    Dim NewObj As New DsPolylineClass(NewHnd)
                    ' The drawn piece is merged into the source by JoinPolyX. On success the
                    ' source is rewritten and the separate piece deleted; on failure both stay and
                    ' a message is shown.
                    If SrcObj.JoinPolyX(NewObj) Then
                        SrcObj.UpdateDrawingX()
                        ObjDeleteX(NewHnd)
                    Else
                        MsgBox("Polyline Join Failed!", MsgBoxStyle.Exclamation, "ToolPac Polyline Continue")
                    End If
                End If
                ' Wrap-up also runs when nothing new was drawn, which closes the session.
                DrawContWrapUp()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Undoes what DrawContinue set up: it detaches both handlers, restores the saved drawing
    ''' defaults and clears the session fields, so the next DrawContinue starts from a clean state.
    ''' </summary>
    Private Sub DrawContWrapUp()
        RemoveHandler Application.DocumentManager.MdiActiveDocument.CommandCancelled, AddressOf DrawContCancel
        RemoveHandler Application.DocumentManager.MdiActiveDocument.CommandEnded, AddressOf DrawContFinish
        DefaultRestore()
        CmdAct = False
        CmdNam = ""
        SrcHnd = 0
    End Sub

    Public Sub DrawMidway()
        SetCommandHelp(ActEdt, "")
        ''-----------------------------------
        Dim PolList As New List(Of Long)
        Dim ObjType As String
        Dim PolTyp() As Short = New Short(0 To 0) {}
        Dim PolNam() As String = New String(0 To 0) {}
        Dim IsVld As Boolean
        Dim NumPar As Short
        Dim VtxArr As List(Of PointXYZ)
        Dim pPol As DsPolylineX
        Dim BegLen As Double
        Dim BegSeg As Double
        Dim BegPts As List(Of Double)
        Dim BegCrd As List(Of PointXYZ)
        Dim EndLen As Double
        Dim EndSeg As Double
        Dim EndPts As List(Of Double)
        Dim EndCrd As List(Of PointXYZ)
        Dim VtxNdx As Short
        ''-----------------------------------
        PolTyp(0) = 0
        PolNam(0) = "LWPOLYLINE,POLYLINE"
        ''-----------------------------------
        PolList = PmtGetSelection("DS> Select Two Polylines ...", PolTyp, PolNam)
        ' Exactly two polylines are required; their selection order decides which one supplies the
        ' reference start point.
        If PolList.Count = 2 Then
            ''-------------------------------
            Dim PolNot As Boolean = False
            Dim PolNdx As Integer = 0
            ' Both entries are checked; an old-style 2D polyline in either one stops the command
            ' with a hint to convert it.
            Do
                ObjType = ObjTypeX(PolList(PolNdx))
                If ObjType = "Polyline2d" Then PolNot = True
                PolNdx += 1
            Loop While PolNdx <= 1
            ''-------------------------------
            If Not PolNot Then
                ''--------------------------
                NumPar = 100
                ' The division count defaults to 100.
                IsVld = PmtGetInteger("DS> Number of Divisions", NumPar, NumPar)
                If IsVld Then
                    ''----------------------
                    BegLen = ObjLengthX(PolList(0), True)
                    ' Each polyline is sampled at NumPar + 1 stations evenly spaced along its
                    ' length, the first at 0 and the last at the full length. For example, length
                    ' 100 with 4 divisions gives 0, 25, 50, 75, 100.
                    BegSeg = BegLen / NumPar
                    BegPts = New List(Of Double)
                    BegPts.Add(0)
                    For BegIdx As Integer = 1 To NumPar - 1
                        BegPts.Add(BegIdx * BegSeg)
                    Next
                    BegPts.Add(BegLen)
                    BegCrd = ObjPointsAtDistX(PolList(0), BegPts)
                    ''----------------------
                    EndLen = ObjLengthX(PolList(1), True)
                    EndSeg = EndLen / NumPar
                    EndPts = New List(Of Double)
                    EndPts.Add(0)
                    For EndIdx As Integer = 1 To NumPar - 1
                        EndPts.Add(EndIdx * EndSeg)
                    Next
                    EndPts.Add(EndLen)
                    EndCrd = ObjPointsAtDistX(PolList(1), EndPts)
                    ''----------------------
                    If DistanceX(BegCrd(0), EndCrd(0), False) > DistanceX(BegCrd(0), EndCrd(EndCrd.Count - 1), False) Then
                        ' If the second polyline's start is farther from the first's start than
                        ' its end is, its stations are reversed so that matching stations run the
                        ' same way.
                        EndCrd.Reverse()
                    End If
                    ''----------------------
                    VtxArr = New List(Of PointXYZ)
                    For VtxNdx = 0 To CShort(BegCrd.Count - 1)
                        VtxArr.Add(P3D2XYZ(SupExtPoint3d.HalfWayTo(XYZ2P3D(BegCrd(VtxNdx)), XYZ2P3D(EndCrd(VtxNdx)))))
                    Next
                    ''----------------------
                    pPol = New DsPolylineX
                    PolylineResizeX(pPol, VtxArr.Count, False)
                    pPol.VtxPts = VtxArr.ToArray
                    ' Color 256 is ByLayer.
                    pPol.Color = 256
                    PolyAddX("Model", pPol)

                End If
            Else
                EchoString(ActEdt, "DS> Only Lightweight or 3dPolylines objects are supported.", True)
                EchoString(ActEdt, "DS> Use CONVERTPOLY with the Light option to convert them.", True)
            End If
        Else
            EchoString(ActEdt, "Incorrect Number Selected!", True)
        End If
    End Sub

    Public Sub FixClose()
        SetCommandHelp(ActEdt, "")
        ''---------------------------------------
        Dim PolTyp() As Short = New Short(0 To 0) {}
        Dim PolNam() As String = New String(0 To 0) {}
        Dim IdsArr As List(Of Long)
        Dim ProTol As Double
        Dim IsValid As Boolean
        Dim VtxArr As DsPolylineX
        Dim PolChg As Integer
        ''---------------------------------------
        PolTyp(0) = 0
        PolNam(0) = "LWPOLYLINE,POLYLINE"
        ''---------------------------------------
        IdsArr = PmtGetSelection("DS> Select Polylines to Check Closing ...", PolTyp, PolNam)
        If IdsArr.Count > 0 Then
            ''-----------------------------------
            ProTol = CDbl(1E-08)
            ' A default tolerance of 1e-8 is offered and replaced by the user's value.
            IsValid = PmtGetReal("DS> Tolerance Value: ", ProTol, ProTol)
            If IsValid Then
                ''-------------------------------
                PolChg = 0
                VtxArr = Nothing
                ''-------------------------------
                ProgressInit(ActEdt, "Evaluating: ", IdsArr.Count)
                ' VtxArr is reused for each polyline and refilled by PolyGetX. Only polylines that
                ' PolylineCloseX reports as changed are written back and counted.
                For Each PolId As Long In IdsArr
                    If PolyGetX(PolId, VtxArr) Then
                        If PolylineCloseX(VtxArr, False, ProTol) Then
                            PolyUpdateX(PolId, VtxArr)
                            PolChg += 1
                        End If
                    End If
                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)
                EchoString(ActEdt, PolChg.ToString & " Polyline Closings Corrected.", True)
            End If
        End If
    End Sub

    Public Sub Offset3d()
        SetCommandHelp(ActEdt, "")
        ''---------------------------
        Dim HorDis As Double = CDbl(RegGetValue("ToolPac", "PlnOfs3dp", "HorDis", 0.0))
        Dim VerDis As Double = CDbl(RegGetValue("ToolPac", "PlnOfs3dp", "VerDis", 0.0))
        Dim EndPnt As PointXYZ = Nothing
        Dim PolId As Long = Nothing
        Dim SptPnt As PointXYZ
        ''---------------------------
        If PmtGetDistance("DS> Horizontal Distance: ", New PointXYZ, HorDis, False) AndAlso PmtGetDistance("DS> Vertical Distance: ", New PointXYZ, VerDis, False) Then
            ' The pick point of the selection is the base for the side prompt.
            If PmtGetObject("DS> Select 3dPolyline: ", PolId, SptPnt, "POLYLINE", "") AndAlso _
                        PmtGetPoint("DS> Side to Offset: ", SptPnt, EndPnt, True, False) Then
                ''-------------------------------
                RegPutValue("ToolPac", "PlnOfs3dp", "HorDis", HorDis)
                ' Distances are stored only after every prompt has succeeded.
                RegPutValue("ToolPac", "PlnOfs3dp", "VerDis", VerDis)
                ''-------------------------------
                Dim Poly3d As DsPolylineClass = New DsPolylineClass(PolId)
                Dim Poly2d As DsPolylineClass = New DsPolylineClass(PolId)
                Poly2d.ElevationX = CDbl(0)
                Dim OffSid As Double
                Dim SelSid As Double
                ' ObjDistOffsetX returns in SelSid the side of the picked point. Its sign sets the
                ' offset direction and InteriP, which AzBisectX uses to aim each vertex bisector.
                If Poly2d.AddToDrawingX("Model") AndAlso ObjDistOffsetX(Poly2d.HandleX, EndPnt, OffSid, SelSid) Then
                    ''-----------------------
                    Dim RevSid As Double = IIf(SelSid > 0, HorDis, -HorDis)
                    Dim OffIds As List(Of Long) = ObjOffsetX(Poly2d.HandleX, RevSid, False)
                    Dim InteriP As Boolean = (RevSid > 0)
                    For Each LayId As Long In OffIds
                        Dim AcObj As New DsPolylineClass(LayId)
                        ' Each offset vertex looks along its bisector azimuth for source vertices
                        ' lying on it within 0.0001; the nearest of those sets its Z to that
                        ' vertex's elevation plus VerDis.
                        For AcNdx As Integer = 0 To AcObj.PointsX.Count - 1
                            ''-----------------------
                            Dim EndSts As Boolean = False
                            Dim EndPtX As PointXYZ = AcObj.PointsX.Item(AcNdx)
                            Dim EndAzm As Double = AcObj.AzBisectX(AcNdx, InteriP)
                            Dim EndDis As Double = Double.MaxValue
                            For Each StrPnt As PointXYZ In Poly3d.PointsX
                                Dim StrApz As Double = AzimuthX(EndPtX, StrPnt)
                                If FuzzEqual(EndAzm + 360, StrApz + 360, 0.0001) Then
                                    ''--------------
                                    Dim EndSep As Double = DistanceX(EndPtX, StrPnt, False)
                                    If EndSep < EndDis Then
                                        EndPtX.Z = StrPnt.Z + VerDis
                                        AcObj.PointsX.Item(AcNdx) = EndPtX
                                        EndDis = EndSep
                                    End If
                                    ''--------------
                                    EndSts = True
                                End If
                            Next
                            ' With no source vertex on the bisector, a probe line HorDis * 10 long
                            ' is cast along it (50 units for HorDis 5). Only a single intersection
                            ' with the source yields an elevation; otherwise the vertex keeps its
                            ' Z.
                            If Not EndSts Then
                                ''---------------
                                Dim StrPt2 As PointXYZ = PntPolarX(EndPtX, EndAzm, HorDis * 10)
                                Dim OffLn2 As New DsLineClass(EndPtX, StrPt2)
                                Dim LinInt As List(Of PointXYZ) = Poly3d.IntersectWithX(OffLn2, Nothing)
                                If LinInt.Count = 1 Then
                                    EndPtX = AcObj.PointsX.Item(AcNdx)
                                    Dim StrElv As Double = Poly3d.ElevationAtX(LinInt(0))
                                    EndPtX.Z = StrElv + VerDis
                                    AcObj.PointsX.Item(AcNdx) = EndPtX
                                End If
                                OffLn2 = Nothing
                            End If
                            ''-----------------------
                        Next
                        ' The offset object is deleted and its edited points are added again as
                        ' type 3, so the result is a new 3D polyline.
                        ObjDeleteX(AcObj.HandleX)
                        AcObj.TypeX = 3
                        AcObj.AddToDrawingX("Model")
                        ''-----------------------
                    Next
                    ''-----------------------
                End If
                ' The flattened copy is deleted whether or not the offset succeeded.
                ObjDeleteX(Poly2d.HandleX)
                Poly2d = Nothing
                ''-------------------------------
                Poly3d = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves vertices of the source polyline along rays to the nearest point where each ray meets
    ''' the target polyline, then writes the changed source back in place.
    ''' </summary>
    Public Sub Project()
        SetCommandHelp(ActEdt, "")
        '-----------------------------------------
        Dim CurSet As String = "PlnVtxPrj"
        Dim Pol2d As Long
        Dim SrcPol As Long
        Dim RmpDeg As Double
        Dim RmpAng As Double
        Dim IniPnt As PointXYZ
        Dim CurPnt As PointXYZ
        Dim SegPnt As PointXYZ
        Dim SrcObj As DsPolylineClass
        Dim TrgObj As DsPolylineClass
        Dim InsPnt As PointXYZ
        Dim SegDic As Dictionary(Of Integer, Double)
        Dim VtxIdx As Integer
        Dim SegLin As DsLineClass
        Dim SegCol As List(Of PointXYZ)
        '-----------------------------------------
        If PmtGetObject("DS> Select Source Polyline: ", SrcPol, CurPnt, "LWPOLYLINE,POLYLINE", "") AndAlso _
            PmtGetObject("DS> Select Target Polyline: ", Pol2d, New PointXYZ, "LWPOLYLINE,POLYLINE", "") Then
            '-----------------------------------------
            RmpDeg = 0.0
            SegDic = New Dictionary(Of Integer, Double)
            SrcObj = New DsPolylineClass(SrcPol)
            TrgObj = New DsPolylineClass(Pol2d)
            '-----------------------------------------
            If SrcObj.ClosedX Then
                '-------------------------------------
                IniPnt = SrcObj.PointX(SrcObj.CountX - 1)
                ' For a closed source, vertex 0 forms its angle with the last vertex and vertex 1,
                ' and its ray azimuth is the first segment's azimuth plus half that angle.
                CurPnt = SrcObj.PointX(0)
                SegPnt = SrcObj.PointX(1)
                RmpDeg = Angle3P(XYZ2P3D(CurPnt), XYZ2P3D(SegPnt), XYZ2P3D(IniPnt), True)
                SegDic.Add(0, AzimuthX(CurPnt, SegPnt) + (RmpDeg * 0.5))
                '-------------------------------------
            Else
                ' For an open source, the first vertex is cast at 90 degrees to its first
                ' segment's azimuth.
                SegDic.Add(0, AzimuthX(SrcObj.PointX(0), SrcObj.PointX(1)) + 90)
                '-------------------------------------
            End If
            '-----------------------------------------
            For VtxIdx = 1 To SrcObj.CountX - 2
                IniPnt = SrcObj.PointX(VtxIdx - 1)
                CurPnt = SrcObj.PointX(VtxIdx - 0)
                SegPnt = SrcObj.PointX(VtxIdx + 1)
                If TrgObj.IndexOfX(CurPnt) = -1 Then
                    RmpDeg = Angle3P(XYZ2P3D(CurPnt), XYZ2P3D(SegPnt), XYZ2P3D(IniPnt), True)
                    SegDic.Add(VtxIdx, AzimuthX(CurPnt, SegPnt) + (RmpDeg * 0.5))
                End If
            Next
            '-----------------------------------------
            If SrcObj.ClosedX Then
                '-------------------------------------
                IniPnt = SrcObj.PointX(SrcObj.CountX - 2)
                ' For a closed source, the last vertex uses the same bisector rule, with vertex 0
                ' as its next point.
                CurPnt = SrcObj.PointX(SrcObj.CountX - 1)
                SegPnt = SrcObj.PointX(0)
                RmpDeg = Angle3P(XYZ2P3D(CurPnt), XYZ2P3D(SegPnt), XYZ2P3D(IniPnt), True)
                SegDic.Add(SrcObj.CountX - 1, AzimuthX(CurPnt, SegPnt) + (RmpDeg * 0.5))
                '-------------------------------------
            Else
                ' For an open source, the last vertex uses the azimuth back to the vertex before
                ' it, plus 270. Keys 0 and CountX - 1 are both added, so the source needs at least
                ' two vertices for them to differ.
                SegDic.Add(SrcObj.CountX - 1, AzimuthX(SrcObj.PointX(SrcObj.CountX - 1), SrcObj.PointX(SrcObj.CountX - 2)) + 270)
                '-------------------------------------
            End If
            '-----------------------------------------
            For Each SegPar As KeyValuePair(Of Integer, Double) In SegDic
                '-------------------------------------
                Dim SegSrc As PointXYZ = SrcObj.PointX(SegPar.Key)
                ' Rays are 32000 units long, so a target farther away is not reached. With several
                ' hits the one closest to the vertex is used; with none the vertex is unchanged.
                Dim SegTrg As PointXYZ = PntPolarX(SegSrc, SegPar.Value, 32000)
                SegLin = New DsLineClass(SegSrc, SegTrg)
                SegCol = TrgObj.IntersectWithX(SegLin, Nothing)
                If SegCol.Count > 0 Then
                    InsPnt = PntClosestX(SegSrc, SegCol)
                    SrcObj.PointX(SegPar.Key) = InsPnt
                End If
                '-------------------------------------
            Next
            ''-----------------------------------------
            SrcObj.UpdateDrawingX()
            SrcObj = Nothing
            TrgObj = Nothing
        End If
    End Sub

    Public Sub Proportional()
        SetCommandHelp(ActEdt, "")
        ''--------------------------------------------
        Dim CurSet As String = "PlnProWid"
        Dim AceSsg As PromptSelectionResult
        Dim Filter As SelectionFilter
        Dim Values As New List(Of TypedValue)
        ''--------------------------------------------
        Values.Add(New TypedValue(0, "LWPOLYLINE"))
        ''--------------------------------------------
        Filter = New SelectionFilter(Values.ToArray)
        ' Only lightweight polylines can be selected, since both branches cast the objects to
        ' Polyline.
        AceSsg = ActEdt.GetSelection(Filter)
        If AceSsg.Status = PromptStatus.OK Then
            ''----------------------------------------
            Dim AceKeys As New PromptKeywordOptions(vbCrLf & "DS> Create Offsets or Widen Existing:")
            AceKeys.Keywords.Add("Offsets")
            AceKeys.Keywords.Add("Widen")
            ' Method, begin width and end width default to their stored registry values: Widen, 5
            ' and 10 when none are stored.
            AceKeys.Keywords.Default = CStr(RegGetValue("ToolPac", CurSet, "PrcMth", "Widen"))
            Dim AceKres As PromptResult = ActEdt.GetKeywords(AceKeys)
            If AceKres.Status = PromptStatus.OK Then
                ''------------------------------------
                Dim ProMth As String = AceKres.StringResult
                Dim BegOpt As New PromptDistanceOptions(vbCrLf & "DS> Begin Width:")
                BegOpt.DefaultValue = CDbl(RegGetValue("ToolPac", CurSet, "BegWid", 5.0))
                Dim BegRes As PromptDoubleResult = ActEdt.GetDistance(BegOpt)
                If BegRes.Status = PromptStatus.OK Then
                    Dim EndOpt As New PromptDistanceOptions(vbCrLf & "DS> Ending Width:")
                    EndOpt.DefaultValue = CDbl(RegGetValue("ToolPac", CurSet, "EndWid", 10.0))
                    Dim EndRes As PromptDoubleResult = ActEdt.GetDistance(EndOpt)
                    ' If the begin and end widths sum to zero or less, the command ends without
                    ' storing anything.
                    If EndRes.Status = PromptStatus.OK AndAlso BegRes.Value + EndRes.Value > 0 Then
                        ''----------------------------
                        RegPutValue("ToolPac", CurSet, "PrcMth", AceKres.StringResult)
                        RegPutValue("ToolPac", CurSet, "BegWid", BegRes.Value)
                        RegPutValue("ToolPac", CurSet, "EndWid", EndRes.Value)
                        ''----------------------------
                        Dim ObjIds As New List(Of ObjectId)(AceSsg.Value.GetObjectIds)
                        Select Case ProMth
                            Case "Offsets"
                                ''------------------
                                Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction()
                                    Dim AcBloTbl As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
                                    For Each ObjId As ObjectId In ObjIds
                                        ''-----------
                                        Dim BegPnt As New List(Of Point3d)
                                        Dim EndPnt As New List(Of Point3d)
                                        Dim PolBul As New List(Of Double)
                                        Dim AcPoly As Polyline = CType(ObjId.GetObject(OpenMode.ForWrite), Polyline)
                                        ' Width changes linearly from vertex to vertex: DivWid =
                                        ' (end - begin) / (vertices - 1). For begin 5, end 10 and
                                        ' 6 vertices, DivWid is 1 and the widths run 5, 6, 7, 8,
                                        ' 9, 10.
                                        Dim TolWid As Double = EndRes.Value - BegRes.Value
                                        Dim DivWid As Double = TolWid / (AcPoly.NumberOfVertices - 1)
                                        Dim OfsWid As Double = BegRes.Value
                                        For VtxIdx As Integer = 0 To AcPoly.NumberOfVertices - 1
                                            ''-------
                                            Dim VtxOri As Point3d = AcPoly.GetPoint3dAt(VtxIdx)
                                            ' Each vertex is offset by half its width to both
                                            ' sides, at the curve direction plus 270 and plus 90,
                                            ' giving two side polylines whose gap at that vertex
                                            ' equals the width.
                                            Dim AceFac As Double = SupExtCurve.DirectionAtPoint(AcPoly, VtxOri, 0.01)
                                            Dim BegPnx As Point3d = PntPolar(VtxOri, AceFac + 270.0, OfsWid * 0.5, Double.MinValue)
                                            Dim EndPnx As Point3d = PntPolar(VtxOri, AceFac + 90.0, OfsWid * 0.5, Double.MinValue)
                                            BegPnt.Add(BegPnx)
                                            EndPnt.Add(EndPnx)
                                            PolBul.Add(AcPoly.GetBulgeAt(VtxIdx))
                                            OfsWid += DivWid
                                        Next
                                        Dim BegPly As Polyline = CType(SupExtPoint3d.ToPolyline(BegPnt), Polyline)
                                        Dim EndPly As Polyline = CType(SupExtPoint3d.ToPolyline(EndPnt), Polyline)
                                        ' Source bulges are copied by index to both offsets, so
                                        ' arcs stay at the same segments.
                                        For BglInd As Integer = 0 To PolBul.Count - 1
                                            BegPly.SetBulgeAt(BglInd, PolBul(BglInd))
                                            EndPly.SetBulgeAt(BglInd, PolBul(BglInd))
                                        Next
                                        AcBloTbl.AppendEntity(BegPly)
                                        AcTrans.AddNewlyCreatedDBObject(BegPly, True)
                                        AcBloTbl.AppendEntity(EndPly)
                                        AcTrans.AddNewlyCreatedDBObject(EndPly, True)
                                        ''-----------
                                    Next
                                    ''--------------
                                    AcTrans.Commit()
                                End Using
                            Case "Widen"
                                ''----------------
                                Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                                    For Each AcId As ObjectId In ObjIds
                                        ''-----------
                                        Dim AcPoly As Polyline = CType(AcId.GetObject(OpenMode.ForWrite), Polyline)
                                        ' Widths are set per segment from the vertex parameter,
                                        ' which equals the vertex index on a lightweight polyline.
                                        ' Segment i starts at begin + i * DivWid and ends at begin
                                        ' + (i + 1) * DivWid; with the numbers above, segment 2
                                        ' runs from 7 to 8.
                                        Dim TolWid As Double = EndRes.Value - BegRes.Value
                                        Dim DivWid As Double = TolWid / (AcPoly.NumberOfVertices - 1)
                                        ' The loop stops before the last vertex, so n - 1 segments
                                        ' are widened.
                                        For VtxIdx As Integer = 0 To AcPoly.NumberOfVertices - 2
                                            ''-------
                                            Dim VtxOri As Point3d = AcPoly.GetPoint3dAt(VtxIdx)
                                            Dim VtxPar As Double = AcPoly.GetParameterAtPoint(VtxOri)
                                            Dim BegDbl As Double = BegRes.Value + ((VtxPar + 0.0) * DivWid)
                                            Dim EndDbl As Double = BegRes.Value + ((VtxPar + 1.0) * DivWid)
                                            AcPoly.SetStartWidthAt(VtxIdx, BegDbl)
                                            AcPoly.SetEndWidthAt(VtxIdx, EndDbl)
                                        Next
                                        ''----------------------
                                    Next
                                    AcTrans.Commit()
                                End Using
                        End Select
                    End If
                End If
            End If
        End If
    End Sub

    Public Sub Slant()
        SetCommandHelp(ActEdt, "")
        '--------------------------------------
        Dim PolLin3d As Long
        Dim PolTemp As GenTypeDef.DsPolylineX = Nothing
        Dim StrIx3d As Integer
        Dim EndIx3d As Integer
        Dim StrPnt2d As GenTypeDef.PointXYZ
        Dim EndPnt2d As GenTypeDef.PointXYZ
        Dim StrElev As Double
        Dim EndElev As Double
        Dim OsmSav As Short
        '--------------------------------------
        If PmtGetObject("DS> Select Open 3dPolyline: ", PolLin3d, New GenTypeDef.PointXYZ, "POLYLINE", "") Then
            ' OSMODE is saved and set to 1 so that point picks snap to endpoints. It is restored
            ' once the object prompt has succeeded, however the later steps end.
            OsmSav = CShort(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("OSMODE"))
            EchoString(ActEdt, "DS> Osnap Temporarily Set to EndPoint ...", True)
            Application.SetSystemVariable("OSMODE", 1)
            ''----------------------------------
            PolTemp = New GenTypeDef.DsPolylineX
            ' Only open polylines of Type 3 are processed.
            If PolyGetX(PolLin3d, PolTemp) AndAlso PolTemp.Type = 3 AndAlso Not PolTemp.Closed Then
                ''------------------------------
                If PmtGetPoint("DS> Starting Point (Enter for Beginning)" & ": ", New GenTypeDef.PointXYZ, StrPnt2d, False, True) Then
                    ''--------------------------
                    StrIx3d = IIf(PntIsValidX(StrPnt2d), PntArrIndexX(StrPnt2d, PolTemp.VtxPts, False, False, -1L, -1L), 0)
                    ' Pressing Enter at the point prompt leaves the point invalid and selects the
                    ' first vertex; a picked point is matched to a vertex by PntArrIndexX. The
                    ' current elevation of that vertex is offered as the default.
                    If PmtGetReal("DS> Starting Elevation ", PolTemp.VtxPts(StrIx3d).Z, StrElev) Then
                        ''----------------------
                        If PmtGetPoint("DS> Ending Point (Enter for Last)" & ": ", New GenTypeDef.PointXYZ, EndPnt2d, False, True) Then
                            ''------------------
                            EndIx3d = IIf(PntIsValidX(EndPnt2d), PntArrIndexX(EndPnt2d, PolTemp.VtxPts, False, False, -1L, -1L), PolTemp.VtxPts.Length - 1)
                            ' Enter at the ending point prompt selects the last vertex.
                            If PmtGetReal("DS> Ending Elevation ", PolTemp.VtxPts(EndIx3d).Z, EndElev) Then
                                ''--------------
                                PolTemp.VtxPts(StrIx3d).Z = StrElev
                                PolTemp.VtxPts(EndIx3d).Z = EndElev
                                GradeApplyX(PolTemp.VtxPts, StrIx3d, EndIx3d)
                                PolyUpdateX(PolLin3d, PolTemp)
                                ''--------------
                            End If
                        End If
                    End If
                End If
            End If
            Application.SetSystemVariable("OSMODE", OsmSav)
        End If
    End Sub

    Public Sub SlopeGenerate()
        SetCommandHelp(ActEdt, "")
        ''------------------------------
        Dim Points As New List(Of Point3d)
        Dim Cancel As Boolean = False
        ''------------------------------
        Dim PtOpt As New PromptPointOptions(vbCrLf & "DS> Starting Point:")
        Dim PtRes As PromptPointResult = ActEdt.GetPoint(PtOpt)
        If PtRes.Status = PromptStatus.OK Then
            ' The elevation defaults to the picked point's Z, and AllowNone lets Enter accept it.
            Dim EvOpt As New PromptDoubleOptions(vbCrLf & "DS> Starting Elevation:")
            EvOpt.AllowNone = True
            EvOpt.DefaultValue = PtRes.Value.Z
            Dim EvRes As PromptDoubleResult = ActEdt.GetDouble(EvOpt)
            If EvRes.Status = PromptStatus.OK Then
                Cancel = False
                Points = New List(Of Point3d)
                ' The first station combines the picked X,Y with the entered elevation.
                Points.Add(New Point3d(PtRes.Value.X, PtRes.Value.Y, EvRes.Value))
                ''--------------------------
                Dim PtNext As New PromptPointOptions(vbCrLf & "DS> Next Location:")
                PtNext.AllowNone = True
                Dim NtRes As PromptPointResult = ActEdt.GetPoint(PtNext)
                If NtRes.Status = PromptStatus.OK Then
                    ''------------------------
                    Dim CurNxt As Point3d = NtRes.Value
                    ' The prompt shows the next point's Z to two decimals, and the chosen method
                    ' is stored in the registry as the next default.
                    Dim QuModes As New PromptKeywordOptions(vbCrLf & "DS> " & NtRes.Value.Z.ToString("0.00") & ":")
                    QuModes.Keywords.Add("Grade")
                    QuModes.Keywords.Add("Ratio")
                    QuModes.Keywords.Add("Slope")
                    QuModes.Keywords.Add("Vertical")
                    QuModes.Keywords.Add("Elevation")
                    QuModes.Keywords.Default = CStr(RegGetValue("ToolPac", "PlnSloGen", "ElvMth", "Grade"))
                    QuModes.AllowNone = True
                    Dim ElvRes As PromptResult = ActEdt.GetKeywords(QuModes)
                    If ElvRes.Status = PromptStatus.OK Then
                        ''--------------------
                        RegPutValue("ToolPac", "PlnSloGen", "ElvMth", ElvRes.StringResult)
                        Select Case ElvRes.StringResult
                            Case "Grade"
                                ''-----------------------------------------
                                Dim GrdOpt As New PromptDoubleOptions(vbCrLf & "DS> " & "Percent Grade" & ":")
                                Dim GrdRes As PromptDoubleResult = ActEdt.GetDouble(GrdOpt)
                                ' Grade mode passes CurNxt, the last stored station and the
                                ' percent to SetElevByGrade; the Select has no case for the other
                                ' keywords.
                                If GrdRes.Status = PromptStatus.OK Then
                                    ''-----------------------------------------
                                    SupExtPoint3d.SetElevByGrade(CurNxt, Points(Points.Count - 1), GrdRes.Value, SupExtPoint3d.GradeMethod.Percent)
                                    ''-----------------------------------------
                                End If
                        End Select
                    End If
                Else
                    Cancel = True
                End If
            End If
        End If
    End Sub

    Public Sub VertexDelete()
        SetCommandHelp(ActEdt, "")
    ' Repeat label: after each pick, control jumps back here until the user presses Enter or
    ' cancels.
    punchToBreak:
        Dim Optionx As New PromptEntityOptions(vbCrLf & "DS> Select Polyline Vertex:")
        Optionx.SetRejectMessage("DS> Pick Failed, Select Only Polyline Vertices !!!")
        Optionx.AddAllowedClass(GetType(Polyline), True)
        Optionx.AddAllowedClass(GetType(Polyline2d), True)
        Optionx.AddAllowedClass(GetType(Polyline3d), True)
        ' AllowNone lets Enter end the loop. Objects on locked layers may be picked, and GetObject
        ' is told to open them too.
        Optionx.AllowNone = True
        Optionx.AllowObjectOnLockedLayer = True
        Dim Result As PromptEntityResult = ActEdt.GetEntity(Optionx)
        If Result.Status = PromptStatus.OK Then
            ''---------------------------
            Dim HotDrw As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using PstPos As Transaction = HotDrw.TransactionManager.StartTransaction()
                Dim AceEnt As Entity = PstPos.GetObject(Result.ObjectId, OpenMode.ForWrite, True, True)
                Dim AceCrv As Curve = CType(PstPos.GetObject(Result.ObjectId, OpenMode.ForRead), Curve)
                ' A 3D polyline is projected onto the XY plane along Z, so the closest point and
                ' its parameter follow the plan view of the pick.
                If (TypeOf (AceCrv) Is Polyline3d) Then
                    Dim VecNor As New Vector3d(0, 0, 1)
                    Dim OriPln As New Point3d(0, 0, 0)
                    Using AcePln As New Plane(OriPln, VecNor)
                        Using AceCrx As Curve = AceCrv.GetProjectedCurve(AcePln, VecNor)
                            AceCrv = CType(AceCrx.Clone, Curve)
                        End Using
                    End Using
                End If
                Dim AceVtx As Point3d = AceCrv.GetClosestPointTo(Result.PickedPoint, False)
                ' The rounded parameter of the closest point is taken as the vertex index: a pick
                ' at parameter 2.4 removes vertex 2, one at 2.6 removes vertex 3.
                Dim VtxPos As Integer = CInt(Math.Round(AceCrv.GetParameterAtPoint(AceVtx)))
                ' On a closed polyline, a pick that rounds to EndParam is the same place as vertex
                ' 0.
                If AceCrv.Closed AndAlso VtxPos >= CInt(Math.Round(AceCrv.EndParam)) Then VtxPos = 0
                ' A rounded end parameter below 2 stops the deletion and prints the two-vertex
                ' message.
                If Math.Round(AceCrv.EndParam) >= 2 Then
                    ''----------------------
                    Dim DelPnt As Point3d
                    If TypeOf AceEnt Is Polyline Then
                        Dim AcePly As Polyline = CType(AceEnt, Polyline)
                        DelPnt = AcePly.GetPoint3dAt(VtxPos)
                        AcePly.RemoveVertexAt(VtxPos)
                    Else
                        ' Old-style 2D and 3D polylines are walked as a sequence of vertex ids,
                        ' and the id at position VtxPos is opened and erased. V2Did is typed
                        ' Object, so Position and Erase are resolved at run time.
                        Dim Polya As Object = Nothing : Dim VtxIdx As Integer = 0 : Dim V2Did As Object = Nothing
                        If TypeOf AceEnt Is Polyline2d Then
                            Polya = CType(AceEnt, Polyline2d) : Dim V2dta As New Vertex2d
                        ElseIf TypeOf AceEnt Is Polyline3d Then
                            Polya = CType(AceEnt, Polyline3d) : Dim VA3dta As New PolylineVertex3d
                        End If
                        For Each VtxApy As ObjectId In DirectCast(Polya, System.Collections.IEnumerable)
                            If VtxIdx = VtxPos AndAlso Not VtxApy.IsErased Then
                                V2Did = PstPos.GetObject(VtxApy, OpenMode.ForWrite, False, True)
                                DelPnt = V2Did.Position
                                V2Did.Erase()
                                Exit For
                            End If
                            VtxIdx += 1
                        Next
                    End If
                    EchoString(ActEdt, "DS> Deleted Vertex" & " (" & CStr(VtxPos + 1) & ")" & " at " & DelPnt.ToString, True)
                    ''----------------------
                Else
                    ActEdt.WriteMessage(vbLf & "DS> " & "Polyline Contains Only Two Vertices !!!")
                End If
                ''---------------------------
                AceEnt.Visible = False : AceEnt.Visible = True
                ' Toggling Visible forces the edited polyline to redraw before the commit.
                PstPos.Commit()
            End Using
        Else
            GoTo lastOne
        End If
        GoTo punchToBreak
lastOne:
    End Sub

    Public Sub VertexEdit()
        SetCommandHelp(ActEdt, "")
        ''-------------------------------------------
        Dim ObjHnd As Long
        Dim PickPt As PointXYZ
    ' Repeat label: the command loops until the object prompt fails.
    punchToBreak:
        If PmtGetObject("DS> Select Polyline Vertex: ", ObjHnd, PickPt, "LWPOLYLINE,POLYLINE", "") Then
            ''---------------------------------------
            Dim PolyGet As DsPolylineX = Nothing
            If PolyGetX(ObjHnd, PolyGet) Then
                Dim NcntX As Long = PolyGet.VtxPts.GetUpperBound(0) + 1
                ' Polylines with two vertices are refused.
                If NcntX > 2 Then
                    ''-----------------------------------
                    Dim MinDst As Double = 99999999.0
                    Dim VtxNear As Integer = -1
                    For VtxIdx As Integer = 0 To CInt(NcntX - 1)
                        Dim VtxDst As Double = DistanceX(PickPt, PolyGet.VtxPts(VtxIdx), False)
                        If VtxDst < MinDst Then
                            MinDst = VtxDst
                            VtxNear = VtxIdx
                        End If
                    Next
                    If VtxNear > -1 Then
                        ' A marker is drawn at the vertex before the dialog opens, and the same
                        ' call is repeated after it closes.
                        SupExtEditor.GrMarker(AppSupport.O2N(PolyGet.VtxPts(VtxNear)), -1)
                        ''-------------------------------
                        Dim EditDia As New PolyVtxEditDia
                        ' Y fills VtxNor, X fills VtxEas and Z fills VtxElv, each formatted by
                        ' FormatStr(8, False).
                        EditDia.VtxNor.Text = Format(PolyGet.VtxPts(VtxNear).Y, SupGenFormat.FormatStr(8, False))
                        EditDia.VtxEas.Text = Format(PolyGet.VtxPts(VtxNear).X, SupGenFormat.FormatStr(8, False))
                        EditDia.VtxElv.Text = Format(PolyGet.VtxPts(VtxNear).Z, SupGenFormat.FormatStr(8, False))
                        ' Elevation can be edited only on 3D polylines; other types keep their Z.
                        If ObjTypeX(ObjHnd) <> "Polyline3d" Then
                            EditDia.VtxElv.Enabled = False
                            EditDia.VtxElv.BackColor = System.Drawing.SystemColors.Window
                        End If
                        EditDia.ShowDialog()
                        SupExtEditor.GrMarker(AppSupport.O2N(PolyGet.VtxPts(VtxNear)), -1)
                        If EditDia.DialogResult = System.Windows.Forms.DialogResult.OK Then
                            ' The text fields are read back with CDbl, which parses by the current
                            ' culture, and only when the dialog returned OK.
                            PolyGet.VtxPts(VtxNear).Y = CDbl(EditDia.VtxNor.Text)
                            PolyGet.VtxPts(VtxNear).X = CDbl(EditDia.VtxEas.Text)
                            If ObjTypeX(ObjHnd) = "Polyline3d" Then
                                PolyGet.VtxPts(VtxNear).Z = CDbl(EditDia.VtxElv.Text)
                            End If
                            If Not PolyUpdateX(ObjHnd, PolyGet) Then
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Modifying Polyline!", True)
                            End If
                        End If
                        EditDia = Nothing
                        ''-------------------------------
                    End If
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Cannot Process 2-Point Polyline!", True)
                End If
            End If
            ''---------------------------------------
        Else
            GoTo lastOne
        End If
        GoTo punchToBreak
lastOne:
    End Sub

    Public Sub VertexInsert()
        Dim RefPnt As PointXYZ
        Dim ObjHnd As Long
        Dim ObjPnt As PointXYZ
        Dim ValElv As Double
    punchToBreak:
        ' The insert location is asked first and lands in RefPnt, then the polyline is picked; the
        ' selection pick point ObjPnt decides after which vertex the new one goes.
        If PmtGetPoint("DS> Pick Point to Insert: ", ObjPnt, RefPnt, False, False) AndAlso PmtGetObject("DS> Select Polyline Vertex: ", ObjHnd, ObjPnt, "LWPOLYLINE,POLYLINE", "") Then
            ''---------------------------------------
            Dim PolyGet As DsPolylineX = Nothing
            If PolyGetX(ObjHnd, PolyGet) Then
                Dim NcntX As Long = PolyGet.VtxPts.GetUpperBound(0) + 1
                Dim MinDst As Double = 99999999.0
                Dim VtxNear As Integer = -1
                ' The vertex nearest the selection pick is found, and the new vertex is inserted
                ' directly after it.
                For VtxIdx As Integer = 0 To CInt(NcntX - 1)
                    Dim VtxDst As Double = DistanceX(ObjPnt, PolyGet.VtxPts(VtxIdx), False)
                    If VtxDst < MinDst Then
                        MinDst = VtxDst
                        VtxNear = VtxIdx
                    End If
                Next
                If VtxNear > -1 Then
                    Dim TmpVal As Double
                    ' For a 3D polyline the default elevation is the Z of the nearest-snap point
                    ' at the pick, which the user may replace; other types take the first vertex's
                    ' Z.
                    If ObjTypeX(ObjHnd) = "Polyline3d" Then
                        Dim DrcPnt As PointXYZ = P3D2XYZ(SupExtEditor.GetOsnap(SupExtEditor.ActEdt, XYZ2P3D(ObjPnt), "_nea", True))
                        ''------------------------------
                        TmpVal = DrcPnt.Z
                        If PmtGetReal("DS> 3DPolyline Vertex Elevation <" & Format(TmpVal, "0.000") & ">: ", TmpVal, ValElv) Then
                            TmpVal = ValElv
                        End If
                        ''------------------------------
                    Else
                        TmpVal = PolyGet.VtxPts(0).Z
                    End If
                    ' The array grows by one, then the entries after VtxNear move one place toward
                    ' the end. With 4 vertices and VtxNear 1, indices 4, 3 and 2 receive entries
                    ' 3, 2 and 1, and the new point goes into index 2.
                    PolylineResizeX(PolyGet, CInt(NcntX + 1), True)
                    For PntIdx As Integer = CInt(NcntX) To VtxNear + 1 Step -1
                        PolyGet.VtxPts(PntIdx) = PolyGet.VtxPts(PntIdx - 1)
                    Next
                    RefPnt.Z = TmpVal
                    PolyGet.VtxPts(VtxNear + 1) = RefPnt
                    If Not PolyUpdateX(ObjHnd, PolyGet) Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Modifying Polyline!", True)
                    End If
                End If
            End If
            ' Whether or not the update succeeded, the command loops back for another insert; it
            ' ends when either prompt fails.
            GoTo punchToBreak
        Else
            GoTo lastOne
        End If
        ''---------------------------------------
lastOne:
    End Sub
#End Region
#Region "Support"
    ''' <summary>
    ''' Writes the values captured by DefaultSave back to the active drawing, so DefaultSave has to
    ''' run earlier in the same session; without it the fields hold their initial values.
    ''' </summary>
    Private Sub DefaultRestore()
        Dim AcDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
        AcDwg.Cecolor = DefCol
        AcDwg.Clayer = DefLay
        AcDwg.Celtype = DefLtp
        AcDwg.Celweight = DefLwt
    End Sub

    ''' <summary>
    ''' Captures the active drawing's current color, layer, linetype and lineweight into the module
    ''' fields for DefaultRestore.
    ''' </summary>
    Private Sub DefaultSave()
        Dim AcDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
        DefCol = AcDwg.Cecolor
        DefLay = AcDwg.Clayer
        DefLtp = AcDwg.Celtype
        DefLwt = AcDwg.Celweight
    End Sub
#End Region
End Module
