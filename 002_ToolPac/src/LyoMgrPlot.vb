''' <summary>
''' A dialog for collecting plot options: a plot configuration list, a copy count from 1 to 100, and
''' a plot-to-file choice with a folder path. Accept closes the form with OK. Checking PltFil
''' switches from the copy count to the folder controls. FolDwg and FolOth then turn the path box
''' and browse button off or on.
''' </summary>
Public Class LyoMgrPlot

#Region "Control Events"

  Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
    ' Setting DialogResult before Close lets the caller read OK once ShowDialog returns.
    Me.DialogResult = Windows.Forms.DialogResult.OK
    Me.Close()

  End Sub

  Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
    Me.Close()

  End Sub

  Private Sub FolSel_Click(sender As System.Object, e As System.EventArgs) Handles FolSel.Click
    ' Attach an FBD instance
    Dim dlgFBD As New FolderBrowserDialog
    Dim rval As System.Windows.Forms.DialogResult
    ' >>> Display folder selector
    With dlgFBD
      .Description = "Select Folder"
      .ShowNewFolderButton = False
      rval = .ShowDialog()
    End With
    ' UseFol changes only on OK, so cancelling the browser keeps the earlier path.
    If rval = Windows.Forms.DialogResult.OK Then
      Me.UseFol.Text = dlgFBD.SelectedPath
    End If
    Exit Sub
  End Sub

#End Region

#Region "Form Events"

  Private Sub LayoutMgrPlot_Load(sender As Object, e As EventArgs) Handles Me.Load
    Dim cnt As Integer
    With Me
      ' Only "(Default)" is added, and index 0 selects it.
      Call .PltCfg.Items.Add("(Default)")
      .PltCfg.SelectedIndex = 0
      For cnt = 1 To 100
        ' Counts 1 through 100 are stored as strings.
        Call .CpyCnt.Items.Add(cnt.ToString)
      Next

    End With
  End Sub

  Private Sub PltFil_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PltFil.CheckedChanged
    ' Each branch sets all six controls, so unchecking reverses every change.
    If Me.PltFil.Checked Then
      Me.CpyLbl.Enabled = False
      Me.CpyCnt.Enabled = False
      Me.FolDwg.Enabled = True
      Me.FolOth.Enabled = True
      Me.UseFol.Enabled = True
      Me.FolSel.Enabled = True
    Else
      Me.CpyLbl.Enabled = True
      Me.CpyCnt.Enabled = True
      Me.FolDwg.Enabled = False
      Me.FolOth.Enabled = False
      Me.UseFol.Enabled = False
      Me.FolSel.Enabled = False
    End If

  End Sub

  Private Sub FolDwg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolDwg.CheckedChanged
    ' The path box and browse button are enabled only by FolOth or by checking PltFil.
    Me.UseFol.Enabled = False
    Me.FolSel.Enabled = False

  End Sub

  Private Sub FolOth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolOth.CheckedChanged
    Me.UseFol.Enabled = True
    Me.FolSel.Enabled = True

  End Sub

#End Region

End Class
