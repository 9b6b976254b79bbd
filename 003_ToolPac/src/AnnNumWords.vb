''' <summary>
''' Converts the numeric text of selected MText and DBText entities into English words, with an
''' optional case change. ObjSel_Click hides the form and fills HndCol with handles picked in the
''' drawing. Accept_Click then reads each entity, runs its text through NumberAsText and
''' SupExtStrings.ToCase, and writes back only the text string. NumberAsText splits the number into
''' groups of three digits, which HundredsTensUnits spells out from the NumberText word table;
''' BuildArray fills that table the first time it is needed. TextGetX and TextUpdateX read and write
''' DBText through AutoCAD transactions, while MText goes through GenOther.
''' </summary>
Public Class AnnNumWords

    ''' <summary>
    ''' Entity handles from the last selection; it starts empty, so Accept processes nothing until
    ''' ObjSel has run.
    ''' </summary>
    Dim HndCol As New List(Of Long)
    ''' <summary>
    ''' Word table: indexes 0-19 hold the words for those numbers and 20-27 hold Twenty to Ninety.
    ''' It stays Nothing until the first NumberAsText call.
    ''' </summary>
    Dim NumberText() As String

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim TxtWrk As GenTypeDef.DsTextX
        Dim MTxtWrk As GenTypeDef.DsMtextX
        ' Case mode passed to ToCase: 0 means no radio button is checked, and 1-4 are upper,
        ' lower, sentence and title.
        Dim CasOvr As Short
        CasOvr = 0
        If CasUpp.Checked Then
            CasOvr = 1
        ElseIf CasLow.Checked Then
            CasOvr = 2
        ElseIf CasSen.Checked Then
            CasOvr = 3
        ElseIf CasTit.Checked Then
            CasOvr = 4
        End If
        TxtWrk = New GenTypeDef.DsTextX
        MTxtWrk = New GenTypeDef.DsMtextX
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", HndCol.Count)
        For Each ObjHnd As Long In HndCol
            Select Case GenOther.ObjTypeX(ObjHnd)
                Case "MText"
                    If GenOther.MtextGetX(ObjHnd, MTxtWrk) Then
                        ' NumberAsText reports failure by returning text that starts with "Error -
                        ' ", so that prefix is tested before the text is overwritten. The
                        ' conversion runs twice, once here and once for the assignment.
                        If IsNumeric(MTxtWrk.Text) AndAlso Not NumberAsText(MTxtWrk.Text, "").StartsWith("Error - ") Then
                            MTxtWrk.Text = NumberAsText(MTxtWrk.Text, "")
                            MTxtWrk.Text = SupExtStrings.ToCase(MTxtWrk.Text, CasOvr)
                            ' True limits the update to the text string, so position, layer and
                            ' colour are left alone.
                            GenOther.MtextUpdateX(ObjHnd, MTxtWrk, True)
                        End If
                    End If

                Case "DBText"
                    If TextGetX(ObjHnd, TxtWrk) Then
                        If IsNumeric(TxtWrk.Text) AndAlso Not NumberAsText(TxtWrk.Text, "").StartsWith("Error - ") Then
                            TxtWrk.Text = NumberAsText(TxtWrk.Text, "")
                            TxtWrk.Text = SupExtStrings.ToCase(TxtWrk.Text, CasOvr)
                            TextUpdateX(ObjHnd, TxtWrk, True)
                        End If
                    End If
            End Select
            ' Bumped for every handle, skipped or not, so the progress count matches HndCol.Count.
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
        Next
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
        Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "annonumwrd.htm")
    End Sub

    Private Sub ObjSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjSel.Click
        ' The form is hidden so the user can pick objects in the drawing, and shown again
        ' afterwards.
        Me.Hide()
        Dim FtrArr(0) As Short
        Dim ValArr(0) As String
        FtrArr(0) = 0
        ' A single filter pair (code 0, value "MTEXT,TEXT") that limits the selection to the two
        ' entity kinds handled in Accept_Click.
        ValArr(0) = "MTEXT,TEXT"
        HndCol = AcdApp.PmtGetSelection("DS> Select Annotation ...", FtrArr, ValArr)
        ' An empty selection leaves the label and the Accept button as they were, though HndCol
        ' has been replaced.
        If HndCol.Count > 0 Then
            ObjRes.Text = "(" & Format(HndCol.Count) & ") Objects Selected"
            Accept.Enabled = True
        End If
        Me.Show()
    End Sub

    Private Sub AnnNumWords_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ObjRes.Text = ""
    End Sub

    ''' <summary>
    ''' Returns the words, or an "Error - ..." message. The flag argument is "and", "check" or
    ''' "dollar" in any case; any other value gives plain words with "Point" and one word per
    ''' decimal digit, e.g. "3.14" gives "Three Point One Four".
    ''' </summary>
    Private Function NumberAsText(ByVal NumberIn As Object, Optional ByVal AND_or_CHECK_or_DOLLAR As String = "") As String
        'Converts numbers to English without need to make a selection

        Dim NumberOnl As String
        Dim NumLenOnl As Long
        Dim CenDif As String
        Dim LenVal As Long
        Dim CenVal As Decimal
        Dim NumberWrk As String
        Dim J As Integer
        Dim IntWrk As Integer
        Dim TextWrk As String

        Dim FrsPart As String
        Dim TxtWrk1 As String
        Dim ValWrk As Long
        Dim SndPart As String

        FrsPart = ""
        NumberOnl = ""
        CenDif = ""
        SndPart = ""
        TxtWrk1 = LCase(AND_or_CHECK_or_DOLLAR)
        Dim IncAnd As Boolean = (TxtWrk1 = "and")
        Dim CheckFmt As Boolean
        Dim DollarFmt As Boolean = (TxtWrk1 = "dollar")
        ' "dollar" also turns on CheckFmt, so dollar amounts get the same cents rounding as check
        ' amounts.
        CheckFmt = ((TxtWrk1 = "check") Or (TxtWrk1 = "dollar"))

        If NumberText Is Nothing Then
            BuildArray()
        End If
        NumberIn = Trim(CStr(NumberIn))
        If Not IsNumeric(NumberIn) Then
            NumberAsText = "Error - Number improperly formed"
            GoTo NmWExit
        End If
        ' Splits at the first "." into the whole part (NumberWrk) and the fraction digits
        ' (CenDif).
        IntWrk = InStr(NumberIn, ".")
        If IntWrk > 0 Then
            CenDif = Mid(NumberIn, IntWrk + 1)
            NumberWrk = Strings.Left(NumberIn, IntWrk - 1)
        Else
            ' With no point, IntWrk is set one past the end so the comma scan below starts at the
            ' last character.
            IntWrk = Len(NumberIn) + 1
            NumberWrk = NumberIn
        End If
        ' InStr returns a position, and any non-zero result counts as True here.
        If InStr(NumberIn, ",,") Or InStr(NumberIn, ",.") Or InStr(NumberIn, ".,") Or InStr(CenDif, ",") Then
            NumberAsText = "Error - Improper use of commas"
            GoTo NmWExit
        End If
        If InStr(NumberIn, ",") Then
            NumLenOnl = 0
            NumberWrk = ""
            ' Rebuilds the whole part right to left without commas. At each comma, IntWrk - J -
            ' NumLenOnl is the number of digits to its right, which must be a multiple of 3. For
            ' "1,234.5", IntWrk = 6 and the comma is at J = 2: 6 - 2 - 1 = 3 passes. For "1,23"
            ' the result is 2, which is an error.
            For J = IntWrk - 1 To 1 Step -1
                If Not Mid(NumberIn, J, 1) Like "[,]" Then
                    NumberWrk = Mid(NumberIn, J, 1) & NumberWrk
                Else
                    NumLenOnl = NumLenOnl + 1
                    If (IntWrk - J - NumLenOnl) Mod 3 Then
                        NumberAsText = "Error - Improper use of commas"
                        GoTo NmWExit
                    End If
                End If
            Next J
        End If
        ' A leading sign is taken off and spoken as "Minus " or "Plus " in front of the words.
        If Strings.Left(NumberWrk, 1) Like "[+-]" Then
            FrsPart = IIf(Strings.Left(NumberWrk, 1) = "-", "Minus ", "Plus ")
            NumberWrk = Mid(NumberWrk, 2)
        End If
        If CheckFmt Then
            'Format decimal
            CenVal = Val("." & CenDif)
            CenDif = Mid(Format(CenVal, "0.00"), 3, 2)
            ' When rounding reaches a whole unit, one is carried into the whole part. All nines
            ' grow a digit ("99" becomes "100", and an empty whole part becomes "1"). Otherwise
            ' trailing 9s become 0 and the next digit goes up by one ("129" becomes "130").
            If CenVal >= 0.995 Then
                If NumberWrk = StrDup(Len(NumberWrk), "9") Then
                    NumberWrk = "1" & StrDup(Len(NumberWrk), "0")
                Else
                    For J = Len(NumberWrk) To 1 Step -1
                        If Mid(NumberWrk, J, 1) = "9" Then
                            Mid$(NumberWrk, J, 1) = "0"
                        Else
                            Mid$(NumberWrk, J, 1) = CStr(Val(Mid(NumberWrk, J, 1)) + 1)
                            Exit For
                        End If
                    Next J
                End If
            End If
        End If
        ' Anything above the last nine digits goes to NumberOnl, which counts billions. Together
        ' with the check below, this allows at most 18 digits.
        If Len(NumberWrk) > 9 Then
            NumberOnl = Strings.Left(NumberWrk, Len(NumberWrk) - 9)
            NumberWrk = Strings.Right(NumberWrk, 9)
        End If
        If Len(NumberOnl) > 9 Then
            NumberAsText = "Error - Number too large"
            GoTo NmWExit
        End If
        ' And binds tighter than Or, so the digits-only test on NumberOnl applies only when it is
        ' not empty. An empty NumberWrk matches the empty pattern.
        If NumberWrk Like StrDup(Len(NumberWrk), "#") = False Or NumberOnl Like StrDup(Len(NumberOnl), "#") = False And Len(NumberOnl) > 0 Then
            NumberAsText = "Error - Number improperly formed"
            GoTo NmWExit
        End If
        ValWrk = 0
        If SupExtStrings.IsValid(NumberOnl) Then
            ValWrk = NumberOnl
        End If
        ' NumberOnl counts billions, so its millions group is quadrillions and its thousands group
        ' is trillions. For "1234567890123", NumberOnl is "1234", giving "One Trillion Two Hundred
        ' Thirty Four Billion ".
        If ValWrk > 999999 Then
            LenVal = ValWrk \ 1000000
            SndPart = HundredsTensUnits(LenVal) & "Quadrillion "
            ValWrk = ValWrk - LenVal * 1000000
        End If
        If ValWrk > 999 Then
            LenVal = ValWrk \ 1000
            SndPart = SndPart & HundredsTensUnits(LenVal) & "Trillion "
            ValWrk = ValWrk - LenVal * 1000
        End If
        If ValWrk > 0 Then
            SndPart = SndPart & HundredsTensUnits(ValWrk) & "Billion "
        End If
        ' The "0" prefix keeps CLng working when the whole part is empty, as in ".5".
        ValWrk = CLng("0" & NumberWrk)
        ' "Zero " is written only when the whole number is zero, e.g. ".5" gives "Zero Point
        ' Five".
        If ValWrk = 0 And NumberOnl = "" Then SndPart = "Zero "
        If ValWrk > 999999 Then
            LenVal = ValWrk \ 1000000
            SndPart = SndPart & HundredsTensUnits(LenVal) & "Million "
            ValWrk = ValWrk - LenVal * 1000000
        End If
        If ValWrk > 999 Then
            LenVal = ValWrk \ 1000
            SndPart = SndPart & HundredsTensUnits(LenVal) & "Thousand "
            ValWrk = ValWrk - LenVal * 1000
        End If
        If ValWrk > 0 Then
            ' Stops "and" from being put in front of a small number that stands alone, e.g. "Five"
            ' rather than "and Five".
            If CDbl(NumberWrk) < 99 And NumberOnl = "" Then IncAnd = False
            SndPart = SndPart & HundredsTensUnits(ValWrk, IncAnd)
        End If
        'Separate decimal-fractional part of number
        If DollarFmt Then
            ' The cents are spelled out, and "Dollar"/"Cent" stay singular only when the amount is
            ' exactly one.
            TextWrk = HundredsTensUnits(CInt(CenDif))
            SndPart = SndPart & IIf(SndPart = "One ", "Dollar", "Dollars")
            If Len(TextWrk) > 0 Then
                SndPart = SndPart & " and " & TextWrk
                SndPart = SndPart & IIf(TextWrk = "One ", "Cent", "Cents")
            End If
        ElseIf CheckFmt Then
            ' Check style writes the cents as a fraction, e.g. "and 05/100".
            SndPart = SndPart & "and " & Strings.Left(CenDif & "00", 2)
            SndPart = SndPart & "/100"
        ElseIf Len(CenDif) > 0 Then
            SndPart = SndPart & "Point"
            For J = 1 To Len(CenDif)
                SndPart = SndPart & " " & NumberText(CInt(Mid(CenDif, J, 1)))
            Next J
        End If
        NumberAsText = FrsPart & SndPart
' Every error path jumps here, with the error message already set as the function's return value.
NmWExit:
        Return NumberAsText
    End Function

    ''' <summary>
    ''' The tens words sit at index (tens digit + 18), so 2 maps to Twenty and 9 maps to Ninety.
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
    ''' Spells out a value from 0 to 999 and puts a space after every word. Zero gives an empty
    ''' string, which the dollar branch uses to leave out cents. UseAnd adds "and " after any
    ''' hundreds part.
    ''' </summary>
    Private Function HundredsTensUnits(ByVal TestValue As Integer, Optional ByVal UseAnd As Boolean = False) As String
        'Write 3 pieces of number as text
        Dim IntWrk As Integer
        HundredsTensUnits = ""
        If TestValue > 99 Then
            IntWrk = TestValue \ 100
            HundredsTensUnits = NumberText(IntWrk) & " Hundred "
            TestValue = TestValue - (IntWrk * 100)
        End If
        If UseAnd Then HundredsTensUnits = HundredsTensUnits & "and "
        ' The test is > 20 rather than >= 20 so that 20 itself comes straight from index 20. A
        ' value of 30 gives "Thirty " with no units word.
        If TestValue > 20 Then
            IntWrk = TestValue \ 10
            HundredsTensUnits = HundredsTensUnits & NumberText(IntWrk + 18) & " "
            TestValue = TestValue - (IntWrk * 10)
        End If
        If TestValue > 0 Then
            HundredsTensUnits = HundredsTensUnits & NumberText(TestValue) & " "
        End If
    End Function


    ''' <summary>
    ''' Opens the DBText read-only by handle and copies its geometry and properties into WrkDat. It
    ''' returns True on every path that does not throw.
    ''' </summary>
    Public Function TextGetX(ByVal ObjHnd As Long, ByRef WrkDat As GenTypeDef.DsTextX) As Boolean
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using transaction As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
            Dim obj As Autodesk.AutoCAD.DatabaseServices.Entity = transaction.GetObject(db.GetObjectId(False, New Autodesk.AutoCAD.DatabaseServices.Handle(ObjHnd), 0), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            Dim txt As Autodesk.AutoCAD.DatabaseServices.DBText = obj
            WrkDat.InsPnt = GenTypeDef.XYZ2PNT(txt.Position.X, txt.Position.Y, txt.Position.Z)
            WrkDat.AliPnt = GenTypeDef.XYZ2PNT(txt.AlignmentPoint.X, txt.AlignmentPoint.Y, txt.AlignmentPoint.Z)
            ' Attach encodes justification as a 3x3 grid. Top is 1-3, middle is 4-6, and any other
            ' vertical mode is 7-9, each row running left, center, right. Horizontal modes other
            ' than these three leave Attach at 0.
            WrkDat.Attach = 0
            Select Case txt.VerticalMode
                Case Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextTop
                    Select Case txt.HorizontalMode
                        Case Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextLeft
                            WrkDat.Attach = 1
                        Case Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
                            WrkDat.Attach = 2
                        Case Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextRight
                            WrkDat.Attach = 3
                    End Select
                Case Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextVerticalMid
                    Select Case txt.HorizontalMode
                        Case Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextLeft
                            WrkDat.Attach = 4
                        Case Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
                            WrkDat.Attach = 5
                        Case Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextRight
                            WrkDat.Attach = 6
                    End Select
                Case Else
                    Select Case txt.HorizontalMode
                        Case Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextLeft
                            WrkDat.Attach = 7
                        Case Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
                            WrkDat.Attach = 8
                        Case Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextRight
                            WrkDat.Attach = 9
                    End Select
            End Select

            WrkDat.Text = txt.TextString
            WrkDat.Layer = txt.Layer
            WrkDat.Color = GenOther.Color2Value(txt.Color)
            WrkDat.Height = txt.Height
            ' Width and Style are set to fixed values here, not read from the entity.
            WrkDat.Width = 0
            WrkDat.Rotation = txt.Rotation
            WrkDat.Style = ""
            WrkDat.Handle = ObjHnd
            Return True
        End Using

    End Function

    ''' <summary>
    ''' Writes WrkDat back to the DBText. When StrOnl is set, only the text string is changed.
    ''' </summary>
    Public Sub TextUpdateX(ByVal ObjHnd As Long, ByVal WrkDat As GenTypeDef.DsTextX, Optional ByVal StrOnl As Boolean = False)
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using transaction As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
            Dim txt As Autodesk.AutoCAD.DatabaseServices.DBText = transaction.GetObject(db.GetObjectId(False, New Autodesk.AutoCAD.DatabaseServices.Handle(ObjHnd), 0), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            txt.TextString = WrkDat.Text
            If Not StrOnl Then
                txt.Position = New Autodesk.AutoCAD.Geometry.Point3d(WrkDat.InsPnt.X, WrkDat.InsPnt.Y, WrkDat.InsPnt.Z)
                ' The alignment point is written only when TextGetX matched one of the nine grid
                ' justifications.
                If WrkDat.Attach > 0 Then txt.AlignmentPoint = New Autodesk.AutoCAD.Geometry.Point3d(WrkDat.AliPnt.X, WrkDat.AliPnt.Y, WrkDat.AliPnt.Z)
                ' A height of zero or less falls back to 1.
                txt.Height = IIf(WrkDat.Height > 0, WrkDat.Height, 1)
                txt.Layer = GenOther.LayerCheckAddX(WrkDat.Layer)
                txt.Color = GenOther.Value2Color(WrkDat.Color)
            End If
            ' Without Commit, disposing the transaction would discard the changes.
            transaction.Commit()
        End Using

    End Sub

End Class
