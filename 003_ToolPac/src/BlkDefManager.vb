' Provides a dialog for reviewing and editing the block definitions of the active drawing in a
' grid, covering name, base point, units, explodability, uniform scaling and description. Load
' starts one transaction on the active database, and every handler then reuses it. Each grid row's
' Tag holds the block record's ObjectId, so a handler reopens the record through that transaction
' and changes it in place. Toolbar buttons clone, clean, delete, export and import blocks, set
' scaling or explode flags on all rows, and move descriptions to and from CSV files. Changes made
' through the transaction are kept only when Accept commits it; Cancel aborts it.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class BlkDefManager

    Private BlkLst As New List(Of String)
    Private DatBas As Database = Nothing
    ''' <summary>
    ''' The single transaction shared by every handler. It is started in Load, ended by Accept or
    ''' Cancel, and disposed in FormClosing, so it must stay open for as long as the form is shown.
    ''' </summary>
    Private TrnAct As Transaction = Nothing
    ''' <summary>
    ''' Starts True so that RowEnter does nothing while Load fills the grid. Handlers that rebuild
    ''' the grid set it True again around ShowList.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Names the registry section for the saved options, and is also the help topic key passed to
    ''' ShowHelp.
    ''' </summary>
    Private ObjKey As String = "BlkDefMgr"

#Region "Dialog Control"

    ''' <summary>
    ''' Commits every pending change, then regenerates so that block references redraw with the
    ''' edited definitions.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        TrnAct.Commit()
        ActEdt.Regen()
        Me.Close()
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        TrnAct.Abort()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Persists the clean-up options for the next session. Disposing a transaction that was never
    ''' committed aborts it, so closing with the window button discards edits just as Cancel does.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("ToolPac", ObjKey, "ClnCol", ClnCol.Text)
        RegPutValue("ToolPac", ObjKey, "ClnLay", ClnLay.Checked)
        RegPutValue("ToolPac", ObjKey, "ClnLtp", ClnLtp.Text)
        RegPutValue("ToolPac", ObjKey, "ClnWgt", ClnWgt.Text)
        TrnAct.Dispose()
        DatBas = Nothing
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The product name is prefixed to the title only when no debugger is attached.
        If Diagnostics.Debugger.IsAttached = False Then : Me.Text = My.Application.Info.ProductName & " " & Me.Text : End If
        ' Restores the clean-up options saved on closing; the literal values are the defaults used
        ' on first run.
        ClnCol.Text = RegGetValue("ToolPac", ObjKey, "ClnCol", "ColorByBlock")
        ClnLay.Checked = RegGetValue("ToolPac", ObjKey, "ClnLay", True)
        ClnLtp.Text = RegGetValue("ToolPac", ObjKey, "ClnLtp", "LinetypeByBlock")
        ClnWgt.Text = RegGetValue("ToolPac", ObjKey, "ClnWgt", "LineweightByBlock")
        DatBas = Core.Application.DocumentManager.MdiActiveDocument.Database
        TrnAct = DatBas.TransactionManager.StartTransaction
        ' IsInit is still True here, so the row events raised while ShowList adds rows skip the
        ' preview and attribute lookup.
        ShowList()
        IsInit = False
    End Sub
    ''' <summary>
    ''' Writes one edited cell straight back to the block record behind its row, chosen by the
    ''' column name.
    ''' </summary>
    Private Sub PrcGrd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit

        PrcGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red

        Dim ObjCol As DataGridViewColumn = PrcGrd.Columns(e.ColumnIndex)
        Dim ObjBlk As BlockTableRecord
        Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
        ' The row Tag was set to the record's ObjectId by ShowList, so this opens the definition
        ' the row describes.
        ObjBlk = TrnAct.GetObject(PrcGrd.Rows(e.RowIndex).Tag, OpenMode.ForWrite)

        Select Case ObjCol.Name
            Case "BlkNam"
                Dim BlkNam As String = PrcGrd(e.ColumnIndex, e.RowIndex).Value
                ' A rename is accepted when it only changes letter case or when no other block has
                ' the name. Example: "Door" to "DOOR" passes the first test. "Door" to "Window"
                ' fails if Window already exists, so the cell reverts to "Door".
                If String.Equals(BlkNam, ObjBlk.Name, StringComparison.OrdinalIgnoreCase) OrElse Not BlkTbl.Has(BlkNam) Then
                    If BlkNam <> ObjBlk.Name Then ObjBlk.Name = BlkNam
                Else
                    MsgBox("Error Renaming Block", MsgBoxStyle.Exclamation, Me.Text)
                    PrcGrd(e.ColumnIndex, e.RowIndex).Value = ObjBlk.Name
                End If
            Case "BlkOrg"
                Dim BlkOrg As String = PrcGrd(e.ColumnIndex, e.RowIndex).Value
                ' The text is edited in the "x,y,z" form that ShowList produces; STR2PNT and
                ' XYZ2P3D turn it back into a point.
                ObjBlk.Origin = XYZ2P3D(STR2PNT(BlkOrg))
            Case "BlkUni"
                ' Finds the chosen item's position in the combo list and stores that index as the
                ' units value. This relies on the items being in the same order as the units
                ' enumeration, matching how ShowList indexes them.
                For Idx As Integer = 0 To BlkUni.Items.Count - 1
                    If BlkUni.Items.Item(Idx) = PrcGrd(e.ColumnIndex, e.RowIndex).Value Then
                        ObjBlk.Units = Idx
                        Exit For
                    End If
                Next
            Case "BlkExp"
                ObjBlk.Explodable = PrcGrd(e.ColumnIndex, e.RowIndex).Value
            Case "BlkScl"
                Dim BlkScl As Boolean = PrcGrd(e.ColumnIndex, e.RowIndex).Value
                ' Checked maps to Uniform and unchecked maps to Any, the reverse of the test in
                ' ShowList.
                ObjBlk.BlockScaling = IIf(BlkScl = True, BlockScaling.Uniform, BlockScaling.Any)
            Case "BlkDes"
                ObjBlk.Comments = PrcGrd(e.ColumnIndex, e.RowIndex).Value
        End Select

        PrcGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red

    End Sub
    Private Sub PrcGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged
    End Sub
    ''' <summary>
    ''' Shows the preview and the attribute tags of the block in the row that gains focus.
    ''' </summary>
    Private Sub PrcGrd_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles PrcGrd.RowEnter

        If IsInit = True Then : Exit Sub : End If

        Dim ObjBlk As BlockTableRecord = TrnAct.GetObject(PrcGrd.Rows(e.RowIndex).Tag, OpenMode.ForRead)

        ' PreviewIcon can be Nothing or can throw for some blocks; in both cases the picture box
        ' is hidden rather than left showing the previous block.
        Try
            Dim NewImg As Bitmap = ObjBlk.PreviewIcon
            If NewImg IsNot Nothing Then
                Dim OldImg As Image = PrvImg.Image
                PrvImg.Visible = True
                PrvImg.Image = NewImg
                ' The old bitmap is disposed only after the new one is assigned, so the control
                ' never holds a disposed image.
                If OldImg IsNot Nothing Then OldImg.Dispose()
            Else
                PrvImg.Visible = False
            End If
        Catch p As Exception : PrvImg.Visible = False
        End Try

        AttLst.Items.Clear()
        ' Lists the tag of every attribute definition in the block, in drawing order, skipping all
        ' other entities.
        Using BlkEnt As BlockTableRecordEnumerator = ObjBlk.GetEnumerator
            While BlkEnt.MoveNext
                Dim BlkObj As Entity = TrnAct.GetObject(BlkEnt.Current, OpenMode.ForRead)
                If TypeOf BlkObj Is AttributeDefinition Then
                    Dim BlkAtt As AttributeDefinition = BlkObj
                    AttLst.Items.Add(BlkAtt.Tag)
                End If
            End While
        End Using

    End Sub
    Private Sub SelectionError()
        MsgBox("No Rows Selected", MsgBoxStyle.Exclamation, Me.Text)
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from the block table. Callers other than Load must set IsInit around it.
    ''' </summary>
    Private Sub ShowList()
        PrcGrd.Rows.Clear()
        PrcGrd.SuspendLayout()
        Dim ObjCnt As Integer = 0
        Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
        For Each ObjId As ObjectId In BlkTbl
            Dim ObjBlk As BlockTableRecord = TrnAct.GetObject(ObjId, OpenMode.ForRead)
            ' Layouts and blocks whose path contains a backslash are skipped; names starting with
            ' "*" are also left out.
            If ObjBlk.IsLayout = False AndAlso ObjBlk.PathName.Contains("\") = False Then
                If ObjBlk.Name.StartsWith("*") = False Then
                    Dim RowIdx As Integer = PrcGrd.Rows.Add
                    PrcGrd("BlkNam", RowIdx).Value = ObjBlk.Name
                    ' Point3d text has the form "(1,2,0)", and removing the parentheses gives
                    ' "1,2,0", the form CellEndEdit parses back.
                    PrcGrd("BlkOrg", RowIdx).Value = ObjBlk.Origin.ToString.Replace("(", "").Replace(")", "")
                    ' Uses the units enum value as an index into the combo items, the counterpart
                    ' of the search in CellEndEdit.
                    PrcGrd("BlkUni", RowIdx).Value = BlkUni.Items(ObjBlk.Units)
                    PrcGrd("BlkExp", RowIdx).Value = ObjBlk.Explodable
                    ' A value of 1 is Uniform scaling, shown as a checked box.
                    PrcGrd("BlkScl", RowIdx).Value = IIf(ObjBlk.BlockScaling = 1, True, False)
                    PrcGrd("BlkDes", RowIdx).Value = ObjBlk.Comments
                    PrcGrd.Rows(RowIdx).Tag = ObjBlk.ObjectId
                End If
            End If
            ObjCnt += 1
        Next
        ' Rows are added in block-table order, so the grid is then sorted by the first column,
        ' with clearing CurrentCell leaving no row selected.
        PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        PrcGrd.AutoResizeColumns()
        PrcGrd.ResumeLayout()
        PrcGrd.CurrentCell = Nothing
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

#End Region

#Region "Toolbar Control"

    ''' <summary>
    ''' Clones one selected block under a new name made from its old name, a dash and DateTimeKey.
    ''' If that name already exists, nothing happens.
    ''' </summary>
    Private Sub TbrClo_Click(sender As Object, e As EventArgs) Handles TbrClo.Click
        If PrcGrd.SelectedRows.Count = 1 Then
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead, False)
            Dim BlkOld As String = PrcGrd.Rows(PrcGrd.CurrentCell.RowIndex).Cells("BlkNam").Value
            Dim BlkRef As ObjectId = PrcGrd.Rows(PrcGrd.CurrentCell.RowIndex).Tag
            Dim BlkNew As String = BlkOld & "-" & DateTimeKey(Nothing)
            If BlkTbl.Has(BlkNew) = False Then
                ' Wblock copies the definition into a temporary database, and Insert adds that
                ' database back as a new block under BlkNew.
                Using ObjDat As Database = DatBas.Wblock(BlkRef)
                    DatBas.Insert(BlkNew, ObjDat, True)
                End Using
                IsInit = True
                ShowList()
                IsInit = False
            End If
        Else
            MsgBox("Multiple Rows Selected", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    ''' <summary>
    ''' For each selected block, applies the chosen layer, color, linetype and lineweight to every
    ''' entity in the definition. The final argument also opens entities on locked layers. A combo
    ''' value not matched by any Case leaves that property unchanged.
    ''' </summary>
    Private Sub TbrCln_Click(sender As Object, e As EventArgs) Handles TbrCln.Click
        If PrcGrd.SelectedRows.Count > 0 Then
            ProgressInit(ActEdt, "Processing:", PrcGrd.SelectedRows.Count)
            For Each BlkRow As DataGridViewRow In PrcGrd.SelectedRows
                Dim BlkDef As BlockTableRecord = TrnAct.GetObject(BlkRow.Tag, OpenMode.ForWrite)
                Using BlkEnt As BlockTableRecordEnumerator = BlkDef.GetEnumerator
                    While BlkEnt.MoveNext
                        Dim BlkObj As Entity = TrnAct.GetObject(BlkEnt.Current, OpenMode.ForWrite, False, True)
                        If ClnLay.Checked = True Then : BlkObj.LayerId = DatBas.LayerZero : End If
                        Select Case ClnCol.Text
                            Case "ColorByBlock" : BlkObj.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, SupExtColorAcd.ColorByBlock)
                            Case "ColorByLayer" : BlkObj.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, SupExtColorAcd.ColorByLayer)
                        End Select
                        Select Case ClnLtp.Text
                            Case "LinetypeByBlock" : BlkObj.Linetype = "BYBLOCK"
                            Case "LinetypeByLayer" : BlkObj.Linetype = "BYLAYER"
                        End Select
                        Select Case ClnWgt.Text
                            Case "LineweightByBlock" : BlkObj.LineWeight = LineWeight.ByBlock
                            Case "LineweightByLayer" : BlkObj.LineWeight = LineWeight.ByLayer
                            Case "LineweightDefault" : BlkObj.LineWeight = LineWeight.ByLineWeightDefault
                        End Select
                    End While
                End Using
                ' The progress bar advances once per block, not once per entity.
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
        Else
            SelectionError()
        End If
    End Sub
    ''' <summary>
    ''' After confirmation, each selected block is deleted along with its references.
    ''' </summary>
    Private Sub TbrDel_Click(sender As Object, e As EventArgs) Handles TbrDel.Click
        If PrcGrd.SelectedRows.Count > 0 Then
            Dim BlkStr As String = ""
            BlkStr &= "Are you sure you want to delete these (" & PrcGrd.SelectedRows.Count.ToString & ") blocks?" & vbCrLf
            BlkStr &= vbCrLf
            BlkStr &= "This will remove all references (inserts) in all blocks" & vbCrLf
            BlkStr &= "and layouts as part of the purging process !!!" & vbCrLf
            Dim UsrCnf As MsgBoxResult = MsgBox(BlkStr, MsgBoxStyle.YesNo, Me.Text)
            If UsrCnf = MsgBoxResult.Yes Then
                Dim BlkTbr As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)
                For Each BlkRow As DataGridViewRow In PrcGrd.SelectedRows
                    Dim ObjBlk As BlockTableRecord = TrnAct.GetObject(BlkRow.Tag, OpenMode.ForWrite)
                    ' Scans every record in the block table, layouts and other blocks alike, and
                    ' erases each reference to the doomed block so that no reference is left
                    ' pointing at an erased definition.
                    For Each BlkRec As ObjectId In BlkTbr
                        Dim BlkLtr As BlockTableRecord = TrnAct.GetObject(BlkRec, OpenMode.ForRead, False, True)
                        For Each BlkObj As ObjectId In BlkLtr
                            Dim BlkEnt As Entity = TrnAct.GetObject(BlkObj, OpenMode.ForWrite, False, True)
                            If TypeOf BlkEnt Is BlockReference Then
                                Dim BlkRef As BlockReference = BlkEnt
                                If BlkRef.BlockTableRecord = ObjBlk.ObjectId Then : BlkEnt.Erase() : End If
                            End If
                        Next
                    Next
                    ObjBlk.Erase()
                    PrcGrd.Rows.Remove(BlkRow)
                Next
                ' The removed rows may include the one whose preview and attributes are shown, so
                ' both panes are cleared.
                AttLst.Items.Clear()
                PrvImg.Visible = False
                PrcGrd.CurrentCell = Nothing
            End If
        Else
            SelectionError()
        End If
    End Sub
    ''' <summary>
    ''' Writes each selected block to its own drawing, named after the block, in the chosen folder.
    ''' </summary>
    Private Sub TbrExp_Click(sender As Object, e As EventArgs) Handles TbrExp.Click
        If PrcGrd.SelectedRows.Count > 0 Then
            Dim DlgBrw As New FolderBrowserDialog With {.Description = "Output Folder", .ShowNewFolderButton = False}
            Dim DlgOpt As DialogResult = DlgBrw.ShowDialog
            If DlgOpt = Windows.Forms.DialogResult.OK Then
                Dim BlkTbl As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)
                For Each BlkRow As DataGridViewRow In PrcGrd.SelectedRows
                    Dim BlkObj As BlockTableRecord = TrnAct.GetObject(BlkRow.Tag, OpenMode.ForWrite)
                    Dim BlkFil As String = DlgBrw.SelectedPath & "\" & BlkObj.Name & ".dwg"
                    Using BlkDat As Database = DatBas.Wblock(BlkObj.ObjectId)
                        ' The block's preview icon, when it has one, becomes the thumbnail of the
                        ' written file.
                        If BlkObj.PreviewIcon IsNot Nothing Then : BlkDat.ThumbnailBitmap = BlkObj.PreviewIcon : End If
                        BlkDat.SaveAs(BlkFil, DwgVersion.Current)
                    End Using
                Next
            End If
        Else
            SelectionError()
        End If
    End Sub
    ''' <summary>
    ''' Each chosen drawing is read into a database with no document and inserted as a block named
    ''' after the file without its extension. Example: C:\Parts\Bolt.dwg becomes block "Bolt".
    ''' </summary>
    Private Sub TbrImp_Click(sender As Object, e As EventArgs) Handles TbrImp.Click
        Dim BlkDlg As New OpenFileDialog With {.Filter = "Drawing Files (*.dwg)|*.dwg", .Title = "Select Files", .Multiselect = True}
        Dim DlgOpt As DialogResult = BlkDlg.ShowDialog
        If DlgOpt = Windows.Forms.DialogResult.OK Then
            For Each BlkFile As String In BlkDlg.FileNames
                Dim BlkName As String = Path.GetFileNameWithoutExtension(BlkFile)
                Using BlkDatbas As New Database(False, True)
                    BlkDatbas.ReadDwgFile(BlkFile, FileShare.Read, True, "")
                    DatBas.Insert(BlkName, BlkDatbas, False)
                End Using
            Next
            IsInit = True
            ShowList()
            IsInit = False
        End If
    End Sub
    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        SendToBrowser(PrcGrd)
    End Sub
    ''' <summary>
    ''' Sets Any scaling (0) on every row, not only the selected ones, updating both the grid cell
    ''' and the record. The next three handlers follow the same pattern.
    ''' </summary>
    Private Sub TbrSc0_Click(sender As Object, e As EventArgs) Handles TbrSc0.Click
        For BlkRow As Integer = 0 To PrcGrd.RowCount - 1
            PrcGrd("BlkScl", BlkRow).Value = False
            Dim BlkDef As BlockTableRecord = TrnAct.GetObject(PrcGrd.Rows(BlkRow).Tag, OpenMode.ForWrite)
            BlkDef.BlockScaling = 0
        Next
    End Sub
    Private Sub TbrSc1_Click(sender As Object, e As EventArgs) Handles TbrSc1.Click
        For BlkRow As Integer = 0 To PrcGrd.RowCount - 1
            PrcGrd("BlkScl", BlkRow).Value = True
            Dim BlkDef As BlockTableRecord = TrnAct.GetObject(PrcGrd.Rows(BlkRow).Tag, OpenMode.ForWrite)
            BlkDef.BlockScaling = 1
        Next
    End Sub
    Private Sub TbrEx0_Click(sender As Object, e As EventArgs) Handles TbrEx0.Click
        For BlkRow As Integer = 0 To PrcGrd.RowCount - 1
            PrcGrd("BlkExp", BlkRow).Value = False
            Dim BlkDef As BlockTableRecord = TrnAct.GetObject(PrcGrd.Rows(BlkRow).Tag, OpenMode.ForWrite)
            BlkDef.Explodable = False
        Next
    End Sub
    Private Sub TbrEx1_Click(sender As Object, e As EventArgs) Handles TbrEx1.Click
        For BlkRow As Integer = 0 To PrcGrd.RowCount - 1
            PrcGrd("BlkExp", BlkRow).Value = True
            Dim BlkDef As BlockTableRecord = TrnAct.GetObject(PrcGrd.Rows(BlkRow).Tag, OpenMode.ForWrite)
            BlkDef.Explodable = True
        Next
    End Sub
    ''' <summary>
    ''' Reads "name,description" lines and sets the description of the grid row whose name matches,
    ''' ignoring case. Lines with fewer than two fields are skipped, and fields after the second are
    ''' ignored. For example, "Door,Swing, left" sets the description to "Swing". Names with no
    ''' matching row are ignored.
    ''' </summary>
    Private Sub TbrDim_Click(sender As Object, e As EventArgs) Handles TbrDim.Click
        Using BlkDlg As New OpenFileDialog With {.Filter = "Comma Separated Values File (*.csv)|*.csv", .Title = "Select File"}
            If BlkDlg.ShowDialog = DialogResult.OK Then
                Dim BlkFil As String = BlkDlg.FileName
                Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
                Using SysRdr As New StreamReader(path:=BlkFil, encoding:=Encoding.Default)
                    While SysRdr.Peek >= 0
                        Dim LinStr As String = SysRdr.ReadLine()
                        Dim LinArr() As String = LinStr.Split(","c)
                        If LinArr.Length < 2 Then Continue While
                        Dim BlkNam As String = LinArr(0)
                        Dim BlkDes As String = LinArr(1)
                        If PrcGrd.Rows.Count > 0 Then
                            ' Only the first matching row is updated, which is enough because
                            ' block names are unique ignoring case.
                            For BlkRow As Integer = 0 To PrcGrd.Rows.Count - 1
                                If BlkNam.ToUpper = PrcGrd("BlkNam", BlkRow).Value.ToString.ToUpper Then
                                    Dim ObjBlk As BlockTableRecord = TrnAct.GetObject(PrcGrd.Rows(BlkRow).Tag, OpenMode.ForWrite)
                                    PrcGrd("BlkDes", BlkRow).Value = BlkDes
                                    ObjBlk.Comments = BlkDes
                                    Exit For
                                End If
                            Next
                        End If
                    End While
                    SysRdr.Close()
                End Using
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Writes every row as "name,description". Commas are removed from descriptions so each line
    ''' still splits into two fields when TbrDim reads it back; for example, "Swing, left" is
    ''' written as "Swing left".
    ''' </summary>
    Private Sub TbrDex_Click(sender As Object, e As EventArgs) Handles TbrDex.Click
        Using BlkDlg As New SaveFileDialog With {.Filter = "Comma Separated Values File (*.csv)|*.csv", .Title = "Designate Output File"}
            If BlkDlg.ShowDialog = DialogResult.OK Then
                Dim BlkFil As String = BlkDlg.FileName
                Using SysWtr As New StreamWriter(path:=BlkFil, append:=False, encoding:=Encoding.Default)
                    For BlkRow As Integer = 0 To PrcGrd.Rows.Count - 1
                        Dim BlkNam As String = PrcGrd("BlkNam", BlkRow).Value.ToString
                        Dim BlkDes As String = PrcGrd("BlkDes", BlkRow).Value.ToString.Replace(",", "")
                        SysWtr.WriteLine(BlkNam & "," & BlkDes)
                    Next
                    SysWtr.Close()
                End Using
            End If
        End Using
    End Sub

#End Region

End Class
