' Shows and edits the block definitions of the drawing that is active when the form loads, one
' grid row per definition. Load opens a single transaction that stays open for the form's
' lifetime, and every grid edit, bulk toggle, clean, delete and description import writes through
' it. Accept commits that transaction and Cancel aborts it. ShowList builds the rows and stores
' each record's ObjectId in the row Tag, which is how every handler finds the record behind a row.
' The cleanup choices are read from the registry on load and written back on close.
Imports System.IO

Public Class BlkDefManager

    Dim BlkLst As New List(Of String) 'Process List

    ''' <summary>
    ''' Set from the active document in MainForm_Load and used by every handler afterwards, so the
    ''' form always works on that one drawing.
    ''' </summary>
    Dim DatBas As Teigha.DatabaseServices.Database = Nothing
    ''' <summary>
    ''' Opened once in MainForm_Load and left open until Accept commits it, Cancel aborts it or
    ''' FormClosing disposes it, so all record edits stay pending until then.
    ''' </summary>
    Dim TrnAct As Teigha.DatabaseServices.Transaction = Nothing
    ''' <summary>
    ''' Starts True so that RowEnter events raised while ShowList adds rows during Load do not read
    ''' records or previews; the import and copy handlers set it again around their rebuilds.
    ''' </summary>
    Dim IsInit As Boolean = True
    ''' <summary>
    ''' Serves as the registry key for the cleanup settings and as the help topic key passed to
    ''' ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "BlkDefMgr"

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' Applies every change made through TrnAct since the form loaded, then regenerates the
        ' editor view so the changes appear.
        TrnAct.Commit()
        ActEdt.Regen()
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' Discards the pending changes made through TrnAct and leaves the block records as they
        ' were at load.
        TrnAct.Abort()
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the four cleanup choices under ObjKey so the next load restores them.
        RegPutValue("ToolPac", ObjKey, "ClnCol", ClnCol.Text)
        RegPutValue("ToolPac", ObjKey, "ClnLay", ClnLay.Checked)
        RegPutValue("ToolPac", ObjKey, "ClnLtp", ClnLtp.Text)
        RegPutValue("ToolPac", ObjKey, "ClnWgt", ClnWgt.Text)
        ' Runs on every close path, so it follows the Commit or Abort when Accept or Cancel was
        ' used.
        TrnAct.Dispose()
        DatBas = Nothing
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Debugger.IsAttached Then
            Me.Text = My.Application.Info.ProductName & " " & Me.Text 'prepend application name
        End If

        ' The second argument of each read is the default used when nothing has been stored yet,
        ' for example "ColorByBlock" on the first run.
        ClnCol.Text = RegGetValue("ToolPac", ObjKey, "ClnCol", "ColorByBlock")
        ClnLay.Checked = RegGetValue("ToolPac", ObjKey, "ClnLay", True)
        ClnLtp.Text = RegGetValue("ToolPac", ObjKey, "ClnLtp", "LinetypeByBlock")
        ClnWgt.Text = RegGetValue("ToolPac", ObjKey, "ClnWgt", "LineweightByBlock")

        DatBas = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database 'set database object with active drawing
        TrnAct = DatBas.TransactionManager.StartTransaction 'set transaction object to the transaction manager
        ShowList()
        IsInit = False
    End Sub

    Private Sub PrcGrd_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit
        ' Colours the edited cell red so changed cells stand out until the form closes.
        PrcGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red

        Dim ComCel As DataGridViewColumn = PrcGrd.Columns(e.ColumnIndex) 'Get column 

        ' Opened only to look up names for the rename clash check below.
        Dim SymTab As Teigha.DatabaseServices.BlockTable = DatBas.BlockTableId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
        ' The row Tag holds the ObjectId that ShowList stored. Opening the record for write lets
        ' any of the cases below change it.
        Dim BlkRec As Teigha.DatabaseServices.BlockTableRecord = TrnAct.GetObject(PrcGrd.Rows(e.RowIndex).Tag, Teigha.DatabaseServices.OpenMode.ForWrite) 'Block Table Reference

        Select Case ComCel.Name
            ' The new name is applied only when the block table has no other record by that name,
            ' since two blocks cannot share a name.
            Case "BlkNam" 'require Has (rename block) to > String
                Dim Tmpst As String = PrcGrd(e.ColumnIndex, e.RowIndex).Value 'get current grid whatever
                ' For example, renaming "A" to "A" passes because the found id is the record's own
                ' id, while renaming "A" to an existing "B" shows the error and puts "A" back in
                ' the cell.
                If Not SymTab.Has(Tmpst) OrElse SymTab(Tmpst) = BlkRec.ObjectId Then
                    BlkRec.Name = Tmpst 'holy schnits that was easy
                Else
                    MsgBox("Error Renaming Block", vbExclamation, Me.Text)
                    PrcGrd(e.ColumnIndex, e.RowIndex).Value = BlkRec.Name
                End If
            Case "BlkOrg" 'set block origin
                Dim OrgStr As String = PrcGrd(e.ColumnIndex, e.RowIndex).Value
                ' The cell text is expected in the comma-separated form that ShowList writes, the
                ' origin's text with its parentheses removed, and is converted back to a point.
                BlkRec.Origin = XYZ2P3D(STR2PNT(OrgStr))
            Case "BlkUni"
                ' The position of the chosen text in BlkUni.Items becomes the Units value, the
                ' reverse of the index lookup in ShowList; if no item matches, Units is left
                ' unchanged.
                For Ind As Integer = 0 To BlkUni.Items.Count - 1
                    If BlkUni.Items(Ind) = PrcGrd(e.ColumnIndex, e.RowIndex).Value Then
                        BlkRec.Units = Ind
                        Exit For
                    End If
                Next
            Case "BlkExp" 'force explodable status
                BlkRec.Explodable = PrcGrd(e.ColumnIndex, e.RowIndex).Value
            Case "BlkScl" 'freakin uniform scaling
                Dim fltBlkScl As Boolean = PrcGrd(e.ColumnIndex, e.RowIndex).Value
                ' A ticked checkbox maps to Uniform and an unticked one to Any, matching how
                ' ShowList turns BlockScaling into a checkbox.
                BlkRec.BlockScaling = IIf(fltBlkScl = True, Teigha.DatabaseServices.BlockScaling.Uniform, Teigha.DatabaseServices.BlockScaling.Any)
            Case "BlkDes" 'set commwegnts to a strtriggy duh
                BlkRec.Comments = PrcGrd(e.ColumnIndex, e.RowIndex).Value
        End Select
        PrcGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red 'highlights row changed
    End Sub
    Private Sub PrcGrd_CurrentCellDirtyStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged

    End Sub


    Private Sub PrcGrd_RowEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.RowEnter
        Dim BlkLay As Teigha.DatabaseServices.BlockTableRecord
        ' Skipped while IsInit is True, that is during a grid rebuild, when rows are still being
        ' added.
        If IsInit = False Then
            BlkLay = TrnAct.GetObject(PrcGrd.Rows(e.RowIndex).Tag, Teigha.DatabaseServices.OpenMode.ForRead)

            'Try to get preview icon
            Try
                ' A missing icon or an exception while reading it both hide the picture box
                ' instead of showing a stale image.
                Dim NewImg As Bitmap = BlkLay.PreviewIcon
                If NewImg IsNot Nothing Then
                    Dim OldImg As Image = PrvImg.Image
                    PrvImg.Visible = True
                    PrvImg.Image = NewImg
                    ' The old bitmap is released only after the picture box has switched to the
                    ' new one, so the box never shows a disposed image.
                    If OldImg IsNot Nothing Then OldImg.Dispose()
                Else
                    PrvImg.Visible = False
                End If
            Catch ex As Exception
                PrvImg.Visible = False
            End Try
            'Try to get attributes
            AttLst.Items.Clear()
            For Each BlkRef As Teigha.DatabaseServices.ObjectId In BlkLay
                Dim BlkEnt As Teigha.DatabaseServices.Entity = TrnAct.GetObject(BlkRef, Teigha.DatabaseServices.OpenMode.ForRead)
                If TypeOf (BlkEnt) Is Teigha.DatabaseServices.AttributeDefinition Then
                    Dim BlkAtt As Teigha.DatabaseServices.AttributeDefinition = BlkEnt
                    AttLst.Items.Add(BlkAtt.Tag)
                End If
            Next
        End If
    End Sub

    Private Sub SelectionError()
        MsgBox("No Rows Selected", vbExclamation, Me.Text)
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the block table. Layouts, blocks whose PathName holds a separator,
    ''' and names starting with "*" are left out. Each row Tag holds the record's ObjectId, which
    ''' survives renames and re-sorting.
    ''' </summary>
    Private Sub ShowList()
        ' Clearing first lets the import and copy handlers call this again to rebuild the whole
        ' list.
        PrcGrd.Rows.Clear() 'First clear all

        ' Layout is suspended while rows are added and resumed after sorting and resizing.
        PrcGrd.SuspendLayout()

        Dim RecCnt As Integer = 0
        Dim SymTab As Teigha.DatabaseServices.BlockTable = DatBas.BlockTableId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead) 'next get the symbol table
        For Each ObjId As Teigha.DatabaseServices.ObjectId In SymTab
            Dim BlkRec As Teigha.DatabaseServices.BlockTableRecord = TrnAct.GetObject(ObjId, Teigha.DatabaseServices.OpenMode.ForRead)
            If Not BlkRec.IsLayout Then
                If Not BlkRec.PathName.Contains(IO.Path.DirectorySeparatorChar) Then
                    If Not BlkRec.Name.StartsWith("*") Then
                        Dim IndRow As Integer = PrcGrd.Rows.Add() 'Index of new row
                        PrcGrd("BlkNam", IndRow).Value = BlkRec.Name 'Name of Block record
                        PrcGrd("BlkOrg", IndRow).Value = BlkRec.Origin.ToString.Replace("(", "").Replace(")", "") 'Origin of Block record
                        ' Units is used directly as an index into BlkUni.Items, which has 21
                        ' entries, so values 0 to 20 are the ones that can be shown; a higher
                        ' value leaves the cell empty.
                        PrcGrd("BlkUni", IndRow).Value = If(CInt(BlkRec.Units) < BlkUni.Items.Count, BlkUni.Items(BlkRec.Units), Nothing) 'Units of Block record
                        PrcGrd("BlkExp", IndRow).Value = BlkRec.Explodable 'Explodable of Block record
                        ' Only Uniform is shown as ticked; any other BlockScaling value shows as
                        ' unticked.
                        PrcGrd("BlkScl", IndRow).Value = IIf(BlkRec.BlockScaling = Teigha.DatabaseServices.BlockScaling.Uniform, True, False) 'Uniform scaling of Block record
                        PrcGrd("BlkDes", IndRow).Value = BlkRec.Comments 'Description of Block record
                        PrcGrd.Rows(IndRow).Tag = BlkRec.ObjectId 'set data row tag (I think this is more useful than the name which can change)
                    End If
                End If
            End If
            RecCnt += 1 'bump
        Next
        ' Sorting reorders the rows after they are added, so handlers reach records through the
        ' row Tag and never through a row index.
        PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending) 'sort by name
        PrcGrd.AutoResizeColumns() 'neat trick, works great

        PrcGrd.ResumeLayout()
        ' With no current cell, the first row is not selected and the Toolbar actions that need a
        ' selection report an error until the user picks rows.
        PrcGrd.CurrentCell = Nothing 'Do not select a cell or show pesky curretn cell brackets (love it)
    End Sub


    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub TbrClo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrClo.Click
        'Logic applies to singular blocks ONLY
        If PrcGrd.SelectedRows.Count = 1 Then
            Dim SymTab As Teigha.DatabaseServices.BlockTable = DatBas.BlockTableId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead, False) 'next get the symbol table
            Dim BlkId As Teigha.DatabaseServices.ObjectId = PrcGrd.Rows(PrcGrd.CurrentCell.RowIndex).Tag
            Dim BlkOld As String = PrcGrd.Rows(PrcGrd.CurrentCell.RowIndex).Cells("BlkNam").Value
            ' The copy is named after the original with "-" and the result of DateTimeKey
            ' appended.
            Dim BlkNew As String = BlkOld & "-" & DateTimeKey(Nothing)
            ' If a block with that name already exists, nothing is copied and no message is shown.
            If Not SymTab.Has(BlkNew) Then
                ' Wblock writes the block's contents into a new database, and Insert adds that
                ' database back into the drawing as a new definition named BlkNew; the Using
                ' releases the temporary database.
                Dim BlkSav As Teigha.DatabaseServices.Database = DatBas.Wblock(BlkId)
                Using (BlkSav)
                    DatBas.Insert(BlkNew, BlkSav, True)
                End Using
                ' Suppresses RowEnter while the grid is rebuilt so the new definition appears in
                ' the list.
                IsInit = True
                ShowList()
                IsInit = False
            End If
        Else
            MsgBox("Multiple Rows Selected", vbExclamation, Me.Text)
        End If
    End Sub

    Private Sub TbrCln_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCln.Click
        If PrcGrd.SelectedRows.Count > 0 Then
            ' The progress bar gets one step for each selected row.
            ProgressInit(ActEdt, "Processing:", PrcGrd.SelectedRows.Count)
            For Each DatRow As DataGridViewRow In PrcGrd.SelectedRows
                Dim BlkLay As Teigha.DatabaseServices.BlockTableRecord = TrnAct.GetObject(DatRow.Tag, Teigha.DatabaseServices.OpenMode.ForWrite)
                For Each BlkRef As Teigha.DatabaseServices.ObjectId In BlkLay
                    ' Entities on locked layers are opened as well, so they are cleaned too.
                    Dim BlkEnt As Teigha.DatabaseServices.Entity = TrnAct.GetObject(BlkRef, Teigha.DatabaseServices.OpenMode.ForWrite, False, True)
                    'Check to clean some stuff
                    If ClnLay.Checked = True Then
                        ' When the layer option is ticked, every entity in the definition moves to
                        ' layer 0.
                        BlkEnt.LayerId = DatBas.LayerZero
                    End If
                    ' Each of the three settings changes a property only when its text matches one
                    ' of the listed cases; any other text leaves that property as it is.
                    Select Case ClnCol.Text
                        Case "ColorByBlock"
                            BlkEnt.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, ColorByBlock)
                        Case "ColorByLayer"
                            BlkEnt.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, ColorByLayer)
                    End Select
                    Select Case ClnLtp.Text
                        Case "LinetypeByBlock"
                            BlkEnt.Linetype = "BYBLOCK"
                        Case "LinetypeByLayer"
                            BlkEnt.Linetype = "BYLAYER"
                    End Select
                    Select Case ClnWgt.Text
                        Case "LineweightByBlock"
                            BlkEnt.LineWeight = Teigha.DatabaseServices.LineWeight.ByBlock
                        Case "LineweightByLayer"
                            BlkEnt.LineWeight = Teigha.DatabaseServices.LineWeight.ByLayer
                        Case "LineweightDefault"
                            BlkEnt.LineWeight = Teigha.DatabaseServices.LineWeight.ByLineWeightDefault
                    End Select
                Next
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
        Else
            SelectionError()
        End If
    End Sub


    Private Sub TbrDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrDel.Click
        If PrcGrd.SelectedRows.Count > 0 Then
            Dim StrMsg As String = ""
            ' The message shows the count of selected rows before anything is erased.
            StrMsg = StrMsg & "Are you sure you want to delete these (" & PrcGrd.SelectedRows.Count.ToString & ") blocks?" & vbCrLf
            StrMsg = StrMsg & vbCrLf
            StrMsg = StrMsg & "This will remove all references (inserts) in all blocks" & vbCrLf
            StrMsg = StrMsg & "and layouts as part of the purging process !!!" & vbCrLf
            Dim RetVal As MsgBoxResult = MsgBox(StrMsg, vbYesNo, Me.Text)
            If RetVal = vbYes Then
                ' Every record in the block table is scanned, layouts included, so references
                ' inside other blocks and on layouts are found.
                Dim SymTab As Teigha.DatabaseServices.BlockTable = TrnAct.GetObject(Me.DatBas.BlockTableId, Teigha.DatabaseServices.OpenMode.ForRead, False)
                For Each DatRow As DataGridViewRow In PrcGrd.SelectedRows
                    Dim blkRec As Teigha.DatabaseServices.BlockTableRecord = TrnAct.GetObject(DatRow.Tag, Teigha.DatabaseServices.OpenMode.ForWrite)
                    'Purge with Each
                    For Each BtrId As Teigha.DatabaseServices.ObjectId In SymTab
                        ' Entities on locked layers are opened for write as well, so their
                        ' references are erased too.
                        Dim BlkTmp As Teigha.DatabaseServices.BlockTableRecord = TrnAct.GetObject(BtrId, Teigha.DatabaseServices.OpenMode.ForRead, False, True)
                        For Each BlkChd As Teigha.DatabaseServices.ObjectId In BlkTmp
                            Dim BlkEnt As Teigha.DatabaseServices.Entity = TrnAct.GetObject(BlkChd, Teigha.DatabaseServices.OpenMode.ForWrite, False, True)
                            If TypeOf (BlkEnt) Is Teigha.DatabaseServices.BlockReference Then 'is block reference
                                Dim BlkRef As Teigha.DatabaseServices.BlockReference = BlkEnt
                                ' Only references that point at the definition being deleted are
                                ' erased; after all of them are gone the definition itself is
                                ' erased.
                                If BlkRef.BlockTableRecord = blkRec.ObjectId Then
                                    BlkEnt.Erase()
                                End If
                            End If
                        Next
                    Next
                    blkRec.Erase()
                    ' The row is removed in the same pass so the grid matches the pending
                    ' deletions.
                    PrcGrd.Rows.Remove(DatRow)
                Next
                ' The attribute list and preview may show a deleted block, so both are cleared.
                AttLst.Items.Clear() 'clear the attribute description list
                PrvImg.Visible = False 'clear the preview image
                PrcGrd.CurrentCell = Nothing 'No cell selected please ever again, mr. graphic
            End If
        Else
            SelectionError()
        End If
    End Sub

    Private Sub TbrDim_Click(sender As Object, e As EventArgs) Handles TbrDim.Click
        Using dlgLdr As New OpenFileDialog
            dlgLdr.Filter = "Comma Separated Values File (*.csv)|*.csv"
            dlgLdr.Title = "Select File"
            Dim RetVal As DialogResult = dlgLdr.ShowDialog
            If RetVal = Windows.Forms.DialogResult.OK Then
                Dim CsvNam As String = dlgLdr.FileName
                ' First load reference into symbol table for access elsewhere
                Dim SymTab As Teigha.DatabaseServices.BlockTable = DatBas.BlockTableId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
                Using myReader As New System.IO.StreamReader(CsvNam, System.Text.Encoding.Default)
                    Do While myReader.Peek() >= 0
                        Dim CurLin As String = myReader.ReadLine()
                        Dim CurRow() As String = CurLin.Split(","c)
                        ' Lines with fewer than two fields are skipped and fields after the second
                        ' are ignored, so a description containing a comma is cut at it;
                        ' "DOOR,Single door" gives name DOOR and description "Single door".
                        If CurRow.Length < 2 Then Continue Do
                        Dim CurNam As String = CurRow(0)
                        Dim CurDes As String = CurRow(1)
                        If PrcGrd.Rows.Count > 0 Then
                            For IndRow As Integer = 0 To PrcGrd.Rows.Count - 1
                                ' Names are compared ignoring case, and only the first matching
                                ' row is updated because of Exit For.
                                If CurNam.ToUpper = PrcGrd("BlkNam", IndRow).Value.ToString.ToUpper Then
                                    Dim BlkLay As Teigha.DatabaseServices.BlockTableRecord = TrnAct.GetObject(PrcGrd.Rows(IndRow).Tag, Teigha.DatabaseServices.OpenMode.ForWrite)
                                    ' Both the cell and the record's Comments are set, so the grid
                                    ' stays in step with the pending change.
                                    PrcGrd("BlkDes", IndRow).Value = CurDes 'set grid value
                                    BlkLay.Comments = CurDes 'set block value
                                    Exit For
                                End If
                            Next
                        End If
                    Loop
                    myReader.Close()
                End Using
            End If
        End Using
    End Sub

    Private Sub TbrDex_Click(sender As Object, e As EventArgs) Handles TbrDex.Click
        Using svrSav As New SaveFileDialog
            svrSav.Filter = "Comma Separated Values File (*.csv)|*.csv"
            svrSav.Title = "Designate Output File"
            Dim RetVal As DialogResult = svrSav.ShowDialog
            If RetVal = Windows.Forms.DialogResult.OK Then
                Dim OutFil As String = svrSav.FileName
                Using MyWriter As New System.IO.StreamWriter(OutFil, False, System.Text.Encoding.Default)
                    ' Writes every row, not only the selected ones, in current grid order.
                    For IndRow As Integer = 0 To PrcGrd.Rows.Count - 1
                        Dim BlkNam As String = PrcGrd("BlkNam", IndRow).Value.ToString
                        ' Commas are removed from the description so each line splits back into
                        ' exactly two fields on import; "Door, single" is written as "Door
                        ' single".
                        Dim BlkDes As String = PrcGrd("BlkDes", IndRow).Value.ToString.Replace(",", "")
                        MyWriter.WriteLine(BlkNam & "," & BlkDes)
                    Next
                    MyWriter.Close()
                End Using
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Applies to every row, not only the selected ones, and updates both the checkbox and the
    ''' record.
    ''' </summary>
    Private Sub TbrEx0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrEx0.Click
        For IndRow As Integer = 0 To PrcGrd.RowCount - 1
            PrcGrd("BlkExp", IndRow).Value = False
            Dim BlkLay As Teigha.DatabaseServices.BlockTableRecord = TrnAct.GetObject(PrcGrd.Rows(IndRow).Tag, Teigha.DatabaseServices.OpenMode.ForWrite)
            BlkLay.Explodable = False 'set value per block
        Next
    End Sub

    ''' <summary>
    ''' Applies to every row, not only the selected ones, and updates both the checkbox and the
    ''' record.
    ''' </summary>
    Private Sub TbrEx1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrEx1.Click
        For IndRow As Integer = 0 To PrcGrd.RowCount - 1
            PrcGrd("BlkExp", IndRow).Value = True
            Dim BlkLay As Teigha.DatabaseServices.BlockTableRecord = TrnAct.GetObject(PrcGrd.Rows(IndRow).Tag, Teigha.DatabaseServices.OpenMode.ForWrite)
            BlkLay.Explodable = True 'set value per block
        Next
    End Sub

    Private Sub TbrExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExp.Click
        If PrcGrd.SelectedRows.Count > 0 Then
            Using BlkFol As New FolderBrowserDialog
            BlkFol.Description = "Output Folder"
            BlkFol.ShowNewFolderButton = False
            Dim RetVal As DialogResult = BlkFol.ShowDialog
            If RetVal = Windows.Forms.DialogResult.OK Then
                Dim SymTab As Teigha.DatabaseServices.BlockTable = TrnAct.GetObject(Me.DatBas.BlockTableId, Teigha.DatabaseServices.OpenMode.ForRead, False)
                For Each DatRow As DataGridViewRow In PrcGrd.SelectedRows
                    Dim BlkLay As Teigha.DatabaseServices.BlockTableRecord = TrnAct.GetObject(DatRow.Tag, Teigha.DatabaseServices.OpenMode.ForWrite)
                    ' Each block is saved as a .dwg file in the chosen folder, named after the
                    ' block, and replaces any file of that name.
                    Dim BlkPat As String = BlkFol.SelectedPath & "/" & BlkLay.Name & ".dwg" 'create path file for export
                    Dim BlkBrk As Teigha.DatabaseServices.Database = DatBas.Wblock(BlkLay.ObjectId)
                    Using (BlkBrk) 'new block database (size optimized)
                        ' The block's preview icon, when it has one, becomes the saved file's
                        ' thumbnail.
                        If BlkLay.PreviewIcon IsNot Nothing Then BlkBrk.ThumbnailBitmap = BlkLay.PreviewIcon 'set preview thumbnail
                        BlkBrk.SaveAs(BlkPat, Teigha.DatabaseServices.DwgVersion.Current)
                    End Using
                Next
            End If
            End Using
        Else
            SelectionError()
        End If
    End Sub

    Private Sub TbrImp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrImp.Click
        Using dlgLdr As New OpenFileDialog
        dlgLdr.Filter = "Drawing Files (*.dwg)|*.dwg"
        dlgLdr.Title = "Select Files"
        dlgLdr.Multiselect = True
        Dim RetVal As DialogResult = dlgLdr.ShowDialog
        If RetVal = Windows.Forms.DialogResult.OK Then
            For Each BlkDwg As String In dlgLdr.FileNames
                Dim BlkNam As String = Path.GetFileNameWithoutExtension(BlkDwg)
                ' A new database with no default drawing receives each selected file, which is
                ' then read for its contents.
                Using BlkLay As New Teigha.DatabaseServices.Database(False, True)
                    BlkLay.ReadDwgFile(BlkDwg, FileShare.Read, True, "")
                    ' Each file becomes a block definition named after the file name without its
                    ' extension.
                    DatBas.Insert(BlkNam, BlkLay, False) 'insert into the Active Work Drawing database
                End Using
            Next
            ' Suppresses RowEnter during the rebuild so the imported blocks appear in the grid.
            IsInit = True
            ShowList()
            IsInit = False
        End If
        End Using
    End Sub

    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

    ''' <summary>
    ''' Applies to every row, not only the selected ones, and sets both the checkbox and
    ''' BlockScaling to Any.
    ''' </summary>
    Private Sub TbrSc0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSc0.Click
        For IndRow As Integer = 0 To PrcGrd.RowCount - 1
            PrcGrd("BlkScl", IndRow).Value = False
            Dim BlkLay As Teigha.DatabaseServices.BlockTableRecord = TrnAct.GetObject(PrcGrd.Rows(IndRow).Tag, Teigha.DatabaseServices.OpenMode.ForWrite)
            BlkLay.BlockScaling = Teigha.DatabaseServices.BlockScaling.Any 'set value per block
        Next
    End Sub

    ''' <summary>
    ''' Applies to every row, not only the selected ones, and sets both the checkbox and
    ''' BlockScaling to Uniform.
    ''' </summary>
    Private Sub TbrSc1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSc1.Click
        For IndRow As Integer = 0 To PrcGrd.RowCount - 1
            PrcGrd("BlkScl", IndRow).Value = True
            Dim BlkLay As Teigha.DatabaseServices.BlockTableRecord = TrnAct.GetObject(PrcGrd.Rows(IndRow).Tag, Teigha.DatabaseServices.OpenMode.ForWrite)
            BlkLay.BlockScaling = Teigha.DatabaseServices.BlockScaling.Uniform 'set value per block
        Next
    End Sub
End Class
