' Layer commands driven by picking one entity: each reads the picked entity's layer inside a
' transaction, then erases, moves, selects or makes current the objects on it, or locks, freezes
' or turns off layers. TableProcess records the handles of layers it changes in one of three
' module-level dictionaries chosen by UseOpt (1 lock, 2 freeze, 3 off), keyed by the active
' drawing's FingerprintGuid. TableRestore reads the same dictionary to revert those layers and
' drop the entry, so a restore only acts after a process run with the same UseOpt on the same
' drawing. Loops that take repeated picks end when a pick does not return OK.
Imports System.Collections.Generic
Imports Teigha.DatabaseServices
Imports IntelliCAD.EditorInput

Imports TpSuppLay = ToolPac.SupExtLayer
Imports TpSuppEdt = ToolPac.SupExtEditor
Imports TpSuppDbs = ToolPac.SupExtDatabase
Imports TpSuppCrd = ToolPac.SupExtCordinate
Imports TpSuppPT = ToolPac.SupExtProperty
Imports TpSuppObj = ToolPac.SupExtObjects
Imports TpSuppFont = ToolPac.SupExtFont


Public Module LayCmdUtils
    ''' <summary>
    ''' Each dictionary is keyed by the drawing's FingerprintGuid and holds the layer handles
    ''' changed by TableProcess, so TableRestore can undo them per drawing. It lives at module
    ''' level, so entries last for the session and are not saved with the drawing.
    ''' </summary>
    Private LayLokDic As Dictionary(Of String, List(Of Handle)) = New Dictionary(Of String, List(Of Handle))()
    Private LayFrzDic As Dictionary(Of String, List(Of Handle)) = New Dictionary(Of String, List(Of Handle))()
    Private LayOffDic As Dictionary(Of String, List(Of Handle)) = New Dictionary(Of String, List(Of Handle))()

    ''' <summary>
    ''' Erases every object that TpSuppLay.GetObjects returns for the picked entity's layer, after
    ''' an echoed warning; a cancelled pick changes nothing.
    ''' </summary>
    Public Sub EraseObjects()
        TpSuppEdt.SetCommandHelp(TpSuppEdt.ActEdt(), "")
        TpSuppEdt.EchoString(TpSuppEdt.ActEdt(), vbLf + "DS> Warning ... Erases all objects on selected layer !!!", True)
        ' Unlike the other commands, this prompt does not set AllowObjectOnLockedLayer, so an
        ' entity on a locked layer is rejected.
        Dim PEO As PromptEntityOptions = New PromptEntityOptions(vbCrLf + "DS> Pick Object on Layer to Erase:")
        PEO.SetRejectMessage(vbCrLf + "Select An Object")

        Dim PER As PromptEntityResult = TpSuppEdt.ActEdt().GetEntity(PEO)

        If PER.Status = PromptStatus.OK Then

            Using Tr As Transaction = TpSuppDbs.ActDbs().TransactionManager.StartTransaction()
                Dim LayId As ObjectId = CType(PER.ObjectId.GetObject(OpenMode.ForRead), Entity).LayerId
                Dim LayRec As LayerTableRecord = CType(LayId.GetObject(OpenMode.ForWrite), LayerTableRecord)
                TpSuppEdt.EchoString(TpSuppEdt.ActEdt(), vbLf + "DS> Removing all objects on layer [" + LayRec.Name + "]", True)
                Dim OldObjects As List(Of ObjectId) = TpSuppLay.GetObjects(LayRec)
                TpSuppDbs.ObjectErase(TpSuppDbs.ActDbs(), OldObjects)
                Tr.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Reassigns every object of each picked source layer to the layer of the first pick. The
    ''' source prompt repeats until a pick fails or is cancelled, and each source layer is handled
    ''' in its own transaction.
    ''' </summary>
    Public Sub MoveObjects()
        TpSuppEdt.SetCommandHelp(TpSuppEdt.ActEdt(), "")
        Dim PEO As PromptEntityOptions = New PromptEntityOptions(vbCrLf + "DS> Pick Object on Destination Layer:")
        PEO.AllowObjectOnLockedLayer = True
        PEO.SetRejectMessage(vbCrLf + "Select An Object")

        Dim PER As PromptEntityResult = TpSuppEdt.ActEdt().GetEntity(PEO)

        If PER.Status = PromptStatus.OK Then
            Dim Stop1 As Boolean = False
            While Stop1 = False
                Dim PEO2 As PromptEntityOptions = New PromptEntityOptions(vbCrLf + "DS> Pick Object on Layer to Join:")
                PEO2.AllowObjectOnLockedLayer = True
                PEO2.SetRejectMessage(vbCrLf + "Select An Object")
                Dim PER2 As PromptEntityResult = TpSuppEdt.ActEdt().GetEntity(PEO2)
                If PER2.Status = PromptStatus.OK Then
                    Using Tr As Transaction = TpSuppDbs.ActDbs().TransactionManager.StartTransaction()
                        Dim SEntity As Entity = CType(PER2.ObjectId.GetObject(OpenMode.ForRead), Entity)
                        ' DEntity is reopened from the first pick on every pass, so the
                        ' destination stays fixed for the whole loop.
                        Dim DEntity As Entity = CType(PER.ObjectId.GetObject(OpenMode.ForRead), Entity)
                        TpSuppEdt.EchoString(TpSuppEdt.ActEdt(), vbLf + "DS> Moving layer [" + SEntity.Layer + "] to [" + DEntity.Layer + "]", True)
                        Dim LayId As ObjectId = SEntity.LayerId
                        Dim LayRec As LayerTableRecord = CType(LayId.GetObject(OpenMode.ForRead), LayerTableRecord)
                        Dim OldObjects As List(Of ObjectId) = TpSuppLay.GetObjects(LayRec)
                        For Each LObj As ObjectId In OldObjects
                            ' The third argument opens entities even on locked layers, matching
                            ' AllowObjectOnLockedLayer on both prompts; picking an object already
                            ' on the destination layer just reassigns its objects to the same
                            ' layer.
                            Dim LEntity As Entity = CType(LObj.GetObject(OpenMode.ForWrite, False, True), Entity)
                            LEntity.LayerId = DEntity.LayerId
                        Next
                        Tr.Commit()
                    End Using
                Else
                    Stop1 = True
                End If
            End While
        End If
    End Sub

    ''' <summary>
    ''' Makes the picked entity's layer current, even if it was picked on a locked layer.
    ''' </summary>
    Public Sub SetCurrent()
        TpSuppEdt.SetCommandHelp(TpSuppEdt.ActEdt(), "")
        Dim PEO As PromptEntityOptions = New PromptEntityOptions(vbCrLf + "DS> Pick Object on Desired Layer:")
        PEO.AllowObjectOnLockedLayer = True
        PEO.SetRejectMessage(vbCrLf + "Select An Object")

        Dim PER As PromptEntityResult = TpSuppEdt.ActEdt().GetEntity(PEO)

        If PER.Status = PromptStatus.OK Then
            Using Tr As Transaction = TpSuppDbs.ActDbs().TransactionManager.StartTransaction()
                Dim LayId As ObjectId = CType(PER.ObjectId.GetObject(OpenMode.ForRead), Entity).LayerId
                Dim LayRec As LayerTableRecord = CType(LayId.GetObject(OpenMode.ForWrite), LayerTableRecord)
                ' Clearing frozen, locked and off before assigning Clayer leaves the new current
                ' layer visible and editable.
                LayRec.IsFrozen = False
                LayRec.IsLocked = False
                LayRec.IsOff = False
                TpSuppDbs.ActDbs().Clayer = LayRec.ObjectId
                TpSuppEdt.EchoString(TpSuppEdt.ActEdt(), vbLf + "DS> Current Layer [" + LayRec.Name + "]", True)
                Tr.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Turns every object GetObjects returns for the picked layer into the implied selection and
    ''' echoes the count; for example, 12 objects prints "Total of (12) objects".
    ''' </summary>
    Public Sub SelectObjects()
        TpSuppEdt.SetCommandHelp(TpSuppEdt.ActEdt(), "")
        Dim PEO As PromptEntityOptions = New PromptEntityOptions(vbCrLf + "DS> Pick Object on Desired Layer:")
        PEO.SetRejectMessage(vbCrLf + "Select An Object")

        Dim PER As PromptEntityResult = TpSuppEdt.ActEdt().GetEntity(PEO)

        If PER.Status = PromptStatus.OK Then
            Using Tr As Transaction = TpSuppDbs.ActDbs().TransactionManager.StartTransaction()
                Dim LayId As ObjectId = CType(PER.ObjectId.GetObject(OpenMode.ForRead), Entity).LayerId
                Dim LayRec As LayerTableRecord = CType(LayId.GetObject(OpenMode.ForWrite), LayerTableRecord)
                Dim OldObjects As List(Of ObjectId) = TpSuppLay.GetObjects(LayRec)
                TpSuppEdt.EchoString(TpSuppEdt.ActEdt(), vbLf + "DS> Total of (" + CStr(OldObjects.Count) + ") objects on layer [" + LayRec.Name + "]", True)
                TpSuppEdt.EchoString(TpSuppEdt.ActEdt(), vbLf + "DS> Regard objects as Previous Selection Set !!!", True)
                ' The implied selection is set from ObjectIds, so it holds exactly the list echoed
                ' above.
                TpSuppEdt.ActEdt().SetImpliedSelection(OldObjects.ToArray())
                Tr.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' UseOpt picks both the action and its store. Any value other than 1, 2 or 3 changes no layer
    ''' flag and keeps the handles only in the local dictionary, which is discarded at the end.
    ''' </summary>
    Public Sub TableProcess(UseOpt As Integer)
        TpSuppEdt.SetCommandHelp(TpSuppEdt.ActEdt(), "")
        Dim Stop1 As Boolean = False
        Dim LayObjects As List(Of Handle) = New List(Of Handle)()
        ' The highlight setting is read once, so changing it mid-command has no effect until the
        ' next run.
        Dim ActLayLit As Boolean = AppDefault.LayLitObj
        Dim LayDic As Dictionary(Of String, List(Of Handle)) = New Dictionary(Of String, List(Of Handle))()

        Select Case UseOpt
            Case 1
                LayDic = LayLokDic
            Case 2
                LayDic = LayFrzDic
            Case 3
                LayDic = LayOffDic
        End Select

        While Stop1 = False
            Dim PEO As PromptEntityOptions = New PromptEntityOptions(vbCrLf + "DS> Pick Object on Layer to Add:")
            PEO.SetRejectMessage(vbCrLf + "Select An Object")
            Dim PER As PromptEntityResult = TpSuppEdt.ActEdt().GetEntity(PEO)

            If PER.Status = PromptStatus.OK Then
                Using Tr As Transaction = TpSuppDbs.ActDbs().TransactionManager.StartTransaction()
                    Dim Ent As Entity = CType(PER.ObjectId.GetObject(OpenMode.ForRead), Entity)
                    Dim LayId As ObjectId = Ent.LayerId
                    ' LayObjects de-duplicates by layer handle within one run: picking a second
                    ' entity on an already listed layer changes nothing.
                    If LayObjects.Contains(LayId.Handle) = False Then
                        Dim LayRec As LayerTableRecord = CType(Ent.LayerId.GetObject(OpenMode.ForWrite), LayerTableRecord)
                        TpSuppEdt.EchoString(TpSuppEdt.ActEdt(), "DS> Adding Layer [" + LayRec.Name + "] to List", True)
                        Select Case UseOpt
                            Case 1
                                LayRec.IsLocked = True
                            Case 2
                                ' The current layer is never frozen, but its handle is still
                                ' recorded, so TableRestore later just clears its already clear
                                ' frozen flag.
                                If LayId <> TpSuppDbs.ActDbs().Clayer Then LayRec.IsFrozen = True
                            Case 3
                                LayRec.IsOff = True
                        End Select
                        If ActLayLit Then
                            TpSuppLay.Highlight(LayRec)
                        End If
                        LayObjects.Add(LayId.Handle)
                    End If
                    Tr.Commit()
                End Using
            Else
                Stop1 = True
            End If
        End While
        ' Nothing is stored when no layer was added, so an earlier entry for this drawing
        ' survives. Otherwise the new list replaces any earlier one, so TableRestore reverts only
        ' layers from the latest run with this UseOpt.
        If LayObjects.Count > 0 Then
            If LayDic.ContainsKey(TpSuppDbs.ActDbs().FingerprintGuid) = False Then
                LayDic.Add(TpSuppDbs.ActDbs().FingerprintGuid, LayObjects)
            Else
                If LayDic.ContainsKey(TpSuppDbs.ActDbs().FingerprintGuid) = True Then
                    LayDic(TpSuppDbs.ActDbs().FingerprintGuid) = LayObjects
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reverts, on each stored layer of the active drawing, the flag that TableProcess set for the
    ''' same UseOpt, then forgets the entry; with no entry it does nothing and prints nothing.
    ''' </summary>
    Public Sub TableRestore(UseOpt As Integer)
        TpSuppEdt.SetCommandHelp(TpSuppEdt.ActEdt(), "")
        Dim LayDic As Dictionary(Of String, List(Of Handle)) = New Dictionary(Of String, List(Of Handle))()
        Select Case UseOpt
            Case 1
                LayDic = LayLokDic
            Case 2
                LayDic = LayFrzDic
            Case 3
                LayDic = LayOffDic
        End Select

        If LayDic.ContainsKey(TpSuppDbs.ActDbs().FingerprintGuid) Then
            TpSuppEdt.EchoString(TpSuppEdt.ActEdt(), "DS> Processing Previous Layers ...", True)
            Dim LayObjects As List(Of Handle) = LayDic(TpSuppDbs.ActDbs().FingerprintGuid)
            Using Tr As Transaction = TpSuppDbs.ActDbs().TransactionManager.StartTransaction()
                For Each LayObj As Handle In LayObjects
                    ' Only handles are kept between commands, so each is resolved back to an
                    ' ObjectId in the active database, with createIfNotFound False.
                    Dim LayRec As LayerTableRecord = CType(TpSuppDbs.ActDbs().GetObjectId(False, LayObj, 0).GetObject(OpenMode.ForWrite), LayerTableRecord)
                    Select Case UseOpt
                        Case 1
                            LayRec.IsLocked = False
                        Case 2
                            LayRec.IsFrozen = False
                        Case 3
                            LayRec.IsOff = False
                    End Select
                Next
                Tr.Commit()
            End Using
            ' Removing the entry makes a second restore do nothing; for example, lock A and B,
            ' restore unlocks both, and restoring again changes nothing.
            LayDic.Remove(TpSuppDbs.ActDbs().FingerprintGuid)
        End If
    End Sub
End Module
