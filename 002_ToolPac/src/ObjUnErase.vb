''' <summary>
''' Lists the erased entities in the active drawing's layout blocks and lets the user restore chosen
''' ones. The scan fills the grid with one checked row per erased entity and keeps its handle in
''' column 1. The restore step reads each checked handle back, reopens the entity in a new
''' transaction, unerases it, can move it to a target layer, and removes its row. The grid carries
''' the state between the two steps, so a scan must run before a restore.
''' </summary>
Public Class ObjUnErase
    Dim ObjKey As String = "ObjUndDel"

    Private Sub ClrAll_Click(sender As System.Object, e As System.EventArgs) Handles ClrAll.Click
        For I As Short = 0 To ResGrd.RowCount - 1 : ResGrd.Item(0, I).Value = False : Next
    End Sub

    Private Sub ObjScn_Click(sender As System.Object, e As System.EventArgs) Handles ObjScn.Click
        ResGrd.Rows.Clear()
        ' DoEvents lets the wait cursor show before the scan starts.
        Cursor = Cursors.WaitCursor : DoEvents()

        Dim CurDb As Teigha.DatabaseServices.Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' Nothing is changed here, so the transaction is never committed.
        Using AcTrans As Teigha.DatabaseServices.Transaction = CurDb.TransactionManager.StartTransaction
            Using AcBlkTbl As Teigha.DatabaseServices.BlockTable = CurDb.BlockTableId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
                For Each AcBlkBjId As Teigha.DatabaseServices.ObjectId In AcBlkTbl
                    Using AcBlkTblRec As Teigha.DatabaseServices.BlockTableRecord = AcTrans.GetObject(AcBlkBjId, Teigha.DatabaseServices.OpenMode.ForRead)
                        ' Only layout blocks (model and paper space) are scanned, so erased
                        ' entities inside block definitions are not listed.
                        If AcBlkTblRec.IsLayout Then
                            Dim LayOutNme As String = CType(AcTrans.GetObject(AcBlkTblRec.LayoutId, Teigha.DatabaseServices.OpenMode.ForRead), Teigha.DatabaseServices.Layout).LayoutName
                            ' IncludingErased also yields erased ids, and the True argument below
                            ' is needed to open those ids.
                            For Each ObjId As Teigha.DatabaseServices.ObjectId In AcBlkTblRec.IncludingErased
                                Dim AcEnt As Teigha.DatabaseServices.Entity = AcTrans.GetObject(ObjId, Teigha.DatabaseServices.OpenMode.ForRead, True)
                                With AcEnt
                                    If .IsErased Then
                                        Dim CurTyp As String = .GetType.Name
                                        ' The handle is kept as a Long so the restore step can
                                        ' rebuild a Handle from column 1.
                                        Dim CurHan As Long = .Handle.Value.ToString
                                        Dim CurLay As String = .Layer
                                        Dim CurClr As String = .Color.ColorNameForDisplay
                                        Dim CurBnd As String = ""
                                        ' Some entities have no valid extents and throw here, so
                                        ' their bounds cell stays empty.
                                        Try
                                            CurBnd = .GeometricExtents.MinPoint.ToString + " " + .GeometricExtents.MaxPoint.ToString
                                        Catch ex As Exception
                                        End Try
                                        ' The column order must match the indexes the restore step
                                        ' reads: 0 is the checkbox and 1 is the handle.
                                        ResGrd.Rows.Add(True, CurHan, CurTyp, LayOutNme, CurLay, CurClr, CurBnd)
                                    End If
                                End With
                            Next
                        End If
                    End Using
                Next
            End Using
        End Using
        Cursor = Cursors.Default : DoEvents()

        If ResGrd.RowCount = 0 Then MsgBox("No Erased Object Found", MsgBoxStyle.Exclamation, Text)
    End Sub

    Private Sub ObjUne_Click(sender As System.Object, e As System.EventArgs) Handles ObjUne.Click
        Cursor = Cursors.WaitCursor : DoEvents()
        ' "<ObjectLayer>" keeps each entity on its own layer; any other name is passed to
        ' LayerCheckAddX before entities are moved onto it.
        If ResLay.Text <> "<ObjectLayer>" Then LayerCheckAddX(ResLay.Text)

        Dim CurDb As Teigha.DatabaseServices.Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using AcTrans As Teigha.DatabaseServices.Transaction = CurDb.TransactionManager.StartTransaction
            ResGrd.SuspendLayout()
            ' The loop runs from the last row up, so RemoveAt does not shift rows that are still
            ' to be visited.
            For I As Short = ResGrd.RowCount - 1 To 0 Step -1
                If ResGrd.Item(0, I).Value = True Then
                    Dim CurHan As Long = ResGrd.Item(1, I).Value
                    Try
                        Dim CurObjId As Teigha.DatabaseServices.ObjectId = CurDb.GetObjectId(False, New Teigha.DatabaseServices.Handle(CurHan), 0)
                        Dim CurEnt As Teigha.DatabaseServices.Entity = AcTrans.GetObject(CurObjId, Teigha.DatabaseServices.OpenMode.ForRead, True)
                        ' The entity was opened for read with erased objects allowed, and
                        ' Erase(False) needs write access.
                        CurEnt.UpgradeOpen()
                        CurEnt.Erase(False)
                        If ResLay.Text <> "<ObjectLayer>" Then CurEnt.Layer = ResLay.Text
                        ResGrd.Rows.RemoveAt(I)
                    Catch ex As Exception
                        ' A failed row stays in the grid in red, and the loop goes on with the
                        ' other rows.
                        For C As Short = 0 To ResGrd.ColumnCount - 1 : ResGrd.Item(C, I).Style.ForeColor = Color.Red : Next
                    End Try
                End If
            Next
            ResGrd.ResumeLayout()
            ' All restored entities are committed together in one transaction.
            AcTrans.Commit()
        End Using
        Redraw(ActEdt(), Nothing, 1)

        Cursor = Cursors.Default : DoEvents()
    End Sub

    Private Sub SelAll_Click(sender As System.Object, e As System.EventArgs) Handles SelAll.Click
        For I As Short = 0 To ResGrd.RowCount - 1 : ResGrd.Item(0, I).Value = True : Next
    End Sub

    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
