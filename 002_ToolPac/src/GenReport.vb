''' <summary>
''' Form that shows HTML in its WebWin browser, either a loaded file or a body string wrapped in a
''' page whose title comes from an earlier SetTitle call. Its bounds are restored on load and saved
''' on closing under the product name and the AppGenRep section. The toolbar opens the browser's
''' print, preview and save dialogs.
''' </summary>
Public Class GenReport

    ''' <summary>
    ''' Read only by SetContents, so a new title affects only the next page built there.
    ''' </summary>
    Private UseTit = "Report"

    Public Sub LoadFile(FilNam As String)

        Me.WebWin.SuspendLayout()
        Me.WebWin.Navigate(FilNam)
        ' DoEvents is pumped until the browser stops being busy, so the call returns only once
        ' loading ends.
        While Me.WebWin.IsBusy = True
            DoEvents()
        End While
        Me.WebWin.ResumeLayout()
        DoEvents()

    End Sub

    Public Sub SetTitle(TitStr As String)

        UseTit = TitStr

    End Sub

    ''' <summary>
    ''' HtmStr is inserted verbatim between the body tags, so it must already be HTML markup.
    ''' </summary>
    Public Sub SetContents(HtmStr As String)

        Dim ScrStr As String

        ScrStr = ""
        ScrStr &= "<!DOCTYPE HTML PUBLIC '-//W3C//DTD HTML 4.0 Transitional//EN'>"
        ScrStr &= "<html><head>"
        ScrStr &= "<title>" & UseTit & "</title>"
        ScrStr &= "<META content='text/html; charset=windows-1252' http-equiv=Content-Type>"
        ScrStr &= "<META name=GENERATOR content='MSHTML 8.00.6001.18852'>"
        ScrStr &= "</head><body>"
        ScrStr &= HtmStr
        ScrStr &= "</body></html>"
        With WebWin
            .SuspendLayout()
            .DocumentText = ScrStr
            While WebWin.IsBusy = True
                DoEvents()
            End While
            .ResumeLayout()
            DoEvents()
        End With

    End Sub

    Private Sub GenReport_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        RegPutValue(My.Application.Info.ProductName, "AppGenRep", "FrmTop", Top)
        RegPutValue(My.Application.Info.ProductName, "AppGenRep", "FrmLft", Left)
        RegPutValue(My.Application.Info.ProductName, "AppGenRep", "FrmHght", Height)
        RegPutValue(My.Application.Info.ProductName, "AppGenRep", "FrmWid", Width)

    End Sub

    Private Sub GenReport_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        ' Reads back the values FormClosing stores under the same keys, passing each current bound
        ' as the last argument.
        Top = RegGetValue(My.Application.Info.ProductName, "AppGenRep", "FrmTop", Top)
        Left = RegGetValue(My.Application.Info.ProductName, "AppGenRep", "FrmLft", Left)
        Height = RegGetValue(My.Application.Info.ProductName, "AppGenRep", "FrmHght", Height)
        Width = RegGetValue(My.Application.Info.ProductName, "AppGenRep", "FrmWid", Width)

    End Sub

    Private Sub ToolbarPrint_Click(sender As System.Object, e As System.EventArgs) Handles ToolbarPrint.Click

        WebWin.ShowPrintDialog()

    End Sub

    Private Sub ToolbarPreview_Click(sender As System.Object, e As System.EventArgs) Handles ToolbarPreview.Click

        WebWin.ShowPrintPreviewDialog()

    End Sub

    Private Sub ToolbarSave_Click(sender As System.Object, e As System.EventArgs) Handles ToolbarSave.Click

        WebWin.ShowSaveAsDialog()

    End Sub

End Class
