' Replaces each selected polyface or SubD mesh with one closed three-vertex polyline per triangle,
' copying the source entity's properties onto each, and then erases the source. Selection is
' filtered by DXF type name, and triangulation is done by the shared Triangles overloads. All
' changes happen in one transaction, which is committed after every selected object has been
' processed.
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Partial Module MesCmdUtils

    <CommandMethod("DataSurface", "SurMdiExpMsh2A", CommandFlags.UsePickSet + CommandFlags.Redraw + CommandFlags.Modal)> _
    Public Sub ExplodeMesh()

        '-- Init Command
        SupExtEditor.SetCommandHelp(ActEdt, "")

        '-- Prompt for collecting entities
        Dim ColType As New List(Of TypedValue)
        ' The filter admits MESH and every POLYLINE type, so plain 2D or 3D polylines can be
        ' picked; the type test below skips them and leaves them in the drawing.
        ColType.Add(New TypedValue(DxfCode.Start, "MESH,POLYLINE"))
        Dim SelFlTr As New SelectionFilter(ColType.ToArray())
        Dim SelPmt As PromptSelectionResult = ActEdt.GetSelection(SelFlTr)
        If SelPmt.Status = PromptStatus.OK Then

            Dim StartTime As Date = Now

            '-- Initialize Progress Meter
            EchoString(ActEdt, "DS> Exploding Mesh to 3dFaces ... ", False)
            DoEvents()

            '-- Start Dbs Transaction
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()

                '-- Get the working surfaces.
                For Each id As ObjectId In SelPmt.Value.GetObjectIds()

                    ' The object is opened for write, skipping erased objects but forcing the open
                    ' on locked layers, so the source can still be erased afterwards.
                    Dim SelObj As Entity = id.GetObject(OpenMode.ForWrite, False, True)

                    Dim ColTria As New List(Of Triangle)
                    If TypeOf SelObj Is PolyFaceMesh Then
                        ColTria = Triangles(CType(SelObj, PolyFaceMesh))
                    ElseIf TypeOf SelObj Is SubDMesh Then
                        ColTria = Triangles(CType(SelObj, SubDMesh))
                    Else
                        Continue For
                    End If

                    For Each obj In ColTria
                        Dim PolyFlat As New Polyline(3)
                        PolyFlat.SetDatabaseDefaults()
                        PolyFlat.AddVertexAt(0, To2D(obj.PointA), 0, 0, 0)
                        PolyFlat.AddVertexAt(1, To2D(obj.PointB), 0, 0, 0)
                        PolyFlat.AddVertexAt(2, To2D(obj.PointC), 0, 0, 0)
                        ' SetPropertiesFrom runs after SetDatabaseDefaults, so layer, colour and
                        ' similar properties come from the source mesh rather than from the
                        ' current settings.
                        PolyFlat.SetPropertiesFrom(SelObj)
                        PolyFlat.Closed = True
                        If PolyFlat.Area > 0 Then
                            ActSpc.AppendEntity(PolyFlat)
                            ActTrn.AddNewlyCreatedDBObject(PolyFlat, True)
                        End If
                    Next

                    ' The source is erased even when every one of its triangles was dropped for
                    ' zero area.
                    SelObj.Erase()

                Next

                ActTrn.Commit()

            End Using

            '-- Terminate Progress Meter
            EchoString(ActEdt, "DS> Exploding Mesh to 3dFaces ... " + Now.Subtract(StartTime).TotalSeconds.ToString("0.0000 Seconds"), True)
            DoEvents()

        End If

    End Sub

End Module
