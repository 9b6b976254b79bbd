' Drives the drawing-processor dialog: its start-up and shutdown, the saving of its options, the
' Start/Stop run and the Blocks, Extract and Layer result views. When AppSupport.FrmOpt names a
' mode, the form is cut down to that one tab; when it is empty, every tab stays and the caption
' ends in "Processor". Options are read from the registry on load and written back before each run
' and on close. A run clears the shared result stores, sets PrcAct and calls DoProcess. In Blocks
' mode, BlocksFinalize then turns BlocksCntDic and BlocksDatLst into the count grid and the
' block-name selector, and that selector feeds the detail grid.
#Region "Imports"

Imports System.IO

#End Region

Partial Public Class DwgProcess
    Inherits Form

#Disable Warning IDE1006 ' Naming Styles

#Region "Variables & Properties"

    ''' <summary>
    ''' Warns when a save format other than "Current" is picked. IsInit blocks the warning while the
    ''' form loads, because MainForm_Load restores DwgVer.Text before it sets IsInit to False.
    ''' </summary>
    Private Sub DwgVer_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DwgVer.SelectedIndexChanged

        If IsInit Then Return

        If DwgVer.Text <> "Current" Then
            Dim msg As String = ""
            msg += "Important Consideration" & vbCr
            msg += vbCr
            msg += "Depending on the CAD engine and version," & vbCr
            msg += "if the designated save format is not set to" & vbCr
            msg += "'Current', the drawing thumbnail preview" & vbCr
            msg += "may be lost in the process of saving!" & vbCr
            MsgBox(msg, vbInformation, "ToolPac Message")
        End If

    End Sub

#End Region ' Variables & Properties

#Region "Form"

    ''' <summary>
    ''' In single-mode use, the help page name is the CMDNAMES system variable with ".htm" added, so
    ''' a CMDNAMES value of X opens X.htm. In full processor mode, one fixed page opens.
    ''' </summary>
    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click

        If SupExtStrings.IsValid(AppSupport.FrmOpt) Then
            Dim GetSysVar As String

            GetSysVar = CStr(Bricscad.ApplicationServices.Application.GetSystemVariable("CMDNAMES"))
            GetSysVar += ".htm"
            ShowHelp(ActEdt, GetSysVar)

        Else
            ShowHelp(ActEdt, "DwgPrcMul.htm")

        End If

    End Sub


    ''' <summary>
    ''' SavVer is written only here, not in ParametersSave, so the save format is kept only when the
    ''' form closes. FrmOpt is shared through AppSupport, and clearing it makes the next opening
    ''' start in full processor mode unless a caller sets it again.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ParametersSave()

        RegPutValue("ToolPac", "AppGenSet", "SavVer", DwgVer.Text)

        AppSupport.FrmOpt = ""


    End Sub

    ''' <summary>
    ''' This only sees Escape pressed inside child controls because MainForm_Load sets KeyPreview to
    ''' True.
    ''' </summary>
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then

            Me.Close()

        End If

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If SupExtStrings.IsValid(AppSupport.FrmOpt) Then

            ' Looks the tab up by Name, so each tab page's Name must be "_" followed by its
            ' caption for this to find it. Selected before the others go: when the selected tab is
            ' removed, Mono leaves the next one selected but hidden.
            TabCon.SelectedTab = TabCon.TabPages("_" & AppSupport.FrmOpt)

            ' Iterates a copy: Mono's TabPages enumerates the live pages, so a removal skips the next.
            For Each tp As TabPage In TabCon.TabPages.Cast(Of TabPage).ToList()

                If tp.Text <> AppSupport.FrmOpt Then TabCon.TabPages.Remove(tp)

            Next

            ' The output options are disabled in these three modes, yet their checked states are
            ' still loaded from the registry further down.
            Select Case AppSupport.FrmOpt

                Case "Blocks", "Extract", "Tables"

                    DwgBak.Enabled = False
                    PreDat.Enabled = False
                    CreLog.Enabled = False
                    DwgLab.Enabled = False
                    DwgVer.Enabled = False

            End Select

            ' The caption gains the mode name, and the command list is locked to that single mode.
            Me.Text += AppSupport.FrmOpt

            CmdFrm.Enabled = False
            CmdLst.Items.Add(AppSupport.FrmOpt)

        Else

            Me.Text += "Processor"

        End If

        PrpFieldCheck(Nothing, Nothing)

        ParametersLoad()

        ' RepObjTyp starts at the wildcard "*", and StaCmd starts at "Import".
        RepObjTyp.Text = "*"
        StaCmd.Text = "Import"

        DwgBak.Checked = RegGetValue("ToolPac", "AppGenSet", "DwgBak", True)
        PreDat.Checked = RegGetValue("ToolPac", "AppGenSet", "PreDat", False)
        CreLog.Checked = RegGetValue("ToolPac", "AppGenSet", "CreLog", False)

        DwgVer.Items.Add("Current")
        ' "Current" is always the first entry, ahead of the formats from SaveFormats. The saved
        ' SavVer text is restored after it, with "Current" as the default when nothing was saved.
        DwgVer.Items.AddRange(SaveFormats(ActEdt).ToArray)
        DwgVer.Text = CType(RegGetValue("ToolPac", "AppGenSet", "SavVer", "Current"), String)

        KeyPreview = True

        OvrBar.Value = 0

        ' Cleared last, so the change handlers that read IsInit, such as the save-format warning,
        ' stay quiet until every control has been filled.
        IsInit = False

    End Sub

    Private Sub MainForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        ' Keeps the progress bar 6 pixels narrower than the status strip at every size.
        OvrBar.Width = Status.Width - 6

    End Sub

    ''' <summary>
    ''' Each checkbox reads the registry value with the same name as the control. Values come from
    ''' three sections: DwgExt, DwgPur and DwgRed. The second argument of each call is the default
    ''' used when nothing is saved, so text, MText and attribute extraction start checked, while
    ''' most purge options start unchecked.
    ''' </summary>
    Private Sub ParametersLoad()

        ExtTxt.Checked = RegGetValue("ToolPac", "DwgExt", "ExtTxt", True)
        ExtMtx.Checked = RegGetValue("ToolPac", "DwgExt", "ExtMtx", True)
        ExtAtt.Checked = RegGetValue("ToolPac", "DwgExt", "ExtAtt", True)
        ExtDim.Checked = RegGetValue("ToolPac", "DwgExt", "ExtDim", False)
        ExtLea.Checked = RegGetValue("ToolPac", "DwgExt", "ExtLea", False)
        ExtTbl.Checked = RegGetValue("ToolPac", "DwgExt", "ExtTbl", False)
        ExtTit.Checked = RegGetValue("ToolPac", "DwgExt", "ExtTit", False)
        ExtSub.Checked = RegGetValue("ToolPac", "DwgExt", "ExtSub", False)
        ExtAut.Checked = RegGetValue("ToolPac", "DwgExt", "ExtAut", False)
        ExtKey.Checked = RegGetValue("ToolPac", "DwgExt", "ExtKey", False)
        ExtCom.Checked = RegGetValue("ToolPac", "DwgExt", "ExtCom", False)
        ExtLsb.Checked = RegGetValue("ToolPac", "DwgExt", "ExtLsb", False)
        ExtRev.Checked = RegGetValue("ToolPac", "DwgExt", "ExtRev", False)
        ExtCus.Checked = RegGetValue("ToolPac", "DwgExt", "ExtCus", False)

        PurAid.Checked = RegGetValue("ToolPac", "DwgPur", "PurAid", False)
        PurAll.Checked = RegGetValue("ToolPac", "DwgPur", "PurAll", False)
        PurAnn.Checked = RegGetValue("ToolPac", "DwgPur", "PurAnn", False)
        PurBlk.Checked = RegGetValue("ToolPac", "DwgPur", "PurBlk", False)
        PurDic.Checked = RegGetValue("ToolPac", "DwgPur", "PurDic", False)
        PurDim.Checked = RegGetValue("ToolPac", "DwgPur", "PurDim", False)
        PurDot.Checked = RegGetValue("ToolPac", "DwgPur", "PurDot", False)
        PurExc.Text = RegGetValue("ToolPac", "DwgPur", "PurExc", "ACAD*,AcDb*")
        PurGrp.Checked = RegGetValue("ToolPac", "DwgPur", "PurGrp", False)
        PurInc.Text = RegGetValue("ToolPac", "DwgPur", "PurInc", "")
        PurLay.Checked = RegGetValue("ToolPac", "DwgPur", "PurLay", False)
        PurLmn.Checked = RegGetValue("ToolPac", "DwgPur", "PurLmn", False)
        PurLtp.Checked = RegGetValue("ToolPac", "DwgPur", "PurLtp", False)
        PurPcf.Checked = RegGetValue("ToolPac", "DwgPur", "PurPcf", False)
        PurSpc.Checked = RegGetValue("ToolPac", "DwgPur", "PurSpc", True)
        PurSty.Checked = RegGetValue("ToolPac", "DwgPur", "PurSty", False)
        PurUcs.Checked = RegGetValue("ToolPac", "DwgPur", "PurUcs", False)
        PurVue.Checked = RegGetValue("ToolPac", "DwgPur", "PurVue", False)
        PurEmp.Checked = RegGetValue("ToolPac", "DwgPur", "PurEmp", True)
        PurZer.Checked = RegGetValue("ToolPac", "DwgPur", "PurZer", False)
        PurFlt.Checked = RegGetValue("ToolPac", "DwgPur", "PurFlt", False)
        PurSta.Checked = RegGetValue("ToolPac", "DwgPur", "PurSta", False)
        PurBla.Checked = RegGetValue("ToolPac", "DwgPur", "PurBla", False)
        PurDep.Checked = RegGetValue("ToolPac", "DwgPur", "PurDep", False)

        RedIns.Checked = RegGetValue("ToolPac", "DwgRed", "RedIns", False)
        RedPos.Checked = RegGetValue("ToolPac", "DwgRed", "RedPos", False)
        RedWid.Checked = RegGetValue("ToolPac", "DwgRed", "RedWid", False)

        ' These three purge options are forced off and disabled whatever was saved. As a result,
        ' ParametersSave writes False for them on the next save.
        PurDot.Checked = False
        PurDot.Enabled = False

        PurFlt.Checked = False
        PurFlt.Enabled = False

        PurSta.Checked = False
        PurSta.Enabled = False

    End Sub

    ''' <summary>
    ''' Writes back the same keys ParametersLoad reads, plus the three AppGenSet output flags. A key
    ''' added to one method has to be added to the other.
    ''' </summary>
    Private Sub ParametersSave()

        RegPutValue("ToolPac", "DwgExt", "ExtTxt", ExtTxt.Checked)
        RegPutValue("ToolPac", "DwgExt", "ExtMtx", ExtMtx.Checked)
        RegPutValue("ToolPac", "DwgExt", "ExtAtt", ExtAtt.Checked)
        RegPutValue("ToolPac", "DwgExt", "ExtDim", ExtDim.Checked)
        RegPutValue("ToolPac", "DwgExt", "ExtLea", ExtLea.Checked)
        RegPutValue("ToolPac", "DwgExt", "ExtTbl", ExtTbl.Checked)
        RegPutValue("ToolPac", "DwgExt", "ExtTit", ExtTit.Checked)
        RegPutValue("ToolPac", "DwgExt", "ExtSub", ExtSub.Checked)
        RegPutValue("ToolPac", "DwgExt", "ExtAut", ExtAut.Checked)
        RegPutValue("ToolPac", "DwgExt", "ExtKey", ExtKey.Checked)
        RegPutValue("ToolPac", "DwgExt", "ExtCom", ExtCom.Checked)
        RegPutValue("ToolPac", "DwgExt", "ExtLsb", ExtLsb.Checked)
        RegPutValue("ToolPac", "DwgExt", "ExtRev", ExtRev.Checked)
        RegPutValue("ToolPac", "DwgExt", "ExtCus", ExtCus.Checked)

        RegPutValue("ToolPac", "DwgPur", "PurAid", PurAid.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurAll", PurAll.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurAnn", PurAnn.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurBlk", PurBlk.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurDic", PurDic.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurDim", PurDim.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurDot", PurDot.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurExc", PurExc.Text)
        RegPutValue("ToolPac", "DwgPur", "PurGrp", PurGrp.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurInc", PurInc.Text)
        RegPutValue("ToolPac", "DwgPur", "PurLay", PurLay.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurLmn", PurLmn.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurLtp", PurLtp.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurPcf", PurPcf.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurSpc", PurSpc.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurSty", PurSty.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurUcs", PurUcs.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurVue", PurVue.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurEmp", PurEmp.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurZer", PurZer.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurFlt", PurFlt.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurSta", PurSta.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurBla", PurBla.Checked)
        RegPutValue("ToolPac", "DwgPur", "PurDep", PurDep.Checked)

        RegPutValue("ToolPac", "DwgRed", "RedIns", RedIns.Checked)
        RegPutValue("ToolPac", "DwgRed", "RedPos", RedPos.Checked)
        RegPutValue("ToolPac", "DwgRed", "RedWid", RedWid.Checked)

        RegPutValue("ToolPac", "AppGenSet", "DwgBak", DwgBak.Checked)
        RegPutValue("ToolPac", "AppGenSet", "PreDat", PreDat.Checked)
        RegPutValue("ToolPac", "AppGenSet", "CreLog", CreLog.Checked)


    End Sub

    ''' <summary>
    ''' The button works as a toggle on PrcAct. Clicking while a run is active takes the Else
    ''' branch, which only clears PrcAct and resets the caption.
    ''' </summary>
    Private Sub StartStop_Click(sender As Object, e As EventArgs) Handles StartStop.Click

        If Not PrcAct Then

            ParametersSave()

            ' Only five modes check for input. For example, Rename with an empty RenGrd shows
            ' "Nothing To Do". Any other mode, and full processor mode (empty FrmOpt matches no
            ' case), always runs.
            Dim IsSel = True

            Select Case AppSupport.FrmOpt

                Case "Rename"

                    If RenGrd.RowCount = 0 Then IsSel = False

                Case "Repath"

                    If RepathPrcGrd.RowCount = 0 Then IsSel = False

                Case "Replace"

                    If ReplaceData.Count = 0 Then IsSel = False

                Case "SetVar"

                    If VarGrd.RowCount = 0 Then IsSel = False

                Case "States"

                    If StaGrd.RowCount = 0 Then IsSel = False

            End Select

            If IsSel Then

                ' Every result store is cleared before DoProcess, so rows from an earlier run
                ' cannot mix with the new ones.
                BlocksCntDic.Clear()
                BlocksDatLst.Clear()
                BlocksCntGrd.Rows.Clear()
                BlocksDetGrd.Columns.Clear()
                BlocksDetGrd.Rows.Clear()

                ExtractResults.Clear()

                StartStop.Text = "Stop"
                TablesDatLst.Clear()
                TablesResGrd.Rows.Clear()

                PrcAct = True
                ' Lets the "Stop" caption paint before the long DoProcess call starts.
                DoEvents()

                DoProcess()

                ' Only Blocks mode builds the count grid and fills the selector, and the detail
                ' selector is enabled only after that.
                If AppSupport.FrmOpt = "Blocks" Then

                    BlocksFinalize()

                    BlocksDetSel.Enabled = True

                End If

                TablesObjTyp.Enabled = True

                StartStop.Text = "Start"
                PrcAct = False
                DoEvents()

            Else

                MsgBox("Nothing To Do", MsgBoxStyle.Exclamation)

            End If

        Else

            StartStop.Text = "Start"
            PrcAct = False
            DoEvents()

        End If

    End Sub

    ''' <summary>
    ''' The first time the SetVar tab is selected, the VarNam combo column is filled with the
    ''' upper-cased property names of the object ActDbs returns, sorted. VarFil stops the list from
    ''' being filled again for the rest of this form's life.
    ''' </summary>
    Private Sub TabCon_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles TabCon.Selecting

        If e.TabPage.Text = "SetVar" Then

            If Not VarFil Then

                Dim ColCur As DataGridViewComboBoxColumn = CType(VarGrd.Columns("VarNam"), DataGridViewComboBoxColumn)

                Dim PrpLst As New List(Of String)

                For Each prp As Reflection.PropertyInfo In ActDbs().GetType.GetProperties

                    Try

                        PrpLst.Add(prp.Name.ToUpper)

                    Catch ex As Exception

                    End Try

                Next

                PrpLst.Sort()

                For Each prp As String In PrpLst

                    ColCur.Items.Add(prp)

                Next

                VarFil = True

            End If

        End If

    End Sub

#End Region ' Form

#Region "Data"

    ''' <summary>
    ''' Adds one count-grid row per BlocksCntDic entry (name and count). Then it adds to the
    ''' selector each distinct first field of the BlocksDatLst records, which are split on "¦". For
    ''' example, "DOOR¦W§900" and "DOOR¦H§2100" add DOOR only once.
    ''' </summary>
    Private Sub BlocksFinalize()

        BlocksCntGrd.Rows.Clear()

        For Each kvp As KeyValuePair(Of String, Integer) In BlocksCntDic

            BlocksCntGrd.Rows.Add(kvp.Key, kvp.Value)

        Next

        ' Setting CurrentCell to Nothing leaves the newly filled grid without a highlighted cell.
        BlocksCntGrd.CurrentCell = Nothing

        BlocksDetSel.Items.Clear()

        Dim DatFld() As String

        For Each dat As String In BlocksDatLst

            DatFld = dat.Split("¦"c)

            If Not BlocksDetSel.Items.Contains(DatFld(0)) Then

                BlocksDetSel.Items.Add(DatFld(0))

            End If

        Next

        BlocksDetGrd.CurrentCell = Nothing

    End Sub

#End Region ' Data

#Region "Blocks"

    ''' <summary>
    ''' The six Cnt handlers send BlocksCntGrd to SupExtDataGrid: copy, file, browser, table, Excel
    ''' and Word.
    ''' </summary>
    Private Sub BlocksCntCpy_Click(sender As Object, e As EventArgs) Handles BlocksCntCpy.Click

        SupExtDataGrid.Copy(BlocksCntGrd)

    End Sub

    Private Sub BlocksCntSav_Click(sender As Object, e As EventArgs) Handles BlocksCntSav.Click

        SupExtDataGrid.SendToFile(BlocksCntGrd)

    End Sub

    Private Sub BlocksCntPrt_Click(sender As Object, e As EventArgs) Handles BlocksCntPrt.Click

        SupExtDataGrid.SendToBrowser(BlocksCntGrd)

    End Sub

    Private Sub BlocksCntTbl_Click(sender As Object, e As EventArgs) Handles BlocksCntTbl.Click

        SupExtDataGrid.SendToTable(BlocksCntGrd)

    End Sub

    Private Sub BlocksCntExl_Click(sender As Object, e As EventArgs) Handles BlocksCntExl.Click

        SupExtDataGrid.SendToExcel(BlocksCntGrd, False)

    End Sub

    Private Sub BlocksCntWrd_Click(sender As Object, e As EventArgs) Handles BlocksCntWrd.Click

        SupExtDataGrid.SendToWord(BlocksCntGrd, False)

    End Sub

    ''' <summary>
    ''' Rebuilds the detail grid from scratch for the selected block name, with one row per matching
    ''' record. Every field after the first must have the form tag§value; without a § in it,
    ''' AttFld(1) is out of range. Columns are named "_" plus the tag and are created the first time
    ''' a tag appears. So "DOOR¦W§900¦H§2100" gives columns BlockName, W and H and the row DOOR,
    ''' 900, 2100. When a later record has extra tags, the new columns are added and earlier rows
    ''' stay empty in them.
    ''' </summary>
    Private Sub BlocksDetSel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BlocksDetSel.SelectedIndexChanged

        ' SuspendLayout and the ResumeLayout at the end hold back relayout while the columns and
        ' rows are rebuilt.
        BlocksDetGrd.SuspendLayout()
        BlocksDetGrd.Rows.Clear()
        BlocksDetGrd.Columns.Clear()

        Dim DatFld() As String
        Dim RowIdx As Integer
        Dim FldIdx As Short
        Dim AttFld() As String
        Dim AttTag, AttVal As String

        For Each dat As String In BlocksDatLst

            DatFld = dat.Split("¦"c)

            If DatFld(0) = BlocksDetSel.Text Then

                If Not BlocksDetGrd.Columns.Contains("_BlockName") Then
                    BlocksDetGrd.Columns.Add("_BlockName", "BlockName")
                    BlocksDetGrd.Columns(BlocksDetGrd.ColumnCount - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                End If

                BlocksDetGrd.Rows.Add()
                RowIdx = BlocksDetGrd.RowCount - 1
                BlocksDetGrd("_BlockName", RowIdx).Value = BlocksDetSel.Text

                For FldIdx = 1 To CShort(DatFld.Length - 1)

                    AttFld = DatFld(FldIdx).Split("§"c)
                    AttTag = AttFld(0)
                    AttVal = AttFld(1)

                    If Not BlocksDetGrd.Columns.Contains("_" & AttTag) Then
                        BlocksDetGrd.Columns.Add("_" & AttTag, AttTag)
                        BlocksDetGrd.Columns(BlocksDetGrd.ColumnCount - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    End If

                    BlocksDetGrd("_" & AttTag, RowIdx).Value = AttVal

                Next

            End If

        Next

        BlocksDetGrd.ResumeLayout()

    End Sub

    ''' <summary>
    ''' The six Det handlers send BlocksDetGrd to the same SupExtDataGrid outputs as the count-grid
    ''' buttons.
    ''' </summary>
    Private Sub BlocksDetCpy_Click(sender As Object, e As EventArgs) Handles BlocksDetCpy.Click

        SupExtDataGrid.Copy(BlocksDetGrd)

    End Sub

    Private Sub BlocksDetSav_Click(sender As Object, e As EventArgs) Handles BlocksDetSav.Click

        SupExtDataGrid.SendToFile(BlocksDetGrd)

    End Sub

    Private Sub BlocksDetPrt_Click(sender As Object, e As EventArgs) Handles BlocksDetPrt.Click

        SupExtDataGrid.SendToBrowser(BlocksDetGrd)

    End Sub

    Private Sub BlocksDetTbl_Click(sender As Object, e As EventArgs) Handles BlocksDetTbl.Click

        SupExtDataGrid.SendToTable(BlocksDetGrd)

    End Sub

    Private Sub BlocksDetExl_Click(sender As Object, e As EventArgs) Handles BlocksDetExl.Click

        SupExtDataGrid.SendToExcel(BlocksDetGrd, False)

    End Sub

    Private Sub BlocksDetWrd_Click(sender As Object, e As EventArgs) Handles BlocksDetWrd.Click

        SupExtDataGrid.SendToWord(BlocksDetGrd, False)

    End Sub

    ''' <summary>
    ''' Typing in the field turns its toggle on, so entered text is not ignored.
    ''' </summary>
    Private Sub DelBlkFld_TextChanged(sender As Object, e As EventArgs) Handles DelBlkFld.TextChanged

        DelBlkTog.Checked = True

    End Sub

#End Region ' Blocks

#Region "Extract"

    ''' <summary>
    ''' RichTextBox.Copy copies only the current selection, so nothing is copied when no text is
    ''' selected.
    ''' </summary>
    Private Sub ExtractCopy_Click(sender As Object, e As EventArgs) Handles ExtractCopy.Click

        ExtractResults.Copy()

    End Sub

    ''' <summary>
    ''' FilterIndex is 1-based, so the dialog opens with Rich Text Format chosen.
    ''' </summary>
    Private Sub ExtractSave_Click(sender As Object, e As EventArgs) Handles ExtractSave.Click

        Using Dlg As New SaveFileDialog
        Dlg.Filter = "Hypertext Markup Language (*.htm)|*.htm|Rich Text Format (*.rtf)|*.rtf|Plain Text Format (*.txt)|*.txt"
        Dlg.FilterIndex = 2
        Dlg.Title = "Save Document"

        If Dlg.ShowDialog = DialogResult.OK Then

            Dim FilNam As String = Dlg.FileName

            If SupExtStrings.IsValid(FilNam) Then

                Dim HtmTxt As String

                ' The format follows the file extension, not the chosen filter. HTML is converted
                ' from the box's RTF. Any other extension, such as ".doc", matches no case, and
                ' nothing is written.
                Select Case Path.GetExtension(FilNam).ToUpper

                    Case ".HTM"

                        HtmTxt = SupExtRichTextBox.Rtf2Htm(ExtractResults.Rtf)
                        My.Computer.FileSystem.WriteAllText(FilNam, HtmTxt, False)

                    Case ".RTF"

                        ExtractResults.SaveFile(FilNam, RichTextBoxStreamType.RichText)

                    Case ".TXT"

                        ExtractResults.SaveFile(FilNam, RichTextBoxStreamType.PlainText)

                End Select

            End If

        End If
        End Using

    End Sub

#End Region ' Extract

#Region "Layer"

    ''' <summary>
    ''' Clears every row of the layer grid.
    ''' </summary>
    Private Sub LayerDatClr_Click(sender As Object, e As EventArgs) Handles LayerDatClr.Click

        LayerPrcGrd.Rows.Clear()

    End Sub

    Private Sub LayerRowAdd_Click(sender As Object, e As EventArgs) Handles LayerRowAdd.Click

        ' Adds one empty string per column. The Rows.Add value count has to stay within the grid's
        ' column count.
        LayerPrcGrd.Rows.Add("", "", "", "", "", "", "")

    End Sub

    ''' <summary>
    ''' SupExtDataGrid.RowDelete handles row removal for the layer grid.
    ''' </summary>
    Private Sub LayerRowDel_Click(sender As Object, e As EventArgs) Handles LayerRowDel.Click

        SupExtDataGrid.RowDelete(LayerPrcGrd)

    End Sub

#End Region ' Layer

End Class
