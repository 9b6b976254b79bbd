' Reorders the data rows of a drawing table by up to three of its header columns. Picking a table
' stores its id in TblOid and fills the three key lists from the header row. Accept then builds a
' DataView sort expression and copies each data row, tagged with its original table row index,
' into a DataTable through a throwaway grid. It walks the sorted view, appending a copy of each
' source row at the table's end, and then deletes the original data rows, all inside one
' transaction. Accept only sorts once a table has been picked and the first key list has a
' selection.
Imports Teigha.Core
Imports Teigha.DatabaseServices
Imports Bricscad.EditorInput
Imports Bricscad.ApplicationServices

Public Class TblSortRows

    ''' <summary>
    ''' Null until TblSel_Click succeeds; Accept_Click checks IsValid on it before doing any work.
    ''' </summary>
    Private TblOid As ObjectId = ObjectId.Null
    ''' <summary>
    ''' Help topic key passed to ShowHelp; Accept_Click declares a local of the same name that hides
    ''' this field.
    ''' </summary>
    Private ObjKey As String = "TblSrtRow"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        Dim SortExp As String = ""

        ' Only the first key list must have a selection; the second and third are optional and
        ' skipped when empty.
        If Me.Sp1Val.SelectedIndex > -1 Then
            If Me.TblOid.IsValid Then
                If SupExtStrings.IsValid(Me.Sp1Val.Text) Then
                    ' Brackets let header texts containing spaces or symbols act as DataView
                    ' column names.
                    SortExp += "[" & Me.Sp1Val.Text & "]"
                    ' Example: with "Name" in Sp1Val, Sp1Asc checked and "Qty" in Sp3Val, Sp3Asc
                    ' unchecked, SortExp becomes "[Name] DESC, [Qty] ASC".
                    SortExp &= IIf(Me.Sp1Asc.Checked, " DESC", " ASC")
                End If

                If SupExtStrings.IsValid(Me.Sp2Val.Text) Then
                    ' A separator is added only when an earlier key exists, so an empty second key
                    ' leaves no stray comma.
                    SortExp &= IIf(SupExtStrings.IsValid(SortExp), ", ", "")
                    SortExp += "[" & Me.Sp2Val.Text & "]"
                    SortExp &= IIf(Me.Sp2Asc.Checked, " DESC", " ASC")
                End If

                If SupExtStrings.IsValid(Me.Sp3Val.Text) Then
                    SortExp &= IIf(SupExtStrings.IsValid(SortExp), ", ", "")
                    SortExp += "[" & Me.Sp3Val.Text & "]"
                    SortExp &= IIf(Me.Sp3Asc.Checked, " DESC", " ASC")
                End If

                ' If the table is invalid or no key text is valid, nothing happens and the form
                ' stays open.
                If SupExtStrings.IsValid(SortExp) Then
                    ' ---------------------------------------------

                    Dim ObjKey As String = DateTimeKey(Nothing)
                    Dim TblDta As New DataTable
                    Using Trx As Transaction = ActDbs.TransactionManager.StartTransaction
                        ' The third argument forces the open on a locked layer, matching the
                        ' selection in TblSel_Click, which allows locked layers.
                        Dim Tbl As Table = TblOid.GetObject(OpenMode.ForWrite, False, True)
                        Dim RowsNum As Integer = Tbl.Rows.Count
                        Dim ColsNum As Integer = Tbl.Columns.Count

                        Dim TblSty As TableStyle = Trx.GetObject(Tbl.TableStyle, OpenMode.ForRead)
                        ' The header row is row 0 when the title is suppressed, otherwise row 1. It
                        ' supplies the grid's column names.
                        Dim RowSta As Integer = CInt(IIf(TblSty.IsTitleSuppressed, 0, 1))

                        Using TmpGrd As New DataGridView
                            ' Column Headers 
                            For ColIdx As Long = 0 To ColsNum - 1
                                Dim ColNam As String = Tbl.TextString(RowSta, ColIdx, FormatOption.FormatOptionNone)
                                TmpGrd.Columns.Add(ColNam, ColNam)
                            Next

                            ' MyKey
                            TmpGrd.Columns.Add(ObjKey, ObjKey)
                            ' The extra column holds each row's original table index so the sorted
                            ' view can point back to the source row.
                            TmpGrd.Columns(ObjKey).Tag = "Integer"

                            ' Rows
                            Dim RowIdx As Integer = 0

                            ' Without this the grid keeps a blank new-row placeholder, and the
                            ' added row count would no longer match the data rows.
                            TmpGrd.AllowUserToAddRows = False
                            ' Example: 10 table rows with a title (RowSta 1) gives 10 - 1 - 1 = 8
                            ' grid rows for table rows 2 to 9.
                            TmpGrd.Rows.Add(RowsNum - RowSta - 1)

                            For TblRow As Integer = RowSta + 1 To RowsNum - 1
                                For ColIdx As Integer = 0 To ColsNum - 1
                                    Dim Txt As String = Tbl.TextString(TblRow, ColIdx, FormatOption.FormatOptionNone)
                                    TmpGrd(ColIdx, RowIdx).Value = Txt
                                Next

                                ' MyKey
                                TmpGrd(ObjKey, RowIdx).Value = TblRow
                                RowIdx += 1
                            Next

                            LoadGrid(TblDta, TmpGrd)
                        End Using

                        Using DtaVew As DataView = TblDta.DefaultView
                            DtaVew.Sort = SortExp

                            For Each DtaRowVew As DataRowView In DtaVew
                                Dim Row As Integer = CInt(DtaRowVew(ObjKey))
                                ' Rows are always inserted at or past the original end, so the
                                ' original rows keep their indices and the stored key still
                                ' addresses them.
                                Dim NewRow As Integer = RowsNum

                                Tbl.InsertRows(NewRow, Tbl.RowHeight(Row), 1)

                                For Col As Integer = 0 To ColsNum - 1
                                    Dim ObjId As ObjectId = Tbl.BlockTableRecordId(Row, Col)
                                    ' Only cells that hold a valid block reference get one copied.
                                    If ObjId.IsValid Then Tbl.SetBlockTableRecordId(NewRow, Col, ObjId, False)

                                    Tbl.SetAlignment(NewRow, Col, Tbl.Alignment(Row, Col))
                                    Tbl.SetBackgroundColor(NewRow, Col, Tbl.BackgroundColor(Row, Col))
                                    Tbl.SetContentColor(NewRow, Col, Tbl.ContentColor(Row, Col))

                                    Tbl.SetTextHeight(NewRow, Col, Tbl.TextHeight(Row, Col))
                                    Tbl.SetTextRotation(NewRow, Col, Tbl.TextRotation(Row, Col))
                                    ' The sort uses unformatted text, while the copy keeps full
                                    ' precision so values are not rounded by the move.
                                    Tbl.SetTextString(NewRow, Col, Tbl.TextString(Row, Col, FormatOption.UseMaximumPrecision))
                                    Tbl.SetTextStyle(NewRow, Col, Tbl.TextStyle(Row, Col))
                                Next

                            Next
                            ' Removes the originals in one call. Example: 8 data rows after row 1
                            ' deletes rows 2 to 9, and the copies at 10 to 17 shift into their
                            ' place.
                            Tbl.DeleteRows(RowSta + 1, TblDta.Rows.Count)

                            ' ---------------------------------------------
                        End Using

                        ' Nothing is written to the table unless this commit runs, and the dialog
                        ' closes only after it.
                        Trx.Commit()
                    End Using
                    Me.Close()
                End If
            End If
        Else
            ' Shown when no first sort key is selected.
            MsgBox("Nothing To Do !!!", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub TblSel_Click(sender As Object, e As EventArgs) Handles TblSel.Click

        Dim TblOpts As New PromptEntityOptions(vbCrLf & "DS> Select Existing Mtext:")
        TblOpts.SetRejectMessage(vbCrLf & "Select only table objects !!!")
        ' Only Table entities are accepted; other picks show the reject message.
        TblOpts.AddAllowedClass(GetType(Table), True)
        TblOpts.AllowObjectOnLockedLayer = True

        Dim TblRes As PromptEntityResult = ActEdt.GetEntity(TblOpts)

        If TblRes.Status = PromptStatus.OK Then
            TblOid = TblRes.ObjectId

            Using Trx As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim Tbl As Table = TblOid.GetObject(OpenMode.ForRead)

                Me.TblRes.Text = "(" & Tbl.Rows.Count.ToString &
                    ") Rows x (" & Tbl.Columns.Count.ToString &
                    ") Columns"

                Dim TblSty As TableStyle = Trx.GetObject(Tbl.TableStyle, OpenMode.ForRead)
                ' Clearing first stops the lists from piling up when a second table is picked.
                Sp1Val.Items.Clear()
                Sp2Val.Items.Clear()
                Sp3Val.Items.Clear()
                ' Without a header row there are no column names to sort by, so Accept is
                ' disabled.
                If TblSty.IsHeaderSuppressed Then
                    MsgBox("Table Header Suppressed", MsgBoxStyle.Exclamation, Me.Text)
                    Accept.Enabled = False
                Else
                    For ColIdx As Long = 0 To Tbl.Columns.Count - 1
                        ' The header row is read, the same row Accept_Click uses: row 0 when the
                        ' title is suppressed, otherwise row 1.
                        Dim Val As String = Tbl.TextString(CInt(IIf(TblSty.IsTitleSuppressed, 0, 1)), ColIdx, FormatOption.FormatOptionNone)
                        Sp1Val.Items.Add(Val)
                        Sp2Val.Items.Add(Val)
                        Sp3Val.Items.Add(Val)
                    Next

                    ' The sort controls and Accept are enabled only once a table with a header has
                    ' been read.
                    SrtFrm.Enabled = True
                    Accept.Enabled = True
                    Accept.Focus()
                End If
            End Using
        End If
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Focus starts on the table pick button, since nothing else works until a table is chosen.
        Me.TblSel.Focus()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' Uses the field value as the help topic, not the local key from Accept_Click.
        ActEdt.ShowHelp(ObjKey)
    End Sub
End Class
