Imports System.IO

Partial Public Class AppSettings
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Writes the edited template back to the variable of the type currently picked in HovLst; a type
  ''' with no case here (such as Section or Viewport) keeps nothing.
  ''' </summary>
  Private Sub HovEdt_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HovEdt.Validated

    '--------------------------
    'UPDATE HOVER SUPPORT ARRAY
    '--------------------------

    Select Case HovLst.Text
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

  End Sub
  Private Sub HovLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HovLst.SelectedIndexChanged

    '----------------------------------
    'CREATE HOVER FIELDS & EXPRESSIONS
    '----------------------------------

    '- OBJECT HOVER SUPPORT LISTS -
    If True Then

      'CREATE LIST FILLED WITH LIMITED FIELD SET "EDT.ENTITY" SUPPORTS
      Dim Flds As New List(Of String)
      ' These three fields are offered for every object type; each case below adds its own fields.
      Flds.Add("<ObjType>")
      Flds.Add("<Color>")
      Flds.Add("<Layer>")

      'STORE SELECTED ENTITY TYPE
      Dim Obj As String = HovLst.Text

      '-ADD FIELDS AND SEE EXPRESSION TEXT BASED ON ENTITY HOVER-
      Select Case Obj
      Case "3DFace"
        Flds.AddRange({"<MinElv>", "<MaxElv>"})
        HovEdt.Text = HovFac

      Case "Arc"
        Flds.AddRange({"<CenterX>", "<CenterY>", "<CenterZ>", "<Radius>", _
                       "<Length>", "<Diameter>", "<StartX>", "<StartY>", "<StartZ>", _
                       "<EndX>", "<EndY>", "<EndZ>", "<StartAngle>", "<EndAngle>", _
                       "<TotalAngle>"})
        HovEdt.Text = HovArc

      Case "Circle"
        Flds.AddRange({"<CenterX>", "<CenterY>", "<CenterZ>", "<Radius>", "<Diameter>"})
        HovEdt.Text = HovCir

      Case "Image"
        Flds.AddRange({"<Brightness>", "<Clipped>", "<Contrast>", "<Fade>", _
                       "<ScaleX>", "<ScaleY>", "<Transparent>", "<ActiveFile>", _
                       "<ColorDepth>", "<FileType>", "<Pixels>", "<SourceFile>"})
        HovEdt.Text = HovImg

      Case "Insert"
        Flds.AddRange({"<Name>", "<InsertX>", "<InsertY>", "<InsertZ>", "<Rotation>", "<XScale>", "<YScale>", "<ZScale>", "<AttrColl>"})
        HovEdt.Text = HovIns

      Case "Line"
        Flds.AddRange({"<StartX>", "<StartY>", "<StartZ>", _
                       "<EndX>", "<EndY>", "<EndZ>", "<Angle>", "<Length2D>", "<Length3D>"})
        HovEdt.Text = HovLin

      Case "Mtext"
        Flds.AddRange({"<Text>", "<Attach>", "<Position>", "<Height>", "<Width>"})
        HovEdt.Text = HovMtx

      Case "Point"
        Flds.AddRange({"<NodeX>", "<NodeY>", "<NodeZ>"})
        HovEdt.Text = HovPnt

      Case "Polyline"
        Flds.AddRange({"<Area>", "<Closed>", "<Elevation>", "<HasBulges>", "<HasWidth>", "<IsPlanar>", _
                       "<Length2D>", "<NumVertices>", "<PlineGen>", "<Thickness>", "<Width>"})
        HovEdt.Text = HovLwp

      Case "Polyline2d"
        Flds.AddRange({"<Area>", "<Closed>", "<Elevation>", "<Length2D>", "<IsPlanar>", "<Thickness>"})
        HovEdt.Text = HovPl2

      Case "Polyline3d"
        Flds.AddRange({"<Area>", "<Closed>", "<Length2D>", "<IsPlanar>", "<MinElv>", "<MaxElv>"})
        HovEdt.Text = HovPl3

      Case "Solid3d"
        Flds.AddRange({"<Area>", "<Centroid>", "<MomentsOfIntertia>", _
                       "<PrincipalMoments>", "<ProductsOfIntertia>", "<RadiiOfGyration>", "<Volume>"})
        HovEdt.Text = HovSo3

      Case "Spline"
        Flds.AddRange({"<Area>", "<Closed>", "<HasFitData>", "<IsPeriodic>", "<IsPlanar>", "<IsRational>", "<Length2D>", "<MinElv>", "<MaxElv>", _
                       "<NumControlPts>", "<NumFitPnts>"})
        HovEdt.Text = HovSpl

      Case "Table"
        Flds.AddRange({"<Rows>", "<Cols>"})
        HovEdt.Text = HovTbl

      Case "Text"
        Flds.AddRange({"<Text>", "<Position>", "<Height>"})
        HovEdt.Text = HovTxt

      End Select

      'No code for: "Section", "Viewport"

      '-SORT THE LIST TO FIELDS ASCENDING-
      Flds.Sort()

      '-FILL FIELDS COMBOBOX TO SELECT EXPRESSIONS-
      HovFld.Items.Clear()
      ' Clearing first drops the previous type's fields, so the combo only shows tags valid for
      ' the chosen type.
      HovFld.Items.AddRange(Flds.ToArray)

    End If

  End Sub
  Private Sub HovPst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HovPst.Click

    '--------------------
    'PASTE TAG INTO FIELD
    '--------------------

    '-Paste selected tag into edit box-
    If String.IsNullOrEmpty(HovFld.Text) Then Exit Sub
    Clipboard.SetText(HovFld.Text)
    ' Paste inserts at the caret, replacing any selected text, rather than appending to the end.
    HovEdt.Paste()
    ' Focus goes back to the edit box so that leaving it later raises Validated and stores the new
    ' template.
    HovEdt.Focus()

  End Sub
  Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

    'LAUNCH HELP ENTRY FOR REGISTRY
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "!config")

  End Sub


  '**********************************************************************************************

  Private Sub CmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAdd.Click

    '--------------
    'ADD LAYER NAME
    '--------------

    SupExtDataGrid.RowAdd(CmdGrd)

  End Sub
  Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click

    '-----------------
    'REMOVE LAYER NAME
    '-----------------
    SupExtDataGrid.RowDelete(CmdGrd)

  End Sub
  Private Sub CmdTog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdTog.CheckedChanged

    '----------------------
    'TOGGLE CMD LAYER STATE
    '----------------------

    '-SWITCH FORM TOGGLE BUTTON DOWN-
    CmdGrd.Enabled = CmdTog.Checked
    ' The grid and its button bar are enabled together and follow the toggle state.
    CmdBar.Enabled = CmdTog.Checked

  End Sub

  '**********************************************************************************************

  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    'CLEAR PRESELECTED TAB
    AppSupport.FrmOpt = ""

  End Sub
  Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    '- Populate HtmFnt.Items with the system fonts -
    'http://msdn.microsoft.com/en-us/library/system.drawing.fontfamily.families(v=vs.71).aspx
    For Each ffam As FontFamily In FontFamily.Families
      ' The font list is filled before HtmFnt.Text is set from the registry below, so the saved
      ' name can line up with an entry.
      HtmFnt.Items.Add(ffam.Name)
    Next

    '- GENERAL TAB -
    If True Then

      '- CREAT COMMANDS -
      If True Then

        'DWG OPT: SET QUICK LOAD
        DwgLsp.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "DwgLsp", False))
        ' String defaults like "1" and "0" pass through CBool as numbers, so "1" is True and "0"
        ' is False.
        LodQks.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "LodQks", "1"))

        'EXP OPT: SET HTM BORDER CHECK
        HtmBrd.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "HtmBrd", False))

        'EXP OPT: FILL HTML EXPORT FONT
        HtmFnt.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "HtmFnt", "Arial"))

        'EXP OPT: FILL HTML EXPORT PADDING
        HtmPad.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "HtmPad", "3"))

        'EXP OPT: FILL HTML EXPORT SIZE
        HtmSiz.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "HtmSiz", "2 (10 pt)"))

        'EXP OPT: SET VALIDATE CAD DATA INTEGRITY
        IntDat.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "IntDat", "0"))

        'EXP OPT: FILL CSV FIELD CHARACTER
        CsvChr.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "CsvChr", ","))

      End If

      '- COPY OPTION -
      If True Then

        'SET FILTER COPY METHOD
        Dim FilMth As Int16 = CShort(RegGetValue("ToolPac", "AppGenSet", "FltMth", 1))
        ' Values outside 1 to 3 match no case and leave the radio buttons as designed.
        Select Case FilMth
        Case 1 : FltCpy.Checked = True
        Case 2 : FltDro.Checked = True
        Case 3 : FltRec.Checked = True

        End Select

        'SET FILTER OPTIONS
        LnkLok.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "LnkLok", False))
        LnkRel.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "LnkRel", True))
        LnkUpd.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "LnkUpd", False))

      End If

      '- DESIGN OPTION -
      If True Then

        'SET BLOCK INSERTION PROMPT
        BlockPrompt.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "BlkPmt", "1"))

        'SET BLOCK INSERTION SCALAR
        BlkHor.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "BlkXsc", "1.0"))
        BlkVer.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "BlkYsc", "1.0"))
        BlkElv.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "BlkZsc", "1.0"))

        'SET BLOCK INSERTION ROTATION
        BlkRot.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "BlkRot", "0.0"))

        '- LEADER ARROW OPTION -
        If True Then

          'SET LEADER FRAME
          LeaGrp.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "LeaGrp", "1"))

          'SET HORIZONTAL TAIL ALIGN
          LeaHor.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "LeaAli", "1"))

          'SET LEADER SCALAR
          LeaBub.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "LeaBub", "1.3"))
          LeaArr.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "LeaArr", "0.35"))
          LeaPrx.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "LeaPrx", "E:"))
          LeaPry.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "LeaPry", "N:"))

        End If

      End If

      '- MISCELLANEOUS OPTION -
      If True Then

        DisSuf.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "DisSuf", "'"))
        WipImg.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "WipImg", "WIPEOUT.BMP"))

      End If

    End If

    '- HOVER TAB -
    If True Then

      'SET HOVER INITIAL STATE
      HovIni.Checked = CBool(RegGetValue("ToolPac", "Hover", "HovIni", False))

      'SET HOVER MEMORY VALUES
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

      'SET HOVER STACKING METHOD
      Dim UseNes As Boolean = CBool(RegGetValue("ToolPac", "Hover", "UseNes", True))
      ' Only one of the two stacking radio buttons is set; the default True picks HovNes.
      If UseNes Then
        HovNes.Checked = True
      Else
        HovPri.Checked = True
      End If

      'SET LISTBOX TO DEFAULT FIRST (ARC)
      HovLst.SelectedIndex = 0

    End If

    '********************************************************************************************

    '-RESET THE CHECK STATES OF THE LAYER TAB OPTIONS-
    If True Then

      '- UPDATE LAYER FREEZE CHECKS -
      Select Case RegGetValue("ToolPac", "AppGenSet", "IsoMth", 1)
      ' Only 1 and 2 are handled; any other stored value leaves both layer radio buttons
      ' unchanged.
      Case 1 : LayFrz.Checked = True
      Case 2 : LayOff.Checked = True
      End Select
      ' This option comes from AppDefault, not from the registry like the rest of the tab.
      LayLit.Checked = AppDefault.LayLitObj

      '****************************************************************************************

      '- DETERMINE IF COMMAND IS IN STANDBY -
      CmdTog.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "ReaCmdLay", "0"))

      '- OPEN THE FILE COMMANDLAYER.DAT AND POPULATE THE DATA GRID -
      If True Then

        'LOAD COMMAND LAYER LIST FROM DATAFILE INTO DATA GRID (IF EXISTS)
        Dim AppCmd As String = My.Application.Info.DirectoryPath & "/Data/CmdLayer.dat"
        Dim FleStr As String
        Dim FleSpl() As String
        ' No file means an empty grid; nothing is created here.
        If File.Exists(AppCmd) Then
          Using FleRdr As New StreamReader(AppCmd, System.Text.Encoding.Default)

            'READ THE CONTENTS OF THE FILE TO END
            Do While FleRdr.Peek >= 0

              'SPLIT STRING AT VERTICAL PIPE
              FleStr = FleRdr.ReadLine()
              ' The separator is the broken bar "¦", not "|", and the file is read in the system
              ' ANSI code page, so it must be saved that way; a line without the separator is
              ' skipped, and fields after the second are ignored.
              FleSpl = FleStr.Split("¦")

              'STORE BOTH VALUES IN DATA GRID
              If FleSpl.Length > 1 Then CmdGrd.Rows.Add(FleSpl(0), FleSpl(1))

            Loop
            FleRdr.Close()

          End Using

        End If

      End If

    End If

    '********************************************************************************************

    'UPDATE REACTOR TAB CHECK BOXES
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
    ' Setting Checked here raises ReaSavDwg.CheckedChanged, and the caution box is suppressed only
    ' because IsInit is still set at this point.
    ReaSavDwg.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "ReaSavDwg", False))
    ReaSavCnt.Text = CStr(RegGetValue("ToolPac", "AppGenSet", "ReaSavCnt", "50"))

    '********************************************************************************************

    '- FILL VARIABLE DATAGRID COMBOBOX WITH VARIABLE NAMES -
    If True Then

      'CREATE NAME COLUMN
      Dim VarCol As DataGridViewComboBoxColumn = CType(VarGrd.Columns("_Variable"),  _
                                                       DataGridViewComboBoxColumn)

      'FILL LIST WITH ALL "READ/WRITABLE" VARIABLE NAMES
      For Each Var In GetSysVarNames()
        ' Read-only variables are left out of the name column, and the column is filled before
        ' toolpac.vsf rows are added so the stored names can match its items.
        If Not Var.Value.RedOnl Then VarCol.Items.Add(Var.Key)
      Next

    End If

    '- INITIALIZE THE VARIABLE GRID -
    If True Then

      'GET PATH TO TOOLPAC
      AppPth = My.Application.Info.DirectoryPath

      '- DETERMINE IF VARIABLE SESSION FILE SHOULD BE LOADED -
      LodVar.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "LodVar", False))

      '****************************************************************************************
      '****************************************************************************************

      '- LOAD VARIABLE LIST DATA INTO VARIABLE GRID -
      If True Then

        'LOAD VARIABLE LIST FROM DATAFILE INTO DATA GRID (IF EXISTS)
        VarFil = AppPth & "/Data/toolpac.vsf"
        Dim FleStr As String
        Dim FleSpl() As String
        If File.Exists(VarFil) Then
          Using FleRdr As New StreamReader(VarFil, System.Text.Encoding.Default)

            'READ THE CONTENTS OF THE FILE TO END
            Do While FleRdr.Peek >= 0

              'SPLIT STRING AT VERTICAL PIPE
              FleStr = FleRdr.ReadLine()
              ' Same format as CmdLayer.dat: "¦"-separated, at least two fields per line, anything
              ' past the second dropped.
              FleSpl = FleStr.Split("¦")

              'STORE BOTH VALUES IN DATA GRID
              VarGrd.Rows.Add(FleSpl(0), FleSpl(1))

            Loop
            FleRdr.Close()

          End Using

        End If

      End If

    End If

    '********************************************************************************************

    'OPEN TO PRESELECTED TAB
    If AppSupport.FrmOpt IsNot Nothing AndAlso SupExtStrings.IsValid(AppSupport.FrmOpt) Then
      ' TabPages is looked up by the tab page name stored in FrmOpt.
      TabCon.SelectedTab = TabCon.TabPages(AppSupport.FrmOpt)

      'ONLY SELECT A TAB ONCE
      AppSupport.FrmOpt = ""
    End If

    '********************************************************************************************

    'FORM INITIALIZATION IS COMPLETE
    IsInit = False

  End Sub

#Region "Reactor Variables"

  Private Sub SavDwg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReaSavDwg.CheckedChanged

    '
    ' this could get ugly quick...
    '
    If Not IsInit AndAlso ReaSavDwg.Checked Then
      Dim Msg As String = ""
      Msg += "Use this option with extreme caution,  " & vbNewLine
      Msg += "it will save *every* drawing after the" & vbNewLine
      Msg += "command count is reached, which may" & vbNewLine
      Msg += "not be desirable!" & vbNewLine
      Msg += vbNewLine
      Msg += "It is *highly* recommended that you" & vbNewLine
      Msg += "turn this option off and restart" & vbNewLine
      Msg += "AutoCAD before running scripts." & vbNewLine
      MsgBox(Msg, vbExclamation, "ToolPac Save Command Count")
    End If

  End Sub

#End Region
#Region "Drawing Variables"

  Private Sub VarAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VarAdd.Click

    '----------------
    'ADD VARIABLE ROW
    '----------------

    SupExtDataGrid.RowAdd(VarGrd)

  End Sub
  Private Sub VarDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VarDel.Click

    '-------------------
    'REMOVE VARIABLE ROW
    '-------------------

    'REMOVE VARIABLE INFORMATION FROM DATA GRID
    SupExtDataGrid.RowDelete(VarGrd)

  End Sub

#End Region

End Class
