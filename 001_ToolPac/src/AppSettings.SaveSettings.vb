' Saves the settings dialog when Accept is pressed: each option control's value is written to the
' registry under ToolPac, in the AppGenSet or Hover section. The command-layer and variable grids
' are written as text files, one row per line, with the two cells joined by "¦". The hover strings
' come from AppSupport fields rather than from controls, so whatever those fields hold at that
' moment is what gets stored. Cancel closes the form without writing anything. Accept closes the
' form after its writes, even when the save-count entry is rejected.
Imports System.IO
Partial Public Class AppSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that handlers in any part of this partial class can attach to these
    ''' controls with a Handles clause.
    ''' </summary>
    Public WithEvents DatFrm As System.Windows.Forms.GroupBox
    Public WithEvents ReaBlkDuo As System.Windows.Forms.CheckBox
    Public WithEvents ReaBlkDus As System.Windows.Forms.CheckBox
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents HtmSiz As System.Windows.Forms.ComboBox
    Public WithEvents ReaUpdMtx As System.Windows.Forms.CheckBox
    Public WithEvents DocFrm As System.Windows.Forms.GroupBox
    Public WithEvents LnkUpd As System.Windows.Forms.CheckBox
    Public WithEvents LnkRel As System.Windows.Forms.CheckBox
    Public WithEvents LnkLok As System.Windows.Forms.CheckBox

    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click


        ' Some check boxes are stored as their Boolean value and others, such as LodQks, as the
        ' string "1" or "0", so code that reads a key back must expect the same form it was
        ' written in.
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "DwgLsp", DwgLsp.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LodQks", IIf(LodQks.Checked, "1", "0"))
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmBrd", HtmBrd.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmFnt", HtmFnt.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmPad", HtmPad.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmSiz", HtmSiz.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "IntDat", IIf(IntDat.Checked, "1", "0"))
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "CsvChr", CsvChr.Text)
        ' If none of the three filter options is checked, FltMth is stored as an empty string. If
        ' more than one were checked, the last test wins, so FltRec beats FltDro, which beats
        ' FltCpy.
        Dim DatFlt As String = ""
        If FltCpy.Checked Then DatFlt = "1"
        If FltDro.Checked Then DatFlt = "2"
        If FltRec.Checked Then DatFlt = "3"
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "FltMth", DatFlt)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LnkLok", LnkLok.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LnkRel", LnkRel.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LnkUpd", LnkUpd.Checked)

        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "BlkPmt", IIf(BlockPrompt.Checked, "1", "0"))
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "BlkXsc", BlkHor.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "BlkYsc", BlkVer.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "BlkZsc", BlkElv.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "BlkRot", BlkRot.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LeaGrp", IIf(LeaGrp.Checked, "1", "0"))
        ' LeaAli is "1" when horizontal alignment is chosen and "0" for any other choice.
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LeaAli", IIf(LeaHor.Checked, "1", "0"))
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LeaBub", LeaBub.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LeaArr", LeaArr.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LeaPrx", LeaPrx.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LeaPry", LeaPry.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "DisSuf", DisSuf.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "WipImg", WipImg.Text)
        SupExtRegistry.RegPutValue("ToolPac", "Hover", "HovIni", HovIni.Checked) ' re-initialization 
        SupExtRegistry.RegPutValue("ToolPac", "Hover", "ArcStr", AppSupport.HovArc)
        SupExtRegistry.RegPutValue("ToolPac", "Hover", "CirStr", AppSupport.HovCir)
        SupExtRegistry.RegPutValue("ToolPac", "Hover", "FacStr", AppSupport.HovFac)
        SupExtRegistry.RegPutValue("ToolPac", "Hover", "ImgStr", AppSupport.HovImg)
        SupExtRegistry.RegPutValue("ToolPac", "Hover", "InsStr", AppSupport.HovIns)
        SupExtRegistry.RegPutValue("ToolPac", "Hover", "LinStr", AppSupport.HovLin)
        SupExtRegistry.RegPutValue("ToolPac", "Hover", "LwpStr", AppSupport.HovLwp)
        SupExtRegistry.RegPutValue("ToolPac", "Hover", "MtxStr", AppSupport.HovMtx)
        SupExtRegistry.RegPutValue("ToolPac", "Hover", "Pl2Str", AppSupport.HovPl2)
        SupExtRegistry.RegPutValue("ToolPac", "Hover", "Pl3Str", AppSupport.HovPl3)
        SupExtRegistry.RegPutValue("ToolPac", "Hover", "PntStr", AppSupport.HovPnt)
        SupExtRegistry.RegPutValue("ToolPac", "Hover", "So3Str", AppSupport.HovSo3)
        SupExtRegistry.RegPutValue("ToolPac", "Hover", "SplStr", AppSupport.HovSpl)
        SupExtRegistry.RegPutValue("ToolPac", "Hover", "TblStr", AppSupport.HovTbl)
        SupExtRegistry.RegPutValue("ToolPac", "Hover", "TxtStr", AppSupport.HovTxt)
        If HovNes.Checked = True Then
            SupExtRegistry.RegPutValue("ToolPac", "Hover", "UseNes", True)
        Else
            SupExtRegistry.RegPutValue("ToolPac", "Hover", "UseNes", False)
        End If
        ' IsoMth is stored as the Integer 1 when freezing is chosen and 2 otherwise, unlike the
        ' "1"/"0" strings used above.
        If LayFrz.Checked Then
            SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "IsoMth", Int(1))
        Else
            SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "IsoMth", Int(2))
        End If
        ' This setting is only kept in memory on AppDefault and is not written to the registry
        ' here.
        AppDefault.LayLitObj = LayLit.Checked

        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaCmdLay", IIf(CmdTog.Checked, "1", "0"))
        ' A grid with only its new-entry row writes an empty CmdLayer.dat, so clearing all rows
        ' and accepting clears the file too.
        If CmdGrd.RowCount > 0 Then
            Dim FilNam As String = My.Application.Info.DirectoryPath & "/Data/CmdLayer.dat"
            ' Opening with append set to False truncates any existing file, and the text is
            ' written in the system's default encoding.
            Using FilStrBlk As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                ' The loop stops before the last row. For example, with two entries plus the
                ' new-entry row, RowCount is 3 and Ind runs from 0 to 1; with only the new-entry
                ' row it runs from 0 to -1 and writes nothing.
                For Ind As Integer = 0 To CmdGrd.RowCount - 2
                    ' An empty cell has a Value of Nothing, which concatenates as empty text, so a
                    ' half-filled row still writes a line with "¦" in it.
                    FilStrBlk.WriteLine(CmdGrd.Item(0, Ind).Value & "¦" & CmdGrd.Item(1, Ind).Value)
                Next
                FilStrBlk.Close()
            End Using
        End If

        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaAutSnk", ReaAutSnk.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaAutSol", ReaAutSol.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaAutImg", ReaAutImg.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaAutHat", ReaAutHat.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaBlkDuo", ReaBlkDuo.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaBlkDus", ReaBlkDus.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaLayOut", ReaLayOut.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaLayBeg", ReaLayBeg.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaLayEnd", ReaLayEnd.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaLogMod", ReaLogMod.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaUpdMtx", ReaUpdMtx.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaSavPur", ReaSavPur.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaZomExt", ReaZomExt.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaSavDwg", ReaSavDwg.Checked)
        ' Only counts from 5 to 500, both included, are stored. Out-of-range input keeps the
        ' previous registry value, and the dialog still closes. Text that is not a number is
        ' treated the same way as an out-of-range count.
        If Not IsNumeric(ReaSavCnt.Text) OrElse CDbl(ReaSavCnt.Text) < 5 OrElse CDbl(ReaSavCnt.Text) > 500 Then
            MsgBox("Invalid Command Count, Entry Ignored!")
        Else
            ' The text is stored exactly as typed, so an entry such as "25.5" passes the range
            ' check and is saved with its decimal part.
            SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaSavCnt", ReaSavCnt.Text)
        End If
        ' Save variables
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LodVar", IIf(LodVar.Checked, "1", "0"))
        ' The variable file is rewritten only when VarChg is True; otherwise the file on disk is
        ' left as it was, whatever the grid now shows.
        If VarChg = True Then
            ' When no file has been chosen, the default path is assigned to VarFil itself, so
            ' later saves reuse it.
            If VarFil.Length = 0 Then VarFil = AppPth & "/Data/toolpac.vsf"
            Using FilStrVar As New StreamWriter(VarFil, False, System.Text.Encoding.Default)
                Dim VarTyp As String
                Dim VarNam As String
                Dim Ind As Short
                ' The loop skips the last row, as in the command grid, and the bound is converted
                ' to Short to match the counter.
                For Ind = 0 To CShort(VarGrd.RowCount - 2)
                    ' CStr turns an empty cell's Nothing into an empty string, so the line is
                    ' still written.
                    VarTyp = CStr(VarGrd.Item(0, Ind).Value)
                    VarNam = CStr(VarGrd.Item(1, Ind).Value)
                    FilStrVar.WriteLine(VarTyp & "¦" & VarNam)
                Next
            End Using
        End If
        Close()
    End Sub
    ''' <summary>
    ''' Nothing is written and LayLitObj is left unchanged, so every edit made in the dialog,
    ''' including a cleared command grid, is discarded.
    ''' </summary>
    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' This only empties the grid. CmdLayer.dat is rewritten, empty, when Accept is pressed.
    ''' </summary>
    Private Sub CmdClr_Click(sender As System.Object, e As System.EventArgs) Handles CmdClr.Click
        CmdGrd.Rows.Clear()
    End Sub

End Class
