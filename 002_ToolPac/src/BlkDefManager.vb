' Shows the block definitions of the active drawing in a grid and lets the user edit them. Each
' row can be renamed, re-based, given new units and flags, cleaned, copied, deleted, exported or
' described. Load opens one transaction and keeps it open for the form's whole life. Every handler
' opens block table records through that transaction, so edits stay pending until Accept commits
' them or Cancel aborts them. Each row's Tag holds the block's ObjectId, which links the grid to
' the database. IsInit stops the row preview from running while ShowList rebuilds the grid.
Option Explicit On
Option Infer Off

Imports System.IO
Imports System.Text
Imports ToolPac.SupExtEditor
Imports ToolPac.SupExtDateTime
Imports ToolPac.SupExtDataGrid
Imports ToolPac.SupExtRegistry
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports IntelliCAD.ApplicationServices
Imports System.Windows.Forms

Public Class BlkDefManager
    Private BlkLst As New List(Of String)
    Private DatBas As Database = Nothing
    ''' <summary>
    ''' Shared by every handler. Load starts it, Accept or Cancel ends it, and FormClosing disposes
    ''' it.
    ''' </summary>
    Private TrnAct As Transaction = Nothing
    ''' <summary>
    ''' Starts True, so RowEnter events raised while Load fills the grid are ignored. Load clears it
    ''' after the first ShowList, and later rebuilds set it again around their ShowList call.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Used both as the registry subkey under "ToolPac" and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "BlkDefMgr"
    '
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' Commit makes every grid edit permanent. Regen then redraws the drawing so changed
        ' definitions show up. Close raises FormClosing, which disposes the finished transaction.
        TrnAct.Commit()
        ActEdt.Regen()
        Close()
    End Sub
    '
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' Abort drops the changes that handlers made through TrnAct since Load.
        TrnAct.Abort()
        Close()
    End Sub
    '
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cleanup options are saved on every close path, so the next Load restores them.
        RegPutValue("ToolPac", ObjKey, "ClnCol", ClnCol.Text)
        RegPutValue("ToolPac", ObjKey, "ClnLay", ClnLay.Checked)
        RegPutValue("ToolPac", ObjKey, "ClnLtp", ClnLtp.Text)
        RegPutValue("ToolPac", ObjKey, "ClnWgt", ClnWgt.Text)
        ' Runs after Commit or Abort; closing the window any other way disposes the transaction
        ' without committing it.
        TrnAct.Dispose()
        DatBas = Nothing
    End Sub
    '
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Diagnostics.Debugger.IsAttached Then Text = My.Application.Info.ProductName & " " & Text
        ' On first use the defaults are ByBlock for color, linetype and lineweight, with layer 0
        ' moving turned on.
        ClnCol.Text = CType(RegGetValue("ToolPac", ObjKey, "ClnCol", "ColorByBlock"), String)
        ClnLay.Checked = CType(RegGetValue("ToolPac", ObjKey, "ClnLay", True), Boolean)
        ClnLtp.Text = CType(RegGetValue("ToolPac", ObjKey, "ClnLtp", "LinetypeByBlock"), String)
        ClnWgt.Text = CType(RegGetValue("ToolPac", ObjKey, "ClnWgt", "LineweightByBlock"), String)
        ' The form works on the drawing that was active at load time for its whole session.
        DatBas = Core.Application.DocumentManager.MdiActiveDocument.Database
        ' Must be started before ShowList, which opens every block record through this
        ' transaction.
        TrnAct = DatBas.TransactionManager.StartTransaction()
        ShowList()
        IsInit = False
    End Sub
    '
    Private Sub PrcGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit
        PrcGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = Drawing.Color.Red
        Dim DtgCol As DataGridViewColumn = PrcGrd.Columns(e.ColumnIndex)
        ' Opened only to test a new name for a clash with an existing one.
        Dim BlkTbl As BlockTable = CType(DatBas.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
        ' The record is found through the ObjectId that ShowList stored in the row Tag. It is
        ' opened for write whichever column changed.
        Dim BlkTbr As BlockTableRecord = CType(TrnAct.GetObject(CType(PrcGrd.Rows(e.RowIndex).Tag, ObjectId), OpenMode.ForWrite), BlockTableRecord)
        Select Case DtgCol.Name
            Case "BlkNam"
                Dim NamBlk As String = CStr(PrcGrd(e.ColumnIndex, e.RowIndex).Value)
                ' An unchanged name does nothing, and a free name is applied. A taken name is
                ' refused and the cell is put back. For example, renaming "DOOR" to an existing
                ' "WINDOW" shows the error and the cell shows "DOOR" again.
                If NamBlk = BlkTbr.Name Then
                ElseIf Not BlkTbl.Has(NamBlk) Then
                    BlkTbr.Name = NamBlk
                Else
                    MsgBox("Error Renaming Block", MsgBoxStyle.Exclamation, Text)
                    PrcGrd(e.ColumnIndex, e.RowIndex).Value = BlkTbr.Name
                End If
            Case "BlkOrg"
                Dim OrgBlk As String = CStr(PrcGrd(e.ColumnIndex, e.RowIndex).Value)
                ' The edited text, written by ShowList as "x,y,z" without parentheses, is passed
                ' through STR2PNT and XYZ2P3D to give the new base point.
                BlkTbr.Origin = XYZ2P3D(STR2PNT(OrgBlk))
            Case "BlkUni"
                ' The units value is the position of the matching item in the BlkUni list.
                ' ShowList uses the same mapping in reverse, so the item order must follow
                ' UnitsValue. For example, a match at index 4 stores UnitsValue 4.
                For I As Integer = 0 To BlkUni.Items.Count - 1
                    If BlkUni.Items(I) = PrcGrd(e.ColumnIndex, e.RowIndex).Value Then
                        BlkTbr.Units = CType(I, UnitsValue)
                        Exit For
                    End If
                Next
            Case "BlkExp"
                BlkTbr.Explodable = CBool(PrcGrd(e.ColumnIndex, e.RowIndex).Value)
            Case "BlkScl"
                Dim SclBlk As Boolean = CBool(PrcGrd(e.ColumnIndex, e.RowIndex).Value)
                ' A checked box means Uniform scaling, and an unchecked box means Any.
                BlkTbr.BlockScaling = CType(IIf(SclBlk, BlockScaling.Uniform, BlockScaling.Any), BlockScaling)
            Case "BlkDes"
                BlkTbr.Comments = CStr(PrcGrd(e.ColumnIndex, e.RowIndex).Value)
        End Select
        PrcGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = Drawing.Color.Red
    End Sub
    '
    Private Sub PrcGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged
    End Sub
    '
    Private Sub PrcGrd_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.RowEnter
        ' Skipped while the grid is being filled, because rows may not yet hold their Tag.
        If IsInit Then Exit Sub
        Dim BlkTbr As BlockTableRecord = CType(TrnAct.GetObject(CType(PrcGrd.Rows(e.RowIndex).Tag, ObjectId), OpenMode.ForRead), BlockTableRecord)
        ' Any failure while converting the preview icon just hides the picture box.
        Try
            If Not BlkTbr.PreviewIcon Is Nothing Then
                PrvImg.Visible = True
                PrvImg.Image = CType(BlkTbr.PreviewIcon, Drawing.Image)
            Else
                PrvImg.Visible = False
            End If
        Catch ex As System.Exception
            PrvImg.Visible = False
        End Try
        ' Lists the tag of each attribute definition found in the entered block.
        AttLst.Items.Clear()
        For Each ObjDat As ObjectId In BlkTbr
            Dim BlkEnt As Entity = CType(TrnAct.GetObject(ObjDat, OpenMode.ForRead), Entity)
            If TypeOf BlkEnt Is AttributeDefinition Then
                Dim AttDef As AttributeDefinition = CType(BlkEnt, AttributeDefinition)
                AttLst.Items.Add(AttDef.Tag)
            End If
        Next
    End Sub
    '
    Private Sub SelectionError()
        MsgBox("No Rows Selected", MsgBoxStyle.Exclamation, Text)
    End Sub
    '
    Private Sub ShowList()
        ' The grid is rebuilt from scratch each time, so added or copied blocks appear and stale
        ' rows go away.
        PrcGrd.Rows.Clear()
        PrcGrd.SuspendLayout()
        Dim J As Integer = 0
        Dim BlkTbl As BlockTable = CType(DatBas.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
        For Each ObjDat As ObjectId In BlkTbl
            Dim BlkTbr As BlockTableRecord = CType(TrnAct.GetObject(ObjDat, OpenMode.ForRead), BlockTableRecord)
            ' Layout blocks, records whose PathName contains a backslash, and names starting with
            ' "*" (such as "*U12") are left out.
            If Not BlkTbr.IsLayout AndAlso Not BlkTbr.PathName.Contains("\") AndAlso Not BlkTbr.Name.StartsWith("*") Then
                Dim I As Integer = PrcGrd.Rows.Add()
                PrcGrd.Item("BlkNam", I).Value = BlkTbr.Name
                ' A point text such as "(1,2,0)" becomes "1,2,0", the form that CellEndEdit turns
                ' back into an origin.
                PrcGrd.Item("BlkOrg", I).Value = BlkTbr.Origin.ToString.Replace("(", "").Replace(")", "")
                ' The reverse of the mapping in CellEndEdit: the Units value is used as an index
                ' into the BlkUni items.
                PrcGrd.Item("BlkUni", I).Value = BlkUni.Items(BlkTbr.Units)
                PrcGrd.Item("BlkExp", I).Value = BlkTbr.Explodable
                PrcGrd.Item("BlkScl", I).Value = IIf(BlkTbr.BlockScaling = BlockScaling.Uniform, True, False)
                PrcGrd.Item("BlkDes", I).Value = BlkTbr.Comments
                ' Every other handler reopens the record from this Tag, and sorting keeps the Tag
                ' with its row.
                PrcGrd.Rows(I).Tag = BlkTbr.ObjectId
            End If
            J = J + 1
        Next
        ' Sorts by the first column, the block name, A to Z.
        PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        PrcGrd.AutoResizeColumns()
        PrcGrd.ResumeLayout()
        ' Leaves no cell current, so no row is entered until the user clicks one.
        PrcGrd.CurrentCell = Nothing
    End Sub
    '
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    '
    Private Sub TbrClo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrClo.Click
        ' Requires exactly one selected row; the copy source is the row of the current cell.
        If PrcGrd.SelectedRows.Count = 1 Then
            Dim BlkTbl As BlockTable = CType(DatBas.BlockTableId.GetObject(OpenMode.ForRead, False), BlockTable)
            Dim BlkObj As ObjectId = CType(PrcGrd.Rows(PrcGrd.CurrentCell.RowIndex).Tag, ObjectId)
            ' The copy is named after the source plus "-" and a DateTimeKey value, for example
            ' "DOOR-" followed by that key. If the name already exists, nothing happens.
            Dim NewNam As String = CStr(PrcGrd.Rows(PrcGrd.CurrentCell.RowIndex).Cells("BlkNam").Value) & "-" & DateTimeKey(Nothing)
            If Not BlkTbl.Has(NewNam) Then
                ' Wblock copies the block into a temporary database. Insert then adds that
                ' database back as a new definition under NewNam, keeping the source database
                ' intact.
                Using BlkSym As Database = DatBas.Wblock(BlkObj)
                    DatBas.Insert(NewNam, BlkSym, True)
                End Using
                ' IsInit is raised around the rebuild so RowEnter does not preview rows that are
                ' half built.
                IsInit = True
                ShowList()
                IsInit = False
            End If
        Else
            MsgBox("Multiple Rows Selected", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub
    '
    Private Sub TbrCln_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCln.Click
        If PrcGrd.SelectedRows.Count > 0 Then
            ' The progress bar takes one step per selected block, not per entity.
            ProgressInit(ActEdt, "Processing:", PrcGrd.SelectedRows.Count)
            For Each Item As DataGridViewRow In PrcGrd.SelectedRows
                Dim BlkTbr As BlockTableRecord = CType(TrnAct.GetObject(CType(Item.Tag, ObjectId), OpenMode.ForWrite), BlockTableRecord)
                For Each ObjDat As ObjectId In BlkTbr
                    ' The last argument opens entities even when they sit on locked layers, so
                    ' those entities are cleaned too.
                    Dim BlkEnt As Entity = CType(TrnAct.GetObject(ObjDat, OpenMode.ForWrite, False, True), Entity)
                    If ClnLay.Checked Then BlkEnt.LayerId = DatBas.LayerZero
                    ' Only the listed choices change a property; any other text in ClnCol, ClnLtp
                    ' or ClnWgt leaves that property as it is.
                    Select Case ClnCol.Text
                        Case "ColorByBlock"
                            BlkEnt.Color = Color.FromColorIndex(ColorMethod.ByAci, SupExtColorAcd.ColorByBlock)
                        Case "ColorByLayer"
                            BlkEnt.Color = Color.FromColorIndex(ColorMethod.ByAci, SupExtColorAcd.ColorByLayer)
                    End Select
                    Select Case ClnLtp.Text
                        Case "LinetypeByBlock"
                            BlkEnt.Linetype = "BYBLOCK"
                        Case "LinetypeByLayer"
                            BlkEnt.Linetype = "BYLAYER"
                    End Select
                    Select Case ClnWgt.Text
                        Case "LineweightByBlock"
                            BlkEnt.LineWeight = LineWeight.ByBlock
                        Case "LineweightByLayer"
                            BlkEnt.LineWeight = LineWeight.ByLayer
                        Case "LineweightDefault"
                            BlkEnt.LineWeight = LineWeight.ByLineWeightDefault
                    End Select
                Next
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
        Else
            SelectionError()
        End If
    End Sub
    '
    Private Sub TbrDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrDel.Click
        If PrcGrd.SelectedRows.Count > 0 Then
            ' Asks for confirmation and shows how many blocks will go.
            If MsgBox("" &
                      "Are you sure you want to delete these (" & PrcGrd.SelectedRows.Count.ToString & ") blocks?" & vbNewLine & vbNewLine &
                      "This will remove all references (inserts) in all blocks" & vbNewLine &
                      "and layouts as part of the purging process !!!" & vbNewLine,
                       MsgBoxStyle.YesNo, Text) = MsgBoxResult.Yes Then
                ' For each selected block, every block table record is scanned, layouts and other
                ' blocks included. Every reference to the block is erased before the definition
                ' itself, so no insert is left pointing at an erased record.
                Dim BlkTbl As BlockTable = CType(TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False), BlockTable)
                For Each Item As DataGridViewRow In PrcGrd.SelectedRows
                    Dim BlkTbr As BlockTableRecord = CType(TrnAct.GetObject(CType(Item.Tag, ObjectId), OpenMode.ForWrite), BlockTableRecord)
                    For Each BlkDel As ObjectId In BlkTbl
                        Dim BlkTbs As BlockTableRecord = CType(TrnAct.GetObject(BlkDel, OpenMode.ForRead, False, True), BlockTableRecord)
                        For Each EntDel As ObjectId In BlkTbs
                            ' Entities are opened for write even on locked layers, so references
                            ' there are erased as well.
                            Dim EntBlk As Entity = CType(TrnAct.GetObject(EntDel, OpenMode.ForWrite, False, True), Entity)
                            If TypeOf EntBlk Is BlockReference Then
                                Dim BlkRef As BlockReference = CType(EntBlk, BlockReference)
                                If BlkRef.BlockTableRecord = BlkTbr.ObjectId Then EntBlk.Erase()
                            End If
                        Next
                    Next
                    ' Once the references are gone, the definition is erased and its row leaves
                    ' the grid; nothing is deleted if the dialog is cancelled.
                    BlkTbr.Erase()
                    PrcGrd.Rows.Remove(Item)
                Next
                ' The deleted rows may include the one shown, so the preview and attribute list
                ' are cleared.
                AttLst.Items.Clear()
                PrvImg.Visible = False
                PrcGrd.CurrentCell = Nothing
            End If
        Else
            SelectionError()
        End If
    End Sub
    '
    Private Sub TbrDim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrDim.Click
        Using Dia As New OpenFileDialog
            Dia.Filter = "Comma Separated Values File (*.csv)|*.csv"
            Dia.Title = "Select File"
            If Dia.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim InpFil As String = Dia.FileName
                Dim BlkTbl As BlockTable = CType(DatBas.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
                Using Rdr As New StreamReader(InpFil, System.Text.Encoding.Default)
                    ' Reads until Peek reports end of file.
                    Do While Rdr.Peek >= 0
                        Dim TmpStr As String = Rdr.ReadLine()
                        ' Each line is expected to be "name,description". Only the first two
                        ' fields are used, and a line with no comma is skipped.
                        Dim TmpArr As String() = TmpStr.Split(CChar(","))
                        If TmpArr.Length < 2 Then Continue Do
                        Dim BlkNam As String = TmpArr(0)
                        Dim BlkDes As String = TmpArr(1)
                        ' Names are matched without regard to case by upper-casing both sides. The
                        ' first matching row updates both the cell and the record. Names not in
                        ' the grid are ignored, so "door,Main entry" updates the row "DOOR".
                        If PrcGrd.Rows.Count > 0 Then
                            For I As Integer = 0 To PrcGrd.Rows.Count - 1
                                If BlkNam.ToUpper = PrcGrd.Item("BlkNam", I).Value.ToString.ToUpper Then
                                    Dim BlkTbr As BlockTableRecord = CType(TrnAct.GetObject(CType(PrcGrd.Rows(I).Tag, ObjectId), OpenMode.ForWrite), BlockTableRecord)
                                    PrcGrd.Item("BlkDes", I).Value = BlkDes
                                    BlkTbr.Comments = BlkDes
                                    Exit For
                                End If
                            Next
                        End If
                    Loop
                    Rdr.Close()
                End Using
            End If
        End Using
    End Sub
    '
    Private Sub TbrDex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrDex.Click
        Using Dia As New SaveFileDialog
            Dia.Filter = "Comma Separated Values File (*.csv)|*.csv"
            Dia.Title = "Designate Output File"
            If Dia.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim OutFil As String = Dia.FileName
                Using Wrt As New StreamWriter(OutFil, False, System.Text.Encoding.Default)
                    For I As Integer = 0 To PrcGrd.Rows.Count - 1
                        Dim BlkNam As String = PrcGrd.Item("BlkNam", I).Value.ToString
                        ' Commas are removed from the description so each line holds exactly one
                        ' comma and TbrDim can read it back; "Door, single" is written as "Door
                        ' single".
                        Dim BlkDes As String = PrcGrd.Item("BlkDes", I).Value.ToString.Replace(",", "")
                        Wrt.WriteLine(BlkNam & "," & BlkDes)
                    Next
                    Wrt.Close()
                End Using
            End If
        End Using
    End Sub
    '
    Private Sub TbrEx0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrEx0.Click
        ' Applies to every row in the grid, not just the selected ones, and writes the change both
        ' to the cell and to the record.
        For I As Integer = 0 To PrcGrd.RowCount - 1
            PrcGrd.Item("BlkExp", I).Value = False
            Dim BlkTbr As BlockTableRecord = CType(TrnAct.GetObject(CType(PrcGrd.Rows(I).Tag, ObjectId), OpenMode.ForWrite), BlockTableRecord)
            BlkTbr.Explodable = False
        Next
    End Sub
    '
    Private Sub TbrEx1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrEx1.Click
        For I As Integer = 0 To PrcGrd.RowCount - 1
            PrcGrd.Item("BlkExp", I).Value = True
            Dim BlkTbr As BlockTableRecord = CType(TrnAct.GetObject(CType(PrcGrd.Rows(I).Tag, ObjectId), OpenMode.ForWrite), BlockTableRecord)
            BlkTbr.Explodable = True
        Next
    End Sub
    '
    Private Sub TbrExp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExp.Click
        If PrcGrd.SelectedRows.Count > 0 Then
            Using Dia As New FolderBrowserDialog
            With Dia
                .Description = "Output Folder"
                .ShowNewFolderButton = False
            End With
            If Dia.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim BlkTbl As BlockTable = CType(TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False), BlockTable)
                For Each Item As DataGridViewRow In PrcGrd.SelectedRows
                    Dim BlkTbr As BlockTableRecord = CType(TrnAct.GetObject(CType(Item.Tag, ObjectId), OpenMode.ForWrite), BlockTableRecord)
                    ' Each selected block is written to "<folder>\<block name>.dwg".
                    Dim BlkNam As String = Dia.SelectedPath & "\" & BlkTbr.Name & ".dwg"
                    Using BlkSym As Database = DatBas.Wblock(BlkTbr.ObjectId)
                        ' The block's preview, when there is one, becomes the thumbnail of the
                        ' written file.
                        If Not BlkTbr.PreviewIcon Is Nothing Then BlkSym.ThumbnailBitmap = BlkTbr.PreviewIcon
                        BlkSym.SaveAs(BlkNam, Teigha.DatabaseServices.DwgVersion.Current)
                    End Using
                Next
            End If
            End Using
        Else
            SelectionError()
        End If
    End Sub
    '
    Private Sub TbrImp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrImp.Click
        Using Dia As New OpenFileDialog
        With Dia
            .Filter = "Drawing Files (*.dwg)|*.dwg"
            .Title = "Select Files"
            .Multiselect = True
        End With
        If Dia.ShowDialog = Windows.Forms.DialogResult.OK Then
            For Each DwgFil As String In Dia.FileNames
                ' The file name without its extension becomes the block name, so
                ' "C:\Parts\Door.dwg" gives "Door".
                Dim BlkNam As String = Path.GetFileNameWithoutExtension(DwgFil)
                ' Creates an empty database with no document, which serves only as the source for
                ' the insert.
                Using BlkDat As New Database(False, True)
                    BlkDat.ReadDwgFile(DwgFil, System.IO.FileShare.Read, True, "")
                    ' Inserts the whole drawing as a block definition named BlkNam; the grid is
                    ' then rebuilt so the new blocks appear.
                    DatBas.Insert(BlkNam, BlkDat, False)
                End Using
            Next
            IsInit = True
            ShowList()
            IsInit = False
        End If
        End Using
    End Sub
    '
    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        SendToBrowser(PrcGrd)
    End Sub
    '
    Private Sub TbrSc0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSc0.Click
        ' Applies to every row in the grid: the box is cleared and the scaling is set to Any.
        For I As Integer = 0 To PrcGrd.RowCount - 1
            PrcGrd.Item("BlkScl", I).Value = False
            Dim BlkTbr As BlockTableRecord = CType(TrnAct.GetObject(CType(PrcGrd.Rows(I).Tag, ObjectId), OpenMode.ForWrite), BlockTableRecord)
            BlkTbr.BlockScaling = BlockScaling.Any
        Next
    End Sub
    '
    Private Sub TbrSc1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSc1.Click
        ' Applies to every row in the grid: the box is checked and the scaling is set to Uniform.
        For I As Integer = 0 To PrcGrd.RowCount - 1
            PrcGrd.Item("BlkScl", I).Value = True
            Dim BlkTbr As BlockTableRecord = CType(TrnAct.GetObject(CType(PrcGrd.Rows(I).Tag, ObjectId), OpenMode.ForWrite), BlockTableRecord)
            BlkTbr.BlockScaling = BlockScaling.Uniform
        Next
    End Sub
End Class
