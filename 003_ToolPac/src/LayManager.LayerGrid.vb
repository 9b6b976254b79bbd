' Shows the drawing's layers as rows in a grid, one layer per row, and edits them. Each row's Tag
' holds the layer's ObjectId. Cell events open that record through the shared transaction TrnAct,
' change one property, then call RowUpdate to redraw the row. No change reaches the drawing until
' Accept commits TrnAct, and Cancel aborts it. The left tree panel is built the first time it is
' shown. Option Compare Text makes the = and <> string tests below, such as Sender.Name =
' "ColSta", ignore case.
Option Compare Text
#Region "Imports"
Imports System
Imports System.Data.DataSet
Imports System.Data.DataTable
Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.ComponentModel
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports toolpac18 = Autodesk.AutoCAD.DatabaseServices
Imports toolpac19 = Autodesk.AutoCAD.GraphicsInterface
#End Region
Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

#Region "BoilerPlate"
    ''' <summary>
    ''' Draw order is processed and saved before the commit so it goes into the same transaction. A
    ''' failed OrderSave only echoes a message, and the commit still happens.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If OrdTog.Checked Then
            OrderProcess()
            If OrderSave() = False Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error: DrawOrder Save Failed !!!", True)
        End If
        ' Committing here writes every ForWrite change made by the grid handlers during the dialog
        ' session.
        TrnAct.Commit()
        DialogResult = DialogResult.OK
        Me.Close()
        ' The regen runs after the form closes so the display shows the new draw order.
        If OrdTog.Checked Then SupExtEditor.ActEdt.Regen()
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        ' Aborting throws away every property change made through TrnAct while the dialog was
        ' open.
        TrnAct.Abort()
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub ColMnu_Event(Sender As Object, e As System.EventArgs) Handles ColOff.Click, ColSta.CheckedChanged
        ' Characters 3 to 5 of the menu item name pick the column, so "ColSta" maps to "LaySta".
        ' Sender is typed Object, so Name and Checked are resolved late, at run time.
        Dim ClmInd As String = "Lay" & Sender.Name.Substring(3, 3)
        PrcGrd.Columns(ClmInd).Visible = Sender.Checked
        If Sender.Name = "ColSta" Then
            If ColSta.Checked Then
                ' StaScn makes the usage scan and row refresh run at most once per dialog.
                ' LayGrd_FillData may already have set it from the registry value.
                If Not StaScn Then
                    Dim Lyr As toolpac18.ObjectId = DatBas.LayerTableId
                    Dim LayTbl As toolpac18.LayerTable = Lyr.GetObject(toolpac18.OpenMode.ForRead, False)
                    ' GenerateUsageData computes the usage state of each layer record, which
                    ' RowUpdate then reads when its third argument is True.
                    LayTbl.GenerateUsageData()
                    For Each Row As DataGridViewRow In PrcGrd.Rows
                        Dim Rid As toolpac18.ObjectId = PrcGrd.Rows(Row.Index).Tag
                        Dim Ltr As toolpac18.LayerTableRecord = TrnAct.GetObject(Rid, toolpac18.OpenMode.ForRead)
                        RowUpdate(Row.Index, Ltr, True)
                    Next
                    StaScn = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' ClrGrd empties the grid before reloading. SrtAlp sorts the rows by name after all of them
    ''' are added.
    ''' </summary>
    Private Sub LayGrd_FillData(ClrGrd As Boolean, SrtAlp As Boolean)
        PrcGrd.SuspendLayout()
        If ClrGrd Then
            PrcGrd.Rows.Clear()
        End If

        Dim Lyr As toolpac18.ObjectId = DatBas.LayerTableId
        Using LayTbl As toolpac18.LayerTable = Lyr.GetObject(toolpac18.OpenMode.ForRead, False)
            'Stash
            Dim StaVal As String = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "LaySta", "")
            ' A stored value starting with "1" makes usage data get generated up front and sets
            ' StaScn, so ColMnu_Event later skips its own scan.
            If StaVal.StartsWith("1") Then
                LayTbl.GenerateUsageData()
                StaScn = True
            End If
            'Process 
            For Each Ent As toolpac18.ObjectId In LayTbl
                Dim Rd As toolpac18.LayerTableRecord = TrnAct.GetObject(Ent, toolpac18.OpenMode.ForRead)
                ' Rows.Add returns the new row's index. The ObjectId stored in its Tag is what
                ' every cell handler reads back to reopen the record.
                Dim RowInd As Integer = PrcGrd.Rows.Add
                PrcGrd.Rows(RowInd).Tag = Rd.ObjectId
                RowUpdate(RowInd, Rd, False)
            Next
        End Using
        ' Sorting happens once, after every row exists, inside the SuspendLayout/ResumeLayout pair
        ' so the grid is not redrawn for each row.
        If SrtAlp Then PrcGrd.Sort(PrcGrd.Columns("LayNam"), ListSortDirection.Ascending)
        PrcGrd.ResumeLayout()
        'Determine Current Layer
        CurLay.Text = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER"))
    End Sub
    Private Sub LayGrd_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles PrcGrd.CellBeginEdit
        ' The record is opened ForWrite for any column. Only a name edit on a dependent layer is
        ' cancelled, because such names cannot be changed.
        Dim Lid As toolpac18.ObjectId = PrcGrd.Rows(e.RowIndex).Tag
        Dim Ltr As toolpac18.LayerTableRecord = TrnAct.GetObject(Lid, toolpac18.OpenMode.ForWrite)
        If e.ColumnIndex = PrcGrd.Columns("LayNam").Index Then
            e.Cancel = Ltr.IsDependent
        End If
    End Sub
    Private Sub LayGrd_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.CellClick
        ' Clicks on the column header report RowIndex -1 and are ignored.
        If e.RowIndex > -1 Then
            Dim Lid As toolpac18.ObjectId = PrcGrd.Rows(e.RowIndex).Tag
            Dim Ltr As toolpac18.LayerTableRecord = TrnAct.GetObject(Lid, toolpac18.OpenMode.ForWrite)
            Select Case e.ColumnIndex
                Case PrcGrd.Columns("LayCol").Index, PrcGrd.Columns("LaySwt").Index  'Color Dialog
                    ' The grid is disabled while the modal color dialog is open, so clicks cannot
                    ' reach other cells. It is enabled again whatever the result.
                    PrcGrd.Enabled = False
                    Dim ColDlg As New Autodesk.AutoCAD.Windows.ColorDialog() : ColDlg.SetDialogTabs(Autodesk.AutoCAD.Windows.ColorDialog.ColorTabs.ACITab Or Autodesk.AutoCAD.Windows.ColorDialog.ColorTabs.TrueColorTab)
                    ColDlg.Color = Ltr.Color
                    If ColDlg.ShowDialog() = DialogResult.OK Then
                        Ltr.Color = ColDlg.Color
                    End If
                    PrcGrd.Enabled = True
                Case PrcGrd.Columns("LayOff").Index
                    Ltr.IsOff = Not Ltr.IsOff
                Case PrcGrd.Columns("LayFrz").Index 'Freeze Toggle
                    ' The current layer cannot be frozen, so the click does nothing on that row.
                    If Ltr.ObjectId <> DatBas.Clayer Then Ltr.IsFrozen = Not Ltr.IsFrozen
                Case PrcGrd.Columns("LayLok").Index 'Lock Toggle
                    Ltr.IsLocked = Not Ltr.IsLocked
                Case PrcGrd.Columns("LayLtp").Index
                    PrcGrd.Enabled = False
                    Dim LtpDlg As New Autodesk.AutoCAD.Windows.LinetypeDialog() : LtpDlg.Linetype = Ltr.LinetypeObjectId
                    If LtpDlg.ShowDialog() = DialogResult.OK Then
                        Ltr.LinetypeObjectId = LtpDlg.Linetype
                    End If
                    PrcGrd.Enabled = True
                Case PrcGrd.Columns("LayLwt").Index
                    PrcGrd.Enabled = False
                    Dim LwtDlg As New LineWeightDialog() : LwtDlg.IncludeByBlockByLayer = False : LwtDlg.LineWeight = Ltr.LineWeight
                    If LwtDlg.ShowDialog() = DialogResult.OK Then
                        Ltr.LineWeight = LwtDlg.LineWeight
                    End If
                    PrcGrd.Enabled = True
                Case PrcGrd.Columns("LayNvf").Index 'Extended
                    ' Toggles whether the layer starts frozen in newly created viewports.
                    Ltr.ViewportVisibilityDefault = Not Ltr.ViewportVisibilityDefault
                Case PrcGrd.Columns("LayPlt").Index 'Plot Toggle
                    ' The plot toggle is blocked for DEFPOINTS in either state.
                    If Ltr.Name.ToUpper <> "DEFPOINTS" Then Ltr.IsPlottable = Not Ltr.IsPlottable
                Case PrcGrd.Columns("LayPst").Index
                    ' The plot style dialog opens only when PstEna is set. Otherwise the click
                    ' just refreshes the row.
                    If PstEna Then
                        PrcGrd.Enabled = False
                        Dim PstDlg As New PlotStyleDialog() : PstDlg.IncludeByBlockByLayer = False : PstDlg.PlotStyle = Ltr.PlotStyleName
                        If PstDlg.ShowDialog() = DialogResult.OK Then
                            Ltr.PlotStyleName = PstDlg.PlotStyle
                        End If
                        PrcGrd.Enabled = True
                    End If
            End Select
            ' The row is redrawn from the record after every click, including clicks on columns
            ' that change nothing.
            RowUpdate(e.RowIndex, Ltr, False)
        End If
    End Sub
    Private Sub LayGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit
        Dim Lid As toolpac18.ObjectId = PrcGrd.Rows(e.RowIndex).Tag
        Dim Ltr As toolpac18.LayerTableRecord = TrnAct.GetObject(Lid, toolpac18.OpenMode.ForWrite)
        Select Case e.ColumnIndex
            Case PrcGrd.Columns("LayNam").Index
                Dim Str As String = Convert.ToString(PrcGrd.Item("LayNam", e.RowIndex).Value)
                ' The comparison ignores case, so a change such as "wall" to "WALL" is not applied
                ' as a rename.
                If Str.ToUpper <> Ltr.Name.ToUpper Then
                    ' CurrentLayers is checked with the upper-cased name for duplicates. On a
                    ' duplicate the cell goes back to the record's name.
                    If Not CurrentLayers.Contains(Str.ToUpper) Then
                        Try
                            ' ValidateSymbolName throws on an illegal name, and the catch puts the
                            ' old name back in the cell.
                            toolpac18.SymbolUtilityServices.ValidateSymbolName(Str, False)
                            Ltr.Name = Str
                        Catch ex As System.Exception
                            PrcGrd.Item("LayNam", e.RowIndex).Value = Ltr.Name
                            MsgBox("Invalid Layer Name", MsgBoxStyle.Exclamation, Me.Text)
                        End Try
                    Else
                        PrcGrd.Item("LayNam", e.RowIndex).Value = Ltr.Name
                        MsgBox("Layer Name Already Exists", MsgBoxStyle.Exclamation, Me.Text)
                    End If
                End If
                ' If the renamed layer is the current one, the CurLay label is read again from
                ' CLAYER so it shows the new name.
                If DatBas.Clayer = Lid Then
                    CurLay.Text = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER"))
                End If
            Case PrcGrd.Columns("LayTrn").Index
                ' The transparency is first reset to the value kept in the cell's Tag. Empty,
                ' non-numeric or out-of-range input then leaves that value in place.
                Ltr.Transparency = PrcGrd.Item("LayTrn", e.RowIndex).Tag
                Dim VStr As String = Convert.ToString(PrcGrd.Item("LayTrn", e.RowIndex).Value)  ' Get the value from the cell
                If SupExtStrings.IsValid(VStr) Then    ' Check value is not nothing or empty string
                    If IsNumeric(VStr) Then    ' Check to see if value is numeric
                        Dim TVal As Integer = CInt(VStr)
                        If TVal > -1 AndAlso TVal <= 90 Then    ' Check to see if value is between 0 and 90 in numeric form
                            ' The percentage is turned into an alpha byte. For example, 40 gives
                            ' 255*60 = 15300, and 15300\100 = 153. A value of 0 gives 255, fully
                            ' opaque, and 90 gives 25.
                            Dim tTrn As Byte = CByte(255 * (100 - TVal) \ 100)
                            Ltr.Transparency = New Transparency(tTrn)
                        End If
                    End If
                End If
            Case PrcGrd.Columns("LayDes").Index
                Ltr.Description = Convert.ToString(PrcGrd.Item("LayDes", e.RowIndex).Value)
        End Select
        RowUpdate(e.RowIndex, Ltr, False)
    End Sub
    ''' <summary>
    ''' Column sorting is off while OrdTog is checked, because then the row order is the draw order.
    ''' </summary>
    Private Sub LayGrd_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles PrcGrd.ColumnHeaderMouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Not OrdTog.Checked Then
                If PicLst.Contains(PrcGrd.Columns(e.ColumnIndex).Name) Then
                    ' A second click on the same sortable column reverses the rows instead of
                    ' sorting them again. A click on a different column sorts with RowComparer.
                    If SrtCol = PrcGrd.Columns(e.ColumnIndex).Name Then
                        SupExtDataGrid.Reverse(PrcGrd)
                    Else
                        PrcGrd.Sort(New RowComparer(e.ColumnIndex))
                    End If
                End If
                ' SrtCol is recorded on every left click, even for columns not in PicLst.
                SrtCol = PrcGrd.Columns(e.ColumnIndex).Name
            End If
        ElseIf e.Button = MouseButtons.Right Then
            ' The header cell's display location plus the click offset inside the cell places the
            ' column menu under the mouse.
            ColMnu.Show(PrcGrd, Point.Add(PrcGrd.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True).Location, e.Location))
        End If
    End Sub
    Private Sub LayGrd_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles PrcGrd.CellMouseClick
        If e.Button = MouseButtons.Right Then
            ' The layer menu is placed the same way, at the clicked cell's location plus the
            ' offset inside it.
            LayMnu.Show(PrcGrd, Point.Add(PrcGrd.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True).Location, e.Location))
        End If
    End Sub
    Private Sub LftPan_CheckedChanged(sender As Object, e As EventArgs) Handles LftPan.CheckedChanged
        ' The panel collapses whenever the box is cleared. The tree is built only after form
        ' setup, when IsInit is off, and only the first time the panel is opened.
        SplCon.Panel1Collapsed = Not LftPan.Checked
        If Not IsInit Then
            If LftPan.Checked Then
                If Not PanIni Then
                    LftPan_Initialize()
                End If
            End If
        End If
    End Sub
    Private Sub LftPan_Initialize()
        TreTop = TreVue.Nodes("TopNod")
        'Construct 
        FltTop = TreTop.Nodes.Add("FltTop", "Filters", "FltCol", "FltCol")
        FltTreeInit()
        FltTop.Expand()
        'Construct 
        StaTop = TreTop.Nodes.Add("StaTop", "States", "StaCol", "StaCol")
        StaTreeInit()
        StaTop.Expand()
        TreTop.Expand()
        ' Setting PanIni stops LftPan_CheckedChanged from building the tree a second time.
        PanIni = True
    End Sub
#End Region
End Class
