Imports System.Drawing
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Image commands: world files on a comma-decimal locale, the image editor's drawing and its dialogs' entries.
Public Class ImageEditorEntryTests

    ''' Writes a w x h white image of the given format into the session's folder.
    Private Shared Function Picture(s As HostSession, name As String, w As Integer, h As Integer, format As Imaging.ImageFormat) As String
        Dim file = Path.Combine(s.Folder, name)
        Using bmp As New Bitmap(w, h, Imaging.PixelFormat.Format24bppRgb)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
            End Using
            bmp.Save(file, format)
        End Using
        Return file
    End Function

    ''' Calls the editor's picture handler (MouseDown, MouseMove or MouseUp) as the left button gives it at x,y.
    Private Shared Sub Mouse(f As ImgEditor, handler As String, x As Integer, y As Integer)
        GetType(ImgEditor).GetMethod("PicBox_" & handler, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, {Ctl(Of PictureBox)(f, "PicBox"), New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    ' ImgWldIns and ImgWldFil on a machine whose decimal separator is a comma: world files keep dots
    <Fact>
    Public Sub ImgWldInsAndImgWldFilReadAndWriteDotDecimalsOnACommaLocale()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Using s As New HostSession({}, "Yes")
            Dim file = Picture(s, "site.png", 20, 10, Imaging.ImageFormat.Png)
            IO.File.WriteAllLines(Path.Combine(s.Folder, "site.pgw"), {"0.5", "0", "0", "-0.5", "100", "205"})
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Try
                DialogAnswers.RunAnswering(AddressOf ImgCmdUtils.WorldInsert, file)
                Dim img = DrawingObjects.ModelSpace(s.Database).OfType(Of RasterImage)().Single()
                Assert.True(img.Orientation.Origin.IsEqualTo(New Point3d(99.75, 200.25, 0)), img.Orientation.Origin.ToString())
                Assert.Equal(New Vector3d(10, 5, 0), img.Orientation.Xaxis + img.Orientation.Yaxis)
                Console.SetIn(New StringReader(img.Handle.Value.ToString("X") & vbLf))
                ImgCmdUtils.WorldMakeFile()
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = culture
            End Try
            Assert.Equal({"0.5000000000000000", "0.0000000000000000"}, IO.File.ReadAllLines(Path.Combine(s.Folder, "site.pgw")).Take(2).ToArray())
        End Using
    End Sub

    ' ImgPikEdt: a point drag past the picture's edge, a line click without a drag, a tolerance or a width that isn't one
    <Fact>
    Public Sub ImgPikEdtDrawsOnlyWhereTheUserPointsAndPassesOverBadEntries()
        Using s As New HostSession({})
            Dim file = Picture(s, "white.bmp", 8, 8, Imaging.ImageFormat.Bmp)
            Using f As New ImgEditor()
                f.Show()
                DialogAnswers.RunAnswering(Sub() Ctl(Of ToolStripButton)(f, "ImgOpn").PerformClick(), Sub(w) If w IsNot f Then w.Close(), file)
                Ctl(Of ToolStripButton)(f, "ModPnt").PerformClick()
                Mouse(f, "MouseMove", 20, 2)
                Ctl(Of ToolStripButton)(f, "ModLin").PerformClick()
                Mouse(f, "MouseDown", 1, 1) : Mouse(f, "MouseMove", 6, 1) : Mouse(f, "MouseUp", 6, 1)
                Mouse(f, "MouseDown", 1, 6) : Mouse(f, "MouseUp", 1, 6)
                Dim pic = DirectCast(Ctl(Of PictureBox)(f, "PicBox").Image, Bitmap)
                Assert.Equal(Color.Black.ToArgb(), pic.GetPixel(3, 1).ToArgb())
                Assert.Equal(Color.White.ToArgb(), pic.GetPixel(3, 4).ToArgb())
                DialogAnswers.RunAnswering(Sub() Ctl(Of ToolStripMenuItem)(f, "MnuTrn").PerformClick(),
                                           Sub(w)
                                               If w Is f Then Return
                                               Ctl(Of TextBox)(w, "TxtBox").Text = "ten"
                                               w.DialogResult = DialogResult.OK
                                           End Sub)
                f.Close()
            End Using
            Using w As New ImgEditorScale()
                Ctl(Of TextBox)(w, "OrgWid").Text = "8" : Ctl(Of TextBox)(w, "OrgHgt").Text = "8"
                w.Show()
                System.Windows.Forms.Application.DoEvents()
                Ctl(Of TextBox)(w, "AbsWid").Text = "99999999999"
                Assert.Equal("100", Ctl(Of TextBox)(w, "RelWid").Text)
            End Using
        End Using
    End Sub

    ' ImgFaxIns: a scale that isn't a number ends the insert and gives the cursor back
    <Fact>
    Public Sub ImgFaxInsGivesTheCursorBackWhenTheScaleIsNotANumber()
        Using s As New HostSession({})
            Dim fax = Picture(s, "fax.tif", 8, 4, Imaging.ImageFormat.Tiff)
            Using f As New ImgFax()
                f.Show()
                DialogAnswers.RunAnswering(Sub() f.FilLod.PerformClick(), Sub(w) If w IsNot f Then w.Close(), fax)
                f.InsHor.Text = "10" : f.InsVer.Text = "20" : f.InsScl.Text = "half"
                Assert.ThrowsAny(Of Exception)(Sub() f.InsSelected.PerformClick())
                Assert.Equal(Cursors.Default, f.Cursor)
                f.Close()
            End Using
        End Using
    End Sub
End Class
