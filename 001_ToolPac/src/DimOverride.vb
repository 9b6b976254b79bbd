' A form that replaces the text of picked dimensions with text assembled from five boxes. The pick
' button hides the form, prompts for dimensions only, and stores their ids. Accept then rewrites
' every stored dimension in one transaction and closes. The box contents are saved to the registry
' on every close and restored on load.
Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices

Public Class DimOverride
    ''' <summary>
    ''' Holds the ids from the latest successful pick. Accept does nothing until it has at least
    ''' one.
    ''' </summary>
    Private OidCol As New List(Of ObjectId)
    Private ObjKey As String = "DimOvrAdd"
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If oidcol.Count > 0 Then
            Dim Doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            Dim Dbs As Database = Doc.Database
            ' After a pick the form is shown again modeless, so the drawing is locked here.
            Using Doc.LockDocument()
            With Dbs
                Using Trn As Transaction = .TransactionManager.StartTransaction
                    For Each dimobjid As ObjectId In oidcol
                        Using objectref As Dimension = DirectCast(Trn.GetObject(dimobjid, OpenMode.ForWrite), Dimension)
                            Dim txt As String = ""
                            ' Line breaks in the boxes become the \P paragraph code. Top text gets
                            ' a trailing \P so it sits on its own line. For example, top "A",
                            ' centre "<>" and right " mm" with the other boxes empty gives "A\P<>
                            ' mm".
                            If TopTxt.Text.IsValid Then txt &= TopTxt.Text.Replace(vbCrLf, "\P") & "\P"
                            txt &= LftTxt.Text & CenTxt.Text & RgtTxt.Text
                            If BotTxt.Text.IsValid Then txt &= "\P" & BotTxt.Text.Replace(vbCrLf, "\P")
                            objectref.DimensionText = Txt
                        End Using
                    Next
                    ' There is a single commit after the loop, so all the dimensions change
                    ' together. If an error occurs first, the transaction is disposed uncommitted
                    ' and no dimension changes.
                    Trn.Commit()
                End Using
            End With
            End Using
            Close()
        Else
            MsgBox("No Objects Selected !", vbExclamation, Me.Text)
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click
        Me.Hide()
        Dim dxfs(0) As TypedValue
        ' Group code 0 filters by entity type, so only DIMENSION entities can be selected.
        dxfs.SetValue(New TypedValue(0, "DIMENSION"), 0)
        Dim Flt As SelectionFilter = New SelectionFilter(dxfs)
        Dim Doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim Edt As Editor = Doc.Editor
        Dim Res As PromptSelectionResult = Edt.GetSelection(Flt)
        If Res.Status = PromptStatus.OK Then
            ' A new pick replaces the list. A cancelled or failed prompt keeps the previous
            ' selection.
            OidCol = New List(Of ObjectId)(Res.Value.GetObjectIds)
        End If
        ObjRes.Text = "(" & Format(OidCol.Count, "") & ") Objects Selected"
        Accept.Enabled = OidCol.Count > 0
        Me.Show()
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' This also runs on Cancel, so edits persist even when nothing is applied.
        Call SupExtRegistry.RegPutValue("ToolPac", ObjKey, "TopTxt", TopTxt.Text)
        Call SupExtRegistry.RegPutValue("ToolPac", ObjKey, "LftTxt", LftTxt.Text)
        Call SupExtRegistry.RegPutValue("ToolPac", ObjKey, "CenTxt", CenTxt.Text)
        Call SupExtRegistry.RegPutValue("ToolPac", ObjKey, "RgtTxt", RgtTxt.Text)
        Call SupExtRegistry.RegPutValue("ToolPac", ObjKey, "BotTxt", BotTxt.Text)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        TopTxt.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "TopTxt", ""))
        LftTxt.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "LftTxt", ""))
        ' The centre box defaults to "<>", which dimension text shows as the measured value.
        CenTxt.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "CenTxt", "<>"))
        RgtTxt.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "RgtTxt", ""))
        BotTxt.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "BotTxt", ""))
    End Sub
End Class
