' Runs a keyword-driven set of 3DFACE tools from one AutoCAD command: the user picks an option,
' then selects faces (or lines for Restore), and a single model-space transaction applies the
' chosen operation. The last option chosen is stored in the registry and offered as the default
' next time. Every branch shares the selected id list, the transaction and the write-opened model
' space record. Nothing reaches the drawing until the commit at the end, and that commit runs only
' after both the option prompt and the selection succeed. Geometry work is handed to the SupExt
' and Sup helper modules.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Module FacCmdUtils
    ''' <summary>
    ''' Drives the whole command: option prompt, selection filtered by entity type, then one Select
    ''' Case branch, all inside one transaction. Cancelling either prompt ends the command without
    ''' starting a transaction.
    ''' </summary>
    Public Sub FaceCmds()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim pKeyOpts As New PromptKeywordOptions(vbCrLf & "DS> Option:")
        pKeyOpts.Keywords.Add("Boundaries")
        pKeyOpts.Keywords.Add("Direction")
        pKeyOpts.Keywords.Add("edGes")
        pKeyOpts.Keywords.Add("Elevation")
        pKeyOpts.Keywords.Add("eXplode")
        pKeyOpts.Keywords.Add("Location")
        pKeyOpts.Keywords.Add("Normals")
        pKeyOpts.Keywords.Add("Offsets")
        pKeyOpts.Keywords.Add("Point")
        pKeyOpts.Keywords.Add("Restore")
        pKeyOpts.Keywords.Add("Stats")
        pKeyOpts.Keywords.Add("subdiVide")
        ' The default keyword is read from the ToolPac/SurFacCmd/PrcOpt registry value, falling
        ' back to "Stats" when nothing is stored. Because of the write below, pressing Enter
        ' repeats the last option used.
        pKeyOpts.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", "SurFacCmd", "PrcOpt", "Stats")
        Dim pKeyRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(pKeyOpts)
        If pKeyRes.Status = PromptStatus.OK Then
            ' The choice is saved before the selection prompt, so it is kept even if the user then
            ' cancels the selection.
            SupExtRegistry.RegPutValue("ToolPac", "SurFacCmd", "PrcOpt", pKeyRes.StringResult) 'RegWrite ...

            'Build Selection Filter
            Dim acTypValAr(0) As TypedValue
            Dim sValue As String
            ' Restore rebuilds faces from LINE entities, so only that option filters for lines;
            ' every other option selects 3DFACE entities. ToUpper lets the comparison ignore the
            ' keyword's mixed-case spelling.
            sValue = IIf(pKeyRes.StringResult.ToUpper = "RESTORE", "LINE", "3DFACE")
            acTypValAr.SetValue(New TypedValue(DxfCode.Start, sValue), 0)
            Dim acSeFilter As New SelectionFilter(acTypValAr)
            'Request for objects to be selected in the drawing area
            Dim pSelectionResult As PromptSelectionResult
            pSelectionResult = SupExtEditor.ActEdt.GetSelection(acSeFilter)
            'If the prompt status is OK, objects were selected
            If pSelectionResult.Status = PromptStatus.OK Then
                ' The selected ids are copied into a List so branches can loop over them
                ' repeatedly and pass the whole set to ObjectErase.
                Dim faceIds As New List(Of ObjectId)(pSelectionResult.Value.GetObjectIds)
                Dim acDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
                Using acTrans As Transaction = acDbs.TransactionManager.StartTransaction
                    Dim acBlkTbl As BlockTable = acDbs.BlockTableId.GetObject(OpenMode.ForRead)
                    ' Model space is opened for write once, up front, so branches that add faces,
                    ' lines or points can append to it without reopening it.
                    Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Each Case matches the upper-cased global keyword name, so "eXplode" arrives
                    ' here as "EXPLODE".
                    Select Case pKeyRes.StringResult.ToUpper
                        Case Is = "BOUNDARIES"
                            'Method: Explode Face into Polylines
                            'Dissolve Faces into Region
                            'Explode Region into Polylines
                            Dim dtStart As Date = Date.Now
                            ' The trailing False on EchoString and the DoEvents call let the
                            ' progress text appear before the long region work starts; the line at
                            ' the end of this branch echoes the final message with True.
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Dissolving Faces, Forming Polylines ... ", False)
                            SupGenSystem.DoEvents()
                            Dim acDbObjCol As New DBObjectCollection : Dim acSolObjCol As DBObjectCollection = Nothing
                            Dim uniPnts As List(Of Point3d) : Dim acPoly As Polyline : Dim acObjId As ObjectId
                            For Each acObjId In faceIds
                                ' Each face becomes a closed lightweight polyline built from the
                                ' point list that SupExtFace.UniquePoints returns, so a triangle
                                ' stored as a four-corner face gives a three-vertex polyline.
                                uniPnts = SupExtFace.UniquePoints(acObjId.GetObject(OpenMode.ForRead))
                                acPoly = New Polyline(uniPnts.Count)
                                For i As Integer = 0 To uniPnts.Count - 1
                                    ' Vertices are added with zero bulge and zero start and end
                                    ' width, so every side is a straight segment.
                                    acPoly.AddVertexAt(i, SupExtPoint3d.To2D(uniPnts(i)), 0, 0, 0)
                                Next
                                acPoly.Closed = True
                                ' Polylines with zero area, such as faces whose points are
                                ' collinear in plan, are left out so they never reach
                                ' Region.CreateFromCurves.
                                If acPoly.Area > 0 Then acDbObjCol.Add(acPoly)
                            Next
                            ' CreateFromCurves returns one region per closed loop. Below, the
                            ' first region absorbs the others through BoolUnite, and each merged
                            ' region is disposed right away because only the first survives.
                            acSolObjCol = Region.CreateFromCurves(acDbObjCol)
                            Using acReg As Region = acSolObjCol.Item(0)
                                For i As Integer = 1 To acSolObjCol.Count - 1
                                    acReg.BooleanOperation(BooleanOperationType.BoolUnite, DirectCast(acSolObjCol.Item(i), Region)) : acSolObjCol(i).Dispose()
                                Next
                                ' The dissolved outline of all faces is turned back into polylines
                                ' by SupExtRegion.ToPolylines. Each one is appended to ActSpc and
                                ' registered with the transaction so the commit keeps it.
                                Dim acEntCol As DBObjectCollection = SupExtRegion.ToPolylines(acReg)
                                For Each acDbObj As DBObject In acEntCol
                                    SupExtEditor.ActSpc.AppendEntity(acDbObj)
                                    acTrans.AddNewlyCreatedDBObject(acDbObj, True)
                                Next
                            End Using
                            ' The temporary per-face polylines were never added to the database,
                            ' so they are disposed here by hand.
                            For Each acDbObj As DBObject In acDbObjCol : acDbObj.Dispose() : Next
                            ' Elapsed wall-clock time is shown with four decimals, for example a
                            ' run of 1.23456 s prints "1.2346 Seconds".
                            Dim dtElap As TimeSpan = Date.Now.Subtract(dtStart) : SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Dissolving Faces, Forming Polylines ... " & dtElap.TotalSeconds.ToString("0.0000 Seconds"), True) : SupGenSystem.DoEvents()
                        Case Is = "DIRECTION" 'Set Direction
                            Dim pDirOpts As New PromptKeywordOptions(vbCrLf & "DS> Set Direction ")
                            pDirOpts.Keywords.Add("clockWise")
                            pDirOpts.Keywords.Add("Counterclockwise")
                            pDirOpts.Keywords.Default = "Counterclockwise"
                            Dim pDirRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(pDirOpts)
                            If pDirRes.Status = PromptStatus.OK Then
                                ' GetKeywords returns the global keyword name exactly as it was
                                ' added, so the case-sensitive comparison against "clockWise" is
                                ' reliable. Any other answer means counterclockwise.
                                Dim bClkWis As Boolean = IIf(pDirRes.StringResult = "clockWise", True, False)
                                For Each faceId As ObjectId In faceIds
                                    Dim acFace As Face = faceId.GetObject(OpenMode.ForRead)
                                    ' Only faces whose orientation differs from the one requested
                                    ' are upgraded to write and reversed. Faces already in the
                                    ' wanted direction stay read-only and unchanged, so running
                                    ' the option twice gives the same result.
                                    If (SupExtFace.IsClockwise(acFace) <> bClkWis) Then acFace.UpgradeOpen() : SupExtFace.Reverse(acFace)
                                Next
                            End If
                        Case Is = "EDGES"
                            Dim pSubOpts As New PromptKeywordOptions(vbCrLf & "DS> SubOption:")
                            pSubOpts.Keywords.Add("Display")
                            pSubOpts.Keywords.Add("oN")
                            pSubOpts.Keywords.Add("Off")
                            pSubOpts.Keywords.Default = "Display"
                            Dim pSubRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(pSubOpts)
                            If pSubRes.Status = PromptStatus.OK Then
                                Select Case pSubRes.StringResult.ToUpper
                                    ' Display, On and Off all act on every 3DFACE in the drawing
                                    ' found by SelectAll, not just on the faces picked earlier.
                                    Case Is = "DISPLAY"
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Displaying All Faces ... ", False)
                                        Dim strDxfName(0) As TypedValue : strDxfName.SetValue(New TypedValue(DxfCode.Start, "3DFACE"), 0) : Dim selFilter As New SelectionFilter(strDxfName)
                                        Dim selRes As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(selFilter)
                                        If selRes.Status = PromptStatus.OK Then
                                            Dim objId As ObjectId
                                            For Each objId In selRes.Value.GetObjectIds
                                                Dim Face As Face = acTrans.GetObject(objId, OpenMode.ForRead)
                                                ' DrawVector draws temporary vectors in colour 7
                                                ' without highlighting, tracing the edge loop
                                                ' 0-1-2-3-0. These are screen-only graphics: they
                                                ' are not database objects and vanish on the next
                                                ' regen.
                                                SupExtEditor.ActEdt.DrawVector(Face.GetVertexAt(0), Face.GetVertexAt(1), 7, False)
                                                SupExtEditor.ActEdt.DrawVector(Face.GetVertexAt(1), Face.GetVertexAt(2), 7, False)
                                                SupExtEditor.ActEdt.DrawVector(Face.GetVertexAt(2), Face.GetVertexAt(3), 7, False)
                                                SupExtEditor.ActEdt.DrawVector(Face.GetVertexAt(3), Face.GetVertexAt(0), 7, False)
                                            Next objId
                                        End If
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Displaying All Faces ... Done.", True)
                                    Case Is = "ON"
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Turning On All Face Edges ... ", False)
                                        Dim strDxfName(0) As TypedValue : strDxfName.SetValue(New TypedValue(DxfCode.Start, "3DFACE"), 0) : Dim selFilter As New SelectionFilter(strDxfName)
                                        Dim selRes As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(selFilter)
                                        If selRes.Status = PromptStatus.OK Then
                                            Dim objId As ObjectId
                                            For Each objId In selRes.Value.GetObjectIds
                                                Dim Face As Face = acTrans.GetObject(objId, OpenMode.ForWrite)
                                                ' Edge indices 0 to 3 cover all four sides of a
                                                ' face, so every edge becomes visible whatever its
                                                ' earlier state.
                                                For i As Int16 = 0 To 3 : Face.MakeEdgeVisibleAt(i) : Next
                                            Next objId
                                        End If
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Turning On All Face Edges ... Done.", True)
                                    Case Is = "OFF"
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Turning Off All Face Edges ... ", False)
                                        Dim strDxfName(0) As TypedValue : strDxfName.SetValue(New TypedValue(DxfCode.Start, "3DFACE"), 0) : Dim selFilter As New SelectionFilter(strDxfName)
                                        Dim selRes As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(selFilter)
                                        If selRes.Status = PromptStatus.OK Then
                                            Dim objId As ObjectId
                                            For Each objId In selRes.Value.GetObjectIds
                                                Dim Face As Face = acTrans.GetObject(objId, OpenMode.ForWrite)
                                                ' Mirrors the On branch: all four edges of every
                                                ' face in the drawing are hidden.
                                                For i As Int16 = 0 To 3 : Face.MakeEdgeInvisibleAt(i) : Next
                                            Next objId
                                        End If
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Turning Off All Face Edges ... Done.", True)
                                End Select
                            End If
                        Case Is = "ELEVATION"
                            Dim pElvOpts As New PromptKeywordOptions(vbCrLf & "DS> SubOption:")
                            pElvOpts.Keywords.Add("Flatten")
                            pElvOpts.Keywords.Add("Elevate")
                            pElvOpts.Keywords.Default = "Flatten"
                            Dim pElvRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(pElvOpts)
                            If pElvRes.Status = PromptStatus.OK Then
                                Dim sElvType As String = ""
                                ' The first prompt only picks the wording of the number prompt.
                                ' The same answer is tested again below to decide between an
                                ' absolute elevation and a relative move.
                                If pElvRes.StringResult = "Flatten" Then
                                    sElvType = "DS> Flatten Elevation:"
                                Else
                                    sElvType = "DS> Vertical Difference:"
                                End If
                                Dim pDbleOpts As New PromptDoubleOptions(vbCrLf & sElvType)
                                ' With a default of 0, pressing Enter flattens to elevation 0
                                ' under Flatten, and changes nothing under Elevate.
                                pDbleOpts.DefaultValue = 0
                                Dim pDbleRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pDbleOpts)
                                If pDbleRes.Status = PromptStatus.OK Then
                                    If pElvRes.StringResult = "Flatten" Then
                                        For Each acObjId As ObjectId In faceIds
                                            Dim acFace As Face = acObjId.GetObject(OpenMode.ForWrite)
                                            ' Flatten hands the typed value to SupExtFace.Flatten
                                            ' for each selected face.
                                            SupExtFace.Flatten(acFace, pDbleRes.Value)
                                        Next
                                    Else
                                        ' A vertical difference of zero skips the loop, so no face
                                        ' is opened for write.
                                        If pDbleRes.Value.Equals(0) Then
                                        Else
                                            ' Elevate moves each face straight along Z; for
                                            ' example, an entry of -2.5 lowers every face 2.5
                                            ' units and leaves X and Y unchanged.
                                            Dim acVec As New Vector3d(0, 0, pDbleRes.Value)
                                            For Each acObjId As ObjectId In faceIds
                                                CType(acObjId.GetObject(OpenMode.ForWrite), Face).TransformBy(Matrix3d.Displacement(acVec))
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        Case Is = "EXPLODE" 'Explode
                            Dim acSegList As New List(Of Segment)
                            For Each acObjId As ObjectId In faceIds
                                Dim acFace As Face = acObjId.GetObject(OpenMode.ForWrite)
                                For i As Integer = 0 To 3
                                    ' Wraps the edge index so the fourth edge runs from vertex 3
                                    ' back to vertex 0; for i = 3, iNext = 0.
                                    Dim iNext As Integer = IIf(i < 3, i + 1, 0)
                                    Dim acSeg As New Segment(acFace.GetVertexAt(i), acFace.GetVertexAt(iNext))
                                    ' Edges with zero plan length are dropped, such as the
                                    ' collapsed edge of a triangle whose third and fourth vertices
                                    ' coincide. Edges already in the list are also dropped,
                                    ' checked through SegmentList.Contains on their end points, so
                                    ' an edge shared by neighbouring faces makes only one line.
                                    If acSeg.Length2D > 0 AndAlso Not SegmentList.Contains(acSegList, acSeg.BegPnt, acSeg.EndPnt) Then acSegList.Add(acSeg)
                                Next
                            Next
                            For Each acSeg As Segment In acSegList
                                Dim acLn As New Line(acSeg.BegPnt, acSeg.EndPnt)
                                ' Lines go into ActSpc through the same transaction, so they are
                                ' saved by the commit at the end.
                                SupExtEditor.ActSpc.AppendEntity(acLn) : acTrans.AddNewlyCreatedDBObject(acLn, True)
                            Next
                            ' The source faces are erased only after every edge line has been
                            ' created.
                            SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, faceIds)
                        Case Is = "LOCATION" 'Insert Points
                            Dim bExit As Boolean = False
                            ' Points are requested repeatedly until GetPoint returns anything but
                            ' OK, such as Enter or Esc; each accepted pick can add at most one
                            ' point.
                            Do Until bExit = True
                                Dim pPntOpts As New PromptPointOptions(vbLf & "DS> Pick Point:")
                                Dim pPntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(pPntOpts)
                                If pPntRes.Status = PromptStatus.OK Then
                                    For Each acObjId As ObjectId In faceIds
                                        Dim uniPnts As List(Of Point3d) = SupExtFace.UniquePoints(acObjId.GetObject(OpenMode.ForWrite))
                                        ' Faces are tested in selection order, and only the first
                                        ' face that encloses the picked point supplies an
                                        ' elevation; the Exit For lines stop the search after it.
                                        If SupExtPoint3d.Encloses(uniPnts, pPntRes.Value) Then
                                            ' ElevationAt on a Triangle built from the face's
                                            ' points gives the surface Z under the picked X,Y.
                                            Dim dElev As Double = New Triangle(uniPnts).ElevationAt(pPntRes.Value)
                                            ' When the returned elevation is not greater than
                                            ' Double.MinValue, no point is added for this pick and
                                            ' the search ends.
                                            If Not (dElev > Double.MinValue) Then Exit For
                                            ' The new point keeps the picked X and Y and takes the
                                            ' interpolated Z, so for example a pick at (100, 50,
                                            ' 0) over a face at elevation 12.4 gives a point at
                                            ' (100, 50, 12.4).
                                            SupExtBlockRec.AddPoint(acBlkTblRec, New Point3d(pPntRes.Value.X, pPntRes.Value.Y, dElev))
                                            Exit For
                                        End If
                                    Next
                                Else
                                    bExit = True
                                End If
                            Loop
                        Case Is = "MERGE" 'Merge, Find Underline where faces contain only two differ3nt points - (insert new at least common point)
                            If faceIds.Count > 1 Then
                                Dim acExcIdColA As New List(Of ObjectId) : Dim acExcIdColB As New List(Of ObjectId)
                                For Each acObjId As ObjectId In faceIds
                                    If Not acExcIdColA.Contains(acObjId) AndAlso Not acExcIdColB.Contains(acObjId) Then
                                        Dim acFace As Face = acObjId.GetObject(OpenMode.ForWrite)
                                        Dim uniPnts As List(Of Point3d) = SupExtFace.UniquePoints(acFace)
                                        If uniPnts.Count = 3 Then
                                            For Each acObjIdCom As ObjectId In faceIds
                                                If Not acObjIdCom.Equals(acObjId) AndAlso Not acExcIdColA.Contains(acObjIdCom) AndAlso Not acExcIdColB.Contains(acObjIdCom) Then
                                                    Dim uniComPnts As List(Of Point3d) = SupExtFace.UniquePoints(acObjIdCom.GetObject(OpenMode.ForWrite))
                                                    If uniComPnts.Count = 3 Then
                                                        Dim dupPnts As List(Of Point3d) = SupExtPoint3d.Contains(uniPnts, uniComPnts)
                                                        If dupPnts.Count = 2 Then
                                                            Dim dblTri As Double = System.Math.Abs(SupExtPoint3d.Area(uniPnts)) + System.Math.Abs(SupExtPoint3d.Area(uniComPnts))
                                                            uniComPnts.Remove(dupPnts.Item(0)) : uniComPnts.Remove(dupPnts.Item(1))
                                                            Dim newPnts As New List(Of Point3d)
                                                            For i As Integer = 1 To 3
                                                                newPnts = New List(Of Point3d)(uniPnts.ToArray)
                                                                newPnts.Insert(i, uniComPnts.Item(0))
                                                                If SupGenDouble.FuzzEqual(System.Math.Abs(SupExtPoint3d.Area(newPnts)), dblTri, 0.0001) Then
                                                                    SupExtEntity.SetPoints(acFace, newPnts, 1)
                                                                    acFace.ColorIndex = 1 : acExcIdColB.Add(acObjId) : acExcIdColA.Add(acObjIdCom)
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                                SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs(), acExcIdColA)
                            Else
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Merge requires two or more selected faces !!!", True)
                            End If
                        Case Is = "NORMALS" 'Draw Face Normals
                            ' The normal from SupExtFace.Normal is multiplied by this scale, so 2
                            ' draws each normal line twice the length of the vector returned.
                            Dim pDbleOpts As New PromptDoubleOptions(vbCrLf & "DS> Vector Scale:") : pDbleOpts.DefaultValue = 1
                            Dim pDbleRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pDbleOpts)
                            If pDbleRes.Status = PromptStatus.OK Then
                                For Each acObjId As ObjectId In faceIds
                                    Dim acFace As Face = acObjId.GetObject(OpenMode.ForRead)
                                    ' Only faces that SupExtFace.IsTriangle accepts get a normal
                                    ' line; the others are passed over silently.
                                    If SupExtFace.IsTriangle(acFace) Then
                                        Using acLine As New Line
                                            acLine.SetDatabaseDefaults()
                                            Dim acNrm As Vector3d = SupExtFace.Normal(acFace)
                                            acNrm = acNrm.MultiplyBy(pDbleRes.Value)
                                            ' Each line starts at the face centroid and ends at
                                            ' the centroid plus the scaled normal, so its
                                            ' direction follows the face's winding.
                                            acLine.StartPoint = SupExtFace.Centroid(acFace)
                                            acLine.EndPoint = acLine.StartPoint.Add(acNrm)
                                            acBlkTblRec.AppendEntity(acLine)
                                            acTrans.AddNewlyCreatedDBObject(acLine, True)
                                        End Using
                                    End If
                                Next
                            End If
                        Case Is = "OFFSETS" 'Create Offset
                            Dim pDbleOpts As New PromptDoubleOptions(vbCrLf & "DS> Offset Distance:")
                            pDbleOpts.DefaultValue = 1
                            Dim pDbleRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pDbleOpts)
                            If pDbleRes.Status = PromptStatus.OK Then
                                For Each acObjId As ObjectId In faceIds
                                    Dim acFace As Face = acObjId.GetObject(OpenMode.ForRead)
                                    If SupExtFace.IsTriangle(acFace) Then
                                        ' The offset copy is a Clone of the triangle, moved to the
                                        ' current layer with ByLayer colour so it does not keep
                                        ' the source face's layer and colour.
                                        Using newFace As Face = acFace.Clone
                                            newFace.LayerId = SupExtDatabase.ActDbs.Clayer : newFace.ColorIndex = ColorByLayer
                                            Dim acNrm As Vector3d = SupExtFace.Normal(acFace)
                                            acNrm = acNrm.MultiplyBy(pDbleRes.Value)
                                            ' PromptDoubleOptions accepts negative input here, so
                                            ' a negative distance moves the copy to the opposite
                                            ' side along the face normal.
                                            newFace.TransformBy(Matrix3d.Displacement(acNrm))
                                            acBlkTblRec.AppendEntity(newFace)
                                            acTrans.AddNewlyCreatedDBObject(newFace, True)
                                        End Using
                                    End If
                                Next
                            End If
                        Case Is = "POINT" 'Transform Nearby Coincident Vertices
                            Dim pPntOpts As New PromptPointOptions(vbLf & "DS> New Point:")
                            Dim pPntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(pPntOpts)
                            If pPntRes.Status = PromptStatus.OK Then
                                ' The tolerance radius comes from SupExtEditor.GetRadius measured
                                ' from the new point; a result of zero or less changes nothing.
                                Dim dTolRadius As Double = SupExtEditor.GetRadius(SupExtEditor.ActEdt, pPntRes.Value)
                                If dTolRadius > 0 Then
                                    For Each acObjId As ObjectId In faceIds
                                        Dim acFace As Face = acObjId.GetObject(OpenMode.ForWrite)
                                        For i As Integer = 0 To 3
                                            ' Every vertex of every selected face that lies within
                                            ' the radius is moved onto the same new point.
                                            ' Vertices that neighbouring faces shared stay
                                            ' coincident, and the mesh stays connected.
                                            If SupGenMath.Distance(acFace.GetVertexAt(i), pPntRes.Value, False) <= dTolRadius Then acFace.SetVertexAt(i, pPntRes.Value)
                                        Next
                                    Next
                                End If
                            End If
                        Case Is = "RESTORE" 'Restore
                            ' intCount counts rebuilt faces for the final message. acPntCol keeps
                            ' the 3D end points so their Z values can be recovered after the
                            ' plan-only region work.
                            Dim intCount As Integer = 0 : Dim acBotSegCol As New List(Of Segment) : Dim acPntCol As New List(Of Point3d)
                            For Each acObjId As ObjectId In faceIds
                                Dim acLine As Line = acObjId.GetObject(OpenMode.ForRead)
                                ' CheckAdd collects the selected lines' end points into acPntCol.
                                SupExtPoint3d.CheckAdd(acPntCol, acLine.StartPoint) : SupExtPoint3d.CheckAdd(acPntCol, acLine.EndPoint)
                                Dim acSeg As New Segment(acLine.StartPoint, acLine.EndPoint)
                                ' Duplicate and zero-plan-length lines are filtered exactly as in
                                ' Explode, so overlapping lines give one boundary segment.
                                If acSeg.Length2D > 0 AndAlso Not SegmentList.Contains(acBotSegCol, acSeg.BegPnt, acSeg.EndPnt) Then acBotSegCol.Add(acSeg)
                            Next
                            Dim acLnCol As New DBObjectCollection
                            For Each acSeg As Segment In acBotSegCol
                                ' The working lines are flattened to Z = 0 so all curves lie in
                                ' one plane before Region.CreateFromCurves.
                                Dim p0 As New Point3d(acSeg.BegPnt.X, acSeg.BegPnt.Y, 0), p1 As New Point3d(acSeg.EndPnt.X, acSeg.EndPnt.Y, 0)
                                acLnCol.Add(New Line(p0, p1))
                            Next
                            Dim acRegCol As DBObjectCollection : Dim acReg As Region : Dim acPoly As DBObjectCollection
                            Try
                                acRegCol = Region.CreateFromCurves(acLnCol)
                                For Each acReg In acRegCol
                                    If Not acReg Is Nothing Then
                                        ' Each closed loop found becomes a region and then
                                        ' polylines. Only a region that yields exactly one
                                        ' polyline with three or four vertices is turned back into
                                        ' a face; larger loops are skipped.
                                        acPoly = SupExtRegion.ToPolylines(acReg)
                                        If acPoly.Count = 1 Then
                                            Using acDbObj As Polyline = acPoly.Item(0)
                                                If SupExtInteger.Between(acDbObj.NumberOfVertices, 3, 4) Then
                                                    Dim OrdPntCol As New List(Of Point3d)
                                                    For i As Integer = 0 To acDbObj.NumberOfVertices - 1
                                                        Dim Vtx As Point2d = acDbObj.GetPoint2dAt(i)
                                                        For j As Integer = 0 To acPntCol.Count - 1
                                                            ' Each plan vertex is matched to a stored 3D point
                                                            ' by X and Y rounded to four decimals, which
                                                            ' restores its elevation; for example, vertex
                                                            ' (10.00004, 5) matches stored point (10.0, 5.0,
                                                            ' 12.3) and gets Z 12.3.
                                                            If SupGenDouble.RoundTo(acPntCol.Item(j).X, 4) = SupGenDouble.RoundTo(Vtx.X, 4) Then
                                                                If SupGenDouble.RoundTo(acPntCol.Item(j).Y, 4) = SupGenDouble.RoundTo(Vtx.Y, 4) Then
                                                                    OrdPntCol.Add(acPntCol.Item(j)) : Exit For
                                                                End If
                                                            End If
                                                        Next
                                                    Next
                                                    ' A three-vertex loop is padded by repeating its
                                                    ' first point, giving the four corners that AddFace
                                                    ' takes, in the usual triangle-face form.
                                                    If OrdPntCol.Count = 3 Then OrdPntCol.Add(OrdPntCol.Item(0))
                                                    SupExtBlockRec.AddFace(acBlkTblRec, OrdPntCol.Item(0), OrdPntCol.Item(1), OrdPntCol.Item(2), OrdPntCol.Item(3))
                                                    intCount += 1
                                                End If
                                            End Using
                                        End If
                                        ' The polyline collection and the region are disposed here
                                        ' because they exist only in memory and were never added
                                        ' to the database.
                                        acPoly.Dispose()
                                    End If
                                    acReg.Dispose()
                                Next
                                ' The source lines are erased only when the DELOBJ system variable
                                ' is 1; otherwise they stay beside the rebuilt faces.
                                If Core.Application.GetSystemVariable("DELOBJ") = 1 Then SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, faceIds)
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Restored (" & intCount & ") 3dFace Objects", True)
                            Catch ex As Exception : MsgBox("Error Building Region Collection", MsgBoxStyle.Exclamation, "3dFace Reconstruct")
                            Finally : For Each acDbObj As Line In acLnCol : acDbObj.Dispose() : Next
                            End Try
                        ' Statistics are gathered over triangles, so every face is first reduced
                        ' to one or two Triangle objects.
                        Case Is = "STATS" 'Stats
                            Dim acTriList As New List(Of Triangle)
                            For Each acObjId As ObjectId In faceIds
                                Dim acFace As Face = acObjId.GetObject(OpenMode.ForRead)
                                Dim facePnts As List(Of Point3d) = SupExtFace.Points(acFace)
                                Dim uniPnts As List(Of Point3d) = SupExtFace.UniquePoints(acFace)
                                ' A face with three distinct points gives one triangle. Any other
                                ' face is split along its 0-2 diagonal into triangles (0,1,2) and
                                ' (0,2,3).
                                If uniPnts.Count = 3 Then
                                    acTriList.Add(New Triangle(uniPnts))
                                Else
                                    acTriList.Add(New Triangle(facePnts(0), facePnts(1), facePnts(2), 0))
                                    acTriList.Add(New Triangle(facePnts(0), facePnts(2), facePnts(3), 0))
                                End If
                            Next
                            ' TriangleList.Statistics returns name/value text pairs; they fill a
                            ' temporary DataGridView that PromptOutput shows, and the grid is
                            ' disposed afterwards.
                            Dim StaDic As Dictionary(Of String, String) = TriangleList.Statistics(acTriList)
                            Using DGV As New DataGridView : SupExtDataGrid.FillFromDictionary(DGV, StaDic) : SupExtDataGrid.PromptOutput(DGV) : End Using
                        Case Is = "SUBDIVIDE" 'Subdivide, replace Triangle with three (or more) new Triangles
                            Dim pIntOpts As New PromptIntegerOptions(vbCrLf & "DS> Number of Divisions:")
                            ' The division count must be a positive integer, with 10 as the
                            ' default.
                            pIntOpts.AllowZero = False : pIntOpts.AllowNegative = False : pIntOpts.DefaultValue = 10
                            Dim pIntRes As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(pIntOpts)
                            If pIntRes.Status = PromptStatus.OK Then
                                For Each acObjId As ObjectId In faceIds
                                    ' Each selected face is passed, opened for read, to
                                    ' SupExtFace.SubDivide along with the division count, and the
                                    ' new faces it returns are added to model space.
                                    Dim acObjCol As List(Of Face) = SupExtFace.SubDivide(acObjId.GetObject(OpenMode.ForRead), pIntRes.Value)
                                    For Each acFace As Face In acObjCol
                                        ' SetDatabaseDefaults gives each new face the current
                                        ' layer, colour and other defaults of the active database
                                        ' before it is appended.
                                        acFace.SetDatabaseDefaults()
                                        acBlkTblRec.AppendEntity(acFace)
                                        acTrans.AddNewlyCreatedDBObject(acFace, True)
                                    Next
                                Next
                            End If
                        Case Else
                            'Nothing to do
                    End Select
                    ' A single commit saves the work of whichever branch ran. If an exception
                    ' escapes first, the Using block disposes the transaction without committing,
                    ' and every change made in this run is rolled back.
                    acTrans.Commit()
                End Using
            End If
        End If

    End Sub
End Module
