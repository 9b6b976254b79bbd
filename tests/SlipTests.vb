Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Slips (wrong results), each through its command as AppCommands calls it behind the
''' licence gate, on the input that showed the fault.
Public Class SlipTests

    ''' <summary>
    ''' Presses the named Button as if it were clicked, which runs its Click handlers synchronously.
    ''' </summary>
    Private Shared Sub Click(f As Form, name As String)
        Ctl(Of Button)(f, name).PerformClick()
    End Sub

    ' ---- objects and surfaces

    <Fact>
    Public Sub ObjCnvTypTurnsALineIntoAnXlineThroughBothPoints()
        ' The answers give the source type, the target type and the handle of the object to
        ' convert.
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,5,0"}, "Line", "Xline", "20")
            ObjCmdUtils.Convert()
            ' The original line has to be erased, not merely left in place beside the new one.
            Assert.True(Obj(Of Line)(s.Database, &H20).IsErased)
            Dim xl = ModelSpace(s.Database).OfType(Of Xline)().Single()
            Assert.Equal(Point3d.Origin, xl.BasePoint)
            ' The direction is the normalised vector from 0,0 to 10,5, and the base point is the
            ' line's start.
            Assert.Equal(New Vector3d(10, 5, 0).GetNormal(), xl.UnitDir)
        End Using
    End Sub

    <Fact>
    Public Sub SurBrkObjCutsEachFigureOnlyWhereItCrossesTheSurface()
        Using s As New HostSession({"Surface|90||Vertices=5,-100,-100;5,100,-100;5,100,100;5,-100,100|FaceArray=4;0;1;2;3",
                                    "Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0",
                                    "Line|21||Layer=0|StartPoint=0,10,0|EndPoint=10,0,0"}, "90", "20 21")
            Run("SurCmdUtils", "Break")
            ' The pieces are picked out as the lines whose handles are above the surface's.
            Dim pieces = ModelSpace(s.Database).OfType(Of Line)().Where(Function(l) l.Handle.Value > &H90).ToList()
            Assert.Equal(4, pieces.Count)
            Assert.Equal({New Point3d(0, 10, 0), New Point3d(5, 5, 0)}, pieces.Where(Function(l) l.EndPoint.Y > 0 OrElse l.StartPoint.Y > 0).Select(Function(l) l.StartPoint).ToArray())
        End Using
    End Sub

    ' ---- annotation

    <Fact>
    Public Sub AnnEncTxtDecryptsWithTheKeyItWasEncryptedWith()
        ' One "30" is answered for each pick in the three rounds.
        Using s As New HostSession({"DBText|30||Layer=0|TextString=12.345 m 7|Position=0,0,0|Height=2.5"}, "30", "30", "30")
            ' The rounds are: encrypt with 1234, try 9876, then decrypt with 1234. A mismatched
            ' key must leave the displayed text alone.
            For Each key In {"1234", "9876", "1234"}
                Using f As New AnnEncrypt()
                    f.Show()
                    Click(f, "ObjSel")
                    Ctl(Of TextBox)(f, "KeyTxt").Text = key
                    Ctl(Of TextBox)(f, "ConTxt").Text = key
                    Ctl(Of TextBox)(f, "DisTxt").Text = "SECRET"
                    Click(f, "Accept")
                End Using
                ' The wrong key is refused with a message, and the text keeps showing the cover
                ' text set in the first round.
                If key = "9876" Then
                    Assert.Contains("DS> Object (30) Encryption Key Mismatch !!!", s.Output)
                    Assert.Equal("SECRET", Obj(Of DBText)(s.Database, &H30).TextString)
                End If
            Next
            ' The third round, with the first key, brings back the original string.
            Assert.Equal("12.345 m 7", Obj(Of DBText)(s.Database, &H30).TextString)
        End Using
    End Sub

    <Fact>
    Public Sub AnnStrCodLeavesNoCodeMarkersBehind()
        ' Each MText mixes font, height and underline codes with its plain text. Only the plain
        ' text may remain.
        Using s As New HostSession({"MText|31||Layer=0|Contents=\\fArial\|b1\;Boxed note|Location=0,10,0|TextHeight=2.5",
                                    "MText|32||Layer=0|Contents=\\H2x\;\\LBig Under|Location=0,20,0|TextHeight=2.5"}, "31 32"),
              f As New AnnStripCodes()
            f.Show()
            Click(f, "ObjSel")
            ' Checks every CheckBox that shares FntCod's parent, so every kind of code in that
            ' group is stripped.
            For Each c In f.Controls.Find("FntCod", True).First().Parent.Controls.OfType(Of CheckBox)()
                c.Checked = True
            Next
            Click(f, "Accept")
            Assert.Equal("Boxed note", Obj(Of MText)(s.Database, &H31).Contents)
            Assert.Equal("Big Under", Obj(Of MText)(s.Database, &H32).Contents)
        End Using
    End Sub

    <Fact>
    Public Sub TblModDecStripsRepeatedCodesWithTheirMarkers()
        ' Cell (0,1) holds three colour codes in a row, and each must go together with its marker,
        ' leaving RGB.
        Using s As New HostSession({"Table|50||Layer=0|Position=0,0,0|NumRows=1|NumColumns=2|RowHeights=1|ColumnWidths=5;5|CellTexts=\\fTimes\;E;\\C1\;R\\C3\;G\\C5\;B"}, "50")
            TblCmdUtils.StripCodes()
            Dim t = Obj(Of Table)(s.Database, &H50)
            Assert.Equal({"E", "RGB"}, {t.TextString(0, 0), t.TextString(0, 1)})
        End Using
    End Sub

    <Fact>
    Public Sub AnnMinSizSetsTheActualSizeTimesTheScaleFactor()
        ' The answers are the MText's handle and the scale factor 2.
        Using s As New HostSession({"MText|31||Layer=0|Contents=abcd|Location=0,10,0|TextHeight=2|Width=50|Height=20"}, "31", "2")
            AnnCmdUtils.SetMinSize()
            Dim mt = Obj(Of MText)(s.Database, &H31)
            ' The actual width of "abcd" at height 2 is under 25, so the new width (twice that)
            ' differs from the old 50. This shows the width was really set.
            Assert.True(mt.ActualWidth < 25)
            Assert.Equal(2 * mt.ActualWidth, mt.Width, 9)
            Assert.Equal(2 * mt.ActualHeight, mt.Height, 9)
        End Using
    End Sub

    <Fact>
    Public Sub AnnHndPstPutsEachCopiedTableRowBackWithoutALineFeed()
        Using s As New HostSession({"Table|50||Layer=0|Position=0,0,0|NumRows=2|NumColumns=2|RowHeights=1;1|ColumnWidths=5;5|CellTexts=A;B;C;D"}, "Normal", "50")
            AnnCmdUtils.HandleCopy()
            ' Copied rows are lines whose cells are separated by " | ". Editing the second row
            ' shows whether paste writes each row back to its own row.
            Clipboard.SetText(Clipboard.GetText().Replace("C | D", "E | F"))
            AnnCmdUtils.HandlePaste()
            Dim t = Obj(Of Table)(s.Database, &H50)
            ' Row 0 is unchanged and row 1 takes the edited cells, with no line feed left inside
            ' them.
            Assert.Equal({"A", "B", "E", "F"}, {t.TextString(0, 0), t.TextString(0, 1), t.TextString(1, 0), t.TextString(1, 1)})
        End Using
    End Sub

    ''' With the arrow right of the text, the leader lands on the text's right edge from the east.
    <Fact>
    Public Sub CnvLeaMleAndCnvTxtLeaLandEastOfTextLeftOfTheArrow()
        ' The MText sits at 10,6 with height 1, so its middle is at y 5.5. The DBText's base is at
        ' 20, so its middle is at 20.5. Both arrows (20,0 and the picked 20,15) lie to the right
        ' of the text.
        Using s As New HostSession({"Leader|31||Layer=0|Vertices=20,0,0;13.2,5.2,0",
                                    "MText|32||Layer=0|Contents=TAG|Location=10,6,0|TextHeight=1",
                                    "DBText|33||Layer=0|TextString=NOTE|Position=10,20,0|Height=1"}, "31", "33", "20,15")
            Conversions.LeaderToMleader()
            Conversions.TextToLeader()
            ' Sorted by handle, so the leader's conversion comes first and the text's second.
            Dim made = ModelSpace(s.Database).OfType(Of MLeader)().OrderBy(Function(m) m.Handle.Value).ToList()
            Assert.Equal(2, made.Count)
            Dim tag = made(0).MText, note = made(1).MText
            ' The landing starts at the text's right edge (10 + width) and extends by the dogleg
            ' length and the landing gap.
            Assert.Equal(New Point3d(10 + tag.ActualWidth + made(0).DoglegLength + made(0).LandingGap, 5.5, 0), made(0).GetLastVertex(0))
            Assert.Equal(New Point3d(10 + note.ActualWidth + made(1).DoglegLength + made(1).LandingGap, 20.5, 0), made(1).GetLastVertex(0))
        End Using
    End Sub

    ' ---- blocks

    ''' DOOR holds a line and the attribute definition NUM; line 62 runs from 0,5 to 10,5.
    Private Shared ReadOnly Door As String() = {
        "BlockTableRecord|40|1|Name=DOOR",
        "Line|41|40|Layer=0|StartPoint=0,0,0|EndPoint=1,0,0",
        "AttributeDefinition|44|40|Layer=0|Tag=NUM|Prompt=Number|TextString=|Position=0,1,0|Height=1",
        "Line|62||Layer=0|StartPoint=0,5,0|EndPoint=10,5,0"}

    ''' A rotation typed in degrees is stored in radians, by BlkInsInc and by BlkInsObj.
    <Fact>
    Public Sub BlkInsIncAndBlkInsObjTurnTheTypedDegreesIntoRadians()
        ' The answers give the insertion point, an empty reply, and the handle of the line to
        ' insert on.
        Using s As New HostSession(Door, "1,1", "", "62")
            Using f As New BlkInsertIncr()
                f.Show()
                Ctl(Of ListBox)(f, "BlkLst").SelectedItem = "DOOR"
                Ctl(Of ListBox)(f, "AttLst").SelectedItem = "NUM"
                Ctl(Of TextBox)(f, "InsRot").Text = "90"
                Click(f, "Accept")
            End Using
            Using f As New BlkInsertOnObj()
                f.Show()
                Ctl(Of RadioButton)(f, "InsBlk").Checked = True
                Ctl(Of ListBox)(f, "BlkLst").SelectedItem = "DOOR"
                Ctl(Of TextBox)(f, "RotAng").Text = "90"
                Click(f, "ObjSel")
                Click(f, "Accept")
            End Using
            Dim made = ModelSpace(s.Database).OfType(Of BlockReference)().ToList()
            ' Three references are expected across the two dialogs.
            Assert.Equal(3, made.Count)
            ' 90 degrees is π/2 radians, compared to nine decimal places.
            Assert.All(made, Sub(r) Assert.Equal(Math.PI / 2, r.Rotation, 9))
        End Using
    End Sub

    <Fact>
    Public Sub BlkAttMulKeepsTheTypedWidth()
        Using s As New HostSession(Door), f As New AttMultiline()
            f.Show()
            Dim blocks = Ctl(Of ListBox)(f, "BlkLst")
            blocks.SetSelected(blocks.Items.IndexOf("DOOR"), True)
            Dim tags = Ctl(Of ListBox)(f, "SngLst")
            ' Tag items are listed as block|tag.
            tags.SetSelected(tags.Items.IndexOf("DOOR|NUM"), True)
            Ctl(Of TextBox)(f, "WidVal").Text = "25"
            Click(f, "Accept")
            Dim def = Obj(Of AttributeDefinition)(s.Database, &H44)
            Assert.True(def.IsMTextAttributeDefinition)
            ' The definition must become multiline and carry the typed width of 25, not a computed
            ' one.
            Assert.Equal(25.0, def.MTextAttributeDefinition.Width)
        End Using
    End Sub

    ' ---- xrefs, import and export

    <Fact>
    Public Sub XrfExtMulPutsTheObjectsWhereTheXrefInsertShowsThem()
        ' The pipe in the layer name is escaped because | separates the record's fields.
        Using s As New HostSession({"LayerTableRecord|60|2|Name=SITE\|WALL",
                                    "BlockTableRecord|40|1|Name=SITE|PathName=site.dwg",
                                    "Line|41|40|Layer=SITE\|WALL|StartPoint=0,0,0|EndPoint=5,0,0",
                                    "BlockReference|50||Layer=0|BlockTableRecord=40|Position=100,0,0"}),
              f As New XrefExtract()
            f.Show()
            Click(f, "Accept")
            ' Single requires that the extraction leaves exactly one line in model space.
            Dim line = ModelSpace(s.Database).OfType(Of Line)().Single()
            Assert.Equal(New Point3d(100, 0, 0), line.StartPoint)
            ' The xref's line runs from 0 to 5 and its insert is at 100,0, so the extracted line
            ' runs from 100 to 105.
            Assert.Equal(New Point3d(105, 0, 0), line.EndPoint)
        End Using
    End Sub

    <Fact>
    Public Sub ImpGraFilInsertsTheBlockMadeFromAnSvgFile()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"}, "100,50")
            Dim svg = Path.Combine(s.Folder, "plan.svg")
            File.WriteAllText(svg, "<svg xmlns=""http://www.w3.org/2000/svg""><circle cx=""50"" cy=""50"" r=""5"" />" &
                              "<rect x=""2"" y=""3"" width=""4"" height=""5"" stroke=""red"" /><polygon points=""1,1 5,1 5,4"" stroke=""blue"" />" &
                              "<polyline points=""0,2 3,5 7,2"" stroke=""#00FF00"" /><path stroke=""red"" d=""M1,1 L2,2 M3,3 L4,4"" />" &
                              "<path fill=""blue"" d=""M5,5 L6,5 L6,6 Z"" /><text x=""1"" y=""2"" font-size=""10"">Hi</text></svg>")
            ' The file dialog is answered with the SVG's path.
            RunAnswering(Sub() Run("ImpCmdUtils", "VectorBlock"), svg)
            Dim ref = ModelSpace(s.Database).OfType(Of BlockReference)().Single()
            ' The block takes the file's base name.
            Assert.Equal("plan", ref.Name)
            Assert.Equal(New Point3d(100, 50, 0), ref.Position)
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim shapes = DirectCast(tr.GetObject(ref.BlockTableRecord, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)().
                    Select(Function(o) tr.GetObject(o, OpenMode.ForRead)).ToList()
                ' SVG's y axis points down, so every y is negated. For example, the rect at 2,3
                ' with size 4 by 5 becomes (2,-3) (6,-3) (6,-8) (2,-8). Rect, polygon and Z paths
                ' are closed. Each M starts a separate open polyline. A fill with no stroke gives
                ' BYLAYER.
                Assert.Equal({"255,0,0 True (2,-3) (6,-3) (6,-8) (2,-8)", "0,0,255 True (1,-1) (5,-1) (5,-4)", "0,255,0 False (0,-2) (3,-5) (7,-2)",
                              "255,0,0 False (1,-1) (2,-2)", "255,0,0 False (3,-3) (4,-4)", "BYLAYER True (5,-5) (6,-5) (6,-6)"},
                             shapes.OfType(Of Polyline)().Select(Function(p) $"{p.Color} {p.Closed} " & String.Join(" ", Enumerable.Range(0, p.NumberOfVertices).Select(Function(i) p.GetPoint2dAt(i)))))
                Dim text = shapes.OfType(Of MText)().Single()
                ' The text gets the Arial font code, and it lands at its x,y with y negated.
                Assert.Equal("\fArial;Hi", text.Contents)
                Assert.Equal(New Point3d(1, -2, 0), text.Location)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ExpGraFilWritesAViewBoxFromTheCornerOfTheObjects()
        ' The line spans x 10..30 at y 10, and the circle spans y 18..22. That makes the extents
        ' 20 by 12, measured from the lower-left corner 10,10.
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=10,10,0|EndPoint=30,10,0", "Circle|21||Layer=0|Center=20,20,0|Radius=2"}, "20 21", "1")
            Dim svg = Path.Combine(s.Folder, "out.svg")
            RunAnswering(AddressOf MiscCmdUtils.SvgExport, svg)
            Assert.Contains("viewBox='0 0 20.000 12.000'", File.ReadAllText(svg))
        End Using
    End Sub

    ' ---- palette and dialog controls

    ''' A press and release of the left button on the middle of c, as the display hands them on.
    Private Shared Sub ClickOn(c As Control)
        For Each msg In {&H201, &H202}
            ' These are the Win32 left-button down and up messages. The down message carries the
            ' left-button flag as wParam. lParam packs y into the high word and x into the low
            ' word: for a 40 by 20 control it is (10 << 16) Or 20.
            c.WindowTarget.OnMessage(Message.Create(c.Handle, msg, New IntPtr(If(msg = &H201, 1, 0)), New IntPtr(c.Height \ 2 << 16 Or c.Width \ 2)))
        Next
    End Sub

    <Fact>
    Public Sub DisFltOsnButtonSwitchesSnappingOffAndBackOn()
        Using s As New HostSession({}), palette As New Bricscad.Windows.PaletteSet("DisFltOsn", Guid.NewGuid())
            Bricscad.ApplicationServices.Application.SetSystemVariable("OSMODE", 37)
            Dim osn As New DisFltOsnaps
            palette.Add("Osnaps", osn)
            palette.Visible = True
            Dim tog = Ctl(Of Control)(osn, "OsnTog")
            ' The first click adds the 16384 bit to mode 37, and the second clears it again.
            For Each want In {37 + 16384, 37}
                ClickOn(tog)
                Assert.Equal(want, CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("OSMODE")))
                Assert.Equal(If(want = 37, "ON", "OFF"), tog.Text)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub BlkLegGenPutsTheSymbolsInAtTheBlockScale()
        Using s As New HostSession(Door.Append("BlockReference|50||Layer=0|BlockTableRecord=40|Position=5,5,0|ScaleX=1|ScaleY=1|ScaleZ=1").ToArray(), "0,0"),
              f As New BlkLegend()
            ' The saved scale is reset first, so the 1.5 read back later must have been saved by
            ' OK.
            SupExtRegistry.RegPutValue("ToolPac", "BlkLegGen", "BlkScl", "0.00")
            f.Show()
            Ctl(Of CheckBox)(f, "FldSym").Checked = True
            Ctl(Of CheckBox)(f, "FldCnt").Checked = True
            Ctl(Of TextBox)(f, "BlkScl").Text = "1.5"
            Click(f, "Accept")
            ' The saved table lists each cell's block and block scale.
            Dim saved = Path.Combine(s.Folder, "legend.dwg")
            ' The saved drawing is written as record lines, one of which starts with "Table|".
            s.Database.SaveAs(saved, DwgVersion.Current)
            Dim table = File.ReadAllLines(saved).Single(Function(l) l.StartsWith("Table|")).Split("|"c)
            ' 11 and 16 are the lengths of "CellBlocks=" and "CellBlockScales=".
            Dim blocks = table.Single(Function(p) p.StartsWith("CellBlocks=")).Substring(11).Split(";"c)
            Dim scales = table.Single(Function(p) p.StartsWith("CellBlockScales=")).Substring(16).Split(";"c)
            ' Among the cells whose block entry isn't 0, only the scale 1.5 may appear.
            Assert.Equal({"1.5"}, Enumerable.Range(0, blocks.Length).Where(Function(i) blocks(i) <> "0").Select(Function(i) scales(i)).Distinct().ToArray())
            ' OK keeps the choices, as Cancel does: the dialog opens again with them.
            Using g As New BlkLegend()
                g.Show()
                ' The reopened dialog must show the typed scale and the checked count field.
                Assert.Equal({"1.5", "True"}, {Ctl(Of TextBox)(g, "BlkScl").Text, Ctl(Of CheckBox)(g, "FldCnt").Checked.ToString()})
            End Using
        End Using
    End Sub
End Class
