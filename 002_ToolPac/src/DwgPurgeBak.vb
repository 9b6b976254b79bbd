' Finds drawing files under a chosen root folder that have a same-named ".bak" backup beside them,
' lists each pair in a grid, and deletes the files the user ticks. Scanning fills three rows per
' pair: the drawing unticked, the backup ticked, then a grey summary row giving size and date
' differences. The summary row's first two cells are tagged "Erase", and the grid's Paint handler
' paints over them. Accept reads the Purge, Folder and Name columns that scanning filled, so a
' scan must come first.
Imports System.Diagnostics
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO

Public Class DwgPurgeBak
              Private ObjKey As String = "DwgPurBak"
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' The progress total is the row count, and it is bumped once per row, summary rows
        ' included.
        Call ProgressInit(ActEdt(), "Processing: ", FilGrd.RowCount)

        Dim F0 As Integer
        For F0 = 0 To FilGrd.RowCount - 1

            ' Summary rows never get a Purge value, so only drawing and backup rows can be
            ' deleted. By default that is just the backup.
            If FilGrd("_Purge", F0).Value = True Then
                ' The folder comes from Path.GetDirectoryName during scanning, so it has no
                ' trailing separator and one "\" is added.
                File.Delete(FilGrd("_Folder", F0).Value & "\" & FilGrd("_Name", F0).Value)
            End If

            Dim PerDon As Short = F0 / (FilGrd.RowCount - 1) * 100
            Call ProgressBump(ActEdt())
        Next
        Call ProgressStop(ActEdt())
        ' The form closes after deleting, so the grid is never left listing files that are gone.
        Me.Close()

    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        Call ShowHelp(ActEdt(), ObjKey)
    End Sub

    Private Sub FilGrd_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles FilGrd.Paint
        Dim dx As Integer
        Dim dy As Short
        Dim Rec As Rectangle
        For dx = 0 To FilGrd.RowCount - 1
            For dy = 0 To 1
                ' Only the first two columns are checked for the "Erase" tag that scanning puts on
                ' summary rows.
                If FilGrd.Item(dy, dx).Tag = "Erase" Then
                    Rec = FilGrd.GetCellDisplayRectangle(dy, dx, False)
                    ' The fill matches the cell's background and is inset by one pixel, so the
                    ' cell looks empty but keeps its grid lines.
                    If FilGrd.Item(dy, dx).Style.BackColor = Color.Gainsboro Then
                        e.Graphics.FillRectangle(Brushes.Gainsboro, Rec.X + 1, Rec.Y + 1, Rec.Width - 2, Rec.Height - 2)
                    Else
                        e.Graphics.FillRectangle(Brushes.White, Rec.X + 1, Rec.Y + 1, Rec.Width - 2, Rec.Height - 2)
                    End If
                End If
            Next

        Next
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' When a debugger is attached, the root box is preset for quick testing.
        If Debugger.IsAttached Then
            RooTxt.Text = "C:\Temp\Data"
        End If

    End Sub

    Private Sub RooSel_Click(sender As Object, e As EventArgs) Handles RooSel.Click

        ' Создаем диалоговое окошко
        Dim Dsc As New FolderBrowserDialog
        Dsc.Description = "Select Root Folder"
        Dsc.ShowNewFolderButton = False
        Dim SelRul As DialogResult = Dsc.ShowDialog

        If SelRul = System.Windows.Forms.DialogResult.OK Then
            ' Устанавливаем путь директории
            RooTxt.Text = Dsc.SelectedPath

        End If

    End Sub

    Private Sub SrcFol_Click(sender As Object, e As EventArgs) Handles SrcFol.Click

        'Переменная, которая может принимать только значения папок
        Dim MyDir As String

        'Запоминаем возможно выбранный путь
        MyDir = RooTxt.Text

        'Проверка выбранного пути
        If IsValid(MyDir) = False Then
            ' An invalid path returns before the grid is cleared, so the previous list stays.
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        ' Clearing the grid lets RowCnt double as the index of each new row.
        FilGrd.Rows.Clear()

        Dim RowCnt As Integer : RowCnt = 0

        'Списки найденных файлов
        Dim FldStr As New Generic.List(Of String)
        Dim DwgStr As New Generic.List(Of String)
        ' Both searches go through all subfolders. Backups are only searched, while drawings drive
        ' the loop.
        FldStr.AddRange(Directory.GetFiles(RooTxt.Text, "*.bak", SearchOption.AllDirectories))

        DwgStr.AddRange(Directory.GetFiles(RooTxt.Text, "*.dwg", SearchOption.AllDirectories))

        ' Sorting lists the pairs in path order.
        DwgStr.Sort()
        FilGrd.SuspendLayout()
        Call ProgressInit(ActEdt(), "Scanning: ", DwgStr.Count)
        Dim F0 As Integer
        For F0 = 0 To DwgStr.Count - 1
            Dim DwgFil As String = DwgStr(F0)
            ' Swaps the last three characters, so "C:\A\x.dwg" pairs with "C:\A\x.bak".
            ' The lookup ignores case, and the backup's name is taken as found on disk.
            Dim BakFil As String = DwgFil.Substring(0, DwgFil.Length - 3) & "bak"
            Dim BakIdx As Integer = FldStr.FindIndex(Function(s) String.Equals(s, BakFil, System.StringComparison.OrdinalIgnoreCase))
            If BakIdx >= 0 Then
                BakFil = FldStr(BakIdx)
                FilGrd.Rows.Add()

                Dim RecDwg As New FileInfo(DwgFil)
                FilGrd.Item("_Purge", RowCnt).Value = False
                FilGrd.Item("_Preview", RowCnt).Value = DwgBitmap(DwgFil, 0.3F)
                FilGrd.Item("_Name", RowCnt).Value = Path.GetFileName(DwgFil)
                ' Bytes are shown as KB with grouping, e.g. 1,536,000 bytes gives 1500 and shows
                ' "1,500KB".
                FilGrd.Item("_Size", RowCnt).Value = Format(RecDwg.Length / 1024, "###,###,###") & "KB"
                FilGrd.Item("_Date", RowCnt).Value = RecDwg.LastWriteTime
                FilGrd.Item("_Version", RowCnt).Value = DwgVersStr(DwgFil)
                FilGrd.Item("_Folder", RowCnt).Value = Path.GetDirectoryName(DwgFil)
                RowCnt += 1

                FilGrd.Rows.Add()

                Dim RecBak As New FileInfo(BakFil)
                FilGrd.Item("_Purge", RowCnt).Value = True
                FilGrd.Item("_Preview", RowCnt).Value = DwgBitmap(BakFil, 0.3F)
                FilGrd.Item("_Name", RowCnt).Value = Path.GetFileName(BakFil)
                FilGrd.Item("_Size", RowCnt).Value = Format(RecBak.Length / 1024, "###,###,###") & "KB"
                FilGrd.Item("_Date", RowCnt).Value = RecBak.LastWriteTime
                FilGrd.Item("_Version", RowCnt).Value = DwgVersStr(BakFil)
                FilGrd.Item("_Folder", RowCnt).Value = Path.GetDirectoryName(BakFil)
                RowCnt += 1

                FilGrd.Rows.Add()

                FilGrd.Item("_Purge", RowCnt).Tag = "Erase"
                FilGrd.Item("_Preview", RowCnt).Tag = "Erase"
                ' This is the drawing size minus the backup size, so it is negative when the
                ' backup is larger.
                FilGrd.Item("_Size", RowCnt).Value = Format((RecDwg.Length - RecBak.Length) / 1024, "###,###,###") & "KB"
                FilGrd.Item("_Date", RowCnt).Value = DateDiffWords(RecDwg.LastWriteTime, RecBak.LastWriteTime, True)

                Dim C1 As Short
                For C1 = 0 To FilGrd.Columns.Count - 1
                    ' The grey background marks the summary row, and the Paint handler checks for
                    ' it.
                    FilGrd.Item(C1, RowCnt).Style.BackColor = Color.Gainsboro
                Next


                RowCnt += 1
            End If
            Call ProgressBump(ActEdt())
            ' Lets the form repaint and respond between files during a long scan.
            Call DoEvents()
        Next
        Call ProgressStop(ActEdt())
        FilGrd.ResumeLayout()
        ' Columns are sized only after layout resumes, so sizing happens once over the full list.
        FilGrd.AutoResizeColumns()
        Me.Cursor = Cursors.Default

    End Sub
End Class
