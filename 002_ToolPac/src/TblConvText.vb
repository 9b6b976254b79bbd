' A dialog that turns text picked in the drawing into a titled table. ObjSel_Click hides the form,
' prompts for text, or for line boundaries around text, and builds the grid WrkGrd through
' Array2Table. Accept_Click stamps the title on that grid, passes it to SendToTable and closes.
' Accept stays disabled until a pick has produced a grid.
Imports Teigha.DatabaseServices
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.DatabaseServices
Imports IntelliCAD.EditorInput
Public Class TblConvText
    Private WrkGrd As DataGridView = Nothing
    Private ObjKey As String = "TblCnvTxt"
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' SendToTable receives the title through the grid's Tag.
        WrkGrd.Tag = TblTit.Text
        Call SendToTable(WrkGrd)
        WrkGrd = Nothing
        Call Me.Close()
    End Sub
    Private Sub Help_Click(sender As System.Object, e As System.EventArgs) Handles Help.Click
        Call ShowHelp(ActEdt(), ObjKey)
    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Keeps Accept_Click from running while WrkGrd is still Nothing.
        Accept.Enabled = False
    End Sub
    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click
        ' The form is hidden so the user can pick in the drawing; every path reaches FormShow at
        ' the end.
        Call FormHide(ActEdt(), Me, False)
        If MthFre.Checked Then
            Dim Filter As New List(Of TypedValue)
            Filter.Add(New TypedValue(DxfCode.Start, "TEXT,MTEXT"))
            Call EchoString(ActEdt(), "DS> Select a Rectangular Array of Text/Mtext ...", True)
            Dim QrySetID As SelectionFilter = New SelectionFilter(Filter.ToArray)
            Dim QrySet As PromptSelectionResult = ActEdt().GetSelection(QrySetID)
            If QrySet.Status = PromptStatus.OK Then
                ' Array2Table runs inside this open transaction, which is committed afterwards.
                Using Tn As Transaction = ActDbs().TransactionManager.StartTransaction()
                    WrkGrd = Array2Table(New List(Of ObjectId)(QrySet.Value.GetObjectIds()), False)
                    Tn.Commit()
                End Using
            End If
        Else
            Dim Filter As New List(Of TypedValue)
            Filter.Add(New TypedValue(DxfCode.Start, "LINE,LWPOLYLINE"))
            Call EchoString(ActEdt(), "DS> Select Linear Objects Surrounding Text/Mtext ...", True)
            Dim QrySetID As SelectionFilter = New SelectionFilter(Filter.ToArray)
            Dim QrySet As PromptSelectionResult = ActEdt().GetSelection(QrySetID)
            If QrySet.Status = PromptStatus.OK Then
                Using Tn As Transaction = ActDbs().TransactionManager.StartTransaction()
                    ' The same conversion as the free-text branch, with the flag set to True.
                    WrkGrd = Array2Table(New List(Of ObjectId)(QrySet.Value.GetObjectIds()), True)
                    Tn.Commit()
                End Using
            End If
        End If
        ' A cancelled prompt leaves WrkGrd unchanged, so a grid from an earlier pick keeps Accept
        ' enabled.
        If WrkGrd IsNot Nothing Then
            ' The label adds one to each count: a grid with 2 rows and 3 columns shows "(3) Rows x
            ' (4) Columns".
            ObjRes.Text = "(" & WrkGrd.RowCount + 1 & ") Rows x (" & WrkGrd.ColumnCount + 1 & ") Columns Selected"
            Accept.Enabled = True
        End If
        Call FormShow(ActEdt(), Me, False)
    End Sub
End Class
