' Loads the layer manager's saved layout from the registry, opens one long-lived transaction on
' the active drawing's database, and fills the layer grid. Each grid row keeps its layer's
' ObjectId in its Tag. The click handlers open the selected rows' records through the shared
' transaction (TrnAct), change them, and then call RowUpdate to redraw each row's cells and tags
' from the record. CheckBuildBlocks turns the state icons into drawing blocks made of one solid
' per pixel. Option Compare Text makes the Like filter, the menu-name test and the Select Case on
' sender names ignore case.
Option Compare Text

Imports Bricscad.ApplicationServices
Imports Bricscad.Ribbon
Imports BrxMgd = Teigha.Runtime
Imports System.ComponentModel
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime

Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

    Private Sub MainForm_Load(Sender As Object, e As EventArgs) Handles MyBase.Load

        ' The stored splitter distance defaults to Panel1's current width, so with no saved value
        ' the designer layout is kept.
        SplCon.SplitterDistance = CInt(SupExtRegistry.RegGetValue("ToolPac", ObjKey, NameOf(SplCon), SplCon.Panel1.Width))
        FltClk.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, NameOf(FltClk), False))
        LftPan.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, NameOf(LftPan), False))
        ResOff.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, NameOf(ResOff), True))
        StaClk.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, NameOf(StaClk), False))
        ' When nothing is stored, the default mask value is used as given.
        StaMsk = CInt(SupExtRegistry.RegGetValue("ToolPac", ObjKey, NameOf(StaMsk), 1535))

        ' The transaction started here stays open for the form's lifetime, and every later
        ' TrnAct.GetObject depends on it. It must exist before LayGrd_FillData and RowUpdate run.
        DatBas = Application.DocumentManager.MdiActiveDocument.Database
        TrnAct = DatBas.TransactionManager.StartTransaction()
        StaMgr = DatBas.LayerStateManager

        LayGrd_FillData(False, False)

        PrcGrd.CellBorderStyle = DataGridViewCellBorderStyle.None
        PrcGrd.Columns(NameOf(LaySwt)).SortMode = DataGridViewColumnSortMode.NotSortable
        ' Each column's stored value has the form "visible¦width¦displayIndex". For example,
        ' "True¦120¦3" shows the column at width 120 in display position 3. With no stored value,
        ' any column not listed in WidLst auto-sizes to its cells instead.
        For Each Clm As DataGridViewColumn In PrcGrd.Columns
            Dim Trm As String = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, Clm.Name, ""))

            If SupExtStrings.IsValid(Trm) Then
                Dim Prs As New List(Of String)(Trm.Split(CChar("¦")))
                Clm.Visible = CBool(Prs(0))
                Clm.Width = CInt(Prs(1))
                Clm.DisplayIndex = CInt(Prs(2))
            Else
                If Not WidLst.Contains(Clm.Name) Then Clm.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            End If

            ' The menu item name is "Col" plus characters 4 to 6 of the column name, so LayOff
            ' maps to ColOff. The name column maps to ColNam, has no toggle item and is skipped.
            Dim Itm As String = "Col" & Clm.Name.Substring(3, 3)
            If Itm <> "ColNam" Then CallByName(ColMnu.Items(Itm), "Checked", CallType.Set, Clm.Visible)
        Next

        ' A PSTYLEMODE of 0 means the drawing uses named plot styles, so only then is the plot
        ' style column made editable and the plot style command enabled.
        If Application.GetSystemVariable("PSTYLEMODE") = 0 Then PrcGrd.Columns(NameOf(LayPst)).ReadOnly = False : SetPst.Enabled = True : PstEna = True
        ' When OrderRestore reports no saved order, the grid falls back to ascending layer name.
        If Not OrderRestore() Then PrcGrd.Sort(PrcGrd.Columns(NameOf(LayNam)), ListSortDirection.Ascending)

        TbrRep.Visible = False
        LayFou.Visible = False

        ' Clearing the current cell leaves no row highlighted when the form first appears.
        PrcGrd.CurrentCell = Nothing

        If LftPan.Checked Then LftPan_Initialize()

        ' IsInit is cleared only after every control above has been loaded.
        IsInit = False

    End Sub
    Private Sub MainForm_Shown(Sender As Object, e As EventArgs) Handles Me.Shown

        ' Calling the order toggle handler directly, with no sender, applies its current state
        ' once the form is visible. Key preview is switched on only after that.
        OrdTog_CheckedChanged(Nothing, Nothing)
        KeyPreview = True
        PrcGrd.Focus()

    End Sub
    Private Sub NamFlt_TextChanged(Sender As Object, e As EventArgs) Handles NamFlt.TextChanged

        ' The IsBusy flag keeps this handler from re-entering while row visibility changes.
        ' Finally always resets it, even when a pattern throws.
        If Not IsBusy Then
            IsBusy = True
            Try
            For Each Row As DataGridViewRow In PrcGrd.Rows
                ' An empty filter shows every row. Otherwise a row stays visible only if its name
                ' matches the Like pattern, ignoring case, so "wall*" matches "WALL-EXT".
                If NamFlt.Text.Length = 0 Then
                    Row.Visible = True
                Else
                    If Row.Cells(NameOf(LayNam)).Value Like NamFlt.Text Then
                        Row.Visible = True
                    Else
                        Row.Visible = False
                    End If
                End If
            Next
            Catch ex As ArgumentException
                ' An incomplete pattern leaves the rows as they are until the text is valid.
            Finally
                IsBusy = False
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Writes one layer record into a grid row. Every flag column gets an icon for display and the
    ''' matching Boolean in its Tag, so state can be read without comparing images. With StaOnl
    ''' True, only the in-use status is refreshed.
    ''' </summary>
    Private Sub RowUpdate(RowInd As Integer, LayRec As LayerTableRecord, Optional StaOnl As Boolean = False)

        PrcGrd(NameOf(LaySta), RowInd).Value = CType(IIf(LayRec.IsUsed, My.Resources.StaTru, My.Resources.StaFal), Bitmap)
        PrcGrd(NameOf(LaySta), RowInd).Tag = LayRec.IsUsed

        If Not StaOnl Then

            PrcGrd(NameOf(LayNam), RowInd).Value = LayRec.Name
            PrcGrd(NameOf(LayOff), RowInd).Value = CType(IIf(LayRec.IsOff, My.Resources.OffTru, My.Resources.OffFal), Bitmap)
            PrcGrd(NameOf(LayOff), RowInd).Tag = LayRec.IsOff
            PrcGrd(NameOf(LayFrz), RowInd).Value = CType(IIf(LayRec.IsFrozen, My.Resources.FrzTru, My.Resources.FrzFal), Bitmap)
            PrcGrd(NameOf(LayFrz), RowInd).Tag = LayRec.IsFrozen
            PrcGrd(NameOf(LayLok), RowInd).Value = CType(IIf(LayRec.IsLocked, My.Resources.LokTru, My.Resources.LokFal), Bitmap)
            PrcGrd(NameOf(LayLok), RowInd).Tag = LayRec.IsLocked

            PrcGrd(NameOf(LaySwt), RowInd).Value = "n"
            ' The swatch cell shows the text "n" painted in the layer's colour.
            PrcGrd(NameOf(LaySwt), RowInd).Style.ForeColor = LayRec.Color.ColorValue
            PrcGrd(NameOf(LayCol), RowInd).Value = LayRec.Color.ColorNameForDisplay

            ' The linetype record is opened read-only in the shared transaction only to show its
            ' name.
            Dim LtpRec As LinetypeTableRecord = CType(TrnAct.GetObject(LayRec.LinetypeObjectId, OpenMode.ForRead), LinetypeTableRecord)
            PrcGrd(NameOf(LayLtp), RowInd).Value = LtpRec.Name
            PrcGrd(NameOf(LayLwt), RowInd).Value = SupGenWeights.WeightToString(LayRec.LineWeight, -1, True)

            Dim TrnVal As Short = 0
            ' Alpha runs from 0 to 255 and is shown as a transparency percentage. Alpha 255 gives
            ' 0, alpha 0 gives 100, and alpha 128 gives 100 - 50.2, which rounds to 50. Values not
            ' set by alpha show 0. The Tag keeps the full Transparency value.
            If LayRec.Transparency.IsByAlpha Then TrnVal = CShort(100 - ((LayRec.Transparency.Alpha / 255) * 100))
            PrcGrd(NameOf(LayTrn), RowInd).Value = CStr(TrnVal)
            PrcGrd(NameOf(LayTrn), RowInd).Tag = LayRec.Transparency
            PrcGrd(NameOf(LayPst), RowInd).Value = LayRec.PlotStyleName

            PrcGrd(NameOf(LayPlt), RowInd).Value = CType(IIf(LayRec.IsPlottable, My.Resources.PltTru, My.Resources.PltFal), Bitmap)
            PrcGrd(NameOf(LayPlt), RowInd).Tag = LayRec.IsPlottable
            PrcGrd(NameOf(LayNvf), RowInd).Value = CType(IIf(LayRec.ViewportVisibilityDefault, My.Resources.NvfTru, My.Resources.NvfFal), Bitmap)
            PrcGrd(NameOf(LayNvf), RowInd).Tag = LayRec.ViewportVisibilityDefault
            PrcGrd(NameOf(LayDes), RowInd).Value = LayRec.Description

        End If

    End Sub
    Private Sub ShoHlp_Click(Sender As Object, e As EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub
    ''' <summary>
    ''' Returns every layer name in upper case, sorted ordinally. The table is opened through its
    ''' ObjectId, while each record is read through TrnAct.
    ''' </summary>
    Private Function CurrentLayers() As List(Of String)

        Dim CurLay As New List(Of String)

        Using LayTbl As LayerTable = CType(DatBas.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
            For Each LayOid As ObjectId In LayTbl
                Dim LayTmp As LayerTableRecord = CType(TrnAct.GetObject(LayOid, OpenMode.ForRead), LayerTableRecord)
                CurLay.Add(LayTmp.Name.ToUpper)
            Next
        End Using

        CurLay.Sort()
        Return CurLay

    End Function
    Public Sub CheckBuildBlocks()

        ' BlkBlt makes the block building run at most once per form instance.
        If Not BlkBlt Then

            ' Twelve icon resources, each with a true and false image. Each becomes a block named
            ' "LayTbl" plus the resource name.
            Dim IconPar As New List(Of String)({NameOf(My.Resources.FrzFal), NameOf(My.Resources.FrzTru), NameOf(My.Resources.LokFal), NameOf(My.Resources.LokTru), NameOf(My.Resources.NvfFal), NameOf(My.Resources.NvfTru), NameOf(My.Resources.OffFal), NameOf(My.Resources.OffTru), NameOf(My.Resources.PltFal), NameOf(My.Resources.PltTru), NameOf(My.Resources.StaTru), NameOf(My.Resources.StaFal)})

            Using BlkTbl As BlockTable = CType(DatBas.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
                For Each IconElm As String In IconPar
                    Dim BlkNam As String = "LayTbl" & IconElm
                    Dim ResTmp As Bitmap = CType(My.Resources.ResourceManager.GetObject(IconElm), Bitmap)
                    ' A block that already exists is left untouched, even if its resource image
                    ' differs.
                    If Not BlkTbl.Has(BlkNam) Then
                        Using BlkTbr As New BlockTableRecord
                            BlkTbr.Name = BlkNam
                            BlkTbl.Add(BlkTbr)
                            TrnAct.AddNewlyCreatedDBObject(BlkTbr, True)
                            ' Each pixel becomes a 1×1 filled square. Bitmap rows count downward,
                            ' so row y spans drawing Y from -y to -y+1, and the top row sits
                            ' between 0 and 1. For example, pixel (2,3) fills X 2..3 and Y -3..-2.
                            For YPos As Integer = 0 To ResTmp.Height - 1
                                For XPos As Integer = 0 To ResTmp.Width - 1
                                    Dim PxlCol As Drawing.Color = ResTmp.GetPixel(XPos, YPos)
                                    ' Only fully transparent black pixels (ARGB 0,0,0,0) are
                                    ' skipped. Any other pixel is drawn, using its RGB with alpha
                                    ' ignored.
                                    If PxlCol <> Drawing.Color.FromArgb(0, 0, 0, 0) Then
                                        Dim PntD0 As New Point3d(CDbl(XPos + 0), -YPos + 1, 0)
                                        Dim PntD1 As New Point3d(CDbl(XPos + 1), -YPos + 1, 0)
                                        Dim PntD2 As New Point3d(CDbl(XPos + 0), -YPos + 0, 0)
                                        Dim PntD3 As New Point3d(CDbl(XPos + 1), -YPos + 0, 0)
                                        ' Solid takes its corners in zig-zag order: top-left,
                                        ' top-right, bottom-left, bottom-right. Listing them
                                        ' around the square would produce a bow-tie instead of a
                                        ' filled square.
                                        Using SldTmp As New Solid(PntD0, PntD1, PntD2, PntD3)
                                            SldTmp.Color = Color.FromRgb(PxlCol.R, PxlCol.G, PxlCol.B)
                                            BlkTbr.AppendEntity(SldTmp)
                                            TrnAct.AddNewlyCreatedDBObject(SldTmp, True)
                                        End Using
                                    End If
                                Next
                            Next
                        End Using
                    End If
                    ' The bitmap from the resource manager is disposed whether or not a block was
                    ' built.
                    ResTmp.Dispose()
                Next
            End Using

            BlkBlt = True

        End If

    End Sub
    ''' <summary>
    ''' Drops from the selection every row whose layer is xref-dependent or is layer 0. The commands
    ''' that call this never touch those layers.
    ''' </summary>
    Private Sub DeSelectZeroOrXref()

        For Each SelRow As DataGridViewRow In PrcGrd.SelectedRows
            Dim LayOid As ObjectId = CType(PrcGrd.Rows(SelRow.Index).Tag, ObjectId)
            Dim LayRec As LayerTableRecord = CType(TrnAct.GetObject(LayOid, OpenMode.ForRead), LayerTableRecord)
            If LayRec.IsDependent Then
                SelRow.Selected = False
            Else
                If LayRec.ObjectId = DatBas.LayerZero Then SelRow.Selected = False
            End If
        Next

    End Sub
    ''' <summary>
    ''' A linear scan of row Tags. It returns the first matching row index, or -1 when no row holds
    ''' the ObjectId.
    ''' </summary>
    Private Function FindRecord(FndOid As ObjectId) As Integer

        Dim FndInx As Integer = -1
        For Each Row As DataGridViewRow In PrcGrd.Rows
            Dim LayOid As ObjectId = CType(PrcGrd.Rows(Row.Index).Tag, ObjectId)
            If LayOid = FndOid Then FndInx = Row.Index : Exit For
        Next

        Return FndInx

    End Function
    Private Sub SelectionError()

        MsgBox("No Rows Selected", MsgBoxStyle.Exclamation, Text)

    End Sub
    Private Sub ColAci_Click(Sender As Object, e As EventArgs) Handles ColAci.Click

        If PrcGrd.SelectedRows.Count > 0 Then
            For Each SelRow As DataGridViewRow In PrcGrd.SelectedRows
                Dim LayOid As ObjectId = CType(PrcGrd.Rows(SelRow.Index).Tag, ObjectId)
                Dim LayRec As LayerTableRecord = CType(TrnAct.GetObject(LayOid, OpenMode.ForWrite), LayerTableRecord)
                ' Only true-colour layers change; each is replaced by the nearest ACI index from
                ' LookUpAci. ACI, ByLayer and other colour methods are kept, but the row is still
                ' refreshed.
                If LayRec.Color.ColorMethod = ColorMethod.ByColor Then
                    Dim CurCol As Byte = EntityColor.LookUpAci(LayRec.Color.Red, LayRec.Color.Green, LayRec.Color.Blue)
                    LayRec.Color = Color.FromColorIndex(ColorMethod.ByAci, CurCol)
                End If
                RowUpdate(SelRow.Index, LayRec)
            Next
        Else
            SelectionError()
        End If

    End Sub
    Private Sub ColRgb_Click(Sender As Object, e As EventArgs) Handles ColRgb.Click

        If PrcGrd.SelectedRows.Count > 0 Then
            For Each SelRow As DataGridViewRow In PrcGrd.SelectedRows
                Dim LayOid As ObjectId = CType(PrcGrd.Rows(SelRow.Index).Tag, ObjectId)
                Dim LayRec As LayerTableRecord = CType(TrnAct.GetObject(LayOid, OpenMode.ForWrite), LayerTableRecord)
                If LayRec.Color.ColorMethod = ColorMethod.ByAci Then
                    ' The looked-up colour is an integer laid out as 0x00RRGGBB. In little-endian
                    ' byte order, byte 2 is red, byte 1 is green and byte 0 is blue. For example,
                    ' 0x00FF8000 gives R=255, G=128, B=0.
                    Dim CurCol As Byte() = BitConverter.GetBytes(EntityColor.LookUpRgb(CByte(LayRec.Color.ColorIndex)))
                    LayRec.Color = Color.FromRgb(CurCol(2), CurCol(1), CurCol(0))
                End If
                RowUpdate(SelRow.Index, LayRec)
            Next
        Else
            SelectionError()
        End If

    End Sub
    Private Sub CasSet_Event(Sender As Object, e As EventArgs) Handles CasUpp.Click, CasLow.Click, CasSen.Click, CasTit.Click

        If PrcGrd.SelectedRows.Count > 0 Then
            For Each SelRow As DataGridViewRow In PrcGrd.SelectedRows
                Dim LayOid As ObjectId = CType(PrcGrd.Rows(SelRow.Index).Tag, ObjectId)
                Dim LayRec As LayerTableRecord = CType(TrnAct.GetObject(LayOid, OpenMode.ForWrite), LayerTableRecord)
                ' Sender is matched by its control name, so the one handler serves all four case
                ' menu items.
                Select Case Sender.Name
                    Case NameOf(CasUpp)
                        LayRec.Name = ToCase(LayRec.Name, CaseMethod.Upper)
                    Case NameOf(CasLow)
                        LayRec.Name = ToCase(LayRec.Name, CaseMethod.Lower)
                    Case NameOf(CasSen)
                        LayRec.Name = ToCase(LayRec.Name, CaseMethod.Sentence)
                    Case NameOf(CasTit)
                        LayRec.Name = ToCase(LayRec.Name, CaseMethod.Title)
                End Select
                RowUpdate(SelRow.Index, LayRec)
            Next
        Else
            SelectionError()
        End If

    End Sub
    Private Sub ExtVue_Click(Sender As Object, e As EventArgs) Handles ExtVue.Click

        If PrcGrd.SelectedRows.Count > 0 Then
            ' Layer 0 and xref layers are removed from the selection first, so ExtCnt counts only
            ' the remaining layers.
            DeSelectZeroOrXref()
            Dim ExtCnt As Integer = 0
            For Each SelRow As DataGridViewRow In PrcGrd.SelectedRows
                Dim LayOid As ObjectId = CType(PrcGrd.Rows(SelRow.Index).Tag, ObjectId)
                Dim LayRec As LayerTableRecord = CType(TrnAct.GetObject(LayOid, OpenMode.ForWrite), LayerTableRecord)
                Dim ExtLay As New Extents3d(New Point3d(0.0, 0.0, 0.0), New Point3d(0.0, 0.0, 0.0))
                Dim ExtSet As Boolean = False
                Using BlkTbl As BlockTable = CType(TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead), BlockTable)
                    Using BlkTbr As BlockTableRecord = CType(BlkTbl(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForRead), BlockTableRecord)
                        ' Extents are the union over every model-space entity on this layer. The
                        ' first entity with extents replaces the zero box, and later ones enlarge
                        ' it.
                        For Each EntOid As ObjectId In BlkTbr
                            Using EntTmp As Entity = CType(TrnAct.GetObject(EntOid, OpenMode.ForRead), Entity)
                                If EntTmp.LayerId = LayOid Then
                                    ' An object without extents, such as a construction line,
                                    ' adds nothing.
                                    Try
                                        If ExtSet Then
                                            ExtLay.AddExtents(EntTmp.GeometricExtents)
                                        Else
                                            ExtLay = EntTmp.GeometricExtents : ExtSet = True
                                        End If
                                    Catch ex As System.Exception
                                    End Try
                                End If
                            End Using
                        Next
                    End Using
                End Using
                Using VueTbl As ViewTable = CType(DatBas.ViewTableId.GetObject(OpenMode.ForWrite, False), ViewTable)
                    Dim VueTbr As ViewTableRecord = Nothing
                    ' The named view takes the layer's name. An existing view of that name is
                    ' updated in place rather than duplicated.
                    If VueTbl.Has(LayRec.Name) Then
                        VueTbr = CType(VueTbl(LayRec.Name).GetObject(OpenMode.ForWrite), ViewTableRecord)
                    Else
                        VueTbr = New ViewTableRecord
                        VueTbr.Name = LayRec.Name
                        VueTbl.Add(VueTbr)
                        TrnAct.AddNewlyCreatedDBObject(VueTbr, True)
                    End If
                    ' The view is centred on the extents with a 5% margin. Extents (0,0)-(100,40)
                    ' give centre (50,20), width 105 and height 42. A layer with no measurable
                    ' entity keeps the zero box, giving a zero-size view at the origin.
                    Dim VueCut As Point2d = New Point2d((ExtLay.MaxPoint.X + ExtLay.MinPoint.X) / 2, (ExtLay.MaxPoint.Y + ExtLay.MinPoint.Y) / 2)
                    VueTbr.Height = (ExtLay.MaxPoint.Y - ExtLay.MinPoint.Y) * 1.05
                    VueTbr.Width = (ExtLay.MaxPoint.X - ExtLay.MinPoint.X) * 1.05
                    VueTbr.CenterPoint = VueCut
                End Using
                ExtCnt += 1
            Next
            MsgBox($"Total of ({ExtCnt}) views created or updated.", MsgBoxStyle.Information, Me.Text)
        Else
            SelectionError()
        End If

    End Sub
    Private Sub FrzOff_Click(Sender As Object, e As EventArgs) Handles FrzOff.Click

        If PrcGrd.SelectedRows.Count > 0 Then
            For Each SelRow As DataGridViewRow In PrcGrd.SelectedRows
                Dim LayOid As ObjectId = CType(PrcGrd.Rows(SelRow.Index).Tag, ObjectId)
                Dim LayRec As LayerTableRecord = CType(TrnAct.GetObject(LayOid, OpenMode.ForWrite), LayerTableRecord)
                ' Only layers that are off get frozen. Layers that are on, and the current layer,
                ' which cannot be frozen, are left unchanged.
                If LayRec.IsOff AndAlso LayRec.ObjectId <> DatBas.Clayer Then LayRec.IsFrozen = True
                ' The row is redrawn from the record even when the layer was not frozen.
                RowUpdate(SelRow.Index, LayRec)
            Next
        Else
            SelectionError()
        End If

    End Sub
End Class
