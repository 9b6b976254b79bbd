' Shows HTML reports in the WebWin browser control, either from a file or from a body fragment
' wrapped in a full page titled from UseTit. Both load paths block by pumping DoEvents until the
' browser is no longer busy, so SetTitle must run before SetContents to take effect. Window bounds
' are saved to and restored from the registry under the product name and the "AppGenRep" section.
' Toolbar buttons open the browser's own print, preview and save dialogs.
Partial Public Class GenReport
  Private UseTit As Object = "Report"

  Public Sub LoadFile(ByVal FilNam As String)

    ' Layout is suspended during navigation. The loop keeps the UI message queue running so
    ' navigation can finish before the caller continues.
    With WebWin
      .SuspendLayout()
      .Navigate(FilNam)
      Do While .IsBusy
        DoEvents()
      Loop
      .ResumeLayout()
      DoEvents()
    End With

  End Sub

  Public Sub SetTitle(ByVal TitStr As String)

    UseTit = TitStr

  End Sub

  Public Sub SetContents(ByVal HtmStr As String)

    Dim WrkStr As String = ""
    WrkStr += "<!DOCTYPE HTML PUBLIC '-//W3C//DTD HTML 4.0 Transitional//EN'>"
    WrkStr += "<html><head>"
    ' The title is inserted as given, so SetTitle must be called earlier for it to appear.
    WrkStr += "<title>" & UseTit & "</title>"
    WrkStr += "<META content='text/html; charset=windows-1252' http-equiv=Content-Type>"
    WrkStr += "<META name=GENERATOR content='MSHTML 8.00.6001.18852'>"
    WrkStr += "</head><body>"
    WrkStr += HtmStr
    WrkStr += "</body></html>"
    With WebWin
      .SuspendLayout()
      ' Setting DocumentText starts an asynchronous load, hence the same busy-wait as LoadFile.
      .DocumentText = WrkStr
      Do While .IsBusy
        DoEvents()
      Loop
      .ResumeLayout()
      DoEvents()
    End With

  End Sub

  Private Sub GenReport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    ' RestoreBounds is used when minimized or maximized so that the normal window size and
    ' position are what get stored.
    Dim Bnd As System.Drawing.Rectangle = If(Me.WindowState = FormWindowState.Normal, Me.Bounds, Me.RestoreBounds)
    RegPutValue(My.Application.Info.ProductName, "AppGenRep", "FrmTop", Bnd.Top)
    RegPutValue(My.Application.Info.ProductName, "AppGenRep", "FrmLft", Bnd.Left)
    RegPutValue(My.Application.Info.ProductName, "AppGenRep", "FrmHght", Bnd.Height)
    RegPutValue(My.Application.Info.ProductName, "AppGenRep", "FrmWid", Bnd.Width)

  End Sub

  Private Sub GenReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    ' Each call passes the current designer value along with the registry key, in the same section
    ' and keys that FormClosing writes.
    Me.Top = RegGetValue(My.Application.Info.ProductName, "AppGenRep", "FrmTop", Me.Top)
    Me.Left = RegGetValue(My.Application.Info.ProductName, "AppGenRep", "FrmLft", Me.Left)
    Me.Height = RegGetValue(My.Application.Info.ProductName, "AppGenRep", "FrmHght", Me.Height)
    Me.Width = RegGetValue(My.Application.Info.ProductName, "AppGenRep", "FrmWid", Me.Width)

  End Sub

  Private Sub ToolbarPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolbarPrint.Click

    WebWin.ShowPrintDialog()

  End Sub

  Private Sub ToolbarPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolbarPreview.Click

    WebWin.ShowPrintPreviewDialog()

  End Sub

  Private Sub ToolbarSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolbarSave.Click

    WebWin.ShowSaveAsDialog()

  End Sub

End Class
