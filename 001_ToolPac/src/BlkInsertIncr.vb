''' <summary>
''' Inserts copies of a chosen block one after another and writes a rising counter into one chosen
''' attribute of each copy. On load the form restores the start, step, scale and rotation fields
''' from the registry and fills the block list. Picking a block shows its preview and description,
''' then lists its attribute tags, and Accept is enabled only when at least one tag exists. Accept
''' hides the form and asks for points until a prompt returns False. The form then closes, and
''' closing saves the fields back under ObjKey.
''' </summary>
Public Class BlkInsertIncr

    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
        Me.Hide()
        Dim Cnt As Integer
        Dim InsDat As GenTypeDef.DsInsertX = Nothing
        InsDat.BlkNam = BlkLst.Text
        InsDat.Scale = XYZ2PNT(SclHor.Text, SclVer.Text, SclElv.Text)
        InsDat.Rotate = Deg2Rad(InsRot.Text)
        Dim Tst As Boolean = False
        ' Text is converted implicitly; with start 1 and step 2 the copies get 1, 3, 5 and so on.
        Cnt = BegVal.Text
        While Not Tst
            Dim Msg As String = "DS> Location for (" & Cnt.ToString & "): "
            If PmtGetPoint(Msg, Nothing, InsDat.InsPnt, False, False) Then
                Dim AttDic As New Dictionary(Of String, String)
                AttDic.Add(AttLst.Text, Cnt.ToString)
                InsertAddX("", InsDat, AttDic)
                ' The step goes through CShort, so it must be numeric and fit in Int16.
                Cnt = Cnt + CShort(IncVal.Text)
            Else
                Tst = True
            End If
        End While
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub MainForm_FormClosing(sender As Object, e As Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' This runs on every close, including Cancel, so the fields are saved even when nothing is
        ' inserted.
        RegPutValue("ToolPac", ObjKey, "BegVal", BegVal.Text)
        RegPutValue("ToolPac", ObjKey, "IncVal", IncVal.Text)
        RegPutValue("ToolPac", ObjKey, "SclHor", SclHor.Text)
        RegPutValue("ToolPac", ObjKey, "SclVer", SclVer.Text)
        RegPutValue("ToolPac", ObjKey, "SclElv", SclElv.Text)
        RegPutValue("ToolPac", ObjKey, "InsRot", InsRot.Text)
    End Sub
    Private Const ObjKey As String = "BlkInsInc"

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        BegVal.Text = RegGetValue("ToolPac", ObjKey, "BegVal", "1")
        IncVal.Text = RegGetValue("ToolPac", ObjKey, "IncVal", "1")
        SclHor.Text = RegGetValue("ToolPac", ObjKey, "SclHor", "1.0")
        SclVer.Text = RegGetValue("ToolPac", ObjKey, "SclVer", "1.0")
        SclElv.Text = RegGetValue("ToolPac", ObjKey, "SclElv", "1.0")
        InsRot.Text = RegGetValue("ToolPac", ObjKey, "InsRot", "0.0")
        BlkLst.Items.AddRange(BlockListX(False, True).ToArray)
        If BlkLst.Items.Count > 0 Then
            ' Setting the index raises SelectedIndexChanged, which sets Accept from the chosen
            ' block's tag count.
            BlkLst.SelectedIndex = 0
        Else
            Accept.Enabled = False
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub BlkLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BlkLst.SelectedIndexChanged
        Using Bitmap As Bitmap = BlockThumbX(BlkLst.Text)
            ' The clone keeps a valid image in PreImg after Using disposes the original bitmap.
            PreImg.Image = Bitmap.Clone
            DoEvents()
        End Using
        BlkDes.Text = BlockDescGetX(BlkLst.Text)
        AttLst.Items.Clear()
        AttLst.Items.AddRange(BlockAttrTagsX(BlkLst.Text).ToArray)
        If AttLst.Items.Count > 0 Then
            AttLst.SelectedIndex = 0
            Accept.Enabled = True
        Else
            Accept.Enabled = False
        End If
        DoEvents()
    End Sub


End Class
