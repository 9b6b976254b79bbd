Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Jobs that run through the helper modules (SupExtLayer, SupExtMesh, SupExtFace,
''' SupExtRichTextBox), called behind the licence gate as AppCommands calls them.
Public Class LayerMeshFaceHelperTests
    ''' The entities of model space of a given type, other than those of the given handles.
    Private Shared Function Made(Of T As Entity)(s As HostSession, ParamArray skip As Long()) As List(Of T)
        ' Skipping the given source handles leaves only what the command made, and erased entities
        ' are dropped so that anything the command removed is not counted.
        Return ModelSpace(s.Database).OfType(Of T)().Where(Function(e) Not e.IsErased AndAlso Not skip.Contains(e.Handle.Value)).ToList()
    End Function

    <Fact>
    Public Sub LayTblEraErasesOnlyTheLayerOfAHashInItsName()
        ' As a wildcard pattern, # would match any digit and so also match A21; the line on A21
        ' must stay because the name is taken literally.
        Using s As New HostSession({"LayerTableRecord|30|2|Name=A#1", "LayerTableRecord|31|2|Name=A21",
                                    "Line|40||Layer=A#1|StartPoint=0,0,0|EndPoint=10,0,0",
                                    "Line|41||Layer=A21|StartPoint=0,5,0|EndPoint=10,5,0"}, "40")
            LayCmdUtils.EraseObjects()
            Assert.True(Obj(Of Line)(s.Database, &H40).IsErased)
            Assert.False(Obj(Of Line)(s.Database, &H41).IsErased)
        End Using
    End Sub

    ' a four-corner face over (0,0) (10,0) (10,10) (0,20): 150 in plan, split 0,1,2 (50) and 0,2,3 (100)
    <Fact>
    Public Sub SurMesStaCoversAFourCornerFaceOfAPolyfaceMesh()
        Using s As New HostSession({"PolyFaceMesh|90||", "PolyFaceMeshVertex|91|90|Position=0,0,0", "PolyFaceMeshVertex|92|90|Position=10,0,0",
                                    "PolyFaceMeshVertex|93|90|Position=10,10,0", "PolyFaceMeshVertex|94|90|Position=0,20,0",
                                    "FaceRecord|95|90|Indexes=1;2;3;4"}, "90", "List")
            ' Statistics must count the four-index face in full, as both of its triangles
            ' together; counting only the first would report 50.
            Run("MesCmdUtils", "Statistics")
            Assert.Matches("Planar \(Flat\) Area: +150.0000", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub SurMesFrgSplitsAFourCornerFaceOfASubDMeshAlongOneDiagonal()
        Using s As New HostSession({"SubDMesh|90||Vertices=0,0,0;10,0,0;10,10,0;0,20,0|FaceArray=4;0;1;2;3"}, "90")
            Run("MesCmdUtils", "ExplodeMesh")
            ' Splitting along either diagonal of this outline gives one triangle of 50 and one of
            ' 100, so the check is on the pair of areas, rounded to 9 places to absorb floating
            ' error.
            Assert.Equal({50.0, 100.0}, Made(Of Polyline)(s).Select(Function(p) Math.Round(p.Area, 9)).OrderBy(Function(a) a))
        End Using
    End Sub

    <Fact>
    Public Sub ObjModFltSetsTheEnteredElevationOnASubDMesh()
        ' The vertices start at Z 0 and 10; after the answers No and then 7, every vertex must sit
        ' at Z 7.
        Using s As New HostSession({"SubDMesh|90||Vertices=0,0,0;10,0,10;10,10,10;0,10,0|FaceArray=3;0;1;2;3;0;2;3"}, "90", "No", "7")
            ObjCmdUtils.Flatten()
            Assert.All(Obj(Of SubDMesh)(s.Database, &H90).Vertices.Cast(Of Point3d)(), Sub(p) Assert.Equal(7.0, p.Z, 9))
        End Using
    End Sub

    <Fact>
    Public Sub SurFacConSubdividesAnUprightFace()
        ' The face stands in the XZ plane, 10 wide and 5 tall. The answer 2 must give four faces
        ' whose vertex heights are only 0, 2.5 and 5, so the height is split in half.
        Using s As New HostSession({"Face|A1||Vertices=0,0,0;10,0,0;10,0,5;0,0,5"}, "subdiVide", "A1", "2")
            Run("FacCmdUtils", "FaceCmds")
            Dim faces = Made(Of Face)(s, &HA1)
            Assert.Equal(4, faces.Count)
            Assert.Equal({0.0, 2.5, 5.0}, faces.SelectMany(Function(f) Enumerable.Range(0, 4).Select(Function(i) Math.Round(f.GetVertexAt(i).Z, 9))).Distinct().OrderBy(Function(z) z))
        End Using
    End Sub

    <Fact>
    Public Sub TblModDecTurnsAStackingCodeIntoItsText()
        ' The cell holds a stacking code around 1/2; stripping must leave the fraction as plain
        ' text after x.
        Using s As New HostSession({"Table|50||Layer=0|Position=0,0,0|NumRows=1|NumColumns=1|RowHeights=1|ColumnWidths=5|CellTexts=x \\S1/2\;"}, "50")
            TblCmdUtils.StripCodes()
            Assert.Equal("x 1/2", Obj(Of Table)(s.Database, &H50).TextString(0, 0))
        End Using
    End Sub

    <Fact>
    Public Sub AnnGenNotOpensAnHtmlNoteWithTheTextAroundItsTags()
        Using s As New HostSession({}), f As New AnnGenNotes()
            f.Show()
            Dim htm = Path.Combine(s.Folder, "note.htm")
            File.WriteAllText(htm, "Note <b>bold</b> end")
            ' The file is opened through the toolbar button, with the path as the answer to its
            ' file prompt. The box must then show the text with the b tags dropped, ignoring
            ' trailing whitespace.
            DialogAnswers.RunAnswering(Sub() Ctl(Of ToolStripButton)(f, "TbrOpn").PerformClick(), htm)
            Assert.Equal("Note bold end", Ctl(Of RichTextBox)(f, "RtfBox").Text.TrimEnd())
        End Using
    End Sub
End Class
