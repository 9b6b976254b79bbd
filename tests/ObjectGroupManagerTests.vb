Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports ToolPac

''' Object groups, hyperlinks, the data manager, the object manager and ShrinkWrap as a user runs them.
Public Class ObjectGroupManagerTests
    ''' <summary>
    ''' Two parallel lines with handles 20 and 21, shared by the group tests.
    ''' </summary>
    Private Shared ReadOnly Lines As String() = {
        "Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0",
        "Line|21||Layer=0|StartPoint=0,5,0|EndPoint=10,5,0"}

    ''' <summary>
    ''' Nothing means the group does not exist, which an assert can tell apart from a group with no
    ''' members.
    ''' </summary>
    Private Shared Function Members(s As HostSession, name As String) As Long()
        Using tr = s.Database.TransactionManager.StartTransaction()
            Dim gd = DirectCast(tr.GetObject(s.Database.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
            If Not gd.Contains(name) Then Return Nothing
            Return DirectCast(tr.GetObject(gd.GetAt(name), OpenMode.ForRead), Group).GetAllEntityIds().Select(Function(i) i.Handle.Value).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub ObjGrpCmdKeepsTheGroupWhenTheRedefineIsDeclined()
        Using s As New HostSession(Lines, "Create", "G1", "first", "20", "Create", "G1", "No", "second", "21")
            ObjGroupCmd.ObjGrpCmd()
            ObjGroupCmd.ObjGrpCmd()
            Assert.Equal(New Long() {&H20}, Members(s, "G1"))
        End Using
    End Sub

    <Fact>
    Public Sub ObjGrpCmdKeepsTheGroupWhenTheRedefineDescriptionIsCancelled()
        ' This time the redefine is accepted, but cancelling at the description must still leave
        ' G1 as it was.
        Using s As New HostSession(Lines, "Create", "G1", "first", "20", "Create", "G1", "Yes", "*CANCEL*")
            ObjGroupCmd.ObjGrpCmd()
            ObjGroupCmd.ObjGrpCmd()
            Assert.Equal(New Long() {&H20}, Members(s, "G1"))
        End Using
    End Sub

    <Fact>
    Public Sub ObjGrpCmdRestoresASavedAnonymousGroupAsOneGroup()
        ' Both lines carry the same saved name *A1 under DSTP_GRPSAVE, and the restore must
        ' rebuild them as one group.
        Using s As New HostSession({"RegAppTableRecord|32|8|Name=DSTP_GRPSAVE",
                                    "Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0|XData=1001:s:DSTP_GRPSAVE;1000:s:*A1",
                                    "Line|21||Layer=0|StartPoint=0,5,0|EndPoint=10,5,0|XData=1001:s:DSTP_GRPSAVE;1000:s:*A1"},
                                   "Other", "Restore", "ALL", "Yes")
            ObjGroupCmd.ObjGrpCmd()
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim gd = DirectCast(tr.GetObject(s.Database.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
                Dim groups = gd.Cast(Of DBDictionaryEntry)().Select(Function(d) DirectCast(tr.GetObject(d.Value, OpenMode.ForRead), Group)).ToList()
                ' Single requires exactly one group in the dictionary, and it must hold both lines
                ' in handle order.
                Assert.Equal(New Long() {&H20, &H21}, groups.Single().GetAllEntityIds().Select(Function(i) i.Handle.Value).ToArray())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ObjHypEdtSavesAnEditedRowAndKeepsTheOtherLinks()
        ' The XData holds two links, each as a URL, a description and an empty string.
        Using s As New HostSession({"RegAppTableRecord|32|8|Name=PE_URL",
                                    "Line|40||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0|XData=1001:s:PE_URL;1000:s:http://a;1000:s:first;1000:s:;1000:s:http://b;1000:s:second;1000:s:"})
            Using f As New ObjHyperEdit()
                f.Show()
                Dim grd = Ctl(Of DataGridView)(f, "PrcGrd")
                grd("UrlDes", 0).Value = "changed"
                grd("UrlDes", 0).Style.ForeColor = Drawing.Color.Red
                ' Accept saves the grid back to the line's hyperlinks.
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim links = DirectCast(tr.GetObject(s.Database.GetObjectId(False, New Handle(&H40), 0), OpenMode.ForRead), Entity).Hyperlinks.Cast(Of HyperLink)()
                ' Both links survive; the edited one is read back after the untouched one.
                Assert.Equal({"http://b second", "http://a changed"}, links.Select(Function(l) l.Name & " " & l.Description).ToArray())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ObjDatMgrImportWritesTheFilledRowsWhenACellWasCleared()
        ' Both texts are selected for the export and again for the import.
        Using s As New HostSession({"DBText|40||Layer=0|TextString=old|Position=0,0,0|Height=1",
                                    "DBText|41||Layer=0|TextString=other|Position=0,5,0|Height=1"}, "40 41", "40 41")
            Using f As New Form(), c As New ObjDataEdit()
                f.Controls.Add(c)
                f.Show()
                ' TxtCon is ticked before the sheet is made, so the TEXT column is exported.
                Ctl(Of CheckBox)(c, "TxtCon").Checked = True
                Ctl(Of ToolStripButton)(c, "DatNew").PerformClick()
                Ctl(Of ToolStripButton)(c, "DatExp").PerformClick()
                Ctl(Of TabControl)(c, "TabCon").SelectedTab = Ctl(Of TabPage)(c, "TabTot")
                Ctl(Of ComboBox)(c, "ShtSel").SelectedIndex = 0
                ' The sheet's grid keeps a cleared cell as DBNull.
                Dim table = DirectCast(Ctl(Of DataGridView)(c, "ShtGrd").DataSource, System.Data.DataTable)
                table.Rows(0)("TEXT") = "new"
                ' Row 1 is cleared to DBNull, and the import must skip it without stopping on it.
                table.Rows(1)("TEXT") = DBNull.Value
                Ctl(Of ToolStripButton)(c, "DatImp").PerformClick()
                ' The control must be enabled again after the import, meaning the import finished
                ' instead of failing midway.
                Assert.True(c.Enabled)
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Assert.Equal("new", DirectCast(tr.GetObject(s.Database.GetObjectId(False, New Handle(&H40), 0), OpenMode.ForRead), DBText).TextString)
                ' The cleared row leaves text 41 unchanged, while row 0 still reaches text 40.
                Assert.Equal("other", DirectCast(tr.GetObject(s.Database.GetObjectId(False, New Handle(&H41), 0), OpenMode.ForRead), DBText).TextString)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ObjDatMgrSavesARecordWhoseNumberFieldIsEmpty()
        ' The two closed rectangles are 4 × 3 (area 12) and 2 × 2 (area 4); "40" and "41" answer
        ' the two exports in turn.
        Using s As New HostSession({"Polyline|40||Layer=0|Points=0,0;4,0;4,3;0,3|Bulges=0;0;0;0|Closed=True",
                                    "Polyline|41||Layer=0|Points=0,0;2,0;2,2;0,2|Bulges=0;0;0;0|Closed=True"}, "40", "41")
            Using f As New Form(), c As New ObjDataEdit()
                f.Controls.Add(c)
                f.Show()
                Ctl(Of CheckBox)(c, "PlnAre").Checked = True
                Ctl(Of CheckBox)(c, "PlnLen").Checked = False
                Ctl(Of ToolStripButton)(c, "DatNew").PerformClick()
                Ctl(Of ToolStripButton)(c, "DatExp").PerformClick()
                ' LENGTH is exported for the second polyline only, so the first one's is empty.
                Ctl(Of CheckBox)(c, "PlnLen").Checked = True
                ' The second export runs with LENGTH ticked and takes polyline 41 only, so 40 has
                ' an empty LENGTH in the sheet.
                Ctl(Of ToolStripButton)(c, "DatExp").PerformClick()
                ' The user picks the first polyline in the drawing, types a new area in its record and saves it.
                s.Document.Editor.SetImpliedSelection({s.Database.GetObjectId(False, New Handle(&H40), 0)})
                ' Cell (1,1) of the record grid takes the new area of 20 for polyline 40.
                Ctl(Of DataGridView)(c, "RecGrd")(1, 1).Value = "20"
                Ctl(Of ToolStripButton)(c, "RecSav").PerformClick()
                Ctl(Of CheckBox)(c, "PlnLen").Checked = False
                Ctl(Of TabControl)(c, "TabCon").SelectedTab = Ctl(Of TabPage)(c, "TabTot")
                Ctl(Of ComboBox)(c, "ShtSel").SelectedIndex = 0
                Dim row = DirectCast(Ctl(Of DataGridView)(c, "ShtGrd").DataSource, System.Data.DataTable).Rows(0)
                ' The saved area must be 20, even though the same record has no LENGTH.
                Assert.Equal(20.0, row("AREA"))
                ' The empty LENGTH must stay DBNull rather than be filled with a number.
                Assert.True(IsDBNull(row("LENGTH")))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ObjMgrDiaDetachesTheXrefThatWasRightClicked()
        ' Two xref block records, ROAD at 40 and SITE at 41, are each inserted once.
        Using s As New HostSession({"BlockTableRecord|40|1|Name=ROAD|PathName=road.dwg", "BlockTableRecord|41|1|Name=SITE|PathName=site.dwg",
                                    "BlockReference|50||Layer=0|BlockTableRecord=40|Position=0,0,0",
                                    "BlockReference|51||Layer=0|BlockTableRecord=41|Position=0,0,0"})
            Using f As New ObjManager()
                f.Show()
                Dim tree = Ctl(Of TreeView)(f, "TreVue")
                Dim xrefs = tree.Nodes("TopNod").Nodes("XrfTop")
                xrefs.Expand()
                ' ROAD is the selected node when the user right-clicks SITE and picks Detach from its menu.
                tree.SelectedNode = xrefs.Nodes(0)
                Dim site = xrefs.Nodes(1).Bounds
                Dim p = tree.PointToScreen(New Drawing.Point(site.X + 5, site.Y + site.Height \ 2))
                ' xdotool clicks button 3, the right button, on SITE's node.
                Process.Start("xdotool", $"mousemove --sync {p.X} {p.Y} click 3").WaitForExit()
                ' The events are pumped for about one second so that the context menu can open and
                ' act on the clicked node.
                For i = 1 To 20
                    Application.DoEvents()
                    Threading.Thread.Sleep(50)
                Next
                Ctl(Of ToolStripMenuItem)(f, "XrfDei").PerformClick()
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' The True argument lets erased records be opened: ROAD must stay, and only SITE
                ' is detached.
                Assert.False(tr.GetObject(s.Database.GetObjectId(False, New Handle(&H40), 0), OpenMode.ForRead, True).IsErased)
                Assert.True(tr.GetObject(s.Database.GetObjectId(False, New Handle(&H41), 0), OpenMode.ForRead, True).IsErased)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ObjShrWrpPutsTheCommandEchoBackWhenTheBoundaryFails()
        Using s As New HostSession(Lines, "20 21")
            ' BOUNDARY runs through the host's native acedCmd, which the stand-in does not answer; the view that
            ' the job zoomed is put back for the tests that follow.
            Dim keep = {"VIEWCTR", "VIEWSIZE", "CMDECHO"}.ToDictionary(Function(n) n, Function(n) Bricscad.ApplicationServices.Application.GetSystemVariable(n))
            ' CMDECHO is set to 1 first, so a value of 1 after the failure shows that the job put
            ' its own change back.
            Bricscad.ApplicationServices.Application.SetSystemVariable("CMDECHO", 1)
            Assert.ThrowsAny(Of Exception)(Sub() ObjCmdUtils.ShrinkWrap())
            ' The echo is read before the saved values are restored, so the restore cannot hide
            ' what the job left behind.
            Dim echo = Bricscad.ApplicationServices.Application.GetSystemVariable("CMDECHO")
            For Each v In keep
                Bricscad.ApplicationServices.Application.SetSystemVariable(v.Key, v.Value)
            Next
            Assert.Equal(1, CInt(echo))
        End Using
    End Sub
End Class
