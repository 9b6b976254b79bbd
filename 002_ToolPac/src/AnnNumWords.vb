' Lets the user pick TEXT and MTEXT entities, then rewrites each one whose content is numeric as
' English words in a chosen letter case. ObjSel_Click fills HndCol with handles from a filtered
' selection and enables Accept. Accept_Click then walks those handles, reads each entity by its
' type, converts it through NumberAsText, applies the case, and writes back only the string.
' NumberAsText fills the NumberText word table through BuildArray on first use and spells each
' three-digit group with HundredsTensUnits. TextGetX and TextUpdateX read and write single-line
' text through a transaction on the active drawing database.
Option Strict Off
Option Explicit On
Imports Teigha.Runtime
Imports VB = Microsoft.VisualBasic
Imports Autodesk.AutoCAD.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.ApplicationServices
Partial Public Class AnnNumWords
    ''' <summary>
    ''' Handles from the most recent selection, shared by ObjSel_Click and Accept_Click; it starts
    ''' empty, so Accept does nothing until something has been selected.
    ''' </summary>
    Private HndCol As New List(Of Long)
    ''' <summary>
    ''' Word table of 28 entries: indexes 0-19 hold the words for those numbers and 20-27 hold
    ''' Twenty to Ninety; it stays Nothing until NumberAsText first needs it.
    ''' </summary>
    Private NumberText() As String

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        Dim TxtDat As New GenTypeDef.DsTextX
        Dim MtxDat As New GenTypeDef.DsMtextX

        Dim TxtHnd As Long,
            TxtTyp As String

        '** Set up Case parameter
        Dim CaseMeth As Short = 0

        ' CaseMeth stays 0 when no case option is checked, and that value is passed to ToCase
        ' unchanged.
        If CasUpp.Checked = True Then
            CaseMeth = 1
        ElseIf CasLow.Checked = True Then
            CaseMeth = 2
        ElseIf CasSen.Checked = True Then
            CaseMeth = 3
        ElseIf CasTit.Checked = True Then
            CaseMeth = 4
        End If

        '---- Add progress cycle initialization text ----------------
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing: ", HndCol.Count)

        '** Cycle Thru array & push out number conversions
        For Each TxtHnd In HndCol

            ' Only the type names "MText" and "DBText" are handled; any other handle is skipped
            ' but still advances the progress count.
            TxtTyp = GenOther.ObjTypeX(TxtHnd)

            Select Case TxtTyp
                Case "MText"
                    If GenOther.MtextGetX(TxtHnd, MtxDat) = True Then
                        ' IsNumeric alone is not enough: NumberAsText rejects some strings
                        ' IsNumeric accepts, e.g. "1E5" fails its digits-only check and "12,34"
                        ' fails the comma grouping, so the error prefix is tested before anything
                        ' is written.
                        If IsNumeric(MtxDat.Text) = True AndAlso Not NumberAsText(MtxDat.Text).StartsWith("Error - ") Then
                            '---- Convert number to text ----------------------------
                            MtxDat.Text = NumberAsText(MtxDat.Text)
                            '---- Check to see if conversion to CASE is wanted. -----
                            MtxDat.Text = SupExtStrings.ToCase(MtxDat.Text, CaseMeth)
                            '---- Update Mtext data --------------------------
                            GenOther.MtextUpdateX(TxtHnd, MtxDat, True)
                        End If
                    End If

                Case "DBText"
                    ' TextUpdateX is called with StrOnl True, so only the string changes and
                    ' position, layer and color are left as read.
                    If TextGetX(TxtHnd, TxtDat) = True Then
                        If IsNumeric(TxtDat.Text) = True AndAlso Not NumberAsText(TxtDat.Text).StartsWith("Error - ") Then
                            '---- Convert number to text ----------------------------
                            TxtDat.Text = NumberAsText(TxtDat.Text)
                            '---- Check to see if conversion to CASE is wanted. -----
                            TxtDat.Text = SupExtStrings.ToCase(TxtDat.Text, CaseMeth)
                            '---- Update Text data --------------------------
                            TextUpdateX(TxtHnd, TxtDat, True)
                        End If
                    End If
            End Select
            ' Bumped once per handle, matching the count given to ProgressInit.
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
        Next TxtHnd
        '---- End progress cycle ------------------------------------
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt())

        Me.Close()
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), "annonumwrd.htm")
    End Sub
    Private Sub ObjSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjSel.Click

        ' Hidden so the user can pick in the drawing; Show restores the form whatever the
        ' selection result.
        Me.Hide()

        '** set up filter to select objects
        Dim SelTvp(0) As Short
        Dim SelDat(0) As String

        ' DxfCode.Start filters on entity type, and the comma list matches either TEXT or MTEXT.
        SelTvp(0) = DxfCode.Start
        SelDat(0) = "MTEXT,TEXT"
        ' Replaces the whole handle list, so a new pick discards the previous selection rather
        ' than adding to it.
        HndCol = AcdApp.PmtGetSelection("DS> Select Annotation ...", SelTvp, SelDat)

        If HndCol.Count > 0 Then
            ObjRes.Text = "(" & Format(HndCol.Count) & ") Objects Selected"
            Accept.Enabled = True
        Else
            ObjRes.Text = ""
            Accept.Enabled = False
        End If
        Me.Show()
    End Sub
    Private Sub AnnNumWords_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ObjRes.Text = ""
    End Sub
    ''' <summary>
    ''' Returns the words for a numeric string, or a message starting "Error - " that callers test
    ''' for. Option "and" puts "and" before the tens and units of the last group, "check" ends with
    ''' "and NN/100", and "dollar" spells Dollars and Cents. Traced with no option: "-1,234.5" gives
    ''' "Minus One Thousand Two Hundred Thirty Four Point Five".
    ''' </summary>
    Private Function NumberAsText(ByVal NumberIn As String, Optional ByVal AND_or_CHECK_or_DOLLAR As String = "") As String

        Dim WrkTest As String = LCase(AND_or_CHECK_or_DOLLAR)
        Dim UseAndChk As Boolean = (WrkTest = "and")
        Dim UseDollarChk As Boolean = (WrkTest = "dollar")
        Dim UseCheckChk As Boolean = (WrkTest = "check") Or (WrkTest = "dollar")

        Dim i As Integer, DecPlace As Integer
        Dim HiVal As Long, WrkVal As Long

        Dim BefDec As String, AftDec As String
        Dim BefDecBil As String
        Dim WrkText As String

        Dim NegSymbol As String, TxtVal As String

        NegSymbol = ""
        TxtVal = ""
        BefDec = ""
        BefDecBil = ""
        AftDec = ""
        WrkText = ""

        ' Builds the word table on first use only.
        If IsNothing(NumberText) = True Then BuildArray()

        NumberIn = Trim(NumberIn)

        '** Check for valid number input
        If IsNumeric(NumberIn) = False Then
            NumberAsText = "Error - Number improperly formed"
            Exit Function
        End If

        '** Determine if this is a decimal number
        '** and set the decimal place variable
        DecPlace = InStr(NumberIn, ".")

        '** Set the Amount Before Decimal & After Decimal
        If DecPlace > 0 Then
            AftDec = Mid(NumberIn, DecPlace + 1)
            BefDec = VB.Left(NumberIn, DecPlace - 1)
        Else
            ' With no decimal point, DecPlace points one past the end so the comma scan below
            ' starts at the last character.
            DecPlace = Len(NumberIn) + 1
            BefDec = NumberIn
        End If

        '** Check for inproper comma use
        If InStr(NumberIn, ",,") Or InStr(NumberIn, ",.") Or InStr(NumberIn, ".,") Or InStr(AftDec, ",") Then
            NumberAsText = "Error - Improper use of commas"
            Exit Function
        End If
        '** Now remove any commas from number
        If InStr(NumberIn, ",") Then
            Dim CommaCtr As Long = 0
            BefDec = ""
            ' Scans right to left, rebuilding BefDec without commas. DecPlace - i - CommaCtr
            ' counts the digits to the right of each comma, which must be a multiple of three: for
            ' "12,34", DecPlace is 6 and the comma is at 3, giving 2, which is rejected.
            For i = DecPlace - 1 To 1 Step -1
                If Not Mid(NumberIn, i, 1) Like "[,]" Then
                    BefDec = Mid(NumberIn, i, 1) & BefDec
                Else
                    CommaCtr += 1
                    If (DecPlace - i - CommaCtr) Mod 3 <> 0 Then
                        NumberAsText = "Error - Improper use of commas"
                        Exit Function
                    End If
                End If
            Next i
        End If
        '**** Check for sign & remove if present
        If VB.Left(BefDec, 1) Like "[+-]" Then
            ' The sign becomes a leading word and is stripped so the digits-only check below
            ' passes.
            NegSymbol = IIf(VB.Left(BefDec, 1) = "-", "Minus ", "Plus ")
            BefDec = Mid(BefDec, 2)
        End If

        '** Update the decimal / cents
        If UseCheckChk Then
            Dim CentValue As Decimal = Val("." & AftDec)
            AftDec = Mid(Format(CentValue, "0.00"), 3, 2)
            If CentValue >= 0.995 Then
                If BefDec = StrDup(Len(BefDec), "9") Then
                    BefDec = "1" & StrDup(Len(BefDec), "0")
                Else
                    For i = Len(BefDec) To 1 Step -1
                        If Mid(BefDec, i, 1) = "9" Then
                            Mid(BefDec, i, 1) = "0"
                        Else
                            Mid(BefDec, i, 1) = Val(Mid(BefDec, i, 1)) + 1
                            Exit For
                        End If
                    Next i
                End If
            End If
        End If

        '***** Trim or add leading zeros to BefDec part of number.
        If Len(BefDec) > 9 Then
            BefDecBil = VB.Left(BefDec, Len(BefDec) - 9)
            BefDec = VB.Right(BefDec, 9)
        End If

        ' More than nine high digits, i.e. over 18 digits before the point, cannot be named by the
        ' scale words below.
        If Len(BefDecBil) > 9 Then
            NumberAsText = "Error - Number too large"
            Exit Function
        End If

        ' Each part must be digits only, which rejects exponents, inner signs and other symbols
        ' that IsNumeric accepts.
        If Not BefDec Like StrDup(Len(BefDec), "#") Or Not BefDecBil Like StrDup(Len(BefDecBil), "#") And Len(BefDecBil) > 0 Or Not AftDec Like StrDup(Len(AftDec), "#") Then
            NumberAsText = "Error - Number improperly formed"
            Exit Function
        End If

        '**************************** build text for BefBil portion of number *********

        WrkVal = 0 : If SupExtStrings.IsValid(BefDecBil) Then WrkVal = CLng(BefDecBil)

        ' The high part counts billions: its top three digits are quadrillions, the next three
        ' trillions and the last three billions, so 1234 gives "One Trillion Two Hundred Thirty
        ' Four Billion ".
        If WrkVal > 999999 Then
            HiVal = WrkVal \ 1000000
            WrkText = HundredsTensUnits(CInt(HiVal)) & "Quadrillion "
            WrkVal = WrkVal - HiVal * 1000000
        End If

        If WrkVal > 999 Then
            HiVal = WrkVal \ 1000
            WrkText = WrkText & HundredsTensUnits(HiVal) & "Trillion "
            WrkVal = WrkVal - HiVal * 1000
        End If

        If WrkVal > 0 Then
            WrkText = WrkText & HundredsTensUnits(WrkVal) & "Billion "
        End If

        '**************************** build text for BefDec portion of number **********
        WrkVal = 0 : If Len(BefDec) > 0 Then WrkVal = CLng(BefDec)

        ' "Zero" is used only when both parts are zero, e.g. "0.5" gives "Zero Point Five".
        If WrkVal = 0 And BefDecBil = "" Then WrkText = "Zero "

        If WrkVal > 999999 Then
            HiVal = WrkVal \ 1000000
            WrkText = WrkText & HundredsTensUnits(HiVal) & "Million "
            WrkVal = WrkVal - HiVal * 1000000
        End If

        If WrkVal > 999 Then
            HiVal = WrkVal \ 1000
            WrkText = WrkText & HundredsTensUnits(HiVal) & "Thousand "
            WrkVal = WrkVal - HiVal * 1000
        End If

        If WrkVal > 0 Then
            ' Under Option Strict Off the string BefDec is compared as a number; "and" is dropped
            ' below 100, so "and" gives "One Thousand and Five" for 1005 but plain "Forty Two" for
            ' 42.
            If BefDec <= 99 And BefDecBil = "" Then
                UseAndChk = False
            End If
            WrkText = WrkText & HundredsTensUnits(WrkVal, UseAndChk)
        End If

        If UseDollarChk Then
            ' AftDec is converted implicitly to an integer, so "05" gives "Five " and "00" gives
            ' an empty string, which leaves out the cents clause.
            Dim CentText As String = HundredsTensUnits(AftDec)
            ' The singular is used only when the whole part is exactly one.
            If WrkText = "One " Then
                WrkText = WrkText & "Dollar"
            Else
                WrkText = WrkText & "Dollars"
            End If
            If Len(CentText) > 0 Then
                WrkText = WrkText & " and " & CentText
                If CentText = "One " Then
                    WrkText = WrkText & "Cent"
                Else
                    WrkText = WrkText & "Cents"
                End If
            End If

        ElseIf UseCheckChk Then
            ' The padding keeps the fraction at two characters, e.g. "and 50/100".
            WrkText = WrkText & "and " & VB.Left(AftDec & "00", 2) & "/100"

        ElseIf Len(AftDec) > 0 Then
            ' Each fraction digit is spelled on its own, the digit character serving as the table
            ' index: "3.14" gives "Three Point One Four".
            WrkText = WrkText & "Point"
            For i = 1 To Len(AftDec)
                WrkText = WrkText & " " & NumberText(Mid(AftDec, i, 1))
            Next i
        End If
        NumberAsText = NegSymbol & WrkText

    End Function
    ''' <summary>
    ''' Index 18 plus a tens digit gives that tens word, e.g. 18 + 3 = 21, "Thirty".
    ''' </summary>
    Private Sub BuildArray()
        ReDim NumberText(27)
        NumberText(0) = "Zero"
        NumberText(1) = "One"
        NumberText(2) = "Two"
        NumberText(3) = "Three"
        NumberText(4) = "Four"
        NumberText(5) = "Five"
        NumberText(6) = "Six"
        NumberText(7) = "Seven"
        NumberText(8) = "Eight"
        NumberText(9) = "Nine"
        NumberText(10) = "Ten"
        NumberText(11) = "Eleven"
        NumberText(12) = "Twelve"
        NumberText(13) = "Thirteen"
        NumberText(14) = "Fourteen"
        NumberText(15) = "Fifteen"
        NumberText(16) = "Sixteen"
        NumberText(17) = "Seventeen"
        NumberText(18) = "Eighteen"
        NumberText(19) = "Nineteen"
        NumberText(20) = "Twenty"
        NumberText(21) = "Thirty"
        NumberText(22) = "Forty"
        NumberText(23) = "Fifty"
        NumberText(24) = "Sixty"
        NumberText(25) = "Seventy"
        NumberText(26) = "Eighty"
        NumberText(27) = "Ninety"
    End Sub
    ''' <summary>
    ''' Spells a value from 0 to 999, each word followed by a space, and returns an empty string for
    ''' 0. Only values above 20 take the tens branch, so 20 itself comes straight from the table.
    ''' For 87, HiVal 8 picks index 26, "Eighty", and the remainder 7 adds "Seven", giving "Eighty
    ''' Seven ".
    ''' </summary>
    Private Function HundredsTensUnits(ByVal TestValue As Integer, Optional ByVal UseAnd As Boolean = False) As String
        Dim HiVal As Integer, WrkText As String = ""
        If TestValue > 99 Then
            HiVal = TestValue \ 100
            WrkText = NumberText(HiVal) & " Hundred "
            TestValue = TestValue - HiVal * 100
        End If
        ' "and " is added only when something remains below the hundreds, so 300 stays "Three
        ' Hundred ".
        If UseAnd = True And TestValue > 0 Then WrkText += "and "
        If TestValue > 20 Then
            HiVal = TestValue \ 10
            WrkText = WrkText & NumberText(HiVal + 18) & " "
            TestValue = TestValue - HiVal * 10
        End If
        If TestValue > 0 Then
            WrkText = WrkText & NumberText(TestValue) & " "
        End If

        HundredsTensUnits = WrkText

    End Function
    '********************************************************* New Teigha Format *********************************************************
    Public Function TextGetX(ByVal ObjHnd As Long, ByRef WrkDat As GenTypeDef.DsTextX) As Boolean

        Dim ActDwg As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using acTrans As Transaction = ActDwg.TransactionManager.StartTransaction()

            ' The False argument asks only for an existing id and creates none for the handle.
            Dim objId As ObjectId = ActDwg.GetObjectId(False, New Handle(ObjHnd), 0)

            Dim acDBText As DBText = acTrans.GetObject(objId, OpenMode.ForRead)

            '---- Section to capture data from object
            WrkDat.InsPnt = GenTypeDef.XYZ2PNT(acDBText.Position.X, acDBText.Position.Y, acDBText.Position.Z)
            WrkDat.AliPnt = GenTypeDef.XYZ2PNT(acDBText.AlignmentPoint.X, acDBText.AlignmentPoint.Y, acDBText.AlignmentPoint.Z)

            WrkDat.Attach = 0
            Select Case acDBText.VerticalMode
                Case TextVerticalMode.TextVerticalMid
                    Select Case acDBText.HorizontalMode
                        Case TextHorizontalMode.TextLeft
                            WrkDat.Attach = 4
                        Case TextHorizontalMode.TextCenter
                            WrkDat.Attach = 5
                        Case TextHorizontalMode.TextRight
                            WrkDat.Attach = 6
                    End Select
                Case TextVerticalMode.TextTop
                    Select Case acDBText.HorizontalMode
                        Case TextHorizontalMode.TextLeft
                            WrkDat.Attach = 1
                        Case TextHorizontalMode.TextCenter
                            WrkDat.Attach = 2
                        Case TextHorizontalMode.TextRight
                            WrkDat.Attach = 3
                    End Select
                Case Else
                    Select Case acDBText.HorizontalMode
                        Case TextHorizontalMode.TextLeft
                            WrkDat.Attach = 7
                        Case TextHorizontalMode.TextCenter
                            WrkDat.Attach = 8
                        Case TextHorizontalMode.TextRight
                            WrkDat.Attach = 9
                    End Select
            End Select

            WrkDat.Text = acDBText.TextString
            WrkDat.Layer = acDBText.Layer
            WrkDat.Color = GenOther.Color2Value(acDBText.Color)
            WrkDat.Height = acDBText.Height
            WrkDat.Width = 0
            WrkDat.Rotation = acDBText.Rotation
            WrkDat.Style = ""

            WrkDat.Handle = ObjHnd
            TextGetX = True
        End Using

    End Function
    ''' <summary>
    ''' Writes WrkDat back to the DBText with that handle. With StrOnl True only the text string
    ''' changes; otherwise position, height, layer and color are also set.
    ''' </summary>
    Public Sub TextUpdateX(ByVal ObjHnd As Long, ByVal WrkDat As GenTypeDef.DsTextX, Optional ByVal StrOnl As Boolean = False)

        Dim ActDwg As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using acTrans As Transaction = ActDwg.TransactionManager.StartTransaction()

            Dim objId As ObjectId = ActDwg.GetObjectId(False, New Handle(ObjHnd), 0)

            Dim acDBText As DBText = acTrans.GetObject(objId, OpenMode.ForWrite)

            '---- update object data
            acDBText.TextString = WrkDat.Text

            If StrOnl = False Then
                acDBText.Position = New Point3d(WrkDat.InsPnt.X, WrkDat.InsPnt.Y, WrkDat.InsPnt.Z)
                ' The alignment point is written only for justified text (Attach above 0).
                If WrkDat.Attach > 0 Then acDBText.AlignmentPoint = New Point3d(WrkDat.AliPnt.X, WrkDat.AliPnt.Y, WrkDat.AliPnt.Z)
                ' A height that is not positive is replaced by 1.
                acDBText.Height = IIf(WrkDat.Height > 0, WrkDat.Height, 1)
                acDBText.Layer = GenOther.LayerCheckAddX(WrkDat.Layer)
                acDBText.Color = GenOther.Value2Color(WrkDat.Color)

            End If

            ' Without the commit, disposing the transaction would discard the changes.
            acTrans.Commit()
        End Using
    End Sub
End Class
