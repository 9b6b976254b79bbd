Imports System.IO
Imports Teigha.DatabaseServices
Imports ToolPac

''' The graphic import (ImpGraFil), through its command as AppCommands calls it behind the licence gate.
Public Class GraphicImportTests

    <Fact>
    Public Sub ImpGraFilDrawsTheFillOfAFilledSvgCircleAsARing()
        ' The queued answer "100,50" is consumed after the SVG path, which answers the command's
        ' file dialog; the single line entity keeps the drawing from being empty.
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"}, "100,50")
            Dim svg = Path.Combine(s.Folder, "dot.svg")
            File.WriteAllText(svg, "<svg xmlns=""http://www.w3.org/2000/svg""><circle cx=""50"" cy=""50"" r=""5"" fill=""red"" /></svg>")
            RunAnswering(Sub() Run("ImpCmdUtils", "VectorBlock"), svg)
            Dim ref = ModelSpace(s.Database).OfType(Of BlockReference)().Single()
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' Single() fails the test unless the block the import built holds exactly one
                ' polyline, so any other geometry it draws must be some other entity type.
                Dim fill = DirectCast(tr.GetObject(ref.BlockTableRecord, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)().
                    Select(Function(o) tr.GetObject(o, OpenMode.ForRead)).OfType(Of Polyline)().Single()
                ' A bulge is the tangent of a quarter of the arc's sweep, so 1.0 means tan(45°)
                ' and each of the two segments is a half circle; together they close a full ring.
                Assert.Equal({1.0, 1.0}, {fill.GetBulgeAt(0), fill.GetBulgeAt(1)})
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ImpGraFilFillsAnSvgCircleInItsFillColourWithinItsRadius()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"}, "100,50")
            Dim svg = Path.Combine(s.Folder, "dot.svg")
            File.WriteAllText(svg, "<svg xmlns=""http://www.w3.org/2000/svg""><circle cx=""50"" cy=""50"" r=""5"" fill=""red"" stroke=""blue"" /></svg>")
            RunAnswering(Sub() Run("ImpCmdUtils", "VectorBlock"), svg)
            Dim ref = ModelSpace(s.Database).OfType(Of BlockReference)().Single()
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim fill = DirectCast(tr.GetObject(ref.BlockTableRecord, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)().
                    Select(Function(o) tr.GetObject(o, OpenMode.ForRead)).OfType(Of Polyline)().Single()
                ' The check reads the fill's true colour, so a colour index nearest red would not
                ' pass.
                Assert.Equal({255, 0, 0}, {CInt(fill.Color.Red), CInt(fill.Color.Green), CInt(fill.Color.Blue)})
                ' The ring's centre line lies at distance d from (50,-50), since the SVG's
                ' downward y makes cy=50 become y=-50, and its outer edge lies half a width
                ' further out. For example, d=2.5 with width 5 gives 2.5+2.5=5, the circle's
                ' radius, compared to six places.
                Assert.Equal(5.0, fill.GetPoint2dAt(0).GetDistanceTo(New Teigha.Geometry.Point2d(50, -50)) + fill.ConstantWidth / 2, 6)
            End Using
        End Using
    End Sub

End Class
