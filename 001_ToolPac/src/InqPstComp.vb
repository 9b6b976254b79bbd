' Compares two plot style tables, either two color-dependent .ctb files or two named .stb files,
' side by side in a grid. On load it lists the table files found in the roaming plot styles
' folder. A pick from a list or from a file dialog sets the primary or secondary path, and the
' compare button checks that both paths share an extension before building the grid. ProcessGrid
' reads each file through ReadFile, which drops a fixed header and decompresses the rest into text
' lines. It then parses each numbered style block into a CtbRec and adds one row per style, keyed
' so that the two tables' versions of a style sort next to each other, and the toolbar buttons
' pass the finished grid to shared export routines.
Imports System.IO

#Region "InqPstComp"

Public Class InqPstComp
    ''' <summary>
    ''' Holds the display text of one style block while it is parsed. Each field feeds one grid
    ''' column, and RecordInit sets them all to "?" so that a property missing from the block shows
    ''' as "?".
    ''' </summary>
    Private Structure CtbRec
        Dim AdaAdj As String
        Dim ColNam As String
        Dim ColVal As String
        Dim DesVal As String
        Dim DitVal As String
        Dim EndSty As String
        Dim FilSty As String
        Dim GryVal As String
        Dim JoiSty As String
        Dim LinTyp As String
        Dim LinWgt As String
        Dim PenAct As String
        Dim PenVir As String
        Dim ScnVal As String
    End Structure
    ''' <summary>
    ''' Roaming plot styles folder, set on load from the ROAMABLEROOTPREFIX system variable; list
    ''' picks are joined to it with "/".
    ''' </summary>
    Dim StyPth As String = ""
    Private Sub FolOpn_Click(sender As Object, e As EventArgs)
        Process.Start("explorer.exe", StyPth)
    End Sub
    ''' <summary>
    ''' Full paths of the primary and secondary tables, where the empty string means nothing has
    ''' been chosen yet. Each is set by its list or by its file dialog, whichever was used last.
    ''' </summary>
    Dim PriFil As String = ""
    Dim SecFil As String = ""
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        StyPth = Bricscad.ApplicationServices.Application.GetSystemVariable("ROAMABLEROOTPREFIX") & "Plotters/Plot Styles"
        ' Both lists get the same names, .ctb files first and then .stb files, so either side may
        ' pick either type; the compare button rejects a mixed pair.
        Dim PriArr As String() = Directory.GetFiles(StyPth, "*.ctb", SearchOption.TopDirectoryOnly)
        For Each CtbFil As String In PriArr
            PriLst.Items.Add(System.IO.Path.GetFileName(CtbFil))
            SecLst.Items.Add(System.IO.Path.GetFileName(CtbFil))
        Next
        Dim SecArr As String() = Directory.GetFiles(StyPth, "*.stb", SearchOption.TopDirectoryOnly)
        For Each StbFil As String In SecArr
            PriLst.Items.Add(System.IO.Path.GetFileName(StbFil))
            SecLst.Items.Add(System.IO.Path.GetFileName(StbFil))
        Next
    End Sub
    Private Sub PrcCmp_Click(sender As Object, e As EventArgs) Handles PrcCmp.Click
        ' The extensions are compared case-insensitively. A compare with no file chosen on either
        ' side is stopped first.
        If PriFil = "" AndAlso SecFil = "" Then
            MsgBox("Select both table files.", MsgBoxStyle.Exclamation, Text)
        ElseIf Path.GetExtension(PriFil.ToUpper) = Path.GetExtension(SecFil.ToUpper) Then
            ProcessGrid()
        Else
            MsgBox("Table Type Mismatch!", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub
    Private Sub PriLod_Click(sender As Object, e As EventArgs) Handles PriLod.Click
        Dim OpnDlg As New OpenFileDialog
        OpnDlg.Filter = "All Supported Formats|*.ctb;*.stb|AutoCAD Color Table File (*.ctb)|*.ctb|AutoCAD Style Table File (*.stb)|*.stb"
        OpnDlg.Title = "Open Table File"
        If OpnDlg.ShowDialog() = DialogResult.OK Then
            ' Clearing the list selection raises SelectedIndexChanged, but that handler ignores
            ' index -1, so the path from the dialog is the one kept.
            PriLst.SelectedIndex = -1
            PriFil = OpnDlg.FileName
        End If
    End Sub
    Private Sub PriLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PriLst.SelectedIndexChanged
        If PriLst.SelectedIndex > -1 Then
            PriFil = StyPth & "/" & PriLst.Text
        End If
    End Sub
    Private Sub ProcessGrid()
        Dim TmpLst As New List(Of List(Of String))
        ' Index 0 holds the primary file's lines and index 1 the secondary's; the loop below
        ' relies on this order to tag rows P and S.
        TmpLst.Add(ReadFile(PriFil))
        TmpLst.Add(ReadFile(SecFil))

        PrcGrd.SuspendLayout()
        ' The old data source is detached before rows and columns are cleared, so a repeat compare
        ' starts from an empty grid.
        PrcGrd.DataSource = Nothing
        PrcGrd.Rows.Clear()
        PrcGrd.Columns.Clear()

        Dim IsCtb As Boolean = False
        Dim PrcTbl As New Data.DataTable
        PrcTbl.Columns.Add("ID", GetType(String))
        ' SCR and COL each hold three block characters. For .ctb tables they are tinted below as
        ' swatches of the index color and the mapped color.
        PrcTbl.Columns.Add("SCR", GetType(String))
        PrcTbl.Columns.Add("Name", GetType(String))
        PrcTbl.Columns.Add("COL", GetType(String))
        PrcTbl.Columns.Add("Color", GetType(String))
        PrcTbl.Columns.Add("Dithering", GetType(String))
        PrcTbl.Columns.Add("GrayScale", GetType(String))
        PrcTbl.Columns.Add("Pen(A)", GetType(String))
        PrcTbl.Columns.Add("Pen(V)", GetType(String))
        PrcTbl.Columns.Add("Screen", GetType(String))
        PrcTbl.Columns.Add("Linetype", GetType(String))
        PrcTbl.Columns.Add("Adaptive", GetType(String))
        PrcTbl.Columns.Add("LineWeight", GetType(String))
        PrcTbl.Columns.Add("EndStyle", GetType(String))
        PrcTbl.Columns.Add("JoinStyle", GetType(String))
        PrcTbl.Columns.Add("FillStyle", GetType(String))
        PrcTbl.Columns.Add("Description", GetType(String))

        Me.Cursor = Cursors.WaitCursor
        ' LWUNITS is read once and passed to every lineweight conversion.
        Dim LwtUnt As Short = Bricscad.ApplicationServices.Application.GetSystemVariable("LWUNITS")
        Dim TblCnt As Short = 0
        For Each CurArr As List(Of String) In TmpLst
            TblCnt += 1
            Dim FirEnt As Short = -1
            Dim LasEnt As Short = -1
            Dim EntCnt As Short = 0
            ' Lines before the first "plot_style{" line are skipped, and a file with no such line
            ' adds no rows.
            For LinSeq As Short = 0 To CurArr.Count - 1
                If CurArr(LinSeq).StartsWith("plot_style{") Then
                    FirEnt = LinSeq
                    Exit For
                End If
            Next
            If FirEnt > -1 Then
                ' The table type comes from the primary path only, which the compare button has
                ' already matched to the secondary's extension.
                Select Case System.IO.Path.GetExtension(PriFil).ToUpper
                    Case ".CTB" : IsCtb = True
                    Case ".STB" : IsCtb = False
                    Case Else
                End Select
                Dim StlIdx As Short = 0
                Dim CtbRec As New CtbRec
                Dim InProc As Boolean = False
                For LinSeq As Short = FirEnt + 1 To CurArr.Count - 1
                    ' Trim also drops any carriage return left by the LF-only split in ReadFile.
                    ' Quotes are removed from every line, values included.
                    Dim CurLin As String = CurArr(LinSeq).Trim.Replace(Chr(34), "")
                    ' A short line ending in "{" with a number before it opens a style. For
                    ' example, "12{" sets StlIdx to 12 and resets the record, while "plot_style{"
                    ' is too long and a non-numeric opener is ignored.
                    If CurLin.Length < 6 AndAlso CurLin.EndsWith("{") Then
                        Dim NewVal As String = CurLin.Replace("{", "")
                        If IsNumeric(NewVal) Then
                            StlIdx = CInt(NewVal)
                            RecordInit(CtbRec)
                            InProc = True
                        End If
                    ElseIf CurLin = "}" AndAlso InProc Then
                        ' The key is the zero-padded index plus P or S. For example, style 7 of
                        ' the secondary table gives "007-S", so sorting on this column puts
                        ' "007-P" directly above "007-S".
                        Dim StlKey As String = Format(StlIdx, "000") & "-" & IIf(TblCnt = 1, "P", "S")
                        PrcTbl.Rows.Add(StlKey, StrDup(3, "█"c), CtbRec.ColNam, StrDup(3, "█"c), CtbRec.ColVal, CtbRec.DitVal, CtbRec.GryVal, CtbRec.PenAct, CtbRec.PenVir, CtbRec.ScnVal, CtbRec.LinTyp, CtbRec.AdaAdj, CtbRec.LinWgt, CtbRec.EndSty, CtbRec.JoiSty, CtbRec.FilSty, CtbRec.DesVal)
                        InProc = False
                    ElseIf InProc Then
                        ' Each property line is split at "=", so a value keeps only the text up to
                        ' any further "=" it contains. Keys not listed below are ignored.
                        Dim CurAry() As String = CurLin.Split("=")
                        Select Case CurAry(0)
                            Case "adaptive_linetype" : CtbRec.AdaAdj = IIf(CurAry(1) = "TRUE", "On", "Off")
                            Case "color"
                                ' -1 is shown as ByObject. Any other number is converted through
                                ' ECL2RGB to a color string, which the coloring loop reads back
                                ' when it contains a comma.
                                If CurAry(1) = "-1" Then
                                    CtbRec.ColVal = "ByObject"
                                Else
                                    CtbRec.ColVal = SupExtColorSys.Rgb2Str(SupExtColorSys.ECL2RGB(SupGenConvert.CInt32(CurAry(1))))
                                End If
                            Case "color_policy"
                                ' The cases agree with bit 0 meaning dithering and bit 1
                                ' grayscale, with 4 and 5 read like 0 and 1; for example, 3 turns
                                ' both on. Any other value leaves both at "?".
                                Select Case CurAry(1)
                                    Case "0", "4" : CtbRec.DitVal = "Off" : CtbRec.GryVal = "Off"
                                    Case "1", "5" : CtbRec.DitVal = "On" : CtbRec.GryVal = "Off"
                                    Case "2" : CtbRec.DitVal = "Off" : CtbRec.GryVal = "On"
                                    Case "3" : CtbRec.DitVal = "On" : CtbRec.GryVal = "On"
                                End Select
                            Case "description" : CtbRec.DesVal = CurAry(1)
                            Case "end_style"
                                ' A code without a case is shown as the raw number; fill and join
                                ' styles below do the same.
                                Select Case CurAry(1)
                                    Case "0" : CtbRec.EndSty = "Butt"
                                    Case "1" : CtbRec.EndSty = "Square"
                                    Case "2" : CtbRec.EndSty = "Round"
                                    Case "3" : CtbRec.EndSty = "Diamond"
                                    Case "4" : CtbRec.EndSty = "ByObject"
                                    Case Else : CtbRec.EndSty = CurAry(1)
                                End Select
                            Case "fill_style"
                                Select Case CurAry(1)
                                    Case "64" : CtbRec.FilSty = "Solid"
                                    Case "65" : CtbRec.FilSty = "Checkerboard"
                                    Case "66" : CtbRec.FilSty = "Crosshatch"
                                    Case "67" : CtbRec.FilSty = "Diamonds"
                                    Case "68" : CtbRec.FilSty = "Horizontal Bars"
                                    Case "69" : CtbRec.FilSty = "Slant Left"
                                    Case "70" : CtbRec.FilSty = "Slant Right"
                                    Case "71" : CtbRec.FilSty = "Square Dots"
                                    Case "72" : CtbRec.FilSty = "Vertical Bars"
                                    Case "73" : CtbRec.FilSty = "ByObject"
                                    Case Else : CtbRec.FilSty = CurAry(1)
                                End Select
                            Case "join_style"
                                Select Case CurAry(1)
                                    Case "0" : CtbRec.JoiSty = "Miter"
                                    Case "1" : CtbRec.JoiSty = "Bevel"
                                    Case "2" : CtbRec.JoiSty = "Round"
                                    Case "3" : CtbRec.JoiSty = "Diamond"
                                    Case "5" : CtbRec.JoiSty = "ByObject"
                                    Case Else : CtbRec.JoiSty = CurAry(1)
                                End Select
                            ' 31 is shown as ByObject, and any other linetype code is shown as its
                            ' raw number.
                            Case "linetype" : CtbRec.LinTyp = IIf(CurAry(1) = "31", "ByObject", CurAry(1))
                            Case "lineweight"
                                If CurAry(1) = "0" Then
                                    CtbRec.LinWgt = "ByObject"
                                Else
                                    ' Nonzero weights are formatted in the LWUNITS setting read
                                    ' above.
                                    CtbRec.LinWgt = SupGenWeights.WeightToString(CurAry(1), LwtUnt, True)
                                End If
                            Case "localized_name" : CtbRec.ColNam = CurAry(1)
                            ' A pen number of 0 is shown as Auto, here and for the virtual pen.
                            Case "physical_pen_number" : CtbRec.PenAct = IIf(CurAry(1) = "0", "Auto", CurAry(1))
                            Case "screen" : CtbRec.ScnVal = CurAry(1)
                            Case "virtual_pen_number" : CtbRec.PenVir = IIf(CurAry(1) = "0", "Auto", CurAry(1))
                            Case Else
                        End Select
                    End If
                Next
            End If
        Next
        PrcGrd.DataSource = PrcTbl
        Me.Cursor = Cursors.Default
        ' Sorting by ID pairs each style's P and S rows. It runs before the cells are styled and
        ' before header sorting is turned off below.
        PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        If IsCtb Then
            PrcGrd.Columns(1).DefaultCellStyle.Font = New Font("Courier New", 8.25, FontStyle.Regular)
            PrcGrd.Columns(3).DefaultCellStyle.Font = New Font("Courier New", 8.25, FontStyle.Regular)
            For Row As Short = 0 To PrcGrd.RowCount - 1
                Dim IdxVal As String = PrcGrd(0, Row).Value
                ' IdxNum is the style index plus one, so "006-P" gives 7, and that number is used
                ' as the color index for the SCR swatch.
                Dim IdxNum As Short = CInt(IdxVal.Substring(0, 3)) + 1
                Dim ColVal As String = PrcGrd(4, Row).Value
                PrcGrd(1, Row).Style.ForeColor = Color.FromArgb(SupExtColorAcd.ACI2RGB(Math.Abs(IdxNum)))
                ' A ByObject color reuses the index color, and a color string with a comma is
                ' parsed back to RGB. Any other text, such as "?", leaves the swatch untinted.
                If ColVal = "ByObject" Then
                    PrcGrd(3, Row).Style.ForeColor = Color.FromArgb(SupExtColorAcd.ACI2RGB(Math.Abs(IdxNum)))
                ElseIf ColVal.Contains(",") Then
                    PrcGrd(3, Row).Style.ForeColor = Color.FromArgb(SupExtColorSys.STR2RGB(ColVal))
                End If
                ' Rows with an even IdxNum are shaded. Since both rows of a style share IdxNum,
                ' whole P/S pairs alternate between shaded and plain.
                If IdxNum Mod 2 = 0 Then
                    For Col As Short = 0 To PrcGrd.Columns.Count - 1
                        PrcGrd(Col, Row).Style.BackColor = Color.FromArgb(239, 239, 239)
                    Next
                End If
            Next
        Else
            ' The swatch columns are only tinted for .ctb tables, so for .stb tables both are
            ' hidden.
            PrcGrd.Columns(1).Visible = False
            PrcGrd.Columns(3).Visible = False
        End If
        For Col As Short = 0 To PrcGrd.ColumnCount - 1
            ' Header sorting is disabled so a click on a header cannot separate the paired P and S
            ' rows.
            PrcGrd.Columns(Col).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        PrcGrd.ResumeLayout()
        PrcGrd.Focus()
    End Sub
    Private Function ReadFile(FilNam As String) As List(Of String)
        Dim RtnLst As New List(Of String)
        Dim TmpBin() As Byte = My.Computer.FileSystem.ReadAllBytes(FilNam)
        Dim InpFil As String = System.IO.Path.GetTempFileName
        Dim OutFil As String = System.IO.Path.GetTempFileName
        Try
            ' Reversing, shrinking by 60 and reversing back drops the first 60 bytes, so a
            ' 100-byte file keeps bytes 60 to 99. A file under 60 bytes makes Resize throw, and
            ' the Finally block still removes the temp files.
            Array.Reverse(TmpBin)
            Array.Resize(TmpBin, TmpBin.Length - 60)
            Array.Reverse(TmpBin)
            My.Computer.FileSystem.WriteAllBytes(InpFil, TmpBin, False)
            ' The remaining bytes go to one temp file, and AppSupport.DecompressZlib writes its
            ' output to the second, whose text is split on LF into the returned lines.
            AppSupport.DecompressZlib(InpFil, OutFil)
            RtnLst.AddRange(My.Computer.FileSystem.ReadAllText(OutFil).Split(vbLf))
        Finally
            ' The temp files are deleted whether or not decompressing or reading throws.
            File.Delete(InpFil)
            File.Delete(OutFil)
        End Try
        Return RtnLst
    End Function
    ''' <summary>
    ''' CtbRec is a structure, so it is passed ByRef to reset the caller's record. Without the
    ''' reset, a property missing from one style would show the previous style's value.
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
    Private Sub SecLod_Click(sender As Object, e As EventArgs) Handles SecLod.Click
        Dim OpnDlg As New OpenFileDialog
        OpnDlg.Filter = "All Supported Formats|*.ctb;*.stb|AutoCAD Color Table File (*.ctb)|*.ctb|AutoCAD Style Table File (*.stb)|*.stb"
        OpnDlg.Title = "Open Table File"
        If OpnDlg.ShowDialog() = DialogResult.OK Then
            SecLst.SelectedIndex = -1
            SecFil = OpnDlg.FileName
        End If
    End Sub
    Private Sub SecLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SecLst.SelectedIndexChanged
        If SecLst.SelectedIndex > -1 Then
            SecFil = StyPth & "/" & SecLst.Text
        End If
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' Shows the InqPstComp help topic through SupExtEditor, passing ActEdt.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "InqPstComp")
    End Sub
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs)
        SupExtDataGrid.Copy(PrcGrd)
    End Sub
    ''' <summary>
    ''' This handler and the ones below pass the grid, as built, sorted and colored by ProcessGrid,
    ''' to a SupExtDataGrid routine without rebuilding the data.
    ''' </summary>
    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub
    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub
    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        SupExtDataGrid.SendToFile(PrcGrd)
    End Sub
    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(PrcGrd)
    End Sub
    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub
End Class
#End Region
