' Event handlers on the drawing-processing form for layer tables, drawing summary properties,
' purge options and drawing lists. Layer names are read once from every drawing in DwgLst.PrcLst
' into LayerNamLst and offered for picking into LayerPrcGrd, which can be loaded from and saved to
' ¦-delimited text files. Summary properties come either from the active drawing or from a
' clipboard table whose columns become <Column> placeholders. PrpGetString later resolves those
' placeholders against the row matching the shared DwgFil path. The other handlers confirm
' dictionary purging, toggle include/exclude controls and fill or clear drawing grids.
Imports Bricscad.ApplicationServices
Imports Bricscad.Windows
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Math
Imports System.Runtime.InteropServices
Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Puts a picked layer name into the current cell of LayerPrcGrd. The first click scans the
    ''' drawings to build LayerNamLst. While LayerDwgScn stays True, later clicks reuse that list
    ''' without reading any drawing again.
    ''' </summary>
    Private Sub LayerDatSel_Click(sender As Object, e As EventArgs) Handles LayerDatSel.Click
        If LayerPrcGrd.RowCount > 0 Then
            ' Only columns 0 and 1 take a layer name; with the cursor in any other column the
            ' click does nothing.
            If LayerPrcGrd.CurrentCell.ColumnIndex < 2 Then
                If Not LayerDwgScn Then
                    If DwgLst.PrcLst.RowCount > 0 Then
                        Cursor = Cursors.WaitCursor
                        ProgressInit(ActEdt, "Evaluating Drawings", DwgLst.PrcLst.RowCount)
                        For I As Integer = 0 To DwgLst.PrcLst.Rows.Count - 1
                            ' DwgFil is form-level state, so after the scan it holds the last
                            ' listed drawing's path, which PrpGetString also reads.
                            DwgFil = CStr(DwgLst.PrcLst.Rows(I).Cells(0).Value)
                            ' The database is built empty so that ReadDwgFile can fill it.
                            ' FileShare.ReadWrite lets drawings that are open elsewhere still be
                            ' read. A drawing that can't be read is skipped and the scan goes on.
                            Try
                            Using Db As New Database(False, False)
                                Using Trans As Transaction = Db.TransactionManager.StartTransaction
                                    Db.ReadDwgFile(DwgFil, FileShare.ReadWrite, False, Nothing)
                                    Using LayerTable As LayerTable = Db.LayerTableId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
                                        For Each Layer In LayerTable
                                            Using LayerTableRecord As LayerTableRecord = Trans.GetObject(Layer, Teigha.DatabaseServices.OpenMode.ForRead)
                                                ' Layer "0" exists in every drawing, so it is left
                                                ' out, and the Contains check keeps each name listed
                                                ' once across all drawings.
                                                If LayerTableRecord.Name <> "0" AndAlso Not LayerNamLst.Contains(LayerTableRecord.Name) Then LayerNamLst.Add(LayerTableRecord.Name)
                                            End Using
                                        Next
                                    End Using
                                End Using
                            End Using
                            Catch ex As System.Exception
                            End Try
                            ' The bar advances for unreadable drawings too, so it always reaches
                            ' the row count.
                            ProgressBump(ActEdt)
                        Next
                        ProgressStop(ActEdt)
                        ' Sorting once after the scan gives the picker an ordered list.
                        LayerNamLst.Sort()
                        Cursor = Cursors.Default
                        LayerDwgScn = True
                    End If
                End If
                ' The cell changes only when SupExtStrings.IsValid accepts the picked string.
                Dim Str As String = SelectItem("Select Layer", SupExtStrings.ToDictionary(LayerNamLst, ""), False)
                If SupExtStrings.IsValid(Str) Then
                    LayerPrcGrd(LayerPrcGrd.CurrentCell.ColumnIndex, LayerPrcGrd.CurrentCell.RowIndex).Value = Str
                End If
            End If
        Else
            MsgBox("Add a row and place cursor in desired cell first.", vbOKOnly + vbExclamation, Text)
        End If
    End Sub
    ''' <summary>
    ''' Fills LayerPrcGrd from a text file whose first line is the row count, followed by that many
    ''' ¦-separated lines. LRA lines carry seven fields that go to columns 0, 1, 5, 6, 7, 8 and 9,
    ''' leaving columns 2 to 4 empty. For example, "A¦B¦c¦d¦e¦f¦g" puts A in column 0, B in column 1
    ''' and c in column 5. LPA lines fill the columns in order.
    ''' </summary>
    Private Sub LayerFilLod_Click(sender As Object, e As EventArgs) Handles LayerFilLod.Click
        Dim FilDlg As OpenFileDialog = New OpenFileDialog With {.Filter = "All Supported Formats|*.lra;*.lpa|" & "Layer Process Ascii (*.lpa)|*.lpa|" & "Layer Rename Ascii (*.lra)|*.lra", .Title = "Load Data File"}
        If FilDlg.ShowDialog = DialogResult.OK Then
            Using FilStr = New StreamReader(FilDlg.FileName, Encoding.Default)
                ' The count comes first so that all rows can be created in one Rows.Add call and
                ' then filled by index.
                Dim LinCnt As Integer = CInt(FilStr.ReadLine)
                LayerPrcGrd.Rows.Clear()
                LayerPrcGrd.Rows.Add(LinCnt)
                For I As Integer = 0 To LinCnt - 1
                    Dim InpStr As String = FilStr.ReadLine
                    Dim OpsLst As List(Of String) = New List(Of String)(InpStr.Split("¦"c))
                    ' ToUpper makes the extension test case-insensitive, so ".lra" and ".LRA" both
                    ' match.
                    If Path.GetExtension(FilDlg.FileName).ToUpper = ".LRA" Then
                        LayerPrcGrd(0, I).Value = OpsLst.Item(0)
                        LayerPrcGrd(1, I).Value = OpsLst.Item(1)
                        LayerPrcGrd(5, I).Value = OpsLst.Item(2)
                        LayerPrcGrd(6, I).Value = OpsLst.Item(3)
                        LayerPrcGrd(7, I).Value = OpsLst.Item(4)
                        LayerPrcGrd(8, I).Value = OpsLst.Item(5)
                        LayerPrcGrd(9, I).Value = OpsLst.Item(6)
                    ElseIf Path.GetExtension(FilDlg.FileName).ToUpper = ".LPA" Then
                        ' Field J goes to column J, which is the layout LayerFilSav writes.
                        For J As Short = 0 To OpsLst.Count - 1
                            LayerPrcGrd(J, I).Value = OpsLst.Item(J)
                        Next
                    End If
                Next
                FilStr.Close()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Writes the LPA layout that LayerFilLod reads back: a row-count line, then each row's cells
    ''' in column order joined by ¦.
    ''' </summary>
    Private Sub LayerFilSav_Click(sender As Object, e As EventArgs) Handles LayerFilSav.Click
        Dim FilDlg As SaveFileDialog = New SaveFileDialog With {.Filter = "Layer Process Ascii (*.lpa)|*.lpa", .Title = "Create Data File"}
        If FilDlg.ShowDialog = DialogResult.OK Then
            FileOpen(1, FilDlg.FileName, Microsoft.VisualBasic.OpenMode.Output)
            PrintLine(1, LayerPrcGrd.RowCount.ToString)
            For I As Short = 0 To LayerPrcGrd.RowCount - 1
                Dim RowStr As String = ""
                For J As Short = 0 To LayerPrcGrd.ColumnCount - 1
                    ' The separator goes before every cell but the first, so three cells give
                    ' "a¦b¦c". An empty cell adds nothing between its separators.
                    RowStr &= IIf(J > 0, "¦", "")
                    RowStr &= LayerPrcGrd.Item(J, I).Value
                Next
                PrintLine(1, RowStr)
            Next
            FileClose(1)
        End If
    End Sub
    ''' <summary>
    ''' Copies the active drawing's eight summary fields into the text boxes and replaces PrpGrd's
    ''' rows with its custom properties.
    ''' </summary>
    Private Sub PrpAcq_Click(sender As Object, e As EventArgs) Handles PrpAcq.Click
        Dim DwgDb As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim DwgNfo As DatabaseSummaryInfoBuilder = New DatabaseSummaryInfoBuilder(DwgDb.SummaryInfo)
        PrpFL1.Text = DwgNfo.Title
        PrpFL2.Text = DwgNfo.Subject
        PrpFL3.Text = DwgNfo.Author
        PrpFL4.Text = DwgNfo.Keywords
        PrpFL5.Text = DwgNfo.Comments
        PrpFL6.Text = DwgNfo.HyperlinkBase
        PrpFL7.Text = DwgNfo.LastSavedBy
        PrpFL8.Text = DwgNfo.RevisionNumber
        PrpGrd.Rows.Clear()
        ' The custom property table is enumerated as DictionaryEntry pairs, giving one grid row
        ' per key and value.
        Dim PrpTab = DwgNfo.CustomPropertyTable
        For Each Nfo As DictionaryEntry In PrpTab
            PrpGrd.Rows.Add(Nfo.Key, Nfo.Value)
        Next
    End Sub
    ''' <summary>
    ''' Loads tabular clipboard data into PropSetData through SaveClip, and continues only when the
    ''' table comes back named "Clipboard".
    ''' </summary>
    Private Sub PrpClp_Click(sender As Object, e As EventArgs) Handles PrpClp.Click
        SaveClip(PropSetData)
        If PropSetData.TableName = "Clipboard" Then
            PrpDat.SuspendLayout()
            PrpDat.Columns.Clear()
            PrpDat.DataSource = PropSetData
            For Each Col As DataGridViewColumn In PrpDat.Columns
                Col.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            Next
            PrpDat.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
            PrpDat.ResumeLayout()
            ' PropSetKey is reset so that a key column from an earlier paste can't carry over.
            PropSetKey = ""
            PrpGrd.Rows.Clear()
            For Each Col As DataColumn In PropSetData.Columns
                Dim TmpBol As Boolean = False
                Dim HedStr As String = Col.ColumnName.ToUpper
                ' Any header containing DWG or DRAWING becomes the lookup key before field
                ' matching is tried. A column such as "Drawing Title" is therefore taken as the
                ' key, not as the title, and if several headers qualify, the last one wins.
                If HedStr.Contains("DWG") Or HedStr.Contains("DRAWING") Then
                    PropSetKey = Col.ColumnName
                Else
                    ' Spaces are removed so that "Last Saved By" matches LASTSAVEDBY. The first
                    ' five fields get fixed placeholders, while the last three copy the real
                    ' column name, e.g. "<Hyperlink Base>", which PrpGetString then uses as the
                    ' column to read.
                    Select Case HedStr.Replace(" ", "")
                        Case "TITLE"
                            PrpTit.Checked = True
                            PrpFL1.Text = "<Title>"
                        Case "SUBJECT"
                            PrpSub.Checked = True
                            PrpFL2.Text = "<Subject>"
                        Case "AUTHOR"
                            PrpAut.Checked = True
                            PrpFL3.Text = "<Author>"
                        Case "KEYWORDS"
                            PrpKey.Checked = True
                            PrpFL4.Text = "<Keywords>"
                        Case "COMMENTS"
                            PrpCom.Checked = True
                            PrpFL5.Text = "<Comments>"
                        Case "HYPERLINKBASE"
                            PrpHlb.Checked = True
                            PrpFL6.Text = "<" & Col.ColumnName & ">"
                        Case "LASTSAVEDBY"
                            PrpLsb.Checked = True
                            PrpFL7.Text = "<" & Col.ColumnName & ">"
                        Case "REVISIONNUMBER"
                            PrpRev.Checked = True
                            PrpFL8.Text = "<" & Col.ColumnName & ">"
                        Case Else
                            ' Unmatched columns become custom property rows whose value is the
                            ' column's placeholder.
                            PrpGrd.Rows.Add(Col.ColumnName, "<" & Col.ColumnName & ">")
                    End Select
                End If
            Next
            If PropSetKey = "" Then
                MsgBox("No Drawing Lookup Key Found", vbExclamation + vbOKOnly, Me.Text)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shared by all eight checkboxes; each call recomputes every field's Enabled state from its
    ''' checkbox.
    ''' </summary>
    Private Sub PrpFieldCheck(sender As Object, e As EventArgs) Handles PrpTit.CheckedChanged, PrpSub.CheckedChanged,
            PrpAut.CheckedChanged, PrpKey.CheckedChanged, PrpCom.CheckedChanged, PrpHlb.CheckedChanged, PrpLsb.CheckedChanged, PrpRev.CheckedChanged
        PrpFL1.Enabled = PrpTit.Checked
        PrpFL2.Enabled = PrpSub.Checked
        PrpFL3.Enabled = PrpAut.Checked
        PrpFL4.Enabled = PrpKey.Checked
        PrpFL5.Enabled = PrpCom.Checked
        PrpFL6.Enabled = PrpHlb.Checked
        PrpFL7.Enabled = PrpLsb.Checked
        PrpFL8.Enabled = PrpRev.Checked
    End Sub
    ''' <summary>
    ''' Swaps a &lt;Column&gt; placeholder for that column's value in the PropSetData row whose key
    ''' matches DwgFil's file name. Text without angle brackets, an invalid key, or no matching row
    ''' returns ChkStr unchanged. For example, "&lt;Title&gt;" with DwgFil "C:\x\A-101.dwg" gives
    ''' CmpNam "A-101". A row keyed "a-101.dwg" becomes "A-101", matches, and supplies its Title
    ''' value.
    ''' </summary>
    Private Function PrpGetString(ChkStr As String) As String
        Dim RetStr As String = ChkStr
        If ChkStr.StartsWith("<") And ChkStr.EndsWith(">") Then
            If SupExtStrings.IsValid(PropSetKey) Then
                Dim BseKey As String = ChkStr.Substring(1, ChkStr.Length - 2)
                Dim CmpNam As String = Path.GetFileNameWithoutExtension(DwgFil).ToUpper
                For Each Row As DataRow In PropSetData.Rows
                    ' Both sides are upper-cased and ".DWG" is stripped, so keys match with or
                    ' without the extension and regardless of case.
                    Dim DwgKey As String = Row(PropSetKey).ToString.ToUpper.Replace(".DWG", "")
                    If DwgKey = CmpNam Then
                        RetStr = Row(BseKey).ToString
                        Exit For
                    End If
                Next
            End If
        End If
        Return RetStr
    End Function
    ''' <summary>
    ''' Click fires after the checkbox toggles, so Checked already shows the new state. Answering No
    ''' to the warning unchecks it again.
    ''' </summary>
    Private Sub PurDic_Click(sender As Object, e As EventArgs) Handles PurDic.Click
        If PurDic.Checked Then
            Dim ResVal As MsgBoxResult = MsgBox("Are you absolutely sure you want to purge dictionaries?" & vbCrLf & vbCrLf &
                   "This option should be used with extreme caution and" & vbCrLf & "only when backup copies of drawings exist", vbYesNo, Me.Text)
            If ResVal = MsgBoxResult.No Then PurDic.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Both radio buttons raise this handler, and the include and exclude lists are enabled only
    ''' while specific purging is selected.
    ''' </summary>
    Private Sub DicIncExc_Changed(sender As Object, e As EventArgs) Handles PurSpc.CheckedChanged, PurAll.CheckedChanged
        PurInc.Enabled = PurSpc.Checked
        PurExc.Enabled = PurSpc.Checked
    End Sub
    ''' <summary>
    ''' Adds one row per chosen drawing, holding its name without extension and its full path.
    ''' Duplicates are not filtered.
    ''' </summary>
    Private Sub RedAdd_Click(sender As Object, e As EventArgs) Handles RedAdd.Click
        Dim FilDlg As OpenFileDialog = New OpenFileDialog With {.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg", .Title = "Select Drawings to Process", .Multiselect = True}
        If FilDlg.ShowDialog = DialogResult.OK Then
            ' This DwgFil is a loop variable that shadows the form field, so adding drawings
            ' leaves the shared path untouched.
            For Each DwgFil As String In FilDlg.FileNames
                RedGrd.Rows.Add(Path.GetFileNameWithoutExtension(DwgFil), DwgFil)
            Next
        End If
    End Sub
    Private Sub RedNew_Click(sender As Object, e As EventArgs) Handles RedNew.Click
        RedGrd.Rows.Clear()
    End Sub
    ''' <summary>
    ''' Empties only the rename grid; RedGrd keeps its rows.
    ''' </summary>
    Private Sub RenClr_Click(sender As Object, e As EventArgs) Handles RenClr.Click
        RenGrd.Rows.Clear()
    End Sub

End Class
