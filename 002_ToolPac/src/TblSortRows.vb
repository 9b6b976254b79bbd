' A dialog that reorders the data rows of a drawing table by up to three of its header columns.
' TblSel_Click must run first: it stores the picked table's ObjectId and fills the three column
' lists from the header row. Accept_Click then copies the table's text into a grid and a
' DataTable, along with each row's original index. It sorts a DataView over that table, appends
' copies of the source rows in sorted order, and deletes the originals, all inside one
' transaction.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Ic = IntelliCAD.Core
Imports IcDb = IntelliCAD.DatabaseServices
Imports IcGe = IntelliCAD.Geometry
Imports IcCmn = IntelliCAD.Common
Imports IcApp = IntelliCAD.ApplicationServices.Application
Imports IcAppUI = IntelliCAD.ApplicationServices.Application.DocumentManager
Imports IcCol = IntelliCAD.Collections
Imports IcEd = IntelliCAD.EditorInput
Imports IcUi = IntelliCAD.UI

Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.FileIO
Imports ToolPac.SupExtEditor
Imports ToolPac.SupExtDatabase
Imports ToolPac.SupExtStrings
Imports ToolPac.SupExtObjectId
Imports ToolPac.SupExtDistance
Imports ToolPac.SupExtDateTime
Imports ToolPac.SupExtDataTable
Imports ToolPac.SupExtMtext

''' <summary>
''' The form keeps the chosen table between button clicks, so Accept_Click depends on an earlier
''' TblSel_Click.
''' </summary>
Public Class TblSortRows
    ''' <summary>
    ''' Stays Null until a table is picked, so Accept_Click's IsValid check skips the sort when
    ''' nothing was selected.
    ''' </summary>
    Private TblOid As ObjectId = ObjectId.Null
    ''' <summary>
    ''' Key passed to ShowHelp to pick this dialog's help entry.
    ''' </summary>
    Private ObjKey As String = "TblSrtRow"
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' With no first sort column chosen, the sort is refused and a message is shown.
        If Sp1Val.SelectedIndex > -1 Then
            If TblOid.IsValid Then
                Dim Sorted As String = ""
                ' Each non-empty column name is bracketed and joined with commas into a DataView
                ' sort string, for example "[Name] DESC, [Qty] ASC"; a checked box gives DESC.
                If Sp1Val.Text.IsValid Then
                    Sorted &= "[" & Sp1Val.Text & "]"
                    Sorted &= IIf(Sp1Asc.Checked, " DESC", " ASC")
                End If
                If Sp2Val.Text.IsValid Then
                    Sorted &= IIf(Sorted.IsValid, ", ", "")
                    Sorted &= "[" & Sp2Val.Text & "]"
                    Sorted &= IIf(Sp2Asc.Checked, " DESC", " ASC")
                End If
                If Sp3Val.Text.IsValid Then
                    Sorted &= IIf(Sorted.IsValid, ", ", "")
                    Sorted &= "[" & Sp3Val.Text & "]"
                    Sorted &= IIf(Sp3Asc.Checked, " DESC", " ASC")
                End If
                If Sorted.IsValid Then
                    ' The DateTimeKey value becomes the name of an extra column that records each
                    ' row's original table index.
                    Dim RowIdx As String = DateTimeKey(Nothing)
                    Dim dt As New DataTable
                    Using trxDbs = ActDbs.TransactionManager.StartTransaction
                        ' Opened for write because rows are inserted and deleted later in this
                        ' transaction.
                        Dim MyTbl As Table = TblOid.GetObject(OpenMode.ForWrite, False, True)
                        Dim TblCnt As Integer = MyTbl.Rows.Count
                        Dim RowCnt As Integer = MyTbl.Columns.Count
                        ' Header row index: 0 when the style suppresses headers, otherwise 1; the
                        ' header texts become the grid's column names.
                        Dim HRowIdx As Integer = IIf(CType(trxDbs.GetObject(MyTbl.TableStyle, OpenMode.ForRead), TableStyle).IsHeaderSuppressed, 0, 1)

                        Using Grd As New DataGridView
                            For ColIdx As Long = 0 To RowCnt - 1
                                Dim ColTxt As String = MyTbl.TextString(HRowIdx, ColIdx, FormatOption.FormatOptionNone)
                                Grd.Columns.Add(ColTxt, ColTxt)
                            Next
                            Grd.Columns.Add(RowIdx, RowIdx)
                            Grd.Columns(RowIdx).Tag = "Integer"

                            Dim GrdRow As Integer = 0
                            Grd.AllowUserToAddRows = False
                            ' With 10 table rows and HRowIdx 1, this adds 8 grid rows, and the
                            ' loop below reads table rows 2 through 9 into them.
                            Grd.Rows.Add(TblCnt - HRowIdx - 1)
                            For ii As Integer = HRowIdx + 1 To TblCnt - HRowIdx
                                For jj As Integer = 0 To RowCnt - 1
                                    Dim CellVal As String = MyTbl.TextString(ii, jj, FormatOption.FormatOptionNone)
                                    Grd.Item(jj, GrdRow).Value = CellVal
                                Next
                                Grd.Item(RowIdx, GrdRow).Value = ii
                                GrdRow += 1
                            Next

                            ' LoadGrid fills dt from the grid before the grid is disposed; the
                            ' sort below reads only dt.
                            LoadGrid(dt, Grd)
                        End Using
                        Using SrtView As DataView = dt.DefaultView
                            ' The sort string uses the header texts as column names, so it only
                            ' matches when they are the names LoadGrid gave dt's columns.
                            SrtView.Sort = Sorted
                            For Each Row As DataRowView In SrtView
                                Dim FrmRow As Integer = CType(Row(RowIdx), Integer)
                                ' Copies are inserted at index TblCnt, past all original rows, so
                                ' every FrmRow index still points at an unmoved source row.
                                Dim ToRow As Integer = TblCnt

                                ' The new row takes the height of its source row.
                                MyTbl.InsertRows(ToRow, MyTbl.RowHeight(FrmRow), 1)
                                For ColIdx As Integer = 0 To RowCnt - 1
                                    Dim FrmTblBId As ObjectId = MyTbl.BlockTableRecordId(FrmRow, ColIdx)
                                    ' Block content is copied only when the source cell holds a
                                    ' valid block id.
                                    If FrmTblBId.IsValid Then MyTbl.SetBlockTableRecordId(ToRow, ColIdx, FrmTblBId, False)

                                    MyTbl.SetAlignment(ToRow, ColIdx, MyTbl.Alignment(FrmRow, ColIdx))
                                    MyTbl.SetBackgroundColor(ToRow, ColIdx, MyTbl.BackgroundColor(FrmRow, ColIdx))
                                    MyTbl.SetContentColor(ToRow, ColIdx, MyTbl.ContentColor(FrmRow, ColIdx))
                                    MyTbl.SetTextHeight(ToRow, ColIdx, MyTbl.TextHeight(FrmRow, ColIdx))
                                    MyTbl.SetTextRotation(ToRow, ColIdx, MyTbl.TextRotation(FrmRow, ColIdx))
                                    ' The text is read with maximum precision so formatted values
                                    ' are not rounded when copied.
                                    MyTbl.SetTextString(ToRow, ColIdx, MyTbl.TextString(FrmRow, ColIdx, FormatOption.UseMaximumPrecision))
                                    MyTbl.SetTextStyle(ToRow, ColIdx, MyTbl.TextStyle(FrmRow, ColIdx))
                                Next
                            Next
                            ' Removes the original data rows, for example 8 rows starting at index
                            ' 2, so the sorted copies move up under the header.
                            MyTbl.DeleteRows(HRowIdx + 1, dt.Rows.Count)
                        End Using
                        ' Without the commit, disposing the transaction discards the inserted and
                        ' deleted rows.
                        trxDbs.Commit()
                    End Using

                    ' The dialog closes only after a non-empty sort has been applied.
                    Close()
                End If
            End If
        Else
            MsgBox("Nothing To Do !!!", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub TblSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblSel.Click
        Dim PEO As New IcEd.PromptEntityOptions(vbCrLf & "DS> Select Existing Mtext:")
        PEO.SetRejectMessage(vbCrLf & "Select only table objects !!!")
        ' Only Table entities can be picked; True requires the exact class.
        PEO.AddAllowedClass(GetType(Table), True)
        PEO.AllowObjectOnLockedLayer = True
        Dim PER As IcEd.PromptEntityResult = ActEdt.GetEntity(PEO)
        If PER.Status = IcEd.PromptStatus.OK Then
            TblOid = PER.ObjectId
            Using trxDbs = ActDbs.TransactionManager.StartTransaction
                Dim MyTbl As Table = TblOid.GetObject(OpenMode.ForRead)
                ' Shows the picked table's size, for example "(10) Rows x ((3) Columns".
                TblRes.Text = "(" & MyTbl.Rows.Count.ToString & ") Rows x ((" _
                            & MyTbl.Columns.Count.ToString & ") Columns"
                ' Sorting needs a header row, so tables whose style suppresses it are refused by
                ' disabling Accept.
                If CType(trxDbs.GetObject(MyTbl.TableStyle, OpenMode.ForRead), TableStyle).IsHeaderSuppressed Then
                    MsgBox("Table Header Suppressed", MsgBoxStyle.Exclamation, Text)
                    Accept.Enabled = False
                Else
                    Sp1Val.Items.Clear()
                    Sp2Val.Items.Clear()
                    Sp3Val.Items.Clear()
                    For ColIdx As Long = 0 To MyTbl.Columns.Count - 1
                        ' Row 1 is read as the header, the same row Accept_Click uses when the
                        ' header is not suppressed.
                        Dim ColTxt As String = MyTbl.TextString(1, ColIdx, FormatOption.FormatOptionNone)
                        Sp1Val.Items.Add(ColTxt)
                        Sp2Val.Items.Add(ColTxt)
                        Sp3Val.Items.Add(ColTxt)
                    Next
                    SrtFrm.Enabled = True
                    Accept.Enabled = True
                    Accept.Focus()
                End If
            End Using
        End If
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Puts focus on the table picker, because every other action needs a table first.
        TblSel.Focus()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' Opens help for this dialog using the ObjKey key.
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
