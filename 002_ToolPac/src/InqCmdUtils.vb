Imports System.Globalization
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
Imports IntelliCAD.Runtime

''' <summary>
''' Inquiry commands working on the active editor and database. Each routine opens its own
''' transactions and commits them even when it only reads.
''' </summary>
Public Module InqCmdUtils

#Region "Inquiry SubRoutines"

    ''' <summary>
    ''' Reports the width, height and area of the box spanned by two picked corners. Under
    ''' architectural LUNITS the area is also given in square feet.
    ''' </summary>
    Public Sub Area2Point()
        ' Every command in this module except DistOnObject and the empty ProfileProps begins with
        ' this call, passing an empty string, before any prompt is shown.
        SetCommandHelp(ActEdt, "")
        ' ======================================================================================================================
        ' Set up the UnitType using LUNITS system variable
        ' ======================================================================================================================
        Dim UnitType As Integer = Core.Application.GetSystemVariable("LUNITS")
        ' ======================================================================================================================
        Dim PntOpt As PromptPointOptions
        Dim PntRes As PromptPointResult
        Dim CrnOpt As PromptCornerOptions
        Dim CrnRes As PromptPointResult
        Dim Extent As Extents3d
        ' ======================================================================================================================
        PntOpt = New PromptPointOptions(vbCrLf & "DS> First Corner):")
        ' Only an OK status goes on. Esc, or any other status, ends the command without a message,
        ' and nothing has been drawn or changed at that point.
        PntRes = ActEdt.GetPoint(PntOpt)
        If PntRes.Status = PromptStatus.OK Then
            ' ==================================================================================================================
            CrnOpt = New PromptCornerOptions(vbCrLf & "DS> Other Corner): ", PntRes.Value)
            ' GetCorner uses the first pick, passed through CrnOpt, as its base, so the user drags
            ' a rectangle from that point. As with the first prompt, only an OK result is used.
            CrnRes = ActEdt.GetCorner(CrnOpt)
            If CrnRes.Status = PromptStatus.OK Then
                ' Building the extents from both points normalises min and max, so the result is
                ' the same whichever corner is picked first.
                Extent = New Extents3d()
                Extent.AddPoint(PntRes.Value)
                Extent.AddPoint(CrnRes.Value)
                ' ==============================================================================================================
                If UnitType = DistanceUnitFormat.Architectural Then
                    ' LUNITS is compared as an integer with the DistanceUnitFormat enum, so this
                    ' branch runs only when the variable holds the Architectural member's value.
                    ' Width and height then go through Converter.DistanceToString at precision 2,
                    ' giving architectural text rather than bare numbers.
                    EchoString(ActEdt, "DS> Size= " & Converter.DistanceToString(Width(Extent), DistanceUnitFormat.Architectural, 2) & " width, " & _
                               Converter.DistanceToString(Height(Extent), DistanceUnitFormat.Architectural, 2) & " height.", True)
                    ' The area is treated as square inches and divided by 144 (12 x 12) for square
                    ' feet. A 120 by 96 box gives 11520 square in. (80.000 square ft.).
                    EchoString(ActEdt, "DS> Area= " & _
                               Area2D(Extent).ToString("N2") & " square in. (" & DivideBy(Area2D(Extent), 144).ToString("N3") & " square ft.)" _
                               , True)
                Else
                    ' Every other LUNITS value, decimal included, prints plain numbers.
                    ' ToString("N2") gives two decimals plus group separators from the current
                    ' culture, so 1234.5 shows as 1,234.50 under an English culture.
                    EchoString(ActEdt, "DS> Size= " & Width(Extent).ToString("N2") & " width, " & _
                               Height(Extent).ToString("N2") & " height.", True)
                    ' The area in this branch has three decimals and no unit label. It is not
                    ' converted, so its unit is whatever unit the drawing coordinates use.
                    EchoString(ActEdt, "DS> Area= " & _
                               Area2D(Extent).ToString("N3"), True)
                End If
            End If
        End If
    End Sub

    '   ================================================================================ 

    Sub AreaDimensions()
        ' Loops until Esc or Enter. The Height and Width keywords change the box size around the
        ' picked point.
        SetCommandHelp(ActEdt, "")
        ' =======================================================================================================
        ' Section Maximum Height and Width
        ' =======================================================================================================
        Dim SubSection As String = "InqAreDim"
        ' Both sizes default to 150.0 and are kept in the registry, so a changed value is the
        ' starting value of the next run.
        Dim MaxH As Double = RegGetValue("ToolPac", SubSection, "MaxHgt", 150.0)
        ' Width is read the same way as height. Only the Height and Width keyword branches below
        ' write these values back, so the key names MaxHgt and MaxWid here must match the names
        ' used in RegPutValue exactly.
        Dim MaxW As Double = RegGetValue("ToolPac", SubSection, "MaxWid", 150.0)
        '   ================================================================================ 
        Dim Done As Boolean = False
        '   ================================================================================ 
        Do While Done = False
            '   ================================================================================ 
            EchoString(ActEdt, String.Format("DS> Width:{0}, Height:{1}", MaxW.ToString("0.00"), MaxH.ToString("0.00")), True)
            '   ================================================================================ 
            Dim PntOpt As New PromptPointOptions(vbCrLf & "DS> Interior Point:")
            ' A typed keyword returns status Keyword with StringResult set to the keyword text.
            ' The Select Case below matches on that text, so the spellings here and in the Case
            ' labels must stay identical.
            PntOpt.Keywords.Add("Height")
            PntOpt.Keywords.Add("Width")
            ' AllowNone lets Enter end the loop through the None branch.
            PntOpt.AllowNone = True
            '   ================================================================================
            Dim PntRes As PromptPointResult = ActEdt.GetPoint(PntOpt)
            '   ================================================================================ 
            If PntRes.Status = PromptStatus.OK Then
                ' Each point is offset by half the stored size, so the default 150 gives offsets
                ' of 75 either side of the pick.
                Dim PntN As Point3d = North(PntRes.Value, MultiplyBy(MaxH, 0.5))
                ' The points come in pairs: PntN and PntS span the stored height, and PntW and
                ' PntE span the stored width. All four are centred on the picked interior point.
                Dim PntS As Point3d = South(PntRes.Value, MultiplyBy(MaxH, 0.5))
                Dim PntW As Point3d = West(PntRes.Value, MultiplyBy(MaxW, 0.5))
                Dim PntE As Point3d = East(PntRes.Value, MultiplyBy(MaxW, 0.5))
                '   ================================================================================ 
                Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction()
                    Dim Fence As New Dictionary(Of Point3d, ObjectId)
                    ' FencePoints receives the editor, the height-wise pair PntS and PntN, and a
                    ' comma-separated list of DXF type names. The dictionary it returns, keyed by
                    ' point, replaces the empty one created on the line above.
                    Fence = FencePoints(ActEdt, PntS, PntN, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")
                    '   ================================================================================ 
                    For Each obj As KeyValuePair(Of Point3d, ObjectId) In Fence
                    Next
                    ' The transaction is committed after the loop over the fence result, so any
                    ' objects opened during the fence query are closed before the next prompt.
                    Tr.Commit()
                End Using
                '   ================================================================================ 
            ElseIf PntRes.Status = PromptStatus.Keyword Then
                ' StringResult holds the keyword as it was added to the options. Height and Width
                ' are the only keywords offered, so these two Case labels cover every keyword
                ' result.
                Select Case PntRes.StringResult
                    '   ================================================================================ 
                    Case "Height"
                        Dim DblOpt As New PromptDoubleOptions(vbCrLf & "DS> Maximum Height:")
                        ' The prompt is seeded with the current height, so the user sees the value
                        ' that is in effect right now.
                        DblOpt.DefaultValue = MaxH
                        ' A non-OK result, such as Esc at this sub-prompt, leaves MaxH and the
                        ' registry untouched. The outer loop goes on and asks for an interior
                        ' point again; it does not end the command.
                        Dim DblRes As PromptDoubleResult = ActEdt.GetDouble(DblOpt)
                        If DblRes.Status = PromptStatus.OK Then
                            ' The local value is updated along with the registry, so the echo on
                            ' the next pass shows the new size.
                            MaxH = DblRes.Value
                            ' The registry gets the same value as MaxH, so the next run of the
                            ' command starts from the height entered here.
                            RegPutValue("ToolPac", SubSection, "MaxHgt", DblRes.Value)
                        End If
                        '   ================================================================================ 
                    Case "Width"
                        Dim DblOpt As New PromptDoubleOptions(vbCrLf & "DS> Maximum Width:")
                        ' The prompt is seeded with the current width. The branch below mirrors
                        ' the height branch, writing MaxW and the MaxWid key together on OK only.
                        DblOpt.DefaultValue = MaxW
                        Dim DblRes As PromptDoubleResult = ActEdt.GetDouble(DblOpt)
                        If DblRes.Status = PromptStatus.OK Then
                            MaxW = DblRes.Value
                            RegPutValue("ToolPac", SubSection, "MaxWid", DblRes.Value)
                        End If
                        '   ================================================================================ 
                End Select
            ElseIf PntRes.Status = PromptStatus.Cancel Then
                ' Cancel and None both set Done, so Esc and Enter end the command the same way.
                ' Any other status leaves Done False, and the loop shows the size line and prompts
                ' again.
                Done = True
            ElseIf PntRes.Status = PromptStatus.None Then
                Done = True
            End If
        Loop
    End Sub

    '   ================================================================================ 

    Sub ClosestTo()
        SetCommandHelp(ActEdt, "")
        '   ================================================================================ 
        Dim SelOpt As New PromptEntityOptions(vbCrLf & "DS> Select linear object to project to:")
        ' A reject message only takes effect once allowed classes are added to the options. None
        ' are added here, so any entity can be picked, and linearity is checked later through
        ' IsLinear.
        SelOpt.SetRejectMessage(vbCrLf & "Select only linear objects !!!")
        '   ================================================================================ 
        Dim SelRes As PromptEntityResult = ActEdt.GetEntity(SelOpt)
        '   ================================================================================ 
        If SelRes.Status = PromptStatus.OK Then
            '   ================================================================================ 
            Dim PtSet As New List(Of TypedValue)
            ' DxfCode.Start with "INSERT" limits the following selection to block references. Both
            ' loops below rely on this when they open each id as a BlockReference.
            PtSet.Add(New TypedValue(DxfCode.Start, "INSERT"))
            '   ================================================================================ 
            ActEdt.WriteMessage(vbLf & "DS> Select Inserts ...")
            Dim Sset As New SelectionFilter(PtSet.ToArray)
            ' The filter is passed to GetSelection, so the user can only gather inserts. A non-OK
            ' result ends the command with no output.
            Dim ObjSet As PromptSelectionResult = ActEdt.GetSelection(Sset)
            '   ================================================================================ 
            If ObjSet.Status = PromptStatus.OK Then
                Dim AttTags As New List(Of String)
                ' The selected ids are copied into a list once. The tag pass and the distance pass
                ' therefore walk the same inserts in the same order.
                Dim InsertIds As New List(Of ObjectId)(ObjSet.Value.GetObjectIds)
                '   ================================================================================ 
                Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction()
                    ' Attribute tags are gathered from every selected insert, but only when the
                    ' target object is linear. CheckAdd builds one list across all of them.
                    If CType(SelRes.ObjectId.GetObject(OpenMode.ForRead), Entity).IsLinear = True Then
                        For Each BlkId As ObjectId In InsertIds
                            ' Each dictionary from GetAttributes is used with keys as tag names
                            ' and values as the text placed in the ID column later. A block with
                            ' no attributes adds no tags.
                            Dim AttDict As Dictionary(Of String, String) = CType(BlkId.GetObject(OpenMode.ForRead), BlockReference).GetAttributes
                            For Each item As KeyValuePair(Of String, String) In AttDict
                                CheckAdd(AttTags, item.Key)
                            Next item
                        Next
                    Else
                        EchoString(ActEdt, "DS> Select Object Was Not Linear !!!", True)
                    End If
                    Tr.Commit()
                End Using
                '   ================================================================================ 
                Dim TagStr As String = ""
                '   ================================================================================ 
                If AttTags.Count = 1 Then
                    ' With exactly one distinct tag among all the inserts, that tag is used
                    ' without asking. With none or several, the list is turned into a dictionary
                    ' and offered through SelectItem, and its result must pass IsValid before
                    ' anything is measured.
                    TagStr = AttTags(0)
                Else
                    TagStr = SelectItem("Select ID Tag Name", AttTags.ToDictionary(""), False)
                End If
                '   ================================================================================ 
                If IsValid(TagStr) Then
                    ' The grid is never placed on a form here; it only collects rows for
                    ' PromptOutput. The Using block disposes it after the output and the screen
                    ' cleanup.
                    Using ClosestGrid As New DataGridView
                        ' ==========================================================================================
                        ClosestGrid.AllowUserToAddRows = False
                        ClosestGrid.RowHeadersVisible = False
                        ' The five columns fix the value order for every Rows.Add below: tag
                        ' value, distance, X, Y and Z.
                        ClosestGrid.Columns.Add("COL001", "ID")
                        ClosestGrid.Columns.Add("COL002", "Distance")
                        ClosestGrid.Columns.Add("COL003", "X-Value")
                        ClosestGrid.Columns.Add("COL004", "Y-Value")
                        ClosestGrid.Columns.Add("COL005", "Z-Value")
                        ' ==========================================================================================
                        Dim Closest1stPt As Point3d
                        Dim Closest2ndPt As Point3d
                        ' Starting at Double.MaxValue guarantees the first insert becomes the
                        ' closest one.
                        Dim ClosestDist As Double = Double.MaxValue
                        ' Decimals(ActEdt) supplies the digit count for a fixed-point format. A
                        ' count of 4 gives "F4", so 12.3 prints as 12.3000. The same format is
                        ' used for the distance and all three coordinates.
                        Dim FmtStr As String = "F" & Decimals(ActEdt)
                        '   ================================================================================ 
                        Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction()
                            ' The picked object is opened again inside this second transaction and
                            ' used as a Curve for every nearest-point query in the loop.
                            Dim ClosestCurve As Curve = CType(SelRes.ObjectId.GetObject(OpenMode.ForRead), Curve)
                            For Each CurId As ObjectId In InsertIds
                                Dim BlkRef As BlockReference = CurId.GetObject(OpenMode.ForRead)
                                Dim AttDict As Dictionary(Of String, String) = BlkRef.GetAttributes
                                ' With True the curve is treated as extended, so a distance can be
                                ' to the line beyond its ends.
                                Dim Snap2ndPt As Point3d = ClosestCurve.GetClosestPointTo(BlkRef.Position, True)
                                ' The same SnapDist feeds both the closest-pair tracking and the
                                ' grid row. For example, an insert at (10,5,0) near a line along
                                ' the X axis projects to (10,0,0), giving a distance of 5.
                                Dim SnapDist As Double = DistanceTo(BlkRef.Position, Snap2ndPt, False)
                                ' The strict comparison keeps the earlier insert when two are
                                ' equally close.
                                If SnapDist < ClosestDist Then
                                    Closest1stPt = BlkRef.Position
                                    Closest2ndPt = Snap2ndPt
                                    ClosestDist = SnapDist
                                End If
                                '   ================================================================================ 
                                If AttDict.ContainsKey(TagStr) = True Then
                                    ' Only inserts that carry the chosen tag get a row. Every
                                    ' selected insert, tagged or not, still competes for the
                                    ' closest pair drawn after the loop.
                                    ClosestGrid.Rows.Add(New Object() {AttDict(TagStr), SnapDist.ToString(FmtStr), _
                                                    BlkRef.Position.X.ToString(FmtStr), BlkRef.Position.Y.ToString(FmtStr), BlkRef.Position.Z.ToString(FmtStr)})
                                End If
                            Next
                            Tr.Commit()
                            '   ================================================================================ 
                        End Using
                        ' ========================================================================================= 
                        SupExtDataGrid.Sort(ClosestGrid, 0, "A")
                        ' ========================================================================================= 
                        DrawLine(ActEdt, Closest1stPt, Closest2ndPt, 7)
                        ' The markers stay on screen while the grid is shown and are removed by
                        ' DrawClear only after PromptOutput returns.
                        DrawDot(ActEdt, Closest1stPt, 5)
                        ' Both ends of the shortest projection get a marker, so the user sees
                        ' which insert was nearest while the grid is open.
                        DrawDot(ActEdt, Closest2ndPt, 5)
                        '   ================================================================================ 
                        PromptOutput(ClosestGrid)
                        '   ================================================================================ 
                        DrawClear(ActEdt)
                        '   ================================================================================ 
                    End Using
                End If
            End If
        End If
    End Sub

    '   ================================================================================ 

    Sub CollectPoints()
        ' Numbers the picked points, starting at a chosen value (default 1). Each pick places a
        ' marker labelled with its number. Enter keeps the markers and shows the grid; Esc erases
        ' every marker placed in this run.
        SetCommandHelp(ActEdt, "")
        ' PtsDict stays empty unless the begin-number prompt returns OK. The Count check at the
        ' end therefore also covers that case, and no grid is shown.
        Dim PtsDict As New Dictionary(Of Integer, Point3d)
        Dim NumOpt As New PromptIntegerOptions(vbCrLf & "DS> Begin Number:")
        ' Numbering starts from the value entered here. A start of 10 followed by three picks
        ' labels the markers 10, 11 and 12.
        NumOpt.DefaultValue = 1
        '   ================================================================================ 
        Dim NumRes As PromptIntegerResult = ActEdt.GetInteger(NumOpt)
        If NumRes.Status = PromptStatus.OK Then
            Dim LoopCase As Boolean = False
            ' MrkSet collects the id of every marker placed in this run, so that Esc can erase
            ' them all in one call.
            Dim MrkSet As New List(Of ObjectId)
            Dim MrkNumb As Integer = NumRes.Value
            Do While LoopCase = False
                ' The prompt shows the number the next pick will receive, so the user can see the
                ' running count before each click.
                Dim PntOpt As New PromptPointOptions(vbCrLf & "DS> Point (" & MrkNumb.ToString & ") Location:")
                ' AllowNone lets Enter end the collection as a normal finish rather than a cancel.
                PntOpt.AllowNone = True
                Dim PntRes As PromptPointResult = ActEdt.GetPoint(PntOpt)
                If PntRes.Status = PromptStatus.OK Then
                    ' MrkId starts as Null and takes the id returned by GeoMarker.Add. It is added
                    ' to MrkSet after the transaction commits.
                    Dim MrkId As ObjectId = ObjectId.Null
                    '   ================================================================================ 
                    Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction()
                        ' MarkerData carries the insertion point and the label text, which is the
                        ' current number. NotStr is left empty.
                        Dim MrkPack As New GeoMarker.MarkerData With {.InsPnt = PntRes.Value, .TxtStr = MrkNumb.ToString, .NotStr = ""}
                        MrkId = GeoMarker.Add(MrkPack)
                        Tr.Commit()
                    End Using
                    '   ================================================================================ 
                    MrkSet.Add(MrkId)
                    ' MrkNumb increases after every pick, so each dictionary key is unique and the
                    ' grid lists the points in pick order.
                    PtsDict.Add(MrkNumb, PntRes.Value)
                    MrkNumb += 1
                ElseIf PntRes.Status = PromptStatus.Cancel Then
                    '   ================================================================================ 
                    Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction()
                        ' ObjectErase receives every marker id gathered in this run. Markers left
                        ' by earlier runs are not touched, because MrkSet is local to this call.
                        ObjectErase(ActDbs, MrkSet)
                        Tr.Commit()
                        ' Clearing the points here makes the count check below skip the grid after
                        ' a cancel.
                        PtsDict.Clear()
                    End Using
                    '   ================================================================================ 
                    LoopCase = True
                    '   ================================================================================ 
                ElseIf PntRes.Status = PromptStatus.None Then
                    ' Enter keeps the markers and the collected points, so the grid after the loop
                    ' is shown whenever at least one point was picked.
                    LoopCase = True
                End If
            Loop
            '   ================================================================================ 
        End If
        '   ================================================================================ 
        If PtsDict.Count > 0 Then
            Using Pts_grid As New DataGridView
                ' ========================================================================================= 
                Pts_grid.AllowUserToAddRows = False
                Pts_grid.RowHeadersVisible = False
                Pts_grid.Columns.Add("COL001", "ID")
                Pts_grid.Columns.Add("COL002", "X-Value")
                Pts_grid.Columns.Add("COL003", "Y-Value")
                Pts_grid.Columns.Add("COL004", "Z-Value")
                ' ========================================================================================= 
                Dim FmtStr As String = "F" & Decimals(ActEdt)
                ' ========================================================================================= 
                For Each item As KeyValuePair(Of Integer, Point3d) In PtsDict
                    ' Each row pairs the marker number with the point's coordinates, formatted to
                    ' the drawing's decimal count. With F2, for example, 3.14159 prints as 3.14.
                    Pts_grid.Rows.Add(New Object() {item.Key, item.Value.X.ToString(FmtStr), _
                                                    item.Value.Y.ToString(FmtStr), item.Value.Z.ToString(FmtStr)})
                Next
                ' ========================================================================================= 
                PromptOutput(Pts_grid)
                ' ========================================================================================= 
            End Using
        End If
    End Sub

    '   ================================================================================ 

    Sub CoordPrecision()
        SetCommandHelp(ActEdt, "")
        Dim PntOpt As New PromptPointOptions(vbCrLf & "DS> Point to Indentify:")
        Dim PntRes As PromptPointResult = ActEdt.GetPoint(PntOpt)
        If PntRes.Status = PromptStatus.OK Then
            ' Report collects all three coordinates on one line, each after its axis label, and is
            ' echoed once after all three are appended.
            Dim Report As String = "DS>"
            ' F16 prints 16 decimals whatever the drawing precision. A double holds only about 15
            ' to 17 significant digits, so trailing digits show its binary representation.
            Report &= " X: " & PntRes.Value.X.ToString("F16")
            Report &= " Y: " & PntRes.Value.Y.ToString("F16")
            Report &= " Z: " & PntRes.Value.Z.ToString("F16")
            ' =================================================================================================
            EchoString(ActEdt, Report, True)
            ' =================================================================================================
        End If
    End Sub

    '   ================================================================================ 

    Sub CountBylayer()
        SetCommandHelp(ActEdt, "")
        ' The grid lives for the whole command, so rows from every layer pile up in it before the
        ' single PromptOutput call at the end.
        Using CountGrid As New DataGridView
            CountGrid.AllowUserToAddRows = False
            CountGrid.RowHeadersVisible = False
            CountGrid.Columns.Add("COL001", "Layer")
            CountGrid.Columns.Add("COL002", "Type")
            CountGrid.Columns.Add("COL003", "Count")
            ' ChronStart is taken before the scan. The elapsed seconds echoed afterwards therefore
            ' cover the layer read and every model-space pass.
            Dim ChronStart As Date = Now
            '   ================================================================================ 
            EchoString(ActEdt, "DS> Scanning Model Space ... ", False)
            ' DoEvents lets the scanning message show before the long scan holds the thread.
            SupGenSystem.DoEvents()
            '   ================================================================================ 
            Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction()
                Dim LayerTableID As ObjectId = ActDbs.LayerTableId
                Dim LayerTabRec As LayerTable = CType(LayerTableID.GetObject(OpenMode.ForRead), LayerTable)
                ' SortedDictionary orders the output by layer name. CalcDict below orders the
                ' entity types within each layer the same way.
                Dim LayerDict As New SortedDictionary(Of String, ObjectId)
                ' Iterating the layer table yields record ids. Each id is opened through the
                ' transaction only to read its name, which becomes the sort key.
                For Each STId As ObjectId In LayerTabRec
                    '   ================================================================================ 
                    Dim LayerTableRec As LayerTableRecord = CType(Tr.GetObject(STId, OpenMode.ForRead), LayerTableRecord)
                    ' SortedDictionary.Add throws on a duplicate key. Layer names are unique
                    ' within one layer table, so each layer is added once.
                    LayerDict.Add(LayerTableRec.Name, STId)
                Next
                '   ================================================================================ 
                Dim ActLayout As BlockTableRecord = ModelSpace(ActDbs(), OpenMode.ForWrite)
                ' Model space is scanned once per layer, so the work grows as layers times
                ' entities. For example, 50 layers and 10,000 entities means 500,000 entity opens.
                For Each Layitem As KeyValuePair(Of String, ObjectId) In LayerDict
                    ' Only model space is scanned, so entities in paper-space layouts are never
                    ' counted. CalcDict is created fresh for each layer, so counts never carry
                    ' over from one layer to the next.
                    Dim CalcDict As New SortedDictionary(Of String, Integer)
                    For Each ObjId As ObjectId In ActLayout
                        Dim EntTmpl As Entity = CType(ObjId.GetObject(OpenMode.ForRead), Entity)
                        ' An entity is counted under a layer only when its LayerId equals the
                        ' record id stored for that layer name.
                        If EntTmpl.LayerId = Layitem.Value Then
                            ' The count key comes from the entity's .NET type name through
                            ' SplitLast. Two entity classes on the same layer therefore get
                            ' separate rows.
                            Dim ObjName As String = SplitLast(EntTmpl.GetType.Name, "")
                            '   ================================================================================ 
                            If CalcDict.ContainsKey(ObjName) Then
                                ' An existing key is incremented, and a new key starts at 1. For
                                ' example, if the keys come out as Line and Circle, three lines
                                ' and one circle on layer A give the rows A/Circle/1 and A/Line/3,
                                ' in that order.
                                CalcDict(ObjName) += 1
                            Else
                                CalcDict.Add(ObjName, 1)
                            End If
                        End If
                    Next
                    '   ================================================================================ 
                    For Each item As KeyValuePair(Of String, Integer) In CalcDict
                        ' A layer with no entities in model space adds no rows. An empty model
                        ' space therefore leaves the grid empty and leads to the error message
                        ' below.
                        CountGrid.Rows.Add(New Object() {Layitem.Key, item.Key, item.Value})
                    Next
                    ' ========================================================================================= 
                Next
                Tr.Commit()
            End Using
            EchoString(ActEdt, "DS> Scanning Model Space ... " & Now.Subtract(ChronStart).TotalSeconds.ToString("0.0000 Seconds"), True)
            ' DoEvents runs again so the timing line appears before PromptOutput takes over.
            SupGenSystem.DoEvents()
            '   ================================================================================ 
            If CountGrid.RowCount > 0 Then
                PromptOutput(CountGrid)
            Else
                EchoString(ActEdt, "DS> Error: No Qualifying Items Found !!!", True)
            End If
        End Using
    End Sub

    '   ================================================================================ 

    Sub Dist2Point()
        SetCommandHelp(ActEdt, "")
        ' ======================================================================================================================
        ' Set up the UnitType using LUNITS system variable
        ' ======================================================================================================================
        Dim UnitType As Integer = Core.Application.GetSystemVariable("LUNITS")
        ' ======================================================================================================================
        Dim FrmOpt As New PromptPointOptions(vbCrLf & "DS> From Point:")
        Dim FrmRes As PromptPointResult = ActEdt.GetPoint(FrmOpt)
        If FrmRes.Status = PromptStatus.OK Then
            ' ======================================================================================================================
            Dim ToosOpt As New PromptPointOptions(vbCrLf & "DS> To Point:")
            ' The base point draws a rubber band from the first pick.
            ToosOpt.UseBasePoint = True
            ToosOpt.BasePoint = FrmRes.Value
            Dim ToosRes As PromptPointResult = ActEdt.GetPoint(ToosOpt)
            If ToosRes.Status = PromptStatus.OK Then
                ' This value is echoed as Horz. VertDist on the next line carries the height
                ' change separately.
                Dim HorzDist As Double = DistanceTo(FrmRes.Value, ToosRes.Value, False)
                ' The vertical value is signed: To minus From, negative when the second point is
                ' lower. Slope is the full 3D distance.
                Dim VertDist As Double = Subtract(ToosRes.Value.Z, FrmRes.Value.Z)
                ' Point3d.DistanceTo is the full 3D distance. From (0,0,0) to (3,4,12), for
                ' example, Vert is 12 and Slope is 13.
                Dim SlopDist As Double = FrmRes.Value.DistanceTo(ToosRes.Value)
                ' Convers is fixed at 1.0, so the three divisions leave each value unchanged.
                ' Changing it would scale all three outputs together. Converter.DistanceToString
                ' is called without format arguments, so the output follows the drawing's current
                ' unit settings.
                Dim Convers As Double = 1.0
                ' ==============================================================================================================
                EchoString(ActEdt, "DS> Horz: " & Converter.DistanceToString(DivideBy(HorzDist, Convers)), True)
                EchoString(ActEdt, "DS> Vert: " & Converter.DistanceToString(DivideBy(VertDist, Convers)), True)
                EchoString(ActEdt, "DS> Slope: " & Converter.DistanceToString(DivideBy(SlopDist, Convers)), True)
                ' ==============================================================================================================
            End If
        End If
    End Sub

    '   ================================================================================ 

    Sub DistCalculator()
        ' Running-total calculator. ActOper and MultBy switch together, so every later measurement
        ' is added with +1 or subtracted with -1 until the operation is changed again.
        SetCommandHelp(ActEdt, "")
        ' ActOper is shown in the main prompt and in the Fragment and Objects prompts. It only
        ' ever holds "Add" or "Subtract", the two keyword texts.
        Dim ActOper As String = "Add"
        Dim Total As Double = 0.0
        Dim MultBy As Double = 1.0
        ' =======================================================================================================
        Dim EndKey As Boolean = False
        '   ================================================================================ 
        Dim FmtS As String = "F" & Decimals(ActEdt)
        '   ================================================================================ 
        Do While EndKey = False
            ' ==================================================================================================
            ' Inform User How Much Entered So Far
            ' ==================================================================================================
            EchoString(ActEdt, "DS> Running Distance Value: " & Total.ToString(FmtS), True)
            ' ==================================================================================================
            Dim KeyOpt As New PromptKeywordOptions(vbCrLf & "DS> (" & ActOper & "):")
            ' Only the operation that is not current is offered as a keyword, so the prompt always
            ' shows the way to switch.
            KeyOpt.Keywords.Add(IIf(ActOper = "Add", "Subtract", "Add"))
            ' The keywords appear in the order they are added. The capital X in "eXit" lets the
            ' user type X alone to choose it.
            KeyOpt.Keywords.Add("Between")
            KeyOpt.Keywords.Add("Fragment")
            KeyOpt.Keywords.Add("Objects")
            KeyOpt.Keywords.Add("Points")
            KeyOpt.Keywords.Add("Radial")
            KeyOpt.Keywords.Add("Value")
            KeyOpt.Keywords.Add("eXit")
            ' Enter returns the default eXit with an OK status, which is handled in the Select
            ' below. Esc falls to the Else branch and also ends the loop.
            KeyOpt.Keywords.Default = "eXit"
            Dim KeyRes As PromptResult = ActEdt.GetKeywords(KeyOpt)
            ' Typing a keyword returns status Keyword, and Enter on the default returns OK. Both
            ' carry the keyword text in StringResult, which the Select matches.
            If KeyRes.Status = PromptStatus.OK Or KeyRes.Status = PromptStatus.Keyword Then
                Select Case KeyRes.StringResult
                    ' =======================================================================================
                    Case "Add"
                        ' Switching the operation leaves Total as it is. Only measurements taken
                        ' after the switch use the new sign.
                        ActOper = KeyRes.StringResult
                        MultBy = 1
                        ' =======================================================================================
                    Case "Between"
                        Dim EntOpt As New PromptEntityOptions(vbCrLf & "DS> Select Object to Measure:")
                        EntOpt.SetRejectMessage(vbCrLf & "Select only linear objects !!!")
                        '   ================================================================================ 
                        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(EntOpt)
                        '   ================================================================================ 
                        If EntRes.Status = PromptStatus.OK Then
                            ' OSMODE is saved before the picks and put back after them. This only
                            ' happens on the path where an object was picked; if the object pick
                            ' fails the variable is never touched.
                            Dim SnapOsm As Integer = Core.Application.GetSystemVariable("OSMODE")
                            ' OSMODE is set to a fixed value for the two picks. SnapOsm holds the
                            ' user's own setting until the restore at the end of this branch.
                            Core.Application.SetSystemVariable("OSMODE", 544)
                            '   ================================================================================ 
                            Dim PntOpt1st As New PromptPointOptions(vbCrLf & "DS> Pick 1st Point on Object:")
                            Dim PntRes1st As PromptPointResult = ActEdt.GetPoint(PntOpt1st)
                            '   ================================================================================ 
                            If PntRes1st.Status = PromptStatus.OK Then
                                Dim PntOpt2nd As New PromptPointOptions(vbCrLf & "DS> Pick 2nd Point on Object:")
                                Dim PntRes2nd As PromptPointResult = ActEdt.GetPoint(PntOpt2nd)
                                If PntRes2nd.Status = PromptStatus.OK Then
                                    ' ================================================================================ 
                                    Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction()
                                        Dim ObjEnt As Entity = CType(EntRes.ObjectId.GetObject(OpenMode.ForRead), Entity)
                                        ' A non-linear object still goes through both picks but
                                        ' adds nothing and prints nothing. The transaction commits
                                        ' either way.
                                        If ObjEnt.IsLinear = True Then
                                            Dim CrvObj As Curve = CType(ObjEnt, Curve)
                                            ' Distance along the curve is measured from its start
                                            ' to each pick, and the absolute difference is used.
                                            ' Pick order therefore does not matter: picks at 12.5
                                            ' and 4.0 along the object give 8.5.
                                            Dim Param1st As Double = CrvObj.GetParameterAtPoint(CrvObj.GetClosestPointTo(PntRes1st.Value, False))
                                            Dim Param2nd As Double = CrvObj.GetParameterAtPoint(CrvObj.GetClosestPointTo(PntRes2nd.Value, False))
                                            Dim Dist1st As Double = CrvObj.GetDistanceAtParameter(Param1st)
                                            Dim ObjDist As Double = Math.Abs(Subtract(CrvObj.GetDistanceAtParameter(Param2nd), Dist1st))
                                            '   ================================================================================ 
                                            EchoString(ActEdt, "DS> Distance Along Object: " & ObjDist.ToString(FmtS), True)
                                            ' The measured length is multiplied by MultBy. In
                                            ' Subtract mode, a measurement of 8.5 lowers Total by
                                            ' 8.5.
                                            Total += ObjDist * MultBy
                                        End If
                                        Tr.Commit()
                                    End Using
                                    ' ================================================================================ 
                                End If
                            End If
                            ' The restore runs whether or not the picks succeeded, because it
                            ' follows both nested If blocks inside the object-pick branch.
                            Core.Application.SetSystemVariable("OSMODE", SnapOsm)
                        End If
                        ' =======================================================================================
                    Case "Fragment"
                        Dim PlyOpt As New List(Of TypedValue)
                        PlyOpt.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
                        Dim EntOpt As New PromptEntityOptions(vbLf & "DS> Select Polyline Segment to " & ActOper & ":")
                        EntOpt.SetRejectMessage(vbCrLf & "Select only polylines !!!")
                        ' AddAllowedClass with True accepts only the Polyline class itself, not
                        ' classes derived from it, and turns on the reject message set on the line
                        ' above.
                        EntOpt.AddAllowedClass(GetType(Polyline), True)
                        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(EntOpt)
                        '   ================================================================================ 
                        If EntRes.Status = PromptStatus.OK Then
                            '   ================================================================================ 
                            Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction()
                                Dim PlnObjt As Polyline = CType(EntRes.ObjectId.GetObject(OpenMode.ForWrite), Polyline)
                                ' Passing False means the pick is projected onto the polyline
                                ' itself rather than an extension. On a lightweight polyline the
                                ' parameter runs from one vertex index to the next, so the
                                ' parameter of that point identifies the segment.
                                Dim SegPnt As Point3d = PlnObjt.GetClosestPointTo(EntRes.PickedPoint, False)
                                Dim SegInx As Integer = ToInteger(PlnObjt.GetParameterAtPoint(SegPnt))
                                '   ================================================================================ 
                                Select Case PlnObjt.GetSegmentType(SegInx)
                                    Case SegmentType.Arc
                                        Dim SegArc As CircularArc2d = PlnObjt.GetArcSegment2dAt(SegInx)
                                        ' For an arc segment, ArcLength is evaluated twice on the
                                        ' same arc, once for the echo and once for the total, so
                                        ' both give the same value.
                                        EchoString(ActEdt, vbLf & "DS> Arc Segment Length: " & ArcLength(SegArc).ToString(FmtS), True)
                                        Total += ArcLength(SegArc) * MultBy
                                    Case SegmentType.Line
                                        Dim SegLine As LineSegment2d = PlnObjt.GetLineSegment2dAt(SegInx)
                                        EchoString(ActEdt, vbLf & "DS> Line Segment Length: " & SegLine.Length.ToString(FmtS), True)
                                        Total += SegLine.Length * MultBy
                                End Select
                                '   ================================================================================   
                                Tr.Commit()
                            End Using
                            '   ================================================================================   
                        End If
                        ' =======================================================================================
                    Case "Objects"
                        EchoString(ActEdt, "DS> Select Objects to " & ActOper & "...", True)
                        ' =======================================================================================
                        Dim PtSet As New List(Of TypedValue)
                        ' The "*" start filter admits every entity type. Whether each object is
                        ' linear and planar is checked one by one after the selection.
                        PtSet.Add(New TypedValue(DxfCode.Start, "*"))
                        Dim Sset As New SelectionFilter(PtSet.ToArray)
                        Dim ObjSet As PromptSelectionResult = ActEdt.GetSelection(Sset)
                        '   ================================================================================ 
                        If ObjSet.Status = PromptStatus.OK Then
                            ' FltrCnt counts the qualifying objects so they can be compared with
                            ' the full selection count after the loop.
                            Dim FltrCnt As Integer = 0
                            Dim TotDist As Double = 0
                            Dim ObjColl As New List(Of ObjectId)(ObjSet.Value.GetObjectIds)
                            '   ================================================================================ 
                            Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction()
                                For Each ObjId As ObjectId In ObjColl
                                    Dim EntTmpl As Entity = CType(ObjId.GetObject(OpenMode.ForRead), Entity)
                                    ' Length2D is summed only for objects that are both linear and
                                    ' planar.
                                    If EntTmpl.IsLinear = True AndAlso EntTmpl.IsPlanar Then
                                        ' Length2D is added only for objects that passed both
                                        ' checks, so TotDist never includes an object that is then
                                        ' rejected.
                                        TotDist += CType(EntTmpl, Curve).Length2D
                                        FltrCnt += 1
                                    End If
                                Next
                                Tr.Commit()
                            End Using
                            '   ================================================================================ 
                            If FltrCnt = ObjColl.Count Then
                                ' The sum is used only if every selected object qualified. A
                                ' single object that fails, such as a text among two lines, leaves
                                ' Total unchanged and brings up the message box instead.
                                EchoString(ActEdt, "DS> Sum of Object Distances: " & TotDist.ToString(FmtS), True)
                                Total += TotDist * MultBy
                            Else
                                MsgBox("One or more objects was not linear or planar," & vbCrLf & "the current total was not changed !!!", _
                                       vbExclamation + vbOKOnly, "ToolPac")
                            End If
                            '   ================================================================================ 
                        End If
                        ' =======================================================================================
                    Case "Points"
                        Dim TotDist As Double = 0
                        Dim PntOpt1st As New PromptPointOptions(vbCrLf & "DS> Pick 1st Point:")
                        Dim PntRes1st As PromptPointResult = ActEdt.GetPoint(PntOpt1st)
                        If PntRes1st.Status = PromptStatus.OK Then
                            ' ==================================================================================================
                            Dim EndPnt As Boolean = False
                            ' The triangle marks the start of the chain and stays on screen until
                            ' DrawClear at the end of this branch.
                            DrawTriangle(ActEdt, PntRes1st.Value, 5)
                            ' RefPnt moves to each new pick. It serves as both the rubber-band
                            ' base and the start of the next leg.
                            Dim RefPnt As Point3d = PntRes1st.Value
                            ' ==================================================================================================
                            Do While EndPnt = False
                                Dim PntOptNxt As New PromptPointOptions(vbCrLf & "DS> Pick Next Point:")
                                PntOptNxt.UseBasePoint = True
                                PntOptNxt.BasePoint = RefPnt
                                ' AllowNone lets Enter end the chain normally, keeping the legs
                                ' measured so far.
                                PntOptNxt.AllowNone = True
                                Dim PntDrgn As PromptPointResult = ActEdt.GetPoint(PntOptNxt)
                                ' ==============================================================================================================
                                If PntDrgn.Status = PromptStatus.OK Then
                                    DrawLine(ActEdt, RefPnt, PntDrgn.Value, 7)
                                    ' Legs are chained, each measured from the previous pick, and
                                    ' each leg stays drawn until DrawClear.
                                    TotDist += DistanceTo(RefPnt, PntDrgn.Value, False)
                                    RefPnt = PntDrgn.Value
                                ElseIf PntDrgn.Status = PromptStatus.Cancel Then
                                    ' Cancel discards the whole chain, so the TotDist > 0 check
                                    ' below adds nothing. Enter keeps what was picked.
                                    TotDist = 0
                                    EndPnt = True
                                Else
                                    ' Any status other than OK or Cancel, Enter included, ends the
                                    ' chain and keeps TotDist.
                                    EndPnt = True
                                End If
                                ' ==================================================================================================
                            Loop
                            ' ==================================================================================================
                        End If
                        ' A zero sum leaves Total unchanged. This covers both no second point and
                        ' a cancelled chain.
                        If TotDist > 0 Then
                            ' For example, picks at (0,0,0), (3,4,0) and (3,10,0) give legs of 5
                            ' and 6, so 11 is echoed and then added to or subtracted from Total.
                            EchoString(ActEdt, "DS> Sum of Picked Distances: " & TotDist.ToString(FmtS), True)
                            Total += TotDist * MultBy
                        Else
                            MsgBox("One or more objects was not linear or planar," & vbCrLf & "the current total was not changed !!!", _
                                   vbExclamation + vbOKOnly, "ToolPac")
                        End If
                        ' DrawClear removes the temporary legs and triangle on every way out of
                        ' this branch, including when the first pick fails.
                        DrawClear(ActEdt)
                        ' =======================================================================================
                    Case "Radial"
                        Dim TotDist As Double = 0
                        Dim PntOpt1st As New PromptPointOptions(vbCrLf & "DS> Pick Hub Point:")
                        Dim PntRes1st As PromptPointResult = ActEdt.GetPoint(PntOpt1st)
                        If PntRes1st.Status = PromptStatus.OK Then
                            ' ==================================================================================================
                            Dim EndPnt As Boolean = False
                            ' ==================================================================================================
                            Do While EndPnt = False
                                Dim PntOptNxt As New PromptPointOptions(vbCrLf & "DS> Pick Next Point:")
                                PntOptNxt.UseBasePoint = True
                                ' The base point stays on the hub for every prompt, so the rubber
                                ' band always starts at the hub rather than at the last pick.
                                PntOptNxt.BasePoint = PntRes1st.Value
                                PntOptNxt.AllowNone = True
                                Dim PntDrgn As PromptPointResult = ActEdt.GetPoint(PntOptNxt)
                                ' ==============================================================================================================
                                If PntDrgn.Status = PromptStatus.OK Then
                                    ' Every distance is measured from the hub, not from the
                                    ' previous pick. A hub with picks 3 and 4 away adds 7.
                                    TotDist += DistanceTo(PntRes1st.Value, PntDrgn.Value, False)
                                ElseIf PntDrgn.Status = PromptStatus.Cancel Then
                                    ' As with Points, Cancel zeroes the sum so nothing reaches
                                    ' Total.
                                    TotDist = 0
                                    EndPnt = True
                                Else
                                    EndPnt = True
                                End If
                                ' ==================================================================================================
                            Loop
                            ' ==================================================================================================
                        End If
                        If TotDist > 0 Then
                            EchoString(ActEdt, "DS> Sum of Picked Distances: " & TotDist.ToString(FmtS), True)
                            ' As in the Points branch, the sum is applied with the current sign
                            ' only when it is above zero.
                            Total += TotDist * MultBy
                        Else
                            MsgBox("One or more objects was not linear or planar," & vbCrLf & "the current total was not changed !!!", _
                                   vbExclamation + vbOKOnly, "ToolPac")
                        End If
                        ' =======================================================================================
                    Case "Value"                              ' Current Value
                        ' Value only echoes the total. The loop then prompts again, and the
                        ' running value line is repeated.
                        EchoString(ActEdt, "DS> Current Value: " & Total.ToString(FmtS), True)
                        ' =======================================================================================
                    Case "eXit"
                        ' Total exists only inside this routine. Ending the loop, whether through
                        ' eXit or Esc, discards it.
                        EndKey = True
                        ' =======================================================================================
                    Case "Subtract"
                        ActOper = KeyRes.StringResult
                        ' Subtract sets the sign to -1, and Total can go negative. A total of 5
                        ' minus a 7.5 measurement gives -2.5.
                        MultBy = -1
                        ' =======================================================================================
                End Select
            Else
                ' Any status other than OK or Keyword, Esc included, ends the calculator.
                EndKey = True
            End If
        Loop
    End Sub

    '   ================================================================================ 

    Sub DistOnObject()
        ' Standalone form of the Between option of the calculator. The same OSMODE save and
        ' restore applies, and the result is not added to any total.
        Dim EntOpt As New PromptEntityOptions(vbCrLf & "DS> Select Object to Measure:")
        EntOpt.SetRejectMessage(vbCrLf & "Select only linear objects !!!")
        '   ================================================================================ 
        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(EntOpt)
        '   ================================================================================ 
        If EntRes.Status = PromptStatus.OK Then
            Dim SnapOsm As Integer = Core.Application.GetSystemVariable("OSMODE")
            ' OSMODE is changed only after the object pick succeeds, so the restore below is
            ' reached on every path that changed it.
            Core.Application.SetSystemVariable("OSMODE", 544)
            '   ================================================================================ 
            Dim PntOpt1st As New PromptPointOptions(vbCrLf & "DS> Pick 1st Point on Object:")
            Dim PntRes1st As PromptPointResult = ActEdt.GetPoint(PntOpt1st)
            '   ================================================================================ 
            If PntRes1st.Status = PromptStatus.OK Then
                Dim PntOpt2nd As New PromptPointOptions(vbCrLf & "DS> Pick 2nd Point on Object:")
                Dim PntRes2nd As PromptPointResult = ActEdt.GetPoint(PntOpt2nd)
                If PntRes2nd.Status = PromptStatus.OK Then
                    ' The format is built only after both picks succeed, and it follows the
                    ' drawing's decimal count.
                    Dim FmtStr As String = "F" & Decimals(ActEdt)
                    ' ================================================================================ 
                    Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction()
                        Dim ObjEnt As Entity = CType(EntRes.ObjectId.GetObject(OpenMode.ForRead), Entity)
                        If ObjEnt.IsLinear = True Then
                            Dim CrvObj As Curve = CType(ObjEnt, Curve)
                            ' Each pick is first projected onto the object itself, with no
                            ' extension, and then converted to a parameter. A pick slightly off
                            ' the object still measures from its nearest point on it.
                            Dim Param1st As Double = CrvObj.GetParameterAtPoint(CrvObj.GetClosestPointTo(PntRes1st.Value, False))
                            Dim Param2nd As Double = CrvObj.GetParameterAtPoint(CrvObj.GetClosestPointTo(PntRes2nd.Value, False))
                            Dim Dist1st As Double = CrvObj.GetDistanceAtParameter(Param1st)
                            Dim ObjDist As Double = Math.Abs(Subtract(CrvObj.GetDistanceAtParameter(Param2nd), Dist1st))
                            '   ================================================================================ 
                            EchoString(ActEdt, vbLf & "DS> Distance Between Points: " & ObjDist.ToString(FmtStr), True)
                        End If
                        Tr.Commit()
                    End Using
                    ' ================================================================================ 
                End If
            End If
            ' The restore follows both nested If blocks, so it runs even when either point pick is
            ' cancelled.
            Core.Application.SetSystemVariable("OSMODE", SnapOsm)
        End If
    End Sub

    '   ================================================================================ 

    Sub DistPrecision()
        SetCommandHelp(ActEdt, "")
        Dim FrmOpt As New PromptPointOptions(vbCrLf & "DS> From Point:")
        Dim FrmRes As PromptPointResult = ActEdt.GetPoint(FrmOpt)
        If FrmRes.Status = PromptStatus.OK Then
            Dim ToosOpt As New PromptPointOptions(vbCrLf & "DS> To Point:")
            ToosOpt.UseBasePoint = True
            ToosOpt.BasePoint = FrmRes.Value
            Dim ToosRes As PromptPointResult = ActEdt.GetPoint(ToosOpt)
            '   ================================================================================ 
            If ToosRes.Status = PromptStatus.OK Then
                ' The distance is always printed in decimal format with 16 places, whatever LUNITS
                ' holds. It goes through the same converter that Dist2Point uses with default
                ' settings.
                Dim LineDist As Double = DistanceTo(FrmRes.Value, ToosRes.Value, False)
                '   ================================================================================ 
                EchoString(ActEdt, "DS> Distance: " _
                           & Converter.DistanceToString(LineDist, DistanceUnitFormat.Decimal, 16), True)
            End If
        End If
    End Sub

    '   ================================================================================ 

    Sub ClosestObject()
        SetCommandHelp(ActEdt, "")
        '   ================================================================================ 
        Dim Pt1stOpt As New PromptPointOptions(vbCrLf & "DS> Pick point to measure from:")
        Dim Pt1stRes As PromptPointResult = ActEdt.GetPoint(Pt1stOpt)
        '   ================================================================================ 
        If Pt1stRes.Status = PromptStatus.OK Then
            Dim Objset As New List(Of TypedValue)
            ' The "*" filter admits every type. The linearity check inside the loop decides which
            ' objects are measured.
            Objset.Add(New TypedValue(DxfCode.Start, "*"))
            '   ================================================================================ 
            EchoString(ActEdt, "DS> Select linear objects to evaluate ...", True)
            Dim Sset As New SelectionFilter(Objset.ToArray)
            Dim SelSet As PromptSelectionResult = ActEdt.GetSelection(Sset)
            '   ================================================================================ 
            If SelSet.Status = PromptStatus.OK Then
                ' Closest2ndPt starts at the origin and changes only when a linear object is
                ' nearer than every earlier one.
                Dim Closest2ndPt As New Point3d()
                ' Only linear entities take part. False clamps each nearest point to the curve
                ' itself, not its extension.
                Dim ClosestDist As Double = Double.MaxValue
                Dim InserIds As New List(Of ObjectId)(SelSet.Value.GetObjectIds)
                '   ================================================================================ 
                Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction()
                    For Each AttId As ObjectId In InserIds
                        Dim Pe As Entity = CType(AttId.GetObject(OpenMode.ForRead), Entity)
                        ' ==========================================================================================================
                        If Pe.IsLinear = True Then
                            ' The cast to Curve happens only after IsLinear passed. With False,
                            ' the nearest point stays within the object's own ends.
                            Dim ObjPnt As Point3d = CType(Pe, Curve).GetClosestPointTo(Pt1stRes.Value, False)
                            Dim ObjDst As Double = DistanceTo(Pt1stRes.Value, ObjPnt, False)
                            '   ============================================================================================ 
                            If ObjDst < ClosestDist Then
                                Closest2ndPt = ObjPnt
                                ClosestDist = ObjDst
                            End If
                        End If
                    Next
                    Tr.Commit()
                End Using
                ' ============================================================================================ 
                If Closest2ndPt.IsValid = True Then
                    ' LASTPOINT is set so a following command can reference the nearest point with
                    ' @.
                    Core.Application.SetSystemVariable("LASTPOINT", Closest2ndPt)
                    ' The line, the triangle at the measured-from point and the dot at the nearest
                    ' point are drawn as screen markers.
                    DrawLine(ActEdt, Pt1stRes.Value, Closest2ndPt, 7)
                    DrawTriangle(ActEdt, Pt1stRes.Value, 5)
                    DrawDot(ActEdt, Closest2ndPt, 5)
                    '   ============================================================================================ 
                    Dim FmtStr As String = "F" & Decimals(ActEdt)
                    ' With four decimals, for example, a pick 3 units from the nearest line prints
                    ' 3.0000.
                    EchoString(ActEdt, "DS> Closest Object: " & _
                            ClosestDist.ToString(FmtStr), True)
                    EchoString(ActEdt, "DS> LASTPOINT Variable Set to Location", True)
                    '   ============================================================================================ 
                End If
                '   ================================================================================ 
            End If
        End If
    End Sub

    '   ================================================================================ 

    Sub PntStaOffset()
        SetCommandHelp(ActEdt, "")
        ' ===================================================================================================
        Dim PntSta As New GenTypeDef.PointXYZ
        ' ObjHand and PntSta are passed to the object prompt. ObjHand is then used to identify the
        ' object for ObjPointsAtDistX.
        Dim ObjHand As Long = 0
        '   ================================================================================ 

        If AcdApp.PmtGetObject("Select Linear Object: ", ObjHand, PntSta, _
                               GenOther.ObjPointsStr, "") = True Then
            Dim Diststr As Double
            Dim Offstr As Double
            ' The offset prompt is shown only if the distance prompt returns True. Both take 0 as
            ' their second argument.
            If AcdApp.PmtGetReal("Distance: ", 0, Diststr) = True Then
                If AcdApp.PmtGetReal("Offset: ", 0, Offstr) = True Then
                    '   ================================================================================ 
                    Dim st1 As Double = Diststr - 0.001 ' Need to Compute Direction
                    Dim st2 As Double = Diststr
                    ' The list holds the two distances in the order st1, st2. For a Distance of
                    ' 100, that is 99.999 and 100.
                    Dim stList As New List(Of Double)
                    stList.Add(st1)
                    stList.Add(st2)
                    '   ================================================================================ 
                    Dim PntList As List(Of GenTypeDef.PointXYZ) = GenOther.ObjPointsAtDistX(ObjHand, stList)
                    ' Index 1 is used as the station point and index 0 as the point just before
                    ' it, following the order of stList.
                    Dim Dire As Double = GenMath.AzimuthX(PntList(1), PntList(0))
                    ' The result lies Offstr from the station point along azimuth Dire + 270,
                    ' where Dire is the azimuth from the station toward the point 0.001 before it.
                    Dim PntRes As GenTypeDef.PointXYZ = GenMath.PntPolarX(PntList(1), Dire + 270, Offstr)
                    ' The coordinates end in a carriage return so that, sent to the command line,
                    ' they answer a pending point prompt.
                    Dim PtStr As String = PntRes.X.ToString(CultureInfo.InvariantCulture) + "," + PntRes.Y.ToString(CultureInfo.InvariantCulture) + "," + PntRes.Z.ToString(CultureInfo.InvariantCulture) + vbCr
                    '   ================================================================================ 
                    SupExtEditor.SendCommand(ActEdt, PtStr, False, True, True)
                    '   ================================================================================ 
                End If
            End If
        End If
    End Sub
    Public Sub ProfileProps()
    End Sub

    '   ================================================================================ 

    Sub RectangleList()
        SetCommandHelp(ActEdt, "")
        '   ================================================================================ 
        Dim PlnSet As New List(Of TypedValue)
        ' The message appears before the selection so the user knows what to pick. Only
        ' lightweight polylines can be gathered.
        EchoString(ActEdt, "DS> Select rectangles to evaluate ...", True)
        ' The filter limits the selection to lightweight polylines, which the loop below opens as
        ' Polyline.
        PlnSet.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        Dim Sset As New SelectionFilter(PlnSet.ToArray)
        Dim ObjSet As PromptSelectionResult = ActEdt.GetSelection(Sset)
        '   ================================================================================ 
        If ObjSet.Status = PromptStatus.OK Then
            ' ==================================================================================================
            Dim LabelOpt As New PromptKeywordOptions(vbCrLf & "DS> Label Reported Items:")
            LabelOpt.Keywords.Add("Yes")
            LabelOpt.Keywords.Add("No")
            ' "No" is the default, so Enter returns status OK with StringResult "No". The grid
            ' then has no ID column and no labels are added.
            LabelOpt.Keywords.Default = "No"
            Dim LabelRes As PromptResult = ActEdt.GetKeywords(LabelOpt)
            '   ================================================================================ 
            If LabelRes.Status = PromptStatus.OK Or LabelRes.Status = PromptStatus.Keyword Then
                ' RectNumb provides both the ID column value and the label text, so the two always
                ' agree.
                Dim RectNumb As Integer = 1
                '   ================================================================================ 
                Using RectGrid As New DataGridView
                    '   ================================================================================ 
                    RectGrid.AllowUserToAddRows = False
                    RectGrid.RowHeadersVisible = False
                    ' The ID column exists only when labelling is on. Both Rows.Add calls below
                    ' must keep their value order in step with the columns added here.
                    If LabelRes.StringResult = "Yes" Then
                        RectGrid.Columns.Add("COL000", "ID")
                    End If
                    RectGrid.Columns.Add("COL001", "Centroid")
                    RectGrid.Columns.Add("COL002", "Area")
                    RectGrid.Columns.Add("COL003", "Perimeter")
                    RectGrid.Columns.Add("COL004", "Rotation")
                    RectGrid.Columns.Add("COL005", "Width")
                    RectGrid.Columns.Add("COL006", "Height")
                    RectGrid.Columns.Add("COL007", "Closed")
                    '   ================================================================================ 
                    Dim PlyrColl As New List(Of ObjectId)(ObjSet.Value.GetObjectIds)
                    ' One transaction covers reading every polyline and adding every label, and it
                    ' is committed once after the loop.
                    Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction()
                        '   ================================================================================ 
                        For Each PId As ObjectId In PlyrColl
                            Dim Polyl As Polyline = CType(PId.GetObject(OpenMode.ForRead), Polyline)
                            ' The vertex count decides the path. Exactly four vertices go on to
                            ' the side tests; any other count is reported by the echo in the Else
                            ' branch.
                            Dim VtxCol As List(Of Point3d) = Polyl.GetPoints
                            ' The centroid is computed for every polyline. It is the CenStr value
                            ' in the report and the insertion point of the label.
                            Dim CenPnt As Point3d = VtxCol.Centroid(SupExtPoint3d.CentroidMethod.Standard)
                            '   ================================================================================ 
                            If VtxCol.Count = 4 Then
                                ' Opposite sides are compared: 0-1 with 2-3, and 1-2 with 3-0,
                                ' within 0.00000001. A 10 by 4 rectangle gives 10, 4, 10, 4 and
                                ' passes.
                                Dim Dist1 As Double = Distance(VtxCol(0), VtxCol(1), False)
                                Dim Dist2 As Double = Distance(VtxCol(1), VtxCol(2), False)
                                Dim Dist3 As Double = Distance(VtxCol(2), VtxCol(3), False)
                                Dim Dist4 As Double = Distance(VtxCol(3), VtxCol(0), False)
                                '   ================================================================================ 
                                If FuzzEqual(Dist1, Dist3, 0.00000001) = True And FuzzEqual(Dist2, Dist4, 0.00000001) = True Then
                                    ' Vect1 and Vect2 are the first two edges in 2D. Later they
                                    ' supply the rotation, width and height.
                                    Dim Vect1 As Vector2d = VtxCol(0).To2D.GetVectorTo(VtxCol(1).To2D)
                                    Dim Vect2 As Vector2d = VtxCol(1).To2D.GetVectorTo(VtxCol(2).To2D)
                                    ' Vect3 runs from vertex 3 to vertex 2 so that it points the
                                    ' same way as Vect1 (0 to 1). Likewise Vect4 runs 0 to 3 to
                                    ' match Vect2 (1 to 2). A four-vertex polyline that fails
                                    ' either test gets no row and no message.
                                    Dim Vect3 As Vector2d = VtxCol(3).To2D.GetVectorTo(VtxCol(2).To2D)
                                    Dim Vect4 As Vector2d = VtxCol(0).To2D.GetVectorTo(VtxCol(3).To2D)
                                    '   ================================================================================ 
                                    If Vect1.Equals(Vect3) = True And Vect2.Equals(Vect4) = True Then
                                        ' RectNumb only advances for shapes that pass both tests,
                                        ' so the IDs and labels run without gaps over accepted
                                        ' rectangles.
                                        Dim IdStr As String = RectNumb.ToString
                                        Dim CenStr As String = SupExtPoint3d.ToStringXYZ(CenPnt, "0.00")
                                        ' Area and Length come from the polyline itself. For the
                                        ' same four vertices, a closed 10 by 4 outline reports a
                                        ' perimeter of 28.000 and an open one 24.000.
                                        Dim AraStr As String = Polyl.Area.ToString("0.000")
                                        Dim PerStr As String = Polyl.Length.ToString("0.000")
                                        ' Rotation is the angle of the first edge, vertex 0 to 1,
                                        ' in degrees. The label text uses the same angle in
                                        ' radians so it lines up with that edge.
                                        Dim RotStr As String = ToDegrees(Vect1.Angle).ToString("0.0000")
                                        ' Width is the first edge and Height the second, both in
                                        ' vertex order. The same shape starting at a different
                                        ' corner can therefore report the two values swapped.
                                        Dim HgtStr As String = Vect2.Length.ToString("0.00")
                                        Dim WidStr As String = Vect1.Length.ToString("0.00")
                                        Dim ClsStr As String = IIf(Polyl.Closed = True, "Y", "N")
                                        '   ================================================================================ 
                                        If LabelRes.StringResult = "Yes" Then
                                            ' The values follow the column order with ID first.
                                            ' Width comes before Height, matching columns COL005
                                            ' and COL006.
                                            RectGrid.Rows.Add(New Object() {IdStr, CenStr, AraStr, PerStr, RotStr, WidStr, HgtStr, ClsStr})
                                            ' The label is placed at the vertex centroid in the
                                            ' current space, inside the same transaction as the
                                            ' report.
                                            AddMtext(ActSpc, CenPnt, Vect1.Angle, AttachmentPoint.MiddleCenter, RectNumb.ToString)
                                        Else
                                            ' Without labelling, the row drops IdStr so that the
                                            ' seven values match the seven columns created in that
                                            ' case.
                                            RectGrid.Rows.Add(New Object() {CenStr, AraStr, PerStr, RotStr, WidStr, HgtStr, ClsStr})
                                        End If
                                        RectNumb += 1
                                        '   ================================================================================ 
                                    End If
                                    '   ================================================================================ 
                                End If
                                '   ================================================================================ 
                            Else
                                ' Polylines with any vertex count other than four are reported one
                                ' by one on the command line. They get no grid row and no number.
                                EchoString(ActEdt, "DS> Polyline at" & _
                                           " (" & SupExtPoint3d.ToStringXYZ(SupExtPoint3d.Centroid(VtxCol, SupExtPoint3d.CentroidMethod.Standard), "") & _
                                            ") " & "has more or less than 4 points !!!", True)
                            End If
                            '   ================================================================================ 
                        Next
                        '   ================================================================================ 
                        Tr.Commit()
                    End Using
                    ' The output is shown after the commit even when no polyline qualified, in
                    ' which case the grid holds only its headers.
                    PromptOutput(RectGrid)
                    '   ================================================================================ 
                End Using
                '   ================================================================================ 
            End If
        End If
    End Sub

#End Region

#Region "support"

    ''' <summary>
    ''' Point-monitor handler that adds tooltip lines for the first entity under the cursor.
    ''' Entities that are not curves add nothing.
    ''' </summary>
    Private Sub DistHoverCallBack(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        ' ===================================================================================================
        Dim Obj() As FullSubentityPath = CType(e.Context.GetPickedEntities, FullSubentityPath())
        ' An empty array means the cursor is over no entity, and nothing is appended to the
        ' tooltip.
        If Obj.Length > 0 Then
            Dim FulPath As FullSubentityPath = Obj(0)
            ' Only the first id of the first picked path is opened. Other entities under the
            ' cursor are ignored.
            Dim ObjectID As ObjectId = FulPath.GetObjectIds()(0)
            '   ================================================================================ 
            Using Tr As Transaction = ActEdt.Document.TransactionManager.StartTransaction()
                ' The False, True arguments open the entity even when its layer is locked. Erased
                ' entities are not opened.
                Dim Ent As Entity = CType(Tr.GetObject(ObjectID, OpenMode.ForRead, False, True), Entity)
                ' TryCast returns Nothing for entities that are not curves, so those skip the
                ' tooltip without an exception.
                Dim Crv As Curve = TryCast(Ent, Curve)
                If Crv IsNot Nothing Then
                    Dim Pp As Point3d = e.Context.RawPoint
                    ' With False, the nearest point stays on the curve within its ends, so
                    ' Distance never goes past the curve's length.
                    Dim Pc As Point3d = Crv.GetClosestPointTo(Pp, False)
                    Dim Pr As Double = Crv.GetParameterAtPoint(Pc)
                    ' The Distance line is the length along the curve from its start to the point
                    ' nearest the cursor. The Segment line is that point's curve parameter.
                    Dim Pd As Double = Crv.GetDistanceAtParameter(Pr)
                    ' Po is the point at the computed parameter. It is the point snapped to on the
                    ' next line to get the elevation.
                    Dim Po As Point3d = Crv.GetPointAtParameter(Pr)
                    ' Elevation comes from snapping to the nearest point, not from the projected
                    ' point's own Z.
                    Dim El As Point3d = ActEdt.Snap("_NEA", Po)
                    '   ================================================================================ 
                    Dim ToolTop As String = ""
                    ' GetType.Name gives the .NET class name of the entity, such as Line or
                    ' Polyline.
                    ToolTop &= "Object: " & Ent.GetType.Name & vbNewLine
                    ' For example, on a lightweight polyline with two segments of 10 each, a
                    ' cursor halfway along the second segment shows Distance 15.00 and Segment
                    ' 1.50.
                    ToolTop &= "Distance: " & Pd.ToString("0.00") & vbNewLine
                    ToolTop &= "Elevation: " & El.Z.ToString("0.00") & vbNewLine
                    ToolTop &= "Segment: " & Pr.ToString("0.00") & vbNewLine
                    '   ================================================================================ 
                    e.AppendToolTipText(ToolTop)
                    '   ================================================================================ 
                End If
                ' The transaction only reads, and committing ends it either way.
                Tr.Commit()
            End Using
        End If
    End Sub

#End Region

End Module
