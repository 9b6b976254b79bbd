Imports System.Drawing
Imports Teigha.DatabaseServices
Imports ToolPac

''' The image vectorizing dialogs: they start the tracer imagvect.exe by its bare name (the stand-in stubs/imagvect traces each
''' horizontal run of dark pixels as a line). Mono finds a bare name in the current folder or on PATH, so the plug-in's folder
''' goes on PATH while a test runs, as an install would put it.
Public Class VectorizeTests

    ''' A 10x4 white image with a black bar over columns 2..7 of rows 1 and 2: traced as y=3 and y=2 from x=2 to x=8.
    Private Shared Function Picture(file As String) As String
        Using bmp As New Bitmap(10, 4)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.FillRectangle(Brushes.Black, 2, 1, 6, 2)
            End Using
            bmp.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    ''' Runs job with the folder of ToolPac.dll (where imagvect.exe lands) first on PATH.
    Private Shared Sub WithTracerOnPath(job As Action)
        Dim old = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", Path.GetDirectoryName(GetType(ImgVecSng).Assembly.Location) & ":" & old)
        Try
            job()
        Finally
            Environment.SetEnvironmentVariable("PATH", old)
        End Try
    End Sub

    ''' A control of a dialog by its field name (the designer declares them Friend).
    Private Shared Function Ctl(form As Object, name As String) As Object
        Return form.GetType().GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(form)
    End Function

    ''' Each polyline of the block table record as "x,y;x,y".
    Private Shared Function Plines(tr As Transaction, btr As BlockTableRecord) As List(Of String)
        Return btr.Cast(Of ObjectId)().Select(Function(o) tr.GetObject(o, OpenMode.ForRead)).OfType(Of Polyline)().
            Select(Function(p) String.Join(";", Enumerable.Range(0, p.NumberOfVertices).Select(Function(i) $"{p.GetPoint2dAt(i).X},{p.GetPoint2dAt(i).Y}"))).ToList()
    End Function

    ' Run twice in one drawing: each run's block gets a fresh anonymous name.
    <Fact>
    Public Sub ImgVecSngInsertsABlockOfTheImagesDarkRunsEachTimeItRuns()
        Using s As New HostSession({})
            Dim file = Picture(Path.Combine(s.Folder, "bar.png"))
            For Each x In {"5", "15"}
                Using f As New ImgVecSng()
                    f.Show()
                    DialogAnswers.RunAnswering(Sub() Ctl(f, "FilLod").PerformClick(), file)
                    Ctl(f, "InsHor").Text = x : Ctl(f, "InsVer").Text = "6" : Ctl(f, "InsScl").Text = "2" : Ctl(f, "InsRot").Text = "0"
                    WithTracerOnPath(Sub() Ctl(f, "Accept").PerformClick())
                End Using
            Next
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), OpenMode.ForRead), BlockTableRecord)
                Dim refs = ms.Cast(Of ObjectId)().Select(Function(o) tr.GetObject(o, OpenMode.ForRead)).OfType(Of BlockReference)().ToList()
                Assert.Equal({"*U1 (5,6,0) 2", "*U2 (15,6,0) 2"}, refs.Select(Function(r) $"{r.Name} {r.Position} {r.ScaleFactors.X}"))
                For Each ref In refs
                    Assert.Equal({"2,3;8,3", "2,2;8,2"}, Plines(tr, DirectCast(tr.GetObject(ref.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)))
                Next
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ImgVecMulWritesADrawingOfEachImagesDarkRunsWithTheDefaultStyle()
        Using s As New HostSession({}), f As New ImgVecMul()
            Dim files = {Picture(Path.Combine(s.Folder, "one.png")), Picture(Path.Combine(s.Folder, "two.png"))}
            f.Show()
            DialogAnswers.RunAnswering(Sub() Ctl(f, "PrcAdd").PerformClick(), String.Join("|", files))
            DialogAnswers.RunAnswering(Sub() WithTracerOnPath(Sub() Ctl(f, "Accept").PerformClick()), Sub(w) If w IsNot f Then w.Close())
            For Each file In files
                Using db As New Database(False, True)
                    db.ReadDwgFile(Path.ChangeExtension(file, "dwg"), FileShare.Read, False, "")
                    Using tr = db.TransactionManager.StartTransaction()
                        Assert.Equal({"2,3;8,3", "2,2;8,2"}, Plines(tr, DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForRead), BlockTableRecord)))
                    End Using
                End Using
            Next
        End Using
    End Sub

End Class
