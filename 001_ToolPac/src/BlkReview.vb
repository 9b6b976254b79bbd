''' <summary>
''' Shows a preview of a chosen block, with Escape closing the form. Load fills a buffer-factor list
''' and a block-name list, and restores the saved buffer factor and splitter position from the
''' registry. Closing saves those values to the registry again. Changing the block or the factor
''' redraws the block into DisBmp at the picture box's size. The copy and save-image buttons use
''' DisBmp, while export writes the selected block to a drawing file. IsInit stops any drawing until
''' load has filled the controls.
''' </summary>
Public Class BlkReview

    Private IsInit As Boolean = True
    Private DisBmp As Bitmap = Nothing
    Private ObjKey As String = "BlkInqRev"

    Private Sub BlkLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BlkLst.SelectedIndexChanged
        If IsInit Then Exit Sub
        Using bm As Bitmap = GenOther.BlockImageX(BlkLst.Text, PicBox.Width, PicBox.Height, BufFac.Text)
            Dim OldBmp As Bitmap = DisBmp
            ' The clone outlives bm, which is disposed at End Using. The old bitmap is disposed
            ' only after the picture box shows the new one.
            DisBmp = bm.Clone
            PicBox.Image = DisBmp
            If OldBmp IsNot Nothing Then OldBmp.Dispose()
            SupGenSystem.DoEvents()                 'needed here to shiw new block image
        End Using
    End Sub

    Private Sub BufFac_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BufFac.SelectedIndexChanged
        If IsInit Then Return
        ' Redraws the current block with the new factor.
        BlkLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "BufFac", BufFac.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        If DisBmp IsNot Nothing Then DisBmp.Dispose()

    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        IsInit = True
        Dim q As Single = 0.1                                       'set up buffer options
        ' Rounding absorbs float drift from adding 0.1 repeatedly, so the list holds 30 entries,
        ' "0.1" through "3.0".
        Do Until Math.Round(q, 1) > 3.0
            BufFac.Items.Add(Format(q, "0.0"))
            q += 0.1
        Loop
        BufFac.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "BufFac", "0.8")

        SplCon.SplitterDistance = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)

        ' A blank bitmap keeps DisBmp non-null for copy and save when the block list is empty.
        DisBmp = New Drawing.Bitmap(PicBox.Width, PicBox.Height)
        PicBox.Image = DisBmp
        BlkLst.Items.AddRange(GenOther.BlockListX(False, False).ToArray)
        IsInit = False

        ' IsInit is already False, so this selection draws the first block.
        If BlkLst.Items.Count > 0 Then BlkLst.SelectedIndex = 0
        ' Lets the form see Escape before the focused control does.
        Me.KeyPreview = True

    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click

        Clipboard.SetImage(DisBmp)

    End Sub

    Private Sub TbrExp_Click(sender As Object, e As EventArgs) Handles TbrExp.Click

        Dim Sf As New SaveFileDialog
        Sf.Filter = "AutoCAD Drawing File (*.dwg)|*.dwg"
        Sf.Title = "Create Drawing File"
        Sf.FileName = BlkLst.Text
        If Sf.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        GenOther.BlockWriteX(BlkLst.Text, Sf.FileName)

    End Sub

    Private Sub TbrHlp_Click(sender As Object, e As EventArgs) Handles TbrHlp.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click

        Dim Sf As New SaveFileDialog
        Sf.Filter = SupExtImage.ImageFilters
        Sf.Title = "Create Image File"
        Sf.FileName = BlkLst.Text
        Sf.DefaultExt = "png"
        If Sf.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        SupGenSystem.DoEvents()
        Dim fn As String = Sf.FileName
        ' The extension is the text after the last dot, e.g. "Door.png" gives "png".
        DisBmp.Save(fn, SupExtImage.FormatByExt(IO.Path.GetExtension(fn).TrimStart("."c)))

    End Sub

End Class
