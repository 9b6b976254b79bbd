' Runs an interactive AutoCAD command that asks for one of thirteen processing options, saves the
' chosen option in the registry as the next default, and then asks the user to select 3D faces, or
' lines for the Restore option. All the work happens inside one transaction opened on the active
' drawing's database. A Select Case on the option chooses the branch, and each branch reads or
' edits the selected faces or adds new entities. The transaction is committed only when a branch
' runs to its end. A branch that leaves through Exit Sub on a cancelled sub-prompt only disposes
' the transaction, so its changes are rolled back.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Module FacCmdUtils

  ''' <summary>
  ''' Entry point for the face command. It runs the option prompt, builds a type-filtered selection,
  ''' opens the transaction and dispatches on the option.
  ''' </summary>
  Public Sub FaceCmds()

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    ' The capital letters inside each keyword are the shortcut the user may type, for example G
    ' for edGes, X for eXplode and V for subdiVide.
    Dim opt As New PromptKeywordOptions(vbCrLf + "DS> Option:")
    opt.Keywords.Add("Boundaries")
    opt.Keywords.Add("Direction")
    opt.Keywords.Add("edGes")
    opt.Keywords.Add("Elevation")
    opt.Keywords.Add("eXplode")
    opt.Keywords.Add("Location")
    opt.Keywords.Add("Merge")
    opt.Keywords.Add("Normals")
    opt.Keywords.Add("Offsets")
    opt.Keywords.Add("Point")
    opt.Keywords.Add("Restore")
    opt.Keywords.Add("Stats")
    opt.Keywords.Add("subdiVide")
    ' The default is whatever the RegPutValue call below last stored, so the command offers the
    ' last successful choice again. "Stats" is passed as the fallback value.
    opt.Keywords.Default = _
      CStr(SupExtRegistry.RegGetValue("ToolPac", "SurFacCmd", "PrcOpt", "Stats"))
    Dim res As PromptResult = SupExtEditor.ActEdt.GetKeywords(opt)
    ' Escape or an empty reply ends the command before anything is saved, so the stored default
    ' changes only after a valid pick.
    If res.Status <> PromptStatus.OK Then Exit Sub
    SupExtRegistry.RegPutValue("ToolPac", "SurFacCmd", "PrcOpt", res.StringResult)

    Dim fltr As SelectionFilter
    Dim selRes As PromptSelectionResult
    Dim fnam As String
    Dim fvals(0) As TypedValue
    ' Restore rebuilds faces from LINE entities, so the DxfCode.Start (entity type) filter
    ' switches to LINE. Every other option filters for 3DFACE.
    fnam = CStr(IIf(res.StringResult.ToUpper = "RESTORE", "LINE", "3DFACE"))
    With fvals
      Dim typval As New TypedValue(CInt(DxfCode.Start), fnam)
      .SetValue(typval, 0)
    End With
    fltr = New SelectionFilter(fvals)
    selRes = SupExtEditor.ActEdt().GetSelection(fltr)
    If selRes.Status <> PromptStatus.OK Then Exit Sub
    ' The IDs are copied into a List so that later branches can call Contains on them and pass
    ' them whole to ObjectErase.
    Dim selIds As New List(Of ObjectId)(selRes.Value.GetObjectIds)

    Dim trans As Transaction
    Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
    trans = db.TransactionManager().StartTransaction
    Using (trans)

      Dim blkTab As BlockTable = _
        CType(db.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
      ' blkRec is model space. Normals, Offsets, Subdivide, Location and Restore add their new
      ' entities here, while Boundaries and Explode append to SupExtEditor.ActSpc() instead.
      Dim blkRec As BlockTableRecord = _
        CType(trans.GetObject(blkTab(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

      ' GetKeywords returns the keyword as it was declared, for example "edGes", so the result is
      ' upper-cased before it is matched against the Case labels.
      Select Case res.StringResult.ToUpper

        ' Dissolves the selected faces into their outer plan outline. Each face becomes a closed
        ' 2D polyline, the polylines become regions, and the regions are united into one. The
        ' outline of that union is then written back as polylines.
        Case "BOUNDARIES"

          Dim start As DateTime = Now()
          SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Dissolving Faces, Forming Polylines ... ", False)

          SupGenSystem.DoEvents()

          Dim objColl As New DBObjectCollection
          For Each id In selIds

            Dim fce As Face = _
              CType(id.GetObject(OpenMode.ForRead), Face)

            ' Repeated corners are dropped, so a triangular face stored with a duplicated fourth
            ' vertex gives a three-vertex polyline. Polyline vertices are 2D, so each corner loses
            ' its Z.
            Dim pnts As List(Of Point3d) = SupExtFace.UniquePoints(fce)
            Dim poly As New Polyline(pnts.Count())
            For i = 0 To pnts.Count - 1
              poly.AddVertexAt(i, SupExtPoint3d.To2D(pnts(i)),
                               0, 0, 0)
            Next
            poly.Closed = True
            ' A degenerate face, for example one whose corners are collinear in plan, gives zero
            ' area and is not passed on to region creation.
            If poly.Area > 0 Then objColl.Add(poly)

          Next

          ' CreateFromCurves returns one region for each closed polyline in objColl.
          Dim coll As DBObjectCollection = Region.CreateFromCurves(objColl)

          ' The first region collects the union. Each other region is united into it and then
          ' disposed, because it is not needed after the union.
          Using reg As Region = CType(coll(0), Region)

            For i As Integer = 1 To coll.Count - 1
              reg.BooleanOperation(BooleanOperationType.BoolUnite, CType(coll(i), Region))
              CType(coll(i), Region).Dispose()
            Next

            ' The united region may give several polylines, for example for separate patches. Each
            ' one is appended and registered with the transaction.
            Dim plColl As DBObjectCollection = SupExtRegion.ToPolylines(reg)
            For Each newOb As DBObject In plColl
              SupExtEditor.ActSpc().AppendEntity(CType(newOb, Entity))
              trans.AddNewlyCreatedDBObject(newOb, True)
            Next

          End Using

          ' These temporary polylines were never added to the database, so they are disposed here
          ' by hand.
          For Each colOb As DBObject In objColl
            colOb.Dispose()
          Next

          ' Elapsed time is shown with four decimals, for example 2.5 seconds prints as "2.5000
          ' Seconds".
          SupExtEditor.EchoString(SupExtEditor.ActEdt, _
            "DS> Dissolving Faces, Forming Polylines ... " & _
            (Now.Subtract(start)).TotalSeconds.ToString("0.0000 Seconds"), True)
          SupGenSystem.DoEvents()

        Case "DIRECTION"

          Dim opCW As New PromptKeywordOptions(vbCrLf + "DS> Set Direction ")
          opCW.Keywords.Add("clockWise")
          opCW.Keywords.Add("Counterclockwise")
          opCW.Keywords.Default = "Counterclockwise"
          Dim res1 As PromptResult = SupExtEditor.ActEdt.GetKeywords(opCW)
          If res1.Status <> PromptStatus.OK Then Exit Sub
          ' The comparison uses the keyword exactly as declared, so only the clockWise choice sets
          ' cw to True.
          Dim cw As Boolean = CBool(IIf(res1.StringResult = "clockWise", True, False))

          For Each id In selIds
            Dim fce As Face = _
              CType(id.GetObject(OpenMode.ForRead), Face)
            ' Only faces whose current winding differs from the requested one are opened for write
            ' and reversed. Faces that already match are left untouched.
            If SupExtFace.IsClockwise(fce) <> cw Then
              fce.UpgradeOpen()
              SupExtFace.Reverse(fce)
            End If
          Next

        ' All three edge sub-options ignore the earlier selection and act on every 3DFACE in the
        ' drawing through SelectAll.
        Case "EDGES"

          Dim opts As New PromptKeywordOptions(vbCrLf + "DS> SubOption:")
          opts.Keywords.Add("Display")
          opts.Keywords.Add("oN")
          opts.Keywords.Add("Off")
          opts.Keywords.Default = "Display"
          Dim result As PromptResult
          result = SupExtEditor.ActEdt.GetKeywords(opts)
          If result.Status <> PromptStatus.OK Then Exit Sub

          Select Case result.StringResult.ToUpper
            Case "DISPLAY"
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Displaying All Faces ... ", False)
              Dim fltr1 As SelectionFilter
              Dim fvals1(0) As TypedValue
              fvals1(0) = New TypedValue(CInt(DxfCode.Start), "3DFACE")
              fltr1 = New SelectionFilter(fvals1)
              Dim selSet As PromptSelectionResult
              selSet = SupExtEditor.ActEdt().SelectAll(fltr1)
              If selSet.Status = PromptStatus.OK Then
                For Each id In selSet.Value.GetObjectIds
                  Dim fce As Face = CType(trans.GetObject(id, OpenMode.ForRead), Face)
                  ' DrawVector draws temporary on-screen vectors in colour 7 along edges 0-1, 1-2,
                  ' 2-3 and 3-0. Nothing is added to the drawing, and a triangle with a repeated
                  ' fourth vertex draws one zero-length edge.
                  SupExtEditor.ActEdt().DrawVector(
                    fce.GetVertexAt(0), fce.GetVertexAt(1), 7, False)
                  SupExtEditor.ActEdt().DrawVector(
                    fce.GetVertexAt(1), fce.GetVertexAt(2), 7, False)
                  SupExtEditor.ActEdt().DrawVector(
                    fce.GetVertexAt(2), fce.GetVertexAt(3), 7, False)
                  SupExtEditor.ActEdt().DrawVector(
                    fce.GetVertexAt(3), fce.GetVertexAt(0), 7, False)
                Next
              End If
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Displaying All Faces ... Done.", True)
            Case "ON"
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Turning On All Face Edges ... ", False)
              Dim fltr1 As SelectionFilter
              Dim fvals1(0) As TypedValue
              fvals1(0) = New TypedValue(CInt(DxfCode.Start), "3DFACE")
              fltr1 = New SelectionFilter(fvals1)
              Dim selSet As PromptSelectionResult
              selSet = SupExtEditor.ActEdt().SelectAll(fltr1)
              If selSet.Status = PromptStatus.OK Then
                For Each id In selSet.Value.GetObjectIds
                  Dim fce As Face = CType(trans.GetObject(id, OpenMode.ForWrite), Face)
                  ' A face has four edges, indexed 0 to 3, and each edge's visibility is set
                  ' separately.
                  For e As Short = 0 To 3
                    fce.MakeEdgeVisibleAt(e)
                  Next
                Next
              End If
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Turning On All Face Edges ... Done.", True)
            Case "OFF"
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Turning Off All Face Edges ... ", False)
              Dim fltr1 As SelectionFilter
              Dim fvals1(0) As TypedValue
              fvals1(0) = New TypedValue(CInt(DxfCode.Start), "3DFACE")
              fltr1 = New SelectionFilter(fvals1)
              Dim selSet As PromptSelectionResult
              selSet = SupExtEditor.ActEdt().SelectAll(fltr1)
              If selSet.Status = PromptStatus.OK Then
                For Each id In selSet.Value.GetObjectIds
                  Dim fce As Face = CType(trans.GetObject(id, OpenMode.ForWrite), Face)
                  For e As Short = 0 To 3
                    fce.MakeEdgeInvisibleAt(e)
                  Next
                Next
              End If
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Turning Off All Face Edges ... Done.", True)
          End Select

        ' Flatten passes the entered value to SupExtFace.Flatten for each face. Elevate instead
        ' moves every selected face vertically by the entered amount.
        Case "ELEVATION"

          Dim opts As New PromptKeywordOptions(vbCrLf + "DS> SubOption:")
          opts.Keywords.Add("Flatten")
          opts.Keywords.Add("Elevate")
          opts.Keywords.Default = "Flatten"
          Dim result As PromptResult
          result = SupExtEditor.ActEdt.GetKeywords(opts)
          If result.Status <> PromptStatus.OK Then Exit Sub
          Dim prompt As String = ""
          If result.StringResult = "Flatten" Then
            prompt = "DS> Flatten Elevation:"
          Else
            prompt = "DS> Vertical Difference:"
          End If
          Dim optvals As New PromptDoubleOptions(vbCrLf & prompt)
          optvals.DefaultValue = 0
          Dim distResult As PromptDoubleResult
          distResult = SupExtEditor.ActEdt.GetDouble(optvals)
          If distResult.Status <> PromptStatus.OK Then Exit Sub
          If result.StringResult = "Flatten" Then
            For Each id In selIds
              Dim fce As Face =
                CType(id.GetObject(OpenMode.ForWrite), Face)
              SupExtFace.Flatten(fce, distResult.Value)
            Next
          Else
            ' A difference of zero would leave the faces where they are, so the move is skipped.
            ' Otherwise, for example, 2.5 builds the vector (0,0,2.5) and raises every vertex by
            ' 2.5.
            If Not distResult.Value.Equals(0) Then
              Dim vect As New Vector3d(0, 0, distResult.Value)
              For Each id In selIds
                Dim fce As Face = _
                  CType(id.GetObject(OpenMode.ForWrite), Face)
                fce.TransformBy(Matrix3d.Displacement(vect))
              Next
            End If
          End If

        ' Replaces the selected faces with lines along their edges. Each edge is kept only once,
        ' so an edge shared by two adjacent faces yields a single line.
        Case "EXPLODE"

          Dim segs As New List(Of Segment)
          For Each id In selIds
            Dim fce As Face = _
              CType(id.GetObject(OpenMode.ForWrite), Face)
            For i As Integer = 0 To 3
              Dim j As Integer = i
              ' k wraps around, so i = 3 pairs vertex 3 with vertex 0 and closes the outline.
              Dim k As Integer = CInt(IIf(i < 3, i + 1, 0))
              Dim cSeg As New Segment(fce.GetVertexAt(CShort(j)), fce.GetVertexAt(CShort(k)))
              ' Edges with no 2D length are dropped. The collapsed edge of a triangle whose last
              ' vertex repeats is one such edge.
              If cSeg.Length2D > 0 Then
                If Not SegmentList.Contains(segs, cSeg.BegPnt, cSeg.EndPnt) Then
                  segs.Add(cSeg)
                End If
              End If
            Next
          Next

          For Each seg In segs
            Dim cLine As New Line(seg.BegPnt, seg.EndPnt)
            SupExtEditor.ActSpc().AppendEntity(CType(cLine, Line))
            trans.AddNewlyCreatedDBObject(cLine, True)
          Next

          ' The source faces are erased only after every replacement line has been appended.
          SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, selIds)

        Case "LOCATION"

          Dim mustContinue As Boolean = False
          ' Keeps asking for points until the prompt returns anything other than OK, such as Enter
          ' or Escape. Each accepted pick is handled on its own.
          While mustContinue = False

            Dim promptOpt As New PromptPointOptions(vbLf + "DS> Pick Point:")
            Dim distResult As PromptPointResult
            distResult = SupExtEditor.ActEdt.GetPoint(promptOpt)
            If distResult.Status <> PromptStatus.OK Then
              mustContinue = True
            Else
              For Each id In selIds
                Dim fce As Face = _
                  CType(id.GetObject(OpenMode.ForWrite), Face)
                Dim points As List(Of Point3d) = _
                  SupExtFace.UniquePoints(fce)
                ' Only the first face whose unique corners enclose the picked point is used,
                ' because Exit For ends the search after it.
                If SupExtPoint3d.Encloses(points, distResult.Value) Then
                  Dim tri As New Triangle(points)
                  Dim z As Double = tri.ElevationAt(distResult.Value)
                  ' A result of Double.MinValue is treated as no elevation, and no point is added
                  ' for it.
                  If z > Double.MinValue Then
                    SupExtBlockRec.AddPoint(blkRec, _
                      New Point3d(distResult.Value.X, distResult.Value.Y, z))
                  End If
                  tri = Nothing
                  Exit For
                End If
              Next
            End If
          End While

        ' Merges pairs of triangular faces that share exactly two corners into one four-corner
        ' face. Each merged face is coloured red (ACI 1), and the absorbed triangle is erased.
        Case "MERGE"

          If selIds.Count > 1 Then

            Dim erasIds As New List(Of ObjectId)
            Dim modIds As New List(Of ObjectId)

            For Each id0 In selIds

              ' modIds and erasIds hold faces that have already been merged or absorbed, so each
              ' face takes part in at most one merge.
              If Not erasIds.Contains(id0) AndAlso
                 Not modIds.Contains(id0) Then

                Dim face0 As Face = CType(id0.GetObject(OpenMode.ForWrite), Face)
                Dim points0 As List(Of Point3d) = SupExtFace.UniquePoints(face0)
                If points0.Count = 3 Then

                  For Each id1 In selIds

                    If Not id1.Equals(id0) AndAlso
                      Not erasIds.Contains(id1) AndAlso
                      Not modIds.Contains(id1) Then

                      Dim face1 As Face = CType(id1.GetObject(OpenMode.ForWrite), Face)
                      Dim points1 As List(Of Point3d) = SupExtFace.UniquePoints(face1)
                      If points1.Count = 3 Then

                        Dim pnts As List(Of Point3d) = SupExtPoint3d.Contains(points0, points1)
                        If pnts.Count = 2 Then

                          ' The sum of the two triangle areas is the target area for a correctly
                          ' ordered quadrilateral.
                          Dim area0 As Double = Math.Abs(SupExtPoint3d.Area(points0)) +
                                                Math.Abs(SupExtPoint3d.Area(points1))
                          ' Removing the two shared corners leaves the one unmatched corner of
                          ' face1 at points1(0).
                          points1.Remove(pnts(0))
                          points1.Remove(pnts(1))

                          Dim testPnts As New List(Of Point3d)
                          ' Tries inserting that corner at index 1, 2 and 3 and keeps the first
                          ' order whose area matches the target within 0.0001. For the unit square
                          ' split on its diagonal, index 2 gives (0,0),(1,0),(1,1),(0,1) with area
                          ' 1 = 0.5 + 0.5. Index 1 gives the crossed order
                          ' (0,0),(1,1),(1,0),(0,1), whose signed parts cancel to 0.
                          For j As Integer = 1 To 3

                            ' Each attempt starts from a fresh copy, because Insert changes the
                            ' list.
                            testPnts = New List(Of Point3d)(points0.ToArray())
                            testPnts.Insert(j, points1(0))
                            Dim area1 As Double = Math.Abs(SupExtPoint3d.Area(testPnts))
                            If SupGenDouble.FuzzEqual(area1, area0, 0.0001) Then
                              SupExtEntity.SetPoints(face0, testPnts, 1.0)
                              face0.ColorIndex = 1
                              modIds.Add(id0)
                              erasIds.Add(id1)
                              Exit For
                            End If

                          Next
                          ' Once face0 has been merged, the search for more partners stops.
                          If modIds.Contains(id0) Then Exit For

                        End If

                      End If

                    End If

                  Next

                End If

              End If

            Next

            ' Absorbed faces are erased only after both loops finish, so the IDs stay valid while
            ' the loops scan them.
            SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, erasIds)

          Else

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Merge requires two or more selected faces !!!", True)

          End If

        ' Draws a normal line for each triangular face. It starts at the face centroid and runs
        ' along SupExtFace.Normal multiplied by the scale, so a scale of 2 doubles the line's
        ' length. Faces that are not triangles are skipped.
        Case "NORMALS"

          Dim promptOptions As New PromptDoubleOptions(vbCrLf + "DS> Vector Scale:")
          promptOptions.DefaultValue = 1
          Dim fctResult As PromptDoubleResult
          fctResult = SupExtEditor.ActEdt.GetDouble(promptOptions)
          If fctResult.Status <> PromptStatus.OK Then Exit Sub
          For Each id In selIds
            Dim fce As Face = CType(id.GetObject(OpenMode.ForRead), Face)
            If SupExtFace.IsTriangle(fce) Then
              Dim nLine As New Line
              Using nLine
                ' Gives the new line the database's current settings, such as layer and colour,
                ' before it is appended.
                nLine.SetDatabaseDefaults
                Dim vec As Vector3d = SupExtFace.Normal(fce)
                vec = vec.MultiplyBy(fctResult.Value)
                nLine.StartPoint = SupExtFace.Centroid(fce)
                nLine.EndPoint = nLine.StartPoint.Add(vec)
                blkRec.AppendEntity(nLine)
                trans.AddNewlyCreatedDBObject(nLine, True)
              End Using
            End If
          Next

        ' Copies each triangular face and moves the copy along the face normal by the distance. A
        ' negative distance puts the copy on the opposite side.
        Case "OFFSETS"

          Dim promptOptions As New PromptDoubleOptions( _
            vbCrLf + "DS> Offset Distance:")
          promptOptions.DefaultValue = 1
          Dim distResult As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(promptOptions)
          If distResult.Status <> PromptStatus.OK Then Exit Sub
          For Each id In selIds
            Dim fce As Face = CType(id.GetObject(OpenMode.ForRead), Face)
            If SupExtFace.IsTriangle(fce) Then
              Dim offFace As Face = CType(fce.Clone(), Face)
              Using (offFace)
                ' The copy goes on the current layer with colour 256, which is ByLayer, rather
                ' than keeping the source face's properties.
                offFace.LayerId = SupExtDatabase.ActDbs.Clayer
                offFace.ColorIndex = 256
                Dim vecOff As Vector3d = SupExtFace.Normal(fce)
                vecOff = vecOff.MultiplyBy(distResult.Value)
                offFace.TransformBy(Matrix3d.Displacement(vecOff))
                blkRec.AppendEntity(offFace)
                trans.AddNewlyCreatedDBObject(offFace, True)
              End Using
            End If
          Next

        ' Moves every vertex of the selected faces that lies within radius r of the picked point
        ' onto that point. A radius of zero or less cancels.
        Case "POINT"

          Dim promptOpt As New PromptPointOptions( _
              vbLf + "DS> New Point:")
          Dim distResult As PromptPointResult = SupExtEditor.ActEdt.GetPoint(promptOpt)
          If distResult.Status <> PromptStatus.OK Then Exit Sub
          Dim r As Double = SupExtEditor.GetRadius(SupExtEditor.ActEdt(), distResult.Value)
          If r <= 0 Then Exit Sub
          For Each id In selIds
            Dim fce As Face = CType(id.GetObject(OpenMode.ForWrite), Face)
            For i As Integer = 0 To 3
              Dim pnt As Point3d = fce.GetVertexAt(CShort(i))
              If SupGenMath.Distance(pnt, distResult.Value, False) <= r Then
                fce.SetVertexAt(CShort(i), distResult.Value)
              End If
            Next
          Next

        ' Rebuilds 3D faces from lines. The lines are flattened, closed loops are found as
        ' regions, and every three- or four-sided loop becomes a face whose corners take their
        ' elevations back from the original line endpoints.
        Case "RESTORE"

          Dim i As Integer = 0
          Dim segs As New List(Of Segment)
          Dim points As New List(Of Point3d)
          For Each lnId In selIds

            Dim ln As Line = CType(lnId.GetObject(OpenMode.ForRead), Line)
            ' The distinct 3D endpoints are kept so that the elevations can be recovered after the
            ' geometry has been flattened.
            SupExtPoint3d.CheckAdd(points, ln.StartPoint)
            SupExtPoint3d.CheckAdd(points, ln.EndPoint)
            Dim seg As New Segment(ln.StartPoint, ln.EndPoint)
            If seg.Length2D > 0 Then
              If Not SegmentList.Contains(segs, seg.BegPnt, seg.EndPnt) Then
                segs.Add(seg)
              End If
            End If

          Next

          Dim objColl As New DBObjectCollection
          For Each seg In segs
            ' The copies are placed at Z = 0 because region creation needs coplanar curves. The
            ' real Z values stay in points.
            Dim GCS0 As New Point3d(seg.BegPnt.X, seg.BegPnt.Y, 0.0)
            Dim GCS1 As New Point3d(seg.EndPnt.X, seg.EndPnt.Y, 0.0)
            objColl.Add(New Line(GCS0, GCS1))
          Next

          Try
            Dim regs As DBObjectCollection = Region.CreateFromCurves(objColl)
            For Each reg As Region In regs
              If reg IsNot Nothing Then
                Dim plns As DBObjectCollection = SupExtRegion.ToPolylines(reg)
                If plns.Count = 1 Then
                  Dim pln As Polyline = CType(plns(0), Polyline)
                  Using (pln)
                    ' Only loops with 3 or 4 vertices can become a 3DFACE. Other loops are
                    ' skipped.
                    If SupExtInteger.Between(pln.NumberOfVertices, 3, 4) Then
                      Dim pts As New List(Of Point3d)
                      Dim pt1 As Point2d
                      For v As Integer = 0 To pln.NumberOfVertices - 1
                        pt1 = pln.GetPoint2dAt(v)
                        For p As Integer = 0 To points.Count - 1
                          ' Plan coordinates are compared after rounding to 4 decimals, so
                          ' 10.00004 and 9.99996 both match 10.0000. Each vertex takes the first
                          ' stored endpoint that matches, in collection order.
                          If SupGenDouble.RoundTo(points(p).X, 4) = SupGenDouble.RoundTo(pt1.X, 4) Then
                            If SupGenDouble.RoundTo(points(p).Y, 4) = SupGenDouble.RoundTo(pt1.Y, 4) Then
                              pts.Add(points(p))
                              Exit For
                            End If
                          End If
                        Next
                      Next
                      ' A triangle is padded by repeating its first corner, because AddFace takes
                      ' four points.
                      If pts.Count = 3 Then pts.Add(pts(0))
                      SupExtBlockRec.AddFace(blkRec, pts(0), pts(1), pts(2), pts(3))
                      i += 1
                    End If
                  End Using
                End If
                plns.Dispose()
              End If
              reg.Dispose()
            Next
            ' The source lines are erased only when the DELOBJ system variable equals 1.
            If Application.GetSystemVariable("DELOBJ") = 1 Then
              SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, selIds)
            End If
            SupExtEditor.EchoString(SupExtEditor.ActEdt, _
                                   "DS> Restored (" & i & ") 3dFace Objects", True)

          Catch exp As Exception
            MsgBox("Error Building Region Collection", MsgBoxStyle.Exclamation, "3dFace Reconstruct")
          Finally
            For Each ln As Line In objColl
              ln.Dispose()
            Next
          End Try

        ' Collects triangles for statistics. A face with three distinct corners gives one
        ' triangle, and any other face is split along its 0-2 diagonal into triangles 0-1-2 and
        ' 0-2-3.
        Case "STATS"

          Dim tris As New List(Of Triangle)
          For Each id In selIds
            Dim fce As Face = CType(id.GetObject(OpenMode.ForRead), Face)
            Dim pnts As List(Of Point3d) = SupExtFace.Points(fce)
            Dim uniq As List(Of Point3d) = SupExtFace.UniquePoints(fce)
            If uniq.Count = 3 Then
              tris.Add(New Triangle(uniq))
            Else
              tris.Add(New Triangle(pnts(0), pnts(1), pnts(2),
                Plane.Horizontal))
              tris.Add(New Triangle(pnts(0), pnts(2), pnts(3),
                Plane.Horizontal))
            End If
          Next

          ' The statistics come back as name/value strings and are shown through a temporary
          ' DataGridView, which is disposed when the output call returns.
          Dim dict As Dictionary(Of String, String) = _
              TriangleList.Statistics(CType(tris, List(Of Triangle)))
          Using dgv As New System.Windows.Forms.DataGridView
            SupExtDataGrid.FillFromDictionary(dgv, dict)
            SupExtDataGrid.PromptOutput(dgv)
          End Using

        ' Divides each selected face into new faces using a positive count (default 10). The
        ' originals stay in place, and the new faces get the database's current settings before
        ' they are added to model space.
        Case "SUBDIVIDE"

          Dim opts As New PromptIntegerOptions( _
            vbCrLf + "DS> Number of Divisions:")
          opts.AllowZero = False
          opts.AllowNegative = False
          opts.DefaultValue = 10
          Dim intRes As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(opts)
          If intRes.Status <> PromptStatus.OK Then Exit Sub
          For Each id In selIds
            Dim fce As Face = _
              CType(id.GetObject(OpenMode.ForRead), Face)
            Dim faces As List(Of Face) = _
              SupExtFace.SubDivide(fce, intRes.Value)
            For Each f In faces
              f.SetDatabaseDefaults()
              blkRec.AppendEntity(f)
              trans.AddNewlyCreatedDBObject(f, True)
            Next
          Next

      End Select

      ' Reached only when the chosen branch did not leave through Exit Sub, and this is the only
      ' point where the changes are saved.
      trans.Commit()

    End Using

  End Sub

End Module
