' Manages layer order and per-layer export for the layer manager form, with PrcGrd as the shared
' list whose rows carry layer ObjectIds in their Tag. Rows are reordered with buttons or by
' dragging. OrderProcess applies the row order to the current space's draw order. OrderSave and
' OrderRestore store and reload that order as xdata under AppNam. In model space the order is kept
' as an index on each layer record; in a paper layout it is kept as a name list on the layout's
' block record. OrderSave registers AppNam, and OrderWasUsed and OrderRestore test for that
' registration. Option Compare Text makes every string comparison in the file case-insensitive.
Option Compare Text

Imports System.IO
Imports ToolPac.GenDrawObjs
Imports ToolPac.SupExtDataGrid
Imports ToolPac.SupExtEquals
Imports ToolPac.SupExtNumerics
Imports ToolPac.SupExtEditor
Imports ToolPac.SupGenAcadObjs
Imports ToolPac.SupGenSystem
Imports IntelliCAD.EditorInput
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports rtPoint3d = Teigha.Geometry.Point3d
Imports rtDBObject = Teigha.DatabaseServices.DBObject

Partial Public Class LayManager
  Inherits System.Windows.Forms.Form

#Region "Events"

  ''' <summary>
  ''' Writes each selected layer's model-space entities to its own drawing in the chosen folder,
  ''' named after the layer. If that drawing already exists, it is first copied to a .bak file.
  ''' </summary>
  Private Sub WblLay_Click(sender As Object, e As EventArgs) Handles WblLay.Click

    If 0 < PrcGrd.SelectedRows.Count Then
      Dim FolBox As New FolderBrowserDialog() With {
           .Description = "Select Folder",
           .ShowNewFolderButton = False,
           .SelectedPath = Path.GetTempPath}
      If DialogResult.OK = FolBox.ShowDialog Then

        Dim Ind = 0
        ' Runs before the selected rows are read, so any selection change it makes decides which
        ' layers are exported.
        DeSelectZeroOrXref()

        Cursor = Cursors.WaitCursor
        DoEvents()

        ' Maps each selected layer's ObjectId, taken from its row's Tag, to the entities found on
        ' that layer.
        Dim LayDic As New Dictionary(Of ObjectId, ObjectIdCollection)
        For Each SelRow As DataGridViewRow In PrcGrd.SelectedRows
          LayDic.Add(PrcGrd.Rows(SelRow.Index).Tag, New ObjectIdCollection)
        Next

        Using BlkTbl As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead)
          Using BlkRcd As BlockTableRecord = BlkTbl(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForRead)
            ' Only model space is scanned, so entities on paper layouts are never exported. A
            ' selected layer with no model-space entities still gets a drawing written and
            ' counted.
            For Each BlkRcdId As ObjectId In BlkRcd
              Using Ent As Entity = TrnAct.GetObject(BlkRcdId, OpenMode.ForRead)
                If LayDic.ContainsKey(Ent.LayerId) = True Then
                  LayDic(Ent.LayerId).Add(Ent.ObjectId)
                End If
              End Using
            Next
          End Using
        End Using

        For Each LayItem As KeyValuePair(Of ObjectId, ObjectIdCollection) In LayDic
          Dim LayRcd As LayerTableRecord = TrnAct.GetObject(LayItem.Key, OpenMode.ForRead)
          Dim OutFil = FolBox.SelectedPath + "\" + LayRcd.Name + ".dwg"
          ' Builds a fresh database with default contents that is not tied to an open document.
          Using OutDwg As New Database(True, False)
            OutDwg.Regenmode = True
            ' Clones the collected entities and the records they depend on into the new model
            ' space. Replace makes same-named symbol records in the target take the source
            ' definitions.
            LayRcd.Database.WblockCloneObjects(LayItem.Value, SymbolUtilityServices.GetBlockModelSpaceId(OutDwg), New IdMapping, DuplicateRecordCloning.Replace, False)
            DbZoomExtents(OutDwg)
            ' Keeps one backup generation: the old .bak is deleted and the existing drawing is
            ' copied over it before SaveAs overwrites the drawing.
            If File.Exists(OutFil) = True Then
              Dim BakFil As String
              BakFil = Path.ChangeExtension(OutFil, "bak")
              File.Delete(BakFil)
              File.Copy(OutFil, BakFil)
            End If
            OutDwg.SaveAs(OutFil, DwgVersion.Current)
          End Using
          Ind += 1
        Next

        Cursor = Cursors.Default
        DoEvents()
        MsgBox("Total of (" + Ind.ToString + ") layers written to files.", MsgBoxStyle.Information, Text)

      End If
    Else
      SelectionError()
    End If

  End Sub

  Private Sub OrdImp_Click(sender As Object, e As EventArgs)
    Using OpnFilBox As New OpenFileDialog()
      OpnFilBox.Filter = "Layer Order Files (*.lod)|*.lod"
      OpnFilBox.Title = "Select Data File"
      OpnFilBox.ShowDialog()
    End Using
  End Sub

  Private Sub OrdExp_Click(sender As Object, e As EventArgs)
    Using SavFilBox As New SaveFileDialog()
      SavFilBox.Filter = "Layer Order Files (*.lod)|*.lod"
      SavFilBox.Title = "Specify Data File"
      If SavFilBox.ShowDialog() = DialogResult.OK Then
        Using OutWrt As New StreamWriter(SavFilBox.FileName, False, System.Text.Encoding.Default)
          ' The header is a title line followed by the format version "1.0", the same version
          ' string OrderSave writes into xdata.
          OutWrt.WriteLine("ToolPac Layer Order")
          OutWrt.WriteLine("1.0")
          Using BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim MdlSpcId = BlkTbl(BlockTableRecord.ModelSpace)
            For Each BlkTblId As ObjectId In BlkTbl
              Using BlkTblRcd As BlockTableRecord = TrnAct.GetObject(BlkTblId, OpenMode.ForRead, False)
                If BlkTblRcd.IsLayout = True Then
                  If BlkTblRcd.ObjectId = MdlSpcId Then Continue For
                  Dim LayObj As Layout = TrnAct.GetObject(BlkTblRcd.LayoutId, OpenMode.ForRead)
                End If
              End Using
            Next BlkTblId
          End Using
          OutWrt.Close()
        End Using
      End If
    End Using
  End Sub

  ''' <summary>
  ''' Pushes the grid order into the draw order of the current space, so the top visible row ends up
  ''' drawn on top.
  ''' </summary>
  Private Sub OrderProcess()

    Dim TimSta = Now()

    Dim LayNamLst As New List(Of String)
    For Each Row As DataGridViewRow In PrcGrd.Rows
      If Row.Visible = True Then
        LayNamLst.Add(CType(Row.Cells("LayNam").Value, String))
      End If
    Next
    ' Names are processed bottom row first because each MoveToTop puts its entities above
    ' everything moved earlier. For rows A, B, C the moves go C, B, A, leaving A topmost and C
    ' lowest.
    LayNamLst.Reverse()

    Dim LayNamInd = 1
    ' Both the space record and its DrawOrderTable are opened for write, as MoveToTop changes the
    ' table.
    Dim CurSpcRcd As BlockTableRecord = TrnAct.GetObject(DatBas.CurrentSpaceId, OpenMode.ForWrite)
    Dim DrwOrdTbl As DrawOrderTable = TrnAct.GetObject(CurSpcRcd.DrawOrderTableId, OpenMode.ForWrite)
    Dim CurLay As Layout = TrnAct.GetObject(CurSpcRcd.LayoutId, OpenMode.ForRead)
    ProgressInit(ActEdt, "Processing: ", LayNamLst.Count)
    For Each LayNam As String In LayNamLst
      Dim Flt(1) As TypedValue
      ' Group code 8 filters on layer name. Wildcard characters are escaped with a backquote so
      ' names match literally; "A-1" becomes "A`-1".
      Flt(0) = New TypedValue(8, System.Text.RegularExpressions.Regex.Replace(LayNam, "[#@.*?~\[\]\-,`]", "`$0"))
      ' Group code 410 limits the selection to entities on the current layout.
      Flt(1) = New TypedValue(410, CurLay.LayoutName)
      Dim Sel = ActEdt.SelectAll(New SelectionFilter(Flt))
      ' SelectAll leaves Value as Nothing when nothing matches, so layers with no entities here
      ' are skipped.
      If IsNothing(Sel.Value) = False Then
        DrwOrdTbl.MoveToTop(New ObjectIdCollection(Sel.Value.GetObjectIds))
      End If
      ProgressBump(ActEdt)
      LayNamInd += 1
    Next
    ProgressStop(ActEdt)

  End Sub

  ''' <summary>
  ''' Clears stored order. Xdata holding only the 1001 application name removes that application's
  ''' data from the object.
  ''' </summary>
  Private Sub OrderPurge()
    Using BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
      Dim CurSpcRcdId = BlkTbl(BlockTableRecord.ModelSpace)
      Using CurSpcRcd As BlockTableRecord = TrnAct.GetObject(DatBas.CurrentSpaceId, OpenMode.ForRead)
        ' Model space keeps its order on every layer record, so each layer is cleared. The Exit
        ' Sub inside Using still disposes the open objects.
        If CurSpcRcd.ObjectId = CurSpcRcdId Then
          Using LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead, False)
            For Each LayTblRcdId In LayTbl
              Dim LayTblRcd As LayerTableRecord = TrnAct.GetObject(LayTblRcdId, OpenMode.ForWrite)
              LayTblRcd.XData = New ResultBuffer(New TypedValue(1001, AppNam))
            Next LayTblRcdId
            Exit Sub
          End Using
        End If
        ' The record was opened for read, so it must be upgraded before its xdata can be replaced.
        CurSpcRcd.UpgradeOpen()
        CurSpcRcd.XData = New ResultBuffer(New TypedValue(1001, AppNam))
      End Using
    End Using
  End Sub

  ''' <summary>
  ''' Sorts the grid into the stored order and returns True if any order was found. The result is
  ''' also mirrored into OrdTog.
  ''' </summary>
  Private Function OrderRestore() As Boolean

    OrderRestore = False
    If True = OrderWasUsed() Then
      Using BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
        Dim CurSpcRcdId = BlkTbl(BlockTableRecord.ModelSpace)
        Using CurSpcRcd As BlockTableRecord = TrnAct.GetObject(DatBas.CurrentSpaceId, OpenMode.ForRead)
          If CurSpcRcd.ObjectId = CurSpcRcdId Then
            Dim RstNcr As Boolean = True
            PrcGrd.Columns.Add("_TEMPSORT", "")
            For Each LayRow As DataGridViewRow In PrcGrd.Rows
              ' Keys are zero-padded to eight digits so the text sort of the temporary column
              ' matches numeric order: index 12 gives "00000012" after "00000003", whereas "12"
              ' would sort before "3". Layers without stored data get "99999999" and sink to the
              ' bottom.
              Dim SrcVal As String = "99999999"
              Dim LayTblRcd As LayerTableRecord = TrnAct.GetObject(PrcGrd.Rows(LayRow.Index).Tag, OpenMode.ForRead)
              Dim ResBuf = LayTblRcd.GetXDataForApplication(AppNam)
              If IsNothing(ResBuf) = False Then
                For Each TypVal In ResBuf
                  If TypVal.TypeCode = 1071 Then SrcVal = Format(TypVal.Value, "00000000")
                Next TypVal
                ' Stays True only when no layer carries xdata, in which case the function returns
                ' False.
                RstNcr = False
              End If
              LayRow.Cells("_TEMPSORT").Value = SrcVal
            Next LayRow
            PrcGrd.Sort(PrcGrd.Columns("_TEMPSORT"), System.ComponentModel.ListSortDirection.Ascending)
            ' Removes the temporary column, which is the last one because it was just added.
            PrcGrd.Columns.RemoveAt(PrcGrd.ColumnCount - 1)
            ' Sorting goes back to Programmatic so header clicks cannot reshuffle the restored
            ' order, matching the ordering mode of OrdTog_CheckedChanged.
            For Each LayCol As DataGridViewColumn In PrcGrd.Columns
              LayCol.SortMode = DataGridViewColumnSortMode.Programmatic
            Next LayCol
            If False = RstNcr Then OrderRestore = True
          Else
            ' In a paper layout the order is the sequence of 1003 layer names on the layout's
            ' block record. Each name's position in that list becomes its row's sort key.
            Dim ResBuf = CurSpcRcd.GetXDataForApplication(AppNam)
            If IsNothing(ResBuf) = False Then
              PrcGrd.Columns.Add("_TEMPSORT", "")
              For Each LayRow As DataGridViewRow In PrcGrd.Rows
                LayRow.Cells("_TEMPSORT").Value = "99999999"
              Next LayRow
              Dim ResBufInd = 0
              For Each TypVal In ResBuf
                If TypVal.TypeCode = 1003 Then
                  Dim LayNam As String = TypVal.Value
                  For Each LayRow As DataGridViewRow In PrcGrd.Rows
                    ' Names are compared upper-cased, and only the first matching row takes the
                    ' key. Listed names missing from the grid still advance the index, so the gaps
                    ' do not disturb relative order.
                    If LayRow.Cells("LayNam").Value.ToString.ToUpper = LayNam.ToUpper Then
                      LayRow.Cells("_TEMPSORT").Value = Format(ResBufInd, "00000000")
                      Exit For
                    End If
                  Next LayRow
                  ResBufInd += 1
                End If
              Next TypVal
              PrcGrd.Sort(PrcGrd.Columns("_TEMPSORT"), System.ComponentModel.ListSortDirection.Ascending)
              PrcGrd.Columns.RemoveAt(PrcGrd.ColumnCount - 1)
              For Each LayCol As DataGridViewColumn In PrcGrd.Columns
                LayCol.SortMode = DataGridViewColumnSortMode.Programmatic
              Next LayCol
              OrderRestore = True
            End If
          End If
        End Using
      End Using
    End If
    OrdTog.Checked = OrderRestore

  End Function

  ''' <summary>
  ''' Stores the current row order as xdata for the current space and returns True once written.
  ''' </summary>
  Private Function OrderSave() As Boolean

    OrderSave = False
    Dim RegAppTblVar As RegAppTable = TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)
    ' Xdata can only be attached under a registered application name, so AppNam is added to the
    ' RegAppTable first if absent.
    If RegAppTblVar.Has(AppNam) = False Then
      Dim RegAppTblRcd As New RegAppTableRecord
      RegAppTblRcd.Name = AppNam
      RegAppTblVar.Add(RegAppTblRcd)
      TrnAct.AddNewlyCreatedDBObject(RegAppTblRcd, True)
    End If

    Using BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
      Dim MdlSpcId = BlkTbl(BlockTableRecord.ModelSpace)
      Using CurSpcRcd As BlockTableRecord = TrnAct.GetObject(DatBas.CurrentSpaceId, OpenMode.ForRead)
        If CurSpcRcd.ObjectId = MdlSpcId Then
          ' For model space, each layer record gets its row index as a 1071 integer, after the
          ' version string; the top row is 0.
          For Each LayRow As DataGridViewRow In PrcGrd.Rows
            Dim LayTblRcd As LayerTableRecord = TrnAct.GetObject(PrcGrd.Rows(LayRow.Index).Tag, OpenMode.ForWrite, False)
            Using ResBuf As New ResultBuffer
              ResBuf.Add(New TypedValue(1001, AppNam))
              ResBuf.Add(New TypedValue(1000, "1.0"))
              ResBuf.Add(New TypedValue(1071, LayRow.Index))
              LayTblRcd.XData = ResBuf
            End Using
          Next LayRow
          OrderSave = True
          Exit Function
        End If
        ' For a paper layout, the layout's block record gets the layer names in row order as 1003
        ' values. Its record is upgraded from the read-only open first.
        CurSpcRcd.UpgradeOpen()
        Using ResBuf As New ResultBuffer
          ResBuf.Add(New TypedValue(1001, AppNam))
          ResBuf.Add(New TypedValue(1000, "1.0"))
          For Each LayRow As DataGridViewRow In PrcGrd.Rows
            Dim LayTblRcd As LayerTableRecord = TrnAct.GetObject(PrcGrd.Rows(LayRow.Index).Tag, OpenMode.ForRead, False)
            ResBuf.Add(New TypedValue(1003, LayTblRcd.Name))
          Next LayRow
          CurSpcRcd.XData = ResBuf
        End Using
        OrderSave = True
      End Using
    End Using

  End Function

  ''' <summary>
  ''' Each move button is disabled while its rows move so repeated clicks cannot start another move.
  ''' DoEvents lets the disabled state and the result repaint.
  ''' </summary>
  Private Sub OrdMbt_Click(sender As Object, e As EventArgs) Handles OrdMbt.Click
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

  ''' <summary>
  ''' Shows the move buttons only while ordering is on and switches column sorting to match. Columns
  ''' named in PicLst keep their sort mode, and nothing happens while IsInit is set.
  ''' </summary>
  Private Sub OrdTog_CheckedChanged(sender As Object, e As EventArgs) Handles OrdTog.CheckedChanged
    If False = IsInit Then
      OrdMbt.Visible = OrdTog.Checked
      OrdMdn.Visible = OrdTog.Checked
      OrdMtp.Visible = OrdTog.Checked
      OrdMup.Visible = OrdTog.Checked
      OrdTog.ToolTipText = "DrawOrder " & IIf(True = OrdTog.Checked, "Enabled", "Disabled")
      For Each LayCol As DataGridViewColumn In PrcGrd.Columns
        If Not PicLst.Contains(LayCol.Name) Then
          If False = OrdTog.Checked Then
            LayCol.SortMode = DataGridViewColumnSortMode.Automatic
          Else
            LayCol.SortMode = DataGridViewColumnSortMode.Programmatic
          End If
        End If
      Next LayCol
    End If
  End Sub

  ''' <summary>
  ''' Offers to purge stored order only when the toggle is now off and AppNam is registered. AndAlso
  ''' keeps the message box from appearing unless both hold.
  ''' </summary>
  Private Sub OrdTog_Click(sender As Object, e As EventArgs) Handles OrdTog.Click
    If (False = OrdTog.Checked) And (True = OrderWasUsed) _
    AndAlso (MsgBoxResult.Yes = MsgBox("Delete layer ordering information stored for this layout?",
            vbYesNo, Text)) Then OrderPurge()
  End Sub

  ''' <summary>
  ''' Tests only whether AppNam is registered. OrderPurge leaves the registration in place, so this
  ''' can stay True after stored data is cleared.
  ''' </summary>
  Private Function OrderWasUsed() As Boolean
    OrderWasUsed = False
    Dim RegAppTblVar As RegAppTable = TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForRead)
    If RegAppTblVar.Has(AppNam) = True Then OrderWasUsed = True
  End Function

  ''' <summary>
  ''' Starts dragging the row at DrgInd once the left button is held and the pointer leaves DrgBox.
  ''' </summary>
  Private Sub LayGrd_MouseMove(sender As Object, e As MouseEventArgs) Handles PrcGrd.MouseMove
    If True = OrdTog.Checked _
    AndAlso (e.Button And MouseButtons.Left) = MouseButtons.Left Then
      If DrgBox <> Rectangle.Empty Then
        If Not DrgBox.Contains(e.X, e.Y) Then
          PrcGrd.DoDragDrop(PrcGrd.Rows(DrgInd), DragDropEffects.Move)
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Records the pressed row and a drag-threshold box centred on the press point. With a 4x4 drag
  ''' size at (100,50) the box spans (98,48) to (102,52). A press off any row leaves DrgBox empty,
  ''' so no drag starts.
  ''' </summary>
  Private Sub LayGrd_MouseDown(sender As Object, e As MouseEventArgs) Handles PrcGrd.MouseDown
    If True = OrdTog.Checked Then
      DrgInd = PrcGrd.HitTest(e.X, e.Y).RowIndex
      If DrgInd <> -1 Then
        Dim DrgSiz As Size = SystemInformation.DragSize
        DrgBox = New Rectangle(New Point(e.X - (DrgSiz.Width / 2), e.Y - (DrgSiz.Height / 2)), DrgSiz)
      Else
        DrgBox = Rectangle.Empty
      End If
    End If
  End Sub

  ''' <summary>
  ''' DragOver supplies screen coordinates. The grid scrolls up one row near its top edge (40 px)
  ''' and down one row near its bottom edge (10 px).
  ''' </summary>
  Private Sub LayGrd_DragOver(sender As Object, e As DragEventArgs) Handles PrcGrd.DragOver
    If True = OrdTog.Checked Then
      e.Effect = DragDropEffects.Move
      Dim ClnPnt As Point
      If e.Y <= PointToScreen(New Point(PrcGrd.Location.X, PrcGrd.Location.Y)).Y + 40 _
      AndAlso PrcGrd.FirstDisplayedScrollingRowIndex > 0 Then
        PrcGrd.FirstDisplayedScrollingRowIndex -= 1
      End If
      If e.Y >= PointToScreen(New Point(PrcGrd.Location.X + PrcGrd.Width, PrcGrd.Location.Y + PrcGrd.Height)).Y - 10 _
      AndAlso PrcGrd.FirstDisplayedScrollingRowIndex < PrcGrd.RowCount - 1 Then
        PrcGrd.FirstDisplayedScrollingRowIndex += 1
      End If
      ClnPnt = PrcGrd.PointToClient(New Point(e.X, e.Y))
      Dim CurInd = PrcGrd.HitTest(ClnPnt.X, ClnPnt.Y).RowIndex
      ' The dragged row is moved live to the hovered index and DrgInd follows it, so the order is
      ' already final when the button is released.
      If CurInd > -1 AndAlso CurInd <= PrcGrd.RowCount Then
        Dim LayRow As DataGridViewRow
        LayRow = e.Data.GetData(GetType(DataGridViewRow))
        PrcGrd.Rows.RemoveAt(DrgInd)
        PrcGrd.Rows.Insert(CurInd, LayRow)
        PrcGrd.CurrentCell = Nothing
        LayRow.Selected = True
        DrgInd = CurInd
      End If
    End If
  End Sub

  ''' <summary>
  ''' Builds an empty table whose column names match the grid columns, such as LayNam, read
  ''' elsewhere in this file. Lineweight and transparency are held as Int16.
  ''' </summary>
  Private Function TableEmpty() As DataTable
    TableEmpty = New DataTable()
    With TableEmpty
      .Columns.Add("LaySta", GetType(System.Boolean))
      .Columns.Add("LayNam", GetType(System.String))
      .Columns.Add("LayOff", GetType(System.Boolean))
      .Columns.Add("LayFrz", GetType(System.Boolean))
      .Columns.Add("LayLok", GetType(System.Boolean))
      .Columns.Add("LayCol", GetType(System.String))
      .Columns.Add("LayLtp", GetType(System.String))
      .Columns.Add("LayLwt", GetType(System.Int16))
      .Columns.Add("LayTrn", GetType(System.Int16))
      .Columns.Add("LayPst", GetType(System.String))
      .Columns.Add("LayPlt", GetType(System.Boolean))
      .Columns.Add("LayNvf", GetType(System.Boolean))
      .Columns.Add("LayDes", GetType(System.String))
    End With
  End Function

#End Region

End Class
