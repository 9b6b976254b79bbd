' Handles the rename, repath and replace tabs of the drawing-processing form. For the rename tab,
' the first pick click opens each drawing in DwgLst.PrcLst as a side database and collects names
' from nine kinds of named objects into the shared Rename*Lst lists. RenameDwgScn then marks the
' scan as done, so later clicks reuse those lists to offer an existing name for the current RenGrd
' row. Rename rows go to ¦-delimited text files, and repath rows go to files with one cell per
' line. Replace records are built from the editor grids into ReplaceData, and ReplaceListUpdate
' redraws the list after each change and after each file load.
Imports Teigha.TD
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Teigha.Colors

Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

#Region " Form Data "

    ''' <summary>
    ''' Scratch record filled by ReplaceAdd_Click from the editor controls just before it is
    ''' appended to ReplaceData.
    ''' </summary>
    Private ReplaceTemp As RepRec

#End Region

#Region " Rename Tab "

    ''' <summary>
    ''' Fills the "old name" cell (column 1) of the current rename row by choosing from the names
    ''' found in the listed drawings, scanning them first if needed.
    ''' </summary>
    Private Sub RenSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenSel.Click

        ' Once the scan has run, the lists are kept for later clicks, so drawings added to DwgLst
        ' afterwards are not read until RenameDwgScn is reset. An empty drawing list skips the
        ' scan and leaves the flag False.
        If RenameDwgScn = True Then

        ElseIf DwgLst.PrcLst.RowCount = 0 Then

        Else
            Me.Cursor = Cursors.WaitCursor
            ' The progress bar gets one step per drawing row, bumped after each file.
            ProgressInit(ActEdt, "Evaluating Drawings", DwgLst.PrcLst.RowCount)
            For XrfFilIdx As Integer = 0 To DwgLst.PrcLst.Rows.Count - 1
                DwgFil = DwgLst.PrcLst.Rows(XrfFilIdx).Cells(0).Value
                ' The database is built without default objects, so every name collected comes
                ' from the file that ReadDwgFile loads into it.
                Using CadDatabase As New Database(False, False)
                    Using Tsx As Transaction = CadDatabase.TransactionManager.StartTransaction
                        ' ReadWrite sharing lets a drawing that is open elsewhere still be read.
                        ' Nothing is changed, so the transaction is disposed without a commit.
                        CadDatabase.ReadDwgFile(DwgFil, IO.FileShare.ReadWrite, False, Nothing)

                        Using Btt As BlockTable = CadDatabase.BlockTableId.GetObject(OpenMode.ForRead)
                            For Each BlkTtd In Btt
                                Using Blk As BlockTableRecord = Tsx.GetObject(BlkTtd, OpenMode.ForRead)
                                    ' Names starting with "*" are anonymous or layout blocks. They
                                    ' are left out so that only user-named blocks can be picked.
                                    If Not Blk.Name.StartsWith("*") Then
                                        ' List.Contains is case-sensitive, so names that differ
                                        ' only in case, from different drawings, are each listed.
                                        If Not RenameBlkLst.Contains(Blk.Name) Then
                                            RenameBlkLst.Add(Blk.Name)
                                        End If
                                    End If
                                End Using
                            Next
                        End Using

                        Using DimTbl As DimStyleTable = CadDatabase.DimStyleTableId.GetObject(OpenMode.ForRead)
                            For Each DimTtId In DimTbl
                                Using DimTyp As DimStyleTableRecord = Tsx.GetObject(DimTtId, OpenMode.ForRead)
                                    If Not RenameDimLst.Contains(DimTyp.Name) Then
                                        RenameDimLst.Add(DimTyp.Name)
                                    End If
                                End Using
                            Next
                        End Using

                        ' Groups sit in a named dictionary, not a symbol table, so the entries are
                        ' walked and each value is opened as a Group.
                        Using GrpDct As DBDictionary = Tsx.GetObject(CadDatabase.GroupDictionaryId, OpenMode.ForRead)
                            For Each GrpDic As DictionaryEntry In GrpDct
                                Using Grp As Group = Tsx.GetObject(GrpDic.Value, OpenMode.ForRead)
                                    If Not RenameGrpLst.Contains(Grp.Name) Then
                                        RenameGrpLst.Add(Grp.Name)
                                    End If
                                End Using
                            Next
                        End Using

                        Using LayTbl As LayerTable = CadDatabase.LayerTableId.GetObject(OpenMode.ForRead)
                            For Each LayTtd In LayTbl
                                Using LayTyp As LayerTableRecord = Tsx.GetObject(LayTtd, OpenMode.ForRead)
                                    ' Layer "0" always exists and cannot be renamed, so it is
                                    ' never offered.
                                    If LayTyp.Name <> "0" Then
                                        If Not RenameLayLst.Contains(LayTyp.Name) Then
                                            RenameLayLst.Add(LayTyp.Name)
                                        End If
                                    End If
                                End Using
                            Next
                        End Using

                        ' The block table is walked a second time to reach layouts through their
                        ' layout blocks. This differs from the first pass, which collected block
                        ' names.
                        Using BlkTbl As BlockTable = CadDatabase.BlockTableId.GetObject(OpenMode.ForRead)
                            For Each BlkTtd In BlkTbl
                                Using BlkTyp As BlockTableRecord = Tsx.GetObject(BlkTtd, OpenMode.ForRead)
                                    If BlkTyp.IsLayout Then
                                        Using lyoTyp As Layout = Tsx.GetObject(BlkTyp.LayoutId, OpenMode.ForRead)
                                            ' The comparison ignores case, so "Model" and "MODEL"
                                            ' are both skipped, but the stored name keeps its
                                            ' original case.
                                            If lyoTyp.LayoutName.ToUpper <> "MODEL" Then
                                                If Not RenameLyoLst.Contains(lyoTyp.LayoutName) Then
                                                    RenameLyoLst.Add(lyoTyp.LayoutName)
                                                End If
                                            End If
                                        End Using
                                    End If
                                End Using
                            Next
                        End Using

                        Using LtpTbl As LinetypeTable = CadDatabase.LinetypeTableId.GetObject(OpenMode.ForRead)
                            For Each LtpTtd In LtpTbl
                                Using LtpTyp As LinetypeTableRecord = Tsx.GetObject(LtpTtd, OpenMode.ForRead)
                                    ' BYBLOCK and BYLAYER are left out regardless of case. Every
                                    ' other linetype, including Continuous, is listed.
                                    If LtpTyp.Name.ToUpper <> "BYBLOCK" And LtpTyp.Name.ToUpper <> "BYLAYER" Then
                                        If Not RenameLtpLst.Contains(LtpTyp.Name) Then
                                            RenameLtpLst.Add(LtpTyp.Name)
                                        End If
                                    End If
                                End Using
                            Next
                        End Using

                        Using TxtTbl As TextStyleTable = CadDatabase.TextStyleTableId.GetObject(OpenMode.ForRead)
                            For Each TxtTtd In TxtTbl
                                Using TxtTyp As TextStyleTableRecord = Tsx.GetObject(TxtTtd, OpenMode.ForRead)
                                    If Not RenameTxtLst.Contains(TxtTyp.Name) Then
                                        RenameTxtLst.Add(TxtTyp.Name)
                                    End If
                                End Using
                            Next
                        End Using

                        ' Text styles, UCSs and views are collected the same way as dim styles,
                        ' with no names excluded.
                        Using UcsTbl As UcsTable = CadDatabase.UcsTableId.GetObject(OpenMode.ForRead)
                            For Each UcsTtd In UcsTbl
                                Using UcsTyp As UcsTableRecord = Tsx.GetObject(UcsTtd, OpenMode.ForRead)
                                    If Not RenameUcsLst.Contains(UcsTyp.Name) Then
                                        RenameUcsLst.Add(UcsTyp.Name)
                                    End If
                                End Using
                            Next
                        End Using

                        Using VueTbl As ViewTable = CadDatabase.ViewTableId.GetObject(OpenMode.ForRead)
                            For Each VueTtd In VueTbl
                                Using VueTyp As ViewTableRecord = Tsx.GetObject(VueTtd, OpenMode.ForRead)
                                    If Not RenameVueLst.Contains(VueTyp.Name) Then
                                        RenameVueLst.Add(VueTyp.Name)
                                    End If
                                End Using
                            Next
                        End Using
                    End Using
                End Using
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
            Me.Cursor = Cursors.Default
            ' Set only after a completed scan, so an exception part-way leaves the flag False and
            ' the next click scans again.
            RenameDwgScn = True
        End If

        Dim GrdLst As List(Of String) = Nothing

        ' The selection step runs even when the scan was skipped, and it does nothing without a
        ' current rename row.
        If RenGrd.CurrentRow Is Nothing Then Exit Sub
        ' Column 0 holds the object type text. It must match one of these labels exactly, or no
        ' list is offered.
        Dim ObjTyp As String = RenGrd(0, RenGrd.CurrentRow.Index).Value
        Select Case ObjTyp
            Case "Block" : GrdLst = RenameBlkLst
            Case "DimStyle" : GrdLst = RenameDimLst
            Case "Group" : GrdLst = RenameGrpLst
            Case "Layer" : GrdLst = RenameLayLst
            Case "Layout" : GrdLst = RenameLyoLst
            Case "Linetype" : GrdLst = RenameLtpLst
            Case "TextStyle" : GrdLst = RenameTxtLst
            Case "UCS" : GrdLst = RenameUcsLst
            Case "View" : GrdLst = RenameVueLst
            Case Else : Exit Sub
        End Select
        ' Sorting changes the shared list in place, so it stays sorted for later picks and later
        ' additions.
        GrdLst.Sort()

        ' Each name becomes a dictionary key with an empty value for the selection dialog.
        Dim SelDat As String = SelectItem("Select", ToDictionary(GrdLst, ""), False)
        ' The picked name is written to column 1 only when the dialog returns a valid value, so
        ' cancelling keeps the old cell content.
        If IsValid(SelDat) = True Then RenGrd(1, RenGrd.CurrentRow.Index).Value = SelDat

    End Sub

    ''' <summary>
    ''' Loads the rename grid from a file written by RenSav_Click. The first line is the row count
    ''' and each following line is a type¦old¦new record.
    ''' </summary>
    Private Sub RenLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenLod.Click

        Dim LodFil As New OpenFileDialog
        With LodFil
            .Filter = "Replace Data Ascii (*.rda)|*.rda"
            .Title = "Load Data File"
            If .ShowDialog = DialogResult.OK Then

                ' File number 1 is fixed, so it must not already be open elsewhere while this
                ' runs. The Finally block closes it even if parsing fails.
                FileOpen(1, .FileName, Microsoft.VisualBasic.OpenMode.Input)
                Try
                    ' The count is read into an Int16, so it must be a number no larger than
                    ' 32767.
                    Dim RecCnt As Int16 = LineInput(1)
                    RenGrd.Rows.Clear()
                    ' Rows are added in one call before the cells are filled. A count of zero only
                    ' clears the grid.
                    If RecCnt > 0 Then RenGrd.Rows.Add(RecCnt)
                    For RowIdx As Int16 = 0 To RecCnt - 1
                        ' Splitting on "¦" gives the three columns in the order they were saved.
                        ' For example, "Layer¦WALL¦A-WALL" fills type "Layer", old "WALL", new
                        ' "A-WALL".
                        Dim RowVal As String() = LineInput(1).Split("¦")
                        For ColIdx As Int16 = 0 To 2
                            RenGrd(ColIdx, RowIdx).Value = RowVal(ColIdx)
                        Next
                    Next
                Finally
                    FileClose(1)
                End Try

                ReplaceListUpdate()
            End If
        End With

    End Sub

    ''' <summary>
    ''' Writes the count line, then one type¦old¦new line per rename row, which is the layout
    ''' RenLod_Click reads back.
    ''' </summary>
    Private Sub RenSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenSav.Click

        Dim SavFil As New SaveFileDialog
        With SavFil
            .Filter = "Rename Data Ascii (*.rda)|*.rda"
            .Title = "Create Data File"
            If .ShowDialog = DialogResult.OK Then

                FileOpen(1, .FileName, Microsoft.VisualBasic.OpenMode.Output)
                PrintLine(1, RenGrd.RowCount.ToString)
                For Idx As Int16 = 0 To RenGrd.RowCount - 1
                    Dim RecTxt As String = RenGrd(0, Idx).Value
                    Dim RecOld As String = RenGrd(1, Idx).Value
                    Dim RecNew As String = RenGrd(2, Idx).Value
                    ' Empty cells concatenate as empty text, so every line keeps its two
                    ' separators.
                    PrintLine(1, RecTxt & "¦" & RecOld & "¦" & RecNew)
                Next
                FileClose(1)

            End If
        End With

    End Sub

    Private Sub RenAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenAdd.Click
        RowAdd(RenGrd)
    End Sub

    Private Sub RenDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenDel.Click
        RowDelete(RenGrd)
    End Sub

#End Region

#Region " Repath Tab "

    ''' <summary>
    ''' Reads a repath file: a row count, then one line per cell, row by row. The line count per row
    ''' follows the grid's current ColumnCount, so it must match the column count used when saving.
    ''' </summary>
    Private Sub RepathFilLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepathFilLod.Click

        Dim LodFil As New OpenFileDialog
        With LodFil
            .Filter = "Repath Assignment List (*.ral)|*.ral"
            .Title = "Load Data File"
            If .ShowDialog = DialogResult.OK Then

                FileOpen(1, .FileName, Microsoft.VisualBasic.OpenMode.Input)
                Try
                    Dim RecCnt As Int16 = LineInput(1)
                    RepathPrcGrd.Rows.Clear()
                    If RecCnt > 0 Then RepathPrcGrd.Rows.Add(RecCnt)
                    For RowIdx As Int16 = 0 To RecCnt - 1
                        For ColIdx As Int16 = 0 To RepathPrcGrd.ColumnCount - 1
                            ' Each cell takes the next whole line, so cell text cannot span lines
                            ' without shifting every later cell.
                            RepathPrcGrd(ColIdx, RowIdx).Value = LineInput(1)
                        Next
                    Next
                Finally
                    FileClose(1)
                End Try

                ' Refreshes the replace list after loading, as RenLod_Click also does.
                ReplaceListUpdate()
            End If
        End With

    End Sub

    ''' <summary>
    ''' Writes the row count, then every cell of every row on its own line, left to right and top to
    ''' bottom. With 2 rows and 3 columns that is 1 + 6 = 7 lines.
    ''' </summary>
    Private Sub RepathFilSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepathFilSav.Click

        Dim SavFil As New SaveFileDialog
        With SavFil
            .Filter = "Repath Assignment List (*.ral)|*.ral"
            .Title = "Create Data File"
            If .ShowDialog = DialogResult.OK Then

                FileOpen(1, .FileName, Microsoft.VisualBasic.OpenMode.Output)
                PrintLine(1, RepathPrcGrd.RowCount.ToString)
                For RowIdx As Int16 = 0 To RepathPrcGrd.RowCount - 1
                    For ColIdx As Int16 = 0 To RepathPrcGrd.ColumnCount - 1
                        PrintLine(1, RepathPrcGrd(ColIdx, RowIdx).Value)
                    Next
                Next
                FileClose(1)

            End If
        End With

    End Sub

    ''' <summary>
    ''' Clears only the grid. A saved file is not changed until the next save.
    ''' </summary>
    Private Sub RepathRowClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepathRowClr.Click
        RepathPrcGrd.Rows.Clear()
    End Sub

    Private Sub RepathRowAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepathRowAdd.Click
        RowAdd(RepathPrcGrd)
    End Sub

    Private Sub RepathRowDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepathRowDel.Click
        RowDelete(RepathPrcGrd)
    End Sub

#End Region

#Region " Replace Tab "

    ''' <summary>
    ''' Builds a replace record from the object type box and the find and replace grids, adds it to
    ''' ReplaceData and resets the editor for a new entry.
    ''' </summary>
    Private Sub ReplaceAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReplaceAdd.Click

        ReplaceTemp.ObjTyp = RepObjTyp.Text
        ' ReplaceGrd2Str turns each grid's rows into the text form held by the record.
        ReplaceTemp.FndDat = ReplaceGrd2Str(ReplaceFndGrd)
        ReplaceTemp.RepDat = ReplaceGrd2Str(ReplaceRepGrd)

        ' The list redraw comes after the add so that the new record is shown at once.
        ReplaceData.Add(ReplaceTemp)

        ReplaceListUpdate()

        ' The editor returns to type "*" with empty grids, and ReplaceEdit is cleared to end any
        ' edit in progress.
        RepObjTyp.Text = "*"
        ReplaceFndGrd.Rows.Clear()
        ReplaceRepGrd.Rows.Clear()

        ReplaceEdit = False

    End Sub

    ''' <summary>
    ''' Removes every replace record and resets the editor to the same empty state that
    ''' ReplaceAdd_Click leaves.
    ''' </summary>
    Private Sub ReplaceClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReplaceClear.Click
        ReplaceData.Clear()
        ReplaceEdit = False
        ReplaceListUpdate()
        RepObjTyp.Text = "*"
        ReplaceFndGrd.Rows.Clear()
        ReplaceRepGrd.Rows.Clear()
    End Sub

    Private Sub ReplaceDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReplaceDelete.Click
        ' The list box index is used directly as the ReplaceData index, so the list must show the
        ' records in ReplaceData order. With no selection, SelectedIndex is -1 and nothing is
        ' removed.
        If ReplacePrcLst.Items.Count > 0 AndAlso ReplacePrcLst.SelectedIndex >= 0 Then
            ReplaceData.RemoveAt(ReplacePrcLst.SelectedIndex)
            ReplaceListUpdate()
        End If
    End Sub


#End Region

End Class
