Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports ToolPac

''' The layout commands and the SVG export of the layer group.
Public Class LayoutFilterSvgTests

    ''' <summary>
    ''' The layout Plan already exists, so the view PLAN, which differs only in letter case, is
    ''' skipped, while Front becomes a new layout after it.
    ''' </summary>
    <Fact>
    Public Sub LyoVueCnvSkipsAViewNamedAsALayoutInOtherLetterCaseAndMakesTheRest()
        Using s As New HostSession({"ViewTableRecord|40|5|Name=PLAN|Height=10|Width=20", "ViewTableRecord|41|5|Name=Front|Height=10|Width=20"})
            LayoutManager.Current.CreateLayout("Plan")
            ' The layout source is Layout1; every view stays picked in the views list.
            RunAnswering(Sub() Run("LyoCmdUtils", "ViewConvert"),
                         Sub(f)
                             ' Every dialog is accepted; only the one titled Layout Source gets
                             ' Layout1 picked first.
                             If f.Text = "Layout Source" Then Ctl(Of ListBox)(f, "LstBox").SelectedItem = "Layout1"
                             Ctl(Of Button)(f, "Accept").PerformClick()
                         End Sub)
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim d As DBDictionary = tr.GetObject(s.Database.LayoutDictionaryId, OpenMode.ForRead)
                ' Model is left out of the comparison, and the keys are compared in the
                ' dictionary's order.
                Assert.Equal({"Layout1", "Plan", "Front"}, d.Cast(Of DBDictionaryEntry)().Select(Function(e) e.Key).Where(Function(k) k <> "Model"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LayTblManImportsTheFiltersOfAFileThatEndsInABlankLine()
        Using s As New HostSession({"LayerTableRecord|40|2|Name=Walls"})
            Dim lfe = Path.Combine(s.Folder, "walls.lfe")
            ' The filter line ends in CR LF twice, so the file closes on a blank line.
            ' Encoding.Default writes the ¦ separator in the system code page.
            File.WriteAllText(lfe, "Ext<LayerFilter>¦NAME==""W*""" & vbCrLf & vbCrLf, Text.Encoding.Default)
            Using f As New LayManager()
                f.Show()
                Ctl(Of ToolStripButton)(f, "LftPan").Checked = True ' the tree pane, built on first show
                ' The empty handler leaves windows alone while the answer gives the .lfe path.
                RunAnswering(Sub() Ctl(Of ToolStripItem)(f, "FltImp").PerformClick(), Sub(x) Return, lfe)
                f.Accept.PerformClick()
            End Using
            Assert.Contains("Ext", s.Database.LayerFilters.Root.NestedFilters.Select(Function(x) x.Name))
        End Using
    End Sub

    <Fact>
    Public Sub ExpGraFilSweepsEachBulgedSegmentByItsOwnBulge()
        ' A half circle from 10,0 to 20,0 turning left (bulge 1), then a straight segment.
        Using s As New HostSession({"Polyline|32||Layer=0|Points=0,0;10,0;20,0;30,0|Bulges=0;1;0;0"}, "32", "1")
            ' Bulge 1 means a 180° arc, so the chord of 10 gives radius 5. The SVG arc ends at
            ' 20,0 with radius 5 on both axes and with its large-arc and sweep flags at 0.
            Dim svg = Path.Combine(s.Folder, "out.svg")
            ' The export writes to the path given as the answer.
            RunAnswering(AddressOf MiscCmdUtils.SvgExport, svg)
            Assert.Contains("A 5.000 5.000 0 0 0 20.000 0.000", File.ReadAllText(svg))
        End Using
    End Sub
End Class
