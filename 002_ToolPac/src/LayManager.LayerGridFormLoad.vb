' Option Compare Text makes every = and Like string comparison in this file case-insensitive. The
' dialog lists the active drawing's layers in a grid and edits them through one transaction that
' is opened in MainForm_Load and held for the life of the form. Each row's Tag carries the layer's
' ObjectId, and every cell handler reopens the record through that transaction and then refreshes
' the row with RowUpdate. Accept commits the edits and Cancel aborts them, and FormClosing then
' disposes the transaction. Column layout and option checkboxes are read from the registry on load
' and written back only when the dialog ends with OK.
Option Compare Text
Imports System.Math
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports ToolPac.dte
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
Imports IntelliCAD.Interop
Imports IntelliCAD.Geometry
Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

#Region " Dialog Controls. "

#End Region

#Region " Dialog.  "

    ''' <summary>
    ''' Draw order is processed and saved only while ordering mode is on. A failed save is only
    ''' echoed to the command line, and the layer edits are still committed.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        '-Save DrawOrder.
        If OrdTog.Checked Then
            OrderProcess()
            If Not OrderSave() Then
                ActEdt.EchoString("DS> Error: DrawOrder Save Failed !!!", True)
            End If
        End If

        '-Clear Dialog Data.
        TrnAct.Commit()

        '-Dialog Ended
        DialogResult = System.Windows.Forms.DialogResult.OK
        ' Closing raises FormClosing, which disposes the transaction and, because DialogResult is
        ' already OK, saves the layout. The regen runs afterwards so the drawing redraws with the
        ' committed draw order.
        Close()

        '-Redraw Drawing
        If OrdTog.Checked Then ActEdt.Regen()

    End Sub

    ''' <summary>
    ''' Abort discards every layer change made through TrnAct since the form loaded.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        '-Clear Dialog Data.
        TrnAct.Abort()

        '-Dialog Ended.
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()

    End Sub

    ''' <summary>
    ''' Each menu item is named "Col" plus a three-letter key, and that key selects the grid column
    ''' "Lay" plus the same key. For example, ColFrz gives "Frz", which toggles the visibility of
    ''' LayFrz. Sender is used late-bound, so its Name and Checked properties are resolved at run
    ''' time.
    ''' </summary>
    Private Sub ColMnu_Event(Sender As Object, e As EventArgs) Handles ColSta.CheckedChanged, ColOff.Click, ColFrz.Click, ColLok.Click, ColSwt.Click, ColCol.Click, ColLtp.Click, ColLwt.Click, ColPst.Click, ColTrn.Click, ColNvf.Click, ColDes.Click, ColPlt.Click

        '-Display Column.
        PrcGrd.Columns("Lay" & Sender.Name.Substring(3, 3)).Visible = Sender.Checked

        '-State Column.
        If Sender.Name = "ColSta" Then
            ' Usage data is costly, so it is generated at most once per dialog. StaScn stays set
            ' after either this path or LayGrd_FillData has produced it.
            If ColSta.Checked Then
                If Not StaScn Then
                    '-Regen Usage.
                    CType(DatBas.LayerTableId.GetObject(OpenMode.ForRead, False), LayerTable).GenerateUsageData()
                    '-Fill in Usage Column.
                    For Each RowOne As DataGridViewRow In PrcGrd.Rows
                        ' Rows are refreshed with the usage flag True so the state column is
                        ' filled in from the newly generated data.
                        Dim LayRec As LayerTableRecord = TrnAct.GetObject(PrcGrd.Rows(RowOne.Index).Tag, OpenMode.ForRead)
                        RowUpdate(RowOne.Index, LayRec, True)
                    Next
                    StaScn = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' ClrGrd controls whether existing rows are removed before the layer table is appended.
    ''' Without it, calling this again would duplicate every layer row. SrtAlp applies an ascending
    ''' name sort afterwards.
    ''' </summary>
    Private Sub LayGrd_FillData(ClrGrd As Boolean, SrtAlp As Boolean)

        '-Suppend.
        PrcGrd.SuspendLayout()

        '-Erase Data.
        If ClrGrd Then
            ' A registry LaySta value that starts with "1" makes usage data be generated while the
            ' grid is filled. Setting StaScn then stops ColMnu_Event from doing it again.
            PrcGrd.Rows.Clear()
        End If

        '-Retrieve LayerTable Symbol Table (Layers).
        Using LayTab As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead, False)
            '-LaySta Default.
            '-Needed for Regen Usage.
            If CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "LaySta", "")).StartsWith("1") Then
                '-Regen Usage.
                LayTab.GenerateUsageData()
                StaScn = True
            End If
            '-Iterate Through Symbol Table (Current Layers).
            For Each SymIdd As ObjectId In LayTab
                '-Retrieve LayerTableRecord Symbol Table Record (Layer).
                Dim LayRec As LayerTableRecord = TrnAct.GetObject(SymIdd, OpenMode.ForRead)
                '-Add Row, Return Position.
                Dim RowIdx As Integer = PrcGrd.Rows.Add()
                '-Associate Row To Layer.
                PrcGrd.Rows(RowIdx).Tag = LayRec.ObjectId
                ' Storing the ObjectId in the row's Tag is what lets every later handler find the
                ' layer behind a row, even after sorting or filtering.
                RowUpdate(RowIdx, LayRec, False)
            Next
        End Using

        '-Sort.
        If SrtAlp Then
            '-Sort Specified.
            PrcGrd.Sort(PrcGrd.Columns("LayNam"), System.ComponentModel.ListSortDirection.Ascending)
        End If

        '-Display.
        PrcGrd.ResumeLayout()

        '-CurLay.
        CurLay.Text = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER")

    End Sub

#End Region

#Region " DataGrid, Popup Events. "

    ''' <summary>
    ''' Only the name cell can be cancelled here, and only when the layer is a dependent symbol. The
    ''' record is still opened ForWrite for every column.
    ''' </summary>
    Private Sub LayGrd_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles PrcGrd.CellBeginEdit

        '-Layer Name if a Dependent Symbol.
        Dim LayId As ObjectId = PrcGrd.Rows(e.RowIndex).Tag
        Dim LayRec As LayerTableRecord = TrnAct.GetObject(LayId, OpenMode.ForWrite)

        '-Canceled if dependent symbol.
        If e.ColumnIndex = PrcGrd.Columns("LayNam").Index Then
            e.Cancel = LayRec.IsDependent
        End If

    End Sub

    ''' <summary>
    ''' Header clicks arrive with RowIndex -1 and are ignored here, because ColumnHeaderMouseClick
    ''' handles them.
    ''' </summary>
    Private Sub LayGrd_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles PrcGrd.CellClick

        '-Exit Unless Row Selected.
        If e.RowIndex <= -1 Then Exit Sub

        '-Retrieve Layer.
        Dim LayId As ObjectId = PrcGrd.Rows(e.RowIndex).Tag
        ' The record is opened ForWrite because most branches toggle a property on it directly
        ' within the dialog's transaction.
        Dim LayRec As LayerTableRecord = TrnAct.GetObject(LayId, OpenMode.ForWrite)

        '-Which Cell
        Select Case e.ColumnIndex

            ' The color and swatch columns share one color dialog offering the standard and
            ' true-color tabs. The grid is disabled while the modal dialog is open and re-enabled
            ' afterwards.
            Case PrcGrd.Columns("LayCol").Index, PrcGrd.Columns("LaySwt").Index

                '-ColorDialog.
                PrcGrd.Enabled = False
                Dim ColDlg As New IntelliCAD.Windows.ColorDialog
                ColDlg.SetDialogTabs(IntelliCAD.Windows.ColorDialog.ColorTabs.StandardColorTab Or IntelliCAD.Windows.ColorDialog.ColorTabs.TrueColorTab)
                ColDlg.Color = LayRec.Color
                If ColDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    LayRec.Color = ColDlg.Color
                End If
                PrcGrd.Enabled = True

            ' Each click flips the layer's off state. RowUpdate at the end then repaints the cell.
            Case PrcGrd.Columns("LayOff").Index

                '-Off Toggle.
                LayRec.IsOff = Not LayRec.IsOff

            ' The layer whose id equals the database's current layer is never toggled, so a click
            ' on its frozen cell only refreshes the row.
            Case PrcGrd.Columns("LayFrz").Index

                '-Current Layer Cant Freeze.
                If LayRec.ObjectId <> DatBas.Clayer Then
                    '-Frozen State Toggle.
                    LayRec.IsFrozen = Not LayRec.IsFrozen
                End If

            Case PrcGrd.Columns("LayLok").Index

                '- IsLocked Toggle.
                LayRec.IsLocked = Not LayRec.IsLocked

            ' The linetype dialog is seeded with the layer's current linetype id, and the record
            ' is changed only when the dialog returns OK.
            Case PrcGrd.Columns("LayLtp").Index

                '-LinetypeDialog.
                PrcGrd.Enabled = False
                Dim LtpDlg As New IntelliCAD.Windows.LinetypeDialog

                '-Initial Selection.
                LtpDlg.Linetype = LayRec.LinetypeObjectId

                '-Result
                If LtpDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    LayRec.LinetypeObjectId = LtpDlg.Linetype
                End If
                PrcGrd.Enabled = True

            Case PrcGrd.Columns("LayLwt").Index

            ' Toggles whether the layer starts visible in newly created viewports.
            Case PrcGrd.Columns("LayNvf").Index

                '-NewVP Visibility Default.
                LayRec.ViewportVisibilityDefault = Not LayRec.ViewportVisibilityDefault

            ' A layer named DEFPOINTS, in any letter case, keeps its plot flag unchanged.
            Case PrcGrd.Columns("LayPlt").Index

                '- Plottable Return.
                If Not LayRec.Name.ToUpper = "DEFPOINTS" Then
                    '-Non Plottable Flag Toggle.
                    LayRec.IsPlottable = Not LayRec.IsPlottable
                End If

            Case PrcGrd.Columns("LayPst").Index

        End Select

        '-Update
        RowUpdate(e.RowIndex, LayRec, False)

    End Sub

    ''' <summary>
    ''' The edited cell's column decides which layer property is written back. Every path ends with
    ''' RowUpdate, so the row always shows the record's real values.
    ''' </summary>
    Private Sub LayGrd_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit

        '-Retrieve LayerTabeRecord object.
        Dim LayId As ObjectId = PrcGrd.Rows(e.RowIndex).Tag
        Dim LayRec As LayerTableRecord = TrnAct.GetObject(LayId, OpenMode.ForWrite)

        '-Which Cell
        Select Case e.ColumnIndex

            ' A rename that changes only letter case counts as unchanged, because both sides are
            ' upper-cased before comparing.
            Case PrcGrd.Columns("LayNam").Index

                '-Get New Name.
                Dim CurNam As String = Convert.ToString(PrcGrd("LayNam", e.RowIndex).Value)

                '-Check IfChanged.
                If Not CurNam.ToUpper = LayRec.Name.ToUpper Then
                    '-Check Name Availiability.
                    If CurrentLayers.Contains(CurNam.ToUpper) = False Then
                        '-Test, Assign new name.
                        Try
                            ' ValidateSymbolName throws on an illegal name, so the catch restores
                            ' the cell to the record's existing name and the record stays
                            ' untouched. A name found in CurrentLayers is rejected the same way.
                            SymbolUtilityServices.ValidateSymbolName(CurNam, False)
                            LayRec.Name = CurNam
                        Catch ex As System.Exception
                            PrcGrd("LayNam", e.RowIndex).Value = LayRec.Name
                            '-Invalid
                            MsgBox("Invalid Layer Name", MsgBoxStyle.Exclamation, Me.Text)
                        End Try
                    Else
                        PrcGrd("LayNam", e.RowIndex).Value = LayRec.Name
                        '-Layer Name already exist.
                        MsgBox("Layer Name Already Exists", MsgBoxStyle.Exclamation, Me.Text)
                    End If
                End If

                '-Update Name if CLayer.
                If DatBas.Clayer = LayId Then
                    ' The current-layer label is re-read from CLAYER so that renaming the current
                    ' layer shows up at once.
                    CurLay.Text = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER")
                End If

            ' The transparency kept in the cell's Tag is first written back as a fallback. Only
            ' text that parses as a whole number from 0 to 90 overrides it, as a percentage turned
            ' into an alpha byte. For example, 50 gives 255*50\100 = 127, 0 gives 255, which is
            ' fully opaque, and 90 gives 25.
            Case PrcGrd.Columns("LayTrn").Index

                '-Database Layer Transparency.
                LayRec.Transparency = PrcGrd("LayTrn", e.RowIndex).Tag

                '-VB Layer Transparency.
                Dim CurTrn As String = PrcGrd("LayTrn", e.RowIndex).Value

                '-Is Numeric.
                If IsValid(CurTrn) AndAlso IsNumeric(CurTrn) Then
                    '-No Alpha Character.
                    Dim NumByt As Integer = CInt(CurTrn)
                    '-Transparency Interactive Range.
                    If NumByt > -1 AndAlso NumByt <= 90 Then
                        '-Percent to ARGB.
                        Dim AlpByt As Byte = CByte(255 * (100 - NumByt) \ 100)
                        '-Value.
                        LayRec.Transparency = New Transparency(AlpByt)
                    End If
                End If

            ' Only the description cell is written here. Edits to any other column fall through to
            ' the refresh.
            Case PrcGrd.Columns("LayDes").Index

                '-Description (multi line).
                LayRec.Description = Convert.ToString(PrcGrd("LayDes", e.RowIndex).Value)

            Case Else

        End Select

        '-Update Data in Grid
        RowUpdate(e.RowIndex, LayRec, False)

    End Sub

    ''' <summary>
    ''' A left click sorts only while draw-order mode is off, because then the row order itself is
    ''' the draw order. Only columns named in PicLst are sorted. Clicking the column already
    ''' recorded in SrtCol reverses the current rows instead of sorting again, so repeated clicks
    ''' alternate between ascending and descending.
    ''' </summary>
    Private Sub LayGrd_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles PrcGrd.ColumnHeaderMouseClick

        '-Left Click.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            '-Drawing Order Without Manual Automatic Sorting.
            If Not OrdTog.Checked Then
                '-Manual Sort, Ascending Toggle.
                If PicLst.Contains(PrcGrd.Columns(e.ColumnIndex).Name) Then
                    '-Same Column Toggle.
                    If SrtCol = PrcGrd.Columns(e.ColumnIndex).Name Then
                        ' Reversal relies on the rows already being sorted by this column.
                        SupExtDataGrid.Reverse(PrcGrd)
                    Else
                        ' RowComparer sorts rows by the clicked column's index.
                        PrcGrd.Sort(New RowComparer(e.ColumnIndex))
                    End If
                End If
                '-Sorted Column.
                SrtCol = PrcGrd.Columns(e.ColumnIndex).Name
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            '-Right Click.
            ColMnu.Show(PrcGrd, Point.Add(PrcGrd.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True).Location, e.Location))
        End If

    End Sub

    ''' <summary>
    ''' The layer menu appears at the clicked cell's on-screen location plus the mouse offset inside
    ''' that cell.
    ''' </summary>
    Private Sub LayGrd_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles PrcGrd.CellMouseClick

        '-RightClick Popup
        If e.Button = Windows.Forms.MouseButtons.Right Then
            '-Popup.
            LayMnu.Show(PrcGrd, Point.Add(PrcGrd.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True).Location, e.Location))
        End If

    End Sub

#End Region

#Region " SplitContainer / Filters Events. "

    ''' <summary>
    ''' While IsInit is set during loading, tree building is left to MainForm_Load. PanIni ensures
    ''' the filter and state trees are built only the first time the panel opens.
    ''' </summary>
    Private Sub LftPan_CheckedChanged(sender As Object, e As EventArgs) Handles LftPan.CheckedChanged

        '-Display / Hide Left Panel.
        SplCon.Panel1Collapsed = Not LftPan.Checked

        '-Check FilterPanel Clicked, On Dialog Active.
        If Not IsInit AndAlso LftPan.Checked AndAlso Not PanIni Then
            '-Initialize.
            LftPan_Initialize()
        End If

    End Sub

    ''' <summary>
    ''' A Filters branch and a States branch are added under the existing TopNod node and filled by
    ''' FltTreeInit and StaTreeInit. PanIni is then set, so these nodes are never added twice.
    ''' </summary>
    Private Sub LftPan_Initialize()

        '-TreeView Top.
        TreTop = TreVue.Nodes("TopNod")

        '-TreeView Filter Top
        FltTop = TreTop.Nodes.Add("FltTop", "Filters", "FltCol", "FltCol")

        '-Initialize FilTre
        FltTreeInit()
        FltTop.Expand()

        '-TreeView States Top.
        StaTop = TreTop.Nodes.Add("StaTop", "States", "StaCol", "StaCol")

        '-Initialize StaTre
        StaTreeInit()
        StaTop.Expand()

        '-Dsiplay Nodes
        TreTop.Expand()

        '-TreeView Initialized.
        PanIni = True

    End Sub

    ''' <summary>
    ''' The transaction is disposed on every close, after Accept has committed or Cancel has
    ''' aborted. Layout and options are persisted only for an OK result.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        '-Clear SymbolTables.
        TrnAct.Dispose()

        '-Clear State Manager
        If Not StaMgr Is Nothing Then StaMgr.Dispose()

        '-Restore Window Layout
        If DialogResult = System.Windows.Forms.DialogResult.OK Then

            '-SplitCon Width.
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)

            '-Filter Click Through
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "FltClk", FltClk.Checked)

            '-Options.
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "LftPan", LftPan.Checked)
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ResOff", ResOff.Checked)
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "StaClk", StaClk.Checked)
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "StaMsk", StaMsk)

            '-Save DataGrid Column State.
            For Each ColOne As DataGridViewColumn In PrcGrd.Columns
                '-Column State Variable.
                Dim ColSta As String = ""
                ' Each column is stored as "visible¦width¦displayIndex". Visibility is written as
                ' 1 or 0, because CInt(True) is -1 and Abs turns it into 1. A visible column 120
                ' wide at position 3 gives "1¦120¦3".
                ColSta &= Abs(CInt(ColOne.Visible)) & "¦"
                ColSta &= ColOne.Width.ToString & "¦"
                ColSta &= ColOne.DisplayIndex.ToString
                '-Save
                SupExtRegistry.RegPutValue("ToolPac", ObjKey, ColOne.Name, ColSta)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Alt shortcuts call the toolbar handlers directly with Nothing arguments. SuppressKeyPress
    ''' stops the key from also reaching the focused control. Alt+Up and Alt+Down move the selected
    ''' rows only in draw-order mode.
    ''' </summary>
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        '-Alt Key Combination.
        If e.Alt Then
            '-Current Layer.
            If e.KeyCode = Keys.C Then
                e.SuppressKeyPress = True
                TbrCur_Click(Nothing, Nothing)
            ElseIf e.KeyCode = Keys.D Then
                e.SuppressKeyPress = True
                TbrDel_Click(Nothing, Nothing)
            ElseIf e.KeyCode = Keys.N Then
                e.SuppressKeyPress = True
                TbrNew_Click(Nothing, Nothing)
            ElseIf e.KeyCode = Keys.Up AndAlso OrdTog.Checked Then
                e.SuppressKeyPress = True
                SupExtDataGrid.MoveRowsUp(PrcGrd)
            ElseIf e.KeyCode = Keys.Down AndAlso OrdTog.Checked Then
                e.SuppressKeyPress = True
                SupExtDataGrid.MoveRowsDown(PrcGrd)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Registry values are applied before the transaction is opened. StaMsk falls back to 1535 when
    ''' nothing is stored.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '-SplitCon Width.
        SplCon.SplitterDistance = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)

        '-Filter Click Through.
        FltClk.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "FltClk", False)

        '-LftPan.
        LftPan.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "LftPan", False)
        ' ResOff defaults to checked, and StaClk defaults to unchecked.
        ResOff.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ResOff", True))
        StaClk.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "StaClk", False))
        StaMsk = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "StaMsk", 1535)

        '-Initialize the drawing database and symbol tables.
        DatBas = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' This transaction stays open until Accept or Cancel. Every GetObject call in the dialog
        ' goes through it, so all edits commit or roll back together.
        TrnAct = DatBas.TransactionManager.StartTransaction
        StaMgr = DatBas.LayerStateManager

        '-Fill Grid
        LayGrd_FillData(False, False)

        '-Cell Border.
        PrcGrd.CellBorderStyle = DataGridViewCellBorderStyle.None

        '-Color Column Not Sortable.
        PrcGrd.Columns("LaySwt").SortMode = DataGridViewColumnSortMode.NotSortable

        '-Save and load DataGrid Column State, Color Column Sort.
        For Each ColOne As DataGridViewColumn In PrcGrd.Columns
            '-Retrieve Column State. 
            Dim ColSta As String = SupExtRegistry.RegGetValue("ToolPac", ObjKey, ColOne.Name, "")
            ' Saved state is split on "¦". The "1" or "0" text converts implicitly to Visible True
            ' or False, and width and display index convert to integers.
            If IsValid(ColSta) Then
                Dim StaLst As New List(Of String)(ColSta.Split("¦"))
                ColOne.Visible = StaLst(0)
                ColOne.Width = StaLst(1)
                ColOne.DisplayIndex = StaLst(2)
            Else
                '-Allowed AutoSize Width.
                If Not WidLst.Contains(ColOne.Name) Then
                    ' Columns with no saved state that are not listed in WidLst auto-size to their
                    ' contents.
                    ColOne.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                End If
            End If
            '-Column Field.
            Dim ColNam As String = "Col" & ColOne.Name.Substring(3, 3)
            '-Set ColMnu CheckBox to Visible state.
            If Not ColNam = "ColNam" Then CallByName(ColMnu.Items(ColNam), "Checked", CallType.Set, ColOne.Visible)
        Next

        '-Enable Plot Style if the PStyle Variable is set to 0.
        If IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("PSTYLEMODE") = 0 Then
            '-Enable PStyle Column.
            PrcGrd.Columns("LayPst").ReadOnly = False
            '-Enable Plot Style Setting.
            SetPst.Enabled = True
            '-Set Cell StyleScope (Enable State Color).
            PstEna = True
        End If

        '-Sort.
        If OrderRestore() = False Then
            '-No DrawOrder.
            PrcGrd.Sort(PrcGrd.Columns("LayNam"), ComponentModel.ListSortDirection.Ascending)
        End If

        '-HideOrderButton.
        TbrRep.Visible = False

        '-HideStatusBar.
        LayFou.Visible = False

        '-Unselect Current Cell.
        PrcGrd.CurrentCell = Nothing

        '-Initialize TreeView if initially displayed.
        If LftPan.Checked Then
            '-Initialize.
            LftPan_Initialize()
        End If

        '-Complete Dialog Init.
        IsInit = False

    End Sub

    ''' <summary>
    ''' The ordering mode is applied only once the form is visible. KeyPreview is enabled here so
    ''' that MainForm_KeyDown receives shortcuts before the grid does.
    ''' </summary>
    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        '-Active Drawing Order.
        OrdTog_CheckedChanged(Nothing, Nothing)

        '-Enable Click Through Control.
        KeyPreview = True

        '-Force DataGrid Focus.
        PrcGrd.Focus()

    End Sub

    ''' <summary>
    ''' IsBusy stops re-entry while the filter pass runs. An empty filter shows every row. Otherwise
    ''' Like matches names case-insensitively with wildcards, so "A*" keeps "annotation" and hides
    ''' every other row.
    ''' </summary>
    Private Sub NamFlt_TextChanged(sender As Object, e As EventArgs) Handles NamFlt.TextChanged

        '-On Dialog Filling, Sorting Datasource.
        If IsBusy Then Exit Sub
        IsBusy = True

        '-Name Filter.
        For Each RowOne As DataGridViewRow In PrcGrd.Rows
            '-Filter Enabled.
            If NamFlt.Text.Length = 0 Then
                RowOne.Visible = True
            Else
                If RowOne.Cells("LayNam").Value Like NamFlt.Text Then
                    RowOne.Visible = True
                Else
                    RowOne.Visible = False
                End If
            End If
        Next

        '-Sorting off.
        IsBusy = False

    End Sub

#End Region

End Class
