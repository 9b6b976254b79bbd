Imports Teigha.DatabaseServices
Imports IntelliCAD.ApplicationServices.Core.Application

Public Class DwgPropsPaste

    ''' <summary>
    ''' Clipboard text captured once in MainForm_Load and parsed by Accept_Click; it stays empty
    ''' when the clipboard holds no text.
    ''' </summary>
    Dim ClpStr As String = ""
    ''' <summary>
    ''' Used both as the registry subkey under "ToolPac" for the checkbox states and as the help
    ''' topic passed to ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "DwgPrpClp"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        Dim CurDb As Database = DocumentManager.MdiActiveDocument.Database
        ' Fields are applied only for lines whose name matches a checked box, so one clipboard
        ' payload can be pasted in part.
        Using tr As Transaction = CurDb.TransactionManager.StartTransaction()
            ' The builder starts from the drawing's current summary info, so unchecked or absent
            ' fields keep their existing values.
            Dim SumInfo As New DatabaseSummaryInfoBuilder(CurDb.SummaryInfo)
            ' CChar keeps only the first character of Environment.NewLine, so on Windows lines
            ' split at CR and each following line starts with LF, which the Replace calls below
            ' remove; "Title¦Plan A" CR LF "Author¦X" gives "Title¦Plan A" and LF "Author¦X",
            ' which becomes "Author¦X".
            Dim LinStrs() As String = ClpStr.Split(CChar(Environment.NewLine))
            For Each LinStr As String In LinStrs
                ' Each line is a field name and value separated by "¦"; a blank line gives one
                ' element that matches no name, so index 1 is never read for it.
                Dim FldsStr() As String = LinStr.Replace(Chr(10), "").Replace(Chr(13), "").Split("¦"c)
                If PstAut.Checked AndAlso FldsStr(0) = "Author" Then SumInfo.Author = FldsStr(1)
                If PstCom.Checked AndAlso FldsStr(0) = "Comments" Then SumInfo.Comments = FldsStr(1)
                If PstHlb.Checked AndAlso FldsStr(0) = "HyperlinkBase" Then SumInfo.HyperlinkBase = FldsStr(1)
                If PstKey.Checked AndAlso FldsStr(0) = "Keywords" Then SumInfo.Keywords = FldsStr(1)
                If PstLsb.Checked AndAlso FldsStr(0) = "LastSavedBy" Then SumInfo.LastSavedBy = FldsStr(1)
                If PstRev.Checked AndAlso FldsStr(0) = "RevisionNumber" Then SumInfo.RevisionNumber = FldsStr(1)
                If PstSub.Checked AndAlso FldsStr(0) = "Subject" Then SumInfo.Subject = FldsStr(1)
                If PstTit.Checked AndAlso FldsStr(0) = "Title" Then SumInfo.Title = FldsStr(1)
                ' A Custom value holds its own key and value split by "|"; an existing key is
                ' overwritten, a new one is added.
                If PstCus.Checked AndAlso FldsStr(0) = "Custom" Then
                    Dim CusStrs() As String = FldsStr(1).Split("|"c)
                    Dim CusTab As System.Collections.IDictionary = SumInfo.CustomPropertyTable
                    If CusTab.Contains(CusStrs(0)) Then
                        CusTab.Item(CusStrs(0)) = CusStrs(1)
                    Else
                        CusTab.Add(CusStrs(0), CusStrs(1))
                    End If
                End If
            Next
            ' Changes on the builder reach the drawing only when the rebuilt summary info is
            ' assigned back here.
            CurDb.SummaryInfo = SumInfo.ToDatabaseSummaryInfo
            tr.Commit()
        End Using

        ' Closing raises FormClosing, which saves the checkbox states.
        Me.Close()

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

    ''' <summary>
    ''' Runs for every close path (Accept, Cancel, Escape), storing each checkbox so the next
    ''' MainForm_Load restores it.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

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

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    ''' <summary>
    ''' Every checkbox defaults to checked except LastSavedBy when no stored value exists.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        PstAut.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PstAut", True))
        PstCom.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PstCom", True))
        PstCus.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PstCus", True))
        PstHlb.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PstHlb", True))
        PstKey.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PstKey", True))
        PstLsb.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PstLsb", False))
        PstRev.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PstRev", True))
        PstSub.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PstSub", True))
        PstTit.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PstTit", True))

        If Clipboard.ContainsText() Then
            ClpStr = Clipboard.GetText()
            ' Accept is enabled here only when the clipboard text starts with "ClipVers".
            If ClpStr.StartsWith("ClipVers") Then Accept.Enabled = True
        End If

        ' Lets the form see Escape in MainForm_KeyDown even when a child control has focus.
        Me.KeyPreview = True

    End Sub

End Class
