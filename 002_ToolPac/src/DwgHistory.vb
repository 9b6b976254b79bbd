' Records when drawings are opened and closed in the host CAD application and shows that history
' in a grid form with a preview, date filters and export. On load, MainForm_Load builds the table,
' reads it from XML and subscribes to the document manager's events. DocCreated stamps an open
' time into WrkDic, and DocDestroyed turns that time into one table row per file and folder. The
' table is written back to XML when the form's handle is destroyed. The grid normally shows only
' the File column and is widened to every column just around exports.
#If nanoCAD Then
Imports HostMgd.ApplicationServices
Imports HostMgd.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
#ElseIf BricsCAD Then
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
#Else 'IntelliCAD
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
Imports IntelliCAD.DatabaseServices
Imports IntelliCAD.Geometry
Imports IntelliCAD.Runtime
Imports Application = IntelliCAD.ApplicationServices.Core.Application
#End If

Public Class DwgHistory
  ''' <summary>
  ''' Bound to PrcGrd and saved to XmlFil, with one row per file and folder holding only the latest
  ''' session.
  ''' </summary>
  Private DatTbl As New Data.DataTable
  ''' <summary>
  ''' Row index of the last preview, so that ShowPreview runs only when the selection moves to
  ''' another row.
  ''' </summary>
  Private LstRow As Integer = 0
  Private ComNam As String = Environ("COMPUTERNAME")
  Private LogNam As String = Application.GetSystemVariable("LOGINNAME")
  Private XmlFil As String = My.Application.Info.DirectoryPath + "\Data\dwghist.xml"
  Private XsdFil As String = My.Application.Info.DirectoryPath + "\Data\dwghist.xsd"
  Private ObjKey As String = "DwgHisDia"
  Private DocCol As DocumentCollection
  ''' <summary>
  ''' Filled by DocCreated and emptied by DocDestroyed. Drawings opened before MainForm_Load
  ''' attached the handlers have no entry here, so closing them records nothing.
  ''' </summary>
  Private WrkDic As New Dictionary(Of String, DateTime)

  Private Sub DocCreated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
    ' Open times are keyed by FingerprintGuid. A second open document with the same fingerprint
    ' replaces the earlier open time.
    If e.Document IsNot Nothing Then WrkDic(e.Document.Database.FingerprintGuid) = Now
  End Sub

  Private Sub DocDestroyed(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
    ' Unsaved drawings have no file on disk and are not recorded.
    If System.IO.File.Exists(e.Document.Name) Then
      Dim TmpStr As String = e.Document.Database.FingerprintGuid
      If WrkDic.ContainsKey(TmpStr) Then
        Dim FilPat As String = System.IO.Path.GetDirectoryName(e.Document.Name)
        Dim FilNam As String = System.IO.Path.GetFileName(e.Document.Name)
        Dim DocOpn As DateTime = WrkDic(TmpStr)
        Dim DocCls As DateTime = Now
        Dim SesSpn As TimeSpan = DocCls - DocOpn
        ' Whole days are folded into the hours, so a session of 26 h 5 min shows
        ' as "26:05".
        Dim DurTim As String = String.Format("{0:00}:{1:00}", Math.Floor(SesSpn.TotalHours), SesSpn.Minutes)
        Dim EndGUID = e.Document.Database.FingerprintGuid
        ' Single quotes are doubled for the DataTable filter syntax, so a file named A's.dwg
        ' becomes 'A''s.dwg'.
        Dim rsts() As DataRow = DatTbl.Select("File = '" + FilNam.Replace("'", "''") + "' And Path = '" + FilPat.Replace("'", "''") + "'")
        If rsts.Length = 0 Then
          DatTbl.Rows.Add(New Object() {FilNam, FilPat, DocOpn, DocCls, DurTim, ComNam, LogNam, EndGUID})
        Else
          rsts(0).Item("File") = FilNam
          rsts(0).Item("Path") = FilPat
          rsts(0).Item("Opened") = DocOpn
          rsts(0).Item("Closed") = DocCls
          rsts(0).Item("Total") = DurTim
          rsts(0).Item("Computer") = ComNam
          rsts(0).Item("Login") = LogNam
          rsts(0).Item("GUID") = EndGUID
        End If
        ' Dropping the key means a later close of the same drawing without a new DocCreated event
        ' records nothing.
        WrkDic.Remove(TmpStr)
      End If
    End If
  End Sub

  Private Sub GridColCollapse()
    PrcGrd.SuspendLayout()
    For Each Col As Data.DataColumn In DatTbl.Columns
      ' The grid columns come from binding to DatTbl, so each table column name indexes a grid
      ' column.
      If Col.ColumnName <> "File" Then PrcGrd.Columns(Col.ColumnName).Visible = False
    Next
    PrcGrd.ResumeLayout()
  End Sub

  Private Sub GridColExpand()
    PrcGrd.SuspendLayout()
    For Each Col As Data.DataColumn In DatTbl.Columns
      PrcGrd.Columns(Col.ColumnName).Visible = True
    Next
    PrcGrd.ResumeLayout()
  End Sub

  Private Sub MainForm_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
    ' The preview toggle is stored so that MainForm_Load can restore it the next time the form
    ' opens.
    SupExtRegistry.RegPutValue("ToolPac", "DwgHistory", "TbrPre", TbrPre.Checked)
    DatTbl.WriteXml(XmlFil)
  End Sub

  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    TbrPre.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", "DwgHistory", "TbrPre", True))
    RngLst.Items.AddRange(New String() {"All", "This Week", "Last Week", "This Month", "Last Month"})
    RngLst.Text = "All"
    DatTbl.TableName = "DwgHistory"
    ' The columns are defined before ReadXml, so loaded values get these types, and Opened can be
    ' compared as a date when filtering.
    DatTbl.Columns.Add("File", GetType(String))
    DatTbl.Columns.Add("Path", GetType(String))
    DatTbl.Columns.Add("Opened", GetType(DateTime))
    DatTbl.Columns.Add("Closed", GetType(DateTime))
    DatTbl.Columns.Add("Total", GetType(String))
    DatTbl.Columns.Add("Computer", GetType(String))
    DatTbl.Columns.Add("Login", GetType(String))
    DatTbl.Columns.Add("GUID", GetType(String))
    ' The schema file is removed, and the XML is read against the columns defined above.
    System.IO.File.Delete(XsdFil)
    If System.IO.File.Exists(XmlFil) Then
      DatTbl.ReadXml(XmlFil)
      For Each MyRow As Data.DataRow In DatTbl.Rows
        ' Older records may lack a GUID element, which leaves DBNull. An empty string is put in
        ' its place.
        If IsDBNull(MyRow.Item("GUID")) Then MyRow.Item("GUID") = ""
      Next
    End If
    PrcGrd.DataSource = DatTbl
    GridColCollapse()
    If PrcGrd.RowCount > 0 Then
      ' Scrolls so the newest rows show. With 50 rows and 20 displayed, row 29 is the first shown.
      ' Math.Max keeps the index at 0 when there are fewer rows than fit.
      PrcGrd.FirstDisplayedScrollingRowIndex = Math.Max(0, PrcGrd.RowCount - PrcGrd.DisplayedRowCount(False) - 1)
      PrcGrd.CurrentCell = PrcGrd("File", PrcGrd.Rows.Count - 1)
      SupGenSystem.DoEvents()
    End If
    DocCol = Application.DocumentManager
    AddHandler DocCol.DocumentToBeDestroyed, AddressOf DocDestroyed
    ' The handlers are attached last, so no session can be written before the table has its
    ' columns and loaded data.
    AddHandler DocCol.DocumentCreated, AddressOf DocCreated
  End Sub

  Private Sub PrcGrd_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.CellDoubleClick
    ' Uses the current cell's row rather than e.RowIndex.
    Dim SlcPat As String = PrcGrd("Path", PrcGrd.CurrentCell.RowIndex).Value
    Dim SlcFil As String = PrcGrd("File", PrcGrd.CurrentCell.RowIndex).Value
    Dim SlcDwg As String = SlcPat + "\" + SlcFil
    ' If the drawing is already open it is brought forward instead of being opened a second time.
    If SupExtEditor.Documents(SupExtEditor.ActEdt()).Contains(SlcDwg) Then
      SupExtEditor.Activate(SupExtEditor.ActEdt(), SlcDwg)
    Else
      If Not SupExtEditor.DwgOpen(SupExtEditor.ActEdt(), SlcDwg, True) Then
        MsgBox("Cannot Open Drawing File", MsgBoxStyle.Exclamation, "ToolPac Drawing History")
      End If
    End If
  End Sub

  Private Sub PrcGrd_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrcGrd.SelectionChanged
    ' Selection events fire often. Re-rendering the preview only on a row change avoids rebuilding
    ' the bitmap for every cell move.
    If (PrcGrd.CurrentCell IsNot Nothing) AndAlso (PrcGrd.CurrentCell.RowIndex <> LstRow) Then
      ShowPreview()
      LstRow = PrcGrd.CurrentCell.RowIndex
    End If
  End Sub

  Private Sub RngApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RngApp.Click
    PrcGrd.SuspendLayout()
    ' The current cell is cleared first because a DataGridView cannot hide the row that holds the
    ' current cell.
    PrcGrd.CurrentCell = Nothing
    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Filtering: ", PrcGrd.RowCount)
    For CrtInd As Integer = 0 To PrcGrd.RowCount - 1
      Dim CrtDat As Date = PrcGrd("Opened", CrtInd).Value
      ' Rows outside the range are hidden, not removed, so choosing a wider range brings them
      ' back.
      If (CrtDat >= BegDat.Value) AndAlso (CrtDat <= EndDat.Value) Then
        PrcGrd.Rows(CrtInd).Visible = True
      Else : PrcGrd.Rows(CrtInd).Visible = False
      End If
      SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
    Next
    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
    PrcGrd.ResumeLayout()
  End Sub

  Private Sub RngLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RngLst.SelectedIndexChanged
    Select Case RngLst.Text
      Case "All"
        ' This fixed early start date combined with the current time covers every recorded
        ' session.
        BegDat.Value = #1/1/2010#
        EndDat.Value = Now
      Case "This Week"
        ' Weekday returns 1 for Sunday through 7 for Saturday. On a Wednesday NowDow is 4, so the
        ' range runs from 3 days back (Sunday) to 3 days ahead (Saturday). The start is at midnight
        ' and the end keeps the current time of day.
        Dim NowDow As Integer = Weekday(Now, FirstDayOfWeek.Sunday)
        BegDat.Value = DateAdd("d", -(NowDow) + 1, Today)
        EndDat.Value = DateAdd("d", (7 - NowDow), Now)
      Case "Last Week"
        Dim NowDow As Integer = Weekday(Now, FirstDayOfWeek.Sunday)
        ' Adding 7 moves the same calculation back one week. On a Wednesday NowDow becomes 11, so
        ' the range runs from the Sunday 10 days back to the Saturday 4 days back.
        NowDow += 7
        BegDat.Value = DateAdd("d", -(NowDow) + 1, Today)
        EndDat.Value = DateAdd("d", (7 - NowDow), Now)
      Case "This Month"
        BegDat.Value = DateSerial(Year(Now), Month(Now), 1)
        ' The first of next month minus one tick gives the last moment of this month.
        EndDat.Value = New DateTime(Now.Year, Now.Month, 1).AddMonths(1).AddTicks(-1)
      Case "Last Month"
        BegDat.Value = New DateTime(Now.Year, Now.Month, 1).AddMonths(-1)
        ' AddMonths(0) keeps the first of this month, and minus one tick gives the last moment of last
        ' month.
        EndDat.Value = New DateTime(Now.Year, Now.Month, 1).AddMonths(0).AddTicks(-1)
    End Select
  End Sub

  Private Sub ShowPreview()
    If PreImg.Visible AndAlso PrcGrd.RowCount > 0 Then
      ' The old image is detached and disposed before the new one is loaded. A missing file
      ' therefore leaves the box empty instead of showing a stale drawing.
      Dim OldImg As System.Drawing.Image = PreImg.Image
      PreImg.Image = Nothing
      If OldImg IsNot Nothing Then OldImg.Dispose()
      Dim SlcPat As String = PrcGrd("Path", PrcGrd.CurrentCell.RowIndex).Value
      Dim SlcFil As String = PrcGrd("File", PrcGrd.CurrentCell.RowIndex).Value
      Dim SlcDwg As String = SlcPat + "\" + SlcFil
      If System.IO.File.Exists(SlcDwg) Then
        Dim NewBmp As System.Drawing.Bitmap = SupExtEditor.DwgBitmap(SlcDwg, 1.0F)
        If NewBmp IsNot Nothing Then
          PreImg.Visible = True
          PreImg.SizeMode = PictureBoxSizeMode.CenterImage
          ' The bitmap from DwgBitmap is copied into a new one, so the original can be disposed
          ' and the PictureBox owns only the copy.
          Dim DspBmp As New System.Drawing.Bitmap(NewBmp.Width, NewBmp.Height)
          Dim Grx As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(DspBmp)
          Grx.DrawImage(NewBmp, 0, 0)
          Grx.Dispose()
          NewBmp.Dispose()
          PreImg.Image = DspBmp
        End If
      End If
    End If
  End Sub

  Private Sub TbrAud_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrAud.Click
    PrcGrd.SuspendLayout()
    Dim RmvCnt As Integer = 0
    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Auditing: ", PrcGrd.RowCount)
    ' The loop runs backward so that RemoveAt does not shift the indices of rows still to be
    ' checked.
    For MyRow As Integer = PrcGrd.RowCount - 1 To 0 Step -1
      Dim SlcPat As String = PrcGrd("Path", MyRow).Value
      Dim SlcFil As String = PrcGrd("File", MyRow).Value
      If System.IO.File.Exists(SlcPat + "\" + SlcFil) = False Then
        ' On the bound grid this also removes the row from DatTbl, so the record is not written to
        ' XML again.
        PrcGrd.Rows.RemoveAt(MyRow)
        RmvCnt += 1
      End If
      SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
    Next
    PrcGrd.ResumeLayout()
    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Audit Removed (" + RmvCnt.ToString + ") Records.", True)
  End Sub

  Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
    ' All columns are made visible so the copy includes every column, not just File, and the grid
    ' is collapsed again afterwards.
    GridColExpand()
    SupExtDataGrid.Copy(PrcGrd)
    GridColCollapse()
  End Sub

  Private Sub TbrDet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrDet.Click
    ' Double-clicking a row or clicking this button with nothing selected does nothing.
    If PrcGrd.CurrentCell Is Nothing Then Exit Sub
    Dim DrwPth As String = PrcGrd("Path", PrcGrd.CurrentCell.RowIndex).Value
    Dim DrwNam As String = PrcGrd("File", PrcGrd.CurrentCell.RowIndex).Value
    If System.IO.File.Exists(DrwPth + "\" + DrwNam) Then
      Dim DwgDet As New AcdDwgDetails
      DwgDet.SetDrawing(DrwPth + "\" + DrwNam)
      DwgDet.ShowDialog()
    End If
  End Sub

  Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
    GridColExpand()
    SupExtDataGrid.SendToExcel(PrcGrd, False)
    GridColCollapse()
  End Sub

  Private Sub TbrHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrHlp.Click
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
  End Sub

  Private Sub TbrPre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPre.Click
    If TbrPre.Checked Then
      ' A height of 0 frees the preview's space for the grid. The checked state is saved when the
      ' form closes.
      PreImg.Height = 140
      PreImg.Visible = True
      ShowPreview()
    Else
      PreImg.Height = 0
      PreImg.Visible = False
    End If
  End Sub

  Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
    GridColExpand()
    SupExtDataGrid.SendToBrowser(PrcGrd)
    GridColCollapse()
  End Sub

  Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
    GridColExpand()
    SupExtDataGrid.SendToWord(PrcGrd, False)
    GridColCollapse()
  End Sub

End Class
