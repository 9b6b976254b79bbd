' Drives the attribute-populate, block-place and plot mail-merge dialogs against a CSV table, and
' checks what each one writes into the drawing or shows. Each test opens a host session on drawing
' rows and shows its dialog. PickCsv then writes rooms.csv into the session folder and answers the
' dialog's file pick with it, and clicking TblRet lists the tables of that source. Inserts reads
' the result back as one string per model-space insert, so each expected value is a position
' followed by tag=value pairs.
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Dialogs that read a table through the database helper (the stand-in stubs/dsdbsjet reads .csv files):
''' each dialog is built as AppCommands opens it behind the licence gate, its file comes from the file dialog.
Public Class DatabaseTests

    ''' DOOR holds the attribute definitions NUM and SIZE; inserts 50 and 53 of DOOR carry NUM 2/4 and SIZE A/B.
    Private Shared ReadOnly Drawing As String() = {
        "BlockTableRecord|40|1|Name=DOOR",
        "AttributeDefinition|44|40|Layer=0|Tag=NUM|Prompt=Number|TextString=|Position=0,1,0|Height=1",
        "AttributeDefinition|45|40|Layer=0|Tag=SIZE|Prompt=Size|TextString=|Position=0,2,0|Height=1",
        "BlockReference|50||Layer=0|BlockTableRecord=40|Position=5,5,0|ScaleX=1|ScaleY=1|ScaleZ=1",
        "AttributeReference|51|50|Layer=0|Tag=NUM|TextString=2|Position=5,6,0|Height=1",
        "AttributeReference|52|50|Layer=0|Tag=SIZE|TextString=A|Position=5,7,0|Height=1",
        "BlockReference|53||Layer=0|BlockTableRecord=40|Position=15,5,0|ScaleX=1|ScaleY=1|ScaleZ=1",
        "AttributeReference|54|53|Layer=0|Tag=NUM|TextString=4|Position=15,6,0|Height=1",
        "AttributeReference|55|53|Layer=0|Tag=SIZE|TextString=B|Position=15,7,0|Height=1"}

    ''' Writes the table, then picks it in the dialog's file dialog by clicking the button `pick`.
    Private Shared Function PickCsv(s As HostSession, f As Form, pick As Action, ParamArray lines As String()) As String
        Dim csv = Path.Combine(s.Folder, "rooms.csv")
        File.WriteAllLines(csv, lines)
        ' Every window other than the dialog under test that opens during the pick is closed, and
        ' the path is passed as the answer to the file prompt.
        DialogAnswers.RunAnswering(pick, Sub(w) If w IsNot f Then w.Close(), csv)
        Return csv
    End Function

    ''' Attribute tag -> value of each insert of model space, in handle order.
    Private Shared Function Inserts(db As Database) As List(Of String)
        ' The transaction only reads and is never committed, so disposing it leaves the database
        ' unchanged.
        Using tr = db.TransactionManager.StartTransaction()
            Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForRead), BlockTableRecord)
            ' Entities that are not inserts are skipped. Before any write, insert 50 yields
            ' "(5,5,0) NUM=2 SIZE=A".
            Return ms.Cast(Of ObjectId)().Select(Function(i) tr.GetObject(i, OpenMode.ForRead)).OfType(Of BlockReference)().
                Select(Function(b) b.Position.ToString() & " " & String.Join(" ", b.AttributeCollection.Cast(Of ObjectId)().
                    Select(Function(a) DirectCast(tr.GetObject(a, OpenMode.ForRead), AttributeReference)).Select(Function(a) a.Tag & "=" & a.TextString))).ToList()
        End Using
    End Function

    <Fact>
    Public Sub BlkAttPopWritesTheTableRowOfEachInsertsKeyIntoItsAttributes()
        Using s As New HostSession(Drawing, "50 53"), f As New AttPopulate()
            f.Show()
            f.FltBlk.Checked = False
            f.SelObj.PerformClick()
            ' The key column NUM matches row "2,NARROW" to insert 50 and row "4,WIDE" to insert
            ' 53. The quotes around NARROW are dropped, as the expected SIZE shows.
            PickCsv(s, f, Sub() f.FilSel.PerformClick(), "NUM,SIZE", "4,WIDE", "2,""NARROW""")
            f.TblRet.PerformClick()
            ' The table takes the file's name without its extension.
            Assert.Equal("rooms", f.TblLst.Text)
            f.Accept.PerformClick()
            Assert.Equal({"(5,5,0) NUM=2 SIZE=NARROW", "(15,5,0) NUM=4 SIZE=WIDE"}, Inserts(s.Database))
        End Using
    End Sub

    <Fact>
    Public Sub BlkAttPopMatchesTheKeyAndTheColumnNamesWhateverTheirCase()
        Using s As New HostSession(Drawing, "50 53"), f As New AttPopulate()
            f.Show()
            f.FltBlk.Checked = False
            f.SelObj.PerformClick()
            f.AttLst.Text = "SIZE"
            ' Lower-case "a" matches insert 50's SIZE=A, so its NUM becomes 7 and its SIZE takes
            ' the table's spelling. Insert 53, whose B has no row, keeps its values.
            PickCsv(s, f, Sub() f.FilSel.PerformClick(), "size,num", "a,7")
            f.TblRet.PerformClick()
            f.Accept.PerformClick()
            Assert.Equal({"(5,5,0) NUM=7 SIZE=a", "(15,5,0) NUM=4 SIZE=B"}, Inserts(s.Database))
        End Using
    End Sub

    <Fact>
    Public Sub BlkInsPlcInsertsTheBlockAtEachRowsCoordinates()
        ' Only the DOOR definition and its two attribute definitions are kept, so model space
        ' starts with no inserts.
        Using s As New HostSession(Drawing.Take(3).ToArray()), f As New BlkPlace()
            f.Show()
            PickCsv(s, f, Sub() f.FilSel.PerformClick(), "XCOORD,YCOORD,SCALE,NUM", "10,20,2,7", "30,40,1,9")
            f.TblRet.PerformClick()
            ' Reading the table fills in the block name and sets the coordinate and scale fields
            ' to the column names in brackets.
            Assert.Equal({"DOOR", "[XCOORD]", "[YCOORD]", "[SCALE]"}, {f.BlkNam.Text, f.BlkHor.Text, f.BlkVer.Text, f.BlkScl.Text})
            f.Accept.PerformClick()
            ' Each row gives one insert at its X and Y with Z of 0. NUM comes from its column, and
            ' SIZE, which has no column, stays empty.
            Assert.Equal({"(10,20,0) NUM=7 SIZE=", "(30,40,0) NUM=9 SIZE="}, Inserts(s.Database))
        End Using
    End Sub

    <Fact>
    Public Sub BlkInsPlcTakesATableWithoutBlocksAndASourceWithoutTables()
        ' The drawing holds only a line and no block definition.
        Using s As New HostSession({"Line|62||Layer=0|StartPoint=0,5,0|EndPoint=10,5,0"}), f As New BlkPlace()
            ' Any window other than the dialog that appears while it opens is closed, so the test
            ' can go on.
            DialogAnswers.RunAnswering(Sub() f.Show(), Sub(w) If w IsNot f Then w.Close())
            PickCsv(s, f, Sub() f.FilSel.PerformClick(), "XCOORD,YCOORD", "10,20")
            f.TblRet.PerformClick()
            Assert.Equal("rooms", f.TblLst.Text)
            ' An empty file named .mdb serves as a source with no tables, and reading it must
            ' empty the list rather than fail.
            f.FilNam.Text = Path.Combine(s.Folder, "empty.mdb")
            File.WriteAllText(f.FilNam.Text, "")
            f.TblRet.PerformClick()
            Assert.Empty(f.TblLst.Items)
        End Using
    End Sub

    <Fact>
    Public Sub GenPltMrgDialogShowsTheChosenTableAndOffersItsFields()
        Using s As New HostSession(Drawing), f As New PlotMailMerge()
            f.Show()
            ' The dialog's controls are not public, so they are read by reflection as non-public
            ' instance properties.
            Dim fld = Function(name As String) f.GetType().GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f)
            PickCsv(s, f, Sub() DirectCast(fld("TbrOpn"), ToolStripButton).PerformClick(), "NUM,SIZE", "4,WIDE", "2,NARROW")
            Dim grid = DirectCast(fld("PrcGrd"), DataGridView)
            ' Rows keep the file's order, each shown as its first cell then its second.
            Assert.Equal({"4 WIDE", "2 NARROW"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(0).Value & " " & r.Cells(1).Value).ToArray())
            ' The field list offers the header names in column order.
            Assert.Equal({"NUM", "SIZE"}, DirectCast(fld("PltFld"), ComboBox).Items.Cast(Of String)().ToArray())
        End Using
    End Sub
End Class
