Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' The annotation, dimension, field, MText, table and hatch commands, each run through its own
''' code behind the licence gate against a drawing written here, answers on standard input.
Public Class AnnotationTests

    ''' <summary>
    ''' Two texts that many tests share: the DBText holds a decimal number, a unit and a whole
    ''' number, and the MText holds a number and the same word in two cases.
    ''' </summary>
    Private Shared ReadOnly Numbers As String() = {
        "DBText|30||Layer=0|TextString=12.345 m 7|Position=0,0,0|Height=2.5",
        "MText|31||Layer=0|Contents=10 wall Wall|Location=0,10,0|TextHeight=2.5"}

    ''' <summary>
    ''' Opens the object by its hexadecimal handle in its own transaction and returns the MText
    ''' contents; anything else is cast to DBText, so any other entity type makes the cast throw.
    ''' </summary>
    Private Shared Function Text(db As Database, handle As Long) As String
        Using tr = db.TransactionManager.StartTransaction()
            Dim ent = tr.GetObject(db.GetObjectId(False, New Handle(handle), 0), OpenMode.ForRead)
            If TypeOf ent Is MText Then Return DirectCast(ent, MText).Contents
            Return DirectCast(ent, DBText).TextString
        End Using
    End Function

    ''' <summary>
    ''' Reads every entry of model space in the caller's transaction and keeps only those of type T;
    ''' nothing outside model space is returned.
    ''' </summary>
    Private Shared Function Entities(Of T As Entity)(db As Database, tr As Transaction) As List(Of T)
        Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForRead), BlockTableRecord)
        Return ms.Cast(Of ObjectId)().Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of T)().ToList()
    End Function

    ''' Runs body while a timer hands each newly opened form to onForm (once per form).
    Private Shared Sub WithForms(body As Action, onForm As Action(Of Form))
        ' Forms that are already open are seeded into done, so onForm sees only forms opened while
        ' body runs.
        Dim done As New HashSet(Of Form)(System.Windows.Forms.Application.OpenForms.Cast(Of Form)())
        ' The Tick event marks this as the Windows Forms timer, which fires on the UI thread and
        ' needs a running message loop, such as the one that a modal dialog inside body runs;
        ' disposing it at the end of the Using stops it.
        Using t As New Timer() With {.Interval = 300}
            AddHandler t.Tick, Sub()
                                   ' ToList copies the open-forms collection first, because onForm
                                   ' may close a form and change the collection while it is being
                                   ' walked.
                                   For Each f In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
                                       ' HashSet.Add returns False for a form already seen, which
                                       ' limits onForm to one call per form.
                                       If done.Add(f) Then onForm(f)
                                   Next
                               End Sub
            t.Start()
            body()
        End Using
    End Sub

    ''' Runs body, closing each message box it shows; returns their titles and texts.
    Private Shared Function MessagesOf(body As Action) As List(Of String)
        Dim seen As New List(Of String)
        ' Forms that were open before body are skipped, so only new message windows are read and
        ' closed.
        Dim before = System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
        WithForms(body, Sub(f)
                            If before.Contains(f) Then Return
                            ' Reads every private instance string field of the window by
                            ' reflection; these are joined with spaces after the window title to
                            ' form one entry.
                            Dim texts = f.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
                                .Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(f)))
                            seen.Add(f.Text & ": " & String.Join(" ", texts))
                            ' Closing the window ends its modal loop, so body can go on past the
                            ' message.
                            f.Close()
                        End Sub)
        ' The list holds one entry per message window in the order seen, which lets callers assert
        ' that exactly one appeared.
        Return seen
    End Function

    ''' Picks the item starting with `item` in the list picker and accepts it.
    Private Shared Sub PickItem(f As Form, item As String)
        ' ClearSelected drops any default selection before matching; an empty prefix selects every
        ' item, because any string starts with the empty string.
        Dim box = Ctl(Of ListBox)(f, "LstBox")
        box.ClearSelected()
        For i = 0 To box.Items.Count - 1
            If box.Items(i).ToString().StartsWith(item) Then box.SetSelected(i, True)
        Next
        ' Accept is clicked only after the selection is made, so the picker closes with that
        ' choice.
        Ctl(Of Button)(f, "Accept").PerformClick()
    End Sub

    <Fact>
    Public Sub AnnCntOccListsEachWordWithItsCount()
        Using s As New HostSession(Numbers, "31", "List")
            AnnCmdUtils.CountOccurances()
            ' Words are counted regardless of case and listed in capitals, so wall and Wall add up
            ' to WALL 2, while 10 appears once.
            Assert.Matches("WALL\s+2", s.Output)
            Assert.Matches("10\s+1", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub AnnNumDecRoundsOnlyNumbersWithADecimalPoint()
        ' The answers pick text 30 and two decimals, so 12.345 becomes 12.35; the unit and 7,
        ' which have no decimal point, are left as written.
        Using s As New HostSession(Numbers, "30", "2", "Yes")
            AnnCmdUtils.NumericDec()
            Assert.Equal("12.35 m 7", Text(s.Database, &H30))
        End Using
    End Sub

    <Fact>
    Public Sub AnnNumFacMultipliesEachNumber()
        Using s As New HostSession(Numbers, "31", "*", "2.5", "1")
            AnnCmdUtils.NumericFactor()
            ' 10 times 2.5 gives 25, written with one decimal; the words wall and Wall hold no
            ' number and pass through unchanged.
            Assert.Equal("25.0 wall Wall", Text(s.Database, &H31))
        End Using
    End Sub

    <Fact>
    Public Sub AnnPreSufAddsPrefixAndSuffix()
        ' Prefix and suffix wrap the whole string of each selected text, DBText and MText alike.
        Using s As New HostSession(Numbers, "30 31", "A-", "-B")
            AnnCmdUtils.PrefixSuffix()
            Assert.Equal("A-12.345 m 7-B", Text(s.Database, &H30))
            Assert.Equal("A-10 wall Wall-B", Text(s.Database, &H31))
        End Using
    End Sub

    <Fact>
    Public Sub AnnNumCnvTurnsDecimalFeetIntoArchitectural()
        Using s As New HostSession({"DBText|30||Layer=0|TextString=2.5 ft|Position=0,0,0|Height=2.5"}, "30")
            ' The picker is answered by choosing the item whose text begins with 3.
            WithForms(Sub() AnnCmdUtils.NumericConv(), Sub(f) PickItem(f, "3."))
            ' 2.5 feet is 2 feet plus 0.5 × 12 = 6 inches, so the number becomes 2'-6" and the
            ' unit word ft stays after it.
            Assert.Equal("2'-6"" ft", Text(s.Database, &H30))
        End Using
    End Sub

    <Fact>
    Public Sub AnnNumCnvTurnsFeetInchesAndFractionsIntoDecimalFeet()
        Using s As New HostSession({"DBText|30||Layer=0|TextString=5'-6"" wall 3/4|Position=0,0,0|Height=2.5"}, "30")
            WithForms(Sub() AnnCmdUtils.NumericConv(), Sub(f) PickItem(f, "6."))
            ' 5'-6" is 5 + 6/12 = 5.5 feet, and 3/4 read as inches is 0.75/12 = 0.0625 feet; each
            ' is written with four decimals.
            Assert.Equal("5.5000 wall 0.0625", Text(s.Database, &H30))
        End Using
    End Sub

    <Fact>
    Public Sub AnnNumEvaReportsCountSumAndRange()
        Using s As New HostSession(Numbers, "30 31")
            ' The evaluation result arrives in exactly one message window, which MessagesOf reads
            ' and closes.
            Dim report = Assert.Single(MessagesOf(Sub() AnnCmdUtils.NumericEval()))
            ' Three numbers are found across both texts, 12.345, 7 and 10: their sum is 29.345,
            ' the smallest is 7 and the largest is 12.345.
            Assert.Contains("Cnt: 3", report)
            Assert.Contains("Sum: 29.345", report)
            Assert.Contains("Min: 7", report)
            Assert.Contains("Max: 12.345", report)
        End Using
    End Sub

    <Fact>
    Public Sub AnnFndLinDrawsALineFromTheBasePointToEachMatch()
        ' Only the MText contains wall, so a single line runs from the base point 100,50 to its
        ' location 0,10.
        Using s As New HostSession(Numbers, "30 31", "wall", "100,50")
            AnnCmdUtils.FindWithLine()
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ln = Assert.Single(Entities(Of Line)(s.Database, tr))
                Assert.Equal(New Point3d(100, 50, 0), ln.StartPoint)
                Assert.Equal(New Point3d(0, 10, 0), ln.EndPoint)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AnnFndLinDrawsALineToAMatchingMultileader()
        ' For a multileader the line ends at its text location 20,10, not at a leader vertex.
        Using s As New HostSession({"MLeader|32||Layer=0|LineLeader=0|LineCounts=2|LineVertices=7,2,0;10,10,0|LeaderDoglegs=1,0,0|TextContents=wall|TextLocation=20,10,0"}, "32", "wall", "100,50")
            AnnCmdUtils.FindWithLine()
            Using tr = s.Database.TransactionManager.StartTransaction()
                Assert.Equal(New Point3d(20, 10, 0), Assert.Single(Entities(Of Line)(s.Database, tr)).EndPoint)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AnnStyDisMovesAnInlineFontIntoANewTextStyle()
        ' The inline font group names Arial Narrow with bold on; the command strips the font code
        ' from the contents and gives the MText a new style.
        Using s As New HostSession({"MText|31||Layer=0|Contents={\\fArial Narrow\|b1\|i0\|c0\|p34\;hello}|Location=0,10,0|TextHeight=2.5"}, "31")
            AnnCmdUtils.StyleDisEmbed()
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim mt = DirectCast(tr.GetObject(s.Database.GetObjectId(False, New Handle(&H31), 0), OpenMode.ForRead), MText)
                Assert.Equal("{hello}", mt.Contents)
                Dim sty = DirectCast(tr.GetObject(mt.TextStyleId, OpenMode.ForRead), TextStyleTableRecord)
                ' The new style name is the font name with its spaces removed, followed by Bold
                ' from the b1 flag.
                Assert.Equal("ArialNarrowBold", sty.Name)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AnnRedAloSpeaksThePickedText()
        Using s As New HostSession(Numbers, "31")
            AnnCmdUtils.ReadAloud()
            ' Only the output after the first Speech marker is searched; if Speech never appears,
            ' IndexOf returns -1 and Substring throws, which fails the test.
            Assert.Contains("10 wall Wall", s.Output.Substring(s.Output.IndexOf("Speech")))
        End Using
    End Sub

    <Fact>
    Public Sub AnnChgTxtWritesTheEditedLinesBack()
        Using s As New HostSession(Numbers, "31")
            WithForms(Sub() AnnCmdUtils.EditContents(), Sub(f)
                                                            ' Lines typed with CRLF are stored in MText with the
                                                            ' \P paragraph code between them.
                                                            Ctl(Of TextBox)(f, "TxtBox").Text = "first" & vbCrLf & "second"
                                                            Ctl(Of Button)(f, "Accept").PerformClick()
                                                        End Sub)
            Assert.Equal("first\Psecond", Text(s.Database, &H31))
        End Using
    End Sub

    ''' <summary>
    ''' The third GetObject argument also opens erased objects, which the IsErased checks need.
    ''' </summary>
    Private Shared Function Obj(Of T As DBObject)(db As Database, tr As Transaction, handle As Long) As T
        Return DirectCast(tr.GetObject(db.GetObjectId(False, New Handle(handle), 0), OpenMode.ForRead, True), T)
    End Function

    ''' <summary>
    ''' Dimension 40 replaces its measurement with 12, while dimension 41 keeps it through the
    ''' &lt;&gt; placeholder and adds mm; they span 0 to 10 and 10 to 25 along X.
    ''' </summary>
    Private Shared ReadOnly Dims As String() = {
        "RotatedDimension|40||Layer=0|XLine1Point=0,0,0|XLine2Point=10,0,0|DimLinePoint=0,5,0|DimensionText=12",
        "RotatedDimension|41||Layer=0|XLine1Point=10,0,0|XLine2Point=25,0,0|DimLinePoint=10,5,0|DimensionText=<> mm"}

    <Fact>
    Public Sub DimOvrFlgFillsOnlyDimensionsWhoseTextReplacesTheMeasurement()
        Using s As New HostSession(Dims, "40 41")
            DimCmdUtils.FlagOverride()
            ' Only dimension 40 counts as overridden, because text that contains <> still shows
            ' the measured value.
            Assert.Contains("DS> Total of (1) Dimensions Have Overrides", s.Output)
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' The flagged dimension gets text fill mode 2 with a fill colour whose red part is
                ' 255; 41 keeps fill mode 0.
                Assert.Equal(2, Obj(Of Dimension)(s.Database, tr, &H40).Dimtfill)
                Assert.Equal(255, Obj(Of Dimension)(s.Database, tr, &H40).Dimtfillclr.Red)
                Assert.Equal(0, Obj(Of Dimension)(s.Database, tr, &H41).Dimtfill)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DimObjJoiStretchesTheFirstDimensionOverTheSecond()
        Using s As New HostSession(Dims, "40", "41")
            DimCmdUtils.JoinTwoDims()
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' Dimension 40 ran from 0 to 10 and 41 from 10 to 25, so the joined dimension ends
                ' at 25 and the second one is erased.
                Assert.Equal(New Point3d(25, 0, 0), Obj(Of RotatedDimension)(s.Database, tr, &H40).XLine2Point)
                Assert.True(Obj(Of RotatedDimension)(s.Database, tr, &H41).IsErased)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Cell texts are listed row by row; the second row of table 50 starts with a cell that holds
    ''' an inline font group around C.
    ''' </summary>
    Private Shared ReadOnly Tables As String() = {
        "Table|50||Layer=0|Position=0,0,0|NumRows=2|NumColumns=2|RowHeights=1;1|ColumnWidths=5;5|CellTexts=A;B;x {\\fArial\|b1\;C};D",
        "Table|51||Layer=0|Position=0,-10,0|NumRows=1|NumColumns=2|RowHeights=1|ColumnWidths=5;5|CellTexts=E;F"}

    <Fact>
    Public Sub TblModJoiAppendsTheSecondTablesRowsAndErasesIt()
        Using s As New HostSession(Tables, "50", "51")
            TblCmdUtils.JoinTwo()
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim t1 = Obj(Of Table)(s.Database, tr, &H50)
                ' The two rows of table 50 plus the one row of table 51 give three, with E and F
                ' in the new last row.
                Assert.Equal(3, t1.Rows.Count)
                Assert.Equal("E", t1.TextString(2, 0))
                Assert.Equal("F", t1.TextString(2, 1))
                Assert.True(Obj(Of Table)(s.Database, tr, &H51).IsErased)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TblModDecStripsFormatCodesFromEveryCell()
        Using s As New HostSession(Tables, "50")
            TblCmdUtils.StripCodes()
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' Only the format codes go: the braces and the font code around C are removed, x
                ' and the space stay, and a cell with no codes is unchanged.
                Assert.Equal("x C", Obj(Of Table)(s.Database, tr, &H50).TextString(1, 0))
                Assert.Equal("A", Obj(Of Table)(s.Database, tr, &H50).TextString(0, 0))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TblStySclScalesTheTextHeightsAndMarginsOfTheChosenStyle()
        ' The answer 0.5 is the scale factor; the current table style of the drawing is read
        ' before and after the command.
        Using s As New HostSession(Tables, "0.5")
            Dim before As Double, margin As Double
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim st = DirectCast(tr.GetObject(s.Database.Tablestyle, OpenMode.ForRead), TableStyle)
                before = st.TextHeight(RowType.DataRow) : margin = st.HorizontalCellMargin
            End Using
            ' The picker is accepted with every item selected, through the empty prefix.
            WithForms(Sub() TblCmdUtils.StyleScale(), Sub(f) PickItem(f, ""))
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim st = DirectCast(tr.GetObject(s.Database.Tablestyle, OpenMode.ForRead), TableStyle)
                ' Both values are compared to six decimal places, because halving a double need
                ' not compare exactly.
                Assert.Equal(before * 0.5, st.TextHeight(RowType.DataRow), 6)
                Assert.Equal(margin * 0.5, st.HorizontalCellMargin, 6)
            End Using
        End Using
    End Sub

    Private Shared Function Linked(file As String) As String()
        ' The first MText carries XData under DSTP_EXTMTXT that holds the linked file path as a
        ' string; the second has no link and shows what stays untouched.
        Return {"MText|31||Layer=0|Contents=old|Location=0,10,0|TextHeight=2.5|XData=1001:s:DSTP_EXTMTXT;1000:s:" & file,
                "MText|32||Layer=0|Contents=tail|Location=0,20,0|TextHeight=2.5"}
    End Function

    <Fact>
    Public Sub MtxJoiLinAppendsPickedTextsToTheBaseAndErasesThem()
        ' The first answer chooses the joining option; 31 is then the base, 30 is the text to
        ' append, and the empty answer ends picking.
        Using s As New HostSession(Numbers, "1-Return", "31", "30", "")
            MtxCmdUtils.JoinLines()
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' The picked text is appended after a \P paragraph break, and its entity is
                ' erased.
                Assert.Equal("10 wall Wall\P12.345 m 7", Obj(Of MText)(s.Database, tr, &H31).Contents)
                Assert.True(Obj(Of DBText)(s.Database, tr, &H30).IsErased)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub MtxJoiLinAsksAgainWhenTheBaseIsNotAnMText()
        ' Text 30 is a DBText, so it is refused as the base and the prompt repeats; 31 then
        ' becomes the base, nothing is appended, and its text stays.
        Using s As New HostSession(Numbers, "Space", "30", "31", "")
            MtxCmdUtils.JoinLines()
            Assert.Contains("DS> Object must be Mtext.", s.Output)
            Assert.Equal("10 wall Wall", Text(s.Database, &H31))
        End Using
    End Sub

    <Fact>
    Public Sub MtxModCmdScalesMTextAboutItsLocation()
        ' Scaling by 2 about the MText's own location doubles the height from 2.5 to 5 and leaves
        ' the location at 0,10.
        Using s As New HostSession(Numbers, "31", "Scale", "2")
            MtxCmdUtils.Modify()
            Using tr = s.Database.TransactionManager.StartTransaction()
                Assert.Equal(5.0, Obj(Of MText)(s.Database, tr, &H31).TextHeight, 6)
                Assert.Equal(New Point3d(0, 10, 0), Obj(Of MText)(s.Database, tr, &H31).Location)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub MtxExtUpdReadsTheLinkedFileIntoTheMText()
        Using s As New HostSession({"Line|40||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"})
            ' The outer session only supplies a folder for the linked file; the command runs
            ' against the inner session.
            Dim file = Path.Combine(s.Folder, "note.txt")
            IO.File.WriteAllText(file, "from the file")
            ' Both MTexts are selected, but only the linked one is rewritten, and tail stays.
            Using s2 As New HostSession(Linked(file), "31 32")
                MtxCmdUtils.ExtUpdSel()
                Using tr = s2.Database.TransactionManager.StartTransaction()
                    Assert.Equal("from the file", Obj(Of MText)(s2.Database, tr, &H31).Contents)
                    Assert.Equal("tail", Obj(Of MText)(s2.Database, tr, &H32).Contents)
                End Using
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub MtxExtRepRewritesTheLinkedFileName()
        Using s As New HostSession(Linked("/docs/old.txt"), "31", "old", "new")
            MtxCmdUtils.ExtReplace()
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' XData item 0 is the application name and item 1 is the path string, in which old
                ' became new.
                Assert.Equal("/docs/new.txt", CStr(Obj(Of MText)(s.Database, tr, &H31).XData.AsArray()(1).Value))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub MtxExtRemDropsTheLink()
        Using s As New HostSession(Linked("/docs/old.txt"), "31")
            MtxCmdUtils.ExtRemove()
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' After removal no XData is left for that application, so GetXDataForApplication
                ' returns Nothing.
                Assert.Null(Obj(Of MText)(s.Database, tr, &H31).GetXDataForApplication("DSTP_EXTMTXT"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub MtxUpdClpPutsTheClipboardTextIntoThePickedMText()
        Using s As New HostSession(Numbers, "31")
            ' The clipboard text replaces the whole contents of the picked MText.
            Clipboard.SetText("pasted")
            MtxCmdUtils.Update()
            Assert.Equal("pasted", Text(s.Database, &H31))
        End Using
    End Sub

    ''' <summary>
    ''' One hatch with a pattern name, angle and scale that SetCurrent copies into system variables.
    ''' </summary>
    Private Shared ReadOnly Hatches As String() = {
        "Hatch|60||Layer=0|PatternName=ANSI31|PatternAngle=0.5|PatternScale=2"}

    <Fact>
    Public Sub HatSetCurMakesThePickedHatchPatternCurrent()
        Using s As New HostSession(Hatches, "60")
            HatchCmdUtils.SetCurrent()
            ' HPNAME, HPSCALE and HPANG take the hatch's pattern name, its scale 2 and its angle
            ' 0.5.
            Assert.Equal("ANSI31", CStr(Bricscad.ApplicationServices.Application.GetSystemVariable("HPNAME")))
            Assert.Equal(2.0, CDbl(Bricscad.ApplicationServices.Application.GetSystemVariable("HPSCALE")))
            Assert.Equal(0.5, CDbl(Bricscad.ApplicationServices.Application.GetSystemVariable("HPANG")))
            Assert.Contains("DS> Name: [ANSI31]", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub HatPatGenSetupTurnsOnAHundredthSnap()
        Using s As New HostSession(Hatches, "Setup")
            HatchCmdUtils.MakePattern()
            ' Setup turns snap on with a step of 0.01 on both axes.
            Assert.Equal(1, CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("SNAPMODE")))
            Assert.Equal(New Point2d(0.01, 0.01), DirectCast(Bricscad.ApplicationServices.Application.GetSystemVariable("SNAPUNIT"), Point2d))
        End Using
    End Sub

    ' A text whose field shows the length of line 48 (72 as the field code writes it).
    Private Shared ReadOnly Fields As String() = {
        "Line|48||Layer=0|StartPoint=0,0,0|EndPoint=3,4,0",
        "DBText|30||Layer=0|TextString=old|Position=0,10,0|Height=2.5|ExtDict=70",
        "DBDictionary|70|30|Keys=ACAD_FIELD|Values=71",
        "DBDictionary|71|70|Keys=TEXT|Values=72",
        "Field|72|71|Code=%<\\AcObjProp Object(%<\\_ObjId 72>%).Length>%"}

    ' FldCmdUtils is a Friend module: its bodies are called as AppCommands calls them, by name.
    Private Shared Sub FieldCommand(name As String)
        ' The module is looked up by its full name in the assembly that holds AppCommands;
        ' GetMethod finds a public static method, and Invoke with no target and no arguments runs
        ' it.
        GetType(AppCommands).Assembly.GetType("ToolPac.FldCmdUtils").GetMethod(name).Invoke(Nothing, Nothing)
    End Sub

    <Fact>
    Public Sub AnnFldUpdEvaluatesEveryFieldInTheDrawing()
        Using s As New HostSession(Fields)
            FieldCommand("UpdateAll")
            Assert.Contains("DS> Updated (1) Objects.", s.Output)
            Assert.Equal("5", Text(s.Database, &H30))
        End Using
    End Sub

    <Fact>
    Public Sub AnnFldUpdLeavesAHiddenTextHidden()
        ' Only the DBText line gets Visible=False; the field update must rewrite the text without
        ' making it visible.
        Using s As New HostSession(Fields.Select(Function(l) If(l.StartsWith("DBText"), l & "|Visible=False", l)).ToArray())
            FieldCommand("UpdateAll")
            Assert.Equal("5", Text(s.Database, &H30))
            Using tr = s.Database.TransactionManager.StartTransaction()
                Assert.False(Obj(Of DBText)(s.Database, tr, &H30).Visible)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AnnFldFndShowsTheObjectsAFieldLinksTo()
        ' The two sessions cover both branches: a text with a field dictionary reports its linked
        ' object, and a plain text reports that it has no fields.
        Using s As New HostSession(Fields, "30")
            FieldCommand("FindLink")
            Assert.Contains("DS> Displaying (1) Field Linked Objects.", s.Output)
        End Using
        Using s As New HostSession(Numbers, "30")
            FieldCommand("FindLink")
            Assert.Contains("DS> Selected Object Has No Fields !!!", s.Output)
        End Using
    End Sub

    Private Shared Sub Click(f As Form, name As String)
        ' PerformClick raises the named button's Click handlers directly, without any mouse input.
        Ctl(Of Button)(f, name).PerformClick()
    End Sub

    <Fact>
    Public Sub AnnBakMskGivesTheSelectedMTextABackgroundMask()
        ' The form is shown without a modal loop, and its buttons are clicked directly, so its
        ' handlers run on the test thread.
        Using s As New HostSession(Numbers, "31"), f As New AnnBackMask()
            f.Show()
            ' ObjSel picks the MText from the answers before the options are set.
            Click(f, "ObjSel")
            Ctl(Of CheckBox)(f, "BakMsk").Checked = True
            Ctl(Of CheckBox)(f, "UseBak").Checked = True
            Ctl(Of TextBox)(f, "OfsFac").Text = "1.4"
            Click(f, "Accept")
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim mt = Obj(Of MText)(s.Database, tr, &H31)
                Assert.True(mt.BackgroundFill)
                Assert.True(mt.UseBackgroundColor)
                ' The offset factor, typed as the text 1.4, is stored as the background scale
                ' factor.
                Assert.Equal(1.4, mt.BackgroundScaleFactor)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AnnStrCodStripsTheTickedCodesFromTheSelectedMText()
        Using s As New HostSession({"MText|31||Layer=0|Contents=x {\\fArial\|b1\;C} \\H2\;y|Location=0,10,0|TextHeight=2.5"}, "31"),
              f As New AnnStripCodes()
            f.Show()
            Click(f, "ObjSel")
            ' Every checkbox that shares FntCod's parent is cleared first, so only the font code
            ' option ends up ticked.
            For Each c In f.Controls.Find("FntCod", True).First().Parent.Controls.OfType(Of CheckBox)()
                c.Checked = False
            Next
            Ctl(Of CheckBox)(f, "FntCod").Checked = True
            Click(f, "Accept")
            ' The font group around C is removed together with its braces, while the height code
            ' \H2; stays.
            Assert.Equal("x C \H2;y", Text(s.Database, &H31))
        End Using
    End Sub

    <Fact>
    Public Sub AnnNumWrdSpellsOutNumericTextInTheChosenCase()
        ' The second text is not a number and must be left alone.
        Using s As New HostSession({"DBText|30||Layer=0|TextString=125|Position=0,0,0|Height=2.5",
                                    "DBText|32||Layer=0|TextString=not a number|Position=0,5,0|Height=2.5"}, "30 32"),
              f As New AnnNumWords()
            f.Show()
            Click(f, "ObjSel")
            Ctl(Of RadioButton)(f, "CasUpp").Checked = True
            Click(f, "Accept")
            ' 125 is spelled beginning with ONE HUNDRED and containing FIVE; the upper-case option
            ' makes every letter a capital.
            Assert.StartsWith("ONE HUNDRED", Text(s.Database, &H30))
            Assert.Contains("FIVE", Text(s.Database, &H30))
            Assert.Equal("not a number", Text(s.Database, &H32))
        End Using
    End Sub

    <Fact>
    Public Sub AnnNumWrdSpellsOutAFractionWithoutWholeDigits()
        Using s As New HostSession({"DBText|30||Layer=0|TextString=.5|Position=0,0,0|Height=2.5"}, "30"), f As New AnnNumWords()
            f.Show()
            Click(f, "ObjSel")
            Ctl(Of RadioButton)(f, "CasUpp").Checked = True
            Click(f, "Accept")
            ' A fraction with no whole digits is read with a zero whole part, so .5 becomes ZERO
            ' POINT FIVE.
            Assert.Equal("ZERO POINT FIVE", Text(s.Database, &H30))
        End Using
    End Sub

    <Fact>
    Public Sub AnnNumWrdLeavesANumberItCannotSpellAsItIs()
        Using s As New HostSession({"DBText|30||Layer=0|TextString=1E5|Position=0,0,0|Height=2.5"}, "30"), f As New AnnNumWords()
            f.Show()
            Click(f, "ObjSel")
            ' No case option is chosen here, and the exponent form 1E5 is left as written.
            Click(f, "Accept")
            Assert.Equal("1E5", Text(s.Database, &H30))
        End Using
    End Sub

    <Fact>
    Public Sub TblCnvTxtTurnsAnArrayOfTextsIntoATable()
        ' Four single-letter texts sit on a 10 by 10 grid, A and B on the upper row and C and D
        ' below; the last answer is the insertion point.
        Using s As New HostSession({"DBText|30||Layer=0|TextString=A|Position=0,10,0|Height=1",
                                    "DBText|31||Layer=0|TextString=B|Position=10,10,0|Height=1",
                                    "DBText|32||Layer=0|TextString=C|Position=0,0,0|Height=1",
                                    "DBText|33||Layer=0|TextString=D|Position=10,0,0|Height=1"}, "30 31 32 33", "50,50"),
              f As New TblConvText()
            f.Show()
            Ctl(Of RadioButton)(f, "MthFre").Checked = True
            Click(f, "ObjSel")
            Ctl(Of TextBox)(f, "TblTit").Text = "Grid"
            Click(f, "Accept")
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim t = Assert.Single(Entities(Of Table)(s.Database, tr))
                ' All cells are joined row by row with commas, so A,B and C,D show the upper and
                ' lower rows, each in left-to-right order.
                Dim cells = String.Join(",", Enumerable.Range(0, t.Rows.Count).SelectMany(Function(r) Enumerable.Range(0, t.Columns.Count).Select(Function(c) t.TextString(r, c))))
                Assert.Contains("A,B", cells)
                Assert.Contains("C,D", cells)
            End Using
        End Using
    End Sub

    ' TblCnvTxt by linework: two texts of one cell at the same distance from its top-left corner share the cell
    <Fact>
    Public Sub TblCnvTxtJoinsTwoTextsOfACellAtTheSameDistanceFromItsCorner()
        ' Four lines form one 20 by 10 rectangle whose top-left corner is 0,10; text A at 2,5 and
        ' text B at 5,8 are both √(2² + 5²) = √(5² + 2²) = √29 from that corner.
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=20,0,0", "Line|21||Layer=0|StartPoint=0,10,0|EndPoint=20,10,0",
                                    "Line|22||Layer=0|StartPoint=0,0,0|EndPoint=0,10,0", "Line|23||Layer=0|StartPoint=20,0,0|EndPoint=20,10,0",
                                    "DBText|30||Layer=0|TextString=A|Position=2,5,0|Height=1",
                                    "DBText|31||Layer=0|TextString=B|Position=5,8,0|Height=1"}, "20 21 22 23", "50,50"),
              f As New TblConvText()
            f.Show()
            Ctl(Of RadioButton)(f, "MthLin").Checked = True
            Click(f, "ObjSel")
            Click(f, "Accept")
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim t = Assert.Single(Entities(Of Table)(s.Database, tr))
                Dim cells = String.Join(",", Enumerable.Range(0, t.Rows.Count).SelectMany(Function(r) Enumerable.Range(0, t.Columns.Count).Select(Function(c) t.TextString(r, c))))
                ' The two texts share one cell, A first, joined by a line break.
                Assert.Contains("A" & vbCrLf & "B", cells)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DimOvrAddWritesTheStackedTextOverride()
        ' Only dimension 40 is picked; 41 shows that a dimension that was not picked is unchanged.
        Using s As New HostSession(Dims, "40"), f As New DimOverride()
            f.Show()
            Click(f, "ObjSel")
            Ctl(Of TextBox)(f, "TopTxt").Text = "TYP."
            Ctl(Of TextBox)(f, "LftTxt").Text = "("
            Ctl(Of TextBox)(f, "CenTxt").Text = "<>"
            Ctl(Of TextBox)(f, "RgtTxt").Text = ")"
            Ctl(Of TextBox)(f, "BotTxt").Text = ""
            Click(f, "Accept")
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' The top text comes first, then \P, then left, centre and right joined together;
                ' the empty bottom text adds nothing.
                Assert.Equal("TYP.\P(<>)", Obj(Of Dimension)(s.Database, tr, &H40).DimensionText)
                Assert.Equal("<> mm", Obj(Of Dimension)(s.Database, tr, &H41).DimensionText)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AnnIncFilNumbersThePickedTextsInOrder()
        ' The texts are picked in the order 31, 30, 32, which is not their order by position, and
        ' the empty answer ends picking.
        Using s As New HostSession({"DBText|30||Layer=0|TextString=a|Position=0,0,0|Height=1",
                                    "DBText|31||Layer=0|TextString=b|Position=0,5,0|Height=1",
                                    "DBText|32||Layer=0|TextString=c|Position=0,9,0|Height=1"}, "31", "30", "32", ""),
              f As New AnnIncrFill()
            f.Show()
            Ctl(Of Control)(f, "PreTxt").Text = "P-"
            Ctl(Of Control)(f, "SufTxt").Text = ""
            Ctl(Of Control)(f, "BegTxt").Text = "5"
            Ctl(Of Control)(f, "IncTxt").Text = "5"
            Ctl(Of Control)(f, "RepTxt").Text = "1"
            Ctl(Of Control)(f, "DecTxt").Text = "0"
            Click(f, "Accept")
            ' Starting at 5 and stepping by 5 gives 5, 10 and 15 in pick order, each with prefix
            ' P- and no suffix.
            Assert.Equal("P-5", Text(s.Database, &H31))
            Assert.Equal("P-10", Text(s.Database, &H30))
            Assert.Equal("P-15", Text(s.Database, &H32))
        End Using
    End Sub

    <Fact>
    Public Sub AnnEncTxtHidesTheTextBehindTheDisplayTextAndStoresItInXData()
        Using s As New HostSession(Numbers, "30"), f As New AnnEncrypt()
            f.Show()
            Click(f, "ObjSel")
            ' Key and confirmation match, so the text is replaced by the display text.
            Ctl(Of TextBox)(f, "KeyTxt").Text = "1234"
            Ctl(Of TextBox)(f, "ConTxt").Text = "1234"
            Ctl(Of TextBox)(f, "DisTxt").Text = "SECRET"
            Click(f, "Accept")
            Assert.Equal("SECRET", Text(s.Database, &H30))
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim xd = Obj(Of DBText)(s.Database, tr, &H30).GetXDataForApplication("DSTP_ANNENCRYPT").AsArray()
                ' The third XData item has group code 1071, a 32-bit integer, and holds a positive
                ' value.
                Assert.Equal(1071, CInt(xd(2).TypeCode))
                Assert.True(CInt(xd(2).Value) > 0)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AnnEncTxtRestoresTheTextOfAnEntityThatAlsoHoldsOtherXData()
        ' Both passes pick text 30, which already carries XData of another application; the first
        ' hides plain behind SECRET, and the second, with the same key, must find its own XData
        ' among the others and restore plain.
        Using s As New HostSession({"DBText|30||Layer=0|TextString=plain|Position=0,0,0|Height=2.5|XData=1001:s:OTHERAPP;1000:s:note"}, "30", "30")
            For Each pass In {"SECRET", "plain"}
                ' A fresh form is made for each pass, so the dialog keeps no state between them.
                Using f As New AnnEncrypt()
                    f.Show()
                    Click(f, "ObjSel")
                    Ctl(Of TextBox)(f, "KeyTxt").Text = "1234"
                    Ctl(Of TextBox)(f, "ConTxt").Text = "1234"
                    Ctl(Of TextBox)(f, "DisTxt").Text = "SECRET"
                    Click(f, "Accept")
                End Using
                Assert.Equal(pass, Text(s.Database, &H30))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub AnnEncTxtRefusesUnequalKeys()
        Using s As New HostSession(Numbers, "30"), f As New AnnEncrypt()
            f.Show()
            Click(f, "ObjSel")
            Ctl(Of TextBox)(f, "KeyTxt").Text = "1234"
            Ctl(Of TextBox)(f, "ConTxt").Text = "9999"
            ' Clicking Accept with unequal keys shows exactly one message, which MessagesOf reads
            ' and closes, and nothing is written.
            Dim seen = MessagesOf(Sub() Click(f, "Accept"))
            Assert.Contains("Key/Conformation Fields Not Equal!", Assert.Single(seen))
            Assert.Equal("12.345 m 7", Text(s.Database, &H30))
        End Using
    End Sub

    <Fact>
    Public Sub TblSrtRowSortsTheDataRowsByTheChosenColumn()
        ' Row 0 is the title List, row 1 holds the headers Name and Qty, and rows 2 to 4 hold the
        ' data b,2, c,3 and a,1.
        Using s As New HostSession({"Table|50||Layer=0|Position=0,0,0|NumRows=5|NumColumns=2|RowHeights=1;1;1;1;1|ColumnWidths=5;5|CellTexts=List;;Name;Qty;b;2;c;3;a;1"}, "50"),
              f As New TblSortRows()
            f.Show()
            Click(f, "TblSel")
            Dim key = Ctl(Of ComboBox)(f, "Sp1Val")
            key.SelectedIndex = key.Items.IndexOf("Name")
            Ctl(Of RadioButton)(f, "Sp1Asc").Checked = True
            Click(f, "Accept")
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim t = Obj(Of Table)(s.Database, tr, &H50)
                Assert.Equal(5, t.Rows.Count)
                ' Sorting ascending by Name orders the data rows a, b, c, and each row's Qty moves
                ' with it; the title and header rows keep their places.
                Assert.Equal({"a", "b", "c"}, {t.TextString(2, 0), t.TextString(3, 0), t.TextString(4, 0)})
                Assert.Equal({"1", "2", "3"}, {t.TextString(2, 1), t.TextString(3, 1), t.TextString(4, 1)})
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AnnHndCpyAndAnnHndPstCarryEditedTextBackByHandle()
        ' Normal answers the option prompt, and both texts are then selected.
        Using s As New HostSession(Numbers, "Normal", "30 31")
            AnnCmdUtils.HandleCopy()
            Assert.Contains("DS> (2) Annotation Objects Copied to Clipboard", s.Output)
            Dim copied = Clipboard.GetText()
            ' The copied text marks each object by its handle in decimal between asterisks: 0x30
            ' is 48 and 0x31 is 49.
            Assert.Contains("*48*", copied)
            Assert.Contains("*49*", copied)
            Clipboard.SetText(copied.Replace("wall Wall", "door Door"))
            AnnCmdUtils.HandlePaste()
            ' Zero errors and an unchanged text 30 show that only the edited entry was written
            ' back.
            Assert.Contains("DS> (0) Errors Occurred During Paste", s.Output)
            Assert.Equal("10 door Door", Text(s.Database, &H31))
            Assert.Equal("12.345 m 7", Text(s.Database, &H30))
        End Using
    End Sub

    <Fact>
    Public Sub TblExpClpCopiesTheHeaderAndDataRowsToTheClipboard()
        Using s As New HostSession({"Table|52||Layer=0|Position=0,0,0|NumRows=3|NumColumns=2|RowHeights=1;1;1|ColumnWidths=5;5|CellTexts=Parts;;Name;Qty;bolt;4"}, "52")
            TblCmdUtils.ExportTo(TblCmdUtils.TblPrcFmt.Clip)
            ' Splitting on both CRLF and LF and dropping blanks gives one entry per non-empty
            ' line.
            Dim lines = Clipboard.GetText().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            ' Of the three rows, only the header and data rows are exported; the title row Parts
            ' is not.
            Assert.Equal(2, lines.Length)
            ' Empty strings are filtered out of the tab-split cells, so extra tabs do not affect
            ' the comparison.
            Assert.Equal({"Name", "Qty"}, lines(0).Split(vbTab(0)).Where(Function(x) x <> "").ToArray())
            Assert.Equal({"bolt", "4"}, lines(1).Split(vbTab(0)).Where(Function(x) x <> "").ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub AnnAliSegTurnsTextAlongThePickedSegmentAndMovesItToItsMidpoint()
        Using s As New HostSession({"DBText|30||Layer=0|TextString=label|Position=50,50,0|Height=1",
                                    "Line|32||Layer=0|StartPoint=0,0,0|EndPoint=10,10,0"},
                                   "30", "Align", "Aligned", "Move", "Midpoint", "32@8,8")
            AnnCmdUtils.AlignSegment()
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim t = Obj(Of DBText)(s.Database, tr, &H30)
                ' The segment's angle is atan(10/10) = 45 degrees, or π/4 radians, and its
                ' midpoint is 5,5.
                Assert.Equal(Math.PI / 4, t.Rotation, 6)
                Assert.True(t.Position.IsEqualTo(New Point3d(5, 5, 0)), t.Position.ToString())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AnnCpyClpCopiesThePickedTextsInPickOrder()
        Using s As New HostSession(Numbers, "31", "30", "")
            AnnCmdUtils.CopyClip()
            ' Each text is followed by CRLF, in the order picked, so 31 comes before 30.
            Assert.Equal("10 wall Wall" & vbCrLf & "12.345 m 7" & vbCrLf, Clipboard.GetText())
            Assert.Contains("DS> Annotation copied to windows clipboard", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub AnnIncCpyPlacesIncrementedCopiesUntilEsc()
        ' MText 31 holds 5 and the increment is 3; the copies go to 0,20 and 0,30, and the cancel
        ' answer ends placement.
        Using s As New HostSession({"MText|31||Layer=0|Contents=5|Location=0,10,0|TextHeight=1"}, "Increment", "3", "31@0,10", "0,20", "0,30", "*CANCEL*")
            AnnCmdUtils.IncrementCopy()
            ' The prefix N and an empty suffix are written to the registry under the command's own
            ' key.
            SupExtRegistry.RegPutValue("ToolPac", "AnnIncCpy", "PreStr", "N")
            SupExtRegistry.RegPutValue("ToolPac", "AnnIncCpy", "SufStr", "")
            AnnCmdUtils.IncrementCopy()
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' Copies are found by excluding the original handle and are sorted by Y, so the
                ' lower copy comes first.
                Dim placed = Entities(Of MText)(s.Database, tr).Where(Function(m) m.Handle.Value <> &H31).OrderBy(Function(m) m.Location.Y).ToList()
                ' Each copy adds 3 to the one before it: 5 + 3 = 8, then 8 + 3 = 11, each with
                ' prefix N.
                Assert.Equal({"N8", "N11"}, placed.Select(Function(m) m.Contents).ToArray())
                Assert.Equal(New Point3d(0, 20, 0), placed(0).Location)
                Assert.Equal(New Point3d(0, 30, 0), placed(1).Location)
            End Using
        End Using
    End Sub

    Private Shared Sub ClickItem(f As Form, name As String)
        ' Searches every ToolStrip in the form, including nested items, and clicks the first item
        ' with that name; if none matches, First throws.
        AllControls(f).OfType(Of ToolStrip)().SelectMany(Function(t) t.Items.Find(name, True)).First().PerformClick()
    End Sub

    <Fact>
    Public Sub TblMakNewDrawsTheGridAsATable()
        ' The line makes the drawing non-empty; the answer 20,20 is the table's insertion point.
        Using s As New HostSession({"Line|32||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"}, "20,20"), f As New TblCreateNew()
            f.Show()
            Dim grid = Ctl(Of DataGridView)(f, "PrcGrd")
            ' Three column headers and one row of values are set directly on the grid before the
            ' table is made.
            grid.Columns(0).HeaderText = "Item" : grid.Columns(1).HeaderText = "Qty" : grid.Columns(2).HeaderText = "Note"
            grid(0, 0).Value = "bolt" : grid(1, 0).Value = "4" : grid(2, 0).Value = "M8"
            Ctl(Of TextBox)(f, "TblTit").Text = "Parts"
            ClickItem(f, "TblMak")
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim t = Assert.Single(Entities(Of Table)(s.Database, tr))
                Assert.Equal(New Point3d(20, 20, 0), t.Position)
                Assert.Equal(3, t.Columns.Count)
                Dim cells = Enumerable.Range(0, t.Rows.Count).SelectMany(Function(r) Enumerable.Range(0, t.Columns.Count).Select(Function(c) t.TextString(r, c))).ToList()
                Assert.Contains("Parts", cells)
                Assert.Contains("bolt", cells)
                Assert.Contains("M8", cells)
            End Using
        End Using
    End Sub

    ' Two table styles; Boxed has no title row
    Private Shared ReadOnly TwoTableStyles As String() = {"DBDictionary|A|0|Keys=ACAD_GROUP;ACAD_LAYOUT;ACAD_TABLESTYLE|Values=14;15;61",
        "DBDictionary|61|A|Keys=Standard;Boxed|Values=62;60", "TableStyle|62|61|Name=Standard", "TableStyle|60|61|Name=Boxed|IsTitleSuppressed=True"}

    ' TblMakNew: the table takes the style chosen in the dialog
    <Fact>
    Public Sub TblMakNewDrawsTheTableInTheChosenStyle()
        Using s As New HostSession(TwoTableStyles, "20,20"), f As New TblCreateNew()
            f.Show()
            ' With Boxed chosen, the style has no title row, so the first grid value lands in the
            ' top-left cell.
            Ctl(Of DataGridView)(f, "PrcGrd")(0, 0).Value = "bolt"
            Ctl(Of ToolStripComboBox)(f, "TblSty").SelectedItem = "Boxed"
            ClickItem(f, "TblMak")
            Using tr = s.Database.TransactionManager.StartTransaction()
                Assert.Equal("bolt", Assert.Single(Entities(Of Table)(s.Database, tr)).TextString(0, 0))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AnnFldDelSaysTheEngineLacksIt()
        Using s As New HostSession(Numbers)
            ' AnnFldDel shows exactly one message and makes no change.
            Assert.Contains("CAD engine does not support this function.", Assert.Single(MessagesOf(Sub() AppCommands.AnnFldDel())))
        End Using
    End Sub

    <Fact>
    Public Sub TblCnvMtxSplitsMTextLinesIntoTableCells()
        Using s As New HostSession({"MText|31||Layer=0|Contents=Parts\\Pbolt,4\\Pnut,6|Location=0,10,0|TextHeight=1"}, "31", "20,20"),
              f As New TblConvMtext()
            f.Show()
            ' TitFst takes the first MText line as the title, which appears in TblTit once the
            ' MText is picked.
            Ctl(Of CheckBox)(f, "TitFst").Checked = True
            Click(f, "ObjSel")
            Assert.Equal("Parts", Ctl(Of TextBox)(f, "TblTit").Text)
            ' The remaining lines are split on commas into two columns, bolt,4 and nut,6.
            Ctl(Of Control)(f, "SplChr").Text = ","
            Click(f, "Accept")
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim t = Assert.Single(Entities(Of Table)(s.Database, tr))
                Dim cells = Enumerable.Range(0, t.Rows.Count).SelectMany(Function(r) Enumerable.Range(0, t.Columns.Count).Select(Function(c) t.TextString(r, c))).ToList()
                Assert.Equal(2, t.Columns.Count)
                Assert.Contains("Parts", cells)
                Assert.Contains("nut", cells)
                Assert.Contains("6", cells)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AnnFndRepReplacesByPatternAndOutlinesTheChangedTexts()
        Using s As New HostSession(Numbers, "30 31"), f As New AnnFindReplace()
            f.Show()
            Click(f, "ObjSel")
            ' Tab 0 holds the single-pattern fields used below.
            Ctl(Of TabControl)(f, "TabCon").SelectedIndex = 0
            Ctl(Of TextBox)(f, "SngPat").Text = "wall"
            Ctl(Of TextBox)(f, "SngRep").Text = "door"
            Ctl(Of CheckBox)(f, "IgnCas").Checked = True
            Ctl(Of CheckBox)(f, "OutChg").Checked = True
            Click(f, "Accept")
            ' With case ignored, both wall and Wall become door, while text 30 has no match.
            Assert.Equal("10 door door", Text(s.Database, &H31))
            Assert.Equal("12.345 m 7", Text(s.Database, &H30))
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' One changed text gives exactly one outline polyline, on the DEFPOINTS layer.
                Dim outline = Assert.Single(Entities(Of Polyline)(s.Database, tr))
                Assert.Equal("DEFPOINTS", outline.Layer)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AnnFndRepRefusesAMalformedPatternAndChangesNothing()
        Using s As New HostSession(Numbers, "31"), f As New AnnFindReplace()
            f.Show()
            Click(f, "ObjSel")
            Ctl(Of TabControl)(f, "TabCon").SelectedIndex = 0
            ' The unbalanced parenthesis makes the pattern invalid, so one message is shown and
            ' the text is left as it was.
            Ctl(Of TextBox)(f, "SngPat").Text = "wall("
            Assert.Contains("Invalid Find Pattern", Assert.Single(MessagesOf(Sub() Click(f, "Accept"))))
            Assert.Equal("10 wall Wall", Text(s.Database, &H31))
        End Using
    End Sub

    <Fact>
    Public Sub AnnFndRepDeletesTheMatchOfAGridRowWithAnEmptyReplacement()
        ' The replacement list file next to the assembly is deleted before and after the test, so
        ' no saved list is read from or left for other tests.
        Dim list = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(AnnFindReplace).Assembly.Location), "Data", "MtxReplace.dat")
        IO.File.Delete(list)
        Using s As New HostSession(Numbers, "31"), f As New AnnFindReplace()
            Try
                f.Show()
                Click(f, "ObjSel")
                Ctl(Of TabControl)(f, "TabCon").SelectedIndex = 1
                Ctl(Of CheckBox)(f, "IgnCas").Checked = False
                ' The grid row holds only the find text " wall", with its leading space, and no
                ' replacement; matched with case, it removes " wall" and leaves 10 Wall.
                Ctl(Of DataGridView)(f, "MulGrd").Rows.Add(" wall")
                Click(f, "Accept")
                Assert.Equal("10 Wall", Text(s.Database, &H31))
            Finally
                IO.File.Delete(list)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TblCnvAttTabulatesTheAttributesOfTheSelectedInsertsTopDown()
        ' Block DOOR has one attribute, NUM; reference 50 at y 5 holds A, and reference 52 at y 9
        ' holds B.
        Using s As New HostSession({"BlockTableRecord|40|1|Name=DOOR",
                                    "AttributeDefinition|44|40|Layer=0|Tag=NUM|Prompt=Number|TextString=|Position=0,1,0|Height=1",
                                    "BlockReference|50||Layer=0|BlockTableRecord=40|Position=5,5,0|ScaleX=1|ScaleY=1|ScaleZ=1",
                                    "AttributeReference|51|50|Layer=0|Tag=NUM|TextString=A|Position=5,6,0|Height=1",
                                    "BlockReference|52||Layer=0|BlockTableRecord=40|Position=5,9,0|ScaleX=1|ScaleY=1|ScaleZ=1",
                                    "AttributeReference|53|52|Layer=0|Tag=NUM|TextString=B|Position=5,10,0|Height=1"}, "50 52", "30,30"),
              f As New TblConvBlock()
            f.Show()
            ' The DOOR filter is set before selecting, so both references qualify.
            Ctl(Of ComboBox)(f, "BlkFlt").SelectedItem = "DOOR"
            Click(f, "BlkSel")
            Ctl(Of CheckBox)(f, "SrtSet").Checked = True
            Click(f, "Accept")
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim t = Assert.Single(Entities(Of Table)(s.Database, tr))
                Dim cells = Enumerable.Range(0, t.Rows.Count).Select(Function(r) t.TextString(r, 0)).ToList()
                Assert.Contains("DOOR Table", cells)
                ' Sorting top-down puts B, from the higher insert, before A; the title is the
                ' block name followed by Table.
                Assert.True(cells.IndexOf("B") >= 0 AndAlso cells.IndexOf("B") < cells.IndexOf("A"), String.Join(",", cells))
            End Using
        End Using
    End Sub

    ' TblCnvAtt: the table takes the style chosen in the dialog
    <Fact>
    Public Sub TblCnvAttBuildsTheTableInTheChosenStyle()
        Using s As New HostSession(TwoTableStyles.Concat({"BlockTableRecord|40|1|Name=DOOR",
                                    "AttributeDefinition|44|40|Layer=0|Tag=NUM|Prompt=Number|TextString=|Position=0,1,0|Height=1",
                                    "BlockReference|50||Layer=0|BlockTableRecord=40|Position=5,5,0|ScaleX=1|ScaleY=1|ScaleZ=1",
                                    "AttributeReference|51|50|Layer=0|Tag=NUM|TextString=A|Position=5,6,0|Height=1"}).ToArray(), "50", "30,30"),
              f As New TblConvBlock()
            f.Show()
            Ctl(Of ComboBox)(f, "BlkFlt").SelectedItem = "DOOR"
            Click(f, "BlkSel")
            Ctl(Of ComboBox)(f, "TblSty").SelectedItem = "Boxed"
            Click(f, "Accept")
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' The Boxed style of TwoTableStyles has no title row, so the attribute tag NUM
                ' heads the table in its top-left cell.
                Assert.Equal("NUM", Assert.Single(Entities(Of Table)(s.Database, tr)).TextString(0, 0))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AnnStyMrgMovesTextsOffTheMergedStyle()
        ' Both texts use style OLD, handle 70; merging into NEW must move them to handle 71.
        Using s As New HostSession({"TextStyleTableRecord|70|3|Name=OLD",
                                    "TextStyleTableRecord|71|3|Name=NEW",
                                    "MText|31||Layer=0|Contents=note|Location=0,10,0|TextHeight=1|TextStyle=70",
                                    "DBText|30||Layer=0|TextString=label|Position=0,0,0|Height=1|TextStyle=70"}),
              f As New AnnStyleMerge()
            f.Show()
            Dim src = Ctl(Of ListBox)(f, "SrcLst")
            src.ClearSelected()
            ' Only OLD is selected as the source and only NEW as the target.
            src.SetSelected(src.Items.IndexOf("OLD"), True)
            Dim tar = Ctl(Of ListBox)(f, "TarLst")
            tar.SelectedItem = "NEW"
            Click(f, "Accept")
            Using tr = s.Database.TransactionManager.StartTransaction()
                Assert.Equal(&H71L, Obj(Of MText)(s.Database, tr, &H31).TextStyleId.Handle.Value)
                Assert.Equal(&H71L, Obj(Of DBText)(s.Database, tr, &H30).TextStyleId.Handle.Value)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TblMakCalLaysTheChosenDaysOutByWeekday()
        Using s As New HostSession({"Line|32||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"}, "40,40"), f As New TblCalendar()
            f.Show()
            ' The end is set before the beginning; the table then lays the chosen days out in
            ' weekday columns.
            Ctl(Of DateTimePicker)(f, "EndDat").Value = New Date(2026, 3, 10)
            Ctl(Of DateTimePicker)(f, "BegDat").Value = New Date(2026, 3, 1)
            Click(f, "Accept")
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim t = Assert.Single(Entities(Of Table)(s.Database, tr))
                ' Each row becomes its cells joined by commas, so a whole week can be matched as
                ' one string.
                Dim rows = Enumerable.Range(0, t.Rows.Count).Select(Function(r) String.Join(",", Enumerable.Range(0, t.Columns.Count).Select(Function(c) t.TextString(r, c)))).ToList()
                ' 1 March 2026 is a Sunday: the first week runs 1..7, the second 8..10.
                Assert.Contains("1,2,3,4,5,6,7", rows)
                ' The second week begins 8,9,10 and holds no further days, so only its start is
                ' checked.
                Assert.Contains(rows, Function(r) r.StartsWith("8,9,10"))
                ' One row holds the title, which contains the word Calendar.
                Assert.Contains(rows, Function(r) r.Contains("Calendar"))
            End Using
        End Using
    End Sub
End Class
