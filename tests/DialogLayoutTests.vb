Imports System.Drawing
Imports System.Windows.Forms
Imports Application = Bricscad.ApplicationServices.Application
Imports ToolPac

''' Each dialog and palette, opened as its command opens it, shows every control that its job uses inside its
''' client area at its opening size.
Public Class DialogLayoutTests

    ''' The visible controls of a form, tool strip items included, that are empty or lie outside the part of their
    ''' container that shows (a control scrolled within a scrollable container counts per its container), and the grids
    ''' that show none of their rows or columns; each named with its form.
    Public Shared Function OutOfReach(form As Form) As List(Of String)
        Dim found As New List(Of String)
        AddOutOfReach(form, form.ClientRectangle, form.Name & ": ", found)
        Return found
    End Function

    ''' shown: the part of the container's client area that shows, in the container's own coordinates.
    Private Shared Sub AddOutOfReach(container As Control, shown As Rectangle, form As String, found As List(Of String))
        Dim scroller = TryCast(container, ScrollableControl)
        If scroller IsNot Nothing AndAlso scroller.AutoScroll Then shown = Rectangle.Union(shown, scroller.DisplayRectangle)
        Dim grid = TryCast(container, DataGridView)
        If grid IsNot Nothing AndAlso (grid.RowCount > 0 AndAlso grid.DisplayedRowCount(True) = 0 OrElse grid.ColumnCount > 0 AndAlso grid.DisplayedColumnCount(True) = 0) Then
            found.Add(form & grid.Name & " shows no cells")
        End If
        If TypeOf container Is ToolStrip Then
            For Each item As ToolStripItem In DirectCast(container, ToolStrip).Items
                If item.Available AndAlso (item.IsOnOverflow OrElse Not InReach(item.Bounds, shown)) Then found.Add(form & item.Name & " " & item.Bounds.ToString())
            Next
            Return
        End If
        For Each c As Control In container.Controls
            If Not c.Visible Then Continue For
            If Not InReach(c.Bounds, shown) Then found.Add(form & c.GetType().Name & " " & c.Name & " " & c.Text & " " & c.Bounds.ToString())
            AddOutOfReach(c, Rectangle.Intersect(New Rectangle(shown.X - c.Left, shown.Y - c.Top, shown.Width, shown.Height), c.ClientRectangle), form, found)
        Next
    End Sub

    Private Shared Function InReach(bounds As Rectangle, shown As Rectangle) As Boolean
        Return bounds.Width > 0 AndAlso bounds.Height > 0 AndAlso shown.Contains(bounds)
    End Function

    ''' Runs a command's body and checks the dialog that it shows as it opens (after prepare, the user's first click), then
    ''' closes it.
    Public Shared Function Opened(body As Action, Optional prepare As Action(Of Form) = Nothing) As List(Of String)
        Dim found As List(Of String) = Nothing
        ' The window whose menu opens the dialog (a palette, the image editor) was open before.
        Dim before = System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
        DialogAnswers.RunAnswering(body, Sub(f)
                                             If found IsNot Nothing OrElse Not f.Visible OrElse before.Contains(f) Then Return
                                             If prepare IsNot Nothing Then prepare(f)
                                             found = OutOfReach(f)
                                             f.Close()
                                         End Sub)
        Return If(found, New List(Of String) From {"no dialog"})
    End Function

    <Fact>
    Public Sub EachDialogOpensWithItsControlsInReach()
        ' DwgHisDia lists the drawings of its history file, which it loads as it opens.
        Dim history = Path.Combine(Path.GetDirectoryName(GetType(DwgHistory).Assembly.Location), "Data", "dwghist.xml")
        Dim kept = If(File.Exists(history), File.ReadAllText(history), Nothing)
        File.WriteAllText(history, "<DocumentElement>" & String.Concat(Enumerable.Range(1, 3).Select(Function(i) $"<DwgHistory><File>plan{i}.dwg</File><Path>/tmp</Path><Opened>2024-01-0{i}T10:00:00</Opened><Closed>2024-01-0{i}T11:00:00</Closed><Total>01:00</Total><GUID /></DwgHistory>")) & "</DocumentElement>")
        Dim seen As New List(Of String)
        Using s As New HostSession({})
            seen.AddRange(Opened(Sub() GenInputMod.InputWindow("New Name:", "Rename", "")))
            seen.AddRange(Opened(Sub() Application.ShowModalDialog(New PolyDirection())))
            seen.AddRange(Opened(Sub() Application.ShowModalDialog(New DrawTextOutline())))
            seen.AddRange(Opened(Sub() Application.ShowModalDialog(New PolyEditElev())))
            seen.AddRange(Opened(Sub() Application.ShowModalDialog(New AppSettings()), Sub(f) Ctl(Of TabControl)(f, "TabCon").SelectedTab = Ctl(Of TabPage)(f, "PagLayer")))
            seen.AddRange(Opened(Sub() Application.ShowModalDialog(New AnnEncrypt())))
            ' ImgPikEdt, an image opened, then the picture's Scale ...
            Dim picture = Path.Combine(s.Folder, "scale.png")
            Using bmp As New Bitmap(40, 20)
                bmp.Save(picture, Imaging.ImageFormat.Png)
            End Using
            Using editor As New ImgEditor()
                editor.Show()
                DialogAnswers.RunAnswering(Sub() Ctl(Of ToolStripButton)(editor, "ImgOpn").PerformClick(), Sub(f) Return, picture)
                seen.AddRange(Opened(Sub() Ctl(Of ToolStripMenuItem)(editor, "MnuScl").PerformClick()))
            End Using
            ' LyoMgrDia's Create > New ..., and with the layouts ticked Edit > Prefix/Suffix ... and Rename > Sequential ...
            Using palette As New Bricscad.Windows.PaletteSet("LyoMgrDia", Guid.NewGuid()) With {.MinimumSize = New Size(175, 280)}, manager As New LyoManager()
                palette.Add("LyoMgrDia", manager)
                palette.Visible = True
                System.Windows.Forms.Application.DoEvents()
                seen.AddRange(Opened(Sub() Ctl(Of ToolStripItem)(manager, "CreNew").PerformClick()))
                Ctl(Of ToolStripItem)(manager, "LstSel").PerformClick()
                seen.AddRange(Opened(Sub() Ctl(Of ToolStripItem)(manager, "EdtPre").PerformClick()))
                seen.AddRange(Opened(Sub() Ctl(Of ToolStripItem)(manager, "EdtSeq").PerformClick()))
            End Using
            Using palette As New Bricscad.Windows.PaletteSet("DwgHisDia", Guid.NewGuid()) With {.MinimumSize = New Size(180, 200)}
                palette.Add("DwgHistory", New DwgHistory())
                palette.Visible = True
                System.Windows.Forms.Application.DoEvents()
                seen.AddRange(OutOfReach(palette))
            End Using
        End Using
        If kept Is Nothing Then File.Delete(history) Else File.WriteAllText(history, kept)
        Assert.True(seen.Count = 0, String.Join(vbLf, seen))
    End Sub
End Class
