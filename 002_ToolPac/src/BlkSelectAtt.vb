' A form that selects block inserts by their attribute values. The block list is filled at load,
' and choosing blocks fills the tag list with their attribute tags. Each rule row in the grid
' holds block names, tags, an operator and a value. GetMatches scans the drawing's inserts against
' those rows. The resulting handles either become a new named group (MakGrp) or the current
' selection (MakSel), and the form then closes.
#Region "Imports"
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports ToolPac.Support
Imports ToolPac.Dialog
Imports ToolPac.GenTypeDef
Imports ToolPac.GenInput
Imports ToolPac.GenWindows
Imports ToolPac.GenOption
Imports ToolPac.Conversion
Imports ToolPac.GenOther
Imports ToolPac.GenSpCadEnt
#End Region

Partial Public Class BlkSelectAtt

#Region "Variables"
    ''' <summary>
    ''' When True, BlkLst_SelectedIndexChanged does nothing. Bulk select and clear set it so the tag
    ''' list is rebuilt once afterwards, not once per item.
    ''' </summary>
    Dim IsInit As Boolean = False
    ''' <summary>
    ''' Help key passed to ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "BlkSelAtt"
#End Region

#Region "Block Events"
    Private Sub BlkClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkClr.Click
        IsInit = True
        SelectNone(BlkLst)
        IsInit = False
        ' The handler is called by hand after the flag is reset so the tag list matches the new
        ' selection. After a clear that leaves it empty.
        BlkLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' With one block selected its tags are loaded directly. With several, the lists are merged
    ''' without duplicates in first-seen order, e.g. tags {A,B} and {B,C} give A, B, C.
    ''' </summary>
    Private Sub BlkLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlkLst.SelectedIndexChanged

        If IsInit = False Then
            TagLst.Items.Clear()
            If BlkLst.SelectedItems.Count = 1 Then
                TagLst.Items.AddRange(BlockAttrTagsX(BlkLst.Text).ToArray)
            Else
                For Each txt As String In BlkLst.SelectedItems
                    Dim lst As List(Of String) = BlockAttrTagsX(txt)
                    For Each itm In lst
                        If Not TagLst.Items.Contains(itm) Then
                            TagLst.Items.Add(itm)
                        End If
                    Next
                Next
            End If
        End If
    End Sub

    Private Sub BlkPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkPik.Click
        ' The form is hidden so the user can pick in the drawing, and it is shown again at the end
        ' whatever the pick returned.
        Me.Hide()

        ' A filter pair of code 0 with "INSERT" limits the pick to block references.
        Dim typ(0) As Short
        Dim dat(0) As String
        typ(0) = 0
        dat(0) = "INSERT"

        Dim Fils As List(Of Long) = PmtGetSelection("DS> Select Inserts ...", typ, dat)
        If Fils.Count > 0 Then
            Dim di As New GenTypeDef.DsInsertX
            Dim lst As New List(Of String)
            For Each lng As Long In Fils
                Dim att As Dictionary(Of String, String) = Nothing
                ' Only inserts that InsertGetX reads successfully contribute a block name, and
                ' each name is kept once.
                If InsertGetX(lng, di, att) Then
                    If Not lst.Contains(di.BlkNam) Then
                        lst.Add(di.BlkNam)
                    End If
                End If
            Next
            If lst.Count > 0 Then
                For Each itm As String In lst
                    ' SetSelected adds to the existing list selection rather than replacing it.
                    BlkLst.SetSelected(BlkLst.Items.IndexOf(itm), True)
                Next
            End If
        End If
        Me.Show()
    End Sub

    Private Sub BlkSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkSel.Click
        IsInit = True
        SelectAll(BlkLst)
        IsInit = False
        BlkLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub
#End Region

#Region "Main Form Event"

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BlkLst.Items.AddRange(BlockListX(False, False).ToArray)
        ' The operator text is stored in the grid and later handed to CompareAt.
        OptLst.Items.AddRange({"=", "<", "<=", ">", ">=", "<>", "*"})
        OptLst.Text = "="
    End Sub

#End Region

#Region "Button Click Events"

    ''' <summary>
    ''' Returns the handles of inserts that satisfy at least one grid row. It returns an empty list
    ''' when the grid has no rows or nothing matches.
    ''' </summary>
    Private Function GetMatches() As List(Of Long)
        Dim lng As New List(Of Long)
        If PrcGrd.RowCount > 0 Then
            Dim tgs As New List(Of String)
            For i As Int16 = 0 To CType(PrcGrd.RowCount - 1, Int16)
                ' Column 0 may hold several comma-joined names. All rows are merged into one
                ' distinct list, e.g. rows "A,B" and "B,C" give A,B,C.
                Dim tx() As String = CType(PrcGrd.Item(0, i).Value.ToString, String).Split(CChar(","))
                For Each itm As String In tx
                    If Not tgs.Contains(itm) Then tgs.Add(itm)
                Next
            Next
            Dim sx As String = ""
            For Each t As String In tgs
                sx &= IIf(IsValid(sx), ",", "")
                sx += t
            Next

            ' Codes 0 and 2 restrict the search to inserts whose block name is in the comma list
            ' built above, so only blocks named in some row are evaluated.
            Dim Fils As List(Of Long) = GetSelectSetX(New Short() {0, 2}, New String() {"INSERT", sx}, "", Nothing)
            If Fils.Count > 0 Then
                Dim di As New GenTypeDef.DsInsertX
                Dim att As New Dictionary(Of String, String)
                ' The progress bar is bumped once per candidate insert and stopped after the loop.
                ProgressInit(ActEdt, "Evaluating: ", Fils.Count)
                For Each lng2 As Long In Fils
                    Dim ok As Boolean = False
                    If GenOther.InsertGetX(lng2, di, att) Then
                        If di.HasAtt Then
                            ' Every attribute is tested against every row. The tag key is
                            ' upper-cased before the membership test, and the value is compared as
                            ' read. One hit in any row marks the insert, so rows combine as OR and
                            ' the loops continue after a match.
                            For Each kvp As KeyValuePair(Of String, String) In att
                                Dim k As String = kvp.Key.ToUpper
                                Dim v As String = kvp.Value
                                For i1 As Integer = 0 To PrcGrd.RowCount - 1
                                    Dim b As String = di.BlkNam
                                    Dim b1 As String = PrcGrd.Item(0, i1).Value
                                    Dim tg As String = PrcGrd.Item(1, i1).Value
                                    Dim op As String = PrcGrd.Item(2, i1).Value
                                    Dim f1 As String = PrcGrd.Item(3, i1).Value

                                    If Member(b, b1.Split(CChar(","))) Then
                                        If Member(k, tg.Split(CChar(","))) Then
                                            If CompareAt(v, f1, op) Then
                                                ok = True
                                            End If
                                        End If
                                    End If
                                Next
                            Next
                        End If
                    End If
                    If ok Then
                        lng.Add(lng2)
                    End If
                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)
            End If
        End If
        Return lng
    End Function

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub MakGrp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MakGrp.Click
        Dim lng As List(Of Long) = GetMatches()
        If lng.Count > 0 Then
            Dim nam As String = InputWindow("Group Name:", Me.Text, "")
            If IsValid(nam) Then
                ' The transaction commits in both branches. A duplicate name only shows a message
                ' and leaves the form open for another try.
                Using ad As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                    If GroupList().Contains(nam) = True Then
                        MsgBox("Group Name Already Exists")
                    Else
                        Dim grp As Teigha.DatabaseServices.Group = GroupAdd(nam, "")
                        AddHandles(grp, lng)
                        SelectObjects(grp)
                        EchoString(ActEdt, "(" & lng.Count & ") Objects Selected", True)
                        Me.Close()
                    End If
                    ad.Commit()
                End Using
            End If
        End If
    End Sub

    Private Sub MakSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MakSel.Click
        Dim lng As List(Of Long) = GetMatches()
        ' The count is echoed even when zero, and the form closes either way.
        If lng.Count > 0 Then ObjSelectX(lng)
        EchoString(ActEdt, "(" & lng.Count & ") Objects Selected", True)
        Me.Close()
    End Sub

    Private Sub PrcClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcClr.Click
        PrcGrd.Rows.Clear()
    End Sub

    Private Sub PrcAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcAdd.Click
        Dim sx1 As String = ""
        ' Selected names are joined with commas; the separator is added only once the string is
        ' non-empty. No selection yields an empty cell.
        For Each itm As String In BlkLst.SelectedItems
            sx1 &= IIf(IsValid(sx1), ",", "")
            sx1 += itm
        Next
        Dim sx2 As String = ""
        For Each itm As String In TagLst.SelectedItems
            sx2 &= IIf(IsValid(sx2), ",", "")
            sx2 += itm
        Next
        ' Column order must stay block names, tags, operator, value, since GetMatches reads the
        ' cells by index 0 to 3.
        PrcGrd.Rows.Add(sx1, sx2, OptLst.Text, FndVal.Text)
        FndVal.Text = ""
    End Sub

#End Region

#Region "Tag Events"
    Private Sub TagClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TagClr.Click
        SelectNone(TagLst)
    End Sub

    Private Sub TagSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TagSel.Click
        SelectAll(TagLst)
    End Sub
#End Region

End Class
