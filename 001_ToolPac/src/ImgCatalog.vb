' Builds an HTML catalog of image files chosen by the user and shows it in the WebWin browser
' control, from which it can be printed, previewed or saved. PrcAdd fills the PrcLst list with
' paths, ReportBuild reads each file into ImgDic (an optional thumbnail PNG in the temp folder
' plus preformatted size, date, time, pixel and bit-depth text), and ReportShow turns ImgDic into
' a table written to a temp HTML file that WebWin then loads. Column options, font choices and
' preview width are restored on Load and saved on close. Unless RetBmp is checked, the temp HTML
' and PNG files are deleted on close and the PNGs again on each rebuild.
Imports System.IO
Imports System.Text

Public Class ImgCatalog

    ''' <summary>
    ''' Set in Load to a fixed name in the temp folder, so every report overwrites the same file.
    ''' </summary>
    Dim TmpHtm As String = ""
    ''' <summary>
    ''' Stays True until Load has restored the saved settings, so the font combo events fired while
    ''' restoring them do not render a report before the form is ready.
    ''' </summary>
    Dim IsInit As Boolean = True
    ''' <summary>
    ''' Keyed by the full path from PrcLst, so a path listed twice produces only one row.
    ''' </summary>
    Dim ImgDic As New Dictionary(Of String, ImgInf)
    Dim ObjKey As String = "ImgCatGen"

    ''' <summary>
    ''' Every field is stored as display-ready text, so ReportShow only concatenates strings.
    ''' </summary>
    Private Structure ImgInf
        Dim PngFil As String
        Dim ShoNam As String
        Dim FilSiz As String
        Dim FilDat As String
        Dim FilTim As String
        Dim WidHgt As String
        Dim BitDep As String
    End Structure

    ''' <summary>
    ''' A font change only alters the HTML markup, so the report is re-rendered from ImgDic without
    ''' re-reading the image files.
    ''' </summary>
    Private Sub FntNam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FntNam.SelectedIndexChanged

        If Not IsInit Then
            ReportShow()
        End If

    End Sub

    Private Sub FntSiz_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FntSiz.SelectedIndexChanged

        If Not IsInit Then
            ReportShow()
        End If

    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Call RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        Call RegPutValue("ToolPac", ObjKey, "PreWid", PreWid.Text)
        Call RegPutValue("ToolPac", ObjKey, "FntNam", FntNam.Text)
        Call RegPutValue("ToolPac", ObjKey, "FntSiz", FntSiz.Text)

        Call RegPutValue("ToolPac", ObjKey, "ShoBmp", ShoBmp.Checked)
        ' The bit-depth option is saved under the name "ShoVer", and Load reads the same name, so
        ' the two must change together.
        Call RegPutValue("ToolPac", ObjKey, "ShoVer", ShoBit.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ShoSiz", ShoSiz.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ShoDat", ShoDat.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ShoTim", ShoTim.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ShoDim", ShoDim.Checked)
        Call RegPutValue("ToolPac", ObjKey, "RetBmp", RetBmp.Checked)

        ' With RetBmp checked, both the HTML file and the thumbnails stay in the temp folder after
        ' closing.
        If Not RetBmp.Checked Then File.Delete(TmpHtm)
        PngDel()

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim FntFam As FontFamily

        For Each FntFam In FontFamily.Families
            FntNam.Items.Add(FntFam.Name)
        Next
        ' Each RegGetValue call passes the value to use when nothing was saved yet, e.g. a preview
        ' width of 180 and font size "2 (10 pt)".
        SplCon.SplitterDistance = RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        PreWid.Text = RegGetValue("ToolPac", ObjKey, "PreWid", "180")
        FntNam.Text = RegGetValue("ToolPac", ObjKey, "FntNam", "Arial")
        FntSiz.Text = RegGetValue("ToolPac", ObjKey, "FntSiz", "2 (10 pt)")

        ShoBmp.Checked = RegGetValue("ToolPac", ObjKey, "ShoBmp", True)
        ShoBit.Checked = RegGetValue("ToolPac", ObjKey, "ShoVer", True)
        ShoSiz.Checked = RegGetValue("ToolPac", ObjKey, "ShoSiz", True)
        ShoDat.Checked = RegGetValue("ToolPac", ObjKey, "ShoDat", True)
        ShoTim.Checked = RegGetValue("ToolPac", ObjKey, "ShoTim", True)
        ShoDim.Checked = RegGetValue("ToolPac", ObjKey, "ShoDim", True)

        RetBmp.Checked = RegGetValue("ToolPac", ObjKey, "RetBmp", False)

        TmpHtm = Path.GetTempPath & "tempfile.htm"
        IsInit = False

    End Sub

    Private Sub MnuClk_Click(sender As Object, e As EventArgs) Handles ShoBit.Click,
                                                                       ShoBmp.Click,
                                                                       ShoDat.Click,
                                                                       ShoSiz.Click,
                                                                       ShoTim.Click,
                                                                       ShoDim.Click

        ' When the preview column is turned on, the data is rebuilt, because ImgDic has no
        ' thumbnail files if it was built while previews were off; the other columns only need a
        ' re-render.
        If ShoBmp.Checked Then ReportBuild()

        ReportShow()

    End Sub

    Private Sub PrcAdd_Click(sender As Object, e As EventArgs) Handles PrcAdd.Click

        Dim OpnDlg As New OpenFileDialog

        OpnDlg.Filter = "All Supported Formats|*.bmp;*.emf;*.gif;*.ico;*.jpg;*.png;*.tif;*.wmf|" &
                        "Windows Bitmap (*.bmp)|*.bmp|" &
                        "Enhanced Metafile (*.emf)|*.emf|" &
                        "CompuServe Gif (*.gif)|*.gif|" &
                        "Windows Icon (*.ico)|*.ico|" &
                        "Joint Photographic Experts Group (*.jpg)|*.jpg|" &
                        "Portable Network Graphics (*.png)|*.png|" &
                        "Tagged Image File (*.tif)|*.tif|" &
                        "Windows Metafile (*.wmf)|*.wmf"
        OpnDlg.Title = "Select Image File"
        OpnDlg.Multiselect = True
        If OpnDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            For Each FilPat As String In OpnDlg.FileNames
                ' Paths are added without checking for repeats; ReportBuild skips them instead.
                PrcLst.Items.Add(FilPat)
            Next
        End If

    End Sub

    Private Sub PrcGen_Click(sender As Object, e As EventArgs) Handles PrcGen.Click

        PngDel()
        ImgDic.Clear()
        ' ReportBuild clears the old data before reading the files, and ReportShow then renders
        ' the new contents.
        ReportBuild()
        ReportShow()

    End Sub

    ''' <summary>
    ''' Deletes the thumbnail PNGs of the current ImgDic entries that pass the SupExtStrings.IsValid
    ''' check. It must run before ImgDic is cleared, or the file names are lost.
    ''' </summary>
    Private Sub PngDel()

        If Not RetBmp.Checked Then
            For Each Ent As KeyValuePair(Of String, ImgInf) In ImgDic
                If SupExtStrings.IsValid(Ent.Value.PngFil) Then
                    File.Delete(Ent.Value.PngFil)
                End If
            Next
        End If

    End Sub

    Private Sub PrcNew_Click(sender As Object, e As EventArgs) Handles PrcNew.Click

        PrcLst.Items.Clear()

    End Sub

    ''' <summary>
    ''' Reads every path in PrcLst and fills ImgDic, stepping the ActEdt progress display once per
    ''' listed path, skipped repeats included, so the count matches the one passed to ProgressInit.
    ''' </summary>
    Private Sub ReportBuild()

        Dim TmpImg As ImgInf

        Dim ImgWid As Integer
        Dim ImgHgt As Integer
        Dim ImgVer As String

        Dim ThmImg As Image
        Dim ThmBmp As Bitmap

        PngDel()
        ImgDic.Clear()

        ProgressInit(ActEdt, "Generating: ", PrcLst.Items.Count)
        For Each FilPat As String In PrcLst.Items

            If ImgDic.ContainsKey(FilPat) Then
                ProgressBump(ActEdt)
                Continue For
            End If

            TmpImg = New ImgInf

            ' The preview width is re-read from the text box for each file, and the string
            ' converts implicitly to Integer.
            ImgWid = PreWid.Text

            ThmImg = Image.FromFile(FilPat)
            If ShoBmp.Checked Then
                ' The height keeps the aspect ratio: width 180 with a 1000x750 image gives
                ' 180*750/1000 = 135. The "/" division gives a Double that is rounded when stored
                ' in the Integer.
                ImgHgt = ImgWid * ThmImg.Height / ThmImg.Width
                ThmBmp = ThmImg.GetThumbnailImage(ImgWid, ImgHgt, Nothing, IntPtr.Zero)
                ' The thumbnail's name comes from DateTimeKey, and its full path is kept in PngFil
                ' for ReportShow's img src and for PngDel.
                TmpImg.PngFil = Path.GetTempPath & DateTimeKey(Nothing) & ".png"
                ThmBmp.Save(TmpImg.PngFil, Imaging.ImageFormat.Png)
                ThmBmp.Dispose()
            End If

            TmpImg.ShoNam = Path.GetFileName(FilPat)
            ' The size is shown in kilobytes, so 2,560,000 bytes shows as "2,500KB". A size that
            ' rounds to zero prints as "0KB".
            TmpImg.FilSiz = Format(FileLen(FilPat) / 1024, "###,###,##0") & "KB"
            ' Date and time in the current culture's short date and long time formats.
            TmpImg.FilDat = FileDateTime(FilPat).ToShortDateString
            TmpImg.FilTim = FileDateTime(FilPat).ToLongTimeString
            ' Width, height and pixel format are read before ThmImg is disposed at the next step,
            ' because the image object is unusable afterwards.
            TmpImg.WidHgt = ThmImg.Width.ToString & "x" & ThmImg.Height.ToString

            ' The PixelFormat name is matched by its prefix, e.g. "Format24bppRgb" gives "24bit"
            ' and "Format32bppArgb" gives "32bit". A format matching none of these prefixes shows
            ' "?bit".
            ImgVer = ThmImg.PixelFormat.ToString
            ThmImg.Dispose()
            If ImgVer.Contains("Format1bpp") Then
                TmpImg.BitDep &= "1bit"
            ElseIf ImgVer.Contains("Format4bpp") Then
                TmpImg.BitDep &= "4bit"
            ElseIf ImgVer.Contains("Format8bpp") Then
                TmpImg.BitDep &= "8bit"
            ElseIf ImgVer.Contains("Format16bpp") Then
                TmpImg.BitDep &= "16bit"
            ElseIf ImgVer.Contains("Format24bpp") Then
                TmpImg.BitDep &= "24bit"
            ElseIf ImgVer.Contains("Format32bpp") Then
                TmpImg.BitDep &= "32bit"
            ElseIf ImgVer.Contains("Format48bpp") Then
                TmpImg.BitDep &= "48bit"
            ElseIf ImgVer.Contains("Format64bpp") Then
                TmpImg.BitDep &= "64bit"
            Else
                TmpImg.BitDep &= "?bit"
            End If

            ' A path already in the dictionary was skipped above, because Dictionary.Add throws on a
            ' repeated key.
            ImgDic.Add(FilPat, TmpImg)

            ProgressBump(ActEdt)
        Next
        ProgressStop(ActEdt)

    End Sub

    Private Sub ReportShow()

        ' The HTML size attribute is the first character of the size choice, e.g. "2 (10 pt)"
        ' gives size='2'.
        Dim sTxt As String = "<font face='" & FntNam.Text & "' size='" & FntSiz.Text.Substring(0, 1) & "'>"
        Dim eTxt As String = "</font>"

        Dim sHed As String = "<th>" & sTxt & "&nbsp;"
        Dim eHed As String = "&nbsp;" & eTxt & "</th>"

        Dim qImg As String = "<td align='center'>&nbsp;<img border='0' src='"
        Dim eImg As String = "'>&nbsp;</td>"

        Dim sTrm As String = "<td align='right' valign='top'>" & sTxt & "&nbsp;"

        Dim sFnm As String = "<td valign='top'>" & sTxt & "&nbsp;"
        Dim eFnm As String = "&nbsp;" & eTxt & "</td>"

        Dim HtmStr As StringBuilder

        HtmStr = New StringBuilder(100000)
        HtmStr.Append("<html><body>")
        HtmStr.Append("<title>Image Catalog</title>")
        HtmStr.Append("<div align='center'>")
        HtmStr.Append(sTxt & "<h3>Image Report</h3>" & eTxt)
        HtmStr.Append(sTxt & Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & eTxt & "<br>")
        HtmStr.Append("<table style='border-collapse: collapse' border='0' bordercolor='#000000' cellpadding='3'>")
        HtmStr.Append("<tr>")
        ' The header cells and the row cells below test the same checkboxes in the same order, so
        ' that each value falls under its own heading; changing one list means changing the other.
        If ShoBmp.Checked Then HtmStr.Append(sHed & "Preview" & eHed)
        HtmStr.Append(sHed & "File" & eHed)
        If ShoSiz.Checked Then HtmStr.Append(sHed & "Size" & eHed)
        If ShoDat.Checked Then HtmStr.Append(sHed & "Date" & eHed)
        If ShoTim.Checked Then HtmStr.Append(sHed & "Time" & eHed)
        If ShoDim.Checked Then HtmStr.Append(sHed & "Pixels" & eHed)
        If ShoBit.Checked Then HtmStr.Append(sHed & "Bits" & eHed)
        HtmStr.Append("</tr>")
        HtmStr.Append("<br>")

        For Each E As KeyValuePair(Of String, ImgInf) In ImgDic
            HtmStr.Append("<tr>")
            ' The preview column's img src is the local PNG path saved by ReportBuild.
            If ShoBmp.Checked Then HtmStr.Append(qImg & E.Value.PngFil & eImg)
            HtmStr.Append(sFnm & E.Value.ShoNam & eFnm)
            If ShoSiz.Checked Then HtmStr.Append(sTrm & E.Value.FilSiz & eFnm)
            If ShoDat.Checked Then HtmStr.Append(sTrm & E.Value.FilDat & eFnm)
            If ShoTim.Checked Then HtmStr.Append(sTrm & E.Value.FilTim & eFnm)
            If ShoDim.Checked Then HtmStr.Append(sTrm & E.Value.WidHgt & eFnm)
            If ShoBit.Checked Then HtmStr.Append(sTrm & E.Value.BitDep & eFnm)
            HtmStr.Append("</tr>")
        Next

        HtmStr.Append("</table>")
        HtmStr.Append("</div></body></html>")

        ' The file is overwritten (append False) in the system's default encoding.
        Using OutFil As New StreamWriter(TmpHtm, False, Encoding.Default)
            OutFil.Write(HtmStr.ToString)
            OutFil.Close()
        End Using

        WebWin.SuspendLayout()
        WebWin.Navigate(TmpHtm)
        ' Messages are pumped with DoEvents until WebWin finishes loading, so the method returns
        ' only after the new report is displayed.
        While WebWin.IsBusy
            DoEvents()
        End While
        WebWin.ResumeLayout()

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        ' ObjKey selects this tool's help entry.
        Call ShowHelp(ActEdt, ObjKey)

    End Sub

    ''' <summary>
    ''' Printing, preview and save all act on whatever report WebWin is currently showing.
    ''' </summary>
    Private Sub TooPrt_Click(sender As Object, e As EventArgs) Handles TooPrt.Click

        WebWin.ShowPrintDialog()

    End Sub

    Private Sub TooPre_Click(sender As Object, e As EventArgs) Handles TooPre.Click

        WebWin.ShowPrintPreviewDialog()

    End Sub

    Private Sub TooSav_Click(sender As Object, e As EventArgs) Handles TooSav.Click

        WebWin.ShowSaveAsDialog()

    End Sub

End Class
