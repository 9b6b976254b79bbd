Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Figure and polyline jobs on sloped figures and arc segments.
Public Class SlopedPathTests

    ' a figure that climbs and falls is 150 long along its path but only 90 in plan
    <Fact>
    Public Sub PthBrkOptBreaksASlopedFigureByDistanceUpToItsFarEnd()
        Using s As New HostSession({"Polyline3d|70||Positions=0,0,0;30,0,40;30,30,0;0,30,40"}, "70", "Distance", "40")
            PathCmdUtils.Break()
            Assert.Equal(4, ModelSpace(s.Database).OfType(Of Polyline3d)().Where(Function(p) Not p.IsErased).Count())
        End Using
    End Sub

    ' a line 30 long in plan that rises 40 is 50 long in space
    <Fact>
    Public Sub PthSelCmdByLengthMeasuresASlopedLineInPlan()
        Using s As New HostSession({"Line|50||Layer=0|StartPoint=0,0,0|EndPoint=30,0,40"}, "50", "Length", "25", "35")
            PathCmdUtils.SelectBy()
            Assert.Contains("Total of (1) Figures Selected", s.Output)
        End Using
    End Sub

    ' the arc on the second segment stays there when a vertex goes in before it
    <Fact>
    Public Sub PlnVtxInsKeepsEachArcOnItsSegment()
        Using s As New HostSession({"Polyline|60||Layer=0|Points=0,0;10,0;20,0|Bulges=0;1;0"}, "5,5", "60@1,0", "")
            PolyCmdUtils.VertexInsert()
            Dim pl = Obj(Of Polyline)(s.Database, &H60)
            Assert.Equal({0.0, 0.0, 1.0, 0.0}, Enumerable.Range(0, pl.NumberOfVertices).Select(Function(i) pl.GetBulgeAt(i)))
        End Using
    End Sub

    ' a comma-decimal locale must not turn 5.5 into "5,5" on the command line
    <Fact>
    Public Sub PlnDrwConSendsTheEndPointWithDotDecimalsOnACommaLocale()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Using s As New HostSession({"Polyline|60||Layer=0|Points=0,0;10,0;10,5.5|Bulges=0;0;0"}, "60@10,5")
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Try
                PolyCmdUtils.DrawContinue()
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = culture
            End Try
            Assert.Equal({"_PLINE", "10,5.5"}, {HostInput.ReadLine(), HostInput.ReadLine()})
        End Using
    End Sub
End Class
