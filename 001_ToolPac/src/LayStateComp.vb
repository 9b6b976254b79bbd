' Compares the active drawing's saved layer states side by side as an HTML table. On load, the
' form restores its display and column settings from the registry. It then restores each layer
' state in turn and records every layer's properties into DatTbl, one row per layer per state,
' inside a transaction that is aborted rather than committed. ReportGenerate reads DatTbl through
' the sorted DatVue, keeps only states ticked in StaGrd and columns ticked by the check boxes,
' writes the HTML to TmpHtm and loads it into WebWin. Once IsInit is cleared, option and grid
' changes rebuild the report; toolbar buttons copy, export, print or save it, and closing stores
' the settings and deletes the temp file.
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices

Public Class LayStateComp

    'Uses DatTbl to store and organize data

    'Class level declarations
    Dim IsInit As Boolean = True
    ''' <summary>
    ''' Sorted view over DatTbl, assigned near the end of load; ReportGenerate reads every row
    ''' through it, so it must be set before any report is built.
    ''' </summary>
    Dim DatVue As DataView = Nothing
    ''' <summary>
    ''' Holds one row per layer per layer state, so a drawing with 3 states and 20 layers gives 60
    ''' rows; it is rebuilt on each load.
    ''' </summary>
    Dim DatTbl As New DataTable
    ''' <summary>
    ''' A single fixed file in the temp folder; every report overwrites it, Save copies it, and
    ''' closing the form deletes it.
    ''' </summary>
    Dim TmpHtm As String = IO.Path.GetTempPath & "tempfile.htm"

    ''' <summary>
    ''' Registry section for this form's column check boxes, and the key passed to the help viewer.
    ''' </summary>
    Dim ObjKey As String = "LayStaCmp"

    'Caused the form to close
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'Save values to the registry

        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmBrd", HtmBrd.Checked)
        ' Display settings go under the AppGenSet section, while the column toggles below are
        ' stored under ObjKey.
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

        ' IO.File.Delete does not throw when the file is absent, so closing before any report was
        ' written is harmless.
        IO.File.Delete(TmpHtm)

    End Sub

    ''' <summary>
    ''' The steps run in order: the font list is filled, saved settings are restored, the table
    ''' columns are defined, state data is collected, and then the first report is built.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Setting Checked and Text below raises the CheckedChanged and SelectedIndexChanged
        ' handlers; while IsInit is True they skip ReportGenerate, which would otherwise run
        ' before DatVue exists.
        IsInit = True

        ' The font list is filled before HtmFnt.Text is restored, so a saved font name can match
        ' an item.
        For Each FonFat As FontFamily In FontFamily.Families
            HtmFnt.Items.Add(FonFat.Name)
        Next

        'Process the ComboBoxes
        HtmBrd.Checked = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmBrd", False)
        ' Defaults apply when nothing is stored yet. Only the first character of the size text is
        ' used later, so "2 (10 pt)" becomes HTML font size 2.
        HtmFnt.Text = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmFnt", "Arial")
        HtmPad.Text = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmPad", "2")
        HtmSiz.Text = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmSiz", "2 (10 pt)")

        ' With no saved values, Trans, PlotStyle and Viewport start unticked and the other seven
        ' columns start ticked.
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

        'Add column definitions to the table
        DatTbl = New DataTable

        'Add columns to DataTable
        DatTbl.Columns.Add("StaNam", Type.GetType("System.String"))
        ' StaNam and LayNam together identify a row; the view sorts on both.
        DatTbl.Columns.Add("LayNam", Type.GetType("System.String"))

        DatTbl.Columns.Add("LayOff", Type.GetType("System.Boolean"))
        DatTbl.Columns.Add("LayFrz", Type.GetType("System.Boolean"))
        DatTbl.Columns.Add("LayLok", Type.GetType("System.Boolean"))

        DatTbl.Columns.Add("LayCol", Type.GetType("System.String"))
        DatTbl.Columns.Add("LayLtp", Type.GetType("System.String"))
        DatTbl.Columns.Add("LayLwt", Type.GetType("System.String"))

        ' Holds a transparency percentage from 0 to 100, computed below.
        DatTbl.Columns.Add("LayTrn", Type.GetType("System.Int16"))

        DatTbl.Columns.Add("LayPst", Type.GetType("System.String"))
        DatTbl.Columns.Add("LayPlt", Type.GetType("System.Boolean"))
        DatTbl.Columns.Add("LayNvf", Type.GetType("System.Boolean"))

        'Put the current state into the table
        Dim ActDrw As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        ' All data comes from the drawing that is active when the form loads; later reports reuse
        ' DatTbl and do not reread the drawing.
        Dim ActDtb As Database = ActDrw.Database
        ' The transaction is aborted at the end rather than committed.
        Dim ActTrn As Transaction = ActDtb.TransactionManager.StartTransaction

        Using ActTrn

            Dim LayStaMgr As LayerStateManager = ActDtb.LayerStateManager

            Using LayStaMgr

                Dim LinTbl As LinetypeTable

                Using LaySta As DBDictionary = ActTrn.GetObject(ActDtb.LayerStateManager.LayerStatesDictionaryId(True), OpenMode.ForRead)

                    ' With no layer states, the grid and DatTbl stay empty and the report shows
                    ' only its title and header row.
                    If LaySta.Count > 0 Then

                        'Enumerate the Layer States
                        Dim LaySdx As DBDictionaryEntry
                        Dim StaNam As String
                        Dim StaDes As String

                        LinTbl = ActDtb.LinetypeTableId.GetObject(OpenMode.ForRead)

                        Using LinTbl

                            For Each LaySdx In LaySta

                                StaNam = LaySdx.Key.ToString
                                StaDes = LayStaMgr.GetLayerStateDescription(StaNam)

                                ' Every state is added already ticked, with the tick, name and
                                ' description in the grid's first three columns.
                                StaGrd.Rows.Add(True, StaNam, StaDes)

                                'Restore the state
                                LayStaMgr.RestoreLayerState(StaNam, ObjectId.Null, 0,
                                    LayerStateMasks.On Or LayerStateMasks.Frozen Or LayerStateMasks.Locked Or
                                    LayerStateMasks.Plot Or LayerStateMasks.NewViewport Or LayerStateMasks.Color Or
                                    LayerStateMasks.LineType Or LayerStateMasks.LineWeight Or LayerStateMasks.PlotStyle Or
                                    LayerStateMasks.CurrentViewport Or LayerStateMasks.Transparency)

                                'Build a DataTable containing the current state
                                Dim LayTbl As LayerTable = ActDtb.LayerTableId.GetObject(OpenMode.ForRead)

                                ' The layer table is read after RestoreLayerState has applied the
                                ' state, so each row records the properties that state set on
                                ' every layer.
                                Using LayTbl

                                    'Enumerate the Layers
                                    Dim LayIdx As ObjectId
                                    Dim LayRec As LayerTableRecord
                                    Dim LypRec As LinetypeTableRecord
                                    Dim LayTrn As Short

                                    For Each LayIdx In LayTbl

                                        LayRec = ActTrn.GetObject(LayIdx, OpenMode.ForRead)
                                        ' The linetype record is opened only to get its name for
                                        ' the LayLtp column.
                                        LypRec = ActTrn.GetObject(LayRec.LinetypeObjectId, OpenMode.ForRead)

                                        ' Reset for every layer, so a layer without alpha
                                        ' transparency shows 0 rather than the previous layer's
                                        ' value.
                                        LayTrn = 0
                                        ' Converts alpha (255 means opaque) to a percentage. For
                                        ' example, alpha 204 gives 100 - 0.8 * 100 = 20, alpha 255
                                        ' gives 0 and alpha 0 gives 100.
                                        If LayRec.Transparency.IsByAlpha Then LayTrn = 100 - (LayRec.Transparency.Alpha / 255) * 100

                                        ' Lineweight is stored as display text from
                                        ' SupGenWeights.WeightToString, and colour as its display
                                        ' name, so the report prints both without further
                                        ' formatting.
                                        DatTbl.Rows.Add(StaNam,
                                                         LayRec.Name,
                                                         LayRec.IsOff,
                                                         LayRec.IsFrozen,
                                                         LayRec.IsLocked,
                                                         LayRec.Color.ColorNameForDisplay,
                                                         LypRec.Name,
                                                         SupGenWeights.WeightToString(LayRec.LineWeight, -1, True),
                                                         LayTrn,
                                                         LayRec.PlotStyleName,
                                                         LayRec.IsPlottable,
                                                         LayRec.ViewportVisibilityDefault)
                                    Next

                                End Using 'LayTbl

                            Next 'Layer State

                        End Using 'Lintbl

                        ' This sort orders only the grid list; report row order comes from
                        ' DatVue.Sort.
                        StaGrd.Sort(StaGrd.Columns.Item("StaNam"), System.ComponentModel.ListSortDirection.Ascending)

                    End If

                End Using 'LaySta

            End Using 'LayStaMgr

            ' Ends the transaction without committing it.
            ActTrn.Abort()

        End Using 'ActTrn

        DatVue = DatTbl.DefaultView

        ' Sorting by layer and then state puts all states of one layer on adjacent rows; the
        ' colour banding and blank repeated names in ReportGenerate depend on this.
        DatVue.Sort = "LayNam ASC, StaNam ASC"

        ' The first report is built while IsInit is still True, and only then are event-driven
        ' rebuilds allowed.
        ReportGenerate()

        IsInit = False

    End Sub

    Private Sub RepGen_Click(sender As Object, e As EventArgs) Handles RepGen.Click

        ReportGenerate()

    End Sub

    ''' <summary>
    ''' Rebuilds the whole HTML page from DatVue on every call; it is called on load, on the refresh
    ''' button, on any option change and on grid ticks.
    ''' </summary>
    Private Sub ReportGenerate()

        ' Maps each state name to its grid tick. Load gives every state in DatTbl a grid row, so
        ' the lookups in the row loop always find a key.
        Dim TogDic As New Dictionary(Of String, Boolean)
        For Evl As Integer = 0 To StaGrd.RowCount - 1
            TogDic.Add(StaGrd.Item("StaNam", Evl).Value, StaGrd.Item("StaTog", Evl).Value)
        Next

        ' Takes the first character of the size text, so HtmSiz must not be empty.
        Dim MrkLay As String = "<font face='" & HtmFnt.Text & "' size='" & HtmSiz.Text.Substring(0, 1) & "'>"
        Dim EndLay As String = "</font>"

        Dim MrkTh1 As String = "<th bgcolor='#C0C0C0'>" & MrkLay & "&nbsp;"
        Dim EndTh1 As String = "&nbsp;" & EndLay & "</th>"

        Dim FirBmp As String = "<td align='center'>&nbsp;<img border='0' src='data:image/png;base64,"
        Dim LasBmp As String = "'&nbsp;</td>"

        ' Mark01 and Mark02 are centred cells for the Y/N flag columns, and FirCll and MkeCll are
        ' left-aligned cells for text. The 02/Mke versions add a light grey background for
        ' alternate layer bands.
        Dim Mark01 As String = "<td align='center'>" & MrkLay
        Dim Mark02 As String = "<td bgcolor='#F0F0F0' align='center'>" & MrkLay
        Dim FirCll As String = "<td>" & MrkLay
        Dim MkeCll As String = "<td bgcolor='#F0F0F0'>" & MrkLay
        Dim LasCll As String = "&nbsp;" & EndLay & "</td>"

        'Generate the report
        Dim SbLins As New System.Text.StringBuilder(100000)

        'Intiate the html document
        SbLins.Append("<html><body>")

        SbLins.Append("<div align='center'>")

        SbLins.Append(MrkLay & "<b>Layer State Comparison</b>" & EndLay & "<br>")
        SbLins.Append(MrkLay & "<b>" & System.Net.WebUtility.HtmlEncode(SupExtEditor.FullName(SupExtEditor.ActEdt)) & "</b>" & EndLay & "<br>")
        SbLins.Append(MrkLay & Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & EndLay & "<br>")

        ' The table border comes from Math.Abs(CInt(HtmBrd.Checked)). VB converts True to -1, so a
        ' ticked box gives a border of 1 and an unticked one gives 0.
        SbLins.Append("<p>")

        'Initiate the table
        SbLins.Append("<table style='border-collapse: collapse' border='" & Math.Abs(CInt(HtmBrd.Checked)) & "' bordercolor='#000000' cellpadding='" & HtmPad.Text & "'>")

        'Insert the table headers
        SbLins.Append("<tr>")

        ' Name and State are always shown. The optional headers must stay in the same order as the
        ' data cells appended in the row loop below, or columns will misalign.
        SbLins.Append(MrkTh1 & "Name" & EndTh1)
        SbLins.Append(MrkTh1 & "State" & EndTh1)

        'Insert the table heading for checked check boxes

        If ChkOff.Checked Then SbLins.Append(MrkTh1 & "Off" & EndTh1)
        If ChkFrz.Checked Then SbLins.Append(MrkTh1 & "Freeze" & EndTh1)
        If ChkLok.Checked Then SbLins.Append(MrkTh1 & "Lock" & EndTh1)

        If ChkCol.Checked Then SbLins.Append(MrkTh1 & "Color" & EndTh1)
        If ChkLtp.Checked Then SbLins.Append(MrkTh1 & "Linetype" & EndTh1)
        If ChkLwt.Checked Then SbLins.Append(MrkTh1 & "Lineweight" & EndTh1)
        If ChkTrn.Checked Then SbLins.Append(MrkTh1 & "Trans" & EndTh1)

        If ChkPlt.Checked Then SbLins.Append(MrkTh1 & "Plot" & EndTh1)
        If ChkPst.Checked Then SbLins.Append(MrkTh1 & "PlotStyle" & EndTh1)
        If ChkNvf.Checked Then SbLins.Append(MrkTh1 & "Viewport" & EndTh1)

        SbLins.Append("</tr>")

        ' LayAct holds the layer of the last shown row. ClrSwt starts True, so the first layer
        ' flips it to False and gets the plain Mark01/FirCll cells, the next layer gets grey, and
        ' so on.
        Dim LayAct As String = ""

        Dim ClrSwt As Boolean = True

        For DxsRow As Integer = 0 To DatVue.Count - 1

            ' Rows of states unticked in the grid are skipped entirely.
            If TogDic(DatVue.Item(DxsRow).Item("StaNam")) Then

                SbLins.Append("<tr>")

                Dim Layer As String = DatVue.Item(DxsRow).Item("LayNam")

                ' The band flips only when the layer changes, so all shown states of one layer
                ' share one background.
                If Not Layer = LayAct Then ClrSwt = Not ClrSwt
                Dim BasCll As String = IIf(Not ClrSwt, Mark01, Mark02)
                Dim BasClr As String = IIf(Not ClrSwt, FirCll, MkeCll)

                ' Without borders, a repeated layer name is blanked, so each name appears only on
                ' its layer's first shown row; with borders, every row repeats it.
                If HtmBrd.Checked = False AndAlso Layer = LayAct Then
                    SbLins.Append(BasClr & "&nbsp;" & LasCll)
                Else
                    SbLins.Append(BasClr & System.Net.WebUtility.HtmlEncode(DatVue.Item(DxsRow).Item("LayNam").ToString) & LasCll)
                End If

                SbLins.Append(BasClr & System.Net.WebUtility.HtmlEncode(DatVue.Item(DxsRow).Item("StaNam").ToString) & LasCll)

                If ChkOff.Checked Then
                    ' On/off-style flags print "Y" when set and are left blank otherwise.
                    SbLins.Append(BasCll & IIf(DatVue.Item(DxsRow).Item("LayOff") = True, "Y", "") & LasCll)
                End If

                If ChkFrz.Checked Then
                    SbLins.Append(BasCll & IIf(DatVue.Item(DxsRow).Item("LayFrz") = True, "Y", "") & LasCll)
                End If

                If ChkLok.Checked Then
                    SbLins.Append(BasCll & IIf(DatVue.Item(DxsRow).Item("LayLok") = True, "Y", "") & LasCll)
                End If

                If ChkCol.Checked Then
                    SbLins.Append(BasClr & "&nbsp;" & System.Net.WebUtility.HtmlEncode(DatVue.Item(DxsRow).Item("LayCol").ToString) & "&nbsp;" & LasCll)
                End If

                If ChkLtp.Checked Then
                    SbLins.Append(BasClr & "&nbsp;" & System.Net.WebUtility.HtmlEncode(DatVue.Item(DxsRow).Item("LayLtp").ToString) & "&nbsp;" & LasCll)
                End If

                If ChkLwt.Checked Then
                    SbLins.Append(BasClr & "&nbsp;" & System.Net.WebUtility.HtmlEncode(DatVue.Item(DxsRow).Item("LayLwt").ToString) & "&nbsp;" & LasCll)
                End If

                If ChkTrn.Checked Then
                    ' Transparency is numeric and is inserted without HTML encoding.
                    SbLins.Append(BasClr & "&nbsp;" & DatVue.Item(DxsRow).Item("LayTrn") & "&nbsp;" & LasCll)
                End If

                If ChkPlt.Checked Then
                    ' The Plot column is inverted: blank when the layer plots and "N" when it does
                    ' not.
                    SbLins.Append(BasCll & IIf(DatVue.Item(DxsRow).Item("LayPlt") = True, "", "N") & LasCll)
                End If

                If ChkPst.Checked Then
                    SbLins.Append(BasClr & "&nbsp;" & System.Net.WebUtility.HtmlEncode(DatVue.Item(DxsRow).Item("LayPst").ToString) & "&nbsp;" & LasCll)
                End If

                If ChkNvf.Checked Then
                    SbLins.Append(BasCll & IIf(DatVue.Item(DxsRow).Item("LayNvf") = True, "Y", "") & LasCll)
                End If

                SbLins.Append("</tr>")

            End If

            ' Updated only for rows of ticked states, so the next shown row is always compared
            ' with the layer of the shown row just above it.
            If TogDic(DatVue.Item(DxsRow).Item("StaNam")) Then LayAct = DatVue.Item(DxsRow).Item("LayNam")

        Next

        SbLins.Append("</table>")
        SbLins.Append("</div>")

        SbLins.Append("</body></html>")

        'Write to temp file
        Using WrtHtmFil As New IO.StreamWriter(TmpHtm, False, System.Text.Encoding.Default)
            WrtHtmFil.Write(SbLins.ToString)
            WrtHtmFil.Close()
        End Using

        ' The loop polls WebWin.IsBusy and calls SupGenSystem.DoEvents on each pass, so the method
        ' returns only after navigation to the new file has finished.
        WebWin.SuspendLayout()

        WebWin.Navigate(TmpHtm)

        While WebWin.IsBusy
            SupGenSystem.DoEvents()
        End While

        WebWin.ResumeLayout()
        SupGenSystem.DoEvents()

    End Sub

    ''' <summary>
    ''' Any column, border, font, padding or size change rebuilds the report, but only after load
    ''' has cleared IsInit.
    ''' </summary>
    Private Sub RepGen_Event(ByVal sender As Object, ByVal e As EventArgs) _
        Handles ChkCol.CheckedChanged, ChkFrz.CheckedChanged, ChkLok.CheckedChanged,
                    ChkLtp.CheckedChanged, ChkLwt.CheckedChanged, ChkNvf.CheckedChanged,
                    ChkOff.CheckedChanged, ChkPlt.CheckedChanged, ChkPst.CheckedChanged,
                    ChkTrn.CheckedChanged, HtmBrd.CheckedChanged, HtmFnt.SelectedIndexChanged,
                    HtmPad.SelectedIndexChanged, HtmSiz.SelectedIndexChanged

        If IsInit = False Then ReportGenerate()

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' The help topic is keyed by ObjKey.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub StaGrd_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles StaGrd.CellContentClick
        ' Reading the tick in ReportGenerate relies on the edit already being committed by the
        ' dirty-state handler below.
        If Not IsInit Then ReportGenerate()
    End Sub

    Private Sub StaGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles StaGrd.CurrentCellDirtyStateChanged
        ' A checkbox cell's new value stays uncommitted while the cell is being edited; committing
        ' at once lets the click handler's report see the tick just made.
        If StaGrd.IsCurrentCellDirty Then
            StaGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        ' The copy, Excel and Word actions all work from the page currently loaded in WebWin, not
        ' from DatTbl.
        SupExtWebBrowser.SendToClipboard(WebWin)
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtWebBrowser.SendToExcel(WebWin)
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click

        Using SavFleDlg As SaveFileDialog = New SaveFileDialog

            SavFleDlg.Filter = "Hypertext Markup File (*.htm)|*.htm"
            SavFleDlg.Title = "Create File"

            'Overwrite or append
            If SavFleDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' IO.File.Copy without an overwrite flag throws when the target exists, so any
                ' existing file is deleted first.
                IO.File.Delete(SavFleDlg.FileName)
                IO.File.Copy(TmpHtm, SavFleDlg.FileName)
            End If

        End Using

    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        ' Opens the browser control's own print dialog for the loaded report.
        WebWin.ShowPrintDialog()
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtWebBrowser.SendToWord(WebWin)
    End Sub

End Class
