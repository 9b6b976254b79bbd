Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports ToolPac
Imports System.Windows.Forms

''' Drawing comparison and multi-drawing editing (DwgCmpDet, DwgCmpMul, DwgEdtMul), called behind the licence gate as AppCommands calls them.
Public Class DwgCompareEditTests
    ''' <summary>
    ''' Two lines from the origin, 10 along X and 5 along Y, with handles 20 and 21.
    ''' </summary>
    Private Shared ReadOnly TwoLines As String() = {"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0", "Line|21||Layer=0|StartPoint=0,0,0|EndPoint=0,5,0"}

    ''' <summary>
    ''' Joins each row's cells with "|" and skips the grid's new-row placeholder. String.Concat
    ''' turns a Nothing value into an empty field, so empty cells appear as adjacent bars, as in
    ''' "Groups|||Doors|Added".
    ''' </summary>
    Private Shared Function Rows(grid As DataGridView) As String()
        Return grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).
            Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) String.Concat(c.Value)))).ToArray()
    End Function

    ' DwgCmpDet: a page setup kept under its name is compared and filed under PlotConfigs; an added group is a new value
    <Fact>
    Public Sub CompareDetailComparesPageSetupsByNameAndShowsAnAddedGroupAsNew()
        Using s As New HostSession(TwoLines)
            Dim oldDwg = Path.Combine(s.Folder, "old.dwg"), newDwg = Path.Combine(s.Folder, "new.dwg")
            ' The named-object dictionary (handle A) maps ACAD_PLOTSETTINGS to dictionary 80,
            ' which holds the page setup Site.
            Dim setup = {"DBDictionary|A|0|Keys=ACAD_GROUP;ACAD_LAYOUT;ACAD_PLOTSETTINGS|Values=14;15;80", "DBDictionary|80|A|Keys=Site|Values=81"}
            File.WriteAllLines(oldDwg, setup.Concat({"PlotSettings|81|80|PlotSettingsName=Site|PlotConfigurationName=Plotter.pc3|CanonicalMediaName=A4"}))
            ' The new drawing changes Site's media from A4 to A3 and adds group dictionary 14
            ' holding the group Doors.
            File.WriteAllLines(newDwg, setup.Concat({"PlotSettings|81|80|PlotSettingsName=Site|PlotConfigurationName=Plotter.pc3|CanonicalMediaName=A3",
                                                     "DBDictionary|14|A|Keys=Doors|Values=90", "Group|90|14|Description=new"}))
            Using f As New DwgCompDetail()
                f.Show()
                ' Every other category is unchecked, so only groups and plot configurations are
                ' compared and the grid ends up with two rows.
                For Each c In {f.ChkAid, f.ChkBlk, f.ChkDim, f.ChkLay, f.ChkLyo, f.ChkLtp, f.ChkTxt, f.ChkUcs, f.ChkVar, f.ChkVue, Ctl(Of CheckBox)(f, "ChkObj")}
                    c.Checked = False
                Next
                f.ChkGrp.Checked = True
                f.ChkPcf.Checked = True
                Ctl(Of TextBox)(f, "OldFil").Text = oldDwg
                Ctl(Of TextBox)(f, "NewFil").Text = newDwg
                f.Accept.PerformClick()
                ' The page-setup row gives the device, the old and new media, and the verdict.
                Assert.Equal({"Groups|||Doors|Added", "PlotConfigs|Plotter.pc3|A4|A3|Media Varies"}, Rows(Ctl(Of DataGridView)(f, "ResGrd")))
            End Using
        End Using
    End Sub

    ' DwgCmpMul: a drawing that cannot be read is reported as an error and the other drawings are still compared
    <Fact>
    Public Sub CompareMultipleReportsAnUnreadableDrawingAndGoesOn()
        Using s As New HostSession(TwoLines)
            Dim org = Path.Combine(s.Folder, "org"), cmp = Path.Combine(s.Folder, "cmp")
            Directory.CreateDirectory(org)
            Directory.CreateDirectory(cmp)
            ' Both copies of bad.dwg hold plain text, so neither can be read as a drawing.
            File.WriteAllText(Path.Combine(org, "bad.dwg"), "not a drawing")
            File.WriteAllText(Path.Combine(cmp, "bad.dwg"), "not a drawing either")
            File.WriteAllLines(Path.Combine(org, "plan.dwg"), TwoLines)
            ' plan.dwg differs between the folders because the compare copy keeps only the first
            ' line.
            File.WriteAllLines(Path.Combine(cmp, "plan.dwg"), TwoLines.Take(1))
            Using f As New DwgCompMulti()
                f.Show()
                ' The folder dialogs opened by the two buttons are answered in order, org first
                ' and then cmp.
                DialogAnswers.RunAnswering(Sub()
                                               Ctl(Of Button)(f, "OrgSel").PerformClick()
                                               Ctl(Of Button)(f, "CmpSel").PerformClick()
                                           End Sub, Sub(x) Return, org, cmp)
                Ctl(Of Button)(f, "StartStop").PerformClick()
                ' The unreadable pair gets an error row, and plan.dwg is still compared after it.
                Assert.Equal({"!|Error Occurred!|bad.dwg", "N|Compared, No Match|plan.dwg"}, Rows(Ctl(Of DataGridView)(f, "PrcGrd")))
                ' The cursor is back to the default after a run that hit an error.
                Assert.Equal(Cursors.Default, f.Cursor)
            End Using
        End Using
    End Sub

    ' DwgEdtMul: an attribute value holding "=" is written back whole
    <Fact>
    Public Sub MultiEditorWritesBackAnAttributeValueThatHoldsAnEqualsSign()
        Using s As New HostSession(TwoLines)
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            ' Block DOOR (40) holds one line. Insert 50 at (5,5) carries attribute 51, tagged NUM,
            ' with the value "old".
            File.WriteAllLines(dwg, {"BlockTableRecord|40|1|Name=DOOR", "Line|41|40|Layer=0|StartPoint=0,0,0|EndPoint=1,0,0",
                                     "BlockReference|50||Layer=0|BlockTableRecord=40|Position=5,5,0|ScaleX=1|ScaleY=1|ScaleZ=1",
                                     "AttributeReference|51|50|Layer=0|Tag=NUM|TextString=old|Position=5,7,0|Height=1"})
            Using f As New DwgEditor()
                f.Show()
                Ctl(Of ToolStripMenuItem)(f, "TogIns").Checked = True
                Ctl(Of ToolStripMenuItem)(f, "DwgBak").Checked = False
                DialogAnswers.RunAnswering(Sub() Ctl(Of ToolStripButton)(f, "FilOpn").PerformClick(), Sub(x) Return, dwg)
                Dim grid = Ctl(Of DataGridView)(f, "InsGrd")
                ' Column 6 shows each attribute as TAG=value.
                Assert.Equal("NUM=old", CStr(grid(6, 0).Value))
                Ctl(Of TabControl)(f, "TabCon").SelectedIndex = 3
                grid.CurrentCell = grid(6, 0)
                grid.BeginEdit(True)
                ' The new value itself contains a second "=".
                grid.EditingControl.Text = "NUM=W=2"
                grid.EndEdit()
                Ctl(Of ToolStripButton)(f, "FilSav").PerformClick()
            End Using
            Assert.Contains("[" & dwg & "] Processed, Drawing File Updated!", s.Output)
            Using db As New Database(False, True)
                db.ReadDwgFile(dwg, FileShare.Read, False, "")
                Using tr = db.TransactionManager.StartTransaction()
                    ' Only the first "=" separates the tag from the value, so the value saved to
                    ' the file is "W=2".
                    Assert.Equal("W=2", DirectCast(tr.GetObject(db.GetObjectId(False, New Handle(&H51), 0), OpenMode.ForRead), AttributeReference).TextString)
                End Using
            End Using
        End Using
    End Sub
End Class
