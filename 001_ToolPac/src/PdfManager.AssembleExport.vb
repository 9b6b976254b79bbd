' Runs a PDF manager form whose tree lists each loaded PDF as a top-level node under TopNod. Each
' node's key is the file name without extension, its Tag holds the folder, and once expanded it
' has one child node per page. Toolbar and menu handlers add files, reorder or sort nodes, pick
' the image format and resolution, and start assembly or export work. The assemble routines build
' a new PDF from images, a multipage TIFF or flagged pages of loaded files, save it, then load and
' expand the result through FileAdd and ExpandPages. The export routines walk one file's page
' nodes, act only on those whose ImageKey is "PagAdd", and write output beside the source. They
' find each page by the node's position, so page nodes must stay in page order.
Imports System.IO
Imports System.Math
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports O2S.Components.PDF4NET
Imports O2S.Components.PDF4NET.Graphics
Imports O2S.Components.PDF4NET.Graphics.Fonts
Imports O2S.Components.PDF4NET.Graphics.Shapes

Partial Public Class PdfManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores the button and location of the latest press on the tree in the form-level fields
    ''' LstBtn and LstPnt.
    ''' </summary>
    Private Sub PdfTre_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PdfTre.MouseDown
        LstBtn = e.Button
        LstPnt = e.Location
    End Sub

    ''' <summary>
    ''' Moves the selected node one place up among its siblings by inserting a clone ahead of the
    ''' previous sibling and removing the original; at the first position nothing changes. A node
    ''' must be selected, since CurNod is used without a check.
    ''' </summary>
    Private Sub TooMup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TooMup.Click
        Dim CurNod, MvdNod As TreeNode

        CurNod = PdfTre.SelectedNode
        MvdNod = CurNod.PrevNode
        If MvdNod Is Nothing Then
        Else
            ' Example with siblings A, B, C and C selected: MvdNod is B at index 1, the clone goes
            ' in at 1 giving A, C', B, C, and removing C leaves A, C', B.
            Dim NewNod As TreeNode = CurNod.Clone()

            ' Root-level nodes live in PdfTre.Nodes rather than under a parent, so the insert
            ' target differs.
            If CurNod.Parent Is Nothing Then
                PdfTre.Nodes.Insert(MvdNod.Index, NewNod)
            Else
                CurNod.Parent.Nodes.Insert(MvdNod.Index, NewNod)
            End If
            CurNod.Remove()
            ' Selection follows the clone so repeated clicks keep moving the same entry.
            PdfTre.SelectedNode = NewNod

        End If
    End Sub

    ''' <summary>
    ''' Moves the selected node one place down by inserting a clone just after the next sibling,
    ''' then removing the original; at the last position nothing changes.
    ''' </summary>
    Private Sub TooMdn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TooMdn.Click
        Dim CurNod, MvdNod As TreeNode

        CurNod = PdfTre.SelectedNode
        MvdNod = CurNod.NextNode
        If MvdNod Is Nothing Then
        Else
            ' Example with siblings A, B, C and A selected: MvdNod is B at index 1, the clone goes
            ' in at 2 giving A, B, A', C, and removing A leaves B, A', C.
            Dim NewNod As TreeNode = CurNod.Clone

            If CurNod.Parent Is Nothing Then
                PdfTre.Nodes.Insert(MvdNod.Index + 1, NewNod)
            Else
                CurNod.Parent.Nodes.Insert(MvdNod.Index + 1, NewNod)
            End If
            CurNod.Remove()
            PdfTre.SelectedNode = NewNod

        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick several PDFs at once and hands each path to FileAdd, which skips names
    ''' already in the tree.
    ''' </summary>
    Private Sub TooOpn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TooOpn.Click
        Dim FilOpn As New OpenFileDialog
        Dim FilNam As String

        With FilOpn
            .Filter = "Portable Document Files (*.pdf)|*.pdf"
            .Title = "Select Files"
            .Multiselect = True

            If .ShowDialog <> DialogResult.OK Then
            Else
                For Each FilNam In .FileNames
                    FileAdd(FilNam)
                Next
            End If
        End With
    End Sub

    Private Sub TooPagClrAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TooPagClrAll.Click
        PagesClearAll()
    End Sub

    Private Sub TooPagSrcTxt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TooPagSrcTxt.Click
        SearchText()
    End Sub

    Private Sub TooPagSelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TooPagSelAll.Click
        PagesSelectAll()
    End Sub

    ''' <summary>
    ''' Sort orders nodes by their text at every level; page names carry zero-padded three-digit
    ''' numbers, so page nodes keep page order, which the index-based exports rely on.
    ''' </summary>
    Private Sub TooSrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TooSrt.Click
        PdfTre.Sort()
    End Sub

    Private Sub TopAssPdf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopAssPdf.Click
        AssemblePdf()
    End Sub

    Private Sub TopAssImg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopAssImg.Click
        AssembleImg()
    End Sub

    Private Sub TopAssTif_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopAssTif.Click
        AssembleTif()
    End Sub

    ''' <summary>
    ''' Runs the drawing export over every loaded file; each call handles only that file's flagged
    ''' pages.
    ''' </summary>
    Private Sub TopExpDwg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopExpDwg.Click
        For Each PdfNod As TreeNode In TopNod.Nodes
            ExportDwg(PdfNod)
        Next
    End Sub

    Private Sub TopExpImg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopExpImg.Click
        For Each PdfNod As TreeNode In TopNod.Nodes
            ExportImg(PdfNod)
        Next
    End Sub

    Private Sub TopExtImg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopExtImg.Click
        For Each PdfNod As TreeNode In TopNod.Nodes
            ExtractImg(PdfNod)
        Next
    End Sub

    Private Sub TopExtPag_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopExtPag.Click
        For Each PdfNod As TreeNode In TopNod.Nodes
            ExtractPag(PdfNod)
        Next
    End Sub

    Private Sub TopExtTxt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopExtTxt.Click
        For Each PdfNod As TreeNode In TopNod.Nodes
            ExtractTxt(PdfNod)
        Next
    End Sub

    Private Sub TopPagClrAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopPagClrAll.Click
        PagesClearAll()
    End Sub

    Private Sub TopPagSelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopPagSelAll.Click
        PagesSelectAll()
    End Sub

    ''' <summary>
    ''' Makes the five format menu items act as a single choice: all are cleared, the chosen code is
    ''' stored in ImgFmt for the export and extract routines, and only the matching item is checked.
    ''' A code outside the five is still stored but leaves no item checked.
    ''' </summary>
    Private Sub ImgCheck(ByVal UseFmt As String)
        ImgGif.Checked = False
        ImgJpg.Checked = False
        ImgPng.Checked = False
        ImgTif.Checked = False
        ImgBmp.Checked = False

        ImgFmt = UseFmt
        Select Case ImgFmt
            Case "GIF" : ImgGif.Checked = True
            Case "JPG" : ImgJpg.Checked = True
            Case "PNG" : ImgPng.Checked = True
            Case "TIF" : ImgTif.Checked = True
            Case "BMP" : ImgBmp.Checked = True
        End Select
    End Sub

    Private Sub ImgGif_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImgGif.Click
        ImgCheck("GIF")
    End Sub

    Private Sub ImgJpg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImgJpg.Click
        ImgCheck("JPG")
    End Sub

    Private Sub ImgPng_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImgPng.Click
        ImgCheck("PNG")
    End Sub

    Private Sub ImgTif_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImgTif.Click
        ImgCheck("TIF")
    End Sub

    Private Sub ImgBmp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImgBmp.Click
        ImgCheck("BMP")
    End Sub

    ''' <summary>
    ''' Same single-choice pattern for resolution; the code kept in ImgRes is what ExportImg passes
    ''' to the renderer for each page.
    ''' </summary>
    Private Sub ResCheck(ByVal UseRes As String)
        Res010.Checked = False
        Res025.Checked = False
        Res050.Checked = False
        Res075.Checked = False
        Res100.Checked = False
        Res200.Checked = False
        Res400.Checked = False

        ImgRes = UseRes
        Select Case UseRes
            Case "010" : Res010.Checked = True
            Case "025" : Res025.Checked = True
            Case "050" : Res050.Checked = True
            Case "075" : Res075.Checked = True
            Case "100" : Res100.Checked = True
            Case "200" : Res200.Checked = True
            Case "400" : Res400.Checked = True
        End Select
    End Sub

    Private Sub Res010_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Res010.Click
        ResCheck("010")
    End Sub

    Private Sub Res025_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Res025.Click
        ResCheck("025")
    End Sub

    Private Sub Res050_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Res050.Click
        ResCheck("050")
    End Sub

    Private Sub Res075_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Res075.Click
        ResCheck("075")
    End Sub

    Private Sub Res100_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Res100.Click
        ResCheck("100")
    End Sub

    Private Sub Res200_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Res200.Click
        ResCheck("200")
    End Sub

    Private Sub Res400_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Res400.Click
        ResCheck("400")
    End Sub

    ''' <summary>
    ''' Registers one PDF path as a top-level node and returns True only when a node was added,
    ''' which the assemble routines use to decide whether to expand the new file.
    ''' </summary>
    Private Function FileAdd(ByVal AddNam As String) As Boolean
        Dim FilNam, PdfNam As String
        Dim PdfNod As TreeNode
        Dim BasExt As String

        ' IsInit stays True while the tree is being changed and is reset at the end on every path.
        IsInit = True
        FileAdd = False
        ' The whole path is upper-cased so the extension test ignores case, e.g. "Plan.Pdf"
        ' passes.
        BasExt = AddNam.ToUpper

        If BasExt.EndsWith("PDF") Then
            FilNam = Path.GetDirectoryName(AddNam)
            PdfNam = Path.GetFileNameWithoutExtension(AddNam)
            ' The key is the bare file name, so two files with the same name in different folders
            ' cannot both be loaded; the second is reported and skipped.
            If TopNod.Nodes.ContainsKey(PdfNam) Then
                EchoString(ActEdt, "DS> File Named [" & PdfNam & "] Already Loaded", True)
            Else
                ' Name and key are the bare file name and Tag holds the folder; the other routines
                ' rebuild the path as Tag & "/" & Name & ".pdf".
                PdfNod = TopNod.Nodes.Add(PdfNam, PdfNam, "FolCls", "FolCls")
                PdfNod.Tag = FilNam
                PdfNod.ToolTipText = AddNam
                FileAdd = True
            End If
        End If
        TopNod.ExpandAll()
        IsInit = False
    End Function

    ''' <summary>
    ''' Adds one child node per page, named "Page 001", "Page 002" and so on, so each child's Index
    ''' equals the zero-based page number the export routines use. It appends without clearing, so
    ''' it expects a node with no page children yet.
    ''' </summary>
    Private Sub ExpandPages(ByVal PdfNod As TreeNode)
        Dim PagNod As TreeNode
        Dim PdfNam, FilNam, FilPth, PagNam As String
        Dim PagCnt, Idx As Short

        PdfNam = PdfNod.Name
        FilNam = PdfNod.Tag
        FilPth = FilNam & "/" & PdfNam & ".pdf"

        ' Layout is suspended while the nodes are added and resumed afterwards.
        PdfTre.SuspendLayout()
        Using PdfDoc As New PDFDocument(FilPth)
            PagCnt = PdfDoc.Pages.Count
            ' Pages are counted from 1 for the display names; a file with zero pages adds no
            ' children.
            Idx = 1
            Do While Idx <= PagCnt
                PagNam = "Page " & Format(Idx, "000")
                PagNod = PdfNod.Nodes.Add(PagNam, PagNam, "PagStd", "PagStd")
                Idx += 1
            Loop
        End Using
        PdfTre.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Asks for image files and an output PDF, draws each image onto its own new page sized to that
    ''' page, saves, and loads the result into the tree. Cancelling either dialog leaves before any
    ''' work.
    ''' </summary>
    Private Sub AssembleImg()
        Dim FilOpn As New OpenFileDialog
        Dim FilSav As New SaveFileDialog
        Dim FilIdx As Short
        Dim FilNam, PdfNam As String
        Dim NewPag As PDFPage

        With FilOpn
            .Filter = "All Supported Formats|*.bmp;*.emf;*.gif;*.ico;*.jpg;*.png;*.tif;*.wmf" & _
                                    "|Windows Bitmap (*.bmp)|*.bmp" & _
                                    "|Enhanced Metafile (*.emf)|*.emf" & _
                                    "|CompuServe Gif (*.gif)|*.gif" & _
                                    "|Windows Icon (*.ico)|*.ico" & _
                                    "|Joint Photographic Experts Group (*.jpg)|*.jpg" & _
                                    "|Portable Network Graphics (*.png)|*.png" & _
                                    "|Tagged Image File (*.tif)|*.tif" & _
                                    "|Windows Metafile (*.wmf)|*.wmf"
            .Title = "Select Image Files"
            .Multiselect = True

            If .ShowDialog <> DialogResult.OK Then Exit Sub
            With FilSav
                .Filter = "Portable Document File (*.pdf)|*.pdf"
                .Title = "Designate Output File"
                If .ShowDialog <> DialogResult.OK Then Exit Sub
            End With

            Cursor = Cursors.WaitCursor
            DoEvents()

            FilIdx = 0
            PdfNam = FilSav.FileName
            Using PdfDoc As New PDFDocument
                For Each FilNam In .FileNames
                    ' Opening each file as a Bitmap first makes an unreadable image raise before a
                    ' page is added for it; the page itself is drawn from the file path.
                    Using ImgBmp As System.Drawing.Bitmap = New System.Drawing.Bitmap(FilNam)
                        NewPag = PdfDoc.AddPage
                        NewPag.Canvas.DrawImage(FilNam, 0, 0, NewPag.Width, NewPag.Height, 0D, PDFKeepAspectRatio.Clip, 1, PDFImageCompression.Default)
                    End Using
                    FilIdx += 1
                    ' Progress is the share of files done, e.g. 2 of 3 files gives 66.67, which
                    ' becomes 67 when assigned.
                    ProBar.Value = FilIdx / FilOpn.FileNames.Length * 100
                Next
                ' When no page was added, no file is written.
                If PdfDoc.Pages.Count <= 0 Then
                    MsgBox("No Pages Added", MsgBoxStyle.Exclamation, Me.Text)
                Else
                    ' Any existing output is removed first; File.Delete does nothing when the file
                    ' does not exist.
                    File.Delete(PdfNam)
                    PdfDoc.Save(PdfNam)
                    ' On success the new file is taken as the last top-level node; ExpandPages
                    ' fills its pages and ExpandAll shows them.
                    If FileAdd(PdfNam) Then
                        PdfTre.SelectedNode = TopNod.Nodes.Item(TopNod.Nodes.Count - 1)
                        ExpandPages(PdfTre.SelectedNode)
                        PdfTre.SelectedNode.ExpandAll()
                    End If
                End If
            End Using

            Cursor = Cursors.Default
            DoEvents()
        End With
    End Sub

    ''' <summary>
    ''' Builds one PDF from every page node flagged "PagAdd" across all loaded files, in tree order
    ''' of files and then of page nodes, so the user's reordering sets the output order. Files whose
    ''' pages were never expanded contribute nothing.
    ''' </summary>
    Private Sub AssemblePdf()
        Dim FilSav As New SaveFileDialog
        Dim FilIdx As Short
        Dim FilNam, PdfNam, PdfPth As String
        Dim NewFil As PDFFile.PDFFile

        With FilSav
            .Filter = "Portable Document File (*.pdf)|*.pdf"
            .Title = "Designate Output File"
            If .ShowDialog <> DialogResult.OK Then Exit Sub

            Cursor = Cursors.WaitCursor
            DoEvents()

            FilIdx = 0
            FilNam = FilSav.FileName
            Using PdfDoc As New PDFDocument
                PdfDoc.SerialNumber = My.Resources.PdfNetSer
                For Each PdfNod As TreeNode In TopNod.Nodes
                    If PdfNod.Nodes.Count > 0 Then
                        PdfNam = PdfNod.Name
                        PdfPth = PdfNod.Tag
                        FilNam = PdfPth & "/" & PdfNam & ".pdf"
                        ' Each source is opened once, and all its flagged pages are copied from it
                        ' before it is disposed.
                        NewFil = PDFFile.PDFFile.FromFile(FilNam)
                        Using NewFil
                            For Each PagNod As TreeNode In PdfNod.Nodes
                                ' "PagCog" marks the page in progress and DoEvents repaints it;
                                ' afterwards the key returns to "PagStd", so a page is taken once
                                ' and must be flagged again for another run.
                                If PagNod.ImageKey = "PagAdd" Then
                                    PagNod.ImageKey = "PagCog"
                                    DoEvents()
                                    ' ExtractPage takes the node's zero-based Index, so the node's
                                    ' position, not its text, picks the page.
                                    PdfDoc.Pages.Add(NewFil.ExtractPage(PagNod.Index))
                                    PagNod.ImageKey = "PagStd"
                                    PagNod.SelectedImageKey = "PagStd"
                                    DoEvents()
                                End If
                            Next
                        End Using
                    End If

                    FilIdx += 1
                    ' Progress counts files, not pages, e.g. the second of four files gives 50.
                    ProBar.Value = FilIdx / TopNod.Nodes.Count * 100
                Next

                If PdfDoc.Pages.Count <= 0 Then
                    MsgBox("No Pages Added", MsgBoxStyle.Exclamation, Me.Text)
                Else
                    ' Output uses FilSav.FileName directly because FilNam was reused for each
                    ' source path inside the loop.
                    File.Delete(FilSav.FileName)
                    PdfDoc.Save(FilSav.FileName)
                    If FileAdd(FilSav.FileName) Then
                        PdfTre.SelectedNode = TopNod.Nodes.Item(TopNod.Nodes.Count - 1)
                        ExpandPages(PdfTre.SelectedNode)
                        PdfTre.SelectedNode.ExpandAll()
                    End If
                End If
            End Using

            Cursor = Cursors.Default
            DoEvents()
        End With
    End Sub

    ''' <summary>
    ''' Converts the frames of one multipage TIFF into a PDF with one page per frame, then saves and
    ''' loads it in the same way as AssembleImg.
    ''' </summary>
    Private Sub AssembleTif()
        Dim FilOpn As New OpenFileDialog
        Dim FilSav As New SaveFileDialog
        Dim NewPag As PDFPage
        Dim FilIdx As Short
        Dim PagCnt, Idx As Integer
        Dim FilNam, PdfNam As String

        With FilOpn
            .Filter = "MultiPage Tagged Image File (*.tif)|*.tif"
            .Title = "Select MultiPage TIFF"
            If .ShowDialog <> DialogResult.OK Then Exit Sub
            With FilSav
                .Filter = "Portable Document File (*.pdf)|*.pdf"
                .Title = "Designate Output File"
                If .ShowDialog <> DialogResult.OK Then Exit Sub
            End With

            Cursor = Cursors.WaitCursor
            DoEvents()

            FilIdx = 0
            FilNam = FilOpn.FileName
            PdfNam = FilSav.FileName
            Using PdfDoc As New PDFDocument
                Using Tif As New System.Drawing.Bitmap(FilNam)
                    ' Frames are counted along the first dimension the image reports.
                    Dim FrmDim As New System.Drawing.Imaging.FrameDimension(Tif.FrameDimensionsList(0))
                    PagCnt = Tif.GetFrameCount(FrmDim)
                    For Idx = 0 To PagCnt - 1
                        NewPag = PdfDoc.AddPage
                        ' The last argument is the frame index, so page Idx + 1 receives frame
                        ' Idx.
                        NewPag.Canvas.DrawImage(FilNam, 0, 0, NewPag.Width, NewPag.Height, 0D, PDFKeepAspectRatio.Clip, 1, Idx)
                        FilIdx += 1
                        ' Example: 4 frames give 25, 50, 75 and 100.
                        ProBar.Value = FilIdx / PagCnt * 100
                    Next
                    If PdfDoc.Pages.Count <= 0 Then
                        MsgBox("No Pages Added", MsgBoxStyle.Exclamation, Me.Text)
                    Else
                        File.Delete(PdfNam)
                        PdfDoc.Save(PdfNam)
                        If FileAdd(PdfNam) Then
                            PdfTre.SelectedNode = TopNod.Nodes.Item(TopNod.Nodes.Count - 1)
                            ExpandPages(PdfTre.SelectedNode)
                            PdfTre.SelectedNode.ExpandAll()
                        End If
                    End If
                End Using
            End Using

            Cursor = Cursors.Default
            DoEvents()
        End With
    End Sub

    ''' <summary>
    ''' Writes each flagged page of one file to its own drawing next to the source, named like "Plan
    ''' (003).dwg" for the third page.
    ''' </summary>
    Private Sub ExportDwg(ByVal PdfNod As TreeNode)
        Dim FilNam, FilDwg, PdfNam, FilPth As String
        Dim FilIdx As Short
        Dim Vcts As List(Of Object)

        Cursor = Cursors.WaitCursor
        DoEvents()

        FilIdx = 0
        PdfNam = PdfNod.Name
        FilNam = PdfNod.Tag
        FilPth = FilNam & "/" & PdfNam & ".pdf"
        For Each PagNod As TreeNode In PdfNod.Nodes
            If PagNod.ImageKey = "PagAdd" Then
                PagNod.ImageKey = "PagCog"
                DoEvents()
                ' ReadFile is given the one-based page number Index + 1 and PrcSpc, and returns
                ' the page content as a list of objects that DbDrawObjects then draws.
                Vcts = PdfReader.ReadFile(FilPth, PagNod.Index + 1, PrcSpc, Nothing)
                ' A fresh Database per page keeps pages apart; the Using block disposes it after
                ' saving.
                Using Dbf As New Database(True, True)
                    ' Objects are drawn into the "Model" space, with "DSMW_XDATA" passed as the
                    ' extended-data name.
                    GenDrawObjs.DbDrawObjects(Dbf, "Model", Vcts, "DSMW_XDATA")
                    FilDwg = FilNam & "/" & PdfNam & " (" & Format(PagNod.Index + 1, "000") & ").dwg"
                    ' Zoom extents runs before saving so the stored view frames the drawn content.
                    GenDrawObjs.DbZoomExtents(Dbf)
                    ' Any existing drawing of that name is replaced.
                    File.Delete(FilDwg)
                    Dbf.SaveAs(FilDwg, DwgVersion.Current)
                End Using
                PagNod.ImageKey = "PagStd"
                PagNod.SelectedImageKey = "PagStd"
                DoEvents()
            End If
            ' Unflagged pages still advance progress, so the bar reaches 100 after the last node.
            FilIdx += 1
            ProBar.Value = FilIdx / PdfNod.Nodes.Count * 100
        Next

        Cursor = Cursors.Default
        DoEvents()
    End Sub

    ''' <summary>
    ''' Renders each flagged page of one file to an image in format ImgFmt at resolution ImgRes,
    ''' saved beside the source as "Plan (003).png" and so on.
    ''' </summary>
    Private Sub ExportImg(ByVal PdfNod As TreeNode)
        Dim FilNam, FilImg, PdfNam, FilPth As String
        Dim FilIdx As Short
        Dim PdfFil As O2S.Components.PDFRender4NET.PDFFile
        Dim ImgBmp As System.Drawing.Bitmap

        Cursor = Cursors.WaitCursor
        DoEvents()

        FilIdx = 0
        PdfNam = PdfNod.Name
        FilNam = PdfNod.Tag
        FilPth = FilNam & "/" & PdfNam & ".pdf"
        PdfFil = O2S.Components.PDFRender4NET.PDFFile.Open(FilPth)
        Using PdfFil
            PdfFil.SerialNumber = My.Resources.PdfNetSer
            For Each PagNod As TreeNode In PdfNod.Nodes
                If PagNod.ImageKey = "PagAdd" Then
                    PagNod.ImageKey = "PagCog"
                    DoEvents()
                    FilImg = FilNam & "/" & PdfNam & " (" & Format(PagNod.Index + 1, "000") & ")." & ImgFmt.ToLower
                    ' Unlike the ReadFile call in ExportDwg, GetPageImage takes the zero-based
                    ' Index.
                    ImgBmp = PdfFil.GetPageImage(PagNod.Index, ImgRes)
                    ' FormatByExt maps the format code to the format used for saving; the file
                    ' extension is the lower-cased code.
                    ImgBmp.Save(FilImg, FormatByExt(ImgFmt))
                    ' Each bitmap is released right after saving, so only one page image is held
                    ' at a time.
                    ImgBmp.Dispose()
                    PagNod.ImageKey = "PagStd"
                    PagNod.SelectedImageKey = "PagStd"
                    DoEvents()
                End If
                FilIdx += 1
                ProBar.Value = FilIdx / PdfNod.Nodes.Count * 100
            Next
        End Using

        Cursor = Cursors.Default
        DoEvents()
    End Sub

    ''' <summary>
    ''' Saves every image embedded in each flagged page of one file, naming each by page number and
    ''' the image's Tag.
    ''' </summary>
    Private Sub ExtractImg(ByVal PdfNod As TreeNode)
        Dim FilNam, FilPth, PdfNam, ImgNam As String
        Dim FilIdx As Short

        Cursor = Cursors.WaitCursor
        DoEvents()

        FilIdx = 0
        PdfNam = PdfNod.Name
        FilNam = PdfNod.Tag
        FilPth = FilNam & "\" & PdfNam & ".pdf"
        Using PdfDoc As PDFDocument = New PDFDocument(FilPth)
            PdfDoc.SerialNumber = My.Resources.PdfNetSer
            For Each PagNod As TreeNode In PdfNod.Nodes
                If PagNod.ImageKey = "PagAdd" Then
                    PagNod.ImageKey = "PagCog"
                    DoEvents()
                    ' The page is taken from the opened document by the node's zero-based Index as
                    ' an imported page, which exposes ExtractImages.
                    Dim PagImg As PDFFile.PDFImportedPage = PdfDoc.Pages.Item(PagNod.Index)
                    Dim ImgBmps() As System.Drawing.Bitmap = PagImg.ExtractImages
                    For Each ImgBmp As System.Drawing.Bitmap In ImgBmps
                        ImgNam = FilNam & "/" & PdfNam
                        ' Slashes in the Tag are stripped so it cannot split the name into
                        ' folders, e.g. a Tag of "a/b" on page 2 gives "Plan (002-ab)".
                        ImgNam = ImgNam & (" (" & Format(PagNod.Index + 1, "000") & "-" & ImgBmp.Tag.Replace("/", "") & ")")
                        ImgNam = ImgNam & "." & ImgFmt.ToLower
                        ImgBmp.Save(ImgNam, FormatByExt(ImgFmt))
                        ImgBmp.Dispose()
                    Next
                    PagNod.ImageKey = "PagStd"
                    PagNod.SelectedImageKey = "PagStd"
                    DoEvents()
                End If

                FilIdx += 1
                ProBar.Value = FilIdx / PdfNod.Nodes.Count * 100
            Next
        End Using

        Cursor = Cursors.Default
        DoEvents()
    End Sub

    ''' <summary>
    ''' Splits each flagged page of one file into its own single-page PDF, named like "Plan
    ''' (005).pdf", beside the source.
    ''' </summary>
    Private Sub ExtractPag(ByVal PdfNod As TreeNode)
        Dim FilNam, FilPdf, FilPth, PdfNam As String
        Dim FilIdx As Short
        Dim RdrFil As PDFFile.PDFFile

        Cursor = Cursors.WaitCursor
        DoEvents()

        FilIdx = 0
        PdfNam = PdfNod.Name
        FilNam = PdfNod.Tag
        FilPth = FilNam & "/" & PdfNam & ".pdf"
        ' The source is read through a stream opened with FileShare.ReadWrite, so other handles to
        ' the file may stay open meanwhile.
        Using FilStr As New FileStream(FilPth, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            RdrFil = PDFFile.PDFFile.FromStream(FilStr)
            For Each PagNod As TreeNode In PdfNod.Nodes
                If PagNod.ImageKey = "PagAdd" Then
                    PagNod.ImageKey = "PagCog"
                    DoEvents()
                    ' A new document per page gives each output exactly one page; it is disposed
                    ' after saving.
                    Using PdfSgl As New PDFDocument
                        PdfSgl.SerialNumber = My.Resources.PdfNetSer
                        PdfSgl.Pages.Add(RdrFil.ExtractPage(PagNod.Index))
                        FilPdf = FilNam & "/" & PdfNam & " (" & Format(PagNod.Index + 1, "000") & ").pdf"
                        PdfSgl.Save(FilPdf)
                    End Using
                    PagNod.ImageKey = "PagStd"
                    PagNod.SelectedImageKey = "PagStd"
                    DoEvents()
                End If
                FilIdx += 1
                ProBar.Value = FilIdx / PdfNod.Nodes.Count * 100
            Next
            ' The reader is disposed inside the Using block, before the stream it reads from is
            ' closed.
            RdrFil.Dispose()
        End Using

        Cursor = Cursors.Default
        DoEvents()
    End Sub

End Class
