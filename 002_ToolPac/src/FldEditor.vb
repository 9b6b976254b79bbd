Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports IntelliCAD.ApplicationServices.Core.Application
Imports IntelliCAD.EditorInput

Imports System.Linq
Imports System.Windows.Forms

''' <summary>
''' Edits the child fields of the TEXT field stored under ACAD_FIELD in an annotation object's
''' extension dictionary; each grid row's Tag holds that child's ObjectId.
''' </summary>
Public Class FldEditor

    '-------- Module Level Variables ---------------

    Dim WasChg As Boolean = False                   'If an Object was changed
    ''' <summary>
    ''' Stays ObjectId.Null until Open Object succeeds; Save tests IsNull before using it, and
    ''' Delete reopens the entity through it.
    ''' </summary>
    Dim CurOid As ObjectId = ObjectId.Null          'Current Object ID
    ''' <summary>
    ''' Passed to ShowHelp as this form's help key.
    ''' </summary>
    Dim ObjKey As String = "AnnFldEdt"              'Command Key for Form

    '--------------------- Form Closing Event ----------------
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' WasChg is set only by Save, so the drawing is regenerated on close only after at least
        ' one save.
        If WasChg = True Then
            SupExtEditor.ActEdt().Regen()
        End If
    End Sub
    '---------------------- Form Key Down Event --------------------
    Private Sub MainForm_KeyDown(ByVal sender As Object, _
                           ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    '------------------------- Form Load Event -----------------------
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without KeyPreview the grid would take Escape and the form's KeyDown handler would never
        ' close the window.
        KeyPreview = True                                                           'Set key preview to true
    End Sub
    '------------------------ Cell End Edit Event ---------------------
    Private Sub PrcGrd_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit
        ' Red text is the only record of an edit; Save writes back just the FldStr cells shown in
        ' red. FldOid is read-only, so only field codes can turn red.
        PrcGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
    End Sub
    '-------------------- Current Cell Dirty State Change ------------
    Private Sub PrcGrd_CurrentCellDirtyStateChanged(sender As Object, e As System.EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged
        If PrcGrd.IsCurrentCellDirty Then                                               'If the current cell is dirty
            ' Pushes the typed text into the cell value as soon as it changes, so Save reads what
            ' the user sees.
            PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)                     'Commit the current changes
        End If
    End Sub
    '------------------------ Help Button Click -------------------------
    Private Sub ShoHlp_Click(sender As Object, e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)                            'Show Help
    End Sub
    '------------------------ Delete Button Click -------------------------
    Private Sub TbrDel_Click(sender As Object, e As System.EventArgs) Handles TbrDel.Click
        If PrcGrd.CurrentCell Is Nothing Then Exit Sub                      'No Row Selected
        ' Erasing the field and updating the parent share one transaction, so either both are
        ' committed or neither is.
        Using tr As Transaction = DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Dim CurOid As ObjectId                                          'Field Object ID
            Dim CurRow As Integer                                           'Current Row
            Dim NewOid As ObjectId                                          'Object ID of New Field
            Dim NewInt As Integer                                           'New Row
            Dim NewStr As String                                            'New Code
            Dim CurEnt As Entity                                            'Current Entity
            Dim CurExt As DBDictionary                                      'Current ExtensionDictionary
            Dim CurFld As DBDictionary                                      'Field Dictionary
            Dim CurTxt As Field                                             'Current Field
            Dim ChdFld() As Field                                           'Child Field

            CurRow = PrcGrd.CurrentCell.RowIndex                            'Get the Current Row Index
            ' The Tag was filled when the object was opened; the visible ObjectId text is not
            ' parsed back.
            CurOid = CType(PrcGrd.Rows.Item(CurRow).Tag, ObjectId)          'Get the Field Object ID from the Row Tag
            Dim CurFil As Field = CType(tr.GetObject(CurOid, OpenMode.ForWrite),  _
                                         Field)                             'Open the Field
            PrcGrd.Rows.RemoveAt(PrcGrd.CurrentCell.RowIndex)               'Remove the Current Row
            CurFil.Erase()                                                  'Delete the Current Field

            ' Reopens the selected entity, not the field; the last argument lets it be written on
            ' a locked layer.
            CurEnt = CType(tr.GetObject(Me.CurOid, OpenMode.ForWrite, False, True), Entity)
            ' Visible is reset to True at 352 in the same transaction, so the entity keeps its
            ' visibility but is modified along with the re-evaluated fields.
            CurEnt.Visible = False
            CurExt = CType(tr.GetObject(CurEnt.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
            CurFld = CType(tr.GetObject(CurExt.GetAt("ACAD_FIELD"), OpenMode.ForRead),      _
                              DBDictionary)
            CurTxt = CType(tr.GetObject(CurFld.GetAt("TEXT"), OpenMode.ForWrite),           _
                              Field)                                        'Get the Field Text
                                                                            '--------- Regenerate Fields --------------------
            PrcGrd.Rows.Clear()                                             'Clear the Table
            ChdFld = CurTxt.GetChildren
            For Each CurChd In ChdFld                                       'For each child in the Field
                NewOid = CurChd.ObjectId                                    'Get the Child Field Object Id
                ' ObjectId.ToString wraps the number in parentheses; "(12345)" becomes "12345".
                NewStr = NewOid.ToString.Replace("(", "").Replace(")", "")  'Get the Object ID as a String
                NewInt = PrcGrd.Rows.Add(NewStr, CurChd.GetFieldCode)       'Add the Row to the Table
                PrcGrd.Rows.Item(NewInt).Tag = CurChd.ObjectId              'Store the Object Id in the Row Tag
                ' Each child is evaluated before its parent at 351, so the parent's text is built
                ' from the updated child values.
                CurChd.Evaluate()                                           'Update the Field String
            Next
            CurTxt.Evaluate()                                               'Update the Field String
            CurEnt.Visible = True
            tr.Commit()                                                     'Commit the changes
        End Using
    End Sub
    '-------------------------- Send to Excel ---------------------------------
    Private Sub TbrExl_Click(sender As Object, e As System.EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False)                           'Send Table to Excel
    End Sub
    '-------------------------- New ObjectId Click (Get ObjectId) ------------
    Private Sub TbrOid_Click(sender As Object, e As System.EventArgs) Handles TbrOid.Click
        Dim EdtNes As PromptNestedEntityOptions                             'Prompt Nested Entity Options
        Dim EdtRes As PromptNestedEntityResult                              'Prompt Nested Entity Result
        Dim StrOid As String                                                'Object Id String

        ' The form is hidden so the user can pick in the drawing, and shown again at 376 whether
        ' or not the pick succeeded.
        SupExtEditor.FormHide(SupExtEditor.ActEdt(), Me, False)             'Hide Form
        EdtNes = New PromptNestedEntityOptions(vbCrLf & "Select Annotation Object:")        'Declare Entity Option
        EdtRes = SupExtEditor.ActEdt().GetNestedEntity(EdtNes)              'Select an Object on the Screen
        If EdtRes.Status = PromptStatus.OK Then                             'If the Selection is good
            StrOid = EdtRes.ObjectId.ToString                               'Get the String Value
            StrOid = StrOid.Replace("(", "").Replace(")", "")               'Format the String
            ' Clearing first leaves only the new text on the clipboard.
            Clipboard.Clear()                                               'Clear the Clipboard
            Clipboard.SetText(StrOid)                                       'Add the String to the Clipboard
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> ObjectId (" & StrOid & ") Stored in Clipboard", True)    'Echo a String in the Command Window
        End If
        SupExtEditor.FormShow(SupExtEditor.ActEdt(), Me, False)             'Show Form
    End Sub
    '-------------------------- Open Object Click ---------------------------------
    Private Sub TbrOpn_Click(sender As Object, e As System.EventArgs) Handles TbrOpn.Click
        Dim EdtObj As Editor                                                'Editor Object
        Dim EdtNes As PromptNestedEntityOptions                             'Prompt Nested Entity Options
        Dim EdtRes As PromptNestedEntityResult                              'Prompt Nested Entity Result

        ' The form stays visible but is disabled during the pick, so its buttons can't be used
        ' while the prompt is open.
        Me.Enabled = False                                                  'Disable the Form
        EdtNes = New PromptNestedEntityOptions(vbCrLf & "Select Annotation Object:")        'Declare Entity Option
        EdtObj = SupExtEditor.ActEdt()                                      'Get the Active Editor
        EdtRes = EdtObj.GetNestedEntity(EdtNes)                             'Select an Object on the Screen
        Me.Enabled = True                                                   'Enable the Form
        If EdtRes.Status = PromptStatus.OK Then                             'If the Selection is good
            ' Cleared only on a good pick; a cancelled pick keeps the previous rows and CurOid.
            PrcGrd.Rows.Clear()                                             'Clear the Table
            ' Set before the HasFields test, so an object without fields still becomes current and
            ' shows an empty grid.
            CurOid = EdtRes.ObjectId                                        'Get the Object Id
            Using tr As Transaction = DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                Dim CurEnt As Entity                                        'Current Entity
                ' Allows an entity on a locked layer to be opened.
                CurEnt = CType(tr.GetObject(CurOid, OpenMode.ForRead, False, True), Entity)     'Get the Object
                If CurEnt.HasFields = True Then                             'If the Entity has Fields
                    Dim CurExt As DBDictionary                              'Current ExtensionDictionary
                    Dim CurFld As DBDictionary                              'Field Dictionary
                    Dim CurTxt As Field                                     'Current Field
                    CurExt = CType(tr.GetObject(CurEnt.ExtensionDictionary, OpenMode.ForRead), DBDictionary)        'Get the Extension Dictionary
                    CurFld = CType(tr.GetObject(CurExt.GetAt("ACAD_FIELD"), OpenMode.ForRead),      _
                                   DBDictionary)                            'Get the Field Dictionary
                    CurTxt = CType(tr.GetObject(CurFld.GetAt("TEXT"), OpenMode.ForWrite),           _
                                   Field)                                   'Get the Field Text
                    ' One row per child field, in the order GetChildren returns them; the Tag is
                    ' what Save and Delete use to reopen the child.
                    For Each CurChd In CurTxt.GetChildren
                        Dim NewOid As ObjectId = CurChd.ObjectId            'Get the Child Field Object Id
                        Dim StrOid As String = NewOid.ToString.Replace("(", "").Replace(")", "")
                        'Get the Object ID as a String
                        Dim NewInt As Integer = PrcGrd.Rows.Add(StrOid, CurChd.GetFieldCode)
                        'Create a New Row
                        PrcGrd.Rows.Item(NewInt).Tag = CurChd.ObjectId      'Store the Object Id in the Row Tag
                    Next
                End If
            End Using
        End If
    End Sub
    '------------------------------ Print Table ---------------------------------
    Private Sub TbrPrt_Click(sender As Object, e As System.EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)                                        'Print Table
    End Sub
    '------------------------------ Save Changes ----------------------------------
    Private Sub TbrSav_Click(sender As Object, e As System.EventArgs) Handles TbrSav.Click
        Dim CurRow As Integer
        Dim CurOid As ObjectId

        Using tr As Transaction = DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            ' No new-row placeholder exists because AllowUserToAddRows is False, so every row
            ' carries a Tag.
            For CurRow = 0 To PrcGrd.RowCount - 1
                If PrcGrd.Item("FldStr", CurRow).Style.ForeColor = Color.Red Then       'If the Text has been changed
                    CurOid = PrcGrd.Rows.Item(CurRow).Tag                               'Get the Tag
                    Dim CurFld As Field = CType(tr.GetObject(CurOid, OpenMode.ForWrite),      _
                                                Field)                                  'Open the Field
                    CurFld.SetFieldCode(PrcGrd.Item("FldStr", CurRow).Value)            'Set the Field Code
                    ' Evaluates the child at once so its result reflects the new code before the
                    ' commit.
                    CurFld.Evaluate()
                End If
            Next
            ' Skipped when no object has been opened, so field codes can still be saved without
            ' touching an entity.
            If Not Me.CurOid.IsNull Then                                                'If an Object was opened
                Dim CurEnt As Entity = CType(tr.GetObject(Me.CurOid, OpenMode.ForWrite, False, True), Entity)
                ' The hide/show pair modifies the entity in this transaction so it is written with
                ' the changed fields.
                CurEnt.Visible = False
                CurEnt.Visible = True
            End If
            tr.Commit()                                                                 'Commit the change
        End Using
        ' Set even when no row was red, so closing after any Save regenerates the drawing.
        WasChg = True
    End Sub
    '--------------------------- Send to Table ---------------------------------------
    Private Sub TbrTbl_Click(sender As Object, e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(PrcGrd)                                          'Send Table to AutoCAD
    End Sub
    '------------------------- Send to Word ------------------------------------------
    Private Sub TbrWrd_Click(sender As Object, e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)                                    'Send Table to Word
    End Sub
    '------------------------- Square Zoom --------------------------------------------
    Private Sub TblZom_Click(sender As System.Object, e As System.EventArgs)        'No Longer Used

    End Sub
End Class
