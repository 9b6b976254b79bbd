Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports ToolPac

''' Drawing renaming, field labels and insert scales, each run through its own code behind the
''' licence gate against a drawing written here.
Public Class GeneralTests

    ' BlkSclCpy: a uniform scale copied onto an insert that is not scaled uniformly
    <Fact>
    Public Sub BlkSclCpyGivesANonUniformInsertTheUniformScaleOfTheSource()
        Using s As New HostSession({"BlockTableRecord|42|1|Name=WINDOW",
                                    "Line|43|42|Layer=0|StartPoint=0,0,0|EndPoint=0,1,0",
                                    "BlockReference|50||Layer=0|BlockTableRecord=42|Position=5,5,0|ScaleX=2|ScaleY=2|ScaleZ=2",
                                    "BlockReference|52||Layer=0|BlockTableRecord=42|Position=20,5,0|ScaleX=1|ScaleY=3|ScaleZ=1"}, "50", "52")
            BlkCmdUtils.ScaleCopy()
            Dim ref = Obj(Of BlockReference)(s.Database, &H52)
            Assert.Equal({2.0, 2.0, 2.0}, {ref.ScaleFactors.X, ref.ScaleFactors.Y, ref.ScaleFactors.Z})
        End Using
    End Sub

    ' DwgRenFil: an unreadable drawing and a name already taken are skipped while the others go on, and a custom
    ' property is listed under the name it is stored with
    <Fact>
    Public Sub RenameFilesSkipsUnreadableDrawingsAndTakenNamesAndListsCustomPropertiesAsStored()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"})
            Dim info As New DatabaseSummaryInfoBuilder(s.Database.SummaryInfo)
            info.CustomPropertyTable.Add("Job", "1042")
            s.Database.SummaryInfo = info.ToDatabaseSummaryInfo()
            Dim a = Path.Combine(s.Folder, "a.dwg"), b = Path.Combine(s.Folder, "b.dwg"), c = Path.Combine(s.Folder, "c.dwg")
            s.Database.SaveAs(a, DwgVersion.Current)
            File.Copy(a, b)
            File.WriteAllLines(c, {"damaged"})
            Using f As New DwgRename()
                f.Show()
                Ctl(Of RadioButton)(f, "OptPrp").Checked = True
                Ctl(Of RadioButton)(f, "TarRen").Checked = True
                Dim rows = Ctl(Of DataGridView)(f, "PrcLst")
                For Each d In {a, b, c}
                    rows.Rows.Add(d, "", "", "")
                Next
                Ctl(Of Button)(f, "ScnDwg").PerformClick()
                Assert.Contains("[Job]", Ctl(Of ComboBox)(f, "PrpLst").Items.Cast(Of String)())
                Assert.Equal("Skipped, Drawing Unreadable!", CStr(rows(3, 2).Value))
                Ctl(Of TextBox)(f, "PrpTxt").Text = "[Job]"
                ' The report then goes to the desktop's opener (xdg-open); a machine without one refuses that last step only.
                Dim ex = Xunit.Record.Exception(Sub() Ctl(Of Button)(f, "Accept").PerformClick())
                Assert.True(ex Is Nothing OrElse TypeOf ex Is System.ComponentModel.Win32Exception, ex?.ToString())
            End Using
            Assert.Equal({"1042.dwg", "b.dwg", "c.dwg"}, Directory.GetFiles(s.Folder, "*.dwg").Select(Function(p) Path.GetFileName(p)).Where(Function(n) n <> "test.dwg").OrderBy(Function(n) n).ToArray())
        End Using
    End Sub

    ' AnnFldAdd, modify tab: a pick that is no attribute is passed over, and the attributes set before it are kept
    <Fact>
    Public Sub AnnFldAddModifyKeepsTheAttributesSetBeforeAPickThatIsNoAttribute()
        Using s As New HostSession({"Line|48||Layer=0|StartPoint=0,0,0|EndPoint=3,4,0",
                                    "BlockTableRecord|40|1|Name=DOOR",
                                    "BlockReference|50||Layer=0|BlockTableRecord=40|Position=5,5,0",
                                    "AttributeReference|51|50|Layer=0|Tag=NUM|TextString=old|Position=5,7,0|Height=1"},
                                   "48", "51", "48", "48"), f As New FldLabelObj()
            f.Show()
            Ctl(Of TabControl)(f, "TabCon").SelectedIndex = 1
            Ctl(Of TextBox)(f, "ExpTxt").Text = "%<\AcObjProp Object(%<\_ObjId OBJECTID>%).Length>%"
            Ctl(Of Button)(f, "Accept").PerformClick()
            Assert.Contains("AcObjProp", Obj(Of AttributeReference)(s.Database, &H51).TextString)
        End Using
    End Sub
End Class
