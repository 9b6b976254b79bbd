' Lists the child fields of a picked annotation object in a grid so their field codes can be
' edited, deleted or exported. Open must run first: it stores the picked entity in CurOid and
' fills each row with a bare ObjectId string, the field code, and the field's ObjectId as the row
' Tag. Editing a cell turns its text red, and Save writes back only rows whose FldStr cell is red.
' Delete erases the selected field and rebuilds the grid from the parent field. Closing the form
' regenerates the editor only if Save ran.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.Runtime
Imports Teigha.DatabaseServices

Public Class FldEditor

    ''' <summary>
    ''' Set only by Save; the FormClosing handler reads it to decide whether a regen is needed.
    ''' </summary>
    Dim WasChg As Boolean = False
    ''' <summary>
    ''' Holds the entity picked by Open; stays Null until then, and Save exits early while it is
    ''' Null.
    ''' </summary>
    Dim CurOid As ObjectId = ObjectId.Null
    ''' <summary>
    ''' Passed as the help key for this form.
    ''' </summary>
    Dim ObjKey As String = "AnnFldEdt"

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If WasChg Then SupExtEditor.ActEdt.Regen()
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Works while the grid has focus because Load turns on KeyPreview.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.KeyPreview = True
    End Sub

    Private Sub PrcGrd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit
        ' Red text is the only edit marker; Save checks it on the FldStr column alone, so red
        ' cells in other columns are never written.
        Me.PrcGrd.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
    End Sub

    Private Sub PrcGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged
        ' Commits on every change so the value reaches the cell without the user having to leave
        ' it.
        If Me.PrcGrd.IsCurrentCellDirty Then Me.PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TbrDel_Click(sender As Object, e As EventArgs) Handles TbrDel.Click
        If Me.PrcGrd.CurrentCell Is Nothing Then Exit Sub
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim CurDb As Database = Doc.Database
        Using Tr As Transaction = CurDb.TransactionManager.StartTransaction()
            Dim PrcFld As Field
            Dim PrcOid As New ObjectId
            ' The Tag holds the real ObjectId; the visible id column is only text.
            PrcOid = CType(Me.PrcGrd.Rows.Item(Me.PrcGrd.CurrentCell.RowIndex).Tag, ObjectId)
            PrcFld = CType(Tr.GetObject(PrcOid, OpenMode.ForWrite), Field)
            Me.PrcGrd.Rows.RemoveAt(Me.PrcGrd.CurrentCell.RowIndex)
            PrcFld.Erase()
            Dim CurEnt As Entity
            ' Opened with openErased False and forceOpenOnLockedLayer True, so an entity on a
            ' locked layer can still be written.
            CurEnt = CType(Tr.GetObject(Me.CurOid, OpenMode.ForWrite, False, True), Entity)
            ' Hidden while the fields are re-evaluated and shown again before Commit.
            CurEnt.Visible = False
            Dim CurEdt As DBDictionary
            CurEdt = CType(Tr.GetObject(CurEnt.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
            Dim FldDic As DBDictionary
            ' Walks extension dictionary, then "ACAD_FIELD", then "TEXT"; that parent field's
            ' children are what the grid shows.
            FldDic = CType(Tr.GetObject(CurEdt.GetAt("ACAD_FIELD"), OpenMode.ForRead), DBDictionary)
            Dim FldParTxt As Field
            FldParTxt = CType(Tr.GetObject(FldDic.GetAt("TEXT"), OpenMode.ForWrite), Field)
            Dim FldArr() As Field = FldParTxt.GetChildren
            Dim rowId As Integer
            Dim strOid As String
            Dim ChdFld As Field
            ' The grid is cleared and rebuilt from the remaining children, so row order and
            ' colours reset and all red marks are lost.
            Me.PrcGrd.Rows.Clear()
            For Each ChdFld In FldArr
                Dim ChdOid As ObjectId = ChdFld.ObjectId
                strOid = ChdOid.ToString
                ' ObjectId.ToString wraps the value in parentheses, so "(1234)" becomes "1234".
                strOid = strOid.Replace("(", "").Replace(")", "")
                rowId = Me.PrcGrd.Rows.Add(strOid, ChdFld.GetFieldCode)
                Me.PrcGrd.Rows.Item(rowId).Tag = ChdFld.ObjectId
                ' Children are evaluated before the parent at the next step so the parent text is
                ' built from the current children.
                ChdFld.Evaluate()
            Next
            FldParTxt.Evaluate()
            CurEnt.Visible = True
            Tr.Commit()
        End Using
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(Me.PrcGrd, False)
    End Sub

    Private Sub TbrOid_Click(sender As Object, e As EventArgs) Handles TbrOid.Click
        ' Hidden so the user can pick in the drawing; it is shown again whatever the prompt
        ' result.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim PrcObj As New PromptNestedEntityOptions(vbCrLf & "Select Annotation Object:")
        Dim PrcRes As PromptNestedEntityResult = SupExtEditor.ActEdt.GetNestedEntity(PrcObj)
        If PrcRes.Status = Bricscad.EditorInput.PromptStatus.OK Then
            Dim StrOid As String = PrcRes.ObjectId.ToString
            StrOid = StrOid.Replace("(", "").Replace(")", "")
            Clipboard.Clear()
            Clipboard.SetText(StrOid)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> ObjectId (" & StrOid & ") Stored in Clipboard", True)
        End If
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    Private Sub TbrOpn_Click(sender As Object, e As EventArgs) Handles TbrOpn.Click
        ' Disabled rather than hidden while the pick prompt runs.
        Me.Enabled = False
        Dim PrcObj As New PromptNestedEntityOptions(vbCrLf & "Select Annotation Object:")
        Dim PrcRes As PromptNestedEntityResult = SupExtEditor.ActEdt.GetNestedEntity(PrcObj)
        Me.Enabled = True
        If PrcRes.Status = Bricscad.EditorInput.PromptStatus.OK Then
            Me.PrcGrd.Rows.Clear()
            ' Replaced even if the new entity has no fields; the grid then stays empty.
            Me.CurOid = PrcRes.ObjectId
            Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim CurDb As Database = Doc.Database
            Using Tr As Transaction = CurDb.TransactionManager.StartTransaction()
                Dim CurEnt As Entity = Tr.GetObject(Me.CurOid, OpenMode.ForRead, False, True)
                If CurEnt.HasFields Then
                    Dim CurEdt As DBDictionary = CType(Tr.GetObject(CurEnt.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
                    Dim FldDic As DBDictionary = CType(Tr.GetObject(CurEdt.GetAt("ACAD_FIELD"), OpenMode.ForRead), DBDictionary)
                    Dim FldParTxt As Field = CType(Tr.GetObject(FldDic.GetAt("TEXT"), OpenMode.ForWrite), Field)
                    Dim FldArr() As Field = FldParTxt.GetChildren
                    Dim rowNbr As Integer
                    Dim strOid As String
                    Dim FldChd As Field
                    For Each FldChd In FldArr
                        Dim PrcOid As ObjectId = FldChd.ObjectId
                        strOid = PrcOid.ToString
                        strOid = strOid.Replace("(", "").Replace(")", "")
                        rowNbr = Me.PrcGrd.Rows.Add(strOid, FldChd.GetFieldCode)
                        Me.PrcGrd.Rows.Item(rowNbr).Tag = FldChd.ObjectId
                    Next
                End If
            End Using
        End If
    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(Me.PrcGrd)
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        If Me.CurOid.IsNull Then Exit Sub
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim CurDb As Database = Doc.Database
        Using Tr As Transaction = CurDb.TransactionManager.StartTransaction()
            Dim j As Integer = 0
            ' Runs once per grid row, in grid order.
            For j = 0 To Me.PrcGrd.RowCount - 1
                If Me.PrcGrd.Item("FldStr", j).Style.ForeColor = Color.Red Then
                    Dim PrcOid As ObjectId = CType(Me.PrcGrd.Rows.Item(j).Tag, ObjectId)
                    Dim PrcFld As Field = CType(Tr.GetObject(PrcOid, OpenMode.ForWrite), Field)
                    ' The cell value is passed to SetFieldCode as it stands, then the field is
                    ' evaluated.
                    PrcFld.SetFieldCode(Me.PrcGrd.Item("FldStr", j).Value)
                    PrcFld.Evaluate()
                End If
            Next
            Dim PrcEnt As Entity = Tr.GetObject(Me.CurOid, OpenMode.ForWrite, False, True)
            ' Toggling visibility off and on makes the entity show the re-evaluated field text.
            PrcEnt.Visible = False
            PrcEnt.Visible = True
            Tr.Commit()
        End Using
        ' Set even when no row was red, so closing will still regenerate.
        Me.WasChg = True
    End Sub

    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(Me.PrcGrd)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(Me.PrcGrd, False)
    End Sub

    Private Sub TblZom_Click(sender As Object, e As EventArgs)

    End Sub

End Class
