' Runs one interactive command over 3D faces: it asks for an option, stores the answer in the
' registry as the next default, then selects 3DFACE entities, or LINE entities for Restore, and
' applies the chosen operation inside a single transaction. Each branch works through the selected
' ids in slist and either edits the faces in place, erases them, or builds new lines, polylines,
' points or faces. Most new entities go into the model-space record btr, but Boundaries and
' Explode append through SupExtEditor.ActSpc. A cancelled sub-prompt leaves the Select through
' Exit Select, so the transaction is still committed with whatever was already changed.
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports ai = Bricscad.EditorInput
Imports acApp = Bricscad.ApplicationServices.Application
Imports DB = Teigha.DatabaseServices
Imports tv = Teigha.DatabaseServices.TypedValue

Public Module FacCmdUtils



  ' FaceCmds
  '------------
  Public Sub FaceCmds()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    Dim PrcOptKwOpt As New ai.PromptKeywordOptions(ControlChars.CrLf & "DS> Option:")
    ' The capital letters mark each keyword's shortcut, so edGes, eXplode and subdiVide stay
    ' distinct from Elevation, Direction and Stats; Select Case below compares upper-cased text,
    ' so the mixed case does not matter there.
    PrcOptKwOpt.Keywords.Add("Boundaries") : PrcOptKwOpt.Keywords.Add("Direction") : PrcOptKwOpt.Keywords.Add("edGes")
    PrcOptKwOpt.Keywords.Add("Elevation") : PrcOptKwOpt.Keywords.Add("eXplode") : PrcOptKwOpt.Keywords.Add("Location")
    PrcOptKwOpt.Keywords.Add("Merge") : PrcOptKwOpt.Keywords.Add("Normals") : PrcOptKwOpt.Keywords.Add("Offsets") : PrcOptKwOpt.Keywords.Add("Point")
    PrcOptKwOpt.Keywords.Add("Restore") : PrcOptKwOpt.Keywords.Add("Stats") : PrcOptKwOpt.Keywords.Add("subdiVide")
    ' The stored choice from the last run becomes the default, and Stats is used when nothing has
    ' been stored yet.
    PrcOptKwOpt.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", "SurFacCmd", "PrcOpt", "Stats")
    Dim kwr As ai.PromptResult = SupExtEditor.ActEdt.GetKeywords(PrcOptKwOpt)
    If kwr.Status <> ai.PromptStatus.OK Then Exit Sub
    ' The choice is saved only after a successful prompt, so a cancelled command keeps the
    ' previous default.
    SupExtRegistry.RegPutValue("ToolPac", "SurFacCmd", "PrcOpt", kwr.StringResult)

    ' Restore rebuilds faces from wireframe lines, so it filters on LINE; every other option works
    ' on 3DFACE entities.
    Dim qualFcFlt() = {New tv(DB.DxfCode.Start, CStr(IIf(kwr.StringResult.ToUpper = "RESTORE", "LINE", "3DFACE")))}
    Dim pSelSet As ai.SelectionFilter = New ai.SelectionFilter(qualFcFlt)
    Dim psr As ai.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(pSelSet)
    If psr.Status <> ai.PromptStatus.OK Then Exit Sub
    Dim slist As New List(Of ObjectId)(psr.Value.GetObjectIds)

    Dim CrntDb As Database = acApp.DocumentManager.MdiActiveDocument.Database
    Using actTrans As Transaction = CrntDb.TransactionManager.StartTransaction
      Dim BlockTable = CType(CrntDb.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
      ' Model space is opened for write because Location, Normals, Offsets, Restore and Subdivide
      ' append to it directly.
      Dim btr As BlockTableRecord = actTrans.GetObject(BlockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

      Select Case kwr.StringResult.ToUpper
        Case "BOUNDARIES"
          Dim strtTime As Date = Now()
          SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Dissolving Faces, Forming Polylines ... ", False)
          SupGenSystem.DoEvents()
          ' Each face becomes a temporary closed 2D outline of its unique vertices, so Z is
          ' dropped. Outlines with zero area, such as faces whose points are collinear, are
          ' skipped because they cannot form a region.
          Dim CrvCol As New DBObjectCollection
          For Each cid As ObjectId In slist
            Dim Face = CType(cid.GetObject(OpenMode.ForRead), Face)
            Dim ptList As List(Of Point3d) = SupExtFace.UniquePoints(Face)
            Dim Pline As New Polyline(ptList.Count)
            For i As Integer = 0 To ptList.Count - 1
              Pline.AddVertexAt(i, SupExtPoint3d.To2D(ptList(i)), 0, 0, 0)
            Next
            Pline.Closed = True
            If Pline.Area > 0 Then CrvCol.Add(Pline)
          Next
          ' CreateFromCurves is only called when there are outlines; otherwise the empty
          ' collection skips the union and nothing is added.
          Dim rcol As DBObjectCollection = If(CrvCol.Count > 0, Region.CreateFromCurves(CrvCol), New DBObjectCollection)
          If rcol.Count > 0 Then
          ' The first region absorbs every other one through BoolUnite, and each absorbed region
          ' is disposed once it is merged. For example, two triangles that share an edge unite
          ' into one outline of four corners.
          Using rgn As Region = CType(rcol(0), Region)
            For i = 1 To rcol.Count - 1
              rgn.BooleanOperation(BooleanOperationType.BoolUnite, CType(rcol(i), Region))
              rcol(i).Dispose()
            Next
            Dim pcol As DBObjectCollection = SupExtRegion.ToPolylines(rgn)
            For Each ent As DBObject In pcol
              SupExtEditor.ActSpc.AppendEntity(ent)
              actTrans.AddNewlyCreatedDBObject(ent, True)
            Next
          End Using
          End If
          ' The temporary outlines were never added to the database, so they are disposed here
          ' whether or not a region was built.
          For Each crv As DBObject In CrvCol : crv.Dispose() : Next
          SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Dissolving Faces, Forming Polylines ... " & Now().Subtract(strtTime).TotalSeconds.ToString("0.0000 Seconds"), True)
          SupGenSystem.DoEvents()

        Case "DIRECTION"
          Dim Pokwo As New ai.PromptKeywordOptions(ControlChars.CrLf & "DS> Set Direction ")
          Pokwo.Keywords.Add("clockWise") : Pokwo.Keywords.Add("Counterclockwise") : Pokwo.Keywords.Default = "Counterclockwise"
          Dim Pokwr As ai.PromptResult = SupExtEditor.ActEdt.GetKeywords(Pokwo)
          If Pokwr.Status <> ai.PromptStatus.OK Then Exit Select
          ' The test is exact and case-sensitive against the keyword as it was added, so any
          ' result other than clockWise means counterclockwise.
          Dim cw As Boolean = CBool(IIf(Pokwr.StringResult = "clockWise", True, False))
          For Each cid As ObjectId In slist
            Dim face As Face = CType(cid.GetObject(OpenMode.ForRead), Face)
            ' A face is upgraded to write and reversed only when its winding differs from the
            ' requested one; faces that already match are left untouched.
            If SupExtFace.IsClockwise(face) <> cw Then face.UpgradeOpen() : SupExtFace.Reverse(face)
          Next

        Case "EDGES"
          Dim pkWo As New ai.PromptKeywordOptions(ControlChars.CrLf & "DS> SubOption:")
          pkWo.Keywords.Add("Display") : pkWo.Keywords.Add("oN") : pkWo.Keywords.Add("Off")
          pkWo.Keywords.Default = "Display"
          Dim pkwr As ai.PromptResult = SupExtEditor.ActEdt.GetKeywords(pkWo)
          If pkwr.Status <> ai.PromptStatus.OK Then Exit Select
          ' These sub-options act on every 3DFACE in the drawing through SelectAll, not on the
          ' faces picked earlier.
          Select Case pkwr.StringResult.ToUpper
            Case "DISPLAY"
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Displaying All Faces ... ", False)
              Dim flt() = {New tv(DB.DxfCode.Start, "3DFACE")} : Dim ss2 = SupExtEditor.ActEdt.SelectAll(New ai.SelectionFilter(flt))
              If ss2.Status = ai.PromptStatus.OK Then
                For Each cid As ObjectId In ss2.Value.GetObjectIds
                  Dim face As Face = actTrans.GetObject(cid, OpenMode.ForRead)
                  ' Temporary vectors in colour 7 trace the edges 0-1, 1-2, 2-3 and 3-0; on a
                  ' triangle whose last vertex repeats, one of these has zero length.
                  SupExtEditor.ActEdt.DrawVector(face.GetVertexAt(0), face.GetVertexAt(1), 7, False)
                  SupExtEditor.ActEdt.DrawVector(face.GetVertexAt(1), face.GetVertexAt(2), 7, False)
                  SupExtEditor.ActEdt.DrawVector(face.GetVertexAt(2), face.GetVertexAt(3), 7, False)
                  SupExtEditor.ActEdt.DrawVector(face.GetVertexAt(3), face.GetVertexAt(0), 7, False)
                Next
              End If
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Displaying All Faces ... Done.", True)

            Case "ON"
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Turning On All Face Edges ... ", False)
              Dim flt() = {New tv(DB.DxfCode.Start, "3DFACE")} : Dim ss2 = SupExtEditor.ActEdt.SelectAll(New ai.SelectionFilter(flt))
              If ss2.Status = ai.PromptStatus.OK Then
                For Each cid As ObjectId In ss2.Value.GetObjectIds
                  Dim face As Face = actTrans.GetObject(cid, OpenMode.ForWrite)
                  For i As Int16 = 0 To 3 : face.MakeEdgeVisibleAt(i) : Next
                Next
              End If
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Turning On All Face Edges ... Done.", True)

            Case "OFF"
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Turning Off All Face Edges ... ", False)
              Dim flt() = {New tv(DB.DxfCode.Start, "3DFACE")} : Dim ss2 = SupExtEditor.ActEdt.SelectAll(New ai.SelectionFilter(flt))
              If ss2.Status = ai.PromptStatus.OK Then
                For Each cid As ObjectId In ss2.Value.GetObjectIds
                  Dim face As Face = actTrans.GetObject(cid, OpenMode.ForWrite)
                  For i As Int16 = 0 To 3 : face.MakeEdgeInvisibleAt(i) : Next
                Next
              End If
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Turning Off All Face Edges ... Done.", True)

          End Select

        Case "ELEVATION"
          Dim pkWo As New ai.PromptKeywordOptions(ControlChars.CrLf & "DS> SubOption:")
          pkWo.Keywords.Add("Flatten") : pkWo.Keywords.Add("Elevate")
          pkWo.Keywords.Default = "Flatten"
          Dim pkwr As ai.PromptResult = SupExtEditor.ActEdt.GetKeywords(pkWo)
          If pkwr.Status <> ai.PromptStatus.OK Then Exit Select

          Dim PrMss As String = ""
          ' The keyword test is case-sensitive against Flatten, so any other result is treated as
          ' Elevate.
          If pkwr.StringResult = "Flatten" Then
            PrMss = "DS> Flatten Elevation:"
          Else
            PrMss = "DS> Vertical Difference:"
          End If
          Dim PrOptDo As New ai.PromptDoubleOptions(ControlChars.CrLf & PrMss) : PrOptDo.DefaultValue = 0
          Dim PrDobR As ai.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PrOptDo)
          If PrDobR.Status <> ai.PromptStatus.OK Then Exit Select

          If pkwr.StringResult = "Flatten" Then
            For Each cid As ObjectId In slist
              Dim face As Face = cid.GetObject(OpenMode.ForWrite)
              ' Flatten receives the typed value as the target elevation, while Elevate below
              ' treats the same value as a vertical offset.
              SupExtFace.Flatten(face, PrDobR.Value)
            Next
          Else
            ' A zero offset would move nothing, so the faces are not touched at all.
            If Not PrDobR.Value.Equals(0) Then
              Dim the3d As New Vector3d(0, 0, PrDobR.Value)
              For Each cid As ObjectId In slist
                Dim face As Face = cid.GetObject(OpenMode.ForWrite)
                face.TransformBy(Matrix3d.Displacement(the3d))
              Next
            End If
          End If

        Case "EXPLODE"
          Dim Segs As New List(Of Segment)
          For Each cid As ObjectId In slist
            Dim face As Face = cid.GetObject(OpenMode.ForWrite)
            Dim ii As Integer
            For i = 0 To 3
              ' ii wraps from vertex 3 back to 0, giving the edges 0-1, 1-2, 2-3 and 3-0.
              ii = CInt(IIf(i < 3, i + 1, 0))
              Dim sg As New Segment(face.GetVertexAt(i), face.GetVertexAt(ii))
              ' Edges with zero plan length, such as the repeated-vertex edge of a triangle, are
              ' skipped. An edge shared by neighbouring faces is added once when
              ' SegmentList.Contains finds it in Segs.
              If sg.Length2D > 0 AndAlso Not SegmentList.Contains(Segs, sg.BegPnt, sg.EndPnt) Then Segs.Add(sg)
            Next
          Next
          For Each sg As Segment In Segs
            Dim ent As New Line(sg.BegPnt, sg.EndPnt)
            SupExtEditor.ActSpc.AppendEntity(ent)
            actTrans.AddNewlyCreatedDBObject(ent, True)
          Next
          ' The source faces are erased once their edges exist as lines.
          SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, slist)

        Case "LOCATION"
          Dim PntRes As ai.PromptPointResult
          Dim Quit As Boolean = False
          ' Points are asked for repeatedly until a pick is cancelled or fails.
          Do Until Quit
            Dim DNOPt As New ai.PromptPointOptions(ControlChars.Lf & "DS> Pick Point:")
            PntRes = SupExtEditor.ActEdt.GetPoint(DNOPt)
            If Not PntRes.Status = ai.PromptStatus.OK Then Quit = True : Exit Do
            For Each cid As ObjectId In slist
              Dim Face As Face = cid.GetObject(OpenMode.ForWrite)
              Dim PtLst As List(Of Point3d) = SupExtFace.UniquePoints(Face)
              ' Only the first face whose plan outline encloses the pick is used, because Exit For
              ' stops the search.
              If SupExtPoint3d.Encloses(PtLst, PntRes.Value) Then
                Dim fac As New Triangle(PtLst)
                Dim elvn As Double = fac.ElevationAt(PntRes.Value)
                ' A result of Double.MinValue means no elevation could be found, so no point is
                ' added.
                If elvn > Double.MinValue Then SupExtBlockRec.AddPoint(btr, New Point3d(PntRes.Value.X, PntRes.Value.Y, elvn))
                fac = Nothing
                Exit For
              End If
            Next
          Loop

        Case "MERGE"
          ' Each face takes part in at most one merge. The kept face goes in KeepList and the
          ' absorbed neighbour goes in DespList, and both lists are skipped on later passes.
          If slist.Count > 1 Then
            Dim DespList As New List(Of ObjectId), KeepList As New List(Of ObjectId)
            For Each cid As ObjectId In slist
              If Not DespList.Contains(cid) AndAlso Not KeepList.Contains(cid) Then
                Dim face As Face = cid.GetObject(OpenMode.ForWrite)
                Dim ulst As List(Of Point3d) = SupExtFace.UniquePoints(face)
                ' Only triangles (three unique points) can merge, and only with another triangle.
                If ulst.Count = 3 Then
                  For Each ncid As ObjectId In slist
                    ' The KeepList check on cid ends the inner search as soon as the current face
                    ' has merged.
                    If Not ncid.Equals(cid) AndAlso Not KeepList.Contains(cid) AndAlso Not DespList.Contains(ncid) AndAlso Not KeepList.Contains(ncid) Then
                      Dim nfce As Face = ncid.GetObject(OpenMode.ForWrite)
                      Dim nulst As List(Of Point3d) = SupExtFace.UniquePoints(nfce)
                      If nulst.Count = 3 Then
                        Dim cmax As List(Of Point3d) = SupExtPoint3d.Contains(ulst, nulst)
                        ' Exactly two shared points means the triangles share an edge.
                        If cmax.Count = 2 Then
                          Dim ara1 As Double = System.Math.Abs(SupExtPoint3d.Area(ulst)) + System.Math.Abs(SupExtPoint3d.Area(nulst))
                          ' After the two shared points are removed, nulst holds only the
                          ' neighbour's opposite vertex, which is then tried at each position in
                          ' the outer triangle.
                          nulst.Remove(cmax(0)) : nulst.Remove(cmax(1))
                          Dim qlst As New List(Of Point3d)
                          For i As Integer = 1 To 3
                            qlst = New List(Of Point3d)(ulst.ToArray) : qlst.Insert(i, nulst(0)) : Dim ara2 As Double = System.Math.Abs(SupExtPoint3d.Area(qlst))
                            ' The correct order is the one whose quad area equals the two triangle
                            ' areas added together. For A(0,0), B(1,0), C(0,1) and neighbour B, C,
                            ' D(1,1), the sum is 1; inserting D at index 2 gives A, B, D, C with
                            ' area 1, while the crossing order A, D, B, C fails.
                            If SupGenDouble.FuzzEqual(ara2, ara1, 0.0001) Then
                              ' The kept face takes the four points and is coloured red, which
                              ' shows where merges happened.
                              SupExtEntity.SetPoints(face, qlst, 1) : face.ColorIndex = 1
                              KeepList.Add(cid) : DespList.Add(ncid)
                              Exit For
                            End If
                          Next
                        End If
                      End If
                    End If
                  Next
                End If
              End If
            Next
            ' Absorbed neighbours are erased only after every pass, so no face is erased while the
            ' loops are still using slist.
            SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, DespList)

          Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Merge requires two or more selected faces !!!", True)
          End If

        Case "NORMALS"
          Dim PrOptDo As New ai.PromptDoubleOptions(ControlChars.CrLf & "DS> Vector Scale:") : PrOptDo.DefaultValue = 1
          Dim PrDobR As ai.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PrOptDo)
          If PrDobR.Status <> ai.PromptStatus.OK Then Exit Select

          For Each cid As ObjectId In slist
            Dim face As Face = cid.GetObject(OpenMode.ForRead)
            ' Normals and offsets are produced only for faces that SupExtFace.IsTriangle accepts;
            ' other faces are skipped.
            If SupExtFace.IsTriangle(face) Then
              Using ln As New Line
                ln.SetDatabaseDefaults()
                Dim Nrml As Vector3d = SupExtFace.Normal(face)
                ' The line runs from the centroid along the normal scaled by the entered value, so
                ' a negative scale points it to the other side.
                Nrml = Nrml.MultiplyBy(PrDobR.Value)
                ln.StartPoint = SupExtFace.Centroid(face)
                ln.EndPoint = ln.StartPoint.Add(Nrml)
                btr.AppendEntity(ln)
                actTrans.AddNewlyCreatedDBObject(ln, True)
              End Using
            End If
          Next

        Case "OFFSETS"
          Dim PrOptDo As New ai.PromptDoubleOptions(ControlChars.CrLf & "DS> Offset Distance:") : PrOptDo.DefaultValue = 1
          Dim PrDobR As ai.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PrOptDo)
          If PrDobR.Status <> ai.PromptStatus.OK Then Exit Select

          For Each cid As ObjectId In slist
            Dim face As Face = cid.GetObject(OpenMode.ForRead)
            If SupExtFace.IsTriangle(face) Then
              ' The clone goes on the current layer with ByLayer colour and is moved along the
              ' original face's normal times the distance; the original face stays in place.
              Using copy As Face = CType(face.Clone, Face)
                copy.LayerId = SupExtDatabase.ActDbs.Clayer
                copy.ColorIndex = ColorByLayer
                Dim Nrml As Vector3d = SupExtFace.Normal(face)
                Nrml = Nrml.MultiplyBy(PrDobR.Value)
                copy.TransformBy(Matrix3d.Displacement(Nrml))
                btr.AppendEntity(copy)
                actTrans.AddNewlyCreatedDBObject(copy, True)
              End Using
            End If
          Next

        Case "POINT"
          Dim PrOptpt As New ai.PromptPointOptions(ControlChars.Lf & "DS> New Point:")
          Dim PrPntr As ai.PromptPointResult = SupExtEditor.ActEdt.GetPoint(PrOptpt)
          If PrPntr.Status <> ai.PromptStatus.OK Then Exit Select

          Dim aproxRad As Double = SupExtEditor.GetRadius(SupExtEditor.ActEdt, PrPntr.Value)
          ' A radius of zero or less ends the option without changing anything.
          If aproxRad <= 0 Then Exit Select

          For Each ocd As ObjectId In slist
            Dim face As Face = CType(ocd.GetObject(OpenMode.ForWrite), Face)
            For i As Integer = 0 To 3
              Dim ptof = face.GetVertexAt(i)
              ' Every vertex of any selected face that lies within the radius is snapped to the
              ' new point, so several faces can be joined at one shared corner.
              If SupGenMath.Distance(ptof, PrPntr.Value, False) <= aproxRad Then face.SetVertexAt(i, PrPntr.Value)
            Next
          Next

        Case "RESTORE"
          Dim fWireCount As Integer = 0, lineList As New List(Of Segment), ptList As New List(Of Point3d)
          For Each cid As ObjectId In slist
            Dim ln = CType(cid.GetObject(OpenMode.ForRead), Line)

            ' The unique 3D endpoints are kept so that elevations can be recovered after the
            ' regions are built in plan.
            SupExtPoint3d.CheckAdd(ptList, ln.StartPoint) : SupExtPoint3d.CheckAdd(ptList, ln.EndPoint)

            Dim wln As New Segment(ln.StartPoint, ln.EndPoint)
            ' Lines with zero plan length and repeated segments are dropped before the regions are
            ' built.
            If wln.Length2D > 0 AndAlso Not SegmentList.Contains(lineList, wln.BegPnt, wln.EndPnt) Then lineList.Add(wln)
          Next

          Dim clns As New DBObjectCollection
          For Each wln As Segment In lineList
            ' The lines are flattened to Z=0 so that Region.CreateFromCurves sees a planar
            ' network; each closed cell becomes one region.
            Dim pt1 = New Point3d(wln.BegPnt.X, wln.BegPnt.Y, 0)
            Dim pt2 = New Point3d(wln.EndPnt.X, wln.EndPnt.Y, 0)
            clns.Add(New Line(pt1, pt2))
          Next

          Try
            Dim rcol As DBObjectCollection = Region.CreateFromCurves(clns)
            For Each rgn As Region In rcol
              If Not rgn Is Nothing Then
                Dim pcol As DBObjectCollection = SupExtRegion.ToPolylines(rgn)
                ' Only regions that turn into a single polyline with three or four vertices become
                ' faces.
                If pcol.Count = 1 Then
                  Using pl As Polyline = pcol(0)
                    If SupExtInteger.Between(pl.NumberOfVertices, 3, 4) Then
                      Dim plpl As New List(Of Point3d)
                      For i As Integer = 0 To pl.NumberOfVertices - 1
                        Dim pt = pl.GetPoint2dAt(i)
                        For j As Integer = 0 To ptList.Count - 1
                          ' Each plan vertex is matched to a stored 3D endpoint by X and Y rounded
                          ' to four decimals, which restores its original elevation.
                          If SupGenDouble.RoundTo(ptList(j).X, 4) = SupGenDouble.RoundTo(pt.X, 4) AndAlso _
                           SupGenDouble.RoundTo(ptList(j).Y, 4) = SupGenDouble.RoundTo(pt.Y, 4) Then
                            plpl.Add(ptList(j)) : Exit For
                          End If
                        Next
                      Next
                      ' A triangle repeats its first point as the fourth vertex, because a face
                      ' always takes four corners.
                      If plpl.Count = 3 Then plpl.Add(plpl(0))
                      SupExtBlockRec.AddFace(btr, plpl(0), plpl(1), plpl(2), plpl(3))
                      fWireCount += 1
                    End If
                  End Using
                End If
                pcol.Dispose()
              End If
              rgn.Dispose()
            Next
            ' The source lines are erased only when the DELOBJ system variable is 1.
            If acApp.GetSystemVariable("DELOBJ") = 1 Then SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, slist)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Restored (" & fWireCount & ") 3dFace Objects", True)
          Catch ex As Exception
            MsgBox("Error Building Region Collection", MsgBoxStyle.Exclamation, "3dFace Reconstruct")
          Finally
            For Each ln As Line In clns : ln.Dispose() : Next
          End Try

        Case "STATS"
          Dim tlst As New List(Of Triangle)
          For Each cid As ObjectId In slist
            Dim face As Face = cid.GetObject(OpenMode.ForRead)
            Dim vlst = SupExtFace.Points(face), ulst = SupExtFace.UniquePoints(face)
            ' A triangle adds one Triangle; any other face is split along the 0-2 diagonal into
            ' (0,1,2) and (0,2,3) before the statistics are worked out.
            If ulst.Count = 3 Then
              tlst.Add(New Triangle(ulst))
            Else
              tlst.Add(New Triangle(vlst(0), vlst(1), vlst(2), 0))
              tlst.Add(New Triangle(vlst(0), vlst(2), vlst(3), 0))
            End If
          Next
          Dim dict As Dictionary(Of String, String) = TriangleList.Statistics(tlst)
          Using grd As New DataGridView
            SupExtDataGrid.FillFromDictionary(grd, dict) : SupExtDataGrid.PromptOutput(grd)
          End Using

        Case "SUBDIVIDE"
          Dim PrOptLg As New ai.PromptIntegerOptions(ControlChars.CrLf & "DS> Number of Divisions:")
          ' Zero and negative counts are rejected by the prompt, so SubDivide always receives a
          ' positive number of divisions.
          PrOptLg.AllowZero = False : PrOptLg.AllowNegative = False : PrOptLg.DefaultValue = 10
          Dim PrLngr As ai.PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(PrOptLg)
          If PrLngr.Status <> ai.PromptStatus.OK Then Exit Select

          For Each cid As ObjectId In slist
            Dim face As Face = cid.GetObject(OpenMode.ForRead)
            ' The new faces are added alongside the originals, which are neither changed nor
            ' erased.
            Dim flst As List(Of Face) = SupExtFace.SubDivide(face, PrLngr.Value)
            For Each fce As Face In flst
              fce.SetDatabaseDefaults()
              btr.AppendEntity(fce)
              actTrans.AddNewlyCreatedDBObject(fce, True)
            Next
          Next


      End Select
      ' One commit covers every branch. An exception outside the Restore Try block leaves the
      ' Using without a commit, so the transaction is aborted and all of its changes are
      ' discarded.
      actTrans.Commit()

    End Using

  End Sub
End Module
