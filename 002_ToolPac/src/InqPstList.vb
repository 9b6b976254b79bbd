' Shows the contents of a plot style table file (.ctb or .stb) in a read-only grid. On load, the
' form lists the table files found in the Plot Styles folder under the ROAMABLEROOTPREFIX system
' variable. Picking a file from that list or through the open dialog sets StyFil. ProcessGrid then
' drops the file's first 60 bytes, inflates the rest with zlib, splits it into lines and turns
' each numbered plot_style block into a grid row. For .ctb files two swatch columns are tinted,
' and the toolbar buttons pass the finished grid to shared export helpers.
Imports System.ComponentModel
Imports System.Data
Imports System.IO
Imports IntelliCAD.Colors
Imports System.Drawing
Imports System.IO.Compression
Public Class InqPstList

  ''' <summary>
  ''' Plot styles folder, set in MainForm_Load. The list handler builds file paths from it, and the
  ''' open dialog starts there when SupExtStrings.IsValid accepts it.
  ''' </summary>
  Private StyPth As String = ""
  ''' <summary>
  ''' Full path of the table being shown. The dialog or list handler sets it just before calling
  ''' ProcessGrid, which reads it.
  ''' </summary>
  Private StyFil As String = ""

  ''' <summary>
  ''' One parsed plot style entry, held entirely as display text. RecordInit resets every field to
  ''' "?", so keys missing from a block show as "?".
  ''' </summary>
  Private Structure CtbRec
    Public AdaAdj As String
    Public ColNam As String
    Public ColVal As String
    Public DesVal As String
    Public DitVal As String
    Public EndSty As String
    Public FilSty As String
    Public GryVal As String
    Public JoiSty As String
    Public LinTyp As String
    Public LinWgt As String
    Public PenAct As String
    Public PenVir As String
    Public ScnVal As String
  End Structure

  Private Sub FilLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilLod.Click
    Dim Dlg As New OpenFileDialog()
    Dlg.Filter = "All Supported Formats|*.ctb;*.stb|AutoCAD Color Table File (*.ctb)|*.ctb|AutoCAD Style Table File (*.stb)|*.stb"
    Dlg.Title = "Open Table File"
    If Debugger.IsAttached Then
      Dlg.InitialDirectory = "D:\Temp\Plot Styles"
    ElseIf SupExtStrings.IsValid(StyPth) Then
      Dlg.InitialDirectory = StyPth
    End If
    If Dlg.ShowDialog <> DialogResult.OK Then Exit Sub
    ' Clearing the list selection raises SelectedIndexChanged, which stops at its -1 guard, so
    ' only the file chosen in the dialog is processed.
    FndLst.SelectedIndex = -1
    StyFil = Dlg.FileName
    ProcessGrid()
  End Sub

  Private Sub FndLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FndLst.SelectedIndexChanged
    ' Skips the -1 index set by FilLod_Click or by a cleared selection.
    If FndLst.SelectedIndex <= -1 Then Exit Sub
    StyFil = StyPth & "\" & FndLst.Text
    ProcessGrid()
  End Sub

  Private Sub FolOpn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolOpn.Click
    ' Opens the plot styles folder in Windows Explorer.
    Call System.Diagnostics.Process.Start("explorer.exe", StyPth)
  End Sub

  Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    Select Case e.KeyCode
      ' Escape closes the form; this works from any control because KeyPreview is set on load.
      Case Keys.Escape : Me.Close()
    End Select
  End Sub

  Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    StyPth = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("ROAMABLEROOTPREFIX") & "Plotters\Plot Styles"

    ' This loop variable shadows the StyFil field, so listing files leaves the current table path
    ' untouched. Only file names are listed; the list handler rebuilds the full path from StyPth.
    For Each StyFil As String In Directory.GetFiles(StyPth, "*.ctb", SearchOption.TopDirectoryOnly)
      FndLst.Items.Add(Path.GetFileName(StyFil))
    Next

    For Each StyFil As String In Directory.GetFiles(StyPth, "*.stb", SearchOption.TopDirectoryOnly)
      FndLst.Items.Add(Path.GetFileName(StyFil))
    Next

    Me.KeyPreview = True
  End Sub

  Private Sub ProcessGrid()
    Dim TxtAry() As String
    Dim FndPlt As Short
    Dim ZipBuf() As Byte = My.Computer.FileSystem.ReadAllBytes(StyFil)

    Dim ZipTmp As String = Path.GetTempFileName
    Dim TxtTmp As String = Path.GetTempFileName
    Try

    ' Reverse, shrink, reverse removes the first 60 bytes and keeps the rest in order. For
    ' example, a 1,060-byte file leaves 1,000 bytes for the zlib decoder.
    Array.Reverse(ZipBuf)
    Array.Resize(ZipBuf, ZipBuf.Length - 60)
    Array.Reverse(ZipBuf)
    My.Computer.FileSystem.WriteAllBytes(ZipTmp, ZipBuf, False)

    AppSupport.DecompressZlib(ZipTmp, TxtTmp)

    TxtAry = My.Computer.FileSystem.ReadAllText(TxtTmp).Split(vbLf)

    Finally
      ' Runs even when decompression throws, so both temp files are removed before the exception
      ' leaves ProcessGrid.
      File.Delete(ZipTmp)
      File.Delete(TxtTmp)
    End Try

    ' Under a debugger, the decoded text is written beside the source file with a .txt extension.
    If Debugger.IsAttached Then File.WriteAllLines(Path.ChangeExtension(StyFil, ".txt"), TxtAry)

    Dim LwtTbl As New Dictionary(Of Integer, Single)
    Dim TblPos As Integer
    Dim TblEnd As Integer

    ' Locates the custom_lineweight_table block. TblPos is the line after its header, and TblEnd
    ' is set at bare "}" lines met once TblPos is set.
    For CurIdx As Integer = 0 To TxtAry.Length - 1
      If Not TxtAry(CurIdx).StartsWith("custom_lineweight_table{") Then
        If TblPos > 0 And TxtAry(CurIdx) = "}" Then
          TblEnd = CurIdx - 1
        End If
      Else
        TblPos = CurIdx + 1
      End If
    Next

    If TblPos + TblEnd > 0 Then
      For CurIdx As Integer = TblPos To TblEnd
        Dim TmpLin As String = TxtAry(CurIdx)
        ' Each entry has the form index=value. For example, " 4=0.25" trims and splits to key 4
        ' and 0.25; a repeated key would make Add throw.
        Dim TmpAry As New List(Of String)(TmpLin.Trim.Split("="))
        LwtTbl.Add(CInt(TmpAry(0)), CSng(TmpAry(1)))
      Next
    End If

    Me.Text = "ToolPac Plot Support List [" & StyFil & "]"
    PrcGrd.Tag = Path.GetFileName(StyFil)
    ' Layout is suspended while the grid is rebuilt. The bound source and the columns from the
    ' previous file are both cleared.
    PrcGrd.SuspendLayout()
    PrcGrd.DataSource = Nothing
    PrcGrd.Rows.Clear()
    PrcGrd.Columns.Clear()

    FndPlt = -1
    Dim ColFlg As Boolean = False

    ' Only the first plot_style{ line counts; block parsing starts on the line after it.
    For CurIdx As Short = 0 To TxtAry.Length - 1
      If TxtAry(CurIdx).StartsWith("plot_style{") Then
        FndPlt = CurIdx
        Exit For
      End If
    Next

    If FndPlt > -1 Then

      ' ColFlg chooses between tinting the swatch columns and hiding them. Any extension other
      ' than .CTB takes the hiding path.
      Select Case Path.GetExtension(StyFil).ToUpper
        Case ".CTB"
          ColFlg = True
        Case ".STB"
          ColFlg = False
      End Select

      Dim PstTbl As New DataTable
      ' Columns 0 (SCR) and 2 (COL) hold block characters used as colour swatches. The colouring
      ' code addresses them and column 3 by position, so this order matters.
      PstTbl.Columns.Add("SCR", GetType(String))
      PstTbl.Columns.Add("Name", GetType(String))
      PstTbl.Columns.Add("COL", GetType(String))
      PstTbl.Columns.Add("Color", GetType(String))
      PstTbl.Columns.Add("Dithering", GetType(String))
      PstTbl.Columns.Add("GrayScale", GetType(String))
      PstTbl.Columns.Add("Pen(A)", GetType(String))
      PstTbl.Columns.Add("Pen(V)", GetType(String))
      PstTbl.Columns.Add("Screen", GetType(String))
      PstTbl.Columns.Add("Linetype", GetType(String))
      PstTbl.Columns.Add("Adaptive", GetType(String))
      PstTbl.Columns.Add("LineWeight", GetType(String))
      PstTbl.Columns.Add("EndStyle", GetType(String))
      PstTbl.Columns.Add("JoinStyle", GetType(String))
      PstTbl.Columns.Add("FillStyle", GetType(String))
      PstTbl.Columns.Add("Description", GetType(String))

      Me.Cursor = Cursors.WaitCursor

      Dim LinWgt As Integer = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("LWUNITS") ' 0 = Inches; 1 = mm

      Dim ACadDb As IntelliCAD.DatabaseServices.Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

      Dim BufRecAutoCad As New CtbRec
      Dim RecInitAutoCad As Boolean = False

      For CurIdx As Integer = FndPlt + 1 To TxtAry.Length - 1
        ' Quotes are stripped so values compare and display without them.
        Dim TmpLin As String = TxtAry(CurIdx).Trim.Replace("""", "")

        ' A short line ending in "{" whose remainder is numeric, such as "12{", opens a style
        ' block and resets the buffer record.
        If TmpLin.Length < 6 AndAlso TmpLin.EndsWith("{") Then

          If IsNumeric(TmpLin.Replace("{", "")) Then
            RecordInit(BufRecAutoCad)
            RecInitAutoCad = True
          End If

        ElseIf TmpLin = "}" AndAlso RecInitAutoCad <> Nothing Then

          ' The block's closing "}" adds the buffered record as one row, with swatch characters in
          ' the SCR and COL columns.
          PstTbl.Rows.Add(
          StrDup(3, "█"), BufRecAutoCad.ColNam,
          StrDup(3, "█"), BufRecAutoCad.ColVal, BufRecAutoCad.DitVal, BufRecAutoCad.GryVal,
          BufRecAutoCad.PenAct, BufRecAutoCad.PenVir, BufRecAutoCad.ScnVal,
          BufRecAutoCad.LinTyp, BufRecAutoCad.AdaAdj, BufRecAutoCad.LinWgt,
          BufRecAutoCad.EndSty, BufRecAutoCad.JoiSty, BufRecAutoCad.FilSty,
          BufRecAutoCad.DesVal)
          RecInitAutoCad = False

        ElseIf RecInitAutoCad Then

          ' Splitting on "=" keeps in TmpAry(1) only the text up to any second "=".
          Dim TmpAry() As String = TmpLin.Split("=")

          Select Case TmpAry(0)
            Case "adaptive_linetype"
              BufRecAutoCad.AdaAdj = IIf((TmpAry(1) = "TRUE"), "On", "Off")
            Case "color"
              ' A value of -1 displays as ByObject. Other values pass through ECL2RGB and then
              ' Rgb2Str to become display text.
              If TmpAry(1) = "-1" Then
                BufRecAutoCad.ColVal = "ByObject"
              Else
                BufRecAutoCad.ColVal = SupExtColorSys.Rgb2Str(SupExtColorSys.ECL2RGB(SupGenConvert.CInt32(TmpAry(1))))
              End If
            Case "color_policy"
              ' The policy value sets two flags at once: 3 turns both dithering and grayscale on,
              ' while 1 or 5 turns on dithering only. Unlisted values leave the "?" defaults.
              Select Case TmpAry(1)
                Case "0", "4"
                  BufRecAutoCad.DitVal = "Off"
                  BufRecAutoCad.GryVal = "Off"
                Case "1", "5"
                  BufRecAutoCad.DitVal = "On"
                  BufRecAutoCad.GryVal = "Off"
                Case "2"
                  BufRecAutoCad.DitVal = "Off"
                  BufRecAutoCad.GryVal = "On"
                Case "3"
                  BufRecAutoCad.DitVal = "On"
                  BufRecAutoCad.GryVal = "On"
              End Select
            Case "description"
              BufRecAutoCad.DesVal = TmpAry(1)
            Case "end_style"
              ' Known codes map to names and unknown codes are shown raw; fill and join styles
              ' follow the same pattern.
              Select Case TmpAry(1)
                Case "0"
                  BufRecAutoCad.EndSty = "Butt"
                Case "1"
                  BufRecAutoCad.EndSty = "Square"
                Case "2"
                  BufRecAutoCad.EndSty = "Round"
                Case "3"
                  BufRecAutoCad.EndSty = "Diamond"
                Case "4"
                  BufRecAutoCad.EndSty = "ByObject"
                Case Else
                  BufRecAutoCad.EndSty = TmpAry(1)
              End Select
            Case "fill_style"
              Select Case TmpAry(1)
                Case "64" : BufRecAutoCad.FilSty = "Solid"
                Case "65" : BufRecAutoCad.FilSty = "Checkerboard"
                Case "66" : BufRecAutoCad.FilSty = "Crosshatch"
                Case "67" : BufRecAutoCad.FilSty = "Diamonds"
                Case "68" : BufRecAutoCad.FilSty = "Horizontal Bars"
                Case "69" : BufRecAutoCad.FilSty = "Slant Left"
                Case "70" : BufRecAutoCad.FilSty = "Slant Right"
                Case "71" : BufRecAutoCad.FilSty = "Square Dots"
                Case "72" : BufRecAutoCad.FilSty = "Vertical Bars"
                Case "73" : BufRecAutoCad.FilSty = "ByObject"
                Case Else : BufRecAutoCad.FilSty = TmpAry(1)
              End Select
            Case "join_style"
              Select Case TmpAry(1)
                Case "0" : BufRecAutoCad.JoiSty = "Miter"
                Case "1" : BufRecAutoCad.JoiSty = "Bevel"
                Case "2" : BufRecAutoCad.JoiSty = "Round"
                Case "3" : BufRecAutoCad.JoiSty = "Diamond"
                Case "5" : BufRecAutoCad.JoiSty = "ByObject"
                Case Else : BufRecAutoCad.JoiSty = TmpAry(1)
              End Select
            Case "linetype"
              ' Code 31 displays as ByObject; any other linetype value is shown as stored.
              BufRecAutoCad.LinTyp = IIf((TmpAry(1) = "31"), "ByObject", TmpAry(1))
            Case "lineweight"
              ' With a custom table, the stored value is one more than a table key, so 0 becomes
              ' -1 and shows ByObject. For example, 5 looks up key 4; a table value of 0.25 shows
              ' as 0.25mm, or with LWUNITS 0 as 0.25/25.4 = 0.0098". Without a table, 0 means
              ' ByObject and other values go to WeightToString.
              If LwtTbl.Count > 0 Then
                Dim LwtIdx As Integer = CInt(TmpAry(1) - 1)
                If LwtIdx = -1 Then
                  BufRecAutoCad.LinWgt = "ByObject"
                Else
                  Dim LwtVal As Single = LwtTbl(LwtIdx)
                  If LinWgt = 0 Then
                    BufRecAutoCad.LinWgt = Format(LwtVal / 25.4, "0.0000") & """"
                  Else
                    BufRecAutoCad.LinWgt = Format(LwtVal, "0.00mm")
                  End If
                End If
              Else
                If TmpAry(1) = "0" Then
                  BufRecAutoCad.LinWgt = "ByObject"
                Else
                  BufRecAutoCad.LinWgt = SupGenWeights.WeightToString(CSng(TmpAry(1)), LinWgt, True)
                End If
              End If
            Case "localized_name"
              BufRecAutoCad.ColNam = TmpAry(1)
            Case "physical_pen_number"
              ' Pen number 0 displays as Auto, for both actual and virtual pens.
              BufRecAutoCad.PenAct = IIf((TmpAry(1) = "0"), "Auto", TmpAry(1))
            Case "screen"
              BufRecAutoCad.ScnVal = TmpAry(1)
            Case "virtual_pen_number"
              BufRecAutoCad.PenVir = IIf((TmpAry(1) = "0"), "Auto", TmpAry(1))
          End Select

        End If
      Next

      ' Binding the table makes the grid create one column per DataTable column, in the order
      ' added above.
      PrcGrd.DataSource = PstTbl
      Me.Cursor = Cursors.Default

    End If

    ' For colour tables, row i's SCR swatch takes ACI colour i+1. Its COL swatch takes the same
    ' colour when the entry is ByObject, or the parsed RGB when the text holds a comma; rows 0 to
    ' 254 map to ACI 1 to 255.
    If ColFlg Then

      PrcGrd.Columns(0).DefaultCellStyle.Font = New Font("Courier New", 8.25, FontStyle.Regular)
      PrcGrd.Columns(2).DefaultCellStyle.Font = New Font("Courier New", 8.25, FontStyle.Regular)

      For PstIdx As Short = 0 To 254
        Dim ColVal As String = PrcGrd(3, PstIdx).Value

        PrcGrd(0, PstIdx).Style.ForeColor = Color.FromArgb(SupExtColorAcd.ACI2RGB(PstIdx + 1))

        If ColVal = "ByObject" Then
          PrcGrd(2, PstIdx).Style.ForeColor = Color.FromArgb(SupExtColorAcd.ACI2RGB(PstIdx + 1))
        ElseIf ColVal.Contains(",") Then
          PrcGrd(2, PstIdx).Style.ForeColor = Color.FromArgb(SupExtColorSys.STR2RGB(ColVal))
        End If

      Next
    ElseIf PrcGrd.ColumnCount > 0 Then
      ' Style tables get no swatch colours, so both swatch columns are hidden. The ColumnCount
      ' check skips this when no plot_style block produced columns.
      PrcGrd.Columns(0).Visible = False
      PrcGrd.Columns(2).Visible = False
    End If

    For CurIdx As Short = 0 To PrcGrd.ColumnCount - 1
      ' Sorting is turned off so rows stay in file order.
      PrcGrd.Columns(CurIdx).SortMode = DataGridViewColumnSortMode.NotSortable
    Next

    ' Clearing the current cell leaves no row highlighted after loading.
    PrcGrd.CurrentCell = Nothing
    PrcGrd.ResumeLayout()
    PrcGrd.Focus()

  End Sub

  ''' <summary>
  ''' Passed ByRef because CtbRec is a structure; a ByVal copy would leave the caller's buffer
  ''' unchanged.
  ''' </summary>
  Private Sub RecordInit(ByRef TmpRec As CtbRec)
    TmpRec.AdaAdj = "?"
    TmpRec.ColNam = "?"
    TmpRec.ColVal = "?"
    TmpRec.DesVal = "?"
    TmpRec.DitVal = "?"
    TmpRec.EndSty = "?"
    TmpRec.FilSty = "?"
    TmpRec.GryVal = "?"
    TmpRec.JoiSty = "?"
    TmpRec.LinTyp = "?"
    TmpRec.LinWgt = "?"
    TmpRec.PenAct = "?"
    TmpRec.PenVir = "?"
    TmpRec.ScnVal = "?"
  End Sub

  Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
    ' Opens the help topic for this form through the active editor.
    Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "InqPstList")
  End Sub

  Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
    ' The toolbar handlers below pass the grid to SupExtDataGrid helpers for copying it or sending
    ' it to Excel, a browser, a file, a drawing table or Word.
    Call SupExtDataGrid.Copy(PrcGrd)
  End Sub

  Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
    Call SupExtDataGrid.SendToExcel(PrcGrd, False)
  End Sub

  Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
    Call SupExtDataGrid.SendToBrowser(PrcGrd)
  End Sub

  Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
    Call SupExtDataGrid.SendToFile(PrcGrd)
  End Sub

  Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
    Call SupExtDataGrid.SendToTable(PrcGrd)
  End Sub

  Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
    Call SupExtDataGrid.SendToWord(PrcGrd, False)
  End Sub

End Class
