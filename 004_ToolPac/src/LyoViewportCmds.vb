' Turns selected paper-space viewports into polyline-clipped viewports, and toggles the display
' lock of one picked viewport. Polygonal keeps only VIEWPORT entities from the selection. For each
' viewport that has no clip entity yet, it builds a closed four-vertex polyline from the
' viewport's geometric extents, appends it to the current space and sets it as the clip boundary,
' all in one transaction. ToggleLock turns a picked handle into an object id and flips the Locked
' flag in its own transaction.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' These commands are to be used on the PaperSpace with the TILEMODE
''' set to 0.
''' </summary>
Public Module LyoViewPortCmds
    ''' <summary>
    ''' Polygonal Clipping.
    ''' </summary>
    Public Sub Polygonal()

        ' Work is done only when TILEMODE is 0; in any other case the command just echoes a hint
        ' and changes nothing.
        If Application.GetSystemVariable("TILEMODE") = 0 Then
            SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

            Dim tvs As New List(Of TypedValue)
            tvs.Add(New TypedValue(DxfCode.Start, "VIEWPORT"))
            SupExtEditor.ActEdt().WriteMessage(vbLf & "DS> Select Viewport Objects ...")
            Dim ssPrompt As New SelectionFilter(tvs.ToArray)
            Dim psr As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(ssPrompt)
            If psr.Status = PromptStatus.OK Then
                Dim viewCount As Integer = 0
                ' A single transaction covers every selected viewport, so the commit saves all new
                ' clip polylines together, and none are saved if an exception is thrown before the
                ' commit.
                Using trx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim btr As BlockTableRecord = CType(SupExtDatabase.ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite), BlockTableRecord)
                    For Each vid As ObjectId In psr.Value.GetObjectIds
                        Dim view As Viewport = CType(vid.GetObject(OpenMode.ForWrite), Viewport)
                        ' Viewports that already have a clip entity are skipped and not counted,
                        ' so a repeated run adds no second boundary; selecting 3 viewports of
                        ' which 1 is already clipped reports 2.
                        If Not view.NonRectClipEntityId.IsValid Then
                            Dim exts As Extents3d = view.GeometricExtents
                            Dim poly As Polyline = New Polyline(4)
                            poly.SetDatabaseDefaults(SupExtDatabase.ActDbs)
                            poly.SetPropertiesFrom(view)
                            poly.AddVertexAt(0, SupExtPoint3d.To2D(SupExtExtents3d.LowerLeft(exts)), 0.0, 0.0, 0.0)
                            poly.AddVertexAt(1, SupExtPoint3d.To2D(SupExtExtents3d.UpperLeft(exts)), 0.0, 0.0, 0.0)
                            poly.AddVertexAt(2, SupExtPoint3d.To2D(SupExtExtents3d.UpperRight(exts)), 0.0, 0.0, 0.0)
                            poly.AddVertexAt(3, SupExtPoint3d.To2D(SupExtExtents3d.LowerRight(exts)), 0.0, 0.0, 0.0)
                            poly.Closed = True
                            btr.AppendEntity(poly)
                            trx.AddNewlyCreatedDBObject(poly, True)
                            ' The polyline must already be appended and added to the transaction,
                            ' or it has no valid ObjectId to assign here.
                            view.NonRectClipEntityId = poly.ObjectId
                            view.NonRectClipOn = True
                            viewCount += 1
                        End If
                    Next
                    trx.Commit()
                End Using
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of [" & viewCount.ToString & "] Viewports Processed", True)
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Set TILEMODE Variable to 0 to enable Paper Space", True)
        End If
    End Sub
    ''' <summary>
    ''' Toggle a Viewport between LOCK and UNLOCK modes in Paper Space.
    ''' </summary>
    Public Sub ToggleLock()
        Dim handl As Long = 0
        Dim pointXYZ As New GenTypeDef.PointXYZ
        If AcdApp.PmtGetObject("DS> Select Viewport: ", handl, pointXYZ, "VIEWPORT", "") Then

            Dim dara As Database = Application.DocumentManager.MdiActiveDocument.Database

            Using trx As Transaction = dara.TransactionManager.StartTransaction
                Dim objId As ObjectId
                ' The handle comes from the Long that the pick filled in, and it is looked up in
                ' the active document's database.
                objId = dara.GetObjectId(False, New Handle(handl), 0)
                Dim view As Viewport = CType(trx.GetObject(objId, OpenMode.ForWrite), Viewport)
                If view.Locked Then
                    view.Locked = False
                Else
                    view.Locked = True
                End If
                ' IIf reads Locked after the flip, so the message reports the new state.
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Viewport is now " & IIf(view.Locked, "Locked", "Unlocked"), True)
                trx.Commit()
            End Using
        End If
    End Sub
End Module
