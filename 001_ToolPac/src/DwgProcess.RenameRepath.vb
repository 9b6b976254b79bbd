' Event handlers for the Rename, Repath and Replace sections of the drawing-processing form. The
' first rename selection opens each drawing in DwgLst.PrcLst read-only. It gathers the named
' objects from nine symbol tables and dictionaries into shared per-type lists, and RenameDwgScn
' stops later clicks from rescanning. Later selections offer the sorted list for the current
' rename row's type. The load and save handlers store the rename and repath grids as text files
' that begin with a row count. The replace handlers build ReplaceData entries from the find and
' replace grids, then call ReplaceListUpdate to refresh the visible list.
#Region "Imports"
Imports System.IO
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.Geometry

#End Region

Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

#Region "Global Variable"

#End Region

#Region "Rename"

    ''' <summary>
    ''' Two phases: a one-time scan that fills the Rename*Lst fields, then a pick for the current
    ''' RenGrd row. The scan runs even when no row is selected, so the first click always pays the
    ''' scan cost.
    ''' </summary>
    Private Sub RenSel_Click(sender As Object, e As EventArgs) Handles RenSel.Click
        ' The lists are only ever added to here. Once RenameDwgScn is True, drawings added to the
        ' process list later are not scanned.
        If Not RenameDwgScn And DwgLst.PrcLst.RowCount > 0 Then        'fill rename database if not previously processed.
            Me.Cursor = Cursors.WaitCursor

            ' The progress maximum equals the row count, and ProgressBump advances it once per
            ' drawing.
            ProgressInit(ActEdt, "Evaluating Drawings", DwgLst.PrcLst.RowCount)
            For F = 0 To DwgLst.PrcLst.Rows.Count - 1
                ' Column 0 of each process-list row holds the drawing's file path.
                DwgFil = DwgLst.PrcLst.Rows(F).Cells(0).Value

                ' buildDefaultDrawing is False because ReadDwgFile supplies the contents. The
                ' Using blocks dispose the database and transaction even if a read fails.
                Using db As New Database(False, False)      'simple brought from arx app
                    Using trans As Transaction = db.TransactionManager.StartTransaction()
                        ' FileShare.ReadWrite lets the scan read a drawing that another program
                        ' still has open.
                        db.ReadDwgFile(DwgFil, FileShare.ReadWrite, False, Nothing)

                        ' Records whose names start with "*" are skipped, such as *Model_Space,
                        ' *Paper_Space and anonymous blocks. Duplicates across drawings are
                        ' removed by the Contains checks.
                        Using blkTbl As BlockTable = db.BlockTableId.GetObject(OpenMode.ForRead)        'Block Table
                            For Each blkTblRcdId As ObjectId In blkTbl
                                Using blkTblRcd As BlockTableRecord = trans.GetObject(blkTblRcdId, OpenMode.ForRead)
                                    If Not blkTblRcd.Name.StartsWith("*") Then
                                        If Not RenameBlkLst.Contains(blkTblRcd.Name) Then
                                            RenameBlkLst.Add(blkTblRcd.Name)
                                        End If
                                    End If
                                End Using
                            Next
                        End Using

                        ' Each table below follows the same pattern: read each record and add its
                        ' name once to the matching shared list.
                        Using DimTbl As DimStyleTable = db.DimStyleTableId.GetObject(OpenMode.ForRead)   'Dimension Style Table
                            For Each DimTblRcdId As ObjectId In DimTbl
                                Using DimTblRcd As DimStyleTableRecord = trans.GetObject(DimTblRcdId, OpenMode.ForRead)
                                    If Not RenameDimLst.Contains(DimTblRcd.Name) Then
                                        RenameDimLst.Add(DimTblRcd.Name)
                                    End If
                                End Using
                            Next
                        End Using

                        ' Groups live in a dictionary, not a symbol table. Each
                        ' DictionaryEntry.Value holds the group's ObjectId.
                        Using grpDict As DBDictionary = trans.GetObject(db.GroupDictionaryId, OpenMode.ForRead)      'Group Dictionary
                            For Each grpEntry As System.Collections.DictionaryEntry In grpDict
                                Using grp As Group = trans.GetObject(grpEntry.Value, OpenMode.ForRead)
                                    If Not RenameGrpLst.Contains(grp.Name) Then
                                        RenameGrpLst.Add(grp.Name)
                                    End If
                                End Using
                            Next
                        End Using

                        Using lyrTbl As LayerTable = db.LayerTableId.GetObject(OpenMode.ForRead)        'Layer Table
                            For Each lyrTblRcdId As ObjectId In lyrTbl
                                Using lyrTblRcd As LayerTableRecord = trans.GetObject(lyrTblRcdId, OpenMode.ForRead)
                                    ' Layer "0" cannot be renamed, so it is never offered.
                                    If lyrTblRcd.Name <> "0" Then
                                        If Not RenameLayLst.Contains(lyrTblRcd.Name) Then
                                            RenameLayLst.Add(lyrTblRcd.Name)
                                        End If
                                    End If
                                End Using
                            Next
                        End Using

                        ' Layout names are reached through block records flagged IsLayout and
                        ' their LayoutId. The block table is walked a second time for this.
                        Using blkTbl As BlockTable = db.BlockTableId.GetObject(OpenMode.ForRead)        'Block Table
                            For Each blkTblRcdId As ObjectId In blkTbl
                                Using blkTblRcd As BlockTableRecord = trans.GetObject(blkTblRcdId, OpenMode.ForRead)
                                    If blkTblRcd.IsLayout Then
                                        Using Ltr As Layout = trans.GetObject(blkTblRcd.LayoutId, OpenMode.ForRead)
                                            ' The comparison ignores case, so "Model" and "MODEL"
                                            ' are both excluded.
                                            If Ltr.LayoutName.ToUpper <> "MODEL" Then
                                                If Not RenameLyoLst.Contains(Ltr.LayoutName) Then
                                                    RenameLyoLst.Add(Ltr.LayoutName)
                                                End If
                                            End If
                                        End Using
                                    End If
                                End Using
                            Next
                        End Using

                        Using ltpTbl As LinetypeTable = db.LinetypeTableId.GetObject(OpenMode.ForRead)
                            For Each ltpTblRcdId As ObjectId In ltpTbl
                                Using ltpTblRcd As LinetypeTableRecord = trans.GetObject(ltpTblRcdId, OpenMode.ForRead)
                                    ' ByBlock and ByLayer are reserved linetypes and cannot be
                                    ' renamed.
                                    If ltpTblRcd.Name.ToUpper <> "BYBLOCK" And ltpTblRcd.Name.ToUpper <> "BYLAYER" Then
                                        If Not RenameLtpLst.Contains(ltpTblRcd.Name) Then
                                            RenameLtpLst.Add(ltpTblRcd.Name)
                                        End If
                                    End If
                                End Using
                            Next
                        End Using

                        Using txtTbl As TextStyleTable = db.TextStyleTableId.GetObject(OpenMode.ForRead)
                            For Each txtTblRcdId As ObjectId In txtTbl
                                Using txtTblRcd As TextStyleTableRecord = trans.GetObject(txtTblRcdId, OpenMode.ForRead)
                                    If Not RenameTxtLst.Contains(txtTblRcd.Name) Then
                                        RenameTxtLst.Add(txtTblRcd.Name)
                                    End If
                                End Using
                            Next
                        End Using

                        Using ucsTbl As UcsTable = db.UcsTableId.GetObject(OpenMode.ForRead)
                            For Each ucsTblRcdId As ObjectId In ucsTbl
                                Using ucsTblRcd As UcsTableRecord = trans.GetObject(ucsTblRcdId, OpenMode.ForRead)
                                    If Not RenameUcsLst.Contains(ucsTblRcd.Name) Then
                                        RenameUcsLst.Add(ucsTblRcd.Name)
                                    End If
                                End Using
                            Next
                        End Using

                        Using vueTbl As ViewTable = db.ViewTableId.GetObject(OpenMode.ForRead)
                            For Each vueTblRcdId As ObjectId In vueTbl
                                Using vueTblRcd As ViewTableRecord = trans.GetObject(vueTblRcdId, OpenMode.ForRead)
                                    If Not RenameVueLst.Contains(vueTblRcd.Name) Then
                                        RenameVueLst.Add(vueTblRcd.Name)
                                    End If
                                End Using
                            Next
                        End Using

                    End Using
                End Using

                ' Called after the Using blocks close, so the bar advances only once the drawing
                ' has been released.
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
            Me.Cursor = Cursors.Default
            ' Set only after every drawing has been read. If a read throws, the flag stays False
            ' and the next click scans everything again.
            RenameDwgScn = True
        End If

        Dim StrLst As List(Of String) = Nothing     'sort string list alphabetically
        Dim DefTyp As String
        Dim NwNam As String
        ' Column 0 of the current row holds the definition type, which chooses the list.
        If RenGrd.CurrentRow Is Nothing Then Exit Sub
        DefTyp = RenGrd.Item(0, RenGrd.CurrentRow.Index).Value

        Select Case DefTyp
            Case "Block" : StrLst = RenameBlkLst
            Case "DimStyle" : StrLst = RenameDimLst
            Case "Group" : StrLst = RenameGrpLst
            Case "Layer" : StrLst = RenameLayLst
            Case "Layout" : StrLst = RenameLyoLst
            Case "Linetype" : StrLst = RenameLtpLst
            Case "TextStyle" : StrLst = RenameTxtLst
            Case "UCS" : StrLst = RenameUcsLst
            Case "View" : StrLst = RenameVueLst
            ' An empty or unrecognised type leaves StrLst as Nothing, so the handler exits here
            ' before Sort would fail.
            Case Else : Exit Sub
        End Select

        ' Sorts the shared list in place, so it stays sorted for later picks as well.
        StrLst.Sort()
        ' Each name becomes a dictionary key with an empty value for the selection dialog.
        NwNam = SelectItem("Select", SupExtStrings.ToDictionary(StrLst, ""), False)

        ' Only a valid selection overwrites the row. The chosen name goes to column 1, the
        ' old-name column in the save format.
        If SupExtStrings.IsValid(NwNam) Then
            RenGrd.Item(1, RenGrd.CurrentRow.Index).Value = NwNam
        End If

    End Sub

    ''' <summary>
    ''' Reads an .rda file: the first line is the row count, then one line per row as type¦old¦new.
    ''' For example, "1" followed by "Layer¦WALL¦A-WALL" fills one row.
    ''' </summary>
    Private Sub RenLod_Click(sender As Object, e As EventArgs) Handles RenLod.Click

        Dim DlgLod As OpenFileDialog = New OpenFileDialog
        Dim LodDat() As String
        Dim DatLin As String
        Dim DatRcd As Int16

        DlgLod.Filter = "Replace Data Ascii (*.rda)|*.rda"
        DlgLod.Title = "Load Data File"
        If DlgLod.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' File number 1 is fixed. The Finally block frees it even if a line is malformed.
            FileOpen(1, DlgLod.FileName, Microsoft.VisualBasic.OpenMode.Input)
            Try
            ' The count is converted to Int16, so a non-numeric first line throws here.
            DatRcd = LineInput(1)
            RenGrd.Rows.Clear()
            ' Existing rows are cleared first, so loading replaces the grid rather than appending
            ' to it.
            If DatRcd > 0 Then RenGrd.Rows.Add(DatRcd)
            For F As Int16 = 0 To DatRcd - 1
                DatLin = LineInput(1)
                ' Fields are split on the broken-bar character written by RenSav. Each line needs
                ' at least three fields, or indexing fails.
                LodDat = DatLin.Split("¦")
                For G As Int16 = 0 To 2
                    RenGrd.Item(G, F).Value = LodDat(G)
                Next
            Next
            Finally
            FileClose(1)
            End Try
            ' Refreshes the replace list after loading.
            ReplaceListUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Writes the same layout RenLod reads: a count line, then type, old name and new name joined
    ''' with ¦ for each row.
    ''' </summary>
    Private Sub RenSav_Click(sender As Object, e As EventArgs) Handles RenSav.Click
        Dim DlgSav As SaveFileDialog = New SaveFileDialog
        DlgSav.Filter = "Rename Data Ascii (*.rda)|*.rda"
        DlgSav.Title = "Create Data File"

        If DlgSav.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Output mode overwrites any existing file with the chosen name.
            FileOpen(1, DlgSav.FileName, Microsoft.VisualBasic.OpenMode.Output)
            PrintLine(1, RenGrd.RowCount.ToString)
            For F As Int16 = 0 To RenGrd.RowCount - 1
                Dim DatTyp As String = RenGrd.Item(0, F).Value
                Dim OldNam As String = RenGrd.Item(1, F).Value
                Dim NewNam As String = RenGrd.Item(2, F).Value
                PrintLine(1, DatTyp & "¦" & OldNam & "¦" & NewNam)
            Next
            FileClose(1)
        End If
    End Sub

    Private Sub RenAdd_Click(sender As Object, e As EventArgs) Handles RenAdd.Click
        RowAdd(RenGrd)
    End Sub

    Private Sub RenDel_Click(sender As Object, e As EventArgs) Handles RenDel.Click
        RowDelete(RenGrd)
    End Sub

#End Region

#Region "Repath"

    ''' <summary>
    ''' Reads a .ral file: a count line, then one line per cell in row-major order.
    ''' </summary>
    Private Sub RepathFilLod_Click(sender As Object, e As EventArgs) Handles RepathFilLod.Click

        Dim DlgLod As OpenFileDialog = New OpenFileDialog
        Dim DatRcd As Int16

        DlgLod.Filter = "Repath Assignment List (*.ral)|*.ral"
        DlgLod.Title = "Load Data File"
        If DlgLod.ShowDialog() = Windows.Forms.DialogResult.OK Then

            FileOpen(1, DlgLod.FileName, Microsoft.VisualBasic.OpenMode.Input)
            Try
            DatRcd = LineInput(1)
            RepathPrcGrd.Rows.Clear()
            If DatRcd > 0 Then RepathPrcGrd.Rows.Add(DatRcd)

            ' There is no row separator, so the file's cells are mapped using the grid's current
            ' ColumnCount. The file must have been saved with the same number of columns.
            For F As Int16 = 0 To DatRcd - 1
                For G As Int16 = 0 To RepathPrcGrd.ColumnCount - 1
                    ' Each cell takes one whole line, so a value containing a line break would
                    ' shift every cell after it.
                    RepathPrcGrd.Item(G, F).Value = LineInput(1)
                Next
            Next
            Finally
            FileClose(1)
            End Try
            ' Refreshes the replace list after loading.
            ReplaceListUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors RepathFilLod_Click: writes the row count, then every cell of each row on its own
    ''' line.
    ''' </summary>
    Private Sub RepathFilSav_Click(sender As Object, e As EventArgs) Handles RepathFilSav.Click
        Dim DlgSav As SaveFileDialog = New SaveFileDialog
        DlgSav.Filter = "Repath Assignment List (*.ral)|*.ral"
        DlgSav.Title = "Create Data File"

        If DlgSav.ShowDialog() = Windows.Forms.DialogResult.OK Then
            FileOpen(1, DlgSav.FileName, Microsoft.VisualBasic.OpenMode.Output)
            PrintLine(1, RepathPrcGrd.RowCount.ToString)
            For F As Int16 = 0 To RepathPrcGrd.RowCount - 1
                For G As Int16 = 0 To RepathPrcGrd.ColumnCount - 1
                    PrintLine(1, RepathPrcGrd.Item(G, F).Value)
                Next
            Next
            FileClose(1)
        End If
    End Sub

    ''' <summary>
    ''' Removes all repath rows at once. RepathRowDel removes rows through the shared RowDelete
    ''' helper.
    ''' </summary>
    Private Sub RepathRowClr_Click(sender As Object, e As EventArgs) Handles RepathRowClr.Click
        RepathPrcGrd.Rows.Clear()
    End Sub

    Private Sub RepathRowAdd_Click(sender As Object, e As EventArgs) Handles RepathRowAdd.Click
        RowAdd(RepathPrcGrd)
    End Sub

    Private Sub RepathRowDel_Click(sender As Object, e As EventArgs) Handles RepathRowDel.Click
        RowDelete(RepathPrcGrd)
    End Sub
#End Region

#Region "Replace"

    ''' <summary>
    ''' Turns the editors into one ReplaceData entry: an object-type filter plus the find and
    ''' replace grids, each packed into a string.
    ''' </summary>
    Private Sub ReplaceAdd_Click(sender As Object, e As EventArgs) Handles ReplaceAdd.Click
        ReplaceTemp.ObjTyp = RepObjTyp.Text
        ReplaceTemp.FndDat = ReplaceGrd2Str(ReplaceFndGrd)
        ReplaceTemp.RepDat = ReplaceGrd2Str(ReplaceRepGrd)
        ' The entry is appended, so its position in ReplaceData follows the order of adding.
        ReplaceData.Add(ReplaceTemp)
        ReplaceListUpdate()

        ' Resets the editors for the next entry, with "*" as the default object type.
        RepObjTyp.Text = "*"
        ReplaceFndGrd.Rows.Clear()
        ReplaceRepGrd.Rows.Clear()
        ReplaceEdit = False
    End Sub

    ''' <summary>
    ''' Clears every stored replace entry and resets the editors to the same empty state ReplaceAdd
    ''' leaves them in.
    ''' </summary>
    Private Sub ReplaceClear_Click(sender As Object, e As EventArgs) Handles ReplaceClear.Click
        ReplaceData.Clear()
        ReplaceEdit = False
        ReplaceListUpdate()
        RepObjTyp.Text = "*"
        ReplaceFndGrd.Rows.Clear()
        ReplaceRepGrd.Rows.Clear()

    End Sub

    Private Sub ReplaceDelete_Click(sender As Object, e As EventArgs) Handles ReplaceDelete.Click
        ' Assumes ReplacePrcLst shows ReplaceData in the same order, so the selected index is also
        ' the data index. The guard ignores clicks when nothing is selected.
        If ReplacePrcLst.Items.Count > 0 AndAlso ReplacePrcLst.SelectedIndex >= 0 Then
            ReplaceData.RemoveAt(ReplacePrcLst.SelectedIndex)
            ReplaceListUpdate()
        End If
    End Sub
#End Region

End Class
