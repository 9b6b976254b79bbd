' Converts numeric MText and single-line text in the drawing into English words. ObjSel_Click
' hides the form, stores the handles of the picked MTEXT and TEXT objects in HndCol and enables
' Accept. Accept_Click then reads each object's text, spells it through NumberAsText, applies the
' chosen letter case and writes the string back. NumberAsText fills the NumberText word table on
' its first call and hands each three-digit group to HundredsTensUnits, which indexes that table.
' TextGetX and TextUpdateX move single-line text between the drawing database and a DsTextX
' record, each inside its own transaction.
Imports Teigha.DatabaseServices

Public Class AnnNumWords
    ''' <summary>
    ''' Handles of the current selection. Each ObjSel_Click replaces the whole list, so Accept works
    ''' only on the latest pick.
    ''' </summary>
    Private HndCol As New List(Of Long)
    ''' <summary>
    ''' Word table filled by BuildArray: indexes 0 to 19 hold the words for those numbers, and 20 to
    ''' 27 hold the tens words Twenty to Ninety. It stays Nothing until NumberAsText first runs.
    ''' </summary>
    Private NumberText() As String

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Dim Hnd As Long
        Dim CasOvr As Short
        Dim MtxDat As New GenTypeDef.DsMtextX
        Dim TxtDat As New GenTypeDef.DsTextX
        Dim ObjTyp As String

        ' Case codes 1 to 4 follow the four radio buttons. If none is checked, CasOvr stays 0 and
        ' is passed to ToCase as is.
        If CasUpp.Checked Then
            CasOvr = 1
        ElseIf CasLow.Checked Then
            CasOvr = 2
        ElseIf CasSen.Checked Then
            CasOvr = 3
        ElseIf CasTit.Checked Then
            CasOvr = 4
        End If
        ' The bar is sized to the handle count and bumped once per handle, whether or not the
        ' object is changed, so it always ends full.
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", HndCol.Count)
        For Each Hnd In HndCol
            ' Only objects reported as MText or DBText are read; any other type is passed over but
            ' still counted in the progress.
            ObjTyp = GenOther.ObjTypeX(Hnd)
            Select Case ObjTyp
                Case "MText"
                    ' MText goes through the GenOther reader and writer, while DBText goes through
                    ' TextGetX and TextUpdateX below.
                    If GenOther.MtextGetX(Hnd, MtxDat) Then
                        ' Only text that passes IsNumeric is touched. Text that passes it but
                        ' fails the stricter checks in NumberAsText is left unchanged.
                        If IsNumeric(MtxDat.Text) AndAlso Not NumberAsText(MtxDat.Text).StartsWith("Error - ") Then
                            ' NumberAsText is called with no option, so the result is plain words,
                            ' with a Point clause for any decimals.
                            MtxDat.Text = NumberAsText(MtxDat.Text)
                            MtxDat.Text = SupExtStrings.ToCase(MtxDat.Text, CasOvr)
                            GenOther.MtextUpdateX(Hnd, MtxDat, True)
                        End If
                    End If
                Case "DBText"
                    If TextGetX(Hnd, TxtDat) Then
                        If IsNumeric(TxtDat.Text) AndAlso Not NumberAsText(TxtDat.Text).StartsWith("Error - ") Then
                            TxtDat.Text = NumberAsText(TxtDat.Text)
                            TxtDat.Text = SupExtStrings.ToCase(TxtDat.Text, CasOvr)
                            ' True sets StrOnl, so TextUpdateX writes only TextString and leaves
                            ' position, height, layer and colour as they are.
                            TextUpdateX(Hnd, TxtDat, True)
                        End If
                    End If
            End Select
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
        Next
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
        Me.Close()
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "annonumwrd.htm")
    End Sub

    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click
        Dim Typ(0 To 0) As Short
        Dim Val(0 To 0) As String

        ' The form is hidden so the user can pick in the drawing, and it is shown again after the
        ' prompt returns.
        Me.Hide()
        ' One filter pair: group code 0 (entity type) with the comma-separated types MTEXT and
        ' TEXT, so only those objects can be picked.
        Typ(0) = 0
        Val(0) = "MTEXT,TEXT"
        HndCol = AcdApp.PmtGetSelection("DS> Select Annotation ...", Typ, Val)
        ' Accept is enabled only when something was picked; three objects, for example, give (3)
        ' Objects Selected.
        If HndCol.Count > 0 Then
            ObjRes.Text = "(" + Format(HndCol.Count, "") + ") Objects Selected"
            Accept.Enabled = True
        Else
            ObjRes.Text = ""
            Accept.Enabled = False
        End If
        Me.Show()
    End Sub

    Private Sub AnnNumWords_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ObjRes.Text = ""

    End Sub
    ''' <summary>
    ''' Returns the words for NumberIn, or a string starting with Error - when the text is not plain
    ''' digits with an optional sign, period and properly spaced commas. The option is compared
    ''' case-insensitively: and inserts and before the last tens and units, check writes the cents
    ''' as nn/100, and dollar rounds the same way but spells Dollars and Cents.
    ''' </summary>
    Private Function NumberAsText(ByVal NumberIn As String, Optional ByVal AND_or_CHECK_or_DOLLAR As String = "") As String
        ' AND_or_CHECK_or_DOLLAR = and / check/ dollar
        Dim ErrCode As Integer
        Dim PlusMinusPrefix As String = "", Trillions As Long
        Dim Hundreds As Long, Ctr As Integer
        Dim Ones As Long
        Dim Number As String, WhleNmb As String = ""
        Dim FrcNmb As String = "", DecNmb As Decimal
        Dim UseAnd As Boolean, DoDollar As Boolean, DoCheck As Boolean
        Dim LowerCase_AND_or_CHECK_or_DOLLAR As String
        Dim WrkCopy As String = ""
        Dim NumWords As String = ""

        LowerCase_AND_or_CHECK_or_DOLLAR = LCase(AND_or_CHECK_or_DOLLAR)
        UseAnd = LowerCase_AND_or_CHECK_or_DOLLAR = "and"
        DoDollar = LowerCase_AND_or_CHECK_or_DOLLAR = "dollar"
        DoCheck = LowerCase_AND_or_CHECK_or_DOLLAR = "check" Or LowerCase_AND_or_CHECK_or_DOLLAR = "dollar"
        ' The word table is built once per form instance, on the first conversion.
        If NumberText Is Nothing Then Call BuildArray()
        NumberIn = Trim(NumberIn)
        If Not IsNumeric(NumberIn) Then Return "Error - Number improperly formed"
        ' Separates string on either side of period.
        ErrCode = InStr(NumberIn, ".")
        If ErrCode > 0 Then
            FrcNmb = Mid(NumberIn, ErrCode + 1)
            WhleNmb = Strings.Left(NumberIn, ErrCode - 1)
        Else
            ' With no period, ErrCode is set one past the end, so the comma scan below can treat
            ' it as the decimal position in both cases.
            ErrCode = Len(NumberIn) + 1
            WhleNmb = NumberIn
        End If
        ' InStr returns a position, so any nonzero result makes the test true. Commas are allowed
        ' only in the whole part and never next to each other or to the period.
        If InStr(NumberIn, ",,") Or InStr(NumberIn, ",.") Or InStr(NumberIn, ".,") Or InStr(FrcNmb, ",") Then
            Return "Error - Improper use of commas"
        End If
        ' If comma found makes sure they are every three digits the rest is stored in whlnmbr
        If InStr(NumberIn, ",") Then
            Ones = 0
            WhleNmb = ""
            ' Scans right to left from the character before the period. At each comma, ErrCode -
            ' Ctr - Ones is the number of digits to its right, which must be a multiple of 3. For
            ' 1,234,567 (ErrCode 10) this gives 3 at position 6 and 6 at position 2, while 12,34
            ' gives 2 and fails. Non-comma characters are rebuilt into WhleNmb.
            For Ctr = ErrCode - 1 To 1 Step -1
                If Mid(NumberIn, Ctr, 1) Like "[,]" Then
                    Ones = Ones + 1
                    If ((ErrCode - Ctr - Ones) Mod 3) Then
                        Return "Error - Improper use of commas"
                    End If
                Else
                    WhleNmb = Mid(NumberIn, Ctr, 1) & WhleNmb
                End If
            Next Ctr
        End If
        ' Extracts the sign from the Number
        If Strings.Left(WhleNmb, 1) Like "[+-]" Then
            PlusMinusPrefix = IIf(Strings.Left(WhleNmb, 1) = "-", "Minus ", "Plus ")
            WhleNmb = Mid(WhleNmb, 2)
        End If
        ' Rounds the last integer in a check writing
        If DoCheck Then
            ' The fraction is rounded to two places. FrcNmb 996 gives 0.996, formatted as 1.00, so
            ' FrcNmb becomes 00 and the carry below adds one to the whole part. An empty fraction
            ' gives 00.
            DecNmb = Val("." & FrcNmb)
            FrcNmb = Mid(Format(DecNmb, "0.00"), 3, 2)
            If DecNmb >= 0.995 Then
                ' A carry through all nines widens the number, so 99 becomes 100. Otherwise
                ' trailing nines turn to 0 and the first lower digit goes up by one, so 199
                ' becomes 200.
                If WhleNmb = StrDup(Len(WhleNmb), "9") Then
                    WhleNmb = "1" & StrDup(Len(WhleNmb), "0")
                Else
                    For Ctr = Len(WhleNmb) To 1 Step -1
                        If Mid(WhleNmb, Ctr, 1) = "9" Then
                            Mid$(WhleNmb, Ctr, 1) = "0"
                        Else
                            Mid$(WhleNmb, Ctr, 1) = Val(Mid(WhleNmb, Ctr, 1)) + 1
                            Exit For
                        End If
                    Next Ctr
                End If
            End If
        End If
        ' Splits whlnbmr upto the decimal into a seperate number that is passed 
        ' to the other stub to process and put the word TRILLION.
        If Len(WhleNmb) > 9 Then
            WrkCopy = Strings.Left(WhleNmb, Len(WhleNmb) - 9)
            WhleNmb = Strings.Right(WhleNmb, 9)
        End If
        If Len(WrkCopy) > 9 Then Return "Error - Number too large"
        ' Every part must now be digits only. This rejects text that IsNumeric accepts, such as
        ' 1E3, and the Error - test in Accept_Click filters out that result.
        If Not WhleNmb Like StrDup(Len(WhleNmb), "#") Or (Not WrkCopy Like StrDup(Len(WrkCopy), "#") And Len(WrkCopy) > 0) Or Not FrcNmb Like StrDup(Len(FrcNmb), "#") Then
            Return "Error - Number improperly formed"
        End If
        ' Starts with the highest group and works down being sure to properly space the words
        ' and do special cases that are irregular.
        Trillions = 0
        If SupExtStrings.IsValid(WrkCopy) Then
            Trillions = WrkCopy
        End If
        ' WrkCopy counts billions, so its millions are quadrillions and its thousands are
        ' trillions. 12345 gives Twelve Trillion Three Hundred Forty Five Billion.
        If Trillions > 999999 Then
            Hundreds = Trillions \ 1000000
            NumWords = HundredsTensUnits(Hundreds) & "Quadrillion "
            Trillions = Trillions - Hundreds * 1000000
        End If
        If Trillions > 999 Then
            Hundreds = Trillions \ 1000
            NumWords = NumWords & HundredsTensUnits(Hundreds) & "Trillion "
            Trillions = Trillions - Hundreds * 1000
        End If
        If Trillions > 0 Then
            NumWords = NumWords & HundredsTensUnits(Trillions) & "Billion "
        End If
        ' Makes sure words reads right if only a value as low as 999.
        Ones = Val(WhleNmb)
        ' Zero is written only when no higher group came before.
        If Ones = 0 And WrkCopy = "" Then NumWords = "Zero "
        If Ones > 999999 Then
            Hundreds = Ones \ 1000000
            NumWords = NumWords & HundredsTensUnits(Hundreds) & "Million "
            Ones = Ones - Hundreds * 1000000
        End If
        If Ones > 999 Then
            Hundreds = Ones \ 1000
            NumWords = NumWords & HundredsTensUnits(Hundreds) & "Thousand "
            Ones = Ones - Hundreds * 1000
        End If
        If Ones > 0 Then
            ' WhleNmb is compared as a number. With no higher groups and a value up to 99, no and
            ' is used, so 5 stays Five. With and, 105 gives One Hundred and Five and 1005 gives
            ' One Thousand and Five.
            If WhleNmb <= 99 And WrkCopy = "" Then UseAnd = False
            NumWords = NumWords & HundredsTensUnits(Ones, UseAnd)
        End If
        ' Does the fractional part.
        If DoDollar Then
            ' FrcNmb already holds two digits from the rounding above. 00 yields an empty string,
            ' so no cents clause is added. 1.01 gives One Dollar and One Cent, since the singular
            ' is used only when the words are exactly One.
            Number = HundredsTensUnits(FrcNmb)
            NumWords = NumWords & IIf(NumWords = "One ", "Dollar", "Dollars")
            If Len(Number) > 0 Then
                NumWords = NumWords & " and " & Number & IIf(Number = "One ", "Cent", "Cents")
            End If
        Else
            If DoCheck Then
                NumWords = NumWords & "and " & Strings.Left(FrcNmb & "00", 2) & "/100"
            Else
                If Len(FrcNmb) > 0 Then
                    NumWords = NumWords & "Point"
                    ' Each decimal digit is read out singly through the word table, so 3.14
                    ' becomes Three Point One Four.
                    For Ctr = 1 To Len(FrcNmb)
                        NumWords = NumWords & " " & NumberText(Mid$(FrcNmb, Ctr, 1))
                    Next Ctr
                End If
            End If
        End If

        ' Words from HundredsTensUnits keep a trailing space, so a result without a fraction ends
        ' with a space.
        Return PlusMinusPrefix & NumWords
    End Function

    ''' <summary>
    ''' The tens words sit at 20 to 27 so that HundredsTensUnits can reach them with the tens digit
    ''' plus 18.
    ''' </summary>
    Private Sub BuildArray()
        ReDim NumberText(0 To 27)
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
    ''' Spells 0 to 999, with a space after each word; 0 gives an empty string. Values 1 to 20 come
    ''' straight from the table, and larger tens use the tens digit plus 18, so 45 gives index 22,
    ''' Forty, then Five.
    ''' </summary>
    Private Function HundredsTensUnits(ByVal TestValue As Integer, _
            Optional ByVal UseAnd As Boolean = False) As String
        Dim Digit As Integer

        HundredsTensUnits = ""
        If TestValue > 99 Then '3rd digit
            Digit = TestValue \ 100
            HundredsTensUnits = NumberText(Digit) & " Hundred "
            TestValue = TestValue - Digit * 100
        End If
        ' The "and" is added whether or not a hundreds word came before it, but only when tens or
        ' units follow; the caller decides when it applies.
        If UseAnd And TestValue > 0 Then
            HundredsTensUnits = HundredsTensUnits & "and "
        End If
        If TestValue > 20 Then '2nd digit
            Digit = TestValue \ 10
            HundredsTensUnits = HundredsTensUnits & NumberText(Digit + 18) & " "
            TestValue = TestValue - Digit * 10
        End If
        If TestValue > 0 Then
            HundredsTensUnits = HundredsTensUnits & NumberText(TestValue) & " "
        End If
    End Function
    ''' <summary>
    ''' Reads a single-line text entity by handle from the active document into WrkDat and returns
    ''' True. The transaction is never committed, since nothing is written.
    ''' </summary>
    Public Function TextGetX(ByVal ObjHnd As Long, ByRef WrkDat As GenTypeDef.DsTextX) As Boolean
        Dim BdbLyr As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim BdbEnt As Entity, BdbObj As ObjectId
        Dim ThnTxt As DBText

        Using TrMgr As Transaction = BdbLyr.TransactionManager.StartTransaction
            ' False means no new id is created for a handle that is not found.
            BdbObj = BdbLyr.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
            BdbEnt = TrMgr.GetObject(BdbObj, OpenMode.ForRead)
            ThnTxt = BdbEnt
            With WrkDat
                .InsPnt = GenTypeDef.XYZ2PNT(ThnTxt.Position.X, ThnTxt.Position.Y, ThnTxt.Position.Z)
                .AliPnt = GenTypeDef.XYZ2PNT(ThnTxt.AlignmentPoint.X, ThnTxt.AlignmentPoint.Y, ThnTxt.AlignmentPoint.Z)
                ' alignment only matters if attachment point is set
                ' 1 = TopLeft, 2 = TopCenter, 3 = TopRight
                ' 4 = MidLeft, 5 = MidCenter, 6 = MidRight
                ' 7 = BotLeft, 8 = BotCenter, 9 = BotRight
                .Attach = 0
                ' Vertical Top maps to 1-3, Middle to 4-6, and every other vertical mode,
                ' including the baseline, to 7-9. Horizontal modes other than Left, Center and
                ' Right leave Attach at 0, which TextUpdateX reads as no alignment point.
                Select Case ThnTxt.VerticalMode
                    Case TextVerticalMode.TextTop
                        Select Case ThnTxt.HorizontalMode
                            Case TextHorizontalMode.TextLeft
                                .Attach = 1
                            Case TextHorizontalMode.TextCenter
                                .Attach = 2
                            Case TextHorizontalMode.TextRight
                                .Attach = 3
                        End Select
                    Case TextVerticalMode.TextVerticalMid
                        Select Case ThnTxt.HorizontalMode
                            Case TextHorizontalMode.TextLeft
                                .Attach = 4
                            Case TextHorizontalMode.TextCenter
                                .Attach = 5
                            Case TextHorizontalMode.TextRight
                                .Attach = 6
                        End Select
                    Case Else
                        Select Case ThnTxt.HorizontalMode
                            Case TextHorizontalMode.TextLeft
                                .Attach = 7
                            Case TextHorizontalMode.TextCenter
                                .Attach = 8
                            Case TextHorizontalMode.TextRight
                                .Attach = 9
                        End Select
                End Select
                .Text = ThnTxt.TextString
                .Layer = ThnTxt.Layer
                .Color = GenOther.Color2Value(ThnTxt.Color)
                .Height = ThnTxt.Height
                ' Width and Style are not read from the entity and always come back as 0 and
                ' empty.
                .Width = 0
                .Rotation = ThnTxt.Rotation
                .Style = ""
                .Handle = ObjHnd
            End With
            TextGetX = True
        End Using
    End Function
    ''' <summary>
    ''' Writes WrkDat back to the entity at ObjHnd. With StrOnl only the text changes. Otherwise
    ''' position, height, layer and colour are set as well, and the alignment point only when Attach
    ''' is above 0.
    ''' </summary>
    Public Sub TextUpdateX(ByVal ObjHnd As Long, ByVal WrkDat As GenTypeDef.DsTextX, _
            Optional ByVal StrOnl As Boolean = False)
        Dim BdbLyr As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim BdbObj As ObjectId
        Dim ThnTxt As DBText

        Using TrMgr As Transaction = BdbLyr.TransactionManager.StartTransaction
            ' get the drawing object behind the handle values
            BdbObj = BdbLyr.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
            ThnTxt = TrMgr.GetObject(BdbObj, OpenMode.ForWrite)
            ThnTxt.TextString = WrkDat.Text
            If Not StrOnl Then
                ThnTxt.Position = New Teigha.Geometry.Point3d(WrkDat.InsPnt.X, WrkDat.InsPnt.Y, WrkDat.InsPnt.Z)
                If WrkDat.Attach > 0 Then
                    ThnTxt.AlignmentPoint = New Teigha.Geometry.Point3d(WrkDat.AliPnt.X, WrkDat.AliPnt.Y, WrkDat.AliPnt.Z)
                End If
                ' A height of 0 or less is replaced by 1.
                ThnTxt.Height = IIf(WrkDat.Height > 0, WrkDat.Height, 1)
                ThnTxt.Layer = GenOther.LayerCheckAddX(WrkDat.Layer)
                ThnTxt.Color = GenOther.Value2Color(WrkDat.Color)
            End If
            ' Nothing is saved unless Commit runs; an exception before it leaves the entity
            ' unchanged.
            TrMgr.Commit()
        End Using
    End Sub

End Class
