' These are the layer, drawing-property, purge and drawing-list handlers of the DwgProcess form.
' Layer names are read once from every drawing in DwgLst and cached in LayerNamLst, with
' LayerDwgScn recording that the scan has run. Layer grid rows can be saved to and loaded from
' text files of ¦-separated fields. Property fields are filled either from the active drawing or
' from a clipboard table, whose headers decide which fields get <Name> placeholders. PrpGetString
' later resolves those placeholders against the row whose key column matches the shared DwgFil, so
' PrpClp_Click must have run and DwgFil must be set first.
Imports System.IO
Imports BasicSupport.GenSelectMod
Imports BasicSupport.SupExtEditor
Imports BasicSupport.SupExtStrings
Imports BasicSupport.SupExtDataTable
Imports IntelliCAD.ApplicationServices.Core
Imports Teigha.DatabaseServices

Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Puts a chosen layer name into the current cell. The drawing scan runs only while LayerDwgScn
    ''' is False and DwgLst has rows, so later clicks reuse the cached list.
    ''' </summary>
    Private Sub LayerDatSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LayerDatSel.Click
        If LayerPrcGrd.RowCount > 0 Then
            ' Only the first two columns take layer names; a click in any other column does
            ' nothing.
            If LayerPrcGrd.CurrentCell.ColumnIndex < 2 Then
                Dim UseVal As String
                If Not LayerDwgScn Then
                    If DwgLst.PrcLst.RowCount > 0 Then
                        Cursor = Cursors.WaitCursor
                        ProgressInit(ActEdt, "Evaluating Drawings", DwgLst.PrcLst.RowCount)
                        For RowInd As Integer = 0 To DwgLst.PrcLst.Rows.Count - 1
                            ' DwgFil is a shared field that PrpGetString also reads, and it is
                            ' left holding the last drawing in the list.
                            DwgFil = DwgLst.PrcLst.Rows(RowInd).Cells(0).Value
                            ' A Database created with (False, False) starts empty, so ReadDwgFile
                            ' loads the file's own tables; FileShare.ReadWrite lets files that are
                            ' open elsewhere still be read.
                            Using AcDwg As New Database(False, False)
                                Using trans As Transaction = AcDwg.TransactionManager.StartTransaction()
                                    AcDwg.ReadDwgFile(DwgFil, IO.FileShare.ReadWrite, False, Nothing)
                                    Using OLayTbl As LayerTable = AcDwg.LayerTableId.GetObject(OpenMode.ForRead)
                                        For Each OLayId As ObjectId In OLayTbl
                                            Using OLayRec As LayerTableRecord = trans.GetObject(OLayId, OpenMode.ForRead)
                                                ' Layer "0" exists in every drawing, so it is left
                                                ' out of the pick list.
                                                If OLayRec.Name <> "0" Then
                                                    ' This check keeps names unique across drawings;
                                                    ' List.Contains is case-sensitive, so "Wall" and
                                                    ' "WALL" are both kept.
                                                    If Not LayerNamLst.Contains(OLayRec.Name) Then
                                                        LayerNamLst.Add(OLayRec.Name)
                                                    End If
                                                End If
                                            End Using
                                        Next
                                    End Using
                                End Using
                            End Using
                            ProgressBump(ActEdt)
                        Next
                        ProgressStop(ActEdt)
                        ' The list is sorted once, after all drawings are read, so the picker
                        ' shows names alphabetically.
                        LayerNamLst.Sort()
                        Cursor = Cursors.Default
                        LayerDwgScn = True
                    End If
                End If
                ' The cell changes only when IsValid accepts the selection.
                UseVal = SelectItem("Select Layer", ToDictionary(LayerNamLst, ""), False)
                If IsValid(UseVal) Then
                    LayerPrcGrd.Item(LayerPrcGrd.CurrentCell.ColumnIndex, LayerPrcGrd.CurrentCell.RowIndex).Value = UseVal
                End If
            End If
        Else
            MsgBox("Add a row and place cursor in desired cell first.", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    ''' <summary>
    ''' Replaces all layer grid rows from a file. The first line is the row count, and each of the
    ''' next lines holds one row of ¦-separated fields. That count must not exceed the number of
    ''' lines that follow it.
    ''' </summary>
    Private Sub LayerFilLod_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LayerFilLod.Click
        Dim ExtVal As String()
        Dim CelVal As List(Of String)
        Dim OpnFil As OpenFileDialog
        OpnFil = New OpenFileDialog With {
            .Filter = "All Supported Formats|*.lra;*.lpa|Layer Process Ascii (*.lpa)|*.lpa|Layer Rename Ascii (*.lra)|*.lra",
            .Title = "Load Data File"
        }
        If OpnFil.ShowDialog = DialogResult.OK Then
            Using Rdr As StreamReader = New StreamReader(OpnFil.FileName, System.Text.Encoding.Default)
                Dim GrdRows As Integer = CInt(Rdr.ReadLine)
                LayerPrcGrd.Rows.Clear()
                ' Adding GrdRows blank rows up front lets each field be written straight into its
                ' cell by index.
                LayerPrcGrd.Rows.Add(GrdRows)
                For RowInd As Integer = 0 To GrdRows - 1
                    ExtVal = Rdr.ReadLine.Split(CChar("¦"))
                    CelVal = New List(Of String)(ExtVal)
                    ' An .LRA row has seven fields, which go to columns 0, 1, 5, 6, 7, 8 and 9,
                    ' leaving columns 2–4 empty. For example, "A¦B¦c¦d¦e¦f¦g" puts A in column 0
                    ' and c in column 5.
                    If Path.GetExtension(OpnFil.FileName).ToUpper = ".LRA" Then
                        LayerPrcGrd.Item(0, RowInd).Value = CelVal.Item(0)
                        LayerPrcGrd.Item(1, RowInd).Value = CelVal.Item(1)
                        LayerPrcGrd.Item(5, RowInd).Value = CelVal.Item(2)
                        LayerPrcGrd.Item(6, RowInd).Value = CelVal.Item(3)
                        LayerPrcGrd.Item(7, RowInd).Value = CelVal.Item(4)
                        LayerPrcGrd.Item(8, RowInd).Value = CelVal.Item(5)
                        LayerPrcGrd.Item(9, RowInd).Value = CelVal.Item(6)
                    ElseIf Path.GetExtension(OpnFil.FileName).ToUpper = ".LPA" Then
                        ' An .LPA row maps field i to column i, so it must not have more fields
                        ' than the grid has columns.
                        For ColInd As Int16 = 0 To CShort(CelVal.Count - 1)
                            LayerPrcGrd.Item(ColInd, RowInd).Value = CelVal.Item(ColInd)
                        Next
                    End If
                Next
                Rdr.Close()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Writes the grid in the .LPA layout that LayerFilLod_Click reads: a row-count line, then one
    ''' line per row with every column joined by ¦.
    ''' </summary>
    Private Sub LayerFilSav_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LayerFilSav.Click
        Dim OutStg As String
        Dim OpnFil As SaveFileDialog
        OpnFil = New SaveFileDialog With {
            .Filter = "Layer Process Ascii (*.lpa)|*.lpa",
            .Title = "Create Data File"
        }
        If OpnFil.ShowDialog = DialogResult.OK Then
            ' This uses VB runtime file number 1, which FileClose releases once all rows are
            ' written.
            FileOpen(1, OpnFil.FileName, Microsoft.VisualBasic.OpenMode.Output)
            PrintLine(1, LayerPrcGrd.RowCount.ToString)
            ' The Int16 counters limit this to 32767 rows and columns; CShort overflows beyond
            ' that.
            For RowInd As Int16 = 0 To CShort(LayerPrcGrd.RowCount - 1)
                OutStg = ""
                For ColInd As Int16 = 0 To CShort(LayerPrcGrd.ColumnCount - 1)
                    ' A separator goes before every field except the first, so columns a, b, c
                    ' give "a¦b¦c". An empty cell adds an empty field because & treats Nothing as
                    ' "".
                    OutStg &= IIf(ColInd > 0, "¦", "")
                    OutStg &= LayerPrcGrd.Item(ColInd, RowInd).Value
                Next
                PrintLine(1, OutStg)
            Next
            FileClose(1)
        End If
    End Sub

    ''' <summary>
    ''' Copies the active drawing's summary info into the eight text fields. PrpGrd is cleared and
    ''' refilled with one key/value row per custom property.
    ''' </summary>
    Private Sub PrpAcq_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrpAcq.Click
        Dim AcDwg As Database

        AcDwg = Application.DocumentManager.MdiActiveDocument.Database
        With New DatabaseSummaryInfoBuilder(AcDwg.SummaryInfo)
            PrpFL1.Text = .Title
            PrpFL2.Text = .Subject
            PrpFL3.Text = .Author
            PrpFL4.Text = .Keywords
            PrpFL5.Text = .Comments
            PrpFL6.Text = .HyperlinkBase
            PrpFL7.Text = .LastSavedBy
            PrpFL8.Text = .RevisionNumber
            PrpGrd.Rows.Clear()
            With .CustomPropertyTable.GetEnumerator
                While .MoveNext
                    With CType(.Current, DictionaryEntry)
                        PrpGrd.Rows.Add(.Key, .Value)
                    End With
                End While
            End With
        End With
    End Sub

    ''' <summary>
    ''' SaveClip fills PropSetData, and the form is updated only when that table is named
    ''' "Clipboard". The table is then shown in PrpDat, with layout suspended while its columns are
    ''' rebuilt.
    ''' </summary>
    Private Sub PrpClp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrpClp.Click
        Dim UseVal As String
        Dim UseStr As String

        SaveClip(PropSetData)
        If PropSetData.TableName = "Clipboard" Then
            PrpDat.SuspendLayout()
            PrpDat.Columns.Clear()
            PrpDat.DataSource = PropSetData
            For Each NxtCol As DataGridViewColumn In PrpDat.Columns
                NxtCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            Next
            PrpDat.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
            PrpDat.ResumeLayout()
            ' Any column whose name contains DWG or DRAWING, in any case, becomes the lookup key,
            ' and the last such column wins. For example, "Drawing No" becomes the key.
            PropSetKey = ""
            PrpGrd.Rows.Clear()
            For Each UseCol As DataColumn In PropSetData.Columns
                UseVal = UseCol.ColumnName.ToUpper
                If (UseVal.Contains("DWG") Or UseVal.Contains("DRAWING")) Then
                    PropSetKey = UseCol.ColumnName
                Else
                    ' Removing spaces lets a header such as "Last Saved By" match LASTSAVEDBY. The
                    ' last three fields use the column's own name in the placeholder, so the
                    ' placeholder keeps any spaces the header has.
                    UseStr = UseVal.Replace(" ", "")
                    Select Case UseStr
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
                            PrpFL6.Text = "<" & UseCol.ColumnName & ">"
                        Case "LASTSAVEDBY"
                            PrpLsb.Checked = True
                            PrpFL7.Text = "<" & UseCol.ColumnName & ">"
                        Case "REVISIONNUMBER"
                            PrpRev.Checked = True
                            PrpFL8.Text = "<" & UseCol.ColumnName & ">"
                        Case Else
                            ' Every column that is not a standard field becomes a custom property
                            ' row whose value is a placeholder for that column.
                            PrpGrd.Rows.Add(UseCol.ColumnName, "<" & UseCol.ColumnName & ">")
                    End Select
                End If
            Next
            ' Without a key, PrpGetString leaves every placeholder unchanged.
            If PropSetKey = "" Then
                MsgBox("No Drawing Lookup Key Found", MsgBoxStyle.Exclamation, Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles all eight checkboxes, so any change re-syncs all eight fields; each field is enabled
    ''' only while its checkbox is ticked.
    ''' </summary>
    Private Sub PrpFieldCheck(ByVal sender As Object, ByVal e As EventArgs) Handles PrpHlb.CheckedChanged, PrpRev.CheckedChanged, PrpLsb.CheckedChanged, PrpCom.CheckedChanged, PrpSub.CheckedChanged, PrpAut.CheckedChanged, PrpKey.CheckedChanged, PrpTit.CheckedChanged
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
    ''' Returns ChkStr unchanged unless it is wrapped in &lt;&gt; and a key column exists. Otherwise
    ''' it returns the named column from the first row whose key, upper-cased and without ".DWG",
    ''' equals DwgFil's upper-cased file name. For example, DwgFil "C:\x\A-101.dwg" matches the key
    ''' "a-101.dwg", and "&lt;Title&gt;" then reads that row's Title column. With no matching row,
    ''' the placeholder comes back as it was.
    ''' </summary>
    Private Function PrpGetString(ByVal ChkStr As String) As String
        Dim KeyVal As DataRow
        Dim ValStr As String
        Dim DwgFlt As String

        PrpGetString = ChkStr
        If ChkStr.StartsWith("<") And ChkStr.EndsWith(">") Then
            If IsValid(PropSetKey) Then
                ValStr = ChkStr.Substring(1, ChkStr.Length - 2)
                DwgFlt = Path.GetFileNameWithoutExtension(DwgFil).ToUpper
                For RowInd As Integer = 0 To PropSetData.Rows.Count - 1
                    KeyVal = PropSetData.Rows(RowInd)
                    If KeyVal.Item(PropSetKey).ToString.ToUpper.Replace(".DWG", "") = DwgFlt Then
                        PrpGetString = KeyVal.Item(ValStr).ToString
                        Exit For
                    End If
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Purging dictionaries needs an explicit Yes; answering No unticks the option again.
    ''' </summary>
    Private Sub PurDic_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PurDic.Click
        If PurDic.Checked Then
            If MsgBox("Are you absolutely sure you want to purge dictionaries?" & vbCrLf & vbCrLf &
                                      "This option should be used with extreme caution and" & vbCrLf &
                                      "only when backup copies of drawings exist", MsgBoxStyle.YesNo, Text) = MsgBoxResult.No Then
                PurDic.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Include and exclude lists apply only to a specific purge, so they are enabled only while
    ''' PurSpc is checked.
    ''' </summary>
    Private Sub DicIncExc_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles PurAll.CheckedChanged, PurSpc.CheckedChanged
        PurInc.Enabled = PurSpc.Checked
        PurExc.Enabled = PurSpc.Checked
    End Sub

    ''' <summary>
    ''' Appends each chosen drawing as a row of name and full path; the same drawing can be added
    ''' more than once.
    ''' </summary>
    Private Sub RedAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RedAdd.Click
        Dim OpnFil As OpenFileDialog
        OpnFil = New OpenFileDialog With {
            .Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg",
            .Title = "Select Drawings to Process",
            .Multiselect = True
        }
        If OpnFil.ShowDialog = DialogResult.OK Then
            For Each NxtFil In OpnFil.FileNames
                RedGrd.Rows.Add(Path.GetFileNameWithoutExtension(NxtFil), NxtFil)
            Next
        End If
    End Sub

    Private Sub RedNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RedNew.Click
        RedGrd.Rows.Clear()
    End Sub

    Private Sub RenClr_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RenClr.Click
        RenGrd.Rows.Clear()
    End Sub

End Class
