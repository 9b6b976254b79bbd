' Builds an HTML catalog of the *.dwg files in the folder chosen in DirTre and shows it in the
' WebWin browser control. Choosing a folder runs four passes in order. BuildImages writes temp PNG
' previews and maps each drawing path to its PNG in ImgDic. BuildProperties fills PrpDic, but only
' when a property column is checked. BuildFileList lists and selects every drawing, and
' BuildReport then turns the current control state and both dictionaries into HTML in a temp file
' and navigates to it. The IsInit flag keeps handlers, and BuildReport itself, from rebuilding
' while controls are being set in bulk. Settings are restored from the registry on load and saved
' on close, when the temp files are also removed unless RetBmp is checked.
Option Explicit On

Imports System.IO

Public Class DwgCatalog

  ''' <summary>
  ''' Set in MainForm_Load to a fixed name in the temp folder, so every BuildReport overwrites the
  ''' same file and only the latest report exists on disk.
  ''' </summary>
  Private TmpHtm As String = ""          ' Temporary HTML Report File
  Private LstPth As String = ""         ' Last Folder Path
  ''' <summary>
  ''' Starts True so that restoring saved control values in MainForm_Load does not fire report
  ''' builds; Load clears it as its last step.
  ''' </summary>
  Private IsInit As Boolean = True     ' Initialization Flag
  ''' <summary>
  ''' Every PNG that BuildImages writes is appended here, including older previews of the same
  ''' drawing from earlier runs, so the delete on close reaches all of them while ImgDic only points
  ''' at the newest.
  ''' </summary>
  Private PngLst As New List(Of String)
  ''' <summary>
  ''' Keyed by full drawing path, valued by temp PNG path; entries are overwritten on each run but
  ''' never removed, so an entry outlives a later run in which that file's preview is skipped or
  ''' fails.
  ''' </summary>
  Private ImgDic As New Dictionary(Of String, String)
  ''' <summary>
  ''' Keyed by full drawing path; BuildReport treats a non-empty dictionary as "properties are
  ''' loaded" and then looks up every selected file in it.
  ''' </summary>
  Private PrpDic As New Dictionary(Of String, SupExtEditor.DsProps)
  ''' <summary>
  ''' Names of the property menu items; BuildProperties finds each one by name in
  ''' OptMnu.DropDownItems, and MenuReact uses the list to tell property items from the other
  ''' options, so each string must match a menu item name.
  ''' </summary>
  Private PrpLst As New List(Of String) From {"ShoTit",
                                              "ShoSub",
                                              "ShoAut",
                                              "ShoKey",
                                              "ShoCom",
                                              "ShoLsb",
                                              "ShoRev",
                                              "ShoEdt",
                                              "ShoCre",
                                              "ShoMod",
                                              "ShoHyp",
                                              "ShoCus"}

  ' Property Strings
  Private TitStr As String
  Private SubStr As String
  Private AutStr As String
  Private KeyStr As String
  Private ComStr As String
  Private LsbStr As String
  Private RevStr As String
  Private EdtStr As String
  Private CreStr As String
  Private ModStr As String
  Private HypStr As String
  Private CusStr As String
  ''' <summary>
  ''' Registry section for this form's own settings and the key passed to ShowHelp; settings shared
  ''' with other tools go under "AppGenSet" instead.
  ''' </summary>
  Private ObjKey As String = "DwgCatGen"

#Region "Events"

  ''' <summary>
  ''' Column count only changes layout, so previews and properties are not rebuilt.
  ''' </summary>
  Private Sub ColCnt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ColCnt.SelectedIndexChanged
    If Not IsInit Then BuildReport()
  End Sub

  ''' <summary>
  ''' The order matters: the two dictionaries must be refilled before BuildReport reads them, and
  ''' BuildFileList sets the selection that BuildReport walks. MainForm_Shown also calls this
  ''' directly with Nothing arguments.
  ''' </summary>
  Private Sub DirTre_PathSelected(sender As Object, e As EventArgs) Handles DirTre.PathSelected
    If Not IsInit Then
      BuildImages()
      BuildProperties()
      BuildFileList()
      BuildReport()
    End If
  End Sub


  ''' <summary>
  ''' IsInit is raised so the per-item SelectedValueChanged events do not rebuild the report once
  ''' per file; a single rebuild follows. FilInv and FilNon below use the same pattern.
  ''' </summary>
  Private Sub FilAll_Click(sender As Object, e As EventArgs) Handles FilAll.Click
    IsInit = True
    SelectAll(FilLst)
    IsInit = False
    BuildReport()
  End Sub

  Private Sub FilInv_Click(sender As Object, e As EventArgs) Handles FilInv.Click
    IsInit = True
    SelectInvert(FilLst)
    IsInit = False
    BuildReport()
  End Sub

  ''' <summary>
  ''' Any single selection change rebuilds the whole report.
  ''' </summary>
  Private Sub FilLst_SelectedValueChanged(sender As Object, e As EventArgs) Handles FilLst.SelectedValueChanged
    If Not IsInit Then BuildReport()
  End Sub

  Private Sub FilNon_Click(sender As Object, e As EventArgs) Handles FilNon.Click
    IsInit = True
    FilLst.ClearSelected()
    IsInit = False
    BuildReport()
  End Sub

  Private Sub HtmBrd_CheckedChanged(sender As Object, e As EventArgs) Handles HtmBrd.CheckedChanged
    If Not IsInit Then BuildReport()
  End Sub

  ''' <summary>
  ''' Handles the HtmFnt font list; the new face reaches every cell through bfnt in BuildReport.
  ''' </summary>
  Private Sub HtmNam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HtmFnt.SelectedIndexChanged
    If Not IsInit Then BuildReport()
  End Sub

  Private Sub HtmPad_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HtmPad.SelectedIndexChanged
    If Not IsInit Then BuildReport()
  End Sub

  Private Sub HtmSiz_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HtmSiz.SelectedIndexChanged
    If Not IsInit Then BuildReport()
  End Sub

  ''' <summary>
  ''' Each value here is read back in MainForm_Load under the same section and key; the splitter is
  ''' saved as Panel1.Width and restored as SplitterDistance.
  ''' </summary>
  Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    ' Save Settings
    SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmBrd", HtmBrd.Checked)
    SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmFnt", HtmFnt.Text)
    SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmPad", HtmPad.Text)
    SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmSiz", HtmSiz.Text)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ColCnt", ColCnt.Text)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SclFac", SclFac.Text)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoBmp", ShoBmp.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoVer", ShoVer.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoSiz", ShoSiz.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoDat", ShoDat.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoTim", ShoTim.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoTit", ShoTit.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoSub", ShoSub.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoAut", ShoAut.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoKey", ShoKey.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoCom", ShoCom.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoLsb", ShoLsb.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoRev", ShoRev.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoEdt", ShoEdt.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoCre", ShoCre.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoMod", ShoMod.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoHyp", ShoHyp.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoCus", ShoCus.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "RetBmp", RetBmp.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "InvBmp", InvBmp.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "VerSpl", VerSpl.Panel1.Width)
    ' Remove temp bitmap and html files
    If Not RetBmp.Checked Then
      For Each fnam As String In PngLst
        File.Delete(fnam)
      Next
      File.Delete(TmpHtm)
    End If
  End Sub

  Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
    ' KeyPreview, set in MainForm_Load, lets the form see Escape even when a child control has
    ' focus.
    If e.KeyCode = Keys.Escape Then Me.Close()
  End Sub

  Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

    ' Create Column Combo Box
    For i As Integer = 1 To 20
      ColCnt.Items.Add(i.ToString)
    Next

    ' Create Font Name Combo Box
    For Each ff As FontFamily In FontFamily.Families
      HtmFnt.Items.Add(ff.Name)
    Next

    ' Set User Values
    HtmBrd.Checked = RegGetValue("ToolPac", "AppGenSet", "HtmBrd", False)
    HtmFnt.Text = RegGetValue("ToolPac", "AppGenSet", "HtmFnt", "Arial")
    HtmPad.Text = RegGetValue("ToolPac", "AppGenSet", "HtmPad", "2")
    ' BuildReport reads only the first character of this text as the HTML font size, so "2 (10
    ' pt)" gives size='2'.
    HtmSiz.Text = RegGetValue("ToolPac", "AppGenSet", "HtmSiz", "2 (10 pt)")
    ColCnt.Text = RegGetValue("ToolPac", ObjKey, "ColCnt", "1")
    SclFac.Text = RegGetValue("ToolPac", ObjKey, "SclFac", "0.5")
    ShoBmp.Checked = RegGetValue("ToolPac", ObjKey, "ShoBmp", True)
    ShoVer.Checked = RegGetValue("ToolPac", ObjKey, "ShoVer", True)
    ShoSiz.Checked = RegGetValue("ToolPac", ObjKey, "ShoSiz", True)
    ShoDat.Checked = RegGetValue("ToolPac", ObjKey, "ShoDat", True)
    ShoTim.Checked = RegGetValue("ToolPac", ObjKey, "ShoTim", True)
    ShoTit.Checked = RegGetValue("ToolPac", ObjKey, "ShoTit", False)
    ShoSub.Checked = RegGetValue("ToolPac", ObjKey, "ShoSub", False)
    ShoAut.Checked = RegGetValue("ToolPac", ObjKey, "ShoAut", False)
    ShoKey.Checked = RegGetValue("ToolPac", ObjKey, "ShoKey", False)
    ShoCom.Checked = RegGetValue("ToolPac", ObjKey, "ShoCom", False)
    ShoLsb.Checked = RegGetValue("ToolPac", ObjKey, "ShoLsb", False)
    ShoRev.Checked = RegGetValue("ToolPac", ObjKey, "ShoRev", False)
    ShoEdt.Checked = RegGetValue("ToolPac", ObjKey, "ShoEdt", False)
    ShoCre.Checked = RegGetValue("ToolPac", ObjKey, "ShoCre", False)
    ShoMod.Checked = RegGetValue("ToolPac", ObjKey, "ShoMod", False)
    ShoHyp.Checked = RegGetValue("ToolPac", ObjKey, "ShoHyp", False)
    ShoCus.Checked = RegGetValue("ToolPac", ObjKey, "ShoCus", False)
    RetBmp.Checked = RegGetValue("ToolPac", ObjKey, "RetBmp", False)
    InvBmp.Checked = RegGetValue("ToolPac", ObjKey, "InvBmp", False)
    ' Defaulting to the current Panel1.Width leaves the layout unchanged on first run.
    VerSpl.SplitterDistance = RegGetValue("ToolPac", ObjKey, "VerSpl", VerSpl.Panel1.Width)
    ' Allocate Temporary HTML File
    TmpHtm = Path.GetTempPath() & "tempfile.htm"

    ' Set Form Properties
    Me.KeyPreview = True

    ' Finished
    IsInit = False

  End Sub

  Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    ' Make Sure Form Is Drawn
    DoEvents()
    ' Test for Drive Path and Populate Report If Valid
    If Directory.Exists(DirTre.Path) Then
      DirTre_PathSelected(Nothing, Nothing)
    End If
  End Sub

  ' Generic Menu Item Event Handler
  Private Sub MenuReact(sender As Object, e As EventArgs) Handles ShoBmp.Click,
                                                                  ShoVer.Click,
                                                                  ShoDat.Click,
                                                                  ShoTim.Click,
                                                                  ShoSiz.Click,
                                                                  ShoTit.Click,
                                                                  ShoSub.Click,
                                                                  ShoAut.Click,
                                                                  ShoKey.Click,
                                                                  ShoCom.Click,
                                                                  ShoLsb.Click,
                                                                  ShoRev.Click,
                                                                  ShoEdt.Click,
                                                                  ShoCre.Click,
                                                                  ShoMod.Click,
                                                                  ShoHyp.Click,
                                                                  ShoCus.Click
    ' The late-bound Name call relies on Option Strict being off. Toggling ShoBmp either way
    ' regenerates previews. A property item loads properties only while PrpDic is empty, so they
    ' are read once per folder. Every other item only needs a rebuild, because BuildReport reads
    ' version, size and date from the files itself.
    If sender.Name = "ShoBmp" Then
      BuildImages()
    ElseIf PrpLst.Contains(sender.Name) AndAlso (PrpDic.Count = 0) Then
      BuildProperties()
    End If
    ' Not guarded by IsInit here; BuildReport checks the flag itself.
    BuildReport()
  End Sub

  Private Sub SclFac_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SclFac.SelectedIndexChanged
    ' Scale changes the preview size, so images are regenerated before the report.
    If Not IsInit Then
      WebWin.Focus()
      BuildImages()
      BuildReport()
    End If
  End Sub

  Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
    ShowHelp(ActEdt, ObjKey)
  End Sub

  Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
    ' The toolbar actions below all work on the document currently loaded in WebWin, which is the
    ' last report BuildReport navigated to.
    SupExtWebBrowser.SendToClipboard(WebWin)
  End Sub

  Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
    SupExtWebBrowser.SendToExcel(WebWin)
  End Sub

  Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
    WebWin.ShowPrintDialog()
  End Sub

  Private Sub TbrPre_Click(sender As Object, e As EventArgs) Handles TbrPre.Click
    WebWin.ShowPrintPreviewDialog()
  End Sub

  Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
    WebWin.ShowSaveAsDialog()
  End Sub

  Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
    SupExtWebBrowser.SendToWord(WebWin)
  End Sub

  Private Sub InvBmp_Click(sender As Object, e As EventArgs) Handles InvBmp.Click
    ' Inversion is applied when a PNG is written, so existing previews must be regenerated;
    ' nothing is generated when no previews exist yet.
    If ImgDic.Count > 0 Then BuildImages()
    BuildReport()
  End Sub

#End Region

#Region "Build Methods"

  ''' <summary>
  ''' Writes one PNG per drawing to the temp folder, named as a 14-digit timestamp plus a four-digit
  ''' index; for example, the fourth file (i = 3) gets stamp &amp; "0003" &amp; ".png". The
  ''' timestamp keeps names from different runs apart.
  ''' </summary>
  Private Sub BuildImages()
    ' Initialize Counters
    Dim i As Integer = 0
    Dim imgnam As String
    ' Get Scale Factor
    SclFac.Tag = CDbl(SclFac.Text)
    ' Get Drawing File List
    Dim filarr As String() = IO.Directory.GetFiles(DirTre.Path, "*.dwg")
    StaLab.Text = "(" & filarr.Length.ToString & ") Drawings"
    SelFol.Text = DirTre.Path
    Dim stamp As String = Date.Now.ToString("yyyyMMddHHmmss")
    ' Initialize Progress Bar
    ProgressInit(ActEdt, "Generating Previews:", filarr.Length)
    ' Process Each File
    For Each fullnam As String In filarr
      ' Get Name
      Dim basnam As String = Path.GetFileNameWithoutExtension(fullnam)
      ' Produce Bitmap File
      imgnam = stamp & Format(i, "0000")
      ' With ShoBmp unchecked no images are written, but the progress bar still advances once per
      ' file.
      If ShoBmp.Checked Then
        ' Any failure on one file is swallowed, so that file simply gets no new preview and the
        ' loop continues.
        Try
          ' Extract Bitmap
          Dim bmp As Bitmap = DwgBitmap(fullnam, SclFac.Tag)
          ' Save As File
          If bmp IsNot Nothing Then
            If InvBmp.Checked Then SupGenImage.Negative(bmp)
            Dim tmnam As String = Path.GetTempPath() & imgnam & ".png"
            bmp.Save(tmnam, System.Drawing.Imaging.ImageFormat.Png)
            ' Overwriting keeps the report pointing at the newest PNG; the older file is still in
            ' PngLst for removal on close.
            If Not ImgDic.ContainsKey(fullnam) Then
              ImgDic.Add(fullnam, tmnam)
            Else
              ImgDic(fullnam) = tmnam
            End If
            PngLst.Add(tmnam)
          End If
          ' Dispose of Bitmap
          If bmp IsNot Nothing Then bmp.Dispose()
        Catch ex As Exception
          ' Do Nothing
        End Try
      End If
      ' Increment Progress Bar
      ProgressBump(ActEdt)
      i += 1
    Next
    ProgressStop(ActEdt)
  End Sub

  Private Sub BuildFileList()
    ' Raised so adding and selecting each item does not fire a report rebuild per file; every
    ' drawing starts out selected.
    IsInit = True
    FilLst.Items.Clear()
    ' Get Drawing File List
    Dim filarr As String() = Directory.GetFiles(DirTre.Path, "*.dwg")
    For Each fullnam As String In filarr
      ' Only the file name is stored; BuildReport rebuilds the full path by combining it with
      ' DirTre.Path.
      FilLst.Items.Add(Path.GetFileName(fullnam))
      FilLst.SetSelected(FilLst.Items.Count - 1, True)
    Next
    IsInit = False
  End Sub

  Private Sub BuildProperties()
    ' Cleared first, so with no property items checked the dictionary stays empty and the report
    ' shows blank property cells.
    PrpDic.Clear()
    ' Check for Chosen Items
    Dim ok As Boolean = False
    For Each val As String In PrpLst
      ' Each entry in PrpLst is looked up by item name, and the scan stops at the first checked
      ' one.
      Dim mnu As ToolStripMenuItem = OptMnu.DropDownItems(val)
      If mnu.Checked Then
        ok = True
        Exit For
      End If
    Next
    ' Build Properties Dictionary If Chosen
    If ok Then
      Dim filarr As String() = IO.Directory.GetFiles(DirTre.Path, "*.dwg")
      StaLab.Text = "(" & filarr.Length.ToString & ") Drawings"
      ProgressInit(ActEdt, "Reading Properties:", filarr.Length)
      ' Process Each File
      Dim ds As SupExtEditor.DsProps
      For Each fullnam As String In filarr
        ' Reset before each call, so the value stored for a file comes only from that file's
        ' DwgPropDirect call.
        ds = Nothing
        DwgPropDirect(fullnam, ds)
        ' Dictionary.Add throws on a duplicate key; each path from GetFiles is added once after
        ' the Clear above.
        PrpDic.Add(fullnam, ds)
        ProgressBump(ActEdt)
      Next
      ProgressStop(ActEdt)
    End If
  End Sub

  ''' <summary>
  ''' Rebuilds the whole page from control state each time. In single-column mode it writes a table
  ''' with a header row and one row per selected file. Otherwise each file becomes a centred cell of
  ''' stacked lines, and rows wrap after ColCnt cells. Nothing happens while IsInit is True.
  ''' </summary>
  Private Sub BuildReport()

    If Not IsInit Then

      ' Define Base Strings
      Dim bfnt As String = "<font face='" & HtmFnt.Text & "' size='" & HtmSiz.Text.Substring(0, 1) & "'>"
      Dim efnt As String = "</font>"
      ' Define Header Strings
      Dim sth As String = "<th>" & bfnt
      Dim eth As String = efnt & "</th>"
      ' Define Image Strings
      Dim sim As String = "<td align='center'><img border='0' src='"
      Dim eim As String = "'</td>"
      ' Define Value Strings
      Dim svn As String = "<td align='right' valign='top'>" & bfnt
      Dim svt As String = "<td valign='top'>" & bfnt
      Dim evn As String = efnt & "</td>"

      ' Define StringBuilder
      Dim sb As New Text.StringBuilder(100000)

      ' Set HTML Title and Start HTML Report
      sb.Append("<html><body>")
      sb.Append("<title>Drawing Catalog</title>")
      sb.Append("<div align='center'>")
      sb.Append(bfnt & "<b>Drawing Catalog</b>" & efnt & "<br>")
      ' The "Long Date" and "Long Time" formats follow the current culture.
      sb.Append(bfnt & Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & efnt & "<br>")
      ' Define Folder
      sb.Append(bfnt & "<b>" & System.Net.WebUtility.HtmlEncode(DirTre.Path) & "</b>" & efnt & "<br>")
      sb.Append(bfnt & "(" & FilLst.SelectedItems.Count.ToString & ") Drawings" & efnt & "<br>")

      ' Save Column Count
      If FilLst.SelectedItems.Count > 0 Then

        Dim ccnt As Integer = 0
        ' The count is cached as an Integer in the Tag for the width calculation and the row-wrap
        ' test below.
        ColCnt.Tag = CInt(ColCnt.Text)

        ' Insert Break After Text and Before Table
        If ColCnt.Text <> "1" Then sb.Append("<br>")
        ' Define Table
        sb.Append("<table style='border-collapse: collapse' border='" & Math.Abs(CInt(HtmBrd.Checked)) & "' " &
                  "bordercolor='#000000' " &
                  "cellpadding='" & HtmPad.Text & "'>")

        ' Create Report Header If Single Column
        If ColCnt.Text = "1" Then

          ' Start First Table Row
          sb.Append("<tr>")
          ' Test for Bitmap Column
          If ShoBmp.Checked Then sb.Append(sth & "Preview" & eth)
          ' Write File Column
          sb.Append(sth & "File" & eth)
          ' Test for Version Column
          If ShoVer.Checked Then sb.Append(sth & "Vers" & eth)
          ' Test for Size Column
          If ShoSiz.Checked Then sb.Append(sth & "Size" & eth)
          ' Test for Date Column
          If ShoDat.Checked Then sb.Append(sth & "Date" & eth)
          ' Test for Time Column
          If ShoTim.Checked Then sb.Append(sth & "Time" & eth)
          ' Test for Title Column
          If ShoTit.Checked Then sb.Append(sth & "Title" & eth)
          ' Test for Subject Column
          If ShoSub.Checked Then sb.Append(sth & "Subject" & eth)
          ' Test for Author Column
          If ShoAut.Checked Then sb.Append(sth & "Author" & eth)
          ' Test for Keywords Column
          If ShoKey.Checked Then sb.Append(sth & "Keywords" & eth)
          ' Test for Comments Column
          If ShoCom.Checked Then sb.Append(sth & "Comments" & eth)
          ' Test for Saved By Column
          If ShoLsb.Checked Then sb.Append(sth & "Saved&nbsp;By" & eth)
          ' Test for Revision Column
          If ShoRev.Checked Then sb.Append(sth & "Revision" & eth)
          ' Test for Edit Time Column
          If ShoEdt.Checked Then sb.Append(sth & "Edit&nbsp;Time" & eth)
          ' Test for Created Time Column
          If ShoCre.Checked Then sb.Append(sth & "Created" & eth)
          ' Test for Modified Time Column
          If ShoMod.Checked Then sb.Append(sth & "Modified" & eth)
          ' Test for Hyperlink Base Column
          If ShoHyp.Checked Then sb.Append(sth & "Hyperlink&nbsp;Base" & eth)
          ' Test for Custom Column
          If ShoCus.Checked Then sb.Append(sth & "Custom" & eth)
          sb.Append("</tr>")
          sb.Append("<br>")

        Else
          ' Multi-column mode opens its first row here; later rows are opened when the previous
          ' one fills.
          sb.Append("<tr>")
        End If

        ' Generate Report Data Row(s)
        Dim fcnt As Integer = 0
        ' Files are visited in list order, which follows the GetFiles order used by BuildFileList.
        For Each fil As String In FilLst.SelectedItems

          ' Define Image, Value, and Properties Strings
          Dim fullnam As String = Path.Combine(DirTre.Path, fil)
          Dim imgnam As String = ""
          ' imgnam stays empty when previews are off or no PNG exists for the file, giving a blank
          ' cell or no img tag.
          If ShoBmp.Checked AndAlso ImgDic.ContainsKey(fullnam) Then imgnam = ImgDic(fullnam).Trim
          Dim basnam As String = System.Net.WebUtility.HtmlEncode(Path.GetFileNameWithoutExtension(fullnam))
          Dim versnam As String = DwgVersStr(fullnam)
          ' Size in whole KB, e.g. 1,536,000 bytes / 1024 = 1500, shown as "1,500KB".
          Dim sizstr As String = Format(FileLen(fullnam) / 1024, "###,###,###") & "KB"
          Dim dte As Date = FileDateTime(fullnam)
          ' The "d" and "t" formats give the culture's short date and short time.
          Dim datstr As String = Format(dte, "d")
          Dim timstr As String = Format(dte, "t")
          ' A non-empty PrpDic means properties were read for this folder, so each selected file
          ' is looked up by full path and every value is HTML-encoded.
          If PrpDic.Count > 0 Then
            TitStr = System.Net.WebUtility.HtmlEncode(PrpDic.Item(fullnam).Title)
            SubStr = System.Net.WebUtility.HtmlEncode(PrpDic.Item(fullnam).Subject)
            AutStr = System.Net.WebUtility.HtmlEncode(PrpDic.Item(fullnam).Author)
            KeyStr = System.Net.WebUtility.HtmlEncode(PrpDic.Item(fullnam).Keywords)
            ComStr = System.Net.WebUtility.HtmlEncode(PrpDic.Item(fullnam).Comments)
            LsbStr = System.Net.WebUtility.HtmlEncode(PrpDic.Item(fullnam).LastSavedBy)
            RevStr = System.Net.WebUtility.HtmlEncode(PrpDic.Item(fullnam).RevisionNumber)
            EdtStr = System.Net.WebUtility.HtmlEncode(PrpDic.Item(fullnam).TotalEditingTime)
            CreStr = System.Net.WebUtility.HtmlEncode(PrpDic.Item(fullnam).Created)
            ModStr = System.Net.WebUtility.HtmlEncode(PrpDic.Item(fullnam).Modified)
            HypStr = System.Net.WebUtility.HtmlEncode(PrpDic.Item(fullnam).HyperlinkBase)
            CusStr = ""
            ' Custom values are encoded and joined with <br>, e.g. {"A", "B"} gives "A<br>B", so
            ' they stack inside one cell.
            If PrpDic.Item(fullnam).Custom IsNot Nothing AndAlso
              PrpDic.Item(fullnam).Custom.Length > 0 Then
              For i As Integer = 0 To PrpDic.Item(fullnam).Custom.Length - 1
                CusStr &= IIf(SupExtStrings.IsValid(CusStr), "<br>", "")
                CusStr &= System.Net.WebUtility.HtmlEncode(PrpDic.Item(fullnam).Custom(i))
              Next
            End If
          Else
            ' Non-breaking spaces keep the empty cells drawn when properties were not loaded.
            TitStr = "&nbsp;"
            SubStr = "&nbsp;"
            AutStr = "&nbsp;"
            KeyStr = "&nbsp;"
            ComStr = "&nbsp;"
            LsbStr = "&nbsp;"
            RevStr = "&nbsp;"
            EdtStr = "&nbsp;"
            CreStr = "&nbsp;"
            ModStr = "&nbsp;"
            HypStr = "&nbsp;"
            CusStr = "&nbsp;"
          End If

          ' Increment File Count
          fcnt += 1

          ' Determine Column Count
          If ColCnt.Text = "1" Then

            ' Start each Row
            sb.Append("<tr>")

            ' Add Column To Table
            If ShoBmp.Checked Then sb.Append(IIf(SupExtStrings.IsValid(imgnam), sim & imgnam & eim, "<td>&nbsp;</td>"))

            ' Add Basic Row Element
            sb.Append(svt & basnam & evn)

            ' Test for Version Option
            If ShoVer.Checked Then sb.Append(svn & versnam & evn)
            ' Test for Size Option
            If ShoSiz.Checked Then sb.Append(svn & sizstr & evn)
            ' Test for Date Option
            If ShoDat.Checked Then sb.Append(svn & datstr & evn)
            ' Test for Time Option
            If ShoTim.Checked Then sb.Append(svn & timstr & evn)
            ' Test for Title Option
            If ShoTit.Checked Then sb.Append(svt & TitStr & evn)
            ' Test for Subject Option
            If ShoSub.Checked Then sb.Append(svt & SubStr & evn)
            ' Test for Author Option
            If ShoAut.Checked Then sb.Append(svt & AutStr & evn)
            ' Test for Keywords Option
            If ShoKey.Checked Then sb.Append(svt & KeyStr & evn)
            ' Test for Comments Option
            If ShoCom.Checked Then sb.Append(svt & ComStr & evn)
            ' Test for Last Saved By Option
            If ShoLsb.Checked Then sb.Append(svt & LsbStr & evn)
            ' Test for Revision Option
            If ShoRev.Checked Then sb.Append(svt & RevStr & evn)
            ' Test for Edit Time Option
            If ShoEdt.Checked Then sb.Append(svt & EdtStr & evn)
            ' Test for Created Time Option
            If ShoCre.Checked Then sb.Append(svt & CreStr & evn)
            ' Test for Modified Time Option
            If ShoMod.Checked Then sb.Append(svt & ModStr & evn)
            ' Test for Hyperlink Base Option
            If ShoHyp.Checked Then sb.Append(svt & HypStr & evn)
            ' Test for Custom Option
            If ShoCus.Checked Then sb.Append(svt & CusStr & evn)

            ' Finished This Row
            sb.Append("</tr>")

          Else

            ' Increment Column Count
            ccnt += 1

            ' Build Column Text
            Dim stm As String = ""
            ' Each cell gets an equal share of the width, e.g. 4 columns gives width='25%'.
            stm &= "<td align='center' valign='top' width='" & Format(100.0 / ColCnt.Tag, "") & "%'>"
            If ShoBmp.Checked Then stm &= IIf(SupExtStrings.IsValid(imgnam), "<img border='0' src='" & imgnam & "'><br>", "")
            stm &= bfnt
            stm &= basnam & "<br>"
            If ShoVer.Checked Then stm &= versnam & "<br>"
            If ShoSiz.Checked Then stm &= sizstr & "<br>"
            If ShoDat.Checked Then stm &= datstr & "<br>"
            If ShoTim.Checked Then stm &= timstr & "<br>"
            If ShoTit.Checked Then stm &= TitStr & "<br>"
            If ShoSub.Checked Then stm &= SubStr & "<br>"
            If ShoAut.Checked Then stm &= AutStr & "<br>"
            If ShoKey.Checked Then stm &= KeyStr & "<br>"
            If ShoCom.Checked Then stm &= ComStr & "<br>"
            If ShoLsb.Checked Then stm &= LsbStr & "<br>"
            If ShoRev.Checked Then stm &= RevStr & "<br>"
            If ShoEdt.Checked Then stm &= EdtStr & "<br>"
            If ShoCre.Checked Then stm &= CreStr & "<br>"
            If ShoMod.Checked Then stm &= ModStr & "<br>"
            If ShoHyp.Checked Then stm &= HypStr & "<br>"
            If ShoCus.Checked Then stm &= CusStr & "<br>"

            ' Remove Trailing Line Feed
            If stm.EndsWith("<br>") Then stm = stm.Substring(0, stm.Length - 4)

            ' Add Column To Table
            sb.Append(stm)
            sb.Append(efnt)
            sb.Append("</td>")

            ' End Row If Full
            If ccnt = ColCnt.Tag Then
              sb.Append("</tr>")
              If fcnt < FilLst.SelectedItems.Count Then sb.Append("<tr>")
              ccnt = 0
            End If

          End If

        Next

        ' Close Table
        sb.Append("</table>")

      End If

      ' Close HTML Tags
      sb.Append("</div></body></html>")

      ' Write Array To File
      Using sw As New StreamWriter(TmpHtm, False, System.Text.Encoding.Default)
        sw.Write(sb.ToString)
        sw.Close()
      End Using

      ' Use WebBrowser to Display Temporary File
      WebWin.SuspendLayout()
      WebWin.Navigate(TmpHtm)
      Do While WebWin.IsBusy
        DoEvents()
      Loop
      WebWin.ResumeLayout()

    End If

  End Sub

#End Region

End Class
