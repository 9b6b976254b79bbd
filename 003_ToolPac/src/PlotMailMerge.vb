' Merges rows of a data table into block attributes in AutoCAD and plots the active layout once
' per row, either to the device or to a file per row. TbrOpn_Click picks a data file and lists its
' tables, and choosing a table loads it into PrcGrd and fills PltFld with its column names.
' MainForm_Load restores settings and collects the names of blocks in the current space that carry
' attributes. Accept_Click then fills each matching insert from each grid row and plots. FilNam is
' shared between the file picker and the table loader, and settings are saved under ObjKey when
' the form closes.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.PlottingServices

Public Class PlotMailMerge
    ''' <summary>
    ''' Set by TbrOpn_Click and read by TblLst_SelectedIndexChanged, so a table can only load after
    ''' a file has been chosen.
    ''' </summary>
    Private FilNam As String = ""
    ''' <summary>
    ''' Registry subkey for the saved dialog settings, also passed as the help topic key.
    ''' </summary>
    Private ObjKey As String = "GenPltMrg"
    '
    Private Sub Accept_Click(ByVal sender As System.Object,
                             ByVal e As System.EventArgs) Handles Accept.Click
        '
        '   Validations
        If Not PrcGrd.RowCount > 0 Then
            ' The grid is empty until a table with at least one row has been loaded.
            MsgBox("Nothing To Process", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
        '
        '   Declarations
        Dim Edt As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        '
        '   Store System Var.
        Dim OldBakPlt As Integer = Core.Application.GetSystemVariable("BACKGROUNDPLOT")
        '
        '   Deactivate the background plotting
        Core.Application.SetSystemVariable("BACKGROUNDPLOT", 0)
        '
        '   Loop Through Data Process List
        For i As Int32 = 0 To PrcGrd.RowCount - 1 Step 1
            '
            '   PDF File Name
            Dim PDFFilNam As String =
                IIf(PltFil.Checked,
                    PltFol.Text + "\" & PrcGrd.Item(PltFld.Text, i).Value & "." & PltExt.Text, "")
            '
            '   Update Inserts
            Dim CurDwg As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
            ' Each grid row gets its own transaction, which covers both the attribute update and
            ' the plot for that row.
            Using CurTra As Transaction = CurDwg.TransactionManager.StartTransaction
                '
                Dim TV(1) As TypedValue
                ' The filter keeps only INSERT entities whose block name equals the text in
                ' BlkLst, which can be typed, picked from the list or set by InsSel_Click.
                TV(0) = New TypedValue(DxfCode.Start, "INSERT")
                TV(1) = New TypedValue(DxfCode.BlockName, BlkLst.Text)
                Dim SF As New SelectionFilter(TV)
                '
                Dim PSR As PromptSelectionResult = Edt.SelectAll(SF)
                ' If no insert matches, nothing is updated but the layout is still plotted for
                ' this row.
                If PSR.Status = PromptStatus.OK Then
                    '
                    Dim SS As SelectionSet = PSR.Value
                    Dim OBJIDs() As ObjectId = SS.GetObjectIds
                    '
                    For Each OBJID As ObjectId In OBJIDs
                        ' The last argument lets erased objects be opened as well.
                        Dim BLKRef As BlockReference = CType(CurTra.GetObject(OBJID,
                                                              OpenMode.ForWrite, True), BlockReference)
                        ' Inserts without attributes are skipped.
                        If BLKRef.AttributeCollection.Count > 0 Then
                            '
                            Dim ATTRefC As AttributeCollection = BLKRef.AttributeCollection
                            For Each ATTRefID As ObjectId In ATTRefC
                                '
                                Dim ATTRef As AttributeReference =
                                    CType(ATTRefID.GetObject(OpenMode.ForWrite),
                                          AttributeReference)
                                ' A tag is filled only when a grid column has the same name, so
                                ' attributes without a matching column keep their current text.
                                If PrcGrd.Columns.Contains(ATTRef.Tag) Then
                                    ' Convert.ToString turns a DBNull cell into an empty string
                                    ' instead of failing.
                                    ATTRef.TextString = Convert.ToString(PrcGrd.Item(ATTRef.Tag, i).Value)
                                End If
                            Next
                        End If
                    Next
                End If
                '
                '   Plot Active Layout
                Try
                    '
                    Dim LayMgr As LayoutManager = LayoutManager.Current
                    ' The current layout is plotted, whether it is model space or a paper space
                    ' layout.
                    Dim LayIdFinal As ObjectId = LayMgr.GetLayoutId(LayMgr.CurrentLayout)
                    Dim Layout As Layout =
                        CType(CurTra.GetObject(LayIdFinal, OpenMode.ForRead), Layout)
                    '
                    Dim PltSet As New PlotSettings(Layout.ModelType)
                    ' The layout's settings are copied into a separate object so the overrides
                    ' never change the layout itself.
                    PltSet.CopyFrom(Layout)
                    '
                    Dim PltInfo As New PlotInfo()
                    PltInfo.Layout = LayIdFinal
                    PltInfo.OverrideSettings = PltSet
                    '
                    Dim PltEng As PlotEngine = PlotFactory.CreatePublishEngine()
                    '
                    Try
                        PltEng.BeginPlot(Nothing, Nothing)
                        Dim PltInfVal As New PlotInfoValidator()
                        ' With matching enabled, the validator may swap in the closest available
                        ' paper size. Validate throws if the settings cannot be used, and that
                        ' exception is caught below.
                        PltInfVal.MediaMatchingPolicy = MatchingPolicy.MatchEnabled
                        PltInfVal.Validate(PltInfo)
                        ' The plot-to-file flag comes from PltFil. For example, folder C:\Out,
                        ' field value W-1 and extension pdf give C:\Out\W-1.pdf. When the box is
                        ' unchecked the name is empty and output goes to the device.
                        PltEng.BeginDocument(PltInfo, _
                                             Core.Application.DocumentManager.MdiActiveDocument.Database.Filename,
                                             Nothing, 1, PltFil.Checked, PDFFilNam)
                        Dim PltPagInf As New PlotPageInfo()
                        ' Only one page is plotted, so the last-page flag is True.
                        PltEng.BeginPage(PltPagInf, PltInfo, True, Nothing)
                        ' The engine needs this exact begin/end nesting of plot, document, page
                        ' and graphics. Ending out of order makes the engine throw.
                        PltEng.BeginGenerateGraphics(Nothing)
                        PltEng.EndGenerateGraphics(Nothing)
                        PltEng.EndPage(Nothing)
                        PltEng.EndDocument(Nothing)
                        PltEng.EndPlot(Nothing)
                    Catch ex As Exception
                        ' A plot error is reported for this row only, the engine is destroyed and
                        ' the loop goes on with the next row.
                        MessageBox.Show(ex.Message)
                    End Try
                    '
                    PltEng.Destroy()
                    '
                Catch ex As Exception
                    ' Catches failures while reading the layout or creating the engine, again
                    ' without stopping the loop.
                    MessageBox.Show(ex.Message)
                End Try
            End Using
        Next
        '
        '   Restore System Var.
        Core.Application.SetSystemVariable("BACKGROUNDPLOT", OldBakPlt)
        '
        Me.Close()
    End Sub
    '
    Private Sub Cancel_Click(ByVal sender As System.Object,
                             ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    '
    Private Sub FolSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolSel.Click
        '
        '   Select Folder
        Dim FilDlg As New System.Windows.Forms.FolderBrowserDialog()
        FilDlg.Description = "Select Folder"
        FilDlg.ShowNewFolderButton = False
        ' The dialog starts at the saved folder only when that text is usable.
        If SupExtStrings.IsValid(PltFol.Text) Then
            FilDlg.SelectedPath = PltFol.Text
        End If
        Dim FilDlgRes As DialogResult = FilDlg.ShowDialog
        If FilDlgRes = Windows.Forms.DialogResult.OK Then
            PltFol.Text = FilDlg.SelectedPath
        End If
    End Sub
    '
    Private Sub InsSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsSel.Click
        '
        '   Options
        Dim PILOp As New PromptEntityOptions(vbCrLf & "DS> Insert Object:")
        PILOp.SetRejectMessage(vbCrLf & "Select only INSERT objects !!!")
        ' With exact matching, only plain block references can be picked and derived types are
        ' rejected.
        PILOp.AddAllowedClass(GetType(BlockReference), True)
        '
        '   Selection
        Dim PIR As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(PILOp)
        ' A cancelled or invalid pick leaves BlkLst unchanged.
        If PIR.Status <> PromptStatus.OK Then
            Exit Sub
        End If
        '
        '   Check and set
        Dim CurDwg As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using BRTra As Transaction = CurDwg.TransactionManager.StartTransaction
            Dim BlkRef As BlockReference =
                BRTra.GetObject(PIR.ObjectId, OpenMode.ForRead, False)
            Dim BtrBlkRef As BlockTableRecord =
                BRTra.GetObject(BlkRef.BlockTableRecord, OpenMode.ForRead, False)
            ' The block name comes from the block definition, not the reference, so this is the
            ' name the selection filter in Accept_Click matches.
            BlkLst.Text = BtrBlkRef.Name
        End Using
    End Sub
    '
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        '
        '   Save Registry Settings
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PltFil", PltFil.Checked)
        ' These values are read back in MainForm_Load, where each read supplies a default when the
        ' value is absent.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PltFol", PltFol.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PltExt", PltExt.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PauSec", PauSec.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "NumCpy", NumCpy.Text)
    End Sub
    '
    Private Sub MainForm_Load(ByVal sender As System.Object,
                              ByVal e As System.EventArgs) Handles Me.Load
        '
        '   Get Registry Settings
        PltFil.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PltFil", True))
        ' Defaults to the user's temp folder when no folder has been saved.
        PltFol.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PltFol",
                                                      System.IO.Path.GetTempPath))
        PltExt.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PltExt", "pdf"))
        PauSec.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PauSec", "0"))
        NumCpy.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "NumCpy", "1"))
        '
        '   Get Block Names
        Dim CurDwg As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim BtrCurSpc As BlockTableRecord
        Using CurTra As Transaction = CurDwg.TransactionManager.StartTransaction
            ' Only the current space is scanned, so a block that is inserted only in another
            ' layout will not be listed.
            BtrCurSpc = CurTra.GetObject(CurDwg.CurrentSpaceId, OpenMode.ForRead)
            For Each ObjID As ObjectId In BtrCurSpc
                Dim Ent As Entity = CurTra.GetObject(ObjID, OpenMode.ForRead)
                If TypeOf Ent Is BlockReference Then
                    Dim BLKRef As BlockReference = CType(Ent, BlockReference)
                    ' Only blocks with attributes are listed, since only those can receive data.
                    If BLKRef.AttributeCollection.Count > 0 Then
                        Dim BtrBlkRef As BlockTableRecord =
                            CurTra.GetObject(BLKRef.BlockTableRecord, OpenMode.ForRead, False)
                        ' Many inserts can share one definition, and this check keeps each name
                        ' once.
                        If Not BlkLst.Items.Contains(BtrBlkRef.Name) Then
                            BlkLst.Items.Add(BtrBlkRef.Name)
                        End If
                    End If
                End If
            Next
        End Using
    End Sub
    '
    Private Sub PlotParameters_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Shown fires after Load, so the block list is already filled here. With no candidate
        ' blocks, Accept is disabled so an empty merge cannot start.
        If BlkLst.Items.Count > 0 Then
            BlkLst.SelectedIndex = 0
        Else
            Accept.Enabled = False
            MsgBox("No inserts with attributes found", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub
    '
    Private Sub PltFil_CheckedChanged(sender As Object, e As EventArgs) Handles PltFil.CheckedChanged
        ' Folder, field and extension matter only when plotting to file, while pause and copy
        ' count are enabled only when plotting to the device.
        PltFol.Enabled = PltFil.Checked
        FolSel.Enabled = PltFil.Checked
        PltFld.Enabled = PltFil.Checked
        PltExt.Enabled = PltFil.Checked
        PauSec.Enabled = Not PltFil.Checked
        NumCpy.Enabled = Not PltFil.Checked
    End Sub
    '
    Private Sub TblLst_SelectedIndexChanged(ByVal sender As System.Object,
                                            ByVal e As System.EventArgs) Handles TblLst.SelectedIndexChanged
        '
        '   Clear Fields list
        PltFld.Items.Clear()
        '
        '   Extract data
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Extracting Table ...", False)
        ' Reads the whole selected table from the file chosen in TbrOpn_Click.
        Dim DatTbl As System.Data.DataTable = SupGenDatabase.DbGetDataTable(FilNam, TblLst.Text)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Extracting Table ... Done.", True)
        '
        '   Define the Grid
        PrcGrd.SuspendLayout()
        ' Old columns are cleared before rebinding so columns from a previous table do not remain.
        PrcGrd.Columns.Clear()
        ' Binding builds one column per table field, named after the field, and Accept_Click
        ' relies on these names to match attribute tags.
        PrcGrd.DataSource = DatTbl
        '
        '   Column Standards
        For Each Col As Windows.Forms.DataGridViewColumn In PrcGrd.Columns
            '
            '   Fill Fields list
            PltFld.Items.Add(Col.Name)
            '
            '   Column def.
            Col.AutoSizeMode = Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Next
        '
        '   Define the grid
        PrcGrd.AutoSizeColumnsMode = Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        PrcGrd.ResumeLayout()
        '
        '   Preselect lists
        PltFld.SelectedIndex = 0
        ' The debugger-only preset picks a fixed field name and has no effect in normal runs.
        If Diagnostics.Debugger.IsAttached Then
            PltFld.Text = "WellName"
        End If
    End Sub
    '
    Private Sub TbrOpn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrOpn.Click
        '
        '   Extract File Name
        Dim OpenFileDialog1 As New System.Windows.Forms.OpenFileDialog
        OpenFileDialog1.Filter = SupGenDatabase.DbExtFilter
        OpenFileDialog1.Title = "Select Data Source"
        Dim ChosenFile As String
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ChosenFile = OpenFileDialog1.FileName
            ' Stored for TblLst_SelectedIndexChanged, which runs as soon as a table is selected
            ' below.
            FilNam = ChosenFile
            '
            '   Obtain Tables list
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Tables ...", False)
            Dim DatTblLst As List(Of String) = SupGenDatabase.DbGetTableList(FilNam)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Tables ... Done.", True)
            '
            '   Fill Tables list
            If DatTblLst.Count > 0 Then
                TblLst.Enabled = True
                TblLst.Items.Clear()
                TblLst.Items.AddRange(DatTblLst.ToArray)
                ' Selecting the first table raises SelectedIndexChanged, which loads that table
                ' into the grid straight away.
                TblLst.SelectedIndex = 0
            Else
                ' When the file has no tables the list is only disabled, and its earlier items and
                ' the grid stay as they were.
                TblLst.Enabled = False
            End If
        End If
    End Sub
    '
    Private Sub ShoHlp_Click(ByVal sender As System.Object,
                             ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' Opens the help entry keyed by ObjKey.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
End Class
