' A plot options dialog that offers a configuration list seeded with "(Default)", a copy count
' from 1 to 100, and, when plotting to file, a choice between the drawing's folder and another
' folder picked by browsing. Toggling PltFil switches the form between copy-count controls and
' folder controls, and the folder handlers enable the path box and browse button. Accept closes
' with an OK result, while Cancel closes without setting it.
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Public Class LyoMgrPlot
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' DialogResult is set before Close so the caller's ShowDialog sees OK.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub FolSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolSel.Click
        Dim FolV As New FolderBrowserDialog
        FolV.Description = "Select Folder"
        FolV.ShowNewFolderButton = False
        Dim Result As DialogResult = FolV.ShowDialog()
        If Result = DialogResult.OK Then 'If the dialog is selected we look to see what the selected path is
            UseFol.Text = FolV.SelectedPath
        End If
    End Sub
    Private Sub LayoutMgrPlot_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PltCfg.Items.Add("(Default)")
        PltCfg.SelectedIndex = 0
        ' The copy count items are the strings "1" to "100", and none is selected here.
        For II As Integer = 1 To 100
            Call CpyCnt.Items.Add(II.ToString)
        Next
    End Sub
    Private Sub PltFil_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PltFil.CheckedChanged
        If PltFil.Checked Then
            With Me
                .CpyLbl.Enabled = False
                .CpyCnt.Enabled = False
                .FolDwg.Enabled = True
                .FolOth.Enabled = True
                ' The path box and browse button follow FolOth's current state, so checking PltFil
                ' again restores them.
                .UseFol.Enabled = .FolOth.Checked
                .FolSel.Enabled = .FolOth.Checked
            End With
        Else
            With Me
                .CpyLbl.Enabled = True
                .CpyCnt.Enabled = True
                .FolDwg.Enabled = False
                .FolOth.Enabled = False
                .UseFol.Enabled = False
                .FolSel.Enabled = False
            End With
        End If
    End Sub
    Private Sub FolDwg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolDwg.CheckedChanged
        With Me
            .UseFol.Enabled = False
            .FolSel.Enabled = False
        End With
    End Sub
    Private Sub FolOth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolOth.CheckedChanged
        With Me
            .UseFol.Enabled = True
            .FolSel.Enabled = True
        End With
    End Sub
End Class
