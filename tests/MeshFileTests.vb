Imports System.Globalization
Imports System.Threading
Imports ToolPac

''' Mesh files as a user converts them.
Public Class MeshFileTests

    ''' <summary>
    ''' The lines are trimmed before matching, so the indentation the STL writer uses does not
    ''' matter, and the vertices keep their file order.
    ''' </summary>
    Private Shared Function Vertices(stl As String) As String()
        Return File.ReadAllLines(stl).Select(Function(l) l.Trim()).Where(Function(l) l.StartsWith("vertex")).ToArray()
    End Function

    <Fact>
    Public Sub SurMesCnvReadsADaeWhoseTriangleIndicesRunOverTwoLines()
        Using s As New HostSession({})
            Dim src = Path.Combine(s.Folder, "in.dae"), dst = Path.Combine(s.Folder, "out.stl")
            ' The <p> index list is split after "0 1 2", so the reader has to join the lines
            ' before taking the triangles (0,1,2) and (0,2,3).
            File.WriteAllLines(src, {"<COLLADA><library_geometries><geometry><mesh>",
                "<source id=""p""><float_array id=""pa"" count=""12"">0 0 0 10 0 0 10 10 0 0 10 0</float_array><technique_common>" &
                "<accessor source=""#pa"" count=""4"" stride=""3""><param name=""X""/><param name=""Y""/><param name=""Z""/></accessor></technique_common></source>",
                "<vertices id=""v""><input semantic=""POSITION"" source=""#p""/></vertices>",
                "<triangles count=""2""><input semantic=""VERTEX"" source=""#v"" offset=""0""/><p>0 1 2", "0 2 3</p></triangles>",
                "</mesh></geometry></library_geometries></COLLADA>"})
            ' The two paths answer the converter's open and save dialogs, in that order.
            DialogAnswers.RunAnswering(Sub() Run("MesCmdUtils", "ConvertFile"), src, dst)
            ' Six vertices, meaning two triangles in index order: the second triangle reuses 0 and
            ' 2 and adds 3 at (0,10,0).
            Assert.Equal({"vertex 0 0 0", "vertex 10 0 0", "vertex 10 10 0", "vertex 0 0 0", "vertex 10 10 0", "vertex 0 10 0"}, Vertices(dst))
        End Using
    End Sub

    <Fact>
    Public Sub SurMesCnvReadsMaterialsAndWritesPointDecimalsUnderACommaCulture()
        Using s As New HostSession({})
            Dim obj = Path.Combine(s.Folder, "in.obj"), bin = Path.Combine(s.Folder, "bin.stl")
            Dim dst = Path.Combine(s.Folder, "out.stl"), dst2 = Path.Combine(s.Folder, "out2.stl")
            ' The face uses the material "half", which is defined in in.mtl beside the OBJ, so the
            ' conversion has to read the material file and still write the face.
            File.WriteAllLines(obj, {"v 0 0 0", "v 10 0 0", "v 0 10 0", "usemtl half", "f 1 2 3"})
            File.WriteAllLines(Path.Combine(s.Folder, "in.mtl"), {"newmtl half", "Kd 0.5 0.5 0.5"})
            ' a binary STL of one triangle (0.5,0,0) (1,0,0) (0,1,0)
            Using w As New BinaryWriter(File.Create(bin))
                ' This is the binary STL layout: an 80-byte zero header, then the Integer triangle
                ' count 1 written as four bytes.
                w.Write(New Byte(79) {}) : w.Write(1)
                ' Twelve singles: the facet normal (0,0,0), then the three vertices.
                For Each f As Single In {0, 0, 0, 0.5F, 0, 0, 1, 0, 0, 0, 1, 0} : w.Write(f) : Next
                ' A two-byte attribute field closes the facet, which makes the file 80 + 4 + 50 =
                ' 134 bytes long.
                w.Write(CShort(0))
            End Using
            Dim keep = Thread.CurrentThread.CurrentCulture
            ' German culture writes a decimal comma, so 0.5 would come out as "0,5" if the writer
            ' followed the thread culture.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
            Try
                DialogAnswers.RunAnswering(Sub() Run("MesCmdUtils", "ConvertFile"), obj, dst)
                DialogAnswers.RunAnswering(Sub() Run("MesCmdUtils", "ConvertFile"), bin, dst2)
            Finally
                ' The culture is put back in Finally, so a failed conversion cannot leave later
                ' tests running under de-DE.
                Thread.CurrentThread.CurrentCulture = keep
            End Try
            Assert.Equal({"vertex 0 0 0", "vertex 10 0 0", "vertex 0 10 0"}, Vertices(dst))
            ' The 0.5 read from the binary file must come out as "0.5" with a point.
            Assert.Equal({"vertex 0.5 0 0", "vertex 1 0 0", "vertex 0 1 0"}, Vertices(dst2))
        End Using
    End Sub
End Class
