' Fills the settings dialog from stored values and keeps some of its controls in step with module
' fields. The load handler reads each option through RegGetValue (product "ToolPac", section
' "AppGenSet" or "Hover", a value name and a default) and sets checkboxes, radio buttons and text
' boxes. It also fills two grids from "¦"-separated data files and picks a starting tab from
' FrmOpt. IsInit is cleared only at the very end of loading, so change handlers that test it stay
' quiet while controls are first set. The remaining handlers copy hover text back into its field,
' read live system variables into the grid and pick a wipeout image.
Imports System.IO
Imports System.Text
Imports IntelliCAD.ApplicationServices

Partial Public Class AppSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores the edit box text in the Hov field that matches the entity type shown in HovLst; if
    ''' that text matches none of the listed cases, no field changes.
    ''' </summary>
    Private Sub HovEdt_Validated(sender As System.Object, e As System.EventArgs) Handles HovEdt.Validated
        With HovLst
            Select Case .Text
                Case "3DFace" : HovFac = HovEdt.Text
                Case "Arc" : HovArc = HovEdt.Text
                Case "Circle" : HovCir = HovEdt.Text
                Case "Image" : HovImg = HovEdt.Text
                Case "Insert" : HovIns = HovEdt.Text
                Case "Line" : HovLin = HovEdt.Text
                Case "Mtext" : HovMtx = HovEdt.Text
                Case "Point" : HovPnt = HovEdt.Text
                Case "Polyline" : HovLwp = HovEdt.Text
                Case "Polyline2d" : HovPl2 = HovEdt.Text
                Case "Polyline3d" : HovPl3 = HovEdt.Text
                Case "Solid3d" : HovSo3 = HovEdt.Text
                Case "Spline" : HovSpl = HovEdt.Text
                Case "Table" : HovTbl = HovEdt.Text
                Case "Text" : HovTxt = HovEdt.Text
            End Select

        End With
    End Sub
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs)
        FrmOpt = ""
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs)

        ' Fills the font list with every installed font family before the stored font name is
        ' applied below.
        For Each Fnt As System.Drawing.FontFamily In FontFamily.Families

            HtmFnt.Items.Add(Fnt.Name)

        Next Fnt

        ' Defaults are a mix of Boolean values and numeric strings; CBool turns "1" into True and
        ' "0" into False, so both forms give a checkbox state.
        DwgLsp.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "DwgLsp", False))
        LodQks.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "LodQks", "1"))

        HtmBrd.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "HtmBrd", False))

        HtmFnt.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "HtmFnt", "Arial"))
        HtmPad.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "HtmPad", "3"))
        HtmSiz.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "HtmSiz", "2 (10 pt)"))

        IntDat.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "IntDat", "0"))

        CsvChr.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "CsvChr", ","))

        ' Only 1, 2 and 3 select a radio button; any other stored number leaves all three as they
        ' were.
        Dim Mth As Short = CShort(RegGetValue("ToolPac", "AppGenSet", "FltMth", 1))
        Select Case Mth
            Case 1 : FltCpy.Checked = True
            Case 2 : FltDro.Checked = True
            Case 3 : FltRec.Checked = True
        End Select

        LnkLok.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "LnkLok", False))
        LnkRel.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "LnkRel", True))
        LnkUpd.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "LnkUpd", False))

        BlockPrompt.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "BlkPmt", "1"))

        BlkHor.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "BlkXsc", "1.0"))
        BlkVer.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "BlkYsc", "1.0"))
        BlkElv.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "BlkZsc", "1.0"))
        BlkRot.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "BlkRot", "0.0"))

        LeaGrp.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "LeaGrp", "1"))

        LeaHor.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "LeaAli", "1"))

        LeaBub.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "LeaBub", "1.3"))
        LeaArr.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "LeaArr", "0.35"))
        LeaPrx.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "LeaPrx", "E:"))
        LeaPry.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "LeaPry", "N:"))

        DisSuf.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "DisSuf", "'"))

        WipImg.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "WipImg", "WIPEOUT.BMP"))

        HovIni.Checked = CBool(RegGetValue("ToolPac", "Hover", "HovIni", False))

        ' Each hover field passes its own current value as the default, so a field keeps what it
        ' held before loading when nothing is stored. Stored names differ from field names, for
        ' example "LwpStr" fills HovLwp.
        HovArc = CStr(RegGetValue("ToolPac", "Hover", "ArcStr", HovArc))
        HovCir = CStr(RegGetValue("ToolPac", "Hover", "CirStr", HovCir))
        HovFac = CStr(RegGetValue("ToolPac", "Hover", "FacStr", HovFac))
        HovImg = CStr(RegGetValue("ToolPac", "Hover", "ImgStr", HovImg))
        HovIns = CStr(RegGetValue("ToolPac", "Hover", "InsStr", HovIns))
        HovLin = CStr(RegGetValue("ToolPac", "Hover", "LinStr", HovLin))
        HovLwp = CStr(RegGetValue("ToolPac", "Hover", "LwpStr", HovLwp))
        HovMtx = CStr(RegGetValue("ToolPac", "Hover", "MtxStr", HovMtx))
        HovPl2 = CStr(RegGetValue("ToolPac", "Hover", "Pl2Str", HovPl2))
        HovPl3 = CStr(RegGetValue("ToolPac", "Hover", "Pl3Str", HovPl3))
        HovPnt = CStr(RegGetValue("ToolPac", "Hover", "PntStr", HovPnt))
        HovSo3 = CStr(RegGetValue("ToolPac", "Hover", "So3Str", HovSo3))
        HovSpl = CStr(RegGetValue("ToolPac", "Hover", "SplStr", HovSpl))
        HovTbl = CStr(RegGetValue("ToolPac", "Hover", "TblStr", HovTbl))
        HovTxt = CStr(RegGetValue("ToolPac", "Hover", "TxtStr", HovTxt))

        ' The two radio buttons share one stored flag: True, or a missing value, selects HovNes,
        ' and False selects HovPri.
        If CBool(RegGetValue("ToolPac", "Hover", "UseNes", True)) Then
            HovNes.Checked = True
        Else
            HovPri.Checked = True
        End If
        ' Selects the first entity type so the list starts with a current entry.
        HovLst.SelectedIndex = 0

        ' Read as an Object and matched against 1 and 2; any other value leaves both layer options
        ' unchecked.
        Dim IsoVal As Object = RegGetValue("ToolPac", "AppGenSet", "IsoMth", 1)
        Select Case IsoVal
            Case 1 : LayFrz.Checked = True
            Case 2 : LayOff.Checked = True
        End Select

        ' This option comes from AppDefault rather than from RegGetValue.
        LayLit.Checked = AppDefault.LayLitObj

        CmdTog.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "ReaCmdLay", "0"))

        ' Each line of CmdLayer.dat is split on "¦". A line with fewer than two fields is skipped,
        ' and any fields after the second are ignored. Encoding.Default reads the file in the
        ' system's default code page.
        Dim DatFil As String = My.Application.Info.DirectoryPath & "\Data\CmdLayer.dat"
        If File.Exists(DatFil) Then

            Using Rdr As New StreamReader(DatFil, Encoding.Default)

                Do While Rdr.Peek >= 0

                    Dim Ary() As String = Rdr.ReadLine.Split("¦"c)
                    If Ary.Length > 1 Then CmdGrd.Rows.Add({Ary(0), Ary(1)})

                Loop

                Rdr.Close()

            End Using

        End If

        ReaAutSnk.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "ReaAutSnk", False))
        ReaAutSol.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "ReaAutSol", False))
        ReaAutImg.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "ReaAutImg", False))
        ReaAutHat.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "ReaAutHat", False))

        ReaBlkDuo.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "ReaBlkDuo", False))
        ReaBlkDus.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "ReaBlkDus", False))

        ReaLayOut.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "ReaLayOut", False))
        ReaLayBeg.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "ReaLayBeg", False))
        ReaLayEnd.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "ReaLayEnd", False))

        ReaLogMod.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "ReaLogMod", False))

        ReaUpdMtx.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "ReaUpdMtx", False))

        ReaSavPur.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "ReaSavPur", False))
        ReaZomExt.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "ReaZomExt", False))

        ReaSavDwg.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "ReaSavDwg", False))

        ReaSavCnt.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "ReaSavCnt", "50"))

        Dim Col As DataGridViewComboBoxColumn = CType(VarGrd.Columns("_Variable"), DataGridViewComboBoxColumn)
        ' Only system variables not marked read-only are offered in the grid's variable column, so
        ' the grid lists only names that can be set.
        For Each Var In DwgVariables.GetSysVarNames()
            If Var.Value.RedOnl = False Then Col.Items.Add(Var.Key)
        Next

        ' AppPth and VarFil are set here for later use by the rest of the form.
        AppPth = My.Application.Info.DirectoryPath
        LodVar.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "LodVar", False))
        VarFil = AppPth & "\Data\toolpac.vsf"

        If File.Exists(VarFil) Then

            Using Rdr As New StreamReader(VarFil, Encoding.Default)

                Do While Rdr.Peek >= 0

                    ' Each line of toolpac.vsf gives a variable name in its first field and the
                    ' value in its second.
                    Dim Ary() As String = Rdr.ReadLine.Split("¦"c)
                    VarGrd.Rows.Add({Ary(0), Ary(1)})

                Loop

                Rdr.Close()

            End Using

        End If

        ' When FrmOpt passes IsValid, its tab is opened and FrmOpt is then cleared, so the request
        ' applies to this one load.
        If FrmOpt IsNot Nothing AndAlso FrmOpt.IsValid Then

            TabCon.SelectedTab = TabCon.TabPages.Item(FrmOpt)
            FrmOpt = ""

        End If

        ' Cleared last, so the ReaSavDwg check set during loading does not raise the warning
        ' below.
        IsInit = False

    End Sub
    ''' <summary>
    ''' Shows the warning only when the user turns the option on after loading; turning it off, or
    ''' restoring it during load, stays silent.
    ''' </summary>
    Private Sub SavDwg_CheckedChanged(sender As Object, e As EventArgs) Handles ReaSavDwg.CheckedChanged

        If IsInit = False AndAlso ReaSavDwg.Checked = True Then
            Dim Msg As String = ""
            Msg += "Use this option with extreme caution,  " & vbCrLf
            Msg += "it will save *every* drawing after the" & vbCrLf
            Msg += "command count is reached, which may" & vbCrLf
            Msg += "not be desirable!" & vbCrLf
            Msg += "" & vbCrLf
            Msg += "It is *highly* recommended that you" & vbCrLf
            Msg += "turn this option off and restart" & vbCrLf
            Msg += "AutoCAD before running scripts." & vbCrLf
            MsgBox(Msg, MsgBoxStyle.Exclamation, "ToolPac Save Command Count")
        End If

    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ActEdt.ShowHelp("!config")
    End Sub
    Private Sub VarAdd_Click(sender As Object, e As EventArgs) Handles VarAdd.Click

        VarGrd.RowAdd()

    End Sub

    Private Sub VarDel_Click(sender As Object, e As EventArgs) Handles VarDel.Click

        VarGrd.RowDelete()

    End Sub
    Private Sub VarGet_Click(sender As Object, e As EventArgs) Handles VarGet.Click

        ' An empty grid has no current row, so the handler stops there. EndEdit commits any
        ' pending edit so the variable name read from column 0 is the one just typed.
        If VarGrd.RowCount <= 0 Then Exit Sub
        VarGrd.EndEdit()
        Dim Val As String = ""
        ' The value is fetched live from the host application using the name in column 0 of the
        ' current row.
        Dim Vrb As Object = Core.Application.GetSystemVariable(CStr(VarGrd.Item(0, VarGrd.CurrentRow.Index).Value))
        Select Case VarType(Vrb)
            ' Plain doubles go through FormatSig with 16; integer and string values are used as
            ' they are.
            Case VariantType.Double : Val = FormatSig(CDbl(Vrb), 16)
            Case VariantType.Short, VariantType.Integer, VariantType.Long, VariantType.String : Val = CStr(Vrb)
            ' VariantType.Array Or VariantType.Double marks an array of doubles. Two elements are
            ' joined by a comma, and a third is added when UBound is 2; for example, elements 1, 2
            ' and 3 give the three formatted numbers separated by commas.
            Case VariantType.Array Or VariantType.Double : Val = FormatSig(CDbl(Vrb(0)), 16) & "," & FormatSig(CDbl(Vrb(1)), 16)
                If UBound(Vrb) = 2 Then Val = Val & "," & FormatSig(CDbl(Vrb(2)), 16)
            ' For any other type Val stays "", so the empty string is written to column 1 after
            ' the message.
            Case Else : MsgBox("Unrecognized Variable Type - Contact AlreMex!", MsgBoxStyle.Exclamation)
        End Select
        VarGrd.Item(1, VarGrd.CurrentRow.Index).Value = Val

    End Sub
    Private Sub VarGrd_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles VarGrd.CellValueChanged

        ' Marks the grid as changed on any cell edit, including rows added with RowAdd and values
        ' filled in by VarGet.
        VarChg = True

    End Sub
    Private Sub VarPrt_Click(sender As Object, e As EventArgs) Handles VarPrt.Click
        VarGrd.SendToBrowser()
    End Sub
    Private Sub VarSrt_Click(sender As Object, e As EventArgs) Handles VarSrt.Click
        ' Sorts the variable grid on column 0, passing "A" as the order argument.
        SupExtDataGrid.Sort(VarGrd, 0, "A")
    End Sub
    Private Sub WipSel_Click(sender As Object, e As EventArgs) Handles WipSel.Click

        ' The list of image types comes from SupExtImage.ImageFilters.
        Dim Dlg As New OpenFileDialog
        Dlg.Filter = SupExtImage.ImageFilters()
        Dlg.Title = "Select Image File"

        ' Only an OK result replaces the image path, so cancelling keeps the previous value.
        If Dlg.ShowDialog = DialogResult.OK Then
            WipImg.Text = Dlg.FileName
        End If

    End Sub

End Class
