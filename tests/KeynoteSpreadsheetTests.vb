Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Spreadsheet links, mesh explode, text encryption, find and replace and the keynote palette.
Public Class KeynoteSpreadsheetTests

    ''' <summary>
    ''' A drawing holding a single line on layer 0, for tests whose command needs only a non-empty
    ''' drawing to run against.
    ''' </summary>
    Private Shared ReadOnly Plain As String() = {"Line|30||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"}

    ''' <summary>
    ''' Loads the add-in assembly (the one holding AppStartup) and runs the command by name while
    ''' RunAnswering answers its prompts and forms. It returns what RunAnswering collected. The
    ''' Finally unloads the add-in even when the command throws, so the next test starts without it
    ''' loaded.
    ''' </summary>
    Private Shared Function RunAtPrompt(command As String, onForm As Action(Of Form), ParamArray answers As String()) As List(Of String)
        HostProgram.LoadPlugin(GetType(AppStartup).Assembly.Location)
        Try
            Return RunAnswering(Sub() HostProgram.RunCommand(command), onForm, answers)
        Finally
            HostProgram.Unload()
        End Try
    End Function

    ''' Runs a link command at the prompt: its dialog takes the file, then OK.
    Private Shared Sub LinkFile(command As String, file As String)
        ' The form callback can fire for every form that opens, so this flag makes the buttons be
        ' pressed once, and only on a SprMakeNew or TblMakeNew dialog.
        Dim clicked = False
        RunAtPrompt(command, Sub(f)
                                 If clicked OrElse Not (TypeOf f Is SprMakeNew OrElse TypeOf f Is TblMakeNew) Then Return
                                 clicked = True
                                 ' BeginInvoke queues the clicks on the form's message loop, so
                                 ' they run after the callback has returned rather than inside it.
                                 f.BeginInvoke(Sub()
                                                   Ctl(Of Button)(f, "ActSel").PerformClick()
                                                   Ctl(Of Button)(f, "Accept").PerformClick()
                                               End Sub)
                             End Sub, file)
    End Sub

    ''' <summary>
    ''' Writes a zip at the given path from name and content pairs: entries(0) is the first entry's
    ''' name, entries(1) its text, and so on, so the count must be even. It returns the path, so a
    ''' call can sit inside LinkFile's argument list.
    ''' </summary>
    Private Shared Function Zip(file As String, ParamArray entries As String()) As String
        Using z As New Ionic.Zip.ZipFile()
            For i = 0 To entries.Length - 1 Step 2
                z.AddEntry(entries(i), entries(i + 1))
            Next
            z.Save(file)
        End Using
        Return file
    End Function

    ''' <summary>
    ''' The smallest style sheet the workbook test needs: one font, one fill, one border and a
    ''' single cell format at index 0, which is the format the cell's s="0" points to.
    ''' </summary>
    Private Const Styles As String = "<styleSheet><fonts><font><sz val=""10""/><name val=""Arial""/></font></fonts>" &
        "<fills><fill><patternFill patternType=""none""/></fill></fills><borders><border/></borders>" &
        "<cellXfs><xf fontId=""0"" fillId=""0"" borderId=""0"" numFmtId=""0""/></cellXfs></styleSheet>"

    ''' <summary>
    ''' Collects the text of every MText in every block table record (model space, layouts and block
    ''' definitions alike), so a test can check what was written without knowing where it landed.
    ''' </summary>
    Private Shared Function Texts(db As Database) As List(Of String)
        Using tr = db.TransactionManager.StartTransaction()
            Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Return bt.Cast(Of ObjectId)().SelectMany(Function(b) DirectCast(tr.GetObject(b, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)()) _
                .Select(Function(e) tr.GetObject(e, OpenMode.ForRead)).OfType(Of MText)().Select(Function(m) m.Text).ToList()
        End Using
    End Function

    ''' <summary>
    ''' The workbook has no xl/sharedStrings.xml, and its one cell holds the number 42 with no t
    ''' attribute, so the value must be read straight from v. Linking it must leave exactly one
    ''' MText, reading 42.
    ''' </summary>
    <Fact>
    Public Sub LnkAddSprReadsAWorkbookOfNumbersWithoutSharedStrings()
        Using s As New HostSession(Plain, "5,5")
            LinkFile("LnkAddSpr", Zip(Path.Combine(s.Folder, "nums.xlsx"),
                "xl/workbook.xml", "<workbook><sheets><sheet name=""Sheet1""/></sheets></workbook>", "xl/styles.xml", Styles,
                "xl/worksheets/sheet1.xml", "<worksheet><cols><col min=""1"" max=""1"" width=""12""/></cols><sheetData>" &
                "<row r=""1""><c r=""A1"" s=""0""><v>42</v></c></row></sheetData></worksheet>"))
            Assert.Equal({"42"}, Texts(s.Database))
        End Using
    End Sub

    ''' <summary>
    ''' Both cells are shared strings (t="s") whose v is an index into sst: 0 gives name, 1 gives
    ''' bolt. Sheet2 has an empty sheetData, and its presence must not stop the link from reading
    ''' Sheet1.
    ''' </summary>
    <Fact>
    Public Sub LnkAddTblReadsAWorkbookThatAlsoHoldsAnEmptySheet()
        Using s As New HostSession(Plain, "5,5")
            LinkFile("LnkAddTbl", Zip(Path.Combine(s.Folder, "parts.xlsx"),
                "xl/workbook.xml", "<workbook><sheets><sheet name=""Sheet1""/><sheet name=""Sheet2""/></sheets></workbook>",
                "xl/sharedStrings.xml", "<sst><si><t>name</t></si><si><t>bolt</t></si></sst>",
                "xl/worksheets/sheet1.xml", "<worksheet><sheetData><row r=""1""><c r=""A1"" t=""s""><v>0</v></c></row>" &
                "<row r=""2""><c r=""A2"" t=""s""><v>1</v></c></row></sheetData></worksheet>",
                "xl/worksheets/sheet2.xml", "<worksheet><sheetData/></worksheet>"))
            Dim t = ModelSpace(s.Database).OfType(Of Table)().Single()
            ' The values are read from rows 1 and 2 of the placed table, one row below their
            ' workbook rows; row 0 is left out of the check.
            Assert.Equal({"name", "bolt"}, {t.Cells(1, 0).TextString, t.Cells(2, 0).TextString})
        End Using
    End Sub

    ''' <summary>
    ''' Three vertices and no FaceRecord give the mesh no faces, so exploding it yields no
    ''' triangles, and the mesh at handle 90 must then stay in the drawing, not erased.
    ''' </summary>
    <Fact>
    Public Sub SurMesFrgKeepsAMeshThatGivesNoTriangles()
        Using s As New HostSession({"PolyFaceMesh|90||", "PolyFaceMeshVertex|91|90|Position=0,0,0", "PolyFaceMeshVertex|92|90|Position=10,0,0",
                                    "PolyFaceMeshVertex|93|90|Position=10,10,0"}, "90")
            Run("MesCmdUtils", "ExplodeMesh")
            Assert.False(s.Database.GetObjectId(False, New Handle(&H90), 0).IsErased)
        End Using
    End Sub

    <Fact>
    Public Sub AnnEncTxtLeavesADimensionOutOfTheSelection()
        ' Both the text at 30 and the dimension at 40 are selected, and the key matches its
        ' confirmation; afterwards only the text may carry DSTP_ANNENCRYPT extended data.
        Using s As New HostSession({"DBText|30||Layer=0|TextString=plain|Position=0,0,0|Height=2.5",
                                    "RotatedDimension|40||Layer=0|XLine1Point=0,0,0|XLine2Point=10,0,0|DimLinePoint=0,5,0|DimensionText=12"}, "30 40"),
              f As New AnnEncrypt()
            f.Show()
            Ctl(Of Button)(f, "ObjSel").PerformClick()
            Ctl(Of TextBox)(f, "KeyTxt").Text = "1234"
            Ctl(Of TextBox)(f, "ConTxt").Text = "1234"
            Ctl(Of Button)(f, "Accept").PerformClick()
            Assert.NotNull(Obj(Of DBText)(s.Database, &H30).GetXDataForApplication("DSTP_ANNENCRYPT"))
            Assert.Null(Obj(Of Dimension)(s.Database, &H40).GetXDataForApplication("DSTP_ANNENCRYPT"))
        End Using
    End Sub

    <Fact>
    Public Sub AnnFndRepLeavesTheDefpointsLayerAloneWithoutOutlines()
        ' DEFPOINTS starts off and locked while the text on layer 0 is replaced with outlines
        ' unchecked. The replacement must happen, and the layer's off and locked flags must both
        ' survive it.
        Using s As New HostSession({"LayerTableRecord|60|2|Name=DEFPOINTS|IsOff=True|IsLocked=True",
                                    "DBText|31||Layer=0|TextString=wall|Position=0,0,0|Height=1"}, "31"),
              f As New AnnFindReplace()
            f.Show()
            Ctl(Of Button)(f, "ObjSel").PerformClick()
            Ctl(Of TabControl)(f, "TabCon").SelectedIndex = 0
            Ctl(Of TextBox)(f, "SngPat").Text = "wall"
            Ctl(Of TextBox)(f, "SngRep").Text = "door"
            Ctl(Of CheckBox)(f, "OutChg").Checked = False
            Ctl(Of Button)(f, "Accept").PerformClick()
            Assert.Equal("door", Obj(Of DBText)(s.Database, &H31).TextString)
            Dim layer = Obj(Of LayerTableRecord)(s.Database, &H60)
            Assert.True(layer.IsOff AndAlso layer.IsLocked)
        End Using
    End Sub

    ' ---- AnnKeyNot: the keynote palette, in a window of its own

    ''' Shows the palette and opens a list written as the palette saves one (a row lacking a field has no element for it).
    Private Shared Function Palette(s As HostSession, host As Form, ParamArray rows As String()) As AnnKeyNotes
        ' Adds the palette control to the host form and shows it. It then writes each row string
        ' inside its own KEYNOTES element under DocumentElement and opens that file through the
        ' DatOpn button, answering the file prompt with the path. With no rows the list is an
        ' empty DocumentElement.
        Dim keys As New AnnKeyNotes()
        host.Controls.Add(keys)
        host.Show()
        Dim list = Path.Combine(s.Folder, "list.kds.xml")
        File.WriteAllText(list, "<DocumentElement>" & String.Concat(rows.Select(Function(r) "<KEYNOTES>" & r & "</KEYNOTES>")) & "</DocumentElement>")
        RunAnswering(Sub() Ctl(Of ToolStripButton)(keys, "DatOpn").PerformClick(), list)
        Return keys
    End Function

    ''' <summary>
    ''' One MText reading 01 matches the list's only code. Collecting, turning symbols off,
    ''' generating and then placing the table must give exactly one Table.
    ''' </summary>
    <Fact>
    Public Sub AnnKeyNotPlacesOneTableOfTheCollectedKeysWithoutSymbols()
        Using s As New HostSession({"MText|31||Layer=0|Contents=01|Location=0,0,0|TextHeight=2.5"}, "5,5"), host As New Form()
            Dim keys = Palette(s, host, "<CODE>01</CODE><DESCRIPTION>Wall paint</DESCRIPTION><GROUP>G1</GROUP>")
            Ctl(Of ToolStripButton)(keys, "PrcCol").PerformClick()
            Ctl(Of ToolStripButton)(keys, "PrcSym").Checked = False
            Ctl(Of ToolStripButton)(keys, "PrcGen").PerformClick()
            Ctl(Of ToolStripButton)(keys, "PrcTbl").PerformClick()
            Assert.Single(ModelSpace(s.Database).OfType(Of Table)())
            ' The corner prompt appearing once shows that a single placement was asked for.
            Assert.Single(Text.RegularExpressions.Regex.Matches(s.Output, "Pick Upper Left Corner"))
        End Using
    End Sub

    <Fact>
    Public Sub AnnKeyNotCollectsTheKeysPastARowWithoutACode()
        Using s As New HostSession({"MText|31||Layer=0|Contents=01|Location=0,0,0|TextHeight=2.5"}), host As New Form()
            ' The first row has no CODE element; collecting must carry on past it, so the grid's
            ' first row holds 01 in column 1.
            Dim keys = Palette(s, host, "<DESCRIPTION>Door</DESCRIPTION>", "<CODE>01</CODE><DESCRIPTION>Wall paint</DESCRIPTION>")
            Ctl(Of ToolStripButton)(keys, "PrcCol").PerformClick()
            Dim grid = Ctl(Of DataGridView)(keys, "PrcGrd")
            Assert.Equal("01", CStr(grid(1, 0).Value))
        End Using
    End Sub

    <Fact>
    Public Sub AnnKeyNotShowsTheRowsOfAGroupInAListWhereSomeRowsHaveNone()
        Using s As New HostSession({}), host As New Form()
            ' Only the first row has a GROUP; picking G1 must show it and hide the second row
            ' rather than fail on its missing element.
            Dim keys = Palette(s, host, "<CODE>01</CODE><DESCRIPTION>Wall paint</DESCRIPTION><GROUP>G1</GROUP>", "<CODE>02</CODE><DESCRIPTION>Door</DESCRIPTION>")
            Ctl(Of ComboBox)(keys, "DatGrp").SelectedItem = "G1"
            Dim grid = Ctl(Of DataGridView)(keys, "DatGrd")
            Assert.Equal({True, False}, {grid.Rows(0).Visible, grid.Rows(1).Visible})
        End Using
    End Sub

    <Fact>
    Public Sub AnnKeyNotImportsAKeyFileWithATitleLineBeforeTheFirstCode()
        Using s As New HostSession({}), host As New Form()
            Dim keys = Palette(s, host)
            Dim key = Path.Combine(s.Folder, "notes.key")
            ' The file starts with a title line before any code. The expected first row holds 101
            ' as the code, the two following plain lines joined by a space, and Walls from the
            ' starred line before the code. The title line adds nothing to that row.
            File.WriteAllLines(key, {"Office keynotes", "**Walls", "**101", "Paint", "finish"})
            RunAnswering(Sub() Ctl(Of ToolStripButton)(keys, "DatImp").PerformClick(), key)
            Dim grid = Ctl(Of DataGridView)(keys, "DatGrd")
            Assert.Equal({"101", "Paint finish", "Walls"}, {CStr(grid(0, 0).Value), CStr(grid(1, 0).Value), CStr(grid(2, 0).Value)})
        End Using
    End Sub

    <Fact>
    Public Sub AnnKeyNotKeepsBlockPlacementWhenAnotherBlockIsChosen()
        ' Two blocks, KEYA and KEYB, each define a KEYNOTE attribute, so either can serve in Block
        ' mode.
        Using s As New HostSession({"BlockTableRecord|40|1|Name=KEYA", "AttributeDefinition|41|40|Layer=0|Tag=KEYNOTE|Prompt=Key|TextString=|Position=0,0,0|Height=1",
                                    "BlockTableRecord|42|1|Name=KEYB", "AttributeDefinition|43|42|Layer=0|Tag=KEYNOTE|Prompt=Key|TextString=|Position=0,0,0|Height=1"}),
              host As New Form()
            Dim keys = Palette(s, host)
            Dim mode = Ctl(Of ComboBox)(keys, "CmdOpt")
            mode.Text = "Block"
            ' Picking another block in the list must leave the mode on Block, not switch it back.
            Ctl(Of ToolStripComboBox)(keys, "BlkLst").SelectedItem = "KEYB"
            Assert.Equal("Block", mode.Text)
            mode.Text = "Mtext"
        End Using
    End Sub
End Class
