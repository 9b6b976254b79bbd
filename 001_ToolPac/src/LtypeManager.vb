' Builds complex linetypes either from a fixed catalog of font characters or from a string the
' user types. MainForm_Load fills LtpDic with name-to-definition strings and lists the names in
' SymLst. Picking a name previews its character in PreLbl, and the UseSym and UseTxt boxes decide
' which group of controls is enabled. In symbol mode, Accept writes every checked entry to a
' temporary .lin file, then queues LISP command strings that create one text style per font, load
' each linetype from that file and restore TEXTSTYLE, and hands them to SupExtEditor.LoadLisp.
' Otherwise Accept passes the typed text to GenOther.LtypeAddTextX. LtpDic is shared by Load, the
' preview handler and Accept, and all of them split its values on the same '¦' separator.
Imports Teigha.DatabaseServices
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Public Class LtypeManager

#Region " Variables and Constants "

  ''' <summary>
  ''' Stays True until MainForm_Load has filled the catalog, so LtypeDoGray ignores any
  ''' CheckedChanged event raised before then.
  ''' </summary>
  Private IsInit As Boolean = True
  ''' <summary>
  ''' Catalog keyed by linetype name, which is also the name of the generated linetype. Each value
  ''' holds six fields joined by '¦': the character code (in '&amp;H0x' or 'U+' form), the font
  ''' name, the preview point size, 'B' or 'R' for a bold or regular preview, and the X and Y
  ''' offsets written into the text element of the .lin pattern.
  ''' </summary>
  Private LtpDic As New Dictionary(Of String, String)
  ''' <summary>
  ''' Key handed to SupExtEditor.ShowHelp when the help button is clicked.
  ''' </summary>
  Private ObjKey As String = "GenLtpMan"

#End Region

#Region " Procedures and Functions "

  ''' <summary>
  ''' In symbol mode, one pass over the checked names writes the .lin definitions and builds the
  ''' command list together, so each -LINETYPE command names an entry that is in the file once it is
  ''' closed. Text mode is taken whenever UseSym is unchecked and TxtStr passes
  ''' SupExtStrings.IsValid. Otherwise a message is shown and the form stays open.
  ''' </summary>
  Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
    ' Fetched before any queued command runs. It is used only to decide whether -LINETYPE gets the
    ' extra '_Y' answer for a name found in it.
    Dim LtpLst As List(Of String) = GenOther.LtypeListX(False)
    If UseSym.Checked Then
      If SymLst.CheckedItems.Count > 0 Then
        Dim BlkNam, LtpTyp, LtpSta As String
        Dim ChrLst, ParLst, ItmLst As List(Of String)
        Dim LtpNam, LtpStr, LtpSrt, LtpLin As String
        Dim SymStr As Char
        ' ChrLst collects the LISP expressions in the order they will run. ParLst records the
        ' style names already queued, so each font gets only one -STYLE command even when several
        ' checked symbols share it.
        ChrLst = New List(Of String)
        BlkNam = ""
        ParLst = New List(Of String)
        ' Fixed file name in the temp folder. Because append is False, the file is overwritten on
        ' every Accept.
        Dim LinFil As String = IO.Path.GetTempPath() & "tempfile.lin"
        ' ASCII is enough here because symbol codes go into the file as \U+ escapes, not as raw
        ' characters.
        Using Writer As New IO.StreamWriter(LinFil, False, System.Text.Encoding.ASCII)
          Writer.WriteLine(";")
          Writer.WriteLine("; --- You may delete this temporary file !!!")
          Writer.WriteLine(";")
          For Each Itm As String In SymLst.CheckedItems
            ' Of the split fields, this method uses indexes 0, 1, 4 and 5. Indexes 2 and 3 matter
            ' only to the preview.
            Dim strArr() As String = LtpDic.Item(Itm).Split("¦")
            ItmLst = New List(Of String)(strArr)
            ' Style name derived from the font name: 'Wingdings 3' becomes 'WINGDINGS3' and
            ' 'Romans' becomes 'ROMANS'. LtpNam keeps the original spelling for the font answer of
            ' -STYLE.
            LtpTyp = ItmLst(1).ToUpper().Replace(" ", "")
            LtpNam = ItmLst(1)
            LtpStr = ItmLst(4)
            LtpSrt = ItmLst(5)
            LtpSta = ""
            ' 'U+' codes are copied with a leading backslash. '&H0x' codes are converted to a
            ' character and rewritten as \U+ followed by four uppercase hex digits; {0:X4} pads,
            ' so 255 would give 00FF. A code with any other prefix leaves LtpSta empty.
            If ItmLst(0).StartsWith("U+") Then
              LtpSta = "\" & ItmLst(0)
            ElseIf ItmLst(0).StartsWith("&H0x") Then
              SymStr = ChrW(CInt(ItmLst(0)))
              LtpSta = "\U+" & String.Format("{0:X4}", AscW(SymStr))
            End If
            ' Each style is queued once, at the first checked entry that uses its font. The ROMANS
            ' command carries one more empty answer than the command for other fonts, so each
            ' branch must keep as many answers as that font's -STYLE prompts need.
            If Not ParLst.Contains(LtpTyp) Then
              If LtpTyp = "ROMANS" Then
                BlkNam = "(command '_.-STYLE' '" & LtpTyp & "' '" & LtpNam & "' '' '' '' '' '' '')"
              Else
                BlkNam = "(command '_.-STYLE' '" & LtpTyp & "' '" & LtpNam & "' '' '' '' '' '')"
              End If
              ' Swapping single quotes for Chr(34) yields LISP double-quoted strings without
              ' escaping quotes in the VB literals. This requires that no name or path contains a
              ' single quote.
              ChrLst.Add(BlkNam.Replace("'", Chr(34)))
              ParLst.Add(LtpTyp)
            End If
            ' A name already in LtpLst gets an extra '_Y' answer for the confirmation -LINETYPE
            ' asks when reloading an existing linetype. If the answers and prompts fall out of
            ' step, later answers go to the wrong prompt.
            If LtpLst.Contains(Itm) Then
              ' Backslashes become forward slashes because a backslash starts an escape inside a
              ' LISP string.
              BlkNam = "(command '_.-LINETYPE' '_L' '" & Itm & "' '" & LinFil.Replace("\", "/") & "' '_Y' '')"
            Else
              BlkNam = "(command '_.-LINETYPE' '_L' '" & Itm & "' '" & LinFil.Replace("\", "/") & "' '')"
            End If
            ChrLst.Add(BlkNam.Replace("'", Chr(34)))
            ' Header line: an asterisk and the name, then a description made of the name between
            ' dashes, for example *Bomb,-----Bomb-----.
            Writer.WriteLine("*" & Itm & ",-----" & Itm & "-----")
            ' Pattern line: 'A' alignment, a 0.5 dash, a 0.2 gap, the text element drawn with
            ' style LtpTyp at scale 0.1 and rotation 0 with the entry's X and Y offsets, then a
            ' 0.1 gap. For Infinity, after the quote swap it reads
            ' A,0.5,-0.2,["\U+221E",ROMANS,S=0.1,R=0.0,X=-0.10,Y=-0.05],-0.1.
            LtpLin = "A,0.5,-0.2,['" & LtpSta & "'," & LtpTyp & ",S=0.1,R=0.0,X=" & LtpStr & ",Y=" & LtpSrt & "],-0.1"
            Writer.WriteLine(LtpLin.Replace("'", Chr(34)))
          Next
          Writer.Close()
        End Using
        ' TEXTSTYLE is read now, before any queued command has run, and this last command sets it
        ' back. That way the -STYLE commands above leave the current style as it was.
        BlkNam = "(command '_.SETVAR' 'TEXTSTYLE' '" & Bricscad.ApplicationServices.Application.GetSystemVariable("TEXTSTYLE") & "')"
        ChrLst.Add(BlkNam.Replace("'", Chr(34)))
        ' The Using block has already closed the file at this point, so every queued -LINETYPE
        ' command can read the complete definitions.
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Creating Linetypes ... Please Wait", True)
        SupExtEditor.LoadLisp(ChrLst, True)
        Me.Close()
      Else
        ' Nothing is written and no command is queued when no entry is checked.
        MsgBox("No Linetypes Checked", MsgBoxStyle.Exclamation, Me.Text)
      End If
    ElseIf SupExtStrings.IsValid(TxtStr.Text) Then
      ' Text mode passes the raw string and the style name shown in TxtSty. The linetype itself is
      ' built by GenOther.LtypeAddTextX, not by this form.
      GenOther.LtypeAddTextX(TxtStr.Text, TxtSty.Text)
      Me.Close()
    Else
      MsgBox("No Text Specified", MsgBoxStyle.Exclamation, Me.Text)
    End If
  End Sub

  Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Preview only; nothing is written to the drawing. Field 1 is used as the font family, field 2
  ''' as the point size, and field 3 selects bold when it is 'B' and regular for anything else.
  ''' </summary>
  Private Sub LtpLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SymLst.SelectedIndexChanged
    ' SymLst.Text is used as the dictionary key. The list is filled only from LtpDic keys in
    ' MainForm_Load.
    Dim StrArr() As String = LtpDic.Item(SymLst.Text).Split("¦")
    Dim StrLst As New List(Of String)(StrArr)
    If StrLst(3) = "B" Then
      PreLbl.Font = New Font(StrLst(1), CInt(StrLst(2)), FontStyle.Bold)
    Else
      PreLbl.Font = New Font(StrLst(1), CInt(StrLst(2)), FontStyle.Regular)
    End If
    ' This test checks only '&H', while Accept checks '&H0x'. The code value is passed to CInt as
    ' it stands.
    If StrLst(0).StartsWith("&H") Then
      PreLbl.Text = ChrW(CInt(StrLst(0)))
    ElseIf StrLst(0).StartsWith("U+") Then
      ' Only the four characters after 'U+' are read, so 'U+E100' is parsed as CInt("&HE100"). Any
      ' longer code would be cut to four digits.
      PreLbl.Text = ChrW(CInt("&H" & StrLst(0).Substring(2, 4)))
    Else
      ' A code in neither form is shown literally.
      PreLbl.Text = StrLst(0)
    End If
    FntNam.Text = "Required Font: " & StrLst(1)
  End Sub

  ''' <summary>
  ''' Sets each group's Enabled from its own check box, so the symbol list and the text inputs
  ''' follow UseSym and UseTxt independently. Calls made while IsInit is True change nothing.
  ''' </summary>
  Private Sub LtypeDoGray()
    If Not IsInit Then
      SymBar.Enabled = UseSym.Checked
      SymLst.Enabled = UseSym.Checked
      TxtStl.Enabled = UseTxt.Checked
      TxtSty.Enabled = UseTxt.Checked
      TxtTxl.Enabled = UseTxt.Checked
      TxtStr.Enabled = UseTxt.Checked
    End If
  End Sub

  ''' <summary>
  ''' Order matters: the style combo and the catalog are filled first, and only then are IsInit
  ''' cleared and the enabled states applied.
  ''' </summary>
  Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Dim Itm As KeyValuePair(Of String, String)
    ' Style names come from GenOther.StyleListX(False). The combo then shows 'Standard' as its
    ' starting text.
    TxtSty.Items.AddRange(GenOther.StyleListX(False).ToArray)
    TxtSty.Text = "Standard"

    '--- Character Codes
    LtpDic.Add("Airplane", "&H0x51¦Wingdings¦14¦R¦-0.10¦-0.05")
    ' Dictionary.Add throws on a repeated key, so every name in this table must be unique. The
    ' same code may appear in several entries, since it stands for a different character in each
    ' font.
    LtpDic.Add("ArrowBoldL", "&H0xC5¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowBoldR", "&H0xC6¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowBoldU", "&H0xC7¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowBoldD", "&H0xC8¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowClockF", "&H0x50¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowClockR", "&H0x51¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowDotL", "&H0x33¦Wingdings 3¦16¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowDotR", "&H0x34¦Wingdings 3¦16¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowDotU", "&H0x35¦Wingdings 3¦16¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowDotD", "&H0x36¦Wingdings 3¦16¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowDoubleL", "&H0x37¦Webdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowDoubleR", "&H0x38¦Webdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowFlaredL", "&H0xB9¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowFlaredR", "&H0xBA¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowFlaredU", "&H0xBB¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowFlaredD", "&H0xBC¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowHeavyL1", "&H0xB1¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowHeavyL2", "&H0xB2¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowHeavyR1", "&H0xB3¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowHeavyR2", "&H0xB4¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowHollowL", "&H0x76¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowHollowR", "&H0x77¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowHollowU", "&H0x72¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowHollowD", "&H0x73¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowOutlineL", "&H0xEF¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowOutlineR", "&H0xF0¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowOutlineU", "&H0xF1¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowOutlineD", "&H0xF2¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowOutlineLR", "&H0xF3¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowOutlineUD", "&H0xF4¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowOutlineUL", "&H0xF5¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowOutlineUR", "&H0xF6¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowOutlineDL", "&H0xF7¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowOutlineDR", "&H0xF8¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowRibbonDL", "&H0xC3¦Wingdings¦14¦R¦-0.10¦-0.05") 'D->L
    LtpDic.Add("ArrowRibbonDR", "&H0xC4¦Wingdings¦14¦R¦-0.10¦-0.05") 'D->R
    LtpDic.Add("ArrowRibbonUL", "&H0xC5¦Wingdings¦14¦R¦-0.10¦-0.05") 'U->L
    LtpDic.Add("ArrowRibbonUR", "&H0xC6¦Wingdings¦14¦R¦-0.10¦-0.05") 'U->R
    LtpDic.Add("ArrowRibbonLU", "&H0xC7¦Wingdings¦14¦R¦-0.10¦-0.05") 'L->U
    LtpDic.Add("ArrowRibbonRU", "&H0xC8¦Wingdings¦14¦R¦-0.10¦-0.05") 'R->U
    LtpDic.Add("ArrowRibbonLD", "&H0xC9¦Wingdings¦14¦R¦-0.10¦-0.05") 'L->D
    LtpDic.Add("ArrowRibbonRD", "&H0xCA¦Wingdings¦14¦R¦-0.10¦-0.05") 'R->D
    LtpDic.Add("ArrowRoundL", "&H0xDB¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowRoundR", "&H0xDC¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowRoundU", "&H0xDD¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowRoundD", "&H0xDE¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowShadowL", "&H0x5A¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowShadowR", "&H0x5B¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowSharpL", "&H0xD7¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowSharpR", "&H0xD8¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowSharpU", "&H0xD9¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowSharpD", "&H0xDA¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowSolidL1", "&H0x7C¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowSolidL2", "&H0x83¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowSolidL3", "&H0x74¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowSolidR1", "&H0x7D¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowSolidR2", "&H0x84¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowSolidR3", "&H0x75¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowSolidU1", "&H0x7E¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowSolidU2", "&H0x81¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowSolidU3", "&H0x70¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowSolidD1", "&H0x80¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowSolidD2", "&H0x82¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowSolidD3", "&H0x71¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowStopL", "&H0x29¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowStopR", "&H0x2A¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowStopU", "&H0x2B¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowStopD", "&H0x2C¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowStubbyL", "&H0xB5¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowStubbyR", "&H0xB6¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowStubbyU", "&H0xB7¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowStubbyD", "&H0xB8¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowThinL", "&H0xDF¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowThinR", "&H0xE0¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowThinU", "&H0xE1¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowThinD", "&H0xE2¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowThinUL", "&H0xE3¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowThinUR", "&H0xE4¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowThinDL", "&H0xE5¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowThinDR", "&H0xE6¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowThickL", "&H0xE7¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowThickR", "&H0xE8¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowThickU", "&H0xE9¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowThickD", "&H0xEA¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowThickUL", "&H0xEB¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowThickUR", "&H0xEC¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowThickDL", "&H0xED¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowThickDR", "&H0xEE¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowTwinL", "&H0x48¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowTwinR", "&H0x49¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowTwinU", "&H0x4A¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowTwinD", "&H0x4B¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowTwinLR", "&H0x44¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowTwinUD", "&H0x45¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowU1", "&H0x4C¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowU2", "&H0x4D¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowU3", "&H0x4E¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ArrowU4", "&H0x4F¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    ' The last two fields differ by font and shape. They are copied unchanged into X= and Y= of
    ' the pattern line, so editing them moves the character along and across the line.
    LtpDic.Add("Asterick5A", "&H0xD4¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Asterick5B", "&H0xD5¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Asterick5C", "&H0xD6¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Asterick5D", "&H0xD7¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Asterick5E", "&H0xD8¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Asterick5F", "&H0xD9¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Asterick6A", "&H0xDA¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Asterick6B", "&H0xDB¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Asterick6C", "&H0xDC¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Asterick6D", "&H0xDD¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Asterick6E", "&H0xDE¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Asterick6F", "&H0xDF¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Asterick8A", "&H0xE0¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Asterick8B", "&H0xE1¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Asterick8C", "&H0xE2¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Asterick8D", "&H0xE3¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Asterick8E", "&H0xE4¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("AsterickTri", "&H0xF9¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("BicyclePath", "&H0x62¦Webdings¦20¦R¦-0.12¦-0.03")
    LtpDic.Add("Bomb", "&H0x4D¦Wingdings¦14¦R¦-0.10¦-0.05")
    ' Entries in 'U+' form use Romans with the 'B' flag. Their code goes into the .lin file
    ' exactly as written.
    LtpDic.Add("BoundaryLine", "U+E100¦Romans¦12¦B¦-0.10¦-0.05")
    LtpDic.Add("BoxCross1", "&H0x78¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("BoxCross2", "&H0xD5¦Wingdings¦14¦R¦-0.12¦-0.05")
    LtpDic.Add("BoxCross3", "&H0xD6¦Wingdings¦14¦R¦-0.12¦-0.05")
    LtpDic.Add("BoxCheck0", "&H0xFD¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("BoxCheck1", "&H0xFE¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Bullet", "&H0xB7¦Symbol¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Centerline", "U+2104¦Romans¦12¦B¦-0.10¦-0.05")
    LtpDic.Add("Checkmark", "&H0xFC¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("CircleThin", "&H0xA1¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("CircleMed", "&H0xA2¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("CircleThick", "&H0xA3¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("CircleBullet1", "&H0xA4¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("CircleBullet2", "&H0xA5¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("CircleCross1", "&H0x55¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("CircleCross2", "&H0x56¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("CircleDot", "&H0x9D¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("CirclePlus1", "&H0xC5¦Symbol¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("CirclePlus2", "&H0xB1¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("CircleSlash1", "&H0x57¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("CircleSlash2", "&H0x58¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("CircleSquare1", "&H0x80¦Wingdings 2¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("CircleStar", "&H0xB5¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Clock1", "&H0xB7¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Clock2", "&H0xB8¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Clock3", "&H0xB9¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Clock4", "&H0xBA¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Clock5", "&H0xBB¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Clock6", "&H0xBC¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Clock7", "&H0xBD¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Clock8", "&H0xBE¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Clock9", "&H0xBF¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Clock10", "&H0xC0¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Clock11", "&H0xC1¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Clock12", "&H0xC2¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Copyright", "&H0xD3¦Symbol¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Cross0", "&H0xCD¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Cross1", "&H0xCE¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Cross2", "&H0xCF¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Cross3", "&H0xD0¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Cross4", "&H0xD1¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Cross5", "&H0xD2¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Cross6", "&H0xD3¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("CrossDots", "&H0xF8¦Wingdings 2¦14¦R¦-0.12¦-0.07")
    LtpDic.Add("Diamond0", "&H0xAB¦Wingdings 2¦14¦R¦-0.08¦-0.07")
    LtpDic.Add("Diamond1", "&H0xAC¦Wingdings 2¦14¦R¦-0.09¦-0.07")
    LtpDic.Add("Diamond2", "&H0xAD¦Wingdings 2¦14¦R¦-0.10¦-0.07")
    LtpDic.Add("Diamond3", "&H0xAE¦Wingdings 2¦14¦R¦-0.11¦-0.07")
    LtpDic.Add("Diamond4", "&H0xAF¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Diamond5", "&H0xB0¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Diamond6", "&H0xB1¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Diamond7", "&H0xB2¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Diamond8", "&H0xB3¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("FaceFlat", "&H0x4B¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("FaceHappy", "&H0x4A¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("FaceSad", "&H0x4C¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("FeeLine", "U+E101¦Romans¦12¦B¦-0.10¦-0.05")
    LtpDic.Add("FingerDown", "&H0x48¦Wingdings¦16¦R¦-0.10¦-0.05")
    LtpDic.Add("FingerLeft", "&H0x45¦Wingdings¦16¦R¦-0.10¦-0.05")
    LtpDic.Add("FingerRight", "&H0x46¦Wingdings¦16¦R¦-0.10¦-0.05")
    LtpDic.Add("FingerUp", "&H0x47¦Wingdings¦16¦R¦-0.10¦-0.05")
    LtpDic.Add("HalfCircleL", "&H0xBA¦Wingdings 2¦14¦R¦-0.10¦-0.07")
    LtpDic.Add("HalfCircleR", "&H0xBB¦Wingdings 2¦14¦R¦-0.10¦-0.07")
    LtpDic.Add("HalfCircleU", "&H0xBC¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("HalfCircleD", "&H0xBD¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Hexagon1", "&H0xC2¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Hexagon2", "&H0xC3¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Infinity", "U+221E¦Romans¦14¦B¦-0.10¦-0.05")
    LtpDic.Add("MineralLine", "U+E102¦Romans¦12¦B¦-0.10¦-0.05")
    LtpDic.Add("Number0B", "&H0x74¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number0W", "&H0x69¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number1B", "&H0x75¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number1W", "&H0x6A¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number2B", "&H0x76¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number2W", "&H0x6B¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number3B", "&H0x77¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number3W", "&H0x6C¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number4B", "&H0x78¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number4W", "&H0x6D¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number5B", "&H0x79¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number5W", "&H0x6E¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number6B", "&H0x7A¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number6W", "&H0x6F¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number7B", "&H0x7B¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number7W", "&H0x70¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number8B", "&H0x7C¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number8W", "&H0x71¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number9B", "&H0x7D¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Number9W", "&H0x72¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Octagon1", "&H0xC4¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Octagon2", "&H0xC5¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("PropertyLine", "U+214A¦Romans¦12¦B¦-0.10¦-0.05")
    LtpDic.Add("Pentagon1", "&H0xC0¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Pentagon2", "&H0xC1¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Plus0", "&H0xC6¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Plus1", "&H0xC7¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Plus2", "&H0xC8¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Plus3", "&H0xC9¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Plus4", "&H0xCA¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Plus5", "&H0xCB¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Plus6", "&H0xCC¦Wingdings 2¦14¦R¦-0.13¦-0.07")
    LtpDic.Add("Registered", "&H0xD2¦Symbol¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Rhombus0", "&H0xB4¦Wingdings 2¦14¦R¦-0.06¦-0.07")
    LtpDic.Add("Rhombus1", "&H0xB5¦Wingdings 2¦14¦R¦-0.06¦-0.07")
    LtpDic.Add("Rhombus2", "&H0xB6¦Wingdings 2¦14¦R¦-0.06¦-0.07")
    LtpDic.Add("Rhombus3", "&H0xB7¦Wingdings 2¦14¦R¦-0.08¦-0.07")
    LtpDic.Add("Rhombus4", "&H0xB8¦Wingdings 2¦14¦R¦-0.10¦-0.07")
    LtpDic.Add("Rhombus5", "&H0xB9¦Wingdings 2¦14¦R¦-0.10¦-0.07")
    LtpDic.Add("RectRound", "&H0x35¦Wingdings 2¦14¦R¦-0.15¦-0.07")
    LtpDic.Add("ShipWheel", "&H0x5D¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("SkullBones", "&H0x4E¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Square01", "&H0xA0¦Wingdings 2¦14¦R¦-0.10¦-0.07")
    LtpDic.Add("Square02", "&H0xA1¦Wingdings 2¦14¦R¦-0.10¦-0.07")
    LtpDic.Add("Square03", "&H0xA2¦Wingdings 2¦14¦R¦-0.10¦-0.07")
    LtpDic.Add("Square04", "&H0xA3¦Wingdings 2¦14¦R¦-0.10¦-0.07")
    LtpDic.Add("Square05", "&H0xA4¦Wingdings 2¦14¦R¦-0.10¦-0.07")
    LtpDic.Add("Square06", "&H0xA5¦Wingdings 2¦14¦R¦-0.10¦-0.07")
    LtpDic.Add("Square07", "&H0xA6¦Wingdings 2¦14¦R¦-0.10¦-0.07")
    LtpDic.Add("Square08", "&H0xA7¦Wingdings 2¦14¦R¦-0.10¦-0.07")
    LtpDic.Add("Square09", "&H0xA8¦Wingdings 2¦14¦R¦-0.10¦-0.07")
    LtpDic.Add("Square10", "&H0xA9¦Wingdings 2¦14¦R¦-0.10¦-0.07")
    LtpDic.Add("Square11", "&H0xAA¦Wingdings 2¦14¦R¦-0.10¦-0.07")
    LtpDic.Add("SquarePlus", "&H0xB0¦Wingdings¦14¦B¦-0.10¦-0.05")
    LtpDic.Add("Star03Pt", "&H0xA9¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Star04Pt", "&H0xAA¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Star05Pt", "&H0xAB¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Star06Pt", "&H0xAC¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Star08Pt", "&H0xAD¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Star12Pt", "&H0xAE¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("Telephone", "&H0xC5¦Webdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ThumbDown", "&H0x44¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("ThumbUp", "&H0x43¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("WeatherRain", "&H0x53¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("WeatherSnow", "&H0x54¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("WeatherSun", "&H0x52¦Wingdings¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("WedgeLL", "&H0x78¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("WedgeLR", "&H0x79¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("WedgeUL", "&H0x7A¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    LtpDic.Add("WedgeUR", "&H0x7B¦Wingdings 3¦14¦R¦-0.10¦-0.05")
    ' Each key becomes one checkable item, and the number of entries goes into the frame caption,
    ' for example 'Linetypes (257)' if there were that many.
    For Each Itm In LtpDic
      SymLst.Items.Add(Itm.Key)
    Next Itm
    LtpFrm.Text = "Linetypes (" & LtpDic.Count.ToString & ")"
    ' Cleared only after the list is filled, so the next LtypeDoGray call is the first one that
    ' changes the enabled states.
    IsInit = False
    LtypeDoGray()
  End Sub

  Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
  End Sub

  ''' <summary>
  ''' Checks every item, so a following Accept in symbol mode writes and loads the whole catalog.
  ''' </summary>
  Private Sub SymAll_Click(sender As Object, e As EventArgs) Handles SymAll.Click
    For Idx As Integer = 0 To SymLst.Items.Count - 1
      SymLst.SetItemChecked(Idx, True)
    Next
  End Sub

  ''' <summary>
  ''' Unchecks every item, so a following Accept in symbol mode shows the 'No Linetypes Checked'
  ''' message.
  ''' </summary>
  Private Sub SymNon_Click(sender As Object, e As EventArgs) Handles SymNon.Click
    For Idx As Integer = 0 To SymLst.Items.Count - 1
      SymLst.SetItemChecked(Idx, False)
    Next Idx
  End Sub

  ''' <summary>
  ''' The free-text preview uses the selected text style name as the font family, at 14 points
  ''' regular, and updates on every keystroke.
  ''' </summary>
  Private Sub TxtStr_TextChanged(sender As Object, e As EventArgs) Handles TxtStr.TextChanged
    PreLbl.Font = New Font(TxtSty.Text, 14, FontStyle.Regular)
    PreLbl.Text = TxtStr.Text
  End Sub

  ''' <summary>
  ''' Both check boxes call LtypeDoGray, which reads both states each time, so the order of the two
  ''' events does not matter.
  ''' </summary>
  Private Sub UseSym_CheckedChanged(sender As Object, e As EventArgs) Handles UseSym.CheckedChanged
    LtypeDoGray()
  End Sub

  Private Sub UseTxt_CheckedChanged(sender As Object, e As EventArgs) Handles UseTxt.CheckedChanged
    LtypeDoGray()
  End Sub

#End Region

End Class
