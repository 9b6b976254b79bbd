' Pastes drawing summary properties from clipboard text into the active drawing, with one checkbox
' per property. On load the form restores the checkbox states from the registry and keeps the
' clipboard text, enabling Accept only when that text starts with the "ClipVers" marker. Accept
' parses the kept text line by line into a summary-info builder and writes the result back in a
' transaction. Closing the form saves the checkbox states for next time.
Imports System.Environment
Imports System.Windows.Forms
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Class DwgPropsPaste

    ''' <summary>
    ''' Clipboard text captured once in MainForm_Load; Accept_Click parses this copy, not the live
    ''' clipboard.
    ''' </summary>
    Private ClpStr As String = ""
    ''' <summary>
    ''' Used both as the registry value group for checkbox states and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "DwgPrpClp"
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click

        Dim DocDbs As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Using TxNow As Transaction = DocDbs.TransactionManager.StartTransaction
            Dim StrArr() As String
            Dim StrTxt As String
            Dim StrDiv() As String
            Dim SumInf = New DatabaseSummaryInfoBuilder(DocDbs.SummaryInfo)

            ' Each line has the form Key¦Value, e.g. "Title¦Site Plan" gives StrDiv(0) = "Title"
            ' and StrDiv(1) = "Site Plan"; lines whose key matches no checked property, such as
            ' the marker line, are skipped.
            For Each StrTxt In ClpStr.Split(Environment.NewLine)
                ' Strips leftover CR/LF so the key comparisons below match exactly.
                StrTxt = StrTxt.Replace(vbLf, "").Replace(vbCr, "")
                StrDiv = StrTxt.Split("¦")
                If PstAut.Checked And StrDiv(0) = "Author" Then SumInf.Author = StrDiv(1)
                If PstCom.Checked And StrDiv(0) = "Comments" Then SumInf.Comments = StrDiv(1)
                If PstHlb.Checked And StrDiv(0) = "HyperlinkBase" Then SumInf.HyperlinkBase = StrDiv(1)
                If PstKey.Checked And StrDiv(0) = "Keywords" Then SumInf.Keywords = StrDiv(1)
                If PstLsb.Checked And StrDiv(0) = "LastSavedBy" Then SumInf.LastSavedBy = StrDiv(1)
                If PstRev.Checked And StrDiv(0) = "RevisionNumber" Then SumInf.RevisionNumber = StrDiv(1)
                If PstSub.Checked And StrDiv(0) = "Subject" Then SumInf.Subject = StrDiv(1)
                If PstTit.Checked And StrDiv(0) = "Title" Then SumInf.Title = StrDiv(1)
                If PstCus.Checked And StrDiv(0) = "Custom" Then
                    ' A custom value holds its own Name|Value pair, e.g. "Custom¦Scale|1:100"
                    ' gives name "Scale" and value "1:100".
                    StrArr = StrDiv(1).Split("|")
                    Dim CusTab As System.Collections.IDictionary = SumInf.CustomPropertyTable
                    ' An existing custom property is overwritten and a new one is added; custom
                    ' properties not named on the clipboard keep their current values.
                    If CusTab.Contains(StrArr(0)) Then
                        CusTab.Item(StrArr(0)) = StrArr(1)
                    Else
                        CusTab.Add(StrArr(0), StrArr(1))
                    End If
                End If
            Next
            ' The builder works on a copy, so the edits take effect only once its result is
            ' assigned back to the database.
            DocDbs.SummaryInfo = SumInf.ToDatabaseSummaryInfo()
            TxNow.Commit()
        End Using
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub Help_Click(sender As System.Object, e As System.EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PstAut", PstAut.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PstCom", PstCom.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PstCus", PstCus.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PstHlb", PstHlb.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PstKey", PstKey.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PstLsb", PstLsb.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PstRev", PstRev.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PstSub", PstSub.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PstTit", PstTit.Checked)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub


    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Every checkbox defaults to checked on first use except LastSavedBy.
        PstAut.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PstAut", True)
        PstCom.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PstCom", True)
        PstCus.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PstCus", True)
        PstHlb.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PstHlb", True)
        PstKey.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PstKey", True)
        PstLsb.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PstLsb", False)
        PstRev.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PstRev", True)
        PstSub.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PstSub", True)
        PstTit.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PstTit", True)

        If Clipboard.ContainsText Then
            ClpStr = Clipboard.GetText
            ' The "ClipVers" prefix marks text produced for this paste; any other clipboard text
            ' never enables Accept.
            If ClpStr.StartsWith("ClipVers") Then
                Accept.Enabled = True
            End If
        End If
        ' Lets the form see Escape in MainForm_KeyDown even while a child control has focus.
        Me.KeyPreview = True
    End Sub
End Class
