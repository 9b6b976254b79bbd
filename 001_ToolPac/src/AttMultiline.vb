' A dialog that switches chosen attribute definitions of chosen blocks between single-line and
' multiline text, then rebuilds the matching attributes on inserts found in layouts. Each change
' to the block selection refills two lists with "block|tag" keys, split by each definition's
' current form, and Accept reads all three selections. Accept first rewrites the definitions, then
' walks layout records, erases the selected attribute references and appends new ones built from
' the updated definitions with the old text. Both passes share one transaction committed at the
' end, so an exception inside leaves the drawing unchanged. The width entry is loaded from and
' saved to the registry under ObjKey.
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports GenForms = ToolPac.SupGenForms
Imports GenMisc = ToolPac.SupGenMisc
Imports GenOther = ToolPac.GenOther
Imports ExtEditor = ToolPac.SupExtEditor
Imports ExtRegistry = ToolPac.SupExtRegistry
Imports TDA = Teigha.DatabaseServices
Imports TGE = Teigha.Geometry

Public Class AttMultiline

    ''' <summary>
    ''' Registry section for the saved width and the topic passed to the help call.
    ''' </summary>
    Dim ObjKey As String = "AttCnvMul"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        If BlkLst.SelectedItems.Count > 0 Then
            ' Val reads the leading number, so "12.5mm" gives 12.5 and "abc" gives 0.
            Dim AttWid As Double = Val(WidVal.Text)
            Dim ThsDwg As TDA.Database = Application.DocumentManager.MdiActiveDocument.Database
            Using ThsTrns As Transaction = ThsDwg.TransactionManager.StartTransaction
                Dim BlkTbl As BlockTable = ThsDwg.BlockTableId.GetObject(OpenMode.ForRead)
                For Each ObjId As ObjectId In BlkTbl
                    ' Each record, layouts included, is opened for write before the filter below.
                    Dim BlkTblRec As BlockTableRecord = ThsTrns.GetObject(ObjId, OpenMode.ForWrite)
                    ' Model and paper space records are skipped; only block definitions named in
                    ' the block list are changed.
                    If Not BlkTblRec.IsLayout AndAlso BlkLst.SelectedItems.Contains(BlkTblRec.Name) Then
                        For Each BlkTblId As ObjectId In BlkTblRec
                            Dim BlkTblChl As Entity = ThsTrns.GetObject(BlkTblId, OpenMode.ForWrite)
                            If TypeOf BlkTblChl Is TDA.AttributeDefinition Then
                                Dim AttDef As TDA.AttributeDefinition = BlkTblChl
                                ' Same "block|tag" key that BlkLst_SelectedIndexChanged puts in
                                ' the lists, so a list selection picks exactly this definition.
                                Dim AttTag As String = BlkTblRec.Name & "|" & AttDef.Tag
                                ' A tag chosen in the list that does not match its current form is
                                ' left alone, since each branch checks only its own list.
                                If Not AttDef.IsMTextAttributeDefinition Then
                                    If SngLst.SelectedItems.Contains(AttTag) Then
                                        ' The flag is set and the definition updated before the
                                        ' width is set on a copy of its multiline text, which is put back.
                                        AttDef.IsMTextAttributeDefinition = True
                                        AttDef.UpdateMTextAttributeDefinition()
                                        Dim AttMtx As TDA.MText = AttDef.MTextAttributeDefinition
                                        AttMtx.Width = AttWid
                                        AttDef.MTextAttributeDefinition = AttMtx
                                    End If
                                ElseIf MulLst.SelectedItems.Contains(AttTag) Then
                                    ' Reverting only clears the flag; the width value is not used
                                    ' here.
                                    AttDef.IsMTextAttributeDefinition = False
                                End If
                            End If
                        Next
                    End If
                Next
                ' Second pass: existing inserts still hold references in the old form, so they are
                ' replaced. Only layout records are scanned, so inserts nested inside other block
                ' definitions keep their old references.
                For Each ObjId As ObjectId In BlkTbl
                    Dim BlkTblRec As BlockTableRecord = ThsTrns.GetObject(ObjId, OpenMode.ForRead, False)
                    If BlkTblRec.IsLayout Then
                        For Each BlkRefId As ObjectId In BlkTblRec
                            Using BlkRefEnt As Entity = ThsTrns.GetObject(BlkRefId, OpenMode.ForRead)
                                If TypeOf BlkRefEnt Is BlockReference Then
                                    Dim BlkRef As BlockReference = BlkRefEnt
                                    If BlkLst.SelectedItems.Contains(BlkRef.Name) Then
                                        Dim BlkDef As BlockTableRecord = ThsTrns.GetObject(BlkRef.BlockTableRecord, OpenMode.ForRead, False)
                                        Dim AttDct As New Dictionary(Of String, String)
                                        Dim AttRef As TDA.AttributeReference
                                        For Each AttRefId As ObjectId In BlkRef.AttributeCollection
                                            ' Erased references are skipped so they are neither
                                            ' read nor erased again.
                                            If Not AttRefId.IsErased Then
                                                AttRef = AttRefId.GetObject(OpenMode.ForRead)
                                                Dim AttTag As String = BlkDef.Name & "|" & AttRef.Tag
                                                ' A change in either direction alters the
                                                ' definition's form, so a tag from either list
                                                ' triggers a rebuild.
                                                If SngLst.SelectedItems.Contains(AttTag) Or MulLst.SelectedItems.Contains(AttTag) Then
                                                    ' Only the text string carries over. Position, style
                                                    ' and the single or multiline form come from the
                                                    ' definition. A tag that appears twice on one
                                                    ' insert keeps the text of its first reference.
                                                    If Not AttDct.ContainsKey(AttRef.Tag) Then AttDct.Add(AttRef.Tag, AttRef.TextString)
                                                    ' The reference was opened for read and must be
                                                    ' upgraded before it can be erased.
                                                    AttRef.UpgradeOpen()
                                                    AttRef.Erase()
                                                End If
                                            End If
                                        Next
                                        ' The insert is opened for write only when at least one
                                        ' reference was erased.
                                        If AttDct.Count > 0 Then
                                            BlkRef.UpgradeOpen()
                                            ' For each saved tag the definition is scanned in
                                            ' full, so two definitions sharing a tag each get a
                                            ' new reference with the same text. Example: saved
                                            ' tags A and B, definition holds A, B and C, giving
                                            ' two new references; C was never erased and stays as
                                            ' it was.
                                            For Each Att As KeyValuePair(Of String, String) In AttDct
                                                For Each AttDefId As ObjectId In BlkDef
                                                    Dim AttDefEnt As Entity = ThsTrns.GetObject(AttDefId, OpenMode.ForRead)
                                                    If TypeOf AttDefEnt Is TDA.AttributeDefinition Then
                                                        Dim AttDef As TDA.AttributeDefinition = AttDefEnt
                                                        If AttDef.Tag = Att.Key Then
                                                            Using NewAttRef As New TDA.AttributeReference
                                                                NewAttRef.SetDatabaseDefaults(ThsDwg)
                                                                ' Position, style and the multiline setting come
                                                                ' from the definition, mapped through the insert's
                                                                ' transform so the attribute follows its position,
                                                                ' scale and rotation.
                                                                NewAttRef.SetAttributeFromBlock(AttDef, BlkRef.BlockTransform)
                                                                NewAttRef.TextString = Att.Value
                                                                BlkRef.AttributeCollection.AppendAttribute(NewAttRef)
                                                                ' The reference is appended to the insert before
                                                                ' being registered with the transaction, which adds
                                                                ' it to the database.
                                                                ThsTrns.AddNewlyCreatedDBObject(NewAttRef, True)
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
                ' Nothing reaches the drawing until this single commit.
                ThsTrns.Commit()
            End Using
            ' Closing raises FormClosing, which saves the width.
            Me.Close()
        Else
            MsgBox("No Blocks Selected", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub BlkClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkClr.Click
        GenForms.SelectNone(BlkLst)
        ' The handler is called directly so the attribute lists follow the cleared selection.
        BlkLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub BlkLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkLst.SelectedIndexChanged
        ' Both lists are rebuilt from scratch on every change, so earlier choices in them are
        ' lost.
        SngLst.Items.Clear()
        MulLst.Items.Clear()
        Dim ThsDwg As TDA.Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim BlkLstItm As String
        Using ThsTrns As Transaction = ThsDwg.TransactionManager.StartTransaction
            Dim BlkTbl As BlockTable = ThsDwg.BlockTableId.GetObject(OpenMode.ForRead)
            For Each BlkLstItm In BlkLst.SelectedItems
                ' The indexer expects the name to exist in the block table; the list was filled
                ' from the drawing at load.
                Dim BlkTblRec As BlockTableRecord = ThsTrns.GetObject(BlkTbl(BlkLstItm), OpenMode.ForRead)
                For Each BlkTblId As ObjectId In BlkTblRec
                    Dim BlkTblChl As Entity = ThsTrns.GetObject(BlkTblId, OpenMode.ForRead)
                    If TypeOf BlkTblChl Is TDA.AttributeDefinition Then
                        Dim AttDef As TDA.AttributeDefinition = BlkTblChl
                        Dim AttTag As String = BlkLstItm & "|" & AttDef.Tag
                        ' Single-line definitions go to SngLst and multiline ones to MulLst; a tag
                        ' repeated within one block gives one entry.
                        If Not AttDef.IsMTextAttributeDefinition Then
                            If Not SngLst.Items.Contains(AttTag) Then
                                SngLst.Items.Add(AttTag)
                            End If
                        Else
                            If Not MulLst.Items.Contains(AttTag) Then
                                MulLst.Items.Add(AttTag)
                            End If
                        End If
                    End If
                Next
            Next
        End Using
    End Sub

    Private Sub BlkPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkPik.Click
        ' The form is hidden so the user can pick in the drawing, and shown again whether or not
        ' anything was picked.
        Me.Hide()
        ' Group code 0 with "INSERT" restricts the pick to block inserts.
        Dim ObjIds As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Inserts ...", {0}, {"INSERT"})
        If ObjIds.Count > 0 Then
            Dim BlkInfo As GenTypeDef.DsInsertX
            Dim NamLst As New List(Of String)()
            For Each ObjId As Long In ObjIds
                If ZalvaVio.GenOther.InsertGetX(ObjId, BlkInfo, Nothing) Then
                    ' Several inserts of one block add its name once.
                    If Not NamLst.Contains(BlkInfo.BlkNam) Then
                        NamLst.Add(BlkInfo.BlkNam)
                    End If
                End If
            Next
            If NamLst.Count > 0 Then
                For Each BlkNam As String In NamLst
                    ' Picked blocks are added to the selection; earlier selections remain.
                    BlkLst.SetSelected(BlkLst.Items.IndexOf(BlkNam), True)
                Next
            End If
        End If
        Me.Show()
    End Sub

    Private Sub BlkSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkSel.Click
        GenForms.SelectAll(BlkLst)
        BlkLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The text is stored as typed, even when it is not a number.
        ExtRegistry.RegPutValue("ToolPac", ObjKey, "WidVal", WidVal.Text)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' "10.0" is used when no value has been stored yet.
        WidVal.Text = ExtRegistry.RegGetValue("ToolPac", ObjKey, "WidVal", "10.0")
        BlkLst.Items.AddRange(GenOther.BlockListX(False, False).ToArray)
    End Sub

    Private Sub MulSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MulSel.Click
        GenForms.SelectAll(MulLst)
    End Sub

    Private Sub MulClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MulClr.Click
        GenForms.SelectNone(MulLst)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ExtEditor.ShowHelp(ExtEditor.ActEdt(), ObjKey)
    End Sub

    Private Sub SngClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SngClr.Click
        GenForms.SelectNone(SngLst)
    End Sub

    Private Sub SngSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SngSel.Click
        GenForms.SelectAll(SngLst)
    End Sub

    Private Sub WidPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WidPik.Click
        ' The current width seeds the prompt; a cancelled prompt leaves the text unchanged.
        Dim AttWid As Double = Val(WidVal.Text)
        Dim HrzPnt As GenTypeDef.PointXYZ
        If AcdApp.PmtGetDistance("DS> Horizontal Distance: ", HrzPnt, AttWid, False) Then
            WidVal.Text = AttWid.ToString
        End If
    End Sub

End Class
