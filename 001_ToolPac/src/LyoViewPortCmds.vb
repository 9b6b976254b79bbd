' Provides two paper-space viewport commands, each working inside one transaction committed at the
' end. Polygonal turns each selected viewport that has no clip entity yet into a clipped viewport:
' a closed four-vertex polyline is drawn on its extents and set as its non-rectangular clip
' boundary. ToggleLock prompts for a single viewport, looks it up by the handle the prompt
' returns, flips its lock flag and reports the new state.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.GraphicsInterface
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Runtime
Public Module LyoViewPortCmds
  'Class: LyoViewPortCmds
  'Methods: Polygonal
  'Methods: ToggleLock
  Public Sub Polygonal()
    ' A TILEMODE of 0 means paper space is active; any other value skips the command and shows the
    ' message in the Else branch.
    If Application.GetSystemVariable("TILEMODE") = 0 Then


      SetCommandHelp(ActEdt, "")

      Dim prs As PromptSelectionResult

      Dim tVts As New List(Of TypedValue)
      ' Group code 0 filters on entity type, so only viewport entities can be picked.
      tVts.Add(New TypedValue(0, "VIEWPORT"))

      ActEdt.WriteMessage(vbLf & "DS> Select Viewport Objects ...")

      Dim SelFilter As New SelectionFilter(tVts.ToArray)

      prs = ActEdt.GetSelection(SelFilter)
      If prs.Status = PromptStatus.OK Then

        Dim ConvCnt As Integer = 0

        Using trs As Transaction = ActDbs.TransactionManager.StartTransaction


          ' The current space is opened for write because each new boundary polyline is appended
          ' there.
          Dim btr As BlockTableRecord = CType(ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite), BlockTableRecord)

          For Each objid As ObjectId In prs.Value.GetObjectIds

            Dim vp As Viewport = DirectCast(objid.GetObject(OpenMode.ForWrite), Viewport)
            ' Viewports that already have a valid clip entity are skipped and not counted, so
            ' running the command again adds no second boundary.
            If vp.NonRectClipEntityId.IsValid = False Then

              Dim Ext As Extents3d = vp.GeometricExtents()

              Dim PlyVp As New Polyline(4)

              PlyVp.SetDatabaseDefaults(ActDbs)
              PlyVp.SetPropertiesFrom(vp)

              ' Vertices run lower-left, upper-left, upper-right, lower-right with zero bulge and
              ' width; Closed then adds the last edge back to the start.
              PlyVp.AddVertexAt(0, SupExtPoint3d.To2D(SupExtExtents3d.LowerLeft(Ext)), 0, 0, 0)
              PlyVp.AddVertexAt(1, SupExtPoint3d.To2D(SupExtExtents3d.UpperLeft(Ext)), 0, 0, 0)
              PlyVp.AddVertexAt(2, SupExtPoint3d.To2D(SupExtExtents3d.UpperRight(Ext)), 0, 0, 0)
              PlyVp.AddVertexAt(3, SupExtPoint3d.To2D(SupExtExtents3d.LowerRight(Ext)), 0, 0, 0)

              PlyVp.Closed = True

              btr.AppendEntity(PlyVp)
              ' The polyline must be in the database before its ObjectId can be assigned as the
              ' clip entity below.
              trs.AddNewlyCreatedDBObject(PlyVp, True)

              vp.NonRectClipEntityId = PlyVp.ObjectId
              vp.NonRectClipOn = True

              ConvCnt += 1

            End If

          Next

          trs.Commit()

        End Using

        EchoString(ActEdt, "DS> Total of [" & ConvCnt.ToString & "] Viewports Processed", True)

      End If

    Else
      EchoString(ActEdt, "DS> Set TILEMODE Variable to 0 to enable Paper Space", True)
    End If

  End Sub

  Public Sub ToggleLock()

    Dim idntkey As Int64 = 0
    Dim wrldpt As New GenTypeDef.PointXYZ
    Dim retstr As String = ""

    If AcdApp.PmtGetObject("DS> Select Viewport: ", idntkey, wrldpt, "VIEWPORT", retstr) Then

      Dim LayDBase As Database = Application.DocumentManager.MdiActiveDocument.Database

      Using trs As Transaction = LayDBase.TransactionManager.StartTransaction

        ' The Int64 from the prompt is used as a handle and turned back into an ObjectId.
        Dim VwpObjId As ObjectId = LayDBase.GetObjectId(
                                   False, New Handle(idntkey), 0)
        Dim VwpPort As Viewport = DirectCast(trs.GetObject(VwpObjId, OpenMode.ForWrite), Viewport)

        If VwpPort.Locked Then
          VwpPort.Locked = False
        Else
          VwpPort.Locked = True
        End If

        EchoString(ActEdt, "DS> Viewport is now " & IIf(VwpPort.Locked, "Locked", "Unlocked"), True)

        trs.Commit()

      End Using

    End If

  End Sub

End Module
