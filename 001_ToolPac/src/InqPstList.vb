' Shows the contents of a BricsCAD plot style table (.ctb or .stb) as a read-only grid. On load
' the form lists the table files in the plot styles folder under ROAMABLEROOTPREFIX. Picking one
' from that list, or opening one through the file dialog, sets StyFil and calls ProcessGrid.
' ProcessGrid drops the file's first 60 bytes, inflates the rest with zlib and splits it into text
' lines. It then turns the lineweight table and each numbered record inside plot_style into one
' DataTable row. The toolbar handlers pass the finished grid to copy, print and export helpers.
Imports System.IO
Imports BrxDbg = Teigha.DatabaseServices

Public Class InqPstList

    ''' <summary>
    ''' Folder of the listed table files, set once in MainForm_Load; it is the dialog's start
    ''' folder, the base of list selections and the folder that FolOpn opens.
    ''' </summary>
    Private StyPth As String = ""
    ''' <summary>
    ''' Full path of the table being shown; ProcessGrid reads only this field, so it must be set
    ''' before each call.
    ''' </summary>
    Private StyFil As String = ""

    ''' <summary>
    ''' One plot style record as display text; RecordInit fills every field with "?" so keys missing
    ''' from a record show up as "?" in the grid.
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
    ''' Opens any .ctb or .stb file, not only those in the listed folder, and shows it.
    ''' </summary>
    Private Sub FilLod_Click(sender As Object, e As EventArgs) Handles FilLod.Click

        Dim DlgBox As New OpenFileDialog With {.Filter = "All Supported Formats|*.ctb;*.stb|AutoCAD Color Table File (*.ctb)|*.ctb|AutoCAD Style Table File (*.stb)|*.stb", .Title = "Open Table File"}

        ' Under a debugger the dialog starts in a fixed test folder; otherwise it starts in StyPth
        ' only when SupExtStrings.IsValid accepts it.
        If Debugger.IsAttached Then
            DlgBox.InitialDirectory = "D:\Temp\Plot Styles"
        ElseIf SupExtStrings.IsValid(StyPth) Then
            DlgBox.InitialDirectory = StyPth
        End If

        If DlgBox.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Clearing the list selection first means the list's handler sees -1 and does nothing,
            ' so only the dialog's file is loaded and the list no longer highlights a stale name.
            FndLst.SelectedIndex = -1
            StyFil = DlgBox.FileName
            ProcessGrid()
        End If

    End Sub

    ''' <summary>
    ''' Loads the chosen list entry; the -1 set by FilLod_Click or by clearing the list is ignored.
    ''' </summary>
    Private Sub FndLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FndLst.SelectedIndexChanged

        If FndLst.SelectedIndex > -1 Then
            ' The list holds bare file names, so the folder is put back in front, e.g. "acad.ctb"
            ' becomes StyPth & "/acad.ctb".
            StyFil = StyPth & "/" & FndLst.Text
            ProcessGrid()
        End If

    End Sub

    Private Sub FolOpn_Click(sender As Object, e As EventArgs) Handles FolOpn.Click
        ' explorer.exe is a Windows program: on Unix the folder goes to the desktop's opener, xdg-open.
        Try
            Process.Start("explorer.exe", StyPth)
        Catch ex As System.ComponentModel.Win32Exception When Environment.OSVersion.Platform = PlatformID.Unix
            Process.Start("xdg-open", """" & StyPth & """")
        End Try
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the pick list: all .ctb names first, then all .stb names, each group in the order
    ''' Directory.GetFiles returns it.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim FilArr() As String
        ' The roaming root prefix from the system variable is joined directly with the subfolder,
        ' so it must already end with a separator for the path to be right.
        StyPth = Bricscad.ApplicationServices.Application.GetSystemVariable("ROAMABLEROOTPREFIX") & "Plotters/Plot Styles"
        FilArr = Directory.GetFiles(StyPth, "*.ctb", SearchOption.TopDirectoryOnly)
        For Each FilNam As String In FilArr
            FndLst.Items.Add(Path.GetFileName(FilNam))
        Next
        FilArr = Directory.GetFiles(StyPth, "*.stb", SearchOption.TopDirectoryOnly)
        For Each FilNam As String In FilArr
            FndLst.Items.Add(Path.GetFileName(FilNam))
        Next
        ' KeyPreview lets the form see keys before the focused control, so Escape closes it even
        ' while the grid has focus.
        Me.KeyPreview = True
    End Sub

    ''' <summary>
    ''' Builds the grid for StyFil in three passes over the decoded lines: one for the custom
    ''' lineweight table, one to find the plot_style line, and one to turn the records after it into
    ''' rows.
    ''' </summary>
    Private Sub ProcessGrid()

        Dim CtxByt() As Byte = My.Computer.FileSystem.ReadAllBytes(StyFil)

        Dim MdlPos, EndPos As Integer

        Dim WgtDic As Dictionary(Of Integer, Single)

        Dim ctxRecNr As Short
        Dim ctxRecIx, LwuVal As Integer

        Dim UseCmy, UseCtb As Boolean

        Dim StrTmp As String = IO.Path.GetTempFileName
        Dim StrUnz As String = IO.Path.GetTempFileName

        Dim CtxInp, ctxDta, ctxBff, ctxVrs As String
        Dim ctxArr(), ctxLst() As String
        Dim ctxVal, ctxInd As Integer
        Dim ctxFnd As List(Of String)

        Try
            'Rimozione CRC-60
            Array.Reverse(CtxByt)
            ' Reversing, cutting the tail and reversing back drops the first 60 bytes: a
            ' 1,000-byte file keeps bytes 60 to 999, 940 bytes in all, which go to the temporary
            ' file.
            Array.Resize(CtxByt, CtxByt.Length - 60)
            Array.Reverse(CtxByt)
            My.Computer.FileSystem.WriteAllBytes(StrTmp, CtxByt, False)

            'Decompressione CTB (eseguire solo DOPO la rimozione del CRC)
            DecompressZlib(StrTmp, StrUnz)

            CtxInp = My.Computer.FileSystem.ReadAllText(StrUnz)
            ' The text is split on line feeds only, so any carriage returns stay on the lines; the
            ' later Trim calls remove them.
            ctxArr = CtxInp.Split(CType(vbLf, Char()))
        Finally
            ' Both temporary files are deleted even when decompression or reading throws.
            File.Delete(StrTmp)
            File.Delete(StrUnz)
        End Try

        ' While debugging, the decoded lines are also written beside the table with a .txt
        ' extension for inspection.
        If Debugger.IsAttached Then
            File.WriteAllLines(Path.ChangeExtension(StyFil, ".txt"), ctxArr)
        End If

        WgtDic = New Dictionary(Of Integer, Single)

        ' MdlPos becomes the line after "custom_lineweight_table{"; after that, every line that is
        ' exactly "}" moves EndPos to the line before it.
        For ctxRecIx = 0 To ctxArr.Length - 1
            If ctxArr(ctxRecIx).StartsWith("custom_lineweight_table{") Then
                MdlPos = ctxRecIx + 1
            ElseIf MdlPos > 0 And ctxArr(ctxRecIx) = "}" Then
                EndPos = ctxRecIx - 1
            End If
        Next

        ' Both positions stay 0 when the table is absent, so WgtDic stays empty and lineweights
        ' are later read as plain values.
        If MdlPos + EndPos > 0 Then
            For ctxRecIx = MdlPos To EndPos
                ctxDta = ctxArr(ctxRecIx)
                ctxBff = ctxDta.Trim
                ctxFnd = New List(Of String)(ctxBff.Split(CType("=", Char())))
                ' Each table line has the form index=value, e.g. "3=0.25" adds key 3 with 0.25; a
                ' repeated index makes Add throw.
                WgtDic.Add(CType(ctxFnd(0), Integer), CType(ctxFnd(1), Single))
            Next
        End If

        Text = "ToolPac Plot Support List [" & StyFil & "]"
        ' The grid's Tag carries the bare file name for the export handlers to use.
        PrcGrd.Tag = IO.Path.GetFileName(StyFil)
        PrcGrd.SuspendLayout()
        ' Unbinding before clearing rows and columns resets the grid even when the new file has no
        ' plot_style block.
        PrcGrd.DataSource = Nothing
        PrcGrd.Rows.Clear()
        PrcGrd.Columns.Clear()

        Dim ini, siz, ctxArd As Short

        ini = -1
        siz = -1
        ctxArd = 0


        UseCtb = False
        ' ini is the first line starting with "plot_style{"; when none is found it stays -1 and no
        ' table is built.
        For ctxRecNr = 0 To ctxArr.Length - 1
            If ctxArr(ctxRecNr).StartsWith("plot_style{") Then
                ini = ctxRecNr
                Exit For
            End If
        Next

        If ini > -1 Then

            ' The extension picks the display mode; any other extension leaves UseCtb False, as
            ' for .stb.
            Select Case IO.Path.GetExtension(StyFil).ToUpper
                Case ".CTB"
                    UseCtb = True
                Case ".STB"
                    UseCtb = False
            End Select

            Dim dt As New DataTable
            dt.Columns.Add("SCR", GetType(String))
            dt.Columns.Add("Name", GetType(String))
            dt.Columns.Add("COL", GetType(String))
            dt.Columns.Add("Color", GetType(String))
            dt.Columns.Add("Dithering", GetType(String))
            dt.Columns.Add("GrayScale", GetType(String))
            dt.Columns.Add("Pen(A)", GetType(String))
            dt.Columns.Add("Pen(V)", GetType(String))
            dt.Columns.Add("Screen", GetType(String))
            dt.Columns.Add("Linetype", GetType(String))
            dt.Columns.Add("Adaptive", GetType(String))
            dt.Columns.Add("LineWeight", GetType(String))
            dt.Columns.Add("EndStyle", GetType(String))
            dt.Columns.Add("JoinStyle", GetType(String))
            dt.Columns.Add("FillStyle", GetType(String))
            dt.Columns.Add("Description", GetType(String))

            Me.Cursor = Windows.Forms.Cursors.WaitCursor
            ' LWUNITS chooses the lineweight units below: 0 gives inches, any other value gives
            ' millimetres.
            LwuVal = CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("LWUNITS"))
            Dim acCurDb As BrxDbg.Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            Dim CurRec As New CtbRec

            ' Processo tutti i restanti elementi
            UseCmy = False
            ' A record opens on a short line ending in "{" whose text before the brace is numeric,
            ' e.g. "12{", and closes on the next "}"; between them UseCmy is True and key=value
            ' lines fill CurRec.
            For ctxRecIx = ini + 1 To ctxArr.Length - 1
                ctxDta = ctxArr(ctxRecIx).Trim.Replace("""", "")
                ' Cerco settore di Custom mediante determinazione della lunghezza
                ' dell'elemento di testo

                If ctxDta.Length < 6 AndAlso ctxDta.EndsWith("{") Then
                    ' Cerco il numero del Colore
                    ctxVrs = ctxDta.Replace("{", "")
                    ' Short non-numeric headers are skipped, so only numbered records become rows.
                    If IsNumeric(ctxVrs) Then
                        ' Inizializzo la struttura
                        RecordInit(CurRec)
                        ' Ho trovato un record numerato di colore
                        UseCmy = True
                    End If
                ElseIf ctxDta = "}" AndAlso UseCmy Then
                    ' Fine di un record di colore
                    ' Agggiorno la riga della griglia sfruttando CurRec
                    dt.Rows.Add(StrDup(3, "█"), CurRec.ColNam, StrDup(3, "█"),
                                CurRec.ColVal, CurRec.DitVal, CurRec.GryVal,
                                CurRec.PenAct, CurRec.PenVir, CurRec.ScnVal,
                                CurRec.LinTyp, CurRec.AdaAdj, CurRec.LinWgt,
                                CurRec.EndSty, CurRec.JoiSty, CurRec.FilSty,
                                CurRec.DesVal)
                    ' Resetto la condizione di Primario
                    UseCmy = False
                ElseIf UseCmy Then
                    ' All'interno di custom colore
                    ctxLst = ctxDta.Split(CType("=", Char()))
                    Select Case ctxLst(0) ' Accolgo solo le entità a valore singolo
                        Case "adaptive_linetype"
                            ' Only the exact text TRUE gives On; any other value gives Off.
                            CurRec.AdaAdj = CStr(IIf(ctxLst(1) = "TRUE", "On", "Off"))
                        Case "color"
                            If ctxLst(1) = "-1" Then
                                CurRec.ColVal = "ByObject"
                            Else
                                ' -1 shows as ByObject; any other value goes through ECL2RGB and
                                ' Rgb2Str, and the later colouring step finds that text in column
                                ' 3.
                                CurRec.ColVal = Rgb2Str(ECL2RGB(CInt32(ctxLst(1))))
                            End If
                        Case "color_policy"
                            ' The policy sets both flags: 0 and 4 turn both off, 1 and 5 give
                            ' dithering only, 2 gives grayscale only, 3 turns both on; other
                            ' values leave the "?" from RecordInit.
                            Select Case ctxLst(1)
                                Case "0", "4"
                                    CurRec.DitVal = "Off"
                                    CurRec.GryVal = "Off"
                                Case "1", "5"
                                    CurRec.DitVal = "On"
                                    CurRec.GryVal = "Off"
                                Case "2"
                                    CurRec.DitVal = "Off"
                                    CurRec.GryVal = "On"
                                Case "3"
                                    CurRec.DitVal = "On"
                                    CurRec.GryVal = "On"
                            End Select
                        Case "description"
                            CurRec.DesVal = ctxLst(1)
                        Case "end_style"
                            ' End, fill and join codes map to names; an unmapped code is shown as
                            ' its raw number.
                            Select Case ctxLst(1)
                                Case "0"
                                    CurRec.EndSty = "Butt"
                                Case "1"
                                    CurRec.EndSty = "Square"
                                Case "2"
                                    CurRec.EndSty = "Round"
                                Case "3"
                                    CurRec.EndSty = "Diamond"
                                Case "4"
                                    CurRec.EndSty = "ByObject"
                                Case Else
                                    CurRec.EndSty = ctxLst(1)
                            End Select
                        Case "fill_style"
                            Select Case ctxLst(1)
                                Case "64"
                                    CurRec.FilSty = "Solid"
                                Case "65"
                                    CurRec.FilSty = "Checkerboard"
                                Case "66"
                                    CurRec.FilSty = "Crosshatch"
                                Case "67"
                                    CurRec.FilSty = "Diamonds"
                                Case "68"
                                    CurRec.FilSty = "Horizontal Bars"
                                Case "69"
                                    CurRec.FilSty = "Slant Left"
                                Case "70"
                                    CurRec.FilSty = "Slant Right"
                                Case "71"
                                    CurRec.FilSty = "Square Dots"
                                Case "72"
                                    CurRec.FilSty = "Vertical Bars"
                                Case "73"
                                    CurRec.FilSty = "ByObject"
                                Case Else
                                    CurRec.FilSty = ctxLst(1)
                            End Select
                        Case "join_style"
                            Select Case ctxLst(1)
                                Case "0"
                                    CurRec.JoiSty = "Miter"
                                Case "1"
                                    CurRec.JoiSty = "Bevel"
                                Case "2"
                                    CurRec.JoiSty = "Round"
                                Case "3"
                                    CurRec.JoiSty = "Diamond"
                                Case "5"
                                    CurRec.JoiSty = "ByObject"
                                Case Else
                                    CurRec.JoiSty = ctxLst(1)
                            End Select
                        Case "linetype"
                            ' 31 is shown as ByObject; any other linetype code is shown as it
                            ' stands.
                            CurRec.LinTyp = CStr(IIf(ctxLst(1) = "31", "ByObject", ctxLst(1)))
                        Case "lineweight"
                            ' With a custom table the stored value is a 1-based index into it:
                            ' value 4 reads WgtDic(3), value 0 gives index -1 and ByObject.
                            If WgtDic.Count > 0 Then
                                ctxInd = CType(ctxLst(1) - 1, Integer)
                                If ctxInd = -1 Then
                                    CurRec.LinWgt = "ByObject"
                                Else
                                    Dim DouVal As Single = WgtDic(ctxInd)
                                    ' The table holds millimetres, so inches divide by 25.4, e.g.
                                    ' 0.25 becomes 0.0098 followed by an inch mark.
                                    If LwuVal = 0 Then
                                        CurRec.LinWgt = Format(DouVal / 25.4, "0.0000") & """"
                                    Else
                                        CurRec.LinWgt = Format(DouVal, "0.00mm")
                                    End If
                                End If
                            ElseIf ctxLst(1) = "0" Then
                                CurRec.LinWgt = "ByObject"
                            Else
                                ' Without a custom table the value itself is handed to
                                ' WeightToString with the LWUNITS setting.
                                CurRec.LinWgt = WeightToString(CSng(ctxLst(1)), LwuVal, True)
                            End If
                        Case "localized_name"
                            CurRec.ColNam = ctxLst(1)
                        Case "physical_pen_number"
                            ' Pen number 0 is shown as Auto for both the physical and virtual pen.
                            CurRec.PenAct = CStr(IIf(ctxLst(1) = "0", "Auto", ctxLst(1)))
                        Case "screen"
                            CurRec.ScnVal = ctxLst(1)
                        Case "virtual_pen_number"
                            CurRec.PenVir = CStr(IIf(ctxLst(1) = "0", "Auto", ctxLst(1)))
                    End Select
                End If
            Next
            ' Binding the finished table creates the grid columns in the order they were added
            ' above.
            PrcGrd.DataSource = dt
            Me.Cursor = Windows.Forms.Cursors.Default
        End If

        ' In caso di tabella di SCR con valore intero

        If UseCtb Then
            ' A fixed-pitch font keeps the three block characters in the swatch columns the same
            ' width on every row.
            PrcGrd.Columns(0).DefaultCellStyle.Font = New Font("Courier New", 8.25!, FontStyle.Regular)
            PrcGrd.Columns(2).DefaultCellStyle.Font = New Font("Courier New", 8.25!, FontStyle.Regular)

            Dim ItmVal As String
            ' Rows 0 to 254 are coloured as colours 1 to 255, so row 0 gets colour 1; this expects
            ' the .ctb to give at least 255 records in that order.
            For ctxVal = 0 To 254
                ItmVal = CStr(PrcGrd.Item(3, ctxVal).Value)
                ' Impostazione colore di testo alle prime due colonne
                PrcGrd.Item(0, ctxVal).Style.ForeColor = Color.FromArgb(CInt(ACI2RGB(ctxVal + 1)))
                If ItmVal = "ByObject" Then
                    PrcGrd.Item(2, ctxVal).Style.ForeColor = Color.FromArgb(CInt(ACI2RGB(ctxVal + 1)))
                ElseIf ItmVal.Contains(",") Then
                    ' Text with a comma in column 3 is a converted RGB colour and is turned back
                    ' into the swatch colour by STR2RGB; any other text leaves column 2
                    ' uncoloured.
                    PrcGrd.Item(2, ctxVal).Style.ForeColor = Color.FromArgb(CInt(STR2RGB(ItmVal)))
                End If
            Next
        ElseIf PrcGrd.ColumnCount > 0 Then
            ' In an STB, row order is not tied to ACI numbers, so the swatch columns are hidden
            ' rather than colored. A table with no plot_style block leaves the grid without columns.
            PrcGrd.Columns(0).Visible = False
            PrcGrd.Columns(2).Visible = False
        End If
        ' Sorting is turned off so rows stay in file order, which for a .ctb matches the colour
        ' numbers set above.
        For ctxArd = 0 To CType(PrcGrd.ColumnCount - 1, Short)
            PrcGrd.Columns(ctxArd).SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ' Clearing the current cell leaves no highlighted cell when the grid takes focus.
        PrcGrd.CurrentCell = Nothing
        PrcGrd.ResumeLayout()
        PrcGrd.Focus()

    End Sub

    ''' <summary>
    ''' Called at each record header because CurRec is reused: without it a key missing from one
    ''' record would show the previous record's value.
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

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' Opens the help topic named for this form.
        ShowHelp(ActEdt, "InqPstList")
    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        ' All toolbar actions take the whole grid as shown, including hidden columns, which are
        ' left for the helper to deal with.
        SupExtDataGrid.Copy(PrcGrd)
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        ' Saving and table output go through SendToFile and SendToTable, which take the grid as
        ' their only argument.
        SendToFile(PrcGrd)
    End Sub

    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        SendToTable(PrcGrd)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub

End Class
