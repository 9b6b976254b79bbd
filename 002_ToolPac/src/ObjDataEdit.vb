' Links drawing entities to rows of an in-memory DataSet and moves that data to and from xlsx
' workbooks through ClosedXML. Each entity maps to a table named by GetTableName and to a row
' found by its HANDLE text. Export fills columns from block attributes, text, dimension text or
' polyline area and length, as the option checkboxes allow. Import writes row values back onto the
' same entities. Selecting one entity in the drawing triggers RecChanged, which shows its row for
' editing; RecSav stores the edits. ActDatSet is created by New or Load and is assumed by most
' handlers, so those run only after it exists.
Imports System.ComponentModel
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.EditorInput
Imports IntelliCAD.DatabaseServices
Imports IntelliCAD.ApplicationServices

Public Class ObjDataEdit

    ''' <summary>
    ''' Path of the workbook last loaded or saved. When it is empty, Save asks for a file name; New
    ''' resets it.
    ''' </summary>
    Private CurFil As String = ""
    ''' <summary>
    ''' Handle of the entity last highlighted by ShowObject, kept so the next call can unhighlight
    ''' it.
    ''' </summary>
    Private LstSho As String = ""

    ''' <summary>
    ''' Entity currently shown in RecGrd. RecChanged resets it on every selection change, and RecSav
    ''' does nothing unless it is valid.
    ''' </summary>
    Private ActOid As ObjectId = ObjectId.Null
    ''' <summary>
    ''' Registry section for the option checkboxes, and the help key passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "ObjDatMgr"
    ''' <summary>
    ''' DataSets stored by the drawing's FingerprintGuid. New and Load replace any earlier entry for
    ''' the same drawing.
    ''' </summary>
    Private ActDatDic As New Generic.Dictionary(Of String, DataSet)
    ''' <summary>
    ''' Active DataSet. It stays Nothing until New or Load runs.
    ''' </summary>
    Private ActDatSet As DataSet

#Region "Document Monitoring"

    ''' <summary>
    ''' Hooks only the document that is active at the moment of the call. It runs at form load and
    ''' again on each DocumentCreated event. Disposal unhooks every open document.
    ''' </summary>
    Private Sub AddDocEvents()
        AddHandler IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.ImpliedSelectionChanged, AddressOf RecChanged
    End Sub

    Private Sub DocCreated(ByVal sender As System.Object, ByVal e As IntelliCAD.ApplicationServices.DocumentCollectionEventArgs)
        AddDocEvents()
    End Sub

#End Region

#Region "Drawing Load/Create/Save Button Events"

    ''' <summary>
    ''' CheckLoadData replaces ActDatSet with the chosen workbook's contents, and the path is then
    ''' remembered for Save.
    ''' </summary>
    Private Sub DatLod_Click(sender As Object, e As EventArgs) Handles DatLod.Click
        Using Dlg As New OpenFileDialog
            Dlg.Filter = "OpenXML Spreadsheets (*.xlsx)|*.xlsx"
            Dlg.Title = "Select Spreadsheet File"
            Dlg.InitialDirectory = DwgPath(ActEdt)

            If Dlg.ShowDialog = DialogResult.OK Then
                CheckLoadData(Dlg.FileName)
                CurFil = Dlg.FileName
            End If
        End Using
    End Sub

    Private Sub DatNew_Click(sender As Object, e As EventArgs) Handles DatNew.Click
        ' Starts an empty DataSet that has no tables. Export later creates tables on demand.
        ActDatSet = New DataSet

        ' The name comes from the drawing path. For example, "C:\x\site.dwg" is upper-cased to
        ' "C:\X\SITE.DWG", the Replace gives "C:\X\SITE", and the result is "SITE".
        ActDatSet.DataSetName = IO.Path.GetFileNameWithoutExtension(FullName(ActEdt).ToUpper.Replace(".DWG", ""))

        If Not ActDatDic.ContainsKey(ActDbs.FingerprintGuid) Then
            ActDatDic.Add(ActDbs.FingerprintGuid, ActDatSet)
        Else
            ActDatDic(ActDbs.FingerprintGuid) = ActDatSet
        End If

        ' Clears both grids so nothing still points at rows of the discarded DataSet.
        RecGrd.Rows.Clear()

        ShtSel.SelectedIndex = -1
        ShtGrd.DataSource = Nothing

        ' Forces the next Save to ask for a file instead of overwriting the old workbook.
        CurFil = ""
    End Sub

    Private Sub DatSav_Click(sender As Object, e As EventArgs) Handles DatSav.Click
        ' With a remembered path, Save writes straight to it. Otherwise the user picks a file.
        If IsValid(CurFil) = False Then
            Using Dlg As New SaveFileDialog
                Dlg.Filter = "OpenXML Spreadsheets (*.xlsx)|*.xlsx"
                Dlg.Title = "Select Spreadsheet File"

                If IsValid(CurFil) = True Then
                    Dlg.InitialDirectory = IO.Path.GetDirectoryName(CurFil)
                    Dlg.FileName = CurFil
                Else
                    ' Suggests the drawing's folder and the drawing path with its extension
                    ' swapped, so "Site.dwg" becomes "Site.xlsx".
                    Dlg.InitialDirectory = DwgPath(ActEdt)
                    Dlg.FileName = IO.Path.ChangeExtension(DwgFull(ActEdt), ".xlsx")
                End If

                If Dlg.ShowDialog = DialogResult.OK Then
                    CheckSaveData(Dlg.FileName)
                    CurFil = Dlg.FileName
                End If
            End Using
        Else
            CheckSaveData(CurFil)
        End If
    End Sub

    Private Sub DatXml_Click(sender As Object, e As EventArgs) Handles DatXml.Click
        ' Nothing is written until New or Load has created ActDatSet. Files go next to the
        ' drawing with the extension appended, so "Site.dwg" gives "Site.dwg.xsd" and
        ' "Site.dwg.xml".
        If ActDatSet IsNot Nothing AndAlso IsValid(ActDatSet.DataSetName) Then
            ActDatSet.WriteXmlSchema(FullName(ActEdt) & ".xsd")
            ActDatSet.WriteXml(FullName(ActEdt) & ".xml")
        End If
    End Sub

    Private Sub ShtSel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ShtSel.SelectedIndexChanged
        If ShtSel.SelectedIndex > -1 Then
            ' Binds the whole table named by the combo text. Edits in ShtGrd change ActDatSet
            ' directly.
            ShtGrd.DataSource = ActDatSet.Tables(ShtSel.Text)

            If ShtGrd.Columns.Contains("HANDLE") Then
                ' HANDLE is the key that ties a row to an entity, so it is locked against editing.
                ShtGrd.Columns("HANDLE").ReadOnly = True
            End If

            ShtGrd.AutoResizeColumns()

            ShtButtons(True)
        End If
    End Sub

    Private Sub MainForm_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Saves each option checkbox under ToolPac\ObjDatMgr so the next form load restores it.
        RegPutValue("ToolPac", ObjKey, "BlkAtt", BlkAtt.Checked)
        RegPutValue("ToolPac", ObjKey, "DimTxt", DimTxt.Checked)
        RegPutValue("ToolPac", ObjKey, "MtxCon", MtxCon.Checked)
        RegPutValue("ToolPac", ObjKey, "PlnAre", PlnAre.Checked)
        RegPutValue("ToolPac", ObjKey, "PlnLen", PlnLen.Checked)
        RegPutValue("ToolPac", ObjKey, "TxtCon", TxtCon.Checked)

        RemoveHandler IntelliCAD.ApplicationServices.Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated

        ' Removes RecChanged from every open document, whichever one was hooked.
        For Each Doc As Document In IntelliCAD.ApplicationServices.Core.Application.DocumentManager
            RemoveHandler Doc.ImpliedSelectionChanged, AddressOf RecChanged
        Next
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The title gets the "ToolPac" prefix only when no debugger is attached.
        If Debugger.IsAttached = False Then Me.Text = "ToolPac " & Me.Text

        BlkAtt.Checked = RegGetValue("ToolPac", ObjKey, "BlkAtt", True)
        DimTxt.Checked = RegGetValue("ToolPac", ObjKey, "DimTxt", True)
        MtxCon.Checked = RegGetValue("ToolPac", ObjKey, "MtxCon", True)
        PlnAre.Checked = RegGetValue("ToolPac", ObjKey, "PlnAre", True)
        ' Every option defaults to on except polyline length.
        PlnLen.Checked = RegGetValue("ToolPac", ObjKey, "PlnLen", False)
        TxtCon.Checked = RegGetValue("ToolPac", ObjKey, "TxtCon", True)

        AddHandler IntelliCAD.ApplicationServices.Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated

        ' Record and sheet buttons stay disabled until RecChanged finds a table or a sheet is
        ' chosen.
        RecButtons(False)
        ShtButtons(False)

        AddDocEvents()
    End Sub

#End Region

#Region "Drawing Export/Import Button Events"

    Private Sub DatExp_Click(sender As Object, e As EventArgs) Handles DatExp.Click
        ' Needs a DataSet from New or Load, since tables are added to it.
        If ActDatSet Is Nothing Then Exit Sub

        ' The form is disabled while the user selects in the drawing, then re-enabled on every
        ' path below.
        Me.Enabled = False

        AppActivate(Caption(ActEdt))
        ShowPrompt(ActEdt)

        Dim SelTyp As New List(Of TypedValue)
        ' A DxfCode.Start filter of "*" matches every entity type, so the selection is not
        ' restricted.
        SelTyp.Add(New TypedValue(DxfCode.Start, "*"))
        ActEdt.WriteMessage(vbLf & "DS> Select Objects to Export & Link ...")
        Dim SelFtr As New SelectionFilter(SelTyp.ToArray)

        Dim SlcDef As PromptSelectionResult = ActEdt.GetSelection(SelFtr)
        If SlcDef.Status = Teigha.EditorInput.PromptStatus.OK Then
            ' Entities are opened only ForRead here. The transaction is committed after the lock's
            ' Using block has closed.
            Using TmpTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Using DocLck As DocumentLock = ActDoc.LockDocument
                    ProgressInit(ActEdt, "Processing:", SlcDef.Value.GetObjectIds.Length)

                    For Each ObjOid As ObjectId In SlcDef.Value.GetObjectIds
                        Dim CklEnt As Entity = ObjOid.GetObject(OpenMode.ForRead)
                        Dim TypNam As String = CklEnt.GetType.ToString.SplitLast("")
                        Dim TblNam As String = GetTableName(CklEnt)

                        ' One table per block name or entity type, created the first time such an
                        ' entity is exported.
                        If ActDatSet.Tables.Contains(TblNam) = False Then ActDatSet.Tables.Add(TblNam)

                        ' HANDLE must exist before the Select below, which filters on it.
                        ColumnCheckAdd(ActDatSet.Tables(TblNam), "HANDLE", GetType(String))

                        Dim HndStr As String = ObjOid.Handle.ToString
                        Dim HndRow As DataRow = Nothing

                        ' A new entity gets a fresh row. An entity exported before reuses its row,
                        ' so re-exporting updates values instead of adding duplicates.
                        Dim HndFnd() As DataRow = ActDatSet.Tables(TblNam).Select("HANDLE = '" & HndStr & "'")

                        If HndFnd.Length = 0 Then
                            HndRow = ActDatSet.Tables(TblNam).Rows.Add
                            HndRow("HANDLE") = HndStr
                        ElseIf HndFnd.Length = 1 Then
                            HndRow = HndFnd(0)
                        End If

                        ' Columns are added only when needed. The checkboxes decide which values
                        ' are taken from each entity kind.
                        If TypeOf CklEnt Is BlockReference Then
                            Dim BlkRef As BlockReference = CklEnt

                            If BlkAtt.Checked = True Then
                                ' Each attribute key becomes its own String column. Blocks with
                                ' the same name share a table, so their tags gather into one
                                ' column set.
                                Dim AttLst As Generic.Dictionary(Of String, String) = GetAttributes(BlkRef)

                                For Each AttRef As Generic.KeyValuePair(Of String, String) In AttLst
                                    ColumnCheckAdd(ActDatSet.Tables(TblNam), AttRef.Key, GetType(String))
                                    HndRow(AttRef.Key) = AttRef.Value
                                Next
                            End If
                        ElseIf TypeOf CklEnt Is Dimension Then
                            Dim DimEnt As Dimension = CklEnt

                            If DimTxt.Checked = True Then
                                ColumnCheckAdd(ActDatSet.Tables(TblNam), "TEXT", GetType(String))
                                ' TEXT holds the Text of the MText that SupExtDimension.Mtext
                                ' returns for this dimension.
                                HndRow("TEXT") = SupExtDimension.Mtext(DimEnt).Text
                            End If
                        ElseIf TypeOf CklEnt Is MText Then
                            Dim MTxt As MText = CklEnt

                            If MtxCon.Checked = True Then
                                ColumnCheckAdd(ActDatSet.Tables(TblNam), "TEXT", GetType(String))
                                HndRow("TEXT") = MTxt.Text
                            End If
                        ElseIf TypeOf CklEnt Is Polyline Then
                            Dim Plin As Polyline = CklEnt

                            If PlnAre.Checked = True Then
                                ' AREA and LENGTH are Double columns. RecSav treats them
                                ' differently from text when writing edits back.
                                ColumnCheckAdd(ActDatSet.Tables(TblNam), "AREA", GetType(Double))
                                HndRow("AREA") = Plin.Area
                            End If

                            If PlnLen.Checked = True Then
                                ColumnCheckAdd(ActDatSet.Tables(TblNam), "LENGTH", GetType(Double))
                                HndRow("LENGTH") = Plin.Length
                            End If
                        ElseIf TypeOf CklEnt Is DBText Then
                            Dim DbTxt As DBText = CklEnt

                            If TxtCon.Checked = True Then
                                ColumnCheckAdd(ActDatSet.Tables(TblNam), "TEXT", GetType(String))
                                HndRow("TEXT") = DbTxt.TextString
                            End If
                        End If

                        ProgressBump(ActEdt)
                    Next
                End Using

                ProgressStop(ActEdt)
                TmpTrn.Commit()
            End Using

            ' Export may have created new tables, so the sheet list is rebuilt.
            FillDropDowns()
        End If

        Me.Enabled = True

        ShowPrompt(ActEdt)
    End Sub

    Private Sub DatImp_Click(sender As Object, e As EventArgs) Handles DatImp.Click
        ' Works without a DataSet check; the ActDatSet.Tables lookups below assume one exists.
        Me.Enabled = False

        AppActivate(Caption(ActEdt))
        ShowPrompt(ActEdt)

        Dim SelTyp As New List(Of TypedValue)
        SelTyp.Add(New TypedValue(DxfCode.Start, "*"))
        ActEdt.WriteMessage(vbLf & "DS> Select Objects to Import Data ...")
        Dim SelFtr As New SelectionFilter(SelTyp.ToArray)

        Dim SlcDef As PromptSelectionResult = ActEdt.GetSelection(SelFtr)
        If SlcDef.Status = Teigha.EditorInput.PromptStatus.OK Then
            Using TmpTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Using DocLck As DocumentLock = ActDoc.LockDocument
                    ProgressInit(ActEdt, "Processing:", SlcDef.Value.GetObjectIds.Length)

                    For Each CklOid As ObjectId In SlcDef.Value.GetObjectIds
                        ' Entities are opened ForWrite because row values are written onto them.
                        ' Only entities with a table and exactly one matching row are changed.
                        Dim CklEnt As Entity = CklOid.GetObject(OpenMode.ForWrite)
                        Dim TypNam As String = CklEnt.GetType.ToString.SplitLast("")
                        Dim TblNam As String = GetTableName(CklEnt)

                        If ActDatSet.Tables.Contains(TblNam) = True Then
                            Dim HndStr As String = CklOid.Handle.ToString

                            Dim DatRow() As DataRow = ActDatSet.Tables(TblNam).Select("HANDLE = '" & HndStr & "'")

                            If DatRow.Length = 1 Then
                                Dim Rowdr As DataRow = DatRow(0)

                                If TypeOf CklEnt Is BlockReference Then
                                    Dim BlkRef As BlockReference = CklEnt
                                    If BlkAtt.Checked = True Then
                                        ' Builds tag-to-value pairs from every non-null column of
                                        ' the row, HANDLE included, with names upper-cased. When
                                        ' two column names differ only by case, the first one
                                        ' wins.
                                        Dim AttLst As New Generic.Dictionary(Of String, String)

                                        For Each Collum As DataColumn In ActDatSet.Tables(TblNam).Columns
                                            If AttLst.ContainsKey(Collum.ColumnName.ToUpper) = False AndAlso IsDBNull(Rowdr.Item(Collum.ColumnName)) = False Then
                                                AttLst(Collum.ColumnName.ToUpper) = Rowdr.Item(Collum.ColumnName)
                                            End If
                                        Next

                                        ' SetAttributes receives every non-null column of the row,
                                        ' including HANDLE.
                                        SetAttributes(BlkRef, AttLst)
                                    End If
                                ElseIf TypeOf CklEnt Is Dimension Then
                                    Dim DimEnt As Dimension = CklEnt
                                    If DimTxt.Checked = True Then
                                        If ActDatSet.Tables(TblNam).Columns.Contains("TEXT") = True Then
                                            ' Dimensions get the TEXT value as DimensionText,
                                            ' MText as Contents and DBText as TextString. A null
                                            ' TEXT cell leaves the entity unchanged.
                                            If IsDBNull(Rowdr.Item("TEXT")) = False Then DimEnt.DimensionText = Rowdr.Item("TEXT")
                                        End If
                                    End If
                                ElseIf TypeOf CklEnt Is MText Then
                                    Dim MTxt As MText = CklEnt
                                    If MtxCon.Checked = True Then
                                        If ActDatSet.Tables(TblNam).Columns.Contains("TEXT") = True Then
                                            If IsDBNull(Rowdr.Item("TEXT")) = False Then MTxt.Contents = Rowdr.Item("TEXT")
                                        End If
                                    End If
                                ElseIf TypeOf CklEnt Is Polyline Then
                                ElseIf TypeOf CklEnt Is DBText Then
                                    Dim DbTxt As DBText = CklEnt
                                    If TxtCon.Checked = True Then
                                        If ActDatSet.Tables(TblNam).Columns.Contains("TEXT") = True Then
                                            If IsDBNull(Rowdr.Item("TEXT")) = False Then DbTxt.TextString = Rowdr.Item("TEXT")
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ProgressBump(ActEdt)
                    Next
                End Using

                ProgressStop(ActEdt)
                TmpTrn.Commit()
            End Using

            FillDropDowns()
        End If

        Me.Enabled = True

        ShowPrompt(ActEdt)
    End Sub

    Private Sub RecGrd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles RecGrd.CellEndEdit
        ' Edited cells turn red as a visual mark. The colour goes away when RecChanged rebuilds
        ' the grid.
        RecGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub TxtCon_TabIndexChanged(sender As Object, e As EventArgs) Handles TabCon.SelectedIndexChanged
        ' Opening the second tab rebuilds the sheet list and unbinds the grid, so a sheet must be
        ' chosen again.
        If TabCon.SelectedIndex = 1 AndAlso ActDatSet IsNot Nothing Then
            FillDropDowns()
            ShtSel.SelectedIndex = -1
            ShtGrd.DataSource = Nothing
        End If
    End Sub

#End Region

#Region "Record Edit Button/Grid Events"

    Private Sub RecAdd_Click(sender As Object, e As EventArgs) Handles RecAdd.Click
        ' An empty name does nothing. RecLab.Text holds the table name of the record being shown.
        Dim FldNam As String = InputWindow("Field Name", "Data Connect", "")
        If FldNam.Length > 0 Then
            If ActDatSet.Tables(RecLab.Text).Columns.Contains(FldNam) = False Then
                ActDatSet.Tables(RecLab.Text).Columns.Add(FldNam, GetType(String))
                For LopC As Integer = 0 To ActDatSet.Tables(RecLab.Text).Rows.Count - 1
                    ' Existing rows get "" in the new column, so they hold an empty string instead
                    ' of DBNull.
                    ActDatSet.Tables(RecLab.Text).Rows(LopC).Item(FldNam) = ""
                Next

                RecGrd.Rows.Add(FldNam, "")
                ' Scrolls the new field into view, since it is added as the last grid row.
                RecGrd.FirstDisplayedScrollingRowIndex = RecGrd.RowCount - 1
            Else
                MsgBox("Field Already Exists", MsgBoxStyle.Exclamation, Me.Text)
            End If
        End If

        RecGrd.Focus()
    End Sub

    Private Sub RecChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Ignored until New or Load has created a DataSet. The display is cleared first, so a
        ' selection of zero or several entities leaves the grid empty and the buttons disabled.
        If ActDatSet IsNot Nothing Then
            RecLab.Text = ""
            RecGrd.Rows.Clear()
            RecButtons(False)
            ActOid = ObjectId.Null

            Dim SltPmt As PromptSelectionResult = ActEdt.SelectImplied()
            If SltPmt.Value IsNot Nothing Then
                ' A record is shown only when exactly one entity is selected.
                If SltPmt.Value.GetObjectIds.Length = 1 Then
                    Using TmpTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                        Using DocLck As DocumentLock = ActDoc.LockDocument
                            ActOid = SltPmt.Value.GetObjectIds()(0)
                            Dim ChkEnt As Entity = ActOid.GetObject(OpenMode.ForRead)
                            Dim HndStr As String = ChkEnt.Handle.ToString
                            Dim TblNam As String = GetTableName(ChkEnt)

                            If ActDatSet.Tables.Contains(TblNam) Then
                                ' Column names are looked up case-insensitively here, so "Handle"
                                ' matches the HANDLE column.
                                Dim FndRow() As DataRow = ActDatSet.Tables(TblNam).Select("Handle = '" & HndStr & "'")
                                If FndRow.Length = 1 Then
                                    ' Grid rows follow column order. For exported tables, row 0 is
                                    ' HANDLE, which RecSav and RecSho rely on. DBNull is shown as
                                    ' "".
                                    For LopC As Integer = 0 To FndRow(0).ItemArray.Length - 1
                                        Dim FldNam As String = ActDatSet.Tables(TblNam).Columns(LopC).ColumnName
                                        Dim FldVal As String = ""

                                        If IsDBNull(FndRow(0)(LopC)) = False Then
                                            FldVal = FndRow(0)(LopC)
                                        End If

                                        RecGrd.Rows.Add(FldNam, FldVal)
                                    Next
                                    ' Leaves no cell selected, so RecDel does nothing until the
                                    ' user picks a field.
                                    RecGrd.CurrentCell = Nothing
                                End If

                                RecLab.Text = TblNam

                                ' Buttons are enabled whenever the table exists, even if no row
                                ' matched this entity.
                                RecButtons(True)
                            End If
                        End Using

                        TmpTrn.Commit()
                    End Using
                End If
            End If
        End If
    End Sub

    Private Sub RecDel_Click(sender As Object, e As EventArgs) Handles RecDel.Click
        If RecGrd.CurrentCell Is Nothing Then Exit Sub

        Dim FldNam As String = RecGrd(0, RecGrd.CurrentCell.RowIndex).Value

        ' Deleting removes the column from every row of the table, not just this record. HANDLE is
        ' refused in any letter case because it links rows to entities.
        If FldNam.ToUpper.Equals("HANDLE") = False Then
            If ActDatSet.Tables(RecLab.Text).Columns.Contains(FldNam) = True Then
                ActDatSet.Tables(RecLab.Text).Columns.Remove(FldNam)
                RecGrd.Rows.RemoveAt(RecGrd.CurrentCell.RowIndex)
            End If
        Else
            MsgBox("Cannot Delete Handle Field", MsgBoxStyle.Exclamation, "DataConnect")
        End If
    End Sub

    Private Sub RecExl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RecExl.Click
        SendToExcel(RecGrd, False)
    End Sub

    Private Sub RecPrt_Click(sender As Object, e As EventArgs) Handles RecBro.Click
        SendToBrowser(RecGrd)
    End Sub

    Private Sub RecSav_Click(sender As Object, e As EventArgs) Handles RecSav.Click
        If ActOid.IsValid = True Then
            ' Grid row 0 holds the handle value, which finds the DataSet row. The loop below
            ' starts at 1 so it never rewrites HANDLE.
            Dim HndStr As String = RecGrd(1, 0).Value
            Dim FndRow() As DataRow = ActDatSet.Tables(RecLab.Text).Select("Handle = '" & HndStr & "'")

            If FndRow.Length = 1 Then
                ' Grid values are written back as strings. A Double column is cleared by a blank
                ' value and keeps its value when the text is not a number.
                For LopC As Integer = 1 To RecGrd.RowCount - 1
                    Dim ColNam As String = RecGrd(0, LopC).Value
                    Dim FldVal As String = RecGrd(1, LopC).Value

                    ' For example, in the Double column AREA, "12.5" is stored as 12.5, "" clears
                    ' the cell to DBNull, and "abc" leaves the old value. Changes stay in the
                    ' DataSet until Save writes the workbook.
                    If FndRow(0).Table.Columns(ColNam).DataType Is GetType(Double) AndAlso IsNumeric(FldVal) = False Then
                        If String.IsNullOrEmpty(FldVal) Then FndRow(0).Item(ColNam) = DBNull.Value
                    Else
                        FndRow(0).Item(ColNam) = FldVal
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub RecSho_Click(sender As Object, e As EventArgs) Handles RecSho.Click
        If RecGrd.RowCount > 0 Then
            ' Treats grid row 0 as the handle, as set up by RecChanged.
            Dim ChkHnd As String = RecGrd(1, 0).Value.ToString

            ShowObject(ChkHnd)
        End If
    End Sub

    Private Sub RecTbl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RecTbl.Click
        ' SendToTable runs while the active document is locked.
        Using DocLck As DocumentLock = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument
            SendToTable(RecGrd)
        End Using
    End Sub

    Private Sub RecWrd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RecWrd.Click
        SendToWord(RecGrd, False)
    End Sub

    Private Sub RecButtons(ByVal SetSta As Boolean)
        ' All record-tab actions are switched together, since each needs a record shown by
        ' RecChanged.
        RecSav.Enabled = SetSta
        RecAdd.Enabled = SetSta
        RecDel.Enabled = SetSta
        RecSho.Enabled = SetSta
        RecBro.Enabled = SetSta
        RecTbl.Enabled = SetSta
        RecWrd.Enabled = SetSta
        RecExl.Enabled = SetSta
    End Sub

#End Region

#Region "Sheet Data Grid Button/Grid Events"

    Private Sub ShtExl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShtExl.Click
        SendToExcel(ShtGrd, False)
    End Sub

    Private Sub ShtPrt_Click(sender As Object, e As EventArgs) Handles ShtBro.Click
        SendToBrowser(ShtGrd)
    End Sub

    Private Sub ShtSho_Click(sender As Object, e As EventArgs) Handles ShtSho.Click
        If ShtGrd.RowCount > 0 Then
            ' Uses column 0 of the current row as the handle. This holds for exported tables,
            ' where HANDLE is added first, and for loaded sheets whose first column is HANDLE.
            Dim ChkHnd As String = ShtGrd(0, ShtGrd.CurrentCell.RowIndex).Value.ToString

            ShowObject(ChkHnd)
        End If
    End Sub

    Private Sub ShtTbl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShtTbl.Click
        Using DocLck As DocumentLock = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument
            SendToTable(ShtGrd)
        End Using
    End Sub

    Private Sub ShtWrd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShtWrd.Click
        SendToWord(ShtGrd, False)
    End Sub

    Private Sub ShtButtons(ByVal SetSta As Boolean)
        ShtSho.Enabled = SetSta
        ShtBro.Enabled = SetSta
        ShtTbl.Enabled = SetSta
        ShtWrd.Enabled = SetSta
        ShtExl.Enabled = SetSta
    End Sub

#End Region

#Region "Setup Options Control"

    Private Sub SndEml_Click(sender As Object, e As EventArgs) Handles SndEml.Click
        ' Opens the system's default mail handler with a prefilled subject line.
        System.Diagnostics.Process.Start("mailto:support@vendor.example?subject=ToolPac%20Data%20Connection%20Fields%20Needed")
    End Sub

#End Region

#Region "Open/Save Data Funtions"

    Private Sub CheckLoadData(ByVal XlsFil As String)
        ' A missing file leaves ActDatSet and the display unchanged.
        If IO.File.Exists(XlsFil) = True Then
            Dim TmpStr As String
            Dim BegTim As DateTime = Now

            TmpStr = "DS> Loading Data Connection ... "
            EchoString(ActEdt, TmpStr, False)
            ' Lets the editor show the start message before the workbook is read.
            DoEvents()

            ' The loaded workbook replaces the whole DataSet, including any tables built by
            ' Export.
            ActDatSet = New DataSet
            ActDatSet.DataSetName = IO.Path.GetFileNameWithoutExtension(XlsFil.ToUpper)

            Using XlsWrk As New ClosedXML.Excel.XLWorkbook(XlsFil)
                For Each WrkShe As ClosedXML.Excel.IXLWorksheet In XlsWrk.Worksheets
                    Dim ActTbl As New DataTable
                    ' Each worksheet becomes a table of the same name, so block tables keep their
                    ' "(NAME)" form from GetTableName.
                    ActTbl.TableName = WrkShe.Name

                    For Each WrkCol As ClosedXML.Excel.IXLColumn In WrkShe.Columns
                        ' Row 1 of every used column gives the column name. Every column is typed
                        ' String, so reloaded AREA and LENGTH lose their Double type.
                        ActTbl.Columns.Add(CStr(WrkCol.Cell(1).Value), GetType(String))
                    Next

                    ActDatSet.Tables.Add(ActTbl)

                    ' Data comes from the sheet's first Excel table, starting at sheet row 2. For
                    ' example, sheet cell (2, 1) goes to DataTable row 0, column 0.
                    For LopR As Integer = 2 To WrkShe.Table(0).RowCount
                        ActTbl.Rows.Add()

                        For LopC As Integer = 1 To WrkShe.Table(0).ColumnCount
                            ActTbl.Rows(LopR - 2).Item(LopC - 1) = WrkShe.Table(0).Cell(LopR, LopC).Value
                        Next
                    Next
                Next
            End Using

            If Not ActDatDic.ContainsKey(ActDbs.FingerprintGuid) Then
                ActDatDic.Add(ActDbs.FingerprintGuid, ActDatSet)
            Else
                ActDatDic(ActDbs.FingerprintGuid) = ActDatSet
            End If

            FillDropDowns()

            StaLab.Text = XlsFil

            ' Echoes the elapsed time in seconds to four decimals.
            TmpStr = "DS> Loading Data Connection ... " & Now.Subtract(BegTim).TotalSeconds.ToString("0.0000 Seconds")
            EchoString(ActEdt, TmpStr, True)
            DoEvents()
        End If
    End Sub

    Private Sub CheckSaveData(ByVal XlsFil As String)
        Dim BegTim As DateTime = Now
        Dim TmpStr As String

        TmpStr = "DS> Saving Connection Data ... "
        EchoString(ActEdt, TmpStr, False)
        DoEvents()

        Using XlsWrk As New ClosedXML.Excel.XLWorkbook
            ' ClosedXML adds one worksheet per DataTable, each holding its rows as an Excel table.
            ' That is the Table(0) CheckLoadData reads back.
            XlsWrk.Worksheets.Add(ActDatSet)

            For Each ChkShe As ClosedXML.Excel.IXLWorksheet In XlsWrk.Worksheets
                ChkShe.Table(0).Theme = ClosedXML.Excel.XLTableTheme.TableStyleMedium2
                ' Every sheet gets the same table style, and columns are sized to their contents
                ' before saving.
                ChkShe.Columns.AdjustToContents()
            Next

            XlsWrk.SaveAs(XlsFil)
        End Using

        StaLab.Text = XlsFil

        TmpStr = "DS> Saving Connection Data ... " & Now.Subtract(BegTim).TotalSeconds.ToString("0.0000 Seconds")
        EchoString(ActEdt, TmpStr, True)
        DoEvents()
    End Sub

    Private Sub FillDropDowns()
        ' Lists the tables in DataSet order. Clearing the items also drops the previous selection.
        ShtSel.Items.Clear()

        For Each ShtNam As DataTable In ActDatSet.Tables
            ShtSel.Items.Add(ShtNam.TableName)
        Next
    End Sub

#End Region

#Region "Utility Functions"

    ''' <summary>
    ''' Block references get their block name in parentheses, so a block named "DOOR" gives "(DOOR)"
    ''' and cannot collide with a type-named table. Every Dimension subtype shares one "Dimension"
    ''' table. Other entities use the name taken from their type.
    ''' </summary>
    Private Function GetTableName(ByVal ChkEnt As Entity) As String
        Dim ObjTyp As String = ChkEnt.GetType.ToString.SplitLast("")

        GetTableName = ObjTyp

        If TypeOf ChkEnt Is BlockReference Then
            Dim BlkRef As BlockReference = ChkEnt
            GetTableName = "(" & BlkRef.Name & ")"
        ElseIf TypeOf ChkEnt Is Dimension Then
            GetTableName = "Dimension"
        End If
    End Function

    Private Sub ShowObject(ByVal HndStr As String)
        Me.Enabled = False

        AppActivate(Caption(ActEdt))
        ShowPrompt(ActEdt)

        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
            Using DocLck As DocumentLock = ActDoc.LockDocument
                ' The previously shown entity is unhighlighted only if its handle is set and the
                ' entity still exists.
                If IsValid(LstSho) AndAlso ObjHnd2Oid(LstSho).IsErased = False Then
                    Dim CklMtx As Entity = ObjHnd2Oid(LstSho).GetObject(OpenMode.ForRead)
                    CklMtx.Unhighlight()
                End If

                Dim TmpOid As ObjectId = ObjHnd2Oid(HndStr)
                Dim TmpEnt As Entity = TmpOid.GetObject(OpenMode.ForRead)

                ' Zooms to the entity's geometric extents with a 0.05 factor, then highlights it.
                ' Highlighting changes only the display, not the drawing data.
                ZoomWindow(ActEdt, TmpEnt.GeometricExtents.MinPoint, TmpEnt.GeometricExtents.MaxPoint, 0.05F)

                TmpEnt.Highlight()
            End Using

            tr.Commit()
        End Using

        ' Remembers this handle so the next ShowObject can undo the highlight.
        LstSho = HndStr

        Me.Enabled = True
    End Sub

#End Region

End Class
