' Holds the Accept, Cancel and helper handlers of the settings form, partial with the rest of
' AppSettings. Accept copies control states, and the hover template strings held in AppSupport, to
' the registry under "ToolPac", in the "AppGenSet" and "Hover" sections. It also writes the
' command grid and, when VarChg is set, the variable grid to "¦"-delimited text files, then closes
' the form. The command-grid buttons and toggle only change the grid on screen. HovLst loads the
' template for the chosen object type into HovEdt and fills HovFld with the field tags that type
' offers, which HovPst then inserts at the caret.
Option Explicit On
Imports System.Text
Imports System.IO
Partial Public Class AppSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes in a fixed order with no early exit, so one failed write stops the rest and the form
    ''' stays open. Check boxes are stored in mixed forms: some as the Boolean Checked value, some
    ''' as "1"/"0" strings, and IsoMth as an integer. Code reading a key back must expect the form
    ''' used here.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click

        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "DwgLsp", DwgLsp.Checked)
        ' Stored as the string "1" or "0", not as a Boolean like DwgLsp above.
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LodQks", IIf(LodQks.Checked = True, "1", "0"))
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmBrd", HtmBrd.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmFnt", HtmFnt.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmPad", HtmPad.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmSiz", HtmSiz.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "IntDat", IIf(IntDat.Checked = True, "1", "0"))
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "CsvChr", CsvChr.Text)
        ' FltMth starts empty and each checked box overwrites it, so the last check tested wins.
        ' FltCpy and FltRec both checked gives "3", and no box checked saves an empty string.
        Dim SwtTmp As String = ""
        If FltCpy.Checked Then
            SwtTmp = "1"
        End If
        If FltDro.Checked Then
            SwtTmp = "2"
        End If
        If FltRec.Checked Then
            SwtTmp = "3"
        End If
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "FltMth", SwtTmp)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LnkLok", LnkLok.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LnkRel", LnkRel.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LnkUpd", LnkUpd.Checked)

        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "BlkPmt", IIf(BlockPrompt.Checked = True, "1", "0"))
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "BlkXsc", BlkHor.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "BlkYsc", BlkVer.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "BlkZsc", BlkElv.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "BlkRot", BlkRot.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LeaGrp", IIf(LeaGrp.Checked = True, "1", "0"))
        ' The mapping is inverted against the other flags: LeaHor checked saves "0", unchecked
        ' saves "1".
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LeaAli", IIf(LeaHor.Checked = True, "0", "1"))
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LeaBub", LeaBub.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LeaArr", LeaArr.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LeaPrx", LeaPrx.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LeaPry", LeaPry.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "DisSuf", DisSuf.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "WipImg", WipImg.Text)

        ' The template strings come from the shared AppSupport.Hov* values, not from the HovEdt
        ' box. What is saved is whatever those fields hold when Accept is pressed.
        SupExtRegistry.RegPutValue("ToolPac", "Hover", "HovIni", HovIni.Checked)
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

        ' Saves the same Boolean that HovNes.Checked holds, written as a literal True or False.
        If HovNes.Checked Then
            SupExtRegistry.RegPutValue("ToolPac", "Hover", "UseNes", True)
        Else
            SupExtRegistry.RegPutValue("ToolPac", "Hover", "UseNes", False)
        End If

        ' IsoMth is an integer: 1 when LayFrz is checked, 2 for every other state.
        If LayFrz.Checked Then
            SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "IsoMth", Int(1))
        Else
            SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "IsoMth", Int(2))
        End If

        ' Only the in-memory default changes here. This value is not written to the registry in
        ' this handler.
        AppDefault.LayLitObj = LayLit.Checked

        ' The toggle is saved whether or not the grid file below is written.
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaCmdLay", IIf(CmdTog.Checked = True, "1", "0"))
        ' RowCount - 2 leaves out the grid's last row. A grid with only that row writes an empty
        ' CmdLayer.dat, so cleared rows are saved as cleared.
        If CmdGrd.RowCount > 0 Then
            ' Built from the application folder. The second argument False overwrites any existing
            ' file, and Encoding.Default uses the system code page.
            Dim CmdWrt As String = My.Application.Info.DirectoryPath + "\Data\CmdLayer.dat"
            Using CmdStm As New System.IO.StreamWriter(CmdWrt, False, System.Text.Encoding.Default)
                For CmdInc As Integer = 0 To CmdGrd.RowCount - 2
                    ' One line per row: column 0, the "¦" separator, then column 1. A row holding
                    ' "LINE" and "0-Lines" becomes "LINE¦0-Lines".
                    CmdStm.WriteLine(CmdGrd.Item(0, CmdInc).Value & "¦" & CmdGrd.Item(1, CmdInc).Value)
                    '                                            Value1                   Delimiter     Value2
                Next
                CmdStm.Close()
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

        ' Blank or non-numeric text is treated as out of range. A number from 5 to 500 inclusive
        ' is saved. Anything else only shows the message, and the rest of the settings are
        ' still saved.
        Dim SavCnt As Single
        ' If the value passes, the text is saved as typed rather than the parsed number, so "050"
        ' is stored as "050" and "12.5" as "12.5".
        If Not Single.TryParse(ReaSavCnt.Text, SavCnt) OrElse SavCnt < 5 OrElse SavCnt > 500 Then
            MsgBox("Invalid Command Count, Entry Ignored!")
        Else
            SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaSavCnt", ReaSavCnt.Text)
        End If

        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LodVar", IIf(LodVar.Checked = True, "1", "0"))

        ' The variable file is rewritten only when VarChg is set. An empty VarFil falls back to
        ' data\toolpac.vsf under AppPth, and that path stays in the field for later saves.
        If VarChg Then
            If VarFil.Length = 0 Then
                VarFil = AppPth + "\data\toolpac.vsf"
            End If
            Using VarStm As New StreamWriter(VarFil, False, System.Text.Encoding.Default)
                Dim VarNam As String
                Dim VarVal As String
                ' There is no RowCount check here, unlike the command grid. With zero or one row
                ' the upper bound is -2 or -1, the loop never runs, and the file is still created
                ' empty. Rows use the same "¦" layout as CmdLayer.dat.
                For VarInc As Int16 = 0 To CShort(VarGrd.RowCount - 2)
                    VarNam = CStr(VarGrd.Item(0, VarInc).Value)
                    VarVal = CStr(VarGrd.Item(1, VarInc).Value)
                    VarStm.WriteLine(VarNam & "¦" & VarVal)
                Next
            End Using
        End If

        ' Reached only after every registry and file write has run.
        Close()

    End Sub

    ''' <summary>
    ''' Closes without writing anything, so edits made in the controls and grids are dropped.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub CmdClr_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdClr.Click
        ' Empties the grid on screen only. The file is rewritten from the cleared grid when Accept
        ' runs.
        CmdGrd.Rows.Clear()
    End Sub

    Private Sub CmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdAdd.Click
        Call SupExtDataGrid.RowAdd(CmdGrd)
    End Sub

    Private Sub CmdDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdDel.Click
        Call SupExtDataGrid.RowDelete(CmdGrd)
    End Sub

    ''' <summary>
    ''' The grid and its bar follow the check box, so they stay locked while the feature is off.
    ''' </summary>
    Private Sub CmdTog_CheckedChanged(sender As Object, e As EventArgs) Handles CmdTog.CheckedChanged
        CmdGrd.Enabled = CmdTog.Checked
        CmdBar.Enabled = CmdTog.Checked
    End Sub

    Private Sub HovPst_Click(sender As Object, e As EventArgs) Handles HovPst.Click
        ' This inserts the field name at the caret without touching the system clipboard.
        ' Nothing is inserted until a field has been picked.
        If HovFld.Text.Length > 0 Then
            HovEdt.SelectedText = HovFld.Text
        End If
        ' Focus goes back to the editor so typing carries on at the caret, even when nothing was
        ' inserted.
        HovEdt.Focus()
    End Sub

    ''' <summary>
    ''' Starts from the three tags every type shares and adds the tags for the chosen type. It also
    ''' replaces HovEdt's text with that type's stored template, so unsaved edits in the box are
    ''' lost when the selection changes. Text matching no Case leaves HovEdt as it was, and the list
    ''' holds only the three shared tags.
    ''' </summary>
    Private Sub HovLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HovLst.SelectedIndexChanged

        Dim HovCom As New List(Of String) From {
            "<ObjType>",
            "<Color>",
            "<Layer>"
        }

        Select Case HovLst.Text
            Case "3DFace"
                HovCom.AddRange({"<MinElv>", "<MaxElv>"})
                ' The list entry name does not always match the AppSupport field name: "3DFace"
                ' uses HovFac and "Polyline" uses HovLwp.
                HovEdt.Text = AppSupport.HovFac
            Case "Arc"
                HovCom.AddRange({"<CenterX>", "<CenterY>", "<CenterZ>", "<Radius>",
                                       "<Length>", "<Diameter>",
                                       "<StartX>", "<StartY>", "<StartZ>",
                                       "<EndX>", "<EndY>", "<EndZ>",
                                       "<StartAngle>", "<EndAngle>",
                                       "<TotalAngle>"
                                       })

                HovEdt.Text = AppSupport.HovArc
            Case "Circle"
                HovCom.AddRange({"<CenterX>", "<CenterY>", "<CenterZ>", "<Radius>",
                                       "<Diameter>"
                                      })
                HovEdt.Text = AppSupport.HovCir
            Case "Image"
                HovCom.AddRange({"<Brightness>", "<Clipped>",
                                       "<Contrast>", "<Fade>",
                                       "<ScaleX>", "<ScaleY>",
                                       "<Transparent>",
                                       "<ActiveFile>", "<ColorDepth>",
                                       "<FileType>", "<Pixels>",
                                       "<SourceFile>"
                                       })
                HovEdt.Text = AppSupport.HovImg
            Case "Insert"
                HovCom.AddRange({"<Name>",
                                       "<InsertX>", "<InsertY>", "<InsertZ>",
                                       "<Rotation>",
                                        "<XScale>", "<YScale>", "<ZScale>",
                                       "<AttrColl>"
                                       })
                HovEdt.Text = AppSupport.HovIns
            Case "Line"
                HovCom.AddRange({"<StartX>", "<StartY>", "<StartZ>",
                                       "<EndX>", "<EndY>", "<EndZ>",
                                       "<Angle>", "<Length2D>", "<Length3D>"
                                       })
                HovEdt.Text = AppSupport.HovLin
            Case "Mtext"
                HovCom.AddRange({"<Text>", "<Attach>", "<Position>",
                                       "<Height>", "<Width>"
                                       })
                HovEdt.Text = AppSupport.HovMtx
            Case "Point"
                HovCom.AddRange({"<NodeX>", "<NodeY>", "<NodeZ>"})
                HovEdt.Text = AppSupport.HovPnt
            Case "Polyline"
                HovCom.AddRange({"<Area>", "<Closed>", "<Elevation>",
                                       "<HasBulges>", "<HasWidth>",
                                       "<IsPlanar>",
                                       "<Length2D>", "<NumVertices>",
                                       "<PlineGen>", "<Thickness>",
                                       "<Width>"
                                       })
                HovEdt.Text = AppSupport.HovLwp
            ' Offers a subset of the Polyline tags, without the bulge, width and vertex entries.
            Case "Polyline2d"
                HovCom.AddRange({"<Area>", "<Closed>", "<Elevation>",
                                       "<Length2D>", "<IsPlanar>",
                                       "<Thickness>"
                                       })
                HovEdt.Text = AppSupport.HovPl2
            Case "Polyline3d"
                HovCom.AddRange({"<Area>", "<Closed>",
                                       "<Length2D>", "<IsPlanar>",
                                       "<MinElv>", "<MaxElv>"
                                       })
                HovEdt.Text = AppSupport.HovPl3
            Case "Solid3d"
                HovCom.AddRange({"<Area>", "<Centroid>",
                                       "<MomentsOfIntertia>",
                                       "<PrincipalMoments>",
                                       "<ProductsOfIntertia>",
                                       "<RadiiOfGyration>", "<Volume>"
                                       })
                HovEdt.Text = AppSupport.HovSo3
            Case "Spline"
                HovCom.AddRange({"<Area>", "<Closed>",
                                       "<HasFitData>", "<IsPeriodic>",
                                       "<IsPlanar>", "<IsRational>",
                                       "<Length2D>", "<MinElv>", "<MaxElv>",
                                       "<NumControlPts>", "<NumFitPnts>"
                                       })
                HovEdt.Text = AppSupport.HovSpl
            Case "Table"
                HovCom.AddRange({"<Rows>", "<Cols>"})
                HovEdt.Text = AppSupport.HovTbl
            Case "Text"
                HovCom.AddRange({"<Text>", "<Position>", "<Height>"})
                HovEdt.Text = AppSupport.HovTxt
        End Select

        ' Sorted alphabetically, so the shared tags fall among the type tags. For "Circle" the
        ' order is <CenterX>, <CenterY>, <CenterZ>, <Color>, <Diameter>, and so on.
        HovCom.Sort()
        ' The items are cleared first so tags from the previously chosen type do not remain in the
        ' list.
        HovFld.Items.Clear()
        HovFld.Items.AddRange(HovCom.ToArray)

    End Sub

End Class
