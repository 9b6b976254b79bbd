' These are AutoCAD editor commands on the active drawing. Some select entities by closed area, by
' Z extent or by a normal that IsNormal rejects. Another copies the drawing's current properties
' onto selected entities, ShrinkWrap traces an outline around model space objects, and
' SnapEndsToPoint moves the nearer end of open linear entities to a picked point. Each command
' first calls SetCommandHelp, prompts through ActEdt and works inside a transaction. The selecting
' commands return their result as the implied selection, so a following command can act on it.
' ShrinkWrap uses two transactions in a fixed order: a helper rectangle is committed before
' BOUNDARY runs, and the second transaction removes the helper pieces.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Reflection

Partial Public Module ObjCmdUtils

  ''' <summary>
  ''' Keeps only closed curves whose Area lies between the two entered values, bounds included; e.g.
  ''' with 10 and 20, a circle of radius 2 (area about 12.57) is selected and one of radius 3 (about
  ''' 28.27) is not.
  ''' </summary>
  Public Sub SelectByArea()
    Call SetCommandHelp(ActEdt, "")

    ' Objects are only opened for read and the transaction is never committed, so disposing it
    ' changes nothing in the drawing.
    Using Tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
      Dim Sset As PromptSelectionResult = Nothing

      Dim Pspr As New PromptSelectionOptions
      Pspr.MessageForAdding = vbLf & "DS> Objects to Evaluate: "

      Sset = ActEdt.GetSelection(Pspr)

      If Sset.Status = PromptStatus.OK Then
        Dim Pdor As New PromptDoubleOptions(vbNewLine & "DS> Minimum Value:")
        Pdor.AllowZero = False
        Pdor.AllowNegative = False
        Pdor.AllowNone = True
        ' Zero and negatives are refused, so this tiny default is the lowest usable minimum;
        ' closed curves of zero area fall below it and are never selected.
        Pdor.DefaultValue = 0.00000001
        Dim Ldbl As PromptDoubleResult = ActEdt.GetDouble(Pdor)
        If Ldbl.Status = PromptStatus.OK Then
          Dim Udor As New PromptDoubleOptions(vbNewLine & "DS> Maximum Value:")
          Udor.AllowZero = False
          Udor.AllowNegative = False
          Udor.AllowNone = True
          Udor.DefaultValue = Double.MaxValue
          Dim Udbl As PromptDoubleResult = ActEdt.GetDouble(Udor)
          If Udbl.Status = PromptStatus.OK Then

            Dim Osel As New List(Of ObjectId)

            For Each Oid As ObjectId In Sset.Value.GetObjectIds

              Dim Oent As Entity = Tr.GetObject(Oid, OpenMode.ForRead, False)

              ' Any AutoCAD exception while reading the entity skips that entity and keeps the
              ' loop going.
              Try
                Using crv As Curve = TryCast(Oent, Curve)
                  If crv IsNot Nothing AndAlso crv.Closed Then
                    Dim Carea As Double = crv.Area

                    If Carea >= Ldbl.Value AndAlso Carea <= Udbl.Value Then
                      Osel.Add(Oid)
                    End If

                  End If
                End Using

              Catch ex As Autodesk.AutoCAD.Runtime.Exception

              End Try
            Next

            ' When nothing matches, the command ends silently and the existing selection is left
            ' as it was.
            If Osel.Count > 0 Then
              ActEdt.SetImpliedSelection(Osel.ToArray)
              ActEdt.WriteMessage(vbCr & "DS> Total of (" & Osel.Count & ") Objects Selected")
            End If

          End If
        End If
      End If
    End Using
  End Sub

  ''' <summary>
  ''' Selects entities whose whole Z range, from the bottom of their extents to the top, lies inside
  ''' the entered bounds; e.g. a line from Z=0 to Z=5 qualifies for 0..10 but not for 0..4, because
  ''' its top exceeds 4.
  ''' </summary>
  Public Sub SelectByElev()
    Call SetCommandHelp(ActEdt, "")

    Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
      Dim Sset As PromptSelectionResult = Nothing

      Dim Pspr As New PromptSelectionOptions
      Pspr.MessageForAdding = vbLf & "DS> Objects to Evaluate: "

      Sset = ActEdt.GetSelection(Pspr)

      If Sset.Status = PromptStatus.OK Then
        Dim Pdor As New PromptDoubleOptions(vbNewLine & "DS> Minimum Value:")
        Pdor.AllowZero = True
        Pdor.AllowNegative = True
        Pdor.AllowNone = True
        ' The defaults span every double, so pressing through both prompts accepts any entity
        ' whose extents can be computed.
        Pdor.DefaultValue = Double.MinValue
        Dim Ldbl As PromptDoubleResult = ActEdt.GetDouble(Pdor)
        If Ldbl.Status = PromptStatus.OK Then
          Dim Udor As New PromptDoubleOptions(vbNewLine & "DS> Maximum Value:")
          Udor.AllowZero = True
          Udor.AllowNegative = True
          Udor.AllowNone = True
          Udor.DefaultValue = Double.MaxValue
          Dim Udbl As PromptDoubleResult = ActEdt.GetDouble(Udor)
          If Udbl.Status = PromptStatus.OK Then

            Dim Osel As New List(Of ObjectId)

            For Each Oid As ObjectId In Sset.Value.GetObjectIds

              Dim Oent As Entity = Tr.GetObject(Oid, OpenMode.ForRead, False)

              ' Entities whose GeometricExtents throw an AutoCAD exception are skipped rather than
              ' ending the command.
              Try
                Dim Zbgn As Double = Oent.GeometricExtents.MinPoint.Z
                Dim Zend As Double = Oent.GeometricExtents.MaxPoint.Z

                If Zbgn >= Ldbl.Value AndAlso Zend <= Udbl.Value Then
                  Osel.Add(Oid)
                End If

              Catch ex As Autodesk.AutoCAD.Runtime.Exception

              End Try
            Next

            If Osel.Count > 0 Then
              ActEdt.SetImpliedSelection(Osel.ToArray)
              ActEdt.WriteMessage(vbCr & "DS> Total of (" & Osel.Count & ") Objects Selected")
            End If

          End If
        End If
      End If
    End Using

  End Sub

  ''' <summary>
  ''' Walks every ObjectId in ActSpc and collects entities that expose a public property named
  ''' Normal whose vector fails IsNormal; entities without such a property are never selected.
  ''' </summary>
  Public Sub SelectNon()
    Call SetCommandHelp(ActEdt, "")

    Dim Osel As New List(Of ObjectId)

    Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction

      For Each Oid As ObjectId In ActSpc

        Dim Oent As Entity = Oid.GetObject(OpenMode.ForRead)
        Dim Otyp As Type = Oent.GetType
        ' Reflection on the runtime type finds Normal on any entity class that has it, without a
        ' case for each class.
        Dim Pni() As PropertyInfo = Otyp.GetProperties

        For Each Prp As PropertyInfo In Pni
          If Prp.Name = "Normal" Then
            Dim Nvec As Vector3d = Prp.GetValue(Oent, Nothing)
            If IsNormal(Nvec) Then
              ' Exit For stops after the first Normal property is found, so no entity is added
              ' twice.
              Exit For
            Else
              Osel.Add(Oid)
              Exit For
            End If
          End If
        Next

      Next

      Tr.Commit()

    End Using

    If Osel.Count > 0 Then
      ActEdt.SetImpliedSelection(Osel.ToArray)
      Call EchoString(ActEdt, "DS> Total of (" & Osel.Count & ") Objects Selected", True)
    Else
      Call EchoString(ActEdt, "DS> No Qualifying Objects Found !!!", True)
    End If

  End Sub

  ''' <summary>
  ''' Copies the current color, layer, linetype, linetype scale and lineweight to each selected
  ''' entity; entities on locked layers are left as they are and only counted.
  ''' </summary>
  Public Sub SetCurrent()
    Call SetCommandHelp(ActEdt, "")

    Dim Sset As PromptSelectionResult = ActEdt.GetSelection

    If Sset.Status = PromptStatus.OK Then
      Dim Lcnt As Integer = 0
      Dim Osel As New List(Of ObjectId)(Sset.Value.GetObjectIds)

      Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
        For Each Oid As ObjectId In Osel
          ' Opening with forceOpenOnLockedLayer set avoids an exception for locked-layer entities,
          ' so the lock test on the next lines can decide instead.
          Dim Oent As Entity = Oid.GetObject(OpenMode.ForWrite, False, True)
          ' The lock is tested on the entity's own layer, before the layer is replaced below.
          Dim Oclr As LayerTableRecord = Oent.LayerId.GetObject(OpenMode.ForRead)
          If Oclr.IsLocked = False Then
            With Oent
              .Color = ActDbs.Cecolor
              .LayerId = ActDbs.Clayer
              .LinetypeId = ActDbs.Celtype
              .LinetypeScale = ActDbs.Celtscale
              .LineWeight = ActDbs.Celweight
            End With
          Else
            Lcnt += 1
          End If
        Next
        Tr.Commit()
      End Using

      If Lcnt > 0 Then
        Call EchoString(ActEdt, "DS> Total of (" & Lcnt & ") Locked Objects Ignored !!!", True)
      End If

    End If

  End Sub

  ''' <summary>
  ''' Builds an enlarged rectangle around the selection, runs BOUNDARY from a point between the
  ''' rectangle and the objects, then erases the rectangle and any output of the same area, leaving
  ''' the traced loops.
  ''' </summary>
  Public Sub ShrinkWrap()

    Call SetCommandHelp(ActEdt, "")

    ActEdt.WriteMessage(vbLf & "DS> Select Model Space Objects ...")
    Dim Sset As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = ActEdt.GetSelection()

    If Sset.Status = PromptStatus.OK Then

      Dim Bext As New Extents3d
      Dim Bfst As Boolean = True

      Dim Sidp As ObjectId = ObjectId.Null

      Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction

        Dim Dbms As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

        For Each Soid As ObjectId In Sset.Value.GetObjectIds()              ' Loop Through Selected Objects
          Dim Sobj As Entity = Soid.GetObject(OpenMode.ForRead)
          ' Only entities owned by model space add to the box; anything else in the selection is
          ' ignored.
          If Sobj.OwnerId = Dbms.ObjectId Then
            ' The first qualifying entity's extents start the box, and later ones widen it.
            If Bfst Then
              Bext = Sobj.GeometricExtents
              Bfst = False
            Else
              Bext.AddExtents(Sobj.GeometricExtents)
            End If
          End If
        Next

        Bext = Bext.ExpandBy(1.1)

        Dim Pts2 As List(Of Point3d) = Bext.Points2D

        Dim Sidr As Polyline = AddLwPolyline(Dbms, Pts2, Nothing)       ' Add Polyline
        Sidr.Closed = True                                    ' Close Polyline
        Sidp = Sidr.ObjectId                                  ' Get Polyline ObjectId

        ' The rectangle must be committed before BOUNDARY runs, or the command could not see it as
        ' a boundary edge.
        Tr.Commit()                                           ' Commit Transaction

      End Using

      Call DoEvents()                                         ' Update The Display

      ' Offsets the seed by one unit in X and Y from the lower-left corner of the enlarged box, so
      ' it lies inside the rectangle.
      Dim Fpnt As Point3d = Bext.LowerLeft.Add(New Vector3d(1.0, 1.0, 0.0)) ' Calculate First Seed Point

      ' Run The Boundary Command To Create The Boundary Entity ...
      Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
        ' BOUNDARY works on what is visible on screen, so the view is zoomed out when the box is
        ' not fully shown.
        If ActEdt.CurrExtents.Encloses(Bext, False) = False Then
          ActEdt.ZoomWindow(Bext.MinPoint, Bext.MaxPoint, 0.05F)
        End If
        ' The last ObjectId before the command lets NewObjectIds collect only what BOUNDARY
        ' creates.
        Dim Idat As ObjectId = ActDbs.LastObjectId
        Dim Cech As Object = Application.GetSystemVariable("CMDECHO")
        ' Command echo is turned off for the call and restored in Finally even if the command
        ' throws.
        Application.SetSystemVariable("CMDECHO", 0)
        Try
        Using Rb As New ResultBuffer
          Rb.Add(New TypedValue(5005, "_-BOUNDARY"))
          Rb.Add(New TypedValue(5009, Fpnt))     ' Seed Point
          Rb.Add(New TypedValue(5005, ""))       ' End Point Selection
          RunCommand(Rb)                         ' Run Command
        End Using
        Finally
          Application.SetSystemVariable("CMDECHO", Cech)
        End Try
        Dim Boid As List(Of ObjectId) = NewObjectIds(ActDbs, Idat, Nothing)        ' Get Output ObjectIds
        ' The helper rectangle is opened for write so its area can be compared and it can be
        ' erased.
        Dim Poln As Polyline = Sidp.GetObject(OpenMode.ForWrite)         ' Open Polyline For Write
        For Each Id As ObjectId In Boid
          Dim Ent As Entity = Id.GetObject(OpenMode.ForWrite)
          If TypeOf Ent Is Polyline Then
            Dim Obn As Polyline = Ent
            ' An output polyline whose area matches the rectangle within 1e-8 is the rectangle
            ' traced again, so it is erased.
            If FuzzEqual(Obn.Area, Poln.Area, 0.00000001) Then
              Obn.Erase()
            End If
          End If
        Next
        Poln.Erase()                       ' Erase Bounding Polyline
        Tr.Commit()

      End Using

    End If

  End Sub

  ''' <summary>
  ''' For each open selected entity, moves whichever end is nearer the picked point onto it; strict
  ''' less-than sends ties to the far end. E.g. line (0,0)-(10,0) and point (2,1): start distance
  ''' about 2.24 beats end distance about 8.06, so the start moves.
  ''' </summary>
  Public Sub SnapEndsToPoint()

    Call SetCommandHelp(ActEdt, "")

    Dim Sary(0) As TypedValue
    Dim Fstr As String = "LINE,LWPOLYLINE,MLINE,POLYLINE,SPLINE"
    ' The filter admits only these DXF types; POLYLINE covers both the 2D and 3D heavy polylines
    ' handled below.
    Sary.SetValue(New TypedValue(DxfCode.Start, Fstr), 0)
    Dim Svor As New SelectionFilter(Sary)

    Dim Prer As PromptSelectionResult = ActEdt.GetSelection(Svor)

    If Prer.Status = PromptStatus.OK Then

      Dim Pspr As New PromptPointOptions(vbNewLine & "DS> Pick Point:")
      Dim Pntr As PromptPointResult = ActEdt.GetPoint(Pspr)

      If Pntr.Status = PromptStatus.OK Then

        Dim Osl() As ObjectId = Prer.Value.GetObjectIds
        ' The point is picked in the current UCS; the ends are written in world coordinates.
        Dim Wpnt As Point3d = Pntr.Value.TransformBy(ActEdt.CurrentUserCoordinateSystem)

        Using Tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
          ' The progress display is started with the selection count, advanced once per entity and
          ' stopped before commit.
          ProgressInit(ActEdt, "Evaluating: ", Osl.Length)
          For Each Id As ObjectId In Osl
            Dim Ent As Entity = Tr.GetObject(Id, OpenMode.ForWrite, False)
            ' Cases match the runtime class name; an entity whose class matches none is opened for
            ' write but left unchanged.
            Select Case Ent.GetType.Name
              Case "Line"
                Dim Lne As Line = Ent
                If DistanceTo(Wpnt, Lne.StartPoint, False) < DistanceTo(Wpnt, Lne.EndPoint, False) Then
                  Lne.StartPoint = Wpnt
                Else
                  Lne.EndPoint = Wpnt
                End If
              Case "Mline"
                Dim Mln As Mline = Ent
                If Mln.IsClosed = False Then
                  If DistanceTo(Wpnt, Mln.VertexAt(0), False) < DistanceTo(Wpnt, Mln.VertexAt(Mln.NumberOfVertices - 1), False) Then
                    Mln.MoveVertexAt(0, Wpnt)
                  Else
                    Mln.MoveVertexAt(Mln.NumberOfVertices - 1, Wpnt)
                  End If
                  Mln.Visible = False
                  Mln.Visible = True
                End If
              Case "Polyline"
                Dim Pol As Polyline = Ent
                If Pol.Closed = False Then
                  If DistanceTo(Wpnt, Pol.StartPoint, False) < DistanceTo(Wpnt, Pol.EndPoint, False) Then
                    ' Only X and Y of the point are used; the vertex keeps the polyline's own
                    ' elevation.
                    Pol.SetPointAt(0, New Point2d(Wpnt.X, Wpnt.Y))
                  Else
                    Pol.SetPointAt(Pol.NumberOfVertices - 1, New Point2d(Wpnt.X, Wpnt.Y))
                  End If
                End If
              Case "Polyline2d"
                Dim Pol As Polyline2d = Ent
                Dim Frst As Boolean = False
                If Pol.Closed = False Then
                  If DistanceTo(Wpnt, Pol.StartPoint, False) < DistanceTo(Wpnt, Pol.EndPoint, False) Then
                    Frst = True
                  Else
                    Frst = False
                  End If

                  ' Heavy polyline vertices can only be enumerated, so they are counted first to
                  ' know which index is last.
                  Dim Vcnt As Integer = 0
                  For Each Vid As ObjectId In Pol
                    Vcnt += 1
                  Next

                  Dim Indx As Integer = 0
                  For Each Vid As ObjectId In Pol
                    Dim Vtx As Vertex2d = Tr.GetObject(Vid, OpenMode.ForWrite)
                    ' Exit For ends the walk once the single chosen vertex has been moved.
                    If Frst = True And Indx = 0 Then
                      Vtx.Position = Wpnt
                      Exit For
                    ElseIf Frst = False And Indx = Vcnt - 1 Then
                      Vtx.Position = Wpnt
                      Exit For
                    End If
                    Indx += 1
                  Next

                End If
              Case "Polyline3d"
                Dim Pol As Polyline3d = Ent
                Dim Frst As Boolean = False
                If Pol.Closed = False Then
                  If DistanceTo(Wpnt, Pol.StartPoint, False) < DistanceTo(Wpnt, Pol.EndPoint, False) Then
                    Frst = True
                  Else
                    Frst = False
                  End If

                  ' Vertices are counted first, for the same reason as the 2D case, to find the
                  ' last index.
                  Dim Vcnt As Integer = 0
                  For Each Vid As ObjectId In Pol
                    Vcnt += 1
                  Next

                  Dim Indx As Integer = 0
                  For Each Vid As ObjectId In Pol
                    Dim Vtx As PolylineVertex3d = Tr.GetObject(Vid, OpenMode.ForWrite)
                    If Frst = True And Indx = 0 Then
                      Vtx.Position = Wpnt
                      Exit For
                    ElseIf Frst = False And Indx = Vcnt - 1 Then
                      Vtx.Position = Wpnt
                      Exit For
                    End If
                    Indx += 1
                  Next

                End If
              Case "Spline"
                Dim Spl As Spline = Ent
                If Spl.Closed = False Then
                  If Spl.Closed = False Then
                    ' A spline without fit data is edited through its control points; one with fit
                    ' data through its fit points.
                    If Spl.HasFitData = False Then
                      If DistanceTo(Wpnt, Spl.StartPoint, False) < DistanceTo(Wpnt, Spl.EndPoint, False) Then
                        Spl.SetControlPointAt(0, Wpnt)
                      Else
                        Spl.SetControlPointAt(Spl.NumControlPoints - 1, Wpnt)
                      End If
                    ElseIf DistanceTo(Wpnt, Spl.StartPoint, False) < DistanceTo(Wpnt, Spl.EndPoint, False) Then
                      Spl.SetFitPointAt(0, Wpnt)
                    Else
                      Spl.SetFitPointAt(Spl.NumFitPoints - 1, Wpnt)
                    End If
                  End If
                End If
            End Select
            ProgressBump(ActEdt)
          Next
          ProgressStop(ActEdt)
          Tr.Commit()
        End Using

      End If

    End If

  End Sub

End Module
