' Drives a drawing-processing form with option tabs and result panels. On load, when FrmOpt names
' a single operation, only that tab is kept, settings are read from the registry and the
' save-format list is filled; on close, the same settings are written back. Start/Stop checks that
' the chosen operation has input rows, clears earlier results, runs DoProcess, and for Blocks
' turns BlocksCntDic and BlocksDatLst into the count and detail grids. PrcAct is the flag that
' Start/Stop flips, IsInit holds back the save-format notice until loading ends, and VarFil makes
' the SetVar name list load only once.
Imports System.IO
Imports Teigha.DatabaseServices

Partial Public Class DwgProcess
    Inherits Form

#Region "Options"

    Private Sub DwgVer_SelectedIndexChanged(sender As Object, e As EventArgs) _
                    Handles DwgVer.SelectedIndexChanged
        ' MainForm_Load sets IsInit to False only as its last step, so assigning DwgVer.Text from
        ' the registry during loading does not pop this notice while IsInit is still set;
        ' afterwards any pick other than "Current" shows it.
        If Not IsInit AndAlso DwgVer.Text <> "Current" Then
            Dim smg As String = ""
            smg += "Important Consideration" + vbCr
            smg += vbCr
            smg += "Depending on the CAD engine and version," + vbCr
            smg += "if the designated save format is not set to" + vbCr
            smg += "'Current', the drawing thumbnail preview" + vbCr
            smg += "may be lost in the process of saving!" + vbCr
            MsgBox(smg, MsgBoxStyle.Information, "ToolPac Message")
        End If
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) _
                    Handles Help.Click
        ' With a single operation open, the help page is the running command's name from the
        ' CMDNAMES system variable plus ".htm"; the full processor always opens the general
        ' DwgPrcMul page.
        If FrmOpt.IsValid() Then
            Dim cmd As String = CStr(IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("CMDNAMES"))
            ActEdt().ShowHelp(cmd + ".htm")
        Else
            ActEdt().ShowHelp("DwgPrcMul.htm")
        End If
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) _
                    Handles Me.FormClosing
        ' Settings are saved before FrmOpt is cleared, so a later load does not take the
        ' single-operation branch unless FrmOpt is set again; the chosen save format goes to
        ' AppGenSet under SavVer, where MainForm_Load reads it back.
        ParametersSave()
        RegPutValue("ToolPac", "AppGenSet", "SavVer", DwgVer.Text)
        FrmOpt = ""
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) _
                    Handles Me.KeyDown
        ' This fires even when a child control has focus because MainForm_Load sets KeyPreview to
        ' True.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) _
                    Handles MyBase.Load
        If FrmOpt.IsValid() Then
            ' Keeps only the tab whose Text equals FrmOpt and removes the rest.
            For Each tbp As TabPage In TabCon.TabPages
                If tbp.Text <> FrmOpt Then TabCon.TabPages.Remove(tbp)
            Next
            ' These three operations only produce reports, so the general options for backup,
            ' dates, log, label and save version are greyed out for them.
            Select Case FrmOpt
                Case "Blocks", "Extract", "Tables"
                    DwgBak.Enabled = False
                    PreDat.Enabled = False
                    CreLog.Enabled = False
                    DwgLab.Enabled = False
                    DwgVer.Enabled = False
            End Select
            ' The page is looked up by its Name, so each tab's Name must be "_" followed by its
            ' Text, or no tab gets selected.
            TabCon.SelectedTab = TabCon.TabPages("_" + FrmOpt)
            Me.Text += FrmOpt
            ' The command choice is locked and the list holds just the one operation that is open.
            CmdFrm.Enabled = False
            CmdLst.Items.Add(FrmOpt)
        Else
            Me.Text += "Processor"
        End If

        ' Called with Nothing arguments as if an event had fired, so the field checks run once
        ' before the saved values are loaded.
        PrpFieldCheck(Nothing, Nothing)
        ParametersLoad()
        RepObjTyp.Text = "*"
        StaCmd.Text = "Import"
        ' The third argument of RegGetValue is the default used when no value is stored, so on
        ' first use a backup is on and the date and log options are off.
        DwgBak.Checked = RegGetValue("ToolPac", "AppGenSet", "DwgBak", True)
        PreDat.Checked = RegGetValue("ToolPac", "AppGenSet", "PreDat", False)
        CreLog.Checked = RegGetValue("ToolPac", "AppGenSet", "CreLog", False)
        ' "Current" always comes first, followed by the save formats the active editor reports, so
        ' the stored SavVer value can match either.
        DwgVer.Items.Add("Current")
        DwgVer.Items.AddRange(ActEdt().SaveFormats().ToArray())
        DwgVer.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "SavVer", "Current"))
        Me.KeyPreview = True
        OvrBar.Value = 0
        IsInit = False
    End Sub

    Private Sub MainForm_Resize(sender As Object, e As EventArgs) _
                    Handles Me.Resize
        ' Keeps the progress bar 6 pixels narrower than the status strip as the form resizes.
        OvrBar.Width = Status.Width - 6
    End Sub

    ''' <summary>
    ''' Reads the Extract, Purge and reduce options from the ToolPac registry sections DwgExt,
    ''' DwgPur and DwgRed, with each key named after its control; ParametersSave writes the same
    ''' keys, so a new option needs a line in both methods. The general AppGenSet options are loaded
    ''' in MainForm_Load instead.
    ''' </summary>
    Private Sub ParametersLoad()
        'Extract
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

        'Purge
        PurAid.Checked = RegGetValue("ToolPac", "DwgPur", "PurAid", False)

        PurAll.Checked = RegGetValue("ToolPac", "DwgPur", "PurAll", False)
        PurAnn.Checked = RegGetValue("ToolPac", "DwgPur", "PurAnn", False)
        PurBlk.Checked = RegGetValue("ToolPac", "DwgPur", "PurBlk", False)
        PurDic.Checked = RegGetValue("ToolPac", "DwgPur", "PurDic", False)
        PurDim.Checked = RegGetValue("ToolPac", "DwgPur", "PurDim", False)
        PurDot.Checked = RegGetValue("ToolPac", "DwgPur", "PurDot", False)
        ' The exclude and include fields hold text rather than a check state; exclude defaults to
        ' the comma-separated patterns "ACAD*,AcDb*" and include defaults to empty.
        PurExc.Text = CStr(RegGetValue("ToolPac", "DwgPur", "PurExc", "ACAD*,AcDb*"))
        PurGrp.Checked = RegGetValue("ToolPac", "DwgPur", "PurGrp", False)
        PurInc.Text = CStr(RegGetValue("ToolPac", "DwgPur", "PurInc", ""))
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
    End Sub

    ''' <summary>
    ''' Mirrors ParametersLoad key for key and also stores the three general AppGenSet check boxes;
    ''' it runs on close and at every Start, so settings persist even if the form is closed
    ''' abnormally after a run.
    ''' </summary>
    Private Sub ParametersSave()
        'Extract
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

        'Purge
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

        'General
        RegPutValue("ToolPac", "AppGenSet", "DwgBak", DwgBak.Checked)
        RegPutValue("ToolPac", "AppGenSet", "PreDat", PreDat.Checked)
        RegPutValue("ToolPac", "AppGenSet", "CreLog", CreLog.Checked)
    End Sub

    Private Sub StartStop_Click(sender As Object, e As EventArgs) _
    Handles StartStop.Click

        ' While no run is active, the click starts one; while a run is active, the Else branch
        ' below only resets the button text and the flag.
        If PrcAct = False Then
            ParametersSave()
            Dim lg1 As Boolean = True
            ' Only these five operations need input rows first; for example, Rename with an empty
            ' RenGrd sets lg1 to False and shows "Nothing To Do", while any other operation always
            ' goes ahead.
            Select Case FrmOpt
                Case "Rename"
                    If RenGrd.RowCount = 0 Then
                        lg1 = False
                    End If

                Case "Repath"
                    If RepathPrcGrd.RowCount = 0 Then
                        lg1 = False
                    End If

                Case "Replace"
                    If ReplaceData.Count = 0 Then
                        lg1 = False
                    End If

                Case "SetVar"
                    If VarGrd.RowCount = 0 Then
                        lg1 = False
                    End If

                Case "States"
                    If StaGrd.RowCount = 0 Then
                        lg1 = False
                    End If

            End Select

            If lg1 Then
                ' Every result store from the previous run is emptied before the new one starts,
                ' so the Blocks and Tables outputs never mix data from two runs.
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
                ' DoEvents lets the "Stop" caption paint before DoProcess runs on this thread; the
                ' lines after it run only once DoProcess has returned.
                DoEvents()
                DoProcess()

                ' Only the Blocks operation fills grids after the run; its detail selector is
                ' enabled here because it is populated by BlocksFinalize.
                If FrmOpt = "Blocks" Then
                    BlocksFinalize()
                    BlocksDetSel.Enabled = True
                End If
                TablesObjTyp.Enabled = True
                StartStop.Text = "Start"
                PrcAct = False
                DoEvents()
            Else
                MsgBox("Nothing To Do", MsgBoxStyle.Exclamation, Nothing)
            End If
        Else
            ' Stop path: clears PrcAct and restores the caption, then pumps messages so the change
            ' is shown at once.
            StartStop.Text = "Start"
            PrcAct = False
            DoEvents()
        End If
    End Sub

    Private Sub TabCon_Selecting(ByVal sender As Object, _
                             ByVal e As TabControlCancelEventArgs) Handles TabCon.Selecting
        ' The SetVar name list is built the first time that tab is chosen, and VarFil stops later
        ' visits from adding the names again.
        If e.TabPage.Text = "SetVar" Then
            If Not VarFil Then
                Dim VarNam As DataGridViewComboBoxColumn = _
                    DirectCast(VarGrd.Columns("VarNam"), DataGridViewComboBoxColumn)
                Dim VarDat As New List(Of String)
                ' The names are the public properties of the active database object's runtime
                ' type, upper-cased and sorted; a property named Abc, for example, shows up as ABC
                ' in the VarNam drop-down.
                Dim VarTyp As Type = ActDbs().[GetType]()
                Dim Properties() As System.Reflection.PropertyInfo = VarTyp.GetProperties()
                Dim pro As System.Reflection.PropertyInfo
                For Each pro In Properties
                    Try
                        VarDat.Add(pro.Name.ToUpper)
                    Catch ex As Exception
                    End Try
                Next
                VarDat.Sort()
                For Each itm As String In VarDat
                    VarNam.Items.Add(itm)
                Next
                VarFil = True
            End If
        End If
    End Sub

#End Region 'Options

#Region "Multiple"

    ''' <summary>
    ''' Copies the per-block counts into the count grid and fills the detail selector with the
    ''' distinct block names taken from the first "¦" field of each BlocksDatLst record.
    ''' </summary>
    Private Sub BlocksFinalize()

        'Block Count
        BlocksCntGrd.Rows.Clear()
        For Each itm As KeyValuePair(Of String, Integer) In BlocksCntDic
            BlocksCntGrd.Rows.Add(New Object() {itm.Key, itm.Value})
        Next
        ' Setting CurrentCell to Nothing clears the grid's default first-cell selection after it
        ' is filled.
        BlocksCntGrd.CurrentCell = Nothing

        'Block Details
        BlocksDetSel.Items.Clear()
        For Each itm As String In BlocksDatLst
            ' For a record such as "DOOR¦WIDTH§900¦TAG§D1", itms(0) is "DOOR", so DOOR is added
            ' once however many records it has.
            Dim itms() As String = itm.Split("¦")
            If Not BlocksDetSel.Items.Contains(itms(0)) Then
                BlocksDetSel.Items.Add(itms(0))
            End If
        Next
        BlocksDetGrd.CurrentCell = Nothing
    End Sub

    Private Sub BlocksCntCpy_Click(sender As Object, e As EventArgs) _
                    Handles BlocksCntCpy.Click
        BlocksCntGrd.Copy()
    End Sub

    Private Sub BlocksCntSav_Click(sender As Object, e As EventArgs) _
        Handles BlocksCntSav.Click
        BlocksCntGrd.SendToFile()
    End Sub

    Private Sub BlocksCntPrt_Click(sender As Object, e As EventArgs) _
                    Handles BlocksCntPrt.Click
        BlocksCntGrd.SendToBrowser()
    End Sub

    Private Sub BlocksCntTbl_Click(sender As Object, e As EventArgs) _
                    Handles BlocksCntTbl.Click
        BlocksCntGrd.SendToTable()
    End Sub

    Private Sub BlocksCntExl_Click(sender As Object, e As EventArgs) _
                    Handles BlocksCntExl.Click
        BlocksCntGrd.SendToExcel(False)
    End Sub

    Private Sub BlocksCntWrd_Click(sender As Object, e As EventArgs) _
                    Handles BlocksCntWrd.Click
        BlocksCntGrd.SendToWord(False)
    End Sub

    ''' <summary>
    ''' Rebuilds the detail grid for the block chosen in the selector, with one row per matching
    ''' BlocksDatLst record and one column per attribute name found in any of those records.
    ''' </summary>
    Private Sub BlocksDetSel_SelectedIndexChanged(sender As Object, e As EventArgs) _
                    Handles BlocksDetSel.SelectedIndexChanged
        ' Layout is suspended while rows and columns are rebuilt and resumed at the end, so the
        ' grid is not redrawn after each change.
        BlocksDetGrd.SuspendLayout()
        BlocksDetGrd.Rows.Clear()
        BlocksDetGrd.Columns.Clear()

        Dim itms() As String
        Dim icm() As String
        Dim row As Integer
        Dim col As Short
        Dim tmp As String
        Dim val As String

        For Each itm As String In BlocksDatLst
            itms = itm.Split("¦")
            If itms(0) = BlocksDetSel.Text Then
                'process the line of data
                'itms(0) contains the blockname

                'Create column with block name if not exist and add it to the grid
                If Not BlocksDetGrd.Columns.Contains("_BlockName") Then
                    BlocksDetGrd.Columns.Add("_BlockName", "BlockName")
                    BlocksDetGrd.Columns(BlocksDetGrd.ColumnCount - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                End If

                'Create a new row
                BlocksDetGrd.Rows.Add()
                ' The new row is always the last one, so its index is RowCount minus one.
                row = BlocksDetGrd.RowCount - 1
                BlocksDetGrd("_BlockName", row).Value = BlocksDetSel.Text

                'The array can contain more than just 'blockname, attribname§attribvalue'
                For col = 1 To CShort(itms.Length - 1)
                    'itms(0) contains the blockname, so itms(1...(itms.Length-1)) must be processed, each item is 'attribname§value'
                    'Split the attrib name from the value
                    icm = itms(col).Split("§")
                    ' Every field after the block name must contain "§", because icm(1) is read
                    ' without a check; if a value itself holds "§", only the text up to the next
                    ' "§" is kept.
                    tmp = icm(0)
                    val = icm(1)

                    'Verify if the column name (tmp) exist and create it if not
                    If Not BlocksDetGrd.Columns.Contains("_" + tmp) Then
                        'the name is for the internal value, in the view this property is held by 'HeaderText'
                        BlocksDetGrd.Columns.Add("_" + tmp, tmp)
                        ' Columns are keyed "_" plus the attribute name and headed by the plain
                        ' name; for "DOOR¦WIDTH§900" followed by "DOOR¦TAG§D1", the grid gets
                        ' WIDTH and TAG columns, and each row leaves the other cell empty.
                        BlocksDetGrd.Columns(BlocksDetGrd.ColumnCount - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    End If

                    'Store the value on the column (tmp) at the row (row)
                    BlocksDetGrd("_" + tmp, row).Value = val
                Next
            End If
        Next
        BlocksDetGrd.ResumeLayout()
    End Sub

    Private Sub BlocksDetCpy_Click(sender As Object, e As EventArgs) _
                    Handles BlocksDetCpy.Click
        BlocksDetGrd.Copy()
    End Sub

    Private Sub BlocksDetSav_Click(sender As Object, e As EventArgs) _
        Handles BlocksDetSav.Click
        BlocksDetGrd.SendToFile()
    End Sub

    Private Sub BlocksDetPrt_Click(sender As Object, e As EventArgs) _
                    Handles BlocksDetPrt.Click
        BlocksDetGrd.SendToBrowser()
    End Sub

    Private Sub BlocksDetTbl_Click(sender As Object, e As EventArgs) _
                    Handles BlocksDetTbl.Click
        BlocksDetGrd.SendToTable()
    End Sub

    Private Sub BlocksDetExl_Click(sender As Object, e As EventArgs) _
                    Handles BlocksDetExl.Click
        BlocksDetGrd.SendToExcel(False)
    End Sub

    Private Sub BlocksDetWrd_Click(sender As Object, e As EventArgs) _
                    Handles BlocksDetWrd.Click
        BlocksDetGrd.SendToWord(False)
    End Sub

    Private Sub DelBlkFld_TextChanged(sender As Object, e As EventArgs) _
                    Handles DelBlkFld.TextChanged
        ' Typing in DelBlkFld turns on DelBlkTog, so an entered value is not ignored because the
        ' toggle was left off.
        DelBlkTog.Checked = True
    End Sub

    Private Sub ExtractCopy_Click(sender As Object, e As EventArgs) _
                    Handles ExtractCopy.Click
        ExtractResults.Copy()
    End Sub

    Private Sub ExtractSave_Click(sender As Object, e As EventArgs) _
    Handles ExtractSave.Click
        ' The dialog is disposed by Using once the save is done or cancelled.
        Using sfd As New SaveFileDialog()

        sfd.Filter = "Hypertext Markup Language (*.htm)|*.htm" _
                 + "|" + "Rich Text Format (*.rtf)|*.rtf" _
                 + "|" + "Plain Text Format (*.txt)|*.txt"
        ' FilterIndex counts from 1, so index 2 preselects Rich Text Format.
        sfd.FilterIndex = 2
        sfd.Title = "Save Document"
        If sfd.ShowDialog() = DialogResult.OK Then
            Dim fpn As String = sfd.FileName
            If fpn.IsValid Then
                ' The format is chosen from the extension upper-cased, so ".Htm" and ".htm" both
                ' match; any other extension writes nothing.
                Select Case Path.GetExtension(fpn).ToUpper
                    Case Is = ".HTM"
                        ' For HTML, the box's RTF text is converted with Rtf2Htm and written out,
                        ' and the False argument replaces any existing file instead of appending.
                        Dim TxtHtm As String = ExtractResults.Rtf.Rtf2Htm
                        My.Computer.FileSystem.WriteAllText(fpn, TxtHtm, False)
                    Case Is = ".RTF"
                        ExtractResults.SaveFile(fpn, RichTextBoxStreamType.RichText)
                    Case Is = ".TXT"
                        ExtractResults.SaveFile(fpn, RichTextBoxStreamType.PlainText)
                End Select
            End If
        End If
        End Using
    End Sub

    Private Sub LayerDatClr_Click(sender As Object, e As EventArgs) _
                    Handles LayerDatClr.Click
        LayerPrcGrd.Rows.Clear()
    End Sub

    Private Sub LayerRowAdd_Click(sender As Object, e As EventArgs) _
                    Handles LayerRowAdd.Click
        ' Adds a blank row with seven empty strings, one for each column the layer grid is
        ' expected to have.
        LayerPrcGrd.Rows.Add(New Object() {"", "", "", "", "", "", ""})
    End Sub

    Private Sub LayerRowDel_Click(sender As Object, e As EventArgs) _
                    Handles LayerRowDel.Click
        ' Row removal is left to the RowDelete extension, which works on the layer grid's current
        ' selection.
        LayerPrcGrd.RowDelete()
    End Sub

#End Region 'Multiple

End Class
