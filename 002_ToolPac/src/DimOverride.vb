' A form that rewrites the displayed text of dimension entities picked in the drawing. The
' selection button hides the form, prompts for dimensions only, and stores their ids in OidCol.
' Accept builds one text string from the five boxes and writes it to every stored dimension in a
' single transaction, under a document lock. The box contents are loaded from the registry when
' the form loads and saved back when it closes, both under ObjKey.
Imports Teigha.DatabaseServices
Imports IntelliCAD.EditorInput
Imports AcaApp = IntelliCAD.ApplicationServices.Core.Application

Public Class DimOverride
    ' 
    '  Object Collections
    '
    Private OidCol As New List(Of ObjectId)
    '
    '  Form Key
    '
    Private ObjKey As String = "DimOvrAdd"
    '
    '  Accept button clicked event
    '
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' Accept is also disabled after a selection that yields no ids, so this message is a
        ' fallback.
        If OidCol.Count > 0 Then
            '
            '  Start the transaction
            '
            Using AcaApp.DocumentManager.MdiActiveDocument.LockDocument()
            ' The lock wraps the whole transaction, so it is released only after the commit.
            Using tr As Transaction = AcaApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                '
                '  For each object id
                '
                For Each Oid As ObjectId In OidCol
                    '
                    '  Open the dimension entity
                    '
                    Using DimEnt As Dimension = CType(tr.GetObject(Oid, OpenMode.ForWrite), Dimension)
                        '
                        '  Compose new dimension text
                        '
                        Dim DimTxt As String = ""
                        ' Each line typed in the top box becomes its own paragraph through \P, and
                        ' the trailing \P puts the middle line below them. For example, top "A"
                        ' newline "B", centre "<>", right " mm" and bottom "C" give "A\PB\P<>
                        ' mm\PC".
                        If Not TopTxt.Text.IsValid Then
                        Else
                            DimTxt &= TopTxt.Text.Replace(ControlChars.NewLine, "\P") & "\P"
                        End If
                        ' The three boxes are joined with no separator, and their own line breaks
                        ' are not converted.
                        DimTxt &= LftTxt.Text + CenTxt.Text + RgtTxt.Text
                        If Not BotTxt.Text.IsValid Then
                        Else
                            DimTxt &= "\P" & BotTxt.Text.Replace(ControlChars.NewLine, "\P")
                        End If
                        '
                        '   Set Dimension Text
                        '
                        DimEnt.DimensionText = DimTxt
                    End Using
                Next
                ' The single commit applies every dimension's change together.
                tr.Commit()
            End Using
            End Using
            ' Closing the form raises FormClosing, which saves the box values.
            Me.Close()
        Else
            MsgBox("No Objects Selected !", vbExclamation, Me.Text)
        End If
    End Sub
    '
    '  Cancel button clicked event
    '
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    '
    '  Selection button clicked event
    '
    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click
        ' The form is hidden so the user can pick in the drawing.
        Me.Hide()
        Dim FilDxf(0) As TypedValue
        ' The filter matches the DXF entity type DIMENSION, so the later cast to Dimension holds.
        FilDxf.SetValue(New TypedValue(DxfCode.Start, "DIMENSION"), 0)
        Dim Filter As New SelectionFilter(FilDxf)
        Dim PmtSsRes As PromptSelectionResult = AcaApp.DocumentManager.MdiActiveDocument.Editor.GetSelection(Filter)
        If PmtSsRes.Status = PromptStatus.OK Then
            ' The list is replaced only on OK, so a cancelled prompt keeps the earlier selection.
            OidCol = New List(Of ObjectId)(PmtSsRes.Value.GetObjectIds())
        End If
        ObjRes.Text = "(" & Format(OidCol.Count, "") & ") Objects Selected"
        Accept.Enabled = (OidCol.Count > 0)
        ' The form is shown again whether or not the prompt succeeded.
        MyBase.Show()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    '
    '  Form closing event
    '
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        '
        '  Save Registry Values
        '
        RegPutValue("ToolPac", ObjKey, "TopTxt", TopTxt.Text)
        RegPutValue("ToolPac", ObjKey, "LftTxt", LftTxt.Text)
        RegPutValue("ToolPac", ObjKey, "CenTxt", CenTxt.Text)
        RegPutValue("ToolPac", ObjKey, "RgtTxt", RgtTxt.Text)
        RegPutValue("ToolPac", ObjKey, "BotTxt", BotTxt.Text)
    End Sub
    '
    '  Form load event
    '
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        '
        '  Load Registry Values
        '
        TopTxt.Text = RegGetValue("ToolPac", ObjKey, "TopTxt", "")
        LftTxt.Text = RegGetValue("ToolPac", ObjKey, "LftTxt", "")
        ' A new centre box defaults to "<>", the dimension's measured value.
        CenTxt.Text = RegGetValue("ToolPac", ObjKey, "CenTxt", "<>")
        RgtTxt.Text = RegGetValue("ToolPac", ObjKey, "RgtTxt", "")
        BotTxt.Text = RegGetValue("ToolPac", ObjKey, "BotTxt", "")
    End Sub
End Class
