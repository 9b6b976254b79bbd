' Handles events on a drawing-processing form: a layer grid whose first two columns can be filled
' from layer names found across the listed drawings, loading and saving that grid as "¦"-delimited
' text, and filling summary-property fields from the active drawing or from a table taken from the
' clipboard. It also covers the dictionary purge options and two drawing lists. The layer scan
' stores names in LayerNamLst and sets LayerDwgScn, so later clicks reuse that list. PrpClp_Click
' fills PropSetData and PropSetKey. PrpGetString reads those two fields together with DwgFil,
' which must hold the path of the drawing being handled.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Full path of the drawing currently being read. The layer scan sets it, and PrpGetString
    ''' matches its file name against the lookup-key column.
    ''' </summary>
    Private DwgFil As String
    ''' <summary>
    ''' Set to True after the listed drawings have been scanned for layers, so later selections skip
    ''' the rescan.
    ''' </summary>
    Private LayerDwgScn As Boolean
    ''' <summary>
    ''' Layer names collected from every scanned drawing, excluding "0" and without duplicates,
    ''' sorted once the scan ends.
    ''' </summary>
    Private LayerNamLst As List(Of String)

    ''' <summary>
    ''' Name of the PropSetData column that identifies a drawing. It is empty when no such column
    ''' was found, and PrpGetString then substitutes nothing.
    ''' </summary>
    Private PropSetKey As String
    ''' <summary>
    ''' Table taken from the clipboard; each row holds property values for one drawing.
    ''' </summary>
    Private PropSetData As DataTable

    Public WithEvents PurDic As System.Windows.Forms.CheckBox
    Friend WithEvents RenGrd As System.Windows.Forms.DataGridView
    Friend WithEvents LayerPrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents RedGrd As System.Windows.Forms.DataGridView
    Friend WithEvents PrpFL5 As System.Windows.Forms.TextBox
    Friend WithEvents PrpFL4 As System.Windows.Forms.TextBox
    Friend WithEvents PrpFL3 As System.Windows.Forms.TextBox
    Friend WithEvents PrpFL2 As System.Windows.Forms.TextBox
    Friend WithEvents PrpFL1 As System.Windows.Forms.TextBox
    Friend WithEvents PrpHlb As System.Windows.Forms.CheckBox
    Friend WithEvents PrpRev As System.Windows.Forms.CheckBox
    Friend WithEvents PrpLsb As System.Windows.Forms.CheckBox
    Friend WithEvents PrpFL8 As System.Windows.Forms.TextBox
    Friend WithEvents PrpFL7 As System.Windows.Forms.TextBox
    Friend WithEvents PrpFL6 As System.Windows.Forms.TextBox
    Friend WithEvents PrpGrd As System.Windows.Forms.DataGridView
    Friend WithEvents PrpCom As System.Windows.Forms.CheckBox
    Friend WithEvents PrpSub As System.Windows.Forms.CheckBox
    Friend WithEvents PrpAut As System.Windows.Forms.CheckBox
    Friend WithEvents PrpKey As System.Windows.Forms.CheckBox
    Friend WithEvents PrpTit As System.Windows.Forms.CheckBox
    Friend WithEvents DwgLst As CtlDwgProc
    Friend WithEvents PrpDat As System.Windows.Forms.DataGridView
    Friend WithEvents PurSpc As System.Windows.Forms.RadioButton
    Friend WithEvents PurInc As System.Windows.Forms.TextBox
    Friend WithEvents PurExc As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Fills the current cell with a layer name the user picks, but only when that cell is in one
    ''' of the first two grid columns.
    ''' </summary>
    Private Sub LayerDatSel_Click(sender As Object, e As EventArgs)
        If LayerPrcGrd.RowCount > 0 Then
            If LayerPrcGrd.CurrentCell.ColumnIndex < 2 Then
                Dim LayerNam As String
                ' The scan runs only if it has not run yet and the drawing list has rows, so
                ' clicks before any drawings are listed offer just the names already collected.
                If Not LayerDwgScn AndAlso DwgLst.PrcLst.RowCount > 0 Then
                    Cursor = Cursors.WaitCursor
                    ProgressInit(ActEdt, "Evaluating Drawings", DwgLst.PrcLst.RowCount)
                    For i = 0 To DwgLst.PrcLst.Rows.Count - 1
                        DwgFil = DwgLst.PrcLst.Rows(i).Cells(0).Value
                        ' Each drawing is read into a separate database that is never shown in the
                        ' editor, and it is disposed of before the next file is read. Opening with
                        ' FileShare.ReadWrite lets the file be read while another process has it
                        ' open.
                        Using DwgDat As New Database(False, False)
                            Using TraExc = DwgDat.TransactionManager.StartTransaction
                                DwgDat.ReadDwgFile(DwgFil, FileShare.ReadWrite, False, Nothing)
                                ' The layer table is opened through the transaction started above,
                                ' because it is the top transaction of that database.
                                Using LayTbl As LayerTable = DwgDat.LayerTableId.GetObject(OpenMode.ForRead)
                                    For Each ObjId As ObjectId In LayTbl
                                        Using LayTblRcd As LayerTableRecord = TraExc.GetObject(ObjId, OpenMode.ForRead)
                                            ' Layer "0" is left out, and the Contains check keeps
                                            ' a layer that appears in several drawings from being
                                            ' listed twice.
                                            If LayTblRcd.Name <> "0" AndAlso Not LayerNamLst.Contains(LayTblRcd.Name) Then
                                                LayerNamLst.Add(LayTblRcd.Name)
                                            End If
                                        End Using
                                    Next
                                End Using
                            End Using
                        End Using
                        ProgressBump(ActEdt)
                    Next
                    ProgressStop(ActEdt)
                    LayerNamLst.Sort()
                    Cursor = Cursors.Default
                    LayerDwgScn = True
                End If
                ' The name goes into whichever of the first two columns holds the cursor, and only
                ' when IsValid accepts the result.
                LayerNam = SelectItem("Select Layer", ToDictionary(LayerNamLst, ""), False)
                If IsValid(LayerNam) Then LayerPrcGrd(LayerPrcGrd.CurrentCell.ColumnIndex, LayerPrcGrd.CurrentCell.RowIndex).Value = LayerNam
            End If
        Else
            ' Reached when the grid has no rows, because with no rows there is no current cell to
            ' fill.
            MsgBox("Add a row and place cursor in desired cell first.", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the grid contents with a file whose first line is the row count, followed by
    ''' exactly that many "¦"-delimited lines.
    ''' </summary>
    Private Sub LayerFilLod_Click(sender As Object, e As EventArgs)
        Dim SrcObj As New OpenFileDialog
        With SrcObj
            .Filter = "All Supported Formats|*.lra;*.lpa|Layer Process Ascii (*.lpa)|*.lpa|Layer Rename Ascii (*.lra)|*.lra"
            .Title = "Load Data File"
            If .ShowDialog = DialogResult.OK Then
                Using StrRdr As New StreamReader(.FileName, Encoding.Default)
                    Dim RowCnt As Integer = CInt(StrRdr.ReadLine)
                    Dim RowDat As String
                    Dim RowArr As List(Of String)
                    LayerPrcGrd.Rows.Clear()
                    ' Rows are created up front from the count line, so that count must agree with
                    ' the number of data lines after it.
                    LayerPrcGrd.Rows.Add(RowCnt)
                    For i = 0 To RowCnt - 1
                        RowDat = StrRdr.ReadLine
                        RowArr = New List(Of String)(RowDat.Split("¦"))
                        ' An .lra line carries seven fields, placed in columns 0, 1 and 5 through
                        ' 9, which leaves columns 2 to 4 empty. For example, "A¦B¦c¦d¦e¦f¦g" puts
                        ' A and B in columns 0 and 1 and c through g in columns 5 through 9.
                        If Path.GetExtension(.FileName).ToUpper = ".LRA" Then
                            LayerPrcGrd(0, i).Value = RowArr.Item(0)
                            LayerPrcGrd(1, i).Value = RowArr.Item(1)
                            LayerPrcGrd(5, i).Value = RowArr.Item(2)
                            LayerPrcGrd(6, i).Value = RowArr.Item(3)
                            LayerPrcGrd(7, i).Value = RowArr.Item(4)
                            LayerPrcGrd(8, i).Value = RowArr.Item(5)
                            LayerPrcGrd(9, i).Value = RowArr.Item(6)
                        ElseIf Path.GetExtension(.FileName).ToUpper = ".LPA" Then
                            ' An .lpa line maps field j straight to column j, the same layout
                            ' LayerFilSav_Click writes.
                            For j As Short = 0 To RowArr.Count - 1
                                LayerPrcGrd(j, i).Value = RowArr.Item(j)
                            Next
                        End If
                    Next
                    StrRdr.Close()
                End Using
            End If
        End With
    End Sub

    ''' <summary>
    ''' Writes the grid in .lpa form: the row count, then each row's cells joined with "¦" in column
    ''' order, so LayerFilLod_Click can read it back.
    ''' </summary>
    Private Sub LayerFilSav_Click(sender As Object, e As EventArgs)
        Dim SavObj As New SaveFileDialog
        With SavObj
            .Filter = "Layer Process Ascii (*.lpa)|*.lpa"
            .Title = "Create Data File"
            If .ShowDialog = DialogResult.OK Then
                FileOpen(1, SavObj.FileName, Microsoft.VisualBasic.OpenMode.Output)
                PrintLine(1, LayerPrcGrd.RowCount.ToString)
                For i As Short = 0 To LayerPrcGrd.RowCount - 1
                    Dim RowDat As String = ""
                    For j As Short = 0 To LayerPrcGrd.ColumnCount - 1
                        ' A separator goes before every cell except the first, so a row of three
                        ' cells produces "a¦b¦c".
                        RowDat &= IIf(j > 0, "¦", "")
                        ' An empty cell concatenates as an empty string and leaves nothing between
                        ' its separators.
                        RowDat &= LayerPrcGrd(j, i).Value
                    Next
                    PrintLine(1, RowDat)
                Next
                FileClose(1)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Copies the active drawing's eight standard summary fields into the text boxes. Its custom
    ''' properties replace the rows of PrpGrd as name/value pairs.
    ''' </summary>
    Private Sub PrpAcq_Click(sender As Object, e As EventArgs)
        Dim CurDwg As Database = DocumentManager.MdiActiveDocument.Database
        Dim InfoObj As New DatabaseSummaryInfoBuilder(CurDwg.SummaryInfo)
        PrpFL1.Text = InfoObj.Title
        PrpFL2.Text = InfoObj.Subject
        PrpFL3.Text = InfoObj.Author
        PrpFL4.Text = InfoObj.Keywords
        PrpFL5.Text = InfoObj.Comments
        PrpFL6.Text = InfoObj.HyperlinkBase
        PrpFL7.Text = InfoObj.LastSavedBy
        PrpFL8.Text = InfoObj.RevisionNumber
        PrpGrd.Rows.Clear()
        With InfoObj.CustomPropertyTable.GetEnumerator
            While .MoveNext
                With CType(.Current, DictionaryEntry)
                    PrpGrd.Rows.Add(.Key, .Value)
                End With
            End While
        End With
    End Sub

    ''' <summary>
    ''' SaveClip is given PropSetData, and the rest runs only when the table then carries the name
    ''' "Clipboard".
    ''' </summary>
    Private Sub PrpClp_Click(sender As Object, e As EventArgs)
        SaveClip(PropSetData)
        If PropSetData.TableName = "Clipboard" Then
            With PrpDat
                .SuspendLayout()
                .Columns.Clear()
                .DataSource = PropSetData
                For Each DataCol As DataGridViewColumn In .Columns
                    DataCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                Next
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
                .ResumeLayout()
            End With
            ' Reset so a key from an earlier paste cannot survive. If several column names contain
            ' DWG or DRAWING, the last one wins.
            PropSetKey = ""
            PrpGrd.Rows.Clear()
            With PropSetData
                For Each DataCol As DataColumn In .Columns
                    Dim ColNam As String = DataCol.ColumnName.ToUpper
                    If ColNam.Contains("DWG") Or ColNam.Contains("DRAWING") Then
                        PropSetKey = DataCol.ColumnName
                    Else
                        ' Spaces are removed before matching, so a column named "Last Saved By"
                        ' matches LASTSAVEDBY.
                        Select Case ColNam.Replace(" ", "")
                            Case Is = "TITLE"
                                PrpTit.Checked = True
                                ' Each matched column ticks its box and puts a "<name>"
                                ' placeholder in its field, which PrpGetString later treats as a
                                ' column reference. The first five use fixed names, and the last
                                ' three keep the column's own spelling.
                                PrpFL1.Text = "<Title>"
                            Case Is = "SUBJECT"
                                PrpSub.Checked = True
                                PrpFL2.Text = "<Subject>"
                            Case Is = "AUTHOR"
                                PrpAut.Checked = True
                                PrpFL3.Text = "<Author>"
                            Case Is = "KEYWORDS"
                                PrpKey.Checked = True
                                PrpFL4.Text = "<Keywords>"
                            Case Is = "COMMENTS"
                                PrpCom.Checked = True
                                PrpFL5.Text = "<Comments>"
                            Case Is = "HYPERLINKBASE"
                                PrpHlb.Checked = True
                                PrpFL6.Text = "<" & DataCol.ColumnName & ">"
                            Case Is = "LASTSAVEDBY"
                                PrpLsb.Checked = True
                                PrpFL7.Text = "<" & DataCol.ColumnName & ">"
                            Case Is = "REVISIONNUMBER"
                                PrpRev.Checked = True
                                PrpFL8.Text = "<" & DataCol.ColumnName & ">"
                            Case Else
                                ' Any other column becomes a custom property whose value is a
                                ' placeholder for that same column.
                                PrpGrd.Rows.Add(DataCol.ColumnName, "<" & DataCol.ColumnName & ">")
                        End Select
                    End If
                Next
            End With
            If PropSetKey = "" Then MsgBox("No Drawing Lookup Key Found", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    ''' <summary>
    ''' Each property text box can be edited only while its matching check box is ticked.
    ''' </summary>
    Private Sub PrpFieldCheck(sender As Object, e As EventArgs)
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
    ''' Returns the text unchanged unless it is wrapped in angle brackets and a key column is set.
    ''' Otherwise it returns the named column from the first row whose key matches the current
    ''' drawing.
    ''' </summary>
    Private Function PrpGetString(ChkStr As String) As String
        PrpGetString = ChkStr
        If ChkStr.StartsWith("<") And ChkStr.EndsWith(">") Then
            If IsValid(PropSetKey) Then
                Dim RefCol As String = ChkStr.Substring(1, ChkStr.Length - 2)
                Dim DwgKey As String = Path.GetFileNameWithoutExtension(DwgFil).ToUpper
                For p = 0 To PropSetData.Rows.Count - 1
                    Dim DwgRow As DataRow = PropSetData.Rows(p)
                    ' Both sides are upper-cased, and ".DWG" is removed from the key cell. With
                    ' DwgFil "C:\x\A-101.dwg" and a key cell "a-101.dwg", both become "A-101", so
                    ' "<Author>" returns that row's Author value. When no row matches, the
                    ' placeholder itself is returned.
                    If DwgRow(PropSetKey).ToString.ToUpper.Replace(".DWG", "") = DwgKey Then
                        PrpGetString = DwgRow(RefCol).ToString
                        Exit Function
                    End If
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Ticking the box asks for confirmation, and answering No clears it again. Clearing the box
    ''' needs no confirmation.
    ''' </summary>
    Private Sub PurDic_Click(sender As Object, e As EventArgs)
        If PurDic.Checked Then
            If MsgBox("Are you absolutely sure you want to purge dictionaries?" & vbCrLf & vbCrLf &
                      "This option should be used with extreme caution and" & vbCrLf &
                      "only when backup copies of drawings exist", MsgBoxStyle.YesNo, Text) = MsgBoxResult.No Then PurDic.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' The include and exclude boxes are usable only while the PurSpc option is selected.
    ''' </summary>
    Private Sub DicIncExc_Changed(sender As Object, e As EventArgs)
        PurInc.Enabled = PurSpc.Checked
        PurExc.Enabled = PurSpc.Checked
    End Sub

    ''' <summary>
    ''' Adds one row per chosen drawing, holding its name without extension and its full path.
    ''' Nothing checks for duplicates, so picking a file twice adds two rows.
    ''' </summary>
    Private Sub RedAdd_Click(sender As Object, e As EventArgs)
        Dim SrcObj As New OpenFileDialog
        With SrcObj
            .Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
            .Title = "Select Drawings to Process"
            .Multiselect = True
            If .ShowDialog = DialogResult.OK Then
                For Each Dwg As String In .FileNames
                    RedGrd.Rows.Add(Path.GetFileNameWithoutExtension(Dwg), Dwg)
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Empties the drawing list so a new selection can start.
    ''' </summary>
    Private Sub RedNew_Click(sender As Object, e As EventArgs)
        RedGrd.Rows.Clear()
    End Sub

    Private Sub RenClr_Click(sender As Object, e As EventArgs)
        RenGrd.Rows.Clear()
    End Sub

End Class
