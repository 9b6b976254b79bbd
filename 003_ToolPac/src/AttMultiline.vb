' Converts chosen attribute definitions of chosen blocks between single-line and multiline text,
' then rebuilds the matching attributes on inserts so they take the new form. Picking blocks,
' either from BlkLst or by selecting inserts in the drawing, refills SngLst and MulLst with
' "block|tag" keys sorted by each tag's current form. Accept first edits the definitions, then
' walks the layouts and recreates the selected attributes on each matching insert, keeping their
' text. The multiline width comes from WidVal, which is stored in the registry under ObjKey
' between sessions.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class AttMultiline
    ''' <summary>
    ''' Serves as the registry key for the saved width and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "AttCnvMul"
    '
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        If BlkLst.SelectedItems.Count > 0 Then
            ' Val reads leading digits and gives 0 when there are none, so "12.5mm" yields 12.5
            ' and "abc" yields 0.
            Dim NewWid As Double = Val(WidVal.Text)
            Dim TbRec As BlockTableRecord
            Dim AttDef As AttributeDefinition
            Dim DbMtx As MText
            Dim BlkRef As BlockReference
            Dim AttRef As AttributeReference
            Dim SymNam As String
            Dim StrNam As String
            Dim Ent As Entity
            Dim DefEnt As Entity
            Dim AttRid As ObjectId

            '
            Dim DbDoc As Database = DocumentManager.MdiActiveDocument.Database
            Using DbTrx As Transaction = DbDoc.TransactionManager.StartTransaction
                Dim DbBlkTbl As BlockTable = DbDoc.BlockTableId.GetObject(OpenMode.ForRead)
                '
                For Each OBJId As ObjectId In DbBlkTbl
                    TbRec = DbTrx.GetObject(OBJId, OpenMode.ForWrite)
                    ' Layout records are skipped, and only block definitions whose name is
                    ' selected in BlkLst are changed.
                    If TbRec.IsLayout Then
                    Else
                        If BlkLst.SelectedItems.Contains(TbRec.Name) Then
                            For Each BlkObjId As ObjectId In TbRec
                                Ent = DbTrx.GetObject(BlkObjId, OpenMode.ForWrite)
                                If TypeOf Ent Is AttributeDefinition Then
                                    AttDef = Ent
                                    ' Builds the same "block|tag" key that
                                    ' BlkLst_SelectedIndexChanged put into the tag lists, so both
                                    ' places must keep this format for the matching to work.
                                    SymNam = TbRec.Name & "|" & AttDef.Tag
                                    If Not AttDef.IsMTextAttributeDefinition Then
                                        '
                                        ' Convert to Mtext
                                        '
                                        If SngLst.SelectedItems.Contains(SymNam) Then
                                            ' Turning the flag on gives the definition an MText
                                            ' form, whose width is then set and written back
                                            ' through the setter so the definition keeps it.
                                            AttDef.IsMTextAttributeDefinition = True
                                            DbMtx = AttDef.MTextAttributeDefinition
                                            DbMtx.Width = NewWid
                                            AttDef.MTextAttributeDefinition = DbMtx
                                        End If
                                    Else
                                        '
                                        ' Convert to Single Line
                                        '
                                        If MulLst.SelectedItems.Contains(SymNam) Then
                                            AttDef.IsMTextAttributeDefinition = False
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
                '
                ' Update Inserts
                '
                For Each OBJId As ObjectId In DbBlkTbl
                    ' The empty branch skips block definitions, so this pass only looks at
                    ' entities placed directly in model or paper space layouts.
                    TbRec = DbTrx.GetObject(OBJId, OpenMode.ForRead, False)
                    If Not TbRec.IsLayout Then
                    Else
                        For Each BlkObjId As ObjectId In TbRec
                            Ent = DbTrx.GetObject(BlkObjId, OpenMode.ForRead)
                            Try
                                If TypeOf Ent Is BlockReference Then
                                    BlkRef = Ent
                                    If Not BlkLst.SelectedItems.Contains(BlkRef.Name) Then
                                    Else
                                        Dim OldDef As BlockTableRecord = DbTrx.GetObject(BlkRef.BlockTableRecord, OpenMode.ForRead, False)
                                        ' Maps each tag to its current text so the value survives
                                        ' when the attribute is erased and recreated.
                                        Dim LstAtt As New Dictionary(Of String, String)
                                        '
                                        ' Erase Attributes
                                        '
                                        For Each AttId As ObjectId In BlkRef.AttributeCollection
                                            AttRid = AttId
                                            If Not AttRid.IsErased Then
                                                AttRef = AttRid.GetObject(OpenMode.ForRead)
                                                StrNam = OldDef.Name & "|" & AttRef.Tag
                                                ' Only attributes whose key is selected in either
                                                ' tag list are rebuilt. Other attributes on the same
                                                ' insert are left as they are.
                                                If SngLst.SelectedItems.Contains(StrNam) Or MulLst.SelectedItems.Contains(StrNam) Then
                                                    LstAtt.Add(AttRef.Tag, AttRef.TextString)
                                                    ' The attribute was opened for read, so it is
                                                    ' upgraded before it can be erased.
                                                    AttRef.UpgradeOpen()
                                                    AttRef.Erase()
                                                End If
                                            End If
                                        Next
                                        '
                                        ' Create New Attributes
                                        '
                                        If LstAtt.Count > 0 Then
                                            ' The insert must be open for write before new
                                            ' attributes can be appended to it.
                                            BlkRef.UpgradeOpen()
                                            For Each ItmLst In LstAtt
                                                For Each DefObjId As ObjectId In OldDef
                                                    DefEnt = DbTrx.GetObject(DefObjId, OpenMode.ForRead)
                                                    If TypeOf DefEnt Is AttributeDefinition Then
                                                        AttDef = DefEnt
                                                        ' For each saved tag, the matching definition is
                                                        ' found by tag. For example, tag NO holding "A1" is
                                                        ' recreated from the changed definition and given
                                                        ' "A1" again.
                                                        If AttDef.Tag = ItmLst.Key Then
                                                            Using NewAtt As New AttributeReference
                                                                NewAtt.SetDatabaseDefaults(DbDoc)
                                                                ' Copies position and the now single-line or
                                                                ' multiline form from the definition, placed through
                                                                ' the insert's transform.
                                                                NewAtt.SetAttributeFromBlock(AttDef, BlkRef.BlockTransform)
                                                                NewAtt.TextString = ItmLst.Value
                                                                BlkRef.AttributeCollection.AppendAttribute(NewAtt)
                                                                ' Registers the new attribute with the transaction,
                                                                ' and the Using block then disposes the wrapper it
                                                                ' created.
                                                                DbTrx.AddNewlyCreatedDBObject(NewAtt, True)
                                                            End Using
                                                        End If
                                                    End If
                                                Next
                                            Next
                                        End If
                                    End If
                                End If
                            Finally
                                ' Disposes each entity opened in this pass, even when an exception
                                ' leaves the Try early.
                                If Ent IsNot Nothing Then
                                    Ent.Dispose()
                                End If
                            End Try
                        Next
                    End If
                Next
                '
                DbTrx.Commit()
            End Using
            '
            Me.Close()
        Else
            ' With no block selected, nothing is changed and the form stays open.
            MsgBox("No Blocks Selected", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    '
    Private Sub BlkClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkClr.Click
        SelectNone(BlkLst)
        ' Calls the handler directly so the tag lists are rebuilt for the now empty selection.
        BlkLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    '
    Private Sub BlkLst_SelectedIndexChanged(ByVal sender As System.Object, _
                                            ByVal e As System.EventArgs) Handles BlkLst.SelectedIndexChanged
        '
        SngLst.Items.Clear()
        MulLst.Items.Clear()
        '
        Dim DbDoc As Database = DocumentManager.MdiActiveDocument.Database
        Dim TbRec As BlockTableRecord
        Dim AttDef As AttributeDefinition
        Dim SymNam As String
        Dim StrNam As String
        Dim Ent As Entity
        '
        Using DbTrx As Transaction = DbDoc.TransactionManager.StartTransaction
            Dim DbBlkTbl As BlockTable = DbDoc.BlockTableId.GetObject(OpenMode.ForRead)
            For Each StrNam In BlkLst.SelectedItems
                ' Looks up each selected name in the block table to reach its definition.
                TbRec = DbTrx.GetObject(DbBlkTbl.Item(StrNam), OpenMode.ForRead)
                For Each BlkObjId As ObjectId In TbRec
                    Ent = DbTrx.GetObject(BlkObjId, OpenMode.ForRead)
                    If TypeOf Ent Is AttributeDefinition Then
                        AttDef = Ent
                        SymNam = StrNam & "|" & AttDef.Tag
                        ' Single-line tags go to SngLst as candidates for multiline, and multiline
                        ' tags go to MulLst as candidates for single-line.
                        If Not AttDef.IsMTextAttributeDefinition Then
                            ' Skips keys that are already in the list, so each key appears only
                            ' once.
                            If Not SngLst.Items.Contains(SymNam) Then
                                SngLst.Items.Add(SymNam)
                            End If
                        Else
                            If Not MulLst.Items.Contains(SymNam) Then
                                MulLst.Items.Add(SymNam)
                            End If
                        End If
                    End If
                Next
            Next
        End Using
    End Sub
    '
    Private Sub BlkPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkPik.Click
        ' Hides the form so the user can pick in the drawing, and it is shown again at the end.
        Me.Hide()
        Dim SelSet As List(Of Long)
        ' Pairs group code 0 with "INSERT" so that only block inserts can be selected.
        Dim SymTyp() As Short = {0}
        Dim StrTyp(0) As String
        StrTyp(0) = "INSERT"
        SelSet = PmtGetSelection("DS> Select Inserts ...", SymTyp, StrTyp)
        '
        If SelSet.Count > 0 Then
            '
            Dim InsX As DsInsertX
            Dim LstSym As New List(Of String)
            '
            For Each EntId As Long In SelSet
                ' Collects each block name once, however many of its inserts were picked.
                If InsertGetX(EntId, InsX, Nothing) Then
                    If Not LstSym.Contains(InsX.BlkNam) Then
                        LstSym.Add(InsX.BlkNam)
                    End If
                End If
            Next
            '
            If LstSym.Count > 0 Then
                For Each StrNam As String In LstSym
                    ' Each SetSelected raises SelectedIndexChanged, which refreshes the tag lists
                    ' for the growing selection.
                    BlkLst.SetSelected(BlkLst.Items.IndexOf(StrNam), True)
                Next
            End If
        End If
        Me.Show()
    End Sub
    '
    Private Sub BlkSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkSel.Click
        SelectAll(BlkLst)
        BlkLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    '
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    '
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' The width text is saved on every close, whether Accept or Cancel ends the form.
        RegPutValue("ToolPac", ObjKey, "WidVal", WidVal.Text)
    End Sub
    '
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Uses "10.0" when no width has been stored yet.
        WidVal.Text = RegGetValue("ToolPac", ObjKey, "WidVal", "10.0")
        BlkLst.Items.AddRange(BlockListX(False, False).ToArray) ' Add Blocks
    End Sub
    '
    Private Sub MulSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MulSel.Click
        ' The tag lists feed no other list, so unlike the block buttons no refresh follows.
        SelectAll(MulLst)
    End Sub
    '
    Private Sub MulClr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MulClr.Click
        SelectNone(MulLst)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' Opens help under the same ObjKey used for the registry.
        ShowHelp(ActEdt, ObjKey)
    End Sub
    '
    Private Sub SngClr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SngClr.Click
        SelectNone(SngLst)
    End Sub
    '
    Private Sub SngSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SngSel.Click
        SelectAll(SngLst)
    End Sub
    '
    Private Sub WidPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WidPik.Click
        ' The current width is the starting distance. WidVal is updated only when the prompt
        ' returns True, so a cancelled pick leaves it unchanged.
        Dim Distpt As Double = Val(WidVal.Text)
        Dim Basept As New PointXYZ
        If PmtGetDistance("DS> Horizontal Distance: ", Basept, Distpt, False) Then
            WidVal.Text = Distpt.ToString
        End If
    End Sub
    '
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
