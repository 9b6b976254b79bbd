' Handles page-level work for the PDF tree and its viewer: writing the text of marked pages to
' per-page text files, marking pages for export or as search hits, and keeping the zoom and layout
' buttons in step with the viewer. Each file node holds the base file name in Name and its folder
' in Tag. Its child page nodes are used in page order, so a page node's Index is also the
' zero-based page index in the loaded PDF. Page state is kept in each node's ImageKey: PagAdd
' marks a page chosen for export, PagCog one being processed, PagFnd a search hit and PagStd a
' plain page. PagesSelectAll prepares pages for ExtractTxt, and SearchText calls PagesClearAll
' first and stores the fragment in SrcWrd.
#Region "Imports directives"
Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO
Imports O2S.Components.PDFView4NET
Imports O2S.Components.PDFView4NET.Text
#End Region

Partial Public Class PdfManager
    Inherits System.Windows.Forms.Form

#Region "Fields"

#End Region

#Region "Methods"

#Region "File and folder manipulation"

    ''' <summary>
    ''' Exports the text of each page node marked PagAdd under one file node. Every run's trimmed
    ''' text that passes IsValid becomes one line, and a page with no text runs produces no file.
    ''' The progress bar counts every page node, marked or not, so a file with 4 pages shows 25, 50,
    ''' 75 and 100.
    ''' </summary>
    Private Sub ExtractTxt(ByVal PdfNod As TreeNode)
        Dim FilNam, FolPat As String
        Dim PdfFil As String
        Dim AllCnt As Short

        Me.Cursor = Cursors.WaitCursor
        DoEvents()
        AllCnt = 0
        FilNam = PdfNod.Name
        FolPat = PdfNod.Tag
        ' Builds the PDF path from the folder in Tag and the base name in Name, e.g. Tag "Docs"
        ' and Name "Plan" give "Docs/Plan.pdf".
        PdfFil = FolPat & "/" & FilNam & ".pdf"
        Using doc As PDFDocument = New PDFDocument
            doc.Load(PdfFil)
            For Each PagNod As TreeNode In PdfNod.Nodes
                If PagNod.ImageKey = "PagAdd" Then
                    ' The busy icon is shown and DoEvents lets the tree repaint before the slow
                    ' extraction. Only ImageKey changes here, so a selected node keeps its old
                    ' selected icon until the page is done.
                    PagNod.ImageKey = "PagCog"
                    DoEvents()
                    ' The node's position among its siblings is used as the zero-based page index,
                    ' so page nodes must be in page order.
                    Dim pdfPage As PDFPage = doc.Pages(PagNod.Index)
                    'Export text of page.
                    Dim textRunCollection As PDFTextRunCollection = pdfPage.ExtractTextRuns
                    If textRunCollection.Count > 0 Then
                        Dim TxtFil As String
                        ' Pages are numbered from one with three digits, so the third page of Plan
                        ' writes "Plan (003).txt" next to the PDF and overwrites any file of that
                        ' name.
                        TxtFil = FolPat & "/" & FilNam & " (" & Format(PagNod.Index + 1, "000") & ").txt"
                        Using sw As New StreamWriter(TxtFil)
                            For Each textrun As PDFTextRun In textRunCollection
                                If SupExtStrings.IsValid(textrun.Text.Trim) Then
                                    sw.WriteLine(textrun.Text.Trim)
                                End If
                            Next
                            sw.Close()
                        End Using
                    End If
                    PagNod.ImageKey = "PagStd"
                    PagNod.SelectedImageKey = "PagStd"
                    DoEvents()
                End If
                AllCnt = AllCnt + 1
                ' Percentage of page nodes visited. The Short counter limits a file to 32767 page
                ' nodes.
                ProBar.Value = CInt(AllCnt / PdfNod.Nodes.Count * 100)
            Next
        End Using
        Me.Cursor = Cursors.Default
        DoEvents()
    End Sub

#End Region

#Region "Page manipulation"

    ''' <summary>
    ''' Resets the icons of every page of every file to PagStd, first running ExpandPages on file
    ''' nodes that have no page nodes. Only keys starting with Pag are changed. The stored search
    ''' word is cleared because no page is marked as a hit any more.
    ''' </summary>
    Private Sub PagesClearAll()
        Dim FilNod, PagNod As TreeNode
        For Each FilNod In TopNod.Nodes
            If FilNod.Nodes.Count = 0 Then ExpandPages(FilNod)
            FilNod.ExpandAll()
            For Each PagNod In FilNod.Nodes
                If PagNod.ImageKey.StartsWith("Pag") Then
                    PagNod.ImageKey = "PagStd"
                    PagNod.SelectedImageKey = "PagStd"
                End If
            Next
        Next
        SrcWrd = ""
    End Sub

    ''' <summary>
    ''' Marks every page of every file as PagAdd, expanding files the same way as PagesClearAll, so
    ''' a later ExtractTxt on a file node exports all of its pages.
    ''' </summary>
    Private Sub PagesSelectAll()
        Dim FilNod, PagNod As TreeNode
        For Each FilNod In TopNod.Nodes
            If FilNod.Nodes.Count = 0 Then ExpandPages(FilNod)
            FilNod.ExpandAll()
            For Each PagNod In FilNod.Nodes
                If PagNod.ImageKey.StartsWith("Pag") Then
                    PagNod.ImageKey = "PagAdd"
                    PagNod.SelectedImageKey = "PagAdd"
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Prompts for a fragment and marks each page whose text contains it. Matching is done per text
    ''' run and is case-sensitive, so a fragment split across two runs is not found. The first
    ''' matching run ends the scan of that page.
    ''' </summary>
    Private Sub SearchText()
        Dim SrcStr, SrcInp, FilNam, FolPat, PdfFil As String
        Dim AllCnt As Short

        SrcInp = "Enter a string fragment to search for."
        SrcStr = InputWindow(SrcInp, "Search Files", "")
        ' A fragment rejected by IsValid ends the search before any page mark changes.
        If Not SupExtStrings.IsValid(SrcStr) Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        DoEvents()
        ' PagesClearAll runs ExpandPages on files with no page nodes before the loop below walks
        ' FilNod.Nodes, so those files are searched too.
        PagesClearAll()
        AllCnt = 0
        For Each FilNod As TreeNode In TopNod.Nodes
            FilNam = FilNod.Name
            FolPat = FilNod.Tag
            PdfFil = FolPat & "/" & FilNam & ".pdf"
            Using doc As PDFDocument = New PDFDocument
                doc.Load(PdfFil)
                For Each PagNod As TreeNode In FilNod.Nodes
                    PagNod.ImageKey = "PagCog"
                    DoEvents()
                    Dim PdfPag As PDFPage = doc.Pages(PagNod.Index)
                    Dim PagTxt As PDFTextRunCollection = PdfPag.ExtractTextRuns
                    Dim TxtFnd As Boolean = False
                    If PagTxt.Count > 0 Then
                        For Each PdfTxt As PDFTextRun In PagTxt
                            If SupExtStrings.IsValid(PdfTxt.Text.Trim) AndAlso PdfTxt.Text.Contains(SrcStr) Then
                                TxtFnd = True
                                Exit For
                            End If
                        Next
                    End If
                    ' Every page ends as PagFnd or PagStd, so export marks made earlier do not
                    ' survive a search.
                    If TxtFnd Then
                        PagNod.ImageKey = "PagFnd"
                        PagNod.SelectedImageKey = "PagFnd"
                    Else
                        PagNod.ImageKey = "PagStd"
                        PagNod.SelectedImageKey = "PagStd"
                    End If
                    DoEvents()
                Next
            End Using
            AllCnt = AllCnt + 1
            ' Progress here is counted per file, not per page.
            ProBar.Value = CInt(AllCnt / TopNod.Nodes.Count * 100)
        Next
        ' The fragment is stored only after every file has been searched.
        SrcWrd = SrcStr
        Me.Cursor = Cursors.Default
        DoEvents()
    End Sub

#End Region

#Region "Pdf Component"

    ''' <summary>
    ''' Does nothing while IsInit is set. Rotates only the page now shown to the chosen angle and
    ''' then refits it. Text other than the four angles leaves the rotation as it was but still
    ''' refits the page.
    ''' </summary>
    Private Sub RotAng_SelectedIndexChanged(sender As Object, e As EventArgs) _
                                           Handles RotAng.SelectedIndexChanged
        If IsInit Then
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        DoEvents()
        Select Case RotAng.Text
            Case "0"
                VueWin.Document.Pages(VueWin.PageNumber).Rotation = PDFPageRotation.Rotation0
            Case "90"
                VueWin.Document.Pages(VueWin.PageNumber).Rotation = PDFPageRotation.Rotation90
            Case "180"
                VueWin.Document.Pages(VueWin.PageNumber).Rotation = PDFPageRotation.Rotation180
            Case "270"
                VueWin.Document.Pages(VueWin.PageNumber).Rotation = PDFPageRotation.Rotation270
        End Select
        VueWin.ZoomMode = PDFZoomMode.FitVisible
        Me.Cursor = Cursors.Default
        DoEvents()
    End Sub

    Private Sub VueWin_PageDisplayLayoutChanged(sender As Object, e As EventArgs)
        ' Keeps the three layout buttons in step with the viewer, however the layout was changed.
        ' At most one button is checked, and none is checked for a layout outside these three.
        ZomSng.Checked = (VueWin.PageDisplayLayout = PDFPageDisplayLayout.SinglePage)
        ZomOne.Checked = (VueWin.PageDisplayLayout = PDFPageDisplayLayout.TwoColumnLeft)
        ZomTwo.Checked = (VueWin.PageDisplayLayout = PDFPageDisplayLayout.TwoColumnRight)
    End Sub

    Private Sub VueWin_ZoomModeChanged(sender As Object, e As EventArgs)
        ' Same pattern for the three fit buttons: none is checked when the zoom mode is not one of
        ' these fits.
        ZomWid.Checked = (VueWin.ZoomMode = PDFZoomMode.FitWidth)
        ZomHgt.Checked = (VueWin.ZoomMode = PDFZoomMode.FitHeight)
        ZomVis.Checked = (VueWin.ZoomMode = PDFZoomMode.FitVisible)
    End Sub

    Private Sub ZomPer_Click(sender As Object, e As EventArgs)
        ' Text that is not a number in the current culture is ignored.
        Dim ZomVal As Single
        If SupExtStrings.IsValid(ZomPer.Text) AndAlso Single.TryParse(ZomPer.Text, ZomVal) Then VueWin.Zoom = ZomVal
    End Sub

    ''' <summary>
    ''' Only the viewer's interaction mode changes here; this call applies no zoom itself.
    ''' </summary>
    Private Sub ZomInn_Click(sender As Object, e As EventArgs)
        VueWin.WorkMode = UserInteractiveWorkMode.ZoomInMode
    End Sub
    Private Sub ZomOut_Click(sender As Object, e As EventArgs)
        VueWin.WorkMode = UserInteractiveWorkMode.ZoomOutMode
    End Sub
    Private Sub ZomDyn_Click(sender As Object, e As EventArgs)
        VueWin.WorkMode = UserInteractiveWorkMode.DynamicZoomMode
    End Sub

    Private Sub ZomWin_Click(sender As Object, e As EventArgs)
        VueWin.WorkMode = UserInteractiveWorkMode.ZoomSpecificMode
    End Sub

    Private Sub ZomAct_Click(sender As Object, e As EventArgs)
        VueWin.Zoom = 100
    End Sub

    ''' <summary>
    ''' Unlike ZomAct, these set a fit mode instead of a fixed zoom value.
    ''' </summary>
    Private Sub ZomVis_Click(sender As Object, e As EventArgs)
        VueWin.ZoomMode = PDFZoomMode.FitVisible
    End Sub
    Private Sub ZomWid_Click(sender As Object, e As EventArgs)
        VueWin.ZoomMode = PDFZoomMode.FitWidth
    End Sub
    Private Sub ZomHgt_Click(sender As Object, e As EventArgs)
        VueWin.ZoomMode = PDFZoomMode.FitHeight
    End Sub

    ''' <summary>
    ''' Layout choices. The checked state of these buttons is set in
    ''' VueWin_PageDisplayLayoutChanged, not here.
    ''' </summary>
    Private Sub ZomSng_Click(sender As Object, e As EventArgs)
        VueWin.PageDisplayLayout = PDFPageDisplayLayout.SinglePage
    End Sub
    Private Sub ZomOne_Click(sender As Object, e As EventArgs)
        VueWin.PageDisplayLayout = PDFPageDisplayLayout.TwoColumnLeft
    End Sub
    Private Sub ZomTwo_Click(sender As Object, e As EventArgs)
        VueWin.PageDisplayLayout = PDFPageDisplayLayout.TwoColumnRight
    End Sub
#End Region

#End Region

End Class
