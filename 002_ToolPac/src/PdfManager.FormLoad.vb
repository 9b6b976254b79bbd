Imports System.IO
Imports O2S.Components.PDFView4NET

Partial Public Class PdfManager
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
    Public WithEvents CnvRnd As System.Windows.Forms.CheckBox
    Public WithEvents ZomExt As System.Windows.Forms.CheckBox
    Public WithEvents ImpPth As System.Windows.Forms.CheckBox
    Public WithEvents ImpImg As System.Windows.Forms.CheckBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents ImpFil As System.Windows.Forms.CheckBox
    Public WithEvents ImpTxt As System.Windows.Forms.CheckBox
    Public WithEvents ImgCon As System.Windows.Forms.CheckBox
    Public WithEvents ClsCom As System.Windows.Forms.CheckBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents SubFol As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents InsGap As System.Windows.Forms.TextBox
    Public WithEvents ImgOcr As System.Windows.Forms.CheckBox
    Public WithEvents TxtPar As System.Windows.Forms.CheckBox
#End Region 'Windows Form Designer generated code
    ''' <summary>
    ''' Writes each setting to the registry under "ToolPac" and ObjKey. The value names must match
    ''' the ones MainForm_Load reads back, or a setting returns to its default on the next start.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        Call RegPutValue("ToolPac", ObjKey, "ImgFmt", ImgFmt)
        Call RegPutValue("ToolPac", ObjKey, "ImgRes", ImgRes)
        Call RegPutValue("ToolPac", ObjKey, "ImgExt", ImgExt.Text)
        Call RegPutValue("ToolPac", ObjKey, "InsGap", InsGap.Text)
        Call RegPutValue("ToolPac", ObjKey, "InsScl", InsScl.Text)
        Call RegPutValue("ToolPac", ObjKey, "InsRot", InsRot.Text)
        Call RegPutValue("ToolPac", ObjKey, "SubFol", SubFol.Text)
        Call RegPutValue("ToolPac", ObjKey, "TotPix", TotPix.Text)
        Call RegPutValue("ToolPac", ObjKey, "BakSol", BakSol.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ClsCom", ClsCom.Checked)
        Call RegPutValue("ToolPac", ObjKey, "CnvRnd", CnvRnd.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ImgCon", ImgCon.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ImgOcr", ImgOcr.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ImgVec", ImgVec.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ImpFil", ImpFil.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ImpImg", ImpImg.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ImpPth", ImpPth.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ImpTxt", ImpTxt.Checked)
        Call RegPutValue("ToolPac", ObjKey, "InsExp", InsExp.Checked)
        Call RegPutValue("ToolPac", ObjKey, "TxtPar", TxtPar.Checked)
        Call RegPutValue("ToolPac", ObjKey, "UseWgt", UseWgt.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ZomExt", ZomExt.Checked)
        ' The viewer document is closed and then disposed, so it releases the loaded PDF as the
        ' form goes away.
        VueDoc.Close()
        VueDoc.Dispose()
    End Sub
    ''' <summary>
    ''' Escape reaches this handler even when a child control has focus, because KeyPreview is
    ''' turned on during load.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    ''' <summary>
    ''' Restores each setting saved by MainForm_FormClosing under the same "ToolPac" and ObjKey
    ''' names, and falls back to the given default when a value is absent; for example, a first run
    ''' starts with PNG images at resolution 100 and with the four import boxes checked.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim FldLoc As String
        VueDoc.SerialNumber = My.Resources.PdfVueSer
        ' The current panel width is the default, so with no saved value the splitter stays where
        ' the designer placed it.
        SplCon.SplitterDistance = RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        ImgExt.Items.AddRange(New String() {"BMP", "GIF", "JPG", "PNG", "TIF"})
        ' Every loaded document becomes a child node of TopNod; the assemble, search and page-mark
        ' routines walk TopNod.Nodes in order.
        TopNod = PdfTre.Nodes.Add("Main", "PDF Files", "TopNod", "TopNod")
        ImgFmt = RegGetValue("ToolPac", ObjKey, "ImgFmt", "PNG")
        ImgRes = RegGetValue("ToolPac", ObjKey, "ImgRes", "100")
        ' The format and resolution are stored in the ImgFmt and ImgRes fields, which the image
        ' export uses. These calls bring the controls into line with those values.
        Call ImgCheck(ImgFmt)
        Call ResCheck(Format(ImgRes, "000"))
        RotAng.Text = "0"
        ImgExt.Text = RegGetValue("ToolPac", ObjKey, "ImgExt", "PNG")
        InsGap.Text = RegGetValue("ToolPac", ObjKey, "InsGap", "25.0")
        InsScl.Text = RegGetValue("ToolPac", ObjKey, "InsScl", "1.0")
        InsRot.Text = RegGetValue("ToolPac", ObjKey, "InsRot", "0.0")
        SubFol.Text = RegGetValue("ToolPac", ObjKey, "SubFol", "")
        TotPix.Text = RegGetValue("ToolPac", ObjKey, "TotPix", "")
        BakSol.Checked = RegGetValue("ToolPac", ObjKey, "BakSol", False)
        ClsCom.Checked = RegGetValue("ToolPac", ObjKey, "ClsCom", False)
        CnvRnd.Checked = RegGetValue("ToolPac", ObjKey, "CnvRnd", False)
        ImgCon.Checked = RegGetValue("ToolPac", ObjKey, "ImgCon", False)
        ImgOcr.Checked = RegGetValue("ToolPac", ObjKey, "ImgOcr", False)
        ImgVec.Checked = RegGetValue("ToolPac", ObjKey, "ImgVec", False)
        ImpFil.Checked = RegGetValue("ToolPac", ObjKey, "ImpFil", True)
        ImpImg.Checked = RegGetValue("ToolPac", ObjKey, "ImpImg", True)
        ImpPth.Checked = RegGetValue("ToolPac", ObjKey, "ImpPth", True)
        ImpTxt.Checked = RegGetValue("ToolPac", ObjKey, "ImpTxt", True)
        InsExp.Checked = RegGetValue("ToolPac", ObjKey, "InsExp", False)
        TxtPar.Checked = RegGetValue("ToolPac", ObjKey, "TxtPar", False)
        UseWgt.Checked = RegGetValue("ToolPac", ObjKey, "UseWgt", False)
        ZomExt.Checked = RegGetValue("ToolPac", ObjKey, "ZomExt", True)
        ' The viewer starts by fitting the whole page; FilLod_Click and
        ' PagLst_SelectedIndexChanged later restore FitPage for each page shown.
        VueWin.ZoomMode = PDFZoomMode.FitPage
        Me.KeyPreview = True
        TabCon.SelectedTab = TabCon.TabPages(FrmOpt)
        ' LstPag holds the caption of the previous tab, which TabCon_Selected compares against
        ' "Settings".
        LstPag = TabCon.SelectedTab.Text
        Process.Enabled = False
        ' Handlers that return early while IsInit is set begin to act only from here, so the
        ' control values assigned above do not rotate a page or change the view.
        IsInit = False
        ' When tesseract.exe sits beside the program, the download button is disabled. Otherwise
        ' the OCR option is disabled until WebLod_Click installs the files.
        FldLoc = My.Application.Info.DirectoryPath & "\tesseract.exe"
        If File.Exists(FldLoc) Then
            WebLod.Enabled = False
        Else
            ImgOcr.Enabled = False
        End If
    End Sub
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The splitter handler runs once here so that the progress bar is sized before the user
        ' moves the splitter.
        MainSplit_SplitterMoved(Nothing, Nothing)
    End Sub
    Private Sub MainSplit_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplCon.SplitterMoved
        ' The progress bar fills the status strip except for its label and a 6-pixel margin; a
        ' 400-pixel strip with a 100-pixel label gives a 294-pixel bar.
        ProBar.Width = PdfSta.Width - ProLab.Width - 6
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        Call ShowHelp(ActEdt(), ObjKey)
    End Sub
    ''' <summary>
    ''' The viewer document is closed only when neither the previous tab nor the new tab is
    ''' "Settings". Switching to or from Settings keeps the loaded PDF, and LstPag is updated on
    ''' every path.
    ''' </summary>
    Private Sub TabCon_Selected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles TabCon.Selected
        If IsInit Then
            GoTo AllDon
        ElseIf LstPag = "Settings" Then
            GoTo AllDon
        ElseIf TabCon.SelectedTab.Text = "Settings" Then
            GoTo AllDon
        ElseIf True Then
            VueWin.Document.Close()
        End If
AllDon:
        LstPag = TabCon.SelectedTab.Text
    End Sub
    ''' <summary>
    ''' Downloads the OCR zip to the temp folder, unpacks it into the program folder, and then swaps
    ''' which of WebLod and ImgOcr is enabled.
    ''' </summary>
    Private Sub WebLod_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WebLod.Click
        Dim UrlAdd As String
        Dim FilDat As String
        Dim StrBeg As DateTime
        If MsgBox("This will download additional files to your ToolPac program folder necessary for optical character recognition.   These files are 17.5mb zipped and require a (non firewalled) internet connection to download." & vbCrLf & vbCrLf & _
                   "Do you want to continue?", MsgBoxStyle.OkCancel, "Download OCR Support") = MsgBoxResult.Ok Then
            UrlAdd = "https://downloads.example/patches/toolpac/tesseract.zip"
            FilDat = Path.GetTempPath & "tesseract.zip"
            ' Any earlier copy of the zip is removed first, so a later existence check cannot find
            ' a stale file.
            File.Delete(FilDat)
            StrBeg = Now()
            Call EchoString(ActEdt(), "DS> Downloading OCR Support ... ", False)
            DoEvents()
            ' A failed download reports the error and leaves both buttons as they were.
            Try
                My.Computer.Network.DownloadFile(UrlAdd, FilDat)
            Catch ERR As Exception
                Call EchoString(ActEdt(), "DS> Downloading OCR Support ... failed", True)
                MsgBox(ERR.Message, MsgBoxStyle.Exclamation, "Download OCR Support")
                Exit Sub
            End Try
            ' The elapsed time is shown in seconds with three decimals, such as "2.345 Seconds".
            Call EchoString(ActEdt(), "DS> Downloading OCR Support ... " & Now().Subtract(StrBeg).TotalSeconds.ToString("0.000 Seconds"), True)
            DoEvents()
            ' Extraction runs only if the downloaded file is actually present.
            If File.Exists(FilDat) Then
                StrBeg = Now()
                Call EchoString(ActEdt(), "DS> Extracting OCR Support ... ", False)
                DoEvents()
                DecompressZip(FilDat, My.Application.Info.DirectoryPath)
                File.Delete(FilDat)
                Call EchoString(ActEdt(), "DS> Extracting OCR Support ... " & Now().Subtract(StrBeg).TotalSeconds.ToString("0.000 Seconds"), True)
                DoEvents()
                WebLod.Enabled = False
                ImgOcr.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the chosen PDF into the viewer and lists one "Page N" entry per page, numbered from 1.
    ''' </summary>
    Private Sub FilLod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilLod.Click
        Dim NewFil As OpenFileDialog
        Dim StrNam As String
        NewFil = New OpenFileDialog()
        NewFil.Filter = "Adobe Portable Document Files (*.pdf)|*.pdf"
        NewFil.Title = "Select File"
        If NewFil.ShowDialog() = DialogResult.OK Then
            StrNam = NewFil.FileName
            Me.Cursor = Cursors.WaitCursor
            DoEvents()
            VueWin.Cursor = Cursors.WaitCursor
            DoEvents()
            Try
                ' PdfFil is set before loading and cleared if loading fails. The check after the
                ' Try block enables Process only when a file loaded.
                PdfFil = StrNam
                PagLst.Items.Clear()
                VueDoc.Load(StrNam)
                For I As Int16 = 1 To VueDoc.PageCount
                    PagLst.Items.Add("Page " & I.ToString)
                Next
                ' Selecting the first entry raises PagLst_SelectedIndexChanged, which shows page
                ' one and sets the rotation box.
                PagLst.SelectedIndex = 0
                Me.Text = "ToolPac PDF Import [" & PdfFil & "]"
                Process.Enabled = True
            Catch ERR As Exception
                PdfFil = ""
                MsgBox(ERR.ToString)
            Finally
                ' The zoom box is refreshed even when loading fails, showing the zoom rounded to a
                ' whole number.
                ZomPer.Text = CInt(VueWin.Zoom)
            End Try
            VueWin.Cursor = Cursors.Default
            DoEvents()
            Me.Cursor = Cursors.Default
            DoEvents()
            Process.Enabled = (PdfFil <> "")
        End If
    End Sub
    ''' <summary>
    ''' Shows the page picked in the list, but only when exactly one entry is selected. The status
    ''' line always ends with the count of selected entries.
    ''' </summary>
    Private Sub PagLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PagLst.SelectedIndexChanged
        If IsInit Then Exit Sub
        If Not PagLst.SelectedItems.Count = 1 Then
            GoTo AllDon
        End If
        Me.Cursor = Cursors.WaitCursor
        DoEvents()
        VueWin.SuspendLayout()
        ' The mode passes through FitWidth and FitHeight before FitPage, so it changes even when
        ' it was already FitPage.
        VueWin.ZoomMode = PDFZoomMode.FitWidth
        VueWin.ZoomMode = PDFZoomMode.FitHeight
        VueWin.ZoomMode = PDFZoomMode.FitPage
        ' The list index is zero-based; the same value indexes Document.Pages here and in
        ' RotAng_SelectedIndexChanged.
        VueWin.PageNumber = PagLst.SelectedIndex
        VueWin.ResumeLayout()
        Me.Cursor = Cursors.Default
        DoEvents()
        ' The rotation box follows the page's stored rotation. Because IsInit is clear by now,
        ' setting its text also runs RotAng_SelectedIndexChanged, which applies the same rotation
        ' again.
        Select Case VueWin.Document.Pages(VueWin.PageNumber).Rotation
            Case PDFPageRotation.Rotate0 : RotAng.Text = "0"
            Case PDFPageRotation.Rotate90 : RotAng.Text = "90"
            Case PDFPageRotation.Rotate180 : RotAng.Text = "180"
            Case PDFPageRotation.Rotate270 : RotAng.Text = "270"
        End Select
        ' The page label is one-based, so list index 4 shows as page 5.
        PagLab.Text = PagLst.SelectedIndex + 1
        PagSta.Text = "(1) Page Selected"
AllDon:
        ' This line runs on every path, so the shown count always matches the selection.
        PagSta.Text = "(" & PagLst.SelectedItems.Count & ") Pages Selected"
    End Sub
End Class
