''' <summary>
''' Provides three editor commands that work on surfaces in the active drawing: breaking linear
''' figures where they cross a picked surface, building a surface from triangulated points, and
''' reporting triangle statistics for a picked surface. Each command clears the command help and
''' prompts first. It exits without touching the database when a prompt returns any status other
''' than OK. All reads and writes then happen inside one transaction on the active database,
''' committed at the end.
''' </summary>
Module SurCmdUtils
    Public Sub Break()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim mPOE As New IntelliCAD.EditorInput.PromptEntityOptions(vbLf & "DS> Select Surface:")
        mPOE.SetRejectMessage(vbLf & "DS> Selection Error !")
        mPOE.AddAllowedClass(GetType(Teigha.DatabaseServices.Surface), True)
        Dim mPER As IntelliCAD.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetEntity(mPOE)
        If mPER.Status <> IntelliCAD.EditorInput.PromptStatus.OK Then Exit Sub

        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures to Break ...")
        Dim mTPs As New List(Of Teigha.DatabaseServices.TypedValue)
        ' The DXF start filter limits the selection to the listed entity names; other entity types
        ' cannot be picked.
        mTPs.Add(New Teigha.DatabaseServices.TypedValue(Teigha.DatabaseServices.DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim mSF As New IntelliCAD.EditorInput.SelectionFilter(mTPs.ToArray)
        Dim mPSR As IntelliCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(mSF)
        If mPSR.Status <> IntelliCAD.EditorInput.PromptStatus.OK Then Exit Sub

        Dim mPt3s As New List(Of Teigha.Geometry.Point3d)
        Using mTrn As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim mSur As Teigha.DatabaseServices.Surface
            mSur = mPER.ObjectId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
            For Each mId As Teigha.DatabaseServices.ObjectId In mPSR.Value.GetObjectIds
                Dim mEnt As Teigha.DatabaseServices.Entity = mId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
                ' The figure is reduced to its ordered vertex list, and each pair of neighbouring
                ' vertices is treated as a straight segment.
                Dim mPt3ls As List(Of Teigha.Geometry.Point3d) = Vertex3dList.Points(SupExtFigures.GetData(mEnt))
                ' Cleared for each entity so a figure is broken only at its own crossings, not at
                ' those of previously processed figures.
                mPt3s.Clear()
                ' Stops at Count - 2 so each index pairs with the next; four vertices give three
                ' segments (0-1, 1-2, 2-3), and fewer than two vertices give none, leaving the
                ' point list empty.
                For mInx As Integer = 0 To mPt3ls.Count - 2
                    Dim mPt3A As Teigha.Geometry.Point3d = mPt3ls(mInx + 0)
                    Dim mPt3B As Teigha.Geometry.Point3d = mPt3ls(mInx + 1)
                    Dim mPt3 As Teigha.Geometry.Point3d = Surfaces.Intersection(mSur, mPt3A, mPt3B)
                    ' At most one crossing per segment is kept, and only when it is valid, so the
                    ' list holds break points in segment order.
                    If SupExtPoint3d.IsValid(mPt3) Then mPt3s.Add(mPt3)
                Next mInx
                SupExtEntity.Break(mEnt, mPt3s, True)
            Next mId

            ' Without this commit, leaving the Using block would discard every break made above.
            mTrn.Commit()
        End Using
    End Sub
    Public Sub Create()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim mTPs As New List(Of Teigha.DatabaseServices.TypedValue)
        mTPs.Add(New Teigha.DatabaseServices.TypedValue(Teigha.DatabaseServices.DxfCode.Start, "LWPOLYLINE,POINT,POLYLINE,SPLINE"))
        Dim mSF As New IntelliCAD.EditorInput.SelectionFilter(mTPs.ToArray)
        Dim mPSR As IntelliCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(mSF)
        If mPSR.Status <> IntelliCAD.EditorInput.PromptStatus.OK Then Exit Sub
        ' Start time for the elapsed seconds reported at the end of the command.
        Dim mTm0 As DateTime = Now()

        ' Created outside the transaction so it can still be disposed after the Using block ends.
        Dim mMsh As New Teigha.DatabaseServices.SubDMesh
        Dim mSur As Teigha.DatabaseServices.Surface = Nothing
        Using mTrn As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Dim mBlr As Teigha.DatabaseServices.BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Teigha.DatabaseServices.OpenMode.ForWrite)

            Dim mPt3s As New List(Of Teigha.Geometry.Point3d)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating ... ", False)
            SupGenSystem.DoEvents()
            For Each mId As Teigha.DatabaseServices.ObjectId In mPSR.Value.GetObjectIds
                Dim mPt3ls As List(Of Teigha.Geometry.Point3d) = SupExtEntity.Points(mId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead), 0.0)
                mPt3s.AddRange(mPt3ls.ToArray)
            Next mId
            ' Duplicates are purged before triangulation because faces below locate corners with
            ' IndexOf, which returns the first match; repeated points would leave unused vertices
            ' in the collection.
            SupExtPoint3d.PurgeDups(mPt3s, False)
            ' Three distinct points are the minimum for one triangle.
            If mPt3s.Count >= 3 Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating, Triangulating ... ", False)
                SupGenSystem.DoEvents()
                Dim mTris As List(Of Triangle) = Triangulation.Triangulate(mPt3s, False)
                If mTris.Count > 0 Then
                    ' Face data uses four entries per triangle: the count 3 followed by three
                    ' vertex indices; two triangles give eight entries such as 3,0,1,2,3,1,3,2.
                    Dim mTn0 As New Teigha.Geometry.Int32Collection(mTris.Count)
                    Dim mTp0 As New Teigha.Geometry.Point3dCollection(mPt3s.ToArray)
                    For Each mTri As Triangle In mTris
                        mTn0.Add(3)
                        ' Indices are only correct when triangle corners equal points in mPt3s
                        ' exactly; a corner with no match yields -1.
                        mTn0.Add(mPt3s.IndexOf(mTri.PointA))
                        mTn0.Add(mPt3s.IndexOf(mTri.PointB))
                        mTn0.Add(mPt3s.IndexOf(mTri.PointC))
                    Next mTri
                    If mTp0.Count > 0 And mTn0.Count > 0 Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating, Triangulating, Creating ... ", False)
                        SupGenSystem.DoEvents()
                        mMsh.SetDatabaseDefaults()
                        ' Smoothing level 0 keeps the mesh as flat triangular facets.
                        mMsh.SetSubDMesh(mTp0, mTn0, 0)
                        mBlr.AppendEntity(mMsh)
                        mTrn.AddNewlyCreatedDBObject(mMsh, True)
                        Try
                            ' On success the mesh is erased so only the surface remains; on
                            ' failure the mesh stays in model space and is still committed.
                            mSur = mMsh.ConvertToSurface(False, False)
                            mBlr.AppendEntity(mSur)
                            mTrn.AddNewlyCreatedDBObject(mSur, True)
                            ' Zero isoline density in both directions.
                            mSur.UIsoLineDensity = 0
                            mSur.VIsoLineDensity = 0
                            mMsh.Erase()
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
            ' The commit is reached on every path, including the failure messages, so whatever was
            ' appended is kept.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating, Triangulating, Creating, Committing ... ", False)
            SupGenSystem.DoEvents()
            mTrn.Commit()
        End Using
        ' Disposed after the commit, once the transaction no longer needs the object.
        mMsh.Dispose()
        ' mSur stays Nothing when no conversion happened, so it is disposed only when set.
        If mSur IsNot Nothing Then mSur.Dispose()
        ' Reports total elapsed time with four decimal places, measured from just after the
        ' selection.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating, Triangulating, Creating, Committing ... " & Now.Subtract(mTm0).TotalSeconds.ToString("0.0000 Seconds"), True)
        SupGenSystem.DoEvents()
    End Sub
    Public Sub Report()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim mPOE As New IntelliCAD.EditorInput.PromptEntityOptions(vbLf & "DS> Select Surface:")
        mPOE.SetRejectMessage(vbLf & "DS> Selection Error !")
        mPOE.AddAllowedClass(GetType(Teigha.DatabaseServices.Surface), True)
        Dim mPER As IntelliCAD.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetEntity(mPOE)
        If mPER.Status <> IntelliCAD.EditorInput.PromptStatus.OK Then Exit Sub

        Using mTrn As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' The picked surface is turned into triangles, then summarised as a dictionary of
            ' statistic names to text values.
            Dim mTris As List(Of Triangle) = Surfaces.Triangles(mPER.ObjectId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead))
            Dim mDct As Dictionary(Of String, String) = TriangleList.Statistics(mTris)
            ' The grid exists only to carry the output and is disposed once PromptOutput returns.
            Using mDtg As New Windows.Forms.DataGridView
                SupExtDataGrid.FillFromDictionary(mDtg, mDct)
                SupExtDataGrid.PromptOutput(mDtg)
            End Using

            mTrn.Commit()
        End Using
    End Sub
End Module
