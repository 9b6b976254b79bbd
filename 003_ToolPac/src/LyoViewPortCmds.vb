' Adds two AutoCAD commands for working with viewports. The pl_viewport command gives each
' selected viewport that has no clip entity a closed four-vertex polyline over its geometric
' extents, and makes that polyline its non-rectangular clip boundary. The Lck_Toggle command flips
' the lock state of one picked viewport. Each command does its work in one transaction, and the
' changes persist only once Commit runs.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Public Module LyoViewPortCmds

    <CommandMethod("pl_viewport", CommandFlags.Modal)>
    Public Sub Polygonal()
        ' A TILEMODE of 0 means a layout is active; in model space the command only prints a hint.
        If Application.GetSystemVariable("TILEMODE") = 0 Then
            SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
            Dim TypedValues As New List(Of TypedValue)
            ' DXF group 0 holds the entity type name, so the selection returns only VIEWPORT
            ' entities.
            TypedValues.Add(New TypedValue(CInt(DxfCode.Start), "VIEWPORT"))
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Viewport Objects ...")
            Dim SFil As New SelectionFilter(TypedValues.ToArray())
            Dim PSRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SFil)
            If PSRes.Status = PromptStatus.OK Then
                Dim Cnt As Integer = 0
                Using AcTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    ' The current space is opened for write once, before the loop, because every
                    ' new boundary is appended to it.
                    Dim AcBlkTblRec As BlockTableRecord = SupExtDatabase.ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite)
                    For Each TObjId As ObjectId In PSRes.Value.GetObjectIds()
                        Dim DsView As Viewport = TObjId.GetObject(OpenMode.ForWrite)
                        ' Viewports already clipped by an entity are skipped and not counted, so
                        ' running the command again does not stack boundaries.
                        If DsView.NonRectClipEntityId.IsValid = False Then
                            Dim Ext3D As Extents3d = DsView.GeometricExtents
                            Dim DsPline As New Polyline(4)
                            DsPline.SetDatabaseDefaults(SupExtDatabase.ActDbs)
                            DsPline.SetPropertiesFrom(DsView)
                            ' The vertices go counter-clockwise from the lower left corner, so
                            ' extents (0,0)-(10,5) give (0,0), (0,5), (10,5), (10,0).
                            DsPline.AddVertexAt(0, SupExtPoint3d.To2D(SupExtExtents3d.LowerLeft(Ext3D)), 0, 0, 0)
                            DsPline.AddVertexAt(1, SupExtPoint3d.To2D(SupExtExtents3d.UpperLeft(Ext3D)), 0, 0, 0)
                            DsPline.AddVertexAt(2, SupExtPoint3d.To2D(SupExtExtents3d.UpperRight(Ext3D)), 0, 0, 0)
                            DsPline.AddVertexAt(3, SupExtPoint3d.To2D(SupExtExtents3d.LowerRight(Ext3D)), 0, 0, 0)
                            DsPline.Closed = True
                            AcBlkTblRec.AppendEntity(DsPline)
                            ' The polyline must be in the database before its ObjectId can be
                            ' assigned as the clip entity.
                            AcTrx.AddNewlyCreatedDBObject(DsPline, True)
                            DsView.NonRectClipEntityId = DsPline.ObjectId
                            DsView.NonRectClipOn = True
                            Cnt += 1
                        End If
                    Next
                    AcTrx.Commit()
                End Using
                ' Cnt counts only viewports that were newly clipped.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of [" & Cnt.ToString() & "] Viewports Processed", True)
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Set TILEMODE Variable to 0 to enable Paper Space", True)
        End If
    End Sub

    <CommandMethod("Lck_Toggle", CommandFlags.Modal)>
    Public Sub ToggleLock()
        Dim TempRes As Long = Nothing
        Dim TempLwr As New GenTypeDef.PointXYZ
        If AcdApp.PmtGetObject("DS> Select Viewport: ", TempRes, TempLwr, "VIEWPORT", "") = True Then
            Dim AcDwg As Document = Application.DocumentManager.MdiActiveDocument
            Dim AcDbs As Database = AcDwg.Database
            Using AcTrx As Transaction = AcDbs.TransactionManager.StartTransaction
                ' The picked handle arrives as a Long and is turned back into an ObjectId; it is
                ' not created if missing.
                Dim ObjId As ObjectId = AcDbs.GetObjectId(False, New Handle(TempRes), 0)
                Dim DsView As Viewport = AcTrx.GetObject(ObjId, OpenMode.ForWrite)
                If DsView.Locked = True Then
                    DsView.Locked = False
                Else
                    DsView.Locked = True
                End If
                ' The state is read after the toggle, so the message reports the new lock state.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Viewport is now " & IIf(DsView.Locked = True, "Locked", "Unlocked"), True)
                AcTrx.Commit()
            End Using
        End If
    End Sub

End Module
