' Runs the lifecycle of a layer-editing form over the active drawing. On load it restores options
' and grid column layout from stored values, opens the drawing's database and starts one
' transaction that is held open while the form is up, then fills and sorts the grid. Each row's
' Tag holds its layer ObjectId, and the edit handlers here open that record through the shared
' transaction, change it and call RowUpdate to redraw the row. On closing it disposes the
' transaction, database and layer state manager, and saves options only when the dialog ended with
' OK. Option Compare Text makes the Like filter and the Select Case name matches ignore letter
' case.
Option Compare Text

Imports System.ComponentModel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.LayerManager

Partial Public Class LayManager
  Inherits Form

  Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    Dim Col As DataGridViewColumn, ColDat As String

    ' Disposing a transaction that was not committed aborts it, so any layer edits still pending
    ' in TrnAct are rolled back here.
    TrnAct.Dispose()
    DatBas.Dispose()
    If StaMgr Is Nothing Then
    Else
      StaMgr.Dispose()
    End If

    ' Cancel or any other result skips saving, so options changed in this session are not kept.
    If DialogResult <> DialogResult.OK Then Return

    Call RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
    Call RegPutValue("ToolPac", ObjKey, "FltClk", FltClk.Checked)
    Call RegPutValue("ToolPac", ObjKey, "LftPan", LftPan.Checked)
    Call RegPutValue("ToolPac", ObjKey, "ResOff", ResOff.Checked)
    Call RegPutValue("ToolPac", ObjKey, "StaClk", StaClk.Checked)
    Call RegPutValue("ToolPac", ObjKey, "StaMsk", StaMsk)
    For Each Col In PrcGrd.Columns
      ColDat = ""
      ' CInt(True) is -1, so Abs turns visibility into 1 or 0; a visible column 80 wide at display
      ' position 3 is stored as "1¦80¦3", which MainForm_Load splits on "¦" to read back.
      ColDat = ColDat & Math.Abs(CInt(Col.Visible)) & "¦"
      ColDat = ColDat & Col.Width.ToString & "¦"
      ColDat = ColDat & Col.DisplayIndex.ToString
      Call RegPutValue("ToolPac", ObjKey, Col.Name, ColDat)
    Next

    Return

  End Sub

  ''' <summary>
  ''' Alt+C, Alt+D and Alt+N call the toolbar handlers directly with Nothing arguments. Alt+Up and
  ''' Alt+Down move the selected rows only while OrdTog is checked. These keys reach the form only
  ''' because MainForm_Shown turns on KeyPreview.
  ''' </summary>
  Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

    If e.Alt Then
      If e.KeyCode = Keys.C Then
        e.SuppressKeyPress = True
        Call TbrCur_Click(Nothing, Nothing)
      ElseIf e.KeyCode = Keys.D Then
        e.SuppressKeyPress = True
        Call TbrDel_Click(Nothing, Nothing)
      ElseIf e.KeyCode = Keys.N Then
        e.SuppressKeyPress = True
        Call TbrNew_Click(Nothing, Nothing)
      ElseIf e.KeyCode = Keys.Up AndAlso OrdTog.Checked Then
        e.SuppressKeyPress = True
        Call MoveRowsUp(PrcGrd)
      ElseIf e.KeyCode = Keys.Down AndAlso OrdTog.Checked Then
        e.SuppressKeyPress = True
        Call MoveRowsDown(PrcGrd)
      End If
    End If

    Return

  End Sub

  Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    Dim ColLst As List(Of String), ColNam As String, ColMen As ToolStripItem
    Dim Col As DataGridViewColumn, ColDat As String

    ' Each read passes a fallback as its last argument, matching the keys written in
    ' MainForm_FormClosing.
    SplCon.SplitterDistance = CInt(RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width))
    FltClk.Checked = CBool(RegGetValue("ToolPac", ObjKey, "FltClk", False))
    LftPan.Checked = CBool(RegGetValue("ToolPac", ObjKey, "LftPan", False))
    ResOff.Checked = CBool(RegGetValue("ToolPac", ObjKey, "ResOff", True))
    StaClk.Checked = CBool(RegGetValue("ToolPac", ObjKey, "StaClk", False))
    StaMsk = CInt(RegGetValue("ToolPac", ObjKey, "StaMsk", 1535))

    DatBas = Application.DocumentManager.MdiActiveDocument.Database
    ' This transaction stays open until the form closes, and every TrnAct.GetObject call in these
    ' methods depends on it.
    TrnAct = DatBas.TransactionManager.StartTransaction()

    StaMgr = DatBas.LayerStateManager

    Call LayGrd_FillData(False, False)
    PrcGrd.CellBorderStyle = DataGridViewCellBorderStyle.None
    PrcGrd.Columns("LaySwt").SortMode = DataGridViewColumnSortMode.NotSortable

    For Each Col In PrcGrd.Columns
      ' Takes characters four to six of the column name, so "LayOff" becomes "ColOff", the name of
      ' the matching column-menu item. Column names therefore need at least six characters.
      ColNam = "Col" & Col.Name.Substring(3, 3)
      ColDat = RegGetValue("ToolPac", ObjKey, Col.Name, "")
      ' A stored layout is applied as visible, width, display index. Without one, columns not
      ' listed in WidLst size to their content.
      If IsValid(ColDat) Then
        ColLst = New List(Of String)(ColDat.Split("¦"c))
        Col.Visible = CBool(ColLst(0))
        Col.Width = CInt(ColLst(1))
        Col.DisplayIndex = CInt(ColLst(2))
      Else
        If WidLst.Contains(Col.Name) Then
        Else
          Col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        End If
      End If
      ' "LayNam" maps to "ColNam", which has no menu item, so the name column is skipped.
      If ColNam = "ColNam" Then
      Else
        ColMen = ColMnu.Items.Item(ColNam)
        ' Checked is set late-bound because the item is typed as ToolStripItem, which has no
        ' Checked property of its own.
        CallByName(ColMen, "Checked", CallType.Set, Col.Visible)
      End If
    Next

    ' PSTYLEMODE 0 means the drawing uses named plot styles, and only then can the plot style
    ' column be edited.
    If Application.GetSystemVariable("PSTYLEMODE") = 0 Then
      PrcGrd.Columns.Item("LayPst").ReadOnly = False
      SetPst.Enabled = True
      PstEna = True
    Else
    End If

    ' If no saved row order is restored, rows fall back to ascending layer name.
    If OrderRestore() Then
    Else
      Call PrcGrd.Sort(PrcGrd.Columns.Item("LayNam"), ListSortDirection.Ascending)
    End If

    TbrRep.Visible = False
    LayFou.Visible = False
    PrcGrd.CurrentCell = Nothing

    If LftPan.Checked Then
      Call LftPan_Initialize()
    End If

    IsInit = False

    Return

  End Sub

  Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

    ' Running the toggle handler once applies OrdTog's restored state before the user starts
    ' working.
    Call OrdTog_CheckedChanged(Nothing, Nothing)
    KeyPreview = True

    PrcGrd.Focus()

    Return

  End Sub

  Private Sub NamFlt_TextChanged(sender As Object, e As EventArgs)

    Dim Row As DataGridViewRow

    ' IsBusy stops re-entry while rows are being shown and hidden. An empty filter shows every
    ' row. Otherwise Like is applied without regard to case, so "a*" matches "A-WALL".
    If IsBusy Then Return
    IsBusy = True
    For Each Row In PrcGrd.Rows
      If NamFlt.Text.Length = 0 Then
        Row.Visible = True
      Else
        If Row.Cells.Item("LayNam").Value Like NamFlt.Text Then
          Row.Visible = True
        Else
          Row.Visible = False
        End If
      End If
    Next
    IsBusy = False

    Return

  End Sub

  ''' <summary>
  ''' Each flag column gets an image for display and the raw Boolean in Tag, and handlers read the
  ''' Tag. With StaOnl set, only the in-use status cell is refreshed.
  ''' </summary>
  Private Sub RowUpdate(RowInd As Integer, LayRec As LayerTableRecord, Optional StaOnl As Boolean = False)

    PrcGrd.Item("LaySta", RowInd).Value = IIf(LayRec.IsUsed, My.Resources.StaTru, My.Resources.StaFal)
    PrcGrd.Item("LaySta", RowInd).Tag = LayRec.IsUsed

    If StaOnl Then Return

    PrcGrd.Item("LayNam", RowInd).Value = LayRec.Name
    PrcGrd.Item("LayOff", RowInd).Value = IIf(LayRec.IsOff, My.Resources.OffTru, My.Resources.OffFal)
    PrcGrd.Item("LayOff", RowInd).Tag = LayRec.IsOff
    PrcGrd.Item("LayFrz", RowInd).Value = IIf(LayRec.IsFrozen, My.Resources.FrzTru, My.Resources.FrzFal)
    PrcGrd.Item("LayFrz", RowInd).Tag = LayRec.IsFrozen
    PrcGrd.Item("LayLok", RowInd).Value = IIf(LayRec.IsLocked, My.Resources.LokTru, My.Resources.LokFal)
    PrcGrd.Item("LayLok", RowInd).Tag = LayRec.IsLocked

    PrcGrd.Item("LaySwt", RowInd).Value = "n"
    ' The swatch cell's text is drawn in the layer's own colour.
    PrcGrd.Item("LaySwt", RowInd).Style.ForeColor = LayRec.Color.ColorValue

    PrcGrd.Item("LayCol", RowInd).Value = LayRec.Color.ColorNameForDisplay
    Dim LinTypRec As LinetypeTableRecord = TrnAct.GetObject(LayRec.LinetypeObjectId, OpenMode.ForRead)
    PrcGrd.Item("LayLtp", RowInd).Value = LinTypRec.Name
    PrcGrd.Item("LayLwt", RowInd).Value = WeightToString(CInt(LayRec.LineWeight), -1, True)

    Dim TrnObo As Short = 0

    If LayRec.Transparency.IsByAlpha Then
      ' Converts alpha to a transparency percentage. Alpha 255 gives 0, and alpha 127 gives 100 -
      ' 49.8 = 50.2, which becomes 50 when assigned to a Short. Transparency that is not set by
      ' alpha shows 0.
      TrnObo = ((100 - ((LayRec.Transparency.Alpha / 255) * 100)))
    End If

    PrcGrd.Item("LayTrn", RowInd).Value = TrnObo
    PrcGrd.Item("LayTrn", RowInd).Tag = LayRec.Transparency

    PrcGrd.Item("LayPst", RowInd).Value = LayRec.PlotStyleName

    PrcGrd.Item("LayPlt", RowInd).Value = IIf(LayRec.IsPlottable, My.Resources.PltTru, My.Resources.PltFal)
    PrcGrd.Item("LayPlt", RowInd).Tag = LayRec.IsPlottable

    PrcGrd.Item("LayNvf", RowInd).Value = IIf(LayRec.ViewportVisibilityDefault, My.Resources.NvfTru, My.Resources.NvfFal)
    PrcGrd.Item("LayNvf", RowInd).Tag = LayRec.ViewportVisibilityDefault

    PrcGrd.Item("LayDes", RowInd).Value = LayRec.Description

    Return

  End Sub

  Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click

    Call ShowHelp(ActEdt, ObjKey)

    Return

  End Sub

  ''' <summary>
  ''' Returns every layer name in upper case, sorted with the default string comparer.
  ''' </summary>
  Private Function CurrentLayers() As List(Of String)

    Dim LayLst As New List(Of String)

    Using LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
      For Each Oid As ObjectId In LayTbl
        Dim LayRec As LayerTableRecord = TrnAct.GetObject(Oid, OpenMode.ForRead)
        LayLst.Add(LayRec.Name.ToUpper)
      Next
    End Using

    LayLst.Sort()

    Return LayLst

  End Function

  ''' <summary>
  ''' Creates one block per state bitmap, named "LayTbl" plus the resource name. Blocks that already
  ''' exist are kept, and BlkBlt limits the work to one pass per form instance.
  ''' </summary>
  Public Sub CheckBuildBlocks()

    If BlkBlt Then Return

    Dim ResLst As New List(Of String)({"FrzFal", "FrzTru", "LokFal", "LokTru", "NvfFal", "NvfTru",
      "OffFal", "OffTru", "PltFal", "PltTru", "StaTru", "StaFal"})

    Dim BlkNam As String

    Using BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
      For Each ResNam As String In ResLst
        BlkNam = "LayTbl" & ResNam
        Dim ResBmp As Bitmap = My.Resources.ResourceManager.GetObject(ResNam)
        If BlkTbl.Has(BlkNam) Then
        Else
          Using BlkRec As New BlockTableRecord()
            BlkRec.Name = BlkNam
            BlkTbl.Add(BlkRec)
            TrnAct.AddNewlyCreatedDBObject(BlkRec, True)
            For YasPos As Integer = 0 To ResBmp.Height - 1
              For XasPos As Integer = 0 To ResBmp.Width - 1
                Dim ColCur As System.Drawing.Color = ResBmp.GetPixel(XasPos, YasPos)
                ' Only pixels exactly equal to ARGB 0,0,0,0 are skipped. Every other pixel becomes
                ' a unit-square Solid, and its alpha is dropped.
                If ColCur <> System.Drawing.Color.FromArgb(0, 0, 0, 0) Then
                  ' Y is negated so that bitmap row 0 sits at the top. Pixel (2,3) fills x 2 to 3
                  ' and y -3 to -2, with its corners in the Solid's top-left, top-right,
                  ' bottom-left, bottom-right order.
                  Dim PosT0 As New Point3d(XasPos + 0, 0 - YasPos + 1, 0)
                  Dim PosT1 As New Point3d(XasPos + 1, 0 - YasPos + 1, 0)
                  Dim PosT2 As New Point3d(XasPos + 0, 0 - YasPos + 0, 0)
                  Dim PosT3 As New Point3d(XasPos + 1, 0 - YasPos + 0, 0)
                  Dim SolCur As New Solid(PosT0, PosT1, PosT2, PosT3)
                  SolCur.Color = Color.FromRgb(ColCur.R, ColCur.G, ColCur.B)
                  BlkRec.AppendEntity(SolCur)
                  TrnAct.AddNewlyCreatedDBObject(SolCur, True)
                End If
              Next
            Next
          End Using
        End If
      Next
    End Using

    BlkBlt = True

    Return

  End Sub

  ''' <summary>
  ''' Drops xref-dependent layers and layer 0 from the selection, so actions that run afterwards
  ''' leave those layers alone.
  ''' </summary>
  Private Sub DeSelectZeroOrXref()

    Dim RowTag As Object
    Dim LayOid As ObjectId
    Dim LayRec As LayerTableRecord

    For Each Row As DataGridViewRow In PrcGrd.SelectedRows
      RowTag = PrcGrd.Rows(Row.Index).Tag
      LayOid = If(RowTag Is Nothing, Nothing, DirectCast(RowTag, ObjectId))
      LayRec = TrnAct.GetObject(LayOid, OpenMode.ForRead)
      If LayRec.IsDependent Then
        Row.Selected = False
        Continue For
      End If
      If LayRec.ObjectId = DatBas.LayerZero Then
        Row.Selected = False
        Continue For
      End If
    Next

    Return

  End Sub

  ''' <summary>
  ''' Scans the rows in order for the one whose Tag holds FndOid, and returns -1 when no row
  ''' matches.
  ''' </summary>
  Private Function FindRecord(FndOid As ObjectId) As Integer

    Dim RowTag As Object
    Dim LayOid As ObjectId

    FindRecord = -1

    For Each Row As DataGridViewRow In PrcGrd.Rows
      RowTag = PrcGrd.Rows(Row.Index).Tag
      LayOid = If(RowTag Is Nothing, Nothing, DirectCast(RowTag, ObjectId))
      If LayOid = FndOid Then
        FindRecord = Row.Index
        Exit For
      End If
    Next

    Return FindRecord

  End Function

  Private Sub SelectionError()

    Call MsgBox("No Rows Selected", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Text)

    Return

  End Sub

  Private Sub ColAci_Click(sender As Object, e As EventArgs)

    If PrcGrd.SelectedRows.Count > 0 Then
      Dim LayRow As DataGridViewRow
      Dim RowTag As Object
      Dim LayOid As ObjectId
      Dim LayRec As LayerTableRecord
      Dim RowAci As Byte
      For Each LayRow In PrcGrd.SelectedRows
        RowTag = PrcGrd.Rows(LayRow.Index).Tag
        LayOid = If(RowTag Is Nothing, Nothing, DirectCast(RowTag, ObjectId))
        LayRec = TrnAct.GetObject(LayOid, OpenMode.ForWrite)
        ' Only true-colour layers are converted, to the nearest ACI index. Layers with other
        ' colour methods keep their colour, but their rows are still redrawn.
        If LayRec.Color.ColorMethod = ColorMethod.ByColor Then
          RowAci = EntityColor.LookUpAci(LayRec.Color.Red, LayRec.Color.Green, LayRec.Color.Blue)
          LayRec.Color = Color.FromColorIndex(ColorMethod.ByAci, RowAci)
        End If
        Call RowUpdate(LayRow.Index, LayRec)
      Next
    Else
      Call SelectionError()
    End If

    Return

  End Sub

  Private Sub ColRgb_Click(sender As Object, e As EventArgs)

    If PrcGrd.SelectedRows.Count > 0 Then
      Dim LayRow As DataGridViewRow
      Dim RowTag As Object
      Dim LayOid As ObjectId
      Dim LayRec As LayerTableRecord
      Dim RowRgb As Byte()
      For Each LayRow In PrcGrd.SelectedRows
        RowTag = PrcGrd.Rows(LayRow.Index).Tag
        LayOid = If(RowTag Is Nothing, Nothing, DirectCast(RowTag, ObjectId))
        LayRec = TrnAct.GetObject(LayOid, OpenMode.ForWrite)
        If LayRec.Color.ColorMethod = ColorMethod.ByAci Then
          ' Of the little-endian bytes of the packed RGB value, the code takes byte 2 as red, byte
          ' 1 as green and byte 0 as blue.
          RowRgb = BitConverter.GetBytes(EntityColor.LookUpRgb(CByte(LayRec.Color.ColorIndex)))
          LayRec.Color = Color.FromRgb(RowRgb(2), RowRgb(1), RowRgb(0))
        End If
        Call RowUpdate(LayRow.Index, LayRec)
      Next
    Else
      Call SelectionError()
    End If

    Return

  End Sub

  Private Sub CasSet_Event(Sender As Object, e As EventArgs)

    If PrcGrd.SelectedRows.Count > 0 Then
      Dim LayRow As DataGridViewRow
      Dim RowTag As Object
      Dim LayOid As ObjectId
      Dim LayRec As LayerTableRecord
      For Each LayRow In PrcGrd.SelectedRows
        RowTag = PrcGrd.Rows(LayRow.Index).Tag
        LayOid = If(RowTag Is Nothing, Nothing, DirectCast(RowTag, ObjectId))
        LayRec = TrnAct.GetObject(LayOid, OpenMode.ForWrite)
        ' The sender's Name picks the case style. Any other name leaves the layer name unchanged,
        ' but the row is still refreshed.
        Select Case Sender.Name
          Case "CasUpp" : LayRec.Name = ToCase(LayRec.Name, CaseMethod.Upper)
          Case "CasLow" : LayRec.Name = ToCase(LayRec.Name, CaseMethod.Lower)
          Case "CasSen" : LayRec.Name = ToCase(LayRec.Name, CaseMethod.Sentence)
          Case "CasTit" : LayRec.Name = ToCase(LayRec.Name, CaseMethod.Title)
        End Select
        Call RowUpdate(LayRow.Index, LayRec)
      Next
    Else
      Call SelectionError()
    End If

    Return

  End Sub

End Class
