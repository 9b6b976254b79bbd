' Gives the layer manager form its toolbar actions and its layer-filter commands. These cover
' setting the current layer, copying and pasting layers through the clipboard, deleting, creating,
' reporting and exporting layers, and removing or exporting filters. Each grid row's Tag holds the
' ObjectId of its layer, and every handler goes through that Tag to reach the drawing via the
' shared TrnAct transaction and DatBas database. Copy and Paste share a line-based text format
' produced from TableRead rows and consumed into a TableEmpty table for TablePost. Filter export
' walks the filter tree recursively into the shared FltExt list before writing it to disk. Option
' Compare Text makes the VB = and <> string tests in this file case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports System.Text

Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

#Region " Data Table Functions "

    ''' <summary>
    ''' RowCol is late bound, so any collection of DataGridViewRow works. Each row's layer is found
    ''' through the Tag of the same-indexed row in PrcGrd, and its properties are copied into a row
    ''' of the TableEmpty schema.
    ''' </summary>
    Public Function TableRead(ByVal RowCol) As DataTable

        Dim TblNew As DataTable = TableEmpty()

        For Each RowCur As DataGridViewRow In RowCol

            Dim ObjCur As ObjectId = PrcGrd.Rows(RowCur.Index).Tag
            Dim LayRcd As LayerTableRecord = TrnAct.GetObject(ObjCur, OpenMode.ForWrite)
            Dim RowLay As DataRow = TblNew.NewRow()

            RowLay("LaySta") = LayRcd.IsUsed
            RowLay("LayNam") = LayRcd.Name
            RowLay("LayOff") = LayRcd.IsOff
            RowLay("LayFrz") = LayRcd.IsFrozen
            RowLay("LayLok") = LayRcd.IsLocked

            ' Only ACI and true colour are written: an ACI colour becomes its index, such as 7,
            ' and a true colour becomes "R,G,B", such as "255,128,0". Any other colour method
            ' leaves LayCol unset.
            If LayRcd.Color.ColorMethod = ColorMethod.ByAci Then
                RowLay("LayCol") = LayRcd.Color.ColorIndex
            ElseIf LayRcd.Color.ColorMethod = ColorMethod.ByColor Then
                RowLay("LayCol") = LayRcd.Color.Red & "," & LayRcd.Color.Green & "," & LayRcd.Color.Blue
            End If

            Dim LtpRcd As LinetypeTableRecord = TrnAct.GetObject(LayRcd.LinetypeObjectId, OpenMode.ForRead)
            RowLay("LayLtp") = LtpRcd.Name
            RowLay("LayLwt") = LayRcd.LineWeight

            ' Converts alpha (0–255, opaque at 255) to a transparency percentage. Alpha 255 gives
            ' 0, and alpha 127 gives 100 - 49.8 = 50.2, which CShort rounds to 50. Layers without
            ' an alpha value record 0.
            Dim LayTrn As Short = 0
            If LayRcd.Transparency.IsByAlpha = True Then
                LayTrn = CShort(100 - LayRcd.Transparency.Alpha / 255 * 100)
            End If
            RowLay("LayTrn") = LayTrn

            RowLay("LayPst") = LayRcd.PlotStyleName
            RowLay("LayPlt") = LayRcd.IsPlottable
            RowLay("LayNvf") = LayRcd.ViewportVisibilityDefault
            RowLay("LayDes") = LayRcd.Description

            TblNew.Rows.Add(RowLay)

        Next

        Return TblNew

    End Function

#End Region

#Region " ToolStrip Clicks "

    Private Sub TbrClk_Click(sender As Object, e As EventArgs)
        MsgBox("Additional functionality is available on right click menus," & vbNewLine &
               "many functions require you to select items before initializing." _
               , MsgBoxStyle.Information, Text)
    End Sub

    ''' <summary>
    ''' The check requires exactly one selected row, but the layer used is the one under the current
    ''' cell.
    ''' </summary>
    Private Sub TbrCur_Click(sender As Object, e As EventArgs)

        If PrcGrd.SelectedRows.Count = 1 Then

            Dim LayCur As ObjectId = PrcGrd.Rows(PrcGrd.CurrentCell.RowIndex).Tag
            Dim LayEnt As LayerTableRecord = TrnAct.GetObject(LayCur, OpenMode.ForWrite)

            ' Dependent layers belong to an xref, so they are refused. Otherwise the layer is
            ' thawed, unlocked and turned on before it becomes CLAYER, so the new current layer is
            ' usable.
            If LayEnt.IsDependent = False Then

                LayEnt.IsFrozen = False
                LayEnt.IsLocked = False
                LayEnt.IsOff = False

                DatBas.Clayer = LayCur

                CurLay.Text = LayEnt.Name
                RowUpdate(PrcGrd.CurrentCell.RowIndex, LayEnt, False)

            Else
                MsgBox("Cannot Set Dependent Layer Current", MsgBoxStyle.Exclamation, Text)
            End If

        Else
            MsgBox("Multiple Rows Selected", MsgBoxStyle.Exclamation, Text)
        End If

    End Sub

    ''' <summary>
    ''' Writes "LayerTable", then the row count, then one line per column per row in column order.
    ''' This is the layout that TbrPst_Click parses back.
    ''' </summary>
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs)

        If PrcGrd.SelectedRows.Count > 0 Then

            Dim TblCur As DataTable = TableRead(PrcGrd.SelectedRows)

            Dim BldTxt As New System.Text.StringBuilder()
            BldTxt.AppendLine("LayerTable")
            BldTxt.AppendLine(CStr(TblCur.Rows.Count))

            For Each RowCur As DataRow In TblCur.Rows
                For ColNum As Integer = 0 To TblCur.Columns.Count - 1
                    If TblCur.Columns(ColNum).DataType Is GetType(Boolean) Then
                        ' VB's CInt(True) is -1, so Math.Abs turns booleans into 1 or 0, which
                        ' CBool reads back on paste.
                        BldTxt.AppendLine(CStr(Math.Abs(CInt(RowCur(ColNum)))))
                    Else
                        BldTxt.AppendLine(CStr(RowCur(ColNum)))
                    End If
                Next
            Next

            Dim CpyStr As String = BldTxt.ToString
            ' Removes the two-character line break left by the final AppendLine, so the clipboard
            ' text does not end in an empty line.
            Windows.Forms.Clipboard.SetText(CpyStr.Substring(0, CpyStr.Length - 2))
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Layers Copied to Clipboard!", True)

        Else
            SelectionError()
        End If

    End Sub

    Private Sub TbrDel_Click(sender As Object, e As EventArgs)

        If PrcGrd.SelectedRows.Count > 0 Then

            ' Runs before the prompt so that the count shown in the dialog already excludes layer
            ' 0 and xref layers.
            DeSelectZeroOrXref()

            Dim QryYsn As MsgBoxResult = MsgBox("" &
                                                "Are you sure you want to delete these (" & PrcGrd.SelectedRows.Count.ToString & ") layers?" & vbNewLine & vbNewLine &
                                                "Layer '0' and any xref layers have been automatically deselected." & vbNewLine &
                                                "This tool deletes all objects (in all blocks/layouts) that belong to" & vbNewLine &
                                                "the selected layers, then purges the layer(s)." & vbNewLine _
                                                , MsgBoxStyle.YesNo, Text)

            If QryYsn = MsgBoxResult.Yes Then

                Dim LayLst As New List(Of ObjectId)

                For Each Row As DataGridViewRow In PrcGrd.SelectedRows
                    LayLst.Add(PrcGrd.Rows(Row.Index).Tag)
                Next

                Dim Loop2 As Boolean = False
                Dim TotNum As Integer = LayLst.Count

                ' The purge is repeated while it keeps making progress. The returned list holds
                ' the layers that are still unpurged, and grid rows not in it are removed. For
                ' example, with 5 layers, a first pass returning 2 retries with those 2. If the
                ' second pass again returns 2, the loop stops with TotNum 2 and a warning. An
                ' empty result sets TotNum to 0 and clears the current cell.
                Do
                    Dim LayTab As LayerTable = SupExtDatabase.ActDbs.LayerTableId.GetObject(OpenMode.ForWrite)
                    Dim PurLst As List(Of ObjectId) = SupExtLayer.Purge(LayTab, SupExtDatabase.PurgeLevel.Aggressive, LayLst)
                    For Each Row As DataGridViewRow In PrcGrd.SelectedRows
                        If PurLst.Contains(PrcGrd.Rows(Row.Index).Tag) = False Then
                            PrcGrd.Rows.Remove(Row)
                        End If
                    Next
                    If PurLst.Count = 0 Then
                        TotNum = 0
                        Loop2 = True
                    ElseIf PurLst.Count = TotNum Then
                        TotNum = PurLst.Count
                        Loop2 = True
                    Else
                        TotNum = PurLst.Count
                        LayLst = PurLst
                    End If
                Loop Until Loop2

                If TotNum > 0 Then
                    MsgBox("A total of (" & TotNum.ToString & ") layers could not be purged in this process" & vbNewLine &
                           "and remain highlighted.  Running the Delete procedure" & vbNewLine &
                           "again may remove additional layers." _
                           , MsgBoxStyle.Exclamation, Text)
                Else
                    PrcGrd.CurrentCell = Nothing
                End If

            End If

        Else
            SelectionError()
        End If

    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs)
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub

    ''' <summary>
    ''' Collects every existing layer name in upper case so the search for a free "LayerN" name
    ''' ignores case. With Layer1 and Layer2 present, the new name is Layer3.
    ''' </summary>
    Private Sub TbrNew_Click(sender As Object, e As EventArgs)

        Dim NewNam As String = ""
        Dim LayLst As New List(Of String)

        Using TabCur As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
            For Each DbsObj As ObjectId In TabCur
                Dim EntLay As LayerTableRecord = TrnAct.GetObject(DbsObj, OpenMode.ForRead)
                LayLst.Add(EntLay.Name.ToUpper)
            Next
        End Using

        Dim NewLay As Integer = 1
        Do
            NewNam = "Layer" & NewLay.ToString
            NewLay += 1
        Loop Until LayLst.Contains(NewNam.ToUpper) = False

        PrcGrd.SuspendLayout()
        Using TabCur As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForWrite)

            Dim EntLay As New LayerTableRecord

            ' With exactly one row selected, the new layer is a clone of that layer's properties.
            ' Otherwise it is a default record with the Continuous linetype.
            If PrcGrd.SelectedRows.Count = 1 Then
                Dim SelLay As ObjectId = PrcGrd.SelectedRows(0).Tag
                EntLay = CType(TrnAct.GetObject(SelLay, OpenMode.ForRead).Clone, LayerTableRecord)
            Else
                Dim TabLin As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
                EntLay.LinetypeObjectId = TrnAct.GetObject(TabLin.Item("Continuous"), OpenMode.ForRead).ObjectId
            End If

            EntLay.Name = NewNam

            ' The record must be added to the table and registered with the transaction before its
            ' ObjectId is valid for the grid Tag that other handlers depend on.
            TabCur.Add(EntLay)
            TrnAct.AddNewlyCreatedDBObject(EntLay, True)

            Dim RowIdx As Integer = PrcGrd.Rows.Add()
            PrcGrd.Rows(RowIdx).Tag = EntLay.ObjectId
            RowUpdate(RowIdx, EntLay, False)

            EntLay.Dispose()
            PrcGrd.Rows(RowIdx).Visible = True
            PrcGrd.CurrentCell = PrcGrd.Rows(RowIdx).Cells("LayNam")

        End Using
        PrcGrd.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Builds the same HTML report as TbrPrv_Click (header, drawing name, date and time, then the
    ''' grid) but sends it to print instead of preview.
    ''' </summary>
    Private Sub TbrPrt_Click(sender As Object, e As EventArgs)

        Dim TxtHtm As String = SupExtWebBrowser.WebHeader("Layer Report " & Now.ToString, PrcGrd.DefaultCellStyle.Font.Name, CInt(PrcGrd.DefaultCellStyle.Font.Size))
        TxtHtm &= "<b>" & SupExtEditor.FullName(SupExtEditor.ActEdt) & "</b><br>"
        TxtHtm &= Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & "<br>"
        TxtHtm &= "<br>"
        TxtHtm &= SupExtDataGrid.GridToHtml(PrcGrd, "", 0, Nothing)
        TxtHtm &= SupExtWebBrowser.WebFooter()

        SupExtWebBrowser.WebPrint(TxtHtm, Me)

    End Sub

    Private Sub TbrPrv_Click(sender As Object, e As EventArgs)

        Dim TxtHtm As String = SupExtWebBrowser.WebHeader("Layer Report " & Now.ToString, PrcGrd.DefaultCellStyle.Font.Name, CInt(PrcGrd.DefaultCellStyle.Font.Size))
        TxtHtm &= "<b>" & SupExtEditor.FullName(SupExtEditor.ActEdt) & "</b><br>"
        TxtHtm &= Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & "<br>"
        TxtHtm &= "<br>"
        TxtHtm &= SupExtDataGrid.GridToHtml(PrcGrd, "", 0, Nothing)
        TxtHtm &= SupExtWebBrowser.WebFooter()

        SupExtWebBrowser.WebPreview(TxtHtm, Me)

    End Sub

    Private Sub TbrPst_Click(sender As Object, e As EventArgs)

        If Clipboard.ContainsText Then

            Dim ClpStr As String = Clipboard.GetText

            If ClpStr.StartsWith("LayerTable") Then

                ' The LF characters are stripped and the text is split on CR, the first character
                ' of Environment.NewLine, which leaves one entry per line. Entry 0 is the
                ' "LayerTable" marker and entry 1 is the row count.
                Dim ClpSpl As String() = ClpStr.Replace(vbLf, "").Split(CChar(Environment.NewLine))
                Dim TblCur As DataTable = TableEmpty()

                Dim RowTot As Integer = CInt(ClpSpl(1))
                Dim RowPos As Integer = 2

                ' Values are positional, so each row takes Columns.Count consecutive entries. With
                ' C columns, row 1 reads entries 2 to C+1 and row 2 starts at C+2. The clipboard
                ' order must match the TableEmpty column order.
                For RowNum As Integer = 1 To RowTot

                    Dim RowLay As DataRow = TblCur.NewRow

                    For ColNum As Integer = 0 To TblCur.Columns.Count - 1

                        If TblCur.Columns(ColNum).DataType Is GetType(Boolean) Then
                            RowLay(ColNum) = CBool(ClpSpl(RowPos + ColNum))

                        ElseIf TblCur.Columns(ColNum).DataType Is GetType(Short) Then
                            RowLay(ColNum) = CShort(ClpSpl(RowPos + ColNum))

                        Else
                            RowLay(ColNum) = ClpSpl(RowPos + ColNum)

                        End If

                    Next

                    TblCur.Rows.Add(RowLay)
                    RowPos += TblCur.Columns.Count

                Next

                TablePost(TblCur)

            End If

        End If

    End Sub

    Private Sub TbrRep_Click(sender As Object, e As EventArgs)
        Using FrmDlg As New LayManagerRepl
            FrmDlg.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Copies only the visible columns and rows into a temporary grid for SendToTable. The
    ''' SortedDictionary is keyed on DisplayIndex, so columns come out in their on-screen order
    ''' rather than their declaration order.
    ''' </summary>
    Private Sub TbrTbl_Click(sender As Object, e As EventArgs)

        CheckBuildBlocks()

        Dim SrtLst As New SortedDictionary(Of Integer, String)
        For Each ColCur As DataGridViewColumn In PrcGrd.Columns
            If ColCur.Visible = True Then
                SrtLst.Add(ColCur.DisplayIndex, ColCur.Name)
            End If
        Next

        Using RepGrd As New DataGridView

            RepGrd.RowHeadersVisible = False
            RepGrd.AllowUserToAddRows = False

            For Each SrtCur As KeyValuePair(Of Integer, String) In SrtLst

                Dim GrdCol As DataGridViewColumn = PrcGrd.Columns(SrtCur.Value)
                Dim TxtCol As New DataGridViewTextBoxColumn
                TxtCol.Name = GrdCol.Name
                TxtCol.HeaderText = GrdCol.HeaderText
                RepGrd.Columns.Add(TxtCol)

            Next

            ' Pre-creates one row per visible source row. RowNow then fills them in order,
            ' skipping hidden rows.
            RepGrd.Rows.Add(PrcGrd.Rows.GetRowCount(DataGridViewElementStates.Visible))

            Dim RowNow As Integer = 0

            For Each RowCur As DataGridViewRow In PrcGrd.Rows
                If RowCur.Visible = True Then

                    Dim ColNow As Integer = 0

                    For Each ColCur As KeyValuePair(Of Integer, String) In SrtLst

                        Dim ColNam As String = ColCur.Value
                        RepGrd.Item(ColNow, RowNow).Style = RowCur.Cells(ColNam).Style

                        ' Picture columns become text placeholders built from characters 3–5 of
                        ' the column name and the first three characters of the cell Tag. Column
                        ' "LayFrz" with a Tag beginning "Abc" gives "<<LayTblFrzAbc>>". A Tag
                        ' shorter than three characters would make Substring throw.
                        If PicLst.Contains(ColNam) Then
                            Dim ColCmp As String = "LayTbl" & ColNam.Substring(3, 3) & CStr(RowCur.Cells(ColNam).Tag).Substring(0, 3)
                            RepGrd.Item(ColNow, RowNow).Value = "<<" & ColCmp & ">>"
                        ElseIf ColNam = "LaySwt" Then
                            RepGrd.Item(ColNow, RowNow).Value = "{\fWingdings;n}"
                        Else
                            RepGrd.Item(ColNow, RowNow).Value = RowCur.Cells(ColNam).FormattedValue
                        End If

                        ColNow += 1
                    Next

                    RowNow += 1
                End If
            Next

            ' The caption is set to "Layer Report" only while SendToTable runs, and then restored.
            Dim OldCaption As String = Me.Text
            Text = "Layer Report"
            SupExtDataGrid.SendToTable(RepGrd)
            Text = OldCaption

        End Using

    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs)
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub

#End Region

#Region " Filters "

    Private Sub FltDea_Click(sender As Object, e As EventArgs)

        Dim DataBas As Autodesk.AutoCAD.LayerManager.LayerFilterTree = DatBas.LayerFilters
        Dim CollSub As LayerFilterCollection = DataBas.Root.NestedFilters

        ' Walks backwards so removals do not shift indexes not yet visited. Every nested filter,
        ' the last one included, is visited.
        For CurVal As Integer = CollSub.Count - 1 To 0 Step -1
            If CollSub(CurVal).AllowDelete Then
                CollSub.Remove(CollSub(CurVal))
            End If
        Next

        ' The LayerFilters property must be assigned back for the removals to reach the drawing.
        ' The tree view is then rebuilt from the updated filters.
        DatBas.LayerFilters = DataBas
        FltTop.Nodes.Clear()
        FltTreeInit()

    End Sub

    ''' <summary>
    ''' Looks only at top-level filters. The selected node's text is compared to each filter name
    ''' without regard to case, and only the first match is handled.
    ''' </summary>
    Private Sub FltDei_Click(sender As Object, e As EventArgs) Handles FltDei.Click

        Dim CurFlt As String = TreVue.SelectedNode.Text
        Dim DbsFlt As LayerFilterTree = DatBas.LayerFilters
        Dim ColSub As LayerFilterCollection = DbsFlt.Root.NestedFilters

        For CurNum As Integer = ColSub.Count - 1 To 0 Step -1
            If ColSub(CurNum).Name = CurFlt Then
                If ColSub(CurNum).AllowDelete Then
                    ColSub.Remove(ColSub(CurNum))
                    TreVue.SelectedNode.Remove()
                Else
                    MsgBox("Cannot remove [" & CurFlt & "]", MsgBoxStyle.Exclamation, Text)
                End If
                Exit For
            End If
        Next

        ' Writing the tree back commits the removal. This also runs when nothing matched or
        ' deletion was refused.
        DatBas.LayerFilters = DbsFlt

    End Sub

    Private Sub FltExp_Click(sender As Object, e As EventArgs) Handles FltExp.Click

        Using DlgLfe As New SaveFileDialog

            DlgLfe.Filter = "Layer Filter Export (*.lfe)|*.lfe"
            DlgLfe.Title = "Layer Filter File"
            ' Overwrite prompting is off and the writer does not append, so an existing file is
            ' replaced without asking.
            DlgLfe.OverwritePrompt = False

            If DlgLfe.ShowDialog() = DialogResult.OK Then

                ' FltExt is shared state that FilterExtractSub appends to, so it is cleared before
                ' each export. Its line count is the reported total.
                FltExt.Clear()
                Dim ColRoot As LayerFilterCollection = AcApp.DocumentManager.MdiActiveDocument.Database.LayerFilters.Root.NestedFilters
                FilterExtractSub("", ColRoot)

                Using WrtLfe As New IO.StreamWriter(DlgLfe.FileName, False, System.Text.Encoding.Default)
                    For Each LnsCur As String In FltExt
                        WrtLfe.WriteLine(LnsCur)
                    Next
                    WrtLfe.Close()
                End Using

                AcApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage("DS> Total of (" & FltExt.Count.ToString & ") Filters Exported")

            End If

        End Using

    End Sub

    ''' <summary>
    ''' Writes one line per filter as path + name + "&lt;Type&gt;¦" + payload. The payload is the
    ''' filter expression for a LayerFilter, and the comma-joined layer names for a LayerGroup.
    ''' Children are prefixed with the parent path. A group "A" holding filter "B" yields
    ''' "A&lt;LayerGroup&gt;¦L1,L2" and "A&lt;LayerGroup&gt;\B&lt;LayerFilter&gt;¦expr".
    ''' </summary>
    Private Sub FilterExtractSub(ByVal FltLev As String, ByVal FltCol As LayerFilterCollection)

        For Each FltLin As Autodesk.AutoCAD.LayerManager.LayerFilter In FltCol

            ' The "XREF" filter is skipped together with everything nested under it, because the
            ' recursion sits inside this test.
            If FltLin.Name.ToUpper <> "XREF" Then

                ' Matching on the exact runtime type name means filters of any other type write no
                ' line of their own, though their children are still visited.
                If FltLin.GetType.Name = "LayerFilter" Then
                    FltExt.Add(FltLev & FltLin.Name & "<LayerFilter>¦" & FltLin.FilterExpression)
                ElseIf FltLin.GetType.Name = "LayerGroup" Then
                    Dim TypGrp As LayerGroup = CType(FltLin, LayerGroup)
                    Dim GrpLst As New List(Of String)
                    Dim DbsAct As Database = AcApp.DocumentManager.MdiActiveDocument.Database
                    ' Uses its own transaction on the active document to turn group member ids
                    ' into names. Nothing is changed, so it ends without a commit.
                    Using TrnAct As Transaction = DbsAct.TransactionManager.StartTransaction
                        Dim TabLay As LayerTable = DbsAct.LayerTableId.GetObject(OpenMode.ForWrite)
                        For Each Layerid As ObjectId In TypGrp.LayerIds
                            Dim EntLay As LayerTableRecord = TrnAct.GetObject(Layerid, OpenMode.ForRead)
                            GrpLst.Add(EntLay.Name)
                        Next
                    End Using
                    FltExt.Add(FltLev & FltLin.Name & "<LayerGroup>¦" & Join(GrpLst.ToArray, ","))
                End If

                If FltLin.NestedFilters.Count > 0 Then
                    FilterExtractSub(FltLev & FltLin.Name & "<" & FltLin.GetType.Name & ">\", FltLin.NestedFilters)
                End If

            End If

        Next

    End Sub

#End Region

End Class
