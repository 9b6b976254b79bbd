Imports Bricscad.EditorInput
Imports System.Text
Imports System.IO
Imports System.Diagnostics.Process
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Imports Teigha.DatabaseServices
Imports Teigha.Geometry

''' <summary>
''' Settings are read from the registry once, when the module is first used. Each Set method writes
''' the registry and the field, so the next report uses the new value without reading it again.
''' </summary>
Public Module SupExtWebBrowser
  ' WebBrowser Extensions

  'Report Settings
  Dim RepDec As Integer = RegGetValue("ToolPac", "AppGenSet", "RepDec", 3)
  Dim RepCom As Boolean = RegGetValue("ToolPac", "AppGenSet", "RepCom", False)
  Dim RepFnt As String = RegGetValue("ToolPac", "AppGenSet", "RepFnt", "Arial")
  Dim RepPad As Integer = RegGetValue("ToolPac", "AppGenSet", "RepPad", 2)
  Dim RepBdr As Boolean = RegGetValue("ToolPac", "AppGenSet", "RepBdr", False)
  Dim RepSiz As Integer = RegGetValue("ToolPac", "AppGenSet", "RepSiz", 2)
  ''' <summary>
  ''' Every report and SendToBrowser share this one temp file, so each new output overwrites the
  ''' previous one.
  ''' </summary>
  Dim HtmFil As String = Path.GetTempPath & "tempfile.htm"

  <Runpac(), Extension()>
  Public Sub SetReportBorder(WrkWeb As WebBrowser, NewBoo As Boolean)
    '”————————————————————————————————————————————————————————— ReportBorder
    '
    ' Description: Set whether report table has border
    '
    ' Examples:    WrkWeb.SetReportBorder(RepCom)
    '
    ' Returns:     N/A
    '
    '———————————————————————————————————————————————————————— 19.0.2.0
    RegPutValue("ToolPac", "AppGenSet", "RepBdr", NewBoo)
    RepBdr = NewBoo
    '
  End Sub

  <Runpac(), Extension()>
  Public Function ReportBorder(WrkWeb As WebBrowser) As Boolean
    '”———————————————————————————————————————————————————————— ReportBorder
    '
    ' Description: Get whether report table has border
    '
    ' Examples:    WrkWeb.ReportBorder
    '
    ' Returns:     Current setting
    '
    '———————————————————————————————————————————————————————— 19.0.2.0
    Return RepBdr
    '
  End Function

  <Runpac(), Extension()>
  Public Sub SetReportCommas(WrkWeb As WebBrowser, NewBoo As Boolean)
    '”———————————————————————————————————————————————————————— ReportCommas
    '
    ' Description: Set whether report numbers show with commas or space
    '
    ' Examples:    WrkWeb.SetReportCommas(RepCom)
    '
    ' Returns:     N/A
    '
    '———————————————————————————————————————————————————————— 19.0.2.0
    RegPutValue("ToolPac", "AppGenSet", "RepCom", NewBoo)
    RepCom = NewBoo
    '
  End Sub

  <Runpac(), Extension()>
  Public Function ReportCommas(WrkWeb As WebBrowser) As Boolean
    '”———————————————————————————————————————————————————————— ReportCommas
    '
    ' Description: Get whether report numbers show with commas or space
    '
    ' Examples:    WrkWeb.ReportCommas
    '
    ' Returns:     Current setting
    '
    '———————————————————————————————————————————————————————— 19.0.2.0
    Return RepCom
    '
  End Function

  <Runpac(), Extension()>
  Public Sub SetReportDecimals(WrkWeb As WebBrowser, NewInt As Integer)
    '”———————————————————————————————————————————————————— ReportDecimals
    '
    ' Description: Set how many decimals show for report numbers
    '
    ' Examples:    WrkWeb.SetReportDecimals(RepDec)
    '
    ' Returns:     N/A
    '
    '———————————————————————————————————————————————————————— 19.0.2.0
    RegPutValue("ToolPac", "AppGenSet", "RepDec", NewInt)
    RepDec = NewInt
    '
  End Sub

  <Runpac(), Extension()>
  Public Function ReportDecimals(WrkWeb As WebBrowser) As Integer
    '”———————————————————————————————————————————————————— ReportDecimals
    '
    ' Description: Get how many decimals show for report numbers
    '
    ' Examples:    WrkWeb.ReportDecimals
    '
    ' Returns:     Current setting
    '
    '———————————————————————————————————————————————————————— 19.0.2.0
    Return RepDec
    '
  End Function

  <Runpac(), Extension()>
  Public Sub SetReportFont(WrkWeb As WebBrowser, NewStr As String)
    '”—————————————————————————————————————————————————————— ReportFont
    '
    ' Description: Set font applied when writing html to report.
    '
    ' Examples:    WrkWeb.SetReportFont("Arial")
    '
    ' Returns:     N/A
    '
    '———————————————————————————————————————————————————————— 19.0.2.0
    RegPutValue("ToolPac", "AppGenSet", "RepFnt", NewStr)
    RepFnt = NewStr
    '
  End Sub

  <Runpac(), Extension()>
  Public Function ReportFont(WrkWeb As WebBrowser) As String
    '”—————————————————————————————————————————————————————— ReportFont
    '
    ' Description: Get font currently applied when writing html to report.
    '
    ' Examples:    WrkWeb.ReportFont
    '
    ' Returns:     Current setting
    '
    '———————————————————————————————————————————————————————— 19.0.2.0
    Return RepFnt
    '
  End Function

  <Runpac(), Extension()>
  Public Sub ReportGenerate(WrkWeb As WebBrowser, WrkTit As String, WrkHdr As Dictionary(Of String, String), WrkDat As System.Data.DataTable, WrkFtr As Dictionary(Of String, String))
    '”—————————————————————————————————————————————————————— ReportGenerate
    '
    ' Description: Write html for table to report output. Data from data table.
    '
    ' Examples:    WrkWeb.ReportGenerate(WrkTit, WrkHdr, WrkDat, WrkFtr)
    '
    ' Returns:     N/A
    '
    '———————————————————————————————————————————————————————— 19.0.2.0

    If WrkDat IsNot Nothing Then
      Dim DecStr As String = FormatStr(RepDec, RepCom)

      ' Font Style
      Dim sty1 As String = "<font face='" & RepFnt & "' size='" & RepSiz.ToString & "'>"
      Dim sty2 As String = "</font>"
      ' Header Style
      Dim startH As String = "<th>" & sty1 & "&nbsp;"
      Dim endH As String = "&nbsp;" & sty2 & "</th>"
      ' Table Style
      Dim startTD As String = "<td>" & sty1 & "&nbsp;"
      Dim endTD As String = "&nbsp;" & sty2 & "</td>"
      Dim htm As New StringBuilder(100000)

      ' Head
      htm.Append("<html><body>")

      ' The title is written both as the document title and as a bold heading above the tables.
      If SupExtStrings.IsValid(WrkTit) = True Then
        htm.Append("<title>" & System.Net.WebUtility.HtmlEncode(WrkTit) & "</title>")
        htm.Append(sty1 & "<b>" & System.Net.WebUtility.HtmlEncode(WrkTit) & "</b>" & sty2 & "<br><br>")
      End If

      ' Table Head
      If WrkHdr IsNot Nothing Then
        If WrkHdr.Count > 0 Then
          ' CInt(True) is -1 in Visual Basic, so Math.Abs turns the setting into border='1' when
          ' on and border='0' when off.
          htm.Append("<table style='border-collapse: collapse' border='" & Math.Abs(CInt(RepBdr)) & "' bordercolor='#CCCCCC' cellpadding='" & RepPad.ToString & "'>")
          For Each item In WrkHdr
            htm.Append("<tr>")
            ' The plain opening tag is swapped for a right-aligned one. This works only while
            ' startTD begins exactly with "<td>".
            htm.Append(startTD.Replace("<td>", "<td align='right'>") & item.Key & endTD)
            htm.Append(startTD & "<b>" & item.Value & "</b>" & endTD)
            htm.Append("</tr>")
          Next
          htm.Append("</table>")
          htm.Append("<br>")
        End If
      End If

      ' Column Head
      htm.Append("<table style='border-collapse: collapse' border='" & Math.Abs(CInt(RepBdr)) & "' bordercolor='#CCCCCC' cellpadding='" & RepPad.ToString & "'>")
      htm.Append("<tr>")
      Dim col As String
      For col1 = 0 To WrkDat.Columns.Count - 1
        ' Spaces become non-breaking so a column heading never wraps inside its cell.
        col = System.Net.WebUtility.HtmlEncode(WrkDat.Columns(col1).ColumnName).Replace(" ", "&nbsp;")
        htm.Append(startH & col & endH)
      Next
      htm.Append("</tr>")

      ' Data
      For row = 0 To WrkDat.Rows.Count - 1
        htm.Append("<tr>")
        For col2 = 0 To WrkDat.Columns.Count - 1
          ' A null value writes an empty cell with no padding and no font tag.
          If IsDBNull(WrkDat.Rows.Item(row).Item(col2)) Then
            htm.Append("<td></td>")
          ElseIf WrkDat.Columns(col2).DataType Is GetType(Double) Then
            ' Doubles use the format built once from the decimals and commas settings, and are
            ' right-aligned.
            htm.Append(startTD.Replace("<td>", "<td align='right' valign='top'>") & Format(WrkDat.Rows.Item(row).Item(col2), DecStr) & endTD)
          ElseIf WrkDat.Columns(col2).DataType Is GetType(Integer) Then
            htm.Append(startTD.Replace("<td>", "<td align='right' valign='top'>") & WrkDat.Rows.Item(row).Item(col2).ToString & endTD)
          ElseIf WrkDat.Columns(col2).DataType Is GetType(String) Then
            ' Line breaks inside a string cell become <br>. A multi-line cell drops the &nbsp;
            ' padding at both ends so its lines start flush.
            Dim item As String = System.Net.WebUtility.HtmlEncode(WrkDat.Rows.Item(row).Item(col2).ToString).Replace(vbCrLf, "<br>")
            If item.Contains("<br>") Then
              htm.Append(startTD.Replace("&nbsp;", "").Replace("<td>", "<td valign='top'>") & item & endTD.Replace("&nbsp;", ""))
            Else
              htm.Append(startTD.Replace("<td>", "<td valign='top'>") & item & endTD)
            End If
          Else
            htm.Append(startTD.Replace("<td>", "<td valign='top'>") & System.Net.WebUtility.HtmlEncode(WrkDat.Rows.Item(row).Item(col2).ToString) & endTD)
          End If
        Next
        htm.Append("</tr>")
      Next row
      htm.Append("</table>")

      ' Table Foot
      If WrkFtr IsNot Nothing Then
        If WrkFtr.Count > 0 Then
          htm.Append("<br>")
          htm.Append("<table style='border-collapse: collapse' border='" & Math.Abs(CInt(RepBdr)) & "' bordercolor='#CCCCCC' cellpadding='" & RepPad.ToString & "'>")
          For Each item In WrkFtr
            htm.Append("<tr>")
            htm.Append(startTD.Replace("<td>", "<td align='right'>") & item.Key & endTD)
            htm.Append(startTD & item.Value & endTD)
            htm.Append("</tr>")
          Next
          htm.Append("</table>")
        End If
      End If

      ' Finish
      htm.Append("</body></html>")

      ' Ready for output
      Using outFile As New System.IO.StreamWriter(HtmFil, False, System.Text.Encoding.Default)
        outFile.Write(htm.ToString)
        outFile.Close()
      End Using
      ' The file is written in the system default encoding, while SaveAsFile and SendToBrowser
      ' write UTF-8. The loops pump messages until navigation finishes, so callers can read
      ' DocumentText or Document as soon as this returns.
      WrkWeb.Navigate(HtmFil)
      Do While WrkWeb.IsBusy : DoEvents() : Loop
      DoEvents()
    End If
    '
  End Sub

  <Runpac(), Extension()>
  Public Function RichText(WrkWeb As WebBrowser) As String
    '”———————————————————————————————————————————————————————— RichText
    '
    ' Description:   RTF version of WebBrowser contents.
    '
    ' Examples:    WrkWeb.RichText
    '
    ' Returns:     String in RTF format.
    '
    '———————————————————————————————————————————————————————— 19.0.2.0
    Dim wrkHtm As String = WrkWeb.DocumentText
    Dim wrkRtf As String = ""
    Dim wrkCut As String = ""
    Dim StrTag As Integer = 0
    Dim EndTag As Integer = 0
    Dim LastEnd As Integer = 0
    Dim EndRea As Boolean = False
    Dim HtmBit As New Collection
    Dim HtmBts As String = ""
    Do
      StrTag = wrkHtm.IndexOf("<", EndTag)
      If StrTag > -1 Then
        EndTag = wrkHtm.IndexOf(">", StrTag)
        wrkCut = wrkHtm.Substring(StrTag, EndTag - StrTag + 1)
      Else
        EndRea = True
      End If
      ' Text between the previous tag and this one is kept only when the gap is not empty. For
      ' "<b>ab</b>", the first tag ends at 2 and the next starts at 5 and ends at 8. Since 2 + 4 <
      ' 8, Substring(3, 2) yields "ab".
      If LastEnd + wrkCut.Length < EndTag Then
        HtmBts = wrkHtm.Substring(LastEnd + 1, StrTag - LastEnd - 1)
        HtmBit.Add(HtmBts)
      End If
      HtmBit.Add(wrkCut)
      LastEnd = EndTag
    Loop Until EndRea = True

    Dim x As Integer

    Dim StrFnd As Integer
    Dim StrAdd As Integer
    Dim EndAdd As Integer
    Dim TagLst As Collection
    Dim ParLst As Collection
    Dim SubStr As String
    ' Text runs are joined into plain text with <br> as CR. Bold and italic tags record a start
    ' offset and a length in that text, and paragraph tags record where breaks go. All other tags
    ' are dropped.
    If HtmBit.Count > 0 Then
      ' 3.01 Loop through collectionRead and format
      wrkRtf = ""
      TagLst = New Collection
      ParLst = New Collection
      For Each HtmBts In HtmBit
        SubStr = HtmBts
        SubStr = SubStr.Replace("<br>", vbCr)
        If SubStr.StartsWith("<") AndAlso SubStr.EndsWith(">") Then
          Select Case SubStr.ToUpper
            Case "<P>", "</P>"
              StrFnd = wrkRtf.Length
              If StrFnd > 0 Then
                ' The offset is also the key, so a position reached by both </p> and <p> is stored
                ' once.
                If TagLst.Contains(StrFnd) = False Then
                  TagLst.Add(StrFnd, StrFnd)
                End If
              End If
            Case "<B>"
              StrAdd = wrkRtf.Length
            Case "</B>"
              EndAdd = wrkRtf.Length - StrAdd
              ' Each entry is stored as "Bold,start,length" and split back apart when the
              ' formatting is applied.
              ParLst.Add("Bold," & StrAdd.ToString & "," & EndAdd.ToString)
            Case "<I>"
              StrAdd = wrkRtf.Length
            Case "</I>"
              EndAdd = wrkRtf.Length - StrAdd
              ParLst.Add("Italic," & StrAdd.ToString & "," & EndAdd.ToString)
          End Select
        Else
          wrkRtf = wrkRtf & System.Net.WebUtility.HtmlDecode(SubStr)
        End If
      Next HtmBts
      Using rtbBox As New RichTextBox
      With rtbBox
        .SuspendLayout()
        .Text = wrkRtf
        Dim vals() As String
        For Each rtfFrm In ParLst
          vals = rtfFrm.ToString.Split(",")
          .SelectionStart = vals(1)
          .SelectionLength = vals(2)
          SubStr = wrkRtf.Substring(.SelectionStart, .SelectionLength)
          Select Case vals(0)
            Case "Bold"
              Using oFont As New System.Drawing.Font(.Font, FontStyle.Bold)
                .SelectionFont = oFont
              End Using
            Case "Italic"
              Using oFont As New System.Drawing.Font(.Font, FontStyle.Italic)
                .SelectionFont = oFont
              End Using
          End Select
        Next rtfFrm
        ' Breaks are inserted from the last offset back to the first, so each insertion leaves the
        ' earlier offsets valid. Formatting runs first because its offsets refer to the text
        ' before any breaks were added.
        For x = TagLst.Count To 1 Step -1
          .SelectionStart = TagLst(x)
          .SelectionLength = 0
          .SelectedText = vbCrLf & vbCrLf
        Next x
        .ResumeLayout()
        RichText = .Rtf
      End With
      End Using
    End If
    '
  End Function

  <Runpac(), Extension()>
  Public Sub SetReportPadding(WrkWeb As WebBrowser, NewInt As Integer)
    '”————————————————————————————————————————————————————— ReportPadding
    '
    ' Description: Set how many spaces of padding in report output table
    '
    ' Examples:    WrkWeb.SetReportPadding(RepPad)
    '
    ' Returns:     N/A
    '
    '———————————————————————————————————————————————————————— 19.0.2.0
    RegPutValue("ToolPac", "AppGenSet", "RepPad", NewInt)
    RepPad = NewInt
    '
  End Sub

  <Runpac(), Extension()>
  Public Function ReportPadding(WrkWeb As WebBrowser) As Integer
    '”————————————————————————————————————————————————————— ReportPadding
    '
    ' Description: Get how many spaces of padding in report output table
    '
    ' Examples:    WrkWeb.ReportPadding
    '
    ' Returns:     Current setting
    '
    '———————————————————————————————————————————————————————— 19.0.2.0
    Return RepPad
    '
  End Function

  <Runpac(), Extension()>
  Public Sub SetReportSize(WrkWeb As WebBrowser, NewInt As Integer)
    '”——————————————————————————————————————————————————————— ReportSize
    '
    ' Description: Set font size used for report output
    '
    ' Examples:    WrkWeb.SetReportSize(RepSiz)
    '
    ' Returns:     N/A
    '
    '———————————————————————————————————————————————————————— 19.0.2.0
    RegPutValue("ToolPac", "AppGenSet", "RepSiz", NewInt)
    RepSiz = NewInt
    '
  End Sub

  <Runpac(), Extension()>
  Public Function ReportSize(WrkWeb As WebBrowser) As Integer
    '”——————————————————————————————————————————————————————— ReportSize
    '
    ' Description: Get font size used for report output
    '
    ' Examples:    WrkWeb.ReportSize
    '
    ' Returns:     Current setting
    '
    '———————————————————————————————————————————————————————— 19.0.2.0
    Return RepSiz
    '
  End Function

  <Runpac(), Extension()>
  Public Sub SaveAsFile(WrkWeb As WebBrowser, FilNam As String)
    '”——————————————————————————————————————————————————————— SaveAsFile
    '
    ' Description: Save html in document to file.
    '
    ' Examples:    wrkWeb.SaveAsFile(FilNam)
    '
    ' Returns:     N/A
    '
    '———————————————————————————————————————————————————————— 19.0.2.0
    If SupExtStrings.IsValid(WrkWeb.DocumentText) = True Then
      Dim htm As String = WrkWeb.DocumentText
      File.WriteAllText(FilNam, htm, System.Text.Encoding.UTF8)
    Else
      ' An empty document writes no file; it only beeps.
      Beep()
    End If
    '
  End Sub

  <Runpac(), Extension()>
  Public Sub SendToBrowser(WrkWeb As WebBrowser)
    '”————————————————————————————————————————————————————— SendToBrowser
    '
    ' Description: Save html in document to temp file and open in current browser
    '
    ' Examples:    WrkWeb.SendToBrowser()
    '
    ' Returns:     N/A
    '
    '———————————————————————————————————————————————————————— 19.0.2.0

    If SupExtStrings.IsValid(WrkWeb.DocumentText) = True Then
      Dim htm As String = WrkWeb.DocumentText
      ' This writes to the same temp file as ReportGenerate, then opens it with the program
      ' associated with .htm files.
      File.WriteAllText(HtmFil, htm, System.Text.Encoding.UTF8)
      Start(HtmFil)
    Else
      Beep()
    End If
    '
  End Sub

  <Runpac(), Extension()>
  Public Sub SendToClipboard(WrkWeb As WebBrowser)
    '”——————————————————————————————————————————————————— SendToClipboard
    '
    ' Description: Move contents of WebBrowser to clipboard
    '
    ' Examples:    WrkWeb.SendToClipboard
    '
    ' Returns:     N/A
    '
    '———————————————————————————————————————————————————————— 19.0.2.0

    If SupExtStrings.IsValid(WrkWeb.DocumentText) = True Then
      ' The clipboard gets the page's text as shown rather than raw markup: a line a row, a tab
      ' between cells, which Excel pastes as cells (Mono's Document lacks ExecCommand).
      Clipboard.SetText(TextString(WrkWeb))
    Else
      Beep()
    End If
    '
  End Sub

  <Runpac(), Extension()>
  Public Sub SendToExcel(WrkWeb As WebBrowser)
    '”——————————————————————————————————————————————————————— SendToExcel
    '
    ' Description: Paste contents of WebBrowser clipboard to Excel
    '
    ' Examples:    WrkWeb.SendToExcel
    '
    ' Returns:     N/A
    '
    '———————————————————————————————————————————————————————— 19.0.2.0
    Dim oApp As Object = Nothing

    If SupExtStrings.IsValid(WrkWeb.DocumentText) = True Then
      ' This replaces whatever is on the clipboard.
      SendToClipboard(WrkWeb)

      Try
        ' GetObject attaches to a running instance and throws when there is none. The Catch then
        ' starts a visible one with a new workbook. With a running instance, the paste goes into
        ' whatever sheet is active.
        oApp = GetObject(, "Excel.Application")
      Catch ex As Exception
        oApp = CreateObject("Excel.Application", "")
        oApp.Application.Visible = True
        oApp.Workbooks.Add()
      Finally
        If oApp IsNot Nothing Then
          oApp.ActiveSheet.Paste()
          oApp.Selection.Columns.AutoFit()
        End If
        ' Releasing the object and forcing collection drop this process's references, so the
        ' spreadsheet process can close once the user exits it.
        If oApp IsNot Nothing Then Marshal.ReleaseComObject(oApp)
        oApp = Nothing
        DoEvents()
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
      End Try
    Else
      Beep()
    End If
    '
  End Sub

  <Runpac(), Extension()>
  Public Sub SendToMtext(WrkWeb As WebBrowser)
    '”——————————————————————————————————————————————————————— SendToMText
    '
    ' Description: Copy html from web browser to Mtext in model space
    '
    ' Examples:    webControl.SendToMtext
    '
    ' Returns:     N/A
    '
    '———————————————————————————————————————————————————————— 19.0.2.0

    If SupExtStrings.IsValid(WrkWeb.DocumentText) = True Then

      ' If windows in view then hide while selecting corner
      Dim thisFrm As Windows.Forms.Form = Nothing
      ' The host form is hidden and disabled while the user picks a point in the drawing. It is
      ' restored whether or not a point was picked.
      If WrkWeb.Parent IsNot Nothing Then
        thisFrm = WrkWeb.FindForm
        thisFrm.Hide()
        thisFrm.Enabled = False
      End If

      ' Get upper left corner for text
      Dim uprLeft As New PromptPointOptions(vbCrLf & "DS> Pick Upper Left Corner:")
      Dim getLeft As PromptPointResult = ActEdt.GetPoint(uprLeft)
      ' Cancel or any other non-OK status skips the insert but still restores the form.
      If getLeft.Status = PromptStatus.OK Then
        ' Get corners
        Dim ptn1 As Point3d = getLeft.Value

        ' Text to MText
        Dim db As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Using trans As Transaction = db.TransactionManager.StartTransaction()
          Dim bt As BlockTable = DirectCast(db.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
          ' The text goes into whichever space is current.
          Dim btr As BlockTableRecord = DirectCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
          Using myMtxt As New MText
            myMtxt.SetDatabaseDefaults(db)
            myMtxt.Location = ptn1
            myMtxt.Attachment = AttachmentPoint.TopLeft
            ' A width of 0 leaves the text unwrapped, so each line keeps its own length.
            myMtxt.Width = 0
            ' MText uses \P as its paragraph break, so the CRLFs from InnerText are converted.
            myMtxt.Contents = TextString(WrkWeb).Replace(vbCrLf, "\P")
            btr.AppendEntity(myMtxt)
            trans.AddNewlyCreatedDBObject(myMtxt, True)
            ' After measuring, the width is set 5 percent over the text, so an actual width of 40
            ' becomes 42.
            myMtxt.Width = myMtxt.ActualWidth * 1.05
          End Using
          trans.Commit()
        End Using
      End If
      If WrkWeb.Parent IsNot Nothing Then
        thisFrm.Enabled = True
        thisFrm.Show()
      End If
    Else
      Beep()
    End If
    '
  End Sub

  <Runpac(), Extension()>
  Public Sub SendToWord(WrkWeb As WebBrowser)
    '”———————————————————————————————————————————————————————— SendToWord
    '
    ' Description: Paste contents of WebBrowser clipboard to Word
    '
    ' Examples:    WrkWeb.SendToWord
    '
    ' Returns:     N/A
    '
    '———————————————————————————————————————————————————————— 19.0.2.0

    Dim oApp As Object = Nothing

    If SupExtStrings.IsValid(WrkWeb.DocumentText) = True Then
      SendToClipboard(WrkWeb)
      Try
        oApp = GetObject(, "Word.Application")
      Catch ex As Exception
        oApp = CreateObject("Word.Application", "")
        oApp.Application.Visible = True
        oApp.Documents.Add()
      Finally
        If oApp IsNot Nothing Then
          ' Direction 1 collapses the selection to its start, so the paste inserts rather than
          ' replacing selected text.
          oApp.Selection.Collapse(Direction:=1)
          oApp.Selection.Paste()
        End If
        ' Releases the reference for the same reason as in SendToExcel.
        If oApp IsNot Nothing Then Marshal.ReleaseComObject(oApp)
        oApp = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
      End Try
    Else
      Beep()
    End If
    '
  End Sub

  <Runpac(), Extension()>
  Public Function TextString(WrkWeb As WebBrowser) As String
    '”———————————————————————————————————————————————————————— TextString
    '
    ' Description:  Take contents of WebBrowser and return as string
    '               one line = one blank carriage return between.
    '
    ' Examples:    Dim dataStr As String = WebCtrl.TextString
    '
    ' Returns:     String with text from webCtrl
    '
    '———————————————————————————————————————————————————————— 19.0.2.0

    TextString = WrkWeb.Document.Body.InnerText

    '
  End Function

  <Runpac(), Extension()>
  Public Function WebHeader(TitTxt As String, Optional FntNam As String = "Arial", Optional FntSiz As Integer = 10) As String
    '”———————————————————————————————————————————————————————— WebHeader
    '
    ' Description: Set up html code for the start of a web page for report.
    '              Custom font name and point size available.
    '
    ' Examples:    Dim htmTxt As String = wrkRpt.WebHeader("Sample Report")
    '              htmTxt = wrkRpt.WebHeader("Sample Report", "Times", 12)
    '
    '              WebPreview(htmTxt, thisFrm)
    '
    ' Returns:     String containing html headers for web form
    '
    '———————————————————————————————————————————————————————— 19.0.2.0

    Dim htmTxt As String = "<html>"
    ' An empty title leaves out the head element.
    If TitTxt.Length > 0 Then
      htmTxt = htmTxt & "<head><title>" & TitTxt & "</title></head>"
    End If
    ' Size here is in points, unlike the report size setting, which is an HTML font size.
    htmTxt = htmTxt & "<body 'align='center' style='font-family: " & FntNam & "; font-size: " & FntSiz.ToString & "pt;'>"
    ' This div stays open and is closed by WebFooter, so the two must be used together.
    htmTxt = htmTxt & "<div align='center'>"
    Return htmTxt
    '
  End Function

  <Runpac()>
  Public Function WebFooter() As String
    '”———————————————————————————————————————————————————————— WebFooter
    '
    ' Description: Close potentially open div tag and append end of page html tags.
    '
    ' Examples:    Dim htmTxt As String = wrkRpt.WebFooter()
    '
    ' Returns:     String containing html footer for web form
    '
    '———————————————————————————————————————————————————————— 19.0.2.0
    Return "</div></body></html>"
    '
  End Function

  <Runpac(), Extension()>
  Public Sub WebPreview(HtmTxt As String, FrmObj As Windows.Forms.Form)
    '”——————————————————————————————————————————————————————— WebPreview
    '
    ' Description: Show report using standard print preview dialog.
    '
    ' Examples:    WebPreview(htmTxt, thisFrm)
    '
    ' Returns:     N/A
    '
    '———————————————————————————————————————————————————————— 19.0.2.0

    Using WebCtrl As New Windows.Forms.WebBrowser
      ' The control is parented to the form to give it a host window. Loading through DocumentText
      ' finishes asynchronously, so messages are pumped until IsBusy clears and a few more times
      ' before the dialog opens. Using disposes the control after the dialog closes.
      WebCtrl.Parent = FrmObj
      WebCtrl.SuspendLayout()
      WebCtrl.DocumentText = HtmTxt
      Do While WebCtrl.IsBusy = True : DoEvents() : Loop
      WebCtrl.ResumeLayout()
      Do While WebCtrl.IsBusy = True : DoEvents() : Loop
      For x As Integer = 1 To 3
        DoEvents()
      Next
      WebCtrl.ShowPrintPreviewDialog()
    End Using
    '
  End Sub

  <Runpac(), Extension()>
  Public Sub WebPrint(HtmTxt As String, FrmObj As Windows.Forms.Form)
    '”———————————————————————————————————————————————————————— WebPrint
    '
    ' Description: Show report using standard print dialog.
    '
    ' Examples:    WebPrint(htmTxt, thisFrm)
    '
    ' Returns:     N/A
    '
    '———————————————————————————————————————————————————————— 19.0.2.0

    Using WebCtrl As New Windows.Forms.WebBrowser
      ' The load sequence is the same as WebPreview, so the print dialog opens only after the
      ' document has loaded.
      WebCtrl.Parent = FrmObj
      WebCtrl.SuspendLayout()
      WebCtrl.DocumentText = HtmTxt
      Do While WebCtrl.IsBusy = True : DoEvents() : Loop
      WebCtrl.ResumeLayout()
      Do While WebCtrl.IsBusy = True : DoEvents() : Loop
      For x As Integer = 1 To 3
        DoEvents()
      Next
      WebCtrl.ShowPrintDialog()
    End Using
    '
  End Sub

End Module
