' Gives two commands for paper-space viewports. Polygonal takes a selection limited to viewports.
' For each one that has no non-rectangular clip yet, it draws a closed four-vertex polyline around
' the viewport's geometric extents in the current space and makes that polyline the clip boundary,
' all in one transaction. ToggleLock takes a single viewport as a handle and flips its Locked
' flag.
Imports System
Imports Teigha
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
Imports IntelliCAD.Runtime
Imports _AcAp = IntelliCAD.ApplicationServices.Application
Imports _AcCm = IntelliCAD.Colors
Imports _AcDb = Teigha.DatabaseServices
Imports _AcEd = IntelliCAD.EditorInput
Imports _AcGe = Teigha.Geometry
Imports _AcGi = Teigha.GraphicsInterface
Imports _AcGs = Teigha.GraphicsSystem
Imports _AcRx = Teigha.Runtime

Public Module LyoViewPortCmds

    Public Sub Polygonal()

        ' Viewports live on layouts, so this only runs when TILEMODE is 0. Otherwise it just
        ' prints how to enable paper space.
        If IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("TILEMODE") = 0 Then
            SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
            ' DXF group code 0 matches the entity type, so the selection can only return VIEWPORT
            ' entities.
            Dim myFilterList As New List(Of TypedValue) : myFilterList.Add(New TypedValue(0, "VIEWPORT"))
            SupExtEditor.ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Viewport Objects ...")
            Dim myPSR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(myFilterList.ToArray))
            If (myPSR.Status = PromptStatus.OK) Then

                Dim mySel As Integer = 0
                Using myTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim myBTR As BlockTableRecord
                    myBTR = SupExtDatabase.ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite)
                    For Each mySelID As ObjectId In myPSR.Value.GetObjectIds
                        Dim myVPR As Viewport = mySelID.GetObject(OpenMode.ForWrite)
                        ' A viewport that already has a non-rectangular clip is skipped and not
                        ' counted, so running the command again adds no second boundary.
                        If (Not myVPR.NonRectClipEntityId.IsValid) Then
                            Dim myExt3D As _AcDb.Extents3d = myVPR.GeometricExtents
                            Dim myPLY As New _AcDb.Polyline(4)
                            myPLY.SetDatabaseDefaults(SupExtDatabase.ActDbs)
                            ' The polyline copies the viewport's entity properties, such as layer
                            ' and color.
                            myPLY.SetPropertiesFrom(myVPR)
                            ' The vertices go lower-left, upper-left, upper-right, lower-right.
                            ' For extents (0,0)-(10,5) that gives (0,0), (0,5), (10,5), (10,0).
                            myPLY.AddVertexAt(0, SupExtPoint3d.To2D(SupExtExtents3d.LowerLeft(myExt3D)), 0, 0, 0)
                            myPLY.AddVertexAt(1, SupExtPoint3d.To2D(SupExtExtents3d.UpperLeft(myExt3D)), 0, 0, 0)
                            myPLY.AddVertexAt(2, SupExtPoint3d.To2D(SupExtExtents3d.UpperRight(myExt3D)), 0, 0, 0)
                            myPLY.AddVertexAt(3, SupExtPoint3d.To2D(SupExtExtents3d.LowerRight(myExt3D)), 0, 0, 0)
                            myPLY.Closed = True
                            ' The polyline must be added to the space and registered with the
                            ' transaction so it has a valid ObjectId before it becomes the clip
                            ' entity.
                            myBTR.AppendEntity(myPLY)
                            myTrans.AddNewlyCreatedDBObject(myPLY, True)
                            myVPR.NonRectClipEntityId = myPLY.ObjectId
                            myVPR.NonRectClipOn = True
                            mySel += 1
                        End If
                    Next
                    myTrans.Commit()
                End Using
                ' The total counts only the viewports clipped in this run.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of [" & mySel.ToString & "] Viewports Processed", True)
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Set TILEMODE Variable to 0 to enable Paper Space", True)
        End If
    End Sub

    Public Sub ToggleLock()
        Dim myHndEnt As Long = 0
        Dim myLocEnt As New GenTypeDef.PointXYZ
        If (AcdApp.PmtGetObject("DS> Select Viewport: ", myHndEnt, myLocEnt, "VIEWPORT", "") = True) Then
            Dim myDBS As _AcDb.Database = _AcAp.DocumentManager.MdiActiveDocument.Database
            Using myTrans As Transaction = myDBS.TransactionManager.StartTransaction
                ' The handle from the prompt is turned into an ObjectId. False means no object is
                ' created if none exists for it.
                Dim myObjID As ObjectId = myDBS.GetObjectId(False, New Handle(myHndEnt), 0)
                Dim myVprObj As Viewport = myTrans.GetObject(myObjID, OpenMode.ForWrite)
                If myVprObj.Locked Then
                    myVprObj.Locked = False
                Else
                    myVprObj.Locked = True
                End If
                ' Locked is read after the toggle, so the message reports the new state.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Viewport is now " & IIf(myVprObj.Locked, "Locked", "Unlocked"), True)
                myTrans.Commit()
            End Using
        End If
    End Sub

End Module
