' Provides three AutoCAD commands that work with surfaces, each running in its own transaction on
' the active database. Break asks for a surface and a set of figures, then intersects each segment
' between consecutive vertices with that surface and breaks the figure at the hits. Create
' collects points from the selected figures and removes duplicates. It triangulates those points
' into a subdivision mesh in model space and then converts the mesh to a surface. Report turns a
' surface's triangles into statistics and shows them in a grid, and every command returns early
' when a prompt is not answered with OK.
#Region "Imports directives"

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Reflection
Imports System.Windows.Forms

#End Region

Module SurCmdUtils

    ''' <summary> Break Figures at their Intersections with a Surface </summary>
    ''' <remarks></remarks>
    Public Sub Break()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim PEO As PromptEntityOptions = New PromptEntityOptions(vbLf + "DS> Select Surface:")
        PEO.SetRejectMessage(vbLf + "DS> Selection Error !")
        PEO.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Surface), True)
        Dim PER As PromptEntityResult = SupExtEditor.ActEdt().GetEntity(PEO)
        If PER.Status <> PromptStatus.OK Then
            Exit Sub
        End If

        SupExtEditor.ActEdt().WriteMessage(vbLf + "DS> Select Figures to Break ...")
        Dim TVL = New List(Of TypedValue)

        With TVL
            ' DXF group code 0 filters on the entity type name, and the comma-separated list
            ' accepts any of the listed types.
            .Add(New TypedValue(0, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        End With

        Dim SFT As SelectionFilter = New SelectionFilter(TVL.ToArray)
        Dim PRS As PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(SFT)
        If PRS.Status <> PromptStatus.OK Then
            Exit Sub
        End If
        Dim LIS As List(Of Point3d) = New List(Of Point3d)

        Using TRN As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
            Dim SUR As Autodesk.AutoCAD.DatabaseServices.Surface = PER.ObjectId.GetObject(OpenMode.ForRead)
            For Each OBI As ObjectId In PRS.Value.GetObjectIds
                Dim ENT As Entity = OBI.GetObject(OpenMode.ForRead)
                ' The intersection list is shared across the loop and cleared for each figure, so
                ' hits found on one figure never break another.
                LIS.Clear()

                Dim PLP As List(Of Point3d) = Vertex3dList.Points(SupExtFigures.GetData(ENT))

                ' Each vertex is paired with the next one, so with 4 vertices k runs 0 to 2 and
                ' tests segments 0-1, 1-2 and 2-3. With fewer than 2 vertices the loop does not
                ' run and the list stays empty.
                For k As Integer = 0 To PLP.Count - 2

                    Dim P1 As Point3d = PLP.Item(k + 0)
                    Dim P2 As Point3d = PLP.Item(k + 1)
                    Dim PPR As Point3d = Surfaces.Intersection(SUR, P1, P2)
                    ' A segment adds at most one point, and only when IsValid accepts the result.
                    If SupExtPoint3d.IsValid(PPR) Then LIS.Add(PPR)
                Next

                SupExtEntity.Break(ENT, LIS, True)

            Next
            TRN.Commit()

        End Using

    End Sub


    ''' <summary> Create Mesh and Surface from Points of selected Figures </summary>
    ''' <remarks></remarks>
    Public Sub Create()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim TVL = New List(Of TypedValue)

        With TVL
            .Add(New TypedValue(0, "LWPOLYLINE,POINT,POLYLINE,SPLINE"))
        End With

        Dim SFT As SelectionFilter = New SelectionFilter(TVL.ToArray)
        Dim PRS As PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(SFT)
        If PRS.Status <> PromptStatus.OK Then
            Exit Sub
        End If
        ' Marks the start time for the elapsed-seconds figure echoed at the end.
        Dim S1 As Date = Now
        Dim SMESH As SubDMesh = New SubDMesh
        ' Both objects exist before the transaction starts, so the Dispose calls after it always
        ' have something to act on, even when no mesh or surface was added.
        Dim SSURFACE As Autodesk.AutoCAD.DatabaseServices.Surface = New Autodesk.AutoCAD.DatabaseServices.Surface
        Using TRN As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
            Dim BTR As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            Dim LPT As List(Of Point3d) = New List(Of Point3d)

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating ... ", False)
            SupGenSystem.DoEvents()

            For Each OBI As ObjectId In PRS.Value.GetObjectIds
                Dim LStp As List(Of Point3d) = SupExtEntity.Points(OBI.GetObject(OpenMode.ForRead), 0.0)
                LPT.AddRange(LStp.ToArray)
            Next

            ' Duplicates are purged before indexing, so each IndexOf below finds one distinct
            ' vertex for each triangle corner.
            SupExtPoint3d.PurgeDups(LPT, False)

            ' At least three distinct points are needed to form a triangle.
            If LPT.Count >= 3 Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating, Triangulating ... ", False)
                SupGenSystem.DoEvents()
                Dim LTRG As List(Of Triangle) = Triangulation.Triangulate(LPT, False)
                If LTRG.Count > 0 Then
                    Dim INT32 As Int32Collection = New Int32Collection(LTRG.Count)
                    Dim PT3D As Point3dCollection = New Point3dCollection(LPT.ToArray)

                    ' Each face is written as its vertex count 3 followed by three indexes into
                    ' PT3D, which was built from LPT in the same order. For example, two triangles
                    ' give eight entries: 3,a,b,c,3,d,e,f.
                    For Each TR1 As Triangle In LTRG
                        INT32.Add(3)
                        INT32.Add(LPT.IndexOf(TR1.PointA))
                        INT32.Add(LPT.IndexOf(TR1.PointB))
                        INT32.Add(LPT.IndexOf(TR1.PointC))
                    Next

                    If PT3D.Count > 0 And INT32.Count > 0 Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating, Triangulating, Creating ... ", False)
                        SupGenSystem.DoEvents()

                        SMESH.SetDatabaseDefaults()
                        ' A smoothing level of 0 keeps the mesh faceted.
                        SMESH.SetSubDMesh(PT3D, INT32, 0)
                        BTR.AppendEntity(SMESH)
                        TRN.AddNewlyCreatedDBObject(SMESH, True)

                        Try
                            ' Both flags false asks for a faceted, unoptimized conversion.
                            SSURFACE = SMESH.ConvertToSurface(False, False)
                            BTR.AppendEntity(SSURFACE)
                            TRN.AddNewlyCreatedDBObject(SSURFACE, True)
                            SSURFACE.UIsoLineDensity = 0
                            SSURFACE.VIsoLineDensity = 0
                            ' The mesh is erased only after the surface is in model space; if
                            ' conversion throws, the mesh stays and the error is echoed.
                            SMESH.Erase()
                        Catch ex As System.Exception
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Converting Mesh to Solid !!!", True)
                        End Try

                    End If
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Triangulation Failed", True)
                End If
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Insufficient Number of Points", True)
            End If

            ' The commit is reached on every branch, including the failure messages, so whatever
            ' was appended is kept.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating, Triangulating, Creating, Committing ... ", False)
            SupGenSystem.DoEvents()

            TRN.Commit()

        End Using
        ' Disposal happens after the transaction has ended.
        SMESH.Dispose()
        SSURFACE.Dispose()

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating, Triangulating, Creating, Committing ... " + Now.Subtract(S1).TotalSeconds.ToString("0.0000 Seconds"), True)
        SupGenSystem.DoEvents()

    End Sub


    ''' <summary>Create Surface Report (Volume and Area) from Surface </summary>
    ''' <remarks></remarks>
    Public Sub Report()
        '
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim PEO As PromptEntityOptions = New PromptEntityOptions(vbLf + "DS> Select Surface:")
        PEO.SetRejectMessage(vbLf + "DS> Selection Error !")
        PEO.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Surface), True)
        Dim PER As PromptEntityResult = SupExtEditor.ActEdt().GetEntity(PEO)
        If PER.Status <> PromptStatus.OK Then
            Exit Sub
        End If

        Using TRN As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
            ' The surface's triangles are reduced to name/value strings, which fill the grid that
            ' PromptOutput then displays; the Using block disposes the grid afterward.
            Dim DT1 As Dictionary(Of String, String) = TriangleList.Statistics(Surfaces.Triangles(PER.ObjectId.GetObject(OpenMode.ForRead)))
            Using DGV As DataGridView = New DataGridView()
                SupExtDataGrid.FillFromDictionary(DGV, DT1)
                SupExtDataGrid.PromptOutput(DGV)
            End Using
            ' The transaction only reads, and committing it ends it normally.
            TRN.Commit()
        End Using

        Return
    End Sub

End Module
