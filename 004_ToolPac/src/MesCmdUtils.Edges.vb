' Draws the edges of a selected polyface or SubD mesh into model space in one of three ways chosen
' by keyword. All draws every edge as a separate line, Outer draws the boundary as one polyline,
' and Dissolve unites all faces into regions and breaks the result into polylines. The mesh is
' first reduced to triangles, and the chosen keyword is stored in the registry so it becomes the
' next default. All new entities are added inside one transaction that commits only after the
' selected branch finishes.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Collections.ObjectModel
Imports System.Collections.Generic
Imports System.Drawing.Drawing2D
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Partial Module MesCmdUtils

    <CommandMethod("DataSurface", "SurDrwEdg", CommandFlags.UsePickSet + CommandFlags.Redraw + CommandFlags.Modal)> _
    Public Sub Edges()

        '-- Initialize Command
        SupExtEditor.SetCommandHelp(ActEdt, "")

        '-- Get Registry Value
        Dim RegKey As String = "SurDrwEdg"

        '-- Select Polyface Mesh
        Dim PrPnt As New PromptEntityOptions(vbLf + "DS> Select Mesh Object:")
        PrPnt.SetRejectMessage(vbLf & "DS> Selection Error !")
        PrPnt.AddAllowedClass(GetType(PolyFaceMesh), True)
        PrPnt.AddAllowedClass(GetType(SubDMesh), True)
        Dim PrRes1 As PromptEntityResult = ActEdt.GetEntity(PrPnt)
        If PrRes1.Status <> PromptStatus.OK Then Exit Sub

        '-- Get Edge Drawing Method
        Dim PrKey As New PromptKeywordOptions(vbCrLf + "DS> Draw Edges:")
        PrKey.Keywords.Add("All")
        PrKey.Keywords.Add("Dissolve")
        PrKey.Keywords.Add("Outer")
        ' The default keyword is read from the registry under DrwMth and falls back to Outer on
        ' first use.
        PrKey.Keywords.Default = RegGetValue("ToolPac", RegKey, "DrwMth", "Outer")
        Dim PrRes As PromptResult = ActEdt.GetKeywords(PrKey)
        If PrRes.Status <> PromptStatus.OK Then Exit Sub

        ' The choice is stored before any drawing happens, so it is remembered even if drawing
        ' later throws.
        RegPutValue("ToolPac", RegKey, "DrwMth", PrRes.StringResult)

        '-- Start DataBase Transaction
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()

            '-- Get Current Space Object
            Dim ActSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

            '-- Get the main mesh object.
            Dim SelObj As Entity = PrRes1.ObjectId.GetObject(OpenMode.ForWrite)
            Dim SelMsh As New List(Of Triangle)
            ' The allowed classes above restrict the pick to exactly these two types, so SelMsh is
            ' always filled by one of the two branches.
            If TypeOf SelObj Is PolyFaceMesh Then
                SelMsh = Triangles(CType(SelObj, PolyFaceMesh))
            ElseIf TypeOf SelObj Is SubDMesh Then
                SelMsh = Triangles(CType(SelObj, SubDMesh))
            End If

            Select Case PrRes.StringResult

                Case "Dissolve"

                    '-- Initialize Progress Meter
                    Dim StartTime As Date = Now
                    EchoString(ActEdt, "DS> Dissolving Faces, Forming Polyline2D ... ", False)
                    DoEvents()

                    '-- Create Collection
                    Dim ColPly As New DBObjectCollection
                    For Each tria In SelMsh
                        Dim plin As New Polyline(3)
                        plin.AddVertexAt(0, To2D(tria.PointA), 0, 0, 0)
                        plin.AddVertexAt(1, To2D(tria.PointB), 0, 0, 0)
                        plin.AddVertexAt(2, To2D(tria.PointC), 0, 0, 0)
                        plin.Closed = True
                        ' Each triangle becomes a closed three-vertex polyline, and those with
                        ' zero area are left out, so only triangles with extent in the polyline
                        ' plane reach region creation.
                        If plin.Area > 0 Then ColPly.Add(plin)
                    Next

                    '-- Create Region
                    Dim ColReg As DBObjectCollection = Autodesk.AutoCAD.DatabaseServices.Region.CreateFromCurves(ColPly)

                    '-- Initialize Global Region
                    Using GlbReg As Autodesk.AutoCAD.DatabaseServices.Region = ColReg.Item(0)

                        '-- Boolean Operation
                        For i As Integer = 1 To ColReg.Count - 1
                            ' Every other region is united into the first one and then disposed,
                            ' because each was created in memory and never added to the database;
                            ' for example, 4 regions give 3 unions and leave one region.
                            GlbReg.BooleanOperation(BooleanOperationType.BoolUnite, ColReg.Item(i))
                            ColReg.Item(i).Dispose()
                        Next

                        '-- Decompose All Regions to Polylines
                        Dim RegPly As DBObjectCollection = ToPolylines(GlbReg)

                        '-- Add Polylines
                        For Each polyl As DBObject In RegPly
                            SupExtEditor.ActSpc.AppendEntity(polyl)
                            ActTrn.AddNewlyCreatedDBObject(polyl, True)
                        Next

                    End Using

                    '-- Dispose Polylines
                    For Each poly As DBObject In ColPly
                        ' The temporary triangle polylines were never added to the database, so
                        ' they are disposed here once the regions have been built from them.
                        poly.Dispose()
                    Next

                    '-- Terminate Progress Meter
                    EchoString(ActEdt, "DS> Dissolving Faces, Forming Polyline2D ... " + Now.Subtract(StartTime).TotalSeconds.ToString("0.0000 Seconds"), True)
                    DoEvents()

                Case Else

                    '-- Get All Edges
                    Dim Boundary As Boolean = IIf(PrRes.StringResult = "All", True, False)
                    ' The flag passed to GetEdges is True only for All; Outer passes False.
                    Dim ColEdg As List(Of Segment) = GetEdges(SelMsh, Boundary)

                    '-- Output Lines
                    If PrRes.StringResult = "All" Then
                        For Each obj As Segment In ColEdg
                            ActSpc.AddLine(obj.BegPnt, obj.EndPnt)
                        Next
                    End If

                    '-- Output Polylines
                    If PrRes.StringResult = "Outer" Then
                        ' Only the first chain returned by JoinVectors is drawn, and any further
                        ' chains in the result are not output.
                        Dim ColVect As List(Of Point3d) = JoinVectors(ColEdg)(0)
                        ' If IsFlat accepts the points, a lightweight polyline is drawn; otherwise
                        ' a 3D polyline keeps the full coordinates.
                        If IsFlat(ColVect, -1) Then
                            ActSpc.AddLwPolyline(ColVect, Nothing)
                        Else
                            ActSpc.Add3dPolyline(ColVect)
                        End If
                    End If

            End Select

            ' One commit covers every branch; if an exception occurs, the Using disposes the
            ' transaction uncommitted and nothing is added.
            ActTrn.Commit()

        End Using

    End Sub

End Module
