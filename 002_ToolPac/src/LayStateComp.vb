' Builds an HTML table that compares each layer's properties across the drawing's saved layer
' states and shows it in an embedded browser. On load, the form restores each saved state in turn
' and reads every layer record into a DataTable, one row per state and layer. It also fills a grid
' with the state names, each with a checkbox. ReportGenerate walks a view of that table sorted by
' layer and then by state, keeps only rows whose state is ticked and emits only the columns whose
' checkboxes are set. It then writes the page to a temp file and points the browser at it, and the
' toolbar buttons copy, export, print or save that page.
Imports Teigha.DatabaseServices
Imports IntelliCAD.ApplicationServices

Public Class LayStateComp
    ''' <summary>
    ''' Stays True until Load has finished, so the change handlers do not rebuild the report while
    ''' Load restores control values or before DatVue exists.
    ''' </summary>
    Dim IsInit As Boolean = True
    ''' <summary>
    ''' Sorted view of DatTbl that ReportGenerate reads; it stays Nothing until Load assigns it.
    ''' </summary>
    Dim DatVue As DataView = Nothing
    ''' <summary>
    ''' Holds one row per pair of saved state and layer, filled once in Load.
    ''' </summary>
    Dim DatTbl As New DataTable
    ''' <summary>
    ''' The single page file that every ReportGenerate overwrites, that Save copies and that closing
    ''' the form deletes.
    ''' </summary>
    Dim TmpHtm As String = IO.Path.GetTempPath & "tempfile.htm"
    ''' <summary>
    ''' Registry section for this form's column toggles, and the topic key passed to the help call.
    ''' </summary>
    Dim ObjKey As String = "LayStaCmp"
    ''' <summary>
    ''' Stores the current choices so the next Load restores them; the appearance settings go under
    ''' "AppGenSet" and the column toggles under ObjKey.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmBrd", HtmBrd.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmFnt", HtmFnt.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmPad", HtmPad.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmSiz", HtmSiz.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ChkOff", ChkOff.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ChkFrz", ChkFrz.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ChkLok", ChkLok.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ChkCol", ChkCol.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ChkLtp", ChkLtp.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ChkLwt", ChkLwt.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ChkTrn", ChkTrn.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ChkPlt", ChkPlt.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ChkPst", ChkPst.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ChkNvf", ChkNvf.Checked)
        IO.File.Delete(TmpHtm)
    End Sub
    ''' <summary>
    ''' Restores the options, gathers every layer's values under each saved state, then builds the
    ''' first report while IsInit is still True.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        IsInit = True
        For Each tmpFam As System.Drawing.FontFamily In System.Drawing.FontFamily.Families
            HtmFnt.Items.Add(tmpFam.Name)
        Next
        ' When nothing is stored, the defaults are no borders, Arial, padding 2 and size "2 (10
        ' pt)".
        HtmBrd.Checked = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmBrd", False)
        HtmFnt.Text = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmFnt", "Arial")
        HtmPad.Text = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmPad", "2")
        HtmSiz.Text = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmSiz", "2 (10 pt)")

        ' By default the Off, Freeze, Lock, Color, Linetype, Lineweight and Plot columns are
        ' shown, and Transparency, PlotStyle and Viewport are hidden.
        ChkOff.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ChkOff", True)
        ChkFrz.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ChkFrz", True)
        ChkLok.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ChkLok", True)
        ChkCol.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ChkCol", True)
        ChkLtp.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ChkLtp", True)
        ChkLwt.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ChkLwt", True)
        ChkTrn.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ChkTrn", False)
        ChkPlt.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ChkPlt", True)
        ChkPst.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ChkPst", False)
        ChkNvf.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ChkNvf", False)

        ' The column order here must match the argument order of the Rows.Add call below; LayTrn
        ' holds a transparency percentage.
        DatTbl = New DataTable
        DatTbl.Columns.Add("StaNam", GetType(String))
        DatTbl.Columns.Add("LayNam", GetType(String))
        DatTbl.Columns.Add("LayOff", GetType(Boolean))
        DatTbl.Columns.Add("LayFrz", GetType(Boolean))
        DatTbl.Columns.Add("LayLok", GetType(Boolean))
        DatTbl.Columns.Add("LayCol", GetType(String))
        DatTbl.Columns.Add("LayLtp", GetType(String))
        DatTbl.Columns.Add("LayLwt", GetType(String))
        DatTbl.Columns.Add("LayTrn", GetType(Short))
        DatTbl.Columns.Add("LayPst", GetType(String))
        DatTbl.Columns.Add("LayPlt", GetType(Boolean))
        DatTbl.Columns.Add("LayNvf", GetType(Boolean))

        Dim ThisDrawing As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ThisDatabase As Database = ThisDrawing.Database
        Using AcTrans As Transaction = ThisDatabase.TransactionManager.StartTransaction()
            Using LyrMgr As LayerStateManager = ThisDatabase.LayerStateManager
                Using LyrDct As DBDictionary = AcTrans.GetObject(ThisDatabase.LayerStateManager.LayerStatesDictionaryId(True), OpenMode.ForRead)
                    ' With no saved states, no rows are added, and the report shows only its
                    ' heading and column headers.
                    If LyrDct.Count > 0 Then
                        Dim LyrTbl As LayerTable = AcTrans.GetObject(ThisDatabase.LayerTableId, OpenMode.ForRead)
                        Dim LtpTbl As LinetypeTable = AcTrans.GetObject(ThisDatabase.LinetypeTableId, OpenMode.ForRead)
                        For Each LayDct As DBDictionaryEntry In LyrDct
                            Dim LyrDctKey As String = LayDct.Key.ToString
                            Dim LyrDctDsc As String = LyrMgr.GetLayerStateDescription(LyrDctKey)
                            ' Each state gets a grid row that starts ticked, with its name and
                            ' description; both this grid and DatTbl are filled in the same loop,
                            ' so every StaNam in the table has a grid row.
                            StaGrd.Rows.Add(True, LyrDctKey, LyrDctDsc)
                            ' This applies the state to the layers so the records read below carry
                            ' that state's values. Transparency is in this mask.
                            LyrMgr.RestoreLayerState(LyrDctKey, ObjectId.Null, 0, LayerStateMasks.On Or LayerStateMasks.Frozen Or LayerStateMasks.Locked Or LayerStateMasks.Plot Or LayerStateMasks.NewViewport Or LayerStateMasks.Color Or LayerStateMasks.LineType Or LayerStateMasks.LineWeight Or LayerStateMasks.PlotStyle Or LayerStateMasks.CurrentViewport Or LayerStateMasks.Transparency)
                            LyrTbl = AcTrans.GetObject(ThisDatabase.LayerTableId, OpenMode.ForRead)
                            For Each LyrRecID As ObjectId In LyrTbl
                                Dim LyrRcpnt As LayerTableRecord = AcTrans.GetObject(LyrRecID, OpenMode.ForRead)
                                Dim LtpRecnt As LinetypeTableRecord = AcTrans.GetObject(LyrRcpnt.LinetypeObjectId, OpenMode.ForRead)
                                ' Layers whose transparency is not set by alpha report 0.
                                Dim LyrTrns As Short = 0
                                If LyrRcpnt.Transparency.IsByAlpha Then
                                    ' Converts alpha to a percentage, where 255 is opaque: alpha
                                    ' 255 gives 0, alpha 0 gives 100, and alpha 127 gives 100 -
                                    ' 49.8 = 50.2, stored as 50.
                                    LyrTrns = 100 - ((LyrRcpnt.Transparency.Alpha / 255) * 100)
                                End If
                                DatTbl.Rows.Add(LyrDctKey, LyrRcpnt.Name, LyrRcpnt.IsOff, LyrRcpnt.IsFrozen, LyrRcpnt.IsLocked,
                                                LyrRcpnt.Color.ColorNameForDisplay, LtpRecnt.Name, SupGenWeights.WeightToString(LyrRcpnt.LineWeight, -1, True),
                                                LyrTrns, LyrRcpnt.PlotStyleName, LyrRcpnt.IsPlottable, LyrRcpnt.ViewportVisibilityDefault)
                            Next
                        Next
                        ' Orders the state list by name; this is separate from the layer-first
                        ' order of DatVue.
                        StaGrd.Sort(StaGrd.Columns("StaNam"), ComponentModel.ListSortDirection.Ascending)
                    End If
                End Using
            End Using
            ' Ends the transaction without committing; objects were only opened for read through
            ' it.
            AcTrans.Abort()
        End Using
        DatVue = DatTbl.DefaultView
        ' Sorting by layer first puts each layer's rows next to each other, which the shading and
        ' name blanking in ReportGenerate depend on.
        DatVue.Sort = "LayNam ASC, StaNam ASC"
        ReportGenerate()
        ' Only from here on do checkbox and combo changes rebuild the report.
        IsInit = False
    End Sub
    Private Sub RepGen_Click(sender As System.Object, e As EventArgs) Handles RepGen.Click
        ReportGenerate()
    End Sub
    ''' <summary>
    ''' Rebuilds the whole page from DatVue and the current options, so any option change is shown
    ''' in full.
    ''' </summary>
    Private Sub ReportGenerate()
        ' Maps each state name to its tick; a DatVue row is looked up by its StaNam, and Add would
        ' fail if two grid rows had the same name.
        Dim StaTag As New Dictionary(Of String, Boolean)
        For StaRow As Integer = 0 To StaGrd.RowCount - 1
            StaTag.Add(StaGrd("StaNam", StaRow).Value, StaGrd("StaTog", StaRow).Value)
        Next
        ' Only the first character of the size text is used, so "2 (10 pt)" gives size='2'.
        Dim HtmFntNam As String = "<font face='" & HtmEnc(HtmFnt.Text) & "' size='" & HtmSiz.Text.Substring(0, 1) & "'>"
        Dim HtmFntEnd As String = "</font>"
        ' Headers are grey; the body cells come in plain and #F0F0F0-shaded forms, centred for
        ' flag columns and left-aligned for text.
        Dim HtmTabHdr As String = "<th bgcolor='#C0C0C0'>" & HtmFntNam & "&nbsp;"
        Dim HtmTabHdx As String = "&nbsp;" & HtmFntEnd & "</th>"
        Dim HtmTabCtr As String = "<td align='center'>" & HtmFntNam
        Dim HtmTabCtg As String = "<td bgcolor='#F0F0F0' align='center'>" & HtmFntNam
        Dim HtmTabLft As String = "<td>" & HtmFntNam
        Dim HtmTabLfg As String = "<td bgcolor='#F0F0F0'>" & HtmFntNam
        Dim HtmTabEnd As String = "&nbsp;" & HtmFntEnd & "</td>"
        Dim HtmStbHtm As New System.Text.StringBuilder(100000)
        HtmStbHtm.Append("<html><body>")
        HtmStbHtm.Append("<div align='center'>")
        HtmStbHtm.Append(HtmFntNam & "<b>Layer State Comparison</b>" & HtmFntEnd & "<br>")
        ' The heading shows a title, the full name that SupExtEditor reports for the active
        ' editor, and the current date and time.
        HtmStbHtm.Append(HtmFntNam & "<b>" & HtmEnc(SupExtEditor.FullName(SupExtEditor.ActEdt)) & "</b>" & HtmFntEnd & "<br>")
        HtmStbHtm.Append(HtmFntNam & Format(Now(), "Long Date") & "  " & Format(Now(), "Long Time") & HtmFntEnd & "<br>")
        HtmStbHtm.Append("<p>")
        ' CInt(True) is -1 in VB, so the border is 1 when the box is checked and 0 otherwise.
        HtmStbHtm.Append("<table style='border-collapse: collapse' border='" & Math.Abs(CInt(HtmBrd.Checked)) & "' bordercolor='#000000' cellpadding='" & HtmPad.Text & "'>")
        HtmStbHtm.Append("<tr>")
        HtmStbHtm.Append(HtmTabHdr & "Name" & HtmTabHdx)
        HtmStbHtm.Append(HtmTabHdr & "State" & HtmTabHdx)
        ' The header cells must follow the same order and conditions as the body cells appended
        ' for each row below.
        If ChkOff.Checked Then HtmStbHtm.Append(HtmTabHdr & "Off" & HtmTabHdx)
        If ChkFrz.Checked Then HtmStbHtm.Append(HtmTabHdr & "Freeze" & HtmTabHdx)
        If ChkLok.Checked Then HtmStbHtm.Append(HtmTabHdr & "Lock" & HtmTabHdx)
        If ChkCol.Checked Then HtmStbHtm.Append(HtmTabHdr & "Color" & HtmTabHdx)
        If ChkLtp.Checked Then HtmStbHtm.Append(HtmTabHdr & "Linetype" & HtmTabHdx)
        If ChkLwt.Checked Then HtmStbHtm.Append(HtmTabHdr & "Lineweight" & HtmTabHdx)
        If ChkTrn.Checked Then HtmStbHtm.Append(HtmTabHdr & "Trans" & HtmTabHdx)
        If ChkPlt.Checked Then HtmStbHtm.Append(HtmTabHdr & "Plot" & HtmTabHdx)
        If ChkPst.Checked Then HtmStbHtm.Append(HtmTabHdr & "PlotStyle" & HtmTabHdx)
        If ChkNvf.Checked Then HtmStbHtm.Append(HtmTabHdr & "Viewport" & HtmTabHdx)
        HtmStbHtm.Append("</tr>")
        ' PrvNam holds the layer of the last row shown; LgeNam flips once per new layer to shade
        ' alternate layer groups.
        Dim PrvNam As String = ""
        Dim LgeNam As Boolean = True
        For LayRow As Integer = 0 To DatVue.Count - 1
            If StaTag(DatVue.Item(LayRow).Item("StaNam")) Then
                HtmStbHtm.Append("<tr>")
                Dim CurNam As String = DatVue.Item(LayRow).Item("LayNam")
                ' LgeNam starts True, so the first layer flips it to False and gets plain cells,
                ' the next layer gets shaded cells, and so on.
                If Not CurNam = PrvNam Then
                    LgeNam = Not LgeNam
                End If
                Dim HtmTabCts As String = CStr(IIf(LgeNam = False, HtmTabCtr, HtmTabCtg))
                Dim HtmTabLfs As String = CStr(IIf(LgeNam = False, HtmTabLft, HtmTabLfg))

                ' Without borders, repeated layer names are left blank so each name appears once
                ' per group; with borders, every row repeats it.
                If Not HtmBrd.Checked AndAlso CurNam = PrvNam Then
                    HtmStbHtm.Append(HtmTabLfs & "&nbsp;" & HtmTabEnd)
                Else
                    HtmStbHtm.Append(HtmTabLfs & HtmEnc(DatVue.Item(LayRow).Item("LayNam")) & HtmTabEnd)
                End If
                HtmStbHtm.Append(HtmTabLfs & HtmEnc(DatVue.Item(LayRow).Item("StaNam")) & HtmTabEnd)
                If ChkOff.Checked Then HtmStbHtm.Append(HtmTabCts & IIf(DatVue.Item(LayRow).Item("LayOff") = True, "Y", "") & HtmTabEnd)
                If ChkFrz.Checked Then HtmStbHtm.Append(HtmTabCts & IIf(DatVue.Item(LayRow).Item("LayFrz") = True, "Y", "") & HtmTabEnd)
                If ChkLok.Checked Then HtmStbHtm.Append(HtmTabCts & IIf(DatVue.Item(LayRow).Item("LayLok") = True, "Y", "") & HtmTabEnd)
                If ChkCol.Checked Then HtmStbHtm.Append(HtmTabLfs & "&nbsp;" & HtmEnc(DatVue.Item(LayRow).Item("LayCol")) & "&nbsp;" & HtmTabEnd)
                If ChkLtp.Checked Then HtmStbHtm.Append(HtmTabLfs & "&nbsp;" & HtmEnc(DatVue.Item(LayRow).Item("LayLtp")) & "&nbsp;" & HtmTabEnd)
                If ChkLwt.Checked Then HtmStbHtm.Append(HtmTabLfs & "&nbsp;" & HtmEnc(DatVue.Item(LayRow).Item("LayLwt")) & "&nbsp;" & HtmTabEnd)
                ' The transparency is a number, so it is written without HTML encoding.
                If ChkTrn.Checked Then HtmStbHtm.Append(HtmTabLfs & "&nbsp;" & DatVue.Item(LayRow).Item("LayTrn") & "&nbsp;" & HtmTabEnd)
                ' Plot works the other way round from the other flag columns: it shows "N" only
                ' for layers that do not plot.
                If ChkPlt.Checked Then HtmStbHtm.Append(HtmTabCts & IIf(DatVue.Item(LayRow).Item("LayPlt") = True, "", "N") & HtmTabEnd)
                If ChkPst.Checked Then HtmStbHtm.Append(HtmTabLfs & "&nbsp;" & HtmEnc(DatVue.Item(LayRow).Item("LayPst")) & "&nbsp;" & HtmTabEnd)
                If ChkNvf.Checked Then HtmStbHtm.Append(HtmTabCts & IIf(DatVue.Item(LayRow).Item("LayNvf") = True, "Y", "") & HtmTabEnd)
                HtmStbHtm.Append("</tr>")
                ' PrvNam follows only the rows shown, so a hidden row neither blanks the name nor
                ' holds back the shading of the next layer.
                PrvNam = DatVue.Item(LayRow).Item("LayNam")
            End If
        Next
        HtmStbHtm.Append("</table>")
        HtmStbHtm.Append("</div>")
        HtmStbHtm.Append("</body></html>")
        ' Overwrites the previous page (append is False) using the platform's default encoding.
        Using TmpHtn As New System.IO.StreamWriter(TmpHtm, False, System.Text.Encoding.Default)
            TmpHtn.Write(HtmStbHtm.ToString)
            TmpHtn.Close()
        End Using
        WebWin.SuspendLayout()
        WebWin.Navigate(TmpHtm)
        ' Pumps messages until the browser has finished loading, so the copy, export and print
        ' buttons act on the finished page.
        While WebWin.IsBusy
            ' Wait until page is fully loaded
            SupGenSystem.DoEvents()
        End While
        WebWin.ResumeLayout()
        SupGenSystem.DoEvents()
    End Sub
    ''' <summary>
    ''' Convert.ToString turns Nothing or DBNull into an empty string before encoding, so missing
    ''' values show as empty cells.
    ''' </summary>
    Private Function HtmEnc(Value As Object) As String
        Return System.Net.WebUtility.HtmlEncode(Convert.ToString(Value))
    End Function
    ''' <summary>
    ''' Every option change rebuilds the report once Load has completed.
    ''' </summary>
    Private Sub RepGen_Event(sender As Object, e As EventArgs) Handles ChkCol.CheckedChanged, ChkLok.CheckedChanged, ChkFrz.CheckedChanged,
            ChkOff.CheckedChanged, ChkLwt.CheckedChanged, ChkLtp.CheckedChanged, ChkNvf.CheckedChanged,
            ChkPst.CheckedChanged, ChkPlt.CheckedChanged, ChkTrn.CheckedChanged, HtmFnt.SelectedIndexChanged,
            HtmSiz.SelectedIndexChanged, HtmPad.SelectedIndexChanged, HtmBrd.CheckedChanged
        If Not IsInit Then ReportGenerate()
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub
    ''' <summary>
    ''' Ticking or unticking a state in the grid rebuilds the report with that state's rows shown or
    ''' hidden.
    ''' </summary>
    Private Sub StaGrd_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles StaGrd.CellContentClick
        If Not IsInit Then ReportGenerate()
    End Sub
    ''' <summary>
    ''' Commits the checkbox edit at once, so the StaTog value that ReportGenerate reads reflects
    ''' the click instead of waiting for the cell to lose focus.
    ''' </summary>
    Private Sub StaGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles StaGrd.CurrentCellDirtyStateChanged
        If StaGrd.IsCurrentCellDirty Then StaGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub
    Private Sub TbrCpy_Click(sender As System.Object, e As EventArgs) Handles TbrCpy.Click
        SupExtWebBrowser.SendToClipboard(WebWin)
    End Sub
    Private Sub TbrExl_Click(sender As System.Object, e As EventArgs) Handles TbrExl.Click
        SupExtWebBrowser.SendToExcel(WebWin)
    End Sub
    ''' <summary>
    ''' Saves by copying the temp page that was last rendered, so the file matches what the browser
    ''' shows.
    ''' </summary>
    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        Using SUF As SaveFileDialog = New SaveFileDialog
            SUF.Filter = "Hypertext Markup File (*.htm)|*.htm"
            SUF.Title = "Create File"
            If SUF.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' File.Copy without the overwrite flag fails if the target exists, so the target
                ' is deleted first; File.Delete does nothing when the file is absent.
                IO.File.Delete(SUF.FileName)
                IO.File.Copy(TmpHtm, SUF.FileName)
            End If
        End Using
    End Sub
    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        WebWin.ShowPrintDialog()
    End Sub
    Private Sub TbrWrd_Click(sender As System.Object, e As EventArgs) Handles TbrWrd.Click
        SupExtWebBrowser.SendToWord(WebWin)
    End Sub
End Class
