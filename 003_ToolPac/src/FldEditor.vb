' Lists, edits and deletes the child fields nested under an annotation entity's TEXT field, using
' the DataGridView PrcGrd. Open stores the picked entity's ObjectId in CurOid. It fills one row
' per child field: the ObjectId text in the first column, the field code in the next, and the
' ObjectId itself in the row's Tag. Editing a cell turns it red, and Save writes back only rows
' whose FldStr cell is red. Delete erases one child field and rebuilds the grid from the entity.
' Save sets WasChg so that closing the form regenerates the drawing.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices

Public Class FldEditor
    ''' <summary>
    ''' Set only by Save and read when the form closes, so a regen happens only after something was
    ''' written.
    ''' </summary>
    Dim WasChg As Boolean = False
    Private Sub MainForm_FormClosing(ByVal sender As Object,
                                     ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If WasChg Then
            SupExtEditor.ActEdt.Regen()
        End If
    End Sub
    Private Sub MainForm_KeyDown(ByVal sender As Object,
                             ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' This works only because Load sets KeyPreview, which lets the form see Escape even while
        ' the grid has focus.
        If e.KeyCode = Keys.Escape Then Close()
    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object,
                              ByVal e As System.EventArgs) Handles MyBase.Load
        Me.KeyPreview = True
    End Sub
    Private Sub PrcGrd_CellEndEdit(sender As Object,
                                   e As DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit
        ' The red fore color is the only record of which cells changed, and Save scans for it.
        PrcGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
    End Sub

    Private Sub PrcGrd_CurrentCellDirtyStateChanged(sender As Object,
                                                    e As EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged
        ' Commits as soon as the cell becomes dirty, so Value already holds the typed text by the
        ' time Save reads it.
        If PrcGrd.IsCurrentCellDirty Then PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TbrDel_Click(sender As Object, e As EventArgs) Handles TbrDel.Click
        If PrcGrd.CurrentCell Is Nothing Then Exit Sub
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using DatTrn As Transaction = DatBas.TransactionManager.StartTransaction
            ' The Tag was set to the child field's ObjectId when the grid was filled.
            Dim ObjOid As ObjectId = PrcGrd.Rows(PrcGrd.CurrentCell.RowIndex).Tag
            Dim ObjFld As Field = DatTrn.GetObject(ObjOid, OpenMode.ForWrite)
            PrcGrd.Rows.RemoveAt(PrcGrd.CurrentCell.RowIndex)
            ObjFld.Erase()
            ' The last argument forces the entity open even on a locked layer. The entity is
            ' hidden here and shown again before the commit, so it is modified and redrawn.
            Dim ObjEnt As Entity = DatTrn.GetObject(CurOid, OpenMode.ForWrite, False, True)
            ObjEnt.Visible = False
            Dim ObjDbd As DBDictionary = DatTrn.GetObject(ObjEnt.ExtensionDictionary, OpenMode.ForRead)
            Dim ObjFdb As DBDictionary = DatTrn.GetObject(ObjDbd.GetAt("ACAD_FIELD"), OpenMode.ForRead)
            Dim ObjFld1 As Field = DatTrn.GetObject(ObjFdb.GetAt("TEXT"), OpenMode.ForWrite)
            Dim ArrOidFld() As Field = ObjFld1.GetChildren
            ' The grid is refilled from the parent's remaining children, and each child is
            ' evaluated as it is listed. Rebuilt rows carry default styling.
            PrcGrd.Rows.Clear()
            Dim ChiKey As String
            For Each ChiFld As Field In ArrOidFld
                Dim ChiOid As ObjectId = ChiFld.ObjectId
                ' Strips the parentheses from the ObjectId text, so "(123)" becomes "123".
                ChiKey = ChiOid.ToString.Replace("(", "").Replace(")", "")
                Dim InsLoc As Integer = PrcGrd.Rows.Add(ChiKey, ChiFld.GetFieldCode)
                PrcGrd.Rows(InsLoc).Tag = ChiFld.ObjectId
                ChiFld.Evaluate()
            Next
            ' The parent is evaluated after its children, so its text uses their current values.
            ObjFld1.Evaluate()
            ObjEnt.Visible = True
            DatTrn.Commit()
        End Using
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub

    Private Sub TbrOid_Click(sender As Object, e As EventArgs) Handles TbrOid.Click
        ' The form is hidden while the user picks, and it is shown again whether or not the pick
        ' succeeds.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim PrcOpt As New PromptNestedEntityOptions(vbCrLf + "Select Annotation Object:")
        Dim PrcRes As PromptNestedEntityResult = SupExtEditor.ActEdt.GetNestedEntity(PrcOpt)
        If PrcRes.Status = PromptStatus.OK Then
            Dim StrOid As String = PrcRes.ObjectId.ToString
            StrOid = StrOid.Replace("(", "").Replace(")", "")
            Clipboard.Clear()
            Clipboard.SetText(StrOid)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> ObjectId (" + StrOid + ") Stored in Clipboard", True)
        End If
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub
    Dim CurOid As ObjectId = ObjectId.Null
    Dim ObjKey As String = "AnnFldEdt"
    Private Sub TbrOpn_Click(ByVal sender As Object,
                    ByVal e As EventArgs) Handles TbrOpn.Click

        ' Disabling the form keeps clicks out of the grid while the editor waits for a pick.
        Me.Enabled = False
        Dim PrcOpt As New PromptNestedEntityOptions(vbCrLf + "Select Annotation Object:")
        Dim PrcRes As PromptNestedEntityResult = SupExtEditor.ActEdt.GetNestedEntity(PrcOpt)
        Me.Enabled = True
        If PrcRes.Status = PromptStatus.OK Then
            PrcGrd.Rows.Clear()
            ' CurOid is set before the entity is read. If the entity has no fields, the grid stays
            ' empty but CurOid still points to it.
            CurOid = PrcRes.ObjectId
            Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using DatTrn As Transaction = DatBas.TransactionManager.StartTransaction
                Dim ObjEnt As Entity = DatTrn.GetObject(CurOid, OpenMode.ForRead, False, True)
                If ObjEnt.HasFields Then
                    Dim ObjDbd As DBDictionary = DatTrn.GetObject(ObjEnt.ExtensionDictionary, OpenMode.ForRead)
                    Dim ObjFdb As DBDictionary = DatTrn.GetObject(ObjDbd.GetAt("ACAD_FIELD"), OpenMode.ForRead)
                    Dim ObjFld As Field = DatTrn.GetObject(ObjFdb.GetAt("TEXT"), OpenMode.ForWrite)
                    ' The children of the entity's TEXT field in its ACAD_FIELD dictionary are the
                    ' entries shown in the grid, one row each.
                    Dim ArrOidFld() As Field = ObjFld.GetChildren
                    Dim ChiKey As String
                    For Each ChiFld As Field In ArrOidFld
                        Dim ChiOid As ObjectId = ChiFld.ObjectId
                        ChiKey = ChiOid.ToString.Replace("(", "").Replace(")", "")
                        Dim InsLoc As Integer = PrcGrd.Rows.Add(ChiKey, ChiFld.GetFieldCode)
                        PrcGrd.Rows(InsLoc).Tag = ChiFld.ObjectId
                    Next
                End If
            End Using
        End If

    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        ' Nothing is saved until Open has picked an entity.
        If CurOid.IsNull Then Exit Sub
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using DatTrn As Transaction = DatBas.TransactionManager.StartTransaction
            ' Col is used as a row index here.
            For Col = 0 To PrcGrd.RowCount - 1
                If PrcGrd("FldStr", Col).Style.ForeColor = Color.Red Then
                    Dim ObjOid As ObjectId = PrcGrd.Rows(Col).Tag
                    Dim ObjFld As Field = DatTrn.GetObject(ObjOid, OpenMode.ForWrite)
                    ' The cell text becomes the new field code and is evaluated right away, so an
                    ' invalid code shows up in the field's result.
                    ObjFld.SetFieldCode(CStr(PrcGrd("FldStr", Col).Value))
                    ObjFld.Evaluate()
                End If
            Next
            Dim ObjEnt As Entity = DatTrn.GetObject(CurOid, OpenMode.ForWrite, False, True)
            ' Toggling Visible marks the entity as modified, so it redraws with the new field
            ' values.
            ObjEnt.Visible = False
            ObjEnt.Visible = True
            DatTrn.Commit()
        End Using
        ' Set only after the commit, so the close handler regenerates the drawing.
        WasChg = True
    End Sub

    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(PrcGrd)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub

    Private Sub TblZom_Click(sender As Object, e As EventArgs)

    End Sub
End Class
