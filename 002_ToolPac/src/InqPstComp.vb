' Lets the user pick two plot style tables of the same type, CTB or STB, either from the plot
' style folder or from any file, and compares them side by side in PrcGrd. ProcessGrid has
' ReadFile decode each file to text lines, parses each numbered record into a CtbRec, and adds one
' DataTable row per record, tagged "P" for the primary file and "S" for the secondary. Sorting by
' that ID puts the two versions of each index next to each other. CTB tables also get coloured
' swatch columns and alternating shading, and the toolbar handlers pass the finished grid to
' SupExtDataGrid for export.
Imports System.IO
Imports System.ComponentModel

Public Class InqPstComp

    ''' <summary>
    ''' Plot style folder resolved in MainForm_Load; the list handlers use it to turn a bare file
    ''' name into a full path.
    ''' </summary>
    Private StyPth As String = ""
    ''' <summary>
    ''' PriFil and SecFil hold full paths, and an empty string means no table is chosen yet, which
    ''' PrcCmp_Click checks; whichever of list selection or file dialog ran last decides the value.
    ''' </summary>
    Private PriFil As String = ""
    Private SecFil As String = ""

    ''' <summary>
    ''' Holds display text for one record while its lines are parsed; RecordInit sets every field to
    ''' "?" at each record start, so a key missing from a record shows "?" rather than the previous
    ''' record's value.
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


    Private Sub FolOpn_Click(sender As Object, e As EventArgs)
        ' StyPth stays empty until MainForm_Load has run.
        Process.Start("explorer.exe", StyPth)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The subfolder is appended with no separator inserted, so the system variable's text must
        ' end with one for the path to be valid.
        StyPth = CStr(IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("ROAMABLEROOTPREFIX") & "Plotters\Plot Styles")
        ' Both lists receive the same bare names, CTB files first and then STB; GetFiles throws if
        ' the folder does not exist.
        For Each flnam As String In Directory.GetFiles(StyPth, "*.ctb", SearchOption.TopDirectoryOnly)
            PriLst.Items.Add(Path.GetFileName(flnam))
            SecLst.Items.Add(Path.GetFileName(flnam))
        Next
        For Each flnam As String In Directory.GetFiles(StyPth, "*.stb", SearchOption.TopDirectoryOnly)
            PriLst.Items.Add(Path.GetFileName(flnam))
            SecLst.Items.Add(Path.GetFileName(flnam))
        Next
    End Sub

    Private Sub PrcCmp_Click(sender As Object, e As EventArgs) Handles PrcCmp.Click
        If PriFil = "" OrElse SecFil = "" Then
            MsgBox("Select both tables first.", MsgBoxStyle.Exclamation, Me.Text)
        ElseIf Path.GetExtension(PriFil.ToUpper) = Path.GetExtension(SecFil.ToUpper) Then
            ProcessGrid()
        Else
            MsgBox("Table Type Mismatch!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub PriLod_Click(sender As Object, e As EventArgs) Handles PriLod.Click
        Dim ofd As New OpenFileDialog
        ofd.Filter = "All Supported Formats|*.ctb;*.stb|AutoCAD Color Table File (*.ctb)|*.ctb|AutoCAD Style Table File (*.stb)|*.stb"
        ofd.Title = "Open Table File"
        If ofd.ShowDialog() = DialogResult.OK Then
            ' Setting -1 raises PriLst_SelectedIndexChanged, whose guard ignores -1, so the stale
            ' list highlight is cleared without overwriting the path picked here.
            PriLst.SelectedIndex = -1
            PriFil = ofd.FileName
        End If
    End Sub

    Private Sub PriLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PriLst.SelectedIndexChanged
        ' Skips the -1 raised when a selection is cleared, including the clearing done in
        ' PriLod_Click.
        If PriLst.SelectedIndex > -1 Then
            PriFil = StyPth & "\" & PriLst.Text
        End If
    End Sub

    ''' <summary>
    ''' Reads both tables, parses them into one DataTable, binds it, sorts by ID and styles the
    ''' grid; layout stays suspended until the end to avoid redraws while rows and styles change.
    ''' </summary>
    Private Sub ProcessGrid()
        Dim InpFil As New List(Of List(Of String))
        Dim IstRed As Boolean
        Dim RecNam As String
        Dim LwUnits As Short
        Dim FilCnt As Short
        Dim CtbIdx As Short
        Dim CtbCnt As Short
        Dim CtbPfx As String
        Dim CtbVal As String
        Dim CtbDat As DataTable
        Dim CtbSuf As String
        Dim CtbSfx As String
        Dim TmpLst As List(Of String)
        Dim TmpRec As CtbRec
        Dim RecEnd As Boolean

        InpFil.Add(ReadFile(PriFil))
        InpFil.Add(ReadFile(SecFil))

        PrcGrd.SuspendLayout()

        ' A bound grid's rows cannot be cleared directly, so the data source is detached before
        ' Rows and Columns are cleared.
        PrcGrd.DataSource = Nothing
        PrcGrd.Rows.Clear()
        PrcGrd.Columns.Clear()

        IstRed = False

        ' Every column is text; SCR and COL hold a three-block swatch string whose colour is set
        ' per cell after binding.
        CtbDat = New DataTable
        CtbDat.Columns.Add("ID", GetType(String))
        CtbDat.Columns.Add("SCR", GetType(String))
        CtbDat.Columns.Add("Name", GetType(String))
        CtbDat.Columns.Add("COL", GetType(String))
        CtbDat.Columns.Add("Color", GetType(String))
        CtbDat.Columns.Add("Dithering", GetType(String))
        CtbDat.Columns.Add("GrayScale", GetType(String))
        CtbDat.Columns.Add("Pen(A)", GetType(String))
        CtbDat.Columns.Add("Pen(V)", GetType(String))
        CtbDat.Columns.Add("Screen", GetType(String))
        CtbDat.Columns.Add("Linetype", GetType(String))
        CtbDat.Columns.Add("Adaptive", GetType(String))
        CtbDat.Columns.Add("LineWeight", GetType(String))
        CtbDat.Columns.Add("EndStyle", GetType(String))
        CtbDat.Columns.Add("JoinStyle", GetType(String))
        CtbDat.Columns.Add("FillStyle", GetType(String))
        CtbDat.Columns.Add("Description", GetType(String))

        Cursor = Cursors.WaitCursor
        ' LWUNITS is read once and passed to WeightToString for every lineweight value.
        LwUnits = CShort(IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("LWUNITS"))
        FilCnt = 0
        For Each InpLin As List(Of String) In InpFil
            FilCnt += 1S
            CtbIdx = -1
            ' Finds the first line that starts exactly with "plot_style{", with no trimming; if
            ' none is found CtbIdx stays -1 and that file adds no rows.
            For CtbCnt = 0 To CShort(InpLin.Count - 1)
                If InpLin(CtbCnt).StartsWith("plot_style{") Then
                    CtbIdx = CtbCnt
                    Exit For
                End If
            Next
            If CtbIdx > -1 Then
                ' Both passes take the type from PriFil; PrcCmp_Click has already ensured SecFil
                ' has the same extension.
                Select Case Path.GetExtension(PriFil).ToUpper
                    Case ".CTB" : IstRed = True
                    Case ".STB" : IstRed = False
                End Select

                CtbCnt = 0
                TmpRec = Nothing
                RecEnd = False
                For CtbIdx = CShort(CtbIdx + 1) To CShort(InpLin.Count - 1)
                    ' Trim drops indentation and the carriage return ReadFile leaves on each line,
                    ' and quotes are removed so values compare unquoted.
                    CtbPfx = InpLin(CtbIdx).Trim.Replace("""", "")
                    ' A record opens on a short line ending in "{" whose remaining text is
                    ' numeric, e.g. "12{" gives CtbCnt 12; a short non-numeric opener takes this
                    ' branch and is ignored.
                    If CtbPfx.Length < 6 AndAlso CtbPfx.EndsWith("{") Then
                        CtbVal = CtbPfx.Replace("{", "")
                        If IsNumeric(CtbVal) Then
                            CtbCnt = CShort(CInt(CtbVal))
                            RecordInit(TmpRec)
                            RecEnd = True
                        End If
                    ElseIf CtbPfx = "}" AndAlso RecEnd Then
                        ' Index 7 from the secondary file gives "007-S"; three digits keep text
                        ' sorting in numeric order up to 999, and "P" sorts before "S" for the
                        ' same index.
                        RecNam = Format(CtbCnt, "000") & "-" & IIf(FilCnt = 1, "P", "S")
                        CtbDat.Rows.Add(New Object() {RecNam, StrDup(3, "█"c), TmpRec.ColNam, StrDup(3, "█"c), TmpRec.ColVal, TmpRec.DitVal, TmpRec.GryVal,
                                        TmpRec.PenAct, TmpRec.PenVir, TmpRec.ScnVal, TmpRec.LinTyp, TmpRec.AdaAdj, TmpRec.LinWgt, TmpRec.EndSty,
                                        TmpRec.JoiSty, TmpRec.FilSty, TmpRec.DesVal})
                        RecEnd = False
                    ElseIf RecEnd Then
                        CtbSuf = CtbPfx
                        ' The key is the text before the first "="; each case takes its value from
                        ' element 1, the text between the first and second "=", and keys not
                        ' listed are ignored.
                        CtbSfx = CtbSuf.Split("="c)(0)
                        Select Case CtbSfx
                            Case "localized_name" : TmpRec.ColNam = CtbSuf.Split("="c)(1)
                            Case "description" : TmpRec.DesVal = CtbSuf.Split("="c)(1)
                            Case "adaptive_linetype" : TmpRec.AdaAdj = CStr(IIf(CtbSuf.Split("="c)(1) = "TRUE", "On", "Off"))
                            Case "color"
                                TmpLst = (CtbSuf.Split("="c)).ToList
                                ' "-1" is shown as ByObject; other values go through ECL2RGB and
                                ' Rgb2Str, and a comma in the resulting text is what later
                                ' triggers colouring of the COL swatch.
                                If TmpLst.Item(1) = "-1" Then
                                    TmpRec.ColVal = "ByObject"
                                Else
                                    TmpRec.ColVal = SupExtColorSys.Rgb2Str(SupExtColorSys.ECL2RGB(SupGenConvert.CInt32(TmpLst.Item(1))))
                                End If
                            Case "color_policy"
                                TmpLst = (CtbSuf.Split("="c)).ToList
                                ' A value outside 0 to 5 matches no case and leaves both fields at
                                ' "?".
                                Select Case TmpLst.Item(1)
                                    Case "0", "4"
                                        TmpRec.DitVal = "Off"
                                        TmpRec.GryVal = "Off"
                                    Case "1", "5"
                                        TmpRec.DitVal = "On"
                                        TmpRec.GryVal = "Off"
                                    Case "2"
                                        TmpRec.DitVal = "Off"
                                        TmpRec.GryVal = "On"
                                    Case "3"
                                        TmpRec.DitVal = "On"
                                        TmpRec.GryVal = "On"
                                End Select
                            ' Pen numbers show "0" as "Auto", otherwise the raw number.
                            Case "physical_pen_number" : TmpRec.PenAct = CStr(IIf(CtbSuf.Split("="c)(1) = "0", "Auto", CtbSuf.Split("="c)(1)))
                            Case "screen" : TmpRec.ScnVal = CtbSuf.Split("="c)(1)
                            Case "virtual_pen_number" : TmpRec.PenVir = CStr(IIf(CtbSuf.Split("="c)(1) = "0", "Auto", CtbSuf.Split("="c)(1)))
                            Case "linetype" : TmpRec.LinTyp = CStr(IIf(CtbSuf.Split("="c)(1) = "31", "ByObject", CtbSuf.Split("="c)(1)))
                            ' "0" shows as ByObject; any other value is parsed with CSng and
                            ' formatted with the LWUNITS setting read above.
                            Case "lineweight" : TmpRec.LinWgt = If(CtbSuf.Split("="c)(1) = "0", "ByObject", SupGenWeights.WeightToString(CSng(CtbSuf.Split("="c)(1)), LwUnits, True))
                            Case "end_style"
                                TmpLst = (CtbSuf.Split("="c)).ToList
                                Select Case TmpLst.Item(1)
                                    Case "0" : TmpRec.EndSty = "Butt"
                                    Case "1" : TmpRec.EndSty = "Square"
                                    Case "2" : TmpRec.EndSty = "Round"
                                    Case "3" : TmpRec.EndSty = "Diamond"
                                    Case "4" : TmpRec.EndSty = "ByObject"
                                    ' Codes without a name are shown raw, so unexpected values
                                    ' stay visible in the comparison.
                                    Case Else : TmpRec.EndSty = CtbSuf.Split("="c)(1)
                                End Select
                            Case "join_style"
                                TmpLst = (CtbSuf.Split("="c)).ToList
                                Select Case TmpLst.Item(1)
                                    Case "0" : TmpRec.JoiSty = "Miter"
                                    Case "1" : TmpRec.JoiSty = "Bevel"
                                    Case "2" : TmpRec.JoiSty = "Round"
                                    Case "3" : TmpRec.JoiSty = "Diamond"
                                    Case "5" : TmpRec.JoiSty = "ByObject"
                                    Case Else : TmpRec.JoiSty = CtbSuf.Split("="c)(1)
                                End Select
                            Case "fill_style"
                                TmpLst = (CtbSuf.Split("="c)).ToList
                                Select Case TmpLst.Item(1)
                                    Case "64" : TmpRec.FilSty = "Solid"
                                    Case "65" : TmpRec.FilSty = "Checkerboard"
                                    Case "66" : TmpRec.FilSty = "Crosshatch"
                                    Case "67" : TmpRec.FilSty = "Diamonds"
                                    Case "68" : TmpRec.FilSty = "Horizontal Bars"
                                    Case "69" : TmpRec.FilSty = "Slant Left"
                                    Case "70" : TmpRec.FilSty = "Slant Right"
                                    Case "71" : TmpRec.FilSty = "Square Dots"
                                    Case "72" : TmpRec.FilSty = "Vertical Bars"
                                    Case "73" : TmpRec.FilSty = "ByObject"
                                    Case Else : TmpRec.FilSty = CtbSuf.Split("="c)(1)
                                End Select
                        End Select
                    End If
                Next
            End If
        Next

        PrcGrd.DataSource = CtbDat
        Cursor = Cursors.Default

        ' Sorting on ID places each index's P row directly above its S row.
        PrcGrd.Sort(PrcGrd.Columns(0), ListSortDirection.Ascending)
        If IstRed Then
            PrcGrd.Columns(1).DefaultCellStyle.Font = New Font("Courier New", 8.25F, FontStyle.Regular)
            PrcGrd.Columns(3).DefaultCellStyle.Font = New Font("Courier New", 8.25F, FontStyle.Regular)
            For RecIdx As Short = 0 To CShort(PrcGrd.RowCount - 1)
                ' The first three ID characters plus one, e.g. "012-P" gives 13.
                Dim RecCnt As Short = CShort(CInt(CStr(PrcGrd(0, RecIdx).Value).Substring(0, 3)) + 1)
                Dim ColVal As String = CStr(PrcGrd(4, RecIdx).Value)
                ' The SCR swatch is coloured from RecCnt through ACI2RGB, independent of the
                ' colour stored in the table.
                PrcGrd(1, RecIdx).Style.ForeColor = System.Drawing.Color.FromArgb(CInt(SupExtColorAcd.ACI2RGB(Math.Abs(RecCnt))))
                ' ByObject reuses the SCR colour, text with a comma goes through STR2RGB, and
                ' anything else such as "?" keeps the default colour.
                If ColVal = "ByObject" Then
                    PrcGrd(3, RecIdx).Style.ForeColor = System.Drawing.Color.FromArgb(CInt(SupExtColorAcd.ACI2RGB(Math.Abs(RecCnt))))
                ElseIf ColVal.Contains(",") Then
                    PrcGrd(3, RecIdx).Style.ForeColor = System.Drawing.Color.FromArgb(CInt(SupExtColorSys.STR2RGB(ColVal)))
                End If
                ' Even RecCnt means odd index: rows 012-P and 012-S (13) stay plain and both 013
                ' rows (14) are grey, so each P/S pair shares one shade.
                If RecCnt Mod 2 = 0 Then
                    For ColIdx As Short = 0 To CShort(PrcGrd.Columns.Count - 1)
                        PrcGrd(ColIdx, RecIdx).Style.BackColor = Color.FromArgb(239, 239, 239)
                    Next
                End If
            Next
        Else
            ' STB records carry no per-index swatch, so both swatch columns are hidden.
            PrcGrd.Columns(1).Visible = False
            PrcGrd.Columns(3).Visible = False
        End If
        ' Column sorting is turned off, which keeps the ID order the pairing and shading above
        ' were applied to.
        For ColIdx As Short = 0 To CShort(PrcGrd.ColumnCount - 1)
            PrcGrd.Columns(ColIdx).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        PrcGrd.ResumeLayout()
        PrcGrd.Focus()
    End Sub

    ''' <summary>
    ''' Returns the decoded text of a table file as lines; the two temporary files exist only for
    ''' this call.
    ''' </summary>
    Private Function ReadFile(ByVal FilNam As String) As List(Of String)
        Dim RetVal As New List(Of String)
        Dim FilDat As Byte()
        Dim TmpOut As String
        Dim TmpPth As String
        Dim TmpDat As String

        FilDat = My.Computer.FileSystem.ReadAllBytes(FilNam)
        TmpOut = Path.GetTempFileName
        TmpPth = Path.GetTempFileName

        Try
            ' Reverse, shrink and reverse drop the first 60 bytes, e.g. a 1000-byte file leaves
            ' 940; a file under 60 bytes makes Resize throw, and Finally still removes both
            ' temporary files.
            Array.Reverse(FilDat)
            Array.Resize(FilDat, FilDat.Length - 60)
            Array.Reverse(FilDat)

            My.Computer.FileSystem.WriteAllBytes(TmpOut, FilDat, False)
            ' Decodes the trimmed bytes from one temporary file into the other, whose content is
            ' then read as text.
            AppSupport.DecompressZlib(TmpOut, TmpPth)
            TmpDat = My.Computer.FileSystem.ReadAllText(TmpPth)

            ' Splits on line feeds only, leaving carriage returns that ProcessGrid trims.
            RetVal.AddRange(TmpDat.Split(ControlChars.Lf))
        Finally
            ' Both temporary files are removed whether or not the text could be read.
            System.IO.File.Delete(TmpOut)
            System.IO.File.Delete(TmpPth)
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' ByRef so the reset applies to ProcessGrid's TmpRec and not to a copy.
    ''' </summary>
    Private Sub RecordInit(ByRef TmpRec As CtbRec)
        With TmpRec
            .AdaAdj = "?"
            .ColNam = "?"
            .ColVal = "?"
            .DesVal = "?"
            .DitVal = "?"
            .EndSty = "?"
            .FilSty = "?"
            .GryVal = "?"
            .JoiSty = "?"
            .LinTyp = "?"
            .LinWgt = "?"
            .PenAct = "?"
            .PenVir = "?"
            .ScnVal = "?"
        End With
    End Sub


    Private Sub SecLod_Click(sender As Object, e As EventArgs) Handles SecLod.Click
        Dim ofd As New OpenFileDialog
        ofd.Filter = "All Supported Formats|*.ctb;*.stb|AutoCAD Color Table File (*.ctb)|*.ctb|AutoCAD Style Table File (*.stb)|*.stb"
        ofd.Title = "Open Table File"
        If ofd.ShowDialog() = DialogResult.OK Then
            ' Same order as PriLod_Click: the list highlight is cleared first, and
            ' SecLst_SelectedIndexChanged ignores the -1.
            SecLst.SelectedIndex = -1
            SecFil = ofd.FileName
        End If
    End Sub

    Private Sub SecLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SecLst.SelectedIndexChanged
        If SecLst.SelectedIndex > -1 Then
            SecFil = StyPth & "\" & SecLst.Text
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' Opens help under the key "InqPstComp" for the editor returned by ActEdt.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), "InqPstComp")
    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs)
        SupExtDataGrid.Copy(PrcGrd)
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        ' The export handlers act on whatever PrcGrd holds at the time, which is comparison data
        ' only after ProcessGrid has run.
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
