' Interactive AutoCAD inquiry commands. They prompt through ActEdt, read geometry from ActDbs
' inside short transactions, and report results either on the command line through EchoString or
' in a DataGridView shown with PromptOutput. Most commands nest each step inside a PromptStatus.OK
' check, so cancelling a prompt skips everything after it. Several commands loop until Enter or
' Escape, and they keep their state only in locals such as a running total, picked points or
' marker IDs. Registry values (AreaDimensions) and a saved OSMODE (the on-object picks) are the
' only settings carried outside a call. DistHoverCallBack is a point-monitor handler that adds
' curve details to the cursor tooltip.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Public Module InqCmdUtils
    ''' <summary>
    ''' Reports the width, height and area of the axis-aligned box spanned by two picks. GetCorner
    ''' rubber-bands a rectangle from the first corner, so the box is visible before the second
    ''' pick.
    ''' </summary>
    Public Sub Area2Point()
        SetCommandHelp(ActEdt, "")
        ' A LUNITS value of 4 selects the branch below that formats sizes as architectural and
        ' converts square inches to square feet. Any other value prints plain numbers with no unit
        ' conversion.
        Dim LinearUnits As Integer = Core.Application.GetSystemVariable("LUNITS")
        Dim optFirst As New PromptPointOptions(vbCrLf & "DS> First Corner):")
        Dim resFirst As PromptPointResult = ActEdt.GetPoint(optFirst)
        If resFirst.Status = PromptStatus.OK Then
            Dim optOther As New PromptCornerOptions(vbCrLf & "DS> Other Corner): ", resFirst.Value)
            Dim resOther As PromptPointResult = ActEdt.GetCorner(optOther)
            If resOther.Status = PromptStatus.OK Then
                ' Extents3d keeps the minimum and maximum of the points added, so the corners can
                ' be picked in either order. Picking (10,5) then (2,1) gives the same 8 by 4 box
                ' as the reverse.
                Dim BoxExt As New Extents3d
                BoxExt.AddPoint(resFirst.Value)
                BoxExt.AddPoint(resOther.Value)
                If LinearUnits = 4 Then
                    EchoString(ActEdt, "DS> Size= " & Converter.DistanceToString(BoxExt.Width, DistanceUnitFormat.Architectural, 2) & " width, " & Converter.DistanceToString(BoxExt.Height, DistanceUnitFormat.Architectural, 2) & " height.", True)
                    ' Area2D is in square drawing units, here square inches. Dividing by 144
                    ' converts to square feet, so a 120 by 60 box reports 7200 square in. and 50
                    ' square ft.
                    EchoString(ActEdt, "DS> Area= " & BoxExt.Area2D.ToString("N2") & " square in. (" & BoxExt.Area2D.DivideBy(144.0).ToString("N3") & " square ft.)", True)
                Else
                    ' N2 and N3 use the current culture's group and decimal separators and ignore
                    ' the drawing's precision settings.
                    EchoString(ActEdt, "DS> Size= " & BoxExt.Width.ToString("N2") & " width, " & BoxExt.Height.ToString("N2") & " height.", True)
                    EchoString(ActEdt, "DS> Area= " & BoxExt.Area2D.ToString("N3"), True)
                End If
            End If
        End If
    End Sub

    '''''___________________Value_________________'''''
    Public Sub AreaDimensions()
        ' Asks for interior points and builds a fence through each one from the stored maximum
        ' height. The Height and Width keywords change those limits, and the new values are
        ' written to the registry.
        SetCommandHelp(ActEdt, "")
        ' ClassID and the two value names locate the stored height and width under the ToolPac
        ' key, so they carry over between runs. 150.0 is used while nothing has been stored yet.
        Const ClassID = "InqAreDim"
        Const MaxHeight = "MaxHgt"
        Const MaxWidth = "MaxWid"
        Dim AreaHgt As Double = RegGetValue("ToolPac", ClassID, MaxHeight, 150.0)
        Dim AreaWid As Double = RegGetValue("ToolPac", ClassID, MaxWidth, 150.0)
        Dim blnExit As Boolean = False
        ' Each pass reprints the current width and height, so a value changed through a keyword
        ' shows before the next pick.
        While Not blnExit
            EchoString(ActEdt, String.Format("DS> Width:{0}, Height:{1}", AreaWid.ToString("0.00"), AreaHgt.ToString("0.00")), True)
            Dim optPoint As New PromptPointOptions(vbCrLf & "DS> Interior Point:")
            optPoint.Keywords.Add("Height")
            optPoint.Keywords.Add("Width")
            ' AllowNone lets Enter return PromptStatus.None, which ends the loop below instead of
            ' being treated as a failed pick.
            optPoint.AllowNone = True
            Dim resPoint As PromptPointResult = ActEdt.GetPoint(optPoint)
            Select Case resPoint.Status
                Case PromptStatus.OK
                    ' North and South offset the pick by half the height each way. A height of 150
                    ' places the fence ends 75 units on either side of the interior point. The
                    ' east and west points are derived from half the width in the same manner.
                    Dim VecN As Point3d = resPoint.Value.North(AreaHgt.MultiplyBy(0.5))
                    Dim VecS As Point3d = resPoint.Value.South(AreaHgt.MultiplyBy(0.5))
                    Dim VecW As Point3d = resPoint.Value.West(AreaWid.MultiplyBy(0.5))
                    Dim VecE As Point3d = resPoint.Value.East(AreaWid.MultiplyBy(0.5))
                    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim FenceIDs As New Dictionary(Of Point3d, ObjectId)
                        ' FencePoints returns a dictionary keyed by Point3d for the entities the
                        ' fence crosses. The type list limits it to arcs, lines, multilines and
                        ' polylines, and the result replaces the empty dictionary created above.
                        FenceIDs = ActEdt.FencePoints(VecS, VecN, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")
                        For Each KVP In FenceIDs
                        Next
                        Trans.Commit()
                    End Using
                ' Keywords arrive as PromptStatus.Keyword with the keyword's text in StringResult.
                ' The text is matched exactly against the names added to the prompt.
                Case PromptStatus.Keyword
                    Select Case resPoint.StringResult
                        Case "Height"
                            Dim optMaxHgt As New PromptDoubleOptions(vbCrLf & "DS> Maximum Height:")
                            ' The current value is offered as the default, so pressing Enter at
                            ' this prompt keeps it.
                            optMaxHgt.DefaultValue = AreaHgt
                            Dim resMaxHgt As PromptDoubleResult = ActEdt.GetDouble(optMaxHgt)
                            ' Only an OK result updates the in-memory height and the registry
                            ' together. Cancelling the inner prompt keeps the old value and
                            ' returns to the point prompt.
                            If resMaxHgt.Status = PromptStatus.OK Then
                                AreaHgt = resMaxHgt.Value
                                RegPutValue("ToolPac", ClassID, MaxHeight, resMaxHgt.Value)
                            End If
                        Case "Width"
                            Dim optMaxWid As New PromptDoubleOptions(vbCrLf & "DS> Maximum Width:")
                            optMaxWid.DefaultValue = AreaWid
                            Dim resMaxWid As PromptDoubleResult = ActEdt.GetDouble(optMaxWid)
                            If resMaxWid.Status = PromptStatus.OK Then
                                AreaWid = resMaxWid.Value
                                RegPutValue("ToolPac", ClassID, MaxWidth, resMaxWid.Value)
                            End If
                    End Select
                ' Escape and Enter both end the command. The last stored width and height stay in
                ' the registry for the next run.
                Case PromptStatus.Cancel
                    blnExit = True
                Case PromptStatus.None
                    blnExit = True
            End Select
        End While
    End Sub

    '''''___________________Selection_________________'''''
    Public Sub ClosestTo()
        ' Measures, for each selected block reference, the distance from its insertion point to a
        ' picked curve. Rows are listed only for inserts carrying the chosen attribute tag, and
        ' the nearest insert is marked with temporary graphics.
        SetCommandHelp(ActEdt, "")
        Dim PickCurveOpts As New PromptEntityOptions(vbCrLf & "DS> Select linear object to project to:")
        PickCurveOpts.SetRejectMessage(vbCrLf & "Select only linear objects !!!")
        Dim PickCurveRes As PromptEntityResult = ActEdt.GetEntity(PickCurveOpts)
        If PickCurveRes.Status = PromptStatus.OK Then
            Dim aFilterList As New List(Of TypedValue)
            ' Filtering on the DXF start code INSERT restricts the selection to block references.
            ' That is what lets the GetObject results below be assigned to BlockReference.
            aFilterList.Add(New TypedValue(DxfCode.Start, "INSERT"))
            ActEdt.WriteMessage(vbLf & "DS> Select Inserts ...")
            Dim BlockFilter As SelectionFilter = New SelectionFilter(aFilterList.ToArray)
            Dim BlockSelect As PromptSelectionResult = ActEdt.GetSelection(BlockFilter)
            If BlockSelect.Status = PromptStatus.OK Then
                Dim AttributeNames As New List(Of String)
                ' The IDs are copied into a list because two separate transactions walk the same
                ' inserts: the first collects tag names, the second measures.
                Dim BlockIds As New List(Of ObjectId)(BlockSelect.Value.GetObjectIds)
                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim IDStart As ObjectId = PickCurveRes.ObjectId
                    ' ObjectId.GetObject opens through the database's top transaction, so these
                    ' calls depend on the surrounding Using block. If the picked entity fails
                    ' IsLinear, no tag names are collected.
                    If CType(IDStart.GetObject(OpenMode.ForRead), Entity).IsLinear Then
                        For Each ThisInsert As ObjectId In BlockIds
                            Dim BRef As BlockReference = ThisInsert.GetObject(OpenMode.ForRead)
                            Dim SetAtt As Dictionary(Of String, String) = BRef.GetAttributes
                            For Each SetItem In SetAtt
                                ' Tags from every insert are merged through CheckAdd, so a
                                ' selection mixing different blocks offers the tags of all of
                                ' them.
                                AttributeNames.CheckAdd(SetItem.Key)
                            Next
                        Next
                    Else
                        EchoString(ActEdt, "DS> Select Object Was Not Linear !!!", True)
                    End If
                    Trans.Commit()
                End Using
                Dim AttributeName = ""
                ' With exactly one tag across the selection, the user is not asked. Otherwise
                ' SelectItem offers every collected tag, and its answer is checked with IsValid
                ' before anything is measured.
                If AttributeNames.Count = 1 Then
                    AttributeName = AttributeNames.Item(0)
                Else
                    AttributeName = GenSelectMod.SelectItem("Select ID Tag Name", AttributeNames.ToDictionary(""), False)
                End If
                If AttributeName.IsValid Then
                    ' Display Results
                    Using DataGrid As New DataGridView
                        DataGrid.AllowUserToAddRows = False
                        DataGrid.RowHeadersVisible = False
                        DataGrid.Columns.Add("COL001", "ID")
                        DataGrid.Columns.Add("COL002", "Distance")
                        DataGrid.Columns.Add("COL003", "X-Value")
                        DataGrid.Columns.Add("COL004", "Y-Value")
                        DataGrid.Columns.Add("COL005", "Z-Value")
                        ' FuzzFactor starts at Double.MaxValue, so the first insert always becomes
                        ' the current nearest. After that it holds the smallest distance seen,
                        ' over all inserts whether or not they carry the chosen tag.
                        Dim FuzzFactor = Double.MaxValue
                        ' Decimals supplies the digit count for a fixed-point format string. For
                        ' example, 3 gives F3, which prints 12.3456 as 12.346.
                        Dim FormatString As String = "F" & Decimals(ActEdt)
                        Dim CloneStart, CloneEnd As Point3d
                        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                            Dim IDStart As ObjectId = PickCurveRes.ObjectId
                            Dim CurveObject As Curve = IDStart.GetObject(OpenMode.ForRead)
                            For Each ThisInsert As ObjectId In BlockIds
                                Dim BRef As BlockReference = ThisInsert.GetObject(OpenMode.ForRead)
                                Dim SetAtt As Dictionary(Of String, String) = BRef.GetAttributes
                                ' Passing True extends the curve, so an insert lying past the end
                                ' of a line is measured to the line's extension rather than to its
                                ' endpoint.
                                Dim PointClosest As Point3d = CurveObject.GetClosestPointTo(BRef.Position, True)
                                Dim DistanceTo As Double = BRef.Position.DistanceTo(PointClosest, False)
                                ' Only a strictly smaller distance replaces the current nearest,
                                ' so on a tie the insert that comes first in selection order is
                                ' kept for the marker.
                                If DistanceTo < FuzzFactor Then
                                    CloneStart = BRef.Position
                                    CloneEnd = PointClosest
                                    FuzzFactor = DistanceTo
                                End If
                                ' Inserts without the chosen tag still take part in the nearest
                                ' search above, but they get no row in the grid.
                                If SetAtt.ContainsKey(AttributeName) Then
                                    DataGrid.Rows.Add(SetAtt.Item(AttributeName), DistanceTo.ToString(FormatString),
                                                      BRef.Position.X.ToString(FormatString),
                                                      BRef.Position.Y.ToString(FormatString),
                                                      BRef.Position.Z.ToString(FormatString)
                                                      )
                                End If
                            Next
                            Trans.Commit()
                        End Using
                        ' Rows are ordered on the first column, the ID taken from the attribute
                        ' value, before the grid is shown.
                        DataGrid.Sort(0, "A")
                        ' The marker line and dots are drawn before the grid appears and cleared
                        ' only after PromptOutput returns, so they are on screen while the results
                        ' are shown.
                        DrawLine(ActEdt, CloneStart, CloneEnd, 7)
                        DrawDot(ActEdt, CloneStart, 5)
                        DrawDot(ActEdt, CloneEnd, 5)
                        DataGrid.PromptOutput()
                        DrawClear(ActEdt)
                    End Using
                End If
            End If
        End If
    End Sub

    Public Sub CollectPoints()
        SetCommandHelp(ActEdt, "")
        ' PointList maps each sequential number to its picked point. Numbers only increase during
        ' a run, so keys never repeat.
        Dim PointList As New Dictionary(Of Integer, Point3d)
        Dim optBegin As New PromptIntegerOptions(vbCrLf & "DS> Begin Number:")
        ' The starting number defaults to 1. Starting at 10 and picking three points numbers them
        ' 10, 11 and 12.
        optBegin.DefaultValue = 1
        Dim resBegin As PromptIntegerResult = ActEdt.GetInteger(optBegin)
        If resBegin.Status = PromptStatus.OK Then
            Dim blnExit As Boolean = False
            Dim MarkerIDs As New List(Of ObjectId)
            Dim PointNum As Integer = resBegin.Value
            While Not blnExit
                ' The prompt shows the number the next point will receive.
                Dim optPoint As New PromptPointOptions(vbCrLf & "DS> Point (" & PointNum.ToString & ") Location:")
                optPoint.AllowNone = True
                Dim resPoint As PromptPointResult = ActEdt.GetPoint(optPoint)
                Select Case resPoint.Status
                    Case PromptStatus.OK
                        Dim MarkerID As ObjectId = ObjectId.Null
                        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                            ' Each marker is added and committed in its own transaction, so it
                            ' appears right after its pick. Its ID is kept in case the run is
                            ' cancelled later.
                            MarkerID = GeoMarker.Add(New GeoMarker.MarkerData With {.InsPnt = resPoint.Value, .TxtStr = PointNum.ToString, .NotStr = ""})
                            Trans.Commit()
                        End Using
                        MarkerIDs.Add(MarkerID)
                        PointList.Add(PointNum, resPoint.Value)
                        PointNum += 1
                    ' Escape undoes the whole run. Every marker placed so far is erased and the
                    ' list is cleared, so no report follows.
                    Case PromptStatus.Cancel
                        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                            ActDbs.ObjectErase(MarkerIDs)
                            Trans.Commit()
                            PointList.Clear()
                        End Using
                        blnExit = True
                    ' Enter ends the run and keeps the markers, and the collected points are
                    ' listed below.
                    Case PromptStatus.None
                        blnExit = True
                End Select
            End While
        End If
        ' This check is also reached when the begin-number prompt was not answered with OK. The
        ' list is then empty and no grid is shown.
        If PointList.Count > 0 Then
            Using DataGrid As New DataGridView
                DataGrid.AllowUserToAddRows = False
                DataGrid.RowHeadersVisible = False
                DataGrid.Columns.Add("COL001", "ID")
                DataGrid.Columns.Add("COL002", "X-Value")
                DataGrid.Columns.Add("COL003", "Y-Value")
                DataGrid.Columns.Add("COL004", "Z-Value")
                Dim FormatString As String = "F" & Decimals(ActEdt)
                For Each KVP In PointList
                    DataGrid.Rows.Add(KVP.Key, KVP.Value.X.ToString(FormatString), KVP.Value.Y.ToString(FormatString), KVP.Value.Z.ToString(FormatString))
                Next
                DataGrid.PromptOutput()
            End Using
        End If
    End Sub

    Public Sub CoordPrecision()
        SetCommandHelp(ActEdt, "")
        Dim optPoint As New PromptPointOptions(vbCrLf & "DS> Point to Indentify:")
        Dim resPoint As PromptPointResult = ActEdt.GetPoint(optPoint)
        If resPoint.Status = PromptStatus.OK Then
            ' F16 prints 16 fixed decimals for each ordinate, independent of the Decimals setting
            ' the other commands use, to show the stored coordinate at full length.
            Dim Msg As String = "DS>"
            Msg = Msg & " X: " & resPoint.Value.X.ToString("F16")
            Msg = Msg & " Y: " & resPoint.Value.Y.ToString("F16")
            Msg = Msg & " Z: " & resPoint.Value.Z.ToString("F16")
            EchoString(ActEdt, Msg, True)
        End If
    End Sub

    Public Sub CountBylayer()
        SetCommandHelp(ActEdt, "")
        ' Lists, for each layer, every entity type found in model space and how many entities of
        ' that type sit on that layer.
        Using DataGrid As New DataGridView
            DataGrid.AllowUserToAddRows = False
            DataGrid.RowHeadersVisible = False
            DataGrid.Columns.Add("COL001", "Layer")
            DataGrid.Columns.Add("COL002", "Type")
            DataGrid.Columns.Add("COL003", "Count")
            Dim StartTime As Date = Now
            EchoString(ActEdt, "DS> Scanning Model Space ... ", False)
            ' DoEvents processes pending window messages, so the first echo can appear before the
            ' scan, which may take a while on large drawings.
            DoEvents()
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim LayTblID As ObjectId = ActDbs.LayerTableId
                Dim LayTbl As LayerTable = LayTblID.GetObject(OpenMode.ForRead)
                ' A SortedDictionary keyed by layer name puts the grid rows in layer-name order.
                ' Layer names are unique in the layer table, so Add never meets a duplicate key.
                Dim LayerIDs As New SortedDictionary(Of String, ObjectId)
                For Each LayID As ObjectId In LayTbl
                    Dim LayRec As LayerTableRecord = Trans.GetObject(LayID, OpenMode.ForRead)
                    LayerIDs.Add(LayRec.Name, LayID)
                Next
                Dim ModSpc As BlockTableRecord = ActDbs.ModelSpace(OpenMode.ForWrite)
                ' Model space is walked once per layer, so the work grows with layers times
                ' entities: 40 layers over 10,000 entities means 400,000 entity opens. A layer
                ' with no model-space entities produces no rows.
                For Each LayKVP In LayerIDs
                    Dim TypeCounts As New SortedDictionary(Of String, Integer)
                    For Each EntID As ObjectId In ModSpc
                        Dim Ent As Entity = EntID.GetObject(OpenMode.ForRead)
                        If Ent.LayerId = LayKVP.Value Then
                            ' The entity's class name, passed through SplitLast, is the type key.
                            ' The per-layer SortedDictionary lists types alphabetically within
                            ' each layer.
                            Dim EntType As String = Ent.GetType.Name.SplitLast("")
                            If TypeCounts.ContainsKey(EntType) Then
                                TypeCounts.Item(EntType) += 1
                            Else
                                TypeCounts.Add(EntType, 1)
                            End If
                        End If
                    Next
                    For Each TypeKVP In TypeCounts
                        DataGrid.Rows.Add(LayKVP.Key, TypeKVP.Key, TypeKVP.Value)
                    Next
                Next
                Trans.Commit()
            End Using
            ' The elapsed time reuses the first message's text with the seconds appended, so the
            ' two echoes read as start and finish of the same scan.
            EchoString(ActEdt, "DS> Scanning Model Space ... " & Now.Subtract(StartTime).TotalSeconds.ToString("0.0000 Seconds"), True)
            DoEvents()
            ' An empty grid means no model-space entity matched any layer, and a message is echoed
            ' instead of showing an empty grid.
            If DataGrid.RowCount > 0 Then
                DataGrid.PromptOutput()
            Else
                EchoString(ActEdt, "DS> Error: No Qualifying Items Found !!!", True)
            End If
        End Using
    End Sub

    Public Sub Dist2Point()
        SetCommandHelp(ActEdt, "")
        Dim LinearUnits As Integer = Core.Application.GetSystemVariable("LUNITS")
        ' Reports horizontal, vertical and slope distances between two points. The second prompt
        ' rubber-bands from the first through UseBasePoint and BasePoint.
        Dim optFrom As New PromptPointOptions(vbCrLf & "DS> From Point:")
        Dim resFrom As PromptPointResult = ActEdt.GetPoint(optFrom)
        If resFrom.Status = PromptStatus.OK Then
            Dim optTo As New PromptPointOptions(vbCrLf & "DS> To Point:")
            optTo.UseBasePoint = True
            optTo.BasePoint = resFrom.Value
            Dim resTo As PromptPointResult = ActEdt.GetPoint(optTo)
            If resTo.Status = PromptStatus.OK Then
                Dim DistHorz As Double = resFrom.Value.DistanceTo(resTo.Value, False)
                ' DistVert is signed as To minus From. Going from Z 10 to Z 4 gives -6, so a
                ' negative value means the second point is lower.
                Dim DistVert As Double = resTo.Value.Z.Subtract(resFrom.Value.Z)
                ' The one-argument DistanceTo is AutoCAD's own 3D distance, so the slope includes
                ' the Z difference. For example, 3 across and 4 up gives 5.
                Dim DistSlope As Double = resFrom.Value.DistanceTo(resTo.Value)
                ' Architectural formatting already reads drawing units as inches, so the
                ' distances are formatted unscaled.
                Dim UnitFactor As Double = 1.0
                ' DistanceToString called with only a value formats with the drawing's current
                ' unit format and precision.
                EchoString(ActEdt, "DS> Horz: " & Converter.DistanceToString(DistHorz.DivideBy(UnitFactor)), True)
                EchoString(ActEdt, "DS> Vert: " & Converter.DistanceToString(DistVert.DivideBy(UnitFactor)), True)
                EchoString(ActEdt, "DS> Slope: " & Converter.DistanceToString(DistSlope.DivideBy(UnitFactor)), True)
            End If
        End If
    End Sub

    Public Sub DistCalculator()
        SetCommandHelp(ActEdt, "")
        ' CalcMode is the label shown in the prompt, and CalcSign is the factor applied to every
        ' measured amount. They change together: Add with +1, Subtract with -1.
        Dim CalcMode As String = "Add"
        ' RunningTotal persists across passes and changes only when a sub-measurement completes. A
        ' cancelled or rejected one leaves it as it was.
        Dim RunningTotal As Double = 0.0
        Dim CalcSign As Double = 1.0
        Dim blnExit As Boolean = False
        Dim FormatString As String = "F" & Decimals(ActEdt)
        While Not blnExit
            EchoString(ActEdt, "DS> Running Distance Value: " & RunningTotal.ToString(FormatString), True)
            Dim optKeys As New PromptKeywordOptions(vbCrLf & "DS> (" & CalcMode & "):")
            ' Only the opposite mode is offered as a keyword, so Add mode shows Subtract and the
            ' reverse. The current mode appears in the prompt text itself.
            optKeys.Keywords.Add(IIf(CalcMode = "Add", "Subtract", "Add"))
            optKeys.Keywords.Add("Between")
            optKeys.Keywords.Add("Fragment")
            optKeys.Keywords.Add("Objects")
            optKeys.Keywords.Add("Points")
            optKeys.Keywords.Add("Radial")
            optKeys.Keywords.Add("Value")
            optKeys.Keywords.Add("eXit")
            ' eXit is the default, so pressing Enter here ends the calculator. The capital X makes
            ' X its shortcut letter.
            optKeys.Keywords.Default = "eXit"
            Dim resKeys As PromptResult = ActEdt.GetKeywords(optKeys)
            ' With a default keyword set, Enter comes back as OK with the default in StringResult,
            ' which is why both OK and Keyword are accepted. Escape or any other status ends the
            ' loop.
            If resKeys.Status = PromptStatus.OK Or resKeys.Status = PromptStatus.Keyword Then
                Select Case resKeys.StringResult
                    Case "Add"
                        CalcMode = resKeys.StringResult
                        CalcSign = 1.0
                    Case "Between"
                        Dim optObject As New PromptEntityOptions(vbCrLf & "DS> Select Object to Measure:")
                        optObject.SetRejectMessage(vbCrLf & "Select only linear objects !!!")
                        Dim resObject As PromptEntityResult = ActEdt.GetEntity(optObject)
                        If resObject.Status = PromptStatus.OK Then
                            Dim OsMode As Integer = Core.Application.GetSystemVariable("OSMODE")
                            ' The current OSMODE is saved before a fixed snap mode is forced for
                            ' the two on-object picks. The Finally block restores the saved value
                            ' even when a measurement throws.
                            Core.Application.SetSystemVariable("OSMODE", 544)
                            Try
                            Dim optFirst As New PromptPointOptions(vbCrLf & "DS> Pick 1st Point on Object:")
                            Dim resFirst As PromptPointResult = ActEdt.GetPoint(optFirst)
                            If resFirst.Status = PromptStatus.OK Then
                                Dim optSecond As New PromptPointOptions(vbCrLf & "DS> Pick 2nd Point on Object:")
                                Dim resSecond As PromptPointResult = ActEdt.GetPoint(optSecond)
                                If resSecond.Status = PromptStatus.OK Then
                                    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                                        Dim ObjID As ObjectId = resObject.ObjectId
                                        Dim Ent As Entity = ObjID.GetObject(OpenMode.ForRead)
                                        If Ent.IsLinear Then
                                            Dim CurveObject As Curve = Ent
                                            ' Distances come from curve parameters, so they follow
                                            ' arcs and bends rather than the straight chord
                                            ' between picks. The absolute difference makes pick
                                            ' order irrelevant: points 3.0 and 10.5 along the
                                            ' curve give 7.5 either way.
                                            Dim ParamFirst As Double = CurveObject.GetParameterAtPoint(resFirst.Value)
                                            Dim ParamSecond As Double = CurveObject.GetParameterAtPoint(resSecond.Value)
                                            Dim DistFirst As Double = CurveObject.GetDistanceAtParameter(ParamFirst)
                                            Dim DistBetween As Double = Math.Abs(CurveObject.GetDistanceAtParameter(ParamSecond).Subtract(DistFirst))
                                            EchoString(ActEdt, "DS> Distance Along Object: " & DistBetween.ToString(FormatString), True)
                                            ' The sign is applied here, so in Subtract mode a 7.5
                                            ' measurement lowers the total by 7.5.
                                            RunningTotal += DistBetween * CalcSign
                                        End If
                                        Trans.Commit()
                                    End Using
                                End If
                            End If
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                ' GetParameterAtPoint throws an AutoCAD runtime exception when a
                                ' pick does not lie on the curve. The error is reported and the
                                ' total is left unchanged.
                                EchoString(ActEdt, "DS> Picked Point Is Not On Object !!!", True)
                            Finally
                                Core.Application.SetSystemVariable("OSMODE", OsMode)
                            End Try
                        End If
                    Case "Fragment"
                        Dim SegFilterList As New List(Of TypedValue)
                        SegFilterList.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
                        Dim optSegment As New PromptEntityOptions(vbLf & "DS> Select Polyline Segment to " & CalcMode & ":")
                        optSegment.SetRejectMessage(vbCrLf & "Select only polylines !!!")
                        ' SetRejectMessage must be set before AddAllowedClass, which otherwise
                        ' throws. Polyline here is the lightweight polyline class, and True also
                        ' admits classes derived from it.
                        optSegment.AddAllowedClass(GetType(Polyline), True)
                        Dim resSegment As PromptEntityResult = ActEdt.GetEntity(optSegment)
                        If resSegment.Status = PromptStatus.OK Then
                            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                                Dim ObjID As ObjectId = resSegment.ObjectId
                                Dim PLine As Polyline = ObjID.GetObject(OpenMode.ForWrite)
                                ' The pick is first pulled onto the polyline so
                                ' GetParameterAtPoint receives a point lying on it. A lightweight
                                ' polyline's parameter runs from i at vertex i to i+1 at the next
                                ' vertex, so ToInteger turns it into the segment index.
                                Dim PointClosest As Point3d = PLine.GetClosestPointTo(resSegment.PickedPoint, False)
                                Dim SegIndex As Integer = PLine.GetParameterAtPoint(PointClosest).ToInteger
                                Dim SegType As SegmentType = PLine.GetSegmentType(SegIndex)
                                ' Only line and arc segments add to the total. Other segment
                                ' types, such as coincident or point segments, fall through with
                                ' no message and no change.
                                Select Case SegType
                                    Case SegmentType.Line
                                        Dim LineSeg As LineSegment2d = PLine.GetLineSegment2dAt(SegIndex)
                                        EchoString(ActEdt, vbLf & "DS> Line Segment Length: " & LineSeg.Length.ToString(FormatString), True)
                                        RunningTotal += LineSeg.Length * CalcSign
                                    Case SegmentType.Arc
                                        Dim ArcSeg As CircularArc2d = PLine.GetArcSegment2dAt(SegIndex)
                                        EchoString(ActEdt, vbLf & "DS> Arc Segment Length: " & ArcSeg.ArcLength.ToString(FormatString), True)
                                        RunningTotal += ArcSeg.ArcLength * CalcSign
                                End Select
                                Trans.Commit()
                            End Using
                        End If
                    Case "Objects"
                        EchoString(ActEdt, "DS> Select Objects to " & CalcMode & "...", True)
                        Dim ObjFilterList As New List(Of TypedValue)
                        ' The wildcard filter accepts every entity type. Linearity is checked
                        ' afterwards so a mixed selection can be reported as a whole.
                        ObjFilterList.Add(New TypedValue(DxfCode.Start, "*"))
                        Dim ObjFilter As New SelectionFilter(ObjFilterList.ToArray)
                        Dim resSelect As PromptSelectionResult = ActEdt.GetSelection(ObjFilter)
                        If resSelect.Status = PromptStatus.OK Then
                            Dim LinearCount As Integer = 0
                            Dim SumLength As Double = 0.0
                            Dim ObjIDs As New List(Of ObjectId)(resSelect.Value.GetObjectIds)
                            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                                For Each ObjID As ObjectId In ObjIDs
                                    Dim Ent As Entity = ObjID.GetObject(OpenMode.ForRead)
                                    ' An entity counts only when it is both IsLinear and IsPlanar,
                                    ' and Length2D then supplies its length.
                                    If Ent.IsLinear AndAlso Ent.IsPlanar Then
                                        SumLength += CType(Ent, Curve).Length2D
                                        LinearCount += 1
                                    End If
                                Next
                                Trans.Commit()
                            End Using
                            ' The sum is applied all or nothing. With three objects selected and
                            ' two qualifying, LinearCount is 2 against 3, and the total stays
                            ' unchanged.
                            If LinearCount = ObjIDs.Count Then
                                EchoString(ActEdt, "DS> Sum of Object Distances: " & SumLength.ToString(FormatString), True)
                                RunningTotal += SumLength * CalcSign
                            Else
                                MsgBox("One or more objects was not linear or planar," & vbCrLf & "the current total was not changed !!!", MsgBoxStyle.Exclamation, "ToolPac")
                            End If
                        End If
                    Case "Points"
                        Dim SumPicked As Double = 0.0
                        Dim optFirst As New PromptPointOptions(vbCrLf & "DS> Pick 1st Point:")
                        Dim resFirst As PromptPointResult = ActEdt.GetPoint(optFirst)
                        If resFirst.Status = PromptStatus.OK Then
                            Dim blnDone As Boolean = False
                            ' The first pick gets a temporary triangle and each leg a temporary
                            ' line. DrawClear removes them all after the sum is handled.
                            DrawTriangle(ActEdt, resFirst.Value, 5)
                            Dim LastPoint As Point3d = resFirst.Value
                            While Not blnDone
                                Dim optNext As New PromptPointOptions(vbCrLf & "DS> Pick Next Point:")
                                optNext.UseBasePoint = True
                                ' Each leg rubber-bands from the previous point, so the sum is a
                                ' chained path length. Picks at (0,0), (3,4) and (3,10) add 5 and
                                ' 6 for a total of 11.
                                optNext.BasePoint = LastPoint
                                optNext.AllowNone = True
                                Dim resNext As PromptPointResult = ActEdt.GetPoint(optNext)
                                Select Case resNext.Status
                                    Case PromptStatus.OK
                                        DrawLine(ActEdt, LastPoint, resNext.Value, 7)
                                        SumPicked += LastPoint.DistanceTo(resNext.Value, False)
                                        LastPoint = resNext.Value
                                    ' Escape discards the whole chain by zeroing the sum.
                                    Case PromptStatus.Cancel
                                        SumPicked = 0.0
                                        blnDone = True
                                    ' Enter, or any status other than OK and Cancel, ends the
                                    ' chain and keeps the sum built so far.
                                    Case Else
                                        blnDone = True
                                End Select
                            End While
                        End If
                        ' A zero sum covers both a discarded chain and a chain with no legs, and
                        ' neither changes the total.
                        If SumPicked > 0.0 Then
                            EchoString(ActEdt, "DS> Sum of Picked Distances: " & SumPicked.ToString(FormatString), True)
                            RunningTotal += SumPicked * CalcSign
                        Else
                            MsgBox("One or more objects was not linear or planar," & vbCrLf & "the current total was not changed !!!", MsgBoxStyle.Exclamation, "ToolPac")
                        End If
                        DrawClear(ActEdt)
                    Case "Radial"
                        Dim SumRadial As Double = 0.0
                        Dim optHub As New PromptPointOptions(vbCrLf & "DS> Pick Hub Point:")
                        Dim resHub As PromptPointResult = ActEdt.GetPoint(optHub)
                        If resHub.Status = PromptStatus.OK Then
                            Dim blnDone As Boolean = False
                            While Not blnDone
                                Dim optNext As New PromptPointOptions(vbCrLf & "DS> Pick Next Point:")
                                optNext.UseBasePoint = True
                                ' Every pick is measured from the hub, not from the previous pick.
                                ' Picks 5 and 7 units from the hub add up to 12.
                                optNext.BasePoint = resHub.Value
                                optNext.AllowNone = True
                                Dim resNext As PromptPointResult = ActEdt.GetPoint(optNext)
                                Select Case resNext.Status
                                    Case PromptStatus.OK
                                        SumRadial += resHub.Value.DistanceTo(resNext.Value, False)
                                    Case PromptStatus.Cancel
                                        ' As with Points, Escape throws away every radial distance
                                        ' picked in this round.
                                        SumRadial = 0.0
                                        blnDone = True
                                    Case Else
                                        blnDone = True
                                End Select
                            End While
                        End If
                        If SumRadial > 0.0 Then
                            EchoString(ActEdt, "DS> Sum of Picked Distances: " & SumRadial.ToString(FormatString), True)
                            RunningTotal += SumRadial * CalcSign
                        Else
                            MsgBox("One or more objects was not linear or planar," & vbCrLf & "the current total was not changed !!!", MsgBoxStyle.Exclamation, "ToolPac")
                        End If
                    Case "Value"
                        ' This only reprints the value; the total is also printed at the top of
                        ' every pass.
                        EchoString(ActEdt, "DS> Current Value: " & RunningTotal.ToString(FormatString), True)
                    Case "eXit"
                        blnExit = True
                    Case "Subtract"
                        CalcMode = resKeys.StringResult
                        CalcSign = -1.0
                End Select
            Else
                blnExit = True
            End If
        End While
    End Sub

    Public Sub DistOnObject()
        ' Standalone form of the calculator's Between measurement: the distance along a picked
        ' curve between two picked points, with the same OSMODE save and restore. There is no
        ' Catch here, so an exception from a pick off the curve leaves the command after Finally
        ' restores OSMODE.
        Dim optObject As New PromptEntityOptions(vbCrLf & "DS> Select Object to Measure:")
        optObject.SetRejectMessage(vbCrLf & "Select only linear objects !!!")
        Dim resObject As PromptEntityResult = ActEdt.GetEntity(optObject)
        If resObject.Status = PromptStatus.OK Then
            Dim OsMode As Integer = Core.Application.GetSystemVariable("OSMODE")
            Core.Application.SetSystemVariable("OSMODE", 544)
            Try
            Dim optFirst As New PromptPointOptions(vbCrLf & "DS> Pick 1st Point on Object:")
            Dim resFirst As PromptPointResult = ActEdt.GetPoint(optFirst)
            If resFirst.Status = PromptStatus.OK Then
                Dim optSecond As New PromptPointOptions(vbCrLf & "DS> Pick 2nd Point on Object:")
                Dim resSecond As PromptPointResult = ActEdt.GetPoint(optSecond)
                If resSecond.Status = PromptStatus.OK Then
                    Dim FormatString As String = "F" & Decimals(ActEdt)
                    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim Ent As Entity = resObject.ObjectId.GetObject(OpenMode.ForRead)
                        ' The entity prompt has no allowed-class limit, so a non-curve entity can
                        ' be picked. It is passed over by this IsLinear test with no output.
                        If Ent.IsLinear Then
                            Dim CurveObject As Curve = Ent
                            Dim ParamFirst As Double = CurveObject.GetParameterAtPoint(resFirst.Value)
                            Dim ParamSecond As Double = CurveObject.GetParameterAtPoint(resSecond.Value)
                            Dim DistFirst As Double = CurveObject.GetDistanceAtParameter(ParamFirst)
                            Dim DistBetween As Double = Math.Abs(CurveObject.GetDistanceAtParameter(ParamSecond).Subtract(DistFirst))
                            EchoString(ActEdt, vbLf & "DS> Distance Between Points: " & DistBetween.ToString(FormatString), True)
                        End If
                        Trans.Commit()
                    End Using
                End If
            End If
            Finally
                Core.Application.SetSystemVariable("OSMODE", OsMode)
            End Try
        End If
    End Sub

    Public Sub DistPrecision()
        SetCommandHelp(ActEdt, "")
        Dim optFrom As New PromptPointOptions(vbCrLf & "DS> From Point:")
        Dim resFrom As PromptPointResult = ActEdt.GetPoint(optFrom)
        If resFrom.Status = PromptStatus.OK Then
            Dim optTo As New PromptPointOptions(vbCrLf & "DS> To Point:")
            optTo.UseBasePoint = True
            optTo.BasePoint = resFrom.Value
            Dim resTo As PromptPointResult = ActEdt.GetPoint(optTo)
            If resTo.Status = PromptStatus.OK Then
                ' The Decimal format with precision 16 shows the distance to 16 places, whatever
                ' the drawing's unit settings are.
                Dim Distance As Double = resFrom.Value.DistanceTo(resTo.Value, False)
                EchoString(ActEdt, "DS> Distance: " & Converter.DistanceToString(Distance, DistanceUnitFormat.Decimal, 16), True)
            End If
        End If
    End Sub

    Public Sub ClosestObject()
        SetCommandHelp(ActEdt, "")
        ' Finds the selected curve nearest a picked point and draws the connection. It then stores
        ' the nearest point in LASTPOINT, so a following command can start from it with @.
        Dim optPoint As New PromptPointOptions(vbCrLf & "DS> Pick point to measure from:")
        Dim resPoint As PromptPointResult = ActEdt.GetPoint(optPoint)
        If resPoint.Status = PromptStatus.OK Then
            Dim aFilterList As New List(Of TypedValue)
            aFilterList.Add(New TypedValue(DxfCode.Start, "*"))
            EchoString(ActEdt, "DS> Select linear objects to evaluate ...", True)
            Dim aFilter As New SelectionFilter(aFilterList.ToArray)
            Dim resSelect As PromptSelectionResult = ActEdt.GetSelection(aFilter)
            If resSelect.Status = PromptStatus.OK Then
                Dim PointClosest As Point3d = Nothing
                ' DistClosest starts at Double.MaxValue, so the first linear entity always becomes
                ' the nearest. Later ones replace it only when strictly closer, so ties keep the
                ' earlier entity in selection order.
                Dim DistClosest As Double = Double.MaxValue
                Dim ObjIDs As New List(Of ObjectId)(resSelect.Value.GetObjectIds)
                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                    For Each ObjID As ObjectId In ObjIDs
                        Dim Ent As Entity = ObjID.GetObject(OpenMode.ForRead)
                        If Ent.IsLinear Then
                            ' False keeps the projection on the curve itself. ClosestTo, by
                            ' contrast, extends the curve.
                            Dim PointOn As Point3d = CType(Ent, Curve).GetClosestPointTo(resPoint.Value, False)
                            Dim DistanceTo As Double = resPoint.Value.DistanceTo(PointOn, False)
                            If DistanceTo < DistClosest Then
                                PointClosest = PointOn
                                DistClosest = DistanceTo
                            End If
                        End If
                    Next
                    Trans.Commit()
                End Using
                ' PointClosest keeps its Nothing default when no selected entity was linear. The
                ' IsValid test gates all drawing, the LASTPOINT update and the echo.
                If PointClosest.IsValid Then
                    Core.Application.SetSystemVariable("LASTPOINT", PointClosest)
                    DrawLine(ActEdt, resPoint.Value, PointClosest, 7)
                    DrawTriangle(ActEdt, resPoint.Value, 5)
                    DrawDot(ActEdt, PointClosest, 5)
                    Dim FormatString As String = "F" & Decimals(ActEdt)
                    EchoString(ActEdt, "DS> Closest Object: " & DistClosest.ToString(FormatString), True)
                    EchoString(ActEdt, "DS> LASTPOINT Variable Set to Location", True)
                End If
            End If
        End If
    End Sub

    Public Sub PntStaOffset()
        SetCommandHelp(ActEdt, "")
        ' Finds a point at a given distance along a picked object and a given perpendicular offset
        ' from it. Its coordinates are then typed into the command line, where they can answer a
        ' point prompt of a command already running.
        Dim ObjHandle As Long = 0
        Dim PickPoint As New GenTypeDef.PointXYZ
        Dim Distance, Offset As Double
        ' AndAlso chains the three prompts, so a failure at any of them skips the remaining
        ' prompts and the calculation.
        If AcdApp.PmtGetObject("Select Linear Object: ", ObjHandle, PickPoint, GenOther.ObjPointsStr(), "") AndAlso AcdApp.PmtGetReal("Distance: ", 0.0, Distance) AndAlso AcdApp.PmtGetReal("Offset: ", 0.0, Offset) Then
            Dim Distances As New List(Of Double)
            ' Two samples 0.001 apart fix the local direction at the station. For a distance of
            ' 100, points at 99.999 and 100 are requested.
            Distances.Add(Distance - 0.001)
            Distances.Add(Distance)
            Dim PointsAt As List(Of GenTypeDef.PointXYZ) = GenOther.ObjPointsAtDistX(ObjHandle, Distances)
            ' Item 1 is treated as the point at the requested distance and item 0 as the one just
            ' before it. The azimuth between them is the direction of travel used for the offset.
            Dim Azimuth As Double = GenMath.AzimuthX(PointsAt.Item(1), PointsAt.Item(0))
            ' The offset is laid off at the azimuth plus 270 degrees, at right angles to that
            ' direction. Positive and negative offsets therefore land on opposite sides of the
            ' object.
            Dim PointOff As GenTypeDef.PointXYZ = GenMath.PntPolarX(PointsAt.Item(1), Azimuth + 270.0, Offset)
            ' InvariantCulture keeps a period as the decimal separator, so the commas only
            ' separate X, Y and Z. The trailing carriage return submits the input.
            Dim CmdStr As String = PointOff.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & PointOff.Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & PointOff.Z.ToString(System.Globalization.CultureInfo.InvariantCulture) & vbCr
            ActEdt.SendCommand(CmdStr, False, True, True)
        End If
    End Sub

    Public Sub ProfileProps()
        SetCommandHelp(ActEdt, "")
        ' PropList maps each category property of Application.Preferences to the property names
        ' read from that category. The keys are passed to CallByName, so each must match a
        ' property name exactly.
        Dim PropList As New Dictionary(Of String, List(Of String))
        PropList.Add("Application", New List(Of String)({"Caption", "FullName", "Name", "Path", "Version"}))
        PropList.Add("Display", New List(Of String)({"AutoTrackingVecColor", "CursorSize", "DisplayLayoutTabs", "DisplayScrollBars", "DisplayScreenMenu", "DockedVisibleLines", "GraphicsWinLayoutBackgrndColor", "GraphicsWinModelBackgrndColor", "ImageFrameHighlight", "LayoutCreateViewport", "LayoutDisplayMargins", "LayoutDisplayPaper", "LayoutDisplayPaperShadow", "LayoutShowPlotSetup", "HistoryLines", "MaxAutoCADWindow", "ModelCrosshairColor", "ShowRasterImage", "TextFont", "TextFontSize", "TextFontStyle", "TextWinBackgrndColor", "TextWinTextColor", "TrueColorImages", "XRefFadeIntensity"}))
        PropList.Add("Drafting", New List(Of String)({"AlignmentPointAcquisition", "AutoSnapMarker", "AutoSnapMagnet", "AutoSnapTooltip", "AutoSnapAperture", "AutoSnapMarkerColor", "AutoSnapMarkerSize", "AutoTrackToolTip", "FullScreenTrackingVector", "PolarTrackingVector"}))
        PropList.Add("Files", New List(Of String)({"AltFontFile", "AltTabletMenuFile", "AutoSavePath", "ColorBookPath", "ConfigFile", "CustomDictionary", "DefaultInternetURL", "DriversPath", "FontFileMap", "HelpFilePath", "LogFilePath", "MainDictionary", "MenuFile", "ObjectARXPath", "PageSetupOverridesTemplateFile", "PlotLogFilePath", "PostScriptPrologFile", "PrintFile", "PrintSpoolExecutable", "PrintSpoolerPath", "PrinterConfigPath", "PrinterDescPath", "PrinterStyleSheetPath", "QNewTemplateFile", "SupportPath", "TempFilePath", "TempXrefPath", "TemplateDwgPath", "TextEditor", "TextureMapPath", "ToolPalettePath", "WorkspacePath"}))
        PropList.Add("OpenSave", New List(Of String)({"AutoAudit", "AutoSaveInterval", "CreateBackup", "DemandLoadARXApp", "FullCRCValidation", "IncrementalSavePercent", "LogFileOn", "MRUNumber", "ProxyImage", "SaveAsType", "SavePreviewThumbnail", "ShowProxyDialogBox", "TempFileExtension", "XRefDemandLoad"}))
        PropList.Add("Output", New List(Of String)({"AutomaticPlotLog", "ContinuousPlotLog", "DefaultOutputDevice", "DefaultPlotToFilePath", "DefaultPlotStyleForLayer", "DefaultPlotStyleForObjects", "OLEQuality", "PlotLegacy", "PlotPolicy", "PrinterPaperSizeAlert", "PrinterSpoolAlert", "UseLastPlotSettings"}))
        PropList.Add("Selection", New List(Of String)({"DisplayGrips", "DisplayGripsWithinBlocks", "GripColorSelected", "GripColorUnselected", "GripSize", "PickAdd", "PickAuto", "PickBoxSize", "PickDrag", "PickFirst", "PickGroup"}))
        PropList.Add("System", New List(Of String)({"BeepOnError", "DisplayOLEScale", "EnableStartupDialog", "LoadAcadLspInAllDocuments", "ShowWarningMessages", "StoreSQLIndex", "TablesReadOnly"}))
        PropList.Add("User", New List(Of String)({"ADCInsertUnitsDefaultSource", "ADCInsertUnitsDefaultTarget", "HyperlinkDisplayCursor", "HyperlinkDisplayTooltip", "KeyboardAccelerator", "KeyboardPriority", "SCMCommandMode", "SCMDefaultMode", "SCMEditMode", "SCMTimeMode", "SCMTimeValue", "ShortCutMenuDisplay"}))
        Using DataGrid As New DataGridView
            DataGrid.AllowUserToAddRows = False
            DataGrid.RowHeadersVisible = False
            DataGrid.Columns.Add("COL001", "Category")
            DataGrid.Columns.Add("COL003", "Field")
            DataGrid.Columns.Add("COL004", "Value")
            For Each KVP In PropList
                ' CallByName late-binds against the preferences object. Each category object is
                ' read once, then each listed property is read from it.
                Dim PrefObj As Object = CallByName(Application.Preferences, KVP.Key, CallType.Get)
                For Each PropName As String In KVP.Value
                    ' Each property read is guarded on its own, so a property that fails to read
                    ' or convert to a string only drops its row. The rest of the category still
                    ' reports.
                    Try
                        Dim PropValue As String = CallByName(PrefObj, PropName, CallType.Get)
                        DataGrid.Rows.Add(KVP.Key, PropName, PropValue)
                    Catch
                    End Try
                Next
            Next
            DataGrid.PromptOutput()
        End Using
    End Sub

    Public Sub RectangleList()
        SetCommandHelp(ActEdt, "")
        ' Reports centroid, area, perimeter, rotation and side lengths of selected four-vertex
        ' lightweight polylines whose opposite edges match. It can also number them in the drawing
        ' with MText.
        Dim aFilterList As New List(Of TypedValue)
        EchoString(ActEdt, "DS> Select rectangles to evaluate ...", True)
        aFilterList.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        Dim aFilter As New SelectionFilter(aFilterList.ToArray)
        Dim resSelect As PromptSelectionResult = ActEdt.GetSelection(aFilter)
        If resSelect.Status = PromptStatus.OK Then
            Dim optLabel As New PromptKeywordOptions(vbCrLf & "DS> Label Reported Items:")
            optLabel.Keywords.Add("Yes")
            optLabel.Keywords.Add("No")
            ' No is the default, so Enter skips labelling. Yes adds an ID column and places a
            ' number at each accepted polyline.
            optLabel.Keywords.Default = "No"
            Dim resLabel As PromptResult = ActEdt.GetKeywords(optLabel)
            If resLabel.Status = PromptStatus.OK Or resLabel.Status = PromptStatus.Keyword Then
                Dim LabelNum As Integer = 1
                Using DataGrid As New DataGridView
                    DataGrid.AllowUserToAddRows = False
                    DataGrid.RowHeadersVisible = False
                    ' The column layout must match the rows added below: with labels each row
                    ' starts with the ID, without labels it does not.
                    If resLabel.StringResult = "Yes" Then
                        DataGrid.Columns.Add("COL000", "ID")
                    End If
                    DataGrid.Columns.Add("COL001", "Centroid")
                    DataGrid.Columns.Add("COL002", "Area")
                    DataGrid.Columns.Add("COL003", "Perimeter")
                    DataGrid.Columns.Add("COL004", "Rotation")
                    DataGrid.Columns.Add("COL005", "Width")
                    DataGrid.Columns.Add("COL006", "Height")
                    DataGrid.Columns.Add("COL007", "Closed")
                    Dim ObjIDs As New List(Of ObjectId)(resSelect.Value.GetObjectIds)
                    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                        For Each ObjID As ObjectId In ObjIDs
                            Dim PLine As Polyline = ObjID.GetObject(OpenMode.ForRead)
                            Dim PLinePoints As List(Of Point3d) = PLine.GetPoints
                            ' The centroid is computed from the vertex list and serves both as the
                            ' grid value and as the label's position.
                            Dim CenterPoint As Point3d = PLinePoints.Centroid(SupExtPoint3d.CentroidMethod.Standard)
                            ' Only four-vertex polylines are tested. Any other count is echoed
                            ' with its centroid and skipped.
                            If PLinePoints.Count = 4 Then
                                Dim Side1 As Double = SupGenMath.Distance(PLinePoints.Item(0), PLinePoints.Item(1), False)
                                Dim Side2 As Double = SupGenMath.Distance(PLinePoints.Item(1), PLinePoints.Item(2), False)
                                Dim Side3 As Double = SupGenMath.Distance(PLinePoints.Item(2), PLinePoints.Item(3), False)
                                Dim Side4 As Double = SupGenMath.Distance(PLinePoints.Item(3), PLinePoints.Item(0), False)
                                ' Opposite side lengths must agree within 1e-8 drawing units
                                ' before the edge vectors are compared.
                                If Side1.FuzzEqual(Side3, 0.00000001) And Side2.FuzzEqual(Side4, 0.00000001) Then
                                    Dim Vec01 As Vector2d = PLinePoints.Item(0).To2D.GetVectorTo(PLinePoints.Item(1).To2D)
                                    Dim Vec12 As Vector2d = PLinePoints.Item(1).To2D.GetVectorTo(PLinePoints.Item(2).To2D)
                                    Dim Vec32 As Vector2d = PLinePoints.Item(3).To2D.GetVectorTo(PLinePoints.Item(2).To2D)
                                    Dim Vec03 As Vector2d = PLinePoints.Item(0).To2D.GetVectorTo(PLinePoints.Item(3).To2D)
                                    ' Vec01 is compared with Vec32 and Vec12 with Vec03, so
                                    ' opposite edges must match in direction as well as length.
                                    ' For (0,0),(0,10),(20,10),(20,0): Vec01 is (0,10) and Vec12
                                    ' is (20,0), giving height 10, width 20, rotation 90 and area
                                    ' 200, with a perimeter of 60 when closed.
                                    If Vec01.Equals(Vec32) And Vec12.Equals(Vec03) Then
                                        Dim StrID As String = LabelNum.ToString
                                        Dim StrCentroid As String = CenterPoint.ToStringXYZ("0.00")
                                        Dim StrArea As String = PLine.Area.ToString("0.000")
                                        Dim StrPerimeter As String = PLine.Length.ToString("0.000")
                                        ' Rotation is the angle of the first edge in degrees.
                                        ' Height is that edge's length, and width is the next
                                        ' edge's length.
                                        Dim StrRotation As String = Vec01.Angle.ToDegrees.ToString("0.0000")
                                        Dim StrWidth As String = Vec12.Length.ToString("0.00")
                                        Dim StrHeight As String = Vec01.Length.ToString("0.00")
                                        Dim StrClosed As String = IIf(PLine.Closed, "Y", "N")
                                        If resLabel.StringResult = "Yes" Then
                                            DataGrid.Rows.Add(StrID, StrCentroid, StrArea, StrPerimeter, StrRotation, StrWidth, StrHeight, StrClosed)
                                            ' The label sits at the centroid, rotated to the first
                                            ' edge, and carries the same number as its grid row.
                                            ' LabelNum advances only for accepted polylines, so
                                            ' the numbers stay consecutive.
                                            ActSpc.AddMtext(CenterPoint, Vec01.Angle, AttachmentPoint.MiddleCenter, LabelNum.ToString)
                                        Else
                                            DataGrid.Rows.Add(StrCentroid, StrArea, StrPerimeter, StrRotation, StrWidth, StrHeight, StrClosed)
                                        End If
                                        LabelNum += 1
                                    End If
                                End If
                            Else
                                EchoString(ActEdt, "DS> Polyline at (" & PLinePoints.Centroid(SupExtPoint3d.CentroidMethod.Standard).ToStringXYZ("") & ") has more or less than 4 points !!!", True)
                            End If
                        Next
                        Trans.Commit()
                    End Using
                    DataGrid.PromptOutput()
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Point-monitor handler. When the cursor is over a curve, it adds the curve's type, distance
    ''' from its start, elevation and parameter at the nearest point to the tooltip.
    ''' </summary>
    Private Sub DistHoverCallBack(sender As Object, e As PointMonitorEventArgs)
        Dim PickedPaths As FullSubentityPath() = e.Context.GetPickedEntities
        If PickedPaths.Length > 0 Then
            Dim PickedPath As FullSubentityPath = PickedPaths(0)
            ' GetObjectIds lists the path from the outermost container inward, so index 0 is the
            ' top-level entity. Hovering a block reference yields the reference itself, which is
            ' not a Curve and adds no text.
            Dim ObjID As ObjectId = PickedPath.GetObjectIds()(0)
            ' A fresh transaction is started and committed on each monitor event, so everything
            ' below runs on every cursor move over an entity.
            Using Trans As Transaction = ActEdt.Document.TransactionManager.StartTransaction
                ' False skips erased objects, and True forces entities on locked layers open, so
                ' hovering those still shows the tip.
                Dim Ent As Entity = Trans.GetObject(ObjID, OpenMode.ForRead, False, True)
                Dim CurveObject As Curve = TryCast(Ent, Curve)
                If CurveObject IsNot Nothing Then
                    Dim RawPoint As Point3d = e.Context.RawPoint
                    ' The raw cursor point is projected onto the curve without extension. The
                    ' parameter there gives both the distance from the curve's start and the point
                    ' used for the elevation.
                    Dim PointClosest As Point3d = CurveObject.GetClosestPointTo(RawPoint, False)
                    Dim Param As Double = CurveObject.GetParameterAtPoint(PointClosest)
                    Dim DistAlong As Double = CurveObject.GetDistanceAtParameter(Param)
                    Dim PointAt As Point3d = CurveObject.GetPointAtParameter(Param)
                    ' The nearest-object snap string is applied to the parameter point, and only
                    ' the snapped point's Z is reported.
                    Dim PointSnap As Point3d = ActEdt.Snap("_NEA", PointAt)
                    Dim TipText As String = ""
                    TipText = TipText & "Object: " & Ent.GetType.Name & vbCrLf
                    TipText = TipText & "Distance: " & DistAlong.ToString("0.00") & vbCrLf
                    TipText = TipText & "Elevation: " & PointSnap.Z.ToString("0.00") & vbCrLf
                    TipText = TipText & "Segment: " & Param.ToString("0.00") & vbCrLf
                    ' The text is appended to the tooltip rather than replacing it, and each line
                    ' ends with a line break so the entries stack.
                    e.AppendToolTipText(TipText)
                End If
                Trans.Commit()
            End Using
        End If
    End Sub
End Module
