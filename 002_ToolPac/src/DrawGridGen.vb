' Draws a labelled coordinate grid over a rectangular window as one anonymous block placed in
' model space. The dialog restores its settings from the registry on load, and lets the user fill
' the window from the drawing extents, the drawing limits or two picked corners. It saves the
' settings again only when Accept has set an OK result. Accept builds each line and label relative
' to the window's lower-left corner, writes them into the block, and inserts the block at that
' corner so the grid lands back on true coordinates.
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports CadApp = IntelliCAD.ApplicationServices.Core.Application

Public Class DrawGridGen
    ''' <summary>
    ''' Key under the ToolPac registry section for this dialog's saved settings; the same key is
    ''' passed as the help topic.
    ''' </summary>
    Private ObjKey As String = "DrwGrdGen"    'registry key for storing program preferences

    ''' <summary>
    ''' Builds the grid in three optional passes (easting lines, northing lines, border) into one
    ''' list, then writes the list as a block and inserts it.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If LowEas.Text.Length = 0 Or HghEas.Text.Length = 0 Or LowNor.Text.Length = 0 Or HghNor.Text.Length = 0 Then
            MsgBox("No Grid Window Designated", MsgBoxStyle.Exclamation, Me.Text)
            ' Clears the result so a validation failure is not treated as an accepted dialog and
            ' no settings are saved on close.
            DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If

        Dim TmpLst As New List(Of Object)
        ' The block name is obtained first because every collected object is written into this
        ' block.
        Dim BlkNam As String = GenOther.BlockAddAnonX
        Dim SmpLin As New GenTypeDef.DsLineX
        Dim SmpTxt As New GenTypeDef.DsMtextX

        ' Layer 0 and color 0 (ByBlock) let the block contents follow the layer and color given to
        ' the insert.
        SmpLin.Layer = "0" : SmpLin.Color = 0
        SmpTxt.Layer = "0" : SmpTxt.Color = 0
        SmpTxt.Height = CDbl(TxtSiz.Text)
        SmpTxt.Style = IIf(UseSty.SelectedIndex > -1, UseSty.Text, "")
        ' The decimal count is kept in the Tag and reused by both label format calls below.
        NumDec.Tag = CInt(NumDec.Text)

        ' Ticks and line overruns extend half the tick size each way, e.g. TicSiz 10 gives EtcLim
        ' 5.
        Dim EtcLim As Double = CDbl(TicSiz.Text) / 2
        Dim HorOrg As Double = CDbl(LowEas.Text)
        Dim HorEnd As Double = CDbl(HghEas.Text)
        Dim HorInc As Double = CDbl(HorInt.Text)
        Dim HorLow As Double = CDbl(LowNor.Text)
        Dim HorHgh As Double = CDbl(HghNor.Text)
        Dim VerInc As Double = CDbl(VerInt.Text)


        ' Example: eastings 1000 to 1300 step 100 give X = 0, 100, 200, 300 in block space; the
        ' last value is reached only if the repeated additions land on it exactly.
        If HorDrw.Checked Then
        For HorLoc As Double = HorOrg To HorEnd Step HorInc
            SmpLin.BegPnt.X = HorLoc - HorOrg
            SmpLin.EndPnt.X = HorLoc - HorOrg

            If IntLin.Checked Then
                ' Full line from 5 units below the window to 5 units above it (with EtcLim 5), in
                ' block space where the bottom is Y = 0.
                SmpLin.BegPnt.Y = HorLow - EtcLim - HorLow
                SmpLin.EndPnt.Y = HorHgh + EtcLim - HorLow
                TmpLst.Add(SmpLin)
            Else
                ' Tick mode draws a short vertical stroke at each northing crossing instead of one
                ' continuous line.
                For VerLoc As Double = HorLow To HorHgh Step VerInc
                    SmpLin.BegPnt.Y = VerLoc - HorLow - EtcLim
                    SmpLin.EndPnt.Y = VerLoc - HorLow + EtcLim
                    TmpLst.Add(SmpLin)
                Next
            End If
            SmpTxt.InsPnt.X = HorLoc - HorOrg
            SmpTxt.Text = HorPre.Text _
                & Format(HorLoc, SupGenFormat.FormatStr(NumDec.Tag, UseCom.Checked)) _
                & HorSuf.Text

            ' The label sits below the bottom overrun; with EtcLim 5 and text height 10 its
            ' top-center is at Y = -5 - 9 = -14.
            If LabBot.Checked Then
                SmpTxt.Attach = AttachmentPoint.TopCenter
                SmpTxt.InsPnt.Y = HorLow - HorLow - EtcLim - SmpTxt.Height * 0.9
                TmpLst.Add(SmpTxt)
            End If

            ' A bottom-center attachment keeps the top label growing upward, away from the grid.
            If LabTop.Checked Then
                SmpTxt.Attach = AttachmentPoint.BottomCenter
                SmpTxt.InsPnt.Y = HorHgh - HorLow + EtcLim + SmpTxt.Height * 0.9
                TmpLst.Add(SmpTxt)
            End If
        Next
        End If

        ' Mirrors the easting pass with axes swapped; the loop variable runs over northings
        ' despite its name.
        If VerDrw.Checked Then
        For HorLoc As Double = HorLow To HorHgh Step VerInc
            SmpLin.BegPnt.Y = HorLoc - HorLow
            SmpLin.EndPnt.Y = HorLoc - HorLow

            If IntLin.Checked Then
                SmpLin.BegPnt.X = HorOrg - EtcLim - HorOrg
                SmpLin.EndPnt.X = HorEnd + EtcLim - HorOrg
                TmpLst.Add(SmpLin)
            Else
                ' Short horizontal strokes at each easting crossing, matching the vertical strokes
                ' of the first pass.
                For VerLoc As Double = HorOrg To HorEnd Step HorInc
                    SmpLin.BegPnt.X = VerLoc - HorOrg - EtcLim
                    SmpLin.EndPnt.X = VerLoc - HorOrg + EtcLim
                    TmpLst.Add(SmpLin)
                Next
            End If

            SmpTxt.InsPnt.Y = HorLoc - HorLow
            SmpTxt.Text = VerPre.Text _
                & Format(HorLoc, SupGenFormat.FormatStr(NumDec.Tag, UseCom.Checked)) _
                & VerSuf.Text

            ' A middle-right attachment keeps left labels ending a fixed gap from the line
            ' overrun, whatever the text length.
            If LabLft.Checked Then
                SmpTxt.Attach = AttachmentPoint.MiddleRight
                SmpTxt.InsPnt.X = HorOrg - HorOrg - EtcLim - SmpTxt.Height * 0.9
                TmpLst.Add(SmpTxt)
            End If

            If LabRgt.Checked Then
                SmpTxt.Attach = AttachmentPoint.MiddleLeft
                SmpTxt.InsPnt.X = HorEnd - HorOrg + EtcLim + SmpTxt.Height * 0.9
                TmpLst.Add(SmpTxt)
            End If
        Next
        End If

        ' Tick mode draws no full lines, so the window outline is added as four edges going
        ' counterclockwise from the origin.
        If IntTic.Checked Then
            SmpLin.BegPnt.X = 0
            SmpLin.BegPnt.Y = 0
            SmpLin.EndPnt.X = 0
            SmpLin.EndPnt.Y = HorHgh - HorLow
            TmpLst.Add(SmpLin)

            SmpLin.BegPnt = SmpLin.EndPnt
            SmpLin.EndPnt.X = HorEnd - HorOrg
            SmpLin.EndPnt.Y = HorHgh - HorLow
            TmpLst.Add(SmpLin)

            SmpLin.BegPnt = SmpLin.EndPnt
            SmpLin.EndPnt.X = HorEnd - HorOrg
            SmpLin.EndPnt.Y = 0
            TmpLst.Add(SmpLin)

            ' The start is overwritten with the origin, so this edge runs from (0,0) to (width,0)
            ' and closes the rectangle.
            SmpLin.BegPnt = SmpLin.EndPnt
            SmpLin.BegPnt.X = 0
            SmpLin.BegPnt.Y = 0
            TmpLst.Add(SmpLin)
        End If


        Dim IdsTmp As GenTypeDef.DsInsertX
        ' Writes the collected lines and text into the named block in the active database.
        GenDrawObjs.DbDrawObjects(SupExtDatabase.ActDbs, BlkNam, TmpLst, "DSMW_XDATA")

        IdsTmp = New GenTypeDef.DsInsertX
        IdsTmp.BlkNam = BlkNam
        ' Inserting at the window's lower-left corner undoes the subtraction applied to every
        ' coordinate above.
        IdsTmp.InsPnt = GenTypeDef.XYZ2PNT(HorOrg, HorLow, 0)
        IdsTmp.Scale = GenTypeDef.XYZ2PNT(1, 1, 1)
        IdsTmp.Layer = IIf(UseLay.SelectedIndex > -1, UseLay.Text, SupExtEditor.ActiveLayer)
        ' Color 256 is ByLayer, so the insert takes the chosen layer's color.
        IdsTmp.Color = 256
        GenOther.InsertAddX("Model", IdsTmp, Nothing)

        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the window from the current drawing extents; minimum corners are rounded with the
    ''' negated interval and maximum corners with the positive one.
    ''' </summary>
    Private Sub CrdExt_Click(sender As Object, e As EventArgs) Handles CrdExt.Click
        Dim Ext3d As Extents3d = SupExtEditor.Extents(SupExtEditor.ActEdt)
        LowEas.Text = Ext3d.MinPoint.X.RoundBy(-HorInt.Text.ToInteger)
        LowNor.Text = Ext3d.MinPoint.Y.RoundBy(-VerInt.Text.ToInteger)
        HghEas.Text = Ext3d.MaxPoint.X.RoundBy(+HorInt.Text.ToInteger)
        HghNor.Text = Ext3d.MaxPoint.Y.RoundBy(+VerInt.Text.ToInteger)
    End Sub

    ''' <summary>
    ''' Same as the extents option but uses the LIMMIN and LIMMAX system variables, indexed
    ''' late-bound with 0 for X and 1 for Y.
    ''' </summary>
    Private Sub CrdLim_Click(sender As Object, e As EventArgs) Handles CrdLim.Click
        Dim LimMin As Object = CadApp.GetSystemVariable("LIMMIN")
        Dim LimMax As Object = CadApp.GetSystemVariable("LIMMAX")
        LowEas.Text = LimMin(0).RoundBy(-HorInt.Text.ToInteger)
        LowNor.Text = LimMin(1).RoundBy(-VerInt.Text.ToInteger)
        HghEas.Text = LimMax(0).RoundBy(+HorInt.Text.ToInteger)
        HghNor.Text = LimMax(1).RoundBy(+VerInt.Text.ToInteger)
    End Sub

    ''' <summary>
    ''' Hides the dialog while the user picks two corners on screen, then shows it again.
    ''' </summary>
    Private Sub CrdPik_Click(sender As Object, e As EventArgs) Handles CrdPik.Click
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        Dim PikOrg As GenTypeDef.PointXYZ, PikEnd As GenTypeDef.PointXYZ, PikCor As GenTypeDef.PointXYZ
        ' The current snap mode and snap unit are saved so they can be restored after picking. The snap unit is set
        ' to the intervals so the corners land on grid values.
        Dim PkActsta As Short = CadApp.GetSystemVariable("SNAPMODE")
        Dim PkSnpUnt As Object = CadApp.GetSystemVariable("SNAPUNIT")
        CadApp.SetSystemVariable("SNAPMODE", CShort(1))
        CadApp.SetSystemVariable("SNAPUNIT", New Point2d(CDbl(HorInt.Text), CDbl(VerInt.Text)))
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "Snap Temporarily Set (" + HorInt.Text + "," + VerInt.Text + ")", True)

        ' PikEnd receives the first corner and is the base point for the rubber-band corner
        ' prompt.
        If AcdApp.PmtGetPoint("First Corner: ", PikOrg, PikEnd, False, False) Then
            If AcdApp.PmtGetCorner("Other Corner: ", PikEnd, PikCor) Then
                ' Min and Max order the corners, so the picks can be made in any direction; if
                ' either prompt is cancelled the fields stay unchanged.
                LowEas.Text = Math.Min(PikEnd.X, PikCor.X)
                LowNor.Text = Math.Min(PikEnd.Y, PikCor.Y)
                HghEas.Text = Math.Max(PikEnd.X, PikCor.X)
                HghNor.Text = Math.Max(PikEnd.Y, PikCor.Y)
            End If
        End If

        ' Restored whether or not the picks succeeded, so the user's snap settings are not left
        ' changed.
        CadApp.SetSystemVariable("SNAPMODE", PkActsta)
        CadApp.SetSystemVariable("SNAPUNIT", PkSnpUnt)
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' Disables the easting interval, prefix and suffix when easting lines are off, and greys their
    ''' background to match the form.
    ''' </summary>
    Private Sub HorDrw_CheckedChanged(sender As Object, e As EventArgs) Handles HorDrw.CheckedChanged
        HorInt.Enabled = HorDrw.Checked
        HorPre.Enabled = HorDrw.Checked
        HorSuf.Enabled = HorDrw.Checked

        If HorDrw.Checked Then
            HorInt.BackColor = SystemColors.Window
            HorPre.BackColor = SystemColors.Window
            HorSuf.BackColor = SystemColors.Window
        Else
            HorInt.BackColor = Me.BackColor
            HorPre.BackColor = Me.BackColor
            HorSuf.BackColor = Me.BackColor
        End If
    End Sub
    Private Sub DrawMapGrid_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only Accept sets OK, so Cancel or closing the window keeps the previously saved
        ' settings.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            RegPutValue("ToolPac", ObjKey, "LabTop", LabTop.Checked)
            RegPutValue("ToolPac", ObjKey, "LabBot", LabBot.Checked)
            RegPutValue("ToolPac", ObjKey, "LabLft", LabLft.Checked)
            RegPutValue("ToolPac", ObjKey, "LabRgt", LabRgt.Checked)
            RegPutValue("ToolPac", ObjKey, "HorDrw", HorDrw.Checked)
            RegPutValue("ToolPac", ObjKey, "HorInt", HorInt.Text)
            RegPutValue("ToolPac", ObjKey, "HorPre", HorPre.Text)
            RegPutValue("ToolPac", ObjKey, "HorSuf", HorSuf.Text)
            RegPutValue("ToolPac", ObjKey, "VerDrw", VerDrw.Checked)
            RegPutValue("ToolPac", ObjKey, "VerInt", VerInt.Text)
            RegPutValue("ToolPac", ObjKey, "VerPre", VerPre.Text)
            RegPutValue("ToolPac", ObjKey, "VerSuf", VerSuf.Text)

            RegPutValue("ToolPac", ObjKey, "TicTop", TicTop.Checked)
            RegPutValue("ToolPac", ObjKey, "TicBot", TicBot.Checked)
            RegPutValue("ToolPac", ObjKey, "TicLft", TicLft.Checked)
            RegPutValue("ToolPac", ObjKey, "TicRgt", TicRgt.Checked)

            RegPutValue("ToolPac", ObjKey, "UseLay", UseLay.Text)
            RegPutValue("ToolPac", ObjKey, "UseSty", UseSty.Text)
            RegPutValue("ToolPac", ObjKey, "TxtSiz", TxtSiz.Text)
            RegPutValue("ToolPac", ObjKey, "NumDec", NumDec.Text)
            RegPutValue("ToolPac", ObjKey, "UseCom", UseCom.Checked)
            RegPutValue("ToolPac", ObjKey, "TicSiz", TicSiz.Text)

            ' The line/tick choice is stored as 1 for full lines and 2 for ticks, matching the
            ' check in the load handler.
            If IntLin.Checked Then
                RegPutValue("ToolPac", ObjKey, "IntOpt", CByte(1))
            Else
                RegPutValue("ToolPac", ObjKey, "IntOpt", CByte(2))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the layer and style lists before the saved values are applied, so the saved style can
    ''' be checked against the list.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        UseLay.Items.AddRange(GenOther.LayerListX(False).ToArray)
        UseSty.Items.AddRange(GenOther.StyleListX(False).ToArray)

        'get values from last use on this computer
        LabTop.Checked = RegGetValue("ToolPac", ObjKey, "LabTop", True)
        LabBot.Checked = RegGetValue("ToolPac", ObjKey, "LabBot", True)
        LabLft.Checked = RegGetValue("ToolPac", ObjKey, "LabLft", True)
        LabRgt.Checked = RegGetValue("ToolPac", ObjKey, "LabRgt", True)
        HorDrw.Checked = RegGetValue("ToolPac", ObjKey, "HorDrw", True)
        HorInt.Text = RegGetValue("ToolPac", ObjKey, "HorInt", "100.00")
        HorPre.Text = RegGetValue("ToolPac", ObjKey, "HorPre", "")
        HorSuf.Text = RegGetValue("ToolPac", ObjKey, "HorSuf", " E")
        VerDrw.Checked = RegGetValue("ToolPac", ObjKey, "VerDrw", True)
        VerInt.Text = RegGetValue("ToolPac", ObjKey, "VerInt", "100.00")
        VerPre.Text = RegGetValue("ToolPac", ObjKey, "VerPre", "")
        VerSuf.Text = RegGetValue("ToolPac", ObjKey, "VerSuf", " N")

        TicTop.Checked = RegGetValue("ToolPac", ObjKey, "TicTop", True)
        TicBot.Checked = RegGetValue("ToolPac", ObjKey, "TicBot", True)
        TicLft.Checked = RegGetValue("ToolPac", ObjKey, "TicLft", True)
        TicRgt.Checked = RegGetValue("ToolPac", ObjKey, "TicRgt", True)

        UseLay.Text = RegGetValue("ToolPac", ObjKey, "UseLay", SupExtEditor.ActiveLayer)
        Dim StyNam As String = RegGetValue("ToolPac", ObjKey, "UseSty", "Standard")
        ' A saved style no longer in the drawing is ignored, leaving the combo empty and Accept
        ' using a blank style.
        If UseSty.Items.Contains(StyNam) Then UseSty.Text = StyNam
        TxtSiz.Text = RegGetValue("ToolPac", ObjKey, "TxtSiz", "10.0")
        NumDec.Text = RegGetValue("ToolPac", ObjKey, "NumDec", "0")
        UseCom.Checked = RegGetValue("ToolPac", ObjKey, "UseCom", False)
        TicSiz.Text = RegGetValue("ToolPac", ObjKey, "TicSiz", "10.0")

        ' Defaults to "2", so ticks are used unless lines were saved on an earlier run.
        If CByte(RegGetValue("ToolPac", ObjKey, "IntOpt", "2")) = 1 Then
            IntLin.Checked = True
        Else
            IntTic.Checked = True
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    ''' <summary>
    ''' Same enabling and colouring as the easting handler, applied to the northing fields.
    ''' </summary>
    Private Sub VerDrw_CheckedChanged(sender As Object, e As EventArgs) Handles VerDrw.CheckedChanged
        VerInt.Enabled = VerDrw.Checked
        VerPre.Enabled = VerDrw.Checked
        VerSuf.Enabled = VerDrw.Checked

        If VerDrw.Checked Then
            VerInt.BackColor = SystemColors.Window
            VerPre.BackColor = SystemColors.Window
            VerSuf.BackColor = SystemColors.Window
        Else
            VerInt.BackColor = Me.BackColor
            VerPre.BackColor = Me.BackColor
            VerSuf.BackColor = Me.BackColor
        End If
    End Sub

End Class
