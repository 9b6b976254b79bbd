Imports System.Windows.Forms

Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Module SurCmdUtils

    Public Sub Break()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        '
        'Selezione Superficie
        Dim pEneOptSur As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbLf & "DS> Select Surface:")
        'Messaggio se si seleziona qualcosa di diverso da una Superficie
        pEneOptSur.SetRejectMessage(vbLf & "DS> Selection Error !")
        'Seleziona Superfici
        pEneOptSur.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Surface), True)
        ' With exact matching True, only entities whose type is Surface itself are accepted, not
        ' classes derived from it.
        Dim pEneResSur As Autodesk.AutoCAD.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetEntity(pEneOptSur)
        'Se la selezione è stata annullata, o ci sono stati errori di selezione esce dal programma
        If pEneResSur.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            Exit Sub
        End If

        ' Prompt the user to select the figures to break.
        '
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures to Break ...")
        Dim pFltr As Autodesk.AutoCAD.EditorInput.SelectionFilter
        Dim pTvls As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
        ' DxfCode.Start filters on the entity type name, and the comma list matches any of the
        ' names.
        pTvls.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        pFltr = New Autodesk.AutoCAD.EditorInput.SelectionFilter(pTvls.ToArray)
        Dim pSSt As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(pFltr)
        ' A cancelled or empty selection leaves before any transaction opens.
        If pSSt.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Sub
        '
        ' Avviamento transazione
        Dim pPtsBrk As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
        Using pTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            '
            ' *** Aprendo in lettura
            Dim pSur As Autodesk.AutoCAD.DatabaseServices.Surface = pEneResSur.ObjectId.GetObject(OpenMode.ForRead)
            '
            For Each pObjIdAct As ObjectId In pSSt.Value.GetObjectIds
                Dim pEntAct As Entity = pObjIdAct.GetObject(OpenMode.ForRead)
                pPtsBrk.Clear()

                Dim pVtcAct As List(Of Vertex3d) = SupExtFigures.GetData(pEntAct)
                Dim pPtsSeg As List(Of Point3d) = Vertex3dList.Points(pVtcAct)
                ' Each pass takes one segment between consecutive vertices. With fewer than two
                ' points the range is empty and the figure gets no break points.
                For iNum As Integer = 0 To pPtsSeg.Count - 2
                    Dim pPt1Act As Point3d = pPtsSeg(iNum + 0)
                    Dim pPt2Act As Point3d = pPtsSeg(iNum + 1)
                    ' Only points that pass IsValid are kept as crossings of this segment with the
                    ' surface.
                    Dim pPtIxy As Point3d = Surfaces.Intersection(pSur, pPt1Act, pPt2Act)
                    If SupExtPoint3d.IsValid(pPtIxy) Then
                        pPtsBrk.Add(pPtIxy)
                    End If
                Next

                ' The figure is broken at every point collected for it.
                SupExtEntity.Break(pEntAct, pPtsBrk, True)

            Next
            '
            ' Stop the transaction
            ' ... e rilasciano gli oggetti.
            pTrs.Commit()
        End Using

    End Sub
    Public Sub Create()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        '
        ' Selezione PEdd
        ' Prompt the user to select the points and polylines.
        '
        Dim pFltr As Autodesk.AutoCAD.EditorInput.SelectionFilter
        Dim pTvls As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
        pTvls.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "LWPOLYLINE,POINT,POLYLINE,SPLINE"))
        pFltr = New Autodesk.AutoCAD.EditorInput.SelectionFilter(pTvls.ToArray)
        '
        'Seleziona le Entità Scelte
        Dim pSSt As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(pFltr)
        '
        'Se la selezione non è andata a buon fine, esce dal programma
        If pSSt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim pDteBeg As Date = Now
        '
        'Inizializza la nuova Sub Mesh e la nuova Superficie
        Dim pSbd As New SubDMesh()
        ' This is a starting value only. It is replaced by the converted surface when conversion
        ' succeeds.
        Dim pSur As New Autodesk.AutoCAD.DatabaseServices.Surface
        ' Apre la transazione
        Using pTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            '
            'apre lo ModelSpace
            Dim pBlkTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            '
            'Dichiara una nuova lista di punti che dovranno essere i Vertici
            Dim pPtsOne As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
            '
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating ... ", False)
            ' DoEvents lets the progress message appear before the long work starts.
            SupGenSystem.DoEvents()
            ' Estrae tutti gli ObjectId delle Entità selezionate
            For Each pObjIdAct As ObjectId In pSSt.Value.GetObjectIds
                Dim pEneAct As Entity = pObjIdAct.GetObject(OpenMode.ForRead)
                Dim pPtsNum As List(Of Autodesk.AutoCAD.Geometry.Point3d) = SupExtEntity.Points(pEneAct, 0.0)
                pPtsOne.AddRange(pPtsNum.ToArray)
            Next
            '
            'Scarta eventuali punti duplicati
            SupExtPoint3d.PurgeDups(pPtsOne, False)
            'Se esistono almeno 3 punti
            If pPtsOne.Count >= 3 Then
                '
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating, Triangulating ... ", False)
                SupGenSystem.DoEvents()
                Dim pTgls As List(Of Triangle) = Triangulation.Triangulate(pPtsOne, False)
                '
                'Si accerta della riuscita della triangolazione
                If pTgls.Count > 0 Then
                    '
                    ' Create the vertices collection and the face list for the SubDMesh:
                    ' Populate the vertices collection.
                    ' Populate the faces collection.
                    '
                    Dim pLstFcs As New Autodesk.AutoCAD.Geometry.Int32Collection(pTgls.Count)
                    ' The vertex collection is built from the purged list in the same order, so
                    ' every index written into the face list refers to the same point here.
                    Dim pPtsCll As New Autodesk.AutoCAD.Geometry.Point3dCollection(pPtsOne.ToArray)
                    ' Create the face list for the SubDMesh:
                    For Each pTglAct As Triangle In pTgls
                        pLstFcs.Add(3) ' number of vertices in the face (always 3, since these are all triangles)
                        ' IndexOf is a linear search per corner. With n points and t triangles the
                        ' cost grows as 3·t·n, so large point sets make this loop the slow part.
                        pLstFcs.Add(pPtsOne.IndexOf(pTglAct.PointA)) ' index of the first vertex
                        pLstFcs.Add(pPtsOne.IndexOf(pTglAct.PointB)) ' index of the second vertex
                        pLstFcs.Add(pPtsOne.IndexOf(pTglAct.PointC)) ' index of the third vertex
                    Next
                    '
                    If pPtsCll.Count > 0 And pLstFcs.Count > 0 Then
                        '
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating, Triangulating, Creating ... ", False)
                        SupGenSystem.DoEvents()
                        '
                        pSbd.SetDatabaseDefaults()
                        ' Smoothing level 0 keeps the triangles flat, as computed.
                        pSbd.SetSubDMesh(pPtsCll, pLstFcs, 0)
                        ' The mesh is added to model space and the transaction before it is
                        ' converted.
                        pBlkTblRec.AppendEntity(pSbd)
                        pTrs.AddNewlyCreatedDBObject(pSbd, True)
                        '
                        Try
                            ' If conversion throws, Erase below is skipped. The mesh stays in
                            ' model space and is still committed.
                            Dim pSurCnv As Autodesk.AutoCAD.DatabaseServices.Surface = pSbd.ConvertToSurface(False, False)
                            pSur.Dispose()
                            pSur = pSurCnv
                            pBlkTblRec.AppendEntity(pSur)
                            pTrs.AddNewlyCreatedDBObject(pSur, True)
                            ' A density of 0 draws no isolines across the surface.
                            pSur.UIsoLineDensity = 0
                            pSur.VIsoLineDensity = 0
                            ' After a successful conversion only the surface remains in the
                            ' drawing.
                            pSbd.Erase()
                            '
                        Catch ex As Exception
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Converting Mesh to Solid !!!", True)
                        End Try
                    End If
                Else
                    'messaggio di errore in caso di triangolazione non riuscita
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Triangulation Failed", True)
                End If
            Else
                'messaggio di errore in caso di numero di punti insufficiente
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Insufficient Number of Points", True)
            End If
            '
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating, Triangulating, Creating, Committing ... ", False)
            ' Commit runs on every path. When points or triangles were lacking, nothing new was
            ' added.
            SupGenSystem.DoEvents()
            '
            ' Stop the transaction
            ' ... e rilasciano gli oggetti.
            pTrs.Commit()
            '
        End Using
        ' Dispose runs after the commit, so the database already holds the committed objects.
        pSbd.Dispose()
        pSur.Dispose()
        '
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating, Triangulating, Creating, Committing ... " & Now.Subtract(pDteBeg).TotalSeconds.ToString("0.0000 Seconds"), True)
        SupGenSystem.DoEvents()
        '
    End Sub
    Public Sub Report()


        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '
        'Selezione Superficie
        Dim pEneOptSur As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbLf & "DS> Select Surface:")
        'Messaggio se si seleziona qualcosa di diverso da una Superficie
        pEneOptSur.SetRejectMessage(vbLf & "DS> Selection Error !")
        'Seleziona Superfici
        pEneOptSur.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Surface), True)
        Dim pEneResSur As Autodesk.AutoCAD.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetEntity(pEneOptSur)
        'Se la selezione è stata annullata, o ci sono stati errori di selezione esce dal programma
        If pEneResSur.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            Exit Sub
        End If

        ' Avviamento transazione
        Using pTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            '
            ' *** Aprendo in lettura
            Dim pSur As Autodesk.AutoCAD.DatabaseServices.Surface = pEneResSur.ObjectId.GetObject(OpenMode.ForRead)
            '
            Dim pTgls As List(Of Triangle) = Surfaces.Triangles(pSur)
            ' The statistics come back as text pairs, ready to fill the grid.
            Dim pVals As Dictionary(Of String, String) = TriangleList.Statistics(pTgls)
            '
            Using pDtg As New DataGridView
                SupExtDataGrid.FillFromDictionary(pDtg, pVals)
                SupExtDataGrid.PromptOutput(pDtg)
            End Using
            '
            ' Stop the transaction
            ' ... e rilasciano gli oggetti.
            pTrs.Commit()
        End Using

    End Sub

End Module
