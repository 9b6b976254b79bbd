' Collects AutoCAD drawing paths into the PrcLst grid from four sources: a multi-file picker, a
' folder scan, a text list of paths, and files dropped onto the grid. Every path from every source
' goes through Add2Grid, which keeps only .dwg files and skips paths already listed, ignoring
' case. Each batch then ends with one column resize and an ascending sort. SavLst writes the
' FilNam column out one path per line, the same format AddLst reads back in.
Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing.Point

Public Class CtlDwgProc
    Private Sub AddFil_Click(
                            ByVal sender As System.Object,
                            ByVal e As System.EventArgs
                            ) Handles AddFil.Click
        Dim OFlBx As New OpenFileDialog
        With OFlBx
            .Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
            .Title = "Select Drawings"
            ' Multiselect makes FileNames return every chosen path, not just one.
            .Multiselect = True
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim FilGrp As String
                For Each FilGrp In .FileNames
                    Add2Grid(FilGrp)
                Next
                ' Resizing and sorting happen once after the whole batch rather than per added
                ' row.
                PrcLst.AutoResizeColumns()
                PrcLst.Sort(PrcLst.Columns("FilNam"), System.ComponentModel.ListSortDirection.Ascending)
            End If
        End With
    End Sub
    Private Sub AddFolder_Click(
                               ByVal sender As System.Object,
                               ByVal e As System.EventArgs
                               ) Handles AddFol.Click
        Dim FolFnd As DialogResult
        Dim FolBrw As New FolderBrowserDialog
        With FolBrw
            .Description = "Select Folder to Scan"
            .ShowNewFolderButton = False
            FolFnd = .ShowDialog()
        End With
        Select Case FolFnd
            Case DialogResult.OK
                Dim FilGrp As String
                Dim FilAry() As String = Nothing
                ' The IncSub checkbox chooses between the top folder only and a recursive scan
                ' through SupGenSystem.GetFiles.
                If IncSub.Checked = False Then
                    FilAry = Directory.GetFiles(FolBrw.SelectedPath, "*.dwg", SearchOption.TopDirectoryOnly)
                Else
                    ' The wait cursor is shown only around the recursive branch.
                    Cursor = Cursors.WaitCursor
                    DoEvents()
                    FilAry = SupGenSystem.GetFiles(FolBrw.SelectedPath, "*.dwg", SearchOption.AllDirectories)
                    Cursor = Cursors.Default
                    DoEvents()
                End If
                For Each FilGrp In FilAry
                    Add2Grid(FilGrp)
                Next
                PrcLst.AutoResizeColumns()
                ' This batch is sorted by the grid's first column, ascending.
                PrcLst.Sort(PrcLst.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        End Select
    End Sub
    Private Sub AddLst_Click(
                            ByVal sender As System.Object,
                            ByVal e As System.EventArgs
                            ) Handles AddLst.Click
        Dim FulPth As String
        Dim OFlBx As New OpenFileDialog
        With OFlBx
            .Title = "Select Data Source"
            .Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
            .RestoreDirectory = True
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Try
                    Cursor = Cursors.WaitCursor

                    ' Layout stays suspended while rows are added and is resumed in Finally, so
                    ' the grid recovers even when reading fails.
                    PrcLst.SuspendLayout()
                    Using MyReader As New System.IO.StreamReader(.FileName)
                        ' Peek returns -1 only at end of stream, so the loop also reads a last
                        ' line that has no trailing newline.
                        Do While MyReader.Peek() >= 0
                            FulPth = MyReader.ReadLine()
                            ' Lines that fail IsValid are skipped; accepted lines still face the
                            ' extension and duplicate checks in Add2Grid.
                            If FulPth.IsValid Then
                                Add2Grid(FulPth)
                            End If
                        Loop
                        MyReader.Close()
                    End Using
                Catch
                    MsgBox("Error Reading File!", MsgBoxStyle.Exclamation)
                Finally
                    ' Finally runs on both success and failure, so the grid is resized, sorted and
                    ' the cursor reset either way.
                    PrcLst.AutoResizeColumns()
                    PrcLst.Sort(PrcLst.Columns("FilNam"), System.ComponentModel.ListSortDirection.Ascending)
                    PrcLst.ResumeLayout()
                    Cursor = Cursors.Default

                    DoEvents()
                End Try
            End If
        End With
    End Sub
    Private Sub ClrLst_Click(
                            ByVal sender As System.Object,
                            ByVal e As System.EventArgs
                            ) Handles ClrLst.Click
        ' Removes every row at once without asking for confirmation.
        PrcLst.Rows.Clear()
    End Sub
    Private Sub PrcLst_DragDrop(
                               ByVal sender As Object,
                               ByVal e As System.Windows.Forms.DragEventArgs
                               ) Handles PrcLst.DragDrop

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim FilMbr As String()
            ' FileDrop data holds full paths; dropped folders and non-.dwg files are filtered out
            ' by the extension check in Add2Grid.
            FilMbr = e.Data.GetData(DataFormats.FileDrop)
            Dim FlcNtr As Integer
            For FlcNtr = 0 To FilMbr.Length - 1
                Add2Grid(FilMbr(FlcNtr))
            Next
            PrcLst.AutoResizeColumns()
            PrcLst.Sort(PrcLst.Columns("FilNam"), System.ComponentModel.ListSortDirection.Ascending)
        End If
    End Sub
    Private Sub PrcLst_DragOver(
                               ByVal sender As Object,
                               ByVal e As System.Windows.Forms.DragEventArgs
                               ) Handles PrcLst.DragOver
        ' Copy is allowed only for file drops; for other data the effect is left unchanged and the
        ' drop is refused.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub
    Private Sub SavLst_Click(
                            ByVal sender As System.Object,
                            ByVal e As System.EventArgs
                            ) Handles SavLst.Click
        Dim SFlBx As New SaveFileDialog
        With SFlBx
            .Title = "Create Data File"
            .Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
            .RestoreDirectory = True
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Try
                    ' The StreamWriter creates or overwrites the chosen file and writes the paths
                    ' in the grid's current display order.
                    Using MyWriter As New System.IO.StreamWriter(.FileName)
                        Dim Idx As Integer
                        For Idx = 0 To PrcLst.Rows.Count - 1
                            MyWriter.WriteLine(PrcLst.Rows(Idx).Cells("FilNam").Value)
                        Next
                        MyWriter.Close()
                    End Using
                Catch
                    MsgBox("Error Creating File!", MsgBoxStyle.Exclamation)
                End Try
            End If
        End With
    End Sub

    ''' <summary>
    ''' Adds a path as a new row only when its extension is .dwg in any letter case and no existing
    ''' FilNam cell matches it ignoring case. For example, after "C:\A\Plan.DWG" is added,
    ''' "c:\a\plan.dwg" is rejected as a duplicate and "C:\A\Plan.dxf" is rejected by its extension.
    ''' The duplicate check scans every row, so it takes longer as the list grows.
    ''' </summary>
    Private Sub Add2Grid(ByVal AddNam As String)
        If Path.GetExtension(AddNam).ToUpper = ".DWG" Then
            Dim NewFil As Boolean = True
            Dim GrpItm As Integer
            ' With an empty grid the scan is skipped and the path is added directly.
            If PrcLst.Rows.Count > 0 Then
                For GrpItm = 0 To PrcLst.Rows.Count - 1
                    If UCase(AddNam) = UCase(PrcLst.Rows.Item(GrpItm).Cells("FilNam").Value) Then
                        NewFil = False
                        Exit For
                    End If
                Next
            End If
            If NewFil Then
                ' The path becomes the value of the new row's first cell.
                PrcLst.Rows.Add(AddNam)
            End If
        End If
    End Sub
End Class
