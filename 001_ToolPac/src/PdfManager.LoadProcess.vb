Imports System.IO
Imports Teigha.DatabaseServices
Imports O2S.Components.PDFView4NET
Imports O2S.Components.PDFView4NET.Text

Partial Public Class PdfManager
    Inherits Form
    ''' <summary>
    ''' Restores the form from values stored under "ToolPac" and ObjKey, with the last argument of
    ''' each RegGetValue call as the fallback. Handlers that test IsInit act only once it is False,
    ''' which happens here after all controls are filled.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        VueDoc.SerialNumber = My.Resources.PdfVueSer
        ' The splitter falls back to the current Panel1 width, so the layout is unchanged when
        ' nothing is stored.
        SplCon.SplitterDistance = RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        ImgExt.Items.AddRange(New String() {"BMP", "GIF", "JPG", "PNG", "TIF"})
        ' The root node's key "TopNod" starts with "Top", which PdfTre_Click uses to show TopMnu.
        ' Loaded files become its children, and PagesClearAll, PagesSelectAll and SearchText
        ' iterate over them.
        TopNod = PdfTre.Nodes.Add("Main", "PDF Files", "TopNod", "TopNod")
        ImgFmt = RegGetValue("ToolPac", ObjKey, "ImgFmt", "PNG")
        ImgRes = RegGetValue("ToolPac", ObjKey, "ImgRes", "100")
        ImgCheck(ImgFmt)
        ' The stored resolution is passed to ResCheck in three-digit form.
        ResCheck(Format(ImgRes, "000"))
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
        VueWin.ZoomMode = PDFZoomMode.FitVisible
        KeyPreview = True
        ' LstPag records the restored tab's caption, so TabCon_Selected can compare the old and
        ' new tabs on the next switch.
        TabCon.SelectedTab = TabCon.TabPages(FrmOpt)
        LstPag = TabCon.SelectedTab.Text
        ' Process stays disabled until FilLod_Click loads a file that gives a valid PdfFil.
        Process.Enabled = False
        IsInit = False
        ' OCR support is detected by tesseract.exe beside the program. When it is present the
        ' download button is disabled; when it is absent the OCR option is disabled until
        ' WebLod_Click installs it.
        If File.Exists(My.Application.Info.DirectoryPath & "/" & "tesseract.exe") Then
            WebLod.Enabled = False
        Else
            ImgOcr.Enabled = False
        End If
    End Sub
    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Calls the splitter handler once the form has its final size, so the progress bar fits
        ' from the start. The handler ignores its arguments, so Nothing is safe to pass here.
        MainSplit_SplitterMoved(Nothing, Nothing)
    End Sub
    Private Sub MainSplit_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplCon.SplitterMoved
        ' The progress bar fills the status strip beside its label, less 6 pixels. For example, a
        ' strip 600 wide with a label 120 wide gives 474.
        ProBar.Width = PdfSta.Width - ProLab.Width - 6
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub TabCon_Selected(sender As Object, e As TabControlEventArgs) Handles TabCon.Selected
        If Not IsInit Then
            ' Moving between two working tabs closes the viewer's document and clears LstFil, so
            ' the next tree selection reloads its file. Moving to or from "Settings" keeps the
            ' document open.
            If LstPag <> "Settings" AndAlso TabCon.SelectedTab.Text <> "Settings" Then
                VueWin.Document.Close()
                LstFil = ""
            End If
        End If
        LstPag = TabCon.SelectedTab.Text
    End Sub
    Private Sub WebLod_Click(sender As Object, e As EventArgs) Handles WebLod.Click
        ' Only OK continues. Cancel leaves the buttons as they are.
        Dim msgReturn As MsgBoxResult = MsgBox("This will download additional files to your ToolPac program folder necessary for optical character recognition.   These files are 17.5mb zipped and require a (non firewalled) internet connection to download." & vbCrLf & vbCrLf & "Do you want to continue?", MsgBoxStyle.OkCancel, "Download OCR Support")
        If msgReturn = MsgBoxResult.Ok Then
            Dim tesPth As String = Path.GetTempPath
            Dim ocrPth As String = "https://downloads.example/patches/toolpac/tesseract.zip"
            Dim zipFil As String = tesPth & "tesseract.zip"
            ' Removes any zip left in the temp folder by an earlier run. File.Delete does not
            ' throw when the file is missing.
            File.Delete(zipFil)
            Dim msgStp As DateTime = Now
            EchoString(ActEdt, "DS> Downloading OCR Support ... ", False)
            ' Lets the echoed text paint before the download blocks the UI thread.
            DoEvents()
            Try
                My.Computer.Network.DownloadFile(ocrPth, zipFil)
            Catch eX As Exception
                MsgBox("" & eX.Message, MsgBoxStyle.Exclamation, "Download OCR Support")
                Exit Sub
            End Try
            EchoString(ActEdt, "DS> Downloading OCR Support ... " & Now.Subtract(msgStp).TotalSeconds.ToString("0.000 Seconds"), True)
            DoEvents()
            ' Extraction and the button swap happen only if the zip arrived.
            If File.Exists(zipFil) Then
                msgStp = Now
                EchoString(ActEdt, "DS> Extracting OCR Support ... ", False)
                DoEvents()
                ' Unpacks into the program folder, which is where Load looks for tesseract.exe.
                DecompressZip(zipFil, My.Application.Info.DirectoryPath)
                File.Delete(zipFil)
                EchoString(ActEdt, "DS> Extracting OCR Support ... " & Now.Subtract(msgStp).TotalSeconds.ToString("0.000 Seconds"), True)
                DoEvents()
                WebLod.Enabled = False
                ImgOcr.Enabled = True
            End If
        End If
    End Sub
    Private Sub FilLod_Click(sender As Object, e As EventArgs) Handles FilLod.Click
        Dim opnFilDlg As New OpenFileDialog
        opnFilDlg.Filter = "Adobe Portable Document Files (*.pdf)|*.pdf"
        opnFilDlg.Title = "Select File"
        If opnFilDlg.ShowDialog() = DialogResult.OK Then
            Dim cFile As String = opnFilDlg.FileName
            Cursor = Cursors.WaitCursor
            DoEvents()
            VueWin.Cursor = Cursors.WaitCursor
            DoEvents()
            Try
                PdfFil = cFile
                PagLst.Items.Clear()
                ' LstFil is cleared so a later tree selection does not assume its file is already
                ' in the viewer.
                LstFil = ""
                VueDoc.Load(cFile)
                ' One "Page n" entry per page, numbered from 1. The list index is therefore the
                ' zero-based page index.
                For pPag As Short = 1 To VueDoc.PageCount
                    PagLst.Items.Add("Page " & pPag.ToString)
                Next
                ' Selecting the first entry raises PagLst_SelectedIndexChanged, which shows page
                ' 1. A document with no pages makes this throw, and the Catch then clears PdfFil.
                PagLst.SelectedIndex = 0
                Me.Text = "ToolPac PDF Import [" & PdfFil & "]"
            Catch eX As Exception
                ' Clearing PdfFil keeps Process disabled through the check below.
                PdfFil = ""
                MsgBox("" & eX.ToString)
            Finally
                ' The zoom box shows the viewer's zoom whether or not the load succeeded.
                ZomPer.Text = CInt(VueWin.Zoom)
            End Try
            VueWin.Cursor = Cursors.Default
            DoEvents()
            Cursor = Cursors.Default
            DoEvents()
            Process.Enabled = SupExtStrings.IsValid(PdfFil)
        End If
    End Sub
    Private Sub PagLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PagLst.SelectedIndexChanged
        If Not IsInit Then
            ' Only a single selection changes the preview. A multi-page selection just updates the
            ' count below.
            If PagLst.SelectedItems.Count = 1 Then
                Cursor = Cursors.WaitCursor
                DoEvents()
                VueWin.SuspendLayout()
                ' Stepping through FitWidth and FitHeight makes the final FitVisible assignment a
                ' real change of mode, so the new page is fitted even when FitVisible was already
                ' set.
                VueWin.ZoomMode = PDFZoomMode.FitWidth
                VueWin.ZoomMode = PDFZoomMode.FitHeight
                VueWin.ZoomMode = PDFZoomMode.FitVisible
                ' The list index is used as the viewer's zero-based page number. The page label
                ' adds 1 for display.
                VueWin.PageNumber = PagLst.SelectedIndex
                VueWin.ResumeLayout()
                Cursor = Cursors.Default
                DoEvents()
                ' RotAng mirrors the stored rotation of the shown page. Rotations other than these
                ' four leave the previous text.
                Select Case VueWin.Document.Pages(VueWin.PageNumber).Rotation
                    Case PDFPageRotation.Rotate0
                        RotAng.Text = "0"
                    Case PDFPageRotation.Rotate90
                        RotAng.Text = "90"
                    Case PDFPageRotation.Rotate180
                        RotAng.Text = "180"
                    Case PDFPageRotation.Rotate270
                        RotAng.Text = "270"
                End Select
                PagLab.Text = PagLst.SelectedIndex + 1
                PagSta.Text = "(1) Page Selected"
            End If
            ' The count is shown for every selection, for example "(3) Pages Selected".
            PagSta.Text = "(" & PagLst.SelectedItems.Count & ") Pages Selected"
        End If
    End Sub
    Private Sub Process_Click(sender As Object, e As EventArgs) Handles Process.Click
        If SupExtStrings.IsValid(PdfFil) Then
            ' PrcSpc must hold the current options before ReadFile runs, so the settings are
            ' copied here first.
            GetAllSettings()
            Dim insPnt As New PointXYZ
            ' The insertion text boxes are converted implicitly, so they must hold numbers.
            ' PntPik_Click fills them in 0.00 form.
            insPnt.X = InsHor.Text
            insPnt.Y = InsVer.Text
            Dim Offset As Double = 0
            Dim ptMin As New PointXYZ
            Dim ptMax As New PointXYZ
            ' Extents start inverted so the first page's box replaces them. If no page yields
            ' objects they stay inverted, and the zoom check after the loop is skipped.
            ptMin.X = Double.MaxValue
            ptMin.Y = Double.MaxValue
            ptMax.X = Double.MinValue
            ptMax.Y = Double.MinValue
            Cursor = Cursors.WaitCursor
            DoEvents()
            For Each pPag As Integer In PagLst.SelectedIndices
                Dim objMtx As Drawing2D.Matrix = Nothing
                ' Selected indices are zero-based, while ReadFile is given a one-based page
                ' number.
                Dim lstObj As List(Of Object) = ReadFile(PdfFil, pPag + 1, PrcSpc, Nothing)
                If lstObj.Count > 0 Then
                    Dim anoNam As String = BlockAddAnonX()
                    ' Each page goes into its own anonymous block, which is then inserted with the
                    ' form's scale and rotation.
                    DbDrawObjects(ActDbs, anoNam, lstObj, "DSMW_XDATA")
                    Dim insDef As New DsInsertX
                    insDef.BlkNam = anoNam
                    insDef.InsPnt = insPnt
                    insDef.Scale = XYZ2PNT(InsScl.Text, InsScl.Text, InsScl.Text)
                    insDef.Rotate = Deg2Rad(InsRot.Text.ToDouble)
                    Dim insID As Long = InsertAddX("", insDef, Nothing)
                    Dim minPt As PointXYZ
                    Dim maxPt As PointXYZ
                    ObjBoundingBoxX(insID, minPt, maxPt)
                    ptMin.X = Math.Min(ptMin.X, minPt.X)
                    ptMin.Y = Math.Min(ptMin.Y, minPt.Y)
                    ptMax.X = Math.Max(ptMax.X, maxPt.X)
                    ptMax.Y = Math.Max(ptMax.Y, maxPt.Y)
                    ' Offset is this insert's width, so pages are laid side by side. For example,
                    ' a page 200 wide with a gap of 25 moves the next insertion point 225 to the
                    ' right.
                    Offset = maxPt.X - minPt.X
                    If InsExp.Checked Then
                        ' On a successful explode, the remaining inserts of the anonymous block
                        ' are deleted and the block is purged, leaving loose entities. On failure
                        ' the insert and block both remain.
                        If Not InsertExplodeX(insID) Then
                            MsgBox("Error Exploding Insert", MsgBoxStyle.Exclamation, ObjKey)
                        Else
                            InsertDeleteAll(anoNam)
                            BlockPurgeX(anoNam)
                        End If
                    End If
                Else
                    ' A page that yields nothing keeps the previous Offset (0 for the first page),
                    ' so the insertion point still advances by that width plus the gap.
                    MsgBox("No Objects Extracted", MsgBoxStyle.Exclamation, Me.Text)
                End If
                PagSta.Text = "Page[" & pPag + 1 & "] Complete"
                insPnt.X += Offset + InsGap.Text.ToDouble
            Next
            Cursor = Cursors.Default
            DoEvents()
            ' Zooms to the combined extents of all inserts with a 0.05 margin factor.
            If ZomExt.Checked AndAlso ptMin.X <= ptMax.X AndAlso ptMin.Y <= ptMax.Y Then ZoomWindow(ActEdt, XYZ2P3D(ptMin), XYZ2P3D(ptMax), 0.05F)
            If ClsCom.Checked Then Close()
        Else
            MsgBox("No File Loaded", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    Private Sub PntPik_Click(sender As Object, e As EventArgs) Handles PntPik.Click
        ' The form is hidden so a point can be picked in the drawing, and Show runs whether or not
        ' the pick succeeds.
        Hide()
        Dim pnt As PointXYZ = Nothing
        Dim bas As New PointXYZ
        ' A cancelled pick leaves the insertion boxes unchanged.
        If PmtGetPoint("DS> Pick Insertion Point: ", bas, pnt, False, False) Then
            InsHor.Text = Format(pnt.X, "0.00")
            InsVer.Text = Format(pnt.Y, "0.00")
        End If
        Show()
    End Sub
    ''' <summary>
    ''' Copies the form's options into PrcSpc, the structure that ReadFile receives. Empty or
    ''' invalid pixel text becomes 0.
    ''' </summary>
    Public Sub GetAllSettings()
        With PrcSpc
            .BakSol = BakSol.Checked
            .CnvRnd = CnvRnd.Checked
            .ImgCon = ImgCon.Checked
            .ImgExt = ImgExt.Text
            .ImgOcr = ImgOcr.Checked
            .ImgVec = ImgVec.Checked
            .ImpFil = ImpFil.Checked
            .ImpImg = ImpImg.Checked
            .ImpPth = ImpPth.Checked
            .ImpTxt = ImpTxt.Checked
            .SubFol = SubFol.Text
            .TxtPar = TxtPar.Checked
            .UseWgt = UseWgt.Checked
            If SupExtStrings.IsValid(TotPix.Text) Then
                .TotPix = TotPix.Text
            Else
                .TotPix = 0
            End If
        End With
    End Sub
    Private Sub PdfPagClrAll_Click(sender As Object, e As EventArgs) Handles PdfPagClrAll.Click
        ' Works on the children of the selected file node. "PagAdd" is the mark that the export
        ' and extract routines look for.
        For Each pagNod As TreeNode In PdfTre.SelectedNode.Nodes
            pagNod.ImageKey = "PagStd"
            pagNod.SelectedImageKey = "PagStd"
        Next
    End Sub
    Private Sub PdfPagSelAll_Click(sender As Object, e As EventArgs) Handles PdfPagSelAll.Click
        For Each pagNod As TreeNode In PdfTre.SelectedNode.Nodes
            pagNod.ImageKey = "PagAdd"
            pagNod.SelectedImageKey = "PagAdd"
        Next
    End Sub
    Private Sub PdfExpDwg_Click(sender As Object, e As EventArgs) Handles PdfExpDwg.Click
        ExportDwg(PdfTre.SelectedNode)
    End Sub
    Private Sub PdfExpImg_Click(sender As Object, e As EventArgs) Handles PdfExpImg.Click
        ExportImg(PdfTre.SelectedNode)
    End Sub
    Private Sub PdfExpLyo_Click(sender As Object, e As EventArgs) Handles PdfExpLyo.Click
        Dim lstLay As New List(Of String)
        ' Layout names are read inside a transaction, which is committed once the list is copied.
        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
            lstLay.AddRange(SupExtEditor.LayoutList(ActEdt).ToArray)
            tr.Commit()
        End Using
        ' Every page layout is copied from "Source", so without it nothing is exported.
        If lstLay.Contains("Source") Then
            Dim msgTxt As String = "Enter the scale factor for placing the block into the paper space sheets, this value is usually a very small number."
            Dim dftVal As String = "0.0066"
            Dim dftRot As String = "0.0"
            Dim newVal As String = InputWindow(msgTxt, "Export Layouts", dftVal)
            ' A cancelled or empty scale prompt does nothing. The value is converted with CDbl
            ' below, so it must be numeric.
            If SupExtStrings.IsValid(newVal) Then
                Cursor = Cursors.WaitCursor
                DoEvents()
                Dim ctrInt As Int16 = 0
                Dim selNod As TreeNode = PdfTre.SelectedNode
                Dim filNam As String = selNod.Name
                Dim filPth As String = selNod.Tag
                ' The file node's Tag holds the folder and its Name holds the file name without
                ' ".pdf".
                Dim pdfFil As String = filPth & "/" & filNam & ".pdf"
                For Each pagNod As TreeNode In selNod.Nodes
                    If pagNod.ImageKey = "PagAdd" Then
                        pagNod.ImageKey = "PagCog"
                        DoEvents()
                        ' CONFIGURE PAGE LAYOUT SETTING (NAME AND LAYOUT SETTINGS)
                        Dim useNam As String = filNam & " (" & Format(pagNod.Index + 1, "000") & ")"
                        Dim useBlk As String = BlockAddAnonX()
                        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
                            ' Creates the page's layout as a copy of "Source" under the name built
                            ' from the file name and the three-digit page number.
                            LayoutCopy(ActEdt, "Source", useNam, True)
                            tr.Commit()
                        End Using
                        ' GET THE PDF OBJECTS TO BE CONFIGURED AND INSERTED
                        GetAllSettings()
                        Dim pdfLst As List(Of Object) = ReadFile(pdfFil, pagNod.Index + 1, PrcSpc, Nothing)
                        DbDrawObjects(ActDbs, useBlk, pdfLst, "DSMW_XDATA")
                        ' Items 0 and 1 are used as the block's corner points. Abs makes the
                        ' height independent of their order.
                        Dim extPts As List(Of PointXYZ) = BlockExtentsX(useBlk)
                        Dim insDef As New DsInsertX
                        insDef.BlkNam = useBlk
                        insDef.InsPnt.X = 0
                        ' The Y offset is the scaled block height. For example, a height of 1500
                        ' at 0.0066 gives 9.9.
                        insDef.InsPnt.Y = (Math.Abs(extPts.Item(1).Y - extPts.Item(0).Y) * CDbl(newVal))
                        insDef.Scale = XYZ2PNT(CDbl(newVal), CDbl(newVal), CDbl(newVal))
                        insDef.Rotate = Deg2Rad(CDbl(dftRot))
                        Dim insID As Long = InsertAddX(useNam, insDef, Nothing)
                        If Not InsertExplodeX(insID) Then
                            MsgBox("Error Exploding Insert", MsgBoxStyle.Exclamation, Me.Text)
                        Else
                            InsertDeleteAll(useBlk)
                            BlockPurgeX(useBlk)
                        End If
                        ' Resetting to "PagStd" clears the page's export mark once it is done.
                        pagNod.ImageKey = "PagStd"
                        pagNod.SelectedImageKey = "PagStd"
                        DoEvents()
                    End If
                    ctrInt = ctrInt + 1
                    ' Every node advances the bar, marked or not. For example, 5 of 8 gives 62.5,
                    ' which the implicit conversion rounds to 62.
                    ProBar.Value = ctrInt / selNod.Nodes.Count * 100
                Next
                Cursor = Cursors.Default
                DoEvents()
            End If
        Else
            MsgBox("Layout named 'Source' not found", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    Private Sub PdfExtImg_Click(sender As Object, e As EventArgs) Handles PdfExtImg.Click
        ExtractImg(PdfTre.SelectedNode)
    End Sub
    Private Sub PdfExtPag_Click(sender As Object, e As EventArgs) Handles PdfExtPag.Click
        ExtractPag(PdfTre.SelectedNode)
    End Sub
    Private Sub PdfExtTxt_Click(sender As Object, e As EventArgs) Handles PdfExtTxt.Click
        ExtractTxt(PdfTre.SelectedNode)
    End Sub
    Private Sub DesStd_Click(sender As Object, e As EventArgs) Handles DesStd.Click
        PdfTre.SelectedNode.ImageKey = "PagStd"
        PdfTre.SelectedNode.SelectedImageKey = "PagStd"
    End Sub
    Private Sub DesAdd_Click(sender As Object, e As EventArgs) Handles DesAdd.Click
        PdfTre.SelectedNode.ImageKey = "PagAdd"
        PdfTre.SelectedNode.SelectedImageKey = "PagAdd"
    End Sub
    Private Sub PdfTre_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles PdfTre.AfterSelect
        ' Only page nodes preview. IsInit suppresses this while the tree is being built.
        If PdfTre.SelectedNode.ImageKey.StartsWith("Pag") AndAlso Not IsInit Then
            PdfTre.Cursor = Cursors.WaitCursor
            DoEvents()
            Dim pagNod As TreeNode = PdfTre.SelectedNode
            Dim tagNod As TreeNode = pagNod.Parent
            Dim filNam As String = tagNod.Name
            Dim filPth As String = tagNod.Tag
            Dim pdfFil As String = filPth & "/" & filNam & ".pdf"
            ' The PDF is reloaded only when the selected page belongs to a different file than the
            ' one last shown.
            If pdfFil <> LstFil Then
                VueDoc.Load(pdfFil)
                LstFil = pdfFil
            End If
            ' The node's index within its file node is used as the page number, so page nodes must
            ' stay in page order.
            VueWin.PageNumber = PdfTre.SelectedNode.Index
            VueWin.ZoomMode = PDFZoomMode.FitHeight
            VueWin.ZoomMode = PDFZoomMode.FitVisible
            ' Pages marked by SearchText get the last search phrase highlighted.
            If SupExtStrings.IsValid(SrcWrd) AndAlso PdfTre.SelectedNode.ImageKey = "PagFnd" Then
                VueWin.SearchText(SrcWrd, CType(1, PDFHighlightSearchResultsMode))
            End If
            PdfTre.Cursor = Cursors.Default
            DoEvents()
        End If
    End Sub
    Private Sub PdfTre_Click(sender As Object, e As EventArgs) Handles PdfTre.Click
        ' LstBtn and LstPnt hold the last mouse button and position. The node under that point is
        ' selected first, so the menu acts on it.
        If LstBtn = MouseButtons.Right Then
            Dim selNod As TreeNode = PdfTre.GetNodeAt(LstPnt)
            If selNod IsNot Nothing Then
                PdfTre.SelectedNode = selNod
                ' The icon prefix chooses the menu: root, file or page.
                If selNod.ImageKey.StartsWith("Top") Then
                    TopMnu.Show(PdfTre, LstPnt)
                ElseIf selNod.ImageKey.StartsWith("Fol") Then
                    PdfMnu.Show(PdfTre, LstPnt)
                ElseIf selNod.ImageKey.StartsWith("Pag") Then
                    PagMnu.Show(PdfTre, LstPnt)
                End If
            End If
        End If
    End Sub
    Private Sub PdfTre_DoubleClick(sender As Object, e As EventArgs) Handles PdfTre.DoubleClick
        Dim msgNod As TreeNode = PdfTre.SelectedNode
        If msgNod.ImageKey.StartsWith("Fol") Then
            ' A closed file node builds its page nodes the first time it opens. Later opens reuse
            ' them.
            If msgNod.ImageKey = "FolCls" Then
                If msgNod.Nodes.Count = 0 Then
                    ExpandPages(PdfTre.SelectedNode)
                End If
                msgNod.ImageKey = "FolOpn"
                msgNod.SelectedImageKey = "FolOpn"
                msgNod.ExpandAll()
                DoEvents()
            Else
                msgNod.ImageKey = "FolCls"
                msgNod.SelectedImageKey = "FolCls"
                msgNod.Collapse()
                DoEvents()
            End If
        ElseIf msgNod.ImageKey.StartsWith("Pag") Then
            ' Double-clicking a page toggles its export mark. "PagFnd" and "PagCog" pages are left
            ' as they are.
            If msgNod.ImageKey = "PagStd" Then
                msgNod.ImageKey = "PagAdd"
                msgNod.SelectedImageKey = "PagAdd"
            ElseIf msgNod.ImageKey = "PagAdd" Then
                msgNod.ImageKey = "PagStd"
                msgNod.SelectedImageKey = "PagStd"
            End If
        End If
    End Sub
    Private Sub PdfTre_DragDrop(sender As Object, e As DragEventArgs) Handles PdfTre.DragDrop
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            Dim fileList As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
            ' Each dropped path is handed to FileAdd, in drop order.
            For i As Integer = 0 To fileList.Length - 1 Step 1
                FileAdd(fileList(i))
            Next
        End If
    End Sub
    Private Sub PdfTre_DragOver(sender As Object, e As DragEventArgs) Handles PdfTre.DragOver
        ' Only file drops get the Copy effect. Any other data keeps the default effect, so the
        ' drop is refused.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
    End Sub
End Class
