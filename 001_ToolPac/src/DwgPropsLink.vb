' Runs a batch over the drawings listed in the DwgLst grid. Each drawing is opened without a
' document and a status message is written back into its row. The form loads its three option
' checkboxes from the registry when it opens and stores them when it closes. On load it also
' collects the attribute tags from the active drawing's model space into TagLst. StartStop_Click
' sets PrcAct and calls DoProcess directly, and because DoProcess pumps messages with DoEvents, a
' second click clears PrcAct and the loop stops before the next row.
Imports System
Imports System.IO
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Teigha.DatabaseServices
Imports Teigha.BoundaryRepresentation
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput


Public Class DwgPropsLink
    ''' <summary>
    ''' Shared between StartStop_Click and the DoProcess loop; clearing it during a run makes the
    ''' loop exit at the start of its next row.
    ''' </summary>
    Dim PrcAct As Boolean = False  'Processing Active
    Dim ObjKey As String = "DwgPrpLnk"
    Private Sub DoProcess()
        If PrpChk.Checked Or BlkChk.Checked Then
            If DwgLst.PrcLst.Rows.Count > 0 Then
                Dim intDt As Integer = 0
                Dim intCt As Integer = DwgLst.PrcLst.Rows.Count
                For i As Integer = 0 To DwgLst.PrcLst.Rows.Count - 1
                    Dim strMsg As String = ""
                    If Not PrcAct Then Exit Sub
                    DwgLst.PrcLst.Rows(i).Selected = True
                    DwgLst.PrcLst.FirstDisplayedScrollingRowIndex = i
                    ' Lets the grid repaint the selected row and lets a Stop click be handled
                    ' while the batch is still running.
                    DoEvents()
                    Dim strDwg As String = CStr(DwgLst.PrcLst.Rows(i).Cells(0).Value)
                    ' The checks run in order and the first one that fails names the skip reason.
                    ' A .dwl file beside the drawing counts as a lock, and a drawing whose
                    ' DwgVersInt number is above that of the running editor is left alone.
                    If Not File.Exists(strDwg) Then
                        strMsg = "Skipped, Drawing File Missing!"
                    ElseIf File.Exists(Path.ChangeExtension(strDwg, ".dwl")) Then
                        strMsg = "Skipped, Drawing Lock Found!"
                    ElseIf (File.GetAttributes(strDwg) And (FileAttributes.ReadOnly)) = FileAttributes.ReadOnly Then
                        strMsg = "Skipped, Drawing is Read Only!"
                    ElseIf DwgVersInt(strDwg) > VersionNum(ActEdt()) Then
                        strMsg = "Skipped, Drawing Version Higher!"
                    End If
                    ' An empty message means every check passed; if the drawing then ends up
                    ' unmodified, the message stays empty and column 3 of the row is cleared.
                    If strMsg.Length = 0 Then
                        Dim bolDwgMod As Boolean = False
                        ' Database(False, True) builds an empty database with no document
                        ' attached, ready to be filled by ReadDwgFile.
                        Using bdbSrc As New Database(False, True)
                        ' Read before the file is opened so that PreDat can restore the original
                        ' write time after the file is replaced.
                        Dim datDwg As DateTime = Directory.GetLastWriteTime(strDwg)
                        bdbSrc.ReadDwgFile(strDwg, FileShare.ReadWrite, False, Nothing)
                        Using tTrx As Transaction = bdbSrc.TransactionManager.StartTransaction
                            Dim BKdbActive As Database = Application.DocumentManager.MdiActiveDocument.Database
                            ' Points the working database back at the active drawing.
                            HostApplicationServices.WorkingDatabase = BKdbActive
                            DoEvents()
                            tTrx.Commit()
                            If bolDwgMod Then
                                If DwgBak.Checked Then
                                    Dim strBak As String = Path.ChangeExtension(strDwg, ".bak")
                                    File.Delete(strBak)
                                    File.Copy(strDwg, strBak)
                                End If
                                ' Keeps the existing preview image instead of regenerating it on
                                ' save.
                                bdbSrc.RetainOriginalThumbnailBitmap = True
                                Dim strTmp As String = Path.GetDirectoryName(strDwg) + "/" +
                                  Path.GetFileNameWithoutExtension(strDwg) + ".tmp"
                                ' CloseInput(True) loads every object into memory and releases the
                                ' source file, so the original can be deleted below.
                                bdbSrc.CloseInput(True)
                                ' Saves in the newest format to a .tmp file first, then deletes
                                ' the original and moves the temp file into its place, so a
                                ' failing SaveAs leaves the original untouched.
                                bdbSrc.SaveAs(strTmp, DwgVersion.Newest)
                                File.Delete(strDwg)
                                File.Move(strTmp, strDwg)
                                If PreDat.Checked Then
                                    Directory.SetLastWriteTime(strDwg, datDwg)
                                End If
                                strMsg = "Processed, Drawing File Updated!"
                            End If
                        End Using
                        End Using
                    End If
                    ' Column 3 holds the status text for the row.
                    DwgLst.PrcLst.Rows(i).Cells(3).Value = strMsg
                    intDt += 1
                Next
                DwgLst.PrcLst.AutoResizeColumns()
            Else
                MsgBox("Nothing to Do !!!", MsgBoxStyle.Exclamation, Text)
            End If
        Else
            MsgBox("Nothing to Do !!!", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    ''' <summary>
    ''' Stores the three option states under ToolPac\AppGenSet so that MainForm_Load restores them
    ''' next time.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("ToolPac", "AppGenSet", "PrpChk", PrpChk.Checked)
        RegPutValue("ToolPac", "AppGenSet", "DwgBak", DwgBak.Checked)
        RegPutValue("ToolPac", "AppGenSet", "PreDat", PreDat.Checked)
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        PrpChk.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "PrpChk", True))
        DwgBak.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "DwgBak", True))
        ' Defaults apply on first run: property processing and backups on, date preservation off.
        PreDat.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "PreDat", False))
        DwgLst.PrcLst.Columns("StaOne").Visible = False
        DwgLst.PrcLst.Columns("StaTwo").Visible = False

        ' Lets the form see Escape before the focused control does, so MainForm_KeyDown can close
        ' it.
        KeyPreview = True
        ' Only a titled drawing is scanned; otherwise TagLst stays empty and StartStop is not
        ' enabled here.
        If Titled(ActEdt()) Then
            Dim strDwg As String = CStr(Application.GetSystemVariable("DWGNAME"))
            BlkNam.Text = Path.GetFileNameWithoutExtension(strDwg)
            Dim adbWork As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using tTrx As Transaction = adbWork.TransactionManager.StartTransaction
                Dim bTbl As BlockTableRecord = DirectCast(tTrx.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(adbWork), OpenMode.ForRead), BlockTableRecord)
                ' Adds each attribute definition tag in model space once, in upper case, so tags
                ' that differ only in case share one TagLst entry.
                For Each bId As ObjectId In bTbl
                    Dim ObjSel As Entity = DirectCast(tTrx.GetObject(bId, OpenMode.ForRead, False, True), Entity)
                    If ObjSel.GetType.Name = "AttributeDefinition" Then
                        Dim adf As AttributeDefinition = ObjSel
                        If Not TagLst.Items.Contains(adf.Tag.ToUpper) Then
                            TagLst.Items.Add(adf.Tag.ToUpper)
                        End If
                    End If
                Next
            End Using
            If TagLst.Items.Count > 0 Then
                StartStop.Enabled = True
            End If
        End If

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub

    ''' <summary>
    ''' Works as a toggle. When idle it runs DoProcess to completion and then resets the button.
    ''' When a run is active it only clears PrcAct and resets the labels, and the running loop exits
    ''' at its next row.
    ''' </summary>
    Private Sub StartStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartStop.Click
        If Not PrcAct Then
            StartStop.Text = "Stop"
            PrcAct = True
            DoProcess()
            StartStop.Text = "Start"
            PrcFrm.Text = "Processing"
            PrcAct = False
        Else
            StartStop.Text = "Start"
            PrcFrm.Text = "Processing"
            PrcAct = False
        End If
    End Sub
End Class
