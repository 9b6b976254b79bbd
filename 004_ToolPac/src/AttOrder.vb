' Lets the user reorder the attribute definitions of one block in a grid and then carry that order
' onto the block's inserts. Load fills the block list, and choosing a block fills the grid with
' each definition's tag, default text and prompt in block order. The move buttons reorder grid
' rows and set WasChg. Accept then rewrites the definitions from the grid by position and, for the
' collected inserts, reassigns tags by position while keeping each value with its tag. The option
' checkboxes are restored on Load and saved on close through the registry helpers under ObjKey.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD
Public Class AttOrder
    ''' <summary>
    ''' Set by any move button and cleared when another block is chosen; while it is false Accept
    ''' only shows a warning.
    ''' </summary>
    Private WasChg As Boolean = False
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Inserts to update, filled by InsSel or by Accept's select-all; cleared on block change so
    ''' picks for one block are never applied to another.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Block name shown in BlkLst to its record id; DesDic holds the matching description for the
    ''' same names.
    ''' </summary>
    Private NamDic As New Dictionary(Of String, ObjectId)
    Private DesDic As New Dictionary(Of String, String)
    ''' <summary>
    ''' Used as the registry subkey for the saved options and as the help topic.
    ''' </summary>
    Private ObjKey As String = "BlkAttOrd"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If WasChg = True Then
            Dim ClkStr As DateTime = [Now]
            EchoString(ActEdt, "DS> Processing Selected Opiions ... ", False)
            DoEvents()
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                ' Grid row n overwrites the n-th attribute definition met while enumerating the
                ' block, so grid rows must stay one-to-one with the definitions loaded by
                ' BlkLst_SelectedIndexChanged; e.g. moving row 3 to the top gives definitions
                ' 1,2,3 the tag, text and prompt of old rows 3,1,2.
                If RedBlk.Checked = True Then
                    Dim SndLvl As Integer = 0
                    Dim BlkObj As ObjectId = NamDic(BlkLst.Text)
                    Dim ActBlk As BlockTableRecord = BlkObj.GetObject(OpenMode.ForWrite)
                    Dim AttEnm As BlockTableRecordEnumerator = ActBlk.GetEnumerator
                    Do While AttEnm.MoveNext = True
                        Dim CurObj As ObjectId = AttEnm.Current
                        Dim CurEnt As Entity = CurObj.GetObject(OpenMode.ForWrite)
                        If TypeOf CurEnt Is AttributeDefinition Then
                            Dim CurDef As AttributeDefinition = CurEnt
                            With CurDef
                                .Tag = AttGrd.Item(0, SndLvl).Value
                                .TextString = AttGrd.Item(1, SndLvl).Value
                                .Prompt = AttGrd.Item(2, SndLvl).Value
                            End With
                            SndLvl += 1
                        End If
                    Loop
                End If
                ' With AttAll checked and nothing picked, every insert of this block is gathered;
                ' the filter codes are 0 entity type INSERT, 2 block name, and 66 = 1 for inserts
                ' followed by attributes.
                If AttAll.Checked = True And OidLst.Count = 0 Then
                    Dim SelByr As New List(Of TypedValue)
                    SelByr.Add(New TypedValue(0, "INSERT"))
                    SelByr.Add(New TypedValue(2, BlockNames(BlkLst.Text)))
                    SelByr.Add(New TypedValue(66, 1))
                    Dim SelFil As New SelectionFilter(SelByr.ToArray)
                    Dim PmtRes As PromptSelectionResult = ActEdt.SelectAll(SelFil)
                    If PmtRes.Status = PromptStatus.OK Then
                        OidLst = New List(Of ObjectId)(PmtRes.Value.GetObjectIds)
                    End If
                End If
                If OidLst.Count > 0 Then
                    For Each CurOid As ObjectId In OidLst
                        Dim CurIns As BlockReference = CurOid.GetObject(OpenMode.ForWrite)
                        If CurIns.AttributeCollection.Count > 0 Then
                            Dim AtrBij As AttributeCollection = CurIns.AttributeCollection
                            ' Values are captured by tag before any tag is renamed, so each value
                            ' can follow its tag to its new position; a reference with a repeated
                            ' tag makes Add throw and nothing is committed.
                            Dim DefDic As New Dictionary(Of String, String)
                            For Each TmpOid As ObjectId In AtrBij
                                Dim CurRef As AttributeReference = TmpOid.GetObject(OpenMode.ForWrite)
                                DefDic.Add(CurRef.Tag, CurRef.TextString)
                            Next
                            Dim AtrNmr As Integer = 0
                            For Each TmpOid As ObjectId In AtrBij
                                Dim CurAtr As AttributeReference = TmpOid.GetObject(OpenMode.ForWrite)
                                ' Reference at position n takes the tag of grid row n, then the
                                ' value that tag had; e.g. refs A="1", B="2" with grid order B, A
                                ' become B="2", A="1". A grid tag missing from this reference
                                ' throws KeyNotFoundException.
                                CurAtr.Tag = AttGrd.Item(0, AtrNmr).Value
                                CurAtr.TextString = DefDic(CurAtr.Tag)
                                AtrNmr += 1
                            Next
                        End If
                    Next
                End If
                ' Reached only when every step succeeded; an exception leaves the transaction
                ' uncommitted, and disposing it through Using discards all edits.
                ActTrn.Commit()
            End Using
            ' Appends the elapsed time since ClkStr to the same status message.
            EchoString(ActEdt, "DS> Processing Selected Opiions ... " & ([Now].Subtract(ClkStr)).TotalSeconds.ToString("0.0000 Seconds"), True)
            DoEvents()
            Me.Close()
        Else
            MsgBox("No Ordering Changes Made" _
                   , MsgBoxStyle.Exclamation _
                   , Me.Text)
        End If
    End Sub

    Private Sub BlkLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BlkLst.SelectedIndexChanged
        ' Rebuilds the grid in the block's own definition order, which is the order Accept relies
        ' on when writing back.
        AttGrd.Rows.Clear()
        BlkDes.Text = DesDic(BlkLst.Text)
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim BlkObj As ObjectId = NamDic(BlkLst.Text)
            Dim ActBlk As BlockTableRecord = BlkObj.GetObject(OpenMode.ForRead)
            Dim AttEnm As BlockTableRecordEnumerator = ActBlk.GetEnumerator
            Do While AttEnm.MoveNext = True
                Dim CurObj As ObjectId = AttEnm.Current
                Dim CurEnt As Entity = CurObj.GetObject(OpenMode.ForRead)
                If TypeOf CurEnt Is AttributeDefinition Then
                    Dim CurAtr As AttributeDefinition = CurEnt
                    AttGrd.Rows.Add(New Object() {CurAtr.Tag, CurAtr.TextString, CurAtr.Prompt})
                End If
            Loop
            ActTrn.Commit()
        End Using
        ' A fresh grid has no pending moves, and earlier picks belonged to the previous block.
        WasChg = False
        OidLst.Clear()
    End Sub

    Private Sub BlkPik_Click(sender As Object, e As EventArgs) Handles BlkPik.Click
        ' The form is hidden so the drawing can be picked, and shown again whether or not the pick
        ' succeeds.
        FormHide(ActEdt, Me, False)
        Dim PmtEnt As New PromptEntityOptions(vbCrLf & "DS> Select Block:")
        PmtEnt.SetRejectMessage(vbCrLf & "Select only insert objects !!!")
        PmtEnt.AddAllowedClass(GetType(BlockReference), True)
        Dim PmtRes As PromptEntityResult = ActEdt.GetEntity(PmtEnt)
        If PmtRes.Status = PromptStatus.OK Then
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ActIns As BlockReference = PmtRes.ObjectId.GetObject(OpenMode.ForRead)
                ' EffectiveName gives the definition name even for dynamic block inserts, matching
                ' the names in BlkLst.
                Dim BlkNam As String = ActIns.EffectiveName
                If BlkLst.Items.Contains(BlkNam) Then
                    ' Selecting the matching entry reloads the grid through
                    ' BlkLst_SelectedIndexChanged.
                    BlkLst.Text = BlkNam
                Else
                    MsgBox("Selected Block Not Found" _
                   , MsgBoxStyle.Exclamation _
                   , Me.Text)
                End If
                ActTrn.Commit()
            End Using
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub InsSel_Click(sender As Object, e As EventArgs) Handles InsSel.Click
        FormHide(ActEdt, Me, False)
        Dim SelByr As New List(Of TypedValue)
        SelByr.Add(New TypedValue(0, "INSERT"))
        SelByr.Add(New TypedValue(2, BlockNames(BlkLst.Text)))
        SelByr.Add(New TypedValue(66, 1))
        Dim SelFil As New SelectionFilter(SelByr.ToArray)
        ' Same filter as Accept's select-all, but the user picks; OidLst is replaced only on OK,
        ' so a cancelled pick keeps the earlier list.
        Dim PmtRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If PmtRes.Status = PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(PmtRes.Value.GetObjectIds)
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saved here and read back in MainForm_Load so the options survive between sessions.
        RegPutValue("ToolPac", ObjKey, "RedBlk", CBool(RedBlk.Checked))
        RegPutValue("ToolPac", ObjKey, "AttAll", CBool(AttAll.Checked))
        RegPutValue("ToolPac", ObjKey, "AttSel", CBool(AttSel.Checked))
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Defaults when nothing is stored: RedBlk and AttAll on, AttSel off.
        RedBlk.Checked = CBool(RegGetValue("ToolPac", ObjKey, "RedBlk", True))
        AttAll.Checked = CBool(RegGetValue("ToolPac", ObjKey, "AttAll", True))
        AttSel.Checked = CBool(RegGetValue("ToolPac", ObjKey, "AttSel", False))
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each UidStr As String In BlockList(ActDbs, False, True)
                Dim CurBlk As BlockTableRecord = BlockRecByName(ActDbs, UidStr, OpenMode.ForRead)
                ' Add throws if two records share a name, so names are assumed unique.
                NamDic.Add(CurBlk.Name, CurBlk.ObjectId)
                DesDic.Add(CurBlk.Name, CurBlk.Comments)
                BlkLst.Items.Add(CurBlk.Name)
            Next
            ActTrn.Commit()
        End Using
        If BlkLst.Items.Count > 0 Then
            ' Sorting before selecting index 0 makes the alphabetically first block load into the
            ' grid.
            BlkLst.Sorted = True
            BlkLst.SelectedIndex = 0
        End If
        ' Lets the form see Escape in MainForm_KeyDown before the focused control does.
        Me.KeyPreview = True
        Me.IsInit = False
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, Me.ObjKey)
    End Sub

    Private Sub AttSelModeChanged(sender As Object, e As EventArgs) Handles AttAll.CheckedChanged, AttSel.CheckedChanged
        ' Picking inserts is possible only in AttSel mode; with AttSel on and nothing picked,
        ' Accept leaves inserts untouched.
        InsSel.Enabled = AttSel.Checked
    End Sub

    ''' <summary>
    ''' Each move button is disabled while DoEvents pumps messages so a second click cannot run the
    ''' move again mid-way; focus goes back to the grid to keep the row selection visible, and
    ''' WasChg enables Accept.
    ''' </summary>
    Private Sub OrdMbt_Click(sender As Object, e As EventArgs) Handles OrdMbt.Click
        OrdMbt.Enabled = False
        DoEvents()
        MoveRowsToBottom(AttGrd)
        OrdMbt.Enabled = True
        DoEvents()
        AttGrd.Focus()
        WasChg = True
    End Sub

    Private Sub OrdMup_Click(sender As Object, e As EventArgs) Handles OrdMup.Click
        OrdMup.Enabled = False
        DoEvents()
        MoveRowsUp(AttGrd)
        OrdMup.Enabled = True
        DoEvents()
        AttGrd.Focus()
        WasChg = True
    End Sub

    Private Sub OrdMdn_Click(sender As Object, e As EventArgs) Handles OrdMdn.Click
        OrdMdn.Enabled = False
        DoEvents()
        MoveRowsDown(AttGrd)
        OrdMdn.Enabled = True
        DoEvents()
        AttGrd.Focus()
        WasChg = True
    End Sub

    Private Sub OrdMtp_Click(sender As Object, e As EventArgs) Handles OrdMtp.Click
        OrdMtp.Enabled = False
        DoEvents()
        MoveRowsToTop(AttGrd)
        OrdMtp.Enabled = True
        DoEvents()
        AttGrd.Focus()
        WasChg = True
    End Sub


End Class
