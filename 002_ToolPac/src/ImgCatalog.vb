''' <summary>
''' Builds an HTML catalog of the image files listed in PrcLst and shows it in the WebWin browser
''' control, from which it can be printed, previewed or saved. Each row can hold a thumbnail, the
''' file name, size, date, time, pixel dimensions and bit depth. PrcGen runs ReportBuild, which
''' reads every listed file into ImgDic, and then ReportShow, which writes the HTML to TmpHtm and
''' navigates WebWin to it. Column and font changes rerun only ReportShow over the stored ImgDic.
''' Control settings are restored from the registry on Load and saved on close, and unless RetBmp is
''' checked, the thumbnail PNGs and the HTML file are deleted.
''' </summary>
Public Class ImgCatalog
  ''' <summary>
  ''' Stays empty until Load sets it, so ReportShow must not run before Load has finished.
  ''' </summary>
  Private TmpHtm As String = ""
  ''' <summary>
  ''' True until Load has restored the control values, so the font handlers, which fire while Load
  ''' assigns FntNam and FntSiz, do not render a report too early.
  ''' </summary>
  Private IsInit As Boolean = True
  ''' <summary>
  ''' Keyed by the full path of each listed file, so a file added twice gets only one row; rows
  ''' follow the dictionary's enumeration order.
  ''' </summary>
  Private ImgDic As New Dictionary(Of String, ImgInf)
  ''' <summary>
  ''' Registry subkey for this form's settings, and also the help topic key passed to ShowHelp.
  ''' </summary>
  Private ObjKey As String = "ImgCatGen"
  '------------------------------------------------
  Private Structure ImgInf
    Dim PngFil As String
    Dim ShoNam As String
    Dim FilSiz As String
    Dim FilDat As String
    Dim FilTim As String
    Dim WidHgt As String
    Dim BitDep As String
  End Structure
  '----------------------------------------------------
  Private Sub FntNam_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FntNam.SelectedIndexChanged
    '..Exit during initialization 
    If IsInit Then Exit Sub
    Call ReportShow()
  End Sub
  '----------------------------------------------------
  Private Sub FntSiz_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FntSiz.SelectedIndexChanged
    '..Exit during initialization
    If IsInit Then Exit Sub
    Call ReportShow()
  End Sub
  '----------------------------------------------------
  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    ' ShoBit is stored under the value name "ShoVer", and Load reads that same name, so the two
    ' names must change together.
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PreWid", PreWid.Text)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "FntNam", FntNam.Text)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "FntSiz", FntSiz.Text)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoBmp", ShoBmp.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoVer", ShoBit.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoSiz", ShoSiz.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoDat", ShoDat.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoTim", ShoTim.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "RetBmp", RetBmp.Checked)
    ' This is the same cleanup as PngPurge, plus the report file; when RetBmp is checked, the
    ' thumbnails and the HTML stay on disk.
    If Not RetBmp.Checked Then
      System.IO.File.Delete(TmpHtm)
      For Each par As KeyValuePair(Of String, ImgInf) In ImgDic
        If SupExtStrings.IsValid(par.Value.PngFil) Then
          System.IO.File.Delete(par.Value.PngFil)
        End If
      Next
    End If
  End Sub
  '----------------------------------------------------
  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    ' The font list is filled before FntNam.Text is restored, so the saved font name can match an
    ' item.
    For Each TypFnt As FontFamily In FontFamily.Families
      FntNam.Items.Add(TypFnt.Name)
    Next
    ' When nothing is stored yet, the default is the panel's current width, which leaves the
    ' splitter where the designer put it.
    SplCon.SplitterDistance = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
    PreWid.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PreWid", "180")
    FntNam.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "FntNam", "Arial")
    ' ReportShow uses only the first character of this text as the HTML font size, so the default
    ' "2 (10 pt)" gives size 2.
    FntSiz.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "FntSiz", "2 (10 pt)")
    ShoBmp.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoBmp", True)
    ShoBit.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoVer", True)
    ShoSiz.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoSiz", True)
    ShoDat.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoDat", True)
    ShoTim.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoTim", True)
    RetBmp.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "RetBmp", False)
    ' The file name is fixed, so each report overwrites the previous one.
    TmpHtm = System.IO.Path.GetTempPath & "tempfile.htm"
    ' Cleared only after every control has been restored, which enables the font handlers from
    ' here on.
    IsInit = False
  End Sub
  '----------------------------------------------------
  Private Sub MnuClk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoBit.Click, ShoDat.Click, _
                                                                                       ShoTim.Click, ShoDim.Click, _
                                                                                       ShoBmp.Click, ShoSiz.Click
    ' Thumbnail PNGs are written only by ReportBuild, so the data is rebuilt while previews are
    ' on; the other toggles only change which stored columns ReportShow writes.
    If ShoBmp.Checked Then Call ReportBuild()
    Call ReportShow()
  End Sub
  '----------------------------------------------------
  ' Add Picture Files
  '----------------------------------------------------
  Private Sub PrcAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcAdd.Click
    Dim LocOpt As New System.Windows.Forms.OpenFileDialog
    LocOpt.Filter = "All Supported Formats|*.bmp;*.emf;*.gif;*.ico;*.jpg;*.png;*.tif;*.wmf|" & _
                    "Windows Bitmap (*.bmp)|*.bmp|Enhanced Metafile (*.emf)|*.emf|CompuServe Gif (*.gif)|*.gif|" & _
                    "Windows Icon (*.ico)|*.ico|Joint Photographic Experts Group (*.jpg)|*.jpg|Portable Network Graphics (*.png)|*.png|" & _
                    "Tagged Image File (*.tif)|*.tif|Windows Metafile (*.wmf)|*.wmf"
    LocOpt.Title = "Select Image File"
    LocOpt.Multiselect = True
    If LocOpt.ShowDialog = Windows.Forms.DialogResult.OK Then
      ' Selected files are appended to the list without any duplicate check; ImgDic later drops
      ' repeats.
      For Each TmpStr As String In LocOpt.FileNames
        PrcLst.Items.Add(TmpStr)
      Next
    End If
  End Sub
  '----------------------------------------------------
  Private Sub PrcGen_Click(sender As System.Object, e As System.EventArgs) Handles PrcGen.Click
    ' The purge runs before Clear, while the old PNG paths are still known; ReportBuild repeats
    ' both steps, and by then it finds an empty dictionary.
    Call PngPurge()
    ImgDic.Clear()
    Call ReportBuild()
    Call ReportShow()
  End Sub
  '----------------------------------------------------
  Private Sub PngPurge()
    ' With retention on, the old PNGs stay on disk and their paths are simply dropped when ImgDic
    ' is cleared.
    If RetBmp.Checked Then Exit Sub
    For Each par As KeyValuePair(Of String, ImgInf) In ImgDic
      If SupExtStrings.IsValid(par.Value.PngFil) Then
        System.IO.File.Delete(par.Value.PngFil)
      End If
    Next
  End Sub
  '----------------------------------------------------
  ' Clear the List
  '----------------------------------------------------
  Private Sub PrcNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcNew.Click
    ' Only the list is cleared; ImgDic and the shown report keep their entries until the next
    ' rebuild.
    PrcLst.Items.Clear()
  End Sub
  '-----------------------------------------------
  ' Fill the Image Structure
  '-----------------------------------------------
  Private Sub ReportBuild()
    Call PngPurge()
    ImgDic.Clear()
    Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Generating: ", PrcLst.Items.Count)
    For Each document As String In PrcLst.Items
      Dim TmpPic As New ImgInf
      ' PreWid is parsed again for every file, and CInt throws if the text is not numeric.
      Dim TmpWid As Integer = CInt(PreWid.Text)
      Dim TmpImg As Image = Image.FromFile(document)
      If ShoBmp.Checked Then
        ' Height keeps the aspect ratio; for example, with width 180 an 800x600 image gives
        ' 180*600/800 = 135.
        Dim TmpHgt As Integer = CInt(TmpWid * TmpImg.Height / TmpImg.Width)
        Dim TmpBmp As Bitmap = TmpImg.GetThumbnailImage(TmpWid, TmpHgt, Nothing, IntPtr.Zero)
        ' The thumbnail goes to the temp folder, named from SupExtDateTime.DateTimeKey.
        TmpPic.PngFil = System.IO.Path.GetTempPath & SupExtDateTime.DateTimeKey(Nothing) & ".png"
        TmpBmp.Save(TmpPic.PngFil, Imaging.ImageFormat.Png)
        TmpBmp.Dispose()
      End If
      TmpPic.ShoNam = System.IO.Path.GetFileName(document)
      ' Bytes are divided by 1024 and formatted with grouping and no decimals; for example,
      ' 1,536,000 bytes gives "1,500KB", and a 300-byte file gives "0KB".
      TmpPic.FilSiz = Microsoft.VisualBasic.Format(Microsoft.VisualBasic.FileLen(document) / 1024, "###,###,##0") & "KB"
      ' Date and time are taken in the current culture's short date and long time formats.
      Dim TmpDtm As DateTime = Microsoft.VisualBasic.FileDateTime(document)
      TmpPic.FilDat = TmpDtm.ToShortDateString
      TmpPic.FilTim = TmpDtm.ToLongTimeString
      TmpPic.WidHgt = TmpImg.Width.ToString & "x" & TmpImg.Height.ToString
      ' The PixelFormat name is matched by substring in this order; for example, Format32bppArgb
      ' contains "32bpp" and gives "32bit", Format8bppIndexed gives "8bit", and a name with none
      ' of these tokens gives "?bit".
      Dim TmpBit As String = TmpImg.PixelFormat.ToString
      If TmpBit.Contains("1bpp") Then
        TmpPic.BitDep &= "1bit"
      ElseIf TmpBit.Contains("Format4bpp") Then
        TmpPic.BitDep &= "4bit"
      ElseIf TmpBit.Contains("Format8bpp") Then
        TmpPic.BitDep &= "8bit"
      ElseIf TmpBit.Contains("16bpp") Then
        TmpPic.BitDep &= "16bit"
      ElseIf TmpBit.Contains("24bpp") Then
        TmpPic.BitDep &= "24bit"
      ElseIf TmpBit.Contains("48bpp") Then
        TmpPic.BitDep &= "48bit"
      ElseIf TmpBit.Contains("32bpp") Then
        TmpPic.BitDep &= "32bit"
      ElseIf TmpBit.Contains("64bpp") Then
        TmpPic.BitDep &= "64bit"
      Else
        TmpPic.BitDep &= "?bit"
      End If
      ' Disposing the image releases the lock that Image.FromFile holds on the source file.
      TmpImg.Dispose()
      ' A repeated path in PrcLst is read again but not added a second time.
      If Not ImgDic.ContainsKey(document) Then ImgDic.Add(document, TmpPic)
      Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
    Next
    Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
  End Sub
  '----------------------------------------------------
  Private Sub ReportShow()
    ' The font tag is reused in every header and cell, so a font change restyles the whole report.
    Dim TmpLab As String = "<font face='" & FntNam.Text & "' size='" & FntSiz.Text.Substring(0, 1) & "'>"
    Dim TmpLfb As String = "</font>"
    Dim TmpLft As String = "<th>" & TmpLab & "&nbsp;"
    Dim TmpRhb As String = "&nbsp;" & TmpLfb & "</th>"
    Dim TmpMfc As String = "<td align='center'>&nbsp;<img border='0' src='"
    Dim TmpMfb As String = "'>&nbsp;</td>"
    Dim TmpRgc As String = "<td align='right' valign='top'>" & TmpLab & "&nbsp;"
    Dim TmpLfc As String = "<td valign='top'>" & TmpLab & "&nbsp;"
    Dim TmpRhc As String = "&nbsp;" & TmpLfb & "</td>"
    Dim SbHtml As New System.Text.StringBuilder(100000)
    SbHtml.Append("<html><body>")
    SbHtml.Append("<title>Image Catalog</title>")
    SbHtml.Append("<div align='center'>")
    SbHtml.Append(TmpLab & "<h3>Image Report</h3>" & TmpLfb)
    SbHtml.Append(TmpLab & Microsoft.VisualBasic.Format(Microsoft.VisualBasic.Now, "Long Date") & "  " & Microsoft.VisualBasic.Format(Microsoft.VisualBasic.Now, "Long Time") & TmpLfb & "<br>")
    SbHtml.Append("<table style='border-collapse: collapse' " & "border='0' " & "bordercolor='#000000' " & "cellpadding='3'>")

    SbHtml.Append("<tr>")
    If ShoBmp.Checked Then SbHtml.Append(TmpLft & "Preview" & TmpRhb)
    SbHtml.Append(TmpLft & "File" & TmpRhb)
    If ShoSiz.Checked Then SbHtml.Append(TmpLft & "Size" & TmpRhb)
    If ShoDat.Checked Then SbHtml.Append(TmpLft & "Date" & TmpRhb)
    If ShoTim.Checked Then SbHtml.Append(TmpLft & "Time" & TmpRhb)
    If ShoDim.Checked Then SbHtml.Append(TmpLft & "Pixels" & TmpRhb)
    If ShoBit.Checked Then SbHtml.Append(TmpLft & "Bits" & TmpRhb)
    SbHtml.Append("</tr>")

    SbHtml.Append("<br>")

    ' Each row's cells are written in the same order and under the same conditions as the header
    ' cells, so the columns stay aligned.
    For Each par As KeyValuePair(Of String, ImgInf) In ImgDic
      SbHtml.Append("<tr>")
      ' The img source is the local PNG path, so previews show only while those temp files exist.
      If ShoBmp.Checked Then SbHtml.Append(TmpMfc & par.Value.PngFil & TmpMfb)
      SbHtml.Append(TmpLfc & par.Value.ShoNam & TmpRhc)
      If ShoSiz.Checked Then SbHtml.Append(TmpRgc & par.Value.FilSiz & TmpRhc)
      If ShoDat.Checked Then SbHtml.Append(TmpRgc & par.Value.FilDat & TmpRhc)
      If ShoTim.Checked Then SbHtml.Append(TmpRgc & par.Value.FilTim & TmpRhc)
      If ShoDim.Checked Then SbHtml.Append(TmpRgc & par.Value.WidHgt & TmpRhc)
      If ShoBit.Checked Then SbHtml.Append(TmpRgc & par.Value.BitDep & TmpRhc)
      SbHtml.Append("</tr>")
    Next
    SbHtml.Append("</table>")
    SbHtml.Append("</div></body></html>")
    ' False overwrites the previous report, and Encoding.Default writes the text in the system's
    ' default encoding.
    Using objWriter As New System.IO.StreamWriter(TmpHtm, False, System.Text.Encoding.Default)
      objWriter.Write(SbHtml.ToString)
      objWriter.Close()
    End Using
    WebWin.SuspendLayout()
    ' Messages are pumped until the browser finishes loading, so print, preview and save act on
    ' the finished report.
    WebWin.Navigate(TmpHtm)
    While WebWin.IsBusy
      SupGenSystem.DoEvents()
    End While
    WebWin.ResumeLayout()
  End Sub
  '----------------------------------------------------
  Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
    ' ObjKey selects this tool's help topic.
    Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
  End Sub
  '----------------------------------------------------
  Private Sub TooPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TooPrt.Click
    ' The print, preview and save buttons all act on whatever document WebWin currently shows.
    WebWin.ShowPrintDialog()
  End Sub
  '----------------------------------------------------
  Private Sub TooPre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TooPre.Click
    WebWin.ShowPrintPreviewDialog()
  End Sub
  '----------------------------------------------------
  Private Sub TooSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TooSav.Click
    WebWin.ShowSaveAsDialog()
  End Sub
  '----------------------------------------------------
End Class
