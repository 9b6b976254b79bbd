' Lists the layer state names of the active drawing and restores whichever one the user picks.
' Load subscribes to DocumentBecameCurrent and fills the list, each document switch refills it,
' and Disposed removes the subscription. Restoring runs under a document lock and ends with a
' regen.
Imports IntelliCAD.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports IntelliCAD.Runtime

Public Class DisFltLayerState

    Private Sub DocChanged(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        UpdateList()
    End Sub

    Private Sub FloatingLayerState_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Detaching stops the document manager from calling UpdateList on a disposed control after
        ' it closes.
        RemoveHandler Core.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocChanged
    End Sub

    Private Sub FloatingLayerState_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AddHandler Core.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocChanged
        UpdateList()
    End Sub

    Private Sub UpdateList()
        ' The list always starts with a blank entry at index 0, so there is an entry to select
        ' before any names are added.
        StaLst.Items.Clear()
        StaLst.Items.Add("")
        StaLst.SelectedIndex = 0
        Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Try
                ' Passing False means the dictionary is not created if missing, and any exception
                ' leaves only the blank entry.
                Using laySDictionary As DBDictionary = CType(tr.GetObject(db.LayerStateManager.LayerStatesDictionaryId(False), OpenMode.ForRead), DBDictionary)
                    If laySDictionary.Count > 0 Then
                        For Each entry As DBDictionaryEntry In laySDictionary
                            StaLst.Items.Add(entry.Key.ToString)
                        Next
                    End If
                End Using
            Catch ex As System.Exception
            End Try
        End Using
    End Sub

    Private Sub StaLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StaLst.SelectedIndexChanged
        If SupExtStrings.IsValid(StaLst.Text) Then
            Using lMan As LayerStateManager = Core.Application.DocumentManager.MdiActiveDocument.Database.LayerStateManager
                ' The lock is needed because the database is changed from a UI event rather than
                ' from a command.
                Using Core.Application.DocumentManager.MdiActiveDocument.LockDocument
                    lMan.RestoreLayerState(StaLst.Text, ObjectId.Null, 0, LayerStateMasks.On Or LayerStateMasks.Frozen Or LayerStateMasks.Locked Or LayerStateMasks.Plot Or LayerStateMasks.NewViewport Or LayerStateMasks.Color Or LayerStateMasks.LineType Or LayerStateMasks.LineWeight Or LayerStateMasks.PlotStyle Or LayerStateMasks.CurrentViewport)
                    ' The regen redraws the view so the restored layer settings become visible.
                    SupExtEditor.ActEdt().Regen()
                End Using
            End Using
        End If
    End Sub

End Class
