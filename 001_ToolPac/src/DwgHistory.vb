' Keeps a log of how long each drawing stays open in the CAD editor and shows it in a grid on a
' form. On load the form defines the table's columns, reads earlier records from an XML file in
' the Data folder, binds the table to the grid and then listens to the editor's document manager.
' Opening a document stamps its start time under the database fingerprint GUID. Closing that
' document turns the stamp into one row per file and folder, which is either added or overwritten.
' The grid can be filtered by date, audited for missing files, previewed and exported, and the
' table is written back to XML when the form's handle is destroyed.
Imports System.IO
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.Windows
Public Class DwgHistory
    Private DatTbl As New System.Data.DataTable
    ''' <summary>
    ''' Row index of the last row the selection handler saw, so the preview is redrawn only when the
    ''' selected row changes.
    ''' </summary>
    Private LstRow As Integer = 0
    Private ComNam As String = Environ("COMPUTERNAME")
    Private LogNam As String = Application.GetSystemVariable("LOGINNAME")
    Private XmlFil As String = My.Application.Info.DirectoryPath & "/Data/dwghist.xml"
    Private XsdFil As String = My.Application.Info.DirectoryPath & "/Data/dwghist.xsd"
    Private ObjKey As String = "DwgHisDia"
    Private DocCol As DocumentCollection
    ''' <summary>
    ''' Start time of each tracked document, keyed by fingerprint GUID; an entry lives only from
    ''' DocCreated until DocDestroyed removes it.
    ''' </summary>
    Private WrkDic As New Dictionary(Of String, Date)
    Private Sub DocCreated(sender As Object, e As DocumentCollectionEventArgs)
        If Not e.Document Is Nothing Then
            ' When two open documents share a GUID, such as two copies of one drawing, only the
            ' first opening is stamped, and whichever closes first uses and removes that stamp.
            If Not WrkDic.ContainsKey(e.Document.Database.FingerprintGuid) Then WrkDic.Add(e.Document.Database.FingerprintGuid, Now)
        End If
    End Sub
    Private Sub DocDestroyed(sender As Object, e As DocumentCollectionEventArgs)
        Dim DatRow() As Data.DataRow
        ' A document that was never saved to disk, or one opened before MainForm_Load attached
        ' these handlers, has no stamp or file and leaves no record.
        If File.Exists(e.Document.Name) Then
            Dim DwgGuid As String = e.Document.Database.FingerprintGuid
            If WrkDic.ContainsKey(DwgGuid) Then
                Dim DwgPth As String = Path.GetDirectoryName(e.Document.Name)
                Dim DwgFil As String = Path.GetFileName(e.Document.Name)
                Dim OpnTim As Date = WrkDic(DwgGuid)
                Dim ClsTim As Date = Now
                Dim TotTim As TimeSpan = ClsTim - OpnTim
                ' Whole days are folded into the hours, so a session of 1 day 2 h 5 min shows
                ' "26:05".
                Dim TimTxt As String = String.Format("{0:00}:{1:00}", Math.Floor(TotTim.TotalHours), TotTim.Minutes)
                Dim iGuid As String = e.Document.Database.FingerprintGuid
                ' Single quotes are doubled for the filter expression, so O'Neil.dwg becomes
                ' 'O''Neil.dwg'. A drawing is keyed by name plus folder, so each one keeps a
                ' single row holding only its latest session.
                DatRow = DatTbl.Select("File = '" & Replace(DwgFil, "'", "''") & "' And Path = '" & Replace(DwgPth, "'", "''") & "'")
                If DatRow.Length = 0 Then
                    ' Values are passed in the column order defined in MainForm_Load.
                    DatTbl.Rows.Add(DwgFil, DwgPth, OpnTim, ClsTim, TimTxt, ComNam, LogNam, iGuid)
                Else
                    DatRow(0)("File") = DwgFil
                    DatRow(0)("Path") = DwgPth
                    DatRow(0)("Opened") = OpnTim
                    DatRow(0)("Closed") = ClsTim
                    DatRow(0)("Total") = TimTxt
                    DatRow(0)("Computer") = ComNam
                    DatRow(0)("Login") = LogNam
                    DatRow(0)("GUID") = iGuid
                End If
                WrkDic.Remove(DwgGuid)
            End If
        End If
    End Sub
    Private Sub GridColCollapse()
        PrcGrd.SuspendLayout()
        For Each HisCol As Data.DataColumn In DatTbl.Columns
            ' Only the File column stays visible; the export handlers expand around their calls so
            ' every field goes out.
            If HisCol.ColumnName <> "File" Then
                PrcGrd.Columns(HisCol.ColumnName).Visible = False
            End If
        Next
        PrcGrd.ResumeLayout()
        ' Mono's grid shares out its Fill width again only on a layout (.NET does when a column is hidden or shown).
        PrcGrd.PerformLayout()
    End Sub
    Private Sub GridColExpand()
        PrcGrd.SuspendLayout()
        For Each HisCol As Data.DataColumn In DatTbl.Columns
            PrcGrd.Columns(HisCol.ColumnName).Visible = True
        Next
        PrcGrd.ResumeLayout()
        PrcGrd.PerformLayout()
    End Sub
    Private Sub MainForm_HandleDestroyed(sender As Object, e As System.EventArgs) Handles Me.HandleDestroyed
        ' The preview toggle and the whole table are saved here, so sessions recorded after this
        ' point are not written to the file.
        SupExtRegistry.RegPutValue("ToolPac", "DwgHistory", "TbrPre", TbrPre.Checked)
        DatTbl.WriteXml(XmlFil)
    End Sub
    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        TbrPre.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgHistory", "TbrPre", True)
        RngLst.Items.AddRange({"All", "This Week", "Last Week", "This Month", "Last Month"})
        RngLst.Text = "All"
        DatTbl.TableName = "DwgHistory"
        DatTbl.Columns.Add("File", GetType(String))
        DatTbl.Columns.Add("Path", GetType(String))
        DatTbl.Columns.Add("Opened", GetType(Date))
        DatTbl.Columns.Add("Closed", GetType(Date))
        DatTbl.Columns.Add("Total", GetType(String))
        DatTbl.Columns.Add("Computer", GetType(String))
        DatTbl.Columns.Add("Login", GetType(String))
        DatTbl.Columns.Add("GUID", GetType(String))
        ' The columns are defined before ReadXml so the stored values load into this schema rather
        ' than into an inferred one.
        File.Delete(XsdFil)
        If File.Exists(XmlFil) Then
            DatTbl.ReadXml(XmlFil)
            For Each DatRow As Data.DataRow In DatTbl.Rows
                ' Records with no GUID element read as DBNull and get an empty string instead.
                If IsDBNull(DatRow("GUID")) Then
                    DatRow("GUID") = ""
                End If
            Next
        End If
        PrcGrd.DataSource = DatTbl
        GridColCollapse()
        If PrcGrd.RowCount > 0 Then
            ' Scrolls so the newest rows show: with 50 rows and 20 on screen, the first shown row
            ' is 29.
            PrcGrd.FirstDisplayedScrollingRowIndex = Math.Max(0, PrcGrd.RowCount - PrcGrd.DisplayedRowCount(False) - 1)
            ' Selecting the last row fires SelectionChanged, which draws that drawing's preview.
            PrcGrd.CurrentCell = PrcGrd("File", PrcGrd.Rows.Count - 1)
            SupGenSystem.DoEvents()
        End If
        DocCol = Application.DocumentManager
        ' Only documents created after this point get start times in WrkDic.
        AddHandler DocCol.DocumentToBeDestroyed, AddressOf DocDestroyed
        AddHandler DocCol.DocumentCreated, AddressOf DocCreated
    End Sub
    Private Sub PrcGrd_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.CellDoubleClick
        If PrcGrd.CurrentCell Is Nothing Then Exit Sub
        Dim DwgPth As String = PrcGrd("Path", PrcGrd.CurrentCell.RowIndex).Value
        Dim DwgFil As String = PrcGrd("File", PrcGrd.CurrentCell.RowIndex).Value
        ' The joined path must match an entry of the editor's document list exactly to activate
        ' it; otherwise the drawing is opened again.
        Dim DwgReq As String = DwgPth & IO.Path.DirectorySeparatorChar & DwgFil
        Dim DatEdt As List(Of String) = SupExtEditor.Documents(SupExtEditor.ActEdt)
        If DatEdt.Contains(DwgReq) Then
            SupExtEditor.Activate(SupExtEditor.ActEdt, DwgReq)
        Else
            Dim DwgOpn As Boolean = SupExtEditor.DwgOpen(SupExtEditor.ActEdt, DwgReq, True)
            If Not DwgOpn Then MsgBox("Cannot Open Drawing File", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "ToolPac Drawing History")
        End If
    End Sub
    Private Sub PrcGrd_SelectionChanged(sender As Object, e As EventArgs) Handles PrcGrd.SelectionChanged
        If Not PrcGrd.CurrentCell Is Nothing Then
            If PrcGrd.CurrentCell.RowIndex <> LstRow Then
                ShowPreview()
                LstRow = PrcGrd.CurrentCell.RowIndex
            End If
        End If
    End Sub
    Private Sub RngApp_Click(sender As Object, e As System.EventArgs) Handles RngApp.Click
        Dim DwgDat As Date
        PrcGrd.SuspendLayout()
        ' A DataGridView refuses to hide the row holding the current cell, so the selection is
        ' cleared before any row is hidden.
        PrcGrd.CurrentCell = Nothing
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Filtering: ", PrcGrd.RowCount)
        For Idx As Integer = 0 To PrcGrd.RowCount - 1 Step 1
            ' Rows are read by grid index, so hidden rows are tested again and can reappear under
            ' a wider range.
            DwgDat = PrcGrd("Opened", Idx).Value
            ' Rows are only hidden, never removed. The pickers keep a time of day, so only the
            ' date parts are compared.
            If DwgDat.Date >= BegDat.Value.Date AndAlso DwgDat.Date <= EndDat.Value.Date Then
                PrcGrd.Rows(Idx).Visible = True
            Else
                PrcGrd.Rows(Idx).Visible = False
            End If
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
        Next
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
        PrcGrd.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Only fills the two pickers; nothing is filtered until RngApp is clicked. Weekday counts
    ''' Sunday as 1, so on a Wednesday DwgDay is 4 and the week runs from Now minus 3 days to Now
    ''' plus 3 days, Sunday to Saturday.
    ''' </summary>
    Private Sub RngLst_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles RngLst.SelectedIndexChanged
        Dim DwgDay As Integer
        Select Case RngLst.Text
            Case "All"
                BegDat.Value = New Date(2010, 1, 1)
                EndDat.Value = Now
            Case "This Week"
                DwgDay = Weekday(Now, FirstDayOfWeek.Sunday)
                BegDat.Value = DateAdd("d", 0 - DwgDay + 1, Now)
                EndDat.Value = DateAdd("d", 7 - DwgDay, Now)
            Case "Last Week"
                DwgDay = Weekday(Now, FirstDayOfWeek.Sunday)
                ' Adding 7 moves the same window back one week: on a Wednesday it spans Now minus
                ' 10 to Now minus 4 days.
                DwgDay += 7
                BegDat.Value = DateAdd("d", 0 - DwgDay + 1, Now)
                EndDat.Value = DateAdd("d", 7 - DwgDay, Now)
            Case "This Month"
                BegDat.Value = DateSerial(Year(Now), Month(Now), 1)
                ' From the first of this month, one month on, less one day: in February of a leap
                ' year this gives the 29th.
                EndDat.Value = New Date(Now.Year, Now.Month, 1).AddMonths(1).AddDays(-1)
            Case "Last Month"
                ' In March this gives 1 February up to the day before 1 March.
                BegDat.Value = New Date(Now.Year, Now.Month, 1).AddMonths(-1)
                EndDat.Value = New Date(Now.Year, Now.Month, 1).AddMonths(0).AddDays(-1)
        End Select
    End Sub
    Private Sub ShowPreview()
        ' Nothing is drawn while the preview is toggled off, so turning it on must call this
        ' again.
        If PreImg.Visible AndAlso PrcGrd.RowCount > 0 AndAlso PrcGrd.CurrentCell IsNot Nothing Then
            Dim BmpImg As Bitmap
            Dim DwgPth As String
            Dim DwgFil As String
            Dim DwgReq As String
            Dim PrvGrf As Graphics
            ' The old image is detached and disposed before a new one is made, so a row whose file
            ' is missing leaves the box empty rather than showing the previous drawing.
            Dim OldImg As IDisposable = PreImg.Image
            PreImg.Image = Nothing
            If OldImg IsNot Nothing Then OldImg.Dispose()
            DwgPth = PrcGrd("Path", PrcGrd.CurrentCell.RowIndex).Value
            DwgFil = PrcGrd("File", PrcGrd.CurrentCell.RowIndex).Value
            DwgReq = DwgPth & "/" & DwgFil
            If File.Exists(DwgReq) Then
                BmpImg = SupExtEditor.DwgBitmap(DwgReq, 1.0F)
                If Not BmpImg Is Nothing Then
                    PreImg.Visible = True
                    PreImg.SizeMode = PictureBoxSizeMode.CenterImage
                    ' The editor's bitmap is drawn into a fresh bitmap and then disposed, so the
                    ' picture box owns its own copy.
                    Dim diskBmp As Object = New Bitmap(BmpImg.Width, BmpImg.Height)
                    PrvGrf = Graphics.FromImage(diskBmp)
                    PrvGrf.DrawImage(BmpImg, 0, 0)
                    PrvGrf.Dispose()
                    BmpImg.Dispose()
                    PreImg.Image = diskBmp
                End If
            End If
        End If
    End Sub
    Private Sub TbrAud_Click(sender As Object, e As System.EventArgs) Handles TbrAud.Click
        Dim DwgPth As String
        Dim DwgFil As String
        Dim DwgReq As String
        PrcGrd.SuspendLayout()
        Dim RejCnt As Integer = 0
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Auditing: ", PrcGrd.RowCount)
        ' Walking from the last row down keeps the remaining indexes valid as rows are removed;
        ' removing a bound grid row deletes it from DatTbl as well.
        For Idx As Integer = PrcGrd.RowCount - 1 To 0 Step -1
            DwgPth = PrcGrd("Path", Idx).Value
            DwgFil = PrcGrd("File", Idx).Value
            DwgReq = DwgPth & "/" & DwgFil
            If Not File.Exists(DwgReq) Then
                PrcGrd.Rows.RemoveAt(Idx)
                RejCnt += 1
            End If
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
        Next
        PrcGrd.ResumeLayout()
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
        ' The count reports rows removed in this pass only.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Audit Removed (" + RejCnt.ToString + ") Records.", True)
    End Sub
    Private Sub TbrCpy_Click(sender As Object, e As System.EventArgs) Handles TbrCpy.Click
        ' Columns are shown for the copy and collapsed again afterward so all fields are included.
        GridColExpand()
        SupExtDataGrid.Copy(PrcGrd)
        GridColCollapse()
    End Sub
    Private Sub TbrDet_Click(sender As Object, e As System.EventArgs) Handles TbrDet.Click
        If PrcGrd.CurrentCell Is Nothing Then Exit Sub
        Dim DwgPth As String = PrcGrd("Path", PrcGrd.CurrentCell.RowIndex).Value
        Dim DwgFil As String = PrcGrd("File", PrcGrd.CurrentCell.RowIndex).Value
        Dim DwgReq As String = DwgPth & "/" & DwgFil
        If File.Exists(DwgReq) Then
            ' The details dialog is modal and is disposed once it closes.
            Dim DwgInf As New AcdDwgDetails
            DwgInf.SetDrawing(DwgPth & "/" & DwgFil)
            DwgInf.ShowDialog()
            DwgInf.Dispose()
        End If
    End Sub
    Private Sub TbrExl_Click(sender As Object, e As System.EventArgs) Handles TbrExl.Click
        GridColExpand()
        ' As with copying, every column is shown only for the duration of the export.
        SupExtDataGrid.SendToExcel(PrcGrd, False)
        GridColCollapse()
    End Sub
    Private Sub TbrHlp_Click(sender As Object, e As System.EventArgs) Handles TbrHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    Private Sub TbrPre_Click(sender As Object, e As EventArgs) Handles TbrPre.Click
        If TbrPre.Checked Then
            ' A height of 140 shows the preview pane, and 0 collapses it so the grid takes the
            ' space.
            PreImg.Height = 140
            PreImg.Visible = True
            ShowPreview()
        Else
            PreImg.Height = 0
            PreImg.Visible = False
        End If
    End Sub
    Private Sub TbrPrt_Click(sender As Object, e As System.EventArgs) Handles TbrPrt.Click
        GridColExpand()
        SupExtDataGrid.SendToBrowser(PrcGrd)
        GridColCollapse()
    End Sub
    Private Sub TbrWrd_Click(sender As Object, e As System.EventArgs) Handles TbrWrd.Click
        GridColExpand()
        ' Same expand, export and collapse order as the other export buttons.
        SupExtDataGrid.SendToWord(PrcGrd, False)
        GridColCollapse()
    End Sub
End Class
