' Handles the layer grid of the LayManager form: it fills PrcGrd with one row per layer, edits the
' layers in place and ends the dialog. Each row's Tag holds the layer's ObjectId. Click and edit
' handlers use that Tag to reopen the record for write through the shared TrnAct transaction,
' change it, then call RowUpdate to redraw the row. Accept commits TrnAct (after optional
' draw-order processing) and Cancel aborts it. FormClosing then disposes the transaction, database
' and state manager, and writes the panel and column settings to the registry only when the result
' is OK. Option Compare Text makes string comparisons in this file ignore case.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Windows

Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

    Public WithEvents Cancel As System.Windows.Forms.Button

    '******************************************************************************************************************************************
    '***                                                                                                                                    ***
    '***                                                            MODULE LEVEL VARIABLES                                                  ***
    '***                                                                                                                                    ***
    '******************************************************************************************************************************************

    Dim IsInit As Boolean

    ''' <summary>
    ''' Saved to the registry under "StaMsk" when the form closes with OK.
    ''' </summary>
    Dim StaMsk As Int32

    '******************************************************************************************************************************************
    '***                                                                                                                                    ***
    '***                                                         USER INTERFACE EVENT HANDLERS                                              ***
    '***                                                                                                                                    ***
    '******************************************************************************************************************************************

    '******************************************************************************************************************************************
    '***                                                            PRIMARY EVENT HANDLERS                                                  ***
    '******************************************************************************************************************************************

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Draw order is processed and saved before the commit so its changes go into the same
        ' transaction; a failed save is only echoed and the commit still runs.
        If OrdTog.Checked Then
            OrderProcess()
            If OrderSave() = False Then
                EchoString(ActEdt(), "DS> Error: DrawOrder Save Failed !!!", True)
            End If
        End If
        ' Every layer change made by the grid handlers becomes permanent only here; until then
        ' they live in the open TrnAct.
        TrnAct.Commit()
        DialogResult = DialogResult.OK
        Me.Close()

        ' The regen runs after the form closes and only in draw-order mode, so the drawing shows
        ' the new order.
        If OrdTog.Checked Then
            ActEdt.Regen()
        End If

    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Discards every change made in the dialog, because all edits went through TrnAct.
        TrnAct.Abort()
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    '******************************************************************************************************************************************
    '***                                                            COLUMN MENU EVENT HANDLERS                                              ***
    '******************************************************************************************************************************************

    Private Sub ColMnu_Event(ByVal Sender As Object, ByVal e As System.EventArgs)

        ' The column name comes from characters 3 to 5 of the menu item's name, e.g. "ColSta"
        ' gives "Sta" and so the column "LaySta".
        Dim StrCol1 As String = "Lay" & Sender.Name.Substring(3, 3)
        PrcGrd.Columns(StrCol1).Visible = Sender.Checked

        ' Usage data is generated the first time the status column is shown; StaScn keeps it from
        ' running again once it is set.
        If Sender.Name = "ColSta" Then
            If ColSta.Checked = True Then
                If StaScn = False Then
                    Dim LaytblObjId As ObjectId = DatBas.LayerTableId
                    Dim LaytblCol As LayerTable = LaytblObjId.GetObject(OpenMode.ForRead, False)
                    ' GenerateUsageData must run before the rows are refreshed so each record's
                    ' in-use state is current when RowUpdate reads it.
                    LaytblCol.GenerateUsageData()

                    For Each IdxDgv As DataGridViewRow In PrcGrd.Rows
                        Dim LayObjId As ObjectId = PrcGrd.Rows(IdxDgv.Index).Tag
                        Dim LayTblRec As LayerTableRecord = TrnAct.GetObject(LayObjId, OpenMode.ForRead)
                        RowUpdate(IdxDgv.Index, LayTblRec, True)
                    Next IdxDgv

                    StaScn = True
                End If
            End If
        End If

    End Sub

    '******************************************************************************************************************************************
    '***                                                            PRIMARY METHODS                                                         ***
    '******************************************************************************************************************************************


    Private Sub LayGrd_FillData(ByVal ClrGrd As Boolean, ByVal SrtAlp As Boolean)

        ' Layout is suspended while rows are added in bulk and resumed at the end.
        PrcGrd.SuspendLayout()

        ' When ClrGrd is False the existing rows stay and the table's layers are appended after
        ' them.
        If ClrGrd = True Then
            PrcGrd.Rows.Clear()
        End If

        Using LayTblCol As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead, False)


            ' The registry value for the "LaySta" column uses the "visible¦width¦index" format
            ' written in FormClosing, so a leading "1" means the status column was visible and
            ' usage data is needed now.
            If CType(RegGetValue("ToolPac", ObjKey, "LaySta", ""), String).StartsWith("1") = True Then
                LayTblCol.GenerateUsageData()
                StaScn = True
            End If

            ' The row Tag keeps the ObjectId, which is the only link every other handler uses to
            ' get back from a row to its layer record.
            For Each LayObjId As ObjectId In LayTblCol
                Dim LayTblRec As LayerTableRecord = TrnAct.GetObject(LayObjId, OpenMode.ForRead)
                Dim RowIdx As Int32 = PrcGrd.Rows.Add()
                PrcGrd.Rows(RowIdx).Tag = LayTblRec.ObjectId
                RowUpdate(RowIdx, LayTblRec, False)
            Next LayObjId
        End Using
        ' Without the alphabetic sort, rows stay in layer table order.
        If SrtAlp = True Then
            PrcGrd.Sort(PrcGrd.Columns("LayNam"), System.ComponentModel.ListSortDirection.Ascending)
        End If
        PrcGrd.ResumeLayout()
        ' The current-layer label is read from the CLAYER system variable after every fill.
        CurLay.Text = CStr(GetSystemVariable("CLAYER"))
    End Sub
    ''' <summary>
    ''' The record is opened for write on every cell edit start, but only the name column is
    ''' checked.
    ''' </summary>
    Private Sub LayGrd_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs)
        Dim LayObjId As ObjectId = PrcGrd.Rows(e.RowIndex).Tag
        Dim LayTblRec As LayerTableRecord = TrnAct.GetObject(LayObjId, OpenMode.ForWrite)
        ' Names of dependent layers cannot be edited, so the edit is cancelled before it begins.
        If e.ColumnIndex = PrcGrd.Columns("LayNam").Index Then
            e.Cancel = LayTblRec.IsDependent
        End If
    End Sub

    '******************************************************************************************************************************************************************************
    '***                                                                                                                                         ******************************
    '***                                                                LAYERGRID CELL CLICK PROCESSING                                          ******************************
    '***                                                                                                                                         ******************************
    '******************************************************************************************************************************************************************************


    Private Sub LayGrd_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

        ' A RowIndex of -1 is a header click and is ignored; header clicks go to
        ' ColumnHeaderMouseClick.
        If e.RowIndex > -1 Then
            Dim LayObjId As ObjectId = PrcGrd.Rows(e.RowIndex).Tag
            ' Opened for write so each toggle below changes the record directly within TrnAct.
            Dim LayTblRec As LayerTableRecord = TrnAct.GetObject(LayObjId, OpenMode.ForWrite)

            Select Case e.ColumnIndex

                Case PrcGrd.Columns("LayCol").Index, PrcGrd.Columns("LaySwt").Index

                    ' The grid is disabled while each modal dialog is open and re-enabled after it
                    ' closes, whether or not the user chose OK.
                    PrcGrd.Enabled = False
                    Dim LayColDlg As New ColorDialog
                    ' Only the ACI and True Color tabs are offered; both the color and the color
                    ' swatch columns open this dialog.
                    LayColDlg.SetDialogTabs(ColorDialog.ColorTabs.ACITab Or ColorDialog.ColorTabs.TrueColorTab)
                    LayColDlg.Color = LayTblRec.Color
                    If LayColDlg.ShowDialog = DialogResult.OK Then
                        LayTblRec.Color = LayColDlg.Color
                    End If
                    PrcGrd.Enabled = True
                    Exit Select

                Case PrcGrd.Columns("LayOff").Index

                    LayTblRec.IsOff = Not LayTblRec.IsOff
                    Exit Select

                Case PrcGrd.Columns("LayFrz").Index

                    ' The current layer is never frozen, so a click on its freeze cell changes
                    ' nothing.
                    If LayTblRec.ObjectId <> DatBas.Clayer Then
                        LayTblRec.IsFrozen = Not LayTblRec.IsFrozen
                    End If
                    Exit Select

                Case PrcGrd.Columns("LayLok").Index

                    LayTblRec.IsLocked = Not LayTblRec.IsLocked
                    Exit Select

                Case PrcGrd.Columns("LayLtp").Index

                    PrcGrd.Enabled = False
                    Dim LayLtpDlg As New LinetypeDialog
                    LayLtpDlg.Linetype = LayTblRec.LinetypeObjectId
                    If LayLtpDlg.ShowDialog = DialogResult.OK Then
                        LayTblRec.LinetypeObjectId = LayLtpDlg.Linetype
                    End If
                    PrcGrd.Enabled = True
                    Exit Select

                Case PrcGrd.Columns("LayLwt").Index

                    PrcGrd.Enabled = False
                    Dim LayLwtDlg As New LineWeightDialog
                    ' ByBlock and ByLayer are left out because the value is set on the layer
                    ' itself.
                    LayLwtDlg.IncludeByBlockByLayer = False
                    LayLwtDlg.LineWeight = LayTblRec.LineWeight
                    If LayLwtDlg.ShowDialog = DialogResult.OK Then
                        LayTblRec.LineWeight = LayLwtDlg.LineWeight
                    End If
                    PrcGrd.Enabled = True
                    Exit Select

                Case PrcGrd.Columns("LayNvf").Index

                    ' Toggles whether the layer starts frozen in new viewports.
                    LayTblRec.ViewportVisibilityDefault = Not LayTblRec.ViewportVisibilityDefault
                    Exit Select

                Case PrcGrd.Columns("LayPlt").Index

                    ' The DEFPOINTS layer's plot flag is never toggled.
                    If LayTblRec.Name.ToUpper <> "DEFPOINTS" Then
                        LayTblRec.IsPlottable = Not LayTblRec.IsPlottable
                    End If
                    Exit Select

                Case PrcGrd.Columns("LayPst").Index

                    ' The plot style dialog opens only when PstEna is True; otherwise the click
                    ' leaves the record unchanged.
                    If PstEna = True Then
                        PrcGrd.Enabled = False
                        Dim LayPstDlg As New PlotStyleDialog
                        LayPstDlg.IncludeByBlockByLayer = False
                        LayPstDlg.PlotStyle = LayTblRec.PlotStyleName
                        If LayPstDlg.ShowDialog = DialogResult.OK Then
                            LayTblRec.PlotStyleName = LayPstDlg.PlotStyle
                        End If
                        PrcGrd.Enabled = True
                    End If
                    Exit Select

            End Select

            ' The row is redrawn after every click on a data row, including clicks on columns not
            ' handled above.
            RowUpdate(e.RowIndex, LayTblRec, False)
        End If

    End Sub


    '******************************************************************************************************************************************************************************
    '***                                                                                                                                         ******************************
    '***                                                                LAYERGRID CELL END EDIT PROCESSING                                       ******************************
    '***                                                                                                                                         ******************************
    '******************************************************************************************************************************************************************************
    Private Sub LayGrd_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

        ' Assumes a valid data row, since an edit can only end on a cell that began editing.
        Dim LayObjId As ObjectId = PrcGrd.Rows(e.RowIndex).Tag
        Dim LayTblRec As LayerTableRecord = TrnAct.GetObject(LayObjId, OpenMode.ForWrite)


        Select Case e.ColumnIndex

            Case PrcGrd.Columns("LayNam").Index


                Dim LayNamStr As String = Convert.ToString(PrcGrd("LayNam", e.RowIndex).Value)   'Get Actual layer name

                ' The comparison ignores case, so a change such as "Wall" to "WALL" is skipped and
                ' the record keeps its old name.
                If LayNamStr.ToUpper <> LayTblRec.Name.ToUpper Then
                    ' Duplicates are found by looking up the upper-cased name in CurrentLayers; a
                    ' match puts the old name back into the cell.
                    If CurrentLayers.Contains(LayNamStr.ToUpper) = False Then
                        Try
                            ' ValidateSymbolName throws on a name that is not allowed, with False
                            ' disallowing the vertical bar. The catch puts the old name back into
                            ' the cell before the user is told.
                            SymbolUtilityServices.ValidateSymbolName(LayNamStr, False)
                            LayTblRec.Name = LayNamStr
                        Catch ex As Exception
                            PrcGrd("LayNam", e.RowIndex).Value = LayTblRec.Name
                            MsgBox("Invalid Layer Name", MsgBoxStyle.Exclamation, Me.Text)
                        End Try
                    Else
                        PrcGrd("LayNam", e.RowIndex).Value = LayTblRec.Name
                        MsgBox("Layer Name Already Exists", MsgBoxStyle.Exclamation, Me.Text)
                    End If
                End If

                'If layer is current update current layer label

                If DatBas.Clayer = LayObjId Then
                    ' After renaming the current layer, the label is refreshed from CLAYER so it
                    ' shows the new name.
                    CurLay.Text = CStr(GetSystemVariable("CLAYER"))
                End If

            Case PrcGrd.Columns("LayTrn").Index

                ' Update layer transparency if changed

                LayTblRec.Transparency = PrcGrd("LayTrn", e.RowIndex).Tag
                ' The record has just been reset to the value kept in the cell's Tag, so input
                ' that is not numeric or is outside 0 to 90 leaves that value. A valid percent
                ' becomes an alpha byte by 255*(100-n)\100: 50 gives 12750\100 = 127, 90 gives 25
                ' and 0 gives 255 (opaque). Decimal input is rounded by CInt first.
                Dim InpTrn As String = PrcGrd("LayTrn", e.RowIndex).Value
                If IsValid(InpTrn) = True Then
                    If IsNumeric(InpTrn) Then
                        Dim DecTrn As Integer = CInt(InpTrn)
                        If DecTrn > -1 AndAlso DecTrn <= 90 Then
                            Dim ByeTrn As Byte = CByte(255 * (100 - DecTrn) \ 100)
                            LayTblRec.Transparency = New Transparency(ByeTrn)
                        End If
                    End If
                End If

            ' The description is written as entered, with no check.
            Case PrcGrd.Columns("LayDes").Index

                ' Update layer description if changed

                LayTblRec.Description = Convert.ToString(PrcGrd("LayDes", e.RowIndex).Value)


        End Select

        ' The row is refreshed from the record so that rejected or corrected input is shown again
        ' from its stored value.
        RowUpdate(e.RowIndex, LayTblRec, False)

    End Sub


    '******************************************************************************************************
    '***                                                                                                ***
    '***                HANDLE DATA GRID COLUMN CLICK EVENT AFS ALPHABETICAL SORTS                      ***
    '***                                                                                                ***
    '******************************************************************************************************

    Private Sub LayGrd_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)

        ' A left click sorts and a right click opens the column visibility menu.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then

            ' Sorting is blocked in draw-order mode, where the row order is the draw order being
            ' edited.
            If OrdTog.Checked = False Then
                ' Only columns listed in PicLst sort; a second click on the column that was sorted
                ' last reverses the rows instead of sorting again.
                If PicLst.Contains(PrcGrd.Columns(e.ColumnIndex).Name) = True Then

                    If SrtCol = PrcGrd.Columns(e.ColumnIndex).Name Then
                        Reverse(PrcGrd)
                    Else
                        PrcGrd.Sort(New RowComparer(e.ColumnIndex))
                    End If

                End If

                ' SrtCol is set even for columns that cannot sort, so the next click on a sortable
                ' column always sorts fresh rather than reversing.
                SrtCol = PrcGrd.Columns(e.ColumnIndex).Name
            End If

        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            ' e.Location is relative to the clicked cell, so the menu sits at the cell's corner
            ' plus that offset, e.g. a header at (200,0) clicked at (15,8) opens the menu at
            ' (215,8).
            Dim LocCol As Point = PrcGrd.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True).Location
            Dim OfsCol As Size = e.Location
            Dim MnuPos As Point = Point.Add(LocCol, OfsCol)
            ColMnu.Show(PrcGrd, MnuPos)
        End If


    End Sub


    '******************************************************************************************************
    '***                                                                                                ***
    '***                HANDLE DATA GRID CELL MOUSE CLICK RESPONSE FOR CONTEXT MENU                     ***
    '***                                                                                                ***
    '******************************************************************************************************

    Private Sub LayGrd_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The layer context menu is placed the same way, at the cell's corner plus the click
            ' offset within the cell.
            Dim LocCel As Point = PrcGrd.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True).Location
            Dim OfsCel As Size = e.Location
            Dim MnuPos As Point = Point.Add(LocCel, OfsCel)
            LayMnu.Show(PrcGrd, MnuPos)
        End If

    End Sub


    Private Sub LftPan_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Unchecking collapses the left panel; checking shows it and builds the tree the first
        ' time.
        SplCon.Panel1Collapsed = Not LftPan.Checked
        If IsInit = False AndAlso LftPan.Checked Then
            ' PanIni makes the tree build run once, however often the panel is toggled.
            If PanIni = False Then
                Call LftPan_Initialize()
            End If
        End If
    End Sub

    Private Sub LftPan_Initialize()

        ' The Filters and States nodes are added under TopNod before their init routines run,
        ' since those routines fill them.
        TreTop = TreVue.Nodes.Item("TopNod")
        FltTop = TreTop.Nodes.Add("FltTop", "Filters", "FltCol", "FltCol")
        FltTreeInit()
        FltTop.Expand()

        StaTop = TreTop.Nodes.Add("StaTop", "States", "StaCol", "StaCol")
        StaTreeInit()
        StaTop.Expand()

        TreTop.Expand()
        PanIni = True

    End Sub

    '******************************************************************************************************************************************
    '***                                                                                                                                    ***
    '***                                             EVENT HANDLERS FOR USER INTERFACE CONTROLS INHERITED                                   ***
    '***                                                                                                                                    ***
    '******************************************************************************************************************************************

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Runs on every close. Accept has already committed and Cancel has already aborted, while
        ' a close by any other path disposes the transaction uncommitted, which discards its
        ' changes.
        TrnAct.Dispose()
        DatBas.Dispose()
        If Not StaMgr Is Nothing Then
            StaMgr.Dispose()
        End If

        ' Layout and visibility settings are saved only when the dialog was accepted.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then

            'Save visibility
            RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
            RegPutValue("ToolPac", ObjKey, "FltClk", FltClk.Checked)
            RegPutValue("ToolPac", ObjKey, "LftPan", LftPan.Checked)
            RegPutValue("ToolPac", ObjKey, "ResOff", ResOff.Checked)
            RegPutValue("ToolPac", ObjKey, "StaClk", StaClk.Checked)
            RegPutValue("ToolPac", ObjKey, "StaMsk", StaMsk)

            'Save column format
            For Each Col As DataGridViewColumn In PrcGrd.Columns
                ' Each column is saved as "visible¦width¦displayIndex". CInt(True) is -1, so
                ' Math.Abs turns it into 1, e.g. a visible column 120 wide at position 3 gives
                ' "1¦120¦3", which FillData tests with StartsWith("1").
                Dim Hdr As String = ""
                Hdr &= Math.Abs(CInt(Col.Visible)) & "¦"
                Hdr &= Col.Width.ToString & "¦"
                Hdr &= Col.DisplayIndex.ToString
                RegPutValue("ToolPac", ObjKey, Col.Name, Hdr)
            Next Col

        End If

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Alt+C, Alt+D and Alt+N call the toolbar handlers with no sender, and SuppressKeyPress
        ' keeps the key from reaching the focused control. Alt+Up and Alt+Down move rows only in
        ' draw-order mode and otherwise pass through.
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
                If OrdTog.Checked = True Then
                    e.SuppressKeyPress = True
                    MoveRowsUp(PrcGrd)
                End If
            ElseIf e.KeyCode = Keys.Down Then
                If OrdTog.Checked = True Then
                    e.SuppressKeyPress = True
                    MoveRowsDown(PrcGrd)
                End If

            End If
        End If

    End Sub

End Class
