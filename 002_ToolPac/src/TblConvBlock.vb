' Turns a chosen block's inserts into a drawing table. Loading fills the block and table-style
' lists and disables Accept. Selecting inserts stores their handles in HndCol and enables Accept,
' so Accept depends on a prior selection. Accept can reorder the handles by insertion Y, then
' builds a grid with one column per attribute tag and one row per insert. It makes the chosen
' style current and passes the grid to SupExtDataGrid.SendToTable before closing.
Imports bt = ToolPac.GenTypeDef.BaselineTagX
Imports vt = ToolPac.GenTypeDef.ValueTagX

Imports cv = ToolPac.Conversions
Imports gr = IntelliCAD.Graphics
Imports ic = IntelliCAD.Internal
Imports db = IntelliCAD.Database

Public Class TblConvBlock
  ''' <summary>
  ''' Insert handles, replaced by each selection and reordered in place by the Y sort.
  ''' </summary>
  Dim HndCol As New List(Of Long)
  Dim ObjKey As String = "TblCnvAtt"
  Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
    Dim InseDef As New GenTypeDef.DsInsertX, AtrCol As New Dictionary(Of String, String)
    If SrtSet.Checked Then 'sort in descending Y coordinates
      Dim SrtCol As New List(Of KeyValuePair(Of Double, Long))
      For Each Hnd As Long In HndCol
        ' InseDef is reused for every handle, and only its insertion Y is read here.
        GenOther.InsertGetX(Hnd, InseDef, Nothing) : SrtCol.Add(New KeyValuePair(Of Double, Long)(InseDef.InsPnt.Y, Hnd))
      Next
      SrtCol.Sort(Function(A, B) A.Key.CompareTo(B.Key)) : HndCol.Clear()
      For Each Pnt As KeyValuePair(Of Double, Long) In SrtCol : HndCol.Add(Pnt.Value) : Next
      ' The sort runs in ascending Y, so reversing puts the highest insert in the first
      ' row.
      HndCol.Reverse()
    End If
    Dim NewTbl As New DataGridView With {.AllowUserToAddRows = False, .ColumnHeadersVisible = TopHdr.Checked}
    ' Column keys are "_" plus the upper-cased tag, so tag "Part" becomes "_PART" and attribute
    ' lookups below match regardless of case.
    For Each ColNam As String In GenOther.BlockAttrTagsX(BlkFlt.Text) : NewTbl.Columns.Add("_" & ColNam.ToUpper, ColNam) : Next
    For Each Hnd As Long In HndCol
      GenOther.InsertGetX(Hnd, InseDef, AtrCol) : NewTbl.Rows.Add()
      For Each KvpAtr As KeyValuePair(Of String, String) In AtrCol
        ' Attributes whose tag has no column are dropped.
        If Not NewTbl.Columns.Contains("_" & KvpAtr.Key.ToUpper) Then Continue For
        NewTbl("_" & KvpAtr.Key.ToUpper, NewTbl.RowCount - 1).Value = KvpAtr.Value
      Next
    Next
    ' The table takes the current table style, so the chosen style is made current first.
    IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("CTABLESTYLE", TblSty.Text)
    ' The grid's Tag carries the title text into SendToTable.
    NewTbl.Tag = TblTit.Text : SupExtDataGrid.SendToTable(NewTbl) : Me.Close()
  End Sub
  Private Sub BlkFlt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkFlt.SelectedIndexChanged
    TblTit.Text = BlkFlt.Text & " Table"
  End Sub
  Private Sub BlkSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkSel.Click
    ' The filter uses DXF group codes: 0 is entity type INSERT, 2 is the block name, and 66 = 1
    ' means attributes follow.
    Dim BlkAtt(2) As Short, BlkVal(2) As String : BlkAtt(0) = 0 : BlkVal(0) = "INSERT"
    BlkAtt(1) = 2 : BlkVal(1) = BlkFlt.Text : BlkAtt(2) = 66 : BlkVal(2) = CStr(1)
    HndCol = AcdApp.PmtGetSelection("DS> Select [" & BlkFlt.Text & "] Inserts ...", BlkAtt, BlkVal)
    ' An empty selection does not disable Accept again.
    BlkRes.Text = "(" & HndCol.Count.ToString & ") Inserts Selected" : If HndCol.Count > 0 Then Accept.Enabled = True
  End Sub
  Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
  End Sub
  Private Sub TblConvBlock_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    BlkFlt.Items.AddRange(GenOther.BlockListX(False, True).ToArray)
    If BlkFlt.Items.Count > 0 Then BlkFlt.SelectedIndex = 0
    TblSty.Items.AddRange(GenOther.TableStyleListX(False).ToArray) 'Fill with existing styles
    TblSty.Text = CStr(IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("CTABLESTYLE")) : Accept.Enabled = False
  End Sub
End Class
