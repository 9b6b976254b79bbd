Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports ToolPac

''' Jobs that run through the linked-table and vector-font helpers (LinkSupport, SupVectFont),
''' each as AppCommands calls it behind the licence gate, on the input that showed the fault.
Public Class LinkedTableVectorFontTests

    ''' The strokes that the SVG export writes for one text: each polyline's points as x,y pairs.
    Private Shared Function TextStrokes(text As String) As List(Of Double()())
        ' The MText is seeded with handle 31, and the replies "31" and "1" are queued for the
        ' export's prompts in that order, so only this one text is written to out.svg.
        Using s As New HostSession({"MText|31||Layer=0|Contents=" & text & "|Location=0,10,0|TextHeight=2.5"}, "31", "1")
            Dim svg = Path.Combine(s.Folder, "out.svg")
            RunAnswering(AddressOf MiscCmdUtils.SvgExport, svg)
            ' Only the text between the first pair of quotes on a <polyline> line is read, so the
            ' points list must be that element's first attribute; the invariant culture keeps
            ' "0.5" parsing as a half under any thread culture.
            Return File.ReadAllLines(svg).Where(Function(l) l.Contains("<polyline")).Select(
                Function(l)
                    Dim n = l.Split(""""c)(1).Split(" "c).Select(Function(v) Double.Parse(v, Globalization.CultureInfo.InvariantCulture)).ToArray()
                    ' The flat numbers are paired in order, so "1 2 3 4" gives {1,2} and {3,4};
                    ' n.Length \ 2 drops an unpaired last number.
                    Return Enumerable.Range(0, n.Length \ 2).Select(Function(i) {n(2 * i), n(2 * i + 1)}).ToArray()
                End Function).ToList()
        End Using
    End Function

    <Fact>
    Public Sub LnkAddTblTakesACsvRecordShorterThanItsHeader()
        ' The one queued reply, "5,5", is taken by the first prompt the table job raises.
        Using s As New HostSession({}, "5,5")
            Dim csv = Path.Combine(s.Folder, "parts.csv")
            ' The "bolt" record has one field under a two-field header, which is the short record
            ' under test.
            File.WriteAllLines(csv, {"name,qty", "bolt", "nut,10"})
            Dim clicked = False
            ' The callback runs for each form the job shows; the flag makes the clicks happen for
            ' the first TblMakeNew only, and BeginInvoke defers them until that dialog's message
            ' loop is running.
            RunAnswering(Sub() LinkSupport.AddTable(),
                         Sub(f)
                             Dim d = TryCast(f, TblMakeNew)
                             If d Is Nothing OrElse clicked Then Return
                             clicked = True
                             f.BeginInvoke(Sub()
                                               d.ActSel.PerformClick()
                                               d.Accept.PerformClick()
                                           End Sub)
                         End Sub, csv)
            ' Single fails the test if the job added no table or more than one.
            Dim t = ModelSpace(s.Database).OfType(Of Table)().Single()
            ' The records start at row 2: the short record's missing qty cell comes back as empty
            ' text, and the next record still lands in row 3.
            Assert.Equal({"bolt", "", "nut"}, {t.Cells(2, 0).TextString, t.Cells(2, 1).TextString, t.Cells(3, 0).TextString})
        End Using
    End Sub

    <Fact>
    Public Sub ExpGraFilKeepsTheDotsOfAColonOneAboveTheOther()
        ' A colon is expected to export as exactly two strokes, one per dot.
        Dim dots = TextStrokes(":")
        Assert.Equal(2, dots.Count)
        ' Equal left edges, to three decimals, mean the dots are stacked vertically rather than
        ' shifted sideways.
        Assert.Equal(dots(0).Min(Function(p) p(0)), dots(1).Min(Function(p) p(0)), 3)
    End Sub

    <Fact>
    Public Sub ExpGraFilDrawsATildeAsAWave()
        ' Both strokes of the tilde must have 11 points each, so the wave is drawn as curves and
        ' not as a few straight segments.
        Dim wave = TextStrokes("~")
        Assert.Equal({11, 11}, wave.Select(Function(l) l.Length))
    End Sub
End Class
