' Dialog that draws a labelled coordinate grid as one block and inserts it into model space. The
' grid window comes from drawing extents, drawing limits or two picked corners. Accept_Click
' builds every line and label relative to the window's lower-left corner, writes them into a new
' anonymous block, then inserts that block at the lower-left corner. The form's settings are read
' from the registry on load and written back on closing only when Accept set the result to OK.
' Cancel and the failed validation paths leave the stored settings unchanged.
Imports ToolPac.GenTypeDef
Imports ToolPac.GenDrawObjs
Imports ToolPac.GenOther
Imports ToolPac.SupExtDatabase
Imports ToolPac.SupExtEditor
Imports ToolPac.SupGenDouble
Imports ToolPac.SupExtStrings
Imports ToolPac.SupExtRegistry
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
''' <summary>
''' Form class; its controls hold the grid window, the intervals, label text and placement, and the
''' line or tic option read by Accept_Click.
''' </summary>
Public Class DrawGridGen
    ''' <summary>
    ''' Registry subkey under "ToolPac" for every saved setting, and also the topic key passed to
    ''' ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "DrwGrdGen"

#Region "Event Procedures"

    ''' <summary>
    ''' Builds the grid in local coordinates, so every X is reduced by the low easting and every Y
    ''' by the low northing. Example: easting 1000 to 1300 at interval 100 gives columns at 1000,
    ''' 1100, 1200 and 1300, drawn at local X 0, 100, 200 and 300. The block is then inserted at
    ''' (1000, low northing).
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' Only empty coordinate fields and zero intervals are caught here.
        If LowEas.Text.Length = 0 Or HghEas.Text.Length = 0 Or LowNor.Text.Length = 0 Or HghNor.Text.Length = 0 Then
            ' Setting DialogResult to None keeps the form open and stops FormClosing from saving
            ' settings.
            MsgBox("No Grid Window Designated", MsgBoxStyle.Exclamation, Me.Text) : Me.DialogResult = DialogResult.None
            Exit Sub
        End If
        If CDbl(HorInt.Text) = 0 Or CDbl(VerInt.Text) = 0 Then
            MsgBox("Grid Interval Cannot Be Zero", MsgBoxStyle.Exclamation, Me.Text) : Me.DialogResult = DialogResult.None
            Exit Sub
        End If

        Dim objDLst As New List(Of Object)
        ' The name returned here is the block that DbDrawObjects fills and that the insert later
        ' refers to.
        Dim objAnon As String = BlockAddAnonX()

        ' Layer "0" with ByBlock color lets the grid take its color from the insert, which uses
        ' the chosen layer with ByLayer color.
        Dim objLine As New DsLineX : With objLine : .Layer = "0" : .Color = ColorByBlock : End With
        Dim objText As New DsMtextX : With objText : .Layer = "0" : .Color = ColorByBlock : .Height = TxtSiz.Text
            .Style = IIf(UseSty.SelectedIndex > -1, UseSty.Text, "") : End With
        ' The decimal count is parsed once and kept in Tag so that each label's FormatStr call
        ' reuses it.
        NumDec.Tag = CInt(NumDec.Text)

        ' Half the tic size is used on each side of a point, so a tic size of 10 extends 5 units
        ' each way.
        Dim objTic As Double = TicSiz.Text / 2 ' Tic Marks Increment ...
        Dim dblLos As Double = LowEas.Text ' Low Column ...
        Dim dblHis As Double = HghEas.Text ' High Column ...
        Dim dblInc As Double = HorInt.Text ' Vertical Lines
        Dim dblRos As Double = LowNor.Text ' Low Row ...
        Dim dblTos As Double = HghNor.Text ' High Row ...
        Dim dblIns As Double = VerInt.Text ' Horizontal Lines

        If HorDrw.Checked Then
        ' The Double For loop stops at the last step not beyond the high value. For 1000 to 1250
        ' step 100, the columns are 1000, 1100 and 1200. A negative interval gives no columns at
        ' all.
        For xi As Double = dblLos To dblHis Step dblInc 'Construct Vertical Lines
            objLine.BegPnt.X = xi - dblLos : objLine.EndPnt.X = xi - dblLos
            If IntLin.Checked = True Then
                ' With full lines, each vertical runs from one half-tic below the window to one
                ' half-tic above it. Example: northing 0 to 500 with tic 10 gives local Y from -5
                ' to 505.
                objLine.BegPnt.Y = dblRos - objTic - dblRos : objLine.EndPnt.Y = dblTos + objTic - dblRos : objDLst.Add(objLine)
            Else
                For yi As Double = dblRos To dblTos Step dblIns
                    ' Without full lines, each column instead gets a short segment centred on
                    ' every row, so a cross forms where it meets the row's segment.
                    objLine.BegPnt.Y = yi - dblRos - objTic : objLine.EndPnt.Y = yi - dblRos + objTic : objDLst.Add(objLine)
                Next
            End If 'Draw Labels

            ' The label shows the world easting xi, not the local offset. Example: "" & "1100" & "
            ' E" gives "1100 E" with the defaults.
            objText.InsPnt.X = xi - dblLos : objText.Text = HorPre.Text & Format(xi, FormatStr(NumDec.Tag, UseCom.Checked)) & HorSuf.Text
            ' Bottom labels sit below the half-tic with a gap of 0.9 text heights. With tic 10 and
            ' height 10, that puts them at local Y -5 - 9 = -14.
            If LabBot.Checked = True Then : objText.Attach = 2 : objText.InsPnt.Y = dblRos - dblRos - objTic - (objText.Height * 0.9) : objDLst.Add(objText) : End If
            If LabTop.Checked = True Then : objText.Attach = 8 : objText.InsPnt.Y = dblTos - dblRos + objTic + (objText.Height * 0.9) : objDLst.Add(objText) : End If
        Next
        End If

        If VerDrw.Checked Then
        ' Rows mirror the column pass with X and Y swapped; the interval is VerInt and the labels
        ' use the vertical prefix and suffix.
        For yi As Double = dblRos To dblTos Step dblIns 'Construct Horizontal Lines
            objLine.BegPnt.Y = yi - dblRos : objLine.EndPnt.Y = yi - dblRos
            If IntLin.Checked = True Then
                objLine.BegPnt.X = dblLos - objTic - dblLos : objLine.EndPnt.X = dblHis + objTic - dblLos : objDLst.Add(objLine)
            Else
                For xi As Double = dblLos To dblHis Step dblInc
                    objLine.BegPnt.X = xi - dblLos - objTic : objLine.EndPnt.X = xi - dblLos + objTic : objDLst.Add(objLine)
                Next
            End If
            'Draw Labels
            objText.InsPnt.Y = yi - dblRos : objText.Text = VerPre.Text & Format(yi, FormatStr(NumDec.Tag, UseCom.Checked)) & VerSuf.Text
            ' Left labels sit at local X -objTic - 0.9 × height, and right labels sit the same
            ' distance beyond the high easting.
            If LabLft.Checked = True Then : objText.Attach = 6 : objText.InsPnt.X = dblLos - dblLos - objTic - (objText.Height * 0.9) : objDLst.Add(objText) : End If
            If LabRgt.Checked = True Then : objText.Attach = 4 : objText.InsPnt.X = dblHis - dblLos + objTic + (objText.Height * 0.9) : objDLst.Add(objText) : End If
        Next
        End If

        ' In tic mode, four segments outline the window so it stays visible without full lines.
        ' Each segment starts where the previous one ended, going up the left side, across the
        ' top, down the right side and back along the bottom to 0,0.
        If IntTic.Checked = True Then
            objLine.BegPnt.X = 0 : objLine.BegPnt.Y = 0 : objLine.EndPnt.X = 0 : objLine.EndPnt.Y = dblTos - dblRos : objDLst.Add(objLine)

            objLine.BegPnt = objLine.EndPnt
            objLine.EndPnt.X = dblHis - dblLos : objLine.EndPnt.Y = dblTos - dblRos : objDLst.Add(objLine)

            objLine.BegPnt = objLine.EndPnt
            objLine.EndPnt.X = dblHis - dblLos : objLine.EndPnt.Y = 0 : objDLst.Add(objLine)

            objLine.BegPnt = objLine.EndPnt
            objLine.BegPnt.X = 0 : objLine.BegPnt.Y = 0 : objDLst.Add(objLine)
        End If

        ' All collected lines and labels are written into the anonymous block, tagged with the
        ' "DSMW_XDATA" name.
        DbDrawObjects(ActDbs, objAnon, objDLst, "DSMW_XDATA")

        Dim objInsert As New DsInsertX
        With objInsert
            .BlkNam = objAnon
            ' The insert point undoes the local offset, so grid coordinates land back at their
            ' world values at scale 1.
            .InsPnt = XYZ2PNT(dblLos, dblRos, 0)
            .Scale = XYZ2PNT(1, 1, 1)
            ' The chosen layer is used only if one is selected in the list; otherwise the current
            ' layer is used.
            .Layer = IIf(UseLay.SelectedIndex > -1, UseLay.Text, ActiveLayer)
            .Color = ColorByLayer
        End With

        Dim oID As Long : oID = InsertAddX("Model", objInsert, Nothing)

        ' Setting OK before Close is what makes FormClosing store the settings.
        DialogResult = DialogResult.OK : Close()

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the window from the current drawing extents. Min corners pass the negated integer
    ''' interval to RoundBy and max corners the positive one, so the two ends are treated
    ''' differently by sign.
    ''' </summary>
    Private Sub CrdExt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CrdExt.Click
        With SupExtEditor.Extents(SupExtEditor.ActEdt())
            LowEas.Text = RoundBy(.MinPoint.X, -SupExtStrings.ToInteger(HorInt.Text))
            LowNor.Text = RoundBy(.MinPoint.Y, -SupExtStrings.ToInteger(VerInt.Text))
            HghEas.Text = RoundBy(.MaxPoint.X, 0 + SupExtStrings.ToInteger(HorInt.Text))
            HghNor.Text = RoundBy(.MaxPoint.Y, 0 + SupExtStrings.ToInteger(VerInt.Text))
        End With
    End Sub

    ''' <summary>
    ''' Same as CrdExt_Click but uses the LIMMIN and LIMMAX system variables, read as X at index 0
    ''' and Y at index 1.
    ''' </summary>
    Private Sub CrdLim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CrdLim.Click
        Dim varLmn = Bricscad.ApplicationServices.Application.GetSystemVariable("LIMMIN")
        Dim varLmx = Bricscad.ApplicationServices.Application.GetSystemVariable("LIMMAX")
        LowEas.Text = varLmn(0).RoundBy(-SupExtStrings.ToInteger(HorInt.Text))
        LowNor.Text = varLmn(1).RoundBy(-SupExtStrings.ToInteger(VerInt.Text))
        HghEas.Text = varLmx(0).RoundBy(0 + SupExtStrings.ToInteger(HorInt.Text))
        HghNor.Text = varLmx(1).RoundBy(0 + SupExtStrings.ToInteger(VerInt.Text))
    End Sub

    ''' <summary>
    ''' The form is hidden for the picks and shown again afterwards. Snap is switched on with
    ''' spacing equal to the two intervals, so the picked corners fall on interval multiples.
    ''' </summary>
    Private Sub CrdPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CrdPik.Click

        SupExtEditor.FormHide(ActEdt(), Me, False)

        Dim LLpnt As New PointXYZ
        Dim UrPnt As New PointXYZ
        Dim dblVar As Short : dblVar = CShort(Bricscad.ApplicationServices.Application.GetSystemVariable("SNAPMODE"))
        Dim varUnit As Object = Bricscad.ApplicationServices.Application.GetSystemVariable("SNAPUNIT")

        Bricscad.ApplicationServices.Application.SetSystemVariable("SNAPMODE", CShort(1))
        Bricscad.ApplicationServices.Application.SetSystemVariable("SNAPUNIT", New Point2d(CDbl(HorInt.Text), CDbl(VerInt.Text)))
        SupExtEditor.EchoString(ActEdt, "Snap Temporarily Set (" & HorInt.Text & "," & VerInt.Text & ")", True)

        ' The second pick is a rubber-band corner from the first. A cancelled first pick skips the
        ' second and leaves the fields unchanged.
        If AcdApp.PmtGetPoint("First Corner: ", New PointXYZ, LLpnt, False, False) = True Then
            If AcdApp.PmtGetCorner("Other Corner: ", LLpnt, UrPnt) = True Then
                ' Min and max let the corners be picked in any order. Picks (500,800) then
                ' (200,300) give low 200,300 and high 500,800.
                LowEas.Text = Math.Min(LLpnt.X, UrPnt.X) : LowNor.Text = Math.Min(LLpnt.Y, UrPnt.Y)
                HghEas.Text = Math.Max(LLpnt.X, UrPnt.X) : HghNor.Text = Math.Max(LLpnt.Y, UrPnt.Y)
            End If
        End If

        ' The earlier snap mode and spacing are restored whether or not a corner was picked.
        Bricscad.ApplicationServices.Application.SetSystemVariable("SNAPMODE", dblVar)
        Bricscad.ApplicationServices.Application.SetSystemVariable("SNAPUNIT", varUnit)

        SupExtEditor.FormShow(ActEdt(), Me, False)

    End Sub

    ''' <summary>
    ''' Column interval, prefix and suffix are editable only while columns are drawn; the white
    ''' window color marks them editable, and the form's own color marks them disabled.
    ''' </summary>
    Private Sub HorDrw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HorDrw.CheckedChanged
        HorInt.Enabled = HorDrw.Checked : HorPre.Enabled = HorDrw.Checked : HorSuf.Enabled = HorDrw.Checked
        If HorDrw.Checked = True Then HorInt.BackColor = SystemColors.Window : HorPre.BackColor = SystemColors.Window : HorSuf.BackColor = SystemColors.Window _
        Else HorInt.BackColor = BackColor : HorPre.BackColor = BackColor : HorSuf.BackColor = BackColor
    End Sub


    ''' <summary>
    ''' Runs for every close, but writes only after a successful Accept, so Cancel and the window
    ''' close button keep the earlier values.
    ''' </summary>
    Private Sub DrawMapGrid_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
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
            ' The line or tic choice is stored as one byte: 1 means full lines and 2 means tics,
            ' matching the test in MainForm_Load.
            If IntLin.Checked = True Then
                RegPutValue("ToolPac", ObjKey, "IntOpt", CByte(1))
            Else
                RegPutValue("ToolPac", ObjKey, "IntOpt", CByte(2))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Restores the last accepted settings; the second argument of each RegGetValue call is the
    ''' default used when nothing is stored.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The lists are filled before the saved values are applied, because the style check below
        ' tests list membership.
        UseLay.Items.AddRange(LayerListX(False).ToArray) : UseSty.Items.AddRange(StyleListX(False).ToArray)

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
        UseLay.Text = RegGetValue("ToolPac", ObjKey, "UseLay", ActiveLayer)
        Dim strVal As String : strVal = RegGetValue("ToolPac", ObjKey, "UseSty", "Standard")
        ' A saved style missing from the current drawing is ignored, leaving no style selected,
        ' and Accept then passes an empty style.
        If UseSty.Items.Contains(strVal) Then UseSty.Text = strVal
        TxtSiz.Text = RegGetValue("ToolPac", ObjKey, "TxtSiz", "10.0")
        NumDec.Text = RegGetValue("ToolPac", ObjKey, "NumDec", "0")
        UseCom.Checked = RegGetValue("ToolPac", ObjKey, "UseCom", False)
        TicSiz.Text = RegGetValue("ToolPac", ObjKey, "TicSiz", "10.0")
        ' Any stored value other than 1, including the default 2, selects tic mode.
        Dim byteVal As Byte : byteVal = RegGetValue("ToolPac", ObjKey, "IntOpt", "2")
        If byteVal = 1 Then IntLin.Checked = True Else IntTic.Checked = True

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub

    ''' <summary>
    ''' Row counterpart of HorDrw_CheckedChanged, covering the vertical interval, prefix and suffix.
    ''' </summary>
    Private Sub VerDrw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerDrw.CheckedChanged
        VerInt.Enabled = VerDrw.Checked : VerPre.Enabled = VerDrw.Checked : VerSuf.Enabled = VerDrw.Checked
        If VerDrw.Checked = True Then VerInt.BackColor = SystemColors.Window : VerPre.BackColor = SystemColors.Window : VerSuf.BackColor = SystemColors.Window _
        Else VerInt.BackColor = BackColor : VerPre.BackColor = BackColor : VerSuf.BackColor = BackColor
    End Sub

#End Region ' Event Procedures

End Class
