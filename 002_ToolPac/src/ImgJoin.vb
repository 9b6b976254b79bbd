' Builds one picture from a grid of image file paths, placing each file at its row and column like
' a table. Each row is as tall as its tallest image and each column as wide as its widest, and
' images sit at the top-left of their cells on a white background. ResGen_Click builds the picture
' into TmpBmp and shows that same bitmap in PreImg. RotImg_Click and ResSav_Click then act on it,
' and both do nothing until a picture has been built. The form disposes the bitmap when it closes.
Imports System.Windows.Forms

Public Class ImgJoin
    ''' <summary>
    ''' Holds the last built picture, which is also the object PreImg displays, so rotating it
    ''' changes the preview directly.
    ''' </summary>
    Private TmpBmp As Bitmap
    Private ObjKey As String = "ImgJoiMul"

    Private Sub CelSel_Click(sender As Object, e As EventArgs) Handles CelSel.Click
        Using Dia As New OpenFileDialog
            Dia.Filter = SupExtImage.ImageFilters()
            Dia.Title = "Select Image File"
            If Dia.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' This needs a current cell and does nothing when the grid has none.
                If PrcGrd.CurrentCell IsNot Nothing Then
                    ' Writes the chosen path into the current cell, and EndEdit commits it so the
                    ' grid holds the new value.
                    PrcGrd.Item(PrcGrd.CurrentCell.ColumnIndex, PrcGrd.CurrentCell.RowIndex).Value = Dia.FileName
                    PrcGrd.EndEdit()
                End If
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
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub

    Private Sub ImgJoin_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If TmpBmp IsNot Nothing Then
            TmpBmp.Dispose()
            TmpBmp = Nothing
        End If
    End Sub

    Private Sub ImgJoin_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub ResGen_Click(sender As Object, e As EventArgs) Handles ResGen.Click
        ' Arrays start at zero, so a row or column with no loadable image adds nothing to the
        ' output size.
        Dim MaxHgt(0 To PrcGrd.RowCount - 1) As Integer
        Dim MaxWdt(0 To PrcGrd.ColumnCount - 1) As Integer
        Dim Imgs(0 To PrcGrd.RowCount - 1, 0 To PrcGrd.ColumnCount - 1) As Bitmap
        Dim Hgt As Integer
        Dim Wdt As Integer
        Dim Nme As String
        Dim X As Integer
        Dim Y As Integer

        ' First pass: loads every cell whose text names an existing file and records the largest
        ' height per row and largest width per column; other cells leave their Imgs entry as
        ' Nothing.
        For R As Short = 0 To CShort(PrcGrd.RowCount - 1)
            For C As Short = 0 To CShort(PrcGrd.ColumnCount - 1)
                Nme = CStr(PrcGrd.Item(C, R).Value)
                If IO.File.Exists(Nme) Then
                    Imgs(R, C) = Bitmap.FromFile(Nme)
                    If Imgs(R, C).Height > MaxHgt(R) Then
                        MaxHgt(R) = Imgs(R, C).Height
                    End If
                    If Imgs(R, C).Width > MaxWdt(C) Then
                        MaxWdt(C) = Imgs(R, C).Width
                    End If
                End If
            Next
        Next

        ' Canvas size is the sum of the row heights by the sum of the column widths; for example,
        ' widths 100 and 80 with heights 70 and 40 give a 180 by 110 bitmap.
        For R As Short = 0 To CShort(PrcGrd.RowCount - 1)
            Hgt = Hgt + MaxHgt(R)
        Next
        For C As Short = 0 To CShort(PrcGrd.ColumnCount - 1)
            Wdt = Wdt + MaxWdt(C)
        Next

        ' With no existing file in the grid, Wdt and Hgt stay 0, and there is nothing to build.
        If Wdt = 0 OrElse Hgt = 0 Then Exit Sub
        TmpBmp = New Bitmap(Wdt, Hgt)

        Using Gra As Graphics = Graphics.FromImage(TmpBmp)
            Gra.Clear(Color.White)


            Y = 0

            Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", PrcGrd.RowCount)
            ' Second pass: X restarts at each row and advances by the full column width even past
            ' empty cells, keeping the columns aligned; each image is disposed once drawn, and
            ' progress moves on once per row.
            For R As Short = 0 To CShort(PrcGrd.RowCount - 1)
                X = 0
                For C As Short = 0 To CShort(PrcGrd.ColumnCount - 1)
                    If Imgs(R, C) IsNot Nothing Then
                        Gra.DrawImage(Imgs(R, C), New Point(X, Y))
                        Imgs(R, C).Dispose()
                    End If
                    X = X + MaxWdt(C)
                Next
                Y = Y + MaxHgt(R)
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
        End Using

        ' The old preview is normally the previous TmpBmp, so disposing it here frees that bitmap
        ' before the new one replaces it.
        If PreImg.Image IsNot Nothing Then
            PreImg.Image.Dispose()
            PreImg.Image = Nothing
        End If
        PreImg.Image = TmpBmp
    End Sub

    Private Sub ResSav_Click(sender As Object, e As EventArgs) Handles ResSav.Click
        Using Dia As New SaveFileDialog
        Dim Nme As String
        Dim Ext As String

        If TmpBmp Is Nothing Then Exit Sub
        Dia.Filter = SupExtImage.ImageFilters()
        Dia.Title = "Create Image File"
        If Dia.ShowDialog() = Windows.Forms.DialogResult.OK Then
            SupGenSystem.DoEvents()
            Nme = Dia.FileName
            ' The format comes from the extension of the name, so "out.png" gives
            ' "png".
            Ext = IO.Path.GetExtension(Nme).TrimStart("."c)
            ' The file is written in whatever format FormatByExt returns for the extension.
            TmpBmp.Save(Nme, SupExtImage.FormatByExt(Ext))
        End If
        End Using
    End Sub

    Private Sub RotImg_Click(sender As Object, e As EventArgs) Handles RotImg.Click
        If TmpBmp Is Nothing Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        ' Rotates in place, swapping width and height; Refresh repaints PreImg because it shows
        ' this same bitmap.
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
        Using Dia As New OpenFileDialog
        Dia.Filter = SupExtImage.ImageFilters()
        Dia.Title = "Select Image Files"
        Dia.Multiselect = True
        If Dia.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' A grid with no columns gets one first, so each added row has a cell 0 to hold a
            ' path.
            If PrcGrd.ColumnCount = 0 Then
                PrcGrd.Columns.Add("_C01", "C01")
            End If
            ' Each selected file goes into the first column of its own new row, so joining them
            ' gives a vertical strip.
            For Each Fle In Dia.FileNames
                PrcGrd.Rows.Add()
                PrcGrd.Item(0, PrcGrd.RowCount - 1).Value = Fle
            Next
            SupGenSystem.DoEvents()
        End If
        End Using
    End Sub
End Class
