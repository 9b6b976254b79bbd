Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports ToolPac

''' Block and conversion commands, called behind the licence gate as
''' AppCommands calls them, against stand-in drawings written here.
Public Class BlockConversionTests

    ''' DOOR holds a line and is also placed inside WINDOW (insert 46); insert 50 of DOOR and 56 of WINDOW are in model space.
    Private Shared ReadOnly Drawing As String() = {
        "BlockTableRecord|40|1|Name=DOOR",
        "Line|41|40|Layer=0|StartPoint=0,0,0|EndPoint=1,0,0",
        "BlockTableRecord|42|1|Name=WINDOW",
        "Line|43|42|Layer=0|StartPoint=0,0,0|EndPoint=0,1,0",
        "BlockReference|46|42|Layer=0|BlockTableRecord=40|Position=0,0,0|ScaleX=1|ScaleY=1|ScaleZ=1",
        "BlockReference|50||Layer=0|BlockTableRecord=40|Position=5,5,0|ScaleX=1|ScaleY=1|ScaleZ=1",
        "BlockReference|56||Layer=0|BlockTableRecord=42|Position=20,5,0|ScaleX=1|ScaleY=1|ScaleZ=1"}

    ''' <summary>
    ''' Clicks the control that Ctl finds under name on form f, whether it is a ToolStripItem or a
    ''' Button; any other control type fails at the DirectCast.
    ''' </summary>
    Private Shared Sub Click(f As Object, name As String)
        Dim c = Ctl(Of Object)(f, name)
        If TypeOf c Is ToolStripItem Then DirectCast(c, ToolStripItem).PerformClick() Else DirectCast(c, Button).PerformClick()
    End Sub

    <Fact>
    Public Sub BlkMulDetKeepsADefinitionThatAnotherBlockStillHolds()
        ' BlkDetach.dat sits in the Data folder beside the add-in assembly, and the Finally block
        ' deletes it so the file does not remain for later tests.
        Dim list = Path.Combine(Path.GetDirectoryName(GetType(AppCommands).Assembly.Location), "Data", "BlkDetach.dat")
        Using s As New HostSession(Drawing), f As New BlkDetach()
            ' The copy job.dwg is the file listed for processing below, and it is read back after
            ' the dialog is accepted.
            File.Copy(Path.Combine(s.Folder, "test.dwg"), Path.Combine(s.Folder, "job.dwg"))
            Try
                f.Show()
                ' The process grid row gives the file name and its folder, and the detach grid row
                ' ticks DOOR for removal.
                Ctl(Of DataGridView)(f, "PrcGrd").Rows.Add("job.dwg", s.Folder)
                Ctl(Of DataGridView)(f, "DetGrd").Rows.Add(True, "DOOR")
                Click(f, "Accept")
            Finally
                File.Delete(list)
            End Try
            ' An empty database with no document is created here, and ReadDwgFile then loads
            ' job.dwg into it so the result can be checked on its own.
            Using job As New Database(False, True)
                job.ReadDwgFile(Path.Combine(s.Folder, "job.dwg"), FileShare.Read, False, "")
                ' Insert 50 of DOOR in model space must be erased, but the DOOR definition must
                ' stay because insert 46 inside WINDOW still refers to it.
                Assert.True(Obj(Of BlockReference)(job, &H50).IsErased)
                Using tr = job.TransactionManager.StartTransaction()
                    Assert.True(DirectCast(tr.GetObject(job.BlockTableId, OpenMode.ForRead), BlockTable).Has("DOOR"))
                End Using
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub BlkVisStdLeavesTheDynamicInsertAsItWasWhenTheNameIsTaken()
        ' Anonymous block *U5 holds a longer line, and insert 57 uses it as the dynamic form of
        ' DOOR (40) with its Visibility set to Open.
        Dim lines = Drawing.Concat({"BlockTableRecord|47|1|Name=*U5", "Line|48|47|Layer=0|StartPoint=0,0,0|EndPoint=2,0,0",
                                    "BlockReference|57||Layer=0|BlockTableRecord=47|DynamicBlock=40|Position=30,0,0|DynPropNames=Visibility|DynPropValues=0:s:Open"}).ToArray()
        Using s As New HostSession(lines, "57")
            ' The callback answers the name dialog with WINDOW, a name the block table already
            ' holds, and then accepts.
            DialogAnswers.RunAnswering(AddressOf BlkCmdUtils.DynVisToStd,
                                       Sub(w)
                                           Ctl(Of TextBox)(w, "TxtBox").Text = "WINDOW"
                                           Click(w, "Accept")
                                       End Sub)
            ' The message must be printed, and insert 57 must still be dynamic, which shows that
            ' nothing was converted.
            Assert.Contains("Designated Name Already Exists!", s.Output)
            Assert.True(Obj(Of BlockReference)(s.Database, &H57).IsDynamicBlock)
        End Using
    End Sub

    <Fact>
    Public Sub BlkLegGenWithNoFieldTickedEndsWithoutAnError()
        Using s As New HostSession(Drawing, "0,0"), f As New BlkLegend()
            f.Show()
            ' With all four legend fields unticked, Accept must still close the form, and no table
            ' may be added to model space.
            For Each box In {"FldSym", "FldNam", "FldCnt", "FldDes"}
                Ctl(Of CheckBox)(f, box).Checked = False
            Next
            Click(f, "Accept")
            Assert.True(f.IsDisposed)
            Assert.Empty(ModelSpace(s.Database).OfType(Of Table)())
        End Using
    End Sub

    <Fact>
    Public Sub BlkRedProLoadsAListFileWithABlankLine()
        Using s As New HostSession(Drawing), f As New BlkRedefine()
            Dim dwg = Path.Combine(s.Folder, "round.dwg")
            File.WriteAllLines(dwg, {"Circle|30||Layer=0|Center=0,0,0|Radius=3"})
            Dim red = Path.Combine(s.Folder, "list.red")
            ' The blank first line must be passed over, and the second line pairs the block name
            ' WINDOW with the drawing whose content replaces it.
            File.WriteAllLines(red, {"", "WINDOW," & dwg})
            f.Show()
            ' The load button is clicked under DialogAnswers with the list path, and the callback
            ' closes every window other than f.
            DialogAnswers.RunAnswering(Sub() Click(f, "TbrLod"), Sub(w) If w IsNot f Then w.Close(), red)
            Click(f, "Accept")
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim bt = DirectCast(tr.GetObject(s.Database.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim btr = DirectCast(tr.GetObject(bt("WINDOW"), OpenMode.ForRead), BlockTableRecord)
                ' After Accept, WINDOW must hold exactly one entity, a Circle, in place of its
                ' line and the DOOR insert.
                Assert.IsType(Of Circle)(tr.GetObject(btr.Cast(Of ObjectId)().Single(), OpenMode.ForRead))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub CnvLinLeaPutsTheTextWestOfALineThatEndsToTheLeft()
        ' The line runs from x 10 to x 0, so it ends to the left, and the session passes selection
        ' 20 and the text label.
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=10,0,0|EndPoint=0,0,0"}, "20", "label")
            Conversions.LinearToLeader()
            Dim mt = ModelSpace(s.Database).OfType(Of MText)().Single()
            ' The text is right-attached half a text height west of the end point at 0,0; for
            ' example, a height of 2 gives x −1 and y 0.
            Assert.Equal(AttachmentPoint.MiddleRight, mt.Attachment)
            Assert.Equal(-mt.TextHeight * 0.5, mt.Location.X, 9)
            Assert.Equal(0.0, mt.Location.Y, 9)
        End Using
    End Sub
End Class
