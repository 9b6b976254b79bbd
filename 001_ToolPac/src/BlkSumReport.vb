' Lets the user pick block inserts in the active drawing, counts them by block name and lists the
' counts in PrcGrd sorted by name. For dynamic blocks, the name can be extended with the value of
' the first dynamic property whose name matches one of the comma-separated patterns typed in
' PrpMth. The other buttons hand PrcGrd to SupExtDataGrid for output to the clipboard, a drawing
' table, Excel, Word, a file or the browser, so they show whatever the last selection produced.
' The pattern text is restored from the registry on load and saved back on closing, and
' SelObj_Click reads it from the form at selection time.
Option Strict Off
Option Explicit On

Public Class BlkSumReport
    ''' <summary>
    ''' Serves as the registry value group for the saved patterns and as the help topic key.
    ''' </summary>
    Dim ObjKey As String = "BlkSumRep"


    Private Sub ClpCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpCpy.Click
        SupExtDataGrid.Copy(PrcGrd)  'Copy to Clipboard
    End Sub

    Private Sub DrwTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrwTbl.Click
        ' The symbol column exists only for the SendToTable call and is removed right after, so
        ' the on-screen grid keeps its normal layout.
        If AddSym.Checked Then
            Dim BlkSym As New System.Windows.Forms.DataGridViewTextBoxColumn
            BlkSym.Name = "BlkSym"
            BlkSym.HeaderText = "Symbol"
            PrcGrd.Columns.Insert(1, BlkSym)
            Dim Row As Short
            For Row = 0 To PrcGrd.RowCount - 1
                ' A row whose BlkNam is DOOR gets <<DOOR>> in the symbol column.
                PrcGrd.Item("BlkSym", Row).Value = "<<" & PrcGrd.Item("BlkNam", Row).Value & ">>"
            Next Row
            SupExtDataGrid.SendToTable(PrcGrd)  'Data Grid to Table
            PrcGrd.Columns.Remove("BlkSym")
        Else
            SupExtDataGrid.SendToTable(PrcGrd)  'Data Grid to Table
        End If
    End Sub

    Private Sub ExpExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False)   'Send Data Grid to Excel
    End Sub

    Private Sub ExpWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False) 'Send Data Grid to Word
    End Sub

    Private Sub FilSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSav.Click
        SupExtDataGrid.SendToFile(PrcGrd)   'Send data to file
    End Sub

   
    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey) 'Display Help
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PrpMth", PrpMth.Text) 'Save Form Data
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' With nothing stored yet, the patterns default to Visibility* and Lookup*.
        PrpMth.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PrpMth", "Visibility*,Lookup*") 'Restore Form Data
    End Sub
    Private Sub Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Print.Click
        SupExtDataGrid.SendToBrowser(PrcGrd) 'Print Display
    End Sub

    
    Private Sub SelObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelObj.Click
        ' The form is hidden while the user picks in the drawing and is shown again at the end,
        ' even when nothing was selected.
        Me.Hide()
        'Get Selected Block Entites
        Dim EntLst As List(Of Long)
        ' The filter pairs group code 0 (entity type) with INSERT, so only block references can be
        ' picked; the handles come back as Long values.
        Dim FltTyp(0) As Short
        Dim FltDat(0) As String
        FltTyp(0) = 0
        FltDat(0) = "INSERT"
        EntLst = AcdApp.PmtGetSelection("DS> Select Inserts ...", FltTyp, FltDat)
        If EntLst.Count > 0 Then
            Dim PrpChr As String = PrpMth.Text
            Dim PrpStr() As Char = {","c}
            ' Patterns are used exactly as split, so a space after a comma becomes part of the
            ' next pattern.
            Dim PrpLst As New List(Of String)(PrpChr.Split(PrpStr))
            ' Keyed by the final name, possibly with a property value appended, and kept sorted so
            ' the grid rows come out in key order.
            Dim BlkSrt As New SortedDictionary(Of String, Integer)    'key=name
            Dim Db As Teigha.DatabaseServices.Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            Using ActTrn As Teigha.DatabaseServices.Transaction = Db.TransactionManager.StartTransaction
                For Each EntId As Long In EntLst
                    Dim ObjId As Teigha.DatabaseServices.ObjectId = Db.GetObjectId(False, New Teigha.DatabaseServices.Handle(EntId), 0)
                    Dim BasBlkRef As Teigha.DatabaseServices.BlockReference = ObjId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
                    Dim BasBlkTblRec As Teigha.DatabaseServices.BlockTableRecord = ActTrn.GetObject(BasBlkRef.BlockTableRecord, Teigha.DatabaseServices.OpenMode.ForRead)
                    Dim BlkNam As String = ""
                    If BasBlkTblRec.IsDynamicBlock Or BasBlkTblRec.IsAnonymous Then  'Anonymous = Dynamic?
                        ' Anonymous *U records are dynamic block variants, so the name is taken
                        ' from the dynamic definition; two DOOR inserts stored as *U12 and *U13
                        ' both count under DOOR.
                        If BasBlkTblRec.Name.StartsWith("*U") Then
                            Dim DynBlkTblRecId As Teigha.DatabaseServices.ObjectId = BasBlkRef.DynamicBlockTableRecord
                            Dim DynBlkTblRec As Teigha.DatabaseServices.BlockTableRecord = ActTrn.GetObject(DynBlkTblRecId, Teigha.DatabaseServices.OpenMode.ForRead, False)
                            BlkNam = DynBlkTblRec.Name
                        Else
                            BlkNam = BasBlkTblRec.Name
                        End If
                        If PrpLst.Count > 0 Then
                            Dim DynBlkRefPrpCol As Teigha.DatabaseServices.DynamicBlockReferencePropertyCollection = BasBlkRef.DynamicBlockReferencePropertyCollection
                            For Each EntPrp As Teigha.DatabaseServices.DynamicBlockReferenceProperty In DynBlkRefPrpCol
                                Dim UseIt As Boolean = False
                                For Each MthPrp As String In PrpLst
                                    ' Matching uses Like wildcards, so Visibility* matches a
                                    ' property named Visibility1.
                                    If EntPrp.PropertyName Like MthPrp Then UseIt = True : Exit For
                                Next MthPrp
                                ' Only the first matching property is appended, for example
                                ' DOOR¦Single, so each distinct value is counted as its own row.
                                If UseIt Then BlkNam &= "¦" & EntPrp.Value : Exit For
                            Next EntPrp
                        End If
                    Else
                        BlkNam = BasBlkTblRec.Name
                    End If
                    ' Names that fail IsValid are not counted at all.
                    If SupExtStrings.IsValid(BlkNam) Then
                        If Not BlkSrt.ContainsKey(BlkNam) Then
                            BlkSrt.Add(BlkNam, 1)
                        Else
                            BlkSrt(BlkNam) = BlkSrt(BlkNam) + 1
                        End If
                    End If
                Next EntId
                PrcGrd.SuspendLayout()
                ' Rows are rebuilt from scratch on each selection, so earlier results are
                ' discarded.
                PrcGrd.Rows.Clear()
                Dim BlkKey, BlkPrp As String
                Dim More As Boolean = False
                For Each KeyVal As KeyValuePair(Of String, Integer) In BlkSrt
                    BlkKey = KeyVal.Key : BlkPrp = ""
                    ' The key is split back into the block name and the property value so they
                    ' fill separate columns.
                    If BlkKey.Contains("¦") Then
                        Dim BlkKeyLst As New List(Of String)(BlkKey.Split("¦"c))
                        BlkKey = BlkKeyLst(0)
                        BlkPrp = BlkKeyLst(1)
                        More = True
                    End If
                    ' Columns are filled with the count, the plain block name, the property value
                    ' and a description looked up from the plain name.
                    PrcGrd.Rows.Add(KeyVal.Value, BlkKey, BlkPrp, GenOther.BlockDescGetX(BlkKey))
                Next KeyVal
                ' The property column is shown only when at least one key carried a property
                ' value.
                PrcGrd.Columns.Item("BlkPrp").Visible = More
                PrcGrd.ResumeLayout()
            End Using
        End If
        Me.Show()
    End Sub

End Class
