' Sorts the data rows of a picked AutoCAD table by up to three of its header columns. TblSel_Click
' must run first: it stores the table's ObjectId in TblOid and fills the three column lists from
' the header row, and Accept_Click does nothing until both are set. Accept_Click builds a DataView
' sort expression and copies every data row's cell texts, plus its original row index, into a grid
' and then into a DataTable through LoadGrid. It sorts that table, appends formatted copies of the
' rows in the sorted order and deletes the original rows, all inside one transaction.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Public Class TblSortRows

    ''' <summary>
    ''' Null until TblSel_Click stores a pick, and Accept_Click does nothing while it is not valid.
    ''' </summary>
    Private TblOid As ObjectId = ObjectId.Null
    Private ObjKey As String = "TblSrtRow"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If Sp1Val.SelectedIndex > -1 Then
            If TblOid.IsValid Then
                Dim StrSrt As String = ""
                ' Each level that passes IsValid adds a term such as "[Name] DESC". The brackets
                ' let header texts that contain spaces work in DataView.Sort. A checked box gives
                ' DESC, which the reversed insertion further down turns into ascending rows.
                If IsValid(Sp1Val.Text) Then
                    StrSrt = StrSrt & "[" & Sp1Val.Text & "]"
                    StrSrt = StrSrt & IIf(Sp1Asc.Checked, " DESC", " ASC")
                End If
                If IsValid(Sp2Val.Text) Then
                    ' A comma is written only when an earlier level already added a term, so a
                    ' skipped level leaves no stray leading comma.
                    StrSrt = StrSrt & IIf(IsValid(StrSrt), ", ", "")
                    StrSrt = StrSrt & "[" & Sp2Val.Text & "]"
                    StrSrt = StrSrt & IIf(Sp2Asc.Checked, " DESC", " ASC")
                End If
                If IsValid(Sp3Val.Text) Then
                    StrSrt = StrSrt & IIf(IsValid(StrSrt), ", ", "")
                    StrSrt = StrSrt & "[" & Sp3Val.Text & "]"
                    StrSrt = StrSrt & IIf(Sp3Asc.Checked, " DESC", " ASC")
                End If
                If IsValid(StrSrt) Then
                    ' This extra column carries each data row's original table index through the
                    ' sort. Its name comes from DateTimeKey.
                    Dim KyDtm As String = DateTimeKey(Nothing)
                    Dim TblDtt As New DataTable
                    Using DbTrs As Transaction = ActDbs.TransactionManager.StartTransaction
                        ' The table is opened for write even on a locked layer, matching the pick
                        ' prompt, which accepts objects on locked layers.
                        Dim TblObj As Table = TblOid.GetObject(OpenMode.ForWrite, False, True)
                        Dim TotRow As Integer = TblObj.Rows.Count
                        Dim TotCol As Integer = TblObj.Columns.Count
                        Dim TblStl As TableStyle = DbTrs.GetObject(TblObj.TableStyle, OpenMode.ForRead)
                        ' Row 0 holds the header when the title is suppressed; otherwise the
                        ' header is row 1.
                        Dim FstRow As Integer = IIf(TblStl.IsTitleSuppressed, 0, 1)
                        Using Dtg As New DataGridView
                            For Col As Long = 0 To TotCol - 1
                                Dim FldNam As String = TblObj.Cells(FstRow, Col).GetTextString(FormatOption.FormatOptionNone)
                                Dtg.Columns().Add(FldNam, FldNam)
                            Next
                            Dtg.Columns().Add(KyDtm, KyDtm)
                            Dtg.Columns(KyDtm).Tag = "Integer"
                            Dim NewRId As Integer = 0
                            Dtg.AllowUserToAddRows = False
                            ' Creates one grid row per data row. With 10 table rows and a visible
                            ' title (FstRow 1), rows 2 to 9 give 8 grid rows. AllowUserToAddRows
                            ' is turned off first so that no blank extra row is appended.
                            Dtg.Rows.Add(TotRow - FstRow - 1)
                            For RowId As Integer = FstRow + 1 To TotRow - 1
                                For ColId As Integer = 0 To TotCol - 1
                                    Dim ContVal As String = TblObj.Cells(RowId, ColId).GetTextString(FormatOption.FormatOptionNone)
                                    Dtg(ColId, NewRId).Value = ContVal
                                Next
                                Dtg.Item(KyDtm, NewRId).Value = RowId
                                NewRId += 1
                            Next
                            LoadGrid(TblDtt, Dtg)
                        End Using
                        ' The sort runs on TblDtt, so the key column must come through LoadGrid,
                        ' because Drw(KyDtm) reads it back.
                        Dim DtgVew As DataView = TblDtt.DefaultView
                        Using DtgVew
                            DtgVew.Sort = StrSrt
                            For Each Drw As DataRowView In DtgVew
                                Dim OriRId As Integer = Drw(KyDtm)
                                ' Every copy is inserted at the same index TotRow, so earlier
                                ' copies shift down. View order A, B, C gives A, then B A, then C
                                ' B A, which reverses the view order.
                                Dim RowId As Integer = TotRow
                                ' Every copy lands at TotRow or higher and the original rows stay
                                ' below it, so OriRId keeps pointing at the correct source row.
                                TblObj.InsertRows(RowId, TblObj.Rows(OriRId).Height, 1)
                                For Cid As Integer = 0 To TblObj.Columns.Count - 1
                                    Dim BlkId As ObjectId = TblObj.Cells(OriRId, Cid).BlockTableRecordId
                                    ' The block reference is copied only when the source cell has
                                    ' one.
                                    If BlkId.IsValid Then TblObj.Cells(RowId, Cid).BlockTableRecordId = BlkId
                                    TblObj.Cells(RowId, Cid).Alignment = TblObj.Cells(OriRId, Cid).Alignment
                                    TblObj.Cells(RowId, Cid).BackgroundColor = TblObj.Cells(OriRId, Cid).BackgroundColor
                                    TblObj.Cells(RowId, Cid).ContentColor = TblObj.Cells(OriRId, Cid).ContentColor
                                    TblObj.Cells(RowId, Cid).TextHeight = TblObj.Cells(OriRId, Cid).TextHeight
                                    TblObj.Cells(RowId, Cid).TextString = TblObj.Cells(OriRId, Cid).TextString
                                    TblObj.Cells(RowId, Cid).Style = TblObj.Cells(OriRId, Cid).Style
                                    ' Rotation is copied only when both cells have a first content
                                    ' item.
                                    If TblObj.Cells(OriRId, Cid).Contents.Count > 0 AndAlso TblObj.Cells(RowId, Cid).Contents.Count > 0 Then
                                        TblObj.Cells(RowId, Cid).Contents(0).Rotation = TblObj.Cells(OriRId, Cid).Contents(0).Rotation
                                    End If
                                Next
                            Next
                            ' Removes as many rows as the DataTable holds, starting just below the
                            ' header. This leaves the title, the header and the sorted copies.
                            TblObj.DeleteRows(FstRow + 1, TblDtt.Rows.Count)
                        End Using 'DtgVew
                        DbTrs.Commit()
                    End Using 'DbTrs
                    ' The form closes only after the commit. An empty sort expression leaves the
                    ' form open.
                    Me.Close()
                End If
            End If
        Else
            ' Shown only when no first-level column has been chosen.
            MsgBox("Nothing To Do !!!", vbExclamation, Me.Text)
        End If 'Sp1Val.SelectedIndex
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub TblSel_Click(sender As Object, e As EventArgs) Handles TblSel.Click
        Dim PmtOptEnt As New PromptEntityOptions(vbCrLf + "DS> Select Existing Mtext:")
        PmtOptEnt.SetRejectMessage(vbCrLf + "Select only table objects !!!")
        PmtOptEnt.AddAllowedClass(GetType(Table), True)
        PmtOptEnt.AllowObjectOnLockedLayer = True
        ' AddAllowedClass limits the pick to Table entities. Anything else shows the reject
        ' message and prompts again.
        Dim PmtResEnt As PromptEntityResult = ActEdt().GetEntity(PmtOptEnt)
        If PmtResEnt.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            Me.TblOid = PmtResEnt.ObjectId
            Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim OriTbl As Table = TblOid.GetObject(OpenMode.ForRead)
                Me.TblRes.Text = "(" & OriTbl.Rows.Count.ToString & ") Rows x (" & OriTbl.Columns.Count.ToString & ") Columns"
                Dim OriTso As TableStyle = Tr.GetObject(OriTbl.TableStyle, OpenMode.ForRead)
                ' Column names come from the header row, so a table without a header cannot be sorted here.
                If OriTso.IsHeaderSuppressed Then
                    MsgBox("Table Header Suppressed", vbExclamation, Me.Text)
                    ' TblOid keeps the new pick, but Accept stays disabled until a table that has
                    ' a header is chosen.
                    Me.Accept.Enabled = False
                    Exit Sub
                End If
                Me.Sp1Val.Items.Clear()
                Me.Sp2Val.Items.Clear()
                Me.Sp3Val.Items.Clear()
                For Clm As Long = 0 To OriTbl.Columns.Count - 1
                    ' Uses the same header row as FstRow in Accept_Click, so the list entries
                    ' match the grid column names used in the sort expression.
                    Dim str As String = OriTbl.Cells(IIf(OriTso.IsTitleSuppressed, 0, 1), Clm).GetTextString(FormatOption.FormatOptionNone)
                    Me.Sp1Val.Items.Add(str)
                    Me.Sp2Val.Items.Add(str)
                    Me.Sp3Val.Items.Add(str)
                Next
                Me.SrtFrm.Enabled = True
                Me.Accept.Enabled = True
                Me.Accept.Focus()
            End Using 'Tr
        End If
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.TblSel.Focus()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' ObjKey selects the help entry that is shown.
        ShowHelp(ActEdt, Me.ObjKey)
    End Sub

End Class
