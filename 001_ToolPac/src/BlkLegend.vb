' Builds a legend table that counts block references in the active drawing. On load, the dialog
' restores its field checkboxes and scale from the registry and fills the list with the drawing's
' block names. Accept hides the form and builds an in-memory DataGridView with one column per
' checked field. It then counts every INSERT whose block is selected in the list, fills one row
' per distinct key, and hands the grid and scale to SendToTable. Every close, through Accept or
' Cancel, goes through FormClosing, which writes the settings back under ObjKey.
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Teigha.BoundaryRepresentation
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput


Public Class BlkLegend

    ''' <summary>
    ''' Registry subkey under "ToolPac" for this dialog's settings, and also the topic passed to
    ''' ShowHelp.
    ''' </summary>
    Private ObjKey As String = "BlkLegGen"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        If BlkLst.SelectedItems.Count > 0 Then
            FormHide(ActEdt(), Me, False)
            ' Keys are the names of the checkboxes in FldLyo and become the grid column names; the
            ' values are the header texts. The order they are enumerated in sets the column order.
            Dim ColNam As New Dictionary(Of String, String)
            ColNam.Add("FldSym", "Symbol")
            ColNam.Add("FldCnt", "Count")
            ColNam.Add("FldNam", "Name")
            ColNam.Add("FldDes", "Description")
            Using TblDtv As New DataGridView
                TblDtv.RowHeadersVisible = False
                TblDtv.AllowUserToAddRows = False
                For Each KVP As KeyValuePair(Of String, String) In ColNam
                    With CType(FldLyo.Controls(KVP.Key), CheckBox)
                        If .Checked Then
                            Dim NewCol As New DataGridViewTextBoxColumn
                            NewCol.Name = KVP.Key
                            NewCol.HeaderText = KVP.Value
                            TblDtv.Columns.Add(NewCol)
                        End If
                    End With
                Next
                If TblDtv.Columns.Contains("FldCnt") Then TblDtv.Columns("FldCnt").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ' Group code 0 is the entity type, so the filter limits the selection to block
                ' references.
                Dim FltAry As New List(Of TypedValue)
                FltAry.Add(New TypedValue(0, "INSERT"))
                Dim TypFlt As New SelectionFilter(FltAry.ToArray)
                Dim SetPmt As PromptSelectionResult = ActEdt.SelectAll(TypFlt)
                ' If the selection fails, the grid still has its columns but no rows, and it is
                ' still sent to SendToTable below.
                If SetPmt.Status = PromptStatus.OK Then
                    ' A sorted dictionary makes the rows come out ordered by key.
                    Dim BlkDat As New SortedDictionary(Of String, Integer)
                    Dim BlkDes As New Dictionary(Of String, String)
                    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim BlkNam As String
                        Dim BlkCnt As Integer
                        For Each BlkIdt As ObjectId In SetPmt.Value.GetObjectIds
                            Dim BlkBrf As BlockReference
                            Dim BlkBtr As BlockTableRecord
                            ' Reset for each reference so a reference whose block is not selected
                            ' cannot reuse the previous reference's name.
                            BlkNam = String.Empty
                            BlkBrf = BlkIdt.GetObject(OpenMode.ForRead)
                            BlkBtr = BlkBrf.BlockTableRecord.GetObject(OpenMode.ForRead)
                            ' A dynamic reference may point to an anonymous record, so it is
                            ' matched by the dynamic definition's name. Its key adds the
                            ' Visibility value, so each visibility state is counted separately:
                            ' "Door" in states Open and Closed gives the keys "Door|Open" and
                            ' "Door|Closed". A dynamic block without a Visibility property keeps
                            ' an empty name.
                            If BlkBrf.IsDynamicBlock Then
                                Dim BlkDbr As BlockTableRecord
                                Dim BlkBtr_2 As BlockTableRecord
                                BlkDbr = BlkBrf.DynamicBlockTableRecord.GetObject(OpenMode.ForRead)
                                If BlkLst.SelectedItems.Contains(BlkDbr.Name) Then
                                    BlkBtr_2 = BlkBrf.BlockTableRecord.GetObject(OpenMode.ForRead)
                                    For Each DynPrp As DynamicBlockReferenceProperty In BlkBrf.DynamicBlockReferencePropertyCollection
                                        If DynPrp.PropertyName.ToUpper = "VISIBILITY" Then
                                            BlkNam = BlkDbr.Name & "|" & DynPrp.Value.ToString
                                        End If
                                    Next
                                End If
                            Else
                                If BlkLst.SelectedItems.Contains(BlkBrf.Name) Then
                                    BlkNam = BlkBrf.Name
                                End If
                            End If
                            If SupExtStrings.IsValid(BlkNam) Then
                                If Not BlkDat.ContainsKey(BlkNam) Then
                                    BlkDat.Add(BlkNam, 1)
                                Else
                                    BlkCnt = BlkDat.Item(BlkNam)
                                    BlkCnt = BlkCnt + 1
                                    BlkDat.Item(BlkNam) = BlkCnt
                                End If
                                If Not BlkDes.ContainsKey(BlkNam) Then
                                    ' The description comes from the first reference counted for
                                    ' each key, and is read from the record that reference points
                                    ' to, not from the dynamic definition.
                                    BlkDes.Add(BlkNam, BlkBtr.Comments)
                                End If
                            End If
                        Next
                        For Each KVP As KeyValuePair(Of String, Integer) In BlkDat
                            ' With no field checked there are no columns, so no rows are added.
                            If TblDtv.Columns.Count = 0 Then Exit For
                            Dim BlkDsc As String = String.Empty
                            Dim BlkSym As String = String.Empty
                            Dim BlkRow As Integer = TblDtv.Rows.Add()
                            ' For a dynamic key such as "Door|Open", the row Tag and the symbol
                            ' are "Door" and the name is "Door (Open)". A plain key is used
                            ' unchanged for all three.
                            If KVP.Key.Contains("|") Then
                                Dim BlkSep As New List(Of String)(KVP.Key.Split("|"c))
                                TblDtv.Rows(BlkRow).Tag = BlkSep(0)
                                BlkSym = BlkSep(0)
                                BlkDsc = BlkSep(0) & " (" & BlkSep(1) & ")"
                            Else
                                TblDtv.Rows(BlkRow).Tag = KVP.Key
                                BlkSym = KVP.Key
                                BlkDsc = KVP.Key
                            End If
                            ' The symbol cell wraps the name in double angle brackets, e.g.
                            ' "<<Door>>".
                            If TblDtv.Columns.Contains("FldSym") Then TblDtv.Item("FldSym", BlkRow).Value = "<<" & BlkSym & ">>"
                            If TblDtv.Columns.Contains("FldNam") Then TblDtv.Item("FldNam", BlkRow).Value = BlkDsc
                            If TblDtv.Columns.Contains("FldCnt") Then TblDtv.Item("FldCnt", BlkRow).Value = KVP.Value
                            If TblDtv.Columns.Contains("FldDes") AndAlso BlkDes.ContainsKey(KVP.Key) Then TblDtv.Item("FldDes", BlkRow).Value = BlkDes(KVP.Key)
                        Next
                        Trans.Commit()
                    End Using
                End If
                TblDtv.Tag = "Block Legend"
                SendToTable(TblDtv, BlkScl.Text.ToDouble)
            End Using
            Enabled = True ' FormHide disabled the form, and Mono ignores Close on a disabled form: FormClosing, which saves the settings, would not run.
            Me.Close()
        Else
            MsgBox("No Blocks Selected", vbExclamation, Text)
        End If
    End Sub
    Private Sub BlkAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkAll.Click
        SelectAll(BlkLst)
    End Sub

    Private Sub BlkNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkNon.Click
        SelectNone(BlkLst)
    End Sub
    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs on every close, so the checkbox states and the scale text persist for the next use of
    ''' the dialog.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        RegPutValue("ToolPac", ObjKey, "FldSym", FldSym.Checked)
        RegPutValue("ToolPac", ObjKey, "FldNam", FldNam.Checked)
        RegPutValue("ToolPac", ObjKey, "FldCnt", FldCnt.Checked)
        RegPutValue("ToolPac", ObjKey, "FldDes", FldDes.Checked)
        RegPutValue("ToolPac", ObjKey, "BlkScl", BlkScl.Text)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not System.Diagnostics.Debugger.IsAttached Then Text = My.Application.Info.ProductName & " " & Text
        ' Defaults when nothing is stored yet: Symbol and Description on, Name and Count off.
        FldSym.Checked = RegGetValue("ToolPac", ObjKey, "FldSym", True)
        FldNam.Checked = RegGetValue("ToolPac", ObjKey, "FldNam", False)
        FldCnt.Checked = RegGetValue("ToolPac", ObjKey, "FldCnt", False)
        FldDes.Checked = RegGetValue("ToolPac", ObjKey, "FldDes", True)
        BlkScl.Text = RegGetValue("ToolPac", ObjKey, "BlkScl", "0.00")
        ' The block names are read inside a transaction that is committed once the list is filled.
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            BlkLst.Items.AddRange(BlockList(ActDbs, False, False).ToArray)
            Trans.Commit()
        End Using
        ' The handler is called directly so that every listed block starts out selected.
        BlkAll_Click(Nothing, Nothing)
    End Sub

    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
