' Lets the user reorder a block's attribute definitions in a grid and then applies that order to
' the block and to its inserts. Load fills the block list and two lookups keyed by block name.
' Selecting a block loads its attribute definitions into the grid as tag, default text and prompt
' rows, in block-record order. The move buttons only reorder grid rows and raise the change flag.
' Nothing in the drawing changes until Accept, in one transaction, updates the definition and
' either the picked inserts or every matching insert. The three option checkboxes are read from
' and written back to the registry under ObjKey.
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices

Public Class AttOrder
    ''' <summary>
    ''' Set by any move button and cleared when another block is selected; while it is False, Accept
    ''' changes nothing in the drawing.
    ''' </summary>
    Private WasChg As Boolean = False
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Holds the inserts picked with InsSel; when it is empty and AttAll is checked, Accept fills
    ''' it with every insert of the block.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Both dictionaries are keyed by block name as listed in BlkLst: this one holds the block
    ''' record id and DesDic holds the record's Comments text.
    ''' </summary>
    Private NamDic As New Dictionary(Of String, ObjectId)
    Private DesDic As New Dictionary(Of String, String)
    Private ObjKey As String = "BlkAttOrd"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        If WasChg Then
            ' Start time for the elapsed seconds echoed once the commit is done.
            Dim StrTim As Date = Now
            EchoString(ActEdt, "DS> " & "Processing Selected Opiions ... ", False)
            DoEvents()
            Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction
                ' The definitions keep their positions, but their contents are rewritten so the
                ' Nth definition takes the Nth grid row. Example: grid order B, A, C over
                ' definitions A, B, C gives the first definition B's tag, default text and prompt.
                If RedBlk.Checked Then
                    Dim Row As Integer = 0
                    Dim BlkId As ObjectId = NamDic(BlkLst.Text)
                    Dim BlkRec As BlockTableRecord = BlkId.GetObject(OpenMode.ForWrite)
                    For Each Eid As ObjectId In BlkRec
                        Dim Ent As Entity = Eid.GetObject(OpenMode.ForWrite)
                        If TypeOf Ent Is AttributeDefinition Then
                            Dim Att As AttributeDefinition = Ent
                            Att.Tag = CStr(AttGrd.Item(0, Row).Value)
                            Att.TextString = CStr(AttGrd.Item(1, Row).Value)
                            Att.Prompt = CStr(AttGrd.Item(2, Row).Value)
                            Row += 1
                        End If
                    Next
                End If
                ' Picked inserts take priority, so all inserts are selected only when none were
                ' picked. The filter matches entity type INSERT (code 0), the block name (code 2)
                ' and the attributes-follow flag 66 = 1.
                If AttAll.Checked And OidLst.Count = 0 Then
                    Dim List As New List(Of TypedValue)
                    List.Add(New TypedValue(0, "INSERT"))
                    List.Add(New TypedValue(2, BlockNames(BlkLst.Text)))
                    List.Add(New TypedValue(66, 1))
                    Dim Flt As New SelectionFilter(List.ToArray)
                    Dim Rst As PromptSelectionResult = ActEdt.SelectAll(Flt)
                    If Rst.Status = PromptStatus.OK Then OidLst = New List(Of ObjectId)(Rst.Value.GetObjectIds)
                End If
                If OidLst.Count > 0 Then
                    For Each InsId As ObjectId In OidLst
                        Dim Ins As BlockReference = InsId.GetObject(OpenMode.ForWrite)
                        If Ins.AttributeCollection.Count > 0 Then
                            Dim AttCol As AttributeCollection = Ins.AttributeCollection
                            ' Text is captured by tag before any tag is renamed, so each value can
                            ' follow its tag to its new position. Tags within one insert must be
                            ' distinct, because Dictionary.Add throws on a repeated key.
                            Dim TxtDic As New Dictionary(Of String, String)
                            For Each TagId As ObjectId In AttCol
                                Dim Tag As AttributeReference = TagId.GetObject(OpenMode.ForWrite)
                                TxtDic.Add(Tag.Tag, Tag.TextString)
                            Next
                            Dim Row As Integer = 0
                            ' Each reference, in collection order, takes the tag of the matching
                            ' grid row and then the text stored under that tag. Example: A=1, B=2,
                            ' C=3 with grid order B, A, C gives B=2, then A=1, then C=3.
                            For Each TagId As ObjectId In AttCol
                                Dim Tag As AttributeReference = TagId.GetObject(OpenMode.ForWrite)
                                Tag.Tag = CStr(AttGrd.Item(0, Row).Value)
                                Tag.TextString = TxtDic(Tag.Tag)
                                Row += 1
                            Next
                        End If
                    Next
                End If
                ' One commit covers both the definition and the insert updates; if an exception
                ' occurs before this line, the transaction is disposed uncommitted and neither
                ' update is kept.
                Tx.Commit()
            End Using
            EchoString(ActEdt, "DS> " & "Processing Selected Opiions ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True)
            DoEvents()
            ' The form closes only after changes are applied; when no move was made, it stays open
            ' behind the message.
            Me.Close()
        Else
            MsgBox("No Ordering Changes Made", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub BlkLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlkLst.SelectedIndexChanged
        AttGrd.Rows.Clear()
        BlkDes.Text = DesDic.Item(BlkLst.Text)
        Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim BlkId As ObjectId = NamDic(BlkLst.Text)
            Dim BlkRec As BlockTableRecord = BlkId.GetObject(OpenMode.ForRead)
            ' Rows are added in block-record order, the same order Accept walks when writing them
            ' back, so row N always lines up with definition N.
            For Each Eid As ObjectId In BlkRec
                Dim Ent As Entity = Eid.GetObject(OpenMode.ForRead)
                If TypeOf Ent Is AttributeDefinition Then
                    Dim Att As AttributeDefinition = Ent
                    AttGrd.Rows.Add(Att.Tag, Att.TextString, Att.Prompt)
                End If
            Next
            Tx.Commit()
        End Using
        ' Moves and inserts picked for the previous block no longer apply.
        WasChg = False
        OidLst.Clear()
    End Sub

    Private Sub BlkPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlkPik.Click
        ' The form is hidden so the user can pick in the drawing, and it is shown again whether or
        ' not the pick succeeds.
        FormHide(ActEdt, Me, False)
        Dim Pop As New PromptEntityOptions(vbCrLf & "DS> " & "Select Block:")
        Pop.SetRejectMessage(vbCrLf & "Select only insert objects !!!")
        Pop.AddAllowedClass(GetType(BlockReference), True)
        Dim Per As PromptEntityResult = ActEdt.GetEntity(Pop)
        If Per.Status = PromptStatus.OK Then
            Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim Blkref As BlockReference = Per.ObjectId.GetObject(OpenMode.ForRead)
                ' The effective name is matched against the list. Selecting a different item this
                ' way raises SelectedIndexChanged, which reloads the grid and drops pending moves
                ' and picks.
                Dim BlkNam As String = EffectiveName(Blkref)
                If BlkLst.Items.Contains(BlkNam) Then
                    BlkLst.Text = BlkNam
                Else
                    MsgBox("Selected Block Not Found", MsgBoxStyle.Exclamation, Me.Text)
                End If
                Tx.Commit()
            End Using
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        MyBase.Close()
    End Sub

    Private Sub InsSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsSel.Click
        FormHide(ActEdt, Me, False)
        Dim List As New List(Of TypedValue)
        List.Add(New TypedValue(0, "INSERT"))
        ' Uses the same filter as Accept; a new pick replaces any earlier picked list rather than
        ' adding to it.
        List.Add(New TypedValue(2, BlockNames(BlkLst.Text)))
        List.Add(New TypedValue(66, 1))
        Dim Flt As New SelectionFilter(List.ToArray)
        Dim Rst As PromptSelectionResult = ActEdt.GetSelection(Flt)
        If Rst.Status = PromptStatus.OK Then OidLst = New List(Of ObjectId)(Rst.Value.GetObjectIds)
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including Cancel and Escape, so the next Load restores the last
        ' options.
        RegPutValue("ToolPac", ObjKey, "RedBlk", RedBlk.Checked)
        RegPutValue("ToolPac", ObjKey, "AttAll", AttAll.Checked)
        RegPutValue("ToolPac", ObjKey, "AttSel", AttSel.Checked)
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On first use, redefining the block and updating all inserts are on, and picked-inserts
        ' mode is off.
        RedBlk.Checked = CBool(RegGetValue("ToolPac", ObjKey, "RedBlk", True))
        AttAll.Checked = CBool(RegGetValue("ToolPac", ObjKey, "AttAll", True))
        AttSel.Checked = CBool(RegGetValue("ToolPac", ObjKey, "AttSel", False))
        Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each Nam As String In BlockList(ActDbs, False, True)
                Dim Rec As BlockTableRecord = BlockRecByName(ActDbs, Nam, OpenMode.ForRead)
                NamDic.Add(Rec.Name, Rec.ObjectId)
                DesDic.Add(Rec.Name, Rec.Comments)
                BlkLst.Items.Add(Rec.Name)
            Next
            Tx.Commit()
        End Using
        If BlkLst.Items.Count > 0 Then
            ' Sorting is applied after all names are added. Setting index 0 raises
            ' SelectedIndexChanged, which fills the grid and description for the first block.
            BlkLst.Sorted = True
            BlkLst.SelectedIndex = 0
        End If
        ' KeyPreview lets the form see Escape before the focused control does.
        Me.KeyPreview = True
        IsInit = False
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub AttSelModeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttSel.CheckedChanged, AttAll.CheckedChanged
        ' InsSel is usable only while AttSel is checked; handling both boxes' events keeps it in
        ' step whichever one changes.
        InsSel.Enabled = AttSel.Checked
    End Sub

    Private Sub OrdMbt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdMbt.Click
        ' The button is disabled, and DoEvents lets the form repaint while rows move. WasChg is
        ' set even if no row actually moved.
        OrdMbt.Enabled = False
        DoEvents()
        MoveRowsToBottom(AttGrd)
        OrdMbt.Enabled = True
        DoEvents()
        AttGrd.Focus()
        WasChg = True
    End Sub

    Private Sub OrdMup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdMup.Click
        OrdMup.Enabled = False
        DoEvents()
        MoveRowsUp(AttGrd)
        OrdMup.Enabled = True
        DoEvents()
        AttGrd.Focus()
        WasChg = True
    End Sub

    Private Sub OrdMdn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdMdn.Click
        OrdMdn.Enabled = False
        DoEvents()
        MoveRowsDown(AttGrd)
        OrdMdn.Enabled = True
        DoEvents()
        AttGrd.Focus()
        WasChg = True
    End Sub

    ''' <summary>
    ''' Same pattern as the other move buttons, using the top-moving helper.
    ''' </summary>
    Private Sub OrdMtp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdMtp.Click
        OrdMtp.Enabled = False
        DoEvents()
        MoveRowsToTop(AttGrd)
        OrdMtp.Enabled = True
        DoEvents()
        AttGrd.Focus()
        WasChg = True
    End Sub

End Class
