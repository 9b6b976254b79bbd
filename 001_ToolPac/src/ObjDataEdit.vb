Imports Teigha.DatabaseServices
Imports ClosedXML.Excel
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Public Class ObjDataEdit

    ''' <summary>
    ''' Path of the workbook last loaded or saved. When it is empty, Save asks for a file, and New
    ''' empties it again.
    ''' </summary>
    Private CurFil As String = ""
    ''' <summary>
    ''' Handle of the entity ShowObject last highlighted, kept so the next call can unhighlight it
    ''' first.
    ''' </summary>
    Private LstSho As String = ""
    ''' <summary>
    ''' Entity shown in the record grid. It is Null whenever the implied selection is not exactly
    ''' one object, and RecSav refuses to save while it is not valid.
    ''' </summary>
    Private ActOid As ObjectId = Teigha.DatabaseServices.ObjectId.Null
    ''' <summary>
    ''' Registry section for the option checkboxes and the help key. The locals of the same name in
    ''' Export and Import hide this field inside those loops.
    ''' </summary>
    Private ObjKey As String = "ObjDatMgr"
    ''' <summary>
    ''' One DataSet per drawing, keyed by the database's FingerprintGuid. New and Load replace the
    ''' entry for the current drawing, so a drawing never has two entries.
    ''' </summary>
    Private ActDatDic As New Dictionary(Of String, DataSet)
    ''' <summary>
    ''' Set that every action works on. It is Nothing until New or Load runs, and each of them
    ''' replaces it whole.
    ''' </summary>
    Private ActDatSet As DataSet

    'AutoCAD-Specific Events
    Private Sub AddDocEvents()
        ' Only the document active at the time of the call is hooked. MainForm_Load calls this for
        ' the current drawing, and DocCreated calls it for drawings created later.
        AddHandler Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.ImpliedSelectionChanged, AddressOf RecChanged
    End Sub
    ''' <summary>
    ''' Registered in MainForm_Load so that drawings opened after the form also get the selection
    ''' hook.
    ''' </summary>
    Private Sub DocCreated(ByVal sender As Object, ByVal e As Bricscad.ApplicationServices.DocumentCollectionEventArgs)
        AddDocEvents()
    End Sub

    'Data
    Private Sub DatLod_Click(sender As Object, e As EventArgs) Handles DatLod.Click
        Using OpnFil As New OpenFileDialog
            OpnFil.Filter = "OpenXML Spreadsheets (*.xlsx)|*.xlsx"
            OpnFil.Title = "Select Spreadsheet File"
            ' The dialog starts in the drawing's folder. CurFil is set only after OK, so Cancel
            ' keeps the previous file as Save's target.
            OpnFil.InitialDirectory = DwgPath(ActEdt)
            If OpnFil.ShowDialog = Windows.Forms.DialogResult.OK Then
                CheckLoadData(OpnFil.FileName)
                CurFil = OpnFil.FileName
            End If
        End Using
    End Sub
    Private Sub DatNew_Click(sender As Object, e As EventArgs) Handles DatNew.Click
        ActDatSet = New DataSet
        ' The full name is upper-cased and ".DWG" is removed before the file name is taken. A
        ' drawing ending in plan.dwg gives a set named PLAN.
        ActDatSet.DataSetName = IO.Path.GetFileNameWithoutExtension(FullName(ActEdt).ToUpper.Replace(".DWG", ""))
        ' Adds the new set or overwrites the drawing's existing entry, so a second New on the same
        ' drawing just replaces the first set.
        If Not ActDatDic.ContainsKey(ActDbs.FingerprintGuid) Then
            ActDatDic.Add(ActDbs.FingerprintGuid, ActDatSet)
        Else
            ActDatDic(ActDbs.FingerprintGuid) = ActDatSet
        End If
        ' Clears both grids and the sheet choice so nothing from the old set stays on screen. The
        ' empty CurFil makes the next Save prompt for a file.
        RecGrd.Rows.Clear()
        ShtSel.SelectedIndex = -1
        ShtGrd.DataSource = Nothing
        CurFil = ""
    End Sub
    Private Sub DatSav_Click(sender As Object, e As EventArgs) Handles DatSav.Click
        ' With a known file, Save overwrites it without asking. Otherwise it asks for a file and
        ' remembers it only after OK.
        If SupExtStrings.IsValid(CurFil) = True Then
            CheckSaveData(CurFil)
        Else
            Using SavFil As New SaveFileDialog
                SavFil.Filter = "OpenXML Spreadsheets (*.xlsx)|*.xlsx"
                SavFil.Title = "Select Spreadsheet File"
                If SupExtStrings.IsValid(CurFil) = True Then
                    SavFil.InitialDirectory = IO.Path.GetDirectoryName(CurFil)
                    SavFil.FileName = CurFil
                Else
                    ' When there is no known file, the default is the drawing's folder and the
                    ' drawing's name with .xlsx in place of its extension.
                    SavFil.InitialDirectory = DwgPath(ActEdt)
                    SavFil.FileName = IO.Path.ChangeExtension(DwgFull(ActEdt), ".xlsx")
                End If
                If SavFil.ShowDialog = Windows.Forms.DialogResult.OK Then
                    CheckSaveData(SavFil.FileName)
                    CurFil = SavFil.FileName
                End If
            End Using
        End If
    End Sub
    Private Sub DatXml_Click(sender As Object, e As EventArgs) Handles DatXml.Click
        ' Runs only when New or Load has made the set and given it a name. The .xsd and .xml
        ' files are named by appending to the drawing's full name.
        If ActDatSet IsNot Nothing AndAlso SupExtStrings.IsValid(ActDatSet.DataSetName) = True Then
            ' Writes the set's schema and its data as two separate files, side by side with the
            ' drawing.
            ActDatSet.WriteXmlSchema(FullName(ActEdt) & ".xsd")
            ActDatSet.WriteXml(FullName(ActEdt) & ".xml")
        End If
    End Sub
    Private Sub ShtSel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ShtSel.SelectedIndexChanged
        ' Clearing or rebuilding the sheet list sets the index to -1. The guard skips that case,
        ' so no table lookup runs without a choice.
        If ShtSel.SelectedIndex > -1 Then
            ShtGrd.DataSource = ActDatSet.Tables(ShtSel.Text)
            ' HANDLE is read-only in the sheet grid so edits there cannot break a row's link to
            ' its entity.
            If ShtGrd.Columns.Contains("HANDLE") = True Then
                ShtGrd.Columns("HANDLE").ReadOnly = True
            End If
            ShtGrd.AutoResizeColumns()
            ShtButtons(True)
        End If
    End Sub

    'MainForm
    Private Sub MainForm_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Each checkbox state is stored under the ToolPac section and ObjKey when the form is
        ' disposed. MainForm_Load reads the values back on the next start.
        RegPutValue("ToolPac", ObjKey, "BlkAtt", BlkAtt.Checked)
        RegPutValue("ToolPac", ObjKey, "DimTxt", DimTxt.Checked)
        RegPutValue("ToolPac", ObjKey, "MtxCon", MtxCon.Checked)
        RegPutValue("ToolPac", ObjKey, "PlnAre", PlnAre.Checked)
        RegPutValue("ToolPac", ObjKey, "PlnLen", PlnLen.Checked)
        RegPutValue("ToolPac", ObjKey, "TxtCon", TxtCon.Checked)
        ' Removes the hook on new documents and the per-document selection handlers added by
        ' AddDocEvents.
        RemoveHandler Bricscad.ApplicationServices.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        For Each Doc As Document In Bricscad.ApplicationServices.Application.DocumentManager
            RemoveHandler Doc.ImpliedSelectionChanged, AddressOf RecChanged
        Next
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The window title gets the ToolPac prefix only when no debugger is attached.
        If Debugger.IsAttached = False Then Me.Text = "ToolPac " & Me.Text
        ' Each read passes a fallback for when no value is stored: True for every option except
        ' polyline length, which is False.
        BlkAtt.Checked = CBool(RegGetValue("ToolPac", ObjKey, "BlkAtt", True))
        DimTxt.Checked = CBool(RegGetValue("ToolPac", ObjKey, "DimTxt", True))
        MtxCon.Checked = CBool(RegGetValue("ToolPac", ObjKey, "MtxCon", True))
        PlnAre.Checked = CBool(RegGetValue("ToolPac", ObjKey, "PlnAre", True))
        PlnLen.Checked = CBool(RegGetValue("ToolPac", ObjKey, "PlnLen", False))
        TxtCon.Checked = CBool(RegGetValue("ToolPac", ObjKey, "TxtCon", True))
        ' New drawings get the selection hook through DocCreated. The record and sheet buttons
        ' stay off until a record or a table is shown.
        AddHandler Bricscad.ApplicationServices.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        RecButtons(False)
        ShtButtons(False)
        AddDocEvents()
    End Sub

    'Record
    Private Sub DatExp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DatExp.Click
        ' Without a set, Export does nothing. The form is disabled and the drawing window is
        ' brought forward while the user picks objects.
        If ActDatSet Is Nothing Then Exit Sub
        Me.Enabled = False
        AppActivate(Caption(ActEdt))
        ShowPrompt(ActEdt)
        Dim fSel As SelectionFilter
        Dim tSel As New List(Of TypedValue)
        ' A DxfCode.Start filter of "*" accepts every entity type. What gets exported is chosen
        ' per type further down.
        tSel.Add(New TypedValue(DxfCode.Start, "*"))
        ActEdt.WriteMessage(vbLf & "DS> Select Objects to Export & Link ...")
        fSel = New SelectionFilter(tSel.ToArray)
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(fSel)
        If SelRes.Status = PromptStatus.OK Then
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                Using doclock As DocumentLock = ActDoc.LockDocument()
                    ProgressInit(ActEdt, "Processing:", SelRes.Value.GetObjectIds.Length)
                    For Each Oid As ObjectId In SelRes.Value.GetObjectIds
                        Dim Obj As Entity = Oid.GetObject(OpenMode.ForRead)
                        Dim ObjKey As String = SplitLast(Obj.GetType.ToString, "")
                        ' GetTableName picks the table. Blocks get one table per block name, and
                        ' every dimension subtype shares a single table.
                        Dim TblKey As String = GetTableName(Obj)
                        If ActDatSet.Tables.Contains(TblKey) = False Then
                            ActDatSet.Tables.Add(TblKey)
                        End If
                        ' HANDLE is ensured before the lookup below filters on it. In a table
                        ' Export creates, HANDLE is therefore the first column.
                        ColumnCheckAdd(ActDatSet.Tables(TblKey), "HANDLE", GetType(String))

                        Dim ObjHnd As String = Oid.Handle.ToString
                        Dim ObjRow As DataRow = Nothing
                        ' Looks up the entity's row by its handle. No match adds a row stamped
                        ' with the handle, and a single match is reused, so exporting again
                        ' refreshes the row in place.
                        Dim ExsRow As DataRow() = ActDatSet.Tables(TblKey).Select("HANDLE = '" & ObjHnd & "'")
                        If ExsRow.Length = 0 Then
                            ObjRow = ActDatSet.Tables(TblKey).Rows.Add()
                            ObjRow.Item("HANDLE") = ObjHnd
                        ElseIf ExsRow.Length = 1 Then
                            ObjRow = ExsRow(0)
                        End If

                        If TypeOf Obj Is Teigha.DatabaseServices.BlockReference Then
                            Dim Ins As Teigha.DatabaseServices.BlockReference = Obj
                            ' Each attribute tag becomes a string column, so block references with
                            ' different tags widen the shared block table.
                            If BlkAtt.Checked = True Then
                                Dim Atts As Dictionary(Of String, String) = GetAttributes(Ins)
                                For Each Att As KeyValuePair(Of String, String) In Atts
                                    ColumnCheckAdd(ActDatSet.Tables(TblKey), Att.Key, GetType(String))
                                    ObjRow.Item(Att.Key) = Att.Value
                                Next
                            End If
                        ElseIf TypeOf Obj Is Teigha.DatabaseServices.Dimension Then
                            Dim Dim1 As Dimension = Obj
                            If DimTxt.Checked = True Then
                                ColumnCheckAdd(ActDatSet.Tables(TblKey), "TEXT", GetType(String))
                                ' Dimensions store their MText's text. Import later writes this
                                ' value back as DimensionText.
                                ObjRow.Item("TEXT") = Dim1.Mtext.Text
                            End If
                        ElseIf TypeOf Obj Is Teigha.DatabaseServices.MText Then
                            Dim Mtx As MText = Obj
                            If MtxCon.Checked = True Then
                                ColumnCheckAdd(ActDatSet.Tables(TblKey), "TEXT", GetType(String))
                                ObjRow.Item("TEXT") = Mtx.Text
                            End If
                        ElseIf TypeOf Obj Is Teigha.DatabaseServices.Polyline Then
                            Dim Poly As Polyline = Obj
                            If PlnAre.Checked = True Then
                                ' Area and length are stored as Double columns. RecSav treats
                                ' these columns differently from text when saving edits.
                                ColumnCheckAdd(ActDatSet.Tables(TblKey), "AREA", GetType(Double))
                                ObjRow.Item("AREA") = Poly.Area
                            End If
                            If PlnLen.Checked = True Then
                                ColumnCheckAdd(ActDatSet.Tables(TblKey), "LENGTH", GetType(Double))
                                ObjRow.Item("LENGTH") = Poly.Length
                            End If
                        ElseIf TypeOf Obj Is Teigha.DatabaseServices.DBText Then
                            Dim Txt As DBText = Obj
                            If TxtCon.Checked = True Then
                                ColumnCheckAdd(ActDatSet.Tables(TblKey), "TEXT", GetType(String))
                                ObjRow.Item("TEXT") = Txt.TextString
                            End If
                        End If
                        ProgressBump(ActEdt)
                    Next
                End Using
                ProgressStop(ActEdt)
                ' The transaction is committed after progress stops. Export only opens entities
                ' for reading.
                Trans.Commit()
            End Using
            ' Refreshes the sheet list because Export may have added new tables.
            FillDropDowns()
        End If
        Me.Enabled = True
        ShowPrompt(ActEdt)
    End Sub
    ''' <summary>
    ''' Import reverses Export: entities are opened for write, and an entity changes only when its
    ''' table exists and exactly one row matches its handle. All other entities are skipped
    ''' silently.
    ''' </summary>
    Private Sub DatImp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DatImp.Click
        If ActDatSet Is Nothing Then Exit Sub
        Me.Enabled = False
        AppActivate(Caption(ActEdt))
        ShowPrompt(ActEdt)
        Dim fSel As SelectionFilter
        Dim tSel As New List(Of TypedValue)
        tSel.Add(New TypedValue(DxfCode.Start, "*"))
        ActEdt.WriteMessage(vbLf & "DS> Select Objects to Import Data ...")
        fSel = New SelectionFilter(tSel.ToArray)
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(fSel)
        If SelRes.Status = PromptStatus.OK Then
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                Using doclock As DocumentLock = ActDoc.LockDocument()
                    ProgressInit(ActEdt, "Processing:", SelRes.Value.GetObjectIds.Length)
                    For Each Oid As ObjectId In SelRes.Value.GetObjectIds
                        Dim Obj As Entity = Oid.GetObject(OpenMode.ForWrite)
                        Dim ObjKey As String = SplitLast(Obj.GetType.ToString, "")
                        Dim TblKey As String = GetTableName(Obj)
                        If ActDatSet.Tables.Contains(TblKey) = True Then
                            Dim ObjHnd As String = Oid.Handle.ToString
                            Dim ExsRow As DataRow() = ActDatSet.Tables(TblKey).Select("HANDLE = '" & ObjHnd & "'")
                            If ExsRow.Length = 1 Then
                                Dim ObjRow As DataRow = ExsRow(0)
                                If TypeOf Obj Is Teigha.DatabaseServices.BlockReference Then
                                    Dim Ins As Teigha.DatabaseServices.BlockReference = Obj
                                    If BlkAtt.Checked = True Then
                                        Dim Atts As New Dictionary(Of String, String)
                                        ' Every non-null column, HANDLE included, goes into the
                                        ' map, keyed by its upper-cased name. If two columns
                                        ' differ only in case, the first one wins. SetAttributes
                                        ' receives the full map.
                                        For Each Col As DataColumn In ActDatSet.Tables(TblKey).Columns
                                            If Atts.ContainsKey(Col.ColumnName.ToUpper) = False AndAlso IsDBNull(ObjRow.Item(Col.ColumnName)) = False Then
                                                Atts(Col.ColumnName.ToUpper) = ObjRow.Item(Col.ColumnName)
                                            End If
                                        Next
                                        SetAttributes(Ins, Atts)
                                    End If
                                ElseIf TypeOf Obj Is Teigha.DatabaseServices.Dimension Then
                                    Dim Dim1 As Dimension = Obj
                                    If DimTxt.Checked = True Then
                                        If ActDatSet.Tables(TblKey).Columns.Contains("TEXT") Then
                                            ' Export read Mtext.Text, but here the value is
                                            ' written as the dimension's text override.
                                            If IsDBNull(ObjRow.Item("TEXT")) = False Then Dim1.DimensionText = ObjRow.Item("TEXT")
                                        End If
                                    End If
                                ElseIf TypeOf Obj Is Teigha.DatabaseServices.MText Then
                                    Dim Mtx As MText = Obj
                                    If MtxCon.Checked = True Then
                                        If ActDatSet.Tables(TblKey).Columns.Contains("TEXT") Then
                                            ' Export read the Text property, but here the row
                                            ' value is written into Contents.
                                            If IsDBNull(ObjRow.Item("TEXT")) = False Then Mtx.Contents = ObjRow.Item("TEXT")
                                        End If
                                    End If
                                ElseIf TypeOf Obj Is Teigha.DatabaseServices.Polyline Then
                                    'Not Editable
                                ElseIf TypeOf Obj Is Teigha.DatabaseServices.DBText Then
                                    Dim Txt As DBText = Obj
                                    If TxtCon.Checked = True Then
                                        If ActDatSet.Tables(TblKey).Columns.Contains("TEXT") Then
                                            If IsDBNull(ObjRow.Item("TEXT")) = False Then Txt.TextString = ObjRow.Item("TEXT")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' Skipped entities still advance the progress bar, so it reaches the
                        ' selection count.
                        ProgressBump(ActEdt)
                    Next
                    ' The written objects are committed while the document is still locked.
                    Trans.Commit()
                End Using
                ProgressStop(ActEdt)
            End Using
            ' Refreshes the sheet list after Import, as Export does.
            FillDropDowns()
        End If
        Me.Enabled = True
        ShowPrompt(ActEdt)
    End Sub
    Private Sub RecGrd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles RecGrd.CellEndEdit
        ' Marks an edited value cell in red. The marks last until RecChanged rebuilds the grid
        ' rows.
        RecGrd.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub TxtCon_TabIndexChanged(sender As Object, e As EventArgs) Handles TabCon.SelectedIndexChanged
        ' Tab 1 is the sheet tab. Opening it rebuilds the sheet list and clears the choice and the
        ' grid, so no table from an older state is shown.
        If TabCon.SelectedIndex = 1 AndAlso ActDatSet IsNot Nothing Then FillDropDowns() : ShtSel.SelectedIndex = -1 : ShtGrd.DataSource = Nothing
    End Sub
    Private Sub RecAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecAdd.Click
        ' The new field becomes a string column on the table of the shown record. Empty input
        ' cancels.
        Dim AddTxt As String = GenInputMod.InputWindow("Field Name", "Data Connect", "")
        If AddTxt.Length > 0 Then
            ' DataColumnCollection.Contains ignores case, so a name that differs only in case from
            ' an existing column is rejected as existing.
            If ActDatSet.Tables(RecLab.Text).Columns.Contains(AddTxt) = False Then
                ActDatSet.Tables(RecLab.Text).Columns.Add(AddTxt, GetType(String))
                ' Every existing row gets "" for the new field, so it reads as blank text instead
                ' of DBNull.
                For EchRow As Integer = 0 To ActDatSet.Tables(RecLab.Text).Rows.Count - 1
                    ActDatSet.Tables(RecLab.Text).Rows(EchRow).Item(AddTxt) = ""
                Next
                RecGrd.Rows.Add(AddTxt, "")
                ' Scrolls to the new field's row at the end of the grid.
                RecGrd.FirstDisplayedScrollingRowIndex = RecGrd.RowCount - 1
            Else
                MsgBox("Field Already Exists", MsgBoxStyle.Exclamation, Text)
            End If
        End If
        RecGrd.Focus()
    End Sub
    ''' <summary>
    ''' Rebuilds the record grid on each change of the implied selection. It clears everything
    ''' first, so a selection of zero or several objects leaves an empty grid, disabled buttons and
    ''' a Null ActOid.
    ''' </summary>
    Private Sub RecChanged(sender As Object, e As EventArgs)
        If ActDatSet IsNot Nothing Then
            RecLab.Text = ""
            RecGrd.Rows.Clear()
            RecButtons(False)
            ActOid = ObjectId.Null
            Dim ResPrm As PromptSelectionResult = ActEdt.SelectImplied
            If ResPrm.Value IsNot Nothing Then
                If ResPrm.Value.GetObjectIds.Length = 1 Then
                    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                        Using doclock As DocumentLock = ActDoc.LockDocument()
                            ActOid = ResPrm.Value.GetObjectIds(0)
                            Dim ObjEnt As Entity = ActOid.GetObject(OpenMode.ForRead)
                            Dim ObjHnd As String = ObjEnt.Handle.ToString
                            Dim TblKey As String = GetTableName(ObjEnt)
                            If ActDatSet.Tables.Contains(TblKey) = True Then
                                Dim ResRows As DataRow() = ActDatSet.Tables(TblKey).Select("Handle = '" & ObjHnd & "'")
                                If ResRows.Length = 1 Then
                                    ' One grid row per table column, in table order, with DBNull
                                    ' shown as "". RecSav and RecSho read the handle from the
                                    ' first grid row, which holds it when HANDLE is the table's
                                    ' first column, as it is in tables Export creates.
                                    For Nmb As Integer = 0 To ResRows(0).ItemArray.Length - 1
                                        Dim ColNam As String = ActDatSet.Tables(TblKey).Columns(Nmb).ColumnName
                                        Dim ColVal As String = ""
                                        If IsDBNull(ResRows(0).Item(Nmb)) = False Then ColVal = CStr(ResRows(0).Item(Nmb))
                                        RecGrd.Rows.Add(ColNam, ColVal)
                                    Next
                                    ' With no current cell, RecDel does nothing until the user
                                    ' picks a field.
                                    RecGrd.CurrentCell = Nothing
                                End If
                                ' The label and buttons are set whenever the table exists, even if
                                ' no row matched. RecAdd, RecDel and RecSav all find their table
                                ' through this label text.
                                RecLab.Text = TblKey
                                RecButtons(True)
                            End If
                        End Using
                        Trans.Commit()
                    End Using
                End If
            End If
        End If
    End Sub
    Private Sub RecDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecDel.Click
        If RecGrd.CurrentCell Is Nothing Then Exit Sub
        ' Deleting a field removes the whole column from the table, for every row and not only
        ' this record. HANDLE is protected so rows keep their link to entities.
        Dim DelFld As String = RecGrd.Item(0, RecGrd.CurrentCell.RowIndex).Value
        If DelFld.ToUpper.Equals("HANDLE") = False Then
            If ActDatSet.Tables(RecLab.Text).Columns.Contains(DelFld) Then
                ActDatSet.Tables(RecLab.Text).Columns.Remove(DelFld)
                RecGrd.Rows.RemoveAt(RecGrd.CurrentCell.RowIndex)
            End If
        Else
            MsgBox("Cannot Delete Handle Field", MsgBoxStyle.Exclamation, "DataConnect")
        End If
    End Sub
    Private Sub RecExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecExl.Click
        ' Sends the record grid to Excel through SupExtDataGrid, passing False.
        SupExtDataGrid.SendToExcel(RecGrd, False)
    End Sub
    Private Sub RecPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecBro.Click
        SupExtDataGrid.SendToBrowser(RecGrd)
    End Sub
    Private Sub RecSav_Click(sender As Object, e As EventArgs) Handles RecSav.Click
        ' The handle comes from the first grid row. Cells are written as text, and the DataRow
        ' converts them to the column's type. For a Double column, "12.5" is stored as 12.5, ""
        ' gives DBNull, and "abc" leaves the old value.
        If ActOid.IsValid AndAlso RecGrd.RowCount > 0 Then
            Dim ActHnd As String = RecGrd.Item(1, 0).Value
            Dim ResRows As DataRow() = ActDatSet.Tables(RecLab.Text).Select("Handle = '" & ActHnd & "'")
            If ResRows.Length = 1 Then
                ' The loop starts at 1 so the HANDLE row is never written back, and the row keeps
                ' its link to the drawing object. A Double column is cleared by a blank value and
                ' keeps its value when the text is not a number.
                For EchRow As Integer = 1 To RecGrd.RowCount - 1
                    Dim ColNam As String = RecGrd.Item(0, EchRow).Value
                    Dim ColVal As String = CStr(RecGrd.Item(1, EchRow).Value)
                    If ResRows(0).Table.Columns(ColNam).DataType Is GetType(Double) AndAlso IsNumeric(ColVal) = False Then
                        If String.IsNullOrEmpty(ColVal) Then ResRows(0).Item(ColNam) = DBNull.Value
                    Else
                        ResRows(0).Item(ColNam) = ColVal
                    End If
                Next
            End If
        End If
    End Sub
    Private Sub RecSho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecSho.Click
        If RecGrd.RowCount > 0 Then
            ' Zooms to and highlights the entity whose handle is in the first grid row.
            ShowObject(RecGrd.Item(1, 0).Value.ToString)
        End If
    End Sub
    Private Sub RecTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecTbl.Click
        ' The document lock is held for the whole SendToTable call, and Using releases it even if
        ' the call throws.
        Using DocLck As DocumentLock = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.LockDocument
            SendToTable(RecGrd)
        End Using
    End Sub
    Private Sub RecWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecWrd.Click
        SupExtDataGrid.SendToWord(RecGrd, False)
    End Sub
    ''' <summary>
    ''' Turns all record actions on or off together. RecChanged turns them on only after a table for
    ''' the selected entity is found.
    ''' </summary>
    Private Sub RecButtons(ByVal SetSta As Boolean)
        RecSav.Enabled = SetSta
        RecAdd.Enabled = SetSta
        RecDel.Enabled = SetSta
        RecSho.Enabled = SetSta
        RecBro.Enabled = SetSta
        RecTbl.Enabled = SetSta
        RecWrd.Enabled = SetSta
        RecExl.Enabled = SetSta
    End Sub

    'DataSheet
    Private Sub ShtExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShtExl.Click
        SupExtDataGrid.SendToExcel(ShtGrd, False)
    End Sub
    Private Sub ShtPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShtBro.Click
        SupExtDataGrid.SendToBrowser(ShtGrd)
    End Sub
    Private Sub ShtSho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShtSho.Click
        If ShtGrd.RowCount > 0 Then
            ' Takes the handle from the first column of the current sheet row, which holds it when
            ' HANDLE is the table's first column.
            ShowObject(ShtGrd.Item(0, ShtGrd.CurrentCell.RowIndex).Value.ToString)
        End If
    End Sub
    Private Sub ShtTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShtTbl.Click
        Using DocLck As DocumentLock = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.LockDocument
            SendToTable(ShtGrd)
        End Using
    End Sub
    Private Sub ShtWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShtWrd.Click
        SupExtDataGrid.SendToWord(ShtGrd, False)
    End Sub
    ''' <summary>
    ''' Sheet actions are enabled once a table is shown in the sheet grid.
    ''' </summary>
    Private Sub ShtButtons(ByVal SetSta As Boolean)
        ShtSho.Enabled = SetSta
        ShtBro.Enabled = SetSta
        ShtTbl.Enabled = SetSta
        ShtWrd.Enabled = SetSta
        ShtExl.Enabled = SetSta
    End Sub

    'Settings
    Private Sub SndEml_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SndEml.Click
        Dim MaiLnk As String = "mailto:support@vendor.example?subject=ToolPac%20Data%20Connection%20Fields%20Needed"
        ' Mono 6.8 finds the desktop's opener (xdg-open) for a link but never starts it, so on Unix what Mono
        ' can't start goes to xdg-open by name.
        Try
            Process.Start(MaiLnk)
        Catch ex As System.ComponentModel.Win32Exception When Environment.OSVersion.Platform = PlatformID.Unix
            ' The link is wrapped in quotes so xdg-open receives it as one argument.
            Process.Start("xdg-open", """" & MaiLnk & """")
        End Try
    End Sub

    'Subs
    Private Sub CheckLoadData(XlsFil As String)
        ' A path that no longer exists is ignored, and the current set is kept.
        If IO.File.Exists(XlsFil) = True Then
            Dim StrWch As DateTime = Now
            EchoString(ActEdt, "DS> Loading Data Connection ... ", False)
            DoEvents()

            ' Replaces the current set with one table per worksheet, named after the sheet, with
            ' every column typed as String.
            ActDatSet = New DataSet
            ActDatSet.DataSetName = IO.Path.GetFileNameWithoutExtension(XlsFil.ToUpper)
            Using XlsWrk As New XLWorkbook(XlsFil)
                For Each XlsSht As IXLWorksheet In XlsWrk.Worksheets
                    Dim SldDat As New DataTable
                    SldDat.TableName = XlsSht.Name
                    For Each XlsCol As IXLColumn In XlsSht.Columns
                        ' Column names come from row 1 of each used column. A duplicate or
                        ' case-variant header makes Columns.Add throw, because DataTable column
                        ' names must be unique ignoring case.
                        SldDat.Columns.Add(XlsCol.Cell(1).Value, GetType(String))
                    Next
                    ActDatSet.Tables.Add(SldDat)
                    ' Data is read from the sheet's first Excel table, as CheckSaveData writes it.
                    ' Sheet row r goes to DataRow r-2, so a table of 4 rows yields a header plus
                    ' DataRows 0 to 2.
                    For DatRwc As Integer = 2 To XlsSht.Table(0).RowCount
                        SldDat.Rows.Add()
                        For DatCnc As Integer = 1 To XlsSht.Table(0).ColumnCount
                            SldDat.Rows(DatRwc - 2).Item(DatCnc - 1) = XlsSht.Table(0).Cell(DatRwc, DatCnc).Value
                        Next
                    Next
                Next
            End Using
            ' Stores the loaded set against the drawing's fingerprint, in the same way as New.
            If ActDatDic.ContainsKey(ActDbs.FingerprintGuid) = False Then
                ActDatDic.Add(ActDbs.FingerprintGuid, ActDatSet)
            Else
                ActDatDic(ActDbs.FingerprintGuid) = ActDatSet
            End If

            FillDropDowns()
            StaLab.Text = XlsFil
            ' Reports the elapsed time to four decimals, for example "1.2500 Seconds".
            EchoString(ActEdt, "DS> Loading Data Connection ... " & Now.Subtract(StrWch).TotalSeconds.ToString("0.0000 Seconds"), True)
            DoEvents()
        End If
    End Sub
    Private Sub CheckSaveData(XlsFil As String)
        Dim StrWch As DateTime = Now
        EchoString(ActEdt, "DS> Saving Connection Data ... ", False)
        DoEvents()

        Using XlsWrk As New XLWorkbook
            ' ClosedXML adds one worksheet per DataTable, each holding the data as an Excel table.
            ' This is the layout CheckLoadData reads back.
            XlsWrk.Worksheets.Add(ActDatSet)
            For Each XlsSht As IXLWorksheet In XlsWrk.Worksheets
                XlsSht.Table(0).Theme = XLTableTheme.TableStyleMedium2
                XlsSht.Columns.AdjustToContents()
            Next
            ' SaveAs overwrites an existing file at the path.
            XlsWrk.SaveAs(XlsFil)
        End Using

        StaLab.Text = XlsFil
        EchoString(ActEdt, "DS> Saving Connection Data ... " & Now.Subtract(StrWch).TotalSeconds.ToString("0.0000 Seconds"), True)
        DoEvents()
    End Sub
    Private Sub FillDropDowns()
        ' Rebuilds the list from the current set's tables. ShtSel_SelectedIndexChanged ignores the
        ' -1 index left by Clear.
        ShtSel.Items.Clear()
        For Each SldDat As Data.DataTable In ActDatSet.Tables
            ShtSel.Items.Add(SldDat.TableName)
        Next
    End Sub
    Private Function GetTableName(ChkEnt As Entity) As String
        ' The default key is SplitLast of the full type name. Blocks get "(" & name & ")", so a
        ' block named DOOR maps to "(DOOR)" and never shares a table with a type-named one. All
        ' dimension subtypes map to "Dimension".
        Dim TblKey As String = SplitLast(ChkEnt.GetType.ToString, "")
        If TypeOf ChkEnt Is Teigha.DatabaseServices.BlockReference Then
            Dim Ins1 As Teigha.DatabaseServices.BlockReference = ChkEnt
            TblKey = "(" & Ins1.Name & ")"
        ElseIf TypeOf ChkEnt Is Teigha.DatabaseServices.Dimension Then
            TblKey = "Dimension"
        End If
        Return TblKey
    End Function
    Private Sub ShowObject(HndStr As String)
        Me.Enabled = False
        AppActivate(Caption(ActEdt))
        ShowPrompt(ActEdt)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Using doclock As DocumentLock = ActDoc.LockDocument()
                ' The earlier highlight is removed only when a handle was stored and its entity is
                ' not erased.
                If SupExtStrings.IsValid(LstSho) = True AndAlso ObjHnd2Oid(LstSho).IsErased = False Then
                    Dim StrEnt As Entity = ObjHnd2Oid(LstSho).GetObject(OpenMode.ForRead)
                    StrEnt.Unhighlight()
                End If
                Dim ObjOid As ObjectId = ObjHnd2Oid(HndStr)
                Dim ObjEnt As Entity = ObjOid.GetObject(OpenMode.ForRead)
                ' Zooms to the entity's geometric extents before highlighting it.
                ZoomWindow(ActEdt, ObjEnt.GeometricExtents.MinPoint, ObjEnt.GeometricExtents.MaxPoint, 0.05)
                ObjEnt.Highlight()
            End Using
            Trans.Commit()
        End Using
        ' Remembers this handle so the next call can unhighlight the entity.
        LstSho = HndStr
        Me.Enabled = True
    End Sub

End Class
