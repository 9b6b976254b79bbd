' Renders a DataTable as an HTML page, with an optional title and optional header and footer
' key/value tables, then writes it to a temp file and shows it in the embedded browser WebWin.
' Callers hand in content through the Set methods and then call Generate. After loading, any
' change to the font, size, padding, border or number options regenerates the page. The display
' options are restored from stored settings on load and saved back when the handle is destroyed.
' Toolbar buttons pass WebWin, the temp file or the table to print, save, copy, export and open
' actions.
Imports System.Text
Imports System.IO

Public Class CtlDataReport
    ''' <summary>
    ''' Stays True until MainForm_Load has restored every option. The change events raised by those
    ''' assignments therefore skip Generate, which would otherwise run before any data is set.
    ''' </summary>
    Private IsInit As Boolean = True
    Private WrkDat As DataTable
    Private WrkHdr As Dictionary(Of String, String)
    Private WrkHlp As String = ""
    Private WrkFtr As Dictionary(Of String, String)
    Private WrkTit As String = ""
    ''' <summary>
    ''' Generate, the browse button and cleanup all share this path. It ends in the same fixed name
    ''' for every instance, and each Generate overwrites it.
    ''' </summary>
    Private HtmFil As String = Path.GetTempPath + "tempfile.htm"
    ''' <summary>
    ''' The settings are stored under the product name and the section in AppSet.
    ''' </summary>
    Private AppKey As String = My.Application.Info.ProductName
    Private AppSet As String = "AppGenSet"

    ''' <summary>
    ''' WrkDat must be set before this runs, because its columns and rows are read with no null
    ''' check. The title, header and footer are optional.
    ''' </summary>
    Sub Generate()
        ' This format string is applied only to Double columns. Integer and other columns ignore
        ' the decimal and comma options.
        Dim UseFmt As String = FormatStr(CInt(NumDec.Text), UseCom.Checked)
        ' Only the first character of the size text is used. For example, "2 (10 pt)" gives
        ' size='2', so every size entry must begin with a single digit.
        Dim TxtBeg = "<font face='" & HtmFnt.Text & "' size='" & HtmSiz.Text.Substring(0, 1) & "'>"
        Dim TxtEnd = "</font>"
        ' Header and data cells are padded with a non-breaking space on each side.
        Dim HdrBeg = "<th>" & TxtBeg & "&nbsp;"
        Dim HdrEnd = "&nbsp;" & TxtEnd & "</th>"
        Dim ColBeg = "<td>" & TxtBeg & "&nbsp;"
        Dim ColEnd = "&nbsp;" & TxtEnd & "</td>"
        Dim UseStr As New System.Text.StringBuilder(100000)
        UseStr.Append("<html><body>")
        If WrkTit.IsValid Then
            UseStr.Append("<title>" & WrkTit & "</title>")
            UseStr.Append(TxtBeg + "<b>" + WrkTit + "</b>" + TxtEnd + "<br><br>")
        End If
        If WrkHdr IsNot Nothing AndAlso WrkHdr.Count > 0 Then
            ' In VB, CInt(True) is -1, so Math.Abs gives a border of 1 when HtmBrd is checked and
            ' 0 when it is not.
            UseStr.Append("<table style='border-collapse: collapse' border='" & Math.Abs(CInt(HtmBrd.Checked)) & "' bordercolor='#000000' cellpadding='" & HtmPad.Text & "'>")
            For Each UseKvp In WrkHdr
                UseStr.Append("<tr>")
                ' Each key is right-aligned by rewriting the opening td tag, so keys line up
                ' against their values.
                UseStr.Append(ColBeg.Replace("<td>", "<td align='right'>") & UseKvp.Key & ColEnd)
                UseStr.Append(ColBeg & UseKvp.Value & ColEnd)
                UseStr.Append("</tr>")
            Next
            UseStr.Append("</table>")
            UseStr.Append("<br>")
        End If
        UseStr.Append("<table style='border-collapse: collapse' border='" & Math.Abs(CInt(HtmBrd.Checked)) & "' bordercolor='#000000' cellspacing='0' cellpadding='" & HtmPad.Text & "'>")
        Dim ColStr As String
        UseStr.Append("<tr>")
        For ColIdx = 0 To WrkDat.Columns.Count - 1
            ' Spaces in column names become non-breaking spaces, which stops a header from
            ' wrapping inside its cell.
            ColStr = WrkDat.Columns(ColIdx).ColumnName.Replace(" ", "&nbsp;")
            UseStr.Append(HdrBeg & ColStr & HdrEnd)
        Next
        UseStr.Append("</tr>")
        For RowIdx As Integer = 0 To WrkDat.Rows.Count - 1
            UseStr.Append("<tr>")
            For ColIdx = 0 To WrkDat.Columns.Count - 1
                ' DBNull gives an empty cell. Double and Integer columns are right-aligned;
                ' a column of any other type prints its value as plain text.
                If IsDBNull(WrkDat.Rows(RowIdx)(ColIdx)) Then
                    UseStr.Append("<td>&nbsp;</td>")
                ElseIf WrkDat.Columns(ColIdx).DataType Is GetType(Double) Then
                    UseStr.Append(ColBeg.Replace("<td>", "<td align='right'>") + Format(WrkDat.Rows(RowIdx)(ColIdx), UseFmt) + ColEnd)
                ElseIf WrkDat.Columns(ColIdx).DataType Is GetType(Integer) Then
                    UseStr.Append(ColBeg.Replace("<td>", "<td align='right'>") + WrkDat.Rows(RowIdx)(ColIdx).ToString + ColEnd)
                ElseIf WrkDat.Columns(ColIdx).DataType Is GetType(String) Then
                    UseStr.Append(ColBeg & WrkDat.Rows(RowIdx)(ColIdx) & ColEnd)
                Else
                    UseStr.Append(ColBeg & WrkDat.Rows(RowIdx)(ColIdx).ToString & ColEnd)
                End If
            Next
            UseStr.Append("</tr>")
        Next
        UseStr.Append("</table>")
        If WrkFtr IsNot Nothing AndAlso WrkFtr.Count > 0 Then
            UseStr.Append("<br>")
            ' The footer table always has a border of 0, whatever the HtmBrd setting.
            UseStr.Append("<table style='border-collapse: collapse' border='0' bordercolor='#000000' cellpadding='0'>")
            For Each UseKvp In WrkFtr
                UseStr.Append("<tr>")
                UseStr.Append(ColBeg.Replace("<td>", "<td align='right'>") & UseKvp.Key & ColEnd)
                UseStr.Append(ColBeg & UseKvp.Value & ColEnd)
                UseStr.Append("</tr>")
            Next
            UseStr.Append("</table>")
        End If
        UseStr.Append("</body></html>")
        ' The page is written in the system's default encoding and declares no charset. Any
        ' browser or tool that opens HtmFil has to read it with that encoding.
        Using htmstm As StreamWriter = New StreamWriter(HtmFil, False, System.Text.Encoding.Default)
            htmstm.Write(UseStr.ToString)
            htmstm.Close()
        End Using
        ' Messages are pumped with DoEvents until WebWin stops reporting busy. This ensures the
        ' page is loaded before the copy, print and export buttons read from WebWin.
        WebWin.Navigate(HtmFil)
        Do While WebWin.IsBusy
            DoEvents()
        Loop
        DoEvents()
    End Sub

    ''' <summary>
    ''' Saves every display option for the next load and then removes the temp page.
    ''' </summary>
    Private Sub MainForm_HandleDestroyed(sender As Object, e As EventArgs) Handles Me.HandleDestroyed
        RegPutValue(AppKey, AppSet, "HtmBrd", HtmBrd.Checked)
        RegPutValue(AppKey, AppSet, "HtmFnt", HtmFnt.Text)
        RegPutValue(AppKey, AppSet, "HtmPad", HtmPad.Text)
        RegPutValue(AppKey, AppSet, "HtmSiz", HtmSiz.Text)
        RegPutValue(AppKey, AppSet, "NumDec", NumDec.Text)
        RegPutValue(AppKey, AppSet, "UseCom", UseCom.Checked)
        File.Delete(HtmFil)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The font list has to be filled before HtmFnt.Text is restored, so the saved name can
        ' match an item.
        For Each UseFam In System.Drawing.FontFamily.Families
            HtmFnt.Items.Add(UseFam.Name)
        Next
        ' Each value falls back to the given default when nothing has been stored yet.
        HtmBrd.Checked = RegGetValue(AppKey, AppSet, "HtmBrd", False)
        HtmFnt.Text = RegGetValue(AppKey, AppSet, "HtmFnt", "Arial")
        HtmPad.Text = RegGetValue(AppKey, AppSet, "HtmPad", "2")
        HtmSiz.Text = RegGetValue(AppKey, AppSet, "HtmSiz", "2 (10 pt)")
        NumDec.Text = RegGetValue(AppKey, AppSet, "NumDec", "3")
        UseCom.Checked = RegGetValue(AppKey, AppSet, "UseCom", False)
        ' From here on, option changes go through Update_Event and regenerate the page.
        IsInit = False
    End Sub

    ''' <summary>
    ''' The Set methods only store their arguments. Nothing is redrawn until Generate is called, and
    ''' a header or footer set to Nothing or left empty is simply omitted.
    ''' </summary>
    Public Sub SetFooter(ByVal UseDic As Dictionary(Of String, String))
        WrkFtr = UseDic
    End Sub

    Public Sub SetHeader(ByVal UseDic As Dictionary(Of String, String))
        WrkHdr = UseDic
    End Sub

    Public Sub SetHelpTopic(ByVal UseStr As String)
        WrkHlp = UseStr
    End Sub

    Public Sub SetHelpVisible(ByVal UseVis As Boolean)
        TbrHlp.Visible = UseVis
    End Sub

    Public Sub SetData(ByVal UseDat As DataTable)
        WrkDat = UseDat
    End Sub

    Public Sub SetTitle(ByVal UseStr As String)
        WrkTit = UseStr
    End Sub

    ''' <summary>
    ''' Hides or shows the decimal-places and comma controls, which affect only Double columns.
    ''' </summary>
    Public Sub ShowNumerics(ByVal ShoVal As Boolean)
        NumDec.Visible = ShoVal
        UseCom.Visible = ShoVal
    End Sub

    Private Sub TbrBro_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrBro.Click
        ' Opens the file from the last Generate with the default handler for .htm files.
        ' Mono 6.8 finds the desktop's opener (xdg-open) for a document but never starts it, so on Unix
        ' what Mono can't start goes to xdg-open by name.
        Try
            Process.Start(HtmFil)
        Catch ex As System.ComponentModel.Win32Exception When Environment.OSVersion.Platform = PlatformID.Unix
            ' The path is wrapped in quotes so that a temp directory containing spaces reaches
            ' xdg-open as one argument.
            Process.Start("xdg-open", """" & HtmFil & """")
        End Try
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrCpy.Click
        ' This and the other SendTo actions act on WebWin, so they use the page produced by the
        ' last Generate.
        SupExtWebBrowser.SendToClipboard(WebWin)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrExl.Click
        SupExtWebBrowser.SendToExcel(WebWin)
    End Sub

    Private Sub TbrHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrHlp.Click
        ShowHelp(ActEdt, WrkHlp)
    End Sub

    Private Sub TbrPre_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrPre.Click
        WebWin.ShowPrintPreviewDialog()
    End Sub

    Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrPrt.Click
        WebWin.ShowPrintDialog()
    End Sub

    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrSav.Click
        WebWin.ShowSaveAsDialog()
    End Sub

    Private Sub TbrMtx_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrMtx.Click
        SupExtWebBrowser.SendToMtext(WebWin)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrWrd.Click
        SupExtWebBrowser.SendToWord(WebWin)
    End Sub

    Private Sub Update_Event(sender As Object, e As EventArgs) Handles NumDec.SelectedIndexChanged, UseCom.Click, HtmSiz.SelectedIndexChanged, HtmPad.SelectedIndexChanged, HtmFnt.SelectedIndexChanged, HtmBrd.CheckedChanged
        ' Option changes are ignored during load and regenerate the page at any time afterwards.
        If Not IsInit Then Generate()
    End Sub

    Private Sub TbrExp_Click(sender As Object, e As EventArgs) Handles TbrExp.Click
        ' The export works from WrkDat itself rather than from the HTML, so number formatting,
        ' header and footer are not included. Turning off AllowUserToAddRows keeps the grid's
        ' blank new-row line out of the CSV.
        Using datviw As New DataGridView
            datviw.AllowUserToAddRows = False
            GridFromTable(datviw, WrkDat)
            FileSave(datviw, "Comma Separated Ascii (*.csv)")
        End Using
    End Sub

End Class
