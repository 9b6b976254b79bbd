Imports System.Drawing
Imports System.Windows.Forms
Imports Application = Bricscad.ApplicationServices.Application
Imports ToolPac

''' The block, drawing, image and link dialogs and the floating palettes.
Partial Public Class DialogLayoutTests

    ''' Builds a palette as its command does, shows it, and checks it as it opens (after prepare, the user's first click).
    Private Shared Function PaletteOpened(name As String, page As String, control As Control, minimum As Size, Optional prepare As Action(Of Control) = Nothing) As List(Of String)
        Using palette As New Bricscad.Windows.PaletteSet(name, Guid.NewGuid())
            palette.Add(page, control)
            palette.MinimumSize = minimum
            palette.Visible = True
            System.Windows.Forms.Application.DoEvents()
            If prepare IsNot Nothing Then prepare(control)
            Return OutOfReach(palette)
        End Using
    End Function

    ''' Adds to seen each two controls, side by side in one container, of which one covers the other.
    Private Shared Sub AddCovered(container As Control, form As String, seen As List(Of String))
        Dim shown = container.Controls.Cast(Of Control)().Where(Function(c) c.Visible).ToList()
        For i = 0 To shown.Count - 1
            For j = i + 1 To shown.Count - 1
                If shown(i).Bounds.IntersectsWith(shown(j).Bounds) Then seen.Add(form & shown(i).Name & " covers " & shown(j).Name)
            Next
            AddCovered(shown(i), form, seen)
        Next
    End Sub

    <Fact>
    Public Sub EachBlockDrawingImageAndPaletteDialogOpensWithItsControlsInReach()
        ' LnkObjPrp asks for a linked object (31) before its dialog opens.
        Using s As New HostSession({"MText|31||Layer=0|Contents=old|Location=0,0,0|TextHeight=2.5|XData=1001:s:DSTP_LINKED;1000:s:1.0;" &
                                    "1000:s:DOC;1000:s:note.txt;1000:s:;1000:s:;1000:s:2000-01-01 00:00:00Z;1000:s:N"}, "31")
            Dim seen As New List(Of String)
            seen.AddRange(Opened(Sub() AppCommands.LnkObjPrp()))
            seen.AddRange(Opened(Sub() Application.ShowModalDialog(New BlkInsertOnObj)))
            seen.AddRange(Opened(Sub() Application.ShowModalDialog(New AttOrder)))
            seen.AddRange(Opened(Sub() Application.ShowModalDialog(New BlkLegend())))
            seen.AddRange(Opened(Sub() Application.ShowModalDialog(New ImgVecSng)))
            ' DwgExtTbl's Load takes the other task pages off its dialog, with handles still live, and a session ends with
            ' them; Mono finalizes them at the test domain's unload, where a tool strip combo box lays out images already
            ' gone: they go here, as the other DwgProcess tests dispose them.
            Dim pages As List(Of TabPage) = Nothing
            seen.AddRange(Opened(Sub()
                                     AppSupport.FrmOpt = "Tables"
                                     Dim f As New DwgProcess
                                     pages = Ctl(Of TabControl)(f, "TabCon").TabPages.Cast(Of TabPage)().ToList()
                                     Application.ShowModalDialog(f)
                                 End Sub))
            pages.ForEach(Sub(p) p.Dispose())
            seen.AddRange(Opened(Sub() Application.ShowModalDialog(New DwgRename())))
            seen.AddRange(Opened(Sub() Application.ShowModalDialog(New DwgImpView()), Sub(f) AddCovered(f, f.Name & ": ", seen)))
            seen.AddRange(Opened(Sub() Application.ShowModalDialog(New DwgPushObjs()), Sub(f) AddCovered(f, f.Name & ": ", seen)))
            seen.AddRange(Opened(Sub() Application.ShowModalDialog(New BlkInsertIncr), Sub(f) AddCovered(f, f.Name & ": ", seen)))
            seen.AddRange(PaletteOpened("DisFltKey", "Keyboard", New DisFltKeyboard, New Size(415, 105)))
            seen.AddRange(PaletteOpened("DisFltOsn", "Osnaps", New DisFltOsnaps, New Size(155, 430)))
            seen.AddRange(PaletteOpened("ObjDatMgr", "ObjDatMgr", New ObjDataEdit, New Size(275, 75)))
            seen.AddRange(PaletteOpened("ObjDatMgr", "ObjDatMgr", New ObjDataEdit, New Size(275, 75), Sub(c) Ctl(Of TabControl)(c, "TabCon").SelectedTab = Ctl(Of TabPage)(c, "TabSet")))
            Assert.True(seen.Count = 0, String.Join(vbLf, seen))
        End Using
    End Sub
End Class
