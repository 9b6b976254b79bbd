' Runs the layer grid of the LayManager dialog, where each row stands for one layer. Each row's
' Tag holds the layer's ObjectId, and every handler reopens that record through the shared
' transaction TrnAct, changes it, then calls RowUpdate to redraw the row. Accept commits TrnAct
' and Cancel aborts it; the FormClosing handler then disposes it and, only after OK, writes panel
' and column layout to the registry. Option Compare Text makes string comparisons with = and <>
' case-insensitive.
Option Compare Text

Imports Teigha.Runtime
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.EditorInput
Imports Bricscad.ApplicationServices
Imports Bricscad.Windows
Imports System.ComponentModel
Imports ToolPac.Maths
Imports ToolPac.Planar
Imports ToolPac.Electrical
Imports ToolPac.Mechanical
Imports ToolPac.Blocks
Imports ToolPac.Conversion
Imports ToolPac.TableFunctions
Imports ToolPac.Html
Imports System.Security
Imports System.Math
Imports Microsoft.VisualBasic.FileIO

Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draw order is processed and saved before Commit so that it goes into the same transaction.
    ''' Commit must come before Close, because FormClosing disposes TrnAct.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click
        ' Draw order is processed and saved only while the order toggle is on.
        If OrdTog.Checked = True Then
            OrderProcess()
            ' A failed save is only echoed to the command line; the commit below still goes ahead.
            If OrderSave() = False Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error: DrawOrder Save Failed !!!", True)
        End If
        TrnAct.Commit()
        DialogResult = DialogResult.OK
        Close()
        ' Runs after Close so the drawing is regenerated to show the new draw order.
        If OrdTog.Checked = True Then SupExtEditor.ActEdt.Regen()
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click
        ' Discards every layer change made through TrnAct while the dialog was open.
        TrnAct.Abort()
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' One handler serves the whole column menu: each item named "Col" plus three letters maps to
    ''' the grid column "Lay" plus the same letters.
    ''' </summary>
    Private Sub ColMnu_Event(ByVal Sender As Object, _
                             ByVal e As System.EventArgs) Handles ColSta.CheckedChanged, _
                                                                  ColOff.Click, _
                                                                  ColFrz.Click, _
                                                                  ColLok.Click, _
                                                                  ColSwt.Click, _
                                                                  ColCol.Click, _
                                                                  ColLtp.Click, _
                                                                  ColLwt.Click, _
                                                                  ColPst.Click, _
                                                                  ColTrn.Click, _
                                                                  ColNvf.Click, _
                                                                  ColDes.Click, _
                                                                  ColPlt.Click
        Dim TmpStr As String
        Dim LayDtb As LayerTable
        Dim NdButId As ObjectId
        Dim LyrAct As LayerTableRecord
        Dim TmpR As DataGridViewRow

        ' For example, "ColFrz" gives Substring(3, 3) = "Frz", so the column is "LayFrz"; Sender
        ' is late-bound, so a sender without Name or Checked fails at run time.
        TmpStr = "Lay" & Sender.Name.Substring(3, 3)
        PrcGrd.Columns(TmpStr).Visible = Sender.Checked
        ' Layer usage data is generated at most once, the first time the status column is shown;
        ' StaScn stops a repeat.
        If Sender.Name = "ColSta" AndAlso _
            ColSta.Checked = True AndAlso _
            StaScn = False Then
            NdButId = DatBas.LayerTableId
            LayDtb = NdButId.GetObject(OpenMode.ForRead, False)
            ' Fills in usage information for the layer records so RowUpdate can show each layer's
            ' status.
            LayDtb.GenerateUsageData()
            For Each TmpR In PrcGrd.Rows
                NdButId = PrcGrd.Rows.Item(TmpR.Index).Tag
                LyrAct = TrnAct.GetObject(NdButId, OpenMode.ForRead)
                ' This is the only shown caller that passes True, right after usage data was
                ' generated.
                Call RowUpdate(TmpR.Index, LyrAct, True)
            Next TmpR
            StaScn = True
        End If
    End Sub

    ''' <summary>
    ''' ClrGrd empties the grid before refilling it; SrtAlp sorts the rows by layer name afterwards.
    ''' </summary>
    Private Sub LayGrd_FillData(ByVal ClrGrd As Boolean, ByVal SrtAlp As Boolean)

        Dim NdButId As ObjectId
        Dim LyrAct As LayerTableRecord
        Dim NewRow As Integer
        Dim LaySta As String

        PrcGrd.SuspendLayout()
        If ClrGrd = True Then PrcGrd.Rows.Clear()

        Using LayDtb As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead, False)
            ' If the saved LaySta setting starts with "1", usage data is generated up front, and
            ' StaScn is set so that showing the status column later skips a second scan.
            LaySta = RegGetValue("ToolPac", ObjKey, "LaySta", "")
            If LaySta.StartsWith("1") Then
                LayDtb.GenerateUsageData()
                StaScn = True
            End If

            For Each NdButId In LayDtb
                LyrAct = TrnAct.GetObject(NdButId, OpenMode.ForRead)
                NewRow = PrcGrd.Rows.Add
                ' The ObjectId stored here is what every other handler reads back to reopen the
                ' layer record.
                PrcGrd.Rows.Item(NewRow).Tag = LyrAct.ObjectId
                Call RowUpdate(NewRow, LyrAct, False)
            Next NdButId

        End Using

        If SrtAlp = True Then PrcGrd.Sort(PrcGrd.Columns("LayNam"), ListSortDirection.Ascending)

        PrcGrd.ResumeLayout()
        ' Shows the current layer's name from the CLAYER system variable.
        CurLay.Text = Application.GetSystemVariable("CLAYER")

    End Sub

    ''' <summary>
    ''' Opens the record for write whenever any cell edit starts. Renaming is cancelled for layers
    ''' that depend on an external reference.
    ''' </summary>
    Private Sub LayGrd_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles PrcGrd.CellBeginEdit
        Dim NdButId As ObjectId
        Dim LyrAct As LayerTableRecord

        NdButId = PrcGrd.Rows.Item(e.RowIndex).tag
        LyrAct = TrnAct.GetObject(NdButId, OpenMode.ForWrite)
        If e.ColumnIndex = PrcGrd.Columns("LayNam").Index Then e.Cancel = LyrAct.IsDependent

    End Sub

    Private Sub LayGrd_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles PrcGrd.CellClick
        Dim NdButId As ObjectId
        Dim LyrAct As LayerTableRecord
        Dim ColDlg As ColorDialog
        Dim LinDlg As LinetypeDialog

        ' Header clicks arrive with RowIndex -1 and are ignored.
        If e.RowIndex > -1 Then

            NdButId = PrcGrd.Rows.Item(e.RowIndex).tag
            LyrAct = TrnAct.GetObject(NdButId, OpenMode.ForWrite)

            Select Case e.ColumnIndex
                Case PrcGrd.Columns("LayCol").Index, PrcGrd.Columns("LaySwt").Index
                    ' The grid is disabled while the modal dialog is open so further clicks cannot
                    ' reach other rows.
                    PrcGrd.Enabled = False
                    ColDlg = New Bricscad.Windows.ColorDialog
                    ColDlg.SetDialogTabs(ColorDialog.ColorTabs.ACITab Or ColorDialog.ColorTabs.TrueColorTab)
                    ColDlg.Color = LyrAct.Color
                    If ColDlg.ShowDialog = DialogResult.OK Then LyrAct.Color = ColDlg.Color
                    PrcGrd.Enabled = True
                Case PrcGrd.Columns("LayOff").Index
                    LyrAct.IsOff = Not LyrAct.IsOff
                Case PrcGrd.Columns("LayFrz").Index
                    ' The current layer cannot be frozen, so the toggle is skipped on the CLAYER
                    ' row.
                    If LyrAct.ObjectId = DatBas.Clayer = False Then LyrAct.IsFrozen = Not LyrAct.IsFrozen
                Case PrcGrd.Columns("LayLok").Index
                    LyrAct.IsLocked = Not LyrAct.IsLocked
                Case PrcGrd.Columns("LayLtp").Index
                    PrcGrd.Enabled = False
                    LinDlg = New Bricscad.Windows.LinetypeDialog
                    LinDlg.Linetype = LyrAct.LinetypeObjectId
                    If LinDlg.ShowDialog = DialogResult.OK Then LyrAct.LinetypeObjectId = LinDlg.LineType
                    PrcGrd.Enabled = True
                Case PrcGrd.Columns("LayLwt").Index

                Case PrcGrd.Columns("LayNvf").Index
                    LyrAct.ViewportVisibilityDefault = Not LyrAct.ViewportVisibilityDefault
                Case PrcGrd.Columns("LayPlt").Index
                    ' The DEFPOINTS layer's plot flag is never toggled.
                    If LyrAct.Name.ToUpper = "DEFPOINTS" = False Then LyrAct.IsPlottable = Not LyrAct.IsPlottable
                Case PrcGrd.Columns("LayPst").Index

            End Select
            ' The row is redrawn after every click, including columns that change nothing.
            Call RowUpdate(e.RowIndex, LyrAct, False)
        End If

    End Sub

    Private Sub LayGrd_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit

        Dim NdButId As ObjectId
        Dim LyrAct As LayerTableRecord
        Dim TmpStr As String
        Dim TmpErr As System.Exception
        Dim TmpTrn As String
        Dim TmpInt As Integer
        Dim TmpByt As Byte

        NdButId = PrcGrd.Rows.Item(e.RowIndex).tag
        LyrAct = TrnAct.GetObject(NdButId, OpenMode.ForWrite)

        Select Case e.ColumnIndex
            Case PrcGrd.Columns("LayNam").Index
                TmpStr = System.Convert.ToString(PrcGrd.Item("LayNam", e.RowIndex).Value)
                ' Upper-casing both names means a change of case alone does not count as a rename.
                If TmpStr.ToUpper <> LyrAct.Name.ToUpper Then 'Value changed
                    'Check if new name already exists
                    If CurrentLayers.Contains(TmpStr.ToUpper) = False Then 'The name is not a duplicate
                        Try
                            ' Throws on an illegal name; the catch puts the old name back in the
                            ' cell and warns.
                            SymbolUtilityServices.ValidateSymbolName(TmpStr, False)
                            LyrAct.Name = TmpStr
                        Catch TmpErr
                            PrcGrd.Item("LayNam", e.RowIndex).Value = LyrAct.Name
                            MsgBox("Invalid Layer Name", MsgBoxStyle.Exclamation, Me.Text)
                        End Try
                    Else
                        PrcGrd.Item("LayNam", e.RowIndex).Value = LyrAct.Name
                        MsgBox("Layer Name Already Exists", MsgBoxStyle.Exclamation, Me.Text)
                    End If
                End If 'Name changed
                ' Refreshes the current-layer label when the renamed layer is the current one.
                If DatBas.Clayer = NdButId Then CurLay.Text = CStr(Application.GetSystemVariable("CLAYER"))
            Case PrcGrd.Columns("LayTrn").Index
                ' Restores the transparency held in the cell's Tag first, so input that fails the
                ' checks below leaves that value in place.
                LyrAct.Transparency = PrcGrd.Item("LayTrn", e.RowIndex).Tag
                TmpTrn = System.Convert.ToString(PrcGrd.Item("LayTrn", e.RowIndex).Value)
                If SupExtStrings.IsValid(TmpTrn) = True Then
                    If IsNumeric(TmpTrn) = True Then
                        TmpInt = CInt(TmpTrn)
                        ' Accepts percentages 0 to 90 only. For example, 50 gives 255 * 50 \ 100 =
                        ' 127, 0 gives 255 (opaque) and 90 gives 25.
                        If TmpInt > -1 AndAlso TmpInt <= 90 Then
                            TmpByt = CByte(255 * (100 - TmpInt) \ 100)
                            LyrAct.Transparency() = New Transparency(TmpByt)
                        End If
                    End If
                End If
            Case PrcGrd.Columns("LayDes").Index
                LyrAct.Description = System.Convert.ToString(PrcGrd.Item("LayDes", e.RowIndex).Value)
        End Select

        ' Redrawing from the record replaces any rejected text in the edited cell.
        Call RowUpdate(e.RowIndex, LyrAct, False)

    End Sub

    Private Sub LayGrd_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles PrcGrd.ColumnHeaderMouseClick
        If e.Button = MouseButtons.Left = True Then
            ' Header sorting is disabled in draw-order mode, where row order is changed with
            ' Alt+Up and Alt+Down.
            If OrdTog.Checked = False Then
                If PicLst.Contains(PrcGrd.Columns(e.ColumnIndex).Name) = True Then
                    ' Clicking the column already sorted reverses the rows instead of sorting them
                    ' again.
                    If SrtCol = PrcGrd.Columns(e.ColumnIndex).Name = True Then
                        SupExtDataGrid.Reverse(PrcGrd)
                    Else
                        PrcGrd.Sort(New RowComparer(e.ColumnIndex))
                    End If
                End If
                ' SrtCol is updated even for columns outside PicLst, so a later click on a PicLst
                ' column always sorts it anew.
                SrtCol = PrcGrd.Columns(e.ColumnIndex).Name
            End If
        ElseIf e.Button = MouseButtons.Right = True Then
            ' The menu opens at the pointer: the header cell's screen location plus the mouse
            ' offset inside that cell.
            ColMnu.Show(PrcGrd, PrcGrd.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True).Location + e.Location)
        End If
    End Sub

    Private Sub LayGrd_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles PrcGrd.CellMouseClick
        ' Right-clicking a cell opens the layer menu at the pointer.
        If e.Button = MouseButtons.Right Then LayMnu.Show(PrcGrd, PrcGrd.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True).Location + e.Location)
    End Sub

    Private Sub LftPan_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LftPan.CheckedChanged
        SplCon.Panel1Collapsed = Not LftPan.Checked
        ' The filter and state tree is built lazily, the first time the left panel is shown after
        ' initialisation; PanIni stops a second build.
        If IsInit = False AndAlso LftPan.Checked = True Then
            If PanIni = False Then Call LftPan_Initialize()
        End If
    End Sub

    Private Sub LftPan_Initialize()
        ' Adds the "Filters" and "States" branches under the existing "TopNod" node, each with its
        ' own image key, and fills them.
        TreTop = TreVue.Nodes("TopNod")
        FltTop = TreTop.Nodes.Add("FltTop", "Filters", "FltCol", "FltCol")
        Call FltTreeInit()
        FltTop.Expand()
        StaTop = TreTop.Nodes.Add("StaTop", "States", "StaCol", "StaCol")
        Call StaTreeInit()
        StaTop.Expand()
        TreTop.Expand()
        PanIni = True
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        ' Accept commits and Cancel aborts before Close, so by this point TrnAct has been
        ' committed or aborted whenever the dialog closed through either button.
        TrnAct.Dispose()
        DatBas = Nothing
        If StaMgr Is Nothing = False Then StaMgr.Dispose()

        ' Layout settings are stored only when the dialog closed with OK.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
            RegPutValue("ToolPac", ObjKey, "FltClk", FltClk.Checked)
            RegPutValue("ToolPac", ObjKey, "LftPan", LftPan.Checked)
            RegPutValue("ToolPac", ObjKey, "ResOff", ResOff.Checked)
            RegPutValue("ToolPac", ObjKey, "StaClk", StaClk.Checked)
            RegPutValue("ToolPac", ObjKey, "StaMsk", StaMsk)

            For Each TmpCol As DataGridViewColumn In PrcGrd.Columns
                Dim TmpStr As String
                TmpStr = ""
                ' Each column is stored as "visible¦width¦display index"; CInt(True) is -1, so Abs
                ' gives 1. For example, a visible column 120 wide at position 3 is saved as
                ' "1¦120¦3".
                TmpStr += CStr(Abs(CInt(TmpCol.Visible))) + "¦"
                TmpStr += TmpCol.Width.ToString + "¦"
                TmpStr += TmpCol.DisplayIndex.ToString
                RegPutValue("ToolPac", ObjKey, TmpCol.Name, TmpStr)
            Next
        End If

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As System.Object, _
                                 ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Alt+C, Alt+D and Alt+N reuse the toolbar handlers for current, delete and new, passing
        ' Nothing as the event arguments.
        If e.Alt = True Then
            If e.KeyCode = Keys.C Then
                e.SuppressKeyPress = True
                TbrCur_Click(Nothing, Nothing)
            ElseIf e.KeyCode = Keys.D Then
                e.SuppressKeyPress = True
                TbrDel_Click(Nothing, Nothing)
            ElseIf e.KeyCode = Keys.N Then
                e.SuppressKeyPress = True
                TbrNew_Click(Nothing, Nothing)
            ElseIf e.KeyCode = Keys.Up Then
                ' Alt+Up and Alt+Down move the selected rows only in draw-order mode; otherwise
                ' the key is not suppressed and passes on to the controls.
                If OrdTog.Checked = True Then
                    e.SuppressKeyPress = True
                    SupExtDataGrid.MoveRowsUp(PrcGrd)
                End If
            ElseIf e.KeyCode = Keys.Down Then
                If OrdTog.Checked = True Then
                    e.SuppressKeyPress = True
                    SupExtDataGrid.MoveRowsDown(PrcGrd)
                End If
            End If
        End If
    End Sub

End Class 'LayManager
