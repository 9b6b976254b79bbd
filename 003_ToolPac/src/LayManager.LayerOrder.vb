Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports System.Windows.Forms
Imports System.Linq

Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

    '----------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------
    'GLOBAL VARIABLE DECLARATION

    'AutoCAD information
    'Picklist of column headers
    'Scan/Pstyle Enabled
    'Holds a "Drag Box" when items are dragged

    'Controls

    '-----------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------
    'FOR GRID ORDERING

    Private Function OrderRestore() As Boolean

        'Result default false
        Dim bRes As Boolean = False

        'If its been used
        If OrderWasUsed() Then

            'Open the block table for read
            Using blkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)

                'If we have the model space active
                Dim blkRecId As ObjectId = blkTbl(BlockTableRecord.ModelSpace)

                'Check the current space - if its model - just sort the grid
                Using blkRecCur As BlockTableRecord = DirectCast(TrnAct.GetObject(DatBas.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)

                    'Test or extract data from the XRecord
                    If blkRecCur.ObjectId = blkRecId Then

                        'Order flag
                        Dim bAllOrd As Boolean = True

                        'Init strng to store order string
                        Dim sOrdEnt As String
                        ' Model space keeps the order as an integer on each layer. A layout keeps
                        ' one list of layer names on its own block record. Both are written by
                        ' OrderSave.
                        Dim PncObjId As ObjectId
                        Dim LrcId As ObjectId

                        'Add temp ordering column
                        PrcGrd.Columns.Add("_TEMPSORT", "")

                        'Loop through each row
                        For Each PrcGrdRow As DataGridViewRow In PrcGrd.Rows

                            'Init to high number
                            sOrdEnt = "99999999"

                            'Assign the object
                            PncObjId = CType(PrcGrd.Rows(PrcGrdRow.Index).Tag, ObjectId)

                            'Get the layer and its lock data
                            Dim EntXdt As ResultBuffer
                            Dim LrcTblRec As LayerTableRecord = DirectCast(TrnAct.GetObject(PncObjId, OpenMode.ForRead), LayerTableRecord)
                            ' The row Tag holds the layer's ObjectId, so this record is the same
                            ' layer the row shows.
                            EntXdt = LrcTblRec.GetXDataForApplication(AppNam)

                            'Test for break
                            If IsNothing(EntXdt) = False Then
                                ' Any layer with this app's xdata clears bAllOrd, so the result is
                                ' True when at least one layer had a stored position.
                                For Each trvPrm As TypedValue In EntXdt
                                    ' 1071 is the 32-bit integer that OrderSave writes for each
                                    ' layer. Eight-digit zero padding makes the text sort match
                                    ' the number order.
                                    If trvPrm.TypeCode = 1071 Then
                                        'Convert to a sortable data item
                                        sOrdEnt = Format(trvPrm.Value, "00000000")
                                    End If
                                Next
                                'A value of true would have changed during system transaction - thus pencentre was present
                                bAllOrd = False
                            End If

                            'Assign the value
                            PrcGrdRow.Cells("_TEMPSORT").Value = sOrdEnt

                        Next

                        'Sort
                        PrcGrd.Sort(PrcGrd.Columns("_TEMPSORT"), System.ComponentModel.ListSortDirection.Ascending)

                        'Remove the temp column
                        PrcGrd.Columns.RemoveAt(PrcGrd.ColumnCount - 1)

                        'Set the column ordering to programmtic
                        For Each PrcColLoo As DataGridViewColumn In PrcGrd.Columns
                            ' Programmatic stops a header click from re-sorting and throwing away
                            ' the restored order.
                            PrcColLoo.SortMode = DataGridViewColumnSortMode.Programmatic
                        Next

                        '----------------------------------------------------------
                        'NOTE - BELIEVE VERY UNCOMMON FOR XDATA TO BE PARTIALLY APPLIED
                        '----------------------------------------------------------
                        'Test - set the true value to outer variable
                        If bAllOrd = False Then
                            'Full order
                            bRes = True
                        End If


                    Else

                        'XData
                        Dim XDatRes As ResultBuffer
                        ' A layout stores its order on its own block record, so each layout can
                        ' keep a different order.
                        XDatRes = blkRecCur.GetXDataForApplication(AppNam)

                        'Test for break
                        If IsNothing(XDatRes) = False Then

                            'Add temp ordering column
                            Dim iOrdVal As Integer = 0
                            ' This must be the last column added, because it is removed later with
                            ' ColumnCount - 1.
                            PrcGrd.Columns.Add("_TEMPSORT", "")

                            'Deafult to very high order (max long 8 digit 99999999)
                            For Each PrcGrdRow As DataGridViewRow In PrcGrd.Rows
                                ' Layers missing from the stored list keep 99999999 and sort after
                                ' every listed layer, for example after layer names added after
                                ' the save.
                                PrcGrdRow.Cells("_TEMPSORT").Value = "99999999"
                            Next

                            Dim sLayNam As String
                            ' Only 1003 (layer name) entries count. The "1.0" string and the app
                            ' name are skipped, so the first name gets position 0.
                            For Each trvPrm As TypedValue In XDatRes

                                'If its a string, sort that entry as the proceeding value
                                If trvPrm.TypeCode = 1003 Then
                                    'Find the row
                                    sLayNam = CType(trvPrm.Value, String)
                                    For Each PrcGrdRow As DataGridViewRow In PrcGrd.Rows
                                        ' Names are compared ignoring case, and only the first
                                        ' matching row takes the position.
                                        If PrcGrdRow.Cells("LayNam").Value.ToString.ToUpper = sLayNam.ToUpper Then
                                            ' A stored name with no matching row still uses up a
                                            ' position number, but the relative order is
                                            ' unchanged.
                                            PrcGrdRow.Cells("_TEMPSORT").Value = Format(iOrdVal, "00000000")
                                            Exit For
                                        End If
                                    Next
                                    'Up the value
                                    iOrdVal += 1
                                End If

                            Next

                            'Sort
                            PrcGrd.Sort(PrcGrd.Columns("_TEMPSORT"), System.ComponentModel.ListSortDirection.Ascending)

                            'Remove the temp column
                            PrcGrd.Columns.RemoveAt(PrcGrd.ColumnCount - 1)

                            'Set the column ordering to programmtic
                            For Each PrcColLoo As DataGridViewColumn In PrcGrd.Columns
                                PrcColLoo.SortMode = DataGridViewColumnSortMode.Programmatic
                            Next

                            'Succesful restore
                            bRes = True

                        End If

                    End If

                End Using

            End Using

        End If

        'Set the toggles value
        OrdTog.Checked = bRes

        'Return value
        Return bRes

    End Function

    ''' <summary>
    ''' Saves the current grid order: on each layer when model space is active, otherwise as a name
    ''' list on the active layout.
    ''' </summary>
    Private Function OrderSave() As Boolean

        'Return value
        Dim bRes As Boolean = False

        'Add regapp
        With DirectCast(TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite), RegAppTable)
            ' Xdata cannot be attached under an app name the drawing has not registered. Once it
            ' is registered, OrderWasUsed returns True for every layout.
            If .Has(AppNam) = False Then
                Dim rat As New RegAppTableRecord
                rat.Name = AppNam
                .Add(rat)
                TrnAct.AddNewlyCreatedDBObject(rat, True)
            End If
        End With

        'Open the block table for read
        Using blkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)

            'If we have the model space active
            Dim blkRecId As ObjectId = blkTbl(BlockTableRecord.ModelSpace)

            'Check the current space - if its model - just sort the grid
            Using blkRecCur As BlockTableRecord = DirectCast(TrnAct.GetObject(DatBas.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)

                ' Model space writes one entry per layer. A layout writes a single list, so two
                ' layouts never overwrite each other.
                If blkRecCur.ObjectId = blkRecId Then

                    'Loop and assign
                    For Each PrcGrdRow As DataGridViewRow In PrcGrd.Rows

                        'Assign the object
                        Dim PncObjId As ObjectId = CType(PrcGrd.Rows(PrcGrdRow.Index).Tag, ObjectId)

                        'Get the layer and its lock data
                        Dim LrcTblRec As LayerTableRecord = DirectCast(TrnAct.GetObject(PncObjId, OpenMode.ForWrite, False), LayerTableRecord)
                        Using EntXdt As ResultBuffer = New ResultBuffer

                            'Add to the entity
                            EntXdt.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))

                            'Add data values
                            EntXdt.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "1.0"))
                            ' The row's current display index becomes the stored position.
                            ' OrderRestore reads it back as code 1071.
                            EntXdt.Add(New TypedValue(DxfCode.ExtendedDataInteger32, PrcGrdRow.Index))

                            'Add date to the entity
                            LrcTblRec.XData = EntXdt

                        End Using

                    Next

                    'Set the bool so the purge prompt is not encountered
                    bRes = True



                Else

                    'Open the current space for write
                    blkRecCur.UpgradeOpen()

                    'Init deafult return values
                    Using EntXdt As ResultBuffer = New ResultBuffer

                        'Add to the entity
                        EntXdt.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))

                        'Add data values
                        EntXdt.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "1.0"))

                        'Get the grid value
                        For Each PrcGrdRow As DataGridViewRow In PrcGrd.Rows

                            'Assign the object
                            Dim PncObjId As ObjectId = CType(PrcGrd.Rows(PrcGrdRow.Index).Tag, ObjectId)

                            'Get the layer and its lock data
                            Dim LrcTblRec As LayerTableRecord = DirectCast(TrnAct.GetObject(PncObjId, OpenMode.ForRead, False), LayerTableRecord)

                            'Add the name
                            EntXdt.Add(New TypedValue(DxfCode.ExtendedDataLayerName, LrcTblRec.Name))

                        Next

                        'Add date to the entity
                        blkRecCur.XData = EntXdt

                    End Using

                    'Set the bool so the purge prompt is not encountered
                    bRes = True

                End If

            End Using

        End Using

        'Return
        Return bRes

    End Function

    Private Sub OrdMbt_Click(sender As System.Object, e As System.EventArgs)

        'Turn the buttons off
        OrdMbt.Enabled = False
        ' The button stays disabled while the move runs, so queued clicks cannot start a second
        ' move.
        DoEvents()

        'Prepare the numberlist
        SupExtDataGrid.MoveRowsToBottom(PrcGrd)

        'Restore then buttons
        OrdMbt.Enabled = True
        DoEvents()

    End Sub

    Private Sub OrdMup_Click(sender As System.Object, e As System.EventArgs)

        'Turn the buttons off
        OrdMup.Enabled = False
        DoEvents()

        'Prepare the numberlist
        SupExtDataGrid.MoveRowsUp(PrcGrd)

        'Restore then buttons
        OrdMup.Enabled = True
        DoEvents()

    End Sub

    Private Sub OrdMdn_Click(sender As System.Object, e As System.EventArgs)

        'Turn the buttons off
        OrdMdn.Enabled = False
        DoEvents()

        'Prepare the numberlist
        SupExtDataGrid.MoveRowsDown(PrcGrd)

        'Restore then buttons
        OrdMdn.Enabled = True
        DoEvents()

    End Sub

    Private Sub OrdMtp_Click(sender As System.Object, e As System.EventArgs)

        'Turn the buttons off
        OrdMtp.Enabled = False
        DoEvents()

        'Prepare the numberlist
        SupExtDataGrid.MoveRowsToTop(PrcGrd)

        'Restore then buttons
        OrdMtp.Enabled = True
        DoEvents()

    End Sub

    ''' <summary>
    ''' A checked toggle makes the listed columns Programmatic so header clicks cannot undo the
    ''' custom order. Unchecking sets them back to Automatic.
    ''' </summary>
    Private Sub OrdTog_CheckedChanged(sender As System.Object, e As System.EventArgs)

        'Ignore if called by procedures
        If IsInit = False Then

            'Set the toggle button visibility to match the toggle
            OrdMbt.Visible = OrdTog.Checked
            OrdMdn.Visible = OrdTog.Checked
            OrdMtp.Visible = OrdTog.Checked
            OrdMup.Visible = OrdTog.Checked

            'Tooltips
            OrdTog.ToolTipText = "DrawOrder " & IIf(OrdTog.Checked, "Enabled", "Disabled")

            'Loop and set the column sort type
            For Each PrcGrdCol As DataGridViewColumn In PrcGrd.Columns

                'Set the row order if the grid is not populating
                If PicLst.Contains(PrcGrdCol.Name) = False Then
                    ' Columns named in PicLst keep their sort mode whatever the toggle is.
                    If OrdTog.Checked = False Then
                        PrcGrdCol.SortMode = DataGridViewColumnSortMode.Automatic
                    Else
                        PrcGrdCol.SortMode = DataGridViewColumnSortMode.Programmatic
                    End If
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Asks before removing the stored order only when the toggle ends up unchecked and the app is
    ''' registered in the drawing.
    ''' </summary>
    Private Sub OrdTog_Click(sender As System.Object, e As System.EventArgs)

        'If we are unchecking the toggle and there a re also xdata applied - ask to delete
        If OrdTog.Checked = False And OrderWasUsed() = True Then

            'Ask the user if they want to remove
            Dim res As MsgBoxResult
            res = MsgBox("Delete layer ordering information stored for this layout?", MsgBoxStyle.YesNo, Text)
            If res = MsgBoxResult.Yes Then
                OrderPurge()
            End If

        End If

    End Sub

    ''' <summary>
    ''' This only checks that the app name is registered. It can return True on a layout that has no
    ''' stored order, and OrderRestore then leaves the grid as it is.
    ''' </summary>
    Private Function OrderWasUsed() As Boolean

        'Result value the table is recorded
        With DirectCast(TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForRead), RegAppTable)
            Return .Has(AppNam)
        End With

    End Function

    Private Sub LayGrd_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PrcGrd.MouseDown

        'Only during draw order enabled
        If OrdTog.Checked = True Then

            'Remember the row pressed and a drag size box centred on the press point
            DrgInd = PrcGrd.HitTest(e.X, e.Y).RowIndex
            If DrgInd <> -1 Then
                Dim DrgSiz As Size = SystemInformation.DragSize
                DrgBox = New Rectangle(New Point(e.X - (DrgSiz.Width \ 2), e.Y - (DrgSiz.Height \ 2)), DrgSiz)
            Else
                DrgBox = Rectangle.Empty
            End If

        End If

    End Sub

    Private Sub LayGrd_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PrcGrd.MouseMove

        'Only during draw order enabled
        If OrdTog.Checked = True Then

            'Only if the left mouse button is clicked
            If ((e.Button And MouseButtons.Left) = MouseButtons.Left) Then
                'If we are drawing outside the drag box - then we're out row has changed, 
                'Initiate a row move
                If DrgBox <> Rectangle.Empty AndAlso Not DrgBox.Contains(e.X, e.Y) Then
                    ' A drag starts only once the pointer leaves DrgBox. An empty DrgBox means no
                    ' drag was set up.
                    Dim Ef As DragDropEffects
                    Ef = PrcGrd.DoDragDrop(PrcGrd.Rows(DrgInd), DragDropEffects.Move)
                End If
            End If

        End If

    End Sub

    Private Sub LayGrd_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PrcGrd.DragOver

        'Only during draw order enabled
        If OrdTog.Checked = True Then

            'Drop is allowed any where
            e.Effect = DragDropEffects.Move

            'Scroll the window during dragging
            Dim sy As Integer = e.Y

            'Do we need to scroll up or down
            If sy <= (PointToScreen(New Point(PrcGrd.Location.X, PrcGrd.Location.Y)).Y + 40) Then
                'Move up to blocks
                If PrcGrd.FirstDisplayedScrollingRowIndex > 0 Then PrcGrd.FirstDisplayedScrollingRowIndex -= 1
            End If
            ' DragEventArgs gives screen coordinates. The grid scrolls up inside a 40 px band at
            ' its top and down within 10 px of its bottom.
            If e.Y >= PointToScreen(New Point(PrcGrd.Location.X + PrcGrd.Width, PrcGrd.Location.Y + PrcGrd.Height)).Y - 10 Then
                If PrcGrd.FirstDisplayedScrollingRowIndex < PrcGrd.RowCount - 1 Then PrcGrd.FirstDisplayedScrollingRowIndex = PrcGrd.FirstDisplayedScrollingRowIndex + 1
            End If

            'Drag row has changed, insert and select the new row
            'Convert between client and screen co-ordinated
            Dim clientPoint As Point
            ' HitTest needs grid client coordinates, not the screen coordinates in e.
            clientPoint = PrcGrd.PointToClient(New Point(e.X, e.Y))

            'Get the row index for passed co-ordinates
            Dim rowIndex As Integer = PrcGrd.HitTest(clientPoint.X, clientPoint.Y).RowIndex

            'If a valid row 
            If rowIndex > -1 And rowIndex <= PrcGrd.RowCount AndAlso e.Data.GetDataPresent(GetType(System.Windows.Forms.DataGridViewRow)) Then

                'Get the dragged row
                Dim insertedRow As DataGridViewRow = e.Data.GetData(GetType(System.Windows.Forms.DataGridViewRow))
                'Remove it from its old position
                PrcGrd.Rows.RemoveAt(DrgInd)
                'Place it in the new position
                PrcGrd.Rows.Insert(rowIndex, insertedRow)
                ' The row is moved live on every DragOver. There is no separate move on drop, so
                ' the grid already shows the final order when the mouse is released.
                PrcGrd.CurrentCell = Nothing
                'Select the (new) row
                insertedRow.Selected = True
                'Track the new position of the dragged row
                DrgInd = rowIndex

            End If

        End If

    End Sub

    ''' <summary>
    ''' Column names match the grid column names. TablePost reads each row by these names.
    ''' </summary>
    Private Function TableEmpty() As DataTable

        'Loop for the next number and assign to the grid
        Dim dtaNwTbl As DataTable = New DataTable()
        'Setup columns
        '-----------------------------------------------------------------------
        With dtaNwTbl

            'Data table for updating
            .Columns.Add("LaySta", GetType(Boolean))
            .Columns.Add("LayNam", GetType(String))
            .Columns.Add("LayOff", GetType(Boolean))
            .Columns.Add("LayFrz", GetType(Boolean))
            .Columns.Add("LayLok", GetType(Boolean))
            .Columns.Add("LayCol", GetType(String))
            .Columns.Add("LayLtp", GetType(String))
            .Columns.Add("LayLwt", GetType(Short))
            ' Transparency is a percentage from 0 to 100. TablePost turns it into an alpha byte.
            .Columns.Add("LayTrn", GetType(Short))
            .Columns.Add("LayPst", GetType(String))
            .Columns.Add("LayPlt", GetType(Boolean))
            .Columns.Add("LayNvf", GetType(Boolean))
            .Columns.Add("LayDes", GetType(String))

        End With

        'Return the new table
        Return dtaNwTbl

    End Function

    ''' <summary>
    ''' Applies each row to the layer of that name. A name that is not in the layer table creates
    ''' the layer and a new grid row.
    ''' </summary>
    Private Sub TablePost(ByVal DatTbl As DataTable)

        'Open the table fir editing
        Dim LrcTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForWrite, False)
        Dim LttTbl As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
        Dim Ind As Integer = -1
        Dim LrcCol As String
        For Each LcrRow As DataRow In DatTbl.Rows

            'Access/create layer and aquire its name
            Dim LrcNam As String = CType(LcrRow("LayNam"), String)
            Dim LtrTbl As LayerTableRecord = Nothing
            If LrcTbl.Has(LrcNam) = False Then
                'Create new layer
                LtrTbl = New LayerTableRecord
                LtrTbl.Name = LrcNam
                LrcTbl.Add(LtrTbl)
                TrnAct.AddNewlyCreatedDBObject(LtrTbl, True)
                'Activate newly added row
                Ind = PrcGrd.Rows.Add
                ' The Tag must hold the ObjectId, because every other method casts Tag back to
                ' one.
                PrcGrd.Rows(Ind).Tag = LtrTbl.ObjectId
            Else
                'Access existing row and objid
                LtrTbl = LrcTbl(LrcNam).GetObject(OpenMode.ForWrite, False)
                ' An existing layer keeps its grid row, found by object id, so no duplicate row is
                ' added.
                Ind = FindRecord(LtrTbl.ObjectId)
            End If

            'Layer properties
            '-----------------------------------------------------------------------------------
            'On/off data
            LtrTbl.IsOff = CType(LcrRow("LayOff"), Boolean)

            'Freeze - turn any final/clayer not frozen
            If LtrTbl.ObjectId <> DatBas.Clayer Then LtrTbl.IsFrozen = CType(LcrRow("LayFrz"), Boolean)

            'Lock data
            LtrTbl.IsLocked = CType(LcrRow("LayLok"), Boolean)

            'Color data
            LrcCol = CType(LcrRow("LayCol"), String)
            ' Without a comma the text is an ACI index, for example "1". With commas it is
            ' "R,G,B", for example "255,128,0".
            If LrcCol.Contains(",") = False Then
                'Is number
                LtrTbl.Color = Color.FromColorIndex(ColorMethod.ByAci, CShort(LrcCol))
            Else
                'Is RGB
                Dim VALSpl As String() = LrcCol.Split(CChar(","))
                LtrTbl.Color = Color.FromRgb(CByte(CInt(VALSpl(0))), CByte(CInt(VALSpl(1))), CByte(CInt(VALSpl(2))))
            End If

            'Linetype data
            Dim Ltp As String = CType(LcrRow("LayLtp"), String)
            If LttTbl.Has(Ltp) = False Then

                'Look for other LC file
                Try

                    ' If the linetype cannot be loaded from ACAD.LIN, the error is ignored and the
                    ' check below falls back to Continuous.
                    LttTbl.Database.LoadLineTypeFile(Ltp, "ACAD.LIN")

                Catch ex As System.Exception

                End Try

            End If
            If LttTbl.Has(Ltp) = True Then
                LtrTbl.LinetypeObjectId = TrnAct.GetObject(LttTbl(Ltp), OpenMode.ForRead).ObjectId
            Else
                LtrTbl.LinetypeObjectId = TrnAct.GetObject(LttTbl("Continuous"), OpenMode.ForRead).ObjectId
            End If

            'Lineweight data
            LtrTbl.LineWeight = CType(LcrRow("LayLwt"), LineWeight)

            'Transparency data
            Dim VALVAL As String = CType(LcrRow("LayTrn"), String)
            ' "0" and non-numeric text leave the layer's existing transparency unchanged.
            If VALVAL <> "0" AndAlso IsNumeric(VALVAL) Then
                Dim VALNUM As Integer = CInt(VALVAL)
                ' Percent to alpha: 50 gives 255*50\100 = 127, and 90 gives 25. A higher
                ' percentage gives a lower alpha.
                Dim VALBIT As Byte = CByte((255 * (100 - VALNUM)) \ 100)
                LtrTbl.Transparency = New Transparency(VALBIT)
            End If

            'Plot style data
            If PstEna Then LtrTbl.PlotStyleName = CType(LcrRow("LayPst"), String)

            'Plot data
            LtrTbl.IsPlottable = CType(LcrRow("LayPlt"), Boolean)

            'Vp default visibility data
            LtrTbl.ViewportVisibilityDefault = CType(LcrRow("LayNvf"), Boolean)

            'Description data
            LtrTbl.Description = CType(LcrRow("LayDes"), String)

            'Update row (note: if coloring is 255 it will be greyed out)
            Call RowUpdate(Ind, LtrTbl, False)

            'Clean up
            LtrTbl.Dispose()

        Next

        'Sort table
        PrcGrd.Sort(PrcGrd.Columns("LayNam"), System.ComponentModel.ListSortDirection.Ascending)

        'Deselect
        PrcGrd.CurrentCell = Nothing

        'Update the vp usage col with a scan
        If StaScn Then

            'Scan the database
            LrcTbl.GenerateUsageData()

            'Update the usage data for each layer
            For Each PrcGrdRow As DataGridViewRow In PrcGrd.Rows

                'Update
                Dim PrcObjId As ObjectId = CType(PrcGrd.Rows(PrcGrdRow.Index).Tag, ObjectId)
                ' The rows are refreshed only after GenerateUsageData, so the usage shown comes
                ' from this scan.
                Dim PrcLrcTblRec As LayerTableRecord = DirectCast(TrnAct.GetObject(PrcObjId, OpenMode.ForRead), LayerTableRecord)

                'End values
                Call RowUpdate(PrcGrdRow.Index, PrcLrcTblRec, True)

            Next

        End If

    End Sub

End Class
