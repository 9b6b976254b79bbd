' Layer-wide commands for the drawing in ActDbs, where the user names a layer by picking any
' object on it. The commands can erase every object on that layer, move objects onto another
' layer, make the layer current, or select all of its objects. TableProcess can lock, freeze or
' turn off layers, and TableRestore undoes that later. Each command prompts through ActEdt and
' works inside its own transaction, using the ObjectId list that GetObjects returns for a layer.
' TableProcess and TableRestore share the three module-level dictionaries below, keyed by the
' drawing's FingerprintGuid. For anything to be restored, TableProcess must run first with the
' same option (1 lock, 2 freeze, 3 off) on the same drawing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports System.IO.Path
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports System.Reflection

Public Module LayCmdUtils
#Region " Global Layer Lock Tracking "
    ''' <summary>
    ''' Holds, per drawing FingerprintGuid, the handles of the layers locked by the last
    ''' TableProcess(1). Handles are stored rather than ObjectIds, and TableRestore turns them back
    ''' into ids with GetObjectId.
    ''' </summary>
    Dim LayLokDic As New Dictionary(Of String, List(Of Handle))
#End Region
#Region " Global Layer Freeze Tracking "
    ''' <summary>
    ''' Same layout as LayLokDic, filled by TableProcess(2) and emptied by TableRestore(2).
    ''' </summary>
    Dim LayFrzDic As New Dictionary(Of String, List(Of Handle))
#End Region
#Region " Global Layer OFF Tracking "
    ''' <summary>
    ''' Same layout as LayLokDic, filled by TableProcess(3) and emptied by TableRestore(3).
    ''' </summary>
    Dim LayOffDic As New Dictionary(Of String, List(Of Handle))
#End Region
#Region " EraseObjects "
    ''' <summary>
    ''' One pick selects the layer, then ObjectErase is given every id that GetObjects finds on it.
    ''' Cancelling the prompt leaves the drawing untouched.
    ''' </summary>
    Sub EraseObjects()
        SetCommandHelp(ActEdt(), "")
        EchoString(ActEdt(), vbLf & "DS> Warning ... Erases all objects on selected layer !!!", True)
        Dim PPtLayOpt As New PromptEntityOptions(vbCrLf & "DS> Pick Object on Layer to Erase:")
        PPtLayOpt.SetRejectMessage(vbCrLf & "Select An Object")
        Dim PPtLayRes As PromptEntityResult = ActEdt.GetEntity(PPtLayOpt)
        If PPtLayRes.Status <> PromptStatus.OK Then Exit Sub
        If PPtLayRes.Status = PromptStatus.OK Then
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ActEnt As Entity = PPtLayRes.ObjectId.GetObject(OpenMode.ForRead)
                Dim ActLay As LayerTableRecord = ActEnt.LayerId.GetObject(OpenMode.ForWrite)
                EchoString(ActEdt(), vbLf & "DS> Removing all objects on layer [" & ActLay.Name & "]", True)
                Dim iLay As List(Of ObjectId) = GetObjects(ActLay)
                ObjectErase(ActDbs, iLay)
                ActTrn.Commit()
            End Using
        End If
    End Sub
#End Region
#Region " MoveObjects "
    ''' <summary>
    ''' The first pick fixes the destination layer. Each later pick moves all objects on the picked
    ''' object's layer onto that destination, and the loop repeats until a pick ends without OK
    ''' status.
    ''' </summary>
    Sub MoveObjects()
        SetCommandHelp(ActEdt(), "")

        Dim PPtLayOpt As New PromptEntityOptions(vbCrLf & "DS> Pick Object on Destination Layer:")
        PPtLayOpt.SetRejectMessage(vbCrLf & "Select An Object")
        ' Locked layers may be picked, because the moved objects are forced open below even when
        ' their layer is locked.
        PPtLayOpt.AllowObjectOnLockedLayer = True
        Dim PPtLayRes As PromptEntityResult = ActEdt.GetEntity(PPtLayOpt)
        If PPtLayRes.Status <> PromptStatus.OK Then Exit Sub

        Dim nxt As Boolean = False
        While nxt = False
            Dim SecLayOpt As New PromptEntityOptions(vbCrLf & "DS> Pick Object on Layer to Join:")
            SecLayOpt.AllowObjectOnLockedLayer = True
            SecLayOpt.SetRejectMessage(vbCrLf & "Select An Object")
            Dim SecLayRes As PromptEntityResult = ActEdt.GetEntity(SecLayOpt)
            If SecLayRes.Status <> PromptStatus.OK Then
                nxt = True
            Else
                ' Each pick commits in its own transaction, so moves already done stay in place
                ' when the user later cancels.
                Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim SbjEnt As Entity = SecLayRes.ObjectId.GetObject(OpenMode.ForRead)
                    Dim DupEnt As Entity = PPtLayRes.ObjectId.GetObject(OpenMode.ForRead)
                    EchoString(ActEdt(), vbLf & "DS> Moving layer [" & SbjEnt.Layer & "] to [" & DupEnt.Layer & "]", True)
                    Dim slr As LayerTableRecord = SbjEnt.LayerId.GetObject(OpenMode.ForRead)
                    Dim iLay As List(Of ObjectId) = GetObjects(slr)
                    For Each oid As ObjectId In iLay
                        ' The third argument forces the entity open on a locked layer. Without it,
                        ' the write would fail for objects on a locked source layer.
                        Dim SllEnt As Entity = oid.GetObject(OpenMode.ForWrite, False, True)
                        SllEnt.LayerId = DupEnt.LayerId
                    Next
                    ActTrn.Commit()
                End Using
            End If
        End While
    End Sub
#End Region
#Region " SetCurrent "
    ''' <summary>
    ''' The picked layer is thawed, unlocked and turned on before it becomes Clayer, since a frozen
    ''' layer cannot be the current layer.
    ''' </summary>
    Sub SetCurrent()
        SetCommandHelp(ActEdt(), "")
        Dim PPtLayOpt As New PromptEntityOptions(vbCrLf & "DS> Pick Object on Desired Layer:")
        PPtLayOpt.SetRejectMessage(vbCrLf & "Select An Object")
        PPtLayOpt.AllowObjectOnLockedLayer = True
        Dim PPtLayRes As PromptEntityResult = ActEdt.GetEntity(PPtLayOpt)
        If PPtLayRes.Status <> PromptStatus.OK Then Exit Sub
        If PPtLayRes.Status = PromptStatus.OK Then
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ActEnt As Entity = PPtLayRes.ObjectId.GetObject(OpenMode.ForRead)
                Dim lr1 As LayerTableRecord = ActEnt.LayerId.GetObject(OpenMode.ForWrite)
                lr1.IsFrozen = False
                lr1.IsLocked = False
                lr1.IsOff = False
                ActDbs.Clayer = lr1.ObjectId
                EchoString(ActEdt(), vbLf & "DS> Current Layer [" & lr1.Name & "]", True)
                ActTrn.Commit()
            End Using
        End If
    End Sub
#End Region
#Region " SelectObjects "
    ''' <summary>
    ''' Passes every object on the picked layer to SetImpliedSelection as the pickfirst set, so a
    ''' command run next can act on them directly.
    ''' </summary>
    Sub SelectObjects()
        SetCommandHelp(ActEdt(), "")
        Dim PPtLayOpt As New PromptEntityOptions(vbCrLf & "DS> Pick Object on Desired Layer:")
        PPtLayOpt.SetRejectMessage(vbCrLf & "Select An Object")
        Dim PPtLayRes As PromptEntityResult = ActEdt.GetEntity(PPtLayOpt)
        If PPtLayRes.Status <> PromptStatus.OK Then Exit Sub
        If PPtLayRes.Status = PromptStatus.OK Then
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ActEnt As Entity = PPtLayRes.ObjectId.GetObject(OpenMode.ForRead)
                Dim lr1 As LayerTableRecord = ActEnt.LayerId.GetObject(OpenMode.ForWrite)
                Dim iLay As List(Of ObjectId) = GetObjects(lr1)
                EchoString(ActEdt(), vbLf & "DS> Total of (" & iLay.Count & ") objects on layer [" & lr1.Name & "]", True)
                EchoString(ActEdt(), vbLf & "DS> Regard objects as Previous Selection Set !!!", True)
                ActEdt.SetImpliedSelection(iLay.ToArray)
                ActTrn.Commit()
            End Using
        End If
    End Sub
#End Region
#Region " TableProcess "
    ''' <summary>
    ''' UseOpt picks the action and its store: 1 locks, 2 freezes, 3 turns off. Any other value
    ''' changes no layer, and its list lands only in a local dictionary that nothing reads.
    ''' </summary>
    Sub TableProcess(ByVal UseOpt As Integer)
        SetCommandHelp(ActEdt(), "")
        Dim ess As Boolean = False
        Dim SelLayLst As New List(Of Handle)
        ' When the AppDefault.LayLitObj setting is True, each newly added layer is also passed to
        ' Highlight.
        Dim ActLayLit As Boolean = AppDefault.LayLitObj
        Dim UseDic As New Dictionary(Of String, List(Of Handle))
        Select Case UseOpt
            Case 1 : UseDic = LayLokDic
            Case 2 : UseDic = LayFrzDic
            Case 3 : UseDic = LayOffDic
        End Select
        While ess = False
            Dim AddLayOpt As New PromptEntityOptions(vbCrLf & "DS> Pick Object on Layer to Add:")
            AddLayOpt.SetRejectMessage(vbCrLf & "Select An Object")
            Dim AddLayRes As PromptEntityResult = ActEdt.GetEntity(AddLayOpt)
            If AddLayRes.Status <> PromptStatus.OK Then
                ess = True
            ElseIf AddLayRes.Status = PromptStatus.OK Then
                Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim ActEnt As Entity = AddLayRes.ObjectId.GetObject(OpenMode.ForRead)
                    Dim LayId As ObjectId = ActEnt.LayerId
                    ' SelLayLst keeps each layer only once. Picking a second object on an
                    ' already-added layer does nothing beyond committing an empty transaction.
                    If SelLayLst.Contains(LayId.Handle) = False Then
                        Dim ActLay As LayerTableRecord = ActEnt.LayerId.GetObject(OpenMode.ForWrite)
                        EchoString(ActEdt(), "DS> Adding Layer [" & ActLay.Name & "] to List", True)
                        Select Case UseOpt
                            Case 1 : ActLay.IsLocked = True
                            ' The current layer is never frozen, but its handle is still recorded
                            ' below. For example, picking an object on Clayer adds that layer
                            ' unchanged, and TableRestore(2) later just sets IsFrozen False on it.
                            Case 2 : If LayId <> ActDbs.Clayer Then ActLay.IsFrozen = True
                            Case 3 : ActLay.IsOff = True
                        End Select
                        If ActLayLit = True Then
                            Highlight(ActLay)
                        End If
                        SelLayLst.Add(LayId.Handle)
                    End If
                    ActTrn.Commit()
                End Using
            End If
        End While
        ' The list is stored only if at least one layer was picked, and it replaces any earlier
        ' list for this drawing. A second TableProcess with the same option before a restore means
        ' only the newer batch gets restored.
        If SelLayLst.Count > 0 Then
            If UseDic.ContainsKey(ActDbs.FingerprintGuid) = False Then
                UseDic.Add(ActDbs.FingerprintGuid, SelLayLst)
            ElseIf UseDic.ContainsKey(ActDbs.FingerprintGuid) = True Then
                UseDic.Item(ActDbs.FingerprintGuid) = SelLayLst
            End If
        End If
    End Sub
#End Region
#Region " TableRestore "
    ''' <summary>
    ''' Undoes the action of the matching TableProcess option for every layer recorded against the
    ''' current drawing's FingerprintGuid. If nothing is recorded, it does nothing.
    ''' </summary>
    Sub TableRestore(ByVal UseOpt As Integer)
        SetCommandHelp(ActEdt(), "")
        Dim UseDic As New Dictionary(Of String, List(Of Handle))
        Select Case UseOpt
            Case 1 : UseDic = LayLokDic
            Case 2 : UseDic = LayFrzDic
            Case 3 : UseDic = LayOffDic
        End Select
        If UseDic.ContainsKey(ActDbs.FingerprintGuid) Then
            EchoString(ActEdt(), "DS> Processing Previous Layers ...", True)
            Dim LayLst As List(Of Handle) = UseDic.Item(ActDbs.FingerprintGuid)
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each oid As Handle In LayLst
                    ' GetObjectId with False and 0 maps the stored handle back to this session's
                    ' ObjectId without creating one, and the layer record is then opened for
                    ' write.
                    Dim ReoLay As LayerTableRecord = ActDbs.GetObjectId(False, oid, 0).GetObject(OpenMode.ForWrite)
                    Select Case UseOpt
                        Case 1 : ReoLay.IsLocked = False
                        Case 2 : ReoLay.IsFrozen = False
                        Case 3 : ReoLay.IsOff = False
                    End Select
                Next
                ActTrn.Commit()
            End Using
            ' The entry is removed once the changes are committed, so a second restore in a row
            ' finds nothing to do.
            UseDic.Remove(ActDbs.FingerprintGuid)
        End If
    End Sub
#End Region
End Module
