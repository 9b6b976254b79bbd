' Handles the events of a dialog that works with two AutoCAD drawing files and a result grid. On
' load it restores thirteen checkboxes from the registry under ObjKey, and on closing it writes
' them back using the same value names, so what is saved on close is what the next load reads. The
' user picks the two drawings through file dialogs. The category list filters the grid rows, and
' the toolbar passes the whole grid to copy, Excel, browser and Word helpers.
Imports System.IO
Partial Public Class DwgCompDetail
    Inherits System.Windows.Forms.Form

    Private Sub Cancel_Click(sender As Object, e As EventArgs) _
    Handles Cancel.Click
        ' Closing the form here still raises FormClosing, so checkbox settings are saved even on
        ' Cancel.
        Me.Close()
    End Sub
    Private Sub CatLst_SelectedIndexChanged(sender As Object, e As EventArgs) _
    Handles CatLst.SelectedIndexChanged
        Dim I As Integer
        Dim J As Integer
        ' An empty grid is skipped, so selecting the first category during load does no work
        ' before results exist.
        If ResGrd.RowCount > 0 Then
            Cursor = Cursors.WaitCursor
            Call DoEvents()
            ResGrd.SuspendLayout()
            ' Auto-sizing is turned off while row visibility changes, so the grid does not
            ' re-measure its columns after every row.
            For I = 0 To ResGrd.ColumnCount - 1
                ResGrd.Columns(I).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            Next I
            ProgressInit(ActEdt, "Processing: ", ResGrd.RowCount)
            For J = 0 To ResGrd.RowCount - 1
                ' "All" shows every row. Any other category keeps only rows whose first column
                ' matches it exactly, so choosing "Layers" hides a row whose first cell is
                ' "Blocks".
                If CatLst.Text = "All" Then
                    ResGrd.Rows(J).Visible = True
                Else
                    ResGrd.Rows(J).Visible = IIf(ResGrd.Item(0, J).Value = CatLst.Text,
                        True, False)
                End If
                ProgressBump(ActEdt)
            Next J
            ProgressStop(ActEdt)
            ' Auto-sizing is restored only after all rows are set, so widths are measured once
            ' from the rows now visible; the comment column fills the remaining width.
            ResGrd.Columns("CatCol").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            ResGrd.Columns("ItmCol").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            ResGrd.Columns("OldCol").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            ResGrd.Columns("NewCol").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            ResGrd.Columns("ComCol").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            ResGrd.ResumeLayout()
            Cursor = Cursors.Default
            ResGrd.Focus()
            Call DoEvents()
        End If
    End Sub
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) _
    Handles Me.FormClosing
        ' Each value name must match the one read in MainForm_Load, or the saved state is never
        ' restored.
        Call RegPutValue("ToolPac", ObjKey, "ChkAid", ChkAid.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ChkBlk", ChkBlk.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ChkDim", ChkDim.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ChkGrp", ChkGrp.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ChkLay", ChkLay.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ChkLyo", ChkLyo.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ChkLtp", ChkLtp.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ChkObj", ChkObj.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ChkPcf", ChkPcf.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ChkTxt", ChkTxt.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ChkUcs", ChkUcs.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ChkVar", ChkVar.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ChkVue", ChkVue.Checked)
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) _
    Handles MyBase.Load
        ' True is the default when no value is stored yet, so every checkbox starts checked on
        ' first use.
        ChkAid.Checked = RegGetValue("ToolPac", ObjKey, "ChkAid", True)
        ChkBlk.Checked = RegGetValue("ToolPac", ObjKey, "ChkBlk", True)
        ChkDim.Checked = RegGetValue("ToolPac", ObjKey, "ChkDim", True)
        ChkGrp.Checked = RegGetValue("ToolPac", ObjKey, "ChkGrp", True)
        ChkLay.Checked = RegGetValue("ToolPac", ObjKey, "ChkLay", True)
        ChkLyo.Checked = RegGetValue("ToolPac", ObjKey, "ChkLyo", True)
        ChkLtp.Checked = RegGetValue("ToolPac", ObjKey, "ChkLtp", True)
        ChkObj.Checked = RegGetValue("ToolPac", ObjKey, "ChkObj", True)
        ChkPcf.Checked = RegGetValue("ToolPac", ObjKey, "ChkPcf", True)
        ChkTxt.Checked = RegGetValue("ToolPac", ObjKey, "ChkTxt", True)
        ChkUcs.Checked = RegGetValue("ToolPac", ObjKey, "ChkUcs", True)
        ChkVar.Checked = RegGetValue("ToolPac", ObjKey, "ChkVar", True)
        ChkVue.Checked = RegGetValue("ToolPac", ObjKey, "ChkVue", True)
        ' This selects the first category entry, which raises CatLst_SelectedIndexChanged; the
        ' handler returns at once because the grid has no rows yet.
        CatLst.SelectedIndex = 0
        ' Fixed sample drawing paths are filled in only when a debugger is attached.
        If System.Diagnostics.Debugger.IsAttached() Then
            OldFil.Text = "E:\Drawing\Compare1.dwg"
            NewFil.Text = "E:\Drawing\Compare2.dwg"
        End If
    End Sub
    Private Sub OldSel_Click(sender As Object, e As EventArgs) _
    Handles OldSel.Click
        Using APP As New OpenFileDialog
            APP.Filter = "AutoCAD Drawing File (*.dwg)|*.dwg"
            APP.Title = "Select Drawing File"
            ' The dialog opens in the folder of the current path only when SupExtStrings.IsValid
            ' accepts the text; otherwise the dialog chooses its own starting folder.
            If SupExtStrings.IsValid(OldFil.Text) Then
                APP.InitialDirectory = Path.GetDirectoryName(OldFil.Text)
            End If
            ' The text box is left unchanged if the dialog is cancelled.
            If APP.ShowDialog() = Windows.Forms.DialogResult.OK Then
                OldFil.Text = APP.FileName
            End If
        End Using
    End Sub
    Private Sub NewSel_Click(sender As Object, e As EventArgs) _
    Handles NewSel.Click
        Using APP As New OpenFileDialog
            APP.Filter = "AutoCAD Drawing File (*.dwg)|*.dwg"
            APP.Title = "Select Drawing File"
            ' As for the old file, the dialog starts in the folder of the current new-file path
            ' when it is valid.
            If SupExtStrings.IsValid(NewFil.Text) Then
                APP.InitialDirectory = Path.GetDirectoryName(NewFil.Text)
            End If
            If APP.ShowDialog() = Windows.Forms.DialogResult.OK Then
                NewFil.Text = APP.FileName
            End If
        End Using
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) _
    Handles ShoHlp.Click
        Call ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) _
    Handles TbrCpy.Click
        ' Each toolbar handler passes the grid as a whole to a helper.
        SupExtDataGrid.Copy(ResGrd)
    End Sub
    Private Sub TbrExl_Click(sender As Object, e As EventArgs) _
    Handles TbrExl.Click
        Call SupExtDataGrid.SendToExcel(ResGrd, False)
    End Sub
    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) _
    Handles TbrPrt.Click
        Call SupExtDataGrid.SendToBrowser(ResGrd)
    End Sub
    Private Sub TbrTbl_Click(sender As Object, e As EventArgs)
        Call SendToTable(ResGrd)
    End Sub
    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) _
    Handles TbrWrd.Click
        Call SupExtDataGrid.SendToWord(ResGrd, False)
    End Sub
End Class
