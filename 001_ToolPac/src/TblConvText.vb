' Turns a selection in the drawing into a table by way of a grid. The pick button hides the form
' and asks for either text and mtext directly, or the lines and lightweight polylines around them.
' SupExtText.Array2Table then builds the shared grid field from the picked IDs. Accept works only
' once a grid exists: it tags that grid with the title text, passes it to
' SupExtDataGrid.SendToTable and closes the form.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.EditorInput
Imports Bricscad.ApplicationServices

Public Class TblConvText

    ''' <summary>
    ''' Grid built by the last successful pick; it stays Nothing until one succeeds, and Accept
    ''' depends on it being set.
    ''' </summary>
    Private WrkGrd As DataGridView = Nothing
    Private ObjKey As String = "TblCnvTxt"

    Private Sub Accept_Click(sender As Object, _
                             e As EventArgs) Handles Accept.Click

        WrkGrd.Tag = TblTit.Text
        SupExtDataGrid.SendToTable(WrkGrd)

        WrkGrd = Nothing
        Me.Close()

    End Sub

    Private Sub Help_Click(sender As Object, _
                           e As EventArgs) Handles Help.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub


    Private Sub MainForm_Load(sender As Object,
                              e As EventArgs) Handles MyBase.Load
        ' Kept off so Accept cannot run before a grid has been built.
        Accept.Enabled = False
    End Sub


    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click

        ' Hidden so the user can pick in the drawing; it is shown again at the end whether or not
        ' the selection succeeded.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        Dim LnrMod As Boolean = False
        If MthFre.Checked Then
            Dim SelFltFre As New List(Of TypedValue)
            SelFltFre.Add(New TypedValue(DxfCode.Start, "TEXT,MTEXT"))
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select a Rectangular Array of Text/Mtext ...", True)
            Dim SelFltTarget As New SelectionFilter(SelFltFre.ToArray)
            Dim SelObjRes As PromptSelectionResult
            SelObjRes = SupExtEditor.ActEdt.GetSelection(SelFltTarget)
            If SelObjRes.Status = PromptStatus.OK Then
                Using Tsc As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    ' False picks the direct text mode of Array2Table; the linear branch passes
                    ' True.
                    WrkGrd = SupExtText.Array2Table(New List(Of ObjectId)(SelObjRes.Value.GetObjectIds), False)
                    Tsc.Commit()
                End Using
            End If
        Else
            Dim SelFltLnr As New List(Of TypedValue)
            SelFltLnr.Add(New TypedValue(DxfCode.Start, "LINE,LWPOLYLINE"))
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Linear Objects Surrounding Text/Mtext ...", True)
            Dim SelFltTarget As New SelectionFilter(SelFltLnr.ToArray)
            Dim SelObjRes As PromptSelectionResult
            SelObjRes = SupExtEditor.ActEdt.GetSelection(SelFltTarget)
            If SelObjRes.Status = PromptStatus.OK Then
                Using Tsc As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    WrkGrd = SupExtText.Array2Table(New List(Of ObjectId)(SelObjRes.Value.GetObjectIds), True)
                    Tsc.Commit()
                End Using
            End If
        End If

        ' A cancelled pick leaves WrkGrd unchanged, so the label and button still reflect any
        ' earlier grid.
        If WrkGrd IsNot Nothing Then
            ObjRes.Text = "(" & (WrkGrd.RowCount + 1) & ") Rows x (" & (WrkGrd.ColumnCount + 1) & ") Columns Selected"
            Accept.Enabled = True
        End If

        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

    End Sub

End Class
