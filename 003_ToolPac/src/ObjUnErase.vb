' Lists the erased entities of the active drawing in a grid and restores the ones ticked there. A
' scan walks each layout's block table record, including erased entries, and adds one pre-ticked
' row per erased entity, with its handle in column 1. Restoring reads those handles back, reopens
' each entity in one transaction, un-erases it and can move it to a chosen layer. A scan must run
' before a restore, and the select and clear buttons only toggle tick column 0, which the restore
' reads.
Option Strict Off
Option Explicit On
Imports System
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Public Class ObjUnErase
    Dim ObjKey As String = "ObjUndDel" 'used to look-up function-specific help 
    Private Sub ClrAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClrAll.Click
        Dim I As Short
        For I = 0 To ResGrd.RowCount - 1
            ResGrd(0, I).Value = False
        Next
    End Sub
    Private Sub ObjUne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjUne.Click
        Dim DwgHnd As Long, DbEntId As ObjectId, DbObj As Entity, J As Short, I As Short
        Cursor = Cursors.WaitCursor
        DoEvents()
        ' "<ObjectLayer>" means each entity keeps its own layer; any other text goes to
        ' LayerCheckAddX before the transaction and is later assigned as the layer of each
        ' restored entity.
        If ResLay.Text <> "<ObjectLayer>" Then LayerCheckAddX(ResLay.Text)
        With Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using tr As Transaction = .TransactionManager.StartTransaction()
                ResGrd.SuspendLayout()
                ' Rows are walked from the bottom so that RemoveAt on a restored row leaves the
                ' indices of unvisited rows unchanged; for example, with 3 rows, removing row 2
                ' leaves rows 1 and 0 where they were.
                For I = ResGrd.RowCount - 1 To 0 Step -1
                    If ResGrd(0, I).Value = True Then
                        DwgHnd = ResGrd(1, I).Value
                        Try
                            ' With False, no id is created for an unknown handle, so that case
                            ' throws, and the Catch paints the row red and keeps it in the grid.
                            DbEntId = .GetObjectId(False, New Handle(DwgHnd), 0)
                            ' True allows an erased object to be opened; it is then upgraded to
                            ' write mode because Erase(False) reverses the erase.
                            DbObj = tr.GetObject(DbEntId, OpenMode.ForRead, True)
                            DbObj.UpgradeOpen()
                            DbObj.Erase(False)
                            If ResLay.Text <> "<ObjectLayer>" Then DbObj.Layer = ResLay.Text
                            ResGrd.Rows.RemoveAt(I)
                        Catch ex As System.Exception
                            For J = 0 To ResGrd.ColumnCount - 1
                                ResGrd(J, I).Style.ForeColor = Color.Red
                            Next J
                        End Try
                    End If
                Next I
                ResGrd.ResumeLayout()
                ' A single commit covers every restore and layer change; disposing the transaction
                ' without it would abort them.
                tr.Commit()
            End Using
        End With
        Redraw(ActEdt, Nothing, 1)
        Cursor = Cursors.Default
        DoEvents()
    End Sub
    Private Sub SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelAll.Click
        Dim I As Short
        For I = 0 To ResGrd.RowCount - 1
            ResGrd(0, I).Value = True
        Next
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub ObjScn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjScn.Click
        Dim DwgHnd As Long, FrtObj As Entity, Klay As String, Clr As String
        Dim ObjTyp As String, Bnds As String
        Dim Lyt As String
        ' Clearing first means the grid shows only the erased set found by this scan.
        ResGrd.Rows.Clear()
        Cursor = Windows.Forms.Cursors.WaitCursor
        DoEvents()
        With Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using tr As Transaction = .TransactionManager.StartTransaction()
                Using Blk As BlockTable = .BlockTableId.GetObject(OpenMode.ForRead)
                    For Each BtrId As ObjectId In Blk 'every layout
                        Using btr As BlockTableRecord = tr.GetObject(BtrId, OpenMode.ForRead)
                            If btr.IsLayout Then 'every entity
                                Dim Los As Layout = tr.GetObject(btr.LayoutId, OpenMode.ForRead)
                                Lyt = Los.LayoutName()
                                ' IncludingErased also yields erased ids, which plain enumeration
                                ' skips; IsErased then keeps only the erased ones.
                                For Each ObjId As ObjectId In btr.IncludingErased()
                                    FrtObj = tr.GetObject(ObjId, OpenMode.ForRead, True)
                                    If FrtObj.IsErased Then
                                        ObjTyp = FrtObj.GetType().Name
                                        DwgHnd = FrtObj.Handle.Value.ToString()
                                        Klay = FrtObj.Layer
                                        Clr = FrtObj.Color.ColorNameForDisplay
                                        ' GeometricExtents can throw for entities without
                                        ' computable extents; such a row gets an empty bounds
                                        ' column instead of stopping the scan.
                                        Try
                                            Bnds = FrtObj.GeometricExtents.MinPoint.ToString() & " " & FrtObj.GeometricExtents.MaxPoint.ToString()
                                        Catch ex As System.Exception
                                            Bnds = ""
                                        End Try
                                        ResGrd.Rows.Add(True, DwgHnd, ObjTyp, Lyt, Klay, Clr, Bnds)
                                    End If
                                Next
                            End If
                        End Using
                    Next
                End Using
            End Using
        End With
        Cursor = Windows.Forms.Cursors.Default
        DoEvents()
        ' An empty grid after the scan means no layout held an erased entity.
        If ResGrd.RowCount = 0 Then MsgBox("No Erased Object Found", vbExclamation, Me.Text)
    End Sub
End Class
