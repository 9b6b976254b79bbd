' Joins image files into one picture laid out like the grid, where each grid row becomes a band as
' tall as its tallest image and each column a strip as wide as its widest image. The grid is
' filled one cell at a time, or with many files at once in the first column, and edited through
' the row and column buttons. Generating stores the result in TmpBmp and shows it in the preview.
' Rotate and save then act on that stored bitmap and do nothing until a result exists.
Imports System.IO
Public Class ImgJoin
    ''' <summary>
    ''' Holds the last joined result, which is also the preview's Image, so disposing the preview
    ''' image disposes this bitmap too.
    ''' </summary>
    Private TmpBmp As Bitmap
    Private ObjKey As String = "ImgJoiMul"
    Private Sub CelSel_Click(sender As Object, e As EventArgs) Handles CelSel.Click
        Using ofd As New OpenFileDialog
            ofd.Filter = SupExtImage.ImageFilters
            ofd.Title = "Select Image File"
            If ofd.ShowDialog = DialogResult.OK Then
                ' The current cell is checked only after the dialog closes, so with no cell
                ' selected the chosen file is dropped.
                If PrcGrd.CurrentCell Is Nothing Then Exit Sub
                PrcGrd.Item(PrcGrd.CurrentCell.ColumnIndex, PrcGrd.CurrentCell.RowIndex).Value = ofd.FileName
                PrcGrd.EndEdit()
            End If
        End Using
    End Sub

    Private Sub ColAdd_Click(sender As Object, e As EventArgs) Handles ColAdd.Click
        SupExtDataGrid.ColumnAdd(PrcGrd)
    End Sub

    Private Sub ColDel_Click(sender As Object, e As EventArgs) Handles ColDel.Click
        SupExtDataGrid.ColumnDelete(PrcGrd)
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub ImgJoin_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not TmpBmp Is Nothing Then
            TmpBmp.Dispose()
            TmpBmp = Nothing
        End If
    End Sub

    Private Sub ImgJoin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub ResGen_Click(sender As Object, e As EventArgs) Handles ResGen.Click
        ' colw keeps the widest image per column and rowh the tallest per row. For example, images
        ' of 100x50 and 80x70 in row 0 and 120x30 in row 1, column 0 give colw = (120, 80), rowh =
        ' (70, 30) and a 200x100 result.
        Dim colw(PrcGrd.ColumnCount - 1), rowh(PrcGrd.RowCount - 1), ohgt, owdt As Integer
        Dim imgs(PrcGrd.RowCount - 1, PrcGrd.ColumnCount - 1) As Bitmap
        Dim Src As String, vofs, hofs As Integer
        Dim r, c, w, h As Int16
        For r = 0 To PrcGrd.RowCount - 1
            For c = 0 To PrcGrd.ColumnCount - 1
                Src = System.Convert.ToString(PrcGrd.Item(c, r).Value)
                ' Empty cells or missing files leave imgs Nothing and add no size, but their slot
                ' still takes the column width and row height set by other cells.
                If File.Exists(Src) Then
                    imgs(r, c) = Bitmap.FromFile(Src)
                    If imgs(r, c).Height > rowh(r) Then rowh(r) = imgs(r, c).Height
                    If imgs(r, c).Width > colw(c) Then colw(c) = imgs(r, c).Width
                End If
            Next
        Next
        For h = 0 To PrcGrd.RowCount - 1
            ohgt += rowh(h)
        Next
        For w = 0 To PrcGrd.ColumnCount - 1
            owdt += colw(w)
        Next
        ' Without any readable image, nothing changes and the previous result stays.
        If owdt = 0 OrElse ohgt = 0 Then Exit Sub
        TmpBmp = New Bitmap(owdt, ohgt)
        Using grf As Graphics = Graphics.FromImage(TmpBmp)
            grf.Clear(Color.White)
            vofs = 0
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", PrcGrd.RowCount)
            For r = 0 To PrcGrd.RowCount - 1
                hofs = 0
                For c = 0 To PrcGrd.ColumnCount - 1
                    ' Each image is drawn at its own size in the top-left of its slot, so smaller
                    ' images leave white space to their right and below. In the example, row 1's
                    ' image starts at (0, 70).
                    If imgs(r, c) IsNot Nothing Then grf.DrawImage(imgs(r, c), New Point(hofs, vofs))
                    hofs += colw(c)
                Next
                vofs += rowh(r)
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
        End Using
        ' Bitmap.FromFile keeps each source file locked until its image is disposed.
        For Each img As Image In imgs
            If img IsNot Nothing Then img.Dispose()
        Next
        ' This also disposes the previous TmpBmp, since it is the same object as the preview
        ' image.
        If Not PreImg.Image Is Nothing Then
            PreImg.Image.Dispose()
            PreImg.Image = Nothing
        End If
        PreImg.Image = TmpBmp
    End Sub
    Private Sub ResSav_Click(sender As Object, e As EventArgs) Handles ResSav.Click
        If TmpBmp Is Nothing Then Exit Sub
        Using SFD As New SaveFileDialog
        SFD.Filter = SupExtImage.ImageFilters
        SFD.Title = "Create Image File"
        If SFD.ShowDialog = Windows.Forms.DialogResult.OK Then
            SupGenSystem.DoEvents()
            Dim ext As String = SFD.FileName
            ' The format is picked from the extension of the name, for example
            ' "out.png" gives "png".
            TmpBmp.Save(ext, SupExtImage.FormatByExt(Path.GetExtension(ext).TrimStart("."c)))
        End If
        End Using
    End Sub
    Private Sub RotImg_Click(sender As Object, e As EventArgs) Handles RotImg.Click
        If TmpBmp Is Nothing Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        ' Rotates in place, so the preview, which shows this same bitmap, only needs a redraw.
        TmpBmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
        PreImg.Refresh()
        Me.Cursor = Cursors.Default
        SupGenSystem.DoEvents()
    End Sub
    Private Sub RowAdd_Click(sender As Object, e As EventArgs) Handles RowAdd.Click
        SupExtDataGrid.RowAdd(PrcGrd)
    End Sub
    Private Sub RowDel_Click(sender As Object, e As EventArgs) Handles RowDel.Click
        SupExtDataGrid.RowDelete(PrcGrd)
    End Sub
    Private Sub RowUpp_Click(sender As Object, e As EventArgs) Handles RowUpp.Click
        SupExtDataGrid.MoveRowsUp(PrcGrd)
    End Sub
    Private Sub RowDnn_Click(sender As Object, e As EventArgs) Handles RowDnn.Click
        SupExtDataGrid.MoveRowsDown(PrcGrd)
    End Sub
    Private Sub TilAdd_Click(sender As Object, e As EventArgs) Handles TilAdd.Click
        Dim fn As String
        Using ofd As New OpenFileDialog
        ofd.Filter = SupExtImage.ImageFilters
        ofd.Title = "Select Image Files"
        ofd.Multiselect = True
        If ofd.ShowDialog = DialogResult.OK Then
            ' Files go into column 0, so one column is created if the grid has none.
            If PrcGrd.ColumnCount = 0 Then
                PrcGrd.Columns.Add("_C01", "C01")
            End If
            For Each fn In ofd.FileNames
                ' Each selected file gets a new row at the end, in dialog order, with its other
                ' cells left empty.
                PrcGrd.Rows.Add()
                PrcGrd.Item(0, PrcGrd.RowCount - 1).Value = fn
            Next
            SupGenSystem.DoEvents()
        End If
        End Using
    End Sub

End Class
