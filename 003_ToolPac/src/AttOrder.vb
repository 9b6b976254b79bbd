' Lets the user reorder the attribute definitions of a block chosen from the drawing and carry
' that order to existing inserts of it. Load fills the name-to-id and name-to-comment maps and the
' block list. Selecting a name loads that definition's attributes into the grid, and the move
' buttons reorder grid rows and flag a change. Accept writes the grid order back inside one
' transaction, into the definition, the inserts or both, as the option boxes say; their states are
' kept in the registry between sessions.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class AttOrder

    ''' <summary>
    ''' Set by any move button and cleared when a block is loaded; while False, Accept only shows a
    ''' warning.
    ''' </summary>
    Private WasChg As Boolean = False
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Inserts to update on Accept: filled by InsSel or by Accept's select-all, and emptied
    ''' whenever the block selection changes.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Keyed by block table record name; a duplicate name during Load makes Add throw.
    ''' </summary>
    Private NamDic As New Dictionary(Of String, ObjectId)
    Private DesDic As New Dictionary(Of String, String)
    ''' <summary>
    ''' Registry subkey for the option states, also passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "BlkAttOrd"


    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        If WasChg = True Then

            Dim StrTim As Date = Now
            EchoString(ActEdt, "DS> Processing Selected Opiions ... ", False)
            DoEvents()
            Using Trn As Transaction = ActDbs.TransactionManager.StartTransaction
                ' The definition's attribute definitions are not moved: each one, in drawing
                ' order, takes the tag, default text and prompt of the grid row at the same index.
                ' Example: definitions A then B with the grid moved to B, A gives the first
                ' definition B's three values and the second A's.
                If RedBlk.Checked = True Then
                    Dim AttCnt As Integer = 0
                    Dim BlkBtr As BlockTableRecord
                    Dim BlkEnt As Entity
                    Dim BlkOid As ObjectId = NamDic(BlkLst.Text)
                    BlkBtr = BlkOid.GetObject(OpenMode.ForWrite)
                    For Each EntOid As ObjectId In BlkBtr
                        BlkEnt = EntOid.GetObject(OpenMode.ForWrite)
                        If TypeOf BlkEnt Is AttributeDefinition Then
                            Dim AttDef As AttributeDefinition = BlkEnt
                            AttDef.Tag = AttGrd(0, AttCnt).Value
                            AttDef.TextString = AttGrd(1, AttCnt).Value
                            AttDef.Prompt = AttGrd(2, AttCnt).Value
                            AttCnt += 1
                        End If
                    Next
                End If

                ' Select-all runs only when OidLst is empty, so an InsSel pick is used even with
                ' AttAll checked. The filter keeps inserts of the chosen block whose group 66 is
                ' 1, that is, inserts followed by attributes.
                If AttAll.Checked = True And OidLst.Count = 0 Then
                    Dim FltLst As New List(Of TypedValue)
                    FltLst.Add(New TypedValue(DxfCode.Start, "INSERT"))
                    FltLst.Add(New TypedValue(DxfCode.BlockName, BlockNames(BlkLst.Text)))
                    FltLst.Add(New TypedValue(DxfCode.HasSubentities, 1))
                    Dim Slt As New SelectionFilter(FltLst.ToArray)
                    Dim Scn As PromptSelectionResult = ActEdt.SelectAll(Slt)
                    If Scn.Status = PromptStatus.OK Then
                        OidLst = New List(Of ObjectId)(Scn.Value.GetObjectIds)
                    End If
                End If
                If OidLst.Count > 0 Then
                    For Each ObjOid As ObjectId In OidLst
                        Dim BlkRef As BlockReference = ObjOid.GetObject(OpenMode.ForWrite)
                        If BlkRef.AttributeCollection.Count > 0 Then
                            Dim AttSet As AttributeCollection = BlkRef.AttributeCollection
                            ' Values are captured by tag before any tag changes, so each value can
                            ' follow its tag; two attributes with one tag make Add throw, and the
                            ' uncommitted transaction then discards every change.
                            Dim ValDic As New Dictionary(Of String, String)
                            For Each AttOid As ObjectId In AttSet
                                Dim Attref As AttributeReference = AttOid.GetObject(OpenMode.ForWrite)
                                ValDic.Add(Attref.Tag, Attref.TextString)
                            Next
                            Dim AttCnt As Integer = 0
                            ' Each reference keeps its position and takes the grid tag at its
                            ' index, then the value that tag had. Example: A=1, B=2 with the grid
                            ' ordered B, A become B=2, A=1 in the places A and B held. A grid tag
                            ' the insert lacks makes the lookup throw.
                            For Each AttOid As ObjectId In AttSet
                                Dim Attref As AttributeReference = AttOid.GetObject(OpenMode.ForWrite)
                                Attref.Tag = AttGrd(0, AttCnt).Value
                                Attref.TextString = ValDic(Attref.Tag)
                                AttCnt += 1
                            Next
                        End If
                    Next
                End If
                ' A single commit makes the definition and insert edits all-or-nothing.
                Trn.Commit()

            End Using
            ' Reports elapsed seconds to four decimals; closing then raises FormClosing, which
            ' saves the options.
            EchoString(ActEdt, "DS> Processing Selected Opiions ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True)
            DoEvents()
            Me.Close()

        Else
            MsgBox("No Ordering Changes Made", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub BlkLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkLst.SelectedIndexChanged
        ' Rows are rebuilt in definition order, the same order Accept maps grid rows back onto.
        AttGrd.Rows.Clear()
        BlkDes.Text = DesDic(BlkLst.Text)
        Using Trn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim BlkOid As ObjectId = NamDic(BlkLst.Text)
            Dim DefBtr As BlockTableRecord = BlkOid.GetObject(OpenMode.ForRead)
            Dim AttDef As AttributeDefinition
            For Each EntOid As ObjectId In DefBtr
                Dim BlkEnt As Entity = EntOid.GetObject(OpenMode.ForRead)
                If TypeOf BlkEnt Is AttributeDefinition Then
                    AttDef = BlkEnt
                    AttGrd.Rows.Add(AttDef.Tag, AttDef.TextString, AttDef.Prompt)
                End If
            Next
            Trn.Commit()
        End Using
        ' A picked insert set belongs to the previous block, so it is dropped, and the fresh grid
        ' counts as unchanged.
        OidLst.Clear()
        WasChg = False
    End Sub

    Private Sub BlkPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkPik.Click
        ' FormHide and FormShow bracket the prompt, and FormShow runs whatever the pick status.
        FormHide(ActEdt, Me, False)
        Dim Pno As New PromptEntityOptions(vbCrLf & "DS> Select Block:")
        Pno.SetRejectMessage(vbCrLf & "Select only insert objects !!!")
        Pno.AddAllowedClass(GetType(BlockReference), True)
        Dim Res As PromptEntityResult = ActEdt.GetEntity(Pno)

        If Res.Status = PromptStatus.OK Then
            Using Trn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim BlkRef As BlockReference = Res.ObjectId.GetObject(OpenMode.ForRead)
                Dim BlkNam As String = EffectiveName(BlkRef)
                ' Setting Text to a listed name changes the selection, which reloads the grid
                ' through BlkLst_SelectedIndexChanged.
                If BlkLst.Items.Contains(BlkNam) = True Then
                    BlkLst.Text = BlkNam
                Else
                    MsgBox("Selected Block Not Found", MsgBoxStyle.Exclamation, Text)
                End If
                Trn.Commit()
            End Using
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub


    Private Sub InsSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsSel.Click
        FormHide(ActEdt, Me, False)
        Dim FltLst As New List(Of TypedValue)
        FltLst.Add(New TypedValue(DxfCode.Start, "INSERT"))
        FltLst.Add(New TypedValue(DxfCode.BlockName, BlockNames(BlkLst.Text)))
        FltLst.Add(New TypedValue(DxfCode.HasSubentities, 1))
        Dim Slt As New SelectionFilter(FltLst.ToArray)
        ' Same filter as Accept's select-all, but the user picks; a cancelled pick keeps the
        ' earlier set.
        Dim Scn As PromptSelectionResult = ActEdt.GetSelection(Slt)
        If Scn.Status = PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(Scn.Value.GetObjectIds)
        End If

        FormShow(ActEdt, Me, False)
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saved under ObjKey and read back in MainForm_Load.
        RegPutValue("ToolPac", ObjKey, "RedBlk", RedBlk.Checked)
        RegPutValue("ToolPac", ObjKey, "AttAll", AttAll.Checked)
        RegPutValue("ToolPac", ObjKey, "AttSel", AttSel.Checked)
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RedBlk.Checked = RegGetValue("ToolPac", ObjKey, "RedBlk", True)
        AttAll.Checked = RegGetValue("ToolPac", ObjKey, "AttAll", True)
        AttSel.Checked = RegGetValue("ToolPac", ObjKey, "AttSel", False)
        Using Trn As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Each name is opened for read inside this transaction only to take its name, id and
            ' comments.
            For Each BlkNam As String In BlockList(ActDbs, False, True)
                Dim BlkBtr As BlockTableRecord = BlockRecByName(ActDbs, BlkNam, OpenMode.ForRead)
                NamDic.Add(BlkBtr.Name, BlkBtr.ObjectId)
                DesDic.Add(BlkBtr.Name, BlkBtr.Comments)
                BlkLst.Items.Add(BlkBtr.Name)
            Next
            Trn.Commit()
        End Using
        If BlkLst.Items.Count > 0 Then
            ' Sorting after filling and choosing index 0 selects the alphabetically first name,
            ' which raises SelectedIndexChanged and loads its grid; an empty list leaves the grid
            ' empty.
            BlkLst.Sorted = True
            BlkLst.SelectedIndex = 0
        End If
        ' Lets the form see Escape before the focused control does.
        KeyPreview = True
        IsInit = False
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub AttSelModeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttAll.CheckedChanged, AttSel.CheckedChanged
        ' The pick button is usable only in the picked-set mode.
        InsSel.Enabled = AttSel.Checked
    End Sub

    Private Sub OrdMbt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdMbt.Click
        ' The button stays disabled while rows move, and DoEvents lets that state and the moved
        ' rows repaint; any move flags WasChg, even one that leaves the order unchanged.
        OrdMbt.Enabled = False
        DoEvents()
        MoveRowsToBottom(AttGrd)
        OrdMbt.Enabled = True
        DoEvents()
        AttGrd.Focus()
        WasChg = True
    End Sub

    Private Sub OrdMup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdMup.Click
        ' Same pattern as the bottom move: disable, repaint, move, re-enable, flag the change.
        OrdMup.Enabled = False
        DoEvents()
        MoveRowsUp(AttGrd)
        OrdMup.Enabled = True
        DoEvents()
        AttGrd.Focus()
        WasChg = True
    End Sub

    Private Sub OrdMdn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdMdn.Click
        ' Same pattern, moving the selected rows down.
        OrdMdn.Enabled = False
        DoEvents()
        MoveRowsDown(AttGrd)
        OrdMdn.Enabled = True
        DoEvents()
        AttGrd.Focus()
        WasChg = True
    End Sub

    Private Sub OrdMtp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdMtp.Click
        ' Same pattern, moving the selected rows to the top.
        OrdMtp.Enabled = False
        DoEvents()
        MoveRowsToTop(AttGrd)
        OrdMtp.Enabled = True
        DoEvents()
        AttGrd.Focus()
        WasChg = True
    End Sub

End Class
