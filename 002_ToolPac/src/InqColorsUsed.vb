' On load, the form reads the display color name and layer of every entity the selection returns,
' inside one read-only transaction. It builds a map from each color other than BYLAYER to a
' comma-joined list of the distinct layers it occurs on, then fills the grid from that map. The
' button handlers hand the same grid to shared export helpers. A progress meter starts with the
' selection count, is bumped once per entity and is stopped after the transaction closes.
Option Strict Off
Option Explicit On

Imports Teigha.DatabaseServices
Imports IntelliCAD.ApplicationServices.Core.Application

Public Class InqColorsUsed
    Private Sub ClpCpy_Click(sender As Object, e As EventArgs) Handles ClpCpy.Click
        SupExtDataGrid.Copy(PrcGrd)
    End Sub

    Private Sub DrwTbl_Click(sender As Object, e As EventArgs) Handles DrwTbl.Click
        SupExtDataGrid.SendToTable(PrcGrd)
    End Sub
    Private Sub ExpExl_Click(sender As Object, e As EventArgs) Handles ExpExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub
    Private Sub ExpWrd_Click(sender As Object, e As EventArgs) Handles ExpWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub
    Private Sub FilSav_Click(sender As Object, e As EventArgs) Handles FilSav.Click
        SupExtDataGrid.SendToFile(PrcGrd)
    End Sub
    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "colused.htm")
    End Sub
    Private Sub Print_Click(sender As Object, e As EventArgs) Handles Print.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub
    Private Sub ColorsUsed_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Show()
        ' The filter pairs DXF group code 0 (entity type) with the wildcard "*", so no entity type
        ' is excluded.
        Dim gTyp(0) As Int16
        Dim gVal(0) As String
        gTyp(0) = 0
        gVal(0) = "*"
        Dim IDArray As New List(Of Long)
        IDArray = AcdApp.GetSelectSetX(gTyp, gVal, "", Nothing)
        ' An empty selection leaves the grid empty and never starts the progress meter.
        If IDArray.Count > 0 Then
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating Objects", IDArray.Count)
            Dim mUsed As New Dictionary(Of String, String)
            Dim mDb As Database = DocumentManager.MdiActiveDocument.Database
            Using tn As Transaction = mDb.TransactionManager.StartTransaction
                For Each iD As Long In IDArray
                    Dim oId As ObjectId = mDb.GetObjectId(
                                                False,
                                                New Handle(iD),
                                                0
                                                )
                    Dim acObj As Entity = tn.GetObject(oId, OpenMode.ForRead)
                    Dim acCol As String = acObj.Color.ColorNameForDisplay
                    Dim acLyr As String = acObj.Layer.ToString
                    ' The comparison ignores case, so entities whose color displays as BYLAYER
                    ' never reach the map.
                    If acCol.ToUpper <> "BYLAYER" Then
                        If Not mUsed.ContainsKey(acCol) Then
                            mUsed.Add(acCol, acLyr)
                        Else
                            Dim aclyrs As String = mUsed(acCol)
                            ' Splitting matches whole layer names, not substrings. For example,
                            ' RED first seen on "0" and then on "Walls" becomes "0,Walls", and a
                            ' further RED entity on "0" changes nothing.
                            If Not aclyrs.Split(","c).Contains(acLyr) Then
                                aclyrs += "," & acLyr
                                mUsed(acCol) = aclyrs
                            End If
                        End If
                    End If
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next
            End Using
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            ' Each distinct color gives one row, with the color name in the first column and its
            ' layer list in the second.
            For Each kvp As KeyValuePair(Of String, String) In mUsed
                PrcGrd.Rows.Add(kvp.Key, kvp.Value)
            Next
        End If
    End Sub
End Class
