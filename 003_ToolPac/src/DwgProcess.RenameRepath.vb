' Collects object names from each drawing in the process list so the user can pick a rename
' target, saves and loads the rename and repath grids as text files, and edits the list of replace
' records. RenSel_Click reads the drawings only while RenameDwgScn is False, fills one shared name
' list per object type, then offers the list that matches the type in column 0 of the current
' RenGrd row. The rename file is a row count followed by one "¦"-separated line per row, and the
' repath file is a row count followed by one line per cell. The replace handlers build ReplaceTemp
' from RepObjTyp and two grids, then append it to ReplaceData.
Imports Autodesk.AutoCAD.DatabaseServices
Imports OpenMode = Autodesk.AutoCAD.DatabaseServices.OpenMode
Imports System.IO
Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Supplies ObjTyp for each new replace record, and is reset to "*" after an add or a clear.
    ''' </summary>
    Friend WithEvents RepObjTyp As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' ReplaceDelete_Click uses its SelectedIndex directly as an index into ReplaceData, so its
    ''' items must stay in the same order as ReplaceData.
    ''' </summary>
    Friend WithEvents ReplacePrcLst As System.Windows.Forms.ListBox
    Friend WithEvents ReplaceFndGrd As System.Windows.Forms.DataGridView
    Friend WithEvents ReplaceRepGrd As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Saved and loaded one cell per line, so the column count must be the same when a file is
    ''' written and when it is read back.
    ''' </summary>
    Friend WithEvents RepathPrcGrd As System.Windows.Forms.DataGridView
#Region "Common variables"
#End Region
#Region "Rename Variables"
#End Region
#Region "Replace Variables"
    ''' <summary>
    ''' One shared record: its three fields are overwritten on every add just before it is appended
    ''' to ReplaceData.
    ''' </summary>
    Dim ReplaceTemp As RepRec
#End Region
#Region "Rename Procedures"
    Private Sub RenSel_Click(sender As Object, e As EventArgs)
        If Not (RenameDwgScn) AndAlso DwgLst.PrcLst.RowCount > 0 Then
            Cursor = Cursors.WaitCursor
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating Drawings", DwgLst.PrcLst.RowCount)
            For Rcd = 0 To DwgLst.PrcLst.Rows.Count - 1
                ' Column 0 of each process-list row holds the drawing path.
                DwgFil = CStr(DwgLst.PrcLst.Rows(Rcd).Cells(0).Value)
                ' An empty side database that is not tied to an open document; ReadDwgFile fills
                ' it, and disposal releases it when the row is done.
                Using TmpDat As New Database(False, False)
                    Using DwgTrn As Transaction = TmpDat.TransactionManager.StartTransaction
                        ' FileShare.ReadWrite lets the scan read drawings that are also open
                        ' elsewhere.
                        TmpDat.ReadDwgFile(DwgFil, FileShare.ReadWrite, False, Nothing)
                        Using BlkTbl As BlockTable = TmpDat.BlockTableId.GetObject(OpenMode.ForRead)
                            For Each BlkBtr In BlkTbl
                                Using BtrDat As BlockTableRecord = DwgTrn.GetObject(BlkBtr, OpenMode.ForRead)
                                    ' Names starting with "*" (model space, paper spaces,
                                    ' anonymous blocks) are skipped, and Contains keeps each name
                                    ' once across all drawings.
                                    If Not BtrDat.Name.StartsWith("*") AndAlso Not (RenameBlkLst.Contains(BtrDat.Name)) Then
                                        RenameBlkLst.Add(BtrDat.Name)
                                    End If
                                End Using
                            Next
                        End Using
                        Using DimTbl As DimStyleTable = TmpDat.DimStyleTableId.GetObject(OpenMode.ForRead)
                            For Each DimBtr In DimTbl
                                Using DimDat As DimStyleTableRecord = DwgTrn.GetObject(DimBtr, OpenMode.ForRead)
                                    If Not (RenameDimLst.Contains(DimDat.Name)) Then
                                        RenameDimLst.Add(DimDat.Name)
                                    End If
                                End Using
                            Next
                        End Using
                        Using DbDat As DBDictionary = CType(DwgTrn.GetObject(TmpDat.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
                            For Each Dat As DictionaryEntry In DbDat
                                Using GrpDat As Group = CType(DwgTrn.GetObject(Dat.Value, OpenMode.ForRead), Group)
                                    If Not (RenameGrpLst.Contains(GrpDat.Name)) Then
                                        RenameGrpLst.Add(GrpDat.Name)
                                    End If
                                End Using
                            Next
                        End Using
                        Using LayTbl As LayerTable = TmpDat.LayerTableId.GetObject(OpenMode.ForRead)
                            For Each LayBtr In LayTbl
                                Using LayDat As LayerTableRecord = CType(DwgTrn.GetObject(LayBtr, OpenMode.ForRead), LayerTableRecord)
                                    ' Layer "0" exists in every drawing, so it is never offered.
                                    If LayDat.Name <> "0" AndAlso Not (RenameLayLst.Contains(LayDat.Name)) Then
                                        RenameLayLst.Add(LayDat.Name)
                                    End If

                                End Using
                            Next
                        End Using
                        ' A second pass over the block table reaches layouts through the layout
                        ' block records; "Model" is excluded with a case-insensitive comparison.
                        Using BlkTbl As BlockTable = TmpDat.BlockTableId.GetObject(OpenMode.ForRead)
                            For Each BlkBtr In BlkTbl
                                Using BtrDat As BlockTableRecord = CType(DwgTrn.GetObject(BlkBtr, OpenMode.ForRead), BlockTableRecord)
                                    If BtrDat.IsLayout Then
                                        Using LayDat As Autodesk.AutoCAD.DatabaseServices.Layout = CType(DwgTrn.GetObject(BtrDat.LayoutId, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Layout)
                                            If LayDat.LayoutName.ToUpper <> "MODEL" AndAlso Not (RenameLyoLst.Contains(LayDat.LayoutName)) Then
                                                RenameLyoLst.Add(LayDat.LayoutName)
                                            End If
                                        End Using
                                    End If
                                End Using

                            Next
                        End Using
                        Using LtpTbl As LinetypeTable = TmpDat.LinetypeTableId.GetObject(OpenMode.ForRead)
                            For Each LtpBtr In LtpTbl
                                Using LtpDat As LinetypeTableRecord = CType(DwgTrn.GetObject(LtpBtr, OpenMode.ForRead), LinetypeTableRecord)
                                    ' Only BYBLOCK and BYLAYER are excluded; the ToUpper calls
                                    ' make the test case-insensitive.
                                    If LtpDat.Name.ToUpper <> "BYBLOCK" And LtpDat.Name.ToUpper <> "BYLAYER" AndAlso Not (RenameLtpLst.Contains(LtpDat.Name)) Then
                                        RenameLtpLst.Add(LtpDat.Name)
                                    End If
                                End Using
                            Next
                        End Using
                        Using TxtTbl As TextStyleTable = TmpDat.TextStyleTableId.GetObject(OpenMode.ForRead)
                            For Each TxtStl In TxtTbl
                                Using TxtDat As TextStyleTableRecord = CType(DwgTrn.GetObject(TxtStl, OpenMode.ForRead), TextStyleTableRecord)
                                    If Not (RenameTxtLst.Contains(TxtDat.Name)) Then
                                        RenameTxtLst.Add(TxtDat.Name)
                                    End If
                                End Using
                            Next
                        End Using
                        Using UcsTbl As UcsTable = TmpDat.UcsTableId.GetObject(OpenMode.ForRead)
                            For Each Ucs In UcsTbl
                                Using UcsDat As UcsTableRecord = CType(DwgTrn.GetObject(Ucs, OpenMode.ForRead), UcsTableRecord)
                                    If Not (RenameUcsLst.Contains(UcsDat.Name)) Then
                                        RenameUcsLst.Add(UcsDat.Name)
                                    End If
                                End Using
                            Next
                        End Using
                        Using VueTbl As ViewTable = TmpDat.ViewTableId.GetObject(OpenMode.ForRead)
                            For Each Vue In VueTbl
                                Using VueDat As ViewTableRecord = CType(DwgTrn.GetObject(Vue, OpenMode.ForRead), ViewTableRecord)
                                    If Not (RenameVueLst.Contains(VueDat.Name)) Then
                                        RenameVueLst.Add(VueDat.Name)
                                    End If
                                End Using
                            Next
                        End Using
                    End Using
                End Using
                ' Advanced once per drawing, matching the row count given to ProgressInit.
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            Cursor = Cursors.Default
            RenameDwgScn = True
        End If
        Dim RenNewNam As String
        Dim RenNam As String
        Dim RenObj As List(Of String) = Nothing
        ' Column 0 of the current RenGrd row holds the object type that selects which name list is
        ' offered.
        RenNam = CStr(RenGrd(0, RenGrd.CurrentRow.Index).Value)
        Select Case RenNam
            Case "Block"
                RenObj = RenameBlkLst
            Case "DimStyle"
                RenObj = RenameDimLst
            Case "Group"
                RenObj = RenameGrpLst
            Case "Layer"
                RenObj = RenameLayLst
            Case "Layout"
                RenObj = RenameLyoLst
            Case "Linetype"
                RenObj = RenameLtpLst
            Case "TextStyle"
                RenObj = RenameTxtLst
            Case "UCS"
                RenObj = RenameUcsLst
            Case "View"
                RenObj = RenameVueLst
        End Select
        If RenObj Is Nothing Then Exit Sub
        ' Sorts the shared list in place, so later picks and later scans add to an already sorted
        ' list.
        RenObj.Sort()
        RenNewNam = GenSelectMod.SelectItem("Select", SupExtStrings.ToDictionary(RenObj, ""), False)
        ' Column 1 is only written when SupExtStrings.IsValid accepts the returned choice, so
        ' otherwise the existing value stays.
        If SupExtStrings.IsValid(RenNewNam) Then
            RenGrd(1, RenGrd.CurrentRow.Index).Value = RenNewNam
        End If
    End Sub
    ''' <summary>
    ''' Reads the format RenSav_Click writes: first line a row count, then one line per row holding
    ''' three "¦"-separated fields for columns 0 to 2.
    ''' </summary>
    Private Sub RenLod_Click(sender As Object, e As EventArgs)
        Dim RenOpnDlg As New OpenFileDialog
        Dim Lyn() As String
        Dim Lst As String
        Dim Cnt, CntR, CntC As Int16
        RenOpnDlg.Filter = "Replace Data Ascii (*.rda)|*.rda"
        RenOpnDlg.Title = "Load Data File"
        If RenOpnDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Finally always closes file number 1, even when a line fails to parse; the exception
            ' then propagates to the caller.
            FileOpen(1, RenOpnDlg.FileName, Microsoft.VisualBasic.OpenMode.Input)
            Try
            Cnt = CShort(LineInput(1))
            RenGrd.Rows.Clear()
            ' For example, a count of 2 adds two rows at once and the loop fills rows 0 and 1; a
            ' count of 0 gives a loop from 0 To -1, which runs no iterations.
            If Cnt > 0 Then RenGrd.Rows.Add(Cnt)
            For CntR = 0 To CShort(Cnt - 1)
                Lst = LineInput(1)
                ' Each line needs at least three fields, because Lyn(2) is read unconditionally;
                ' extra fields are ignored.
                Lyn = Lst.Split("¦"c)
                For CntC = 0 To 2
                    RenGrd(CntC, CntR).Value = Lyn(CntC)
                Next
            Next
            Finally
                FileClose(1)
            End Try
            ReplaceListUpdate()
        End If
    End Sub
    Private Sub RenSav_Click(sender As Object, e As EventArgs)
        Dim RenSavDlg As New SaveFileDialog
        Dim SDat, RDat, FDat As String
        Dim CntR As Int16
        RenSavDlg.Filter = "Rename Data Ascii (*.rda)|*.rda"
        RenSavDlg.Title = "Create Data File"
        If RenSavDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            FileOpen(1, RenSavDlg.FileName, Microsoft.VisualBasic.OpenMode.Output)
            ' The count header is what RenLod_Click reads back; CShort on the loop bound throws
            ' OverflowException if the grid has more than 32767 rows.
            PrintLine(1, RenGrd.RowCount.ToString)
            For CntR = 0 To CShort(RenGrd.RowCount - 1)
                FDat = CStr(RenGrd(0, CntR).Value)
                RDat = CStr(RenGrd(1, CntR).Value)
                SDat = CStr(RenGrd(2, CntR).Value)
                ' A blank cell comes back from CStr as Nothing, and the & operator turns it into
                ' an empty field between separators.
                PrintLine(1, FDat & "¦" & RDat & "¦" & SDat)
            Next
            FileClose(1)
        End If
    End Sub
    Private Sub RenAdd_Click(sender As Object, e As EventArgs)
        SupExtDataGrid.RowAdd(RenGrd)
    End Sub
    Private Sub RenDel_Click(sender As Object, e As EventArgs)
        SupExtDataGrid.RowDelete(RenGrd)
    End Sub
    ''' <summary>
    ''' Reads the format RepathFilSav_Click writes: a row count, then the cells row by row; for
    ''' example, 2 rows in a 3-column grid take 1 + 6 lines.
    ''' </summary>
    Private Sub RepathFilLod_Click(sender As Object, e As EventArgs)
        Dim RepathOpnDlg As New OpenFileDialog
        Dim Cnt, CntR, CntC As Int16
        RepathOpnDlg.Filter = "Repath Assignment List (*.ral)|*.ral"
        RepathOpnDlg.Title = "Load Data File"
        If RepathOpnDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            FileOpen(1, RepathOpnDlg.FileName, Microsoft.VisualBasic.OpenMode.Input)
            Cnt = CShort(LineInput(1))
            RepathPrcGrd.Rows.Clear()
            If Cnt > 0 Then RepathPrcGrd.Rows.Add(Cnt)
            For CntR = 0 To CShort(Cnt - 1)
                ' The number of cells read per row is the current grid's ColumnCount, not a value
                ' stored in the file.
                For CntC = 0 To CShort(RepathPrcGrd.ColumnCount - 1)
                    RepathPrcGrd(CntC, CntR).Value = LineInput(1)
                Next
            Next
            FileClose(1)
            ReplaceListUpdate()
        End If
    End Sub
    Private Sub RepathFilSav_Click(sender As Object, e As EventArgs)
        Dim RepathSavDlg As New SaveFileDialog
        Dim CntR, CntC As Int16
        RepathSavDlg.Filter = "Repath Assignment List (*.ral)|*.ral"
        RepathSavDlg.Title = "Create Data File"
        If RepathSavDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            FileOpen(1, RepathSavDlg.FileName, Microsoft.VisualBasic.OpenMode.Output)
            PrintLine(1, RepathPrcGrd.RowCount.ToString)
            ' Writes the cells row by row, one per line, in the same order RepathFilLod_Click
            ' reads them.
            For CntR = 0 To CShort(RepathPrcGrd.RowCount() - 1)
                For CntC = 0 To CShort(RepathPrcGrd.ColumnCount - 1)
                    PrintLine(1, RepathPrcGrd(CntC, CntR).Value)
                Next
            Next
            FileClose(1)
        End If
    End Sub
    Private Sub RepathRowClr_Click(sender As Object, e As EventArgs)
        RepathPrcGrd.Rows.Clear()
    End Sub
    Private Sub RepathRowAdd_Click(sender As Object, e As EventArgs)
        SupExtDataGrid.RowAdd(RepathPrcGrd)
    End Sub
    Private Sub RepathRowDel_Click(sender As Object, e As EventArgs)
        SupExtDataGrid.RowDelete(RepathPrcGrd)
    End Sub
#End Region
#Region "Replace Procedures"
    ''' <summary>
    ''' Snapshots the type text and both grids into a record, appends it, and clears the inputs for
    ''' the next record.
    ''' </summary>
    Private Sub ReplaceAdd_Click(sender As Object, e As EventArgs)
        ReplaceTemp.ObjTyp = RepObjTyp.Text
        ' The find and replace grids are each flattened to a single string by ReplaceGrd2Str
        ' before being stored.
        ReplaceTemp.FndDat = ReplaceGrd2Str(ReplaceFndGrd)
        ReplaceTemp.RepDat = ReplaceGrd2Str(ReplaceRepGrd)
        ReplaceData.Add(ReplaceTemp)
        Call ReplaceListUpdate()
        ' "*" is the default object type restored after each add or clear.
        RepObjTyp.Text = "*"
        ReplaceFndGrd.Rows.Clear()
        ReplaceRepGrd.Rows.Clear()
        ' Clears the editing flag after the record has been appended.
        ReplaceEdit = False
    End Sub
    Private Sub ReplaceClear_Click(sender As Object, e As EventArgs)
        ' Removes every record and resets the inputs to their defaults.
        ReplaceData.Clear()
        RepObjTyp.Text = "*"
        ReplaceFndGrd.Rows.Clear()
        ReplaceRepGrd.Rows.Clear()
        ReplaceListUpdate()
    End Sub
    Private Sub ReplaceDelete_Click(sender As Object, e As EventArgs)
        ' SelectedIndex is -1 when nothing is selected, so nothing is removed in that case.
        If ReplacePrcLst.SelectedIndex >= 0 Then
            ReplaceData.RemoveAt(ReplacePrcLst.SelectedIndex)
            ReplaceListUpdate()
        End If
    End Sub
#End Region
End Class
