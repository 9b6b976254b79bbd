' Converts entities the user selects from one drawing type into another, such as arcs into circles
' or polylines, circles into ellipses or closed polylines, faces into polylines or solids, lines
' into rays or xlines, and splines into mlines or polylines. A first keyword prompt picks the
' source type and a second picks the target. Each answer is written to the "ToolPac" registry
' section and offered as the default next time. The chosen entities are collected with a DXF-name
' selection filter and rebuilt inside one transaction on the current space, with a progress bar.
' Many targets take over the original's object id through SwapIdWith before the original is
' erased.
Imports System.Math
Imports System.Reflection
Imports System.Runtime.InteropServices

Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
Imports IntelliCAD.Geometry

Partial Public Module ObjCmdUtils


#Region "Convert"
  ''' <summary>
  ''' Keeps all its state in locals, so it can be run again with no setup; only the registry keys
  ''' carry over between runs.
  ''' </summary>
  Public Sub Convert()

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    ' Registry section that holds every remembered answer of this command: PriOpt for the source
    ' type, then ArcOpt, CirOpt, FacOpt, LinOpt, PlnOpt, SplOpt and SplInt for the answers of each
    ' branch.
    Dim SysSec As String = "ObjCnvTyp" ' Registry System Section
    Dim pKeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Source Object Type:")
    pKeyOpt.Keywords.Add("Arc")
    pKeyOpt.Keywords.Add("Circle")
    pKeyOpt.Keywords.Add("Ellipse")
    pKeyOpt.Keywords.Add("Face")
    pKeyOpt.Keywords.Add("Line")
    pKeyOpt.Keywords.Add("Polyline")
    pKeyOpt.Keywords.Add("Spline")
    ' The fallback "Arc" applies only when the registry has no stored value yet.
    pKeyOpt.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", SysSec, "PriOpt", "Arc")
    Dim pKeyRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(pKeyOpt)
    If pKeyRes.Status <> PromptStatus.OK Then Exit Sub

    ' The answer is stored only after an OK status, so cancelling leaves the previous default in
    ' place.
    SupExtRegistry.RegPutValue("ToolPac", SysSec, "PriOpt", pKeyRes.StringResult)
    ' Each source type has its own branch, and each branch asks for the target type before asking
    ' for objects.
    Select Case pKeyRes.StringResult

      Case "Arc"

        Dim pKeyOp0 As New PromptKeywordOptions(vbCrLf & "DS> Convert " & pKeyRes.StringResult & " To:")
        pKeyOp0.Keywords.Add("2dpoly")
        pKeyOp0.Keywords.Add("3dpoly")
        pKeyOp0.Keywords.Add("Circle")
        pKeyOp0.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", SysSec, "ArcOpt", "Circle")
        Dim pKeyRe0 As PromptResult = SupExtEditor.ActEdt.GetKeywords(pKeyOp0)
        If pKeyRe0.Status <> PromptStatus.OK Then Exit Sub

        SupExtRegistry.RegPutValue("ToolPac", SysSec, "ArcOpt", pKeyRe0.StringResult)
        ' "3dpoly" needs a single arc and per-end elevations, so it has its own interactive path;
        ' "2dpoly" and "Circle" share the batch path under Case Else.
        Select Case pKeyRe0.StringResult

          Case "3dpoly"

            Dim pEntOpt As New PromptEntityOptions(vbCrLf & "DS> Select Arc Object:")
            pEntOpt.SetRejectMessage(vbCrLf & "Select only supported objects !!!")
            ' Passing True for exact match admits only Arc objects; any other pick shows the
            ' reject message and asks again.
            pEntOpt.AddAllowedClass(GetType(Teigha.DatabaseServices.Arc), True)
            Dim pEntRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(pEntOpt)
            If pEntRes.Status <> PromptStatus.OK Then Exit Sub

            ' Clears temporary markers left by earlier runs before new ones are drawn at the arc
            ' ends.
            SupExtEditor.DrawClear(SupExtEditor.ActEdt)
            Dim pDblOpt As New PromptDoubleOptions(vbCrLf & "DS> Middle Ordinate:")
            ' The entered value is passed as the second argument of SupExtCircularArc.Points,
            ' which produces the interior vertices of the 3D polyline.
            pDblOpt.DefaultValue = 0.05
            Dim pDblRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pDblOpt)
            If pDblRes.Status <> PromptStatus.OK Then Exit Sub

            Using pTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
              Dim pBlkRec As BlockTableRecord = pTrans.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)
              Dim pArc As Teigha.DatabaseServices.Arc = pEntRes.ObjectId.GetObject(OpenMode.ForWrite)
              ' The square marks the start point, so the user can see which end the "Begin
              ' Elevation" answer applies to.
              SupExtEditor.DrawSquare(SupExtEditor.ActEdt, pArc.StartPoint, 10)

              Dim pDblO2 As New PromptDoubleOptions(vbCrLf & "DS> Begin Elevation:")
              Dim pDblR2 As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pDblO2)
              ' Cancelling this prompt or either later prompt skips the conversion, but the
              ' transaction still commits with nothing changed and the markers are still cleared.
              If pDblR2.Status = PromptStatus.OK Then

                ' The triangle marks the end point that the "Ending Elevation" answer applies to.
                SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, pArc.EndPoint, 10)
                Dim pDblO3 As New PromptDoubleOptions(vbCrLf & "DS> Ending Elevation:")
                Dim pDblR3 As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pDblO3)
                If pDblR3.Status = PromptStatus.OK Then

                  Dim pKeyOp1 As New PromptKeywordOptions(vbCrLf & "DS> Reverse Direction:")
                  pKeyOp1.Keywords.Add("Yes")
                  pKeyOp1.Keywords.Add("No")
                  pKeyOp1.Keywords.Default = "No"
                  Dim pKeyRe1 As PromptResult = SupExtEditor.ActEdt.GetKeywords(pKeyOp1)
                  If pKeyRe1.Status = PromptStatus.OK Then

                    ' Start and end take the entered elevations as their Z, whatever Z the arc
                    ' had.
                    Dim pBegPnt As Point3d = pArc.StartPoint
                    SupExtPoint3d.SetElevAbsolute(pBegPnt, pDblR2.Value)
                    Dim pEndPnt As Point3d = pArc.EndPoint
                    SupExtPoint3d.SetElevAbsolute(pEndPnt, pDblR3.Value)
                    ' The arc midpoint takes the average of the two elevations, so the three
                    ' points define a tilted arc. Example: begin 10 and end 14 give a midpoint Z
                    ' of 12.
                    Dim pMidOrd As Point3d = SupExtArc.MidPoint(pArc)
                    SupExtPoint3d.SetElevAbsolute(pMidOrd, SupGenDouble.MultiplyBy(SupGenDouble.Add(pBegPnt.Z, pEndPnt.Z), 0.5))
                    ' The points returned lie between the ends, so the start and end points are
                    ' added around them by hand.
                    Dim pPntList As List(Of Point3d) = SupExtCircularArc.Points(New Teigha.Geometry.CircularArc3d(pBegPnt, pMidOrd, pEndPnt), pDblRes.Value)
                    Dim pPolList As New List(Of Point3d)
                    pPolList.Add(pBegPnt)
                    pPolList.AddRange(pPntList.ToArray)
                    pPolList.Add(pEndPnt)
                    ' "Yes" makes the polyline run from the end point back to the start point.
                    If pKeyRe1.StringResult = "Yes" Then pPolList.Reverse()
                    Dim pPoly3d As Teigha.DatabaseServices.Polyline3d = SupExtBlockRec.Add3dPolyline(pBlkRec, pPolList)
                    pPoly3d.SetPropertiesFrom(pArc)
                    ' After the swap, the new 3D polyline carries the arc's original id and
                    ' handle, while pArc still refers to the arc object, now under the polyline's
                    ' former id. Erasing it therefore removes the arc.
                    pArc.SwapIdWith(pPoly3d.ObjectId, True, True)
                    pArc.Erase()

                  End If
                End If
              End If
              ' The commit sits outside the nested Ifs, so it runs on both the completed and the
              ' cancelled paths.
              pTrans.Commit()
              SupExtEditor.DrawClear(SupExtEditor.ActEdt)
            End Using

          Case Else

            ' Batch path: any number of arcs can be picked, and the DXF start name "ARC" keeps
            ' other entity types out of the selection.
            Dim pSelList1 As New List(Of TypedValue)
            pSelList1.Add(New TypedValue(DxfCode.Start, "ARC"))
            Dim pSelSet1 As New SelectionFilter(pSelList1.ToArray)
            Dim pSelRes1 As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(pSelSet1)
            If pSelRes1.Status <> PromptStatus.OK Then Exit Sub

            Using pTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
              Dim pBlkRecp As BlockTableRecord = pTrans.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)
              Dim pArcIdList As New List(Of ObjectId)(pSelRes1.Value.GetObjectIds)
              ' The progress bar is sized to the selection count and bumped once per arc in the
              ' loop.
              SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", pArcIdList.Count)
              For Each pArcId As ObjectId In pArcIdList
                Dim pArc As Teigha.DatabaseServices.Arc = pTrans.GetObject(pArcId, OpenMode.ForWrite)

                Select Case pKeyRe0.StringResult

                  Case "2dpoly"

                    Dim pAngle As Double = 0.0
                    ' Arcs run counterclockwise from StartAngle to EndAngle, so when the end angle
                    ' is not larger the sweep wraps past zero. Example: start 5.236 rad and end
                    ' 1.047 rad give 2π − 5.236 + 1.047 ≈ 2.094 rad, which is 120°.
                    If pArc.EndAngle > pArc.StartAngle Then pAngle = pArc.EndAngle - pArc.StartAngle Else pAngle = (2.0 * PI) - (pArc.StartAngle) + pArc.EndAngle
                    ' Bulge is the tangent of a quarter of the included angle. Example: 120° gives
                    ' tan 30° ≈ 0.577, and a half circle (180°) gives 1.
                    Dim pBulge As Double = Tan(pAngle * 0.25)

                    Using pPoly As New Teigha.DatabaseServices.Polyline(2)
                      pPoly.SetDatabaseDefaults()
                      ' The bulge sits on vertex 0 because it describes the segment leading to
                      ' vertex 1. The Z values are dropped here and restored through Elevation
                      ' below.
                      pPoly.AddVertexAt(0, SupExtPoint3d.To2D(pArc.StartPoint), pBulge, 0.0, 0.0)
                      pPoly.AddVertexAt(1, SupExtPoint3d.To2D(pArc.EndPoint), 0.0, 0.0, 0.0)
                      pPoly.Elevation = pArc.StartPoint.Z
                      pPoly.Layer = pArc.Layer
                      pPoly.Color = pArc.Color
                      pBlkRecp.AppendEntity(pPoly)
                      pTrans.AddNewlyCreatedDBObject(pPoly, True)
                    End Using

                  Case "Circle"

                    ' The circle takes the arc's center, normal and radius. Layer, color, linetype
                    ' and thickness are then copied one by one rather than through
                    ' SetPropertiesFrom.
                    Using pCir As New Teigha.DatabaseServices.Circle(pArc.Center, pArc.Normal, pArc.Radius)
                      pCir.SetDatabaseDefaults()
                      pCir.LayerId = pArc.LayerId
                      pCir.Color = pArc.Color
                      pCir.LinetypeId = pArc.LinetypeId
                      pCir.Thickness = pArc.Thickness
                      pBlkRecp.AppendEntity(pCir)
                      pTrans.AddNewlyCreatedDBObject(pCir, True)
                    End Using

                End Select
                ' No id swap happens on this path, so the new entity gets a new handle and
                ' references to the arc are lost.
                pArc.Erase()

                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
              Next
              SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
              pTrans.Commit()
            End Using

        End Select

      Case "Circle"

        Dim pKeyOp0 As New PromptKeywordOptions(vbCrLf & "DS> Convert " & pKeyRes.StringResult & " To:")
        pKeyOp0.Keywords.Add("Ellipse")
        pKeyOp0.Keywords.Add("Polyline")
        pKeyOp0.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", SysSec, "CirOpt", "Polyline")
        Dim pKeyRe0 As PromptResult = SupExtEditor.ActEdt.GetKeywords(pKeyOp0)
        If pKeyRe0.Status <> PromptStatus.OK Then Exit Sub

        SupExtRegistry.RegPutValue("ToolPac", SysSec, "CirOpt", pKeyRe0.StringResult)
        Dim pSelList1 As New List(Of TypedValue)
        ' Only CIRCLE entities pass the filter, and every circle picked is converted to the same
        ' target.
        pSelList1.Add(New TypedValue(DxfCode.Start, "CIRCLE"))
        Dim pSelSet1 As New SelectionFilter(pSelList1.ToArray)
        Dim pSelRes1 As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(pSelSet1)
        If pSelRes1.Status <> PromptStatus.OK Then Exit Sub

        Using pTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
          Dim pBlkRecp As BlockTableRecord = pTrans.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)
          Dim pCirIdList() As ObjectId = pSelRes1.Value.GetObjectIds
          SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", pCirIdList.Length)
          For Each pCirId As ObjectId In pCirIdList
            Dim pCir As Teigha.DatabaseServices.Circle = pTrans.GetObject(pCirId, OpenMode.ForWrite)

            Select Case pKeyRe0.StringResult

              Case "Ellipse"

                ' The major axis vector has the circle radius as its length. With a radius ratio
                ' of 1.0 and parameters from 0 to 2π, the result is a full ellipse with the
                ' circle's shape.
                Dim pMaxEx As New Vector3d(pCir.Radius, 0.0, 0.0)
                Using pEll As New Ellipse(pCir.Center, pCir.Normal, pMaxEx, 1.0, 0.0, 2.0 * PI)
                  pEll.SetDatabaseDefaults()
                  pEll.LayerId = pCir.LayerId
                  pEll.Color = pCir.Color
                  pEll.LinetypeId = pCir.LinetypeId
                  pBlkRecp.AppendEntity(pEll)
                  pTrans.AddNewlyCreatedDBObject(pEll, True)
                End Using

              Case "Polyline"

                ' tan(π/4) is 1, the bulge of a half circle, so two bulged segments make up the
                ' full circle.
                Dim pBulge As Double = Tan(PI * 0.25)
                Using pPoly As New Teigha.DatabaseServices.Polyline(2)
                  pPoly.SetDatabaseDefaults()
                  pPoly.AddVertexAt(0, New Point2d(pCir.Center.X, pCir.Center.Y - pCir.Radius), pBulge, 0.0, 0.0)
                  ' Inserting at index 0 again pushes the bottom point to index 1. Example: center
                  ' (0,0) and radius 5 give vertex 0 at (0,5) and vertex 1 at (0,−5). Closed adds
                  ' the second half circle from vertex 1 back to vertex 0.
                  pPoly.AddVertexAt(0, New Point2d(pCir.Center.X, pCir.Center.Y + pCir.Radius), pBulge, 0.0, 0.0)
                  pPoly.Closed = True
                  ' Vertices are 2D, so the center Z is carried only through Elevation.
                  pPoly.Elevation = pCir.Center.Z
                  pPoly.Layer = pCir.Layer
                  pPoly.Color = pCir.Color
                  pBlkRecp.AppendEntity(pPoly)
                  pTrans.AddNewlyCreatedDBObject(pPoly, True)
                End Using

            End Select
            pCir.Erase()

            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
          Next
          SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
          pTrans.Commit()
        End Using

      Case "Ellipse"

        ' Ellipses have a single target, a lightweight polyline, so no target prompt is shown.
        Dim pSelList1 As New List(Of TypedValue)
        pSelList1.Add(New TypedValue(DxfCode.Start, "ELLIPSE"))
        Dim pSelSet1 As New SelectionFilter(pSelList1.ToArray)
        Dim pSelRes1 As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(pSelSet1)
        If pSelRes1.Status <> PromptStatus.OK Then Exit Sub

        Using pTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
          Dim pBlkRecp As BlockTableRecord = pTrans.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)
          Dim pEllIdList As New List(Of ObjectId)(pSelRes1.Value.GetObjectIds)
          SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", pEllIdList.Count)
          For Each pEllId As ObjectId In pEllIdList
            Dim pEll As Teigha.DatabaseServices.Ellipse = pEllId.GetObject(OpenMode.ForWrite)
            ' The value −1 is passed on to SupExtEntity.Points, which decides how the ellipse is
            ' sampled.
            Dim pSegCnt As Integer = -1.0
            Dim pPntLst As List(Of Point3d) = SupExtEntity.Points(pEll, pSegCnt)
            Dim pPolLin As Teigha.DatabaseServices.Polyline = SupExtBlockRec.AddLwPolyline(pBlkRecp, pPntLst, Nothing)
            pPolLin.SetPropertiesFrom(pEll)
            ' Only a full ellipse, with start angle exactly 0 and end angle within 1e-8 of 2π, is
            ' closed; a partial ellipse stays an open polyline.
            If pEll.StartAngle = 0.0 And SupGenDouble.FuzzEqual(pEll.EndAngle, 2.0 * PI, 0.00000001) = True Then pPolLin.Closed = True
            ' The polyline takes over the ellipse's id and handle before the ellipse object is
            ' erased.
            pEll.SwapIdWith(pPolLin.ObjectId, True, True)
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            pEll.Erase()
          Next
          SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
          pTrans.Commit()
        End Using

      Case "Face"

        Dim pKeyOp0 As New PromptKeywordOptions(vbCrLf & "DS> Convert " & pKeyRes.StringResult & " To:")
        pKeyOp0.Keywords.Add("2dpoly")
        pKeyOp0.Keywords.Add("3dpoly")
        pKeyOp0.Keywords.Add("Extruded")
        pKeyOp0.Keywords.Add("Solid")
        ' Defaults to "Extruded" on the first run.
        pKeyOp0.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", SysSec, "FacOpt", "Extruded")
        Dim pKeyRe0 As PromptResult = SupExtEditor.ActEdt.GetKeywords(pKeyOp0)
        If pKeyRe0.Status <> PromptStatus.OK Then Exit Sub

        SupExtRegistry.RegPutValue("ToolPac", SysSec, "FacOpt", pKeyRe0.StringResult)
        Dim pSelList1 As New List(Of TypedValue)
        pSelList1.Add(New TypedValue(DxfCode.Start, "3DFACE"))
        Dim pSelSet1 As New SelectionFilter(pSelList1.ToArray)
        Dim pSelRes1 As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(pSelSet1)
        If pSelRes1.Status <> PromptStatus.OK Then Exit Sub

        Using pTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
          Dim pBlkRecp As BlockTableRecord = pTrans.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)
          Dim pFacIdLst() As ObjectId = pSelRes1.Value.GetObjectIds
          SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", pFacIdLst.Length)
          For Each pFacId As ObjectId In pFacIdLst
            Dim pFac As Teigha.DatabaseServices.Face = pTrans.GetObject(pFacId, OpenMode.ForWrite)
            ' Every target below is built from this corner list.
            Dim pPntLst As List(Of Point3d) = SupExtFace.UniquePoints(pFac)

            Select Case pKeyRe0.StringResult

              Case "2dpoly"

                ' The 2D polyline lies at Z 0 whatever the face's corner heights, and its
                ' Elevation is set to 0 to match.
                Dim pFlat As List(Of Point3d) = SupExtPoint3d.Flattened(pPntLst, 0.0)
                Dim pPoly As Teigha.DatabaseServices.Polyline = SupExtBlockRec.AddLwPolyline(pBlkRecp, pFlat, Nothing)
                pPoly.SetPropertiesFrom(pFac)
                pPoly.Closed = True
                pPoly.Elevation = 0.0
                pFac.SwapIdWith(pPoly.ObjectId, True, True)

              Case "3dpoly"

                ' The 3D polyline keeps each corner's own Z and is closed back to the first
                ' corner.
                Dim pPol3d As Teigha.DatabaseServices.Polyline3d = SupExtBlockRec.Add3dPolyline(pBlkRecp, pPntLst)
                pPol3d.SetPropertiesFrom(pFac)
                pPol3d.Closed = True
                pFac.SwapIdWith(pPol3d.ObjectId, True, True)

              Case "Extruded"

                ' The closed 3D polyline is temporary: it is disposed and never added to the
                ' database. It only serves as the boundary curve from which a region is built.
                Using pPol3d As New Teigha.DatabaseServices.Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(pPntLst), True)
                  Dim pDBObjCo As New DBObjectCollection
                  pDBObjCo.Add(pPol3d)
                  ' Only the first region the boundary produces is used.
                  Using pRegion As Teigha.DatabaseServices.Region = Teigha.DatabaseServices.Region.CreateFromCurves(pDBObjCo)(0)
                    Dim pPolyDBObjCol As DBObjectCollection = SupExtRegion.ToPolylines(pRegion)
                    ' Every entity SupExtRegion.ToPolylines returns is added to the current space
                    ' with the face's properties; no id swap happens here, so the face's handle is
                    ' not carried over.
                    For Each pPoly As Entity In pPolyDBObjCol
                      pPoly.SetPropertiesFrom(pFac)
                      pBlkRecp.AppendEntity(pPoly)
                      pTrans.AddNewlyCreatedDBObject(pPoly, True)
                    Next
                  End Using
                End Using

              Case "Solid"

                Dim pSolid As Teigha.DatabaseServices.Solid = SupExtBlockRec.AddSolid(pBlkRecp, pPntLst)
                pBlkRecp.AppendEntity(pSolid)
                pSolid.SetPropertiesFrom(pFac)
                pTrans.AddNewlyCreatedDBObject(pSolid, True)
                ' The solid takes over the face's id, so references to the face follow it.
                pFac.SwapIdWith(pSolid.ObjectId, True, True)

            End Select
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            ' The face is erased for every target; where a swap happened, this removes the old
            ' object under its exchanged id.
            pFac.Erase()

          Next
          SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
          pTrans.Commit()
        End Using

      Case "Line"

        Dim pKeyOp0 As New PromptKeywordOptions(vbCrLf & "DS> Convert " & pKeyRes.StringResult & " To:")
        pKeyOp0.Keywords.Add("2dpoly")
        pKeyOp0.Keywords.Add("3dpoly")
        pKeyOp0.Keywords.Add("Ray")
        pKeyOp0.Keywords.Add("Xline")
        ' Defaults to "Ray" on the first run.
        pKeyOp0.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", SysSec, "LinOpt", "Ray")
        Dim pKeyRe0 As PromptResult = SupExtEditor.ActEdt.GetKeywords(pKeyOp0)
        If pKeyRe0.Status <> PromptStatus.OK Then Exit Sub

        SupExtRegistry.RegPutValue("ToolPac", SysSec, "LinOpt", pKeyRe0.StringResult)
        Dim pSelList1 As New List(Of TypedValue)
        pSelList1.Add(New TypedValue(DxfCode.Start, "LINE"))
        Dim pSelSet1 As New SelectionFilter(pSelList1.ToArray)
        Dim pSelRes1 As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(pSelSet1)
        If pSelRes1.Status <> PromptStatus.OK Then Exit Sub

        Using pTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
          Dim pBlkRecp As BlockTableRecord = pTrans.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)
          ' The selection ids are fetched once for the count and again for the loop; both calls
          ' read the same selection.
          SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing: ", pSelRes1.Value.GetObjectIds.Length)
          For Each pLinId As ObjectId In pSelRes1.Value.GetObjectIds
            Dim pLin As Teigha.DatabaseServices.Line = pLinId.GetObject(OpenMode.ForWrite)

            Select Case pKeyRe0.StringResult

              Case "2dpoly"

                Dim pPntCol As New List(Of Point3d)
                pPntCol.Add(pLin.StartPoint)
                pPntCol.Add(pLin.EndPoint)
                ' Both points get the start point's Z, so a sloped line becomes a flat polyline at
                ' its start elevation.
                SupExtPoint3d.Flatten(pPntCol, pLin.StartPoint.Z)
                Dim pPolLin As Teigha.DatabaseServices.Polyline = SupExtBlockRec.AddLwPolyline(pBlkRecp, pPntCol, Nothing)
                pPolLin.SetPropertiesFrom(pLin)
                ' Only the 2dpoly target swaps ids; the 3dpoly, Ray and Xline targets get new
                ' handles.
                pLin.SwapIdWith(pPolLin.ObjectId, True, True)

              Case "3dpoly"

                Dim p3DCol As New Point3dCollection
                p3DCol.Add(pLin.StartPoint)
                p3DCol.Add(pLin.EndPoint)
                ' Passing False leaves the two-vertex 3D polyline open, matching the line's two
                ' ends.
                Dim pPoly3d As New Teigha.DatabaseServices.Polyline3d(Poly3dType.SimplePoly, p3DCol, False)
                pPoly3d.SetDatabaseDefaults()
                pPoly3d.SetPropertiesFrom(pLin)
                pBlkRecp.AppendEntity(pPoly3d)
                pTrans.AddNewlyCreatedDBObject(pPoly3d, True)

              Case "Ray"

                Dim pRay As New Ray
                pRay.SetDatabaseDefaults()
                pRay.SetPropertiesFrom(pLin)
                ' The ray starts at the line's start point and runs on without end in the
                ' direction of the end point.
                pRay.BasePoint = pLin.StartPoint
                pRay.SecondPoint = pLin.EndPoint
                pBlkRecp.AppendEntity(pRay)
                pTrans.AddNewlyCreatedDBObject(pRay, True)

              Case "Xline"

                Dim pXlin As New Xline
                pXlin.SetDatabaseDefaults()
                pXlin.SetPropertiesFrom(pLin)
                pXlin.StartPoint = pLin.StartPoint
                ' The xline passes through both line points and runs on without end in both
                ' directions.
                pXlin.EndPoint = pLin.EndPoint
                pBlkRecp.AppendEntity(pXlin)
                pTrans.AddNewlyCreatedDBObject(pXlin, True)

            End Select

            ' The line is erased for every target, including those that have no id swap.
            pLin.Erase()
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
          Next
          SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
          pTrans.Commit()
        End Using

      Case "Polyline"

        Dim pKeyOp0 As New PromptKeywordOptions(vbCrLf & "DS> Convert " & pKeyRes.StringResult & " To:")
        pKeyOp0.Keywords.Add("Arc")
        pKeyOp0.Keywords.Add("Circle")
        pKeyOp0.Keywords.Add("Ellipse")
        pKeyOp0.Keywords.Add("Face")
        pKeyOp0.Keywords.Add("Mline")
        pKeyOp0.Keywords.Add("sOlid")
        pKeyOp0.Keywords.Add("Spline")
        ' Defaults to "Arc" on the first run.
        pKeyOp0.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", SysSec, "PlnOpt", "Arc")
        Dim pKeyRe0 As PromptResult = SupExtEditor.ActEdt.GetKeywords(pKeyOp0)
        If pKeyRe0.Status <> PromptStatus.OK Then Exit Sub

        SupExtRegistry.RegPutValue("ToolPac", SysSec, "PlnOpt", pKeyRe0.StringResult)
        Dim pSelList1 As New List(Of TypedValue)
        ' The filter admits lightweight polylines only.
        pSelList1.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        Dim pSelSet1 As New SelectionFilter(pSelList1.ToArray)
        Dim pSelRes1 As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(pSelSet1)
        If pSelRes1.Status <> PromptStatus.OK Then Exit Sub

        Using pTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
          Dim pBlkRecp As BlockTableRecord = pTrans.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)
          SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing: ", pSelRes1.Value.GetObjectIds.Length)
          For Each pPolId As ObjectId In pSelRes1.Value.GetObjectIds
            Dim pPoly As Teigha.DatabaseServices.Polyline = pPolId.GetObject(OpenMode.ForWrite)
            Dim pSegCnt As Integer = -1.0
            ' Every target below works from these sampled vertices, not from the polyline's own
            ' vertex list.
            Dim pPntLst As List(Of Point3d) = SupExtEntity.Points(pPoly, pSegCnt)

            Select Case pKeyRe0.StringResult


              Case "Arc"

                ' The arc runs through the first, middle and last points, all set to Z 0. Integer
                ' division picks the middle index. Example: 5 points give indices 0, 2 and 4. Two
                ' points have no middle one, so the point halfway along the polyline is taken. The
                ' three points must be distinct and not collinear for a circular arc to exist.
                pPntLst = SupExtPoint3d.Flattened(pPntLst, 0.0)
                Dim pSt As Point3d = pPntLst.Item(0)
                Dim pMid As Point3d = If(pPntLst.Count = 2, SupExtPoint3d.Flattened(pPoly.GetPointAtDist(pPoly.Length / 2), 0.0), pPntLst.Item((pPntLst.Count \ 2)))
                Dim pEn As Point3d = pPntLst.Item(pPntLst.Count - 1)
                Dim pCirArc As Teigha.Geometry.CircularArc3d = New Teigha.Geometry.CircularArc3d(pSt, pMid, pEn)
                ' The geometric arc is turned into a database arc and then appended here, unlike
                ' the targets that SupExtBlockRec adds itself.
                Dim pArc As Teigha.DatabaseServices.Arc = SupExtCircularArc.ToArc(pCirArc)
                pArc.SetPropertiesFrom(pPoly)
                pBlkRecp.AppendEntity(pArc)
                pTrans.AddNewlyCreatedDBObject(pArc, True)
                ' The arc takes over the polyline's id before the polyline is erased below.
                pPoly.SwapIdWith(pArc.ObjectId, True, True)

              Case "Circle"

                ' Picks three points in the same way as the Arc case. Example: (0,0), (1,1) and
                ' (2,0) give center (1,0) and radius 1.
                pPntLst = SupExtPoint3d.Flattened(pPntLst, 0.0)
                Dim pSt As Point3d = pPntLst.Item(0)
                Dim pMid As Point3d = If(pPntLst.Count = 2, SupExtPoint3d.Flattened(pPoly.GetPointAtDist(pPoly.Length / 2), 0.0), pPntLst.Item((pPntLst.Count \ 2)))
                Dim pEn As Point3d = pPntLst.Item(pPntLst.Count - 1)
                Dim pCirArc As Teigha.Geometry.CircularArc3d = New Teigha.Geometry.CircularArc3d(pSt, pMid, pEn)
                ' Only the center and radius of the three-point arc are kept, so the result is a
                ' full circle.
                Dim pCircle As Teigha.DatabaseServices.Circle = SupExtBlockRec.AddCircle(pBlkRecp, pCirArc.Center, pCirArc.Radius)
                pCircle.SetPropertiesFrom(pPoly)
                pPoly.SwapIdWith(pCircle.ObjectId, True, True)

              Case "Ellipse"

                ' The center is the centroid of the sampled points. The farthest point fixes the
                ' major axis direction and length, and the nearest distance becomes the minor
                ' radius.
                Dim pCenPnt As Point3d = SupExtPoint3d.Centroid(pPntLst, SupExtPoint3d.CentroidMethod.Standard)
                Dim pMaxDis As Double = Double.MinValue
                Dim pMaxPnt As Point3d
                Dim pMinDis As Double = Double.MaxValue
                For Each pPnt As Point3d In pPntLst
                  Dim pCurDis As Double = SupExtPoint3d.DistanceTo(pCenPnt, pPnt, False)
                  If pCurDis < pMinDis Then pMinDis = pCurDis
                  ' Strict comparisons keep the first point found at the largest distance.
                  If pCurDis > pMaxDis Then pMaxPnt = pPnt : pMaxDis = pCurDis
                Next
                Dim pMaxVec As Vector3d = pCenPnt.GetVectorTo(pMaxPnt)
                Dim pMajLen As Double = pCenPnt.DistanceTo(pMaxPnt)
                ' Example: points (3,0), (0,1.5), (−3,0) and (0,−1.5) give centroid (0,0), major
                ' axis (3,0,0) and a ratio of 1.5/3 = 0.5.
                Dim pRadRat As Double = SupGenDouble.DivideBy(pMinDis, pMajLen)
                Dim pEll As Teigha.DatabaseServices.Ellipse = SupExtBlockRec.AddEllipse(pBlkRecp, pCenPnt, pMaxVec, pRadRat)
                pEll.SetPropertiesFrom(pPoly)
                pPoly.SwapIdWith(pEll.ObjectId, True, True)

              Case "Face"

                ' Only the first four points are used. With fewer than four, the polyline is left
                ' as it is and the loop moves on to the next one.
                If pPntLst.Count < 4 Then SupExtEditor.ProgressBump(SupExtEditor.ActEdt) : Continue For
                ' The face uses the first four sampled points in order; any later points are
                ' ignored.
                Dim pFac As Teigha.DatabaseServices.Face = SupExtBlockRec.AddFace(pBlkRecp, pPntLst(0), pPntLst(1), pPntLst(2), pPntLst(3))
                pFac.SetPropertiesFrom(pPoly)
                pPoly.SwapIdWith(pFac.ObjectId, True, True)

              Case "Mline"

                Dim pMln As Teigha.DatabaseServices.Mline = SupExtBlockRec.AddMline(pBlkRecp, pPntLst)
                pMln.SetPropertiesFrom(pPoly)
                ' A constant width greater than 0 becomes the mline scale; otherwise the scale set
                ' by SupExtBlockRec.AddMline stays.
                If pPoly.ConstantWidth > 0.0 Then pMln.Scale = pPoly.ConstantWidth
                pPoly.SwapIdWith(pMln.ObjectId, True, True)

              Case "sOlid"

                ' As with Face, fewer than four points skip the creation and leave the polyline
                ' as it is.
                If pPntLst.Count < 4 Then SupExtEditor.ProgressBump(SupExtEditor.ActEdt) : Continue For
                ' The whole point list is passed on, not just the first four points.
                Dim psOlid As Teigha.DatabaseServices.Solid = SupExtBlockRec.AddSolid(pBlkRecp, pPntLst)
                psOlid.SetPropertiesFrom(pPoly)
                pPoly.SwapIdWith(psOlid.ObjectId, True, True)

              Case "Spline"

                ' The spline is built from the sampled points and takes over the polyline's id
                ' below.
                Dim pSpline As Teigha.DatabaseServices.Spline = SupExtBlockRec.AddSpline(pBlkRecp, pPntLst)
                pSpline.SetPropertiesFrom(pPoly)
                pPoly.SwapIdWith(pSpline.ObjectId, True, True)

            End Select

            ' Reached only when the conversion went ahead, because the Face and sOlid skips
            ' continue the loop before this point.
            pPoly.Erase()
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
          Next
          SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
          pTrans.Commit()
        End Using

      Case "Spline"

        Dim pKeyOp0 As New PromptKeywordOptions(vbCrLf & "DS> Convert " & pKeyRes.StringResult & " To:")
        pKeyOp0.Keywords.Add("Mline")
        pKeyOp0.Keywords.Add("Polyline")
        ' Defaults to "Mline" on the first run.
        pKeyOp0.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", SysSec, "SplOpt", "Mline")
        Dim pKeyRe0 As PromptResult = SupExtEditor.ActEdt.GetKeywords(pKeyOp0)
        If pKeyRe0.Status <> PromptStatus.OK Then Exit Sub

        SupExtRegistry.RegPutValue("ToolPac", SysSec, "SplOpt", pKeyRe0.StringResult)
        Dim pSelList1 As New List(Of TypedValue)
        pSelList1.Add(New TypedValue(DxfCode.Start, "SPLINE"))
        Dim pSelSet1 As New SelectionFilter(pSelList1.ToArray)
        Dim pSelRes1 As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(pSelSet1)
        If pSelRes1.Status <> PromptStatus.OK Then Exit Sub

        Dim pDouOpt As New PromptDistanceOptions(vbCrLf & "DS> Vertex Interval (0.0 for Control Points)")
        ' A zero interval is allowed and selects the other point source below; a negative interval
        ' is refused by the prompt.
        pDouOpt.AllowZero = True
        pDouOpt.AllowNegative = False
        pDouOpt.DefaultValue = SupExtRegistry.RegGetValue("ToolPac", SysSec, "SplInt", 0.0)
        pDouOpt.Only2d = True
        Dim pDouRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(pDouOpt)
        If pDouRes.Status <> PromptStatus.OK Then Exit Sub

        ' The interval is remembered only after the user confirms it, just as the keyword answers
        ' are.
        SupExtRegistry.RegPutValue("ToolPac", SysSec, "SplInt", pDouRes.Value)
        Using pTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
          Dim pBlkRecp As BlockTableRecord = pTrans.GetObject(SupExtDatabase.ActDbs.CurrentSpaceId, OpenMode.ForWrite)
          Dim pSplIdLst As New List(Of ObjectId)(pSelRes1.Value.GetObjectIds)
          SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing: ", pSplIdLst.Count)
          For Each pSplId As ObjectId In pSplIdLst
            Dim pPntLst As New List(Of Point3d)
            ' The extra arguments open the spline even if it is erased or on a locked layer.
            Dim pSpline As Teigha.DatabaseServices.Spline = pSplId.GetObject(OpenMode.ForWrite, True, True)
            ' An interval of 0 takes the points from SupExtEntity.GetPoints, which the prompt
            ' calls control points. Any other interval samples the spline through
            ' SupExtEntity.Points at that spacing.
            If pDouRes.Value = 0.0 Then
              pPntLst = SupExtEntity.GetPoints(pSpline)
            Else
              pPntLst = SupExtEntity.Points(pSpline, pDouRes.Value)
            End If

            Select Case pKeyRe0.StringResult

              Case "Mline"

                Dim pMln As Teigha.DatabaseServices.Mline = SupExtBlockRec.AddMline(pBlkRecp, pPntLst)
                pMln.SetPropertiesFrom(pSpline)
                ' The mline takes over the spline's id and handle before the spline object is
                ' erased.
                pSpline.SwapIdWith(pMln.ObjectId, True, True)

              Case "Polyline"

                Dim pPoly As Teigha.DatabaseServices.Polyline = SupExtBlockRec.AddLwPolyline(pBlkRecp, pPntLst, Nothing)
                pPoly.SetPropertiesFrom(pSpline)
                ' The polyline takes over the spline's id in the same way.
                pSpline.SwapIdWith(pPoly.ObjectId, True, True)

            End Select

            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            ' The spline is erased for either target once the swap is done.
            pSpline.Erase()
          Next
          SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
          pTrans.Commit()
        End Using

    End Select

  End Sub
#End Region


End Module
