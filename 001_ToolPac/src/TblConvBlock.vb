''' <summary>
''' Builds a drawing table from the attribute values of chosen block inserts. The user picks a block
''' name, which resets the title, clears the selection and disables Accept, then selects inserts of
''' that block that carry attributes. The selected handles are held in HndCol, shared between
''' selecting and accepting. Accept can reorder them by height, fills an unseen grid with one column
''' per attribute tag and one row per insert, then sends it out as a table in the chosen style.
''' </summary>
Public Class TblConvBlock
    Private HndCol As New List(Of Long)
    Private ObjKey As String = "TblCnvAtt"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Dim DF As GenTypeDef.DsInsertX
        Dim DC As New Dictionary(Of String, String)

        If SrtSet.Checked = True Then
            ' Handles are grouped by insertion Y; ascending keys then a reverse give top-to-bottom
            ' rows, e.g. Y 5, 10a, 10b becomes 10b, 10a, 5, so equal heights also flip their
            ' selection order.
            Dim SP As New SortedDictionary(Of Double, List(Of Long))
            For Each H As Long In HndCol
                ' No attribute dictionary is passed here, since only the insertion point is needed
                ' for sorting.
                ZalvaVio.GenOther.InsertGetX(H, DF, Nothing)
                If SP.ContainsKey(DF.InsPnt.Y) Then
                    SP(DF.InsPnt.Y).Add(H)
                Else
                    SP.Add(DF.InsPnt.Y, New List(Of Long) From {H})
                End If
            Next
            HndCol.Clear()
            For Each SV As KeyValuePair(Of Double, List(Of Long)) In SP
                HndCol.AddRange(SV.Value)
            Next
            HndCol.Reverse()
        End If

        Dim DG As New DataGridView
        DG.AllowUserToAddRows = False
        DG.ColumnHeadersVisible = TopHdr.Checked

        For Each NV As String In GenOther.BlockAttrTagsX(BlkFlt.Text)
            ' Column keys are "_" plus the upper-cased tag, so attribute tags match regardless of
            ' case while the header keeps the tag as listed.
            DG.Columns.Add("_" + NV.ToUpper, NV)
        Next
        For Each H As Long In HndCol
            ZalvaVio.GenOther.InsertGetX(H, DF, DC)
            DG.Rows.Add()
            ' Attributes whose tag has no column are skipped, and tags an insert lacks leave that
            ' cell empty.
            For Each KV As KeyValuePair(Of String, String) In DC
                If DG.Columns.Contains("_" + KV.Key.ToUpper) = True Then _
                    DG("_" + KV.Key.ToUpper, DG.RowCount - 1).Value = KV.Value
            Next
        Next

        DG.Tag = TblTit.Text
        ' The table takes the current table style, so the chosen style is made current first.
        Bricscad.ApplicationServices.Application.SetSystemVariable("CTABLESTYLE", TblSty.Text)
        SupExtDataGrid.SendToTable(DG)             ' Send grid to table      
        Me.Close()                               ' Close form     
    End Sub

    Private Sub BlkFlt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BlkFlt.SelectedIndexChanged
        TblTit.Text = BlkFlt.Text + " Table"
        HndCol.Clear()
        Accept.Enabled = False
    End Sub

    Private Sub BlkSel_Click(sender As Object, e As EventArgs) Handles BlkSel.Click
        Dim FType0(2) As Short                   ' Filters the selection set 
        Dim FData0(2) As String

        FType0(0) = 0 : FData0(0) = "INSERT"     ' Object type 
        FType0(1) = 2 : FData0(1) = BlkFlt.Text  ' Blockname 
        FType0(2) = 66 : FData0(2) = 1           ' Attributes included TRUE (66 if ATTDEF - 70) flats 

        HndCol = AcdApp.PmtGetSelection("DS> Select [" + BlkFlt.Text + "] Inserts ...", FType0, FData0)

        BlkRes.Text = "(" + HndCol.Count.ToString + ") Inserts Selected"
        Accept.Enabled = HndCol.Count > 0
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TblConvBlock_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        BlkFlt.Items.AddRange(GenOther.BlockListX(False, True).ToArray)      ' Populate block filter combobox
        ' Setting the index raises SelectedIndexChanged, which sets the default title.
        If BlkFlt.Items.Count > 0 Then BlkFlt.SelectedIndex = 0          ' Select first item

        TblSty.Items.AddRange(GenOther.TableStyleListX(False).ToArray)       ' Populate table style combobox
        TblSty.Text = Bricscad.ApplicationServices.Application.GetSystemVariable("CTABLESTYLE")           ' Set current table style

        Accept.Enabled = False
    End Sub
End Class
