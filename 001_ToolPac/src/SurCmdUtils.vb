' Provides three surface commands: Break splits picked line-type figures where their segments
' cross a chosen surface, Create triangulates vertices gathered from picked figures into a
' SubDMesh and converts it to a surface, and Report shows triangle statistics of a picked surface
' in a grid. Each command runs its prompts first and exits on any non-OK status, so a cancel
' happens before a transaction is opened. Database work then runs inside one transaction per
' command, committed at the end.
Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Module SurCmdUtils


    ''' <summary>
    ''' For each selected figure, the vertex data is reduced to a point list and each consecutive
    ''' pair is tested as a straight segment against the surface. The hits are then handed to
    ''' SupExtEntity.Break for that figure.
    ''' </summary>
    Public Sub Break()


        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim peOpt As New PromptEntityOptions("" _
            & vbLf & "DS> Select Surface:")
        peOpt.SetRejectMessage("" _
            & vbLf & "DS> Selection Error !")
        peOpt.AddAllowedClass(GetType(Surface), True)

        Dim peRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(peOpt)
        If peRes.Status <> PromptStatus.OK Then Exit Sub

        SupExtEditor.ActEdt.WriteMessage("" _
            & vbLf & "DS> Select Figures to Break ...")
        Dim tvl As New List(Of TypedValue)
        ' DxfCode.Start matches entity type names, so the comma list restricts the selection to
        ' these six types.
        tvl.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim ssFlt As New SelectionFilter(tvl.ToArray)

        Dim psRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(ssFlt)
        If psRes.Status <> PromptStatus.OK Then Exit Sub

        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim sfSur As Surface = CType(peRes.ObjectId.GetObject(OpenMode.ForRead), Surface)

            For Each id As ObjectId In psRes.Value.GetObjectIds
                Dim enBrk As Entity = CType(id.GetObject(OpenMode.ForRead), Entity)
                Dim edBrk As List(Of Vertex3d) = SupExtFigures.GetData(enBrk)
                Dim pt3dBrk As List(Of Point3d) = Vertex3dList.Points(edBrk)
                Dim ptInt As List(Of Point3d) = New List(Of Point3d)
                ' N points give N-1 segments; for example, 4 points run ivi over 0, 1 and 2. A
                ' figure with fewer than two points runs no iterations and leaves ptInt empty.
                For ivi As Integer = 0 To pt3dBrk.Count - 2
                    Dim p1 As Point3d = pt3dBrk(ivi + 0)
                    Dim p2 As Point3d = pt3dBrk(ivi + 1)
                    Dim pInt As Point3d = Surfaces.Intersection(sfSur, p1, p2)
                    ' A segment that does not meet the surface contributes no point, because the
                    ' result must pass IsValid to be collected.
                    If SupExtPoint3d.IsValid(pInt) Then ptInt.Add(pInt)
                Next
                SupExtEntity.Break(enBrk, ptInt, True)
            Next

            tr.Commit()
        End Using

    End Sub


    ''' <summary>
    ''' Merges the points of all selected figures into one list, drops duplicates, and triangulates
    ''' it. It builds a SubDMesh from the triangles, then replaces the mesh with a surface converted
    ''' from it and reports the elapsed time.
    ''' </summary>
    Public Sub Create()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim tvl As New List(Of TypedValue)
        tvl.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE,POINT,POLYLINE,SPLINE"))

        Dim ssFlt As New SelectionFilter(tvl.ToArray)
        Dim psRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(ssFlt)
        If psRes.Status <> PromptStatus.OK Then Exit Sub

        Dim ti As Date = Now
        ' Declared outside the transaction so both objects can still be disposed after the commit.
        Dim msSub As New SubDMesh
        Dim sfSur As Surface = Nothing

        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim btr As BlockTableRecord = ToolPac.SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            Dim pt3dLst As New List(Of Point3d)

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating ... ", False)
            SupGenSystem.DoEvents()

            For Each id As ObjectId In psRes.Value.GetObjectIds
                Dim en As Entity = CType(id.GetObject(OpenMode.ForRead), Entity)
                Dim pt3d As List(Of Point3d) = SupExtEntity.Points(en, 0)
                pt3dLst.AddRange(pt3d.ToArray)
            Next

            ' Duplicates are removed so that IndexOf below resolves each triangle corner to one
            ' vertex index; fewer than three distinct points cannot form a triangle.
            SupExtPoint3d.PurgeDups(pt3dLst, False)
            If pt3dLst.Count >= 3 Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating, Triangulating ... ", False)
                SupGenSystem.DoEvents()

                Dim t3dLst As List(Of Triangle) = Triangulation.Triangulate(pt3dLst, False)

                If t3dLst.Count > 0 Then
                    ' Each face is encoded as the count 3 followed by three vertex indices, so two
                    ' triangles yield eight entries. The constructor argument only sizes the
                    ' collection.
                    Dim icQty As New Int32Collection(t3dLst.Count)
                    ' Built from the same list that IndexOf searches, so the face indices line up
                    ' with these vertices.
                    Dim p3dCol As New Point3dCollection(pt3dLst.ToArray)
                    For Each t3d As Triangle In t3dLst
                        icQty.Add(3)
                        icQty.Add(pt3dLst.IndexOf(t3d.PointA))
                        icQty.Add(pt3dLst.IndexOf(t3d.PointB))
                        icQty.Add(pt3dLst.IndexOf(t3d.PointC))
                    Next

                    If p3dCol.Count > 0 And icQty.Count > 0 Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating, Triangulating, Creating ... ", False)
                        SupGenSystem.DoEvents()
                        msSub.SetDatabaseDefaults()
                        ' Smoothing level 0 keeps the mesh at its unsubdivided triangles.
                        msSub.SetSubDMesh(p3dCol, icQty, 0)
                        btr.AppendEntity(msSub)
                        tr.AddNewlyCreatedDBObject(msSub, True)
                        Try
                            ' The mesh is erased only after the surface has been appended. If the
                            ' conversion throws, the mesh stays in model space and is still
                            ' committed below.
                            sfSur = msSub.ConvertToSurface(False, False)
                            btr.AppendEntity(sfSur)
                            tr.AddNewlyCreatedDBObject(sfSur, True)
                            ' Zero density in both directions draws the surface without isolines.
                            sfSur.UIsoLineDensity = 0
                            sfSur.VIsoLineDensity = 0
                            msSub.Erase()
                        Catch ex As Exception
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Converting Mesh to Solid !!!", True)
                        End Try
                    End If
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Triangulation Failed", True)
                End If
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Insufficient Number of Points", True)
            End If

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating, Triangulating, Creating, Committing ... ", False)
            SupGenSystem.DoEvents()

            ' Reached on every branch, including triangulation failure or too few points, so any
            ' objects already added are kept.
            tr.Commit()
        End Using

        msSub.Dispose()
        If sfSur IsNot Nothing Then sfSur.Dispose()
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating, Triangulating, Creating, Committing ... " & Now.Subtract(ti).TotalSeconds.ToString("0.0000 Seconds"), True)
        SupGenSystem.DoEvents()

    End Sub

    ''' <summary>
    ''' Triangulates the picked surface, turns the triangle list into named statistic strings and
    ''' loads them into a grid for display.
    ''' </summary>
    Public Sub Report()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim peOpt As New PromptEntityOptions("" _
            & vbLf & "DS> Select Surface:")
        peOpt.SetRejectMessage("" _
            & vbLf & "DS> Selection Error !")
        peOpt.AddAllowedClass(GetType(Surface), True)

        Dim peRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(peOpt)
        If peRes.Status <> PromptStatus.OK Then Exit Sub

        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim sfSur As Surface = CType(peRes.ObjectId.GetObject(OpenMode.ForRead), Surface)
            Dim t3dLst As List(Of Triangle) = Surfaces.Triangles(sfSur)
            Dim txRpt As Dictionary(Of String, String) = TriangleList.Statistics(t3dLst)

            Using dtGrd As New DataGridView
                SupExtDataGrid.FillFromDictionary(dtGrd, txRpt)
#If DOTNET_Core Then
#Else
                ' Compiled only when DOTNET_Core is undefined; otherwise the grid is filled but
                ' never shown before disposal.
                SupExtDataGrid.PromptOutput(dtGrd)
#End If
            End Using

            tr.Commit()
        End Using
    End Sub


End Module
