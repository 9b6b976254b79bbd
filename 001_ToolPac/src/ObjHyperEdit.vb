' Lists every hyperlink on drawing entities that carry extended data under the PE_URL application
' name, one grid row per link, and lets the user edit and save them. Loading tags each row with
' its entity's ObjectId and the name cell with the link name as loaded; Accept_Click uses both
' tags to find the entity and the link to replace. Edited cells are marked by a red fore color,
' and only rows with a red cell are written back. LstHnd carries the last zoomed entity's handle
' so its highlight can be cleared on the next zoom or on closing.
Imports Teigha.DatabaseServices

Public Class ObjHyperEdit
    'GENERAL DECLARATIONS 
    Dim LstHnd As Long = -1
    ''' <summary>
    ''' Only entities with extended data registered under this name are listed when the form loads.
    ''' </summary>
    Dim AppNam As String = "PE_URL"
    Dim ObjKey As String = "ObjHypEdt"
    'ON FORM LOAD
    Public Sub New()
        InitializeComponent()
        ' The grid is filled by MainForm_Load when the form loads.
        AddHandler Load, AddressOf MainForm_Load
    End Sub
    '------------------------------------------------------------ ON EXIT CLOSE 
    'ON FORM CLOSING
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Clears the last zoom highlight so it does not stay on the entity after the form closes.
        If LstHnd > -1 Then ObjHighlightX(LstHnd, False)
    End Sub
    '--------------------------------------------------------- DATAGRID BUTTONS 
    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub
    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub
    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SendToTable(PrcGrd)
    End Sub
    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub
    '----------------------------------------------------------------- TOP BAR 
    Private Sub TblZom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblZom.Click
        ' The previous highlight is cleared first, so at most one entity is highlighted by this
        ' form at a time.
        If LstHnd > -1 Then ObjHighlightX(LstHnd, False)
        Dim DwgMin, DwgMax As PointXYZ
        ' TopBar is disabled when the grid loads empty, so a current row is expected here.
        Dim ObjPos As Integer = PrcGrd.CurrentCell.RowIndex
        Dim ObjTag As ObjectId = CType(PrcGrd.Rows(ObjPos).Tag, ObjectId)
        Dim ObjHnd As Long = ObjTag.Handle.Value
        ObjBoundingBoxX(ObjHnd, DwgMin, DwgMax)
        ZoomWindow(ActEdt(), XYZ2P3D(DwgMin), XYZ2P3D(DwgMax), 0.05)
        ObjHighlightX(ObjHnd, True)
        ActEdt().UpdateScreen()
        ' Stored so the next zoom or the form closing can remove this highlight.
        LstHnd = ObjHnd
    End Sub
    Private Sub FilSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSel.Click
        Using DiaBox As New OpenFileDialog With {.Filter = "All Files (*.*)|*.*", .Title = "Select File"}
            If DiaBox.ShowDialog() = DialogResult.OK Then
                Dim ObjRow As Integer = PrcGrd.CurrentCell.RowIndex
                ' Setting Value in code does not raise CellEndEdit, so the cell is marked red here
                ' to count as edited on Accept.
                PrcGrd("UrlNam", ObjRow).Value = DiaBox.FileName
                PrcGrd("UrlNam", ObjRow).Style.ForeColor = Color.Red
            End If
        End Using
    End Sub
    '------------------------------------------------------------- SAVE CHANGES 
    'ON BUTTON CLICK
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim CurDwg As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Using AddTrn As Transaction = CurDwg.TransactionManager.StartTransaction()
            For CurRow As Integer = 0 To PrcGrd.RowCount - 1
                Dim DatMod As Boolean = False
                ' A red cell in any of the first three columns marks the row as changed; rows with
                ' no red cell are left untouched.
                For ColFst As Integer = 0 To 2
                    If PrcGrd(ColFst, CurRow).Style.ForeColor = Color.Red Then DatMod = True
                Next
                If DatMod Then
                    Dim ObjIdx As ObjectId = CType(PrcGrd.Rows(CurRow).Tag, ObjectId)
                    Dim ObjBlk As Entity = CType(AddTrn.GetObject(ObjIdx, OpenMode.ForWrite), Entity)
                    ' The name as loaded, not the edited value, so the original link is still
                    ' found after the user renames it.
                    Dim CelTxt As String = PrcGrd.Item("UrlNam", CurRow).Tag
                    Using UrlLst As HyperLinkCollection = ObjBlk.Hyperlinks
                        Dim OldUrl As HyperLink = UrlLst.Item(0)
                        ' The link loaded for this row (found by its name as loaded) is removed and
                        ' replaced by the link built from this grid row; the entity's other links stay.
                        For UrlIdx As Integer = 0 To UrlLst.Count - 1
                            ' Only the first link with that name is removed, and Exit For stops
                            ' the loop right after RemoveAt. Example: links A and B, row B renamed
                            ' to C: B is removed and C appended, giving A, C. If no name matches,
                            ' the new link is simply added.
                            If UrlLst.Item(UrlIdx).Name = CelTxt Then UrlLst.RemoveAt(UrlIdx) : Exit For
                        Next
                        Using LnkPnt As New Teigha.DatabaseServices.HyperLink
                            LnkPnt.Name = CType(PrcGrd("UrlNam", CurRow).Value, String)
                            LnkPnt.SubLocation = CType(PrcGrd.Item("UrlLoc", CurRow).Value, String)
                            LnkPnt.Description = CType(PrcGrd("UrlDes", CurRow).Value, String)
                            UrlLst.Add(LnkPnt)
                        End Using
                    End Using
                End If
            Next
            ' A single commit after all rows; if anything throws earlier, the transaction is
            ' disposed uncommitted and no entity changes.
            AddTrn.Commit()
        End Using
        Me.Close()
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Using TrnMgr As Transaction = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Dim TmpEdt As Bricscad.EditorInput.Editor = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
            Dim TmpTyp(0) As TypedValue
            TmpTyp(0) = New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam)
            Dim TmpRst As Bricscad.EditorInput.PromptSelectionResult = TmpEdt.SelectAll(New Bricscad.EditorInput.SelectionFilter(TmpTyp))
            ' Value is Nothing when no entity matches the filter, and the grid stays empty.
            If TmpRst.Value Is Nothing = False Then
                Using TmpInv As New ObjectIdCollection(TmpRst.Value.GetObjectIds())
                    For Each TmpObj As ObjectId In TmpInv
                        Dim TmpEnt As Entity = TrnMgr.GetObject(TmpObj, OpenMode.ForRead)
                        If TmpEnt.Hyperlinks.Count > 0 Then
                            For Each TmpLnk As HyperLink In TmpEnt.Hyperlinks
                                ' An entity with three links gives three rows, all tagged with the
                                ' same ObjectId.
                                Dim NewRow As Integer = PrcGrd.Rows.Add(TmpLnk.Name, TmpLnk.SubLocation, TmpLnk.Description)
                                PrcGrd.Item("UrlNam", NewRow).Tag = TmpLnk.Name
                                PrcGrd.Rows.Item(NewRow).Tag = TmpObj
                            Next
                        End If
                    Next
                End Using
            End If
            TrnMgr.Commit()
        End Using
        ' With no rows, zoom, file selection and Accept are disabled, since they all need a
        ' current row.
        If PrcGrd.RowCount = 0 Then
            TopBar.Enabled = False
            Accept.Enabled = False
        End If
    End Sub
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit
        ' Fires for any edited column; red is the marker Accept_Click checks to decide which rows
        ' to write.
        PrcGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' ObjKey is the key passed to ShowHelp for this form.
        ShowHelp(ActEdt(), ObjKey)
    End Sub
End Class
