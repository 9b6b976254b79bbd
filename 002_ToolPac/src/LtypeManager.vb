' Builds a dialog that creates linetypes in the current drawing, either from a catalogue of single
' font symbols or from a text string the user types. MainForm_Load fills LtpDic with
' name-to-record entries and lists the names in SymLst. It then clears IsInit so that LtypeDoGray
' starts enabling and disabling the two groups of controls. Picking a name previews its glyph in
' PreLbl. In symbol mode, Accept writes each checked entry as a definition in a temporary .lin
' file and queues matching STYLE and LINETYPE commands, and it hands the batch to
' SupExtEditor.LoadLisp only after the file is written and closed. In text mode it passes the
' string and chosen style to GenOther.LtypeAddTextX.
Imports System.IO
Imports System.Text

Imports Base = IntelliCAD.ApplicationServices
Imports Core = IntelliCAD.ApplicationServices.Core
Imports Runtime = IntelliCAD.Runtime

Public Class LtypeManager
    ''' <summary>
    ''' Stays True until MainForm_Load has filled the lists. While it is True, LtypeDoGray ignores
    ''' any CheckedChanged events raised before that point.
    ''' </summary>
    Dim IsInit As Boolean = True
    ''' <summary>
    ''' Catalogue keyed by linetype name. Each value holds six fields separated by ¦: the character
    ''' code (&amp;H0x.. or U+....), the font name, the preview point size, B or R for a bold or
    ''' regular preview, and the X and Y offsets written into the .lin text descriptor.
    ''' </summary>
    Dim LtpDic As New Dictionary(Of String, String)
    ''' <summary>
    ''' Key passed to ShowHelp when the help button is clicked.
    ''' </summary>
    Dim ObjKey As String = "GenLtpMan"
    'Instanzvariablen
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' Names of linetypes already in the drawing. Used below to decide whether LINETYPE needs
        ' the extra reply that confirms redefining an existing one.
        Dim LtpLst = GenOther.LtypeListX(False)
        '
        If UseSym.Checked Then
            ' With nothing checked, no file is written and no command runs; only the warning in
            ' the Else branch appears.
            If SymLst.CheckedItems.Count > 0 Then
                ' Style names already queued in this batch, so that a font shared by several
                ' checked symbols gets only one STYLE command.
                Dim NamLst As New List(Of String)
                ' Reused scratch string for each command before it is quote-converted and pushed
                ' onto BatStk.
                Dim BatCmd As String = ""
                ' Ordered command strings. A font's STYLE command is queued in the same iteration
                ' and ahead of the first LINETYPE that uses it, and the TEXTSTYLE restore is added
                ' last.
                Dim BatStk As New List(Of String)
                ' Fixed file name in the temp folder, overwritten on each Accept because append is
                ' False. Every LINETYPE command in the batch loads its definition from this one
                ' file.
                Dim SymFna As String = Path.GetTempPath & "tempfile.lin"
                '
                Using objStreamWriter As New System.IO.StreamWriter(SymFna, False, System.Text.Encoding.ASCII)
                    ' Lines starting with a semicolon are comments in a .lin file.
                    objStreamWriter.WriteLine(";")
                    objStreamWriter.WriteLine("; --- You may delete this temporary file !!!")
                    objStreamWriter.WriteLine(";")
                    For Each LtpNam As String In SymLst.CheckedItems
                        '
                        Dim CurLst As List(Of String) = New List(Of String)(LtpDic(LtpNam).Split("¦"))
                        ' The upper-cased font name with spaces removed serves as the text style
                        ' name; for example, "Wingdings 3" becomes WINGDINGS3. The same string
                        ' must appear in the STYLE command and in the .lin descriptor so that the
                        ' linetype finds its style.
                        Dim CurFnt As String = CurLst.Item(1).ToUpper.Replace(" ", "")
                        ' Font name exactly as stored, handed to the STYLE command as the font to
                        ' use.
                        Dim ChrFnt As String = CurLst.Item(1)
                        ' Fields 4 and 5 become the X= and Y= offsets of the glyph within the line
                        ' pattern.
                        Dim ChrSiz As String = CurLst.Item(4)
                        Dim ChrOfs As String = CurLst.Item(5)
                        ' Stays empty if field 0 starts with neither U+ nor &H0x.
                        Dim ChrDec As String = ""
                        ' Both code forms end up as a \U+ escape. A U+ code is only prefixed with
                        ' a backslash, so U+E100 becomes \U+E100.
                        If CurLst.Item(0).StartsWith("U+") Then
                            ChrDec = "\" & CurLst.Item(0)
                        ElseIf CurLst.Item(0).StartsWith("&H0x") Then
                            ' An &H code is converted to a character and re-emitted as four
                            ' upper-case hex digits; for example, a code value of 81 gives
                            ' \U+0051.
                            Dim mySmb As Char = ChrW(CInt(CurLst.Item(0)))
                            ChrDec = "\" & "U+" & String.Format("{0:X4}", AscW(mySmb))
                        End If
                        ' Queues a STYLE command only for the first checked symbol that uses this
                        ' font.
                        If NamLst.Contains(CurFnt) = False Then
                            ' ROMANS gets one more empty reply than the other fonts, because the
                            ' number of replies must match the prompts the STYLE command asks for
                            ' that font.
                            If CurFnt = "ROMANS" Then
                                BatCmd = "(command '_.-STYLE' '" & CurFnt & "' '" & ChrFnt & "' '' '' '' '' '' '')"
                            Else
                                BatCmd = "(command '_.-STYLE' '" & CurFnt & "' '" & ChrFnt & "' '' '' '' '' '')"
                            End If
                            ' Commands are written with single quotes and turned into double
                            ' quotes here, since AutoLISP strings are double-quoted.
                            BatStk.Add(BatCmd.Replace("'", Chr(34)))
                            NamLst.Add(CurFnt)
                        End If
                        ' For a name already in the drawing, LINETYPE asks whether to reload it,
                        ' and _Y answers that. For a new name the prompt does not appear, so the
                        ' reply is left out.
                        If LtpLst.Contains(LtpNam) Then
                            ' Backslashes become forward slashes because a backslash starts an
                            ' escape sequence inside an AutoLISP string.
                            BatCmd = "(command '_.-LINETYPE' '_L' '" & LtpNam & "' '" & SymFna.Replace("\", "/") & "' '_Y' '')"
                        Else
                            BatCmd = "(command '_.-LINETYPE' '_L' '" & LtpNam & "' '" & SymFna.Replace("\", "/") & "' '')"
                        End If
                        BatStk.Add(BatCmd.Replace("'", Chr(34)))
                        ' Header line of a .lin definition: an asterisk, the name, then a comma
                        ' and the description shown in the linetype list.
                        objStreamWriter.WriteLine("*" & LtpNam & ",-----" & LtpNam & "-----")
                        ' Pattern line: A alignment, a 0.5 dash, a -0.2 gap, the embedded text
                        ' [glyph, style, scale 0.1, rotation 0, X and Y offsets], then a -0.1 gap.
                        ' The gap around the glyph leaves room for the symbol.
                        Dim ChrTxt As String = "A,0.5,-0.2,['" & ChrDec & "'," & CurFnt & ",S=0.1,R=0.0,X=" & ChrSiz & ",Y=" & ChrOfs & "],-0.1"
                        objStreamWriter.WriteLine(ChrTxt.Replace("'", Chr(34)))
                    Next
                    objStreamWriter.Close()
                End Using
                '
                BatCmd = "(command '_.SETVAR' 'TEXTSTYLE' '" & Core.Application.GetSystemVariable("TEXTSTYLE") & "')"
                BatStk.Add(BatCmd.Replace("'", Chr(34)))
                ' Status message shown on the command line before the batch starts.
                SupExtEditor.ActEdt.EchoString("DS> Creating Linetypes ... Please Wait", True)
                ' Runs the queued commands in order; the form closes right after handing them
                ' over.
                SupExtEditor.LoadLisp(BatStk, True)
                Me.Close()
            Else
                ' Style 48 shows the exclamation icon; the dialog stays open so the user can check
                ' entries.
                MsgBox("No Linetypes Checked", 48, Me.Text)
            End If
        Else
            ' Text mode only needs a valid string; the linetype is built entirely by
            ' GenOther.LtypeAddTextX from the string and the style name in TxtSty.
            If SupExtStrings.IsValid(TxtStr.Text) Then
                GenOther.LtypeAddTextX(TxtStr.Text, TxtSty.Text)
                Me.Close()
            Else
                ' The form stays open so the user can enter the missing text.
                MsgBox("No Text Specified", 48, Me.Text)
            End If
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        ' Closes without writing the temp file or running any command.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Despite its name, this handles selection changes in SymLst. It previews the selected symbol
    ''' in PreLbl using the record's font, size and weight.
    ''' </summary>
    Private Sub LtpLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SymLst.SelectedIndexChanged
        ' SymLst.Text is the selected name, and it must be a key of LtpDic.
        Dim CurLyp As String = LtpDic(SymLst.Text)
        Dim CurLis As List(Of String) = New List(Of String)(CurLyp.Split("¦"))
        '
        If CurLis.Item(3) = "B" Then
            PreLbl.Font = New Font(CurLis.Item(1), CInt(CurLis.Item(2)), FontStyle.Bold)
        Else
            PreLbl.Font = New Font(CurLis.Item(1), CInt(CurLis.Item(2)), FontStyle.Regular)
        End If
        ' An &H code is handed straight to CInt.
        If CurLis.Item(0).StartsWith("&H") Then
            PreLbl.Text = ChrW(CInt(CurLis.Item(0)))
        ElseIf CurLis.Item(0).StartsWith("U+") Then
            ' A U+ code is rewritten as an &H literal from the four digits after U+. For example,
            ' U+E100 becomes &HE100, which parses as 57600. Only four digits are read, so longer
            ' codes would be truncated.
            PreLbl.Text = ChrW(CInt("&H" & CurLis.Item(0).Substring(2, 4)))
        Else
            ' Any other value is shown as literal text.
            PreLbl.Text = CurLis.Item(0)
        End If
        ' Tells the user which font must be installed for the symbol to render.
        FntNam.Text = "Required Font: " & CurLis.Item(1)
    End Sub

    ''' <summary>
    ''' Enables the symbol controls or the text controls to match UseSym and UseTxt. It does nothing
    ''' while IsInit is True.
    ''' </summary>
    Private Sub LtypeDoGray()
        If IsInit = False Then
            SymBar.Enabled = UseSym.Checked
            SymLst.Enabled = UseSym.Checked
            TxtStl.Enabled = UseTxt.Checked
            TxtSty.Enabled = UseTxt.Checked
            TxtTxl.Enabled = UseTxt.Checked
            TxtStr.Enabled = UseTxt.Checked
        End If
    End Sub

    ''' <summary>
    ''' Fills the style list and the symbol catalogue, then applies the initial enabled state once
    ''' everything exists.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '
        TxtSty.Items.AddRange(GenOther.StyleListX(False).ToArray)
        ' Default text style for text mode and for the text preview font.
        TxtSty.Text = "Standard"
        '
        With LtpDic
            ' Dictionary.Add throws on a duplicate key, so every name added here must be unique.
            ' In every shown entry, field 0 starts with &H0x or U+, which are the two forms Accept
            ' converts.
            .Add("Airplane", "&H0x51¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowBoldL", "&H0xC5¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowBoldR", "&H0xC6¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowBoldU", "&H0xC7¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowBoldD", "&H0xC8¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowClockF", "&H0x50¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowClockR", "&H0x51¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowDotL", "&H0x33¦Wingdings 3¦16¦R¦-0.10¦-0.05")
            .Add("ArrowDotR", "&H0x34¦Wingdings 3¦16¦R¦-0.10¦-0.05")
            .Add("ArrowDotU", "&H0x35¦Wingdings 3¦16¦R¦-0.10¦-0.05")
            .Add("ArrowDotD", "&H0x36¦Wingdings 3¦16¦R¦-0.10¦-0.05")
            .Add("ArrowDoubleL", "&H0x37¦Webdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowDoubleR", "&H0x38¦Webdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowFlaredL", "&H0xB9¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowFlaredR", "&H0xBA¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowFlaredU", "&H0xBB¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowFlaredD", "&H0xBC¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowHeavyL1", "&H0xB1¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowHeavyL2", "&H0xB2¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowHeavyR1", "&H0xB3¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowHeavyR2", "&H0xB4¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowHollowL", "&H0x76¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowHollowR", "&H0x77¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowHollowU", "&H0x72¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowHollowD", "&H0x73¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowOutlineL", "&H0xEF¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowOutlineR", "&H0xF0¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowOutlineU", "&H0xF1¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowOutlineD", "&H0xF2¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowOutlineLR", "&H0xF3¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowOutlineUD", "&H0xF4¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowOutlineUL", "&H0xF5¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowOutlineUR", "&H0xF6¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowOutlineDL", "&H0xF7¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowOutlineDR", "&H0xF8¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowRibbonDL", "&H0xC3¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowRibbonDR", "&H0xC4¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowRibbonUL", "&H0xC5¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowRibbonUR", "&H0xC6¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowRibbonLU", "&H0xC7¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowRibbonRU", "&H0xC8¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowRibbonLD", "&H0xC9¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowRibbonRD", "&H0xCA¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowRoundL", "&H0xDB¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowRoundR", "&H0xDC¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowRoundU", "&H0xDD¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowRoundD", "&H0xDE¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowShadowL", "&H0x5A¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowShadowR", "&H0x5B¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowSharpL", "&H0xD7¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowSharpR", "&H0xD8¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowSharpU", "&H0xD9¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowSharpD", "&H0xDA¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowSolidL1", "&H0x7C¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowSolidL2", "&H0x83¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowSolidL3", "&H0x74¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowSolidR1", "&H0x7D¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowSolidR2", "&H0x84¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowSolidR3", "&H0x75¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowSolidU1", "&H0x7E¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowSolidU2", "&H0x81¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowSolidU3", "&H0x70¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowSolidD1", "&H0x80¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowSolidD2", "&H0x82¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowSolidD3", "&H0x71¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowStopL", "&H0x29¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowStopR", "&H0x2A¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowStopU", "&H0x2B¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowStopD", "&H0x2C¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowStubbyL", "&H0xB5¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowStubbyR", "&H0xB6¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowStubbyU", "&H0xB7¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowStubbyD", "&H0xB8¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowThinL", "&H0xDF¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowThinR", "&H0xE0¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowThinU", "&H0xE1¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowThinD", "&H0xE2¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowThinUL", "&H0xE3¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowThinUR", "&H0xE4¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowThinDL", "&H0xE5¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowThinDR", "&H0xE6¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowThickL", "&H0xE7¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowThickR", "&H0xE8¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowThickU", "&H0xE9¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowThickD", "&H0xEA¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowThickUL", "&H0xEB¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowThickUR", "&H0xEC¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowThickDL", "&H0xED¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowThickDR", "&H0xEE¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ArrowTwinL", "&H0x48¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowTwinR", "&H0x49¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowTwinU", "&H0x4A¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowTwinD", "&H0x4B¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowTwinLR", "&H0x44¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowTwinUD", "&H0x45¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowU1", "&H0x4C¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowU2", "&H0x4D¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowU3", "&H0x4E¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("ArrowU4", "&H0x4F¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("Asterick5A", "&H0xD4¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Asterick5B", "&H0xD5¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Asterick5C", "&H0xD6¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Asterick5D", "&H0xD7¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Asterick5E", "&H0xD8¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Asterick5F", "&H0xD9¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Asterick6A", "&H0xDA¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Asterick6B", "&H0xDB¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Asterick6C", "&H0xDC¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Asterick6D", "&H0xDD¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Asterick6E", "&H0xDE¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Asterick6F", "&H0xDF¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Asterick8A", "&H0xE0¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Asterick8B", "&H0xE1¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Asterick8C", "&H0xE2¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Asterick8D", "&H0xE3¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Asterick8E", "&H0xE4¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("AsterickTri", "&H0xF9¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("BicyclePath", "&H0x62¦Webdings¦20¦R¦-0.12¦-0.03")
            .Add("Bomb", "&H0x4D¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("BoundaryLine", "U+E100¦Romans¦12¦B¦-0.10¦-0.05")
            .Add("BoxCross1", "&H0x78¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("BoxCross2", "&H0xD5¦Wingdings¦14¦R¦-0.12¦-0.05")
            .Add("BoxCross3", "&H0xD6¦Wingdings¦14¦R¦-0.12¦-0.05")
            .Add("BoxCheck0", "&H0xFD¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("BoxCheck1", "&H0xFE¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Bullet", "&H0xB7¦Symbol¦14¦R¦-0.10¦-0.05")
            .Add("Centerline", "U+2104¦Romans¦12¦B¦-0.10¦-0.05")
            .Add("Checkmark", "&H0xFC¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("CircleThin", "&H0xA1¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("CircleMed", "&H0xA2¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("CircleThick", "&H0xA3¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("CircleBullet1", "&H0xA4¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("CircleBullet2", "&H0xA5¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("CircleCross1", "&H0x55¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("CircleCross2", "&H0x56¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("CircleDot", "&H0x9D¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("CirclePlus1", "&H0xC5¦Symbol¦14¦R¦-0.10¦-0.05")
            .Add("CirclePlus2", "&H0xB1¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("CircleSlash1", "&H0x57¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("CircleSlash2", "&H0x58¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("CircleSquare1", "&H0x80¦Wingdings 2¦14¦R¦-0.10¦-0.05")
            .Add("CircleStar", "&H0xB5¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Clock1", "&H0xB7¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Clock2", "&H0xB8¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Clock3", "&H0xB9¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Clock4", "&H0xBA¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Clock5", "&H0xBB¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Clock6", "&H0xBC¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Clock7", "&H0xBD¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Clock8", "&H0xBE¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Clock9", "&H0xBF¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Clock10", "&H0xC0¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Clock11", "&H0xC1¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Clock12", "&H0xC2¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Copyright", "&H0xD3¦Symbol¦14¦R¦-0.10¦-0.05")
            .Add("Cross0", "&H0xCD¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Cross1", "&H0xCE¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Cross2", "&H0xCF¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Cross3", "&H0xD0¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Cross4", "&H0xD1¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Cross5", "&H0xD2¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Cross6", "&H0xD3¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("CrossDots", "&H0xF8¦Wingdings 2¦14¦R¦-0.12¦-0.07")
            .Add("Diamond0", "&H0xAB¦Wingdings 2¦14¦R¦-0.08¦-0.07")
            .Add("Diamond1", "&H0xAC¦Wingdings 2¦14¦R¦-0.09¦-0.07")
            .Add("Diamond2", "&H0xAD¦Wingdings 2¦14¦R¦-0.10¦-0.07")
            .Add("Diamond3", "&H0xAE¦Wingdings 2¦14¦R¦-0.11¦-0.07")
            .Add("Diamond4", "&H0xAF¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Diamond5", "&H0xB0¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Diamond6", "&H0xB1¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Diamond7", "&H0xB2¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Diamond8", "&H0xB3¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("FaceFlat", "&H0x4B¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("FaceHappy", "&H0x4A¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("FaceSad", "&H0x4C¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("FeeLine", "U+E101¦Romans¦12¦B¦-0.10¦-0.05")
            .Add("FingerDown", "&H0x48¦Wingdings¦16¦R¦-0.10¦-0.05")
            .Add("FingerLeft", "&H0x45¦Wingdings¦16¦R¦-0.10¦-0.05")
            .Add("FingerRight", "&H0x46¦Wingdings¦16¦R¦-0.10¦-0.05")
            .Add("FingerUp", "&H0x47¦Wingdings¦16¦R¦-0.10¦-0.05")
            .Add("HalfCircleL", "&H0xBA¦Wingdings 2¦14¦R¦-0.10¦-0.07")
            .Add("HalfCircleR", "&H0xBB¦Wingdings 2¦14¦R¦-0.10¦-0.07")
            .Add("HalfCircleU", "&H0xBC¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("HalfCircleD", "&H0xBD¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Hexagon1", "&H0xC2¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Hexagon2", "&H0xC3¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Infinity", "U+221E¦Romans¦14¦B¦-0.10¦-0.05")
            .Add("MineralLine", "U+E102¦Romans¦12¦B¦-0.10¦-0.05")
            .Add("Number0B", "&H0x74¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number0W", "&H0x69¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number1B", "&H0x75¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number1W", "&H0x6A¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number2B", "&H0x76¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number2W", "&H0x6B¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number3B", "&H0x77¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number3W", "&H0x6C¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number4B", "&H0x78¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number4W", "&H0x6D¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number5B", "&H0x79¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number5W", "&H0x6E¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number6B", "&H0x7A¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number6W", "&H0x6F¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number7B", "&H0x7B¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number7W", "&H0x70¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number8B", "&H0x7C¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number8W", "&H0x71¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number9B", "&H0x7D¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Number9W", "&H0x72¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Octagon1", "&H0xC4¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Octagon2", "&H0xC5¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("PropertyLine", "U+214A¦Romans¦12¦B¦-0.10¦-0.05")
            .Add("Pentagon1", "&H0xC0¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Pentagon2", "&H0xC1¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Plus0", "&H0xC6¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Plus1", "&H0xC7¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Plus2", "&H0xC8¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Plus3", "&H0xC9¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Plus4", "&H0xCA¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Plus5", "&H0xCB¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Plus6", "&H0xCC¦Wingdings 2¦14¦R¦-0.13¦-0.07")
            .Add("Registered", "&H0xD2¦Symbol¦14¦R¦-0.10¦-0.05")
            .Add("Rhombus0", "&H0xB4¦Wingdings 2¦14¦R¦-0.06¦-0.07")
            .Add("Rhombus1", "&H0xB5¦Wingdings 2¦14¦R¦-0.06¦-0.07")
            .Add("Rhombus2", "&H0xB6¦Wingdings 2¦14¦R¦-0.06¦-0.07")
            .Add("Rhombus3", "&H0xB7¦Wingdings 2¦14¦R¦-0.08¦-0.07")
            .Add("Rhombus4", "&H0xB8¦Wingdings 2¦14¦R¦-0.10¦-0.07")
            .Add("Rhombus5", "&H0xB9¦Wingdings 2¦14¦R¦-0.10¦-0.07")
            .Add("RectRound", "&H0x35¦Wingdings 2¦14¦R¦-0.15¦-0.07")
            .Add("ShipWheel", "&H0x5D¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("SkullBones", "&H0x4E¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Square01", "&H0xA0¦Wingdings 2¦14¦R¦-0.10¦-0.07")
            .Add("Square02", "&H0xA1¦Wingdings 2¦14¦R¦-0.10¦-0.07")
            .Add("Square03", "&H0xA2¦Wingdings 2¦14¦R¦-0.10¦-0.07")
            .Add("Square04", "&H0xA3¦Wingdings 2¦14¦R¦-0.10¦-0.07")
            .Add("Square05", "&H0xA4¦Wingdings 2¦14¦R¦-0.10¦-0.07")
            .Add("Square06", "&H0xA5¦Wingdings 2¦14¦R¦-0.10¦-0.07")
            .Add("Square07", "&H0xA6¦Wingdings 2¦14¦R¦-0.10¦-0.07")
            .Add("Square08", "&H0xA7¦Wingdings 2¦14¦R¦-0.10¦-0.07")
            .Add("Square09", "&H0xA8¦Wingdings 2¦14¦R¦-0.10¦-0.07")
            .Add("Square10", "&H0xA9¦Wingdings 2¦14¦R¦-0.10¦-0.07")
            .Add("Square11", "&H0xAA¦Wingdings 2¦14¦R¦-0.10¦-0.07")
            .Add("SquarePlus", "&H0xB0¦Wingdings¦14¦B¦-0.10¦-0.05")
            .Add("Star03Pt", "&H0xA9¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Star04Pt", "&H0xAA¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Star05Pt", "&H0xAB¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Star06Pt", "&H0xAC¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Star08Pt", "&H0xAD¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Star12Pt", "&H0xAE¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("Telephone", "&H0xC5¦Webdings¦14¦R¦-0.10¦-0.05")
            .Add("ThumbDown", "&H0x44¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("ThumbUp", "&H0x43¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("WeatherRain", "&H0x53¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("WeatherSnow", "&H0x54¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("WeatherSun", "&H0x52¦Wingdings¦14¦R¦-0.10¦-0.05")
            .Add("WedgeLL", "&H0x78¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("WedgeLR", "&H0x79¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("WedgeUL", "&H0x7A¦Wingdings 3¦14¦R¦-0.10¦-0.05")
            .Add("WedgeUR", "&H0x7B¦Wingdings 3¦14¦R¦-0.10¦-0.05")
        End With
        '
        For Each keyValuePair As KeyValuePair(Of String, String) In LtpDic
            ' Names appear in the order the dictionary enumerates them, and each list entry is
            ' later used as the lookup key into LtpDic.
            SymLst.Items.Add(keyValuePair.Key)
        Next keyValuePair
        ' The frame caption shows how many symbols the catalogue holds.
        LtpFrm.Text = "Linetypes (" & LtpDic.Count.ToString & ")"
        ' IsInit is cleared before the call so that LtypeDoGray actually updates the controls this
        ' first time.
        IsInit = False
        LtypeDoGray()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' Opens the help topic registered under ObjKey.
        SupExtEditor.ActEdt.ShowHelp(ObjKey)
    End Sub

    Private Sub SymAll_Click(sender As Object, e As EventArgs) Handles SymAll.Click
        ' Checks every symbol so that Accept creates the whole catalogue in one batch.
        For MySym = 0 To SymLst.Items.Count - 1
            SymLst.SetItemChecked(MySym, True)
        Next MySym
    End Sub

    Private Sub SymNon_Click(sender As Object, e As EventArgs) Handles SymNon.Click
        ' Unchecks every symbol; Accept then shows the "No Linetypes Checked" warning.
        For MySym = 0 To SymLst.Items.Count - 1
            SymLst.SetItemChecked(MySym, False)
        Next MySym
    End Sub

    ''' <summary>
    ''' Previews the typed text in PreLbl on every keystroke.
    ''' </summary>
    Private Sub TxtStr_TextChanged(sender As Object, e As EventArgs) Handles TxtStr.TextChanged
        ' Uses the chosen text style's name as the font family, at a fixed size of 14 points. If
        ' no such font is installed, .NET substitutes a default family.
        PreLbl.Font = New Font(TxtSty.Text, 14, FontStyle.Regular)
        PreLbl.Text = TxtStr.Text
    End Sub

    Private Sub UseSym_CheckedChanged(sender As Object, e As EventArgs) Handles UseSym.CheckedChanged
        ' Re-applies the enabled state whenever either option changes.
        LtypeDoGray()
    End Sub

    Private Sub UseTxt_CheckedChanged(sender As Object, e As EventArgs) Handles UseTxt.CheckedChanged
        ' Same as for UseSym, so the controls update whichever option raises the event.
        LtypeDoGray()
    End Sub
End Class
