Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Face merging, drawing renaming, field links and the hatch buffer, each run through its own
''' code behind the licence gate against a drawing written here.
Public Class FaceRenameLinkBufferTests

    ' SurFacCon, Merge: two triangles that share an edge become one four-sided face
    <Fact>
    Public Sub FaceMergeJoinsTwoTrianglesSharingAnEdge()
        Using s As New HostSession({"Face|A0||Vertices=0,0,0;10,0,0;0,10,0;0,10,0",
                                    "Face|A1||Vertices=10,0,0;10,10,0;0,10,0;0,10,0"}, "Merge", "A0 A1")
            Run("FacCmdUtils", "FaceCmds")
            Assert.True(s.Database.GetObjectId(False, New Handle(&HA1), 0).IsErased)
            Assert.Equal(New Point3d(10, 10, 0), Obj(Of Face)(s.Database, &HA0).GetVertexAt(2))
        End Using
    End Sub

    ' DwgRenFil: a validation message leaves the dialog open, and a name holding a folder separator skips its
    ' drawing while the next one is still copied
    <Fact>
    Public Sub RenameFilesStaysOpenAfterAMessageAndGoesOnPastANameItCannotWrite()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"})
            Dim a = Path.Combine(s.Folder, "a.dwg"), b = Path.Combine(s.Folder, "b.dwg"), target = Path.Combine(s.Folder, "out")
            For Each d In {a, b}
                Dim info As New DatabaseSummaryInfoBuilder(s.Database.SummaryInfo) With {.Title = If(d = a, "1/2", "3")}
                s.Database.SummaryInfo = info.ToDatabaseSummaryInfo()
                s.Database.SaveAs(d, DwgVersion.Current)
            Next
            Directory.CreateDirectory(target)
            Using f As New DwgRename()
                f.Show()
                DialogAnswers.RunAnswering(Sub() Ctl(Of Button)(f, "Accept").PerformClick(), Sub(x) If x IsNot f Then x.Close())
                Assert.True(f.Visible)
                Ctl(Of RadioButton)(f, "OptPrp").Checked = True
                Ctl(Of RadioButton)(f, "TarCpy").Checked = True
                Ctl(Of TextBox)(f, "PrpTxt").Text = "[Title]"
                Ctl(Of TextBox)(f, "FolNam").Text = target
                Dim rows = Ctl(Of DataGridView)(f, "PrcLst")
                rows.Rows.Add(a, "", "", "")
                rows.Rows.Add(b, "", "", "")
                ' The report then goes to the desktop's opener (xdg-open); a machine without one refuses that last step only.
                Dim ex = Xunit.Record.Exception(Sub() Ctl(Of Button)(f, "Accept").PerformClick())
                Assert.True(ex Is Nothing OrElse TypeOf ex Is System.ComponentModel.Win32Exception, ex?.ToString())
            End Using
            Assert.True(File.Exists(Path.Combine(target, "3.dwg")))
        End Using
    End Sub

    ' AnnFldFnd: an annotation picked inside an insert is zoomed to where the insert shows it
    <Fact>
    Public Sub FindLinkZoomsToANestedAnnotationWhereTheInsertPutsIt()
        Using s As New HostSession({"Line|48||Layer=0|StartPoint=0,0,0|EndPoint=3,4,0",
                                    "BlockTableRecord|40|1|Name=TAG",
                                    "DBText|41|40|Layer=0|TextString=old|Position=0,0,0|Height=2.5|ExtDict=70",
                                    "DBDictionary|70|41|Keys=ACAD_FIELD|Values=71",
                                    "DBDictionary|71|70|Keys=TEXT|Values=72",
                                    "Field|72|71|Code=%<\\AcObjProp Object(%<\\_ObjId 72>%).Length>%",
                                    "BlockReference|50||Layer=0|BlockTableRecord=40|Position=100,100,0"}, "50/41")
            Run("FldCmdUtils", "FindLink")
            Assert.Contains("DS> Displaying (1) Field Linked Objects.", s.Output)
            Assert.True(s.Document.Editor.GetCurrentView().Width > 100)
        End Using
    End Sub

    ' HatBufOfs: the pattern angle offered is the current hatch angle in degrees, as the hatch takes it
    <Fact>
    Public Sub BufferOffsetOffersTheHatchAngleInDegrees()
        Using s As New HostSession({}, "1", "ANSI31", "1", "", "")
            Bricscad.ApplicationServices.Application.SetSystemVariable("HPANG", Math.PI / 4)
            Try
                HatchCmdUtils.BufferOffset()
            Finally
                Bricscad.ApplicationServices.Application.SetSystemVariable("HPANG", 0.0)
            End Try
            Assert.Contains("Pattern Angle: <45", s.Output)
        End Using
    End Sub
End Class
