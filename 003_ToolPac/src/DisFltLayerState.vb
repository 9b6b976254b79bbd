' Keeps a list in sync with the layer states saved in the active drawing, and restores the one the
' user picks. Loading the form subscribes to the document manager's DocumentBecameCurrent event,
' so switching drawings rebuilds the list through UpdateList, and disposing the form removes that
' subscription. Choosing a name restores the state under a document lock and then regenerates the
' view.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class DisFltLayerState

    Private Sub DocChanged(sender As Object, e As DocumentCollectionEventArgs)
        UpdateList()
    End Sub
  
    Private Sub FloatingLayerState_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        Dim dm As DocumentCollection = Core.Application.DocumentManager
        ' Without this, the document manager would keep calling DocChanged on a disposed form.
        RemoveHandler dm.DocumentBecameCurrent, AddressOf DocChanged
    End Sub


    Private Sub FloatingLayerState_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim dm As DocumentCollection = Core.Application.DocumentManager
        AddHandler dm.DocumentBecameCurrent, AddressOf DocChanged
        UpdateList()
    End Sub

    Private Sub UpdateList()
        ' The list is rebuilt from scratch, so names from the previous drawing never linger.
        StaLst.Items.Clear()
        StaLst.Items.Add("")
        StaLst.SelectedIndex = 0

        Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Try
                ' Passing False means the dictionary is not created when absent, and the exception
                ' that follows is caught, so such a drawing shows only the blank entry.
                Using lStateDict As DBDictionary = tr.GetObject(db.LayerStateManager.LayerStatesDictionaryId _
                                             (False), OpenMode.ForRead)
                    If lStateDict.Count > 0 Then

                        For Each dictEntry As DBDictionaryEntry In lStateDict
                            StaLst.Items.Add(dictEntry.Key.ToString())
                        Next
                    End If
                End Using
            Catch ex As System.Exception

          
            End Try
        End Using
    End Sub

    Private Sub StaLst_SelectedIndexChanged(ByVal sender As System.Object, _
                                           ByVal e As System.EventArgs) _
                                           Handles StaLst.SelectedIndexChanged
        If SupExtStrings.IsValid(StaLst.Text) Then
            Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
            Using lm As LayerStateManager = db.LayerStateManager()
                ' The form acts outside a command, so the document must be locked before its
                ' database is changed.
                Using Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                    ' The mask selects every listed layer property to restore, with no viewport
                    ' and no extra flags.
                    lm.RestoreLayerState(StaLst.Text, Autodesk.AutoCAD.DatabaseServices.ObjectId.Null, 0, _
                                         LayerStateMasks.On Or LayerStateMasks.Frozen Or LayerStateMasks.Locked Or _
                                         LayerStateMasks.Plot Or LayerStateMasks.NewViewport Or LayerStateMasks.Color Or _
                                         LayerStateMasks.LineType Or LayerStateMasks.LineWeight Or _
                                         LayerStateMasks.PlotStyle Or LayerStateMasks.CurrentViewport)
                    ' The drawing is regenerated so the restored layer settings become visible.
                    SupExtEditor.ActEdt().Regen()
                End Using
            End Using
        End If
    End Sub
End Class
