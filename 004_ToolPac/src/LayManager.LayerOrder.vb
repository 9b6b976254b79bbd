' Stores and restores a user-chosen layer order for the layer grid PrcGrd, and lets the user
' change that order with move buttons or by dragging rows. OrderSave writes the grid's current row
' order into the drawing as xdata under the application name AppNam. In model space each layer
' record gets its row index; on a layout the layout's block record gets a list of layer names.
' OrderRestore reads that xdata back and sorts the grid on a temporary text column, then sets
' OrdTog. The checked state of OrdTog decides whether dragging works and whether column headers
' sort the grid. TablePost writes a DataTable of layer properties into the layer table, creating
' missing layers, and refreshes the matching grid rows; all database work goes through the shared
' DatBas and TrnAct.
Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices
Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Registered application name under which both the model space and the layout ordering xdata
    ''' are written and read; OrderWasUsed tests only whether this name is registered.
    ''' </summary>
    Private Const AppNam As String = "DSTP_LAYTBLMAN"
    ''' <summary>
    ''' While True, OrdTog_CheckedChanged returns at once, so setting OrdTog.Checked does not change
    ''' button visibility or column sort modes.
    ''' </summary>
    Private IsInit As Boolean

    Private Function OrderRestore() As Boolean
        'restores layer order information from drawing database
        Dim RetVal As Boolean = False
        ' If the name was never registered, nothing is read, RetVal stays False and the toggle
        ' ends up unchecked.
        If (OrderWasUsed()) Then
            Using BLKTBL As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
                Dim BLKRCSPCLID As ObjectId = BLKTBL(BlockTableRecord.ModelSpace)
                Using BLKRCSPC As BlockTableRecord = TrnAct.GetObject(DatBas.CurrentSpaceId, OpenMode.ForRead)
                    ' Comparing the current space with the model space id picks the storage
                    ' scheme: per-layer xdata for model space, a name list on the block record for
                    ' a layout.
                    If (BLKRCSPC.ObjectId = BLKRCSPCLID) Then
                        'model space
                        Dim IsMod As Boolean = True
                        ' The temporary column holds eight-digit zero-padded text so that a text
                        ' sort matches numeric order: index 7 becomes "00000007" and sorts before
                        ' "00000012", whereas "7" would sort after "12".
                        PrcGrd.Columns.Add("_TEMPSORT", "")
                        For Each PrcRow As DataGridViewRow In PrcGrd.Rows
                            ' A layer with no stored index keeps "99999999", so it sorts after
                            ' every layer that has one.
                            Dim ColSor As String = "99999999"
                            Dim LayRcdId As ObjectId = CType(PrcGrd.Rows(PrcRow.Index).Tag, ObjectId)
                            Dim ExtRcd As ResultBuffer = CType(TrnAct.GetObject(LayRcdId, OpenMode.ForRead), LayerTableRecord).GetXDataForApplication(AppNam)
                            If (ExtRcd IsNot Nothing) Then
                                For Each TypVal As TypedValue In ExtRcd
                                    ' Reads the 32-bit integer value that OrderSave writes with
                                    ' code 1071; if more than one is present, the last one wins.
                                    If (TypVal.TypeCode = 1071) Then
                                        'row index to int from int32 object
                                        ColSor = Format(TypVal.Value, "00000000")
                                    End If
                                Next
                                ' The result is True only if at least one layer carried xdata for
                                ' this application.
                                IsMod = False
                            End If
                            PrcRow.Cells("_TEMPSORT").Value = ColSor
                        Next
                        PrcGrd.Sort(PrcGrd.Columns("_TEMPSORT"), System.ComponentModel.ListSortDirection.Ascending)
                        ' Removes the last column, which is the temporary column because it was
                        ' added last.
                        PrcGrd.Columns.RemoveAt(PrcGrd.ColumnCount - 1)
                        For Each GrdCol As DataGridViewColumn In PrcGrd.Columns
                            ' Programmatic mode stops a header click from re-sorting the grid and
                            ' losing the restored order.
                            GrdCol.SortMode = DataGridViewColumnSortMode.Programmatic
                        Next
                        If (Not IsMod) Then RetVal = True
                    Else
                        'paper space
                        Dim PapExt As ResultBuffer = BLKRCSPC.GetXDataForApplication(AppNam)
                        If (PapExt IsNot Nothing) Then
                            PrcGrd.Columns.Add("_TEMPSORT", "")
                            For Each PrcRow As DataGridViewRow In PrcGrd.Rows
                                PrcRow.Cells("_TEMPSORT").Value = "99999999"
                            Next
                            ' RowInd advances for every stored name, even one with no matching
                            ' grid row, so gaps remain in the order. For example, the names A, X,
                            ' B with X missing give A index 0 and B index 2.
                            Dim RowInd As Integer = 0
                            For Each TypVal As TypedValue In PapExt
                                If (TypVal.TypeCode = 1003) Then
                                    Dim LayNam As String = TypVal.Value
                                    For Each PrcRow As DataGridViewRow In PrcGrd.Rows
                                        ' Matching is case-insensitive and stops at the first row
                                        ' with that name.
                                        If (PrcRow.Cells("LayNam").Value.ToString.ToUpper = LayNam.ToUpper) Then
                                            PrcRow.Cells("_TEMPSORT").Value = Format(RowInd, "00000000")
                                            Exit For
                                        End If
                                    Next
                                    RowInd += 1
                                End If
                            Next
                            PrcGrd.Sort(PrcGrd.Columns("_TEMPSORT"), System.ComponentModel.ListSortDirection.Ascending)
                            PrcGrd.Columns.RemoveAt(PrcGrd.ColumnCount - 1)
                            For Each GrdCol As DataGridViewColumn In PrcGrd.Columns
                                GrdCol.SortMode = DataGridViewColumnSortMode.Programmatic
                            Next
                            ' True whenever the layout carries xdata, even if none of the stored
                            ' names matched a row.
                            RetVal = True
                        End If
                    End If
                End Using
            End Using
        End If
        'set checkbox state before return
        OrdTog.Checked = RetVal
        Return RetVal
    End Function

    Private Function OrderSave() As Boolean
        'saves layer order information to drawing database
        Dim RetVal As Boolean = False
        ' The application name must be registered before xdata can be attached under it. Once
        ' registered, OrderWasUsed reports True for the whole drawing.
        Dim RegAppTbl As RegAppTable = TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)
        If (Not RegAppTbl.Has(AppNam)) Then
            Dim RegAppRcd As New RegAppTableRecord With {
                .Name = AppNam
                }
            RegAppTbl.Add(RegAppRcd)
            TrnAct.AddNewlyCreatedDBObject(RegAppRcd, True)
        End If
        Using BLKTBL As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim BLKRCSPCLID As ObjectId = BLKTBL(BlockTableRecord.ModelSpace)
            Using BLKRCSPC As BlockTableRecord = TrnAct.GetObject(DatBas.CurrentSpaceId, OpenMode.ForRead)
                If (BLKRCSPC.ObjectId = BLKRCSPCLID) Then
                    'model space
                    For Each PrcRow As DataGridViewRow In PrcGrd.Rows
                        ' The row Tag holds the layer's ObjectId; TablePost sets it for rows it
                        ' creates.
                        Dim LayRcdId As ObjectId = CType(PrcGrd.Rows(PrcRow.Index).Tag, ObjectId)
                        Dim LayRcd As LayerTableRecord = TrnAct.GetObject(LayRcdId, OpenMode.ForWrite, False)
                        Using ExtDat As New ResultBuffer
                            ' The 1001 group naming the application must come first, followed by
                            ' the format string and the row index. Assigning XData replaces this
                            ' application's xdata on the record.
                            ExtDat.Add(New TypedValue(1001, AppNam))
                            ExtDat.Add(New TypedValue(1000, "1.0"))
                            'row index integer from Int32 object
                            ExtDat.Add(New TypedValue(1071, PrcRow.Index))
                            LayRcd.XData = ExtDat
                        End Using
                    Next
                    RetVal = True
                Else
                    'paper space
                    BLKRCSPC.UpgradeOpen()
                    Using ExtDat As New ResultBuffer
                        ExtDat.Add(New TypedValue(1001, AppNam))
                        ExtDat.Add(New TypedValue(1000, "1.0"))
                        ' Names are added in the grid's current row order; a name's position in
                        ' the list is the order OrderRestore gives back.
                        For Each PrcRow As DataGridViewRow In PrcGrd.Rows
                            Dim LayRcdId As ObjectId = CType(PrcGrd.Rows(PrcRow.Index).Tag, ObjectId)
                            Dim LayRcd As LayerTableRecord = TrnAct.GetObject(LayRcdId, OpenMode.ForRead, False)
                            ExtDat.Add(New TypedValue(1003, LayRcd.Name))
                        Next
                        BLKRCSPC.XData = ExtDat
                    End Using
                    RetVal = True
                End If
            End Using
        End Using
        Return RetVal
    End Function

    ''' <summary>
    ''' Each move button is disabled while its move runs, and DoEvents lets the disabled and
    ''' re-enabled states repaint. The other three handlers follow the same pattern.
    ''' </summary>
    Private Sub OrdMbt_Click(sender As Object, e As EventArgs)
        OrdMbt.Enabled = False
        Call DoEvents()
        Call MoveRowsToBottom(PrcGrd)
        OrdMbt.Enabled = True
        Call DoEvents()
    End Sub

    Private Sub OrdMdn_Click(sender As Object, e As EventArgs)
        OrdMdn.Enabled = False
        Call DoEvents()
        Call MoveRowsDown(PrcGrd)
        OrdMdn.Enabled = True
        Call DoEvents()
    End Sub

    Private Sub OrdMtp_Click(sender As Object, e As EventArgs)
        OrdMtp.Enabled = False
        Call DoEvents()
        Call MoveRowsToTop(PrcGrd)
        OrdMtp.Enabled = True
        Call DoEvents()
    End Sub

    Private Sub OrdMup_Click(sender As Object, e As EventArgs)
        OrdMup.Enabled = False
        Call DoEvents()
        Call MoveRowsUp(PrcGrd)
        OrdMup.Enabled = True
        Call DoEvents()
    End Sub

    Private Sub OrdTog_CheckedChanged(sender As Object, e As EventArgs)
        If (IsInit) Then Exit Sub
        OrdMbt.Visible = OrdTog.Checked
        OrdMdn.Visible = OrdTog.Checked
        OrdMtp.Visible = OrdTog.Checked
        OrdMup.Visible = OrdTog.Checked
        OrdTog.ToolTipText = "DrawOrder " & IIf(OrdTog.Checked, "Enabled", "Disabled")
        For Each GrdCol As DataGridViewColumn In PrcGrd.Columns
            ' Columns whose names are in PicLst keep their sort mode.
            If (PicLst.Contains(GrdCol.Name)) Then Continue For
            ' With ordering off, a header click sorts the grid; with ordering on, the manual row
            ' order stays fixed.
            If (Not OrdTog.Checked) Then
                GrdCol.SortMode = DataGridViewColumnSortMode.Automatic
            Else
                GrdCol.SortMode = DataGridViewColumnSortMode.Programmatic
            End If
        Next
    End Sub

    Private Sub OrdTog_Click(sender As Object, e As EventArgs)
        ' Asks before calling OrderPurge only when the toggle is now unchecked and the application
        ' name is registered in the drawing.
        If (Not OrdTog.Checked And OrderWasUsed()) Then
            If (MsgBox("Delete layer ordering information stored for this layout?", MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes) Then
                OrderPurge()
            End If
        End If
    End Sub

    Private Function OrderWasUsed() As Boolean
        'returns ordering status without modifying checkbox state
        Dim RetVal As Boolean = False
        Dim RegAppTbl As RegAppTable = TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForRead)
        ' Checks registration only, not whether any layer or layout actually carries ordering
        ' xdata.
        RetVal = RegAppTbl.Has(AppNam)
        Return RetVal
    End Function

    Private Sub LayGrd_MouseMove(sender As Object, e As MouseEventArgs)
        'updates row position drag operation
        If (OrdTog.Checked) Then
            ' Only a drag with the left button held can move rows.
            If ((e.Button And MouseButtons.Left) <> MouseButtons.Left) Then Exit Sub
            ' A drag starts only once the pointer leaves DrgBox, so a simple click does not begin
            ' a row move.
            If (DrgBox <> Rectangle.Empty AndAlso Not DrgBox.Contains(e.X, e.Y)) Then
                PrcGrd.DoDragDrop(PrcGrd.Rows(DrgInd), DragDropEffects.Move)
            End If
        End If
    End Sub

    Private Sub LayGrd_MouseDown(sender As Object, e As MouseEventArgs)
        'starts row position drag operation
        If (OrdTog.Checked) Then
            ' HitTest returns -1 for headers or empty grid area, and no drag box is set in that
            ' case.
            DrgInd = PrcGrd.HitTest(e.X, e.Y).RowIndex
            If (DrgInd <> -1) Then
                Dim DrgSiz As Size = SystemInformation.DragSize
                ' The box is centred on the press point. With a 4x4 drag size and a press at
                ' (100,50), it spans from (98,48) to (102,52).
                DrgBox = New Rectangle(New Point(e.X - (DrgSiz.Width / 2), e.Y - (DrgSiz.Height / 2)), DrgSiz)
            Else
                DrgBox = Rectangle.Empty
            End If
        End If
    End Sub

    Private Sub LayGrd_DragOver(sender As Object, e As DragEventArgs)
        If (OrdTog.Checked) Then
            e.Effect = DragDropEffects.Move
            ' DragEventArgs coordinates are in screen space, so they are compared with
            ' PointToScreen results.
            Dim CurYpt As Integer = e.Y
            ' Hovering within 40 pixels below the grid's top edge scrolls up one row on each
            ' DragOver event.
            Dim GrdMax As Integer = Me.PointToScreen(New Point(PrcGrd.Location.X, PrcGrd.Location.Y)).Y + 40
            If (CurYpt <= GrdMax AndAlso PrcGrd.FirstDisplayedScrollingRowIndex > 0) Then
                PrcGrd.FirstDisplayedScrollingRowIndex -= 1
            End If
            ' Hovering within 10 pixels of the grid's bottom edge scrolls down one row on each
            ' DragOver event.
            GrdMax = Me.PointToScreen(New Point(PrcGrd.Location.X + PrcGrd.Width, PrcGrd.Location.Y + PrcGrd.Height)).Y - 10
            If (CurYpt >= GrdMax AndAlso PrcGrd.FirstDisplayedScrollingRowIndex < PrcGrd.RowCount - 1) Then
                PrcGrd.FirstDisplayedScrollingRowIndex += 1
            End If
            Dim ClientPoint As Point = PrcGrd.PointToClient(New Point(e.X, e.Y))
            Dim RowHitIndex As Integer = PrcGrd.HitTest(ClientPoint.X, ClientPoint.Y).RowIndex
            ' The row is moved as it is dragged: it is removed from DrgInd and inserted at the
            ' hovered index. DrgInd is then updated so that the next DragOver removes it from its
            ' new place.
            If (RowHitIndex > -1 AndAlso RowHitIndex <= PrcGrd.RowCount) Then
                Dim PrcRow As DataGridViewRow = e.Data.GetData(GetType(DataGridViewRow))
                PrcGrd.Rows.RemoveAt(DrgInd)
                PrcGrd.Rows.Insert(RowHitIndex, PrcRow)
                ' The current cell is cleared so that only the moved row shows as selected.
                PrcGrd.CurrentCell = Nothing
                PrcRow.Selected = True
                DrgInd = RowHitIndex
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds an empty table whose column names and types match the fields TablePost reads and
    ''' casts from each DataRow.
    ''' </summary>
    Private Function TableEmpty() As DataTable
        Dim DatTbl As New DataTable
        With DatTbl.Columns
            .Add("LaySta", GetType(Boolean))
            .Add("LayNam", GetType(String))
            .Add("LayOff", GetType(Boolean))
            .Add("LayFrz", GetType(Boolean))
            .Add("LayLok", GetType(Boolean))
            .Add("LayCol", GetType(String))
            .Add("LayLtp", GetType(String))
            .Add("LayLwt", GetType(Int16))
            .Add("LayTrn", GetType(Int16))
            .Add("LayPst", GetType(String))
            .Add("LayPlt", GetType(Boolean))
            .Add("LayNvf", GetType(Boolean))
            .Add("LayDes", GetType(String))
        End With
        Return DatTbl
    End Function

    Private Sub TablePost(DatTbl As DataTable)
        'posts dataset to overview grid within drawing context, creates layer as needed, in some cases relationship is datatable > gridtable
        Dim GrdRowIdx As Integer = -1
        Dim LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForWrite, False)
        Dim LinTbl As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
        For Each DatRow As DataRow In DatTbl.Rows
            Dim LayNam As String = DatRow("LayNam")
            Dim LayRcd As LayerTableRecord = Nothing
            ' A missing layer is added to the table and gets a new grid row tagged with its id; an
            ' existing layer's row is found with FindRecord.
            If Not LayTbl.Has(LayNam) Then
                'table update pass will make new layer where requested by lisp code end process
                LayRcd = New LayerTableRecord With {
                    .Name = LayNam
                    }
                LayTbl.Add(LayRcd)
                TrnAct.AddNewlyCreatedDBObject(LayRcd, True)
                GrdRowIdx = PrcGrd.Rows.Add
                PrcGrd.Rows(GrdRowIdx).Tag = LayRcd.ObjectId
            Else
                LayRcd = LayTbl(LayNam).GetObject(OpenMode.ForWrite, False)
                GrdRowIdx = FindRecord(LayRcd.ObjectId)
            End If
            LayRcd.IsOff = DatRow("LayOff")
            ' The current layer is never frozen, so the frozen flag is skipped for it.
            If (LayRcd.ObjectId <> DatBas.Clayer) Then
                LayRcd.IsFrozen = DatRow("LayFrz")
            End If
            LayRcd.IsLocked = DatRow("LayLok")
            Dim RcdCol As String = DatRow("LayCol")
            ' The colour text is either a single index number or "r,g,b"; for example, "255,128,0"
            ' gives FromRgb(255,128,0).
            If (Not RcdCol.Contains(",")) Then
                LayRcd.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, RcdCol)
            Else
                Dim RcdSpl() As String = RcdCol.Split(","c)
                LayRcd.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(CInt(RcdSpl(0)), CInt(RcdSpl(1)), CInt(RcdSpl(2)))
            End If
            Dim RcdLtp As String = DatRow("LayLtp")
            ' Tries to load a missing linetype from ACAD.LIN. A failed load is ignored, and the
            ' layer falls back to Continuous.
            If (Not LinTbl.Has(RcdLtp)) Then
                Try
                    LinTbl.Database.LoadLineTypeFile(RcdLtp, "ACAD.LIN")
                Catch ex As Exception
                    'unable to load linetype, continuous is loaded by default in database
                End Try
            End If
            If (LinTbl.Has(RcdLtp)) Then
                LayRcd.LinetypeObjectId = TrnAct.GetObject(LinTbl(RcdLtp), OpenMode.ForRead).ObjectId
            Else
                LayRcd.LinetypeObjectId = TrnAct.GetObject(LinTbl("Continuous"), OpenMode.ForRead).ObjectId
            End If
            LayRcd.LineWeight = DatRow("LayLwt")
            Dim RcdTrn As String = DatRow("LayTrn")
            ' The percentage is turned into an alpha byte: 30 gives 255*70\100 = 178. "0" or
            ' non-numeric text leaves the layer's transparency unchanged.
            If (RcdTrn <> "0" AndAlso IsNumeric(RcdTrn)) Then
                Dim IntTrn As Integer = RcdTrn
                Dim ByteTrn As Byte = CType((255 * (100 - IntTrn) \ 100), Byte)
                LayRcd.Transparency = New Autodesk.AutoCAD.Colors.Transparency(ByteTrn)
            End If
            ' The plot style name is written only when PstEna is set.
            If (PstEna) Then
                LayRcd.PlotStyleName = DatRow("LayPst")
            End If
            LayRcd.IsPlottable = DatRow("LayPlt")
            LayRcd.ViewportVisibilityDefault = DatRow("LayNvf")
            LayRcd.Description = DatRow("LayDes")
            ' Refreshes the grid row from the record before the record is disposed.
            Call RowUpdate(GrdRowIdx, LayRcd, False)
            LayRcd.Dispose()
        Next
        'sorts table and clears current cell
        PrcGrd.Sort(PrcGrd.Columns("LayNam"), System.ComponentModel.ListSortDirection.Ascending)
        PrcGrd.CurrentCell = Nothing
        ' When StaScn is set, usage data is generated and every row is refreshed a second time
        ' with the flag set to True.
        If (StaScn) Then
            Call LayTbl.GenerateUsageData()
            For Each PrcRow As DataGridViewRow In PrcGrd.Rows
                Dim LayRcdId As ObjectId = CType(PrcGrd.Rows(PrcRow.Index).Tag, ObjectId)
                Dim LayRcd As LayerTableRecord = TrnAct.GetObject(LayRcdId, OpenMode.ForRead)
                Call RowUpdate(PrcRow.Index, LayRcd, True)
            Next
        End If
    End Sub

End Class
