Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports System.Windows.Forms
Imports ToolPac

''' Commands whose results rest on the host's geometry (vertex erasing, region union), the polyline editor's widths
''' and the mesh converter's binary STL, run behind the licence gate as AppCommands calls them.
Public Class GeometryTests

    ''' The polylines of model space that are not erased, other than those of the given handles.
    Private Shared Function Outlines(s As HostSession, ParamArray skip As Long()) As List(Of Polyline)
        Using tr = s.Database.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), OpenMode.ForRead)
            Return ms.Cast(Of ObjectId)().Select(Function(id) TryCast(tr.GetObject(id, OpenMode.ForRead), Polyline)).
                Where(Function(p) p IsNot Nothing AndAlso Not p.IsErased AndAlso Not skip.Contains(p.Handle.Value)).ToList()
        End Using
    End Function

    <Fact>
    Public Sub PlnVtxDelTakesTheVertexOutOfA3dPolyline()
        Using s As New HostSession({"Polyline3d|70||Positions=0,0,0;10,0,0;20,5,0"}, "70@10.2,0", "")
            PolyCmdUtils.VertexDelete()
            Dim p As Polyline3d = s.Database.GetObjectId(False, New Handle(&H70), 0).GetObject(OpenMode.ForRead)
            Assert.Equal(1.0, p.EndParam)
            Assert.Equal(New Point3d(20, 5, 0), p.EndPoint)
        End Using
    End Sub

    ' a square that rises 10 over its 10 width: 100 in plan, about 141 along its slope
    <Fact>
    Public Sub PthSelCmdByAreaMeasuresASlopedFigureInPlan()
        Using s As New HostSession({"Polyline3d|70||Layer=0|Positions=0,0,0;10,0,0;10,10,10;0,10,10|Closed=True"}, "70", "Area", "90", "110")
            PathCmdUtils.SelectBy()
            Assert.Contains("Total of (1) Figures Selected", s.Output)
        End Using
    End Sub

    <Fact>
    Public Sub DrwNetBufAndSurDrwEdgDissolveDrawOneOutlineOfOverlappingOrAdjoiningShapes()
        ' the buffer of an L: two strips that overlap, and a circle at each vertex
        Using s As New HostSession({"Polyline|40||Points=0,20;10,20;10,30|Bulges=0;0;0"}, "40", "1")
            DrawCmdUtils.Buffer()
            Dim outline = Outlines(s, &H40).Single()
            Assert.Equal(39 + 1.25 * Math.PI, outline.Area, 9)
        End Using
        ' two triangles of a mesh that share an edge
        Using s As New HostSession({"SubDMesh|90||Vertices=0,0,0;10,0,10;10,10,10;0,10,0|FaceArray=3;0;1;2;3;0;2;3"}, "90", "Dissolve")
            Run("MesCmdUtils", "Edges")
            Dim outline = Outlines(s).Single()
            Assert.Equal(100.0, outline.Area, 9)
            Assert.Equal(4, Enumerable.Range(0, outline.NumberOfVertices).Select(Function(i) outline.GetPoint2dAt(i)).Distinct().Count())
        End Using
    End Sub

    <Fact>
    Public Sub PlnEdtDiaShowsAndSavesTheWidthsInTheirColumns()
        Using s As New HostSession({"Polyline|60||Points=0,0;10,0;20,0|StartWidths=1;1;0|EndWidths=2;2;0"}, "60")
            Using f As New PolyEditor()
                f.Show()
                System.Windows.Forms.Application.DoEvents()
                Ctl(Of ToolStripButton)(f, "PlnLod").PerformClick()
                Dim grd = Ctl(Of DataGridView)(f, "PrcGrd")
                Assert.Equal({1.0, 2.0}, {CDbl(grd("BegWid", 0).Value), CDbl(grd("EndWid", 0).Value)})
                grd("BegWid", 1).Value = 3.0
                Ctl(Of ToolStripButton)(f, "PlnSav").PerformClick()
            End Using
            Dim p As Polyline = s.Database.GetObjectId(False, New Handle(&H60), 0).GetObject(OpenMode.ForRead)
            Assert.Equal({1.0, 2.0, 3.0, 2.0}, {p.GetStartWidthAt(0), p.GetEndWidthAt(0), p.GetStartWidthAt(1), p.GetEndWidthAt(1)})
        End Using
    End Sub

    <Fact>
    Public Sub SurMesCnvWritesBinaryStlWhenItsFileTypeIsPicked()
        Using s As New HostSession({})
            Dim src = Path.Combine(s.Folder, "in.obj"), dst = Path.Combine(s.Folder, "out.stl")
            File.WriteAllLines(src, {"v 0 0 0", "v 10 0 0", "v 10 10 0", "v 0 10 0", "f 1 2 3 4"})
            DialogAnswers.RunAnswering(Sub() Run("MesCmdUtils", "ConvertFile"), src, "Stereolithography Surface Mesh Binary (*.stl)>" & dst)
            Dim stl = File.ReadAllBytes(dst)
            ' an 80-byte header, the triangle count, then 50 bytes a triangle
            Assert.Equal(2, BitConverter.ToInt32(stl, 80))
            Assert.Equal(84 + 2 * 50, stl.Length)
        End Using
    End Sub
End Class
