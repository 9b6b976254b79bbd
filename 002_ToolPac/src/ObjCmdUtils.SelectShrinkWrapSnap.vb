' Editor commands that filter a user selection or edit the selected entities in the active
' drawing. The three selection filters test area, elevation or the Normal vector of each candidate
' and hand the matches back as the implied selection so a following command can act on them. The
' editing commands change entities inside a transaction that is committed at the end: they apply
' current drawing settings, move open ends to a point, or clear Xdata. ShrinkWrap uses two
' transactions with the boundary command run between them: one adds a temporary rectangle, the
' other reads the command's new polylines and removes helper outlines. All seven commands call
' SetCommandHelp with an empty string before prompting.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
Imports System.Reflection

Partial Public Module ObjCmdUtils
    ''' <summary> Selects objects with Area within range.
    ''' </summary>
    Public Sub SelectByArea()
        ' The transaction is only needed to open each selected entity for reading; nothing is
        ' written back.
        SetCommandHelp(ActEdt, "")
        Using curTran As Transaction = Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            ' Ask the user to select entities
            Dim psr As PromptSelectionResult = Nothing
            Dim pso As New PromptSelectionOptions
            pso.MessageForAdding = vbLf & "DS> Objects to Evaluate: "
            psr = ActEdt.GetSelection(pso)
            ' If the prompt status is OK, objects were selected
            If psr.Status = PromptStatus.OK Then
                'use prompts to input range
                Dim pdo1 As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Minimum Value:")
                ' Zero and negatives are refused, so the lower bound is always positive; pressing
                ' Enter takes the tiny default, which lets every closed curve of non-zero area
                ' through the lower test.
                pdo1.AllowZero = False
                pdo1.AllowNegative = False
                pdo1.AllowNone = True
                pdo1.DefaultValue = 0.00000001
                Dim pdr1 As PromptDoubleResult = ActEdt.GetDouble(pdo1)
                If (pdr1.Status = PromptStatus.OK) Then
                    Dim pdo2 As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Maximum Value:")
                    pdo2.AllowZero = False
                    pdo2.AllowNegative = False
                    pdo2.AllowNone = True
                    ' Enter on the maximum prompt takes Double.MaxValue, so in practice only the
                    ' minimum limits the result.
                    pdo2.DefaultValue = Double.MaxValue
                    Dim pdr2 As PromptDoubleResult = ActEdt.GetDouble(pdo2)
                    If (pdr2.Status = PromptStatus.OK) Then
                        ' Step through the objects in the selection set
                        Dim SelectedEntityIds As New List(Of ObjectId)
                        ' Bounds are inclusive. For example, min 10 and max 50 keep a closed curve
                        ' of area 10 or 50 and drop one of area 9.99.
                        For Each selId As ObjectId In psr.Value.GetObjectIds()
                            ' Get the current entity
                            Dim CurrentEntity As Entity = CType(curTran.GetObject(selId, OpenMode.ForRead, False), Entity)
                            Try
                                ' Non-curve entities give Nothing here and are skipped, as are
                                ' open curves, since only a closed curve's Area is tested.
                                Using cur As Curve = TryCast(CurrentEntity, Curve)
                                    If cur IsNot Nothing AndAlso cur.Closed Then
                                        Dim dblArea As Double = cur.Area
                                        If dblArea >= pdr1.Value AndAlso dblArea <= pdr2.Value Then SelectedEntityIds.Add(selId)
                                    End If
                                End Using
                            Catch ex As Teigha.Runtime.Exception
                            End Try
                        Next
                        ' If we have selected entities, lets make them the current selection
                        If SelectedEntityIds.Count > 0 Then
                            ' Matches become the implied selection, so a command started next acts
                            ' on them directly; when nothing matches, no message is written and
                            ' the selection is left unchanged.
                            ActEdt.SetImpliedSelection(SelectedEntityIds.ToArray)
                            ActEdt.WriteMessage(vbCr & "DS> Total of (" & SelectedEntityIds.Count & ") Objects Selected")
                        End If
                    End If
                End If
            End If
        End Using
    End Sub

    ''' <summary> Selects objects with Min & Max Elevations & Extents within range.
    ''' </summary>
    Public Sub SelectByElev()
        SetCommandHelp(ActEdt, "")
        Using curTran As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Ask the user to select entities
            Dim psr As PromptSelectionResult = Nothing
            Dim pso As New PromptSelectionOptions
            pso.MessageForAdding = vbLf & "DS> Objects to Evaluate: "
            psr = ActEdt.GetSelection(pso)
            ' If the prompt status is OK, objects were selected
            If psr.Status = PromptStatus.OK Then
                'use prompts to input range
                Dim pdo1 As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Minimum Value:")
                ' Unlike the area filter, zero and negative elevations are allowed, because Z
                ' values may lie below the XY plane.
                pdo1.AllowZero = True
                pdo1.AllowNegative = True
                pdo1.AllowNone = True
                ' Double.MinValue is the most negative double, so Enter on both prompts keeps
                ' every entity whose extents can be read.
                pdo1.DefaultValue = Double.MinValue
                Dim pdr1 As PromptDoubleResult = ActEdt.GetDouble(pdo1)
                If (pdr1.Status = PromptStatus.OK) Then
                    Dim pdo2 As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Maximum Value:")
                    pdo2.AllowZero = True
                    pdo2.AllowNegative = True
                    pdo2.AllowNone = True
                    pdo2.DefaultValue = Double.MaxValue
                    Dim pdr2 As PromptDoubleResult = ActEdt.GetDouble(pdo2)
                    If (pdr2.Status = PromptStatus.OK) Then
                        ' Step through the objects in the selection set
                        Dim SelectedEntityIds As New List(Of ObjectId)
                        For Each selId As ObjectId In psr.Value.GetObjectIds()
                            ' Get the current entity
                            Dim CurrentEntity As Entity = CType(curTran.GetObject(selId, OpenMode.ForRead, False), Entity)
                            Try
                                ' The whole entity must lie inside the range: the lowest Z must
                                ' reach the minimum and the highest Z must not pass the maximum.
                                ' With min 0 and max 10, an entity from Z 2 to Z 12 is rejected.
                                Dim dblMinElev As Double = CurrentEntity.GeometricExtents.MinPoint.Z
                                Dim dblMaxElev As Double = CurrentEntity.GeometricExtents.MaxPoint.Z
                                If dblMinElev >= pdr1.Value AndAlso dblMaxElev <= pdr2.Value Then
                                    SelectedEntityIds.Add(selId)
                                End If
                            Catch ex As Teigha.Runtime.Exception
                            End Try
                        Next
                        ' If we have selected entities, lets make them the current selection
                        If SelectedEntityIds.Count > 0 Then
                            ActEdt.SetImpliedSelection(SelectedEntityIds.ToArray)
                            ActEdt.WriteMessage(vbCr & "DS> Total of (" & SelectedEntityIds.Count & ") Objects Selected")
                        End If
                    End If
                End If
            End If
        End Using
    End Sub

    ''' <summary> Selects objects which are not aligned in WCS.
    ''' </summary>
    Public Sub SelectNon()
        SetCommandHelp(ActEdt, "")
        Dim selset As New List(Of ObjectId)
        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Candidates come from ActSpc, not from a user selection, so no prompt is shown before
            ' the scan.
            For Each id As ObjectId In ActSpc
                Dim ent As Entity = CType(id.GetObject(OpenMode.ForRead), Entity)
                ' Reflection lets one loop cover every entity type that has a Normal property,
                ' without listing those types; entities with no such property are never selected.
                Dim props As PropertyInfo() = ent.GetType.GetProperties
                For Each prop As PropertyInfo In props
                    If prop.Name = "Normal" Then
                        Dim objectValue As Object = prop.GetValue(ent, Nothing)
                        Dim v3d As Vector3d = CType(objectValue, Vector3d)
                        ' Entities whose Normal passes SupExtVector3d.IsNormal are skipped; only
                        ' those that fail it are collected. Exit For stops the property scan after
                        ' the first property named Normal.
                        If SupExtVector3d.IsNormal(v3d) Then Exit For
                        selset.Add(id)
                        Exit For
                    End If
                Next prop
            Next id
            tr.Commit()
        End Using
        ' The result is reported either way, so an empty search is shown to the user rather than
        ' passing silently.
        If selset.Count > 0 Then
            ActEdt.SetImpliedSelection(selset.ToArray)
            EchoString(ActEdt, "DS> Total of (" & selset.Count & ") Objects Selected", True)
        Else
            EchoString(ActEdt, "DS> No Qualifying Objects Found !!!", True)
        End If
    End Sub

    ''' <summary> Applies the current color, layer, linetype, linetype scale and lineweight to the selected objects.
    ''' </summary>
    Public Sub SetCurrent()
        SetCommandHelp(ActEdt, "")
        Dim promptE As PromptSelectionResult = ActEdt.GetSelection()
        Dim skipped As Integer
        Dim objectIds As List(Of ObjectId)
        If promptE.Status = PromptStatus.OK Then
            skipped = 0
            objectIds = New List(Of ObjectId)(promptE.Value.GetObjectIds)
            Using trans As Transaction = ActDbs.TransactionManager.StartTransaction()
                For Each selId As ObjectId In objectIds
                    ' The third argument forces the entity open for write even on a locked layer,
                    ' which avoids an exception; the lock is then tested below so that such
                    ' entities are left untouched.
                    Dim ent As Entity = selId.GetObject(OpenMode.ForWrite, False, True)
                    ' The lock is judged on the entity's own layer before LayerId is reassigned,
                    ' so an entity is skipped only when its present layer is locked.
                    Dim curLayer As LayerTableRecord = ent.LayerId.GetObject(OpenMode.ForRead)
                    If Not curLayer.IsLocked Then
                        ent.Color = ActDbs.Cecolor
                        ent.LayerId = ActDbs.Clayer
                        ent.LinetypeId = ActDbs.Celtype
                        ent.LinetypeScale = ActDbs.Celtscale
                        ' All five properties are copied from the database's current settings
                        ' together, so an edited entity takes on exactly what newly drawn objects
                        ' would get.
                        ent.LineWeight = ActDbs.Celweight
                    Else
                        skipped += 1
                    End If
                Next
                trans.Commit()
            End Using
            ' Only skipped entities are reported; when none are skipped, no message is shown.
            If skipped > 0 Then EchoString(ActEdt, "DS> Total of (" & skipped & ") Locked Objects Ignored !!!", True)
        End If
    End Sub

    ''' <summary> Given the selected objects extents, creates a temporary polyclosure and calls _boundary command.
    ''' </summary>
    Public Sub ShrinkWrap()
        SetCommandHelp(ActEdt, "")
        ActEdt.WriteMessage(vbLf & "DS> Select Model Space Objects ...")
        Dim psr As PromptSelectionResult = ActEdt.GetSelection()
        If psr.Status = PromptStatus.OK Then
            Dim ext As New Extents3d
            Dim extSel As New Extents3d
            Dim plId As New ObjectId
            Dim ptTarg As Point3d
            Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
                ' Model space is opened for write because the temporary rectangle is appended to
                ' it.
                Dim curSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                Dim extFst As Boolean = True
                For Each itemID As ObjectId In psr.Value.GetObjectIds
                    Dim itm As Entity = itemID.GetObject(OpenMode.ForRead)
                    ' Only entities owned by model space add to the extents; those in other spaces
                    ' are ignored. The extFst flag makes the first one's extents the starting box,
                    ' and AddExtents widens it for each later one.
                    If itm.OwnerId = curSpc.ObjectId Then 'if in model space
                        If extFst Then ext = itm.GeometricExtents() Else ext.AddExtents(itm.GeometricExtents())
                        extFst = False
                    End If
                Next
                ' extSel keeps the selection's own extents before growing, because the pick point
                ' below is placed between the two boxes.
                extSel = ext
                ext = SupExtExtents3d.ExpandBy(ext, 1.1) 'grow by 10% to avoid confusing _boundary command
                Dim pnts As List(Of Point3d) = SupExtExtents3d.Points2D(ext)
                ' The rectangle is closed and its id kept, so the later transaction can reopen it
                ' after the boundary command and read its area.
                Dim ply As Polyline = SupExtBlockRec.AddLwPolyline(curSpc, pnts, Nothing)
                ply.Closed = True
                plId = ply.ObjectId
                tr.Commit()
            End Using
            DoEvents()
            ' The pick point must lie inside the rectangle but outside the objects, so the
            ' boundary traced is the outer region around the selection. It is taken halfway
            ' between the lower left corners of the grown rectangle and the selection extents.
            ptTarg = SupExtExtents3d.LowerLeft(ext).Add(SupExtExtents3d.LowerLeft(ext).GetVectorTo(SupExtExtents3d.LowerLeft(extSel)).MultiplyBy(0.5)) 'offset so _boundary doesn't get confused
            Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
                ' When the current view does not enclose the grown rectangle, the drawing is
                ' zoomed to it first, so the whole rectangle is on screen for the boundary
                ' tracing.
                If SupExtExtents3d.Encloses(CurrExtents(ActEdt), ext, False) = False Then ZoomWindow(ActEdt, ext.MinPoint, ext.MaxPoint, 0.05)
                ' The last object id before the command is noted so that NewObjectIds can then
                ' list only the entities the boundary command creates.
                Dim lastId As ObjectId = LastObjectId(ActDbs)
                ' Silence command echo during the boundary call. It is set back to its earlier
                ' value afterwards.
                Dim oldEcho As Object = Core.Application.GetSystemVariable("CMDECHO")
                ' CMDECHO is set to 0 for the call; the Finally block restores the saved value
                ' even if RunCommand throws.
                Core.Application.SetSystemVariable("CMDECHO", 0)
                Try
                    Using rb As New ResultBuffer
                        ' The buffer holds the command name, the pick point and an empty string,
                        ' which answers the next prompt as Enter and ends the command after one
                        ' pick.
                        rb.Add(New TypedValue(5005, "_-BOUNDARY"))
                        rb.Add(New TypedValue(5009, ptTarg))
                        rb.Add(New TypedValue(5005, ""))
                        RunCommand(rb)
                    End Using
                Finally
                    Core.Application.SetSystemVariable("CMDECHO", oldEcho)
                End Try
                ' Every id created after lastId is checked; each polyline among them is compared
                ' with the temporary rectangle.
                Dim idList As List(Of ObjectId) = NewObjectIds(ActDbs, lastId, Nothing)
                Dim plExt As Polyline = CType(plId.GetObject(OpenMode.ForWrite), Polyline)
                For Each pid As ObjectId In idList
                    Dim ent As Entity = pid.GetObject(OpenMode.ForWrite)
                    If TypeOf (ent) Is Polyline Then
                        Dim ply As Polyline = CType(ent, Polyline)
                        ' A new polyline whose area matches the rectangle's, within 1e-8, traces
                        ' the rectangle itself rather than the selection, so it is erased; the
                        ' others stay as the shrink-wrap result.
                        If (FuzzEqual(ply.Area, plExt.Area, 0.00000001)) Then ply.Erase()
                    End If
                Next
                ' The temporary rectangle is erased in the same transaction, so only the traced
                ' outline remains after the commit.
                plExt.Erase()
                tr.Commit()
            End Using
        End If
    End Sub

    ''' <summary> Moves the Nearest End of all selected Polylines Closed to the Selected Point.
    ''' </summary>
    Public Sub SnapEndsToPoint()
        SetCommandHelp(ActEdt, "")
        Dim filList(0) As TypedValue
        ' The selection filter uses DXF names, while the Select Case below matches the .NET type
        ' names, so LWPOLYLINE arrives as Polyline and POLYLINE arrives as either Polyline2d or
        ' Polyline3d.
        Dim strObjects As String = "LINE,LWPOLYLINE,MLINE,POLYLINE,SPLINE"
        filList.SetValue(New TypedValue(DxfCode.Start, strObjects), 0)
        Dim selFilter As SelectionFilter = New SelectionFilter(filList)
        Dim prs As PromptSelectionResult = ActEdt.GetSelection(selFilter)
        If prs.Status = PromptStatus.OK Then
            Dim pops As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Pick Point:")
            Dim popr As PromptPointResult = ActEdt.GetPoint(pops)
            If popr.Status = PromptStatus.OK Then
                Dim objIds() As ObjectId = prs.Value.GetObjectIds()
                Using trx As Transaction = Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                    ' The progress display is set to the object count and bumped once per object,
                    ' including types that no Case handles.
                    ProgressInit(ActEdt, "Evaluating: ", objIds.Length)
                    For Each objId As ObjectId In objIds
                        Dim ent As Entity = CType(trx.GetObject(objId, OpenMode.ForWrite, False), Entity)
                        Select Case ent.GetType.Name
                            Case "Line"
                                Dim lin As Line = CType(ent, Line)
                                ' The nearer end moves to the pick point; because the test is a
                                ' strict less-than, a tie moves the end point. With the start 3
                                ' away and the end 5 away, the start moves.
                                If SupExtPoint3d.DistanceTo(popr.Value, lin.StartPoint, False) < SupExtPoint3d.DistanceTo(popr.Value, lin.EndPoint, False) Then
                                    lin.StartPoint = popr.Value
                                Else
                                    lin.EndPoint = popr.Value
                                End If
                            Case "Mline"
                                Dim mln As Mline = CType(ent, Mline)
                                ' Closed mlines have no free end, so they are left unchanged; the
                                ' same rule holds for each polyline and spline case below.
                                If mln.IsClosed = False Then
                                    If SupExtPoint3d.DistanceTo(popr.Value, mln.VertexAt(0), False) < SupExtPoint3d.DistanceTo(popr.Value, mln.VertexAt(mln.NumberOfVertices - 1), False) Then
                                        mln.MoveVertexAt(0, popr.Value)
                                    Else
                                        mln.MoveVertexAt(mln.NumberOfVertices - 1, popr.Value)
                                    End If
                                    mln.Visible = False
                                    mln.Visible = True
                                End If
                            Case "Polyline"
                                Dim pol As Polyline = CType(ent, Polyline)
                                If pol.Closed = False Then
                                    If SupExtPoint3d.DistanceTo(popr.Value, pol.StartPoint, False) < SupExtPoint3d.DistanceTo(popr.Value, pol.EndPoint, False) Then
                                        ' SetPointAt takes a 2D point, so only the picked X and Y
                                        ' are used and the lightweight polyline keeps its own
                                        ' elevation.
                                        pol.SetPointAt(0, New Point2d(popr.Value.X, popr.Value.Y))
                                    Else
                                        pol.SetPointAt(pol.NumberOfVertices - 1, New Point2d(popr.Value.X, popr.Value.Y))
                                    End If
                                End If
                            Case "Polyline2d"
                                Dim p2d As Polyline2d = CType(ent, Polyline2d)
                                Dim twist As Boolean = False
                                If p2d.Closed = False Then
                                    If SupExtPoint3d.DistanceTo(popr.Value, p2d.StartPoint, False) < SupExtPoint3d.DistanceTo(popr.Value, p2d.EndPoint, False) Then
                                        ' twist True means the start is nearer and the first
                                        ' vertex moves; False moves the last vertex.
                                        twist = True
                                    Else
                                        twist = False
                                    End If
                                    Dim count As Integer = 0
                                    ' The vertices are counted in a first pass because the index
                                    ' of the last vertex is needed before the second pass can stop
                                    ' at it.
                                    For Each vid As ObjectId In p2d
                                        count += 1
                                    Next
                                    Dim index As Integer = 0
                                    For Each vid As ObjectId In p2d
                                        Dim v2d As Vertex2d = CType(trx.GetObject(vid, OpenMode.ForWrite), Vertex2d)
                                        ' The second pass opens only the vertex that must move,
                                        ' then exits; for example, with four vertices and twist
                                        ' False it stops at index 3.
                                        If twist And index = 0 Then
                                            v2d.Position = popr.Value
                                            Exit For
                                        ElseIf Not twist And index = count - 1 Then
                                            v2d.Position = popr.Value
                                            Exit For
                                        End If
                                        index += 1
                                    Next
                                End If
                            Case "Polyline3d"
                                Dim p3d As Polyline3d = CType(ent, Polyline3d)
                                Dim twist As Boolean = False
                                If p3d.Closed = False Then
                                    If SupExtPoint3d.DistanceTo(popr.Value, p3d.StartPoint, False) < SupExtPoint3d.DistanceTo(popr.Value, p3d.EndPoint, False) Then
                                        ' Same two-pass method as the 2D case, but each vertex is
                                        ' opened as a PolylineVertex3d and takes the full 3D pick
                                        ' point.
                                        twist = True
                                    Else
                                        twist = False
                                    End If
                                    Dim count As Integer = 0
                                    For Each vid As ObjectId In p3d
                                        count += 1
                                    Next
                                    Dim index As Integer = 0
                                    For Each vid As ObjectId In p3d
                                        Dim v3d As PolylineVertex3d = CType(trx.GetObject(vid, OpenMode.ForWrite), PolylineVertex3d)
                                        If twist And index = 0 Then
                                            v3d.Position = popr.Value
                                            Exit For
                                        ElseIf Not twist And index = count - 1 Then
                                            v3d.Position = popr.Value
                                            Exit For
                                        End If
                                        index += 1
                                    Next
                                End If
                            Case "Spline"
                                Dim spl As Spline = CType(ent, Spline)
                                If spl.Closed = False Then
                                    If SupExtPoint3d.DistanceTo(popr.Value, spl.StartPoint, False) < SupExtPoint3d.DistanceTo(popr.Value, spl.EndPoint, False) Then
                                        ' Only the first or last fit point, or control point when
                                        ' there are no fit points, is replaced. Closed splines are skipped.
                                        If spl.NumFitPoints > 0 Then
                                            spl.SetFitPointAt(0, popr.Value)
                                        Else
                                            spl.SetControlPointAt(0, popr.Value)
                                        End If
                                    Else
                                        If spl.NumFitPoints > 0 Then
                                            spl.SetFitPointAt(spl.NumFitPoints - 1, popr.Value)
                                        Else
                                            spl.SetControlPointAt(spl.NumControlPoints - 1, popr.Value)
                                        End If
                                    End If
                                End If
                        End Select
                        ' ProgressStop comes before Commit, so the progress display is closed
                        ' before the edits are saved.
                        ProgressBump(ActEdt)
                    Next
                    ProgressStop(ActEdt)
                    trx.Commit()
                End Using
            End If
        End If
    End Sub

    ''' <summary> Removes Xdata from Selected Objects by resetting the entry of each application that holds Xdata.
    ''' </summary>
    Public Sub XDataStrip()
        SetCommandHelp(ActEdt, "")
        EchoString(ActEdt, "DS Select Objects to Remove Xdata ...", True)
        Dim prs As PromptSelectionResult = ActEdt.GetSelection()
        If prs.Status = PromptStatus.OK Then
            Using trx As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each obid As ObjectId In prs.Value.GetObjectIds
                    Dim ent As Entity = CType(trx.GetObject(obid, OpenMode.ForWrite, False), Entity)
                    ' Entities without Xdata are skipped, so they are opened but left unchanged.
                    If ent.XData IsNot Nothing Then
                        Dim keep As New List(Of String)
                        Dim rb As ResultBuffer = ent.XData
                        For Each rbv As TypedValue In rb
                            ' Each 1001 entry in the buffer names an application, so keep ends up
                            ' listing every application that has data on the entity.
                            If rbv.TypeCode = 1001 Then keep.Add(rbv.Value.ToString)
                        Next
                        For Each str As String In keep
                            ' Assigning a buffer that holds only one application's name replaces
                            ' that application's Xdata with none; doing this once for each
                            ' collected name clears them all.
                            ent.XData = New ResultBuffer(New TypedValue(1001, str))
                        Next
                    End If
                Next
                ' The single commit saves the changes to every selected entity at once.
                trx.Commit()
            End Using
        End If
    End Sub

End Module
