Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' The dictionary purge of the object manager, the group list and the snap of ends in a user coordinate system.
Public Class ObjectManagerGroupSnapTests

    <Fact>
    Public Sub ObjMgrDiaErasesTheDictionaryThatItPurges()
        ' The named dictionary A maps ACAD_GROUP, ACAD_LAYOUT and MYDATA to handles 14, 15 and 40.
        ' The record for 40 is an empty dictionary owned by A, and it is the only one the test
        ' expects to be erased.
        Using s As New HostSession({"DBDictionary|A|0|Keys=ACAD_GROUP;ACAD_LAYOUT;MYDATA|Values=14;15;40", "DBDictionary|40|A|"})
            Using f As New ObjManager()
                f.Show()
                ' Any window other than the form that appears while the purge level changes to
                ' index 1 is answered by clicking its Yes button. The form itself is passed over,
                ' so its own buttons are never clicked here.
                DialogAnswers.RunAnswering(Sub() Ctl(Of ToolStripComboBox)(f, "PurLvl").SelectedIndex = 1,
                                           Sub(w) If w IsNot f Then AllControls(w).OfType(Of Button)().First(Function(b) b.Text = "Yes").PerformClick())
                Dim tree = Ctl(Of TreeView)(f, "TreVue")
                Dim dics = tree.Nodes("TopNod").Nodes("DicTop")
                dics.Expand()
                tree.SelectedNode = dics
                Ctl(Of ToolStripMenuItem)(f, "ComDea").PerformClick()
                ' The level goes back to index 0 after the dictionary node has been acted on, and
                ' only then is Accept clicked.
                Ctl(Of ToolStripComboBox)(f, "PurLvl").SelectedIndex = 0
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            Assert.True(DrawingObjects.Obj(Of DBDictionary)(s.Database, &H40).IsErased)
        End Using
    End Sub

    <Fact>
    Public Sub ObjGrpCmdListUnderlinesTheWholeHeaderOfGroupsWithShortDescriptions()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"}, "Create", "G1", "d", "20", "?", "*")
            ObjGroupCmd.ObjGrpCmd()
            ObjGroupCmd.ObjGrpCmd()
            ' Splitting on both LF and CR and dropping empty entries keeps CRLF output from
            ' leaving blank lines between the header and its dashes.
            Dim lines = s.Output.Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
            Dim header = lines.First(Function(l) l.StartsWith("Name"))
            ' Trailing blanks are trimmed on both lines, so the dash run must be exactly as long
            ' as the visible header text.
            Assert.Equal(header.TrimEnd().Length, lines.First(Function(l) l.StartsWith("---")).TrimEnd().Length)
        End Using
    End Sub

    <Fact>
    Public Sub ObjSnpEndSnapsTheNearerEndToThePointPickedInTheUserCoordinateSystem()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"}, "20", "12,-10")
            ' With the user coordinate system shifted up by 10, the pick 12,-10 lies at world
            ' 12,0. The end 10,0 is 2 from it and the start 0,0 is 12 away, so only the end moves,
            ' to 12,0,0.
            s.Document.Editor.CurrentUserCoordinateSystem = Matrix3d.Displacement(New Vector3d(0, 10, 0))
            ObjCmdUtils.SnapEndsToPoint()
            Assert.Equal(New Point3d(12, 0, 0), DrawingObjects.Obj(Of Line)(s.Database, &H20).EndPoint)
        End Using
    End Sub
End Class
