' A form that lists each explicit colour used by the drawing's entities and the layers those
' entities sit on. On load, it fetches a selection of entity handles with a key type of 0 and the
' pattern "*". It opens each entity read-only in one transaction and maps its colour display name
' to a comma-separated list of distinct layer names. The form then fills PrcGrd with one row per
' colour. Each button hands that grid to a SupExtDataGrid routine for copying, a drawing table,
' Excel, Word, a file or the browser.
Imports Teigha.DatabaseServices
Imports BrMgd = Bricscad.ApplicationServices
Imports BrDbMgd = Teigha.DatabaseServices
Imports BrGe = Teigha.Geometry
Public Class InqColorsUsed

    Private Sub ClpCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClpCpy.Click
        SupExtDataGrid.Copy(PrcGrd)
    End Sub

    Private Sub DrwTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrwTbl.Click
        SupExtDataGrid.SendToTable(PrcGrd)
    End Sub

    Private Sub ExpExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExpExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub

    Private Sub ExpWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExpWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub

    Private Sub FilSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSav.Click
        SupExtDataGrid.SendToFile(PrcGrd)
    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "colused.htm")

    End Sub

    Private Sub Print_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Print.Click

        SupExtDataGrid.SendToBrowser(PrcGrd)

    End Sub

    Private Sub ColorsUsed_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The form is shown before the scan so that it is on screen while the progress bar runs.
        Me.Show()

        Dim KeyTyp(0) As Short
        Dim SeaStr(0) As String
        Dim EntLst As List(Of Long)

        KeyTyp(0) = 0
        SeaStr(0) = "*"
        EntLst = New List(Of Long)
        EntLst = AcdApp.GetSelectSetX(KeyTyp, SeaStr, "", Nothing)
        If EntLst.Count > 0 Then
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating Objects", EntLst.Count)
            Dim ClrNam As String
            Dim CurDb As BrDbMgd.Database
            Dim ClrLst As New Dictionary(Of String, String)
            Dim LayNam As String
            Dim CurLyr As String
            CurDb = BrMgd.Application.DocumentManager.MdiActiveDocument.Database
            Using tr As BrDbMgd.Transaction = CurDb.TransactionManager.StartTransaction
                ' Progress is bumped once per handle, matching the count given to ProgressInit.
                For Each lngID As Long In EntLst
                    Dim EntObj As BrDbMgd.Entity
                    Dim ObjId As BrDbMgd.ObjectId
                    ' Each stored long is wrapped as a Handle to look up its ObjectId, with False
                    ' so that no ID is created for a missing handle.
                    ObjId = CurDb.GetObjectId(False, New Handle(lngID), 0)
                    EntObj = CType(tr.GetObject(ObjId, BrDbMgd.OpenMode.ForRead), BrDbMgd.Entity)
                    ClrNam = EntObj.Color.ColorNameForDisplay
                    LayNam = EntObj.Layer.ToString
                    ' Upper-casing makes the ByLayer check ignore case, so only colours set on the
                    ' entity itself are recorded.
                    If ClrNam.ToUpper <> "BYLAYER" Then
                        If Not ClrLst.ContainsKey(ClrNam) Then
                            ClrLst.Add(ClrNam, LayNam)
                        Else
                            CurLyr = ClrLst.Item(ClrNam)
                            ' Both sides are wrapped in commas so only whole names match. For
                            ' example, layer "A" is not found in "AB,C", because ",AB,C," does not
                            ' contain ",A,".
                            If Not ("," & CurLyr & ",").Contains("," & LayNam & ",") Then
                                CurLyr = CurLyr & "," & LayNam
                                ClrLst.Item(ClrNam) = CurLyr
                            End If
                        End If
                    End If
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next lngID
            End Using
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            ' One row is added per distinct colour, in the dictionary's enumeration order, holding
            ' the colour and its layer list.
            For Each ClrLyrPar As KeyValuePair(Of String, String) In ClrLst
                PrcGrd.Rows.Add(ClrLyrPar.Key, ClrLyrPar.Value)
            Next
        End If

    End Sub
End Class
