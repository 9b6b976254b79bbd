Imports System.Reflection
Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Block and attribute dialogs: each dialog is built (as AppCommands opens it behind the
''' licence gate) on a drawing written here, its controls are set and its OK/Apply does the work.
Public Class BlockDialogTests

    ''' DOOR (described "Entry") holds a line and the attribute definitions NUM and SIZE; inserts 50 and 53
    ''' of DOOR carry NUM 2/4 and SIZE A/B; insert 56 of WINDOW has none; line 62 runs from 0,5 to 10,5.
    Private Shared ReadOnly Drawing As String() = {
        "BlockTableRecord|40|1|Name=DOOR|Comments=Entry",
        "Line|41|40|Layer=0|StartPoint=0,0,0|EndPoint=1,0,0",
        "AttributeDefinition|44|40|Layer=0|Tag=NUM|Prompt=Number|TextString=|Position=0,1,0|Height=1",
        "AttributeDefinition|45|40|Layer=0|Tag=SIZE|Prompt=Size|TextString=|Position=0,2,0|Height=1",
        "BlockTableRecord|42|1|Name=WINDOW",
        "Line|43|42|Layer=0|StartPoint=0,0,0|EndPoint=0,1,0",
        "BlockReference|50||Layer=0|BlockTableRecord=40|Position=5,5,0|ScaleX=1|ScaleY=1|ScaleZ=1",
        "AttributeReference|51|50|Layer=0|Tag=NUM|TextString=2|Position=5,6,0|Height=1",
        "AttributeReference|52|50|Layer=0|Tag=SIZE|TextString=A|Position=5,7,0|Height=1",
        "BlockReference|53||Layer=0|BlockTableRecord=40|Position=15,5,0|ScaleX=1|ScaleY=1|ScaleZ=1",
        "AttributeReference|54|53|Layer=0|Tag=NUM|TextString=4|Position=15,6,0|Height=1",
        "AttributeReference|55|53|Layer=0|Tag=SIZE|TextString=B|Position=15,7,0|Height=1",
        "BlockReference|56||Layer=0|BlockTableRecord=42|Position=20,5,0|ScaleX=1|ScaleY=1|ScaleZ=1",
        "Line|62||Layer=0|StartPoint=0,5,0|EndPoint=10,5,0"}

    ''' <summary>
    ''' Resolves a handle to its ObjectId, passing False so that no id is created for a handle the
    ''' drawing lacks. Tests pass the record numbers of the drawing lines as hex literals, so insert
    ''' 53 is looked up as &amp;H53.
    ''' </summary>
    Private Shared Function Id(db As Database, handle As Long) As ObjectId
        Return db.GetObjectId(False, New Handle(handle), 0)
    End Function

    ''' <summary>
    ''' Returns the entities of the named block definition in the order the record enumerates them.
    ''' Tests use it to count or type-check a definition after a dialog or command has rebuilt it.
    ''' </summary>
    Private Shared Function Block(db As Database, name As String) As List(Of Entity)
        Using tr = db.TransactionManager.StartTransaction()
            Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim btr = DirectCast(tr.GetObject(bt(name), OpenMode.ForRead), BlockTableRecord)
            Return btr.Cast(Of ObjectId)().Select(Function(i) DirectCast(tr.GetObject(i, OpenMode.ForRead), Entity)).ToList()
        End Using
    End Function

    ''' A control, tool-strip item or column of a dialog by its designer name.
    Private Shared Function Fld(Of T)(f As Object, name As String) As T
        ' Reads a property, not a field, and includes non-public members, because VB exposes
        ' designer controls declared WithEvents as properties. For an unknown name GetProperty
        ' returns Nothing, so the GetValue call fails and the test stops there.
        Return DirectCast(f.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(f), T)
    End Function

    ''' <summary>
    ''' Tool-strip items and buttons each have their own PerformClick. Any other control type makes
    ''' the Button cast fail.
    ''' </summary>
    Private Shared Sub Click(f As Object, name As String)
        Dim c = Fld(Of Object)(f, name)
        If TypeOf c Is ToolStripItem Then DirectCast(c, ToolStripItem).PerformClick() Else DirectCast(c, Button).PerformClick()
    End Sub

    ''' Clicks a button of the shown dialog while file dialogs take the answers and other windows (message boxes) are closed.
    Private Shared Sub ClickAnswering(f As Form, name As String, ParamArray answers As String())
        ' The dialog under test is passed as the one window not to close, so only message boxes
        ' and other windows are dismissed. The answers are fed to file dialogs in order.
        DialogAnswers.RunAnswering(Sub() Click(f, name), Sub(w) If w IsNot f Then w.Close(), answers)
    End Sub

    ''' <summary>
    ''' Adds each named item to the box's current selection. It does not clear what was selected
    ''' before.
    ''' </summary>
    Private Shared Sub SelectItems(box As ListBox, ParamArray items As String())
        For Each item In items
            ' IndexOf gives -1 for an item the box does not hold, and SetSelected then throws, so
            ' a misspelt item fails the test here.
            box.SetSelected(box.Items.IndexOf(item), True)
        Next
    End Sub

    ''' Ends an edit of a grid cell as the user would, so the grid's CellEndEdit handler runs.
    Private Shared Sub EditCell(grid As DataGridView, col As Integer, row As Integer, value As String)
        ' The cell must be made current before BeginEdit, because BeginEdit edits the current
        ' cell.
        grid.CurrentCell = grid(col, row)
        grid.BeginEdit(True)
        ' EditingControl only exists between BeginEdit and EndEdit. Its text is what EndEdit
        ' commits to the cell.
        grid.EditingControl.Text = value
        grid.EndEdit()
    End Sub

    ''' <summary>
    ''' Maps the live attributes of an insert by tag, skipping erased ids. Two attributes with the
    ''' same tag would make ToDictionary throw, which is why the twin-tag test reads its attributes
    ''' inline.
    ''' </summary>
    Private Shared Function Attributes(db As Database, insert As Long) As Dictionary(Of String, AttributeReference)
        Using tr = db.TransactionManager.StartTransaction()
            Dim ref = DirectCast(tr.GetObject(Id(db, insert), OpenMode.ForRead), BlockReference)
            Return ref.AttributeCollection.Cast(Of ObjectId)().Where(Function(a) Not a.IsErased) _
                      .Select(Function(a) DirectCast(tr.GetObject(a, OpenMode.ForRead), AttributeReference)).ToDictionary(Function(a) a.Tag)
        End Using
    End Function

    ' ---- attributes

    <Fact>
    Public Sub BlkAttGrdWritesTheEditedGridCellsToTheAttributes()
        ' "50 53 56" answers the pick prompt with all three inserts. WINDOW insert 56 has no
        ' attributes, so only DOOR inserts 50 and 53 make grid rows.
        Using s As New HostSession(Drawing, "50 53 56"), f As New AttGridEdit()
            f.Show()
            Click(f, "SelPik")
            Dim grid = Fld(Of DataGridView)(f, "PrcGrd")
            Assert.Equal(2, grid.RowCount)
            ' Each row's Tag holds the insert's ObjectId. The row for insert 53 is found by handle
            ' rather than by position, since the row order is not asserted.
            Dim row = grid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CType(r.Tag, ObjectId).Handle.Value = &H53).Index
            ' Attribute columns are named by the tag with a leading underscore, so SIZE is column
            ' "_SIZE".
            EditCell(grid, grid.Columns("_SIZE").Index, row, "C")
            Click(f, "Accept")
            ' Attribute 55 is the SIZE of insert 53 and takes the edited value. Attribute 52, the
            ' SIZE of insert 50, keeps A, so only the edited cell is written.
            Assert.Equal("C", Obj(Of AttributeReference)(s.Database, &H55).TextString)
            Assert.Equal("A", Obj(Of AttributeReference)(s.Database, &H52).TextString)
        End Using
    End Sub

    <Fact>
    Public Sub BlkAttGrdShowsEachInsertOnceAfterASecondPick()
        ' Two pick answers are given, one for each SelPik click. The second pick repeats inserts
        ' 50 and 53 and must not add rows for them again.
        Using s As New HostSession(Drawing, "50 53 56", "50 53"), f As New AttGridEdit()
            f.Show()
            Click(f, "SelPik")
            Click(f, "SelPik")
            Assert.Equal(2, Fld(Of DataGridView)(f, "PrcGrd").RowCount)
        End Using
    End Sub

    <Fact>
    Public Sub BlkAttMulMakesTheChosenAttributesMultiline()
        Using s As New HostSession(Drawing), f As New AttMultiline()
            f.Show()
            SelectItems(Fld(Of ListBox)(f, "BlkLst"), "DOOR")
            ' Items of the tag list are written as block|tag. Only NUM of DOOR is chosen.
            SelectItems(Fld(Of ListBox)(f, "SngLst"), "DOOR|NUM")
            Click(f, "Accept")
            ' Definition 44 (NUM) becomes multiline while 45 (SIZE) does not. On insert 50 the NUM
            ' attribute is converted with its value 2 kept, and SIZE is left single-line.
            Assert.True(Obj(Of AttributeDefinition)(s.Database, &H44).IsMTextAttributeDefinition)
            Assert.False(Obj(Of AttributeDefinition)(s.Database, &H45).IsMTextAttributeDefinition)
            Dim atts = Attributes(s.Database, &H50)
            Assert.True(atts("NUM").IsMTextAttribute)
            Assert.Equal("2", atts("NUM").TextString)
            Assert.False(atts("SIZE").IsMTextAttribute)
        End Using
    End Sub

    <Fact>
    Public Sub BlkAttMulConvertsABlockThatDefinesATagTwice()
        ' TWIN defines NUM twice and its insert carries two NUM attributes, both holding 7. This
        ' checks that a repeated tag does not stop the conversion after the first match.
        Using s As New HostSession({"BlockTableRecord|40|1|Name=TWIN",
                                    "AttributeDefinition|44|40|Layer=0|Tag=NUM|Prompt=Number|TextString=|Position=0,1,0|Height=1",
                                    "AttributeDefinition|45|40|Layer=0|Tag=NUM|Prompt=Number|TextString=|Position=0,2,0|Height=1",
                                    "BlockReference|50||Layer=0|BlockTableRecord=40|Position=5,5,0|ScaleX=1|ScaleY=1|ScaleZ=1",
                                    "AttributeReference|51|50|Layer=0|Tag=NUM|TextString=7|Position=5,6,0|Height=1",
                                    "AttributeReference|52|50|Layer=0|Tag=NUM|TextString=7|Position=5,7,0|Height=1"}), f As New AttMultiline()
            f.Show()
            SelectItems(Fld(Of ListBox)(f, "BlkLst"), "TWIN")
            SelectItems(Fld(Of ListBox)(f, "SngLst"), "TWIN|NUM")
            Click(f, "Accept")
            ' Definition 45 is the second NUM, so its conversion shows the duplicate was handled
            ' too.
            Assert.True(Obj(Of AttributeDefinition)(s.Database, &H45).IsMTextAttributeDefinition)
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ref = DirectCast(tr.GetObject(Id(s.Database, &H50), OpenMode.ForRead), BlockReference)
                ' Attributes are read as a list because the Attributes helper would throw on the
                ' repeated tag.
                Dim atts = ref.AttributeCollection.Cast(Of ObjectId)().Where(Function(a) Not a.IsErased).Select(Function(a) DirectCast(tr.GetObject(a, OpenMode.ForRead), AttributeReference)).ToList()
                ' Both attributes survive the conversion, and each is multiline with its value 7
                ' intact.
                Assert.Equal(2, atts.Count)
                Assert.All(atts, Sub(a) Assert.True(a.IsMTextAttribute AndAlso a.TextString = "7"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub BlkAttOrdReordersTheDefinitionAndTheInsertsKeepingValues()
        Using s As New HostSession(Drawing), f As New AttOrder()
            f.Show()
            ' DOOR is the block the combo shows without any choice being made, which is the block
            ' the rest of the test acts on.
            Assert.Equal("DOOR", Fld(Of ComboBox)(f, "BlkLst").Text)
            Fld(Of CheckBox)(f, "RedBlk").Checked = True
            Fld(Of RadioButton)(f, "AttAll").Checked = True
            Dim grid = Fld(Of DataGridView)(f, "AttGrd")
            ' Row 0 holds NUM. Making it current before OrdMdn decides which definition row the
            ' button moves.
            grid.CurrentCell = grid(0, 0)
            Click(f, "OrdMdn")
            Click(f, "Accept")
            ' After the move, record 44 carries SIZE and 45 carries NUM. The records keep their
            ' handles, and their tags are swapped.
            Assert.Equal("SIZE", Obj(Of AttributeDefinition)(s.Database, &H44).Tag)
            Assert.Equal("NUM", Obj(Of AttributeDefinition)(s.Database, &H45).Tag)
            ' On insert 53, record 54 went from NUM 4 to SIZE B and record 55 from SIZE B to NUM
            ' 4, so each value travels with its tag.
            Assert.Equal({"SIZE", "B"}, {Obj(Of AttributeReference)(s.Database, &H54).Tag, Obj(Of AttributeReference)(s.Database, &H54).TextString})
            Assert.Equal({"NUM", "4"}, {Obj(Of AttributeReference)(s.Database, &H55).Tag, Obj(Of AttributeReference)(s.Database, &H55).TextString})
        End Using
    End Sub

    ' Its OK reads the data source through the product's dsdbsjet.exe helper, which is not here: the insert pick is tested.
    <Fact>
    Public Sub BlkAttPopListsTheAttributeTagsOfTheSelectedInserts()
        ' Inserts 50 and 56 are picked. Unchecking FltBlk lets the pick take inserts of any block,
        ' and WINDOW insert 56 adds no tags.
        Using s As New HostSession(Drawing, "50 56"), f As New AttPopulate()
            f.Show()
            Fld(Of CheckBox)(f, "FltBlk").Checked = False
            Click(f, "SelObj")
            Dim tags = Fld(Of ComboBox)(f, "AttLst")
            ' Tags are sorted before comparing because the combo's order is not asserted. NUM is
            ' still expected as the shown text.
            Assert.Equal({"NUM", "SIZE"}, tags.Items.Cast(Of String)().OrderBy(Function(t) t).ToArray())
            Assert.Equal("NUM", tags.Text)
        End Using
    End Sub

    <Fact>
    Public Sub BlkAttEvaSumsTheNumericAttributesOfTheImpliedSelection()
        ' The pane is hosted in a palette and made visible, and it reacts when the editor's
        ' implied selection is set.
        Using s As New HostSession(Drawing), pal As New Bricscad.Windows.PaletteSet("BlkAttEva", Guid.NewGuid()), pane As New AttEvaluation()
            pal.Add("BlkAttEva", pane)
            pal.Visible = True
            ' Setting the implied selection is what fills the grid; no pick prompt is answered in
            ' this test.
            s.Document.Editor.SetImpliedSelection({Id(s.Database, &H50), Id(s.Database, &H53), Id(s.Database, &H56)})
            Dim grid = Fld(Of DataGridView)(pane, "PrcGrd")
            ' Only DOOR|NUM is numeric. SIZE holds A and B, and WINDOW has no attributes, so one
            ' row results.
            Assert.Equal(1, grid.RowCount)
            ' Worked row: count 2; the NUM values 2 and 4 give sum 6, average 3, minimum 2 and
            ' maximum 4, each written with two decimals.
            Assert.Equal({"DOOR", "NUM", "2", "6.00", "3.00", "2.00", "4.00"},
                         grid.Rows(0).Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)).ToArray())
            pal.Close()
        End Using
    End Sub

    <Fact>
    Public Sub BlkAttEvaShowsTheDecimalsSavedInAnEarlierSession()
        ' The stored decimals setting is saved first, with 2 as the default when none exists, so
        ' that it can be restored afterwards.
        Dim old = SupExtRegistry.RegGetValue("ToolPac", "BlkAttEva", "NumDec", "2")
        Try
            SupExtRegistry.RegPutValue("ToolPac", "BlkAttEva", "NumDec", "3")
            Using s As New HostSession(Drawing), pal As New Bricscad.Windows.PaletteSet("BlkAttEva", Guid.NewGuid()), pane As New AttEvaluation()
                pal.Add("BlkAttEva", pane)
                pal.Visible = True
                s.Document.Editor.SetImpliedSelection({Id(s.Database, &H50), Id(s.Database, &H53)})
                ' With three decimals stored, the sum of 2 and 4 in column 3 shows as 6.000.
                Assert.Equal("6.000", CStr(Fld(Of DataGridView)(pane, "PrcGrd")(3, 0).Value))
                pal.Close()
            End Using
        Finally
            ' Restored in Finally so that later tests read the original setting even if an assert
            ' fails.
            SupExtRegistry.RegPutValue("ToolPac", "BlkAttEva", "NumDec", old)
        End Try
    End Sub

    <Fact>
    Public Sub BlkAttEvaFollowsTheSelectionOfADrawingOpenedLater()
        Using s As New HostSession(Drawing), pal As New Bricscad.Windows.PaletteSet("BlkAttEva", Guid.NewGuid()), pane As New AttEvaluation()
            pal.Add("BlkAttEva", pane)
            pal.Visible = True
            ' The second drawing is written with the same lines, so handle 50 exists in it as
            ' well.
            Dim other = IO.Path.Combine(s.Folder, "other.dwg")
            IO.File.WriteAllLines(other, Drawing)
            Dim doc = Bricscad.ApplicationServices.Application.DocumentManager.Open(other)
            doc.Editor.SetImpliedSelection({Id(doc.Database, &H50)})
            ' A row appears for a selection made in a drawing opened after the pane was created.
            Assert.Equal(1, Fld(Of DataGridView)(pane, "PrcGrd").RowCount)
            pal.Close()
        End Using
    End Sub

    ' ---- blocks

    <Fact>
    Public Sub BlkDefMgrReadsDescriptionsFromCsvAndCommitsOnOk()
        Using s As New HostSession(Drawing), f As New BlkDefManager()
            ' The CSV names window in lower case and SHED, which the drawing lacks. The test
            ' expects WINDOW to match and SHED to change nothing.
            Dim csv = Path.Combine(s.Folder, "desc.csv")
            File.WriteAllLines(csv, {"window,Casement", "SHED,none"})
            f.Show()
            ' The CSV path answers the file dialog that TbrDim opens.
            ClickAnswering(f, "TbrDim", csv)
            Click(f, "Accept")
            Assert.Equal("Casement", Obj(Of BlockTableRecord)(s.Database, &H42).Comments)
            ' DOOR is absent from the CSV, so its existing description Entry must survive the
            ' commit.
            Assert.Equal("Entry", Obj(Of BlockTableRecord)(s.Database, &H40).Comments)
        End Using
    End Sub

    <Fact>
    Public Sub BlkDefMgrListsASurveyFootBlockAndReadsACsvEndingInABlankLine()
        ' The drawing holds one block whose Units value is 21, and it must still be listed.
        Using s As New HostSession({"BlockTableRecord|42|1|Name=WINDOW|Units=21"}), f As New BlkDefManager()
            Dim csv = Path.Combine(s.Folder, "desc.csv")
            ' WriteAllLines adds a line break after the empty entry, so the file ends in a blank
            ' line that the reader must skip.
            File.WriteAllLines(csv, {"window,Casement", ""})
            f.Show()
            ClickAnswering(f, "TbrDim", csv)
            Click(f, "Accept")
            Assert.Equal("Casement", Obj(Of BlockTableRecord)(s.Database, &H42).Comments)
        End Using
    End Sub

    <Fact>
    Public Sub BlkDefMgrRenamesABlockByItsCaseOnly()
        Using s As New HostSession(Drawing), f As New BlkDefManager()
            f.Show()
            Dim grid = Fld(Of DataGridView)(f, "PrcGrd")
            ' Row 0, column 0 holds DOOR's name. Any message box raised by the cell edit is closed
            ' so the edit can finish.
            DialogAnswers.RunAnswering(Sub() EditCell(grid, 0, 0, "Door"), Sub(w) If w IsNot f Then w.Close())
            Click(f, "Accept")
            ' The rename changes only letter case, from DOOR to Door.
            Assert.Equal("Door", Obj(Of BlockTableRecord)(s.Database, &H40).Name)
        End Using
    End Sub

    <Fact>
    Public Sub BlkInqRevShowsTheBlockAndWritesItToADrawing()
        Using s As New HostSession(Drawing), f As New BlkReview()
            f.Show()
            Dim list = Fld(Of ListBox)(f, "BlkLst")
            ' Both definitions are listed, with DOOR before WINDOW.
            Assert.Equal({"DOOR", "WINDOW"}, list.Items.Cast(Of String)().ToArray())
            list.SelectedItem = "WINDOW"
            ' Choosing WINDOW in the list gives the picture box an image.
            Assert.NotNull(Fld(Of PictureBox)(f, "PicBox").Image)
            Dim dwg = Path.Combine(s.Folder, "win.dwg")
            ClickAnswering(f, "TbrExp", dwg)
            ' Drawings in these tests are text files of entity lines. The exported file must hold
            ' WINDOW's line ending at 0,1,0.
            Assert.Contains(File.ReadAllLines(dwg), Function(l) l.StartsWith("Line|") AndAlso l.Contains("EndPoint=0,1,0"))
        End Using
    End Sub

    <Fact>
    Public Sub BlkInqRevSavesAJpegNamedImageAsJpeg()
        Using s As New HostSession(Drawing), f As New BlkReview()
            f.Show()
            Dim jpg = Path.Combine(s.Folder, "door.jpeg")
            ' The path ends in .jpeg, which answers the save dialog.
            ClickAnswering(f, "TbrSav", jpg)
            ' The first two bytes must be the JPEG start-of-image marker, so the format follows
            ' the extension.
            Assert.Equal(New Byte() {&HFF, &HD8}, File.ReadAllBytes(jpg).Take(2).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub BlkInsIncInsertsAtEachPointNumberingTheAttribute()
        ' Two points are answered, then an empty answer ends the point loop.
        Using s As New HostSession(Drawing, "1,1", "2,2", ""), f As New BlkInsertIncr()
            f.Show()
            Fld(Of ListBox)(f, "BlkLst").SelectedItem = "DOOR"
            Fld(Of ListBox)(f, "AttLst").SelectedItem = "NUM"
            Fld(Of TextBox)(f, "BegVal").Text = "10"
            Fld(Of TextBox)(f, "IncVal").Text = "5"
            Click(f, "Accept")
            ' Inserts left of X 3 are the new ones, because the drawing's inserts sit at X 5, 15
            ' and 20.
            Dim made = ModelSpace(s.Database).OfType(Of BlockReference)().Where(Function(r) r.Position.X < 3).OrderBy(Function(r) r.Position.X).ToList()
            Assert.Equal(2, made.Count)
            Assert.Equal(New Point3d(2, 2, 0), made(1).Position)
            ' The first insert gets BegVal 10 and the second 10 + 5 = 15.
            Assert.Equal({"10", "15"}, made.Select(Function(r) Attributes(s.Database, r.Handle.Value)("NUM").TextString).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub BlkInsObjPlacesTheBlockAtEachVertexOfTheObjects()
        Using s As New HostSession(Drawing, "62"), f As New BlkInsertOnObj()
            f.Show()
            Fld(Of RadioButton)(f, "InsBlk").Checked = True
            Fld(Of ListBox)(f, "BlkLst").SelectedItem = "WINDOW"
            Click(f, "ObjSel")
            Click(f, "Accept")
            ' Existing WINDOW insert 56 is excluded, so only the placed inserts remain.
            Dim made = ModelSpace(s.Database).OfType(Of BlockReference)().Where(Function(r) r.Name = "WINDOW" AndAlso r.Handle.Value <> &H56).ToList()
            Assert.Equal({New Point3d(0, 5, 0), New Point3d(10, 5, 0)}, made.Select(Function(r) r.Position).OrderBy(Function(p) p.X).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub BlkInsPtsAnswersThePointStyleBlockChosen()
        Using s As New HostSession(Drawing), f As New BlkPoints()
            f.Show()
            ' Pending window messages are processed before the point-style list is used.
            System.Windows.Forms.Application.DoEvents()
            Fld(Of ListBox)(f, "PdmLst").Text = "PDMODE034"
            Click(f, "Accept")
            Assert.Equal(DialogResult.OK, f.DialogResult)
            ' The chosen item PDMODE034 is answered as PT034 through the shared result.
            Assert.Equal("PT034", AppSupport.DiaRes)
        End Using
    End Sub

    ' Its OK reads the table through the product's dsdbsjet.exe helper, which is not here: the rule that needs a block is tested.
    <Fact>
    Public Sub BlkInsPlcRefusesADrawingWithoutBlocks()
        ' This drawing holds a line and no block definitions.
        Using s As New HostSession({"Line|62||Layer=0|StartPoint=0,5,0|EndPoint=10,5,0"})
            ' RunAnswering returns the texts of the windows it met. The dialog is expected to
            ' refuse with a message rather than open.
            Dim seen = DialogAnswers.RunAnswering(Sub() Bricscad.ApplicationServices.Application.ShowModalDialog(New BlkPlace()))
            Assert.Contains(seen, Function(w) w.Contains("No Blocks Found!"))
        End Using
    End Sub

    <Fact>
    Public Sub BlkLegGenDrawsATableCountingTheChosenBlocks()
        ' "0,0" answers the table's insertion point.
        Using s As New HostSession(Drawing, "0,0"), f As New BlkLegend()
            f.Show()
            Fld(Of CheckBox)(f, "FldSym").Checked = False
            Fld(Of CheckBox)(f, "FldNam").Checked = True
            Fld(Of CheckBox)(f, "FldCnt").Checked = True
            Fld(Of CheckBox)(f, "FldDes").Checked = True
            Click(f, "Accept")
            Dim tbl = ModelSpace(s.Database).OfType(Of Table)().Single()
            ' Each table row is joined as comma-separated cell texts for the asserts below.
            Dim cells = Enumerable.Range(0, tbl.Rows.Count).Select(Function(r) String.Join(",", Enumerable.Range(0, tbl.Columns.Count).Select(Function(c) tbl.Cells(r, c).TextString))).ToList()
            ' The columns are count, name and description. DOOR has two inserts, 50 and 53, and
            ' WINDOW one, with an empty description.
            Assert.Contains("2,DOOR,Entry", cells)
            Assert.Contains("1,WINDOW,", cells)
        End Using
    End Sub

    <Fact>
    Public Sub BlkMulDetErasesTheTickedBlockAndItsInsertsFromTheDrawingFiles()
        ' The list file lives in the Data folder beside the ToolPac assembly.
        Dim list = Path.Combine(Path.GetDirectoryName(GetType(AppCommands).Assembly.Location), "Data", "BlkDetach.dat")
        Using s As New HostSession(Drawing), f As New BlkDetach()
            ' job.dwg is a copy of the session drawing, so this test changes the copy only.
            File.Copy(Path.Combine(s.Folder, "test.dwg"), Path.Combine(s.Folder, "job.dwg"))
            Try
                f.Show()
                Fld(Of DataGridView)(f, "PrcGrd").Rows.Add("job.dwg", s.Folder)
                ' The ticked name is in lower case, and DOOR is expected to match it.
                Fld(Of DataGridView)(f, "DetGrd").Rows.Add(True, "door")
                Click(f, "Accept")
            Finally
                ' The list file is removed even when Accept throws, so it does not carry into
                ' other tests.
                File.Delete(list)
            End Try
            Using job As New Database(False, True)
                ' The processed copy is read back into a fresh database, separate from the session
                ' drawing.
                job.ReadDwgFile(Path.Combine(s.Folder, "job.dwg"), FileShare.Read, False, "")
                Using tr = job.TransactionManager.StartTransaction()
                    Assert.False(DirectCast(tr.GetObject(job.BlockTableId, OpenMode.ForRead), BlockTable).Has("DOOR"))
                End Using
                ' DOOR insert 50 is erased and WINDOW insert 56 is kept.
                Assert.True(Obj(Of BlockReference)(job, &H50).IsErased)
                Assert.False(Obj(Of BlockReference)(job, &H56).IsErased)
            End Using
            ' A .bak copy of the processed drawing is left beside it.
            Assert.True(File.Exists(Path.Combine(s.Folder, "job.bak")))
        End Using
    End Sub

    <Fact>
    Public Sub BlkMulWrtWritesEachCheckedBlockToItsOwnDrawing()
        Using s As New HostSession(Drawing), f As New BlkMultiWrite()
            f.Show()
            Fld(Of TextBox)(f, "FolNam").Text = s.Folder
            Dim list = Fld(Of CheckedListBox)(f, "ObjLst")
            ' Only WINDOW is checked, so only WINDOW.dwg may be written.
            list.SetItemChecked(list.Items.IndexOf("WINDOW"), True)
            Click(f, "Accept")
            Assert.False(File.Exists(Path.Combine(s.Folder, "DOOR.dwg")))
            ' The written file must hold WINDOW's line ending at 0,1,0.
            Assert.Contains(File.ReadAllLines(Path.Combine(s.Folder, "WINDOW.dwg")), Function(l) l.StartsWith("Line|") AndAlso l.Contains("EndPoint=0,1,0"))
        End Using
    End Sub

    <Fact>
    Public Sub BlkRedProRedefinesTheListedBlocksFromTheirFiles()
        Using s As New HostSession(Drawing), f As New BlkRedefine()
            Dim dwg = Path.Combine(s.Folder, "round.dwg")
            ' round.dwg holds one circle of radius 3.
            File.WriteAllLines(dwg, {"Circle|30||Layer=0|Center=0,0,0|Radius=3"})
            Dim red = Path.Combine(s.Folder, "list.red")
            ' Each list line is block,drawing path.
            File.WriteAllLines(red, {"WINDOW," & dwg})
            f.Show()
            ' The list file answers the open dialog behind TbrLod.
            ClickAnswering(f, "TbrLod", red)
            Click(f, "Accept")
            ' Single() shows WINDOW's old line was replaced, not kept beside the circle.
            Dim circle = Assert.IsType(Of Circle)(Block(s.Database, "WINDOW").Single())
            Assert.Equal(3.0, circle.Radius)
        End Using
    End Sub

    <Fact>
    Public Sub BlkRedProSkipsABlankRowAndReadsAPathWithAComma()
        Using s As New HostSession(Drawing), f As New BlkRedefine()
            ' The drawing path itself contains a comma, so the list line must split at the first
            ' comma only.
            Dim dwg = Path.Combine(s.Folder, "round, large.dwg")
            File.WriteAllLines(dwg, {"Circle|30||Layer=0|Center=0,0,0|Radius=3"})
            Dim red = Path.Combine(s.Folder, "list.red")
            File.WriteAllLines(red, {"WINDOW," & dwg})
            f.Show()
            ClickAnswering(f, "TbrLod", red)
            ' An empty grid row is added before Accept and must be skipped.
            Fld(Of DataGridView)(f, "PrcGrd").Rows.Add()
            Click(f, "Accept")
            Assert.IsType(Of Circle)(Block(s.Database, "WINDOW").Single())
        End Using
    End Sub

    <Fact>
    Public Sub BlkSelAttSelectsTheInsertsWhoseAttributeMatches()
        Using s As New HostSession(Drawing), f As New BlkSelectAtt()
            f.Show()
            SelectItems(Fld(Of ListBox)(f, "BlkLst"), "DOOR")
            SelectItems(Fld(Of ListBox)(f, "TagLst"), "NUM")
            ' Worked case: DOOR inserts where NUM > 3. Insert 50 has 2 and fails, insert 53 has 4
            ' and passes.
            Fld(Of ComboBox)(f, "OptLst").Text = ">"
            Fld(Of TextBox)(f, "FndVal").Text = "3"
            Click(f, "PrcAdd")
            Click(f, "MakSel")
            Assert.Contains("(1) Objects Selected", s.Output)
            ' Exactly insert 53 is left as the implied selection.
            Assert.Equal({&H53L}, s.Document.Editor.SelectImplied().Value.GetObjectIds().Select(Function(i) i.Handle.Value).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub BlkSumRepCountsTheSelectedInsertsPerBlock()
        Using s As New HostSession(Drawing, "50 53 56"), f As New BlkSumReport()
            f.Show()
            Click(f, "SelObj")
            Dim rows = Fld(Of DataGridView)(f, "PrcGrd").Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join(",", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)))).ToArray()
            ' Rows are count, name, an empty third column and description: two DOOR inserts with
            ' Entry and one WINDOW insert with none.
            Assert.Equal({"2,DOOR,,Entry", "1,WINDOW,,"}, rows)
        End Using
    End Sub

    <Fact>
    Public Sub BlkVisStdReplacesTheDynamicInsertWithABlockOfItsVisibility()
        ' Insert 57 uses anonymous record *U5, a line to 2,0,0, and names DOOR as its dynamic
        ' block with the visibility value Open.
        Dim lines = Drawing.Concat({"BlockTableRecord|46|1|Name=*U5", "Line|47|46|Layer=0|StartPoint=0,0,0|EndPoint=2,0,0",
                                    "BlockReference|57||Layer=0|BlockTableRecord=46|DynamicBlock=40|Position=30,0,0|DynPropNames=Visibility|DynPropValues=0:s:Open"}).ToArray()
        Using s As New HostSession(lines, "57")
            DialogAnswers.RunAnswering(AddressOf BlkCmdUtils.DynVisToStd,
                                       Sub(w)
                                           ' The proposed name is the block name followed by the
                                           ' visibility value: DOOR + Open gives DOOROpen.
                                           Assert.Equal("DOOROpen", Fld(Of TextBox)(w, "TxtBox").Text)
                                           Click(w, "Accept")
                                       End Sub)
            ' The dynamic insert is erased and replaced by a DOOROpen insert at the same point.
            Assert.True(Obj(Of BlockReference)(s.Database, &H57).IsErased)
            Dim ref = ModelSpace(s.Database).OfType(Of BlockReference)().Single(Function(r) r.Name = "DOOROpen")
            Assert.Equal(New Point3d(30, 0, 0), ref.Position)
            ' DOOROpen copies the geometry of *U5, a line to 2,0,0, not DOOR's line to 1,0,0.
            Assert.Equal(New Point3d(2, 0, 0), DirectCast(Block(s.Database, "DOOROpen").Single(), Line).EndPoint)
        End Using
    End Sub

    <Fact>
    Public Sub BlkVisStdKeepsTheDefinitionThatAnUnmodifiedDynamicInsertShares()
        ' Here insert 57 points straight at DOOR's own record 40, as an unmodified dynamic insert
        ' does.
        Dim lines = Drawing.Concat({"BlockReference|57||Layer=0|BlockTableRecord=40|DynamicBlock=40|Position=30,0,0|DynPropNames=Visibility|DynPropValues=0:s:Open"}).ToArray()
        Using s As New HostSession(lines, "57")
            DialogAnswers.RunAnswering(AddressOf BlkCmdUtils.DynVisToStd, Sub(w) Click(w, "Accept"))
            ' DOOR keeps its line and two attribute definitions, and DOOROpen gets a copy of all
            ' three rather than taking them.
            Assert.Equal(3, Block(s.Database, "DOOR").Count)
            Assert.Equal(3, Block(s.Database, "DOOROpen").Count)
        End Using
    End Sub

    ' ---- data links: the grid and its link records run without an OLE DB provider (Mono has none)

    <Fact>
    Public Sub BlkDatMgrStoresTheLinkRowsInTheDrawing()
        Using s As New HostSession(Drawing), f As New BlkDataLinkMgr()
            Dim mdb = Path.Combine(s.Folder, "parts.mdb")
            ' The grid is driven inside RunAnswering so that the .mdb path can answer a file
            ' dialog and other windows are closed.
            DialogAnswers.RunAnswering(Sub()
                                           f.Show()
                                           System.Windows.Forms.Application.DoEvents()
                                           Click(f, "RowAdd")
                                           Dim grid = Fld(Of DataGridView)(f, "PrcGrd")
                                           ' Columns 1 to 3 take block, tag and table. Column 0 is
                                           ' left unset here.
                                           grid(1, 0).Value = "DOOR" : grid(2, 0).Value = "NUM" : grid(3, 0).Value = "Doors"
                                           Click(f, "Accept")
                                       End Sub, Sub(w) If w IsNot f Then w.Close(), mdb)
            Dim typ As Array = Nothing, data As Array = Nothing
            ' The record is stored under DSTP_DATABLOCK with the key parts, the .mdb file name
            ' without its extension.
            Assert.True(GenOther.XRecordGetX("DSTP_DATABLOCK", "parts", typ, data))
            ' The stored values are 1.0, then block, tag and table, then a Jet connection string
            ' naming the chosen file.
            Assert.Equal({"1.0", "DOOR", "NUM", "Doors", "Provider=Microsoft.Jet.OLEDB.4.0; Data Source='" & mdb & "';"}, data.Cast(Of Object)().Select(Function(v) CStr(v)).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub BlkDatMgrAddsADataSourceBesideARowWithoutAName()
        Using s As New HostSession(Drawing), f As New BlkDataLinkMgr()
            Dim grid = Fld(Of DataGridView)(f, "PrcGrd")
            DialogAnswers.RunAnswering(Sub()
                                           f.Show()
                                           System.Windows.Forms.Application.DoEvents()
                                           ' A blank row is added first, so the data source has to
                                           ' be added beside it.
                                           grid.Rows.Add()
                                           Click(f, "RowAdd")
                                       End Sub, Sub(w) If w IsNot f Then w.Close(), Path.Combine(s.Folder, "parts.mdb"))
            ' The source name parts goes into column 0 of the new second row.
            Assert.Equal("parts", grid(0, 1).Value)
        End Using
    End Sub
End Class
