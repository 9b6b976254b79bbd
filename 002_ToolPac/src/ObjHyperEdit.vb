' Lists every hyperlink on drawing entities that carry extended data registered under AppNam, lets
' the user edit each link's name, sub-location and description in a grid, and writes edited rows
' back to their entities. On load, each grid row is tagged with its entity's ObjectId, and its
' name cell is tagged with the link name as read. Cell edits colour cells red, and Accept rewrites
' only rows holding a red cell. Zooming highlights the current row's entity and remembers its
' handle so that the next zoom or closing the form clears that highlight. Toolbar buttons pass the
' grid to export helpers.
Imports Teigha.Runtime
Imports IntelliCAD.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.EditorInput

Public Class ObjHyperEdit
    ''' <summary>
    ''' Handle of the entity most recently highlighted by TblZom; -1 means nothing is highlighted,
    ''' so there is nothing to clear.
    ''' </summary>
    Private LstHnd As Long = -1
    Private AppNam As String = "PE_URL"
    Private ObjKey As String = "ObjHypEdt"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        Using TrnMgr As Transaction = Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            For Idx As Integer = 0 To PrcGrd.RowCount - 1 Step 1
                Dim NdxFnd As Boolean = False
                ' A row counts as edited when any of its first three cells is red, which only
                ' CellEndEdit sets.
                For Cnt As Integer = 0 To 2 Step 1
                    If PrcGrd(Cnt, Idx).Style.ForeColor = System.Drawing.Color.Red Then NdxFnd = True
                Next
                If NdxFnd Then
                    Dim TmpObj As ObjectId = PrcGrd.Rows(Idx).Tag
                    Dim TmpEnt As Entity = CType(TrnMgr.GetObject(TmpObj, OpenMode.ForWrite), Entity)
                    Dim UrlTag As String = PrcGrd.Item("UrlNam", Idx).Tag
                    Using TmpLst As HyperLinkCollection = TmpEnt.Hyperlinks
                        Dim TmpLnk As HyperLink = TmpLst.Item(0)
                        ' The link loaded for this row (matched by its name as loaded) is removed
                        ' and replaced by the link built from this row.
                        Dim LnkIdx As Integer = -1
                        ' Only the first link whose name matches is removed. If none matches, the
                        ' rebuilt link is still added, so the entity gains a link. For example,
                        ' with links A and B, a row loaded from B and renamed C leaves A, C,
                        ' because the replacement is appended at the end.
                        For Pos As Integer = 0 To TmpLst.Count - 1
                            If TmpLst.Item(Pos).Name = UrlTag Then
                                LnkIdx = Pos
                                Exit For
                            End If
                        Next
                        If LnkIdx > -1 Then TmpLst.RemoveAt(LnkIdx)
                        Using NewUrl As HyperLink = New HyperLink()
                            NewUrl.Name = CStr(PrcGrd.Item("UrlNam", Idx).Value)
                            NewUrl.SubLocation = CStr(PrcGrd.Item("UrlLoc", Idx).Value)
                            NewUrl.Description = CStr(PrcGrd.Item("UrlDes", Idx).Value)
                            TmpLst.Add(NewUrl)
                        End Using
                    End Using
                End If
            Next
            ' All rewritten rows are committed together in one transaction before the form closes.
            TrnMgr.Commit()
        End Using
        Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit
        ' Any finished edit marks the cell, even if the value typed equals the old one.
        PrcGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = System.Drawing.Color.Red
    End Sub

    Private Sub FilSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSel.Click
        Using OpnDlg As New OpenFileDialog
            OpnDlg.Filter = "All Files (*.*)|*.*"
            OpnDlg.Title = "Select File"
            If OpnDlg.ShowDialog() = DialogResult.OK Then
                ' The chosen file's full path replaces the name in the row holding the current
                ' cell.
                Dim Indx As Integer = PrcGrd.CurrentCell.RowIndex
                PrcGrd.Item("UrlNam", Indx).Value = OpnDlg.FileName
            End If
        End Using
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Removes the highlight left by the last zoom so the entity does not stay highlighted
        ' after the form is gone.
        If LstHnd > -1 Then ObjHighlightX(LstHnd, False)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Using TrnMgr As Transaction = Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Dim TmpEdt As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim TmpTyp(0) As TypedValue
            TmpTyp(0) = New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam)
            ' Selects only entities whose extended data is registered under AppNam. When nothing
            ' matches, Value is Nothing and the grid stays empty.
            Dim TmpRst As PromptSelectionResult = TmpEdt.SelectAll(New SelectionFilter(TmpTyp))
            If TmpRst.Value Is Nothing = False Then
                Using TmpInv As New ObjectIdCollection(TmpRst.Value.GetObjectIds())
                    For Each TmpObj As ObjectId In TmpInv
                        Dim TmpEnt As Entity = TrnMgr.GetObject(TmpObj, OpenMode.ForRead)
                        If TmpEnt.Hyperlinks.Count > 0 Then
                            For Each TmpLnk As HyperLink In TmpEnt.Hyperlinks
                                ' One row is added per hyperlink, so an entity with three links
                                ' gives three rows that share the same ObjectId tag.
                                Dim NewRow As Integer = PrcGrd.Rows.Add(TmpLnk.Name, TmpLnk.SubLocation, TmpLnk.Description)
                                ' Keeps the name as read, so Accept can find the original link
                                ' even after the name cell is edited.
                                PrcGrd.Item("UrlNam", NewRow).Tag = TmpLnk.Name
                                PrcGrd.Rows.Item(NewRow).Tag = TmpObj
                            Next
                        End If
                    Next
                End Using
            End If
            TrnMgr.Commit()
        End Using
        ' With no rows there is nothing to export or accept, so those controls are disabled.
        If PrcGrd.RowCount = 0 Then
            TopBar.Enabled = False
            Accept.Enabled = False
        End If
    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        ' The export helpers receive the grid as it currently shows, including edits not yet
        ' accepted.
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub

    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(PrcGrd)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub
    Private Sub TblZom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TblZom.Click
        ' The previous highlight is cleared first, so at most one entity stays highlighted.
        If LstHnd > -1 Then ObjHighlightX(LstHnd, False)
        Dim TmpPt1, TmpPt2 As PointXYZ
        Dim Indx As Integer = PrcGrd.CurrentCell.RowIndex
        Dim TmpObj As ObjectId = PrcGrd.Rows(Indx).Tag
        Dim TmpHnd As Long = TmpObj.Handle.Value
        ' The entity's bounding corners are found by handle and then passed to ZoomWindow as the
        ' window to frame, with a 0.05 argument.
        ObjBoundingBoxX(TmpHnd, TmpPt1, TmpPt2)
        ZoomWindow(ActEdt(), XYZ2P3D(TmpPt1), XYZ2P3D(TmpPt2), 0.05F)
        ObjHighlightX(TmpHnd, True)
        ActEdt.UpdateScreen()
        ' The handle is stored so that the next zoom or closing the form can remove this
        ' highlight.
        LstHnd = TmpHnd
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' ObjKey selects the help topic shown for this form.
        ShowHelp(ActEdt(), ObjKey)
    End Sub
End Class
