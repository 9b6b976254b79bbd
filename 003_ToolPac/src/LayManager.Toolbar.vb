' Implements the layer manager's toolbar and filter-menu actions against the active drawing, with
' each grid row of PrcGrd carrying its layer's ObjectId in its Tag. TableRead turns selected rows
' into a DataTable whose column order defines the clipboard text that TbrCpy writes and TbrPst
' parses back. Layer edits go through the shared TrnAct transaction and DatBas database, while
' report, table and document exports work from the grid's visible contents. Filter export fills
' the shared FltExt list through the recursive FilterExtractSub, so FltExt is cleared first.
' Option Compare Text makes every string = and <> here case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.AutoCAD.Colors
Imports System.Text
Imports System.IO

Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one DataTable row per grid row in RowCol by opening the layer named by that row's Tag
    ''' ObjectId and copying its properties into the columns TableEmpty defines.
    ''' </summary>
    Public Function TableRead(ByVal RowCol As Object) As DataTable
        Dim ObjIdt As ObjectId
        Dim LayTbl As DataTable = TableEmpty()
        Dim LayRcd As LayerTableRecord
        Dim LayTpr As LinetypeTableRecord
        Dim LayRow As DataRow
        Dim DgvRow As DataGridViewRow
        Dim TrnLvl As Short
        For Each DgvRow In RowCol
            ObjIdt = CType(PrcGrd.Rows(DgvRow.Index).Tag, ObjectId)
            LayRcd = CType(TrnAct.GetObject(ObjIdt, OpenMode.ForWrite), LayerTableRecord)
            LayRow = LayTbl.NewRow
            LayRow.Item("LaySta") = LayRcd.IsUsed
            LayRow.Item("LayNam") = LayRcd.Name
            LayRow.Item("LayOff") = LayRcd.IsOff
            LayRow.Item("LayFrz") = LayRcd.IsFrozen
            LayRow.Item("LayLok") = LayRcd.IsLocked
            ' Colour is stored as the ACI index for ByAci layers and as an "r,g,b" string for true
            ' colours; any other colour method leaves LayCol unset.
            If LayRcd.Color.ColorMethod = ColorMethod.ByAci Then
                LayRow.Item("LayCol") = LayRcd.Color.ColorIndex
            ElseIf LayRcd.Color.ColorMethod = ColorMethod.ByColor Then
                LayRow.Item("LayCol") = CStr(LayRcd.Color.Red) & "," & CStr(LayRcd.Color.Green) & "," & CStr(LayRcd.Color.Blue)
            End If
            LayTpr = CType(TrnAct.GetObject(LayRcd.LinetypeObjectId, OpenMode.ForRead), LinetypeTableRecord)
            LayRow.Item("LayLtp") = LayTpr.Name
            LayRow.Item("LayLwt") = LayRcd.LineWeight
            ' Converts alpha (0..255, opaque at 255) to a transparency percentage: alpha 255 gives
            ' 0, alpha 0 gives 100, alpha 128 gives 100 - 50.2 = 49.8, which CShort rounds to 50.
            ' Layers without a ByAlpha transparency report 0.
            TrnLvl = 0
            If LayRcd.Transparency.IsByAlpha Then
                TrnLvl = CShort(100 - LayRcd.Transparency.Alpha / 255 * 100)
            End If
            LayRow.Item("LayTrn") = TrnLvl
            LayRow.Item("LayPst") = LayRcd.PlotStyleName
            LayRow.Item("LayPlt") = LayRcd.IsPlottable
            LayRow.Item("LayNvf") = LayRcd.ViewportVisibilityDefault
            LayRow.Item("LayDes") = LayRcd.Description
            LayTbl.Rows.Add(LayRow)
        Next DgvRow
        TableRead = LayTbl
    End Function

    Private Sub TbrClk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrClk.Click
        MsgBox("Additional functionality is available on right click menus," & vbCrLf &
               "many functions require you to select items before initializing.", MsgBoxStyle.Information, Text)
    End Sub

    ''' <summary>
    ''' Thaws, unlocks and turns on the layer before making it current, then refreshes its grid row.
    ''' The layer comes from the current cell's row, and any selection count other than one is
    ''' rejected.
    ''' </summary>
    Private Sub TbrCur_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCur.Click
        Dim ObjIdt As ObjectId
        Dim LayRcd As LayerTableRecord
        If PrcGrd.SelectedRows.Count = 1 Then
            ObjIdt = CType(PrcGrd.Rows(PrcGrd.CurrentCell.RowIndex).Tag, ObjectId)
            LayRcd = CType(TrnAct.GetObject(ObjIdt, OpenMode.ForWrite), LayerTableRecord)
            If Not LayRcd.IsDependent Then
                LayRcd.IsFrozen = False
                LayRcd.IsLocked = False
                LayRcd.IsOff = False
                DatBas.Clayer = ObjIdt
                CurLay.Text = LayRcd.Name
                RowUpdate(PrcGrd.CurrentCell.RowIndex, LayRcd, False)
            Else
                MsgBox("Cannot Set Dependent Layer Current", MsgBoxStyle.Exclamation, Text)
            End If
        Else
            MsgBox("Multiple Rows Selected", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    ''' <summary>
    ''' Clipboard format, one value per line: "LayerTable", the layer count, then every column of
    ''' each layer in DataTable column order. TbrPst relies on exactly this layout.
    ''' </summary>
    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        Dim LayTbl As DataTable
        Dim LayRow As DataRow
        Dim StrBld As System.Text.StringBuilder
        Dim ClpStr As String
        Dim ClmLoc As Integer
        If PrcGrd.SelectedRows.Count > 0 Then
            LayTbl = TableRead(PrcGrd.SelectedRows)
            StrBld = New StringBuilder
            StrBld.AppendLine("LayerTable")
            StrBld.AppendLine(CStr(LayTbl.Rows.Count))
            For Each LayRow In LayTbl.Rows
                For ClmLoc = 0 To LayTbl.Columns.Count - 1
                    If LayTbl.Columns(ClmLoc).DataType Is GetType(Boolean) Then
                        ' CInt(True) is -1 in VB, so Math.Abs writes booleans as 1 or 0, which
                        ' CBool reads back when pasting.
                        StrBld.AppendLine(CStr(Math.Abs(CInt(LayRow.Item(ClmLoc)))))
                    Else
                        StrBld.AppendLine(CStr(LayRow.Item(ClmLoc)))
                    End If
                Next ClmLoc
            Next LayRow
            ClpStr = StrBld.ToString
            ' Drops the final CRLF that the last AppendLine added, so pasting doesn't see an empty
            ' trailing value.
            Clipboard.SetText(ClpStr.Substring(0, ClpStr.Length - 2))
            Call EchoString(ActEdt(), "DS> Selected Layers Copied to Clipboard!", True)
        Else
            Call SelectionError()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected layers by purging them repeatedly, removing grid rows for layers no
    ''' longer in the list Purge returns, and reports any that remain.
    ''' </summary>
    Private Sub TbrDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrDel.Click
        Dim UsrInp As MsgBoxResult
        Dim MsgStr As String
        Dim LayBgn As Integer
        Dim StpLop As Boolean
        Dim LayLst As List(Of ObjectId)
        Dim DgvRow As DataGridViewRow
        Dim LytTbl As LayerTable
        Dim DltRemain As List(Of ObjectId)
        Dim DltRow As DataGridViewRow
        If PrcGrd.SelectedRows.Count > 0 Then
            DeSelectZeroOrXref()
            MsgStr = ""
            MsgStr += "Are you sure you want to delete these (" & PrcGrd.SelectedRows.Count.ToString & ") layers?" & vbCrLf & vbCrLf
            MsgStr += "Layer '0' and any xref layers have been automatically deselected." & vbCrLf
            MsgStr += "This tool deletes all objects (in all blocks/layouts) that belong to" & vbCrLf
            MsgStr += "the selected layers, then purges the layer(s)." & vbCrLf
            UsrInp = MsgBox(MsgStr, MsgBoxStyle.YesNo, Text)
            If UsrInp = MsgBoxResult.Yes Then
                LayLst = New List(Of ObjectId)
                For Each DgvRow In PrcGrd.SelectedRows
                    LayLst.Add(CType(PrcGrd.Rows(DgvRow.Index).Tag, ObjectId))
                Next DgvRow
                StpLop = False
                LayBgn = LayLst.Count
                ' Repeats while each pass removes some but not all layers. Example: 5 layers, pass
                ' one leaves 2, pass two still leaves 2, so the loop stops with LayBgn = 2 and the
                ' warning reports two layers.
                Do
                    LytTbl = CType(ActDbs().LayerTableId.GetObject(OpenMode.ForWrite), LayerTable)
                    DltRemain = Purge(LytTbl, PurgeLevel.Aggressive, LayLst)
                    ' A grid row is removed only when its ObjectId is absent from the returned
                    ' list, so layers that couldn't be purged stay selected.
                    For Each DltRow In PrcGrd.SelectedRows
                        If DltRemain.Contains(CType(PrcGrd.Rows(DltRow.Index).Tag, ObjectId)) = False Then
                            PrcGrd.Rows.Remove(DltRow)
                        End If
                    Next DltRow
                    If DltRemain.Count = 0 Then
                        LayBgn = 0
                        StpLop = True
                    ElseIf DltRemain.Count = LayBgn Then
                        LayBgn = DltRemain.Count
                        StpLop = True
                    Else
                        LayBgn = DltRemain.Count
                        LayLst = DltRemain
                    End If
                Loop Until StpLop
                If LayBgn > 0 Then
                    MsgBox("A total of (" & LayBgn.ToString & ") layers could not be purged in this process" & vbCrLf &
                           "and remain highlighted.  Running the Delete procedure" & vbCrLf &
                           "again may remove additional layers.", MsgBoxStyle.Exclamation, Text)
                Else
                    PrcGrd.CurrentCell = Nothing
                End If
            End If
        Else
            Call SelectionError()
        End If
    End Sub

    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        Call SendToExcel(PrcGrd, False)
    End Sub

    ''' <summary>
    ''' Creates a layer named with the lowest free "LayerN", copying the selected layer's properties
    ''' when exactly one row is selected, and adds and selects a grid row for it.
    ''' </summary>
    Private Sub TbrNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrNew.Click
        Dim NewNam As String = ""
        Dim BldLst As List(Of String)
        BldLst = New List(Of String)
        Using LayTbl As LayerTable = CType(DatBas.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
            For Each LayObj As ObjectId In LayTbl
                Dim LayRcd As LayerTableRecord
                LayRcd = CType(TrnAct.GetObject(LayObj, OpenMode.ForRead), LayerTableRecord)
                ' List.Contains ignores Option Compare Text, so names are upper-cased here and in
                ' the loop test to compare case-insensitively.
                BldLst.Add(LayRcd.Name.ToUpper)
            Next LayObj
        End Using
        Dim SupLop As Integer = 1
        ' Counts up from 1: if Layer1 and Layer2 exist, the loop ends with NewNam = "Layer3".
        Do
            NewNam = "Layer" & SupLop.ToString
            SupLop += 1
        Loop Until BldLst.Contains(NewNam.ToUpper) = False
        PrcGrd.SuspendLayout()
        Using LayTbl As LayerTable = CType(DatBas.LayerTableId.GetObject(OpenMode.ForWrite), LayerTable)
            Dim NewRcd As LayerTableRecord
            NewRcd = New LayerTableRecord
            If PrcGrd.SelectedRows.Count = 1 Then
                Dim ExsObj As ObjectId
                Dim ExsRcd As LayerTableRecord
                ExsObj = CType(PrcGrd.SelectedRows.Item(0).Tag, ObjectId)
                ExsRcd = CType(TrnAct.GetObject(ExsObj, OpenMode.ForRead), LayerTableRecord)
                ' The clone brings all of the source layer's properties; its name is overwritten
                ' just after so it doesn't collide.
                NewRcd = CType(ExsRcd.Clone, LayerTableRecord)
            Else
                Dim LytTbl As LinetypeTable = CType(DatBas.LinetypeTableId.GetObject(OpenMode.ForRead), LinetypeTable)
                ' Without a selected template, the new layer gets the Continuous linetype
                ' explicitly.
                NewRcd.LinetypeObjectId = TrnAct.GetObject(LytTbl.Item("Continuous"), OpenMode.ForRead).ObjectId
            End If
            NewRcd.Name = NewNam
            ' The record must be in the layer table and registered with the transaction before its
            ' ObjectId is valid for the row Tag.
            LayTbl.Add(NewRcd)
            TrnAct.AddNewlyCreatedDBObject(NewRcd, True)
            Dim RowLoc As Integer
            RowLoc = PrcGrd.Rows.Add
            PrcGrd.Rows(RowLoc).Tag = NewRcd.ObjectId
            Call RowUpdate(RowLoc, NewRcd, False)
            NewRcd.Dispose()
            PrcGrd.Rows(RowLoc).Visible = True
            PrcGrd.CurrentCell = PrcGrd.Rows(RowLoc).Cells("LayNam")
        End Using
        PrcGrd.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Builds an HTML layer report (title, drawing name, date and time, then the grid) and sends it
    ''' to the printer; TbrPrv builds the same report for preview.
    ''' </summary>
    Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        Dim StrHed As String = "Layer Report "
        Dim WebBld As String = WebHeader(StrHed & Now.ToString, PrcGrd.DefaultCellStyle.Font.Name, CInt(PrcGrd.DefaultCellStyle.Font.Size))
        WebBld &= "<b>" & FullName(ActEdt()) & "</b><br>"
        WebBld &= Format$(Now(), "Long Date") & "  " & Format$(Now(), "Long Time") & "<br>"
        WebBld &= "<br>"
        WebBld &= GridToHtml(PrcGrd, "", 0, Nothing)
        WebBld &= WebFooter()
        Call WebPrint(WebBld, Me)
    End Sub

    Private Sub TbrPrv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrPrv.Click
        Dim StrHed As String = "Layer Report "
        Dim WebBld As String = WebHeader(StrHed & Now.ToString, PrcGrd.DefaultCellStyle.Font.Name, CInt(PrcGrd.DefaultCellStyle.Font.Size))
        WebBld &= "<b>" & FullName(ActEdt()) & "</b><br>"
        WebBld &= Format$(Now(), "Long Date") & "  " & Format$(Now(), "Long Time") & "<br>"
        WebBld &= "<br>"
        WebBld &= GridToHtml(PrcGrd, "", 0, Nothing)
        WebBld &= WebFooter()
        Call WebPreview(WebBld, Me)
    End Sub

    ''' <summary>
    ''' Rebuilds a DataTable from clipboard text in TbrCpy's format and passes it to TablePost; text
    ''' not starting with "LayerTable" is ignored.
    ''' </summary>
    Private Sub TbrPst_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ClpTxt As String
        Dim LayCnt As Integer
        Dim TxtSpt() As String
        Dim LayTbl As DataTable
        Dim LayLop As Integer
        Dim LayRow As DataRow
        Dim RowLoc As Integer
        Dim ClmLop As Integer
        If Clipboard.ContainsText Then
            ClpTxt = Clipboard.GetText
            If ClpTxt.StartsWith("LayerTable") Then
                ' Line feeds are removed and the text split on the first character of
                ' Environment.NewLine (CR), so each CRLF-separated value becomes one array entry.
                Dim RemNrl As String = ClpTxt.Replace(Chr(10), "")
                TxtSpt = RemNrl.Split(CChar(Environment.NewLine))
                LayTbl = TableEmpty()
                LayCnt = CInt(TxtSpt(1))
                ' Entries 0 and 1 hold the marker and count, so layer values start at index 2 and
                ' each layer uses Columns.Count entries; with 13 columns the second layer starts
                ' at index 15.
                RowLoc = 2
                For LayLop = 1 To LayCnt
                    LayRow = LayTbl.NewRow
                    For ClmLop = 0 To LayTbl.Columns.Count - 1
                        If LayTbl.Columns(ClmLop).DataType Is GetType(Boolean) Then
                            LayRow.Item(ClmLop) = CBool(TxtSpt(RowLoc + ClmLop))
                        ElseIf LayTbl.Columns(ClmLop).DataType Is GetType(Short) Then
                            LayRow.Item(ClmLop) = CShort(TxtSpt(RowLoc + ClmLop))
                        Else
                            LayRow.Item(ClmLop) = TxtSpt(RowLoc + ClmLop)
                        End If
                    Next ClmLop
                    LayTbl.Rows.Add(LayRow)
                    RowLoc += LayTbl.Columns.Count
                Next LayLop
                Call TablePost(LayTbl)
            End If
        End If
    End Sub

    Private Sub TbrRep_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim DiaLog As DialogResult
        ' Shows the replace dialog modally; the Using block disposes it once it closes.
        Using testDialog As New LayManagerRepl
            DiaLog = testDialog.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Copies the visible grid into a temporary text grid, in on-screen column order, and hands it
    ''' to SendToTable.
    ''' </summary>
    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        Call CheckBuildBlocks()
        ' Keyed by DisplayIndex, so iterating the sorted dictionary yields visible columns in the
        ' order the user sees them, not their collection order.
        Dim ColSrt As SortedDictionary(Of Integer, String) = New SortedDictionary(Of Integer, String)
        Dim DgvClm As System.Windows.Forms.DataGridViewColumn
        For Each DgvClm In PrcGrd.Columns
            If DgvClm.Visible Then
                ColSrt.Add(DgvClm.DisplayIndex, DgvClm.Name)
            End If
        Next DgvClm
        Using TmpGrd As DataGridView = New DataGridView
            TmpGrd.RowHeadersVisible = False
            TmpGrd.AllowUserToAddRows = False
            Dim ColAdd As DataGridViewTextBoxColumn
            Dim TmpClm As DataGridViewColumn
            Dim ColKvp As KeyValuePair(Of Integer, String)
            For Each ColKvp In ColSrt
                TmpClm = PrcGrd.Columns(ColKvp.Value)
                ColAdd = New DataGridViewTextBoxColumn
                ColAdd.Name = TmpClm.Name
                ColAdd.HeaderText = TmpClm.HeaderText
                TmpGrd.Columns.Add(ColAdd)
            Next ColKvp
            If PrcGrd.Rows.GetRowCount(DataGridViewElementStates.Visible) > 0 Then
                ' Pre-creates one row per visible source row; DgvSqr then walks these rows while
                ' hidden source rows are skipped.
                TmpGrd.Rows.Add(PrcGrd.Rows.GetRowCount(DataGridViewElementStates.Visible))
            End If
            Dim DgvRow As DataGridViewRow
            Dim DgvSqr As Integer
            DgvSqr = 0
            For Each DgvRow In PrcGrd.Rows
                If DgvRow.Visible Then
                    Dim SrtLop As Integer
                    Dim SrtKvp As KeyValuePair(Of Integer, String)
                    Dim SrtStr As String
                    SrtLop = 0
                    For Each SrtKvp In ColSrt
                        SrtStr = SrtKvp.Value
                        TmpGrd(SrtLop, DgvSqr).Style = DgvRow.Cells(SrtStr).Style
                        ' Picture columns become "<<name>>" placeholders built from "LayTbl",
                        ' characters 3 to 5 of the column name and the first three characters of
                        ' the cell Tag: column LayFrz with a Tag beginning "XYZ" gives
                        ' "<<LayTblFrzXYZ>>". The Tag needs at least three characters.
                        If PicLst.Contains(SrtStr) Then
                            Dim BlkNam As String
                            BlkNam = "LayTbl" & SrtStr.Substring(3, 3) & CStr(DgvRow.Cells(SrtStr).Tag).Substring(0, 3)
                            TmpGrd(SrtLop, DgvSqr).Value = "<<" & BlkNam & ">>"
                        ElseIf SrtStr = "LaySwt" Then
                            TmpGrd(SrtLop, DgvSqr).Value = "{\fWingdings;n}"
                        Else
                            ' FormattedValue takes the text as displayed rather than the raw cell
                            ' value.
                            TmpGrd(SrtLop, DgvSqr).Value = DgvRow.Cells(SrtStr).FormattedValue
                        End If
                        SrtLop += 1
                    Next SrtKvp
                    DgvSqr += 1
                End If
            Next DgvRow
            Dim OldTxt As String
            OldTxt = Text
            ' The form caption is swapped to "Layer Report" only for the duration of SendToTable
            ' and then restored.
            Text = "Layer Report"
            SendToTable(TmpGrd)
            Text = OldTxt
        End Using
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        Call SendToWord(PrcGrd, False)
    End Sub

    Private Sub FltDea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FltDea.Click
        ' Removes every top-level filter that allows deletion, assigns the tree back so the
        ' drawing keeps the change, then rebuilds the filter tree view.
        Dim FltTre As LayerFilterTree = DatBas.LayerFilters
        Dim NstCol As LayerFilterCollection = FltTre.Root.NestedFilters
        ' Walks backwards so removals don't shift the items still to visit. Starting at Count-1
        ' includes the last nested filter.
        For i As Integer = NstCol.Count - 1 To 0 Step -1
            If NstCol.Item(i).AllowDelete Then
                NstCol.Remove(NstCol.Item(i))
            End If
        Next
        DatBas.LayerFilters = FltTre
        FltTop.Nodes.Clear()
        FltTreeInit()
    End Sub

    ''' <summary>
    ''' Deletes the first top-level filter whose name matches the selected tree node
    ''' (case-insensitive under Option Compare Text); nested filters aren't searched. Undeletable
    ''' filters get a message instead.
    ''' </summary>
    Private Sub FltDei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FltDei.Click
        Dim DelFlt As String
        Dim NstCol As LayerFilterCollection
        DelFlt = TreVue.SelectedNode.Text
        Dim FltTre As LayerFilterTree = DatBas.LayerFilters
        NstCol = FltTre.Root.NestedFilters
        For i As Integer = NstCol.Count - 1 To 0 Step -1
            If NstCol.Item(i).Name = DelFlt Then
                If NstCol.Item(i).AllowDelete Then
                    NstCol.Remove(NstCol.Item(i))
                    TreVue.SelectedNode.Remove()
                Else
                    MsgBox("Cannot remove [" & DelFlt & "]", MsgBoxStyle.Exclamation, Text)
                End If
                Exit For
            End If
        Next
        ' The modified tree only takes effect in the drawing once it is assigned back to
        ' LayerFilters.
        DatBas.LayerFilters = FltTre
    End Sub

    ''' <summary>
    ''' Writes every exported filter line to the chosen .lfe file, replacing any existing contents
    ''' since append is False, and reports how many lines were written.
    ''' </summary>
    Private Sub FltExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FltExp.Click
        Using SvfDlg As New SaveFileDialog
            SvfDlg.Filter = "Layer Filter Export (*.lfe)|*.lfe"
            SvfDlg.Title = "Layer Filter File"
            SvfDlg.OverwritePrompt = False
            If SvfDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' FilterExtractSub only appends, so the list is emptied first to avoid carrying
                ' lines over from an earlier export.
                FltExt.Clear()
                Dim ActDws As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                Dim NstCol As LayerFilterCollection = ActDws.LayerFilters.Root.NestedFilters
                Call FilterExtractSub("", NstCol)
                ' Encoding.Default writes in the system's ANSI code page, so names outside that
                ' code page may not survive.
                Dim WrtFil As StreamWriter = New StreamWriter(SvfDlg.FileName, False, System.Text.Encoding.Default)
                Using WrtFil
                    For Each ItmLop As String In FltExt
                        WrtFil.WriteLine(ItmLop)
                    Next ItmLop
                    WrtFil.Close()
                End Using
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("DS> Total of (" & FltExt.Count.ToString & ") Filters Exported")
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Recursively flattens a filter collection into FltExt lines of the form path + name +
    ''' "&lt;Type&gt;¦" + data, where data is the filter expression for property filters or
    ''' comma-joined layer names for groups. A child of group G gets the path prefix
    ''' "G&lt;LayerGroup&gt;\".
    ''' </summary>
    Private Sub FilterExtractSub(ByVal FltLev As String, ByVal FltCol As LayerFilterCollection)
        For Each LayFlt As LayerFilter In FltCol
            ' Filters named XREF are skipped together with everything nested under them.
            If LayFlt.Name.ToUpper <> "XREF" Then
                ' Matches the exact runtime type name, so a filter of any other type adds no line
                ' of its own but its children are still visited.
                If LayFlt.GetType().Name = "LayerFilter" Then
                    FltExt.Add(FltLev & LayFlt.Name & "<LayerFilter>¦" & LayFlt.FilterExpression)
                ElseIf LayFlt.GetType.Name = "LayerGroup" Then
                    Dim CrrGrp As LayerGroup = CType(LayFlt, LayerGroup)
                    Dim LayLst As List(Of String) = New List(Of String)
                    Dim ActDws As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                    ' A separate transaction resolves the group's layer IDs to names; it is only
                    ' read from, so disposing it without Commit loses nothing.
                    Using CrrTrn As Transaction = ActDws.TransactionManager.StartTransaction()
                        Dim CrrLyt As LayerTable = CType(ActDws.LayerTableId.GetObject(OpenMode.ForWrite), LayerTable)
                        Dim TstOid As ObjectId
                        Dim TstRcd As LayerTableRecord
                        For Each TstOid In CrrGrp.LayerIds
                            TstRcd = CType(CrrTrn.GetObject(TstOid, OpenMode.ForRead), LayerTableRecord)
                            LayLst.Add(TstRcd.Name)
                        Next TstOid
                    End Using
                    FltExt.Add(FltLev & LayFlt.Name & "<LayerGroup>¦" & Join(LayLst.ToArray, ","))
                End If
                If LayFlt.NestedFilters.Count > 0 Then
                    Call FilterExtractSub(FltLev & LayFlt.Name & "<" & LayFlt.GetType().Name & ">\", LayFlt.NestedFilters)
                End If
            End If
        Next LayFlt
    End Sub
End Class
