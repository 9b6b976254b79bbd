' Scans a chosen root folder and its subfolders for drawings that have a backup of the same name,
' lists each pair in the grid, and deletes the checked files on Accept. Each pair takes three
' rows: the drawing (unchecked), its backup (checked), and a grey summary row with the size and
' date differences. Accept reads only what the grid holds, so a scan must come first. The paint
' handler blanks the first two cells of summary rows. Progress calls all report through the editor
' that ActEdt returns.
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Public Class DwgPurgeBak

    ''' <summary>
    ''' Passed to ShowHelp to pick this form's help topic.
    ''' </summary>
    Private ObjKey As String = "DwgPurBak"
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click

        Dim Dwg As String

        ' The total counts every row, summary rows included, because the bump below runs once per
        ' row whether or not anything is deleted.
        ProgressInit(ActEdt(), "Processing: ", FilGrd.RowCount)
        For I = 0 To FilGrd.RowCount - 1
            If FilGrd("_Purge", I).Value = True Then
                ' The folder comes from Path.GetDirectoryName, so it has no trailing separator.
                ' Windows accepts the mixed "/" when it joins the name.
                Dwg = FilGrd("_Folder", I).Value & "/" & FilGrd("_Name", I).Value
                Try
                    File.Delete(Dwg)
                Catch ex As IOException
                    ' A file in use is left in place and the loop goes on.
                Catch ex As UnauthorizedAccessException
                    ' A read-only file is left in place and the loop goes on.
                End Try
            End If ' PURGE
            ProgressBump(ActEdt())
        Next ' I
        ProgressStop(ActEdt())
        ' The form closes even when some files were skipped by the handlers above.
        Close()

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub Help_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Help.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub FilGrd_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles FilGrd.Paint

        Dim Rct As Rectangle
        '
        ' Blank out the checkbox and preview cells of the summary rows.
        '
        For I = 0 To FilGrd.RowCount - 1
            For J As Int16 = 0 To 1 ' FIRST TWO COLUMNS
                ' Only summary rows carry this tag. The colour test makes the fill match the grey
                ' row. The one-pixel inset keeps the grid lines visible.
                If FilGrd(J, I).Tag = "Erase" Then
                    Rct = FilGrd.GetCellDisplayRectangle(J, I, False)
                    If FilGrd(J, I).Style.BackColor = Color.Gainsboro Then
                        e.Graphics.FillRectangle(Brushes.Gainsboro, Rct.X + 1, Rct.Y + 1, Rct.Width - 2, Rct.Height - 2)
                    Else
                        e.Graphics.FillRectangle(Brushes.White, Rct.X + 1, Rct.Y + 1, Rct.Width - 2, Rct.Height - 2)
                    End If
                End If ' "ERASE"
            Next ' J
        Next ' I

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' When a debugger is attached, the root box starts filled with a fixed test folder.
        If Debugger.IsAttached = True Then
            RooTxt.Text = "C:\Temp\Data"
        End If ' DEBUG
    End Sub

    Private Sub RooSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RooSel.Click

        Dim Res As DialogResult
        Using Dlg As New FolderBrowserDialog

        With Dlg
            .Description = "Select Root Folder"
            .ShowNewFolderButton = False
            Res = .ShowDialog
            If Res = Windows.Forms.DialogResult.OK Then
                RooTxt.Text = .SelectedPath
            End If
        End With
        End Using

    End Sub

    Private Sub SrcFol_Click(sender As Object, e As EventArgs) Handles SrcFol.Click

        Dim Bck, Dwd As String
        Dim BakFls, DwgFls As List(Of String)
        Dim I, R As Int32
        '
        ' Empty the DataGridView panel.
        '
        If SupExtStrings.IsValid(RooTxt.Text) = False Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        FilGrd.Rows.Clear()
        ' 
        ' Table of backup files.
        ' 
        BakFls = New List(Of String)
        DwgFls = New List(Of String)
        BakFls.AddRange(SupGenSystem.GetFiles(RooTxt.Text, "*.bak", SearchOption.AllDirectories))
        DwgFls.AddRange(SupGenSystem.GetFiles(RooTxt.Text, "*.dwg", SearchOption.AllDirectories))
        ' Sorting the drawings orders the pairs by full path. The backups stay unsorted because
        ' they are only searched.
        DwgFls.Sort()
        '
        ' Update Grid.
        '
        FilGrd.SuspendLayout()
        ' DoEvents in the loop lets clicks through, so these buttons are disabled to stop a second
        ' scan or a purge from running while rows are being added.
        SrcFol.Enabled = False
        Accept.Enabled = False
        ProgressInit(ActEdt, "Scanning: ", DwgFls.Count)
        For I = 0 To DwgFls.Count - 1
            Dwd = DwgFls.Item(I)
            ' Swaps the last three characters for "bak", so "C:\A\plan.dwg" pairs with
            ' "C:\A\plan.bak". The lookup ignores case and takes the backup's name as found.
            Bck = Dwd.Substring(0, Dwd.Length - 3) & "bak"
            ' This is a linear search of every backup for each drawing.
            Dim BakIdx As Integer = BakFls.FindIndex(Function(F) String.Equals(F, Bck, StringComparison.OrdinalIgnoreCase))
            '
            ' If there are 2 (two) files add them to the Grid.
            '
            If BakIdx >= 0 Then
                Bck = BakFls(BakIdx)
                ' R starts at zero and the grid was just cleared, so R always equals the index of
                ' the row that Rows.Add appends.
                FilGrd.Rows.Add()
                Dim DwgInf = New FileInfo(Dwd)
                FilGrd("_Purge", R).Value = False
                FilGrd("_Preview", R).Value = DwgBitmap(Dwd, 0.3F)
                FilGrd("_Name", R).Value = Path.GetFileName(Dwd)
                ' Sizes are shown in KB. For example, 2,560,000 bytes / 1024 = 2500, which gives
                ' "2,500KB".
                FilGrd("_Size", R).Value = Format(DwgInf.Length / 1024, "###,###,###") & "KB"
                FilGrd("_Date", R).Value = DwgInf.LastWriteTime
                FilGrd("_Version", R).Value = DwgVersStr(Dwd)
                FilGrd("_Folder", R).Value = Path.GetDirectoryName(Dwd)
                R = R + 1
                FilGrd.Rows.Add()
                Dim BakInf = New FileInfo(Bck)
                FilGrd("_Purge", R).Value = True
                FilGrd("_Preview", R).Value = DwgBitmap(Bck, 0.3F)
                FilGrd("_Name", R).Value = Path.GetFileName(Bck)
                FilGrd("_Size", R).Value = Format(BakInf.Length / 1024, "###,###,###") & "KB"
                FilGrd("_Date", R).Value = BakInf.LastWriteTime
                FilGrd("_Version", R).Value = DwgVersStr(Bck)
                FilGrd("_Folder", R).Value = Path.GetDirectoryName(Bck)
                R = R + 1
                FilGrd.Rows.Add()
                FilGrd("_Purge", R).Tag = "Erase"
                FilGrd("_Preview", R).Tag = "Erase"
                ' Drawing size minus backup size. For example, 3,072,000 − 2,048,000 bytes gives
                ' "1,000KB". The result is negative when the backup is larger.
                FilGrd("_Size", R).Value = Format((DwgInf.Length - BakInf.Length) / 1024, "###,###,###") & "KB"
                FilGrd("_Date", R).Value = DateDiffWords(DwgInf.LastWriteTime, BakInf.LastWriteTime, True)
                For J As Int16 = 0 To FilGrd.Columns.Count - 1
                    FilGrd(J, R).Style.BackColor = Color.Gainsboro
                Next ' J
                R = R + 1
            End If ' CHK
            ProgressBump(ActEdt)
            ' Lets the form repaint and the progress bar update during a long scan.
            DoEvents()
        Next ' I
        ProgressStop(ActEdt)
        SrcFol.Enabled = True
        Accept.Enabled = True
        FilGrd.ResumeLayout()
        FilGrd.AutoResizeColumns()
        Me.Cursor = Cursors.Default

    End Sub

End Class
