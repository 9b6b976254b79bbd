Imports Teigha.DatabaseServices
Imports System.Windows.Forms
Imports ToolPac

''' Layer dialogs and the plot-style list.
Public Class LayerTests

    ''' <summary>
    ''' Each entry is one case. Red is no colour number but 50 is a transparency, while 255,0,0 is a
    ''' colour and half is no number. The first keeps colour index 7 and gets alpha 127; the second
    ''' gets RGB 255,0,0 and keeps alpha 255.
    ''' </summary>
    <Fact>
    Public Sub LayTblPrpKeepsColourAndTransparencyThatAreNoNumbers()
        For Each entry In {"red|50", "255,0,0|half"}
            ' A new session for each entry starts both cases from the same fresh layer. The answer
            ' 50 is the line's handle, whose layer Walls is the one renamed.
            Using s As New HostSession({"LayerTableRecord|40|2|Name=Walls", "Line|50||Layer=Walls|StartPoint=0,0,0|EndPoint=10,0,0"}, "50")
                Using f As New LayProperties()
                    f.Show()
                    Ctl(Of TextBox)(f, "LayNam").Text = "Partitions"
                    Ctl(Of TextBox)(f, "LayCol").Text = entry.Split("|"c)(0)
                    Ctl(Of ComboBox)(f, "LayTrn").Text = entry.Split("|"c)(1)
                    f.ValidateChildren() ' as the focus leaves the boxes for OK
                    f.Accept.PerformClick()
                End Using
                Dim lay = DirectCast(s.Database.GetObjectId(False, New Handle(&H40), 0).GetObject(OpenMode.ForRead), LayerTableRecord)
                Assert.Equal("Partitions", lay.Name)
                ' a colour or transparency that is no number leaves that one as it was
                Dim colour = If(lay.Color.ColorMethod = Teigha.Colors.ColorMethod.ByAci, CStr(lay.Color.ColorIndex), $"{lay.Color.Red},{lay.Color.Green},{lay.Color.Blue}")
                Assert.Equal(If(entry.StartsWith("red"), "7 127", "255,0,0 255"), colour & " " & lay.Transparency.Alpha)
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Both layers are off and Doors is made current. A current layer cannot be frozen, so FrzOff
    ''' freezes Walls and leaves Doors.
    ''' </summary>
    <Fact>
    Public Sub LayTblManFreezesTheOffLayersButTheCurrentOne()
        Using s As New HostSession({"LayerTableRecord|40|2|Name=Walls|IsOff=True", "LayerTableRecord|41|2|Name=Doors|IsOff=True"})
            Dim lt = DirectCast(s.Database.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
            s.Database.Clayer = lt("Doors")
            Using f As New LayManager()
                f.Show()
                Dim grd = Ctl(Of DataGridView)(f, "PrcGrd")
                ' SelectAll puts every layer in the selection FrzOff works on.
                grd.SelectAll()
                Ctl(Of ToolStripMenuItem)(f, "FrzOff").PerformClick()
                f.Accept.PerformClick()
            End Using
            Dim walls = DirectCast(lt("Walls").GetObject(OpenMode.ForRead), LayerTableRecord), doors = DirectCast(lt("Doors").GetObject(OpenMode.ForRead), LayerTableRecord)
            Assert.Equal({True, False}, {walls.IsFrozen, doors.IsFrozen})
        End Using
    End Sub

    <Fact>
    Public Sub LayTblManStoresTheNewNameOfALayerFilter()
        Using s As New HostSession({})
            Dim tree = s.Database.LayerFilters
            ' LayerFilters hands back a filter tree, and the edited tree only takes effect once it
            ' is assigned back to the database.
            tree.Root.NestedFilters.Add(New Teigha.LayerManager.LayerFilter With {.Name = "Red", .FilterExpression = "COLOR==""1"""})
            s.Database.LayerFilters = tree
            Using f As New LayManager()
                f.Show()
                Ctl(Of ToolStripButton)(f, "LftPan").Checked = True ' the tree pane, built on first show
                Dim tre = Ctl(Of TreeView)(f, "TreVue")
                ' Red is found two levels below the first root node.
                tre.SelectedNode = tre.Nodes(0).Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)()).Single(Function(n) n.Text = "Red")
                DialogAnswers.RunAnswering(Sub() Ctl(Of ToolStripMenuItem)(f, "FltRen").PerformClick(),
                                           Sub(w)
                                               ' Only the GenInputCls prompt is answered; any other
                                               ' window is left as it is.
                                               If TypeOf w IsNot GenInputCls Then Return
                                               Ctl(Of TextBox)(w, "TxtBox").Text = "Reds"
                                               Ctl(Of Button)(w, "Accept").PerformClick()
                                           End Sub)
                f.Accept.PerformClick()
            End Using
            ' The new name is looked up among the root's nested filters after OK has closed the
            ' dialog.
            Assert.Contains("Reds", s.Database.LayerFilters.Root.NestedFilters.Cast(Of Teigha.LayerManager.LayerFilter)().Select(Function(x) x.Name))
        End Using
    End Sub

    <Fact>
    Public Sub InqPstLstShowsATableWithoutPlotStyles()
        Using s As New HostSession({})
            ' The table goes into Plotters, Plot Styles under the test's base folder.
            Dim folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Plotters", "Plot Styles")
            Directory.CreateDirectory(folder)
            Dim table = Path.Combine(folder, "nostyles.stb")
            ' The file is sixty zero bytes followed by zlib-compressed text holding only a
            ' description line, so it names no plot styles.
            File.WriteAllBytes(table, New Byte(59) {}.Concat(Ionic.Zlib.ZlibStream.CompressString("description=""empty""" & vbLf)).ToArray())
            Try
                Using f As New InqPstList()
                    f.Show()
                    Dim list = Ctl(Of ToolStripComboBox)(f, "FndLst")
                    list.SelectedIndex = list.Items.IndexOf("nostyles.stb")
                    Assert.Equal(0, Ctl(Of DataGridView)(f, "PrcGrd").RowCount)
                    f.Close()
                End Using
            Finally
                ' Finally deletes the table even if an assertion fails, so it does not stay in the
                ' shared folder.
                File.Delete(table)
            End Try
        End Using
    End Sub

End Class
