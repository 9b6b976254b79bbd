' Handles two jobs for the layer manager form: exporting the model-space entities of each selected
' layer to its own drawing file, and keeping a user-defined layer draw order. The draw order lives
' in the PrcGrd row order and is stored as XData under AppNam. In model space each layer record
' carries its row index as a 1071 value; in any other current space the space's block record
' carries a list of layer names as 1003 values. OrderSave writes that data, OrderRestore reads it
' back and re-sorts the grid, OrderPurge clears it, and OrderProcess pushes the grid order into
' the current space's draw order table. The move buttons and the drag handlers reorder rows only
' while OrdTog is checked, sharing DrgInd and DrgBox across the mouse and drag events.
Option Compare Text

Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports _HostApplicationServices = Teigha.Runtime.HostApplicationServices

Partial Public Class LayManager
    Inherits Form


    '==================================
    ' WBLOCK LAYERS TO FILES IN FOLDER
    '==================================
    Private Sub WblLay_Click(sender As Object, e As EventArgs) Handles WblLay.Click
        ' At least one grid row must be selected; each selected row becomes one output file.
        If PrcGrd.SelectedRows.Count = 0 Then
            SelectionError()
            Exit Sub
        End If
        Dim FlbDlg As Windows.Forms.DialogResult
        Dim PthInf As FolderBrowserDialog = New FolderBrowserDialog
        With PthInf
            .Description = "Select Folder"
            ' The user can only pick an existing folder, and browsing starts in the system temp
            ' folder.
            .ShowNewFolderButton = False
            .SelectedPath = Path.GetTempPath
            FlbDlg = PthInf.ShowDialog()
            If FlbDlg <> Windows.Forms.DialogResult.OK Then Exit Sub
        End With
        Dim Lc As Integer = 0
        Dim Lyid As ObjectId
        ' Runs before the selected rows are collected, so the export uses the selection as it
        ' stands after this call.
        DeSelectZeroOrXref()
        Cursor = Cursors.WaitCursor
        DoEvents()
        ' Keys are the layer ids taken from the row Tags. Each key starts with an empty id
        ' collection, which the model-space scan below fills.
        Dim DicLay As New Dictionary(Of ObjectId, ObjectIdCollection)
        For Each Rowx As DataGridViewRow In PrcGrd.SelectedRows
            Lyid = DirectCast(PrcGrd.Rows(Rowx.Index).Tag, ObjectId)
            DicLay.Add(Lyid, New ObjectIdCollection)
        Next

        ' Only model space is scanned, so entities on paper layouts are never exported. Entities
        ' on layers that are not selected are skipped by the ContainsKey test.
        Using BltTab As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead)
            Dim MspId As ObjectId
            MspId = BltTab.Item(BlockTableRecord.ModelSpace)
            Using BltRec As BlockTableRecord = MspId.GetObject(OpenMode.ForRead)
                Dim EntId As ObjectId
                For Each EntId In BltRec
                    Using Objx As Entity = TrnAct.GetObject(EntId, OpenMode.ForRead)
                        If DicLay.ContainsKey(Objx.LayerId) Then
                            DicLay(Objx.LayerId).Add(Objx.ObjectId)
                        End If
                    End Using
                Next
            End Using
        End Using
        Dim Laytb As LayerTableRecord
        Dim OutFil As String
        For Each KvpLay As KeyValuePair(Of ObjectId, ObjectIdCollection) In DicLay
            Laytb = TrnAct.GetObject(KvpLay.Key, OpenMode.ForRead)
            ' Each file is named after its layer, so a layer called Walls becomes Walls.dwg in the
            ' chosen folder.
            OutFil = PthInf.SelectedPath & "/" & Laytb.Name & ".dwg"
            ' The new database is built with a default drawing and is not tied to an open
            ' document, so it exists only until SaveAs writes it.
            Using Datx As New Database(True, False)
                With Datx
                    .Regenmode = True
                    ' Copies the layer's entities into the new drawing's model space. Replace lets
                    ' incoming symbol records such as layers and linetypes overwrite same-named
                    ' defaults in the new database.
                    DatBas.WblockCloneObjects(KvpLay.Value, SymbolUtilityServices.GetBlockModelSpaceId(Datx), New IdMapping,
                        DuplicateRecordCloning.Replace, False)
                    Call DbZoomExtents(Datx)
                    ' An existing drawing of the same name is first copied to a .bak file,
                    ' replacing any earlier .bak. File.Delete does nothing when the .bak is
                    ' absent.
                    If File.Exists(OutFil) Then
                        Dim BakFil As String = Path.ChangeExtension(OutFil, "bak")
                        File.Delete(BakFil)
                        File.Copy(OutFil, BakFil)
                    End If
                    .SaveAs(OutFil, DwgVersion.Newest)
                End With
            End Using
            ' Lc counts the files written, one for each dictionary entry, and is reported in the
            ' message below.
            Lc += 1
        Next
        Cursor = Cursors.Default
        DoEvents()
        MsgBox("Total of (" & Lc.ToString & ") layers written to files.", MsgBoxStyle.Information, Text)
    End Sub


    '============================
    'LAYER DRAW ORDER IMPORT DAT
    '============================
    Private Sub OrdImp_Click(sender As Object, e As EventArgs)
        Using OpnFio As New OpenFileDialog
            With OpnFio
                ' Uses the same .lod extension that OrdExp_Click writes.
                .Filter = "Layer Order Files (*.lod)|*.lod"
                .Title = "Select Data File"
                If .ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
            End With
        End Using
    End Sub


    '================================
    'LAYER DRAW ORDER EXPORT DAT FILE
    '================================
    Private Sub OrdExp_Click(sender As Object, e As EventArgs)
        Using SavDlg As New SaveFileDialog
            With SavDlg
                .Filter = "Layer Order Files (*.lod)|*.lod"
                .Title = "Specify Data File"
                If .ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
            End With
            ' False overwrites any existing file, and Encoding.Default writes text in the system
            ' ANSI code page.
            Using WrtFio As New StreamWriter(SavDlg.FileName, False, Encoding.Default)
                ' The file begins with a title line followed by a format version line.
                WrtFio.WriteLine("ToolPac Layer Order")
                WrtFio.WriteLine("1.0")
                Using BltTab As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
                    Dim MspId As ObjectId
                    MspId = BltTab.Item(BlockTableRecord.ModelSpace)
                    For Each Bltid As ObjectId In BltTab
                        Using BltRec As BlockTableRecord = TrnAct.GetObject(Bltid, OpenMode.ForRead, False)
                            ' Only layout records are visited, and model space is excluded by the
                            ' MspId test.
                            If BltRec.IsLayout Then
                                If BltRec.ObjectId = MspId Then Continue For
                                Dim XLayout As Layout = TrnAct.GetObject(BltRec.LayoutId, OpenMode.ForRead)
                            End If
                        End Using
                    Next
                End Using
                WrtFio.Close()
            End Using
        End Using
    End Sub


    Private Sub OrderProcess()
        Dim DatTim As Date = Now
        Dim EdtLst As New List(Of String)
        ' Collects the names of the visible rows in grid order, so rows hidden by a filter are
        ' left out of the reordering.
        For Each RowPrc As DataGridViewRow In PrcGrd.Rows
            If RowPrc.Visible = True Then
                EdtLst.Add(RowPrc.Cells("LayNam").Value)
            End If
        Next
        ' The list is reversed so the bottom row is moved to the top first and the top row last.
        ' With rows A, B, C the moves run C, B, A, which leaves A uppermost, then B, then C.
        EdtLst.Reverse()
        Dim LoopCnt As Integer = 1
        ' The current space and its draw order table are opened for write because MoveToTop
        ' changes the table.
        Dim RecRow As BlockTableRecord = TrnAct.GetObject(DatBas.CurrentSpaceId, OpenMode.ForWrite)
        Dim RecDrw As DrawOrderTable = TrnAct.GetObject(RecRow.DrawOrderTableId, OpenMode.ForWrite)
        Dim LayOut As Layout = TrnAct.GetObject(RecRow.LayoutId, OpenMode.ForRead)
        ProgressInit(ActEdt, "Processing: ", EdtLst.Count)
        For Each EdtPrc As String In EdtLst
            Dim PmpUsr As Bricscad.EditorInput.PromptSelectionResult
            Dim FlrVal(1) As TypedValue
            ' Two filter values select entities that are on the layer and also belong to the
            ' current space's layout.
            FlrVal.SetValue(New TypedValue(DxfCode.LayerName, SupExtLayer.EscWild(EdtPrc)), 0)
            FlrVal.SetValue(New TypedValue(DxfCode.LayoutName, LayOut.LayoutName), 1)
            Dim UsrFlt As New Bricscad.EditorInput.SelectionFilter(FlrVal)
            PmpUsr = ActEdt.SelectAll(UsrFlt)
            ' A layer with no matching entities gives a Nothing value and is skipped, but the
            ' progress bar still advances for it.
            If PmpUsr.Value IsNot Nothing Then
                RecDrw.MoveToTop(New ObjectIdCollection(PmpUsr.Value.GetObjectIds))
            End If
            ProgressBump(ActEdt)
            LoopCnt += 1
        Next
        ProgressStop(ActEdt)
    End Sub

    '===========================
    'PURGE LAYER ORDER PROPERTY
    '===========================
    Private Sub OrderPurge()
        Using BltTab As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim MspId As ObjectId
            MspId = BltTab.Item(BlockTableRecord.ModelSpace)
            Using BltRec As BlockTableRecord = TrnAct.GetObject(DatBas.CurrentSpaceId, OpenMode.ForRead)
                ' The branch mirrors OrderSave: layer records hold the order in model space, and
                ' the space record holds it in a layout.
                If BltRec.ObjectId = MspId Then
                    Using LayTab As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead, False)
                        Dim Lay1 As LayerTableRecord
                        For Each LayId As ObjectId In LayTab
                            Lay1 = TrnAct.GetObject(LayId, OpenMode.ForWrite)
                            ' A buffer holding only the application name removes that
                            ' application's XData from the record. The registered application name
                            ' itself stays in the drawing, so OrderWasUsed still returns True
                            ' afterwards.
                            Lay1.XData = New ResultBuffer(New TypedValue(1001, AppNam))
                        Next
                    End Using
                Else
                    BltRec.UpgradeOpen()
                    BltRec.XData = New ResultBuffer(New TypedValue(1001, AppNam))
                End If
            End Using
        End Using
    End Sub


    '==============================
    'RESTORE MODE LAYER DRAW ORDER
    '==============================
    Private Function OrderRestore() As Boolean
        Dim Rslt As Boolean = False
        ' Returns False at once when AppNam was never registered. Every exit goes through ExitRst,
        ' which sets OrdTog to the result.
        If OrderWasUsed() = False Then GoTo ExitRst
        Using BltTab As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim MspId As ObjectId
            MspId = BltTab.Item(BlockTableRecord.ModelSpace)
            Using BltRec As BlockTableRecord = TrnAct.GetObject(DatBas.CurrentSpaceId, OpenMode.ForRead)
                If BltRec.ObjectId = MspId Then
                    Dim XAll As Boolean = True
                    ' A temporary text column carries the sort keys. It is appended last, which is
                    ' why RemoveAt(ColumnCount - 1) removes it after sorting.
                    PrcGrd.Columns.Add("_TEMPSORT", "")
                    Dim OstStr As String
                    For Each GrdRow As DataGridViewRow In PrcGrd.Rows
                        ' Rows without stored data keep 99999999 and sink below every stored row.
                        OstStr = "99999999"
                        Dim LayId As ObjectId = DirectCast(PrcGrd.Rows(GrdRow.Index).Tag, ObjectId)
                        Dim Lay1 As LayerTableRecord = TrnAct.GetObject(LayId, OpenMode.ForRead)
                        Dim XReb As ResultBuffer = Lay1.GetXDataForApplication(AppNam)
                        If XReb Is Nothing = False Then
                            Dim Drs As ResultBufferEnumerator = XReb.GetEnumerator
                            Dim Tvx As TypedValue
                            While Drs.MoveNext
                                Tvx = Drs.Current
                                If Tvx.TypeCode = 1071 Then
                                    ' The index is zero-padded to eight digits so the text sort
                                    ' matches the numeric order. For example, "00000002" sorts
                                    ' before "00000010", whereas "2" would sort after "10".
                                    OstStr = Format(Tvx.Value, "00000000")
                                End If
                            End While
                            ' One layer carrying AppNam XData, even without a 1071 value, is
                            ' enough to make the restore report success.
                            XAll = False
                        End If
                        GrdRow.Cells("_TEMPSORT").Value = OstStr
                    Next
                    PrcGrd.Sort(PrcGrd.Columns("_TEMPSORT"), ListSortDirection.Ascending)
                    PrcGrd.Columns.RemoveAt(PrcGrd.ColumnCount - 1)
                    For Each XCl As DataGridViewColumn In PrcGrd.Columns
                        ' Programmatic mode stops header clicks from re-sorting the grid and
                        ' undoing the restored order.
                        XCl.SortMode = DataGridViewColumnSortMode.Programmatic
                    Next
                    If XAll = False Then
                        Rslt = True
                    End If
                    GoTo ExitRst
                End If
                Dim XbfDrw As ResultBuffer = BltRec.GetXDataForApplication(AppNam)
                ' A layout whose space record has no AppNam XData reports False and leaves the
                ' grid order unchanged.
                If XbfDrw Is Nothing Then GoTo ExitRst
                PrcGrd.Columns.Add("_TEMPSORT", "")
                For Each GrdRow As DataGridViewRow In PrcGrd.Rows
                    GrdRow.Cells("_TEMPSORT").Value = "99999999"
                Next
                Dim DrwInd As Integer = 0
                Dim Drs1 As ResultBufferEnumerator = XbfDrw.GetEnumerator
                Dim Tvx1 As TypedValue
                Dim LyrNam As String
                While Drs1.MoveNext
                    Tvx1 = Drs1.Current
                    ' Names are matched case-insensitively to the LayNam cells, and only the first
                    ' matching row is used. DrwInd advances for every stored name, even one with
                    ' no matching row. With stored names X, Y, Z and Y absent from the grid, X
                    ' gets 00000000 and Z gets 00000002.
                    If Tvx1.TypeCode = 1003 Then
                        LyrNam = CStr(Tvx1.Value)
                        For Each GrdRow As DataGridViewRow In PrcGrd.Rows
                            If GrdRow.Cells("LayNam").Value.ToString.ToUpper = LyrNam.ToUpper Then
                                GrdRow.Cells("_TEMPSORT").Value = Format(DrwInd, "00000000")
                                Exit For
                            End If
                        Next
                        DrwInd += 1
                    End If
                End While
                PrcGrd.Sort(PrcGrd.Columns("_TEMPSORT"), ListSortDirection.Ascending)
                PrcGrd.Columns.RemoveAt(PrcGrd.ColumnCount - 1)
                For Each XCl As DataGridViewColumn In PrcGrd.Columns
                    XCl.SortMode = DataGridViewColumnSortMode.Programmatic
                Next
                Rslt = True
            End Using
        End Using
ExitRst:
        OrdTog.Checked = Rslt
        Return Rslt
    End Function


    '===========================
    'SAVE LAYER DRAW ORDER DATA
    '===========================
    Private Function OrderSave() As Boolean
        Dim Rslt As Boolean = False
        Dim RegApp As RegAppTable
        ' The application name must be registered in the RegApp table before any record can carry
        ' XData under it. Registering it here is also what later makes OrderWasUsed return True.
        RegApp = DirectCast(
        TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite), RegAppTable)
        If RegApp.Has(AppNam) = False Then
            Dim RaTbx As New RegAppTableRecord
            RaTbx.Name = AppNam
            RegApp.Add(RaTbx)
            TrnAct.AddNewlyCreatedDBObject(RaTbx, True)
        End If
        Using BltTab As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim MspId As ObjectId
            MspId = BltTab.Item(BlockTableRecord.ModelSpace)
            Using BltRec As BlockTableRecord = DirectCast(TrnAct.GetObject(DatBas.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
                If BltRec.ObjectId = MspId Then
                    ' In model space each layer record gets its own buffer: the application name,
                    ' a "1.0" version string and the row index, where 0 is the top row.
                    ' OrderRestore later sorts by this 1071 value.
                    For Each GrdRow As DataGridViewRow In PrcGrd.Rows
                        Dim LayId As ObjectId = DirectCast(PrcGrd.Rows(GrdRow.Index).Tag, ObjectId)
                        Dim Lyr As LayerTableRecord = TrnAct.GetObject(LayId, OpenMode.ForWrite, False)
                        Using XbfDrw As New ResultBuffer
                            XbfDrw.Add(New TypedValue(1001, AppNam))
                            XbfDrw.Add(New TypedValue(1000, "1.0"))
                            XbfDrw.Add(New TypedValue(1071, GrdRow.Index))
                            Lyr.XData = XbfDrw
                        End Using
                    Next
                    Rslt = True
                    ' Skips the layout branch below; a model-space save always returns True.
                    GoTo ExitBlt1
                End If
                ' In a layout, a single buffer on the current space record lists every row's layer
                ' name in grid order, and OrderRestore turns each name's position back into a sort
                ' key.
                BltRec.UpgradeOpen()
                Using XbfDrw As New ResultBuffer
                    XbfDrw.Add(New TypedValue(1001, AppNam))
                    XbfDrw.Add(New TypedValue(1000, "1.0"))
                    Dim LayNot As LayerTableRecord
                    For Each GrdRow As DataGridViewRow In PrcGrd.Rows
                        Dim LayId As ObjectId = DirectCast(PrcGrd.Rows(GrdRow.Index).Tag, ObjectId)
                        LayNot = TrnAct.GetObject(LayId, OpenMode.ForRead, False)
                        XbfDrw.Add(New TypedValue(1003, LayNot.Name))
                    Next
                    BltRec.XData = XbfDrw
                End Using
                Rslt = True
            End Using
        End Using
ExitBlt1:
        Return Rslt
    End Function

    Private Sub OrdMbt_Click(sender As Object, e As EventArgs) Handles OrdMbt.Click
        ' The button is disabled while its Move call runs, and DoEvents repaints it, so repeated
        ' clicks cannot start a second move until the first finishes. The other three move buttons
        ' follow the same pattern.
        OrdMbt.Enabled = False
        DoEvents()
        MoveRowsToBottom(PrcGrd)
        OrdMbt.Enabled = True
        DoEvents()
    End Sub

    Private Sub OrdMup_Click(sender As Object, e As EventArgs) Handles OrdMup.Click
        OrdMup.Enabled = False
        DoEvents()
        MoveRowsUp(PrcGrd)
        OrdMup.Enabled = True
        DoEvents()
    End Sub

    Private Sub OrdMdn_Click(sender As Object, e As EventArgs) Handles OrdMdn.Click
        OrdMdn.Enabled = False
        DoEvents()
        MoveRowsDown(PrcGrd)
        OrdMdn.Enabled = True
        DoEvents()
    End Sub

    Private Sub OrdMtp_Click(sender As Object, e As EventArgs) Handles OrdMtp.Click
        OrdMtp.Enabled = False
        DoEvents()
        MoveRowsToTop(PrcGrd)
        OrdMtp.Enabled = True
        DoEvents()
    End Sub

    Private Sub OrdTog_CheckedChanged(sender As Object, e As EventArgs) Handles OrdTog.CheckedChanged
        Dim GrdCol As DataGridViewColumn
        ' IsInit suppresses this handler, including its changes to visibility and sort modes,
        ' while the form sets the toggle itself.
        If IsInit Then Exit Sub
        OrdMbt.Visible = OrdTog.Checked
        OrdMdn.Visible = OrdTog.Checked
        OrdMtp.Visible = OrdTog.Checked
        OrdMup.Visible = OrdTog.Checked
        OrdTog.ToolTipText = "DrawOrder " & IIf(OrdTog.Checked, "Enabled", "Disabled")
        ' When order mode is off, header clicks sort the grid automatically. When it is on,
        ' sorting is programmatic so manual order is kept. Columns named in PicLst keep their sort
        ' mode either way.
        For Each GrdCol In PrcGrd.Columns
            If PicLst.Contains(GrdCol.Name) Then Continue For
            If OrdTog.Checked = False Then
                GrdCol.SortMode = DataGridViewColumnSortMode.Automatic
            Else
                GrdCol.SortMode = DataGridViewColumnSortMode.Programmatic
            End If
        Next

    End Sub

    Private Sub OrdTog_Click(sender As Object, e As EventArgs) Handles OrdTog.Click
        Dim Reply As MsgBoxResult
        ' When the toggle reads unchecked and AppNam is registered, the user may purge the stored
        ' order for the current space. Answering No leaves the XData in place.
        If OrdTog.Checked = False And OrderWasUsed() Then
            Reply = MsgBox("Delete layer ordering information stored for this layout?", MsgBoxStyle.YesNo, Text)
            If Reply = vbYes Then OrderPurge()
        End If
    End Sub

    Private Function OrderWasUsed() As Boolean
        Dim BltTab As RegAppTable
        BltTab = DirectCast(TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForRead), RegAppTable)
        ' Checks only whether the application name is registered. OrderSave adds it and nothing
        ' here removes it, so the result does not show whether any record still carries order
        ' data.
        Return BltTab.Has(AppNam)
    End Function

    Private Sub LayGrd_MouseDown(sender As Object, e As MouseEventArgs) Handles PrcGrd.MouseDown
        If OrdTog.Checked Then
            ' Remembers the pressed row and builds a box of the system drag size centred on the
            ' press point. Pressing outside any row (index -1) clears the box, so no drag can
            ' start.
            DrgInd = PrcGrd.HitTest(e.X, e.Y).RowIndex
            If DrgInd <> -1 Then
                Dim DrgSiz As Size = SystemInformation.DragSize
                DrgBox = New Rectangle(New Point(e.X - (DrgSiz.Width \ 2), e.Y - (DrgSiz.Height \ 2)), DrgSiz)
            Else
                DrgBox = Rectangle.Empty
            End If
        End If
    End Sub

    Private Sub LayGrd_MouseMove(sender As Object, e As MouseEventArgs) Handles PrcGrd.MouseMove
        If OrdTog.Checked Then
            If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
                If DrgBox <> Rectangle.Empty Then
                    ' A drag starts only after the pointer leaves the box with the left button
                    ' held, so a plain click still just selects a row.
                    If DrgBox.Contains(e.X, e.Y) = False Then
                        Dim XDif As DragDropEffects = PrcGrd.DoDragDrop(PrcGrd.Rows(DrgInd), DragDropEffects.Move)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub LayGrd_DragOver(sender As Object, e As DragEventArgs) Handles PrcGrd.DragOver
        If OrdTog.Checked Then
            e.Effect = DragDropEffects.Move
            ' DragEventArgs coordinates are in screen space. Within 40 pixels of the grid's top
            ' edge the grid scrolls up one row, and within 10 pixels of its bottom edge it scrolls
            ' down one row.
            If e.Y <= Me.PointToScreen(PrcGrd.Location).Y + 40 AndAlso PrcGrd.FirstDisplayedScrollingRowIndex > 0 Then
                PrcGrd.FirstDisplayedScrollingRowIndex -= 1
            End If
            If e.Y >= Me.PointToScreen(New Point(PrcGrd.Location.X + PrcGrd.Width, PrcGrd.Location.Y + PrcGrd.Height)).Y - 10 AndAlso PrcGrd.FirstDisplayedScrollingRowIndex < PrcGrd.RowCount - 1 Then
                PrcGrd.FirstDisplayedScrollingRowIndex += 1
            End If
            Dim CliPnt As Point = PrcGrd.PointToClient(New Point(e.X, e.Y))
            Dim IndNew As Integer = PrcGrd.HitTest(CliPnt.X, CliPnt.Y).RowIndex
            ' The row moves live on each DragOver rather than at the drop. It is removed from
            ' DrgInd and reinserted at the row under the pointer, and DrgInd is updated so the
            ' next event removes it from its new place. Dragging row 2 over row 5 leaves it at
            ' index 5 with DrgInd set to 5.
            If IndNew > -1 AndAlso IndNew <= PrcGrd.RowCount AndAlso e.Data.GetDataPresent(GetType(DataGridViewRow)) Then
                Dim DrgRow As DataGridViewRow = DirectCast(e.Data.GetData((GetType(DataGridViewRow))), DataGridViewRow)
                PrcGrd.Rows.RemoveAt(DrgInd)
                PrcGrd.Rows.Insert(IndNew, DrgRow)
                PrcGrd.CurrentCell = Nothing
                DrgRow.Selected = True
                DrgInd = IndNew
            End If
        End If
    End Sub


    '==============================
    'GENERATE EMPTY LAYTABLE
    '==============================
    Private Function TableEmpty() As System.Data.DataTable
        ' Builds a table with thirteen typed columns and no rows. LayNam is also the cell name the
        ' order routines read from the grid rows.
        Dim Tbl As New System.Data.DataTable
        Tbl.Columns.Add("LaySta", GetType(Boolean))
        Tbl.Columns.Add("LayNam", GetType(String))
        Tbl.Columns.Add("LayOff", GetType(Boolean))
        Tbl.Columns.Add("LayFrz", GetType(Boolean))
        Tbl.Columns.Add("LayLok", GetType(Boolean))
        Tbl.Columns.Add("LayCol", GetType(String))
        Tbl.Columns.Add("LayLtp", GetType(String))
        Tbl.Columns.Add("LayLwt", GetType(Int16))
        Tbl.Columns.Add("LayTrn", GetType(Int16))
        Tbl.Columns.Add("LayPst", GetType(String))
        Tbl.Columns.Add("LayPlt", GetType(Boolean))
        Tbl.Columns.Add("LayNvf", GetType(Boolean))
        Tbl.Columns.Add("LayDes", GetType(String))
        Return Tbl
    End Function

End Class
