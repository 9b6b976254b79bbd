' Lists the active drawing's saved layer states in a dropdown and applies the one the user picks.
' Load subscribes to document switches and fills the list, each switch refills it for the newly
' active drawing, and Disposed removes that subscription. Choosing a name that
' SupExtStrings.IsValid accepts restores that layer state and regenerates the drawing.
Imports Teigha.DatabaseServices
Public Class DisFltLayerState
  Private Sub DocChanged(sender As Object, e As Bricscad.ApplicationServices.DocumentCollectionEventArgs)

    UpdateList()

  End Sub

  Private Sub FloatingLayerState_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed

    RemoveHandler Bricscad.ApplicationServices.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocChanged

  End Sub

  Private Sub FloatingLayerState_Load(sender As Object, e As EventArgs) Handles Me.Load

    AddHandler Bricscad.ApplicationServices.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocChanged

    UpdateList()

  End Sub

  Private Sub UpdateList()

    StaLst.Items.Clear()
    ' The blank first entry keeps the list from preselecting a saved layer state.
    StaLst.Items.Add("")
    StaLst.SelectedIndex = 0
    Dim db As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    Using tr As Transaction = db.TransactionManager.StartTransaction
      Try
        ' Passing False asks for the existing dictionary without creating one; any failure leaves
        ' only the entries added so far.
        Using laySDictionary As DBDictionary = CType(tr.GetObject(db.LayerStateManager.LayerStatesDictionaryId(False), OpenMode.ForRead), DBDictionary)
          For Each entry As DBDictionaryEntry In laySDictionary
            StaLst.Items.Add(entry.Key.ToString)
          Next
        End Using
      Catch ex As System.Exception
      End Try
    End Using

  End Sub

  Private Sub StaLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles StaLst.SelectedIndexChanged

    If SupExtStrings.IsValid(StaLst.Text) Then
      Using lMan As LayerStateManager = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database.LayerStateManager
        ' Restoring writes layer records from a form event, outside any command, so the document
        ' must be locked.
        Using Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.LockDocument
          ' The masks choose which layer properties the saved state overwrites.
          lMan.RestoreLayerState(StaLst.Text, ObjectId.Null, 0, LayerStateMasks.On Or LayerStateMasks.Frozen Or LayerStateMasks.Locked Or LayerStateMasks.Plot Or LayerStateMasks.NewViewport Or LayerStateMasks.Color Or LayerStateMasks.LineType Or LayerStateMasks.LineWeight Or LayerStateMasks.PlotStyle Or LayerStateMasks.CurrentViewport)
          SupExtEditor.ActEdt().Regen()
        End Using
      End Using
    End If

  End Sub
End Class
