' Provides the layer manager form's toolbar and filter-menu handlers, which move layer properties
' between the drawing's layer table, the PrcGrd grid and DataTables built by TableEmpty. Each
' PrcGrd row's Tag holds the ObjectId of its layer, and the handlers use it to reach the record
' through the shared DatBas database and TrnAct transaction. TableRead and TablePost are inverses.
' Copy turns TableRead output into line-per-value clipboard text, and paste parses that text back
' and hands it to TablePost. Other buttons set the current layer, delete layers by repeated
' purging, create layers, export or print reports, and delete layer filters. Option Compare Text
' makes string = and <> case-insensitive, but not methods such as Contains or StartsWith.
Option Compare Text

Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.LayerManager
Imports System.ComponentModel
Imports System.Text

Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes each DataTable row onto the layer of the same name, creating it if absent, and
    ''' refreshes the matching grid row through RowUpdate. Each row must carry every column
    ''' TableRead produces, and the values must be in the text forms TableRead writes.
    ''' </summary>
    Private Sub TablePost(ByVal DatTbl As DataTable)
        Dim RowPrc As Integer = -1
        Dim Lay0 As LayerTableRecord
        Dim LayTbl As LayerTable = CType(DatBas.LayerTableId.GetObject(OpenMode.ForWrite, False), LayerTable)
        Dim LinTbl As LinetypeTable = CType(DatBas.LinetypeTableId.GetObject(OpenMode.ForRead), LinetypeTable)
        For Each MyRow As DataRow In DatTbl.Rows
            Dim LayNam As String = MyRow("LayNam")
            Lay0 = Nothing
            ' New layers get a new grid row tagged with their ObjectId, so later code can locate
            ' them. Existing layers reuse the grid row that FindRecord finds for their id.
            If Not LayTbl.Has(LayNam) Then
                Lay0 = New LayerTableRecord
                Lay0.Name = LayNam
                LayTbl.Add(Lay0)
                TrnAct.AddNewlyCreatedDBObject(Lay0, True)
                RowPrc = PrcGrd.Rows.Add
                PrcGrd.Rows.Item(RowPrc).Tag = Lay0.ObjectId
            Else
                Lay0 = CType(LayTbl(LayNam).GetObject(OpenMode.ForWrite, False), LayerTableRecord)
                RowPrc = FindRecord(Lay0.ObjectId)
            End If
            Lay0.IsOff = MyRow("LayOff")
            ' The current layer is never frozen, so the pasted freeze flag is ignored for it.
            If Lay0.ObjectId <> DatBas.Clayer Then Lay0.IsFrozen = MyRow("LayFrz")
            Lay0.IsLocked = MyRow("LayLok")
            Dim LayCol As String = MyRow("LayCol")
            ' A colour without a comma is an ACI index, such as "7". "r,g,b" text, such as
            ' "255,128,0", becomes a true colour. Any part outside the Short or Byte range throws
            ' an overflow during the conversion.
            If Not LayCol.Contains(",") Then
                Lay0.Color = Color.FromColorIndex(ColorMethod.ByAci, CType(LayCol, Short))
            Else
                Dim Rgb() As String = LayCol.Split(CType(",", Char))
                Lay0.Color = Color.FromRgb(CByte(CInt(Rgb(0))), CByte(CInt(Rgb(1))), CByte(CInt(Rgb(2))))
            End If
            Dim LayLtp As String = MyRow("LayLtp")
            ' Missing linetypes are loaded from ACAD.LIN, and any load failure is swallowed. If
            ' the linetype still doesn't exist, the layer falls back to Continuous.
            If Not LinTbl.Has(LayLtp) Then
                Try
                    LinTbl.Database.LoadLineTypeFile(LayLtp, "ACAD.LIN")
                Catch ex As System.Exception
                End Try
            End If
            If LinTbl.Has(LayLtp) Then
                Lay0.LinetypeObjectId = TrnAct.GetObject(LinTbl(LayLtp), OpenMode.ForRead).ObjectId
            Else
                Lay0.LinetypeObjectId = TrnAct.GetObject(LinTbl("Continuous"), OpenMode.ForRead).ObjectId
            End If
            Lay0.LineWeight = CType(MyRow("LayLwt"), LineWeight)
            Dim LayTrn As String = MyRow("LayTrn")
            ' LayTrn is a percentage, and "0" or non-numeric text leaves the layer's transparency
            ' unchanged. The result is alpha = 255*(100-pct)\100, so 40 gives 15300\100 = 153. A
            ' value above 100 gives a negative result, which the Byte conversion rejects with an
            ' OverflowException.
            If LayTrn <> "0" AndAlso IsNumeric(LayTrn) Then
                Dim IntTrn As Integer = CType(LayTrn, Integer)
                Dim ByeTrn As Byte = CType(255 * (100 - IntTrn) \ 100, Byte)
                Lay0.Transparency = New Transparency(ByeTrn)
            End If
            If PstEna Then Lay0.PlotStyleName = MyRow("LayPst")
            Lay0.IsPlottable = MyRow("LayPlt")
            Lay0.ViewportVisibilityDefault = MyRow("LayNvf")
            Lay0.Description = MyRow("LayDes")
            RowUpdate(RowPrc, Lay0, False)
            Lay0.Dispose()
        Next
        ' Sorting by name puts newly added rows in order, and clearing CurrentCell leaves no
        ' highlighted cell.
        PrcGrd.Sort(PrcGrd.Columns("LayNam"), ListSortDirection.Ascending)
        PrcGrd.CurrentCell = Nothing
        ' With StaScn set, GenerateUsageData refreshes the usage flags, and every grid row is
        ' redrawn with the usage flag set to True.
        If StaScn Then
            LayTbl.GenerateUsageData()
            For Each MyRow As DataGridViewRow In PrcGrd.Rows
                Dim ObjId As ObjectId = CType(PrcGrd.Rows.Item(MyRow.Index).Tag, ObjectId)
                Dim LayRec As LayerTableRecord = CType(TrnAct.GetObject(ObjId, OpenMode.ForRead), LayerTableRecord)
                RowUpdate(MyRow.Index, LayRec, True)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds a TableEmpty-shaped table from the given grid rows, whose Tags give the layers.
    ''' RowCol is untyped but must enumerate DataGridViewRow items, such as PrcGrd.SelectedRows.
    ''' </summary>
    Public Function TableRead(ByVal RowCol As Object) As DataTable
        Dim MyTable As DataTable = TableEmpty()
        For Each MyRow As DataGridViewRow In RowCol
            Dim ObjId As ObjectId = CType(PrcGrd.Rows.Item(MyRow.Index).Tag, ObjectId)
            Dim LayRec As LayerTableRecord = CType(TrnAct.GetObject(ObjId, OpenMode.ForWrite), LayerTableRecord)
            Dim MyRecord As DataRow = MyTable.NewRow
            MyRecord("LaySta") = LayRec.IsUsed
            MyRecord("LayNam") = LayRec.Name
            MyRecord("LayOff") = LayRec.IsOff
            MyRecord("LayFrz") = LayRec.IsFrozen
            MyRecord("LayLok") = LayRec.IsLocked
            ' Colours are written as an ACI index or as "r,g,b", the two forms TablePost parses.
            ' Any other colour method leaves LayCol unset.
            If LayRec.Color.ColorMethod = ColorMethod.ByAci Then
                MyRecord("LayCol") = LayRec.Color.ColorIndex
            ElseIf LayRec.Color.ColorMethod = ColorMethod.ByColor Then
                MyRecord("LayCol") = LayRec.Color.Red & "," & LayRec.Color.Green & "," & LayRec.Color.Blue
            End If
            Dim LinTmp As LinetypeTableRecord = CType(TrnAct.GetObject(LayRec.LinetypeObjectId, OpenMode.ForRead), LinetypeTableRecord)
            MyRecord("LayLtp") = LinTmp.Name
            MyRecord("LayLwt") = LayRec.LineWeight
            ' This inverts TablePost's alpha formula, so alpha 153 gives 100 - 153/255*100 = 40. A
            ' transparency that is not set by alpha is reported as 0, which TablePost treats as
            ' "leave unchanged".
            Dim SngTrn As Short = 0
            If LayRec.Transparency.IsByAlpha Then
                SngTrn = CType(100 - LayRec.Transparency.Alpha / 255 * 100, Short)
            End If
            MyRecord("LayTrn") = SngTrn
            MyRecord("LayPst") = LayRec.PlotStyleName
            MyRecord("LayPlt") = LayRec.IsPlottable
            MyRecord("LayNvf") = LayRec.ViewportVisibilityDefault
            MyRecord("LayDes") = LayRec.Description
            MyTable.Rows.Add(MyRecord)
        Next
        Return MyTable
    End Function

    Private Sub TbrClk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrClk.Click
        MsgBox("Additional functionality is available on right click menus," & vbCrLf & "many functions require you to select items before initializing.", 64, Text)
    End Sub

    ''' <summary>
    ''' Makes the current grid row's layer the drawing's current layer. Before that it thaws,
    ''' unlocks and turns the layer on, so the layer can be current.
    ''' </summary>
    Private Sub TbrCur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCur.Click
        If PrcGrd.SelectedRows.Count = 1 Then
            ' The row is taken from CurrentCell, not from SelectedRows, so the two are assumed to
            ' point at the same row when exactly one is selected.
            Dim ObjId As ObjectId = CType(PrcGrd.Rows.Item(PrcGrd.CurrentCell.RowIndex).Tag, ObjectId)
            Dim LayRec As LayerTableRecord = CType(TrnAct.GetObject(ObjId, OpenMode.ForWrite), LayerTableRecord)
            If Not LayRec.IsDependent Then
                LayRec.IsFrozen = False
                LayRec.IsLocked = False
                LayRec.IsOff = False
                DatBas.Clayer = ObjId
                CurLay.Text = LayRec.Name
                RowUpdate(PrcGrd.CurrentCell.RowIndex, LayRec, False)
            Else
                MsgBox("Cannot Set Dependent Layer Current", vbExclamation, Text)
            End If
        Else
            MsgBox("Multiple Rows Selected", vbExclamation, Text)
        End If
    End Sub

    ''' <summary>
    ''' Clipboard format: the line "LayerTable", then the row count, then one line per column value,
    ''' row after row in TableEmpty column order. TbrPst_Click depends on this exact layout.
    ''' </summary>
    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        If PrcGrd.SelectedRows.Count > 0 Then
            Dim LayTbl As DataTable = TableRead(PrcGrd.SelectedRows)
            Dim StrBld As New StringBuilder
            StrBld.AppendLine("LayerTable")
            StrBld.AppendLine(LayTbl.Rows.Count)
            For Each MyRow As DataRow In LayTbl.Rows
                For IntCol As Integer = 0 To LayTbl.Columns.Count - 1
                    If LayTbl.Columns(IntCol).DataType Is GetType(Boolean) Then
                        ' CType(True, Integer) is -1 in VB, so Math.Abs makes booleans "1" or "0".
                        StrBld.AppendLine(Math.Abs(CType(MyRow.Item(IntCol), Integer)))
                    Else
                        StrBld.AppendLine(MyRow.Item(IntCol))
                    End If
                Next
            Next
            Dim StrDat As String = StrBld.ToString
            ' Drops the last two characters, the newline from the final AppendLine, so no empty
            ' trailing line is pasted.
            Clipboard.SetText(StrDat.Substring(0, StrDat.Length - 2))
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Layers Copied to Clipboard!", True)
        Else
            SelectionError()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected layers after confirmation, excluding layer 0 and xref layers, by
    ''' purging them at the aggressive level.
    ''' </summary>
    Private Sub TbrDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrDel.Click
        Dim RtnVal As Integer
        If PrcGrd.SelectedRows.Count > 0 Then
            DeSelectZeroOrXref()
            RtnVal = MsgBox("Are you sure you want to delete these (" & PrcGrd.SelectedRows.Count.ToString & ") layers?" & vbCrLf & vbCrLf & _
                            "Layer '0' and any xref layers have been automatically deselected." & vbCrLf & _
                            "This tool deletes all objects (in all blocks/layouts) that belong to" & vbCrLf & _
                            "the selected layers, then purges the layer(s)." & vbCrLf, vbYesNo, Text)
            If RtnVal = vbYes Then

                ' The ids are captured before purging, because grid rows are removed during the
                ' loop.
                Dim LayPrc As New List(Of ObjectId)
                For Each MyRow As DataGridViewRow In PrcGrd.SelectedRows
                    LayPrc.Add(CType(PrcGrd.Rows.Item(MyRow.Index).Tag, ObjectId))
                Next
                Dim LckCou As Boolean = False
                Dim IntCou As Integer = LayPrc.Count
                Do
                    Dim LayId As ObjectId = SupExtDatabase.ActDbs.LayerTableId
                    Dim LayTbl As LayerTable = CType(LayId.GetObject(OpenMode.ForWrite), LayerTable)
                    ' Purge returns the ids it could not remove. Every selected row whose id is
                    ' absent from that list is taken off the grid.
                    Dim LayHld As List(Of ObjectId) = SupExtLayer.Purge(LayTbl, SupExtDatabase.PurgeLevel.Aggressive, LayPrc)
                    For Each MyRow As DataGridViewRow In PrcGrd.SelectedRows
                        If Not LayHld.Contains(CType(PrcGrd.Rows.Item(MyRow.Index).Tag, ObjectId)) Then PrcGrd.Rows.Remove(MyRow)
                    Next
                    ' The loop retries with the survivors only while each pass shrinks the list.
                    ' For example, 5 layers leaving 3 and then 3 again stops with IntCou = 3.
                    ' Leaving 0 stops with nothing to report.
                    If LayHld.Count = 0 Then
                        IntCou = 0
                        LckCou = True
                    ElseIf LayHld.Count = IntCou Then
                        IntCou = LayHld.Count
                        LckCou = True
                    Else
                        IntCou = LayHld.Count
                        LayPrc = LayHld
                    End If
                Loop Until LckCou
                If IntCou > 0 Then
                    MsgBox("A total of (" & IntCou.ToString & ") layers could not be purged in this process" & vbCrLf & _
                           "and remain highlighted.  Running the Delete procedure" & vbCrLf & _
                           "again may remove additional layers.", 48, Text)
                Else
                    PrcGrd.CurrentCell = Nothing
                End If
            End If
        Else
            SelectionError()
        End If
    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub

    ''' <summary>
    ''' Creates a layer named "LayerN" with the lowest unused N starting at 1. For example, when
    ''' Layer1 and Layer2 exist, the new layer is Layer3. Names are compared in upper case, so
    ''' "LAYER1" also counts as taken.
    ''' </summary>
    Private Sub TbrNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrNew.Click
        Dim LayNew As String = ""
        Dim LayLst As New List(Of String)
        Using LayTbl As LayerTable = CType(DatBas.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
            Using SymTbl As SymbolTableEnumerator = LayTbl.GetEnumerator
                Do While SymTbl.MoveNext
                    Dim Lay0 As LayerTableRecord = CType(TrnAct.GetObject(CType(SymTbl.Current, ObjectId), OpenMode.ForRead), LayerTableRecord)
                    LayLst.Add(Lay0.Name.ToUpper)
                Loop
            End Using
        End Using
        Dim LayIdx As Integer = 1
        Do
            LayNew = "Layer" & LayIdx.ToString
            LayIdx += 1
        Loop Until Not LayLst.Contains(LayNew.ToUpper)
        PrcGrd.SuspendLayout()
        Using LayTbl As LayerTable = CType(DatBas.LayerTableId.GetObject(OpenMode.ForWrite), LayerTable)
            Dim Lay0 As New LayerTableRecord
            ' With exactly one row selected, that layer's record is cloned, so the new layer
            ' inherits its properties before it is renamed. Otherwise the layer starts with
            ' default settings and the Continuous linetype.
            If PrcGrd.SelectedRows.Count = 1 Then
                Dim ObjId As ObjectId = CType(PrcGrd.SelectedRows.Item(0).Tag, ObjectId)
                Lay0 = CType(CType(TrnAct.GetObject(ObjId, OpenMode.ForRead), LayerTableRecord).Clone, LayerTableRecord)
            Else
                Dim LinTbl As LinetypeTable = CType(DatBas.LinetypeTableId.GetObject(OpenMode.ForRead), LinetypeTable)
                Lay0.LinetypeObjectId = TrnAct.GetObject(LinTbl("Continuous"), OpenMode.ForRead).ObjectId
            End If
            Lay0.Name = LayNew
            LayTbl.Add(Lay0)
            TrnAct.AddNewlyCreatedDBObject(Lay0, True)
            Dim RowNew As Integer = PrcGrd.Rows.Add
            PrcGrd.Rows.Item(RowNew).Tag = Lay0.ObjectId
            RowUpdate(RowNew, Lay0, False)
            Lay0.Dispose()
            ' The row is forced visible even if a filter would hide it, and the name cell is
            ' focused for editing.
            PrcGrd.Rows.Item(RowNew).Visible = True
            PrcGrd.CurrentCell = PrcGrd.Rows.Item(RowNew).Cells("LayNam")
        End Using
        PrcGrd.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Builds an HTML report with a header, the drawing's full name, the date and time, and the
    ''' grid as HTML, then prints it. TbrPrv_Click builds the same text for preview.
    ''' </summary>
    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        Dim StrPrt As String = SupExtWebBrowser.WebHeader("Layer Report " & Now.ToString, PrcGrd.DefaultCellStyle.Font.Name, CType(PrcGrd.DefaultCellStyle.Font.Size, Integer))
        StrPrt &= "<b>" & SupExtEditor.FullName(SupExtEditor.ActEdt) & "</b><br>"
        StrPrt &= Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & "<br>"
        StrPrt &= "<br>"
        StrPrt &= SupExtDataGrid.GridToHtml(PrcGrd, "", 0, Nothing)
        StrPrt &= SupExtWebBrowser.WebFooter
        SupExtWebBrowser.WebPrint(StrPrt, Me)
    End Sub

    Private Sub TbrPrv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrv.Click
        Dim StrPrt As String = SupExtWebBrowser.WebHeader("Layer Report " & Now.ToString, PrcGrd.DefaultCellStyle.Font.Name, CType(PrcGrd.DefaultCellStyle.Font.Size, Integer))
        StrPrt &= "<b>" & SupExtEditor.FullName(SupExtEditor.ActEdt) & "</b><br>"
        StrPrt &= Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & "<br>"
        StrPrt &= "<br>"
        StrPrt &= SupExtDataGrid.GridToHtml(PrcGrd, "", 0, Nothing)
        StrPrt &= SupExtWebBrowser.WebFooter
        SupExtWebBrowser.WebPreview(StrPrt, Me)
    End Sub

    ''' <summary>
    ''' Parses the text written by TbrCpy_Click. Pasted layers of the same name as existing layers
    ''' overwrite those layers' properties.
    ''' </summary>
    Private Sub TbrPst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPst.Click
        If Clipboard.ContainsText Then
            Dim ClpTxt As String = Clipboard.GetText
            If ClpTxt.StartsWith("LayerTable") Then
                ' Line feeds are removed, and CType of the newline string to Char keeps only its
                ' first character, a carriage return. Splitting on it yields one element per line:
                ' index 0 is "LayerTable", index 1 is the row count, and values start at index 2.
                Dim RegIte() As String = ClpTxt.Replace(vbLf, "").Split(CType(Environment.NewLine, Char))
                Dim LayTbl As DataTable = TableEmpty()
                Dim RowCou As Integer = CType(RegIte(1), Integer)
                Dim RowIdx As Integer = 2
                ' Each row consumes Columns.Count values, so two rows of N columns read elements 2
                ' to 2N+1. Too few lines raise an IndexOutOfRangeException.
                For CurRow As Integer = 1 To RowCou
                    Dim MyRecord As DataRow = LayTbl.NewRow
                    For CurCol As Integer = 0 To LayTbl.Columns.Count - 1
                        If LayTbl.Columns(CurCol).DataType Is GetType(Boolean) Then
                            ' VB converts the numeric string "1" to True and "0" to False, which
                            ' matches the copy format.
                            MyRecord(CurCol) = CType(RegIte(RowIdx + CurCol), Boolean)
                        ElseIf LayTbl.Columns(CurCol).DataType Is GetType(Short) Then
                            MyRecord(CurCol) = CType(RegIte(RowIdx + CurCol), Short)
                        Else
                            MyRecord(CurCol) = RegIte(RowIdx + CurCol)
                        End If
                    Next
                    LayTbl.Rows.Add(MyRecord)
                    RowIdx += LayTbl.Columns.Count
                Next
                TablePost(LayTbl)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the replacement dialog modally, and Using disposes it after it closes.
    ''' </summary>
    Private Sub TbrRep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrRep.Click
        Using LayMng As New LayManagerRepl
            LayMng.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Builds a temporary grid of visible rows and columns and passes it to SendToTable.
    ''' </summary>
    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        CheckBuildBlocks()
        ' Keying by DisplayIndex gives the on-screen column order, which is unique per column.
        Dim ColLst As New SortedDictionary(Of Integer, String)
        For Each MyCol As DataGridViewColumn In PrcGrd.Columns
            If MyCol.Visible Then ColLst.Add(MyCol.DisplayIndex, MyCol.Name)
        Next
        Using TblDoc As New DataGridView
            TblDoc.RowHeadersVisible = False
            TblDoc.AllowUserToAddRows = False
            For Each DispInd As KeyValuePair(Of Integer, String) In ColLst
                Dim RegCol As DataGridViewColumn = PrcGrd.Columns.Item(DispInd.Value)
                Dim TxtCol As New DataGridViewTextBoxColumn
                TxtCol.Name = RegCol.Name
                TxtCol.HeaderText = RegCol.HeaderText
                TblDoc.Columns.Add(TxtCol)
            Next
            TblDoc.Rows.Add(PrcGrd.Rows.GetRowCount(DataGridViewElementStates.Visible))
            Dim VisRow As Integer = 0
            For Each MyRow As DataGridViewRow In PrcGrd.Rows
                If MyRow.Visible Then
                    Dim VisCel As Integer = 0
                    For Each ColInd As KeyValuePair(Of Integer, String) In ColLst
                        Dim DelNam As String = ColInd.Value
                        ' Each cell keeps the source cell's style.
                        TblDoc.Item(VisCel, VisRow).Style = MyRow.Cells(DelNam).Style
                        If PicLst.Contains(DelNam) Then
                            ' Picture columns become "<<LayTbl...>>" placeholders. The name is
                            ' built from characters 3 to 5 of the column name, such as "Off" from
                            ' "LayOff", plus the first three characters of the cell's Tag, which
                            ' must be a string of at least three characters.
                            Dim PicNam As String = "LayTbl" & DelNam.Substring(3, 3) & CType(MyRow.Cells.Item(DelNam).Tag, String).Substring(0, 3)
                            TblDoc.Item(VisCel, VisRow).Value = "<<" & PicNam & ">>"
                        ElseIf DelNam = "LaySwt" Then
                            TblDoc.Item(VisCel, VisRow).Value = "{\fWingdings;n}"
                        Else
                            TblDoc.Item(VisCel, VisRow).Value = MyRow.Cells(DelNam).FormattedValue
                        End If
                        VisCel += 1
                    Next
                    VisRow += 1
                End If
            Next
            ' The form title is switched to "Layer Report" only while SendToTable runs, then
            ' restored.
            Dim OldTxt As String = Text
            Text = "Layer Report"
            SupExtDataGrid.SendToTable(TblDoc)
            Text = OldTxt
        End Using
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub

    ''' <summary>
    ''' Removes every top-level filter that allows deletion, then rebuilds the tree view.
    ''' </summary>
    Private Sub FltDea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FltDea.Click
        Dim MyFltTre As LayerFilterTree = DatBas.LayerFilters
        Dim MyFltCol As LayerFilterCollection = MyFltTre.Root.NestedFilters
        ' Runs backwards so removals do not shift filters still to be visited. Starting at Count -
        ' 1 includes the last nested filter.
        For IntElt As Integer = MyFltCol.Count - 1 To 0 Step -1
            If MyFltCol.Item(IntElt).AllowDelete Then MyFltCol.Remove(MyFltCol.Item(IntElt))
        Next
        ' The changed tree is assigned back to LayerFilters so the drawing stores the change.
        DatBas.LayerFilters = MyFltTre
        FltTop.Nodes.Clear()
        FltTreeInit()
    End Sub

    ''' <summary>
    ''' Deletes the top-level filter whose name matches the selected tree node's text, compared
    ''' case-insensitively. Filters that forbid deletion are reported and kept.
    ''' </summary>
    Private Sub FltDei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FltDei.Click
        Dim FltNam As String = TreVue.SelectedNode.Text
        Dim MyFltTre As LayerFilterTree = DatBas.LayerFilters
        Dim MyFltCol As LayerFilterCollection = MyFltTre.Root.NestedFilters
        ' Only the first filter matching the selected node's text is handled.
        For IntElt As Integer = MyFltCol.Count - 1 To 0 Step -1
            If MyFltCol.Item(IntElt).Name = FltNam Then
                If MyFltCol.Item(IntElt).AllowDelete Then
                    MyFltCol.Remove(MyFltCol.Item(IntElt))
                    TreVue.SelectedNode.Remove()
                Else
                    MsgBox("Cannot remove [" & FltNam & "]", vbExclamation, Text)
                End If
                Exit For
            End If
        Next
        ' The tree is written back even when nothing matched.
        DatBas.LayerFilters = MyFltTre
    End Sub

End Class
