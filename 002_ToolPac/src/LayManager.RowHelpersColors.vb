' Partial layer manager form in which each grid row mirrors one layer table record, with the row's
' Tag holding that layer's ObjectId. Each button handler follows the same path: read the selected
' rows, open each layer for write through TrnAct, change one property, then call RowUpdate to
' redraw that row. The shared state is PrcGrd, the open transaction TrnAct and the database
' DatBas. CheckBuildBlocks turns resource bitmaps into pixel blocks once, guarded by BlkBlt.
' Option Compare Text makes every string comparison here case-insensitive, including the
' sender-name dispatch.
Option Compare Text

Imports System.ComponentModel
Imports System.IO.Compression
Imports System.Xml.Serialization
Imports System.Text

Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Teigha.Colors

Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rewrites every column of one row from the layer record. Each flag column gets a resource for
    ''' display in Value and the raw setting in Tag. With StaOnl set, only the in-use column is
    ''' refreshed.
    ''' </summary>
    Private Sub RowUpdate(ByVal RowInd As Integer, ByVal LayRec As LayerTableRecord, Optional ByVal StaOnl As Boolean = False)
        PrcGrd.Item("LaySta", RowInd).Value = IIf(LayRec.IsUsed, My.Resources.StaTru, My.Resources.StaFal)
        PrcGrd.Item("LaySta", RowInd).Tag = LayRec.IsUsed
        If StaOnl Then Exit Sub
        PrcGrd.Item("LayNam", RowInd).Value = LayRec.Name
        PrcGrd.Item("LayOff", RowInd).Value = IIf(LayRec.IsOff, My.Resources.OffTru, My.Resources.OffFal)
        PrcGrd.Item("LayOff", RowInd).Tag = LayRec.IsOff
        PrcGrd.Item("LayFrz", RowInd).Value = IIf(LayRec.IsFrozen, My.Resources.FrzTru, My.Resources.FrzFal)
        PrcGrd.Item("LayFrz", RowInd).Tag = LayRec.IsFrozen
        PrcGrd.Item("LayLok", RowInd).Value = IIf(LayRec.IsLocked, My.Resources.LokTru, My.Resources.LokFal)
        PrcGrd.Item("LayLok", RowInd).Tag = LayRec.IsLocked
        ' The swatch cell always holds the same character, so the layer colour is shown only by
        ' the cell's foreground colour.
        PrcGrd.Item("LaySwt", RowInd).Value = "n"
        PrcGrd.Item("LaySwt", RowInd).Style.ForeColor = LayRec.Color.ColorValue
        PrcGrd.Item("LayCol", RowInd).Value = LayRec.Color.ColorNameForDisplay
        ' The linetype name comes from its own table record, opened through the active
        ' transaction.
        Dim LtpRec As LinetypeTableRecord = DirectCast(TrnAct.GetObject(LayRec.LinetypeObjectId, OpenMode.ForRead), LinetypeTableRecord)
        PrcGrd.Item("LayLtp", RowInd).Value = LtpRec.Name
        PrcGrd.Item("LayLwt", RowInd).Value = WeightToString(LayRec.LineWeight, -1, True)
        ' Transparency is shown as a percentage, where alpha 255 gives 0 and alpha 0 gives 100.
        ' For example, alpha 128 gives 100 - 50.2 = 49.8, which CShort rounds to 50. Transparency
        ' that is not by alpha shows as 0.
        Dim LayTrn As Short = 0
        If LayRec.Transparency.IsByAlpha Then LayTrn = CShort(100 - LayRec.Transparency.Alpha / 255 * 100)
        PrcGrd.Item("LayTrn", RowInd).Value = LayTrn
        ' The Tag keeps the whole Transparency value, not the rounded percentage.
        PrcGrd.Item("LayTrn", RowInd).Tag = LayRec.Transparency
        PrcGrd.Item("LayPst", RowInd).Value = LayRec.PlotStyleName
        PrcGrd.Item("LayPlt", RowInd).Value = IIf(LayRec.IsPlottable, My.Resources.PltTru, My.Resources.PltFal)
        PrcGrd.Item("LayPlt", RowInd).Tag = LayRec.IsPlottable
        PrcGrd.Item("LayNvf", RowInd).Value = IIf(LayRec.ViewportVisibilityDefault, My.Resources.NvfTru, My.Resources.NvfFal)
        PrcGrd.Item("LayNvf", RowInd).Tag = LayRec.ViewportVisibilityDefault
        PrcGrd.Item("LayDes", RowInd).Value = LayRec.Description
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    ''' <summary>
    ''' Returns every layer name in upper case, sorted, so callers can match names without regard to
    ''' case.
    ''' </summary>
    Private Function CurrentLayers() As List(Of String)
        CurrentLayers = New List(Of String)
        Using LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
            For Each LayId As ObjectId In LayTbl
                Dim LayRec As LayerTableRecord = TrnAct.GetObject(LayId, OpenMode.ForRead)
                CurrentLayers.Add(LayRec.Name.ToUpper)
            Next
        End Using
        CurrentLayers.Sort()
    End Function
    ''' <summary>
    ''' Each name is both a bitmap resource key and, with the "LayTbl" prefix, a block name. Blocks
    ''' that already exist are left untouched, so calling this again only adds the missing ones.
    ''' </summary>
    Public Sub CheckBuildBlocks()
        If BlkBlt Then Exit Sub
        Dim BlkNams As New List(Of String)(New String() {"FrzFal", "FrzTru", "LokFal", "LokTru", "NvfFal", "NvfTru",
                                              "OffFal", "OffTru", "PltFal", "PltTru", "StaTru", "StaFal"})
        Using BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
            For Each BlkNam As String In BlkNams
                Dim BlkKey As String = "LayTbl" & BlkNam
                Dim BltBmp As Bitmap = My.Resources.ResourceManager.GetObject(BlkNam)
                If BlkTbl.Has(BlkKey) = False Then
                    Using BlkRec As New BlockTableRecord
                        BlkRec.Name = BlkKey
                        BlkTbl.Add(BlkRec)
                        TrnAct.AddNewlyCreatedDBObject(BlkRec, True)
                        For Pixy As Integer = 0 To BltBmp.Height - 1
                            For Pixx As Integer = 0 To BltBmp.Width - 1
                                Dim Colour As System.Drawing.Color = BltBmp.GetPixel(Pixx, Pixy)
                                ' Only pixels equal to fully transparent black are skipped. Every
                                ' other pixel is drawn with its RGB and its alpha is dropped.
                                If Colour <> System.Drawing.Color.FromArgb(0, 0, 0, 0) Then
                                    ' Each pixel becomes a one-unit square, with Y flipped so the
                                    ' bitmap's top row sits highest. For example, pixel (3,2)
                                    ' spans x 3..4 and y -1..-2. The vertices go top pair first,
                                    ' then bottom pair, which is the zigzag order a Solid needs to
                                    ' fill a square.
                                    Dim BlkSol As New Solid(New Point3d(Pixx + 0, -Pixy + 1, 0), New Point3d(Pixx + 1, -Pixy + 1, 0),
                                                            New Point3d(Pixx + 0, -Pixy + 0, 0), New Point3d(Pixx + 1, -Pixy + 0, 0))
                                    BlkSol.Color = Teigha.Colors.Color.FromRgb(Colour.R, Colour.G, Colour.B)
                                    BlkRec.AppendEntity(BlkSol)
                                    TrnAct.AddNewlyCreatedDBObject(BlkSol, True)
                                End If
                            Next
                        Next
                    End Using
                End If
            Next
        End Using
        ' The flag is set only after every block has been built, so a run that fails part way is
        ' tried again on the next call.
        BlkBlt = True
    End Sub
    ''' <summary>
    ''' Drops xref-dependent layers and layer 0 from the selection, so the loop that follows in the
    ''' caller leaves them alone.
    ''' </summary>
    Private Sub DeSelectZeroOrXref()
        For Each PrcSel As DataGridViewRow In PrcGrd.SelectedRows
            Dim CondId As ObjectId = PrcGrd.Rows(PrcSel.Index).Tag
            Dim LayRec As LayerTableRecord = TrnAct.GetObject(CondId, OpenMode.ForRead)
            If LayRec.IsDependent Then
                PrcSel.Selected = False
                Continue For
            End If
            If LayRec.ObjectId = DatBas.LayerZero Then PrcSel.Selected = False
        Next
    End Sub
    ''' <summary>
    ''' Linear scan that matches the ObjectId kept in each row's Tag. Returns the first matching row
    ''' index, or -1 when no row holds that layer.
    ''' </summary>
    Private Function FindRecord(ByVal FndOid As ObjectId) As Integer
        FindRecord = -1
        For Each PrcRow As DataGridViewRow In PrcGrd.Rows
            Dim RowOid As ObjectId = PrcGrd.Rows(PrcRow.Index).Tag
            If RowOid = FndOid Then
                FindRecord = PrcRow.Index
                Exit Function
            End If
        Next
    End Function
    ''' <summary>
    ''' Every handler below calls this and stops when no grid rows are selected.
    ''' </summary>
    Private Sub SelectionError()
        MsgBox("No Rows Selected", vbOKOnly + vbExclamation, Me.Text)
    End Sub
    ''' <summary>
    ''' Converts true-colour layers to their nearest ACI index. Layers using any other colour method
    ''' are left as they are, but their rows are still refreshed.
    ''' </summary>
    Private Sub ColAci_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColAci.Click
        If PrcGrd.SelectedRows.Count <= 0 Then SelectionError() : Exit Sub
        For Each PrcSel As DataGridViewRow In PrcGrd.SelectedRows
            Dim RowOid As ObjectId = PrcGrd.Rows(PrcSel.Index).Tag
            Dim LayRec As LayerTableRecord = TrnAct.GetObject(RowOid, OpenMode.ForWrite)
            If LayRec.Color.ColorMethod = ColorMethod.ByColor Then
                Dim RowBtO As Byte = EntityColor.LookUpAci(LayRec.Color.Red, LayRec.Color.Green, LayRec.Color.Blue)
                LayRec.Color = Teigha.Colors.Color.FromColorIndex(ColorMethod.ByAci, RowBtO)
            End If
            RowUpdate(PrcSel.Index, LayRec)
        Next
    End Sub
    Private Sub ColRgb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColRgb.Click
        If PrcGrd.SelectedRows.Count <= 0 Then SelectionError() : Exit Sub
        For Each PrcSel As DataGridViewRow In PrcGrd.SelectedRows
            Dim RowOid As ObjectId = PrcGrd.Rows(PrcSel.Index).Tag
            Dim LayRec As LayerTableRecord = TrnAct.GetObject(RowOid, OpenMode.ForWrite)
            If LayRec.Color.ColorMethod = ColorMethod.ByAci Then
                ' LookUpRgb returns a packed integer whose low byte is blue. On a little-endian
                ' machine, 0x00FF8000 gives bytes {00,80,FF,00}, so index 2 is red, 1 is green and
                ' 0 is blue.
                Dim RowRgb() As Byte = BitConverter.GetBytes(EntityColor.LookUpRgb(CByte(LayRec.Color.ColorIndex)))
                LayRec.Color = Teigha.Colors.Color.FromRgb(RowRgb(2), RowRgb(1), RowRgb(0))
            End If
            RowUpdate(PrcSel.Index, LayRec)
        Next
    End Sub
    ''' <summary>
    ''' One handler serves all four case buttons and picks the case style from the clicked control's
    ''' name.
    ''' </summary>
    Private Sub CasSet_Event(ByVal Sender As Object, ByVal e As EventArgs) Handles CasUpp.Click, CasLow.Click, CasSen.Click, CasTit.Click
        If PrcGrd.SelectedRows.Count <= 0 Then SelectionError() : Exit Sub
        For Each PrcSel As DataGridViewRow In PrcGrd.SelectedRows
            Dim RowOid As ObjectId = PrcGrd.Rows(PrcSel.Index).Tag
            Dim LayRec As LayerTableRecord = TrnAct.GetObject(RowOid, OpenMode.ForWrite)
            Select Case Sender.Name
                Case "CasUpp" : LayRec.Name = ToCase(LayRec.Name, CaseMethod.Upper)
                Case "CasLow" : LayRec.Name = ToCase(LayRec.Name, CaseMethod.Lower)
                Case "CasSen" : LayRec.Name = ToCase(LayRec.Name, CaseMethod.Sentence)
                Case "CasTit" : LayRec.Name = ToCase(LayRec.Name, CaseMethod.Title)
            End Select
            RowUpdate(PrcSel.Index, LayRec)
        Next
    End Sub
    ''' <summary>
    ''' Creates or updates one named view per selected layer, fitted to that layer's model space
    ''' entities. Layer 0 and xref layers are deselected first, so they get no view.
    ''' </summary>
    Private Sub ExtVue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtVue.Click
        If PrcGrd.SelectedRows.Count <= 0 Then SelectionError() : Exit Sub
        DeSelectZeroOrXref()
        Dim TotVsa As Integer = 0
        For Each PrcSel As DataGridViewRow In PrcGrd.SelectedRows
            Dim RowOid As ObjectId = PrcGrd.Rows(PrcSel.Index).Tag
            Dim LayRec As LayerTableRecord = TrnAct.GetObject(RowOid, OpenMode.ForWrite)
            ' The extents start from the first entity found on the layer. A layer
            ' with no model space entities gets a zero-size view centred at the origin.
            Dim LayExt As New Extents3d(New Point3d(0.0, 0.0, 0.0), New Point3d(0.0, 0.0, 0.0))
            Dim ExtSet As Boolean = False
            Using BlkTbl As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead)
                Using BlkRec As BlockTableRecord = BlkTbl.Item(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForRead)
                    For Each BlkId As ObjectId In BlkRec
                        Using BlkEnt As Entity = TrnAct.GetObject(BlkId, OpenMode.ForRead)
                            If BlkEnt.LayerId = RowOid Then
                                If ExtSet Then
                                    LayExt.AddExtents(BlkEnt.GeometricExtents)
                                Else
                                    LayExt = BlkEnt.GeometricExtents
                                    ExtSet = True
                                End If
                            End If
                        End Using
                    Next
                End Using
            End Using
            Dim VueTbl As ObjectId = DatBas.ViewTableId
            Using ViwTbl As ViewTable = VueTbl.GetObject(OpenMode.ForWrite, False)
                Dim ViwRec As ViewTableRecord = Nothing
                ' The view takes the layer's name. An existing view with that name is reopened for
                ' write and resized rather than duplicated.
                If Not ViwTbl.Has(LayRec.Name) Then
                    ViwRec = New ViewTableRecord
                    ViwRec.Name = LayRec.Name
                    ViwTbl.Add(ViwRec)
                    TrnAct.AddNewlyCreatedDBObject(ViwRec, True)
                Else
                    Dim VueTbr As ObjectId = ViwTbl(LayRec.Name)
                    ViwRec = VueTbr.GetObject(OpenMode.ForWrite)
                End If
                ' The view is centred on the extents and padded by 5%. For example, extents
                ' (0,0)-(100,40) give centre (50,20), height 42 and width 105.
                Dim LayCnt As New Point2d((LayExt.MaxPoint.X + LayExt.MinPoint.X) / 2, (LayExt.MaxPoint.Y + LayExt.MinPoint.Y) / 2)
                ViwRec.Height = (LayExt.MaxPoint.Y - LayExt.MinPoint.Y) * 1.05
                ViwRec.Width = (LayExt.MaxPoint.X - LayExt.MinPoint.X) * 1.05
                ViwRec.CenterPoint = LayCnt
                ' Counts every layer processed, whether its view was new or already existed.
                TotVsa += 1
            End Using
        Next
        MsgBox("Total of (" & TotVsa.ToString & ") views created or updated.", vbOKOnly + vbInformation, Me.Text)
    End Sub
    Private Sub FrzOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrzOff.Click
        If PrcGrd.SelectedRows.Count <= 0 Then SelectionError() : Exit Sub
        For Each PrcSel As DataGridViewRow In PrcGrd.SelectedRows
            Dim RowOid As ObjectId = PrcGrd.Rows(PrcSel.Index).Tag
            Dim LayRec As LayerTableRecord = TrnAct.GetObject(RowOid, OpenMode.ForWrite)
            ' Only layers that are already off get frozen; layers that are on stay as they are.
            ' The current layer is skipped, because the current layer cannot be frozen.
            If LayRec.IsOff AndAlso LayRec.ObjectId <> DatBas.Clayer Then LayRec.IsFrozen = True
            ' The row is refreshed even when nothing changed, so the grid always matches the
            ' record.
            RowUpdate(PrcSel.Index, LayRec)
        Next
    End Sub
    ''' <summary>
    ''' One handler inverts whichever flag matches the clicked control's name.
    ''' </summary>
    Private Sub InvFld_Value(ByVal Sender As Object, ByVal e As EventArgs) Handles InvOff.Click, InvFrz.Click, InvLok.Click, InvPlt.Click, InvNvf.Click
        If PrcGrd.SelectedRows.Count <= 0 Then SelectionError() : Exit Sub
        For Each PrcSel As DataGridViewRow In PrcGrd.SelectedRows
            Dim RowOid As ObjectId = PrcGrd.Rows(PrcSel.Index).Tag
            Dim LayRec As LayerTableRecord = TrnAct.GetObject(RowOid, OpenMode.ForWrite)
            Select Case Sender.Name
                ' The current layer is never frozen or thawed by the invert.
                Case "InvFrz" : If LayRec.ObjectId <> DatBas.Clayer Then LayRec.IsFrozen = Not LayRec.IsFrozen
                Case "InvLok" : LayRec.IsLocked = Not LayRec.IsLocked
                Case "InvNvf" : LayRec.ViewportVisibilityDefault = Not LayRec.ViewportVisibilityDefault
                Case "InvOff" : LayRec.IsOff = Not LayRec.IsOff
                ' The DEFPOINTS layer keeps its plot setting. Other flags, including off, are
                ' inverted for any layer.
                Case "InvPlt" : If LayRec.Name.ToUpper <> "DEFPOINTS" Then LayRec.IsPlottable = Not LayRec.IsPlottable
            End Select
            RowUpdate(PrcSel.Index, LayRec)
        Next
    End Sub
End Class
