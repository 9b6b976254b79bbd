#Region " Imports "

Imports Teigha.DatabaseServices

#End Region

Public Class BlkInsertIncr

#Region " Private Declarations "

    ''' <summary>
    ''' Names both the registry subkey for the saved settings and the help topic.
    ''' </summary>
    Private Const ObjKey As String = "BlkInsInc"

#End Region

#Region " Private Events "

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Dim myBlock As New GenTypeDef.DsInsertX
        Dim myPrmp As String
        Dim bolDone As Boolean = False
        Dim intAttV As Integer

        ' Hide the dialog so the user can pick points in the drawing while the loop runs.
        Me.Hide()
        myBlock.BlkNam = BlkLst.Text
        'assign block as name of selection in list
        myBlock.Scale = GenTypeDef.XYZ2PNT(CDbl(SclHor.Text), CDbl(SclVer.Text), CDbl(SclElv.Text))
        'assign scaling as entered in dialog
        myBlock.Rotate = SupGenMath.Deg2Rad(CDbl(InsRot.Text))
        'assign rotation as entered in dialog
        intAttV = CInt(BegVal.Text) 'get start value of attributes
        Do Until bolDone
            myPrmp = "DS> Location for (" & intAttV.ToString & "): "
            ' Each accepted point inserts one block; the loop ends only when the prompt returns
            ' False.
            If AcdApp.PmtGetPoint(myPrmp, New GenTypeDef.PointXYZ, myBlock.InsPnt, False, False) = True Then
                'prompt to select insert point as insert location
                Dim myAttr As New System.Collections.Generic.Dictionary(Of String, String) 'new attributes collection
                myAttr.Add(AttLst.Text, intAttV.ToString) 'add attribute
                GenOther.InsertAddX("", myBlock, myAttr) 'create insert using attributes
                ' The step is parsed as Short, so it must lie within -32768..32767; start 1, step
                ' 2 gives 1, 3, 5.
                intAttV = intAttV + CShort(IncVal.Text) 'increment attribute value
            Else
                bolDone = True 'set flag to halt loop
            End If
        Loop

        Me.Close() 'close dialog
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close() 'close dialog
    End Sub

    ''' <summary>
    ''' Runs on OK, Cancel and any other close, so the text is saved exactly as typed.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "BegVal", BegVal.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "IncVal", IncVal.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SclHor", SclHor.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SclVer", SclVer.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SclElv", SclElv.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "InsRot", InsRot.Text)
    End Sub

    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        BegVal.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "BegVal", "1"))
        IncVal.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "IncVal", "1"))
        SclHor.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SclHor", "1.0"))
        SclVer.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SclVer", "1.0"))
        SclElv.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SclElv", "1.0"))
        InsRot.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "InsRot", "0.0"))
        BlkLst.Items.AddRange(GenOther.BlockListX(False, True).ToArray) 'get list of block definitions
        If BlkLst.Items.Count > 0 Then
            BlkLst.SelectedIndex = 0 'select first block
        Else
            Accept.Enabled = False 'disable OK button
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub BlkLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BlkLst.SelectedIndexChanged

        ' Clone because myImg is disposed at End Using; the PictureBox keeps the copy.
        Using myImg As Bitmap = GenOther.BlockThumbX(BlkLst.Text)
            PreImg.Image = myImg.Clone
            SupGenSystem.DoEvents()
        End Using

        BlkDes.Text = GenOther.BlockDescGetX(BlkLst.Text)

        ' Clear first so tags from the previously selected block do not remain.
        AttLst.Items.Clear()
        AttLst.Items.AddRange(GenOther.BlockAttrTagsX(BlkLst.Text).ToArray) 'get list of block attributes
        ' OK stays enabled only when the block has a tag, since Accept uses AttLst.Text.
        If AttLst.Items.Count > 0 Then
            AttLst.SelectedIndex = 0 'select first attribute
            Accept.Enabled = True 'enable OK button
        Else
            Accept.Enabled = False 'disable OK button
        End If
        SupGenSystem.DoEvents()
    End Sub

#End Region

End Class
