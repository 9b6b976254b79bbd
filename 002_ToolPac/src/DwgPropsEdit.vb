' Lists the drawing files in a chosen folder, shows the selected drawing's file details, preview,
' summary fields and custom properties, and writes edited values back to the drawing. Selecting a
' folder refills the file list, and selecting a file loads the drawing into a temporary database
' and then snapshots the loaded values into the Tag of each summary box and into CusDic. Editing
' certain summary boxes marks them red and locks navigation until Save rewrites the file or Undo
' restores the snapshot. The IsInit flag stays set until Load finishes and is raised again around
' each programmatic refill, so change handlers ignore those refills.
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Teigha.LayerManager

Public Class DwgPropsEdit

    ''' <summary>
    ''' Set by an edit to a watched summary field, and cleared again after a save or an undo.
    ''' </summary>
    Private WasChg As Boolean = False      'edit in progress
    ''' <summary>
    ''' While True, the tree, list and summary field handlers do nothing. This covers form setup,
    ''' the list refill, since clearing the list raises SelectedIndexChanged, and loading field values.
    ''' </summary>
    Private IsInit As Boolean = True       'suppress events
    ''' <summary>
    ''' Snapshot of the grid's key and value pairs taken by ValuesBackup, which ValuesRestore uses
    ''' to rebuild the grid on undo.
    ''' </summary>
    Private CusDic As New Dictionary(Of String, String)    'custom properties
    ''' <summary>
    ''' Used as the registry subkey for this form's settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "DwgPrpEdt"

    'substitute for calls to SupDirPickForm
    Private Sub DirTre_PathSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles DirTre.PathSelected

        ' Does nothing until MainForm_Load has cleared IsInit; MainForm_Shown then calls this
        ' handler directly.
        If IsInit = False Then

            'new selection
            IsInit = True
            ' Clearing the list would raise its selection handler, which IsInit now turns into a
            ' no-op.
            Me.FilLst.Items.Clear()

            'folder names files in sort order
            Dim ShowList As New List(Of String)(System.IO.Directory.GetFiles(Me.DirTre.Path, "*.dwg"))
            ShowList.Sort()

            'display files in selected folder
            For Each Selected As String In ShowList
                FilLst.Items.Add(System.IO.Path.GetFileName(Selected))
            Next

            'return to other events
            IsInit = False
        End If

    End Sub

    'selected file from list
    Private Sub FilLst_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles FilLst.SelectedIndexChanged

        ' Ignored while the list is being refilled, since clearing it changes the selection.
        If IsInit = False Then

            'reset to defaults
            Me.FieldsReset()
            ' ValuesClear sets the boxes to empty text, so IsInit stops TextChanged from flagging
            ' them as user edits.
            IsInit = True
            Me.ValuesClear()
            IsInit = False

            'drawing to ensure exists
            Dim DwgFilSpc As String = DirTre.Path & "\" & FilLst.Text

            'not found is nothing to display
            If IO.File.Exists(DwgFilSpc) Then

                'wait until load
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                'name of file and release number
                Me.FilNam.Text = FilLst.Text
                Me.FilVer.Text = SupExtEditor.DwgVersStr(DwgFilSpc)

                'file attributes file size.
                Dim FilInf As New IO.FileInfo(DwgFilSpc)
                ' Bytes are shown as whole kilobytes with grouping; for example, 2,560,000 bytes /
                ' 1024 = 2500 gives "2,500KB".
                Me.FilSiz.Text = Format(FilInf.Length / 1024.0, "###,###,###") & "KB"
                Me.FilCre.Text = FilInf.CreationTime.ToString
                Me.FilMod.Text = FilInf.LastWriteTime.ToString

                'ensure not locked
                Dim StaTxt As String = "", LckFilSpc As String = System.IO.Path.ChangeExtension(DwgFilSpc, ".dwl")
                ' The checks run in order and the first match wins, so a locked read-only file
                ' reports only the lock.
                If (Not System.IO.File.Exists(DwgFilSpc)) Then
                    StaTxt = "Skipped, Drawing File Missing!"
                ElseIf (System.IO.File.Exists(LckFilSpc)) Then
                    StaTxt = "Skipped, Drawing Lock Found!"
                ElseIf (System.IO.File.GetAttributes(DwgFilSpc) And System.IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                    StaTxt = "Skipped, Drawing is Read Only!"
                ElseIf SupExtEditor.DwgVersInt(DwgFilSpc) > SupExtEditor.DwgVersMax() Then
                    StaTxt = "Skipped, Drawing Version Higher!"
                End If
                ' The leading space means the label is " " when every check passes, which
                ' TbrSav_Click treats as whitespace and therefore as allowed to save.
                Me.StaLab.Text = " " & StaTxt

                'only continue if allowed
                If SupExtStrings.IsInvalid(StaTxt) Then

                    'drawing database
                    Using DwgDtb As New Teigha.DatabaseServices.Database(False, True)

                        'read selected drawing file
                        DwgDtb.ReadDwgFile(DwgFilSpc, IO.FileShare.ReadWrite, False, Nothing)
                        Using DwgTrn As Teigha.DatabaseServices.Transaction = DwgDtb.TransactionManager.StartTransaction

                            'clone file preview image
                            Me.FilImg.Image = If(DwgDtb.ThumbnailBitmap Is Nothing, Nothing, DwgDtb.ThumbnailBitmap.Clone)

                            'retrieve summary information
                            Dim Sumry As New Teigha.DatabaseServices.DatabaseSummaryInfoBuilder(DwgDtb.SummaryInfo)

                            'summary values
                            IsInit = True
                            ' IsInit is held around these assignments so that loading values does
                            ' not mark the boxes as edited.
                            Me.SumTit.Text = Sumry.Title
                            Me.SumSub.Text = Sumry.Subject
                            Me.SumAut.Text = Sumry.Author
                            Me.SumKey.Text = Sumry.Keywords
                            Me.SumCom.Text = Sumry.Comments
                            Me.SumHyp.Text = Sumry.HyperlinkBase
                            Me.SumLas.Text = Sumry.LastSavedBy
                            Me.SumRev.Text = Sumry.RevisionNumber
                            IsInit = False

                            'custom values
                            Me.CusGrd.Rows.Clear()
                            ' The custom table is read as a plain dictionary, and each entry
                            ' becomes one grid row of key and value.
                            Dim CurEnu As System.Collections.IDictionaryEnumerator = Sumry.CustomPropertyTable.GetEnumerator
                            Do While CurEnu.MoveNext
                                Dim CurRec As System.Collections.DictionaryEntry, CurVal As System.Collections.DictionaryEntry = CurEnu.Current
                                CurRec = CurVal
                                Me.CusGrd.Rows.Add(CurRec.Key, CurRec.Value)
                            Loop
                            DwgTrn.Commit()

                        End Using
                    End Using
                Else

                    'blank image
                    Me.FilImg.Image = Nothing
                    ' A skipped drawing shows its title box in the control colour, which gives a
                    ' visual hint that it cannot be edited.
                    Me.SumTit.BackColor = SystemColors.Control
                End If

                'return to standard
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End If

            'ready for change
            Me.ValuesBackup()
        End If

    End Sub

    'shutdown
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Persists the backup and preserve-date choices and the splitter width; MainForm_Load
        ' reads them back.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "BakFil", BakFil.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PreDat", PreDat.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "VerSpl", Me.VerSpl.Panel1.Width)
    End Sub

    'close from keyboard
    Private Sub MainForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then Me.Close()
    End Sub

    'initial display
    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        'restore values
        BakFil.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "BakFil", True)
        PreDat.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PreDat", False)
        ' When no width is stored, the panel's current width is the default, so the layout stays
        ' unchanged.
        Me.VerSpl.SplitterDistance = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "VerSpl", Me.VerSpl.Panel1.Width)

        'respond to user
        Me.KeyPreview = True

        'ready for change
        Me.ValuesBackup()

        'ready for events
        IsInit = False
    End Sub

    'ready for interaction
    Private Sub MainForm_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        ' Lets the form finish painting before the possibly slow folder listing starts.
        SupGenSystem.DoEvents()
        If System.IO.Directory.Exists(Me.DirTre.Path) Then DirTre_PathSelected(Nothing, Nothing)
    End Sub

    'help file
    Private Sub ShoHlp_Click(sender As Object, e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    'field changed
    Private Sub SummaryFieldChanged(sender As Object, e As EventArgs) Handles SumTit.TextChanged, SumSub.TextChanged, SumKey.TextChanged, SumAut.TextChanged
        ' Only the title, subject, keywords and author boxes are wired to this handler, so only
        ' edits to these four lock navigation.
        If IsInit Then Exit Sub
        sender.ForeColor = Color.Red
        ' Folder and file selection stay disabled until TbrSav_Click or TbrUnd_Click enables them
        ' again.
        DirTre.Enabled = False
        FilLst.Enabled = False
        WasChg = True
    End Sub

    'save file
    Private Sub TbrSav_Click(sender As System.Object, e As System.EventArgs) Handles TbrSav.Click

        'save selected
        If Not String.IsNullOrWhiteSpace(Me.StaLab.Text) Then Exit Sub
        Dim DwgFilSpc As String = DirTre.Path & "\" & FilLst.Text

        'preserve existing last modification time
        Dim DirLstMod As DateTime = System.IO.Directory.GetLastWriteTime(DwgFilSpc)

        'drawing database
        Using SavDwgDtb As New Teigha.DatabaseServices.Database(False, True)

            'read selected drawing file
            SavDwgDtb.ReadDwgFile(DwgFilSpc, IO.FileShare.ReadWrite, False, Nothing)
            ' The file is read again from disk, so any content in it other than the summary comes
            ' from the current file.
            Using DwgTrn As Teigha.DatabaseServices.Transaction = SavDwgDtb.TransactionManager.StartTransaction

                'retrieve summary information
                Dim SumBld As New Teigha.DatabaseServices.DatabaseSummaryInfoBuilder(SavDwgDtb.SummaryInfo)

                'summary
                SumBld.Title = SumTit.Text
                SumBld.Subject = SumSub.Text
                SumBld.Author = SumAut.Text
                SumBld.Keywords = SumKey.Text
                SumBld.Comments = SumCom.Text
                SumBld.HyperlinkBase = SumHyp.Text
                SumBld.LastSavedBy = SumLas.Text
                SumBld.RevisionNumber = SumRev.Text

                'custom
                Dim CusDic As IDictionary = SumBld.CustomPropertyTable
                CusDic.Clear()
                For CusIdx As Integer = 0 To CusGrd.RowCount - 1
                    Dim CusKey As String = CusGrd.Item(0, CusIdx).Value, CusVal As String = CusGrd.Item(1, CusIdx).Value
                    ' Rows with an empty key are skipped, and when two rows share a key the first
                    ' one wins.
                    If Not String.IsNullOrEmpty(CusKey) AndAlso Not CusDic.Contains(CusKey) Then CusDic.Add(CusKey, CusVal)
                Next

                'save to database
                SavDwgDtb.SummaryInfo = SumBld.ToDatabaseSummaryInfo
                DwgTrn.Commit()

                'backup file
                If Me.BakFil.Checked Then
                    ' The backup is made before the original file is deleted below.
                    SupGenSystem.BackupFile(DwgFilSpc, True)
                End If

                'save to file
                SavDwgDtb.RetainOriginalThumbnailBitmap = True
                ' The new drawing is written to a .tmp file beside the original, which is deleted
                ' and replaced only after SaveAs returns, and the output always uses the AC1032
                ' format.
                Dim TmpFilSpc As String = IO.Path.ChangeExtension(DwgFilSpc, ".tmp")
                SavDwgDtb.SaveAs(TmpFilSpc, Teigha.DatabaseServices.DwgVersion.AC1032)
                IO.File.Delete(DwgFilSpc)
                IO.File.Move(TmpFilSpc, DwgFilSpc)

                'preserve date/time where changes only
                If Me.PreDat.Checked Then
                    ' Restores the write time captured before the save, so an edit to the
                    ' properties alone does not look like a drawing change.
                    System.IO.Directory.SetLastWriteTime(DwgFilSpc, DirLstMod)
                End If
            End Using
        End Using

        'ready for next change
        FieldsReset()
        DirTre.Enabled = True
        FilLst.Enabled = True
        WasChg = False
    End Sub

    'cancel changes
    Private Sub TbrUnd_Click(sender As System.Object, e As System.EventArgs) Handles TbrUnd.Click
        ' Puts back the values snapshotted at the last load, then clears markers and unlocks
        ' navigation.
        ValuesRestore()
        FieldsReset()
        DirTre.Enabled = True
        FilLst.Enabled = True
        WasChg = False
    End Sub

    'clear changes
    Private Sub FieldsReset()

        'color reset summary
        SumTit.BackColor = SystemColors.Window : SumTit.ForeColor = SystemColors.WindowText
        SumSub.BackColor = SystemColors.Window : SumSub.ForeColor = SystemColors.WindowText
        SumAut.BackColor = SystemColors.Window : SumAut.ForeColor = SystemColors.WindowText
        SumKey.BackColor = SystemColors.Window : SumKey.ForeColor = SystemColors.WindowText
        SumCom.BackColor = SystemColors.Window : SumCom.ForeColor = SystemColors.WindowText
        SumHyp.BackColor = SystemColors.Window : SumHyp.ForeColor = SystemColors.WindowText
        SumLas.BackColor = SystemColors.Window : SumLas.ForeColor = SystemColors.WindowText
        SumRev.BackColor = SystemColors.Window : SumRev.ForeColor = SystemColors.WindowText

        'color reset custom
        For CusIdx As Integer = 0 To CusGrd.RowCount - 2
            CusGrd.Item(0, CusIdx).Style.ForeColor = SystemColors.WindowText
        Next
    End Sub

    'save current values
    Private Sub ValuesBackup()

        'summary
        CusDic.Clear()
        ' Each summary box keeps its loaded text in Tag for ValuesRestore.
        Me.SumTit.Tag = Me.SumTit.Text
        Me.SumSub.Tag = Me.SumSub.Text
        Me.SumAut.Tag = Me.SumAut.Text
        Me.SumKey.Tag = Me.SumKey.Text
        Me.SumCom.Tag = Me.SumCom.Text
        Me.SumHyp.Tag = Me.SumHyp.Text
        Me.SumLas.Tag = Me.SumLas.Text
        Me.SumRev.Tag = Me.SumRev.Text

        'custom
        For CusIdx As Integer = 0 To CusGrd.RowCount - 2
            Dim CusKey As String = CusGrd.Item(0, CusIdx).Value
            Dim CusVal As String = CusGrd.Item(1, CusIdx).Value
            ' Dictionary.Add throws on a repeated key, but rows loaded from the custom table come
            ' from a dictionary and so carry distinct keys.
            Me.CusDic.Add(CusKey, CusVal)
        Next
    End Sub

    'empty current values
    Private Sub ValuesClear()

        'summary
        Me.SumTit.Text = "" : Me.SumSub.Text = "" : Me.SumAut.Text = "" : Me.SumKey.Text = "" : Me.SumCom.Text = "" : Me.SumHyp.Text = "" : Me.SumLas.Text = "" : Me.SumRev.Text = ""

        'custom
        Me.CusGrd.Rows.Clear()
    End Sub

    'restore values
    Private Sub ValuesRestore()

        'summary
        Me.SumTit.Text = Me.SumTit.Tag
        Me.SumSub.Text = Me.SumSub.Tag
        Me.SumAut.Text = Me.SumAut.Tag
        Me.SumKey.Text = Me.SumKey.Tag
        Me.SumCom.Text = Me.SumCom.Tag
        Me.SumHyp.Text = Me.SumHyp.Tag
        Me.SumLas.Text = Me.SumLas.Tag
        Me.SumRev.Text = Me.SumRev.Tag

        'custom values
        Me.CusGrd.Rows.Clear()
        ' Rebuilds the grid from the snapshot, so any rows the user added, edited or deleted are
        ' discarded.
        For Each CusVal As KeyValuePair(Of String, String) In Me.CusDic
            Me.CusGrd.Rows.Add(CusVal.Key, CusVal.Value)
        Next
    End Sub

End Class
