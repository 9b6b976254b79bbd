' Links drawing objects to rows of an in-memory DataSet and moves values between the two. Each
' table is named from the entity type or block name. Rows are matched to objects by their handle
' string in a HANDLE column. Export reads the selected objects and fills rows, import writes row
' values back into the objects, and the record tab shows the row of the single object in the
' pickfirst selection. The DataSet is loaded from or saved to an xlsx workbook with one worksheet
' per table.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.IO

Public Class ObjDataEdit

    ''' <summary>
    ''' Path of the workbook the DataSet was last loaded from or saved to; an empty value makes
    ''' DatSav_Click prompt for a file name.
    ''' </summary>
    Dim CurFil As String = ""
    ''' <summary>
    ''' Handle string of the object ShowObject last highlighted, so that the next call can
    ''' unhighlight it first.
    ''' </summary>
    Dim LstSho As String = ""
    ''' <summary>
    ''' Set by RecChanged when exactly one object is selected and reset to Null otherwise;
    ''' RecSav_Click writes only while it is valid.
    ''' </summary>
    Dim ActOid As ObjectId = ObjectId.Null  'ActiveobjectId
    ''' <summary>
    ''' Used both as the registry key for the checkbox settings and as the help topic key.
    ''' </summary>
    Dim ObjKey As String = "ObjDatMgr"  'Object RegistryKey
    ''' <summary>
    ''' Holds one DataSet per drawing, keyed by the database FingerprintGuid; loading or creating a
    ''' DataSet replaces any entry already stored under the same key.
    ''' </summary>
    Private ActDatDic As Dictionary(Of String, DataSet) = New Dictionary(Of String, DataSet)
    ''' <summary>
    ''' Stays Nothing until DatNew_Click or CheckLoadData assigns it, and export and import exit
    ''' early while it is Nothing.
    ''' </summary>
    Dim ActDatSet As DataSet 'Active Dataset


#Region "Document Functions"

    ''' <summary>
    ''' Attaches RecChanged only to the document that is active at the time of the call.
    ''' </summary>
    Private Sub AddDocEvents()
        AddHandler Core.Application.DocumentManager.MdiActiveDocument.ImpliedSelectionChanged, AddressOf RecChanged
    End Sub
    ''' <summary>
    ''' Wired to DocumentCreated in MainForm_Load so that drawings opened later also report
    ''' selection changes.
    ''' </summary>
    Private Sub DocCreated(sender As Object, e As DocumentCollectionEventArgs)
        AddDocEvents()  'New Document Add Document Events
    End Sub


#End Region

#Region "DataSheet Processing"

    ''' <summary>
    ''' The new DataSet replaces ActDatSet inside CheckLoadData, and CurFil is set afterwards so
    ''' that later saves return to this file without a dialog.
    ''' </summary>
    Private Sub DatLod_Click(sender As Object, e As EventArgs) Handles DatLod.Click
        Using OpenDatFil As New OpenFileDialog
            OpenDatFil.Filter = "OpenXML Spreadsheets (*.xlsx)|*.xlsx"
            OpenDatFil.Title = "Select Spreadsheet File"
            OpenDatFil.InitialDirectory = DwgPath(ActEdt)
            If OpenDatFil.ShowDialog = DialogResult.OK Then    'OK use it
                CheckLoadData(OpenDatFil.FileName)
                CurFil = OpenDatFil.FileName
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Starts an empty DataSet for the current drawing; tables are added later by DatExp_Click.
    ''' </summary>
    Private Sub DatNew_Click(sender As Object, e As EventArgs) Handles DatNew.Click
        ActDatSet = New DataSet
        ' For a value such as C:\JOBS\PLAN.DWG, the Replace leaves C:\JOBS\PLAN and
        ' GetFileNameWithoutExtension yields PLAN.
        ActDatSet.DataSetName = System.IO.Path.GetFileNameWithoutExtension(FullName(ActEdt).ToUpper.Replace(".DWG", ""))
        If ActDatDic.ContainsKey(ActDbs.FingerprintGuid) = False Then
            ActDatDic.Add(ActDbs.FingerprintGuid, ActDatSet)
        Else
            ActDatDic(ActDbs.FingerprintGuid) = ActDatSet
        End If
        ' Clearing both grids and CurFil keeps the old rows off screen and stops the next save
        ' from overwriting the previously loaded workbook.
        RecGrd.Rows.Clear()
        ShtSel.SelectedIndex = -1
        ShtGrd.DataSource = Nothing
        CurFil = ""
    End Sub

    ''' <summary>
    ''' With a known file the workbook is rewritten silently; otherwise the dialog proposes the
    ''' drawing's name with an .xlsx extension.
    ''' </summary>
    Private Sub DatSav_Click(sender As Object, e As EventArgs) Handles DatSav.Click
        If IsValid(CurFil) Then
            CheckSaveData(CurFil)
        Else
            Using SavDatFil As New SaveFileDialog
                SavDatFil.Filter = "OpenXML Spreadsheets (*.xlsx)|*.xlsx"
                SavDatFil.Title = "Select Spreadsheet File"
                If IsValid(CurFil) Then
                    SavDatFil.InitialDirectory = Path.GetDirectoryName(CurFil)
                    SavDatFil.FileName = CurFil
                Else
                    SavDatFil.InitialDirectory = DwgPath(ActEdt)
                    SavDatFil.FileName = System.IO.Path.ChangeExtension(DwgFull(ActEdt), ".xlsx")
                End If
                If SavDatFil.ShowDialog = DialogResult.OK Then  'OK use it
                    CheckSaveData(SavDatFil.FileName)
                    CurFil = SavDatFil.FileName
                End If
            End Using
        End If
    End Sub

    Private Sub DatXml_Click(sender As Object, e As EventArgs) Handles DatXml.Click
        ' Writes only when the DataSet has a name, which both DatNew_Click and CheckLoadData set.
        If IsValid(ActDatSet.DataSetName) Then
            ' The .xsd and .xml extensions are appended to the whole FullName value, so any
            ' extension already in that value stays in the file names.
            ActDatSet.WriteXmlSchema(FullName(ActEdt) & ".xsd")
            ActDatSet.WriteXml(FullName(ActEdt) & ".xml")
        End If
    End Sub

    ''' <summary>
    ''' A SelectedIndex of -1 comes from the resets in DatNew_Click and TxtCon_TabIndexChanged, and
    ''' it leaves the grid and buttons untouched.
    ''' </summary>
    Private Sub ShtSel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ShtSel.SelectedIndexChanged
        If ShtSel.SelectedIndex > -1 Then
            ShtGrd.DataSource = ActDatSet.Tables(ShtSel.Text)
            ' HANDLE is locked because it is the key that ties each row to an object; editing it
            ' would break the link for export, import and ShowObject.
            If ShtGrd.Columns.Contains("HANDLE") Then
                ShtGrd.Columns("HANDLE").ReadOnly = True
            End If
            ShtGrd.AutoResizeColumns()
            ShtButtons(True)
        End If
    End Sub

#End Region

#Region "Form Functions"

    ''' <summary>
    ''' Mirrors MainForm_Load by saving the checkbox states and detaching every handler that Load
    ''' and DocCreated attached.
    ''' </summary>
    Private Sub MainForm_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        'Save Form Parameters
        RegPutValue("ToolPac", ObjKey, "BlkAtt", BlkAtt.Checked)
        RegPutValue("ToolPac", ObjKey, "DimTxt", DimTxt.Checked)
        RegPutValue("ToolPac", ObjKey, "MtxCon", MtxCon.Checked)
        RegPutValue("ToolPac", ObjKey, "PlnAre", PlnAre.Checked)
        RegPutValue("ToolPac", ObjKey, "PlnLen", PlnLen.Checked)
        RegPutValue("ToolPac", ObjKey, "TxtCon", TxtCon.Checked)
        ' Handlers are removed from every open document, which also covers those attached through
        ' DocCreated.
        For Each ActDocItm As Document In Core.Application.DocumentManager
            RemoveHandler ActDocItm.ImpliedSelectionChanged, AddressOf RecChanged
        Next
        'Remove DocCreated Event Handler
        RemoveHandler Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
    End Sub

    ''' <summary>
    ''' Every checkbox defaults to checked on first use except PlnLen.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not Debugger.IsAttached Then Text = "ToolPac " & Text
        'Restore Form Parameters
        BlkAtt.Checked = CBool(RegGetValue("ToolPac", ObjKey, "BlkAtt", True))
        DimTxt.Checked = CBool(RegGetValue("ToolPac", ObjKey, "DimTxt", True))
        MtxCon.Checked = CBool(RegGetValue("ToolPac", ObjKey, "MtxCon", True))
        PlnAre.Checked = CBool(RegGetValue("ToolPac", ObjKey, "PlnAre", True))
        PlnLen.Checked = CBool(RegGetValue("ToolPac", ObjKey, "PlnLen", False))
        TxtCon.Checked = CBool(RegGetValue("ToolPac", ObjKey, "TxtCon", True))
        'Add DocCreated Event Handler
        AddHandler Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        'Setup Form Controls
        RecButtons(False)
        ShtButtons(False)
        ' The active document is hooked here directly, since DocumentCreated fires only for
        ' drawings opened after this point.
        AddDocEvents()
    End Sub

#End Region

#Region "Object Events"

    ''' <summary>
    ''' For each selected object, finds or creates the row whose HANDLE matches the object, then
    ''' copies type-specific values into columns that are added on demand.
    ''' </summary>
    Private Sub DatExp_Click(sender As Object, e As EventArgs) Handles DatExp.Click
        Dim ActDrw As DataRow   'Active Data Row
        If ActDatSet Is Nothing Then Exit Sub
        ' The form is disabled while the editor prompt is active so that no other button can
        ' change the DataSet during the selection.
        Enabled = False
        AppActivate(Caption(ActEdt))
        ShowPrompt(ActEdt)
        Dim FirFlt As SelectionFilter
        Dim StaExt As New List(Of TypedValue)
        Dim StaSel As PromptSelectionResult
        ' DXF group 0 is the entity type, and the wildcard matches any type, so the filter accepts
        ' every object.
        StaExt.Add(New TypedValue(0, "*"))    'Accept all
        ActEdt.WriteMessage(vbLf & "DS> Select Objects to Export & Link ...")
        FirFlt = New SelectionFilter(StaExt.ToArray)
        StaSel = ActEdt.GetSelection(FirFlt)
        If StaSel.Status = PromptStatus.OK Then
            Using ActTra As Transaction = ActDbs.TransactionManager.StartTransaction
                Using ActDoc.LockDocument
                    ProgressInit(ActEdt, "Processing:", StaSel.Value.GetObjectIds.Length)
                    For Each ObjOid As ObjectId In StaSel.Value.GetObjectIds()
                        Dim ActEnt As Entity = CType(ObjOid.GetObject(OpenMode.ForRead), Entity)
                        Dim ObjTyp As String = SplitLast(ActEnt.GetType.ToString, "")
                        ' Objects of the same table name share one table, so all references to one
                        ' block land together and all dimension types share Dimension.
                        Dim TblNam As String = GetTableName(ActEnt)
                        If ActDatSet.Tables.Contains(TblNam) = False Then
                            ActDatSet.Tables.Add(TblNam)
                        End If
                        ColumnCheckAdd(ActDatSet.Tables(TblNam), "HANDLE", GetType(String))
                        Dim ObjHnd As String = ObjOid.Handle.ToString
                        ActDrw = Nothing
                        ' The handle is hex text with no quotes, so it can be embedded directly in
                        ' the filter expression.
                        Dim ActRws() As DataRow = ActDatSet.Tables(TblNam).Select("HANDLE = '" & ObjHnd & "'")
                        ' An object with no row gets a new one, and an object already exported
                        ' reuses its row so that values are refreshed rather than duplicated.
                        If ActRws.Length = 0 Then
                            ActDrw = ActDatSet.Tables(TblNam).Rows.Add()
                            ActDrw("HANDLE") = ObjHnd
                        ElseIf ActRws.Length = 1 Then 'Exists
                            ActDrw = ActRws(0)
                        End If
                        ' Each branch writes only when its checkbox is ticked, so unticked types
                        ' still get a row that holds just the HANDLE.
                        If TypeOf (ActEnt) Is BlockReference Then
                            Dim ActBrf As BlockReference = CType(ActEnt, BlockReference)
                            If BlkAtt.Checked Then
                                ' Each attribute key becomes its own column, so blocks with
                                ' different attribute sets widen the shared table.
                                Dim AtbVal As Dictionary(Of String, String) = GetAttributes(ActBrf)
                                For Each StaKvp As KeyValuePair(Of String, String) In AtbVal
                                    ColumnCheckAdd(ActDatSet.Tables(TblNam), StaKvp.Key, GetType(String))
                                    ActDrw(StaKvp.Key) = StaKvp.Value
                                Next
                            End If
                        ElseIf TypeOf (ActEnt) Is Dimension Then
                            Dim ActDim As Dimension = CType(ActEnt, Dimension)
                            If DimTxt.Checked Then
                                ColumnCheckAdd(ActDatSet.Tables(TblNam), "TEXT", GetType(String))
                                ActDrw("TEXT") = SupExtDimension.Mtext(ActDim).Text
                            End If
                        ElseIf TypeOf (ActEnt) Is MText Then
                            Dim ActMtx As MText = CType(ActEnt, MText)
                            If MtxCon.Checked Then
                                ColumnCheckAdd(ActDatSet.Tables(TblNam), "TEXT", GetType(String))
                                ' MText.Text returns the contents without formatting codes, so
                                ' plain text is stored.
                                ActDrw("TEXT") = ActMtx.Text
                            End If
                        ElseIf TypeOf (ActEnt) Is Polyline Then
                            Dim ActPlc As Polyline = CType(ActEnt, Polyline)
                            If PlnAre.Checked Then
                                ColumnCheckAdd(ActDatSet.Tables(TblNam), "AREA", GetType(Double))
                                ' AREA and LENGTH are Double columns, unlike the other columns,
                                ' which are strings.
                                ActDrw("AREA") = ActPlc.Area
                            End If
                            If PlnLen.Checked Then
                                ColumnCheckAdd(ActDatSet.Tables(TblNam), "LENGTH", GetType(Double))
                                ActDrw("LENGTH") = ActPlc.Length
                            End If
                        ElseIf TypeOf (ActEnt) Is DBText Then
                            Dim ActDbt As DBText = CType(ActEnt, DBText)
                            If TxtCon.Checked Then
                                ColumnCheckAdd(ActDatSet.Tables(TblNam), "TEXT", GetType(String))
                                ActDrw("TEXT") = ActDbt.TextString
                            End If
                        End If
                        ProgressBump(ActEdt)
                    Next
                End Using
                ' The transaction only reads objects, so Commit just ends it.
                ProgressStop(ActEdt)
                ActTra.Commit()
            End Using
            ' Refreshes the sheet list so that tables created during this export appear.
            FillDropDowns()
        End If
        Enabled = True
        ShowPrompt(ActEdt)
    End Sub

    ''' <summary>
    ''' Reverse of DatExp_Click: objects are opened for write and take values from the row whose
    ''' HANDLE matches, but only when their table exists and exactly one row matches.
    ''' </summary>
    Private Sub DatImp_Click(sender As Object, e As EventArgs) Handles DatImp.Click
        If ActDatSet Is Nothing Then Exit Sub
        Enabled = False
        AppActivate(Caption(ActEdt))
        ShowPrompt(ActEdt)
        Dim FirFlt As SelectionFilter
        Dim StaExt As New List(Of TypedValue)
        Dim StaSel As PromptSelectionResult
        StaExt.Add(New TypedValue(0, "*"))    'Accept all
        ActEdt.WriteMessage(vbLf & "DS> Select Objects to Import Data ...")
        FirFlt = New SelectionFilter(StaExt.ToArray)
        StaSel = SupExtEditor.ActEdt.GetSelection(FirFlt)
        If StaSel.Status = PromptStatus.OK Then
            Using ActTra As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Using SupExtEditor.ActDoc.LockDocument
                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", StaSel.Value.GetObjectIds.Length)
                    For Each ObjOid As ObjectId In StaSel.Value.GetObjectIds()
                        ' ForWrite is needed because each branch may change text or attributes;
                        ' objects on a locked layer would fail to open this way.
                        Dim ActEnt As Entity = CType(ObjOid.GetObject(OpenMode.ForWrite), Entity)
                        Dim ObjTyp As String = SupExtStrings.SplitLast(ActEnt.GetType.ToString, "")
                        Dim TblNam As String = GetTableName(ActEnt)
                        If ActDatSet.Tables.Contains(TblNam) Then
                            Dim ObjHnd As String = ObjOid.Handle.ToString
                            Dim DrwRow() As DataRow = ActDatSet.Tables(TblNam).Select("HANDLE = '" & ObjHnd & "'")
                            If DrwRow.Length = 1 Then
                                Dim ActRow As DataRow = DrwRow(0)
                                If TypeOf (ActEnt) Is BlockReference Then
                                    Dim ActBrf As BlockReference = CType(ActEnt, BlockReference)
                                    If BlkAtt.Checked Then
                                        ' Builds a map from upper-cased column name to value,
                                        ' skipping DBNull cells; where two column names differ
                                        ' only in case, the first one wins. The HANDLE column is
                                        ' included.
                                        Dim AtbVal As New Dictionary(Of String, String)
                                        For Each ActCol As DataColumn In ActDatSet.Tables(TblNam).Columns
                                            If AtbVal.ContainsKey(ActCol.ColumnName.ToUpper) = False AndAlso IsDBNull(ActRow(ActCol.ColumnName)) = False Then
                                                AtbVal(ActCol.ColumnName.ToUpper) = CStr(ActRow(ActCol.ColumnName))
                                            End If
                                        Next
                                        SetAttributes(ActBrf, AtbVal)
                                    End If
                                ElseIf TypeOf (ActEnt) Is Dimension Then
                                    Dim ActDim As Dimension = CType(ActEnt, Dimension)
                                    If DimTxt.Checked Then
                                        If ActDatSet.Tables(TblNam).Columns.Contains("TEXT") AndAlso IsDBNull(ActRow("TEXT")) = False Then
                                            ' DBNull cells are skipped, so an empty cell from a
                                            ' loaded sheet leaves the dimension text unchanged.
                                            ActDim.DimensionText = CStr(ActRow("TEXT"))
                                        End If
                                    End If
                                ElseIf TypeOf (ActEnt) Is MText Then
                                    Dim ActMtx As MText = CType(ActEnt, MText)
                                    If MtxCon.Checked Then
                                        If ActDatSet.Tables(TblNam).Columns.Contains("TEXT") AndAlso IsDBNull(ActRow("TEXT")) = False Then
                                            ' Contents takes the string as it is, including any
                                            ' formatting codes the string contains.
                                            ActMtx.Contents = CStr(ActRow("TEXT"))
                                        End If
                                    End If
                                ElseIf TypeOf (ActEnt) Is Polyline Then
                                    'Polylines not Written Yet
                                ElseIf TypeOf (ActEnt) Is DBText Then
                                    Dim ActDbt As DBText = CType(ActEnt, DBText)
                                    If TxtCon.Checked Then
                                        If ActDatSet.Tables(TblNam).Columns.Contains("TEXT") AndAlso IsDBNull(ActRow("TEXT")) = False Then
                                            ActDbt.TextString = CStr(ActRow("TEXT"))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    Next
                    ' Commit is what makes the writes persist; it runs while the document is still
                    ' locked.
                    ActTra.Commit()
                End Using
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            End Using
            FillDropDowns()
        End If
        Enabled = True
        SupExtEditor.ShowPrompt(SupExtEditor.ActEdt)
    End Sub

    ''' <summary>
    ''' Cells that were edited turn red; RecChanged clears the grid rows, and with them the colors,
    ''' on the next selection change.
    ''' </summary>
    Private Sub RecGrd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles RecGrd.CellEndEdit
        RecGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = System.Drawing.Color.Red
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Index 1 is the sheet tab. Entering it rebuilds the sheet list and clears the grid, so a
    ''' sheet must be picked again.
    ''' </summary>
    Private Sub TxtCon_TabIndexChanged(sender As Object, e As EventArgs) Handles TabCon.SelectedIndexChanged
        If TabCon.SelectedIndex = 1 AndAlso ActDatSet IsNot Nothing Then
            FillDropDowns()
            ShtSel.SelectedIndex = -1
            ShtGrd.DataSource = Nothing
        End If
    End Sub

#End Region

#Region "Record Functions"

    ''' <summary>
    ''' Adds a string column to the table named in RecLab, which RecChanged set from the selected
    ''' object.
    ''' </summary>
    Private Sub RecAdd_Click(sender As Object, e As EventArgs) Handles RecAdd.Click
        Dim NewFldNam As String = InputWindow("Field Name", "Data Connect", "")
        If NewFldNam.Length > 0 Then
            If ActDatSet.Tables(RecLab.Text).Columns.Contains(NewFldNam) = False Then
                ActDatSet.Tables(RecLab.Text).Columns.Add(NewFldNam, GetType(String))
                ' Existing rows get an empty string rather than DBNull, so import and the record
                ' view treat the new field as present but blank.
                For RowIdx As Integer = 0 To ActDatSet.Tables(RecLab.Text).Rows.Count - 1
                    ActDatSet.Tables(RecLab.Text).Rows(RowIdx).Item(NewFldNam) = ""
                Next
                RecGrd.Rows.Add(NewFldNam, "")
                ' Scrolls so that the new last row, the field just added, is visible.
                RecGrd.FirstDisplayedScrollingRowIndex = RecGrd.RowCount - 1
            Else    'Already Exists
                MsgBox("Field Already Exists", MsgBoxStyle.Exclamation, Me.Text)
            End If
        End If
        RecGrd.Focus()
    End Sub

    ''' <summary>
    ''' Handles ImpliedSelectionChanged. It always resets the record view, then refills it only when
    ''' exactly one object is selected and its table exists.
    ''' </summary>
    Private Sub RecChanged(sender As Object, e As EventArgs)
        If ActDatSet IsNot Nothing Then
            RecLab.Text = ""
            RecGrd.Rows.Clear()
            RecButtons(False)
            ActOid = ObjectId.Null
            ' SelectImplied reads the current pickfirst set; Value is Nothing when nothing is
            ' selected.
            Dim StaRes As PromptSelectionResult = SupExtEditor.ActEdt.SelectImplied
            If StaRes.Value IsNot Nothing Then   'Objects Selected
                If StaRes.Value.GetObjectIds.Length = 1 Then 'Object Selected
                    Using ActTra As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        Using SupExtEditor.ActDoc.LockDocument
                            ActOid = StaRes.Value.GetObjectIds(0)
                            Dim ActEnt As Entity = CType(ActOid.GetObject(OpenMode.ForRead), Entity)
                            Dim ObjHnd As String = ActEnt.Handle.ToString
                            Dim TblNam As String = GetTableName(ActEnt)
                            If ActDatSet.Tables.Contains(TblNam) Then
                                Dim DrwRow() As DataRow = ActDatSet.Tables(TblNam).Select("Handle = '" & ObjHnd & "'")
                                If DrwRow.Length = 1 Then
                                    ' Lists one grid row per column in table order, with the name
                                    ' in cell 0 and the value in cell 1, so the first grid row is
                                    ' HANDLE when HANDLE is the table's first column.
                                    For ColIdx As Integer = 0 To DrwRow(0).ItemArray.Length - 1
                                        Dim FldNam As String = ActDatSet.Tables(TblNam).Columns(ColIdx).ColumnName
                                        Dim FldVal As String = ""
                                        If IsDBNull(DrwRow(0).Item(ColIdx)) = False Then
                                            FldVal = CStr(DrwRow(0).Item(ColIdx))
                                        End If
                                        RecGrd.Rows.Add(FldNam, FldVal)
                                    Next
                                    RecGrd.CurrentCell = Nothing
                                End If
                                ' The label and buttons are set even when no row matches, so
                                ' RecAdd can still add fields to that object's table.
                                RecLab.Text = TblNam
                                RecButtons(True)
                            End If
                        End Using
                        ActTra.Commit()
                    End Using
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes the field on the current grid row by removing the column from the table, which drops
    ''' that field from every row in the table, not just from this object.
    ''' </summary>
    Private Sub RecDel_Click(sender As Object, e As EventArgs) Handles RecDel.Click
        If RecGrd.CurrentCell Is Nothing Then Exit Sub
        Dim FldNam As String = CStr(RecGrd(0, RecGrd.CurrentCell.RowIndex).Value)  'Get Field Name
        ' The comparison is upper-cased, so Handle in any case is protected.
        If FldNam.ToUpper.Equals("HANDLE") = False Then
            If ActDatSet.Tables(RecLab.Text).Columns.Contains(FldNam) Then
                ActDatSet.Tables(RecLab.Text).Columns.Remove(FldNam)
                RecGrd.Rows.RemoveAt(RecGrd.CurrentCell.RowIndex)
            End If
        Else    'Handle Field 
            MsgBox("Cannot Delete Handle Field", MsgBoxStyle.Exclamation, "DataConnect")
        End If
    End Sub

    Private Sub RecExl_Click(sender As Object, e As EventArgs) Handles RecExl.Click
        SupExtDataGrid.SendToExcel(RecGrd, False)
    End Sub

    Private Sub RecPrt_Click(sender As Object, e As EventArgs) Handles RecBro.Click
        SupExtDataGrid.SendToBrowser(RecGrd)
    End Sub

    ''' <summary>
    ''' Copies the edited grid values back into the matching DataRow. Only the DataSet changes;
    ''' DatImp_Click is what pushes the values into the drawing.
    ''' </summary>
    Private Sub RecSav_Click(sender As Object, e As EventArgs) Handles RecSav.Click
        Dim ActFld As String
        Dim ActVal As String
        If ActOid.IsValid AndAlso RecGrd.RowCount > 0 Then
            ' Grid row 0 is read as the handle, following the layout RecChanged builds.
            Dim ObjHnd As String = CStr(RecGrd(1, 0).Value)
            ' Doubling single quotes keeps a quote in the value from ending the filter string
            ' literal.
            Dim DrwRow() As DataRow = ActDatSet.Tables(RecLab.Text).Select("Handle = '" & ObjHnd.Replace("'", "''") & "'")
            If DrwRow.Length = 1 Then
                ' The loop starts at 1, so the handle row is never written back.
                For ColIdx As Integer = 1 To RecGrd.RowCount - 1
                    ActFld = CStr(RecGrd(0, ColIdx).Value)
                    ActVal = CStr(RecGrd(1, ColIdx).Value)
                    DrwRow(0).Item(ActFld) = ActVal
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Relies on the same row 0 handle layout as RecSav_Click.
    ''' </summary>
    Private Sub RecSho_Click(sender As Object, e As EventArgs) Handles RecSho.Click
        If RecGrd.RowCount > 0 Then ShowObject(RecGrd(1, 0).Value.ToString)
    End Sub

    ''' <summary>
    ''' The document is locked around the call because this runs from a form event rather than from
    ''' a command.
    ''' </summary>
    Private Sub RecTbl_Click(sender As Object, e As EventArgs) Handles RecTbl.Click
        Using Core.Application.DocumentManager.MdiActiveDocument.LockDocument
            SupExtDataGrid.SendToTable(RecGrd)
        End Using
    End Sub

    Private Sub RecWrd_Click(sender As Object, e As EventArgs) Handles RecWrd.Click
        SupExtDataGrid.SendToWord(RecGrd, False)
    End Sub


    ''' <summary>
    ''' Enabled only by RecChanged once a table exists for the selected object, since each of these
    ''' buttons uses RecLab or the record grid.
    ''' </summary>
    Private Sub RecButtons(SetSta As Boolean)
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

#Region "DataSheet Functions"

    Private Sub ShtExl_Click(sender As Object, e As EventArgs) Handles ShtExl.Click
        SupExtDataGrid.SendToExcel(ShtGrd, False)
    End Sub

    Private Sub ShtPrt_Click(sender As Object, e As EventArgs) Handles ShtBro.Click
        SupExtDataGrid.SendToBrowser(ShtGrd)
    End Sub

    Private Sub ShtSho_Click(sender As Object, e As EventArgs) Handles ShtSho.Click
        ' Uses column 0 of the current row as the handle, the same layout CheckSaveData and
        ' DatExp_Click produce.
        If ShtGrd.RowCount > 0 Then ShowObject(ShtGrd(0, ShtGrd.CurrentCell.RowIndex).Value.ToString)
    End Sub


    Private Sub ShtTbl_Click(sender As Object, e As EventArgs) Handles ShtTbl.Click
        Using Core.Application.DocumentManager.MdiActiveDocument.LockDocument
            SupExtDataGrid.SendToTable(ShtGrd)
        End Using
    End Sub

    Private Sub ShtWrd_Click(sender As Object, e As EventArgs) Handles ShtWrd.Click
        SupExtDataGrid.SendToWord(ShtGrd, False)
    End Sub

    ''' <summary>
    ''' Enabled only after a sheet is bound in ShtSel_SelectedIndexChanged.
    ''' </summary>
    Private Sub ShtButtons(SetSta As Boolean)
        ShtSho.Enabled = SetSta
        ShtBro.Enabled = SetSta
        ShtTbl.Enabled = SetSta
        ShtWrd.Enabled = SetSta
        ShtExl.Enabled = SetSta
    End Sub

#End Region

#Region "Data File Process"

    ''' <summary>
    ''' Opens the system's default mail handler with a prefilled subject.
    ''' </summary>
    Private Sub SndEml_Click(sender As Object, e As EventArgs) Handles SndEml.Click
        System.Diagnostics.Process.Start("mailto:support@toolvendor.example?subject=ToolPac%20Data%20Connection%20Fields%20Needed")
    End Sub

    ''' <summary>
    ''' Builds a fresh DataSet from the workbook and does nothing if the file is missing. Each
    ''' worksheet becomes a table of string columns named from row 1, and the data rows come from
    ''' the sheet's first table.
    ''' </summary>
    Private Sub CheckLoadData(ByVal XlsFil As String)
        If File.Exists(XlsFil) Then
            Dim TimStr As Date = Now    'Get Starting Time
            EchoString(ActEdt, "DS> Loading Data Connection ... ", False)
            DoEvents()  'Keep User Interface Alive
            ActDatSet = New DataSet
            ActDatSet.DataSetName = System.IO.Path.GetFileNameWithoutExtension(XlsFil.ToUpper)
            Using ActWrk As ClosedXML.Excel.XLWorkbook = New ClosedXML.Excel.XLWorkbook(XlsFil)
                For Each XlsSht As ClosedXML.Excel.IXLWorksheet In ActWrk.Worksheets
                    Dim ActTbl As New DataTable
                    ActTbl.TableName = XlsSht.Name
                    ' Header names come from the first cell of each used column.
                    For Each XlsCol As ClosedXML.Excel.IXLColumn In XlsSht.Columns
                        ActTbl.Columns.Add(CStr(XlsCol.Cell(1).Value), GetType(String))
                    Next
                    ActDatSet.Tables.Add(ActTbl)
                    ' Row 1 is the header. For a table of 4 rows, RowCnt runs 2 to 4 and fills
                    ' DataRows 0 to 2, and the 1-based ColCnt maps to the 0-based Item index.
                    For RowCnt As Integer = 2 To XlsSht.Table(0).RowCount
                        ActTbl.Rows.Add()
                        For ColCnt As Integer = 1 To XlsSht.Table(0).ColumnCount
                            ActTbl.Rows(RowCnt - 2).Item(ColCnt - 1) = XlsSht.Table(0).Cell(RowCnt, ColCnt).Value
                        Next
                    Next
                Next
            End Using
            ' The loaded DataSet is registered under the drawing's key in the same way as in
            ' DatNew_Click.
            If ActDatDic.ContainsKey(ActDbs.FingerprintGuid) = False Then
                ActDatDic.Add(ActDbs.FingerprintGuid, ActDatSet)
            Else
                ActDatDic(ActDbs.FingerprintGuid) = ActDatSet
            End If
            FillDropDowns()
            StaLab.Text = XlsFil
            EchoString(ActEdt, "DS> Loading Data Connection ... " & Now.Subtract(TimStr).TotalSeconds.ToString("0.0000 Seconds"), True)
            DoEvents()  'Keep User Interface Alive
        End If
    End Sub

    ''' <summary>
    ''' Writes the whole DataSet to a new workbook, replacing any existing file at that path.
    ''' </summary>
    Private Sub CheckSaveData(ByVal XlsFil As String)
        Dim TimStr As Date = Now    'Get Starting Time
        EchoString(ActEdt, "DS> Saving Connection Data ... ", False)
        DoEvents()  'Keep User Interface Alive
        Using ActWrk As ClosedXML.Excel.XLWorkbook = New ClosedXML.Excel.XLWorkbook
            ' ClosedXML adds one worksheet per DataTable, each holding the data as a table, so
            ' Table(0) below exists and CheckLoadData can read the file back.
            ActWrk.Worksheets.Add(ActDatSet)
            For Each XlsSht As ClosedXML.Excel.IXLWorksheet In ActWrk.Worksheets
                XlsSht.Table(0).Theme = ClosedXML.Excel.XLTableTheme.TableStyleMedium2
                XlsSht.Columns().AdjustToContents()
            Next
            ActWrk.SaveAs(XlsFil)
        End Using
        StaLab.Text = XlsFil
        EchoString(ActEdt, "DS> Saving Connection Data ... " & Now.Subtract(TimStr).TotalSeconds.ToString("0.0000 Seconds"), True)
        DoEvents()  'Keep User Interface Alive
    End Sub

    ''' <summary>
    ''' Lists table names in DataSet order, and Clear drops the current selection.
    ''' </summary>
    Private Sub FillDropDowns()
        ShtSel.Items.Clear()    'Clear Sheets
        For Each ActTbl As DataTable In ActDatSet.Tables
            ShtSel.Items.Add(ActTbl.TableName)
        Next
    End Sub

    ''' <summary>
    ''' Table names group entities: block references by block name in parentheses, every dimension
    ''' subtype under one name, and all other types by the SplitLast result of their type string.
    ''' </summary>
    Private Function GetTableName(ByVal ChkEnt As Entity) As String
        Dim RetNam As String = SplitLast(ChkEnt.GetType.ToString, "")
        If TypeOf (ChkEnt) Is BlockReference Then
            Dim ActBrf As BlockReference = CType(ChkEnt, BlockReference)
            ' For a block named DOOR the table is (DOOR); the parentheses keep block tables apart
            ' from type-name tables.
            RetNam = "(" & ActBrf.Name & ")"
        ElseIf TypeOf (ChkEnt) Is Dimension Then
            ' Aligned, rotated and other dimension subtypes all map here, so they share one table.
            RetNam = "Dimension"
        End If
        Return RetNam
    End Function

    ''' <summary>
    ''' Zooms to and highlights the object with the given handle, first unhighlighting the object
    ''' shown last.
    ''' </summary>
    Private Sub ShowObject(ByVal HndStr As String)
        Dim ActEnt As Entity
        ' This local shadows the ActOid field, so showing an object leaves the record selection
        ' state unchanged.
        Dim ActOid As ObjectId
        Enabled = False
        AppActivate(Caption(ActEdt))    'Activate Editor
        ShowPrompt(ActEdt)
        Using ActTra As Transaction = ActDbs.TransactionManager.StartTransaction
            Using ActDoc.LockDocument
                ' The previous object is unhighlighted only if its handle still resolves to a
                ' valid, unerased object.
                If IsValid(LstSho) Then
                    Dim PrvOid As ObjectId = ObjHnd2Oid(LstSho)
                    If PrvOid.IsValid AndAlso PrvOid.IsErased = False Then
                        Dim PrvEnt As Entity = CType(PrvOid.GetObject(OpenMode.ForRead), Entity)
                        PrvEnt.Unhighlight()
                    End If
                End If
                ActOid = ObjHnd2Oid(HndStr)
                ActEnt = CType(ActOid.GetObject(OpenMode.ForRead), Entity)
                ZoomWindow(ActEdt, ActEnt.GeometricExtents.MinPoint, ActEnt.GeometricExtents.MaxPoint, 0.05F)
                ActEnt.Highlight()
            End Using
            ActTra.Commit()
        End Using
        ' LstSho is updated only after the transaction completes, so the next call knows what to
        ' unhighlight.
        LstSho = HndStr
        Enabled = True
    End Sub


#End Region

End Class
