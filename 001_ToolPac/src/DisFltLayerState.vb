Public Class DisFltLayerState
  Private Sub DocChanged(sender As Object, e As Bricscad.ApplicationServices.DocumentCollectionEventArgs)

    UpdateList()

  End Sub

  Private Sub FloatingLayerState_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed

    ' DocumentManager outlives this panel; without removing the handler, a disposed control would
    ' still be updated on every document switch.
    RemoveHandler Bricscad.ApplicationServices.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocChanged

  End Sub

  Private Sub FloatingLayerState_Load(sender As Object, e As EventArgs) Handles Me.Load

    AddHandler Bricscad.ApplicationServices.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocChanged

    UpdateList()

  End Sub

  Private Sub UpdateList()

    ' Clearing first keeps repeated reloads from piling up entries.
    StaLst.Items.Clear()
    StaLst.Items.Add("")
    StaLst.SelectedIndex = 0

  End Sub

  Private Sub StaLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles StaLst.SelectedIndexChanged


  End Sub
End Class
