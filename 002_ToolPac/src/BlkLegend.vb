' Lets the user pick block definitions and legend columns, then counts every block reference in
' the active drawing and sends the result to a table as a block legend. Load restores the column
' checkboxes and scale text from the registry, fills the block list and selects all of it. Accept
' collects all INSERT entities, keys each chosen one by block name (or by dynamic block name plus
' visibility state), tallies counts and descriptions, then builds one grid row per key. Every
' close, whether from Accept or Cancel, writes the current settings back to the registry.
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput

Public Class BlkLegend

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' With nothing selected the form stays open and only a warning is shown.
        If BlkLst.SelectedItems.Count > 0 Then
            Call SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
            ' Define Legend Fields Dictionary
            Dim FldElm As New Dictionary(Of String, String)
            ' Each key must be the name of a CheckBox inside FldLyo, because the loop below looks
            ' the control up by key. The key also becomes the column name that later row filling
            ' tests with Columns.Contains.
            FldElm.Add("FldSym", "Symbol")
            FldElm.Add("FldCnt", "Count")
            FldElm.Add("FldNam", "Name")
            FldElm.Add("FldDes", "Description")
            ' Build Block Legend Table
            Using DatTab As New DataGridView
                DatTab.RowHeadersVisible = False
                DatTab.AllowUserToAddRows = False
                For Each FldKvp As KeyValuePair(Of String, String) In FldElm
                    If CType(Me.FldLyo.Controls(FldKvp.Key), CheckBox).Checked Then
                        Dim FldCol As New DataGridViewTextBoxColumn
                        FldCol.Name = FldKvp.Key
                        FldCol.HeaderText = FldKvp.Value
                        DatTab.Columns.Add(FldCol)
                    End If
                Next
                ' Right Justify Count Column
                If DatTab.Columns.Contains("FldCnt") Then DatTab.Columns("FldCnt").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ' Collect all BlockReferences
                Dim BlkFlt As New List(Of TypedValue) : BlkFlt.Add(New TypedValue(DxfCode.Start, "INSERT"))
                ' The filter on DxfCode.Start "INSERT" selects every block reference in the
                ' drawing. Filtering to the chosen blocks happens per reference below.
                Dim BlkSst As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(New SelectionFilter(BlkFlt.ToArray))
                If BlkSst.Status = PromptStatus.OK Then
                    ' Counts per legend key. The sorted dictionary makes the legend rows come out
                    ' in key order.
                    Dim SymLst As New SortedDictionary(Of String, Integer)
                    ' Keeps only the first description seen for each key, so later references of
                    ' the same key never overwrite it.
                    Dim DesLst As New Dictionary(Of String, String)
                    ' Iterate entities
                    Using BlkTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        Dim BlkIds As ObjectId() = BlkSst.Value.GetObjectIds
                        For Each BlkId As ObjectId In BlkIds
                            Dim ItmSym As String = String.Empty
                            Dim BlkRef As BlockReference = CType(BlkId.GetObject(OpenMode.ForRead), BlockReference)
                            Dim BlkIdr As ObjectId = BlkRef.BlockTableRecord
                            ' For a dynamic block this is the anonymous record the reference
                            ' actually points to, so its Comments, not the dynamic definition's,
                            ' become the description.
                            Dim BlkDef As BlockTableRecord = CType(BlkIdr.GetObject(OpenMode.ForRead), BlockTableRecord)
                            If BlkRef.IsDynamicBlock Then
                                BlkIdr = BlkRef.DynamicBlockTableRecord
                                Dim BlkDyn As BlockTableRecord = CType(BlkIdr.GetObject(OpenMode.ForRead), BlockTableRecord)
                                ' The list holds definition names, so dynamic references are
                                ' matched through their dynamic definition rather than their
                                ' anonymous name.
                                If BlkLst.SelectedItems.Contains(BlkDyn.Name) Then
                                    BlkIdr = BlkRef.BlockTableRecord
                                    Dim BlkTbr As BlockTableRecord = CType(BlkIdr.GetObject(OpenMode.ForRead), BlockTableRecord)
                                    Dim PrpCol As Teigha.DatabaseServices.DynamicBlockReferencePropertyCollection = BlkRef.DynamicBlockReferencePropertyCollection
                                    For Each PrpDdb As Teigha.DatabaseServices.DynamicBlockReferenceProperty In PrpCol
                                        If PrpDdb.PropertyName.ToUpper = "VISIBILITY" Then
                                            ' The key joins block name and visibility state with a
                                            ' bar, e.g. "Door|Single". Without a VISIBILITY
                                            ' property, ItmSym stays empty for this reference.
                                            ItmSym = BlkDyn.Name & "|" & PrpDdb.Value.ToString
                                        End If
                                    Next
                                End If
                            Else
                                If BlkLst.SelectedItems.Contains(BlkRef.Name) Then
                                    ItmSym = BlkRef.Name
                                End If
                            End If
                            If SupExtStrings.IsValid(ItmSym) Then
                                ' Three references of one key give 1 on the first, then 2 and 3.
                                If Not SymLst.ContainsKey(ItmSym) Then
                                    SymLst.Add(ItmSym, 1)
                                Else
                                    Dim DimCnt As Integer = SymLst(ItmSym)
                                    DimCnt += 1 : SymLst(ItmSym) = DimCnt
                                End If
                                If Not DesLst.ContainsKey(ItmSym) Then
                                    DesLst.Add(ItmSym, BlkDef.Comments)
                                End If
                            End If
                        Next
                        For Each SymKvp As KeyValuePair(Of String, Integer) In SymLst
                            ' With no column checked, no rows are added, but the empty table is
                            ' still sent below.
                            If DatTab.Columns.Count = 0 Then Exit For
                            Dim ItmSym As String = String.Empty
                            Dim ItmNam As String = String.Empty
                            Dim Indice As Integer = DatTab.Rows.Add
                            If SymKvp.Key.Contains("|") Then
                                ' "Door|Single" splits into "Door" and "Single", giving symbol
                                ' "Door" and name "Door (Single)". The row Tag keeps the bare
                                ' block name.
                                Dim ValLst As New List(Of String)(SymKvp.Key.Split("|"c))
                                DatTab.Rows(Indice).Tag = ValLst(0) : ItmSym = ValLst(0)
                                ItmNam = ValLst(0) & " (" & ValLst(1) & ")"
                            Else
                                DatTab.Rows(Indice).Tag = SymKvp.Key : ItmSym = SymKvp.Key : ItmNam = SymKvp.Key
                            End If
                            If DatTab.Columns.Contains("FldSym") Then DatTab("FldSym", Indice).Value = "<<" & ItmSym & ">>"
                            If DatTab.Columns.Contains("FldNam") Then DatTab("FldNam", Indice).Value = ItmNam
                            If DatTab.Columns.Contains("FldCnt") Then DatTab("FldCnt", Indice).Value = SymKvp.Value
                            ' DesLst is looked up with the full key, matching how it was filled.
                            If DatTab.Columns.Contains("FldDes") AndAlso DesLst.ContainsKey(SymKvp.Key) Then DatTab("FldDes", Indice).Value = DesLst(SymKvp.Key)
                        Next
                        BlkTrn.Commit()
                    End Using
                End If
                ' The grid Tag carries the title "Block Legend" for SendToTable.
                DatTab.Tag = "Block Legend"
                Call SupExtDataGrid.SendToTable(DatTab)
            End Using
            ' Closing here also raises FormClosing, so the settings are saved after a legend is
            ' made.
            Me.Close()
        Else
            Call MsgBox("No Blocks Selected", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub BlkAll_Click(sender As Object, e As EventArgs) Handles BlkAll.Click
        Call SupGenForms.SelectAll(Me.BlkLst)
    End Sub

    Private Sub BlkNon_Click(sender As Object, e As EventArgs) Handles BlkNon.Click
        Call SupGenForms.SelectNone(Me.BlkLst)
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Registry value group and help topic key shared by load, close and help.
    ''' </summary>
    Private ObjKey As String = "BlkLegGen"

    ''' <summary>
    ''' Runs on every close, so settings chosen before a Cancel are kept too.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Call SupExtRegistry.RegPutValue("ToolPac", ObjKey, "FldSym", Me.FldSym.Checked)
        Call SupExtRegistry.RegPutValue("ToolPac", ObjKey, "FldNam", Me.FldNam.Checked)
        Call SupExtRegistry.RegPutValue("ToolPac", ObjKey, "FldCnt", Me.FldCnt.Checked)
        Call SupExtRegistry.RegPutValue("ToolPac", ObjKey, "FldDes", Me.FldDes.Checked)
        Call SupExtRegistry.RegPutValue("ToolPac", ObjKey, "BlkScl", Me.BlkScl.Text)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not System.Diagnostics.Debugger.IsAttached Then
            Me.Text = My.Application.Info.ProductName & " " & Me.Text
        End If
        ' Defaults when nothing is stored: Symbol and Description on, Name and Count off, scale
        ' "0.00".
        Me.FldSym.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "FldSym", True), Boolean)
        Me.FldNam.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "FldNam", False), Boolean)
        Me.FldCnt.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "FldCnt", False), Boolean)
        Me.FldDes.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "FldDes", True), Boolean)
        Me.BlkScl.Text = CType(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "BlkScl", "0.00"), String)
        Using BlkTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' The block list is read inside a transaction that is committed unchanged.
            Me.BlkLst.Items.AddRange(SupExtDatabase.BlockList(SupExtDatabase.ActDbs, False, False).ToArray)
            BlkTrn.Commit()
        End Using
        ' Reuses the All button handler so every block starts selected.
        Me.BlkAll_Click(Nothing, Nothing)
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

End Class
