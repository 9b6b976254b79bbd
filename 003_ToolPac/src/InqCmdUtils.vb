' Provides interactive AutoCAD inquiry commands that measure distances, areas, coordinates and
' object counts in the active drawing. Each command prompts through ActEdt for points, entities or
' selections, reads geometry from ActDbs inside short transactions, and reports either on the
' command line through EchoString or in a DataGridView passed to PromptOutput. Each public Sub is
' an independent command. They keep no module state and share only the helper layer (SupExt*,
' SupGenDouble, Draw*, Reg*, GetAttributes) and the editor and database properties. Distances
' along a curve are always taken as the difference of GetDistanceAtParameter values at the points
' closest to the user's picks, and DistHoverCallBack uses the same idea to build a hover tooltip.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Windows

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Geometry
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports ToolPac.DatGrid
Imports ToolPac.GenTypeDef

Public Module InqCmdUtils

  ''' <summary>
  ''' Reports the width, height and plan area of a box dragged between two corners, in architectural
  ''' feet-inches when LUNITS is 4 and in plain decimals otherwise.
  ''' </summary>
  Public Sub Area2Point()
    SetCommandHelp(ActEdt, "")
    ' LUNITS is read once before prompting, so it picks the output branch below.
    Dim Lunits As Integer = Application.GetSystemVariable("LUNITS")
    Dim Ptop As New PromptPointOptions(vbCrLf & "DS> First Corner):")
    Dim Ptr As PromptPointResult = ActEdt.GetPoint(Ptop)
    If Ptr.Status = PromptStatus.OK Then
      ' GetCorner rubber-bands a rectangle from the first pick, so the user sees the box being
      ' measured.
      Dim Pco As New PromptCornerOptions(vbCrLf & "DS> Other Corner): ", Ptr.Value)
      Dim Ptr2 As PromptPointResult = ActEdt.GetCorner(Pco)
      If Ptr2.Status = PromptStatus.OK Then
        ' Building an Extents3d from both corners normalises them, so Width and Height come out
        ' positive whichever corner was picked first.
        Dim eXtents As New Extents3d
        eXtents.AddPoint(Ptr.Value)
        eXtents.AddPoint(Ptr2.Value)
        ' The architectural branch treats drawing units as inches and divides by 12 * 12 for
        ' square feet; for example, a 120 by 60 box gives 7200.00 square in. and 7200 / 144 =
        ' 50.000 square ft.
        If Lunits = 4 Then
          EchoString(ActEdt, "DS> Size= " & Converter.DistanceToString(eXtents.Width, DistanceUnitFormat.Architectural, 2) & _
                     " width, " & Converter.DistanceToString(eXtents.Height, DistanceUnitFormat.Architectural, 2) & " height.", True)
          EchoString(ActEdt, "DS> Area= " & SupExtExtents3d.Area2D(eXtents).ToString("N2") & _
                     " square in. (" & _
                     SupGenDouble.DivideBy(eXtents.Area2D, 12 * 12).ToString("N3") & _
                     " square ft.)", True)
        Else
          EchoString(ActEdt, "DS> Size= " & eXtents.Width.ToString("N2") & _
                     " width, " & eXtents.Height.ToString("N2") & " height.", True)
          EchoString(ActEdt, "DS> Area= " & eXtents.Area2D.ToString("N3"), True)
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Repeatedly asks for an interior point and fences across it with a line whose length is the
  ''' stored maximum height, collecting the arcs, lines, multilines, polylines and splines it
  ''' crosses; Height and Width keywords change the stored limits.
  ''' </summary>
  Public Sub AreaDimensions()
    SetCommandHelp(ActEdt, "")

    Dim sPrf As String = "InqAreDim"
    ' Limits persist in the registry under the "InqAreDim" section and default to 150.0 the first
    ' time, so values set in one session become the defaults of the next.
    Dim maxHgt As Double = RegGetValue("ToolPac", sPrf, "MaxHgt", 150.0)
    Dim maxWid As Double = RegGetValue("ToolPac", sPrf, "MaxWid", 150.0)

    Dim exitLoop As Boolean = False

    ' The loop runs until the point prompt returns Cancel or None; keyword changes and processed
    ' points both come back to the prompt with the limits echoed again.
    While Not exitLoop

      EchoString(ActEdt, $"DS> Width:{maxWid.ToString("0.00")}, Height:{maxHgt.ToString("0.00")}", True)

      Dim pPtr As New PromptPointOptions(vbCrLf & "DS> Interior Point:")
      pPtr.Keywords.Add("Height")
      pPtr.Keywords.Add("Width")
      pPtr.AllowNone = True

      Dim pPtr1 As PromptPointResult

      pPtr1 = ActEdt.GetPoint(pPtr)

      If pPtr1.Status = PromptStatus.OK Then

        ' Each probe point lies half the stored limit away from the pick, so a maxHgt of 150
        ' places the fence ends 75 units to either side of the interior point.
        Dim Ptn As Point3d = SupExtPoint3d.North(pPtr1.Value, SupGenDouble.MultiplyBy(maxHgt, 0.5))
        Dim Pts As Point3d = SupExtPoint3d.South(pPtr1.Value, SupGenDouble.MultiplyBy(maxHgt, 0.5))
        Dim Pte As Point3d = SupExtPoint3d.West(pPtr1.Value, SupGenDouble.MultiplyBy(maxWid, 0.5))
        Dim Ptw As Point3d = SupExtPoint3d.East(pPtr1.Value, SupGenDouble.MultiplyBy(maxWid, 0.5))

        Using pTrans As Transaction = ActDbs.TransactionManager.StartTransaction

          Dim EntList As New Dictionary(Of Point3d, ObjectId)
          ' Only the South and North points feed FencePoints; the result maps each crossing point
          ' to the entity it lies on, as a dictionary keyed by point.
          EntList = SupExtEditor.FencePoints(ActEdt, Pts, Ptn, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")

          For Each Ent As KeyValuePair(Of Point3d, ObjectId) In EntList

          Next

          pTrans.Commit()
        End Using

      ElseIf pPtr1.Status = PromptStatus.Keyword Then
        ' StringResult holds the keyword name exactly as added, so the Case labels must match the
        ' Keywords.Add strings.
        Select Case pPtr1.StringResult
          Case "Height"
            Dim pDbl As New PromptDoubleOptions(vbCrLf & "DS> Maximum Height:")
            pDbl.DefaultValue = maxHgt

            Dim pDbr As PromptDoubleResult = ActEdt.GetDouble(pDbl)
            If pDbr.Status = PromptStatus.OK Then
              maxHgt = pDbr.Value
              ' Both the local variable and the registry are updated, so the new limit applies to
              ' the next loop pass and to later runs.
              RegPutValue("ToolPac", sPrf, "MaxHgt", pDbr.Value)
            End If

          Case "Width"
            Dim pDbl As New PromptDoubleOptions(vbCrLf & "DS> Maximum Width:")
            pDbl.DefaultValue = maxWid

            Dim pDbr As PromptDoubleResult = ActEdt.GetDouble(pDbl)
            If pDbr.Status = PromptStatus.OK Then
              maxWid = pDbr.Value
              RegPutValue("ToolPac", sPrf, "MaxWid", pDbr.Value)
            End If
        End Select

      ElseIf pPtr1.Status = PromptStatus.Cancel Then
        ' Esc and a bare Enter both end the command; AllowNone is what lets Enter come back as
        ' None rather than being rejected.
        exitLoop = True

      ElseIf pPtr1.Status = PromptStatus.None Then
        exitLoop = True

      End If

    End While

  End Sub

  ''' <summary>
  ''' Projects every selected block insert onto a picked curve, lists each insert's chosen attribute
  ''' value with its distance and position, and marks the nearest insert with a line to its
  ''' projection.
  ''' </summary>
  Public Sub ClosestTo()
    SetCommandHelp(ActEdt, "")
    Dim pEnt As New PromptEntityOptions(vbCrLf & "DS> Select linear object to project to:")
    pEnt.SetRejectMessage(vbCrLf & "Select only linear objects !!!")
    Dim pEtr As PromptEntityResult = ActEdt.GetEntity(pEnt)

    If pEtr.Status = PromptStatus.OK Then

      Dim selFltr As SelectionFilter
      Dim filList As New List(Of TypedValue)
      filList.Add(New TypedValue(DxfCode.Start, "INSERT"))

      ActEdt.WriteMessage(vbLf & "DS> Select Inserts ...")

      selFltr = New SelectionFilter(filList.ToArray)
      Dim pSSR As PromptSelectionResult = ActEdt.GetSelection(selFltr)

      If pSSR.Status = PromptStatus.OK Then
        ' AttributeKeys gathers the attribute tag names found across all selected inserts, so the
        ' user can choose which tag identifies each row.
        Dim AttributeKeys As New List(Of String)
        Dim ObjectIds As New List(Of ObjectId)(pSSR.Value.GetObjectIds)

        Using pTrans As Transaction = ActDbs.TransactionManager.StartTransaction
          Dim pObj As Entity = pEtr.ObjectId.GetObject(OpenMode.ForRead)
          ' The picked object is checked only in this first pass; if it is not linear no tags are
          ' collected, attKey stays unset and no grid is built.
          If IsLinear(pObj) Then
            For Each objId As ObjectId In ObjectIds
              Dim blkRef As BlockReference = objId.GetObject(OpenMode.ForRead)
              Dim attDict As Dictionary(Of String, String) = GetAttributes(blkRef)

              For Each keyValPair As KeyValuePair(Of String, String) In attDict
                AttributeKeys.CheckAdd(keyValPair.Key)
              Next keyValPair
            Next objId
          Else
            EchoString(ActEdt, "DS> Select Object Was Not Linear !!!", True)
          End If
          pTrans.Commit()
        End Using

        Dim attKey As String = ""
        ' With exactly one tag there is nothing to choose, so it is used without showing the
        ' SelectItem list.
        If AttributeKeys.Count = 1 Then
          attKey = AttributeKeys(0)
        Else
          attKey = SelectItem("Select ID Tag Name", AttributeKeys.ToDictionary(""), False)
        End If

        If attKey.IsValid Then

          Using dgvOutput As New System.Windows.Forms.DataGridView

            dgvOutput.AllowUserToAddRows = False
            dgvOutput.RowHeadersVisible = False

            dgvOutput.Columns.Add("COL001", "ID")
            dgvOutput.Columns.Add("COL002", "Distance")
            dgvOutput.Columns.Add("COL003", "X-Value")
            dgvOutput.Columns.Add("COL004", "Y-Value")
            dgvOutput.Columns.Add("COL005", "Z-Value")

            ' Starting from Double.MaxValue guarantees that the first insert examined becomes the
            ' current nearest.
            Dim minDist As Double = Double.MaxValue
            ' Builds a fixed-point format from the editor's decimal setting, for example "F4" when
            ' Decimals is 4.
            Dim rowFrmt As String = "F" & ActEdt.Decimals
            Dim Ppnt As Point3d
            Dim Lpnt As Point3d

            Using pTrans As Transaction = ActDbs.TransactionManager.StartTransaction
              Dim pObj As Curve = pEtr.ObjectId.GetObject(OpenMode.ForRead)

              For Each objId As ObjectId In ObjectIds
                Dim blkRef As BlockReference = objId.GetObject(OpenMode.ForRead)
                Dim attDict As Dictionary(Of String, String) = GetAttributes(blkRef)
                ' Passing True extends the curve, so an insert beyond a line's end is measured to
                ' the extended line rather than to its endpoint.
                Dim clsPnt As Point3d = pObj.GetClosestPointTo(blkRef.Position, True)

                Dim Dist As Double = SupExtPoint3d.DistanceTo(blkRef.Position, clsPnt, False)

                ' The nearest insert is tracked over every selected insert, including ones that
                ' lack the chosen tag and therefore get no row.
                If Dist < minDist Then
                  Ppnt = blkRef.Position
                  Lpnt = clsPnt
                  minDist = Dist
                End If

                ' Inserts without the chosen tag are left out of the table, so the row count can
                ' be smaller than the selection.
                If (attDict.ContainsKey(attKey)) Then
                  dgvOutput.Rows.Add(attDict.Item(attKey), Dist.ToString(rowFrmt),
                                     blkRef.Position.X.ToString(rowFrmt),
                                     blkRef.Position.Y.ToString(rowFrmt),
                                     blkRef.Position.Z.ToString(rowFrmt))
                End If
              Next

              pTrans.Commit()
            End Using
            ' The rows are sorted on the first (ID) column with the "A" flag before display.
            Sort(dgvOutput, 0, "A")

            ' The markers are drawn before PromptOutput so they stay visible while the grid is
            ' open, and DrawClear removes them once it returns.
            DrawLine(ActEdt, Ppnt, Lpnt, 7)
            DrawDot(ActEdt, Ppnt, 5)
            DrawDot(ActEdt, Lpnt, 5)
            PromptOutput(dgvOutput)
            DrawClear(ActEdt)
          End Using

        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Places numbered GeoMarker points at successive picks, then lists their coordinates; Esc
  ''' discards everything placed during the session.
  ''' </summary>
  Public Sub CollectPoints()
    SetCommandHelp(ActEdt, "")

    Dim prPts As New Dictionary(Of Integer, Point3d)

    Dim prInt As New PromptIntegerOptions(vbCrLf & "DS> Begin Number:")
    prInt.DefaultValue = 1
    Dim pirBeg As PromptIntegerResult = ActEdt.GetInteger(prInt)

    If pirBeg.Status = PromptStatus.OK Then
      Dim exitLoop As Boolean = False
      Dim ptIdxs As New List(Of ObjectId)
      ' Numbers start at the user's begin value and go up by one per accepted point, so the
      ' dictionary keys never repeat.
      Dim ptNmbr As Integer = pirBeg.Value

      While Not exitLoop

        Dim pPtr As New PromptPointOptions(vbCrLf & "DS> Point (" & ptNmbr.ToString & ") Location:")
        pPtr.AllowNone = True
        Dim pir As PromptPointResult = ActEdt.GetPoint(pPtr)

        If pir.Status = PromptStatus.OK Then
          Dim ptIdx As ObjectId = ObjectId.Null

          Using pTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Each marker is added in its own committed transaction, so it appears in the drawing
            ' right away while picking continues.
            ptIdx = GeoMarker.Add(New GeoMarker.MarkerData With {.InsPnt = pir.Value,
                                                                 .TxtStr = ptNmbr.ToString,
                                                                 .NotStr = ""})
            pTrans.Commit()
          End Using
          ' The marker ObjectIds are kept so that a later Cancel can erase them all together.
          ptIdxs.Add(ptIdx)
          prPts.Add(ptNmbr, pir.Value)
          ptNmbr += 1

        ElseIf pir.Status = PromptStatus.Cancel Then

          ' On Cancel the markers are erased and the point list is cleared, so the empty list
          ' below suppresses the output grid.
          Using pTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            ObjectErase(ActDbs(), ptIdxs)
            pTrans.Commit()
            prPts.Clear()
          End Using

          exitLoop = True

        ElseIf pir.Status = PromptStatus.None Then
          ' Enter keeps the markers and the collected points and goes on to the report.
          exitLoop = True

        End If
      End While

    End If

    'output list of coordinates
    If prPts.Count > 0 Then

      Using outputGrid As New System.Windows.Forms.DataGridView

        outputGrid.AllowUserToAddRows = False
        outputGrid.RowHeadersVisible = False

        outputGrid.Columns.Add("COL001", "ID")
        outputGrid.Columns.Add("COL002", "X-Value")
        outputGrid.Columns.Add("COL003", "Y-Value")
        outputGrid.Columns.Add("COL004", "Z-Value")

        Dim rowFrmt As String = "F" & ActEdt.Decimals
        ' The dictionary is filled in ascending number order, so the grid lists the points in the
        ' order they were picked.
        For Each ptInfo As KeyValuePair(Of Integer, Point3d) In prPts
          outputGrid.Rows.Add(ptInfo.Key, ptInfo.Value.X.ToString(rowFrmt),
                              ptInfo.Value.Y.ToString(rowFrmt), ptInfo.Value.Z.ToString(rowFrmt))
        Next

        PromptOutput(outputGrid)

      End Using

    End If

  End Sub

  ''' <summary>
  ''' Echoes the full stored coordinates of one picked point to 16 decimal places, bypassing the
  ''' drawing's display precision.
  ''' </summary>
  Public Sub CoordPrecision()
    SetCommandHelp(ActEdt, "")
    Dim prtene As New PromptPointOptions(vbCrLf & "DS> Point to Indentify:")

    Dim prter As PromptPointResult
    prter = ActEdt.GetPoint(prtene)
    If prter.Status = PromptStatus.OK Then
      Dim stRet As String = "DS>"
      stRet &= " X: " & prter.Value.X.ToString("F16")
      stRet &= " Y: " & prter.Value.Y.ToString("F16")
      stRet &= " Z: " & prter.Value.Z.ToString("F16")
      EchoString(ActEdt, stRet, True)
    End If
  End Sub

  ''' <summary>
  ''' Counts model-space entities per layer and per type and shows a Layer, Type, Count grid,
  ''' echoing how long the scan took.
  ''' </summary>
  Public Sub CountBylayer()
    SetCommandHelp(ActEdt, "")

    Using lyrGrid As New System.Windows.Forms.DataGridView

      lyrGrid.AllowUserToAddRows = False
      lyrGrid.RowHeadersVisible = False

      lyrGrid.Columns.Add("COL001", "Layer")
      lyrGrid.Columns.Add("COL002", "Type")
      lyrGrid.Columns.Add("COL003", "Count")

      Dim t1 As DateTime = Now

      EchoString(ActEdt, "DS> Scanning Model Space ... ", False)
      ' DoEvents lets the "Scanning" message reach the screen before the scan, which can take a
      ' while.
      DoEvents()

      Using pTrans As Transaction = ActDbs.TransactionManager.StartTransaction
        Dim LyrTbl As LayerTable = ActDbs.LayerTableId.GetObject(OpenMode.ForRead)
        ' A SortedDictionary keyed by layer name makes the grid come out in alphabetical layer
        ' order.
        Dim layerDict As New SortedDictionary(Of String, ObjectId)

        For Each layerId As ObjectId In LyrTbl
          Dim lyr As LayerTableRecord = pTrans.GetObject(layerId, OpenMode.ForRead)
          layerDict.Add(lyr.Name, layerId)
        Next layerId

        Dim msSpacer As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

        ' Model space is scanned once for each layer, so the work grows with the number of layers
        ' times the number of entities; layers with no entities add no rows.
        For Each layPair As KeyValuePair(Of String, ObjectId) In layerDict
          Dim tpeDict As New SortedDictionary(Of String, Integer)

          For Each objId As ObjectId In msSpacer
            Dim eNtobj As Entity = objId.GetObject(OpenMode.ForRead)
            If eNtobj.LayerId = layPair.Value Then
              ' The .NET type name of the entity, passed through SplitLast, is the Type column;
              ' the SortedDictionary orders types alphabetically within each layer.
              Dim stpName As String = eNtobj.GetType.Name.SplitLast("")
              If tpeDict.ContainsKey(stpName) Then
                tpeDict(stpName) += 1
              Else
                tpeDict.Add(stpName, 1)
              End If
            End If
          Next objId

          For Each TpeValue As KeyValuePair(Of String, Integer) In tpeDict
            lyrGrid.Rows.Add(layPair.Key, TpeValue.Key, TpeValue.Value)
          Next
        Next

        pTrans.Commit()

      End Using

      ' Elapsed time is measured with Now, from before the transaction to after it closes, and
      ' echoed in seconds.
      Dim procTime As TimeSpan = Now.Subtract(t1)
      EchoString(ActEdt, "DS> Scanning Model Space ... " & _
                 procTime.TotalSeconds.ToString("0.0000 Seconds"), True)
      DoEvents()

      ' The grid is shown only if at least one entity was counted; an empty model space gives the
      ' error message instead.
      If lyrGrid.RowCount > 0 Then
        PromptOutput(lyrGrid)
      Else
        EchoString(ActEdt, "DS> Error: No Qualifying Items Found !!!", True)
      End If

    End Using

  End Sub

  ''' <summary>
  ''' Reports the horizontal, vertical and straight-line separation of two picks, formatted by the
  ''' Converter with the drawing's current unit settings.
  ''' </summary>
  Public Sub Dist2Point()
    SetCommandHelp(ActEdt, "")
    Dim Lunits As Integer = Application.GetSystemVariable("LUNITS")
    Dim Ptnb As New PromptPointOptions(vbCrLf & "DS> From Point:")
    Dim Ptrb As PromptPointResult = ActEdt.GetPoint(Ptnb)
    If Ptrb.Status = PromptStatus.OK Then
      Dim Pco As New PromptPointOptions(vbCrLf & "DS> To Point:")
      Pco.UseBasePoint = True
      Pco.BasePoint = Ptrb.Value
      Dim Ptre As PromptPointResult = ActEdt.GetPoint(Pco)
      If Ptre.Status = PromptStatus.OK Then
        ' Horz uses the helper with the False flag, Vert is the difference in Z, and Slop is the
        ' straight 3D distance from Point3d.DistanceTo.
        Dim Horz As Double = SupExtPoint3d.DistanceTo(Ptrb.Value, Ptre.Value, False)
        ' The subtraction goes from the first pick to the second, so a To point lower than the
        ' From point gives a negative vertical value.
        Dim Vert As Double = Subtract(Ptre.Value.Z, Ptrb.Value.Z)
        Dim Slop As Double = Ptrb.Value.DistanceTo(Ptre.Value)
        Dim Conv As Double
        ' With LUNITS 4, values are already inches, which the formatter expects, so 144 units is
        ' passed in as 144.
        If Lunits = 4 Then
          Conv = 1.0
        Else
          Conv = 1.0
        End If
        ' Each value is divided by Conv before formatting; Conv is 1.0 on both branches, so the
        ' values are formatted as measured.
        EchoString(ActEdt, "DS> Horz: " & Converter.DistanceToString(SupGenDouble.DivideBy(Horz, Conv)), True)
        EchoString(ActEdt, "DS> Vert: " & Converter.DistanceToString(SupGenDouble.DivideBy(Vert, Conv)), True)
        EchoString(ActEdt, "DS> Slope: " & Converter.DistanceToString(SupGenDouble.DivideBy(Slop, Conv)), True)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Keeps a running distance total that the user adds to or subtracts from through keyword modes:
  ''' distance along an object, one polyline segment, sums of whole objects, picked point chains, or
  ''' radial picks from a hub.
  ''' </summary>
  Public Sub DistCalculator()
    SetCommandHelp(ActEdt, "")
    Dim InpMod As String = "Add"
    Dim RunVal As Double = 0.0
    ' fltVal is the sign applied to each new measurement, +1.0 in Add mode and -1.0 in Subtract
    ' mode, so one code path serves both.
    Dim fltVal As Double = 1.0
    Dim exitLoop As Boolean = False
    Dim UnitFrmt As String = "F" & ActEdt.Decimals

    While Not exitLoop

      EchoString(ActEdt, "DS> Running Distance Value: " & RunVal.ToString(UnitFrmt), True)
      Dim pKeyOp As New PromptKeywordOptions(vbCrLf & "DS> (" & InpMod & "):")
      ' Only the opposite mode is offered as a keyword, so the prompt shows the current mode in
      ' brackets and a choice to switch it.
      pKeyOp.Keywords.Add(IIf(InpMod = "Add", "Subtract", "Add"))
      pKeyOp.Keywords.Add("Between")
      pKeyOp.Keywords.Add("Fragment")
      pKeyOp.Keywords.Add("Objects")
      pKeyOp.Keywords.Add("Points")
      pKeyOp.Keywords.Add("Radial")
      pKeyOp.Keywords.Add("Value")
      pKeyOp.Keywords.Add("eXit")
      ' Making eXit the default means a bare Enter ends the calculator.
      pKeyOp.Keywords.Default = "eXit"

      Dim pr As PromptResult = ActEdt.GetKeywords(pKeyOp)

      ' Any status other than OK or Keyword, such as Esc, also ends the loop.
      If pr.Status = PromptStatus.OK Or pr.Status = PromptStatus.Keyword Then
        Select Case pr.StringResult
          Case "Add"
            InpMod = pr.StringResult
            fltVal = 1.0

          Case "Between"

            Dim pEnt As New PromptEntityOptions(vbCrLf & "DS> Select Object to Measure:")
            pEnt.SetRejectMessage(vbCrLf & "Select only linear objects !!!")
            Dim pEtr As PromptEntityResult = ActEdt.GetEntity(pEnt)

            If pEtr.Status = PromptStatus.OK Then
              ' The current OSMODE is saved so it can be restored after the two picks; the restore
              ' runs whether or not the picks succeed.
              Dim Lastg As Integer = Application.GetSystemVariable("OSMODE")
              '      obj near
              Application.SetSystemVariable("OSMODE", 32 + 512)
              ' The two picks are snapped on the object with OSMODE bits 32 + 512.
              Dim pPtrb As New PromptPointOptions(vbCrLf & "DS> Pick 1st Point on Object:")

              Dim PtrbS As PromptPointResult = ActEdt.GetPoint(pPtrb)

              If PtrbS.Status = PromptStatus.OK Then

                Dim pPtrn As New PromptPointOptions(vbCrLf & "DS> Pick 2nd Point on Object:")

                Dim PtrnS As PromptPointResult = ActEdt.GetPoint(pPtrn)

                If PtrnS.Status = PromptStatus.OK Then

                  Using pTrans As Transaction = ActDbs.TransactionManager.StartTransaction

                    Dim pObj As Entity = pEtr.ObjectId.GetObject(OpenMode.ForRead)
                    If IsLinear(pObj) Then
                      Dim lCurv As Curve = pObj
                      ' Each pick is pulled onto the curve with GetClosestPointTo and turned into
                      ' a curve parameter, then into a distance from the curve's start.
                      Dim pParb As Double = lCurv.GetParameterAtPoint(lCurv.GetClosestPointTo(PtrbS.Value, False))
                      Dim pParn As Double = lCurv.GetParameterAtPoint(lCurv.GetClosestPointTo(PtrnS.Value, False))
                      Dim dCurb As Double = lCurv.GetDistanceAtParameter(pParb)
                      Dim dCurn As Double = lCurv.GetDistanceAtParameter(pParn)
                      ' Math.Abs makes the result independent of pick order; picks at 12.5 and
                      ' 40.0 along the curve give 27.5 either way.
                      Dim distPP As Double = Math.Abs(Subtract(dCurn, dCurb))

                      EchoString(ActEdt, "DS> Distance Along Object: " & distPP.ToString(UnitFrmt), True)
                      ' In Subtract mode fltVal is -1, so the same 27.5 lowers the running total.
                      RunVal += distPP * fltVal

                    End If

                    pTrans.Commit()
                  End Using
                End If
              End If
              Application.SetSystemVariable("OSMODE", Lastg)

            End If

          Case "Fragment"
            Dim filList As New List(Of TypedValue)
            filList.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
            ' AddAllowedClass with exact match True restricts the pick to lightweight Polyline
            ' entities.
            Dim pEnt As New PromptEntityOptions(vbLf & "DS> Select Polyline Segment to " & InpMod & ":")
            pEnt.SetRejectMessage(vbCrLf & "Select only polylines !!!")
            pEnt.AddAllowedClass(GetType(Polyline), True)
            Dim pEtr As PromptEntityResult = ActEdt.GetEntity(pEnt)

            If pEtr.Status = PromptStatus.OK Then

              Using pTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim pObj As Polyline = pEtr.ObjectId.GetObject(OpenMode.ForWrite)

                ' The pick is pulled onto the polyline so that GetParameterAtPoint gets a point
                ' that lies on the curve.
                Dim pt2 As Point3d = pObj.GetClosestPointTo(pEtr.PickedPoint, False)
                ' On a polyline each whole unit of parameter spans one vertex-to-vertex segment,
                ' so converting the parameter to an integer gives the index of the picked segment.
                Dim segInt As Integer = SupGenDouble.ToInteger(pObj.GetParameterAtPoint(pt2))

                ' Only arc and line segments add to the total; other segment types fall through
                ' without changing it.
                Select Case pObj.GetSegmentType(segInt)
                  Case SegmentType.Arc
                    Dim pArc As CircularArc2d = pObj.GetArcSegment2dAt(segInt)
                    EchoString(ActEdt, vbLf & "DS> Arc Segment Length: " & pArc.ArcLength.ToString(UnitFrmt), True)
                    RunVal += pArc.ArcLength * fltVal

                  Case SegmentType.Line
                    Dim pLine As LineSegment2d = pObj.GetLineSegment2dAt(segInt)
                    EchoString(ActEdt, vbLf & "DS> Line Segment Length: " & pLine.Length.ToString(UnitFrmt), True)
                    RunVal += pLine.Length * fltVal

                End Select

                pTrans.Commit()
              End Using

            End If

          ' Adds the combined 2D length of a whole selection, but only if every selected object
          ' qualifies.
          Case "Objects"
            EchoString(ActEdt, "DS> Select Objects to " & InpMod & "...", True)

            Dim filList As New List(Of TypedValue)
            filList.Add(New TypedValue(DxfCode.Start, "*"))
            Dim selFltr As New SelectionFilter(filList.ToArray)
            Dim pSSR As PromptSelectionResult = ActEdt.GetSelection(selFltr)

            If pSSR.Status = PromptStatus.OK Then

              ' planCount records how many selected objects were linear and planar, which is
              ' checked against the selection size below.
              Dim planCount As Integer = 0
              Dim planLength As Double = 0.0
              Dim ObjectIds As List(Of ObjectId) = New List(Of ObjectId)(pSSR.Value.GetObjectIds)

              Using pTrans As Transaction = ActDbs.TransactionManager.StartTransaction

                For Each objId As ObjectId In ObjectIds
                  Dim pObj As Entity = objId.GetObject(OpenMode.ForRead)

                  If (IsLinear(pObj) AndAlso pObj.IsPlanar) Then
                    planLength += CType(pObj, Curve).Length2D
                    planCount += 1
                  End If
                Next
                pTrans.Commit()
              End Using

              ' All or nothing: if, say, 3 objects are selected and 2 qualify, the total stays as
              ' it was and a message box explains why.
              If (planCount = ObjectIds.Count) Then
                EchoString(ActEdt, "DS> Sum of Object Distances: " & planLength.ToString(UnitFrmt), True)
                RunVal += planLength * fltVal
              Else
                MsgBox("One or more objects was not linear or planar," &
                       vbCrLf & "the current total was not changed !!!", vbExclamation, "ToolPac")
              End If

            End If

          ' Sums the legs of a chain of picked points, each leg measured from the previous pick,
          ' with a rubber band from the last point.
          Case "Points"
            Dim sumDist As Double = 0.0

            Dim Prtbe As New PromptPointOptions(vbCrLf & "DS> Pick 1st Point:")
            Dim Prtbe2 As PromptPointResult = ActEdt.GetPoint(Prtbe)

            If Prtbe2.Status = PromptStatus.OK Then
              Dim emptGrid As Boolean = False
              DrawTriangle(ActEdt, Prtbe2.Value, 5)
              Dim preValue As Point3d = Prtbe2.Value

              ' Enter ends the chain and keeps the sum, while Esc zeroes it so nothing is added.
              While Not emptGrid
                Dim Prtne As New PromptPointOptions(vbCrLf & "DS> Pick Next Point:")
                Prtne.UseBasePoint = True
                Prtne.BasePoint = preValue
                Prtne.AllowNone = True

                Dim Prtne2 As PromptPointResult = ActEdt.GetPoint(Prtne)

                If Prtne2.Status = PromptStatus.OK Then
                  DrawLine(ActEdt, preValue, Prtne2.Value, 7)
                  sumDist += SupExtPoint3d.DistanceTo(preValue, Prtne2.Value, False)
                  preValue = Prtne2.Value
                ElseIf Prtne2.Status = PromptStatus.Cancel Then
                  sumDist = 0.0
                  emptGrid = True
                Else
                  emptGrid = True
                End If
              End While

            End If

            ' A zero sum, from Esc or from no second point, leaves the total unchanged; the
            ' temporary triangle and leg lines are then cleared.
            If sumDist > 0.0 Then
              EchoString(ActEdt, "DS> Sum of Picked Distances: " & sumDist.ToString(UnitFrmt), True)
              RunVal += sumDist * fltVal
            Else
              MsgBox("One or more objects was not linear or planar," &
                     vbCrLf & "the current total was not changed !!!", vbExclamation, "ToolPac")
            End If
            DrawClear(ActEdt)

          ' Sums distances from one fixed hub to each later pick; for example, hub (0,0) with
          ' picks (3,4) and (6,8) gives 5 + 10 = 15.
          Case "Radial"
            Dim sumDist As Double = 0.0

            Dim hubPick As New PromptPointOptions(vbCrLf & "DS> Pick Hub Point:")
            Dim hubResult As PromptPointResult = ActEdt.GetPoint(hubPick)

            If hubResult.Status = PromptStatus.OK Then
              Dim emptGrid As Boolean = False

              While Not emptGrid
                Dim ptrRadial As New PromptPointOptions(vbCrLf & "DS> Pick Next Point:")
                ptrRadial.UseBasePoint = True
                ptrRadial.BasePoint = hubResult.Value
                ptrRadial.AllowNone = True

                Dim radialResult As PromptPointResult = ActEdt.GetPoint(ptrRadial)

                If radialResult.Status = PromptStatus.OK Then
                  ' Every pick is measured from the hub, not from the previous pick, which is what
                  ' sets this mode apart from Points.
                  sumDist += SupExtPoint3d.DistanceTo(hubResult.Value, radialResult.Value, False)
                ElseIf radialResult.Status = PromptStatus.Cancel Then
                  sumDist = 0.0
                  emptGrid = True
                Else
                  emptGrid = True
                End If
              End While

            End If

            If sumDist > 0.0 Then
              EchoString(ActEdt, "DS> Sum of Picked Distances: " & sumDist.ToString(UnitFrmt), True)
              RunVal += sumDist * fltVal
            Else
              MsgBox("One or more objects was not linear or planar," &
                     vbCrLf & "the current total was not changed !!!", vbExclamation, "ToolPac")
            End If

          ' Only echoes the total; the same value is also echoed at the top of every loop pass.
          Case "Value"
            EchoString(ActEdt, "DS> Current Value: " & RunVal.ToString(UnitFrmt), True)

          Case "eXit"
            exitLoop = True

          ' Switching to Subtract only changes the sign for later measurements and leaves the
          ' existing total as it is.
          Case "Subtract"
            InpMod = pr.StringResult
            fltVal = -1.0

        End Select

      Else
        ' Esc or any other failed keyword prompt ends the calculator.
        exitLoop = True

      End If

    End While

  End Sub

  ''' <summary>
  ''' Echoes the distance along a picked curve between two points snapped onto it, using the same
  ''' parameter-to-distance method as the Between mode of DistCalculator but without a running
  ''' total.
  ''' </summary>
  Public Sub DistOnObject()
    Dim pEnt As New PromptEntityOptions(vbCrLf & "DS> Select Object to Measure:")
    pEnt.SetRejectMessage(vbCrLf & "Select only linear objects !!!")
    Dim pEtr As PromptEntityResult = ActEdt.GetEntity(pEnt)

    If pEtr.Status = PromptStatus.OK Then
      ' OSMODE is saved and set to 32 + 512 for the two picks, and the saved value is restored
      ' once the object pick has succeeded, whatever happens to the point picks.
      Dim Lastg As Integer = Application.GetSystemVariable("OSMODE")

      '    obj near
      Application.SetSystemVariable("OSMODE", 32 + 512)

      Dim pPtr1 As New PromptPointOptions(vbCrLf & "DS> Pick 1st Point on Object:")

      Dim Ptrl1 As PromptPointResult = ActEdt.GetPoint(pPtr1)

      If Ptrl1.Status = PromptStatus.OK Then
        Dim Pco As New PromptPointOptions(vbCrLf & "DS> Pick 2nd Point on Object:")

        Dim Ptrl2 As PromptPointResult = ActEdt.GetPoint(Pco)

        If Ptrl2.Status = PromptStatus.OK Then
          Dim UnitFrmt As String = "F" & ActEdt.Decimals

          Using pTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim pObj As Entity = pEtr.ObjectId.GetObject(OpenMode.ForRead)
            If IsLinear(pObj) Then
              Dim lCurv As Curve = pObj
              ' Despite their names, pDis1 and pDis2 hold curve parameters; the distances from the
              ' curve's start come from GetDistanceAtParameter on the next lines.
              Dim pDis1 As Double = lCurv.GetParameterAtPoint(lCurv.GetClosestPointTo(Ptrl1.Value, False))
              Dim pDis2 As Double = lCurv.GetParameterAtPoint(lCurv.GetClosestPointTo(Ptrl2.Value, False))
              Dim pLen1 As Double = lCurv.GetDistanceAtParameter(pDis1)
              Dim pLen2 As Double = lCurv.GetDistanceAtParameter(pDis2)
              ' The absolute difference of the two distances from the start is the length between
              ' the picks, whichever was picked first.
              Dim pLen3 As Double = Math.Abs(Subtract(pLen2, pLen1))

              EchoString(ActEdt, vbLf & "DS> Distance Between Points: " & pLen3.ToString(UnitFrmt), True)

            End If

            pTrans.Commit()
          End Using
        End If
      End If

      Application.SetSystemVariable("OSMODE", Lastg)
    End If
  End Sub

  ''' <summary>
  ''' Echoes the distance between two picks in decimal format with 16 places, for checking values
  ''' beyond the display precision.
  ''' </summary>
  Public Sub DistPrecision()
    SetCommandHelp(ActEdt, "")
    Dim Ptnb As New PromptPointOptions(vbCrLf & "DS> From Point:")
    Dim Ptrb As PromptPointResult = ActEdt.GetPoint(Ptnb)
    If Ptrb.Status = PromptStatus.OK Then
      Dim Pco As New PromptPointOptions(vbCrLf & "DS> To Point:")
      Pco.UseBasePoint = True
      Pco.BasePoint = Ptrb.Value
      Dim Ptre As PromptPointResult = ActEdt.GetPoint(Pco)
      If Ptre.Status = PromptStatus.OK Then
        Dim Dist As Double = SupExtPoint3d.DistanceTo(Ptrb.Value, Ptre.Value, False)
        ' Uses the same helper distance with the False flag as Dist2Point's horizontal value.
        EchoString(ActEdt, "DS> Distance: " & _
                   Converter.DistanceToString(Dist, DistanceUnitFormat.Decimal, 16), True)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Finds which selected linear object lies closest to a picked point, marks the shortest
  ''' connection, and stores the point on that object in LASTPOINT.
  ''' </summary>
  Public Sub ClosestObject()
    SetCommandHelp(ActEdt, "")

    ' Get the initial point
    Dim prtpt As New PromptPointOptions(vbCrLf & "DS> Pick point to measure from:")
    Dim prtpr As PromptPointResult = ActEdt.GetPoint(prtpt)

    If prtpr.Status = PromptStatus.OK Then

      Dim filList As New List(Of TypedValue)
      filList.Add(New TypedValue(DxfCode.Start, "*"))

      EchoString(ActEdt, "DS> Select linear objects to evaluate ...", True)
      Dim selFltr As New SelectionFilter(filList.ToArray)
      Dim pSSR As PromptSelectionResult = ActEdt.GetSelection(selFltr)

      If pSSR.Status = PromptStatus.OK Then

        Dim lastPoint As New Point3d()
        ' Double.MaxValue ensures the first linear object examined becomes the current nearest.
        Dim LastDist As Double = Double.MaxValue

        Dim ObjectIds As List(Of ObjectId) = New List(Of ObjectId)(pSSR.Value.GetObjectIds)


        Using pTrans As Transaction = ActDbs.TransactionManager.StartTransaction

          For Each objId As ObjectId In ObjectIds

            Dim pObj As Entity = objId.GetObject(OpenMode.ForRead)

            ' Objects that are not linear are skipped without a message, so a mixed selection is
            ' allowed.
            If IsLinear(pObj) Then
              Dim lCurv As Curve = pObj
              Dim curvPt As Point3d = lCurv.GetClosestPointTo(prtpr.Value, False)
              Dim curvDist As Double = SupExtPoint3d.DistanceTo(prtpr.Value, curvPt, False)

              ' A strict less-than keeps the first object found when two lie at the same distance.
              If curvDist < LastDist Then
                lastPoint = curvPt
                LastDist = curvDist
              End If
            End If
          Next
          pTrans.Commit()
        End Using

        ' lastPoint starts as the default Point3d and is replaced only when a linear object was
        ' found.
        If lastPoint.IsValid Then
          ' Setting LASTPOINT lets a following command refer to the found point with relative
          ' input such as "@".
          Application.SetSystemVariable("LASTPOINT", lastPoint)
          DrawLine(ActEdt, prtpr.Value, lastPoint, 7)
          DrawTriangle(ActEdt, prtpr.Value, 5)
          DrawDot(ActEdt, lastPoint, 5)
          Dim objFrmt As String = "F" & ActEdt.Decimals
          EchoString(ActEdt, "DS> Closest Object: " & LastDist.ToString(objFrmt), True)
          EchoString(ActEdt, "DS> LASTPOINT Variable Set to Location", True)
        End If
      End If

    End If
  End Sub

  ''' <summary>
  ''' Computes the point at a given distance along a linear object and a perpendicular offset from
  ''' it, then types its coordinates into the command line.
  ''' </summary>
  Public Sub PntStaOffset()
    SetCommandHelp(ActEdt, "")
    Dim objId As Long = 0
    Dim strPnt As PointXYZ = Nothing
    Dim strSta As Double
    Dim strOff, strAzi As Double
    Dim strStr As String
    If PmtGetObject("Select Linear Object: ", objId, strPnt, ObjPointsStr, "") Then
      If PmtGetReal("Distance: ", 0.0, strSta) Then
        If PmtGetReal("Offset: ", 0.0, strOff) Then
          Dim Dists As New List(Of Double)
          ' Points at the distance and 0.001 before it approximate the object's direction at that
          ' distance, which gives the reference azimuth.
          Dists.Add(strSta - 0.001)
          Dists.Add(strSta)
          Dim ObjPnts As List(Of PointXYZ) = ObjPointsAtDistX(objId, Dists)
          ' The azimuth is taken between the two sampled points, in the argument order shown, and
          ' sets which side a positive offset falls on.
          strAzi = AzimuthX(ObjPnts(1), ObjPnts(0))
          ' Adding 270.0 to the azimuth turns the direction by a right angle, so PntPolarX moves
          ' the offset distance across the object rather than along it.
          Dim resPnt As PointXYZ = PntPolarX(ObjPnts(1), strAzi + 270.0, strOff)
          ' InvariantCulture keeps "." as the decimal mark, so a locale that uses commas for
          ' decimals cannot break the comma-separated x,y,z string; the trailing carriage return
          ' completes the entry.
          strStr = resPnt.X.ToString(CultureInfo.InvariantCulture) & "," & resPnt.Y.ToString(CultureInfo.InvariantCulture) & "," & resPnt.Z.ToString(CultureInfo.InvariantCulture) & vbCr
          SendCommand(ActEdt, strStr, False, True, True)
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Lists selected AutoCAD preference settings, grouped by preference category, in a Category,
  ''' Field, Value grid.
  ''' </summary>
  Public Sub ProfileProps()
    SetCommandHelp(ActEdt, "")

    ' Each key is the name of a property on Application.Preferences, and its list holds the names
    ' of properties read from that category object.
    Dim outputProps As New Dictionary(Of String, List(Of String))
    outputProps.Add("Application", New List(Of String) From {"Caption", "FullName", "Name", "Path", "Version"})
    outputProps.Add("Display", New List(Of String) From {"AutoTrackingVecColor", "CursorSize", "DisplayLayoutTabs",
                     "DisplayScrollBars", "DisplayScreenMenu", "DockedVisibleLines",
                     "GraphicsWinLayoutBackgrndColor", "GraphicsWinModelBackgrndColor",
                     "ImageFrameHighlight", "LayoutCreateViewport", "LayoutDisplayMargins",
                     "LayoutDisplayPaper", "LayoutDisplayPaperShadow", "LayoutShowPlotSetup",
                     "HistoryLines", "MaxAutoCADWindow", "ModelCrosshairColor", "ShowRasterImage",
                     "TextFont", "TextFontSize", "TextFontStyle", "TextWinBackgrndColor",
                     "TextWinTextColor", "TrueColorImages", "XRefFadeIntensity"})
    outputProps.Add("Drafting", New List(Of String) From {"AlignmentPointAcquisition", "AutoSnapMarker",
                    "AutoSnapMagnet", "AutoSnapTooltip", "AutoSnapAperture", "AutoSnapMarkerColor",
                    "AutoSnapMarkerSize", "AutoTrackToolTip", "FullScreenTrackingVector",
                    "PolarTrackingVector"})
    outputProps.Add("Files", New List(Of String) From {"AltFontFile", "AltTabletMenuFile",
                    "AutoSavePath", "ColorBookPath", "ConfigFile", "CustomDictionary",
                    "DefaultInternetURL", "DriversPath", "FontFileMap", "HelpFilePath",
                    "LogFilePath", "MainDictionary", "MenuFile", "ObjectARXPath",
                    "PageSetupOverridesTemplateFile", "PlotLogFilePath", "PostScriptPrologFile",
                    "PrintFile", "PrintSpoolExecutable", "PrintSpoolerPath", "PrinterConfigPath",
                    "PrinterDescPath", "PrinterStyleSheetPath", "QNewTemplateFile",
                    "SupportPath", "TempFilePath", "TempXrefPath", "TemplateDwgPath", "TextEditor",
                    "TextureMapPath", "ToolPalettePath", "WorkspacePath"})
    outputProps.Add("OpenSave", New List(Of String) From {"AutoAudit", "AutoSaveInterval",
                    "CreateBackup", "DemandLoadARXApp", "FullCRCValidation", "IncrementalSavePercent",
                    "LogFileOn", "MRUNumber", "ProxyImage", "SaveAsType", "SavePreviewThumbnail",
                    "ShowProxyDialogBox", "TempFileExtension", "XRefDemandLoad"})
    outputProps.Add("Output", New List(Of String) From {"AutomaticPlotLog", "ContinuousPlotLog",
                    "DefaultOutputDevice", "DefaultPlotToFilePath", "DefaultPlotStyleForLayer",
                    "DefaultPlotStyleForObjects", "OLEQuality", "PlotLegacy", "PlotPolicy",
                    "PrinterPaperSizeAlert", "PrinterSpoolAlert", "UseLastPlotSettings"})
    outputProps.Add("Selection", New List(Of String) From {"DisplayGrips", "DisplayGripsWithinBlocks",
                    "GripColorSelected", "GripColorUnselected", "GripSize", "PickAdd", "PickAuto",
                    "PickBoxSize", "PickDrag", "PickFirst", "PickGroup"})
    outputProps.Add("System", New List(Of String) From {"BeepOnError", "DisplayOLEScale",
                    "EnableStartupDialog", "LoadAcadLspInAllDocuments", "ShowWarningMessages",
                    "StoreSQLIndex", "TablesReadOnly"})
    outputProps.Add("User", New List(Of String) From {"ADCInsertUnitsDefaultSource",
                    "ADCInsertUnitsDefaultTarget", "HyperlinkDisplayCursor", "HyperlinkDisplayTooltip",
                    "KeyboardAccelerator", "KeyboardPriority", "SCMCommandMode", "SCMDefaultMode",
                    "SCMEditMode", "SCMTimeMode", "SCMTimeValue", "ShortCutMenuDisplay"})

    Using outputGrid As New System.Windows.Forms.DataGridView
      outputGrid.AllowUserToAddRows = False
      outputGrid.RowHeadersVisible = False

      outputGrid.Columns.Add("COL001", "Category")
      outputGrid.Columns.Add("COL003", "Field")
      outputGrid.Columns.Add("COL004", "Value")

      For Each outProps In outputProps
        ' CallByName reads the category object late-bound from the Preferences COM object, so the
        ' names in the lists are resolved only at run time.
        Dim itmValue = CallByName(Autodesk.AutoCAD.ApplicationServices.Application.Preferences, outProps.Key, CallType.Get)
        For Each outProp As String In outProps.Value
          ' A property that cannot be read or converted to a string throws, and the empty Catch
          ' then leaves that field out of the grid.
          Try
            Dim outValue As String = CallByName(itmValue, outProp, CallType.Get)
            outputGrid.Rows.Add(outProps.Key, outProp, outValue)
          Catch exp As Exception
          End Try
        Next outProp
      Next outProps

      PromptOutput(outputGrid)
    End Using

  End Sub

  ''' <summary>
  ''' Lists each selected lightweight polyline that forms a rectangle with its centroid, area,
  ''' perimeter, rotation, sides and closed flag, and can number each one in the drawing.
  ''' </summary>
  Public Sub RectangleList()
    SetCommandHelp(ActEdt, "")

    Dim filList As New List(Of TypedValue)
    EchoString(ActEdt, "DS> Select rectangles to evaluate ...", True)
    ' The selection filter accepts LWPOLYLINE entities only, so each ObjectId below can be opened
    ' as a Polyline.
    filList.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))

    Dim selFltr As New SelectionFilter(filList.ToArray)
    Dim pSSR As PromptSelectionResult = ActEdt.GetSelection(selFltr)

    If pSSR.Status = PromptStatus.OK Then

      Dim kyOpts As New PromptKeywordOptions(vbCrLf & "DS> Label Reported Items:")
      kyOpts.Keywords.Add("Yes")
      kyOpts.Keywords.Add("No")
      ' No is the default, so Enter gives an unlabelled report.
      kyOpts.Keywords.Default = "No"
      Dim pr As PromptResult = ActEdt.GetKeywords(kyOpts)

      If (pr.Status = PromptStatus.OK) Or (pr.Status = PromptStatus.Keyword) Then
        Dim itmIndex As Integer = 1

        Using outputGrid As New System.Windows.Forms.DataGridView
          outputGrid.AllowUserToAddRows = False
          outputGrid.RowHeadersVisible = False

          ' The ID column exists only when labelling, and the row calls below pass matching
          ' argument lists for the two layouts.
          If (pr.StringResult = "Yes") Then
            outputGrid.Columns.Add("COL000", "ID")
          End If
          outputGrid.Columns.Add("COL001", "Centroid")
          outputGrid.Columns.Add("COL002", "Area")
          outputGrid.Columns.Add("COL003", "Perimeter")
          outputGrid.Columns.Add("COL004", "Rotation")
          outputGrid.Columns.Add("COL005", "Width")
          outputGrid.Columns.Add("COL006", "Height")
          outputGrid.Columns.Add("COL007", "Closed")

          Dim ObjectIds As List(Of ObjectId) = New List(Of ObjectId)(pSSR.Value.GetObjectIds)

          Using pTrans As Transaction = ActDbs.TransactionManager.StartTransaction

            For Each objId As ObjectId In ObjectIds

              Dim pLwpl As Polyline = objId.GetObject(OpenMode.ForRead)
              ' GetPoints returns the vertices in order, and the centroid is computed from them by
              ' the Standard method.
              Dim plPnts As List(Of Point3d) = pLwpl.GetPoints
              Dim plCtrd As Point3d = plPnts.Centroid(SupExtPoint3d.CentroidMethod.Standard)
              Dim lineSide1, lineSide2 As Double
              Dim lineSide3, lineSide4 As Double

              ' Only polylines with exactly four vertices are tested; all others are reported by
              ' location and skipped.
              If plPnts.Count = 4 Then
                lineSide1 = Distance(plPnts(0), plPnts(1), False)
                lineSide2 = Distance(plPnts(1), plPnts(2), False)
                lineSide3 = Distance(plPnts(2), plPnts(3), False)
                lineSide4 = Distance(plPnts(3), plPnts(0), False)

                ' The first test is that opposite sides are equal in length within 1e-8.
                If lineSide1.FuzzEqual(lineSide3, 0.00000001) And
                   lineSide2.FuzzEqual(lineSide4, 0.00000001) Then

                  Dim vectoAB As Vector2d = plPnts(0).To2D.GetVectorTo(plPnts(1).To2D)
                  Dim vectoBC As Vector2d = plPnts(1).To2D.GetVectorTo(plPnts(2).To2D)
                  ' CD runs from the fourth vertex to the third and DA from the first to the
                  ' fourth, so in a parallelogram CD equals AB and DA equals BC; adding AB
                  ' perpendicular to BC makes it a rectangle.
                  Dim vectoCD As Vector2d = plPnts(3).To2D.GetVectorTo(plPnts(2).To2D)
                  Dim vectoDA As Vector2d = plPnts(0).To2D.GetVectorTo(plPnts(3).To2D)

                  ' A four-vertex polyline that fails these checks is skipped silently, without a
                  ' row or a message.
                  If vectoAB.Equals(vectoCD) And vectoBC.Equals(vectoDA) And vectoAB.IsPerpendicularTo(vectoBC) Then

                    Dim cellIter As String = itmIndex.ToString
                    Dim cellPont As String = plCtrd.ToStringXYZ("0.00")
                    Dim cellArea As String = pLwpl.Area.ToString("0.000")
                    Dim cellPrim As String = pLwpl.Length.ToString("0.000")
                    ' Rotation is the angle of the first edge converted to degrees; for vertices
                    ' (0,0),(0,5),(10,5),(10,0), AB is (0,5), so the rotation is 90.0000, Width is
                    ' 10.00 and Height is 5.00.
                    Dim cellRota As String = vectoAB.Angle.ToDegrees.ToString("0.0000")
                    Dim cellWdth As String = vectoBC.Length.ToString("0.00")
                    Dim cellHght As String = vectoAB.Length.ToString("0.00")
                    ' An open polyline whose four vertices pass the tests is still listed, with N
                    ' in the Closed column.
                    Dim cellClsd As String = IIf(pLwpl.Closed, "Y", "N")
                    If (pr.StringResult = "Yes") Then
                      outputGrid.Rows.Add(cellIter, cellPont, cellArea,
                                          cellPrim, cellRota, cellWdth, cellHght, cellClsd)

                      ' The label is MText centred on the centroid and turned to the first edge's
                      ' angle, carrying the same number as the ID cell.
                      Dim idntText As MText = AddMtext(ActSpc, plCtrd, vectoAB.Angle,
                                                       AttachmentPoint.MiddleCenter, itmIndex.ToString)
                    Else
                      outputGrid.Rows.Add(cellPont, cellArea, cellPrim,
                                          cellRota, cellWdth, cellHght, cellClsd)
                    End If
                    ' The index advances only for rectangles that qualify, so the IDs in the grid
                    ' and the labels have no gaps.
                    itmIndex += 1
                  End If
                End If
              Else
                EchoString(ActEdt, "DS> Polyline at (" & Centroid(plPnts, SupExtPoint3d.CentroidMethod.Standard).ToStringXYZ("") &
                           ") has more or less than 4 points !!!", True)
              End If

            Next
            pTrans.Commit()
          End Using
          PromptOutput(outputGrid)
        End Using

      End If

    End If
  End Sub

  ''' <summary>
  ''' Point-monitor handler that adds a tooltip for the curve under the cursor, showing its type,
  ''' the distance along it from its start, an elevation from a nearest snap, and the curve
  ''' parameter.
  ''' </summary>
  Private Sub DistHoverCallBack(sender As Object, e As PointMonitorEventArgs)

    ' For hovering, we can only ever pick 1 object at a time
    Dim ents As FullSubentityPath() = e.Context.GetPickedEntities()

    ' Nothing is added when no entity lies under the cursor.
    If ents.Length > 0 Then

      Dim path As FullSubentityPath = ents(0)
      Dim id As ObjectId = path.GetObjectIds()(0)

      Using t As Transaction = ActEdt.Document.TransactionManager.StartTransaction()

        Dim pickedPoint As Point3d = e.Context.RawPoint

        ' GetObject is called with openErased False and forceOpenOnLockedLayer True, so curves on
        ' locked layers are reported too.
        Dim ent As Entity = t.GetObject(id, OpenMode.ForRead, False, True)
        Dim crv As Curve = TryCast(ent, Curve)

        If Not crv Is Nothing Then

          Dim closestPoint As Point3d = crv.GetClosestPointTo(pickedPoint, False)
          Dim parm As Double = crv.GetParameterAtPoint(closestPoint)
          ' The distance is measured from the curve's start to the point closest to the cursor,
          ' using the same parameter path as DistOnObject.
          Dim dist As Double = crv.GetDistanceAtParameter(parm)
          Dim entZ As Point3d = crv.GetPointAtParameter(parm)

          ' The elevation shown comes from a _NEA snap at the curve point, not from the raw cursor
          ' point.
          Dim zPoint As Point3d = ActEdt.Snap("_NEA", entZ)

          Dim coordinateText As String = ""
          coordinateText &= "Object: " & ent.GetType.Name & vbCrLf
          coordinateText &= "Distance: " & dist.ToString("0.00") & vbCrLf
          coordinateText &= "Elevation: " & zPoint.Z.ToString("0.00") & vbCrLf
          ' The raw curve parameter is shown under the Segment label.
          coordinateText &= "Segment: " & parm.ToString("0.00") & vbCrLf
          e.AppendToolTipText(coordinateText)
        End If

        ' The transaction only reads, and it is committed before the Using block disposes it.
        t.Commit()

      End Using

    End If

  End Sub

End Module
