' Converts the attribute definitions of chosen blocks between single-line and multiline text. It
' then rebuilds the matching attribute references on inserts so they follow the changed
' definitions. Choosing blocks fills two tag lists from each definition's current type, keyed as
' 'Block|Tag'. Accept_Click reads those lists, changes definitions in a first pass, replaces
' references in a second pass, and commits both in one transaction. The width for new multiline
' definitions can be picked in the drawing, and it is kept in the registry between sessions.
Imports Teigha.DatabaseServices
Imports AcApp = IntelliCAD.ApplicationServices.Core.Application

Public Class AttMultiline

    ''' <summary>
    ''' Key used both for the registry entry holding the width and for the help topic shown by
    ''' ShoHlp.
    ''' </summary>
    Dim ObjKey As String = "AttCnvMul"

    ''' <summary>
    ''' Both passes run in one transaction that is committed only at the end, so an exception in
    ''' either pass leaves the drawing unchanged. Val reads only the leading number in the width
    ''' box: '12.5mm' gives 12.5, and text with no leading digits gives 0.
    ''' </summary>
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
        '-----
        If (BlkLst.SelectedItems.Count > 0) Then
            '----- Block Local Variables
            Dim WidNew As Double = Val(WidVal.Text)
            '-----
            Dim Data As Database = AcApp.DocumentManager.MdiActiveDocument.Database
            '-----
            Using Trans As Transaction = Data.TransactionManager.StartTransaction
                '-----
                Dim BlkTbl As BlockTable = Data.BlockTableId.GetObject(OpenMode.ForRead)
                '-----
                For Each BlkId As ObjectId In BlkTbl
                    '----- Get Block Record and Attributes
                    Dim BlkPtr As BlockTableRecord = Trans.GetObject(BlkId, OpenMode.ForWrite)
                    '-----
                    If Not (BlkPtr.IsLayout = True) Then
                        '-----
                        If (BlkLst.SelectedItems.Contains(BlkPtr.Name)) Then
                            '-----
                            For Each EntId As ObjectId In BlkPtr
                                '-----
                                Dim EntPtr As Entity = Trans.GetObject(EntId, OpenMode.ForWrite)
                                '-----
                                If (TypeOf EntPtr Is AttributeDefinition) Then
                                    Dim AttDef As AttributeDefinition = EntPtr
                                    ' The 'Block|Tag' key matches the strings
                                    ' BlkLst_SelectedIndexChanged put into the tag lists, so only
                                    ' tags chosen for this block are changed.
                                    Dim BlkTag As String = BlkPtr.Name & "|" & AttDef.Tag
                                    '-----
                                    If (AttDef.IsMTextAttributeDefinition = False) Then
                                        ' A single-line definition becomes multiline only when its
                                        ' key was chosen in SngLst. The lists were filled from the
                                        ' types before this pass, so a key normally sits only in
                                        ' the list matching its current type.
                                        If (SngLst.SelectedItems.Contains(BlkTag)) Then
                                            AttDef.IsMTextAttributeDefinition = True
                                            ' The MText is fetched, given the new width and
                                            ' assigned back, because the width is applied through
                                            ' the MTextAttributeDefinition property and not set on
                                            ' the definition itself.
                                            Dim AttMTx As MText = AttDef.MTextAttributeDefinition
                                            AttMTx.Width = WidNew
                                            AttDef.MTextAttributeDefinition = AttMTx
                                        End If
                                    Else
                                        ' A multiline definition chosen in MulLst goes back to
                                        ' single-line; no width applies in this direction.
                                        If (MulLst.SelectedItems.Contains(BlkTag)) Then
                                            AttDef.IsMTextAttributeDefinition = False
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
                '-----
                For Each BlkId As ObjectId In BlkTbl
                    '-----
                    Dim BlkPtr As BlockTableRecord = Trans.GetObject(BlkId, OpenMode.ForRead, False)
                    '-----
                    If (BlkPtr.IsLayout = True) Then
                        '----- Loop though Block Inserts
                        For Each EntId As ObjectId In BlkPtr
                            '----- Get the EntId
                            Using EntPtr As Entity = Trans.GetObject(EntId, OpenMode.ForRead)
                                '-----
                                If (TypeOf EntPtr Is BlockReference) Then
                                    ' Only inserts placed directly in a layout's space are
                                    ' visited; inserts nested inside other block definitions keep
                                    ' their old references.
                                    Dim BrfPtr As BlockReference = EntPtr
                                    '-----
                                    If (BlkLst.SelectedItems.Contains(BrfPtr.Name)) Then
                                        ' The definition record supplies the name used in the keys
                                        ' and the attribute definitions from which the new
                                        ' references are built.
                                        Dim BtrPtr As BlockTableRecord = Trans.GetObject(BrfPtr.BlockTableRecord, OpenMode.ForRead, False)
                                        '-----
                                        Dim DicOld As New Dictionary(Of String, String)
                                        '-----
                                        For Each AId As Object In BrfPtr.AttributeCollection
                                            '-----
                                            Dim AttId As ObjectId = AId
                                            '-----
                                            If Not (AttId.IsErased) Then
                                                '-----
                                                Dim AttRef As AttributeReference = AttId.GetObject(OpenMode.ForRead)
                                                ' A tag that appears twice on one insert keeps
                                                ' the text of its first reference.
                                                Dim BlkTag As String = BtrPtr.Name & "|" & AttRef.Tag
                                                '-----
                                                If (SngLst.SelectedItems.Contains(BlkTag) Or MulLst.SelectedItems.Contains(BlkTag)) Then
                                                    '-----
                                                    If Not (DicOld.ContainsKey(AttRef.Tag)) Then DicOld.Add(AttRef.Tag, AttRef.TextString)
                                                    '-----
                                                    AttRef.UpgradeOpen()
                                                    ' Every reference whose key is in either tag list is
                                                    ' removed, whether or not its definition changed.
                                                    ' Its text is saved in DicOld first for the rebuild
                                                    ' below.
                                                    AttRef.Erase()
                                                End If
                                            End If
                                        Next
                                        '-----
                                        If (DicOld.Count > 0) Then
                                            ' The insert is opened for write only when some
                                            ' reference was removed, since appending references
                                            ' needs write access.
                                            BrfPtr.UpgradeOpen()
                                            '-----
                                            For Each KeyPair As KeyValuePair(Of String, String) In DicOld
                                                ' For each saved tag, the whole definition is
                                                ' scanned for attribute definitions with that tag. A
                                                ' definition holding the tag twice therefore yields
                                                ' two new references, both with the saved text.
                                                For Each NewId As ObjectId In BtrPtr
                                                    Dim NewEnt As Entity = Trans.GetObject(NewId, OpenMode.ForRead)
                                                    '-----
                                                    If (TypeOf NewEnt Is AttributeDefinition) Then
                                                        Dim AttDef As AttributeDefinition = NewEnt
                                                        '-----
                                                        If (AttDef.Tag = KeyPair.Key) Then
                                                            Using ArfRef As New AttributeReference
                                                                '-----
                                                                ArfRef.SetDatabaseDefaults(Data)
                                                                ' Building the reference from the changed definition
                                                                ' through the insert's transform gives it the
                                                                ' definition's new single- or multiline form,
                                                                ' placed, scaled and rotated as the insert is.
                                                                ArfRef.SetAttributeFromBlock(AttDef, BrfPtr.BlockTransform)
                                                                ' Setting the saved text after SetAttributeFromBlock
                                                                ' replaces the definition's default value. A
                                                                ' reference that read 'PUMP-01' is recreated reading
                                                                ' 'PUMP-01'.
                                                                ArfRef.TextString = KeyPair.Value
                                                                '-----
                                                                BrfPtr.AttributeCollection.AppendAttribute(ArfRef)
                                                                ' The new reference has to be appended to the insert
                                                                ' and registered with the transaction before the
                                                                ' commit so it is saved with the drawing.
                                                                Trans.AddNewlyCreatedDBObject(ArfRef, True)
                                                            End Using
                                                        End If
                                                    End If
                                                Next
                                            Next
                                        End If
                                    End If
                                End If
                            End Using
                        Next
                    End If
                Next
                '-----
                Trans.Commit()
            End Using
            '-----
            Me.Close()
            '-----
        Else
            ' Style 48 shows the exclamation icon, and the form stays open so blocks can still be
            ' chosen.
            MsgBox("No Blocks Selected", 48, Me.Text)
        End If
    End Sub

    Private Sub BlkClr_Click(sender As System.Object, e As System.EventArgs) Handles BlkClr.Click
        '-----
        SelectNone(BlkLst)
        ' Calls the handler directly so both tag lists are rebuilt from the now-empty selection
        ' and no keys of deselected blocks remain.
        BlkLst_SelectedIndexChanged(Nothing, Nothing)
        '-----
    End Sub

    ''' <summary>
    ''' Rebuilds the tag lists from scratch on every change, so tag selections made earlier are
    ''' lost. Each attribute definition of each selected block goes to SngLst or MulLst by its
    ''' current type. The transaction is only read from and is never committed.
    ''' </summary>
    Private Sub BlkLst_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles BlkLst.SelectedIndexChanged
        '-----
        SngLst.Items.Clear()
        MulLst.Items.Clear()
        '-----
        Dim Data As Database = AcApp.DocumentManager.MdiActiveDocument.Database
        '-----
        Using Trans As Transaction = Data.TransactionManager.StartTransaction
            '-----
            Dim BlkTbl As BlockTable = Data.BlockTableId.GetObject(OpenMode.ForRead)
            '-----
            For Each Item As String In BlkLst.SelectedItems
                '-----
                Dim BlkPtr As BlockTableRecord = Trans.GetObject(BlkTbl(Item), OpenMode.ForRead)
                '-----
                For Each EntId As ObjectId In BlkPtr
                    '-----
                    Dim EntPtr As Entity = Trans.GetObject(EntId, OpenMode.ForRead)
                    '-----
                    If (TypeOf EntPtr Is AttributeDefinition) Then
                        Dim AttDef As AttributeDefinition = EntPtr
                        Dim BlkTag As String = Item & "|" & AttDef.Tag
                        '-----
                        If (AttDef.IsMTextAttributeDefinition = False) Then
                            ' The duplicate check keeps a block that repeats a tag from listing
                            ' the same key twice.
                            If Not (SngLst.Items.Contains(BlkTag)) Then SngLst.Items.Add(BlkTag)
                        Else
                            If Not (MulLst.Items.Contains(BlkTag)) Then MulLst.Items.Add(BlkTag)
                        End If
                    End If
                    '-----
                Next
            Next
        End Using
    End Sub

    Private Sub BlkPik_Click(sender As System.Object, e As System.EventArgs) Handles BlkPik.Click
        ' Hides the form so inserts can be picked in the drawing, and shows it again at the end.
        ' The blocks of the picked inserts are added to the existing selection; nothing is
        ' deselected.
        Me.Hide()
        '-----
        Dim Filt() = New Short() {DxfCode.Start}
        ' DxfCode.Start is group code 0, the entity type, so the selection keeps only block
        ' inserts.
        Dim Values() = New String() {"INSERT"}
        Dim EntIds As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Inserts ...", Filt, Values)
        '-----
        If (EntIds.Count > 0) Then
            '-----
            Dim DsInsert As New DsInsertX
            Dim LstBlk As New List(Of String)
            '-----
            For Each EntId As Long In EntIds
                ' DicAtt is passed to InsertGetX but not read afterwards; only DsInsert.BlkNam is
                ' used.
                Dim DicAtt As Dictionary(Of String, String) = Nothing
                '-----
                If (InsertGetX(EntId, DsInsert, DicAtt) = True) Then
                    ' Each block name is kept once, even when several of its inserts were picked.
                    If Not (LstBlk.Contains(DsInsert.BlkNam)) Then LstBlk.Add(DsInsert.BlkNam)
                End If
            Next
            '-----
            If (LstBlk.Count > 0) Then
                For Each Blk As String In LstBlk
                    ' Names are found by their position in BlkLst, so a picked block must match an
                    ' entry loaded in MainForm_Load.
                    BlkLst.SetSelected(BlkLst.Items.IndexOf(Blk), True)
                Next
            End If
        End If
        '-----
        MyBase.Show()
    End Sub

    Private Sub BlkSel_Click(sender As System.Object, e As System.EventArgs) Handles BlkSel.Click
        '-----
        SelectAll(BlkLst)
        ' Rebuilds the tag lists so every tag of every listed block is offered.
        BlkLst_SelectedIndexChanged(Nothing, Nothing)
        '-----
    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        ' Closing runs MainForm_FormClosing, so the width is saved even on cancel.
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' The raw text is stored, not a parsed number, so the box comes back on the next load
        ' exactly as it was left.
        RegPutValue("ToolPac", ObjKey, "WidVal", WidVal.Text)
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' '10.0' is used when no width has been saved yet.
        WidVal.Text = RegGetValue("ToolPac", ObjKey, "WidVal", "10.0")
        ' The block list is filled once, at load, so blocks added to the drawing later appear only
        ' after the form is reopened.
        BlkLst.Items.AddRange(BlockListX(False, False).ToArray)
    End Sub

    Private Sub MulSel_Click(sender As System.Object, e As System.EventArgs) Handles MulSel.Click
        '-----
        SelectAll(MulLst)
        '-----
    End Sub

    Private Sub MulClr_Click(sender As System.Object, e As System.EventArgs) Handles MulClr.Click
        '-----
        SelectNone(MulLst)
        '-----
    End Sub
    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub

    Private Sub SngClr_Click(sender As System.Object, e As System.EventArgs) Handles SngClr.Click
        '-----
        SelectNone(SngLst)
        '-----
    End Sub

    Private Sub SngSel_Click(sender As System.Object, e As System.EventArgs) Handles SngSel.Click
        '-----
        SelectAll(SngLst)
        '-----
    End Sub

    Private Sub WidPik_Click(sender As System.Object, e As System.EventArgs) Handles WidPik.Click
        '-----
        Dim WidDis As Double = Val(WidVal.Text)
        ' The current box value is passed in as the starting distance. The box changes only when
        ' the prompt returns True, so cancelling keeps the old width.
        If (AcdApp.PmtGetDistance("DS> Horizontal Distance: ", Nothing, WidDis, False) = True) Then
            WidVal.Text = WidDis.ToString
        End If
    End Sub

End Class
