Imports System.IO

Imports Teigha
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Imports TD = Teigha.DatabaseServices
Imports TG = Teigha.Geometry
Imports TR = Teigha.Runtime

Imports O2S.Components.PDFView4NET
Imports O2S.Components.PDFView4NET.Text

Partial Public Class PdfManager
    Inherits System.Windows.Forms.Form

#Region "Local Class Events"
    ''' -------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Process files</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------
    Private Sub Process_Click(sender As Object, e As EventArgs) Handles Process.Click
        Dim pt1 As PointXYZ
        Dim axv As Double
        Dim ump As PointXYZ
        Dim lmp As PointXYZ
        Dim plst As List(Of Object)
        Dim iplc As DsInsertX
        Dim igid As Long

        Dim bpt1 As PointXYZ
        Dim bpt2 As PointXYZ

        'Check for data defined
        If IsValid(PdfFil) Then
            ' The checkboxes are read at click time, so PrcSpc matches what is shown for every
            ' page of this run.
            GetAllSettings()

            'Map out settings
            pt1 = New PointXYZ
            ' CDbl throws on empty or non-numeric text, so both fields must hold a number before
            ' processing.
            pt1.X = CDbl(InsHor.Text)
            pt1.Y = CDbl(InsVer.Text)

            'Max max and min
            axv = 0
            ump.X = Double.MaxValue
            ump.Y = Double.MaxValue
            lmp.X = Double.MinValue
            lmp.Y = Double.MinValue

            ' DoEvents lets the wait cursor show before the page loop holds the UI thread.
            Cursor = Cursors.WaitCursor
            DoEvents()

            'Process each selected page
            For Each Idx As Integer In PagLst.SelectedIndices
                ' Page numbers here are one-based. List index 0 reads page 1, which matches the
                ' 'Page 001' node.
                plst = ReadFile(PdfFil, Idx + 1, PrcSpc, Nothing)

                If plst.Count > 0 Then
                    Dim bnam As String
                    bnam = BlockAddAnonX()
                    DbDrawObjects(ActDbs, bnam, plst, "DSMW_XDATA")

                    iplc = New DsInsertX
                    iplc.BlkNam = bnam
                    iplc.InsPnt = pt1
                    ' One field scales X, Y and Z alike.
                    iplc.Scale = XYZ2PNT(CDbl(InsScl.Text), CDbl(InsScl.Text), CDbl(InsScl.Text))
                    ' The rotation field is entered in degrees.
                    iplc.Rotate = Deg2Rad(ToDouble(InsRot.Text))

                    igid = InsertAddX("", iplc, Nothing)
                    ' The box is read before any explode, because a successful explode is followed
                    ' by deleting every insert of the block and purging it.
                    ObjBoundingBoxX(igid, bpt1, bpt2)

                    'Define min and max
                    ump.X = Math.Min(ump.X, bpt1.X)
                    ump.Y = Math.Min(ump.Y, bpt1.Y)
                    lmp.X = Math.Max(lmp.X, bpt2.X)
                    lmp.Y = Math.Max(lmp.Y, bpt2.Y)

                    'Next insert
                    axv = bpt2.X - bpt1.X

                    ' The inserts and the block are removed only when the explode succeeds. On
                    ' failure the insert of the anonymous block stays in the drawing.
                    If InsExp.Checked Then
                        If Not InsertExplodeX(igid) Then
                            MsgBox("Error Exploding Insert", vbExclamation, ObjKey)
                        Else
                            ' The inserts are removed first so that the anonymous block has no
                            ' references left when it is purged.
                            InsertDeleteAll(bnam)
                            BlockPurgeX(bnam)
                        End If
                    End If
                Else
                    MsgBox("No Objects Extracted", vbExclamation, Text)
                End If

                PagSta.Text = "Page[" & (Idx + 1) & "] Complete"
                ' This runs for every selected page, including pages that yielded nothing. Such a
                ' page moves the cursor by the previous page's width plus the gap, or by the gap
                ' alone before any page was placed.
                pt1.X += axv + ToDouble(InsGap.Text)
            Next

            Cursor = Cursors.Default
            DoEvents()

            'Zoom to extents
            If ZomExt.Checked AndAlso ump.X <= lmp.X AndAlso ump.Y <= lmp.Y Then
                ZoomWindow(ActEdt, XYZ2P3D(ump), XYZ2P3D(lmp), 0.05F)
            End If

            If ClsCom.Checked Then
                Close()
            End If
        Else
            MsgBox("No File Loaded", vbExclamation, Text)
        End If
    End Sub

    ''' --------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Allow user to pick insertion point with hidden dialog window</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' --------------------------------------------------------------------------------------------------------------
    Private Sub PntPik_Click(sender As Object, e As EventArgs) Handles PntPik.Click
        Dim cpt As PointXYZ

        ' The dialog is hidden so the pick happens in the drawing. Show runs whether or not a
        ' point was picked.
        Hide()

        If PmtGetPoint("DS> Pick Insertion Point: ", New PointXYZ, cpt, False, False) Then
            ' The point is stored rounded to two decimals, so Process_Click reads the rounded
            ' value: 12.3456 becomes 12.35. Format and CDbl both use the current culture, so the
            ' decimal separator matches.
            InsHor.Text = Format(cpt.X, "0.00")
            InsVer.Text = Format(cpt.Y, "0.00")
        End If

        Show()
    End Sub

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Get settings from text fields</summary>
    ''' ------------------------------------------------------------------------------------------
    Public Sub GetAllSettings()
        PrcSpc.BakSol = BakSol.Checked
        PrcSpc.CnvRnd = CnvRnd.Checked
        PrcSpc.ImgCon = ImgCon.Checked
        PrcSpc.ImgExt = ImgExt.Text
        PrcSpc.ImgOcr = ImgOcr.Checked
        PrcSpc.ImgVec = ImgVec.Checked
        PrcSpc.ImpFil = ImpFil.Checked
        PrcSpc.ImpImg = ImpImg.Checked
        PrcSpc.ImpPth = ImpPth.Checked
        PrcSpc.ImpTxt = ImpTxt.Checked
        PrcSpc.SubFol = SubFol.Text
        PrcSpc.TxtPar = TxtPar.Checked
        PrcSpc.UseWgt = UseWgt.Checked

        ' Text that IsValid rejects gives 0. CInt rounds a tie to the nearest even integer, so
        ' '127.5' becomes 128 and '128.5' also becomes 128.
        If IsValid(TotPix.Text) Then
            PrcSpc.TotPix = CInt(TotPix.Text)
        Else
            PrcSpc.TotPix = 0
        End If
    End Sub
#End Region

#Region "Context Menu Events"
    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Set all pages as standard</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub PdfPagClrAll_Click(sender As Object, e As EventArgs) Handles PdfPagClrAll.Click
        ' This acts on the children of the selected node. PdfTre_Click selects the node under the
        ' pointer before showing a menu. Every page is reset, whatever its current key.
        For Each PagNod As TreeNode In PdfTre.SelectedNode.Nodes
            PagNod.ImageKey = "PagStd"
            PagNod.SelectedImageKey = "PagStd"
        Next
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Set all pages as selected</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub PdfPagSelAll_Click(sender As Object, e As EventArgs) Handles PdfPagSelAll.Click
        ' Every page is marked PagAdd, the state the layout export looks for.
        For Each PagNod As TreeNode In PdfTre.SelectedNode.Nodes
            PagNod.ImageKey = "PagAdd"
            PagNod.SelectedImageKey = "PagAdd"
        Next
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Save PDF file as AutoCAD vector drawing</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub PdfExpDwg_Click(sender As Object, e As EventArgs) Handles PdfExpDwg.Click
        ExportDwg(PdfTre.SelectedNode)
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Save PDF file as bitmap image of each page</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub PdfExpImg_Click(sender As Object, e As EventArgs) Handles PdfExpImg.Click
        ExportImg(PdfTre.SelectedNode)
    End Sub

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Load and arrange the selected pages of the file from 'Source' alyout or floating model</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------
    Private Sub PdfExpLyo_Click(sender As Object, e As EventArgs) Handles PdfExpLyo.Click
        Dim lNam As List(Of String) = New List(Of String)

        'Get list of layouts
        Using oTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            lNam.AddRange(LayoutList(ActEdt).ToArray)
            oTrans.Commit()
        End Using

        'Verify source exist
        If lNam.Contains("Source") Then
            Dim smsg As String
            Dim sexp As String
            Dim srot As String
            Dim um As String
            Dim bn1 As String
            Dim igid As Long
            Dim lgE As List(Of PointXYZ)
            Dim iplc As DsInsertX

            smsg = "Enter the scale factor for placing the block into the paper space sheets, this value is usually a very small number."
            sexp = "0.0066"
            srot = "0.0"
            ' The default shown is 0.0066. The entry must be numeric, because CDbl converts it for
            ' every page.
            um = InputWindow(smsg, "Export Layouts", sexp)

            If IsValid(um) Then
                'Map out variables
                Cursor = Cursors.WaitCursor
                DoEvents()

                'Process for each selected page
                Dim xid As Short = 0
                ' The node is held in a local so that selection changes made while DoEvents runs
                ' do not switch the file during the loop.
                Dim SelNod As TreeNode = PdfTre.SelectedNode
                Dim PdfNam As String = SelNod.Name
                ' This is the path rule shared with ExpandPages and AfterSelect. The file node's
                ' Tag holds the folder and its Name holds the file name without extension.
                Dim PdfDir As String = SelNod.Tag & "\" & PdfNam & ".pdf"

                For Each trno As TreeNode In SelNod.Nodes
                    ' Only pages marked PagAdd are exported. Each one is reset to PagStd
                    ' afterwards, so a second run skips the pages already done.
                    If trno.ImageKey = "PagAdd" Then
                        'map out file paging mark
                        trno.ImageKey = "PagCog"
                        DoEvents()

                        'Layout name from page label
                        Dim PagLbl As String = PdfNam & " (" & Format(trno.Index + 1, "000") & ")"
                        bn1 = BlockAddAnonX()

                        'Copy 'Source' layout to the page layout
                        Using oTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                            LayoutCopy(ActEdt, "Source", PagLbl, True)
                            oTrans.Commit()
                        End Using

                        ' Settings are reread for each page, so checkbox changes made during
                        ' DoEvents apply to later pages.
                        GetAllSettings()

                        'Open document for importing
                        Dim plst As List(Of Object) = ReadFile(PdfDir, trno.Index + 1, PrcSpc, Nothing)

                        'Draw objects
                        DbDrawObjects(ActDbs, bn1, plst, "DSMW_XDATA")

                        lgE = BlockExtentsX(bn1)
                        iplc = New DsInsertX
                        iplc.BlkNam = bn1
                        iplc.InsPnt.X = 0
                        ' The insert is raised by the block's extents height times the scale.
                        ' Example: a height of 1700 at scale 0.0066 gives Y 11.22.
                        iplc.InsPnt.Y = Math.Abs(lgE(1).Y - lgE(0).Y) * CDbl(um)
                        iplc.Scale = XYZ2PNT(CDbl(um), CDbl(um), CDbl(um))
                        iplc.Rotate = Deg2Rad(CDbl(srot))
                        ' The first argument is the same label the copied layout was given.
                        igid = InsertAddX(PagLbl, iplc, Nothing)

                        ' Explode is unconditional here, unlike Process_Click, where InsExp
                        ' decides.
                        If Not InsertExplodeX(igid) Then
                            MsgBox("Error Exploding Insert", vbExclamation, Text)
                        Else
                            InsertDeleteAll(bn1)
                            BlockPurgeX(bn1)
                        End If

                        trno.ImageKey = "PagStd"
                        trno.SelectedImageKey = "PagStd"
                        DoEvents()
                    End If

                    'Number of objects processed
                    xid += 1
                    ProBar.Value = xid / SelNod.Nodes.Count * 100
                Next

                Cursor = Cursors.Default
                DoEvents()
            End If
        Else
            MsgBox("Layout named 'Source' not found", vbExclamation, Text)
        End If
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Save PDF file images to folder</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub PdfExtImg_Click(sender As Object, e As EventArgs) Handles PdfExtImg.Click
        ExtractImg(PdfTre.SelectedNode)
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Extract selected pages only</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub PdfExtPag_Click(sender As Object, e As EventArgs) Handles PdfExtPag.Click
        ExtractPag(PdfTre.SelectedNode)
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Save PDF file text to folder</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub PdfExtTxt_Click(sender As Object, e As EventArgs) Handles PdfExtTxt.Click
        ExtractTxt(PdfTre.SelectedNode)
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Change the image associated with the node to standard</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub DesStd_Click(sender As Object, e As EventArgs) Handles DesStd.Click
        PdfTre.SelectedNode.ImageKey = "PagStd"
        PdfTre.SelectedNode.SelectedImageKey = "PagStd"
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Change the image associated with the node to add</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub DesAdd_Click(sender As Object, e As EventArgs) Handles DesAdd.Click
        PdfTre.SelectedNode.ImageKey = "PagAdd"
        PdfTre.SelectedNode.SelectedImageKey = "PagAdd"
    End Sub
#End Region

#Region "TreeView Events"
    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Item is selected</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub PdfTre_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles PdfTre.AfterSelect
        'Change active document depending on type
        If PdfTre.SelectedNode.ImageKey.StartsWith("Pag") AndAlso Not IsInit Then
            'Load target pdf file
            PdfTre.Cursor = Cursors.WaitCursor
            DoEvents()

            'Navigate to folder
            Dim fnod As TreeNode, PdfNam As String, PdfDir As String
            ' Page nodes sit directly under their file node, whose Tag and Name give the path.
            fnod = PdfTre.SelectedNode.Parent
            PdfNam = fnod.Name
            PdfDir = fnod.Tag & "\" & PdfNam & ".pdf"

            ' LstFil holds the loaded path, so moving between pages of one file does not reload
            ' it.
            If PdfDir <> LstFil Then
                'Load the new document
                VueDoc.Load(PdfDir)
                LstFil = PdfDir
            End If

            'Load page in document
            VueWin.PageNumber = PdfTre.SelectedNode.Index
            ' Setting FitWidth first makes FitPage a change of mode even when FitPage was already
            ' in effect.
            VueWin.ZoomMode = PDFZoomMode.FitWidth
            VueWin.ZoomMode = PDFZoomMode.FitPage

            'If search word is valid the highlight and zoom
            If IsValid(SrcWrd) AndAlso PdfTre.SelectedNode.ImageKey = "PagFnd" Then
                VueWin.SearchText(SrcWrd, PDFHighlightSearchResultsMode.Simple)
            End If

            'Reset cursor
            PdfTre.Cursor = Cursors.Default
            DoEvents()
        End If
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Show context menu on right-click</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub PdfTre_Click(sender As Object, e As EventArgs) Handles PdfTre.Click
        ' Click carries no button or position, so both come from MouseDown.
        If LstBtn = MouseButtons.Right Then
            Dim rSel As TreeNode

            rSel = PdfTre.GetNodeAt(LstPnt)
            If rSel IsNot Nothing Then
                ' The node is selected first so that the menu handlers, which act on SelectedNode,
                ' act on the node that was right-clicked.
                PdfTre.SelectedNode = rSel
                ' The prefix gives the node kind: Top for the top node, Fol for file nodes and Pag
                ' for page nodes.
                If rSel.ImageKey.StartsWith("Top") Then
                    TopMnu.Show(PdfTre, LstPnt)
                ElseIf rSel.ImageKey.StartsWith("Fol") Then
                    PdfMnu.Show(PdfTre, LstPnt)
                ElseIf rSel.ImageKey.StartsWith("Pag") Then
                    PagMnu.Show(PdfTre, LstPnt)
                End If
            End If
        End If
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Item is double clicked</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub PdfTre_DoubleClick(sender As Object, e As EventArgs) Handles PdfTre.DoubleClick
        Dim rNod As TreeNode

        rNod = PdfTre.SelectedNode
        If rNod.ImageKey.StartsWith("Fol") Then
            If rNod.ImageKey = "FolCls" Then
                ' Pages are read from the file only on the first open. Later opens reuse the
                ' existing nodes.
                If rNod.Nodes.Count = 0 Then
                    ExpandPages(PdfTre.SelectedNode)
                End If

                rNod.ImageKey = "FolOpn"
                rNod.SelectedImageKey = "FolOpn"

                rNod.ExpandAll()
                DoEvents()
            Else
                rNod.ImageKey = "FolCls"
                rNod.SelectedImageKey = "FolCls"

                rNod.Collapse()
                DoEvents()
            End If
        ElseIf rNod.ImageKey.StartsWith("Pag") Then
            ' Only PagStd and PagAdd toggle. PagFnd and PagCog pages are left as they are.
            If rNod.ImageKey = "PagStd" Then
                rNod.ImageKey = "PagAdd"
                rNod.SelectedImageKey = "PagAdd"
            ElseIf rNod.ImageKey = "PagAdd" Then
                rNod.ImageKey = "PagStd"
                rNod.SelectedImageKey = "PagStd"
            End If
        End If
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Item is moused to drop foldes and files</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub PdfTre_DragDrop(sender As Object, e As DragEventArgs) Handles PdfTre.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim myFiles() As String
            ' Assign the files to an array.
            myFiles = e.Data.GetData(DataFormats.FileDrop)
            ' Loop through the array and add the files to the list.
            For i As Integer = 0 To myFiles.Length - 1
                ' Each path goes to FileAdd, which keeps only names ending in PDF. A dropped
                ' folder is not searched.
                FileAdd(myFiles(i))
            Next
        End If
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Item is moused over the treeview</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub PdfTre_DragOver(sender As Object, e As DragEventArgs) Handles PdfTre.DragOver
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Capture mouse state</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub PdfTre_MouseDown(sender As Object, e As MouseEventArgs) Handles PdfTre.MouseDown
        LstBtn = e.Button
        LstPnt = e.Location
    End Sub
#End Region

#Region "Toolstrip Events"
    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Move the selected node up the treeview branch</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub TooMup_Click(sender As Object, e As EventArgs) Handles TooMup.Click
        'Selected and previous nodes
        Dim tSel As TreeNode
        Dim pNod As TreeNode

        tSel = PdfTre.SelectedNode
        pNod = tSel.PrevNode

        If pNod IsNot Nothing Then
            Dim nNod As TreeNode

            ' The clone is inserted before the original is removed, so pNod.Index is still valid.
            ' The clone carries the children, Tag and keys. Example: in A, B, C, moving C inserts
            ' at index 1 to give A, C', B, C, and removing C leaves A, C', B.
            nNod = CType(tSel.Clone, TreeNode)

            If tSel.Parent Is Nothing Then
                PdfTre.Nodes.Insert(pNod.Index, nNod)
            Else
                tSel.Parent.Nodes.Insert(pNod.Index, nNod)
            End If

            tSel.Remove()
            PdfTre.SelectedNode = nNod
        End If
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Move the selected node down the treeview branch</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub TooMdn_Click(sender As Object, e As EventArgs) Handles TooMdn.Click
        'Selected and next nodes
        Dim tSel As TreeNode
        Dim nNod As TreeNode

        tSel = PdfTre.SelectedNode
        nNod = tSel.NextNode

        If nNod IsNot Nothing Then
            Dim pNod As TreeNode

            ' Inserting after the next node and then removing the original moves the node one
            ' place down. Example: in A, B, C, moving A inserts at index 2 to give A, B, A', C,
            ' and removing A leaves B, A', C.
            pNod = CType(tSel.Clone, TreeNode)

            If tSel.Parent Is Nothing Then
                PdfTre.Nodes.Insert(nNod.Index + 1, pNod)
            Else
                tSel.Parent.Nodes.Insert(nNod.Index + 1, pNod)
            End If

            tSel.Remove()
            PdfTre.SelectedNode = pNod
        End If
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Browse for files and add to treeview</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub TooOpn_Click(sender As Object, e As EventArgs) Handles TooOpn.Click
        Dim FolDlg As OpenFileDialog = New OpenFileDialog()

        FolDlg.Filter = "Portable Document Files (*.pdf)|*.pdf"
        FolDlg.Title = "Select Files"
        FolDlg.Multiselect = True

        If FolDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            For Each FilNam As String In FolDlg.FileNames
                FileAdd(FilNam)
            Next
        End If
    End Sub

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Clear all selected boxes</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------
    Private Sub TooPagClrAll_Click(sender As Object, e As EventArgs) Handles TooPagClrAll.Click
        PagesClearAll()
    End Sub

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Search pages for text and select when found</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------
    Private Sub TooPagSrcTxt_Click(sender As Object, e As EventArgs) Handles TooPagSrcTxt.Click
        SearchText()
    End Sub

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Select all boxes</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------
    Private Sub TooPagSelAll_Click(sender As Object, e As EventArgs) Handles TooPagSelAll.Click
        PagesSelectAll()
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Sort treeview nodes</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub TooSrt_Click(sender As Object, e As EventArgs) Handles TooSrt.Click
        ' Sort orders every level by text. Page nodes keep page order because ExpandPages pads
        ' their numbers.
        PdfTre.Sort()
    End Sub
#End Region

#Region "Top Menu"
    ''' --------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Assemble files as PDF collection </summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' --------------------------------------------------------------------------------------------
    Private Sub TopAssPdf_Click(sender As Object, e As EventArgs) Handles TopAssPdf.Click
        AssemblePdf()
    End Sub

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Assemble selected pages from files into a single PDF or TIF file</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------------------
    Private Sub TopAssImg_Click(sender As Object, e As EventArgs) Handles TopAssImg.Click
        AssembleImg()
    End Sub

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Assemble files as Tif collection</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------------------
    Private Sub TopAssTif_Click(sender As Object, e As EventArgs) Handles TopAssTif.Click
        AssembleTif()
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Save all PDF files as vector drawings</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub TopExpDwg_Click(sender As Object, e As EventArgs) Handles TopExpDwg.Click
        For Each rNode As TreeNode In TopNod.Nodes
            ExportDwg(rNode)
        Next
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Save PDF file image to same folder</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub TopExpImg_Click(sender As Object, e As EventArgs) Handles TopExpImg.Click
        For Each rNode As TreeNode In TopNod.Nodes
            ExportImg(rNode)
        Next
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Save PDF file background image to subfolder</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub TopExtImg_Click(sender As Object, e As EventArgs) Handles TopExtImg.Click
        For Each rNode As TreeNode In TopNod.Nodes
            ExtractImg(rNode)
        Next
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Extract section of pages defined as selected</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub TopExtPag_Click(sender As Object, e As EventArgs) Handles TopExtPag.Click
        For Each rNode As TreeNode In TopNod.Nodes
            ExtractPag(rNode)
        Next
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Save PDF file text to same folder</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub TopExtTxt_Click(sender As Object, e As EventArgs) Handles TopExtTxt.Click
        For Each rNode As TreeNode In TopNod.Nodes
            ExtractTxt(rNode)
        Next
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Deactivate add state for all pages</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub TopPagClrAll_Click(sender As Object, e As EventArgs) Handles TopPagClrAll.Click
        PagesClearAll()
    End Sub

    ''' -----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Activate add state for all pages</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -----------------------------------------------------------------------------------------------------
    Private Sub TopPagSelAll_Click(sender As Object, e As EventArgs) Handles TopPagSelAll.Click
        PagesSelectAll()
    End Sub
#End Region

#Region "Image Export Format Menu"
    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Set export image file type</summary>
    ''' 
    ''' <param name="UseFmt">File format</param>
    ''' -------------------------------------------------------------------------------------------------------
    Private Sub ImgCheck(ByVal UseFmt As String)
        'Reset
        ImgGif.Checked = False
        ImgJpg.Checked = False
        ImgPng.Checked = False
        ImgTif.Checked = False
        ImgBmp.Checked = False

        ' ImgFmt is set even for a value that matches no case, and then no menu item is checked.
        ImgFmt = UseFmt
        Select Case ImgFmt
            Case "GIF"
                ImgGif.Checked = True
            Case "JPG"
                ImgJpg.Checked = True
            Case "PNG"
                ImgPng.Checked = True
            Case "TIF"
                ImgTif.Checked = True
            Case "BMP"
                ImgBmp.Checked = True
        End Select
    End Sub

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Export as Gif file</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------------------
    Private Sub ImgGif_Click(sender As Object, e As EventArgs) Handles ImgGif.Click
        ImgCheck("GIF")
    End Sub

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Export as Jpeg file</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------------------
    Private Sub ImgJpg_Click(sender As Object, e As EventArgs) Handles ImgJpg.Click
        ImgCheck("JPG")
    End Sub

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Export as Png file</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------------------
    Private Sub ImgPng_Click(sender As Object, e As EventArgs) Handles ImgPng.Click
        ImgCheck("PNG")
    End Sub

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Export as Tif file</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------------------
    Private Sub ImgTif_Click(sender As Object, e As EventArgs) Handles ImgTif.Click
        ImgCheck("TIF")
    End Sub

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Export as Bmp file</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------------------
    Private Sub ImgBmp_Click(sender As Object, e As EventArgs) Handles ImgBmp.Click
        ImgCheck("BMP")
    End Sub
#End Region

#Region "Image Resolution Check"
    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Change image resolution</summary>
    ''' 
    ''' <param name="UseRes">Resolution</param>
    ''' -------------------------------------------------------------------------------------------------------
    Private Sub ResCheck(ByVal UseRes As String)
        'Reset
        Res010.Checked = False
        Res025.Checked = False
        Res050.Checked = False
        Res075.Checked = False
        Res100.Checked = False
        Res200.Checked = False
        Res400.Checked = False

        ' The string must match a case exactly. '075' sets ImgRes to 75 and checks Res075, while
        ' '75' sets ImgRes to 75 but checks nothing.
        ImgRes = CSng(UseRes)
        Select Case UseRes
            Case "010"
                Res010.Checked = True
            Case "025"
                Res025.Checked = True
            Case "050"
                Res050.Checked = True
            Case "075"
                Res075.Checked = True
            Case "100"
                Res100.Checked = True
            Case "200"
                Res200.Checked = True
            Case "400"
                Res400.Checked = True
        End Select
    End Sub

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Set resolution to val</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------------------
    Private Sub Res010_Click(sender As Object, e As EventArgs) Handles Res010.Click
        ResCheck("010")
    End Sub

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Set resolution to val</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------------------
    Private Sub Res025_Click(sender As Object, e As EventArgs) Handles Res025.Click
        ResCheck("025")
    End Sub

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Set resolution to val</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------------------
    Private Sub Res050_Click(sender As Object, e As EventArgs) Handles Res050.Click
        ResCheck("050")
    End Sub

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Set resolution to val</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------------------
    Private Sub Res075_Click(sender As Object, e As EventArgs) Handles Res075.Click
        ResCheck("075")
    End Sub

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Set resolution to val</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------------------
    Private Sub Res100_Click(sender As Object, e As EventArgs) Handles Res100.Click
        ResCheck("100")
    End Sub

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Set resolution to val</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------------------
    Private Sub Res200_Click(sender As Object, e As EventArgs) Handles Res200.Click
        ResCheck("200")
    End Sub

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Set resolution to val</summary>
    ''' 
    ''' <param name="sender">Sending object</param>
    ''' <param name="e">Event arguments</param>
    ''' -------------------------------------------------------------------------------------------------------
    Private Sub Res400_Click(sender As Object, e As EventArgs) Handles Res400.Click
        ResCheck("400")
    End Sub
#End Region

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Add file or directory to treeview</summary>
    ''' 
    ''' <param name="AddNam">Filename</param>
    ''' <returns>True if loaded</returns>
    ''' -------------------------------------------------------------------------------------------------------
    Private Function FileAdd(ByVal AddNam As String) As Boolean
        Dim fd As String, pf As String
        Dim nod As TreeNode

        ' IsInit stays on while nodes are added and expanded, so AfterSelect ignores selection
        ' events raised meanwhile.
        IsInit = True
        FileAdd = False
        ' The test is on the upper-cased name, so .pdf and .PDF both pass.
        If AddNam.ToUpper.EndsWith("PDF") Then
            'Add pdf file for processing
            fd = Path.GetDirectoryName(AddNam)
            pf = Path.GetFileNameWithoutExtension(AddNam)

            'Check if file correctly added
            If Not TopNod.Nodes.ContainsKey(pf) Then
                ' New file nodes start closed with no page children. Pages are added on the first
                ' double-click.
                nod = TopNod.Nodes.Add(pf, pf, "FolCls", "FolCls")
                ' Tag holds the folder. The path is rebuilt later as Tag, a backslash, Name and
                ' '.pdf'.
                nod.Tag = fd
                nod.ToolTipText = AddNam
                FileAdd = True
            Else
                EchoString(ActEdt, "DS> File Named [" & pf & "] Already Loaded", True)
            End If
        End If

        ' This runs whether or not a node was added.
        TopNod.ExpandAll()
        IsInit = False
    End Function

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Add page to pdf file in the treeview</summary>
    ''' 
    ''' <param name="PdfNod">Parent node</param>
    ''' -------------------------------------------------------------------------------------------------------
    Private Sub ExpandPages(ByVal PdfNod As TreeNode)
        Dim PdfNam As String, PdfDir As String
        Dim Cnt As Short, Idx As Short

        PdfNam = PdfNod.Name
        PdfDir = PdfNod.Tag & "\" & PdfNam & ".pdf"

        ' Layout is suspended so that adding many page nodes does not relayout the tree after each
        ' one.
        PdfTre.SuspendLayout()
        ' The document is opened only to count its pages and is disposed at the end of the Using
        ' block.
        Using oDoc As New O2S.Components.PDF4NET.PDFDocument(PdfDir)
            'Create nodes for each page
            Cnt = oDoc.Pages.Count
            For Idx = 1 To Cnt
                Dim PagNod As String
                ' Three-digit padding keeps text order equal to page order up to page 999, so Sort
                ' does not reorder pages. Page 7 gives 'Page 007'. AfterSelect and the layout
                ' export take the page from the node Index, not from the text.
                PagNod = "Page " & Format(Idx, "000")
                PdfNod.Nodes.Add(PagNod, PagNod, "PagStd", "PagStd")
            Next
        End Using
        PdfTre.ResumeLayout()
    End Sub
End Class
