' A form for viewing and editing the summary properties stored inside drawing files. Picking a
' folder in DirTre fills FilLst with its .dwg names. Picking a file loads its version, size,
' dates, thumbnail, standard summary fields and custom property table into the controls, then
' takes a snapshot of them for undo. Any user edit locks navigation until TbrSav writes the values
' back through a temporary file, or TbrUnd restores the snapshot. The IsInit flag is shared by
' every handler so that changes made by the code itself are not taken as user edits.
Imports Teigha.DatabaseServices
Imports Teigha.Runtime

Imports System.IO

Public Class DwgPropsEdit

#Region " Control and Form Events Code "

    '---

    Private WasChg As Boolean = False

    '---

    Private IsInit As Boolean = True

    '---

    Private CusDic As New Dictionary(Of String, String)

    '---

    Private ObjKey As String = "DwgPrpEdt"

    '---

    Private Sub DirTre_PathSelected(ByVal sender As Object,
                                    ByVal e As System.EventArgs) _
                                    Handles DirTre.PathSelected

        Dim DwgLst As List(Of String)
        Dim DwgFil As String

        ' Setting IsInit while the list is rebuilt keeps the selection-change handler from loading
        ' a drawing for each transient selection.
        If IsInit = False Then

            IsInit = True

            FilLst.Items.Clear()

            ' Only the top folder is searched, and names are sorted so the list order does not
            ' depend on the file system.
            DwgLst = New List(Of String)(Directory.GetFiles(DirTre.Path, "*.dwg"))

            DwgLst.Sort()

            For Each DwgFil In DwgLst
                FilLst.Items.Add(IO.Path.GetFileName(DwgFil))
            Next

            IsInit = False

        End If

    End Sub

    '---

    Private Sub FilLst_SelectedIndexChanged(ByVal sender As Object,
                                            ByVal e As System.EventArgs) _
                                            Handles FilLst.SelectedIndexChanged

        If IsInit = False Then

            ' Colours are reset and the fields blanked with IsInit raised, so clearing them does
            ' not mark the form as edited.
            FieldsReset()
            IsInit = True
            ValuesClear()
            IsInit = False

            Dim DwgNam As String = DirTre.Path & "/" & FilLst.Text

            If File.Exists(DwgNam) = True Then

                Me.Cursor = Cursors.WaitCursor

                FilNam.Text = FilLst.Text

                FilVer.Text = DwgVersStr(DwgNam)

                Dim Fil As FileInfo = New FileInfo(DwgNam)

                ' The size is shown in whole kilobytes with thousands separators, for example
                ' 1,536,000 bytes gives 1500 and shows as "1,500KB".
                FilSiz.Text = Format((Fil.Length / 1024), "###,###,###") & "KB"
                FilCre.Text = Fil.CreationTime.ToString
                FilMod.Text = Fil.LastWriteTime.ToString

                Dim SkpStr As String = ""

                'determine whether a reason has been found

                If File.Exists(DwgNam) = False Then
                    SkpStr = "Skipped, Drawing File Missing!"
                ElseIf File.Exists(IO.Path.ChangeExtension(DwgNam, ".dwl")) = True Then
                    SkpStr = "Skipped, Drawing Lock Found!"
                ElseIf (File.GetAttributes(DwgNam) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    SkpStr = "Skipped, Drawing is Read Only!"
                ElseIf DwgVersInt(DwgNam) > DwgVersMax() Then
                    SkpStr = "Skipped, Drawing Version Higher!"
                End If

                ' The status label also acts as the save guard, because TbrSav refuses to write
                ' when it holds a skip reason.
                StaLab.Text = " " & SkpStr

                'determine if we can open this drawing and we're not skipping it

                If IsInvalid(SkpStr) = True Then

                    Using DBs As New Database(False, True)

                        'open dwg file using dbs object

                        DBs.ReadDwgFile(DwgNam, FileShare.ReadWrite, False, Nothing)

                        Using Trax As Transaction = DBs.TransactionManager.StartTransaction

                            ' The picture box gets a copy of the thumbnail, so the image does not
                            ' depend on DBs, which is disposed at the end of the Using block.
                            FilImg.Image = If(DBs.ThumbnailBitmap Is Nothing, Nothing, DBs.ThumbnailBitmap.Clone)
                            Dim SumBld As DatabaseSummaryInfoBuilder = New DatabaseSummaryInfoBuilder(DBs.SummaryInfo)

                            ' Filling the fields with IsInit raised keeps SummaryFieldChanged from
                            ' marking them red and locking navigation.
                            IsInit = True
                            SumTit.Text = SumBld.Title
                            SumSub.Text = SumBld.Subject
                            SumAut.Text = SumBld.Author
                            SumKey.Text = SumBld.Keywords
                            SumCom.Text = SumBld.Comments
                            SumHyp.Text = SumBld.HyperlinkBase
                            SumLas.Text = SumBld.LastSavedBy
                            SumRev.Text = SumBld.RevisionNumber

                            CusGrd.Rows.Clear()

                            Dim CusTbl As System.Collections.IDictionary = SumBld.CustomPropertyTable

                            For Each Itm As DictionaryEntry In CusTbl

                                CusGrd.Rows.Add(Itm.Key, Itm.Value)

                            Next Itm
                            IsInit = False

                            Trax.Commit()

                        End Using

                    End Using

                Else

                    FilImg.Image = Nothing
                    SumTit.BackColor = SystemColors.Control

                End If

                Me.Cursor = Cursors.Default

            End If

            ' The snapshot is taken even when nothing could be loaded, so undo then restores the
            ' blank fields.
            ValuesBackup()

        End If

    End Sub

    '---

    Private Sub MainForm_FormClosing(ByVal sender As Object,
                                     ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                     Handles MyBase.FormClosing

        RegPutValue("ToolPac", ObjKey, "BakFil", BakFil.Checked)
        RegPutValue("ToolPac", ObjKey, "PreDat", PreDat.Checked)
        RegPutValue("ToolPac", ObjKey, "VerSpl", VerSpl.Panel1.Width)

    End Sub

    '---

    Private Sub MainForm_KeyDown(ByVal sender As Object,
                                 ByVal e As System.Windows.Forms.KeyEventArgs) _
                                 Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then

            Me.Close()

        End If

    End Sub

    '---

    Private Sub MainForm_Load(ByVal sender As Object,
                              ByVal e As System.EventArgs) _
                              Handles MyBase.Load

        BakFil.Checked = RegGetValue("ToolPac", ObjKey, "BakFil", True)
        PreDat.Checked = RegGetValue("ToolPac", ObjKey, "PreDat", False)

        ' The saved splitter width is restored, and the current panel width is used as the default
        ' on first run.
        VerSpl.SplitterDistance = RegGetValue("ToolPac", ObjKey, "VerSpl", VerSpl.Panel1.Width)

        Me.KeyPreview = True

        ValuesBackup()

        IsInit = False

    End Sub

    '---

    Private Sub MainForm_Shown(ByVal sender As Object,
                               ByVal e As System.EventArgs) _
                               Handles MyBase.Shown

        ' Lets the form finish painting before a possibly slow folder scan. The scan runs only
        ' when DirTre already holds an existing path.
        SupGenSystem.DoEvents()

        If Directory.Exists(DirTre.Path) = True Then

            DirTre_PathSelected(Nothing, Nothing)

        End If

    End Sub

    '---

    Private Sub ShoHlp_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) _
                             Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    '---

    Private Sub SummaryFieldChanged(ByVal sender As Object,
                                    ByVal e As System.EventArgs) _
                                    Handles SumTit.TextChanged,
                                            SumSub.TextChanged,
                                            SumAut.TextChanged,
                                            SumKey.TextChanged,
                                            SumCom.TextChanged,
                                            SumHyp.TextChanged,
                                            SumLas.TextChanged,
                                            SumRev.TextChanged,
                                            CusGrd.CellValueChanged,
                                            CusGrd.UserDeletedRow

        ' Programmatic changes made while loading or restoring are ignored.
        If IsInit = True Then Exit Sub

        ' Only the text boxes are turned red; grid edits have no per-cell highlight here.
        If sender IsNot CusGrd Then sender.ForeColor = Color.Red

        ' Navigation stays disabled until save or undo, so unsaved edits cannot be lost by picking
        ' another file.
        DirTre.Enabled = False
        FilLst.Enabled = False

        WasChg = True

    End Sub

    '---

    Private Sub TbrSav_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) _
                             Handles TbrSav.Click

        ' A drawing skipped on load (locked, read-only...) is not written.
        If Not String.IsNullOrWhiteSpace(StaLab.Text) Then Exit Sub
        ' The drawing is read again from disk rather than reusing the one opened at selection, so
        ' only the summary info changes and the rest of the drawing stays as stored.
        Dim DwgNam As String = DirTre.Path & "/" & FilLst.Text
        ' Captured before anything is written, so PreDat can put the original modification time
        ' back afterwards.
        Dim DwgDat As DateTime = Directory.GetLastWriteTime(DwgNam)

        Using DBs As New Database(False, True)

            'open dwg file using dbs object

            DBs.ReadDwgFile(DwgNam, FileShare.ReadWrite, False, Nothing)

            Using Trax As Transaction = DBs.TransactionManager.StartTransaction

                Dim CusTbl As System.Collections.IDictionary
                Dim TmpNam As String
                Dim SumBld As DatabaseSummaryInfoBuilder = New DatabaseSummaryInfoBuilder(DBs.SummaryInfo)

                SumBld.Title = SumTit.Text
                SumBld.Subject = SumSub.Text
                SumBld.Author = SumAut.Text
                SumBld.Keywords = SumKey.Text
                SumBld.Comments = SumCom.Text
                SumBld.HyperlinkBase = SumHyp.Text
                SumBld.LastSavedBy = SumLas.Text
                SumBld.RevisionNumber = SumRev.Text

                CusTbl = SumBld.CustomPropertyTable
                ' The custom table is rebuilt from the grid, so rows the user deleted disappear
                ' from the file.
                CusTbl.Clear()

                For RowIdx As Integer = 0 To CusGrd.RowCount - 1

                    Dim PrpKey As String
                    Dim PrpTxt As String

                    PrpKey = CStr(CusGrd(0, RowIdx).Value)
                    PrpTxt = CStr(CusGrd(1, RowIdx).Value)

                    ' Empty keys are skipped, which also drops the grid's blank new-entry row. For
                    ' duplicate keys the first row wins; for example rows "Job"="A" and "Job"="B"
                    ' store only "A".
                    If Not String.IsNullOrEmpty(PrpKey) AndAlso Not CusTbl.Contains(PrpKey) Then
                        CusTbl.Add(PrpKey, PrpTxt)
                    End If

                Next

                DBs.SummaryInfo = SumBld.ToDatabaseSummaryInfo()

                Trax.Commit()

                If BakFil.Checked Then
                    SupGenSystem.BackupFile(DwgNam, True)
                End If

                ' Keeps the thumbnail already stored in the file instead of generating a new one
                ' on save.
                DBs.RetainOriginalThumbnailBitmap = True

                TmpNam = IO.Path.ChangeExtension(DwgNam, ".tmp")

                ' Reads the rest of the drawing into memory and releases the source file, which
                ' the delete and move below need in order to succeed.
                DBs.CloseInput(True)
                ' Writing to a .tmp sibling first means the original is removed only after a
                ' complete copy exists.
                DBs.SaveAs(TmpNam, DwgVersion.AC1032)

                File.Delete(DwgNam)
                File.Move(TmpNam, DwgNam)

                If PreDat.Checked Then
                    Directory.SetLastWriteTime(DwgNam, DwgDat)
                End If

            End Using

        End Using

        ' After a save, the colours are reset, navigation is unlocked and the file is reloaded, so
        ' the fields and undo snapshot match what was written.
        FieldsReset()

        DirTre.Enabled = True
        FilLst.Enabled = True

        WasChg = False

        FilLst_SelectedIndexChanged(Nothing, Nothing)

    End Sub

    '---

    Private Sub TbrUnd_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) _
                             Handles TbrUnd.Click

        ' Restoring raises the change events, but the colour reset afterwards clears their red
        ' marking.
        ValuesRestore()
        FieldsReset()

        DirTre.Enabled = True
        FilLst.Enabled = True

        WasChg = False

    End Sub

#End Region

#Region " Support Code "

    '---

    Private Sub FieldsReset()

        SumTit.BackColor = SystemColors.Window
        SumTit.ForeColor = SystemColors.WindowText
        SumSub.BackColor = SystemColors.Window
        SumSub.ForeColor = SystemColors.WindowText
        SumAut.BackColor = SystemColors.Window
        SumAut.ForeColor = SystemColors.WindowText
        SumKey.BackColor = SystemColors.Window
        SumKey.ForeColor = SystemColors.WindowText
        SumCom.BackColor = SystemColors.Window
        SumCom.ForeColor = SystemColors.WindowText
        SumHyp.BackColor = SystemColors.Window
        SumHyp.ForeColor = SystemColors.WindowText
        SumLas.BackColor = SystemColors.Window
        SumLas.ForeColor = SystemColors.WindowText
        SumRev.BackColor = SystemColors.Window
        SumRev.ForeColor = SystemColors.WindowText

        ' The last grid row is the blank new-entry row, so it is left out here and in
        ' ValuesBackup.
        For RowIdx As Integer = 0 To CusGrd.RowCount - 2
            CusGrd(0, RowIdx).Style.ForeColor = SystemColors.WindowText
        Next

    End Sub

    '---

    Private Sub ValuesBackup()

        CusDic.Clear()

        SumTit.Tag = SumTit.Text
        SumSub.Tag = SumSub.Text
        SumAut.Tag = SumAut.Text
        SumKey.Tag = SumKey.Text
        SumCom.Tag = SumCom.Text
        SumHyp.Tag = SumHyp.Text
        SumLas.Tag = SumLas.Text
        SumRev.Tag = SumRev.Text

        For RowIdx As Integer = 0 To CusGrd.RowCount - 2

            Dim PrpKey As String
            Dim PrpTxt As String

            PrpKey = CStr(CusGrd(0, RowIdx).Value)
            PrpTxt = CStr(CusGrd(1, RowIdx).Value)

            ' Add fails if two rows share a key.
            CusDic.Add(PrpKey, PrpTxt)

        Next

    End Sub

    '---

    Private Sub ValuesClear()

        SumTit.Text = ""
        SumSub.Text = ""
        SumAut.Text = ""
        SumKey.Text = ""
        SumCom.Text = ""
        SumHyp.Text = ""
        SumLas.Text = ""
        SumRev.Text = ""

        CusGrd.Rows.Clear()

    End Sub

    '---

    Private Sub ValuesRestore()

        SumTit.Text = CStr(SumTit.Tag)
        SumSub.Text = CStr(SumSub.Tag)
        SumAut.Text = CStr(SumAut.Tag)
        SumKey.Text = CStr(SumKey.Tag)
        SumCom.Text = CStr(SumCom.Tag)
        SumHyp.Text = CStr(SumHyp.Tag)
        SumLas.Text = CStr(SumLas.Tag)
        SumRev.Text = CStr(SumRev.Tag)

        ' Rows come back in the dictionary's enumeration order.
        CusGrd.Rows.Clear()

        For Each Itm As KeyValuePair(Of String, String) In CusDic

            CusGrd.Rows.Add(Itm.Key, Itm.Value)

        Next

    End Sub

#End Region

End Class
