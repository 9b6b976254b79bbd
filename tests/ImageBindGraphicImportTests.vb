Imports System.Drawing
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Image binding and graphic import, each through its command as AppCommands calls it behind the licence gate.
Public Class ImageBindGraphicImportTests

    ''' The entities of the block that the one insert in model space shows.
    Private Shared Function BlockOfInsert(db As Database) As List(Of Entity)
        Dim ref = ModelSpace(db).OfType(Of BlockReference)().Single()
        Using tr = db.TransactionManager.StartTransaction()
            Return DirectCast(tr.GetObject(ref.BlockTableRecord, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)().
                Select(Function(o) DirectCast(tr.GetObject(o, OpenMode.ForRead), Entity)).ToList()
        End Using
    End Function

    ' ImgBndMul: a palette (GIF) image is bound like any other
    <Fact>
    Public Sub ImgBndMulBindsAPaletteImage()
        Using s As New HostSession({})
            Dim file = Path.Combine(s.Folder, "tile.gif")
            Using bmp As New Bitmap(4, 2)
                Using g = Graphics.FromImage(bmp)
                    g.Clear(Color.Red)
                End Using
                bmp.Save(file, Imaging.ImageFormat.Gif)
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim dict = DirectCast(tr.GetObject(RasterImageDef.CreateImageDictionary(s.Database), OpenMode.ForWrite), DBDictionary)
                Dim def As New RasterImageDef() With {.SourceFileName = file}
                def.Load()
                tr.AddNewlyCreatedDBObject(def, True)
                Dim img As New RasterImage() With {.ImageDefId = dict.SetAt("tile", def)}
                img.SetOrientation(Point3d.Origin, New Vector3d(8, 0, 0), New Vector3d(0, 4, 0))
                DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), OpenMode.ForWrite), BlockTableRecord).AppendEntity(img)
                tr.AddNewlyCreatedDBObject(img, True)
                tr.Commit()
            End Using
            Using f As New ImgBindMul()
                f.Show()
                Ctl(Of ComboBox)(f, "OptMth").SelectedIndex = 0
                Ctl(Of Button)(f, "Accept").PerformClick()
            End Using
            ' the four by two red pixels become one insert of the unit cell, scaled 4 x 2
            Dim cell = DirectCast(BlockOfInsert(s.Database).Single(), BlockReference)
            Assert.Equal(New Scale3d(4, 2, 1), cell.ScaleFactors)
        End Using
    End Sub

    ' ImpGraFil: a slide's full vector beyond 2047 and an offset of byte 128 (-128) are drawn where they lie
    <Fact>
    Public Sub ImpGraFilDrawsFarVectorsAndFullNegativeOffsetsOfASlide()
        Using s As New HostSession({}, "0,0")
            Dim sld = Path.Combine(s.Folder, "far.sld")
            Using w As New BinaryWriter(File.Create(sld))
                w.Write(System.Text.Encoding.ASCII.GetBytes("AutoCAD Slide" & vbCrLf & Chr(26) & Chr(0)))
                w.Write(New Byte() {&H56, 2})
                For Each v As Short In {100, 100} : w.Write(v) : Next
                w.Write(0)
                For Each v As Short In {0, &H1234, 2500, 20, 30, 40} : w.Write(v) : Next
                w.Write(New Byte() {&H80, &HFB, 0, 0, 0, 0, &HFC})
            End Using
            RunAnswering(Sub() Run("ImpCmdUtils", "VectorBlock"), sld)
            Assert.Equal({"(2500,20,0) (30,40,0)", "(2372,20,0) (2500,20,0)"},
                         BlockOfInsert(s.Database).OfType(Of Line)().Select(Function(l) $"{l.StartPoint} {l.EndPoint}"))
        End Using
    End Sub

    ' ImpGraFil: an SVG circle with fill none is drawn without a fill
    <Fact>
    Public Sub ImpGraFilDrawsNoFillForFillNone()
        Using s As New HostSession({}, "0,0")
            Dim svg = Path.Combine(s.Folder, "ring.svg")
            File.WriteAllText(svg, "<svg><circle cx=""5"" cy=""5"" r=""2"" fill=""none"" stroke=""red"" /></svg>")
            RunAnswering(Sub() Run("ImpCmdUtils", "VectorBlock"), svg)
            Assert.Equal({"Circle"}, BlockOfInsert(s.Database).Select(Function(e) e.GetType().Name))
        End Using
    End Sub
End Class
