' Builds, splits and exports PDF files for the documents in the tree, and drives rotation and zoom
' in the viewer. Under TopNod each document node has the file name without extension as its Name
' and its folder as its Tag, and its children are page nodes whose Index is the zero-based page
' number. Page image keys act as marks: AssemblePdf and the export and extract methods act only on
' pages keyed "PagAdd", show "PagCog" while a page is being processed and reset it to "PagStd"
' afterwards, and the search marks hits with "PagFnd". Each long operation shows the wait cursor,
' moves ProBar as a percentage and calls DoEvents, so icon and progress changes are painted while
' the loop runs on the UI thread. The three assemble methods write a new PDF and, when FileAdd
' succeeds, select and expand the last document node.
Imports System.IO
Imports System.Resources
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.GraphicsInterface
Imports Teigha.Runtime

Imports O2S.Components.PDF4NET
Imports O2S.Components.PDF4NET.Graphics
Imports O2S.Components.PDF4NET.Graphics.Shapes
Imports O2S.Components.PDF4NET.Actions
Imports O2S.Components.PDFView4NET.Text

Partial Public Class PdfManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns the image files chosen by the user into one PDF with one page per file, in the order
    ''' the dialog returns them.
    ''' </summary>
    Private Sub AssembleImg()

        Dim ImgDlg = New OpenFileDialog With
            {.Filter = "All Supported Formats|*.bmp;*.emf;*.gif;*.ico;*.jpg;*.png;*.tif;*.wmf" &
                       "|Windows Bitmap (*.bmp)|*.bmp" &
                       "|Enhanced Metafile (*.emf)|*.emf" &
                       "|CompuServe Gif (*.gif)|*.gif" &
                       "|Windows Icon (*.ico)|*.ico" &
                       "|Joint Photographic Experts Group (*.jpg)|*.jpg" &
                       "|Portable Network Graphics (*.png)|*.png" &
                       "|Tagged Image File (*.tif)|*.tif" &
                       "|Windows Metafile (*.wmf)|*.wmf",
             .Title = "Select Image Files",
             .Multiselect = True}

        ' Cancelling either dialog leaves the method without writing anything.
        If ImgDlg.ShowDialog() = DialogResult.OK Then
            Dim PdfDlg = New SaveFileDialog With
                {.Filter = "Portable Document File (*.pdf)|*.pdf",
                 .Title = "Designate Output File"}

            If PdfDlg.ShowDialog() = DialogResult.OK Then
                Cursor = Cursors.WaitCursor
                DoEvents()
                Dim Cnt As Int16 = 0
                Dim PdfInp = PdfDlg.FileName
                Using PdfOut = New O2S.Components.PDF4NET.PDFDocument
                    For Each ImgInp As String In ImgDlg.FileNames
                        ' Opening the file as a Bitmap makes an unreadable image throw here,
                        ' before a page is added for it; the drawing reads the file again from its
                        ' path.
                        Using ImgBmp = New Bitmap(ImgInp)
                            Dim ImgPag = PdfOut.AddPage
                            ' Draws from 0,0 across the page's full width and height;
                            ' PDFKeepAspectRatio.Always fits the image inside that box without
                            ' stretching it.
                            DirectCast(ImgPag.Canvas, PDFBasicCanvas).DrawImage(ImgInp, 0, 0, ImgPag.Width, ImgPag.Height, 0,
                                                                                PDFKeepAspectRatio.Always, 1,
                                                                                PDFImageCompression.Default)
                        End Using
                        Cnt += 1S
                        ' Cnt / Length is floating-point division, so after 1 of 3 files the
                        ' result is 33.33, which is converted to the integer progress value on
                        ' assignment; with 4 files the bar reads 25, 50, 75 and 100.
                        ProBar.Value = Cnt / ImgDlg.FileNames.Length * 100
                    Next

                    ' Guards the save so that a PDF with no pages is never written; the user gets
                    ' a message instead.
                    If PdfOut.Pages.Count > 0 Then
                        ' File.Delete does nothing when the file is absent, so both a new name and
                        ' an existing file the user agreed to replace are handled before the save.
                        File.Delete(PdfInp)
                        PdfOut.Save(PdfInp)

                        ' When FileAdd returns True, the code takes the new document to be the
                        ' last child of TopNod, selects it, creates its page nodes and expands
                        ' them.
                        If FileAdd(PdfInp) Then
                            PdfTre.SelectedNode = TopNod.Nodes(TopNod.Nodes.Count - 1)
                            ExpandPages(PdfTre.SelectedNode)
                            PdfTre.SelectedNode.ExpandAll()
                        End If
                    Else
                        MsgBox("No Pages Added", MsgBoxStyle.Exclamation, Text)
                    End If
                End Using

                Cursor = Cursors.Default
                DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Merges the marked pages of every document in the tree into one new PDF, in tree order:
    ''' documents from top to bottom, then pages in node order. Documents that have no page nodes
    ''' yet add nothing. Progress advances once per document, not once per page.
    ''' </summary>
    Private Sub AssemblePdf()

        Dim PdfDlg = New SaveFileDialog With
            {.Filter = "Portable Document File (*.pdf)|*.pdf",
             .Title = "Designate Output File"}

        If PdfDlg.ShowDialog() = DialogResult.OK Then
            Cursor = Cursors.WaitCursor
            DoEvents()
            Dim Cnt As Int16 = 0
            Dim PdfInp = PdfDlg.FileName
            Using PdfOut = New O2S.Components.PDF4NET.PDFDocument With {.SerialNumber = My.Resources.PdfNetSer}

                For Each DocNod As TreeNode In TopNod.Nodes

                    If DocNod.Nodes.Count > 0 Then
                        Dim DocNam = DocNod.Name
                        ' The source path is built from the node's Tag folder and Name; each file
                        ' is opened once and disposed after its pages are copied.
                        Using DocInp = O2S.Components.PDF4NET.PDFFile.PDFFile.FromFile(CStr(DocNod.Tag) + "\" + DocNam + ".pdf")
                        For Each PagNod As TreeNode In DocNod.Nodes
                            If PagNod.ImageKey = "PagAdd" Then
                                PagNod.ImageKey = "PagCog"
                                DoEvents()
                                ' PagNod.Index is the node's position among its siblings and
                                ' serves as the zero-based page number, so page nodes must stay in
                                ' page order.
                                PdfOut.Pages.Add(DocInp.ExtractPage(PagNod.Index))
                                PagNod.ImageKey = "PagStd"
                                PagNod.SelectedImageKey = "PagStd"
                                DoEvents()
                            End If
                        Next
                        End Using
                    End If

                    Cnt += 1S
                    ProBar.Value = Cnt / TopNod.Nodes.Count * 100
                Next

                If PdfOut.Pages.Count > 0 Then
                    File.Delete(PdfInp)
                    PdfOut.Save(PdfInp)

                    If FileAdd(PdfInp) Then
                        PdfTre.SelectedNode = TopNod.Nodes(TopNod.Nodes.Count - 1)
                        ExpandPages(PdfTre.SelectedNode)
                        PdfTre.SelectedNode.ExpandAll()
                    End If
                Else
                    MsgBox("No Pages Added", MsgBoxStyle.Exclamation, Text)
                End If
            End Using

            Cursor = Cursors.Default
            DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Converts every frame of one multipage TIFF into a page of a new PDF. Frames are counted in
    ''' the first frame dimension the bitmap reports, so a single-frame TIFF gives a one-page PDF.
    ''' </summary>
    Private Sub AssembleTif()

        Dim TifDlg = New OpenFileDialog With
            {.Filter = "MultiPage Tagged Image File (*.tif)|*.tif",
             .Title = "Select MultiPage TIFF"}

        If TifDlg.ShowDialog() = DialogResult.OK Then
            Dim PdfDlg = New SaveFileDialog With
                {.Filter = "Portable Document File (*.pdf)|*.pdf",
                 .Title = "Designate Output File"}

            If PdfDlg.ShowDialog() = DialogResult.OK Then
                Cursor = Cursors.WaitCursor
                DoEvents()
                Dim Cnt As Int16 = 0
                Dim TifInp = TifDlg.FileName
                Dim PdfInp = PdfDlg.FileName
                Using PdfOut = New O2S.Components.PDF4NET.PDFDocument
                    Using TifBmp = New Bitmap(TifInp)
                        Dim PagSiz = New Imaging.FrameDimension(TifBmp.FrameDimensionsList(0))
                        Dim Cnt2 As Integer = TifBmp.GetFrameCount(PagSiz)
                        For TifFrm As Integer = 0 To Cnt2 - 1
                            Dim ImgPag = PdfOut.AddPage
                            ' The last argument picks the TIFF frame to draw: frame 0 goes on page
                            ' 1, frame 1 on page 2, and so on.
                            DirectCast(ImgPag.Canvas, PDFBasicCanvas).DrawImage(TifInp, 0, 0, ImgPag.Width, ImgPag.Height, 0,
                                                                                PDFKeepAspectRatio.Always, 1, TifFrm)
                            Cnt += 1S
                            ' Progress counts frames here; with 8 frames the fourth sets the bar
                            ' to 50.
                            ProBar.Value = Cnt / Cnt2 * 100
                        Next

                        If PdfOut.Pages.Count > 0 Then
                            File.Delete(PdfInp)
                            PdfOut.Save(PdfInp)

                            If FileAdd(PdfInp) Then
                                PdfTre.SelectedNode = TopNod.Nodes(TopNod.Nodes.Count - 1)
                                ExpandPages(PdfTre.SelectedNode)
                                PdfTre.SelectedNode.ExpandAll()
                            End If
                        Else
                            MsgBox("No Pages Added", MsgBoxStyle.Exclamation, Text)
                        End If
                    End Using
                End Using

                Cursor = Cursors.Default
                DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes each marked page to its own drawing file next to the PDF. The page content is read
    ''' through PdfReader with the PrcSpc setting, drawn into a new drawing database, and saved in
    ''' the current DWG format.
    ''' </summary>
    Private Sub ExportDwg(PdfNod As TreeNode)

        Cursor = Cursors.WaitCursor
        DoEvents()
        Dim Cnt As Int16 = 0
        Dim PdfNam = PdfNod.Name
        Dim PdfDir = CStr(PdfNod.Tag)
        Dim PdfInp = PdfDir + "\" + PdfNam + ".pdf"

        For Each PagNod As TreeNode In PdfNod.Nodes
            If PagNod.ImageKey = "PagAdd" Then
                PagNod.ImageKey = "PagCog"
                DoEvents()
                ' ReadFile takes a one-based page number, so the zero-based node Index is raised
                ' by one.
                Dim PagLst = PdfReader.ReadFile(PdfInp, PagNod.Index + 1, PrcSpc, Nothing)

                Using PagDwg = New Database(True, True)
                    DbDrawObjects(PagDwg, "Model", PagLst, "ZALSANOR_XDATA")
                    ' Naming example: node Index 4 of Plan.pdf gives "Plan (005).dwg"; the
                    ' three-digit padding keeps names in order up to page 999.
                    Dim DwgOut = PdfDir + "\" + PdfNam + " (" + Format(PagNod.Index + 1, "000") + ").dwg"

                    ' Runs before SaveAs, so any change it makes to the database is part of the
                    ' saved file.
                    DbZoomExtents(PagDwg)
                    ' Removes an earlier drawing of the same name so that SaveAs writes a new
                    ' file.
                    File.Delete(DwgOut)
                    PagDwg.SaveAs(DwgOut, DwgVersion.Current)
                End Using

                PagNod.ImageKey = "PagStd"
                PagNod.SelectedImageKey = "PagStd"
                DoEvents()
            End If

            Cnt += 1S
            ProBar.Value = Cnt / PdfNod.Nodes.Count * 100
        Next

        Cursor = Cursors.Default
        DoEvents()
    End Sub

    ''' <summary>
    ''' Renders each marked page as a raster image at the resolution in ImgRes and in the format
    ''' named by ImgFmt, which also gives the lowercase file extension. The PDF is opened once for
    ''' all pages and closed after the loop.
    ''' </summary>
    Private Sub ExportImg(PdfNod As TreeNode)

        Cursor = Cursors.WaitCursor
        DoEvents()
        Dim Cnt As Int16 = 0
        Dim PdfNam = PdfNod.Name
        Dim PdfDir = CStr(PdfNod.Tag)
        Using PdfOut = O2S.Components.PDFRender4NET.PDFFile.Open(PdfDir + "\" + PdfNam + ".pdf")
        PdfOut.SerialNumber = My.Resources.PdfNetSer

        For Each PagNod As TreeNode In PdfNod.Nodes
            If PagNod.ImageKey = "PagAdd" Then
                PagNod.ImageKey = "PagCog"
                DoEvents()
                ' For example, Index 0 with ImgFmt "PNG" gives "Name (001).png" in the PDF's
                ' folder.
                Dim ImgOut = PdfDir + "\" + PdfNam +
                             " (" + Format(PagNod.Index + 1, "000") + ")." + ImgFmt.ToLower
                ' GetPageImage takes the zero-based node Index directly; the rendered image is
                ' disposed as soon as it is saved.
                Using PagImg = PdfOut.GetPageImage(PagNod.Index, ImgRes)
                    PagImg.Save(ImgOut, FormatByExt(ImgFmt))
                End Using

                PagNod.ImageKey = "PagStd"
                PagNod.SelectedImageKey = "PagStd"
                DoEvents()
            End If

            Cnt += 1S
            ProBar.Value = Cnt / PdfNod.Nodes.Count * 100
        Next

        End Using
        Cursor = Cursors.Default
        DoEvents()
    End Sub

    ''' <summary>
    ''' Saves the images embedded in each marked page as separate files beside the PDF, converted to
    ''' the format named by ImgFmt. A marked page without images writes no file but is still reset
    ''' to "PagStd".
    ''' </summary>
    Private Sub ExtractImg(PdfNod As TreeNode)

        Cursor = Cursors.WaitCursor
        DoEvents()
        Dim Cnt As Int16 = 0
        Dim PdfNam = PdfNod.Name
        Dim PdfDir = CStr(PdfNod.Tag)
        Dim PdfInp = PdfDir + "\" + PdfNam + ".pdf"

        Using PdfDoc = New O2S.Components.PDF4NET.PDFDocument(PdfInp) With {.SerialNumber = My.Resources.PdfNetSer}
            For Each PagNod As TreeNode In PdfNod.Nodes
                If PagNod.ImageKey = "PagAdd" Then
                    PagNod.ImageKey = "PagCog"
                    DoEvents()
                    ' Pages of a loaded file are imported pages, and the cast to PDFImportedPage
                    ' gives access to ExtractImages.
                    For Each ImgBmp As Bitmap In DirectCast(PdfDoc.Pages(PagNod.Index), O2S.Components.PDF4NET.PDFFile.PDFImportedPage).ExtractImages
                        Dim ImgOut = PdfDir + "\" + PdfNam
                        ' The bitmap's Tag is put into the name with its slashes removed; for
                        ' example, page Index 1 with a Tag of "/Im0" becomes "Name (002-Im0)".
                        ImgOut &= " (" + Format(PagNod.Index + 1, "000") + "-" & ImgBmp.Tag.Replace("/", "") & ")"
                        ImgOut &= "." + ImgFmt.ToLower
                        ImgBmp.Save(ImgOut, FormatByExt(ImgFmt))
                        ' Each extracted bitmap is disposed right after it is saved, because
                        ' nothing else keeps it.
                        ImgBmp.Dispose()
                    Next

                    PagNod.ImageKey = "PagStd"
                    PagNod.SelectedImageKey = "PagStd"
                    DoEvents()
                End If

                Cnt += 1S
                ProBar.Value = Cnt / PdfNod.Nodes.Count * 100
            Next
        End Using

        Cursor = Cursors.Default
        DoEvents()
    End Sub

    ''' <summary>
    ''' Splits each marked page into its own single-page PDF beside the source, named by the
    ''' three-digit one-based page number; for example, Index 9 gives "Name (010).pdf".
    ''' </summary>
    Private Sub ExtractPag(PdfNod As TreeNode)

        Cursor = Cursors.WaitCursor
        DoEvents()
        Dim Cnt As Int16 = 0
        Dim PdfNam = PdfNod.Name
        Dim PdfDir = CStr(PdfNod.Tag)
        Dim PdfInp = PdfDir + "\" + PdfNam + ".pdf"

        ' Reading through a stream opened with FileShare.ReadWrite lets the open succeed while
        ' other handles hold the file for reading or writing.
        Using PdfStr = New FileStream(PdfInp, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim PdfDoc = O2S.Components.PDF4NET.PDFFile.PDFFile.FromStream(PdfStr)
            For Each PagNod As TreeNode In PdfNod.Nodes
                If PagNod.ImageKey = "PagAdd" Then
                    PagNod.ImageKey = "PagCog"
                    DoEvents()
                    Using PdfOut = New O2S.Components.PDF4NET.PDFDocument With {.SerialNumber = My.Resources.PdfNetSer}
                        ' A new output document is made for each page, so each saved file holds
                        ' exactly one page.
                        PdfOut.Pages.Add(PdfDoc.ExtractPage(PagNod.Index))
                        Dim PdfInp2 = PdfDir + "\" + PdfNam + " (" + Format(PagNod.Index + 1, "000") + ").pdf"
                        PdfOut.Save(PdfInp2)
                    End Using
                    PagNod.ImageKey = "PagStd"
                    PagNod.SelectedImageKey = "PagStd"
                    DoEvents()
                End If

                Cnt += 1S
                ProBar.Value = Cnt / PdfNod.Nodes.Count * 100
            Next
            ' The parsed file is disposed here, before the stream it reads from is closed at the
            ' end of the Using.
            PdfDoc.Dispose()
        End Using

        Cursor = Cursors.Default
        DoEvents()
    End Sub

    ''' <summary>
    ''' Writes the text of each marked page to a .txt file beside the PDF, one trimmed text run per
    ''' line. A page with no text runs produces no file, and runs that are blank after trimming are
    ''' skipped.
    ''' </summary>
    Private Sub ExtractTxt(PdfNod As TreeNode)

        Cursor = Cursors.WaitCursor
        DoEvents()
        Dim Cnt As Int16 = 0
        Dim PdfNam = PdfNod.Name
        Dim PdfDir = CStr(PdfNod.Tag)
        Dim PdfInp = PdfDir + "\" + PdfNam + ".pdf"

        Using PdfDoc = New O2S.Components.PDFView4NET.PDFDocument
            PdfDoc.Load(PdfInp)
            For Each PagNod As TreeNode In PdfNod.Nodes
                If PagNod.ImageKey = "PagAdd" Then
                    PagNod.ImageKey = "PagCog"
                    DoEvents()
                    ' Text runs come from the viewer library's document, indexed by the zero-based
                    ' node Index.
                    Dim PagTxt As PDFTextRunCollection = PdfDoc.Pages(PagNod.Index).ExtractTextRuns
                    If PagTxt.Count > 0 Then
                        Dim PagInp = PdfDir + "\" + PdfNam + " (" + Format(PagNod.Index + 1, "000") + ").txt"
                        Using PagStr = New StreamWriter(PagInp)
                            For Each PagItm As PDFTextRun In PagTxt
                                If PagItm.Text.Trim.IsValid Then _
                                    PagStr.WriteLine(PagItm.Text.Trim)
                            Next
                            PagStr.Close()
                        End Using
                    End If
                    PagNod.ImageKey = "PagStd"
                    PagNod.SelectedImageKey = "PagStd"
                    DoEvents()
                End If

                Cnt += 1S
                ProBar.Value = Cnt / PdfNod.Nodes.Count * 100
            Next
        End Using

        Cursor = Cursors.Default
        DoEvents()
    End Sub

    ''' <summary>
    ''' Resets every page mark in every document to "PagStd" and clears the last search word.
    ''' Documents without page nodes get them from ExpandPages first, so the reset reaches every
    ''' page; only children whose key starts with "Pag" are changed.
    ''' </summary>
    Private Sub PagesClearAll()
        For Each PdfNod As TreeNode In TopNod.Nodes
            If PdfNod.Nodes.Count = 0 Then ExpandPages(PdfNod)
            PdfNod.ExpandAll()

            For Each PagNod As TreeNode In PdfNod.Nodes
                If PagNod.ImageKey.StartsWith("Pag") Then
                    PagNod.ImageKey = "PagStd"
                    PagNod.SelectedImageKey = "PagStd"
                End If
            Next
        Next

        SrcWrd = ""
    End Sub

    ''' <summary>
    ''' The counterpart of PagesClearAll: it creates and expands the page nodes of all documents and
    ''' marks every page "PagAdd", so that later export, extract and assemble calls cover all pages.
    ''' </summary>
    Private Sub PagesSelectAll()
        For Each PdfNod As TreeNode In TopNod.Nodes
            If PdfNod.Nodes.Count = 0 Then ExpandPages(PdfNod)
            PdfNod.ExpandAll()

            For Each PagNod As TreeNode In PdfNod.Nodes
                If PagNod.ImageKey.StartsWith("Pag") Then
                    PagNod.ImageKey = "PagAdd"
                    PagNod.SelectedImageKey = "PagAdd"
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Asks for a fragment, then marks with "PagFnd" every page of every document whose text
    ''' contains it and marks all other pages "PagStd". A blank entry does nothing. Matching is
    ''' case-sensitive and done one text run at a time, so a fragment split across two runs is not
    ''' found.
    ''' </summary>
    Private Sub SearchText()

        Dim SrcTxt = InputWindow("Enter a string fragment to search for.", "Search Files", "")
        If SrcTxt.IsValid Then
            Cursor = Cursors.WaitCursor
            DoEvents()
            ' Runs before the loop both to clear earlier marks and to make sure every document has
            ' page nodes, because the loop only visits nodes that already exist.
            PagesClearAll()
            Dim Cnt As Int16 = 0

            For Each PdfNod As TreeNode In TopNod.Nodes
                Dim PdfNam = PdfNod.Name
                Dim PdfInp = CStr(PdfNod.Tag) + "\" + PdfNam + ".pdf"

                Using PdfDoc = New O2S.Components.PDFView4NET.PDFDocument
                    PdfDoc.Load(PdfInp)
                    For Each PagNod As TreeNode In PdfNod.Nodes
                        PagNod.ImageKey = "PagCog"
                        DoEvents()
                        Dim SrcFnd = False
                        Dim PagTxt As PDFTextRunCollection = PdfDoc.Pages(PagNod.Index).ExtractTextRuns
                        If PagTxt.Count > 0 Then
                            For Each PagItm As PDFTextRun In PagTxt
                                ' The blank check uses the trimmed text, but Contains tests the
                                ' untrimmed run; the loop stops at the first run that matches.
                                If PagItm.Text.Trim.IsValid AndAlso PagItm.Text.Contains(SrcTxt) Then
                                    SrcFnd = True
                                    Exit For
                                End If
                            Next
                        End If

                        If SrcFnd Then
                            PagNod.ImageKey = "PagFnd"
                            PagNod.SelectedImageKey = "PagFnd"
                        Else
                            PagNod.ImageKey = "PagStd"
                            PagNod.SelectedImageKey = "PagStd"
                        End If
                        DoEvents()
                    Next
                End Using

                Cnt += 1S
                ProBar.Value = Cnt / TopNod.Nodes.Count * 100
            Next

            ' Stored only after every document has been searched; PagesClearAll sets it back to
            ' empty.
            SrcWrd = SrcTxt
            Cursor = Cursors.Default
            DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Applies the angle chosen in RotAng to the page the viewer is showing; text other than "0",
    ''' "90", "180" or "270" leaves the rotation as it is and only resets the zoom mode.
    ''' </summary>
    Private Sub RotAng_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles RotAng.SelectedIndexChanged
        ' While IsInit is set the handler returns at once, so setting the list's value during
        ' setup does not rotate a page.
        If IsInit Then Exit Sub

        Cursor = Cursors.WaitCursor
        DoEvents()
        Select Case RotAng.Text
            Case "0"
                VueWin.Document.Pages(VueWin.PageNumber).Rotation = O2S.Components.PDFView4NET.PDFPageRotation.Rotate0
            Case "90"
                VueWin.Document.Pages(VueWin.PageNumber).Rotation = O2S.Components.PDFView4NET.PDFPageRotation.Rotate90
            Case "180"
                VueWin.Document.Pages(VueWin.PageNumber).Rotation = O2S.Components.PDFView4NET.PDFPageRotation.Rotate180
            Case "270"
                VueWin.Document.Pages(VueWin.PageNumber).Rotation = O2S.Components.PDFView4NET.PDFPageRotation.Rotate270
        End Select
        ' After the rotation the zoom mode is set to VisiblePortion, so the turned page is fitted
        ' to the window again.
        VueWin.ZoomMode = O2S.Components.PDFView4NET.PDFZoomMode.VisiblePortion
        Cursor = Cursors.Default
        DoEvents()
    End Sub

    ''' <summary>
    ''' Keeps the three layout check marks in step with the viewer: the one that matches the current
    ''' layout is checked, and a layout other than these three leaves all of them unchecked.
    ''' </summary>
    Private Sub VueWin_PageDisplayLayoutChanged(sender As Object, e As EventArgs)
        ZomSng.Checked = VueWin.PageDisplayLayout = O2S.Components.PDFView4NET.PDFPageDisplayLayout.SinglePage
        ZomOne.Checked = VueWin.PageDisplayLayout = O2S.Components.PDFView4NET.PDFPageDisplayLayout.OneColumn
        ZomTwo.Checked = VueWin.PageDisplayLayout = O2S.Components.PDFView4NET.PDFPageDisplayLayout.TwoColumns
    End Sub

    ''' <summary>
    ''' Works the same way as the layout handler, for the three zoom-mode check marks.
    ''' </summary>
    Private Sub VueWin_ZoomModeChanged(sender As Object, e As EventArgs)
        ZomWid.Checked = VueWin.ZoomMode = O2S.Components.PDFView4NET.PDFZoomMode.FitWidth
        ZomHgt.Checked = VueWin.ZoomMode = O2S.Components.PDFView4NET.PDFZoomMode.FitHeight
        ZomVis.Checked = VueWin.ZoomMode = O2S.Components.PDFView4NET.PDFZoomMode.VisiblePortion
    End Sub

    Private Sub ZomPer_Click(sender As Object, e As EventArgs)
        ' The text is a zoom percentage, where 100 is actual size as in ZomAct_Click; text that is
        ' not a number is ignored.
        Dim ZomVal As Single
        If ZomPer.Text.IsValid AndAlso Single.TryParse(ZomPer.Text, ZomVal) Then VueWin.Zoom = ZomVal
    End Sub

    Private Sub ZomInn_Click(sender As Object, e As EventArgs)
        ' Only sets the viewer's interactive work mode; the zoom itself happens on the user's next
        ' clicks or drags in the viewer. The other work-mode buttons below follow the same
        ' pattern.
        VueWin.WorkMode = O2S.Components.PDFView4NET.UserInteractiveWorkMode.ZoomIn
    End Sub

    Private Sub ZomOut_Click(sender As Object, e As EventArgs)
        VueWin.WorkMode = O2S.Components.PDFView4NET.UserInteractiveWorkMode.ZoomOut
    End Sub

    Private Sub ZomDyn_Click(sender As Object, e As EventArgs)
        VueWin.WorkMode = O2S.Components.PDFView4NET.UserInteractiveWorkMode.DynamicZoom
    End Sub

    Private Sub ZomWin_Click(sender As Object, e As EventArgs)
        VueWin.WorkMode = O2S.Components.PDFView4NET.UserInteractiveWorkMode.MarqueeZoom
    End Sub

    Private Sub ZomAct_Click(sender As Object, e As EventArgs)
        ' Sets a fixed zoom value directly instead of a fit mode, so the scale no longer follows
        ' the window size.
        VueWin.Zoom = 100
    End Sub

    Private Sub ZomVis_Click(sender As Object, e As EventArgs)
        ' A fit mode, unlike a fixed Zoom value, leaves the viewer to work out the scale from the
        ' window and the page.
        VueWin.ZoomMode = O2S.Components.PDFView4NET.PDFZoomMode.VisiblePortion
    End Sub

    Private Sub ZomWid_Click(sender As Object, e As EventArgs)
        VueWin.ZoomMode = O2S.Components.PDFView4NET.PDFZoomMode.FitWidth
    End Sub

End Class
