' Lets the user build a list of rules over block attributes, finds the INSERT entities that
' satisfy them, and then either selects those entities or puts them into a new named group. The
' block list and tag list feed PrcAdd_Click, which writes one grid row of blocks, tags, operator
' and value. GetMatches reads those rows back in the same column order. It is the single search
' path shared by MakSel_Click and MakGrp_Click.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports BrxDb = Teigha.DatabaseServices
Imports BrxGe = Teigha.Geometry

Public Class BlkSelectAtt
    ''' <summary>
    ''' While True, BlkLst_SelectedIndexChanged returns at once, so a bulk selection change does not
    ''' rebuild the tag list once per item.
    ''' </summary>
    Private IsInit As Boolean = False
    Private ObjKey As String = "BlkSelAtt"

    Private Sub BlkClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkClr.Click
        IsInit = True
        ' The flag is cleared before the explicit call, so the tag list is rebuilt a single time
        ' for the final selection.
        SupGenForms.SelectNone(BlkLst)
        IsInit = False
        BlkLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub BlkLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlkLst.SelectedIndexChanged
        Dim sName As String
        Dim SAtts As List(Of String)

        If IsInit Then Exit Sub

        ' With one block selected, its tags are shown directly. With several, the tags are merged
        ' without duplicates. With none, the loop adds nothing and the tag list stays empty.
        TagLst.Items.Clear()
        If BlkLst.SelectedItems.Count = 1 Then
            TagLst.Items.AddRange(GenOther.BlockAttrTagsX(BlkLst.Text).ToArray)
        Else
            For Each sName In BlkLst.SelectedItems
                SAtts = GenOther.BlockAttrTagsX(sName)
                For Each sT As String In SAtts
                    If Not TagLst.Items.Contains(sT) Then TagLst.Items.Add(sT)
                Next
            Next
        End If
    End Sub

    Private Sub BlkPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkPik.Click
        Dim DsInsert As GenTypeDef.DsInsertX
        Dim InsNames As List(Of String)
        Dim Sels As List(Of Long)
        Dim Sel As Long
        Dim Add As String

        ' The form is hidden so the drawing can be picked from, and it is shown again after
        ' picking whether or not anything was chosen.
        Hide()
        ' The filter uses group code 0 (entity type), so only INSERT entities can be picked.
        Sels = AcdApp.PmtGetSelection("DS> Select Inserts ...", {0}, {"INSERT"})
        If Sels.Count > 0 Then
            DsInsert = Nothing
            InsNames = New List(Of String)
            For Each Sel In Sels
                If ZalvaVio.GenOther.InsertGetX(Sel, DsInsert, Nothing) Then
                    ' Each block name is added only once, however many of its inserts were picked.
                    ' DsInsert is reused across iterations.
                    If Not InsNames.Contains(DsInsert.BlkNam) Then InsNames.Add(DsInsert.BlkNam)
                End If
            Next
            If InsNames.Count > 0 Then
                For Each Add In InsNames
                    BlkLst.SetSelected(BlkLst.Items.IndexOf(Add), True)
                Next
            End If
        End If
        Show()
    End Sub

    Private Sub BlkSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkSel.Click
        IsInit = True
        SupGenForms.SelectAll(BlkLst)
        IsInit = False
        BlkLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BlkLst.Items.AddRange(GenOther.BlockListX(False, False).ToArray)
        ' The operator strings are passed to CompareAt unchanged. "=" is the default.
        OptLst.Items.AddRange({"=", "<", "<=", ">", ">=", "<>", "*"})
        OptLst.Text = "="
    End Sub

    Private Function GetMatches() As List(Of Long)
        Dim Items As New List(Of Long)
        Dim Matchs As List(Of Long), TagNams As List(Of String), AllTags As String, Sels() As Short
        Dim AllSels() As String, ABlk As String, BlkNams() As String, ATy As Short
        Dim ATgNam As String, BkRefs As Dictionary(Of String, String), DsInsert As GenTypeDef.DsInsertX
        Dim MatchAll As Boolean
        Dim Ref As Long, Kvp As KeyValuePair(Of String, String), TagNam As String, TagVal As String
        Dim BlkNam As String, Tag As String, Opp As String, Val As String, Ind As Integer
        Dim TagNams2() As String

        ' With no rule rows there is nothing to search, so an empty list is returned.
        If PrcGrd.RowCount <= 0 Then Return Items
        TagNams = New List(Of String)
        ' Despite its name, TagNams collects the distinct block names from column 0 of every row.
        For ATy = 0 To PrcGrd.RowCount - 1
            BlkNams = PrcGrd.Item(0, ATy).Value.ToString.Split(CChar(","))
            For Each ABlk In BlkNams
                If Not TagNams.Contains(ABlk) Then TagNams.Add(ABlk)
            Next
        Next

        AllTags = ""
        For Each ATgNam In TagNams
            AllTags += IIf(SupExtStrings.IsValid(AllTags), ",", "") & ATgNam
        Next

        ' Group code 0 = INSERT and group code 2 = the comma-joined block names restrict
        ' candidates to inserts of blocks named in some row. For example, rows for "DOOR" and
        ' "DOOR,WIN" give the name list "DOOR,WIN".
        Sels = {0, 2} : AllSels = {"INSERT", AllTags}
        Matchs = AcdApp.GetSelectSetX(Sels, AllSels, "", Nothing)
        If Matchs.Count <= 0 Then Return Items

        DsInsert = Nothing : BkRefs = New Dictionary(Of String, String)
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", Matchs.Count)
        For Each Ref In Matchs
            ' MatchAll is reset per insert and set by any single attribute and row pair that
            ' passes. One satisfied row is enough for the insert to be kept.
            MatchAll = False
            If ZalvaVio.GenOther.InsertGetX(Ref, DsInsert, BkRefs) Then
                If DsInsert.HasAtt Then
                    For Each Kvp In BkRefs
                        ' Only the attribute tag is upper-cased before it is checked against the
                        ' row's comma-separated tag list.
                        TagNam = Kvp.Key.ToUpper : TagVal = Kvp.Value
                        For Ind = 0 To PrcGrd.RowCount - 1
                            BlkNam = DsInsert.BlkNam
                            BlkNams = CStr(PrcGrd.Item(0, Ind).Value).Split(CChar(","))
                            Tag = CStr(PrcGrd.Item(1, Ind).Value)
                            Opp = CStr(PrcGrd.Item(2, Ind).Value)
                            Val = CStr(PrcGrd.Item(3, Ind).Value)
                            If Member(BlkNam, BlkNams) Then
                                TagNams2 = Tag.Split(CChar(","))
                                If Member(TagNam, TagNams2) Then
                                    If CompareAt(TagVal, Val, Opp) Then MatchAll = True
                                End If
                            End If
                        Next
                    Next
                End If
            End If
            If MatchAll Then Items.Add(Ref)
            ' The progress bar is bumped once per candidate, matching the count given to
            ' ProgressInit.
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
        Next
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

        Return Items
    End Function


    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub MakGrp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MakGrp.Click
        Dim GName As String, Matchs As List(Of Long)
        Matchs = GetMatches()
        ' With no matches, no name is asked for and no group is created.
        If Matchs.Count <= 0 Then Exit Sub

        GName = InputWindow("Group Name:", Text, "")
        If Not SupExtStrings.IsValid(GName) Then Exit Sub
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' When the name already exists, only a message is shown and the form stays open. The
            ' transaction is still committed in both branches.
            If GroupList.Contains(GName) Then
                MsgBox("Group Name Already Exists")
            Else
                Dim Grp As Group = SupExtGroup.GroupAdd(GName, "")
                SupExtGroup.AddHandles(Grp, Matchs)
                SupExtGroup.SelectObjects(Grp)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "(" & Matchs.Count & ") Objects Selected", True)
                Close()
            End If
            Trans.Commit()
        End Using
    End Sub

    Private Sub MakSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MakSel.Click
        Dim Matchs As List(Of Long)
        Matchs = GetMatches()
        If Matchs.Count > 0 Then GenOther.ObjSelectX(Matchs)
        ' The count is echoed and the form closes even when nothing matched.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "(" & Matchs.Count & ") Objects Selected", True)
        Close()
    End Sub

    Private Sub PrcClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcClr.Click
        PrcGrd.Rows.Clear()
    End Sub

    Private Sub PrcAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcAdd.Click
        Dim Blk As String, Blks As String = "", Tag As String, Tags As String = ""
        For Each Blk In BlkLst.SelectedItems
            Blks += IIf(SupExtStrings.IsValid(Blks), ",", "") & Blk
        Next
        For Each Tag In TagLst.SelectedItems
            Tags += IIf(SupExtStrings.IsValid(Tags), ",", "") & Tag
        Next

        ' The columns are written in the order block, tag, operator, value, which GetMatches reads
        ' as columns 0 to 3. Empty selections store empty strings.
        PrcGrd.Rows.Add(Blks, Tags, OptLst.Text, FndVal.Text)
        ' The value box is cleared so the next rule starts blank, while the list selections are
        ' kept.
        FndVal.Text = ""
    End Sub

    Private Sub TagClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TagClr.Click
        SupGenForms.SelectNone(TagLst)
    End Sub

    Private Sub TagSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TagSel.Click
        SupGenForms.SelectAll(TagLst)
    End Sub

End Class
