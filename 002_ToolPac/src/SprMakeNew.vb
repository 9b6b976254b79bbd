' A dialog where the user picks a file, sees the range names read from it in a drop-down, and sets
' a scale factor. The scale text is loaded from and saved to registry values under one key. The
' value used depends on TILEMODE, so model space and paper space each keep their own scale.
Imports System.Windows.Forms
Imports IntelliCAD.ApplicationServices

Public Class SprMakeNew
    ''' <summary>
    ''' Registry subkey and help key shared by the load, closing and help handlers.
    ''' </summary>
    Private Const ObjKey As String = "LnkSprAdd"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click
        Close()
    End Sub

    Private Sub ActSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ActSel.Click

        Using Dlg As New OpenFileDialog
            Dlg.Filter = ExtFilters(SprFmtList)
            If Dlg.ShowDialog() = DialogResult.OK Then
                ActFil.Text = Dlg.FileName
                Dim ZpaSpr As New ZipSprRead(ActFil.Text)
                Dim AreLst As List(Of String)
                ' The reader is disposed in Finally, so the file is released even if GetRangeList
                ' throws; the exception then leaves the handler before the list is filled.
                Try
                    AreLst = ZpaSpr.GetRangeList
                Finally
                    ZpaSpr.Dispose()
                End Try
                AreNam.Items.Clear()
                For Each AreStr As String In AreLst
                    AreNam.Items.Add(AreStr)
                Next
                ' With no range names the list stays empty, yet Accept is still enabled below.
                If AreNam.Items.Count > 0 Then
                    AreNam.SelectedIndex = 0
                End If
                Accept.Enabled = True
            End If
        End Using
    End Sub

    Private Sub Help_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' TILEMODE 1 means model space is active; otherwise the text is stored as the paper-space
        ' scale.
        If Core.Application.GetSystemVariable("TILEMODE") = 1 Then
            RegPutValue("ToolPac", ObjKey, "ModScl", SclFac.Text)
        Else
            RegPutValue("ToolPac", ObjKey, "PapScl", SclFac.Text)
        End If
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The defaults 12.0 and 1.5 apply only when no value has been saved yet.
        Dim ModScl As String = CStr(RegGetValue("ToolPac", ObjKey, "ModScl", "12.0"))
        Dim PapScl As String = CStr(RegGetValue("ToolPac", ObjKey, "PapScl", "1.5"))

        SclFac.Text = CStr(IIf(Core.Application.GetSystemVariable("TILEMODE") = 1, ModScl, PapScl))

        ' Under a debugger the fields are prefilled, so the dialog can be accepted without picking
        ' a file.
        If Debugger.IsAttached Then
            ActFil.Text = "E:\Link2CAD\Misc\Sample.ods"
            AreNam.Items.Add("Sheet1")
            AreNam.Text = "Sheet1"
            Accept.Enabled = True
        End If
    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Visible Then
            Dim Locate As Boolean = False
            ' If the form's rectangle lies wholly inside no monitor's working area, for example
            ' after a screen was removed, the form is centred on its parent.
            For Each MonitorScreen As Screen In Screen.AllScreens
                If MonitorScreen.WorkingArea.Contains(New Rectangle(Left, Top, Width, Height)) Then
                    Locate = True
                    Exit For
                End If
            Next
            If Not Locate Then CenterToParent()
        End If
    End Sub

End Class
