' Lists the saved layer states of the active drawing and restores whichever name the user picks.
' The list is rebuilt on load and again whenever another document becomes current, so its entries
' follow the active drawing's layer-state dictionary.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class DisFltLayerState

    Private Sub DocChanged(sender As Object, e As DocumentCollectionEventArgs)
        UpdateList()
    End Sub

    Private Sub FloatingLayerState_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Detaches the handler added in Load, so the disposed control stops rebuilding its list on
        ' document switches.
        RemoveHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf DocChanged

    End Sub

    Private Sub FloatingLayerState_Load(sender As Object, e As EventArgs) Handles Me.Load
        AddHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf DocChanged
        UpdateList()
    End Sub

    Private Sub UpdateList()
        StaLst.Items.Clear()
        StaLst.Items.Add("")
        StaLst.SelectedIndex = 0
        Dim db As Database
        db = Application.DocumentManager.MdiActiveDocument.Database
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Try
                ' Passing False does not create the dictionary when it is absent; any failure here
                ' is caught below, leaving only the blank entry.
                Using dic As DBDictionary = DirectCast(trans.GetObject(db.LayerStateManager.LayerStatesDictionaryId(False), OpenMode.ForRead), DBDictionary)
                    If dic.Count > 0 Then
                        For Each dicEntry As DBDictionaryEntry In dic
                            StaLst.Items.Add(dicEntry.Key.ToString)
                        Next
                    End If
                End Using
                Return
            Catch ex As Exception
            End Try
        End Using
    End Sub

    Private Sub StaLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles StaLst.SelectedIndexChanged
        If SupExtStrings.IsValid(StaLst.Text) Then
            Using layer As LayerStateManager = Application.DocumentManager.MdiActiveDocument.Database.LayerStateManager()
                ' The document is locked because the restore changes the database from outside a
                ' command, and the regen redraws using the restored layer settings.
                Using docs As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument
                    layer.RestoreLayerState(StaLst.Text, ObjectId.Null, 0, CType(1023, LayerStateMasks))
                    SupExtEditor.ActEdt().Regen()
                End Using
            End Using
        End If
    End Sub
End Class
