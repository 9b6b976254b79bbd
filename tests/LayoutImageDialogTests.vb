Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports ToolPac

''' General helpers behind the layout and image dialogs: jobs run as a user runs them.
Public Class LayoutImageDialogTests

    ' LyoBatPrc, Copy Objects: the picked object stays in model space and its copy goes to the ticked layout
    <Fact>
    Public Sub LyoBatPrcCopiesTheObjectsToTheLayoutAndKeepsTheOriginal()
        Using s As New HostSession({"Line|60||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0"}, "60")
            Using f As New LyoBatchProc()
                f.Show()
                Dim tabs = Ctl(Of TabControl)(f, "TabCon")
                tabs.SelectedTab = tabs.TabPages("ObjCpy")
                Ctl(Of Button)(f, "CpySel").PerformClick()
                f.Process.PerformClick()
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                Dim line = DirectCast(tr.GetObject(s.Database.GetObjectId(False, New Handle(&H60), 0), OpenMode.ForRead), Line)
                Assert.Equal(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), line.BlockId)
                Dim lay As Layout = tr.GetObject(LayoutManager.Current.GetLayoutId("Layout1"), OpenMode.ForRead)
                Dim copies = DirectCast(tr.GetObject(lay.BlockTableRecordId, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)().
                    Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of Line)().ToList()
                Assert.Equal(10.0, copies.Single().Length, 9)
            End Using
        End Using
    End Sub

    ' ImgCapIns: a target box cleared or holding no number disables OK; a number typed back enables it again
    <Fact>
    Public Sub ImgCapInsDisablesOkWhileATargetBoxHoldsNoNumber()
        Using s As New HostSession({"Line|70||StartPoint=0,0,0|EndPoint=250,100,0"})
            Using f As New ImgCaptureIns()
                f.Show()
                Dim box = Ctl(Of TextBox)(f, "TarLLX"), old = box.Text
                box.Text = ""
                f.ValidateChildren()
                Assert.False(Ctl(Of Button)(f, "Accept").Enabled)
                box.Text = old
                f.ValidateChildren()
                Assert.True(Ctl(Of Button)(f, "Accept").Enabled)
                f.Close()
            End Using
        End Using
    End Sub
End Class
