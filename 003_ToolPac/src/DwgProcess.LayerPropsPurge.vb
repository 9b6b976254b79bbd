' Manages the layer-process grid, drawing summary properties and dictionary-purge options on the
' processing form. Layer names are collected once from every drawing in DwgLst.PrcLst into
' LayerNamLst, with LayerDwgScn marking the cache as filled, and are then offered in a picker for
' the current grid cell. Layer grid rows can be loaded from .lpa or .lra text files and saved back
' as .lpa, one ¦-separated line per row after a leading row count. Property values come either
' from the active drawing or from a table held in PropSetData. For that table, headings map to
' summary fields and a drawing-name column becomes PropSetKey, which PrpGetString later uses with
' the shared DwgFil to resolve "<Column>" placeholders for each drawing.
Imports System.IO
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface

Imports BlockReference = Autodesk.AutoCAD.DatabaseServices.BlockReference
Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    '----- Common Variables -----
    '----- Layer Data Project Variables -----
    '----- Properties Set Variables -----

    Public WithEvents PurDic As System.Windows.Forms.CheckBox
    Friend WithEvents RenGrd As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Columns 0 and 1 take layer names from the picker; loaded .lra files fill columns 0, 1 and 5
    ''' to 9, while .lpa files fill columns by position.
    ''' </summary>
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
    Friend WithEvents DwgLst As ToolPac.CtlDwgProc
    Friend WithEvents PrpDat As System.Windows.Forms.DataGridView
    Friend WithEvents PurSpc As System.Windows.Forms.RadioButton
    Friend WithEvents PurInc As System.Windows.Forms.TextBox
    Friend WithEvents PurExc As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Fills the current cell of LayerPrcGrd with a chosen layer name, but only when that cell is
    ''' in column 0 or 1; clicks in other columns do nothing.
    ''' </summary>
    Private Sub LayerDatSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If LayerPrcGrd.RowCount > 0 Then
            Dim ColIdx As Integer = LayerPrcGrd.CurrentCell.ColumnIndex
            If ColIdx < 2 Then
                ' The drawing scan runs only while LayerDwgScn is False, so later clicks reuse the
                ' cached LayerNamLst instead of reopening every drawing.
                If Not LayerDwgScn Then
                    If DwgLst.PrcLst.RowCount > 0 Then
                        Me.Cursor = Cursors.WaitCursor
                        Call ProgressInit(ActEdt, "Evaluating Drawings", DwgLst.PrcLst.RowCount)
                        For RwIdx As Integer = 0 To DwgLst.PrcLst.Rows.Count - 1
                            DwgFil = DwgLst.PrcLst.Rows(RwIdx).Cells(0).Value
                            Try
                            ' Each drawing is read into a separate database with no editor
                            ' document, so its layer table can be read without opening it in the
                            ' editor.
                            Using LayerDwgDb As New Database(False, False)
                                Using DwgTrx As Autodesk.AutoCAD.DatabaseServices.Transaction = LayerDwgDb.TransactionManager.StartTransaction
                                    ' FileShare.ReadWrite lets a drawing be read even while
                                    ' another process has it open for writing.
                                    LayerDwgDb.ReadDwgFile(DwgFil, FileShare.ReadWrite, False, Nothing)
                                    Using LayerDwgTbl As LayerTable = LayerDwgDb.LayerTableId.GetObject(OpenMode.ForRead)
                                        For Each LayerObjID As ObjectId In LayerDwgTbl
                                            Using LayerDwgTblRcd As LayerTableRecord = DwgTrx.GetObject(LayerObjID, OpenMode.ForRead)
                                                ' Layer "0" is left out, and the Contains check
                                                ' keeps a name from appearing twice when several
                                                ' drawings share it.
                                                If LayerDwgTblRcd.Name <> "0" Then
                                                    If Not LayerNamLst.Contains(LayerDwgTblRcd.Name) Then LayerNamLst.Add(LayerDwgTblRcd.Name)
                                                End If
                                            End Using
                                        Next LayerObjID
                                    End Using
                                End Using
                            End Using
                            Catch DwgExc As Autodesk.AutoCAD.Runtime.Exception
                                ' A drawing that cannot be read is skipped and the scan goes on.
                            End Try
                            ' The progress bar is advanced even for a drawing that failed to read,
                            ' so it still reaches the row count.
                            Call ProgressBump(ActEdt)
                        Next RwIdx
                        Call ProgressStop(ActEdt)
                        ' Sorting happens once, after all drawings are merged, so the picker shows
                        ' names in alphabetical order.
                        LayerNamLst.Sort()
                        Me.Cursor = Cursors.Default
                        ' The flag is set only when the process list had rows, so a click made
                        ' before any drawings were added will scan again later.
                        LayerDwgScn = True
                    End If
                End If
                ' The picker is shown even when no scan ran, using whatever LayerNamLst already
                ' holds; the cell is written only when IsValid accepts the choice.
                Dim DstCel As String = SelectItem("Select Layer", ToDictionary(LayerNamLst, ""), False)
                If IsValid(DstCel) Then LayerPrcGrd(LayerPrcGrd.CurrentCell.ColumnIndex, LayerPrcGrd.CurrentCell.RowIndex).Value = DstCel
            End If
        Else
            ' Reached when the grid has no rows, because there is then no current cell to fill.
            MsgBox("Add a row and place cursor in desired cell first.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Text)
        End If
    End Sub
    ''' <summary>
    ''' Loads grid rows from a text file whose first line is the row count and whose following lines
    ''' each hold one row, with fields separated by ¦.
    ''' </summary>
    Private Sub LayerFilLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim AcqDatFil As New OpenFileDialog
        AcqDatFil.Filter = "All Supported Formats|*.lra;*.lpa|Layer Process Ascii (*.lpa)|*.lpa|Layer Rename Ascii (*.lra)|*.lra"
        AcqDatFil.Title = "Load Data File"
        If AcqDatFil.ShowDialog() = DialogResult.OK Then
            Using PrcFilAct As New StreamReader(AcqDatFil.FileName, System.Text.Encoding.Default)
                ' CInt on the first line requires it to be a number; the grid is cleared and
                ' exactly that many empty rows are added before any are filled.
                Dim PrcLin As String, PrcCnt As Integer = CInt(PrcFilAct.ReadLine)
                Dim ColLst As List(Of String)
                LayerPrcGrd.Rows.Clear()
                LayerPrcGrd.Rows.Add(PrcCnt)
                For RwIdx As Integer = 0 To PrcCnt - 1
                    PrcLin = PrcFilAct.ReadLine()
                    ColLst = New List(Of String)(PrcLin.Split("¦"))
                    ' The extension check ignores case. As an example, the .lra line
                    ' "A¦B¦c¦d¦e¦f¦g" puts A and B in columns 0 and 1 and c to g in columns 5 to
                    ' 9, leaving columns 2 to 4 empty. Any other extension leaves the rows blank.
                    If Path.GetExtension(AcqDatFil.FileName).ToUpper = ".LRA" Then
                        LayerPrcGrd(0, RwIdx).Value = ColLst(0)
                        LayerPrcGrd(1, RwIdx).Value = ColLst(1)
                        LayerPrcGrd(5, RwIdx).Value = ColLst(2)
                        LayerPrcGrd(6, RwIdx).Value = ColLst(3)
                        LayerPrcGrd(7, RwIdx).Value = ColLst(4)
                        LayerPrcGrd(8, RwIdx).Value = ColLst(5)
                        LayerPrcGrd(9, RwIdx).Value = ColLst(6)
                    ElseIf Path.GetExtension(AcqDatFil.FileName).ToUpper = ".LPA" Then
                        ' In .lpa files, field n goes to column n, which matches the layout
                        ' written by LayerFilSav_Click.
                        For ClIdx As Short = 0 To CShort(ColLst.Count - 1)
                            LayerPrcGrd(ClIdx, RwIdx).Value = ColLst(ClIdx)
                        Next ClIdx
                    End If
                Next RwIdx
                PrcFilAct.Close()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Writes the grid as an .lpa file: first the row count, then every column of each row joined
    ''' by ¦, so cells "A", empty and "C" give "A¦¦C".
    ''' </summary>
    Private Sub LayerFilSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim CrtDatFil As New SaveFileDialog
        CrtDatFil.Filter = "Layer Process Ascii (*.lpa)|*.lpa"
        CrtDatFil.Title = "Create Data File"
        If CrtDatFil.ShowDialog() = DialogResult.OK Then
            Dim DatStr As String, RowIdx As Short, ColIdx As Short
            FileOpen(1, CrtDatFil.FileName, Microsoft.VisualBasic.OpenMode.Output)
            PrintLine(1, LayerPrcGrd.RowCount.ToString)
            ' The row and column counters are Short, so CShort limits the file to 32767 rows and
            ' columns.
            For RowIdx = 0 To CShort(LayerPrcGrd.RowCount - 1)
                DatStr = ""
                For ColIdx = 0 To CShort(LayerPrcGrd.ColumnCount - 1)
                    DatStr &= IIf(ColIdx > 0, "¦", "")
                    DatStr &= LayerPrcGrd(ColIdx, RowIdx).Value
                Next ColIdx
                PrintLine(1, DatStr)
            Next RowIdx
            FileClose(1)
        End If
    End Sub
    ''' <summary>
    ''' Copies the summary fields of the active drawing into the eight text boxes and replaces the
    ''' rows of PrpGrd with its custom properties as key/value pairs.
    ''' </summary>
    Private Sub PrpAcq_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim PrpDwgSrc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument,
            PrpDwgDtb As Database = PrpDwgSrc.Database,
            PrpDwgInf As New DatabaseSummaryInfoBuilder(PrpDwgDtb.SummaryInfo)
        PrpFL1.Text = PrpDwgInf.Title
        PrpFL2.Text = PrpDwgInf.Subject
        PrpFL3.Text = PrpDwgInf.Author
        PrpFL4.Text = PrpDwgInf.Keywords
        PrpFL5.Text = PrpDwgInf.Comments
        PrpFL6.Text = PrpDwgInf.HyperlinkBase
        PrpFL7.Text = PrpDwgInf.LastSavedBy
        PrpFL8.Text = PrpDwgInf.RevisionNumber
        PrpGrd.Rows.Clear()
        Dim PrpCusPrmLst As IDictionary = PrpDwgInf.CustomPropertyTable
        Dim PrpCusPrm As DictionaryEntry
        For Each PrpCusPrm In PrpCusPrmLst
            PrpGrd.Rows.Add(PrpCusPrm.Key, PrpCusPrm.Value)
        Next PrpCusPrm
    End Sub
    ''' <summary>
    ''' Binds the table in PropSetData to PrpDat and turns its column headings into placeholders,
    ''' but only when the table is named "Clipboard" after SaveClip.
    ''' </summary>
    Private Sub PrpClp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call SaveClip(PropSetData)
        Dim PrpColumn As DataGridViewColumn
        If PropSetData.TableName = "Clipboard" Then
            PrpDat.SuspendLayout()
            PrpDat.Columns.Clear()
            PrpDat.DataSource = PropSetData
            For Each PrpColumn In PrpDat.Columns
                PrpColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            Next PrpColumn
            PrpDat.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
            PrpDat.ResumeLayout()
            ' The key is cleared before the headings are scanned, so a stale key from an earlier
            ' table cannot remain.
            PropSetKey = ""
            PrpGrd.Rows.Clear()
            Dim PrpCllHdg, PrpCllHdu As String, PrpCllIdx As DataColumn
            For Each PrpCllIdx In PropSetData.Columns
                Dim PrpCllExs As Boolean = False
                PrpCllHdg = PrpCllIdx.ColumnName.ToUpper
                ' Any heading containing DWG or DRAWING, in any case, such as "Drawing No",
                ' becomes the lookup key; if several match, the last one wins.
                If PrpCllHdg.Contains("DWG") Or PrpCllHdg.Contains("DRAWING") Then
                    PropSetKey = PrpCllIdx.ColumnName
                Else
                    ' Spaces are removed before matching, so "Last Saved By" selects the
                    ' LastSavedBy field, ticks its checkbox and puts a placeholder into its text
                    ' box.
                    PrpCllHdu = PrpCllHdg.Replace(" ", "")
                    Select Case PrpCllHdu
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
                            PrpFL6.Text = "<HyperlinkBase>"
                        Case "LASTSAVEDBY"
                            PrpLsb.Checked = True
                            PrpFL7.Text = "<LastSavedBy>"
                        Case "REVISIONNUMBER"
                            PrpRev.Checked = True
                            PrpFL8.Text = "<RevisionNumber>"
                        Case Else
                            ' Headings that are not summary fields become custom property rows
                            ' whose value is the column name in angle brackets.
                            PrpGrd.Rows.Add(PrpCllIdx.ColumnName, "<" & PrpCllIdx.ColumnName & ">")
                    End Select
                End If
            Next PrpCllIdx
            If PropSetKey = "" Then MsgBox("No Drawing Lookup Key Found", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Text)
        End If
    End Sub
    ''' <summary>
    ''' Enables each summary text box only while its matching checkbox is ticked.
    ''' </summary>
    Private Sub PrpFieldCheck(ByVal sender As Object, ByVal e As System.EventArgs)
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
    ''' Returns ChkStr unchanged unless it has the form "&lt;Name&gt;" and a lookup key exists. It
    ''' then returns the Name cell of the first table row whose key matches the file name of the
    ''' current DwgFil. For example, with DwgFil "C:\p\A-101.dwg" and key cell "a-101.DWG", both
    ''' become "A-101", so "&lt;Title&gt;" yields that row's Title cell. When no row matches, the
    ''' placeholder is returned as it is.
    ''' </summary>
    Private Function PrpGetString(ByVal ChkStr As String) As String
        PrpGetString = ChkStr
        If ChkStr.StartsWith("<") And ChkStr.EndsWith(">") Then
            If IsValid(PropSetKey) Then
                Dim DefStr As String = ChkStr.Substring(1, ChkStr.Length - 2), DwgStr As String, DtcStr As String
                DwgStr = Path.GetFileNameWithoutExtension(DwgFil).ToUpper
                Dim PrpRowIdx As Integer, PrpRow As DataRow
                For PrpRowIdx = 0 To CInt(PropSetData.Rows.Count - 1)
                    PrpRow = CType(PropSetData.Rows(PrpRowIdx), DataRow)
                    ' The key cell is uppercased and every ".DWG" in it is removed, so keys with
                    ' or without the extension both match.
                    DtcStr = PrpRow.Item(PropSetKey).ToString.ToUpper.Replace(".DWG", "")
                    If DtcStr = DwgStr Then
                        PrpGetString = PrpRow.Item(DefStr).ToString
                        Exit For
                    End If
                Next PrpRowIdx
            End If
        End If
    End Function
    ''' <summary>
    ''' Asks for confirmation when dictionary purging is ticked; answering No unticks it again.
    ''' </summary>
    Private Sub PurDic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If PurDic.Checked Then
            Dim PrgRes As MsgBoxResult = MsgBox("Are you absolutely sure you want to purge dictionaries?" & vbNewLine & vbNewLine &
                                              "This option should be used with extreme caution and" & vbNewLine &
                                              "only when backup copies of drawings exist", MsgBoxStyle.YesNo, Text)
            If PrgRes = MsgBoxResult.No Then PurDic.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' The include and exclude filter boxes are enabled only while the PurSpc option is selected.
    ''' </summary>
    Private Sub DicIncExc_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PurInc.Enabled = PurSpc.Checked
        PurExc.Enabled = PurSpc.Checked
    End Sub
    ''' <summary>
    ''' Adds one RedGrd row per selected drawing, with the name without extension and the full path;
    ''' rows are not checked for duplicates.
    ''' </summary>
    Private Sub RedAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim AcqDwgFil As New OpenFileDialog
        AcqDwgFil.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
        AcqDwgFil.Title = "Select Drawings to Process"
        AcqDwgFil.Multiselect = True
        If AcqDwgFil.ShowDialog() = DialogResult.OK Then
            ' This loop variable is a new local that shadows the shared DwgFil field, so adding
            ' drawings here does not change the file that PrpGetString matches against.
            For Each DwgFil As String In AcqDwgFil.FileNames
                RedGrd.Rows.Add(Path.GetFileNameWithoutExtension(DwgFil), DwgFil)
            Next DwgFil
        End If
    End Sub
    Private Sub RedNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RedGrd.Rows.Clear()
    End Sub
    Private Sub RenClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RenGrd.Rows.Clear()
    End Sub
End Class
