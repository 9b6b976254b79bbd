Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports ToolPac

''' More drawing-file commands (Dwg*, Dis*), called behind the licence gate as AppCommands calls them.
Public Class DwgProcessRepathRedefineTests
    ''' <summary>
    ''' The two lines share the origin, one running 10 along X and the other 5 along Y; their
    ''' handles are 20 and 21.
    ''' </summary>
    Private Shared ReadOnly TwoLines As String() = {"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0", "Line|21||Layer=0|StartPoint=0,0,0|EndPoint=0,5,0"}

    Private Shared Function OpenNames() As String()
        ' Returns only the file name of each open document, without its folder.
        Return Bricscad.ApplicationServices.Application.DocumentManager.Cast(Of Document)().Select(Function(d) Path.GetFileName(d.Name)).ToArray()
    End Function

    ''' Runs the batch processor opened as the command opens it (FrmOpt = task) on one drawing, setup filling the task's page,
    ''' and returns the status it shows for it; disposes the task pages its Load took off the form.
    Private Shared Function RunProcess(task As String, dwg As String, setup As Action(Of DwgProcess)) As String
        ' The task name has to be in FrmOpt before DwgProcess is constructed, since the form takes
        ' its pages from it during Load.
        AppSupport.FrmOpt = task
        Using f As New DwgProcess()
            ' The pages are listed before Show, while TabCon still holds all of them.
            Dim pages = Ctl(Of TabControl)(f, "TabCon").TabPages.Cast(Of TabPage)().ToList()
            Try
                f.Show()
                Ctl(Of CheckBox)(f, "DwgBak").Checked = False
                setup(f)
                Dim grid = Ctl(Of DataGridView)(f, "PrcLst")
                ' The drawing is added as the only row, so row 0 is the one whose status cell is
                ' returned.
                grid.Rows.Add(dwg, "", "", "")
                Ctl(Of Button)(f, "StartStop").PerformClick()
                Return CStr(grid.Rows(0).Cells(3).Value)
            Finally
                For Each p In pages
                    p.Dispose()
                Next
            End Try
        End Using
    End Function

    Private Shared Function ReadBack(dwg As String) As Database
        Dim db As New Database(False, True)
        ' Database(False, True) starts empty and without a document, so its contents come only
        ' from the file read here.
        db.ReadDwgFile(dwg, FileShare.Read, False, "")
        Return db
    End Function

    ' DwgRepRef
    <Fact>
    Public Sub RepathRewritesTheFontPathOfTheTextStylesInTheListedDrawing()
        ' Style Notes starts with its font under C:\Old, which is the prefix the Repath row
        ' replaces.
        Using s As New HostSession({"TextStyleTableRecord|40|3|Name=Notes|FileName=C:\\Old\\romans.shx"})
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            ' The row gives the kind Style, the option Left, the old prefix and the new one.
            Dim res = RunProcess("Repath", dwg, Sub(f) Ctl(Of DataGridView)(f, "RepathPrcGrd").Rows.Add("Style", "Left", "C:\Old", "D:\New"))
            Assert.Equal("Processed, Drawing File Updated!", res)
            Using db = ReadBack(dwg), tr = db.TransactionManager.StartTransaction()
                Dim st = DirectCast(tr.GetObject(db.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
                ' The file name is kept and only its folder changes, from C:\Old to D:\New.
                Assert.Equal("D:\New\romans.shx", DirectCast(tr.GetObject(st("Notes"), OpenMode.ForRead), TextStyleTableRecord).FileName)
            End Using
        End Using
    End Sub

    ' DwgBlkRed
    <Fact>
    Public Sub RedefineReplacesTheBlockDefinitionFromTheNamedDrawing()
        ' DOOR starts with a single line at handle 41, and reference 50 in model space inserts it.
        Using s As New HostSession({"BlockTableRecord|40|1|Name=DOOR", "Line|41|40|Layer=0|StartPoint=0,0,0|EndPoint=1,0,0",
                                    "BlockReference|50||Layer=0|BlockTableRecord=40|Position=5,5,0|ScaleX=1|ScaleY=1|ScaleZ=1"})
            Dim dwg = Path.Combine(s.Folder, "job.dwg")
            File.Copy(Path.Combine(s.Folder, "test.dwg"), dwg)
            Dim src = Path.Combine(s.Folder, "door.dwg")
            ' The source drawing holds one circle of radius 3, which becomes DOOR's new contents.
            File.WriteAllLines(src, {"Circle|20||Layer=0|Center=0,0,0|Radius=3"})
            ' The row pairs the block name with the drawing it is redefined from.
            Dim res = RunProcess("Redefine", dwg, Sub(f) Ctl(Of DataGridView)(f, "RedGrd").Rows.Add("DOOR", src))
            Assert.Equal("Processed, Drawing File Updated!", res)
            Using db = ReadBack(dwg), tr = db.TransactionManager.StartTransaction()
                Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim door = DirectCast(tr.GetObject(bt("DOOR"), OpenMode.ForRead), BlockTableRecord)
                Dim ents = door.Cast(Of ObjectId)().Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).ToList()
                ' Assert.Single fails if the old line is still in DOOR next to the circle.
                Assert.Equal(3.0, DirectCast(Assert.Single(ents), Circle).Radius)
            End Using
        End Using
    End Sub
End Class
