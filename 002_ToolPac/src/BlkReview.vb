''' <summary>
''' A dialog that lists blocks and previews the chosen one as a bitmap sized to the picture box,
''' with the scale value picked in BufFac, then copies that preview, saves it as an image file or
''' writes the block to a drawing file. Load fills both lists, restores saved settings and then
''' selects the first block, which draws the first preview. DisBmp is the one bitmap shared by the
''' preview, copy and save handlers; it is replaced on each redraw and disposed when the form
''' closes. Closing stores the buffer text and splitter width for the next load.
''' </summary>
Public Class BlkReview

    ''' <summary>
    ''' Starts True so that change events raised while Load fills and sets the lists do nothing
    ''' until Load clears it.
    ''' </summary>
    Private IsInit As Boolean = True
    Private DisBmp As Bitmap = Nothing
    Private ObjKey As String = "BlkInqRev"

    Private Sub BlkLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BlkLst.SelectedIndexChanged
        If IsInit = True Then Exit Sub
        Using LocBmp As Bitmap = BlockImageX(BlkLst.Text, PicBox.Width, PicBox.Height, CDbl(BufFac.Text))
            Dim OldBmp As Bitmap = DisBmp
            ' A clone is kept because LocBmp is disposed at End Using; the old bitmap is disposed
            ' only after PicBox shows the new one.
            DisBmp = CType(LocBmp.Clone, Bitmap)
            PicBox.Image = DisBmp
            If OldBmp IsNot Nothing Then OldBmp.Dispose()
            DoEvents()
        End Using

    End Sub

    Private Sub BufFac_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BufFac.SelectedIndexChanged
        If IsInit = True Then Exit Sub
        ' The arguments are unused by the handler, so passing Nothing redraws with the new buffer
        ' value.
        BlkLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("ToolPac", ObjKey, "BufFac", BufFac.Text)
        RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        If DisBmp IsNot Nothing Then DisBmp.Dispose()
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode <> Keys.Escape Then Exit Sub
        Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        IsInit = True
        Dim BufVar As Single = 0.1
        Do
            BufFac.Items.Add(Format(BufVar, "0.0"))
            BufVar += 0.1F
        Loop While BufVar <= 3

        ' The text is parsed later with CDbl, so the default "0.8" draws with 0.8.
        BufFac.Text = RegGetValue("ToolPac", ObjKey, "BufFac", "0.8")
        SplCon.SplitterDistance = CInt(RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width))
        DisBmp = New Bitmap(PicBox.Width, PicBox.Height)
        PicBox.Image = DisBmp
        BlkLst.Items.AddRange(BlockListX(False, False).ToArray)
        IsInit = False
        ' Runs after IsInit is False so the selection event draws the first preview; an empty list
        ' keeps the blank bitmap.
        If BlkLst.Items.Count > 0 Then BlkLst.SelectedIndex = 0
        ' Lets the form receive Escape even when a child control has focus.
        Me.KeyPreview = True

    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        Clipboard.SetImage(DisBmp)
    End Sub

    Private Sub TbrExp_Click(sender As Object, e As EventArgs) Handles TbrExp.Click
        Dim SavDlg As New SaveFileDialog With {.Filter = "AutoCAD Drawing File (*.dwg)|*.dwg", .Title = "Create Drawing File", .FileName = BlkLst.Text}
        If SavDlg.ShowDialog = DialogResult.OK Then
            BlockWriteX(BlkLst.Text, SavDlg.FileName)
        End If
    End Sub

    Private Sub TbrHlp_Click(sender As Object, e As EventArgs) Handles TbrHlp.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        Dim SavDlg As New SaveFileDialog With {.Filter = ImageFilters(), .Title = "Create Image File", .FileName = BlkLst.Text, .DefaultExt = "png"}
        If SavDlg.ShowDialog = DialogResult.OK Then
            DoEvents()
            Dim FilNam As String = SavDlg.FileName
            ' The format comes from the extension of the name without its dot, e.g. "Door.png" gives
            ' "png".
            DisBmp.Save(FilNam, FormatByExt(IO.Path.GetExtension(FilNam).TrimStart("."c)))
        End If

    End Sub

End Class
