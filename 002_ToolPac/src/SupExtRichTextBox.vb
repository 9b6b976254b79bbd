Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Linq
Imports System.Text.RegularExpressions  'For HtmlParsing
Imports System.Windows.Forms
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices

Public Module SupExtRichTextBox
    ''' <summary>
    ''' Prompts the user to input a string and searches the Rich Textbox for such string. First match is selected.
    ''' </summary>
    ''' <param name="RtfBox"></param>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()>
    Public Sub FindDialog(ByVal RtfBox As RichTextBox)
        Dim FindWhatStr As String = ""
        FindWhatStr = InputWindow("Enter string:", "Find String", "")
        If IsValid(FindWhatStr) Then
            Dim ReturnVal As Integer
            ' InStr returns a 1-based position, or 0 when not found; CompareMethod.Text makes the
            ' match ignore case.
            ReturnVal = InStr(RtfBox.SelectionStart + 1, RtfBox.Text, FindWhatStr, CompareMethod.Text)

            If ReturnVal > 0 Then
                ' Subtract 1 to turn the 1-based InStr result into the 0-based index Select
                ' expects.
                RtfBox.Select(ReturnVal - 1, FindWhatStr.Length)
                RtfBox.ScrollToCaret()
            Else
                MsgBox("String: '" & FindWhatStr & "' not found.", MsgBoxStyle.Information, "Find String")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the contents of a RichTextBox as an Html string, with font, size, colors, bold and italic.
    ''' </summary>
    ''' <param name="RtfBox"></param>
    ''' <returns>Html string of the contents, or an empty string if the RichTextBox holds no text.</returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function GetHtml(ByVal RtfBox As RichTextBox) As String
        GetHtml = ""
        ' Returns "" when the box holds no text; the box is then left untouched.
        If RtfBox.Text.IsValid Then

            Dim StoredCaretStart As Integer
            Dim StoredCaretLength As Integer

            ' The walk below moves the selection one character at a time, so the box is disabled
            ' and the user's selection saved meanwhile.
            RtfBox.Enabled = False
            StoredCaretStart = RtfBox.SelectionStart
            StoredCaretLength = RtfBox.SelectionLength

            Dim HtmlStr As String = "<html>"
            RtfBox.Select(0, 1)
            Dim formatBold As Boolean = RtfBox.SelectionFont.Bold
            Dim formatItalic As Boolean = RtfBox.SelectionFont.Italic
            Dim formatName As String = RtfBox.SelectionFont.FontFamily.Name
            Dim formatSize As Single = RtfBox.SelectionFont.Size
            Dim formatColor As String = RtfBox.SelectionColor.ToHtmlRGB
            Dim formatBkCol As String = RtfBox.SelectionBackColor.ToHtmlRGB

            ' String.Format uses the current culture, so a fractional size such as 11.25 may print
            ' with a decimal comma.
            Dim shtml As String = "<font face='{0}' point-size='{1}pt' color='{2}' style=background-color:'{3}'>"
            HtmlStr &= String.Format(shtml, formatName, formatSize, formatColor, formatBkCol)

            HtmlStr &= IIf(formatBold, "<b>", "")
            HtmlStr &= IIf(formatItalic, "<i>", "")
            HtmlStr &= RtfBox.Text.Substring(0, 1)

            RtfBox.Select(0, 1)

            ' StrIdx is 1-based: Select(StrIdx - 1, 1) covers the second character through the
            ' last; the first was added before the loop.
            For StrIdx = 2 To RtfBox.Text.Length
                RtfBox.Select(StrIdx - 1, 1)
                If RtfBox.SelectionFont.FontFamily.Name <> formatName _
                            Or RtfBox.SelectionFont.Size <> formatSize _
                            Or RtfBox.SelectionColor.ToHtmlRGB <> formatColor _
                            Or RtfBox.SelectionBackColor.ToHtmlRGB <> formatBkCol Then
                    HtmlStr &= String.Format(shtml, RtfBox.SelectionFont.FontFamily.Name, RtfBox.SelectionFont.Size, RtfBox.SelectionColor.ToHtmlRGB, RtfBox.SelectionBackColor.ToHtmlRGB)
                End If
                If RtfBox.SelectionFont.Bold <> formatBold Then
                    HtmlStr &= IIf(RtfBox.SelectionFont.Bold, "<b>", "</b>")
                End If
                If RtfBox.SelectionFont.Italic <> formatItalic Then
                    HtmlStr &= IIf(RtfBox.SelectionFont.Italic, "<i>", "</i>")
                End If
                Dim CurChar As String = RtfBox.SelectedText
                ' Each character is handled alone, so escaping '&' never re-escapes the entities
                ' produced for '<' and '>'.
                If CurChar = Chr(10) Then
                    CurChar = "<br>"
                ElseIf CurChar = Chr(13) Then
                    CurChar = "<p>"
                ElseIf CurChar = "&" Then
                    CurChar = "&amp;"
                ElseIf CurChar = "<" Then
                    CurChar = "&lt;"
                ElseIf CurChar = ">" Then
                    CurChar = "&gt;"
                ElseIf CurChar = "ø" Then
                    CurChar = "°"
                End If
                HtmlStr &= CurChar
                ' The current formats become the reference for the next character, so tags are
                ' written only where formatting changes.
                formatBold = RtfBox.SelectionFont.Bold
                formatItalic = RtfBox.SelectionFont.Italic
                formatName = RtfBox.SelectionFont.FontFamily.Name
                formatSize = RtfBox.SelectionFont.Size
                formatColor = RtfBox.SelectionColor.ToHtmlRGB
                formatBkCol = RtfBox.SelectionBackColor.ToHtmlRGB
            Next
            RtfBox.Select(StoredCaretStart, StoredCaretLength)
            ' Closes bold or italic still open after the last character.
            HtmlStr &= IIf(formatBold, "</b>", "")
            HtmlStr &= IIf(formatItalic, "</i>", "")
            HtmlStr &= "</font></html>"
            RtfBox.Enabled = True
            RtfBox.Select(StoredCaretStart, StoredCaretLength)
            GetHtml = HtmlStr
        End If
    End Function

    ''' <summary>
    ''' Sends the Html Format of a RichTextBox content to the default Html Viewer
    ''' </summary>
    ''' <param name="RtfBox"></param>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()>
    Public Sub SendToBrowser(ByVal RtfBox As RichTextBox)
        If RtfBox.Text.IsValid Then
            ' A fixed name in the temp folder, so each call overwrites the previous preview;
            ' Process.Start opens it with the program associated with .htm files.
            Dim TmpFile As String = Path.GetTempPath() & "tempfile.htm"
            System.IO.File.WriteAllText(TmpFile, RtfBox.GetHtml)
            Process.Start(TmpFile)
        End If
    End Sub
    ''' <summary>
    ''' Sends the Rtf Format of a RichTextBox content to an Mtext created by a user pick window.
    ''' </summary>
    ''' <param name="RtfBox"></param>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()>
    Public Sub SendToMtext(ByVal RtfBox As RichTextBox)
        Dim Dlg2Hide As Form = Nothing
        ' The owning form is hidden so the user can pick in the drawing, and shown again at the
        ' end whether or not the picks succeed.
        If RtfBox.Parent IsNot Nothing Then
            Dlg2Hide = RtfBox.FindForm()
            Dlg2Hide.Hide()
            Dlg2Hide.Enabled = False
        End If

        Dim PtOpts = New PromptPointOptions(vbCrLf & "DS> Pick Upper Left Corner:")
        Dim PtRes As PromptPointResult = ActEdt.GetPoint(PtOpts)
        If PtRes.Status = PromptStatus.OK Then
            ' ORTHOMODE is saved and forced on so the second pick is orthogonal to the first; it
            ' is restored below whether or not that pick succeeds.
            Dim intOrtho As Integer = CInt(IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("ORTHOMODE"))
            IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("ORTHOMODE", 1)
            Dim PtOpts2 = New PromptPointOptions(vbCrLf & "DS> Second Point to determine Rotation & Width:")
            ' The base point draws a rubber band from the first pick.
            PtOpts2.UseBasePoint = True
            PtOpts2.BasePoint = PtRes.Value
            Dim Pt2Res As PromptPointResult = ActEdt.GetPoint(PtOpts2)
            If Pt2Res.Status = PromptStatus.OK Then
                Dim myDatabase = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                Using myTrans = myDatabase.TransactionManager.StartTransaction()
                    Dim acBlkTbl As Teigha.DatabaseServices.BlockTable
                    acBlkTbl = myDatabase.BlockTableId.GetObject(OpenMode.ForWrite)

                    Dim acBlkTblRec As Teigha.DatabaseServices.BlockTableRecord
                    ' Appends to the current space, model or paper, whichever is active.
                    acBlkTblRec = myTrans.GetObject(myDatabase.CurrentSpaceId, OpenMode.ForWrite)

                    Using myMText = New Teigha.DatabaseServices.MText
                        myMText.SetDatabaseDefaults(myDatabase)
                        myMText.Location = PtRes.Value
                        myMText.Attachment = Teigha.DatabaseServices.AttachmentPoint.TopLeft
                        myMText.Rotation = AngleMath(PtRes.Value, Pt2Res.Value)
                        ' The picked width is provisional; it is replaced once the text is set.
                        myMText.Width = DistanceTo(PtRes.Value, Pt2Res.Value, False)
                        myMText.SetContentsRtf(RtfBox.Rtf)
                        acBlkTblRec.AppendEntity(myMText)
                        myTrans.AddNewlyCreatedDBObject(myMText, True)
                        ' Width becomes 105 % of the actual text width, e.g. 40 becomes 42; this
                        ' runs after the entity has been added to the database.
                        myMText.Width = myMText.ActualWidth * 1.05
                    End Using
                    myTrans.Commit()
                End Using
            End If
            IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("ORTHOMODE", intOrtho)
        End If
        If RtfBox.Parent IsNot Nothing Then
            Dlg2Hide.Enabled = True
            Dlg2Hide.Show()
        End If

    End Sub
    ''' <summary>
    ''' Changes the BackColor b/w positions specified, with the color given
    ''' </summary>
    ''' <param name="RtfBox"></param>
    ''' <param name="BegPos"></param>
    ''' <param name="EndPos"></param>
    ''' <param name="UseCol"></param>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()>
    Public Sub SetBackColor(ByRef RtfBox As RichTextBox, ByVal BegPos As Integer, ByVal EndPos As Integer, ByVal UseCol As Color)
        If EndPos > BegPos Then
            Dim tmpIdx As Integer = RtfBox.SelectionStart
            RtfBox.SelectionStart = BegPos
            ' Length is EndPos - BegPos - 1: BegPos 5 and EndPos 10 color indexes 5 to 8. Nothing
            ' happens when EndPos is not greater than BegPos.
            RtfBox.SelectionLength = EndPos - BegPos - 1
            RtfBox.SelectionBackColor = UseCol
            RtfBox.SelectionStart = tmpIdx
        End If
    End Sub
    ''' <summary>
    ''' Sets a string value to the Contents the Rich Text Box.
    ''' </summary>
    ''' <param name="RtfBox"></param>
    ''' <param name="TxtStr"></param>
    ''' <param name="SetFnt">If True, then Font will change to Name, Size of RichTextBox but a Style set to Regular</param>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()>
    Public Sub SetContents(ByRef RtfBox As RichTextBox, ByVal TxtStr As String, Optional ByVal SetFnt As Boolean = False)
        RtfBox.SuspendLayout()
        RtfBox.Clear()
        If SetFnt Then
            RtfBox.Font = New Font(RtfBox.Font.Name, RtfBox.Font.Size, FontStyle.Regular)
        End If
        RtfBox.Text = TxtStr
        RtfBox.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Parses a string for a HTML format at different levels. Currently it can process Bold, Italic 
    ''' </summary>
    ''' <param name="RtfBox">RichTextBox being set.</param>
    ''' <param name="HtmTxt">String containing HTML tags to be set and to be resolved.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function SetHtml(ByRef RtfBox As RichTextBox, ByVal HtmTxt As String) As Boolean
        SetHtml = False
        If HtmTxt.Contains("<") AndAlso HtmTxt.Contains(">") Then
            Dim collection As New List(Of String)
            Dim firstOpen As Integer = HtmTxt.IndexOf("<", 0)   'NOTE: this first SearchChar = < and not >
            Dim st As Integer
            Dim ft As Integer

            If firstOpen > 0 Then
                collection.Add(HtmTxt.Substring(0, firstOpen))
            End If
            Dim BlnEnd As Boolean = False
            ' Splits the input into alternating tag and text pieces: "a<b>x</b>" yields "a",
            ' "<b>", "x", "</b>". Adjacent tags add an empty text piece, which appends nothing.
            Do
                st = HtmTxt.IndexOf(">", firstOpen)
                If st > -1 Then
                    collection.Add(HtmTxt.Substring(firstOpen, st - firstOpen + 1))
                Else
                    collection.Add(HtmTxt.Substring(firstOpen))
                    Exit Do
                End If
                firstOpen = st
                ft = HtmTxt.IndexOf("<", firstOpen)
                If ft > -1 Then
                    collection.Add(HtmTxt.Substring(firstOpen + 1, ft - firstOpen - 1))
                    firstOpen = ft
                Else
                    Dim tmpSTr As String = HtmTxt.Substring(firstOpen + 1)
                    If IsValid(tmpSTr.Trim()) Then collection.Add(tmpSTr)
                    BlnEnd = True
                End If
            Loop Until BlnEnd

            If collection.Count > 0 Then
                Dim RtfStr As String = ""
                Dim BoldStart As Integer    'Start Position of the Bold String
                Dim ItalicStart As Integer  'Start Position of the Italic String
                Dim AliLen As Integer       'Size of the effective aligned string
                Dim CenterPos As New List(Of Integer)

                Dim FmtsCol As New List(Of String)         '"XYZ, POSTART, POSZE"

                For Each s As String In collection
                    ' Only lowercase "<br>" becomes a carriage return; it then no longer starts
                    ' with "<" and is kept as text, while "<BR>" matches no case below and is
                    ' dropped.
                    s = s.Replace("<br>", vbCr)

                    If s.StartsWith("<") AndAlso s.EndsWith(">") Then
                        ' Tags are matched in upper case, so their case does not matter; any other
                        ' tag, including one with attributes such as "<p class=x>", is dropped.
                        Select Case s.ToUpper
                            Case "<P>", "</P>"
                                Dim tmpLen As Integer = RtfStr.Length
                                If tmpLen > 0 Then
                                    ' A paragraph mark at position 0 or at an already recorded
                                    ' position adds nothing, so "</p><p>" yields one break.
                                    If Not CenterPos.Contains(tmpLen) Then
                                        CenterPos.Add(tmpLen)
                                    End If
                                End If
                            ' Bold and italic keep separate start markers, so an <I> inside a bold
                            ' span leaves the start that the later </B> measures from.
                            Case "<B>"
                                BoldStart = RtfStr.Length
                            Case "</B>"
                                AliLen = RtfStr.Length - BoldStart
                                FmtsCol.Add("Bold," & BoldStart.ToString & "," & AliLen.ToString)
                            Case "<I>"
                                ItalicStart = RtfStr.Length
                            Case "</I>"
                                AliLen = RtfStr.Length - ItalicStart
                                FmtsCol.Add("Italic," & ItalicStart.ToString & "," & AliLen.ToString)
                        End Select
                    Else
                        RtfStr &= s
                    End If
                Next
                ' SetContents empties the box and sets a regular font, so every bold or italic run
                ' comes only from FmtsCol.
                RtfBox.SetContents(RtfStr, True)
                RtfBox.SuspendLayout()  'caution this may prevent the Form from updating if not properly resumed. Right after the Call
                Dim useFmt As List(Of String)
                For Each FmtStr As String In FmtsCol
                    useFmt = New List(Of String)(FmtStr.Split(New Char() {","c}))
                    ' Offsets in FmtsCol refer to the text before paragraph breaks are inserted,
                    ' so styling must be applied first and the breaks added afterwards.
                    RtfBox.SelectionStart = useFmt(1).ToInteger
                    RtfBox.SelectionLength = useFmt(2).ToInteger
                    Select Case useFmt(0)
                        Case "Bold"
                            ' The selection font is rebuilt from the base font with only this
                            ' style, so where a bold and an italic span overlap, the entry applied
                            ' later wins.
                            RtfBox.SelectionFont = New Font(RtfBox.Font, FontStyle.Bold)
                        Case "Italic"
                            RtfBox.SelectionFont = New Font(RtfBox.Font, FontStyle.Italic)
                    End Select
                Next
                ' Breaks go in from the last position backward so earlier offsets stay valid: with
                ' 5 and 12, inserting at 5 first would push the second target past 12.
                For StrIdx As Integer = CenterPos.Count - 1 To 0 Step -1
                    RtfBox.SelectionStart = CenterPos(StrIdx)
                    RtfBox.SelectionLength = 0
                    RtfBox.SelectedText = vbCrLf & vbCrLf
                Next
                RtfBox.ResumeLayout()   'DO NOT Forget this, if not may prevent program from updating!!!
                SetHtml = True
            End If
        Else
            ' Text lacking either '<' or '>' is loaded as plain text in a regular font.
            RtfBox.SetContents(HtmTxt, True)
            SetHtml = True
        End If
    End Function

    ''' <summary>
    ''' Converts Html Format to Rtf Format
    ''' </summary>
    ''' <param name="HtmTxt">Html String to be Converted</param>
    ''' <param name="FntNam">Font Name to be used, if not specified "Times New roman" will be used.</param>
    ''' <param name="FntSiz">Font Size to be used, if not specified then 11 pt is used.</param>
    ''' <returns>Rtf String from the HTML input String.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function Htm2Rtf(ByVal HtmTxt As String, _
                            Optional ByVal FntNam As String = "Times New Roman", _
                            Optional ByVal FntSiz As Single = 11) As String
        Htm2Rtf = ""
        Dim ctxt As String = ""
        Dim tmpSTr As String = ""
        Dim st As Integer = 0
        Dim ft As Integer = 0
        Dim nf As Integer = 0
        Dim BlnEnd As Boolean = False

        ' A Visual Basic Collection is indexed from 1, which is why the insertion loop below runs
        ' from Count down to 1.
        Dim collection As New Collection
        Do
            st = HtmTxt.IndexOf("<", ft)
            If st > -1 Then
                ft = HtmTxt.IndexOf(">", st)

                ctxt = HtmTxt.Substring(st, ft - st + 1)
            Else
                BlnEnd = True
            End If
            ' nf is the index just after the previous '>': the text from there up to this '<', or
            ' to the end when no tag remains, is kept. Example: nf = 4, st = 5 keeps the
            ' character at index 4.
            If BlnEnd Then
                collection.Add(HtmTxt.Substring(nf))
            Else
                If st > nf Then collection.Add(HtmTxt.Substring(nf, st - nf))
                collection.Add(ctxt)
                nf = ft + 1
            End If

        Loop Until BlnEnd
        If collection.Count > 0 Then
            Dim RtfStr As String = ""
            Dim ParagraphStart As Integer   'Start Position of the Bold String
            Dim ileng As Integer       'Size of the effective aligned string
            Dim CenterPos As New Collection
            Dim FmtsCol As New Collection         '"XYZ, POSTART, POSZE"

            For Each tmpSTr In collection
                tmpSTr = tmpSTr.Replace("<br>", vbCr)

                If tmpSTr.StartsWith("<") AndAlso tmpSTr.EndsWith(">") Then
                    Select Case tmpSTr.ToUpper
                        Case "<P>", "</P>"
                            Dim tmpLen As Integer = RtfStr.Length
                            If tmpLen > 0 Then
                                If Not CenterPos.Contains(tmpLen) Then
                                    ' The key is the position as text; with Option Strict Off the
                                    ' Contains call above converts tmpLen to the same string, so
                                    ' the duplicate check works by key.
                                    CenterPos.Add(tmpLen, CStr(tmpLen))
                                End If
                            End If
                        Case "<B>"
                            ParagraphStart = RtfStr.Length
                        Case "</B>"
                            ileng = RtfStr.Length - ParagraphStart
                            FmtsCol.Add("Bold," & ParagraphStart.ToString & "," & ileng.ToString)
                        Case "<I>"
                            ParagraphStart = RtfStr.Length
                        Case "</I>"
                            ileng = RtfStr.Length - ParagraphStart
                            FmtsCol.Add("Italic," & ParagraphStart.ToString & "," & ileng.ToString)
                    End Select
                Else
                    RtfStr &= tmpSTr
                End If
            Next
            Using tmpRtb As New RichTextBox
            ' Every span inherits this name and size; bold and italic are applied over it.
            tmpRtb.Font = New Font(FntNam, FntSiz, FontStyle.Regular)
            tmpRtb.SuspendLayout() 'caution this may prevent the Form from updating if not properly resumed. Right after the Call
            tmpRtb.Text = RtfStr
            For Each line As String In FmtsCol
                Dim FmtData() As String = line.Split(New Char() {","c})
                tmpRtb.SelectionStart = CInt(FmtData(1))
                tmpRtb.SelectionLength = CInt(FmtData(2))
                tmpSTr = RtfStr.Substring(tmpRtb.SelectionStart, tmpRtb.SelectionLength)
                Select Case FmtData(0)
                    Case "Bold"
                        Dim FntToUse As New Font(tmpRtb.Font, FontStyle.Bold)
                        tmpRtb.SelectionFont = FntToUse
                    Case "Italic"
                        Dim FntToUse As New Font(tmpRtb.Font, FontStyle.Italic)
                        tmpRtb.SelectionFont = FntToUse
                End Select
            Next
            For iline As Integer = CenterPos.Count To 1 Step -1
                tmpRtb.SelectionStart = CenterPos(iline)
                tmpRtb.SelectionLength = 0
                tmpRtb.SelectedText = vbCrLf & vbCrLf
            Next
            tmpRtb.ResumeLayout() 'DO NOT REMOVE USED TO RESUME -SuspendLayout();- STATEMENT
            Htm2Rtf = tmpRtb.Rtf
            End Using
        End If
    End Function
    ''' <summary>
    ''' Returns the HTML Font Size Number (1 to 7) for a Font Size in points.
    ''' </summary>
    ''' <param name="FntSiz">Font Size to be converted to Html Font Size Number.</param>
    ''' <returns>The HTML Font Size Number to use, or 0 if the size is out of range.</returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function HtmlFontSize(ByVal FntSiz As Integer) As Integer
        ' Sizes below 0 or above 144 match no case and return 0. Example: 11 gives 2, 20 gives 5.
        Select Case FntSiz
            Case 0 To 9
                HtmlFontSize = 1
            Case 10 To 11
                HtmlFontSize = 2
            Case 12 To 13
                HtmlFontSize = 3
            Case 14 To 17
                HtmlFontSize = 4
            Case 18 To 23
                HtmlFontSize = 5
            Case 24 To 35
                HtmlFontSize = 6
            Case 36 To 144  ' Ruler follows 8, 9, 10, 11, 12, 14, 16, 18, 20, 22, 24, 26, 28, 36, 48, 72 but extended to 144
                HtmlFontSize = 7
        End Select
    End Function
    ''' <summary>
    ''' Converts Rtf Format to Html Format
    ''' </summary>
    ''' <param name="RtfTxt">Rtf String to be Converted</param>
    ''' <returns>Html String from the RTF input String.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function Rtf2Htm(ByVal RtfTxt As String) As String
        Rtf2Htm = ""
        ' Empty RTF, or RTF holding no text, returns "".
        If RtfTxt.Length > 0 Then
            Using myRtfBox As New RichTextBox
            myRtfBox.Rtf = RtfTxt
            If myRtfBox.Text.Length > 0 Then
                myRtfBox.Select(0, 1)
                Rtf2Htm = "<html>"
                Dim formatBold As Boolean = myRtfBox.SelectionFont.Bold
                Dim formatItalic As Boolean = myRtfBox.SelectionFont.Italic
                Dim formatName As String = myRtfBox.SelectionFont.FontFamily.Name
                ' CShort rounds to the nearest whole point, halves to even: 10.5 gives 10, 11.5
                ' gives 12.
                Dim formatSize As Short = CShort(myRtfBox.SelectionFont.Size)
                Rtf2Htm &= "<font face=""" & formatName & """ size=""" & HtmlFontSize(formatSize) & """>"
                If formatBold Then
                    Rtf2Htm &= "<b>"
                End If
                If formatItalic Then
                    Rtf2Htm &= "<i>"
                End If
                Rtf2Htm &= myRtfBox.Text.Substring(0, 1).Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
                For i As Integer = 2 To myRtfBox.Text.Length
                    myRtfBox.Select(i - 1, 1)
                    ' A line feed is written as "<br>" and then also appended itself by the Mid
                    ' call below.
                    If myRtfBox.Text.Substring(i - 1, 1) = Convert.ToChar(10) Then
                        Rtf2Htm &= "<br>"
                    End If
                    If myRtfBox.SelectionFont.FontFamily.Name <> formatName _
                        Or myRtfBox.SelectionFont.Size <> formatSize Then
                        ' Unlike GetHtml, the open font tag is closed before a new one starts.
                        Rtf2Htm &= "</font><font face=""" & myRtfBox.SelectionFont.FontFamily.Name & """ size=""" & HtmlFontSize(CInt(myRtfBox.SelectionFont.Size)) & """>"
                    End If
                    If Not (myRtfBox.SelectionFont.Bold = formatBold) Then
                        If myRtfBox.SelectionFont.Bold = False Then
                            Rtf2Htm &= "</b>"
                        Else
                            Rtf2Htm &= "<b>"
                        End If

                    End If
                    If Not (myRtfBox.SelectionFont.Italic = formatItalic) Then
                        If myRtfBox.SelectionFont.Italic = False Then
                            Rtf2Htm &= "</i>"
                        Else
                            Rtf2Htm &= "<i>"
                        End If

                    End If
                    ' Mid is 1-based, so position i is the same character selected at index i - 1.
                    Rtf2Htm &= Mid(myRtfBox.Text, i, 1).Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
                    formatBold = myRtfBox.SelectionFont.Bold
                    formatItalic = myRtfBox.SelectionFont.Italic
                    formatName = myRtfBox.SelectionFont.FontFamily.Name
                    formatSize = CShort(myRtfBox.SelectionFont.Size)
                Next
                If formatBold Then
                    Rtf2Htm &= "</b>"
                End If
                If formatItalic Then
                    Rtf2Htm &= "</i>"
                End If
                Rtf2Htm &= "</font></html>"
            End If
            End Using
        End If
    End Function
    ''' <summary>
    ''' Strips HTML tags from a Text String.  
    ''' </summary>
    ''' <param name="PrcStr">The Text from which you would like to Strip out the HTML tags.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function StripHtml(ByVal PrcStr As String) As String
        ' The lazy match removes each shortest "<...>", and (.|\n) lets a tag span lines. Any
        ' bracketed text goes, so "1 < 2 and 3 > 2" becomes "1  2"; "<>" stays because at least
        ' one character is required inside.
        Dim r As Regex = New Regex("<(.|\n)+?>")
        Return r.Replace(PrcStr, "")
    End Function

    ''' <summary>
    ''' Strips Special codes from a Selected (Multiline) Text String.
    ''' </summary>
    ''' <param name="PrcStr">The Text from which you would like to Strip off special codes.</param>
    ''' <param name="PrcOpt">Bit flags selecting the codes to process (default: all):
    ''' (1)    Paragraph codes "\pi-" and "\pxi-"
    ''' (2)    Height "\H"
    ''' (4)    Color "{\C", "\C" and "\c"
    ''' (8)    Font "{\f", "\F" and "\f"
    ''' (16)   Underline "{\L", "\L" and "\l"
    ''' (32)   Overline "{\O", "\O" and "\o"
    ''' (64)   Oblique Angle "{\Q"
    ''' (128)  Characters Spacing "{\T"
    ''' (256)  Character Width "{\W"
    ''' (512)  "\P" replaced by a new line
    ''' (1024) "\~" replaced by a space
    ''' (2048) "\n" replaced by a new line
    ''' (4096) Alignment "\A"
    ''' (8192) Stacking "\S", "^" replaced by a space
    ''' </param>
    <Runtime.CompilerServices.Extension()>
    Public Function StripMtext(ByVal PrcStr As String, Optional ByVal PrcOpt As Integer = &H3FFF) As String
        Dim stripStr As String = CStr(PrcStr.Clone())
        If stripStr.IsValid() Then
            ' An unclosed leading "{" gets a closing brace so the next check can unwrap it.
            If stripStr.StartsWith("{") AndAlso Not stripStr.EndsWith("}") Then
                stripStr &= "}"
            End If
            ' Outer braces are removed only when no other brace is inside: "{\fArial;abc}" becomes
            ' "\fArial;abc", while "{a{b}c}" is kept whole.
            If stripStr.StartsWith("{") AndAlso stripStr.EndsWith("}") Then
                Dim tmpStr As String = Mid(stripStr, 2, Len(stripStr) - 2)
                If Not tmpStr.Contains("{") AndAlso Not tmpStr.Contains("}") Then
                    stripStr = Mid(stripStr, 2, Len(stripStr) - 2)  'Garanteed that braces are only once at both the beginning and the end
                End If
            End If
            ' With Option Strict Off the masked Integer converts to Boolean, nonzero meaning True.
            ' The default &H3FFF sets all 14 bits; higher bits are ignored.
            If (PrcOpt And 1) Then '1st bit
                stripStr = stripStr.Remove("\pi-", ";", False)
                stripStr = stripStr.Remove("\pxi-", ";", False)
            End If
            If (PrcOpt And 2) Then '2nd bit
                stripStr = stripStr.Remove("\H", ";", False)
            End If
            If (PrcOpt And 4) Then '3rd bit
                ' The braced form of each code is processed before the bare code.
                stripStr = stripStr.Remove("{\C", ";", "}")
                stripStr = stripStr.Remove("\C", ";", False)
                stripStr = stripStr.Remove("\c", ";", False)
            End If
            If (PrcOpt And 8) Then '4th bit
                stripStr = stripStr.Remove("{\f", ";", "}")
                stripStr = stripStr.Remove("\F", ";", False)
                stripStr = stripStr.Remove("\f", ";", False)
            End If
            If (PrcOpt And 16) Then '5th bit
                ' Underline and overline switches take no ';' terminator, so the bare codes are
                ' removed as plain two-character strings.
                stripStr = stripStr.Remove("{\L", "", "}")
                stripStr = stripStr.Replace("\L", "")
                stripStr = stripStr.Replace("\l", "")
            End If
            If (PrcOpt And 32) Then '6th bit
                stripStr = stripStr.Remove("{\O", "", "}")
                stripStr = stripStr.Replace("\O", "")
                stripStr = stripStr.Replace("\o", "")
            End If
            If (PrcOpt And 64) Then '7th bit
                stripStr = stripStr.Remove("{\Q", ";", "}")
            End If
            If (PrcOpt And 128) Then '8th bit
                stripStr = stripStr.Remove("{\T", ";", "}")
            End If
            If (PrcOpt And 256) Then '9th bit
                stripStr = stripStr.Remove("{\W", ";", "}")
            End If
            If (PrcOpt And 512) Then '10th bit
                ' Replace is case-sensitive, so lowercase "\p" codes are untouched here; only the
                ' bit-1 pass removes those.
                stripStr = stripStr.Replace("\P", vbCrLf)
            End If
            If (PrcOpt And 1024) Then '11th bit
                stripStr = stripStr.Replace("\~", " ")
            End If
            If (PrcOpt And 2048) Then '12th bit
                ' Visual Basic strings have no escape sequences: "\n" is a backslash followed by
                ' n, not a line feed.
                stripStr = stripStr.Replace("\n", vbCrLf)
            End If
            If (PrcOpt And 4096) Then '13th bit
                stripStr = stripStr.Remove("\A", ";", False) 'Implicitly done\A #; -Aligns the text # 0,1,2 for bottom, center, top
            End If
            If (PrcOpt And 8192) Then '14th bit
                Dim tmpStr As String = stripStr.Remove("\S", ";", False) 'Implicitly done\S Returns the String between these two operators without them
                Dim tmpStr2 As String = tmpStr.Replace("^", " ")
                If tmpStr2.Length > 0 Then stripStr = stripStr.Replace("\S" & tmpStr & ";", tmpStr2)
            End If
        End If
        StripMtext = stripStr
    End Function
End Module
