Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Block, attribute and xref commands: each runs its own code behind the licence gate
''' against a drawing written here, with prompt answers on standard input.
Public Class BlockTests

    ''' DOOR holds a line and the attribute definition NUM; insert 50 carries attribute 51, insert 52 none.
    Private Shared ReadOnly AttDrawing As String() = {
        "BlockTableRecord|40|1|Name=DOOR",
        "Line|41|40|Layer=0|StartPoint=0,0,0|EndPoint=1,0,0",
        "AttributeDefinition|44|40|Layer=0|Tag=NUM|Prompt=Number|TextString=|Position=0,1,0|Height=1",
        "BlockTableRecord|42|1|Name=WINDOW",
        "Line|43|42|Layer=0|StartPoint=0,0,0|EndPoint=0,1,0",
        "BlockReference|50||Layer=0|BlockTableRecord=40|Position=5,5,0|ScaleX=2|ScaleY=2|ScaleZ=2",
        "AttributeReference|51|50|Layer=0|Tag=NUM|TextString=old|Position=5,7,0|Height=1",
        "BlockReference|52||Layer=0|BlockTableRecord=42|Position=20,5,0|ScaleX=1|ScaleY=1|ScaleZ=1",
        "DBText|60||Layer=0|TextString=A-101|Position=6,5,0|Height=1",
        "DBText|61||Layer=0|TextString=far away|Position=50,50,0|Height=1",
        "Line|62||Layer=0|StartPoint=0,5,0|EndPoint=10,5,0"}

    ''' Runs a command while a timer answers the pick list (GenSelectCls) with the given items and OK.
    Private Shared Sub RunPicking(command As Action, ParamArray items As String())
        ' A Windows Forms timer ticks on the UI thread, so it fires while the command's modal pick
        ' list runs. Each tick answers every open pick list, and the timer is disposed once the
        ' command returns.
        Using t As New Timer() With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   For Each f In System.Windows.Forms.Application.OpenForms.OfType(Of GenSelectCls)().ToList()
                                       ' Find searches nested controls as well, and [0] assumes
                                       ' the list box exists.
                                       Dim box = DirectCast(f.Controls.Find("LstBox", True)(0), ListBox)
                                       ' Clearing first keeps a default selection from being added
                                       ' to the chosen items.
                                       box.ClearSelected()
                                       For Each item In items
                                           box.SetSelected(box.Items.IndexOf(item), True)
                                       Next
                                       DirectCast(f.Controls.Find("Accept", True)(0), Button).PerformClick()
                                   Next
                               End Sub
            t.Start()
            command()
        End Using
    End Sub

    ' ---- attributes

    <Fact>
    Public Sub BlkAttAcqFillsTheAttributeFromTheNearestTextInTheRadius()
        ' "2" answers the search radius and "50" the insert. Text 60 at 6,5 lies near the insert,
        ' while text 61 at 50,50 is far outside the radius.
        Using s As New HostSession(AttDrawing, "2", "50")
            AttCmdUtils.AttrAcquire()
            Assert.Equal("A-101", Obj(Of AttributeReference)(s.Database, &H51).TextString)
        End Using
    End Sub

    <Fact>
    Public Sub BlkAttElvSetsTheElevationOfTheAttributes()
        Using s As New HostSession(AttDrawing, "50", "7.5")
            AttCmdUtils.AttrElevate()
            ' Only Z changes, to 7.5. The attribute keeps its X and Y of 5,7.
            Assert.Equal(New Point3d(5, 7, 7.5), Obj(Of AttributeReference)(s.Database, &H51).Position)
        End Using
    End Sub

    <Fact>
    Public Sub BlkAttMovMovesThePickedAttributeByTheDrag()
        ' "51@5,7" picks attribute 51 at point 5,7, and 8,9 ends the drag, moving it by 3,2.
        Using s As New HostSession(AttDrawing, "51@5,7", "8,9")
            AttCmdUtils.AttrMove()
            Assert.Equal(New Point3d(8, 9, 0), Obj(Of AttributeReference)(s.Database, &H51).Position)
            ' The owning insert stays at 5,5; only the attribute moved.
            Assert.Equal(New Point3d(5, 5, 0), Obj(Of BlockReference)(s.Database, &H50).Position)
        End Using
    End Sub

    ' ---- blocks

    <Fact>
    Public Sub BlkBrkInsBreaksTheLineAtTheInsertPoint()
        Using s As New HostSession(AttDrawing, "50")
            BlkCmdUtils.BreatAtPoint()
            Assert.True(Obj(Of Line)(s.Database, &H62).IsErased)
            Dim pieces = ModelSpace(s.Database).OfType(Of Line)().ToList()
            Assert.Equal(2, pieces.Count)
            Assert.Contains(pieces, Function(l) l.EndPoint.IsEqualTo(New Point3d(5, 5, 0)) OrElse l.StartPoint.IsEqualTo(New Point3d(5, 5, 0)))
        End Using
    End Sub

    <Fact>
    Public Sub BlkMakAnoTurnsTheSelectionIntoAnAnonymousInsert()
        ' "62" selects the line and "0,5" is the base point, which becomes the insert's position.
        Using s As New HostSession(AttDrawing, "62", "0,5")
            BlkCmdUtils.MakeAnonymous()
            Assert.True(Obj(Of Line)(s.Database, &H62).IsErased)
            Dim ref = ModelSpace(s.Database).OfType(Of BlockReference)().Single(Function(r) r.Name.StartsWith("*"))
            Assert.Equal(New Point3d(0, 5, 0), ref.Position)
            Dim ext = ref.GeometricExtents
            ' The extents still end at 10,5, so the geometry stays where the line was.
            Assert.Equal(New Point3d(10, 5, 0), ext.MaxPoint)
        End Using
    End Sub

    <Fact>
    Public Sub BlkSclInsScalesTheInsertsAboutTheirPosition()
        Using s As New HostSession(AttDrawing, "52", "3")
            BlkCmdUtils.Scale()
            Dim ref = Obj(Of BlockReference)(s.Database, &H52)
            Assert.Equal(3.0, ref.ScaleFactors.X, 6)
            ' Scaling by 3 is about the insert point, so the position stays at 20,5.
            Assert.Equal(New Point3d(20, 5, 0), ref.Position)
        End Using
    End Sub

    <Fact>
    Public Sub BlkSclCpyGivesTheInsertsTheScaleOfTheSource()
        Using s As New HostSession(AttDrawing, "50", "52")
            BlkCmdUtils.ScaleCopy()
            ' Source insert 50 has scale 2, which target 52 takes.
            Assert.Equal(2.0, Obj(Of BlockReference)(s.Database, &H52).ScaleFactors.X, 6)
        End Using
    End Sub

    <Fact>
    Public Sub BlkExpMinExplodesTheMatrixIntoSingleInserts()
        ' The matrix has 2 rows by 3 columns, with row spacing 10 and column spacing 5, at 100,0.
        Dim lines = AttDrawing.Concat({"MInsertBlock|70||Layer=0|BlockTableRecord=42|Position=100,0,0|Rows=2|Columns=3|RowSpacing=10|ColumnSpacing=5"}).ToArray()
        Using s As New HostSession(lines, "70")
            BlkCmdUtils.Minsert()
            Assert.Contains("DS> Total of (6) Inserts Created", s.Output)
            Dim made = ModelSpace(s.Database).OfType(Of BlockReference)().Where(Function(r) r.Name = "WINDOW" AndAlso r.Position.X >= 100).ToList()
            Assert.Equal(6, made.Count)
            ' Worked point: column 2 and row 1 give 100 + 2 × 5 = 110 and 0 + 1 × 10 = 10.
            Assert.Contains(made, Function(r) r.Position.IsEqualTo(New Point3d(110, 10, 0)))
        End Using
    End Sub

    <Fact>
    Public Sub BlkNesLstListsThePickedNestedEntity()
        Using s As New HostSession(AttDrawing, "50/41")
            BlkCmdUtils.NesteList()
            ' The output is upper-cased so the check ignores letter case.
            Assert.Contains("LINE", s.Output.ToUpperInvariant())
        End Using
    End Sub

    <Fact>
    Public Sub BlkUpdInsReinsertsTheInsertKeepingItsAttributes()
        Using s As New HostSession(AttDrawing, "50")
            BlkCmdUtils.ReInsert()
            Assert.True(Obj(Of BlockReference)(s.Database, &H50).IsErased)
            Dim ref = ModelSpace(s.Database).OfType(Of BlockReference)().Single(Function(r) r.Name = "DOOR")
            Assert.Equal(New Point3d(5, 5, 0), ref.Position)
            ' The new insert carries NUM "old" over from the erased one.
            Assert.Equal("old", ref.GetAttributes()("NUM"))
        End Using
    End Sub

    <Fact>
    Public Sub BlkInsSngInsertsThePickedBlockAtEachPoint()
        ' The two points place two WINDOW inserts, and the empty answer ends the loop.
        Using s As New HostSession(AttDrawing, "1,1", "2,2", "")
            RunPicking(AddressOf BlkCmdUtils.InsertSingle, "WINDOW")
            Dim made = ModelSpace(s.Database).OfType(Of BlockReference)().Where(Function(r) r.Name = "WINDOW").ToList()
            ' Three WINDOW inserts: the existing insert 52 plus the two placed ones.
            Assert.Equal(3, made.Count)
            Assert.Contains(made, Function(r) r.Position.IsEqualTo(New Point3d(2, 2, 0)))
        End Using
    End Sub

    <Fact>
    Public Sub BlkInsMulInsertsEachChosenBlockOnce()
        ' Blocks take the points in the order chosen: DOOR at 1,1 and WINDOW at 2,2.
        Using s As New HostSession(AttDrawing, "1,1", "2,2")
            RunPicking(AddressOf BlkCmdUtils.InsertMulti, "DOOR", "WINDOW")
            Dim made = ModelSpace(s.Database).OfType(Of BlockReference)().ToList()
            Assert.Contains(made, Function(r) r.Name = "DOOR" AndAlso r.Position.IsEqualTo(New Point3d(1, 1, 0)))
            Assert.Contains(made, Function(r) r.Name = "WINDOW" AndAlso r.Position.IsEqualTo(New Point3d(2, 2, 0)))
        End Using
    End Sub

    <Fact>
    Public Sub BlkRepInsReplacesTheInsertsWithTheChosenBlock()
        Using s As New HostSession(AttDrawing, "52")
            RunPicking(AddressOf BlkCmdUtils.Replacement, "DOOR")
            ' The replacement sits at insert 52's point, 20,5.
            Dim ref = ModelSpace(s.Database).OfType(Of BlockReference)().Single(Function(r) r.Position.IsEqualTo(New Point3d(20, 5, 0)))
            Assert.Equal("DOOR", ref.Name)
        End Using
    End Sub

    <Fact>
    Public Sub BlkLayAttPutsTheInsertOnTheLayerNamedByTheAttribute()
        Using s As New HostSession(AttDrawing, "50 52")
            RunPicking(AddressOf BlkCmdUtils.LayerByAttr, "NUM")
            ' Insert 50's NUM value is old, which names its layer. Insert 52 has no attributes and
            ' stays on layer 0.
            Assert.Equal("old", Obj(Of BlockReference)(s.Database, &H50).Layer)
            Assert.Equal("0", Obj(Of BlockReference)(s.Database, &H52).Layer)
        End Using
    End Sub

    ' ---- xrefs

    <Fact>
    Public Sub XrfLayCmpSavesTheXrefLayersAndReportsWhatChanged()
        ' \| escapes the pipe inside a layer name, since | separates fields. The answers are Save,
        ' then Compare with List.
        Dim lines = {"LayerTableRecord|60|2|Name=SITE\|WALL", "LayerTableRecord|61|2|Name=SITE\|DOOR", "LayerTableRecord|62|2|Name=NOTES"}
        Using s As New HostSession(lines, "Save", "Compare", "List")
            ' The first call saves the layer set; the second compares against it after the table
            ' has changed.
            XrefCmdUtils.LayerCompare()
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim lt = DirectCast(tr.GetObject(s.Database.LayerTableId, OpenMode.ForWrite), LayerTable)
                lt.Add(New LayerTableRecord() With {.Name = "SITE|ROOF"})
                DirectCast(tr.GetObject(lt("SITE|DOOR"), OpenMode.ForWrite), LayerTableRecord).Erase()
                tr.Commit()
            End Using
            XrefCmdUtils.LayerCompare()
            Assert.Matches("Added\s+SITE\|ROOF", s.Output)
            Assert.Matches("Removed\s+SITE\|DOOR", s.Output)
            ' SITE|WALL did not change, so it is not reported.
            Assert.DoesNotMatch("(Added|Removed)\s+SITE\|WALL", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub XrfPurUnuDetachesOnlyTheXrefsWithoutInserts()
        ' SITE has no insert, while GRID is used by insert 50.
        Dim lines = {"BlockTableRecord|40|1|Name=SITE|PathName=site.dwg",
                     "BlockTableRecord|42|1|Name=GRID|PathName=grid.dwg",
                     "BlockReference|50||Layer=0|BlockTableRecord=42|Position=0,0,0"}
        Using s As New HostSession(lines)
            XrefCmdUtils.PurgeUnused()
            Assert.Contains("DS> Xref [SITE] Unreferenced ... Detaching", s.Output)
            Assert.True(Obj(Of BlockTableRecord)(s.Database, &H40).IsErased)
            Assert.False(Obj(Of BlockTableRecord)(s.Database, &H42).IsErased)
        End Using
    End Sub

    <Fact>
    Public Sub BlkRedQuiRedefinesTheChosenBlockFromItsDrawingFile()
        Using s As New HostSession(AttDrawing)
            ' The block's drawing file is named after the block and placed in the session folder.
            File.WriteAllLines(Path.Combine(s.Folder, "WINDOW.dwg"), {"Circle|30||Layer=0|Center=0,0,0|Radius=3"})
            RunPicking(AddressOf BlkCmdUtils.Redfine, "WINDOW")
            Assert.Contains("DS> Total of (1) Blocks Redefined", s.Output)
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim btr = DirectCast(tr.GetObject(s.Database.GetObjectId(False, New Handle(&H42), 0), OpenMode.ForRead), BlockTableRecord)
                Dim kinds = btr.Cast(Of ObjectId)().Select(Function(id) tr.GetObject(id, OpenMode.ForRead).GetType().Name).ToList()
                ' WINDOW's definition now holds only the circle; its line is gone.
                Assert.Equal({"Circle"}, kinds)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub BlkDynStaMakesTheDynamicInsertStatic()
        ' Insert 53 references anonymous *U5 and names DOOR as its dynamic block.
        Dim lines = AttDrawing.Concat({"BlockTableRecord|45|1|Name=*U5", "Line|46|45|Layer=0|StartPoint=0,0,0|EndPoint=2,0,0",
                                       "BlockReference|53||Layer=0|BlockTableRecord=45|DynamicBlock=40|Position=30,0,0"}).ToArray()
        Using s As New HostSession(lines, "53")
            Assert.True(Obj(Of BlockReference)(s.Database, &H53).IsDynamicBlock)
            BlkCmdUtils.DynToStatic()
            Dim ref = Obj(Of BlockReference)(s.Database, &H53)
            Assert.False(ref.IsDynamicBlock)
            ' The insert is no longer dynamic but keeps the *U5 record.
            Assert.Equal("*U5", ref.Name)
        End Using
    End Sub
End Class
