' Provides the layer manager form for the active drawing: loading restores saved settings, opens
' one transaction on the active database and fills a grid with one row per layer. Each row's Tag
' holds its layer's ObjectId. The menu handlers map the selected rows back to LayerTableRecord
' objects through that transaction, change them, and then call RowUpdate to redraw the cells.
' Option Compare Text makes every string comparison in this file case-insensitive, including Like
' and the Select Case on sender names.
Option Compare Text

#Region "Imports"

Imports System.ComponentModel
Imports System.Math
Imports System.Text

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

#End Region

Partial Public Class LayManager
    Inherits Form

#Region "Events"

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '-----------------------------------------------------------------------------------------'

        SplCon.SplitterDistance = RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        ' Each checkbox state is read back from the registry under this form's key, with the
        ' literal given here as the default when no value is stored yet.
        FltClk.Checked = RegGetValue("ToolPac", ObjKey, "FltClk", False)
        LftPan.Checked = RegGetValue("ToolPac", ObjKey, "LftPan", False)
        ResOff.Checked = RegGetValue("ToolPac", ObjKey, "ResOff", True)
        StaClk.Checked = RegGetValue("ToolPac", ObjKey, "StaClk", False)
        ' Uses 1535 as the default mask when the registry holds no value.
        StaMsk = RegGetValue("ToolPac", ObjKey, "StaMsk", 1535)

        '-----------------------------------------------------------------------------------------'

        DatBas = Application.DocumentManager.MdiActiveDocument.Database
        ' The transaction stays open after loading, and every other method here reads and writes
        ' layers through TrnAct. It must therefore start before the grid is filled.
        TrnAct = DatBas.TransactionManager.StartTransaction
        StaMgr = DatBas.LayerStateManager

        ' The grid rows must exist before the saved column layout below is applied to them.
        LayGrd_FillData(False, False)
        PrcGrd.CellBorderStyle = DataGridViewCellBorderStyle.None
        PrcGrd.Columns("LaySwt").SortMode = DataGridViewColumnSortMode.NotSortable

        '-----------------------------------------------------------------------------------------'

        For Each GrdCol As DataGridViewColumn In PrcGrd.Columns

            ' A saved layout has the form "visible¦width¦displayIndex" and relies on implicit
            ' string conversion. For example, "True¦120¦3" gives a visible column, 120 pixels
            ' wide, shown in position 3.
            Dim Values As String = RegGetValue("ToolPac", ObjKey, GrdCol.Name, "")
            If IsValid(Values) Then
                Dim ValLst As New List(Of String)(Values.Split("¦"))
                GrdCol.Visible = ValLst(0)
                GrdCol.Width = ValLst(1)
                GrdCol.DisplayIndex = ValLst(2)
            Else
                ' A column with no saved layout that is not listed in WidLst sizes itself to its
                ' contents.
                If WidLst.Contains(GrdCol.Name) = False Then GrdCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            End If

            ' Builds the menu item name from characters 4 to 6 of the column name, so "LayOff"
            ' maps to "ColOff". Every column name must have at least six characters. The name
            ' column has no menu item and is skipped.
            Dim ColMnuStr As String = "Col" + GrdCol.Name.Substring(3, 3)
            If ColMnuStr <> "ColNam" Then
                CallByName(ColMnu.Items(ColMnuStr), "Checked", CallType.Set, GrdCol.Visible)
            End If

        Next

        '-----------------------------------------------------------------------------------------'

        If Application.GetSystemVariable("PSTYLEMODE") = 0 Then
            ' A PSTYLEMODE of 0 means the drawing uses named plot styles, and only then can the
            ' plot style column be edited.
            PrcGrd.Columns("LayPst").ReadOnly = False
            SetPst.Enabled = True
            PstEna = True
        End If

        '-----------------------------------------------------------------------------------------'

        If OrderRestore() = False Then PrcGrd.Sort(PrcGrd.Columns("LayNam"), ListSortDirection.Ascending)

        '-----------------------------------------------------------------------------------------'

        TbrRep.Visible = False
        LayFou.Visible = False

        ' Clearing the current cell means that no row starts out highlighted as current.
        PrcGrd.CurrentCell = Nothing
        If LftPan.Checked Then LftPan_Initialize()

        IsInit = False

    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' The toggle handler is called directly with Nothing arguments, once the form is visible,
        ' so that its current state is applied.
        OrdTog_CheckedChanged(Nothing, Nothing)
        ' With KeyPreview on, the form receives key presses before the focused grid does.
        KeyPreview = True

        PrcGrd.Focus()

    End Sub

    Private Sub NamFlt_TextChanged(sender As Object, e As EventArgs)

        ' IsBusy blocks re-entry while the row visibility is being changed.
        If IsBusy = False Then
            IsBusy = True
            Try
            For Each Row As DataGridViewRow In PrcGrd.Rows
                ' An empty filter shows every row.
                If NamFlt.Text.Length = 0 Then
                    Row.Visible = True
                Else
                    ' Option Compare Text makes this Like match case-insensitive. Wildcards * ? #
                    ' and [ ] apply; an unclosed [ leaves the rows as they are until it is closed.
                    If Row.Cells("LayNam").Value Like NamFlt.Text Then
                        Row.Visible = True
                    Else
                        Row.Visible = False
                    End If
                End If
            Next
            Catch ex As ArgumentException
            Finally
                ' Runs even when Like throws, so the guard is always released.
                IsBusy = False
            End Try
        End If

    End Sub

#End Region

#Region "Functions"

    '-------------------------------------------------------------------------------------------------'

    Private Sub RowUpdate(RowInd As Integer, LayRec As LayerTableRecord, Optional StaOnl As Boolean = False)

        ' With StaOnl set, only the usage column is refreshed. Each cell's Value holds the icon
        ' and its Tag keeps the raw flag, so code that needs the state reads the Tag.
        PrcGrd.Item("LaySta", RowInd).Value = IIf(CBool(LayRec.IsUsed), My.Resources.StaTru, My.Resources.StaFal)
        PrcGrd.Item("LaySta", RowInd).Tag = LayRec.IsUsed

        If StaOnl = False Then
            PrcGrd.Item("LayNam", RowInd).Value = LayRec.Name
            PrcGrd.Item("LayOff", RowInd).Value = IIf(CBool(LayRec.IsOff), My.Resources.OffTru, My.Resources.OffFal)
            PrcGrd.Item("LayOff", RowInd).Tag = LayRec.IsOff
            PrcGrd.Item("LayFrz", RowInd).Value = IIf(CBool(LayRec.IsFrozen), My.Resources.FrzTru, My.Resources.FrzFal)
            PrcGrd.Item("LayFrz", RowInd).Tag = LayRec.IsFrozen
            PrcGrd.Item("LayLok", RowInd).Value = IIf(CBool(LayRec.IsLocked), My.Resources.LokTru, My.Resources.LokFal)
            PrcGrd.Item("LayLok", RowInd).Tag = LayRec.IsLocked
            ' The colour swatch is the text "n" drawn in the layer's colour.
            PrcGrd.Item("LaySwt", RowInd).Value = "n"
            PrcGrd.Item("LaySwt", RowInd).Style.ForeColor = LayRec.Color.ColorValue
            ' A display name of "0" is shown as ByBlock.
            PrcGrd.Item("LayCol", RowInd).Value = IIf(LayRec.Color.ColorNameForDisplay = "0", "ByBlock", LayRec.Color.ColorNameForDisplay)

            ' The linetype record is opened through the shared transaction only to read its name.
            Dim LTyRec As LinetypeTableRecord = TrnAct.GetObject(LayRec.LinetypeObjectId, OpenMode.ForRead)
            PrcGrd.Item("LayLtp", RowInd).Value = LTyRec.Name

            PrcGrd.Item("LayLwt", RowInd).Value = WeightToString(LayRec.LineWeight, -1, True)

            Dim TrnPer As Short = 0
            ' Converts alpha to a transparency percentage. Alpha 255 gives 0, and alpha 127 gives
            ' 100 - 49.8, which CShort rounds to 50. Non-alpha transparency is shown as 0, while
            ' the Tag keeps the original value.
            If LayRec.Transparency.IsByAlpha Then TrnPer = CShort(100 - ((LayRec.Transparency.Alpha / 255) * 100))
            PrcGrd.Item("LayTrn", RowInd).Value = TrnPer
            PrcGrd.Item("LayTrn", RowInd).Tag = LayRec.Transparency

            PrcGrd.Item("LayPst", RowInd).Value = LayRec.PlotStyleName
            PrcGrd.Item("LayPlt", RowInd).Value = IIf(CBool(LayRec.IsPlottable), My.Resources.PltTru, My.Resources.PltFal)
            PrcGrd.Item("LayPlt", RowInd).Tag = LayRec.IsPlottable
            PrcGrd.Item("LayNvf", RowInd).Value = IIf(CBool(LayRec.ViewportVisibilityDefault), My.Resources.NvfTru, My.Resources.NvfFal)
            PrcGrd.Item("LayNvf", RowInd).Tag = LayRec.ViewportVisibilityDefault
            PrcGrd.Item("LayDes", RowInd).Value = LayRec.Description

        End If

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs)
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Returns every layer name in upper case, sorted, so the list can be compared without regard
    ''' to case.
    ''' </summary>
    Private Function CurrentLayers() As List(Of String)

        Dim CurLay As New List(Of String)
        Using LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
            For Each LayId As ObjectId In LayTbl
                Dim LayRec As LayerTableRecord = TrnAct.GetObject(LayId, OpenMode.ForRead)
                CurLay.Add(LayRec.Name.ToUpper)
            Next
        End Using
        CurLay.Sort()

        Return CurLay

    End Function

    ''' <summary>
    ''' Builds one block per listed icon resource, named "LayTbl" plus the resource name, by tracing
    ''' the bitmap pixel by pixel. BlkBlt limits this to one pass per form instance, and blocks
    ''' already in the drawing are left untouched.
    ''' </summary>
    Public Sub CheckBuildBlocks()

        If BlkBlt = False Then

            Dim ClrLst As New List(Of String) From {"FrzFal", "FrzTru", "LokFal", "LokTru", "NvfFal", "NvfTru", "OffFal", "OffTru", "PltFal", "PltTru", "StaTru", "StaFal"}
            Using BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
                For Each Ent As String In ClrLst
                    Dim BlkNam As String = "LayTbl" + Ent
                    Dim ResIco As Bitmap = My.Resources.ResourceManager.GetObject(Ent)
                    If BlkTbl.Has(BlkNam) = False Then
                        Using BtrRec As New BlockTableRecord
                            BtrRec.Name = BlkNam
                            BlkTbl.Add(BtrRec)
                            TrnAct.AddNewlyCreatedDBObject(BtrRec, True)
                            For J As Integer = 0 To ResIco.Height - 1
                                For I As Integer = 0 To ResIco.Width - 1
                                    Dim PixClr As System.Drawing.Color = ResIco.GetPixel(I, J)
                                    ' Skips fully transparent pixels, so only the visible parts of
                                    ' the icon become geometry.
                                    If PixClr <> System.Drawing.Color.FromArgb(0, 0, 0, 0) Then
                                        ' Each pixel becomes a 1x1 square, with Y negated so that
                                        ' bitmap row 0 is at the top. Pixel (2,3) fills x 2..3, y
                                        ' -3..-2. The corner order is the one a Solid needs to
                                        ' fill a square rather than a bow tie.
                                        Dim ClrSld As New Solid(New Point3d(I + 0, -J + 1, 0), New Point3d(I + 1, -J + 1, 0), New Point3d(I + 0, -J + 0, 0), New Point3d(I + 1, -J + 0, 0))
                                        ' Only RGB is copied, so partly transparent pixels come
                                        ' out opaque.
                                        ClrSld.Color = Color.FromRgb(PixClr.R, PixClr.G, PixClr.B)
                                        BtrRec.AppendEntity(ClrSld)
                                        TrnAct.AddNewlyCreatedDBObject(ClrSld, True)
                                    End If
                                Next
                            Next
                        End Using
                    End If
                    ' The bitmap is disposed whether or not its block was built.
                    ResIco.Dispose()
                Next
            End Using
            BlkBlt = True
        End If

    End Sub

    ''' <summary>
    ''' Removes layer 0 and externally dependent layers from the selection, so the action that
    ''' follows skips them.
    ''' </summary>
    Private Sub DeSelectZeroOrXref()

        For Each PrcRow As DataGridViewRow In PrcGrd.SelectedRows
            Dim NamVal As Object = PrcGrd.Rows(PrcRow.Index).Tag
            Dim ObjOid As ObjectId = If(NamVal Is Nothing, Nothing, DirectCast(NamVal, ObjectId))
            Dim LayRec As LayerTableRecord = TrnAct.GetObject(ObjOid, OpenMode.ForRead)
            If LayRec.IsDependent Then
                PrcRow.Selected = False
            Else
                If LayRec.ObjectId = DatBas.LayerZero Then PrcRow.Selected = False ' Layer 0
            End If
        Next

    End Sub

    ''' <summary>
    ''' Searches the rows linearly for the one whose Tag matches the given ObjectId and returns -1
    ''' when none does. A row without a Tag is compared as a null ObjectId.
    ''' </summary>
    Private Function FindRecord(FndOid As ObjectId) As Integer

        Dim ReaInd As Integer = -1

        For Each Row As DataGridViewRow In PrcGrd.Rows
            Dim NamVal As Object = PrcGrd.Rows(Row.Index).Tag
            Dim CurOid As ObjectId = If(NamVal Is Nothing, Nothing, DirectCast(NamVal, ObjectId))
            If CurOid = FndOid Then
                ReaInd = Row.Index
                Exit For
            End If
        Next

        Return ReaInd

    End Function

    Private Sub SelectionError()
        MsgBox("No Rows Selected", vbExclamation, Text)
    End Sub

#End Region

#Region "Layer Groups"

    ''' <summary>
    ''' Converts true-colour layers to the nearest index colour. Layers already using ACI keep their
    ''' colour, but their rows are still refreshed.
    ''' </summary>
    Private Sub ColAci_Click(sender As Object, e As EventArgs)

        If PrcGrd.SelectedRows.Count > 0 Then
            For Each PrcRow As DataGridViewRow In PrcGrd.SelectedRows
                Dim NamVal As Object = PrcGrd.Rows(PrcRow.Index).Tag
                Dim LayOid As ObjectId = If(NamVal Is Nothing, Nothing, DirectCast(NamVal, ObjectId))
                Dim LayRec As LayerTableRecord = TrnAct.GetObject(LayOid, OpenMode.ForWrite)
                If LayRec.Color.ColorMethod = ColorMethod.ByColor Then
                    Dim EndAci As Byte = EntityColor.LookUpAci(LayRec.Color.Red, LayRec.Color.Green, LayRec.Color.Blue)
                    LayRec.Color = Color.FromColorIndex(ColorMethod.ByAci, EndAci)
                End If
                RowUpdate(PrcRow.Index, LayRec)
            Next
        Else
            SelectionError()
        End If

    End Sub

    Private Sub ColRgb_Click(sender As Object, e As EventArgs)

        If PrcGrd.SelectedRows.Count > 0 Then
            For Each PrcRow As DataGridViewRow In PrcGrd.SelectedRows
                Dim NamVal As Object = PrcGrd.Rows(PrcRow.Index).Tag
                Dim LayOid As ObjectId = If(NamVal Is Nothing, Nothing, DirectCast(NamVal, ObjectId))
                Dim LayRec As LayerTableRecord = TrnAct.GetObject(LayOid, OpenMode.ForWrite)
                If LayRec.Color.ColorMethod = ColorMethod.ByAci Then
                    ' LookUpRgb returns a packed integer whose little-endian bytes come out as
                    ' blue, green, red. So 0x00FF8000 yields bytes 00,80,FF, which give red FF,
                    ' green 80 and blue 00.
                    Dim EndRgb() As Byte = BitConverter.GetBytes(EntityColor.LookUpRgb(CByte(LayRec.Color.ColorIndex)))
                    LayRec.Color = Color.FromRgb(EndRgb(2), EndRgb(1), EndRgb(0))
                End If
                RowUpdate(PrcRow.Index, LayRec)
            Next
        Else
            SelectionError()
        End If

    End Sub

    ''' <summary>
    ''' Serves as a shared handler for the four case menu items and picks the conversion from the
    ''' sender's name. An unmatched name leaves the layer name unchanged, but the row is still
    ''' refreshed.
    ''' </summary>
    Private Sub CasSet_Event(Sender As Object, e As EventArgs)

        If PrcGrd.SelectedRows.Count > 0 Then
            For Each PrcRow As DataGridViewRow In PrcGrd.SelectedRows
                Dim NamVal As Object = PrcGrd.Rows(PrcRow.Index).Tag
                Dim LayOid As ObjectId = If(NamVal Is Nothing, Nothing, DirectCast(NamVal, ObjectId))
                Dim LayRec As LayerTableRecord = TrnAct.GetObject(LayOid, OpenMode.ForWrite)
                Select Case Sender.Name
                    Case "CasUpp"
                        LayRec.Name = ToCase(LayRec.Name, CaseMethod.Upper)
                    Case "CasLow"
                        LayRec.Name = ToCase(LayRec.Name, CaseMethod.Lower)
                    Case "CasSen"
                        LayRec.Name = ToCase(LayRec.Name, CaseMethod.Sentence)
                    Case "CasTit"
                        LayRec.Name = ToCase(LayRec.Name, CaseMethod.Title)
                End Select
                RowUpdate(PrcRow.Index, LayRec)
            Next
        Else
            SelectionError()
        End If

    End Sub

    Private Sub ExtVue_Click(sender As Object, e As EventArgs)

        If PrcGrd.SelectedRows.Count > 0 Then

            ' Layer 0 and dependent layers are dropped first, so no views are made for them.
            DeSelectZeroOrXref()
            Dim ViwCnt As Integer = 0

            For Each PrcRow As DataGridViewRow In PrcGrd.SelectedRows
                Dim NamVal As Object = PrcGrd.Rows(PrcRow.Index).Tag
                Dim LayOid As ObjectId = If(NamVal Is Nothing, Nothing, DirectCast(NamVal, ObjectId))
                Dim LayRec As LayerTableRecord = TrnAct.GetObject(LayOid, OpenMode.ForWrite)
                ' The extents start at the origin and are replaced by the first entity's extents. A
                ' layer with no model-space entities gets a zero-size view there.
                Dim LayExt As New Extents3d(New Point3d(0, 0, 0), New Point3d(0, 0, 0))
                Dim HasExt As Boolean = False
                Using BlkTbl As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead)
                    Dim MdlSpa As ObjectId = BlkTbl.Item(BlockTableRecord.ModelSpace)
                    Using BtrRec As BlockTableRecord = MdlSpa.GetObject(OpenMode.ForRead)
                        For Each ObjId As ObjectId In BtrRec
                            Using Ent As Entity = TrnAct.GetObject(ObjId, OpenMode.ForRead)
                                ' Only model-space entities count toward a layer's extents, and
                                ' each one widens the running box.
                                If Ent.LayerId = LayOid Then
                                    If HasExt Then LayExt.AddExtents(Ent.GeometricExtents) Else LayExt = Ent.GeometricExtents
                                    HasExt = True
                                End If
                            End Using
                        Next
                    End Using
                End Using

                Dim VueOid As ObjectId = DatBas.ViewTableId
                Using ViwTbl As ViewTable = VueOid.GetObject(OpenMode.ForWrite, False)
                    Dim ViwRec As ViewTableRecord = Nothing
                    ' An existing view with the layer's name is overwritten rather than
                    ' duplicated.
                    If ViwTbl.Has(LayRec.Name) Then
                        ViwRec = ViwTbl.Item(LayRec.Name).GetObject(OpenMode.ForWrite)
                    Else
                        ViwRec = New ViewTableRecord
                        ViwRec.Name = LayRec.Name
                        ViwTbl.Add(ViwRec)
                        TrnAct.AddNewlyCreatedDBObject(ViwRec, True)
                    End If
                    ' The view is centred on the extents, and each side gets a 5% margin. Extents
                    ' (0,0)-(100,40) give centre (50,20), width 105 and height 42.
                    Dim ViwLoc As New Point2d((LayExt.MaxPoint.X + LayExt.MinPoint.X) / 2, (LayExt.MaxPoint.Y + LayExt.MinPoint.Y) / 2)
                    ViwRec.Height = (LayExt.MaxPoint.Y - LayExt.MinPoint.Y) * 1.05
                    ViwRec.Width = (LayExt.MaxPoint.X - LayExt.MinPoint.X) * 1.05
                    ViwRec.CenterPoint = ViwLoc
                    ' Counts every processed layer, including those with no entities.
                    ViwCnt += 1
                End Using

            Next

            MsgBox("Total of (" + ViwCnt.ToString() + ") views created or updated.", vbInformation, Me.Text)

        Else
            SelectionError()
        End If

    End Sub

#End Region

End Class
