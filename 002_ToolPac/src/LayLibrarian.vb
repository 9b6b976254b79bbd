' Edits a grid of layer definitions, loads and saves it as pipe-delimited .lld library files, and
' creates the selected rows as layers in the active drawing. MainForm_Load opens one transaction
' on the active document's database and keeps it for the whole dialog. CreSel adds layers through
' that transaction, Accept commits them, Cancel aborts them, and FormClosing disposes it. Checkbox
' column visibility and the last library path are kept with RegGetValue/RegPutValue under ObjKey.
' Group filtering works on the LayGrp column: UpdateGroups fills the group list from the grid, and
' UpdateGrid hides rows of other groups.
Imports System.IO
Imports Teigha.DatabaseServices
Imports Teigha.Colors
Imports IntelliCAD.Windows
Imports IntelliCAD.ApplicationServices
Imports ToolPac.GenTypeDef
Imports ToolPac.SupExtStrings
Imports ToolPac.SupExtEditor
Imports ToolPac.SupExtColorSys
Imports ToolPac.SupExtRegistry
Imports ToolPac.SupExtDataGrid
Imports ToolPac.SupGenSystem
Imports ToolPac.SupGenWeights
Imports ToolPac.GenInputMod
Imports ToolPac.GenSelectMod
Imports ToolPac.GenOther
Imports System.Text

Partial Public Class LayLibrarian

#Region " Variables "

  ''' <summary>
  ''' Path of the library last loaded or saved. It is shown in the title bar and stored in the
  ''' registry as LibNam so MainForm_Load can reopen it.
  ''' </summary>
  Private ActFil As String = ""
  Private WasChg As Boolean = False
  ''' <summary>
  ''' DatBas and TrnAct are set in MainForm_Load. TrnAct spans the whole dialog, so layers created
  ''' by CreSel reach the drawing only if Accept commits it.
  ''' </summary>
  Private DatBas As Database = Nothing
  Private TrnAct As Teigha.DatabaseServices.Transaction = Nothing
  ''' <summary>
  ''' Registry subkey for every stored setting, and the key passed to ShowHelp.
  ''' </summary>
  Private ObjKey As String = "LayTblLib"
  ''' <summary>
  ''' Also written as the second line of every saved library. LoadLibrary compares that line against
  ''' this text, so changing it stops existing .lld files from loading.
  ''' </summary>
  Private Const FrmTit As String = "ToolPac Layer Librarian"

#End Region 'Variables --------------------------------------------------------

#Region " Buttons "

  ''' <summary>
  ''' Commits every layer CreSel added during this session. Setting DialogResult to OK also makes
  ''' FormClosing store the checkbox settings.
  ''' </summary>
  Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
    TrnAct.Commit()
    DialogResult = Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub

  ''' <summary>
  ''' Aborting discards every layer CreSel created since the dialog opened.
  ''' </summary>
  Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
    TrnAct.Abort()
    DialogResult = Windows.Forms.DialogResult.Cancel
    Me.Close()
  End Sub

  ''' <summary>
  ''' After a load, the grid shows all rows and the group list is rebuilt with "*" selected.
  ''' </summary>
  Private Sub FilLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilLod.Click
    Dim OpnFil As New OpenFileDialog With {
      .Filter = "ToolPac Layer Libraries (*.lld)|*.lld",
      .Title = "Select Layer Library",
      .InitialDirectory = My.Application.Info.DirectoryPath + "\Data"
    }
    If OpnFil.ShowDialog = Windows.Forms.DialogResult.OK Then
      LoadLibrary(OpnFil.FileName)
      UpdateGrid("*")
      UpdateGroups("*")
      PopGrp.Text = "*"
    End If
  End Sub

  ''' <summary>
  ''' Writes four header lines (ID, title, Version, 2.0), then one line per row with 11
  ''' "|"-separated fields: name, on, frozen, locked, color, linetype, lineweight, plot,
  ''' transparency, description, group. For example:
  ''' WALL|Y|N|N|1|Continuous|Default|Y|0|Exterior|ARCH. LoadLibrary reads the fields back in this
  ''' same order.
  ''' </summary>
  Private Sub FilSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSav.Click
    Dim SavFil As New SaveFileDialog With {
      .Filter = "ToolPac Layer Libraries (*.lld)|*.lld",
      .Title = "Save Layer Library",
      .InitialDirectory = My.Application.Info.DirectoryPath + "\Data"
    }
    If SavFil.ShowDialog = Windows.Forms.DialogResult.OK Then
      Cursor = Cursors.WaitCursor
      DoEvents()
      Dim FulNam As String = SavFil.FileName
      Using DatFil As New StreamWriter(FulNam, False, System.Text.Encoding.Default)
        DatFil.WriteLine("ID")
        DatFil.WriteLine(FrmTit)
        DatFil.WriteLine("Version")
        DatFil.WriteLine("2.0")
        ' RowCount - 2 skips the trailing new-row placeholder the grid shows while users may add
        ' rows.
        For Row As Integer = 0 To PrcGrd.RowCount - 2
          ' "|" is stripped from text values so that a name or description cannot shift the fields
          ' that follow it.
          DatFil.Write(PrcGrd("LayNam", Row).Value.ToString.Replace("|", ""))
          DatFil.Write("|")
          ' Booleans are stored as Y or N, and LoadLibrary treats only "Y" as true.
          DatFil.Write(IIf(PrcGrd("LayOnn", Row).Value = True, "Y", "N"))
          DatFil.Write("|")
          DatFil.Write(IIf(PrcGrd("LayFrz", Row).Value = True, "Y", "N"))
          DatFil.Write("|")
          DatFil.Write(IIf(PrcGrd("LayLok", Row).Value = True, "Y", "N"))
          DatFil.Write("|")
          DatFil.Write(PrcGrd("LayCol", Row).Value.ToString.Replace("|", ""))
          DatFil.Write("|")
          DatFil.Write(PrcGrd("LayLtp", Row).Value.ToString.Replace("|", ""))
          DatFil.Write("|")
          DatFil.Write(PrcGrd("LayLwt", Row).Value.ToString.Replace("|", ""))
          DatFil.Write("|")
          DatFil.Write(IIf(PrcGrd("LayPlt", Row).Value = True, "Y", "N"))
          DatFil.Write("|")
          DatFil.Write(PrcGrd("LayTrn", Row).Value.ToString.Replace("|", ""))
          DatFil.Write("|")
          DatFil.Write(PrcGrd("LayDes", Row).Value.ToString.Replace("|", ""))
          DatFil.Write("|")
          DatFil.Write(PrcGrd("LayGrp", Row).Value.ToString.Replace("|", ""))
          DatFil.WriteLine()
        Next
        DatFil.Close()
      End Using
      ' The saved file becomes the active library and is remembered for the next time the dialog
      ' opens.
      ActFil = SavFil.FileName
      RegPutValue("ToolPac", ObjKey, "LibNam", ActFil)
      Text = FrmTit + " [" + ActFil + "]"
      Cursor = Cursors.Default
      DoEvents()
    End If
  End Sub

  Private Sub GrdClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrdClr.Click
    ' Only the grid is cleared; the library file on disk is unchanged until it is saved.
    PrcGrd.Rows.Clear()
  End Sub

  Private Sub Help_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
    ShowHelp(ActEdt(), ObjKey)
  End Sub

  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    ' Column choices are stored only when the dialog closes with OK. Cancel or the window's close
    ' box leaves the stored values as they were.
    If DialogResult = Windows.Forms.DialogResult.OK Then
      RegPutValue("ToolPac", ObjKey, "ColCol", ColCol.Checked)
      RegPutValue("ToolPac", ObjKey, "ColDes", ColDes.Checked)
      RegPutValue("ToolPac", ObjKey, "ColFrz", ColFrz.Checked)
      RegPutValue("ToolPac", ObjKey, "ColGrp", ColGrp.Checked)
      RegPutValue("ToolPac", ObjKey, "ColOff", ColOff.Checked)
      RegPutValue("ToolPac", ObjKey, "ColLok", ColLok.Checked)
      RegPutValue("ToolPac", ObjKey, "ColLtp", ColLtp.Checked)
      RegPutValue("ToolPac", ObjKey, "ColLwt", ColLwt.Checked)
      RegPutValue("ToolPac", ObjKey, "ColTrn", ColTrn.Checked)
      RegPutValue("ToolPac", ObjKey, "ColPlt", ColPlt.Checked)
    End If
    ' By this point Accept or Cancel has already committed or aborted the transaction when one of
    ' them was used.
    TrnAct.Dispose()
    DatBas = Nothing
  End Sub

  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    ' The database and transaction must exist before any grid action, because CreSel and the
    ' linetype lookups use them.
    DatBas = Core.Application.DocumentManager.MdiActiveDocument.Database
    TrnAct = DatBas.TransactionManager.StartTransaction
    ' Each checkbox defaults to True when no registry value exists yet.
    ColCol.Checked = RegGetValue("ToolPac", ObjKey, "ColCol", True)
    ColDes.Checked = RegGetValue("ToolPac", ObjKey, "ColDes", True)
    ColFrz.Checked = RegGetValue("ToolPac", ObjKey, "ColFrz", True)
    ColGrp.Checked = RegGetValue("ToolPac", ObjKey, "ColGrp", True)
    ColOff.Checked = RegGetValue("ToolPac", ObjKey, "ColOff", True)
    ColLok.Checked = RegGetValue("ToolPac", ObjKey, "ColLok", True)
    ColLtp.Checked = RegGetValue("ToolPac", ObjKey, "ColLtp", True)
    ColLwt.Checked = RegGetValue("ToolPac", ObjKey, "ColLwt", True)
    ColTrn.Checked = RegGetValue("ToolPac", ObjKey, "ColTrn", True)
    ColPlt.Checked = RegGetValue("ToolPac", ObjKey, "ColPlt", True)
    ' Reopens the last library only if the stored path is valid and the file still exists;
    ' otherwise the grid starts empty.
    Dim LastLib As String = RegGetValue("ToolPac", ObjKey, "LibNam", "")
    If IsValid(LastLib) Then
      If File.Exists(LastLib) Then
        LoadLibrary(LastLib)
        UpdateGrid("*")
        UpdateGroups("*")
        PopGrp.Text = "*"
      End If
    End If
    ' Runs last so that column visibility matches the checkbox states just read.
    SetColumns()
  End Sub

#End Region 'Buttons ----------------------------------------------------------

#Region " Checkboxes "

  ''' <summary>
  ''' Each checkbox shows or hides one grid column. Note that ColOff controls the LayOnn column.
  ''' </summary>
  Private Sub ColCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColCol.Click
    PrcGrd.Columns("LayCol").Visible = ColCol.Checked
  End Sub

  Private Sub ColDes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColDes.Click
    PrcGrd.Columns("LayDes").Visible = ColDes.Checked
  End Sub

  Private Sub ColFrz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColFrz.Click
    PrcGrd.Columns("LayFrz").Visible = ColFrz.Checked
  End Sub

  Private Sub ColGrp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColGrp.Click
    PrcGrd.Columns("LayGrp").Visible = ColGrp.Checked
  End Sub

  Private Sub ColOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColOff.Click
    PrcGrd.Columns("LayOnn").Visible = ColOff.Checked
  End Sub

  Private Sub ColLok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColLok.Click
    PrcGrd.Columns("LayLok").Visible = ColLok.Checked
  End Sub

  Private Sub ColLtp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColLtp.Click
    PrcGrd.Columns("LayLtp").Visible = ColLtp.Checked
  End Sub

  Private Sub ColLwt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColLwt.Click
    PrcGrd.Columns("LayLwt").Visible = ColLwt.Checked
  End Sub

  Private Sub ColPlt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColPlt.Click
    PrcGrd.Columns("LayPlt").Visible = ColPlt.Checked
  End Sub

  Private Sub ColTrn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColTrn.Click
    PrcGrd.Columns("LayTrn").Visible = ColTrn.Checked
  End Sub

#End Region 'Checkboxes ------------------------------------------------------

#Region " Grid "

  ''' <summary>
  ''' For each selected row, builds a LayerTableRecord unless the layer table already has that name;
  ''' existing layers are skipped without a message. Each new record is registered with the
  ''' dialog-wide transaction, so it is only kept if Accept commits.
  ''' </summary>
  Private Sub CreSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CreSel.Click
    Dim Selct As List(Of Integer) = Selected(PrcGrd)
    If Selct.Count > 0 Then
      Using TblLay As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForWrite)
        For Each Row As Integer In Selct
          Dim LayNam As String = CStr(PrcGrd("LayNam", Row).Value)
          ' A "#" in the name is a number placeholder. If the answer is blank or left as "#", the
          ' name keeps its "#" and is created as is.
          If LayNam.Contains("#") Then
            Dim InpTxt As String = InputWindow(LayNam + vbNewLine + vbNewLine +
                                               "Enter a numeric value to use for this instance of the number based layer.  The number will be substituted for the # sign before the layer is created.", "Enter Numeric Value", "#")
            If IsValid(InpTxt) And Not InpTxt = "#" Then LayNam = LayNam.Replace("#", InpTxt)
          End If
          ' The existence check runs after substitution, so "LEVEL#" with input 2 is checked and
          ' created as "LEVEL2".
          If Not TblLay.Has(LayNam) Then
            Using NewLay As New LayerTableRecord
              NewLay.Name = LayNam
              NewLay.IsOff = Not PrcGrd("LayOnn", Row).Value
              NewLay.IsFrozen = PrcGrd("LayFrz", Row).Value
              NewLay.IsLocked = PrcGrd("LayLok", Row).Value
              Dim ColTxt As String = CStr(PrcGrd("LayCol", Row).Value)
              ' Text with a comma is read as red,green,blue and applied only when there are
              ' exactly three parts; any other comma count leaves the record's default color. Text
              ' without a comma must be a number, which is converted to an ACI index with CShort.
              If ColTxt.Contains(",") Then
                Dim ColPts() As String = ColTxt.Split(",")
                If ColPts.Length = 3 Then
                  NewLay.Color = Color.FromRgb(CInt(ColPts(0)), CInt(ColPts(1)), CInt(ColPts(2)))
                End If
              Else
                NewLay.Color = Color.FromColorIndex(ColorMethod.ByAci, CShort(ColTxt))
              End If
              Dim LtpNam As String = CStr(PrcGrd("LayLtp", Row).Value)
              Using TblLtp As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
                ' A linetype missing from the drawing is loaded from ACAD.LIN, and any load
                ' failure is swallowed. If the linetype still cannot be found, the layer falls
                ' back to Continuous.
                If Not TblLtp.Has(LtpNam) Then
                  Try : TblLtp.Database.LoadLineTypeFile(LtpNam, "ACAD.LIN") : Catch ex As Exception : End Try
                End If
                If TblLtp.Has(LtpNam) Then
                  NewLay.LinetypeObjectId = TrnAct.GetObject(TblLtp.Item(LtpNam), OpenMode.ForRead).ObjectId
                Else
                  NewLay.LinetypeObjectId = TrnAct.GetObject(TblLtp.Item("Continuous"), OpenMode.ForRead).ObjectId
                End If
              End Using
              NewLay.IsPlottable = PrcGrd("LayPlt", Row).Value
              ' The record is added to the layer table before its lineweight, description and
              ' transparency are set.
              TblLay.Add(NewLay)
              NewLay.LineWeight = CType(WeightIndex(CStr(PrcGrd("LayLwt", Row).Value)), Teigha.DatabaseServices.LineWeight)
              NewLay.Description = CStr(PrcGrd("LayDes", Row).Value)
              Dim TrnTxt As String = CStr(PrcGrd("LayTrn", Row).Value)
              ' The grid holds transparency as a percentage from 0 to 90, and "0" leaves the layer
              ' opaque. The percentage becomes an alpha byte as 255*(100-T)\100. For example, 90
              ' gives 2550\100 = 25, and 50 gives 12750\100 = 127.
              If IsValid(TrnTxt) AndAlso Not TrnTxt = "0" Then
                If IsNumeric(TrnTxt) Then
                  Dim TrnVal As Integer = CInt(TrnTxt)
                  Dim TrnByt As Byte = CByte(255 * (100 - TrnVal) \ 100)
                  NewLay.Transparency = New Teigha.Colors.Transparency(TrnByt)
                End If
              End If
              TrnAct.AddNewlyCreatedDBObject(NewLay, True)
            End Using
          End If
        Next
      End Using
    Else
      MsgBox("No Rows Selected", MsgBoxStyle.Exclamation, FrmTit)
    End If
  End Sub

  Private Sub LayGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged
    ' Commits checkbox edits right away so that Value holds the new state without the user leaving
    ' the cell.
    If PrcGrd.IsCurrentCellDirty Then
      PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End If
  End Sub

  ''' <summary>
  ''' These defaults for a new row are the same as the ones RecIns writes: on, thawed, unlocked,
  ''' color 7, Continuous, Default lineweight, plottable, transparency 90.
  ''' </summary>
  Private Sub LayGrd_DefaultValuesNeeded(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs) Handles PrcGrd.DefaultValuesNeeded
    With e.Row
      .Cells("LayNam").Value = ""
      .Cells("LayOnn").Value = True
      .Cells("LayFrz").Value = False
      .Cells("LayLok").Value = False
      .Cells("LayCol").Value = "7"
      .Cells("LayLtp").Value = "Continuous"
      .Cells("LayLwt").Value = "Default"
      .Cells("LayPlt").Value = True
      .Cells("LayTrn").Value = 90
      .Cells("LayDes").Value = ""
      .Cells("LayGrp").Value = ""
    End With
  End Sub

  Private Sub LayGrd_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PrcGrd.MouseDown
    If e.Button = MouseButtons.Right Then
      ' A right-click opens TogMnu at the pointer position over the grid.
      TogMnu.Show(PrcGrd, e.Location)
    End If
  End Sub

  Private Sub RecAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecAdd.Click
    ' Lists the drawing's layers for a multi-select prompt; the chosen names come back joined by
    ' "¦".
    Dim AllLay As List(Of String) = LayerListX(False)
    AllLay.Sort()
    If AllLay.Count > 0 Then
      Dim LayLst As String = SelectItem("Select Layer(s)", ToDictionary(AllLay, ""), True)
      If IsValid(LayLst) Then
        For Each LayNam As String In LayLst.Split("¦")
          Dim Matchd As Boolean = False
          ' Skips layers already in the grid. The name comparison ignores case, and RowCount - 2
          ' leaves out the new-row placeholder.
          For i As Integer = 0 To PrcGrd.RowCount - 2
            If PrcGrd("LayNam", i).Value.ToString.ToUpper = LayNam.ToUpper Then
              Matchd = True
              Exit For
            End If
          Next
          If Not Matchd Then
            Dim LayInf As New DsLayerX
            LayerGetX(LayNam, LayInf)
            Dim LayNam2 As String = LayNam
            Dim Onn, Frz, Lok, Plt As Boolean
            Dim ColVal As String
            Onn = Not LayInf.IsOff
            Frz = LayInf.IsFrozen
            Lok = LayInf.IsLocked
            ' Values below 257 are used as a color index with the sign dropped by Math.Abs. Larger
            ' values are converted by Rgb2Str.
            If LayInf.Color < 257 Then
              ColVal = Math.Abs(LayInf.Color).ToString
            Else
              ColVal = Rgb2Str(LayInf.Color)
            End If
            Dim LtpNam As String = LayInf.Linetype
            Dim LwtNam As String = WeightToString(LayInf.Lineweight, -1, False)
            Plt = LayInf.IsPlottable
            Dim LayDes As String = LayInf.Description
            ' The group is the current drawing name in upper case without ".DWG", so "Plan.dwg"
            ' becomes "PLAN".
            Dim LayGrp As String = Core.Application.GetSystemVariable("DWGNAME").ToUpper.Replace(".DWG", "")
            Dim LayTrn As String = CStr(LayInf.Transparency)
            ' Argument order follows the grid columns, where transparency comes before plot,
            ' unlike the file order.
            PrcGrd.Rows.Add(LayNam2, Onn, Frz, Lok, ColVal, LtpNam, LwtNam, LayTrn, Plt, LayDes, LayGrp)
          End If
        Next
      End If
    Else
      MsgBox("No Layers Found", MsgBoxStyle.Exclamation, Text)
    End If
  End Sub

  Private Sub RecDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    RowDelete(PrcGrd)
  End Sub

  Private Sub RecFnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecFnd.Click
    ' Matches the text as a case-insensitive substring of LayNam. Matching rows are selected and
    ' every other row is deselected, so each search replaces the previous selection.
    Dim SerTxt As String = InputWindow("String:", "Find Grid Text", "")
    If IsValid(SerTxt) Then
      For i As Integer = 0 To PrcGrd.RowCount - 1
        If Convert.ToString(PrcGrd("LayNam", i).Value).ToUpper.Contains(SerTxt.ToUpper) Then
          PrcGrd.Rows(i).Selected = True
        Else
          PrcGrd.Rows(i).Selected = False
        End If
      Next
    End If
  End Sub

  Private Sub RecIns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    ' Relies on RowAdd leaving CurrentCell on the inserted row, then fills that row with the same
    ' defaults as DefaultValuesNeeded.
    RowAdd(PrcGrd)
    With PrcGrd.Rows(PrcGrd.CurrentCell.RowIndex)
      .Cells("LayNam").Value = ""
      .Cells("LayOnn").Value = True
      .Cells("LayFrz").Value = False
      .Cells("LayLok").Value = False
      .Cells("LayCol").Value = "7"
      .Cells("LayLtp").Value = "Continuous"
      .Cells("LayLwt").Value = "Default"
      .Cells("LayPlt").Value = True
      .Cells("LayTrn").Value = 90
      .Cells("LayDes").Value = ""
      .Cells("LayGrp").Value = ""
    End With
  End Sub

  Private Sub RecSrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecSrt.Click
    ' Sorts ascending on column 0, the layer name.
    Sort(PrcGrd, 0, "A")
  End Sub

#End Region 'Grid -------------------------------------------------------------

#Region " Groups "

  Private Sub SetGrp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetGrp.Click
    ' Filters the grid to the group typed or picked in PopGrp; "*" shows every row.
    UpdateGrid(PopGrp.Text)
  End Sub

#End Region 'Groups -----------------------------------------------------------

#Region " Properties "

  Private Sub PrpCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrpCol.Click
    Dim dlg As New ColorDialog
    dlg.SetDialogTabs(ColorDialog.ColorTabs.ACITab Or ColorDialog.ColorTabs.TrueColorTab)
    If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
      Dim ColVal As String = ""
      ' An ACI choice is stored as its index number. A true color is passed through ECL2RGB and
      ' Rgb2Str, the same helper RecAdd uses for true colors.
      If CInt(dlg.Color.ColorMethod) = CType(ColorMethod.ByAci, Integer) Then
        ColVal = dlg.Color.ColorIndex.ToString
      Else
        ColVal = Rgb2Str(ECL2RGB(dlg.Color.Red.ToString + "," + dlg.Color.Green.ToString + "," + dlg.Color.Blue.ToString))
      End If
      SetValue("LayCol", ColVal)
    End If
  End Sub

  Private Sub PrpFrz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrpFrz.Click
    ' The Prp handlers come in pairs that set one Boolean column on every selected row: Frz/Thw,
    ' Lok/Unl, Onn/Off and Plt/Nop.
    SetToggle("LayFrz", True)
  End Sub

  Private Sub PrpLok_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrpLok.Click
    SetToggle("LayLok", True)
  End Sub

  Private Sub PrpLtp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrpLtp.Click
    ' Only the linetype name is stored in the grid. A short local transaction, separate from the
    ' dialog-wide one, opens the chosen record just to read its name.
    Dim dlg As New LinetypeDialog With {.IncludeByBlockByLayer = False}
    If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
      Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
      Using TrnAct As Teigha.DatabaseServices.Transaction = DatBas.TransactionManager.StartTransaction
        Using TblLtp As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
          Dim RecLtp As LinetypeTableRecord = TrnAct.GetObject(dlg.Linetype, OpenMode.ForRead)
          SetValue("LayLtp", RecLtp.Name)
        End Using
      End Using
    End If
  End Sub

  Private Sub PrpLwt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrpLwt.Click
    Dim dlg As New LineWeightDialog With {.IncludeByBlockByLayer = False}
    If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
      ' The lineweight is stored as display text; CreSel turns it back into a LineWeight through
      ' WeightIndex.
      SetValue("LayLwt", WeightToString(dlg.LineWeight))
    End If
  End Sub

  Private Sub PrpNop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrpNop.Click
    SetToggle("LayPlt", False)
  End Sub

  Private Sub PrpOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrpOff.Click
    SetToggle("LayOnn", False)
  End Sub

  Private Sub PrpOnn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrpOnn.Click
    SetToggle("LayOnn", True)
  End Sub

  Private Sub PrpPlt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrpPlt.Click
    SetToggle("LayPlt", True)
  End Sub

  Private Sub PrpThw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrpThw.Click
    SetToggle("LayFrz", False)
  End Sub

  Private Sub PrpTrn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrpTrn.Click
    ' Accepts whole values from 0 to 90 inclusive. "95" shows a range warning, and non-numeric
    ' input is ignored without a message.
    Dim TrnTxt As String = InputWindow("Enter Desired Value (0-90):", "Set Transparency", "0")
    If IsValid(TrnTxt) AndAlso IsNumeric(TrnTxt) Then
      Dim TrnVal As Integer = CInt(TrnTxt)
      If TrnVal > -1 And TrnVal <= 90 Then
        SetValue("LayTrn", TrnTxt)
      Else
        MsgBox("Input value outside range 0-90", MsgBoxStyle.Exclamation, Me.Text)
      End If
    End If
  End Sub

  Private Sub PrpUnl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrpUnl.Click
    SetToggle("LayLok", False)
  End Sub

#End Region 'Properties -------------------------------------------------------

#Region " Sub-Routines "

  ''' <summary>
  ''' The first line is skipped, and the second must equal FrmTit; otherwise the file is ignored and
  ''' the grid is left untouched without a message. Lines three and four, the version header, are
  ''' skipped unchecked.
  ''' </summary>
  Private Sub LoadLibrary(ByVal FilNam As String)
    Using DatFil As New StreamReader(FilNam, System.Text.Encoding.Default)
      DatFil.ReadLine()
      If DatFil.ReadLine = FrmTit Then
        Cursor = Cursors.WaitCursor
        DoEvents()
        PrcGrd.SuspendLayout()
        PrcGrd.Rows.Clear()
        DatFil.ReadLine()
        DatFil.ReadLine()
        Do While DatFil.Peek >= 0
          Dim TmpRow As String = DatFil.ReadLine
          ' Each data line must split into at least 11 fields; a shorter line makes the indexing
          ' below throw.
          Dim RowArr() As String = TmpRow.Split("|")
          Dim LayNam As String = RowArr(0)
          Dim LayOnn As Boolean = CBool(IIf(RowArr(1) = "Y", True, False))
          Dim LayFrz As Boolean = CBool(IIf(RowArr(2) = "Y", True, False))
          Dim LayLok As Boolean = CBool(IIf(RowArr(3) = "Y", True, False))
          Dim LayCol As String = RowArr(4)
          Dim LayLtp As String = RowArr(5)
          Dim LayLwt As String = RowArr(6)
          Dim LayPlt As Boolean = CBool(IIf(RowArr(7) = "Y", True, False))
          ' An empty transparency field becomes "0", which CreSel treats as opaque.
          Dim LayTrn As String = CStr(IIf(RowArr(8) = "", "0", RowArr(8)))
          Dim LayDes As String = RowArr(9)
          Dim LayGrp As String = RowArr(10)
          PrcGrd.Rows.Add(LayNam, LayOnn, LayFrz, LayLok, LayCol, LayLtp, LayLwt, LayTrn, LayPlt, LayDes, LayGrp)
        Loop
        DatFil.Close()
        PrcGrd.ResumeLayout()
        WasChg = False
        ActFil = FilNam
        RegPutValue("ToolPac", ObjKey, "LibNam", ActFil)
        Text = FrmTit + " [" + ActFil + "]"
        Cursor = Cursors.Default
        DoEvents()
        ' A read-only file puts the grid and its controls into view-only mode. The else branch
        ' restores edit mode because an earlier load may have locked the grid.
        If (GetAttr(FilNam) And vbReadOnly) = vbReadOnly Then
          PrcGrd.EditMode = DataGridViewEditMode.EditProgrammatically
          PrcGrd.AllowUserToAddRows = False
          PrcGrd.AllowUserToDeleteRows = False
          FilSav.Enabled = False
          RecAdd.Enabled = False
          PrpFrm.Visible = False
        Else
          PrcGrd.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
          PrcGrd.AllowUserToAddRows = True
          PrcGrd.AllowUserToDeleteRows = True
          FilSav.Enabled = True
          RecAdd.Enabled = True
          PrpFrm.Visible = True
        End If
      End If
    End Using
  End Sub

  ''' <summary>
  ''' Applies every checkbox to its column in one pass, using the same pairs as the individual click
  ''' handlers.
  ''' </summary>
  Private Sub SetColumns()
    PrcGrd.Columns("LayCol").Visible = ColCol.Checked
    PrcGrd.Columns("LayDes").Visible = ColDes.Checked
    PrcGrd.Columns("LayFrz").Visible = ColFrz.Checked
    PrcGrd.Columns("LayGrp").Visible = ColGrp.Checked
    PrcGrd.Columns("LayOnn").Visible = ColOff.Checked
    PrcGrd.Columns("LayLok").Visible = ColLok.Checked
    PrcGrd.Columns("LayLtp").Visible = ColLtp.Checked
    PrcGrd.Columns("LayLwt").Visible = ColLwt.Checked
    PrcGrd.Columns("LayTrn").Visible = ColTrn.Checked
    PrcGrd.Columns("LayPlt").Visible = ColPlt.Checked
  End Sub

  ''' <summary>
  ''' Writes the Boolean to the named column of each row index returned by Selected; with no rows
  ''' selected, nothing changes.
  ''' </summary>
  Private Sub SetToggle(ByVal ColNam As String, ByVal NewVal As Boolean)
    Dim Selct As List(Of Integer) = Selected(PrcGrd)
    If Selct.Count > 0 Then
      For Each Row As Integer In Selct
        PrcGrd(ColNam, Row).Value = NewVal
      Next
    End If
  End Sub

  ''' <summary>
  ''' Same as SetToggle but for text values such as color, linetype, lineweight and transparency.
  ''' </summary>
  Private Sub SetValue(ByVal ColNam As String, ByVal NewVal As String)
    Dim Selct As List(Of Integer) = Selected(PrcGrd)
    If Selct.Count > 0 Then
      For Each Row As Integer In Selct
        PrcGrd(ColNam, Row).Value = NewVal
      Next
    End If
  End Sub

  Private Sub UpdateGrid(ByVal GrpNam As String)
    GrpFrm.Text = "Layer Group [" + GrpNam + "]"
    PrcGrd.SuspendLayout()
    ' Each column's AutoSizeMode is saved by name and set to None while row visibility changes,
    ' then restored afterwards.
    Dim ColLstI As New Dictionary(Of String, DataGridViewAutoSizeColumnMode)
    For Each ActCol As DataGridViewColumn In PrcGrd.Columns
      With ActCol
        ColLstI.Add(.Name, .AutoSizeMode)
        .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
      End With
    Next
    Dim GrpVis As Boolean
    ' "*" shows every row. Any other group shows only rows whose LayGrp matches exactly, including
    ' case.
    If GrpNam = "*" Then
      For Row As Integer = 0 To PrcGrd.RowCount - 1
        PrcGrd.Rows(Row).Visible = True
      Next
    Else
      ProgressInit(ActEdt, "Applying Filter", PrcGrd.RowCount)
      For Row As Integer = 0 To PrcGrd.RowCount - 1
        GrpVis = False
        Dim ActVal As String = CStr(PrcGrd("LayGrp", Row).Value)
        If Not ActVal Is Nothing Then
          If IsValid(ActVal) Then
            If ActVal = GrpNam Then GrpVis = True
          End If
        End If
        ' The new-row placeholder stays visible under any filter so rows can still be added.
        PrcGrd.Rows(Row).Visible = GrpVis OrElse PrcGrd.Rows(Row).IsNewRow
        ProgressBump(ActEdt)
      Next
      ProgressStop(ActEdt)
    End If
    For Each ActCol As DataGridViewColumn In PrcGrd.Columns
      ActCol.AutoSizeMode = ColLstI(ActCol.Name)
    Next
    PrcGrd.ResumeLayout()
  End Sub

  ''' <summary>
  ''' Rebuilds the group list with "*" first, then each distinct non-empty LayGrp in row order, and
  ''' finally shows DefVal as the selection.
  ''' </summary>
  Private Sub UpdateGroups(ByVal DefVal As String)
    PopGrp.Items.Clear()
    PopGrp.Items.Add("*")
    For Row As Integer = 0 To PrcGrd.RowCount - 1
      Dim ActVal As String = CStr(PrcGrd("LayGrp", Row).Value)
      If Not ActVal Is Nothing Then
        If IsValid(ActVal) Then
          If Not PopGrp.Items.Contains(ActVal) Then PopGrp.Items.Add(ActVal)
        End If
      End If
    Next
    PopGrp.Text = DefVal
  End Sub

#End Region 'Sub-Routines -----------------------------------------------------

End Class
