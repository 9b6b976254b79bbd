' Layer commands for the active BricsCAD drawing. Most routines prompt for an entity, open its
' layer in a transaction on the active database, and then erase, move or select that layer's
' objects, or make the layer current. TableProcess and TableRestore work as a pair. TableProcess
' locks, freezes or turns off each picked layer and records the layer handles in one of three
' module dictionaries, keyed by the database's fingerprint GUID. TableRestore later reverses that
' state for the same drawing and drops the entry. The dictionaries live as long as the module, so
' a stored list lasts from one command call to the next.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports DSA = Teigha.Colors.ColorMethod
Imports Bricscad.EditorInput
Imports Bricscad.ApplicationServices

Public Module LayCmdUtils

    ''' <summary>
    ''' Each of these three tables maps a drawing's FingerprintGuid to the handles of the layers
    ''' last changed by TableProcess. Handles are stored rather than ObjectIds, and TableRestore
    ''' turns them back into ObjectIds.
    ''' </summary>
    Private LayLokDic As New Dictionary(Of String, List(Of Handle))
    ' Lock Layer Dictionary -> Associate fingerprint with layer list
    Private LayFrzDic As New Dictionary(Of String, List(Of Handle))
    ' Freeze Layer Dictionary -> Associate fingerprint with layer list
    Private LayOffDic As New Dictionary(Of String, List(Of Handle))
    ' Off Layer Dictionary -> Associate fingerprint with layer list

    ' erase all objects on selected layer
    Public Sub EraseObjects()
        Dim Lay As LayerTableRecord ' selected layer
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Warning ... Erases all objects on selected layer !!!", True)
        ' select object in layer
        Dim Pne As New PromptEntityOptions(vbCrLf & "DS> Pick Object on Layer to Erase:")
        Pne.SetRejectMessage(vbCrLf & "Select An Object")
        Dim Res As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(Pne)
        If Res.Status = PromptStatus.OK Then
            ' The picked entity only supplies the layer. Every object that SupExtLayer.GetObjects
            ' returns for that layer is passed to ObjectErase, and Commit keeps the result,
            ' because disposing an uncommitted transaction aborts it.
            Using Xtn As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim CurEnt As Entity = Res.ObjectId.GetObject(OpenMode.ForRead)
                Lay = CurEnt.LayerId.GetObject(OpenMode.ForWrite)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Removing all objects on layer [" & Lay.Name & "]", True)
                Dim ObjLst As List(Of ObjectId) = SupExtLayer.GetObjects(Lay)
                SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, ObjLst)
                Xtn.Commit()
            End Using
        End If
    End Sub


    ' move all objects from one layer to another
    Public Sub MoveObjects()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim Pne As New PromptEntityOptions(vbCrLf & "DS> Pick Object on Destination Layer:")
        Pne.AllowObjectOnLockedLayer = True
        Pne.SetRejectMessage(vbCrLf & "Select An Object")
        Dim Res As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(Pne)
        If Res.Status = PromptStatus.OK Then
            ' The destination is picked once. The loop then asks for source layers one after
            ' another until a pick does not return OK, for example when the user presses Esc or
            ' Enter.
            Dim RepLop As Boolean = False
            While Not RepLop
                Dim AtPne As New PromptEntityOptions(vbCrLf & "DS> Pick Object on Layer to Join:")
                AtPne.AllowObjectOnLockedLayer = True
                AtPne.SetRejectMessage(vbCrLf & "Select An Object")
                Dim AtRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(AtPne)
                If AtRes.Status = PromptStatus.OK Then
                    ' Each source layer is merged in its own transaction. If a later pick is
                    ' cancelled, the earlier merges stay committed. Example: the destination is on
                    ' "Walls", then objects are picked on "Temp" and then "Old"; both layers'
                    ' objects end up on "Walls".
                    Using Xtn As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        Dim OriEnt As Entity = AtRes.ObjectId.GetObject(OpenMode.ForRead)
                        Dim DesEnt As Entity = Res.ObjectId.GetObject(OpenMode.ForRead)
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Moving layer [" + OriEnt.Layer + "] to [" + DesEnt.Layer + "]", True)
                        Dim OriLay As LayerTableRecord = OriEnt.LayerId.GetObject(OpenMode.ForRead)
                        Dim ObjLst As List(Of ObjectId) = SupExtLayer.GetObjects(OriLay)
                        For Each ObjId As ObjectId In ObjLst
                            ' The third argument forces the entity open on a locked layer. This
                            ' matches AllowObjectOnLockedLayer on the prompts, so objects on
                            ' locked source layers can still have their layer reassigned.
                            Dim CurEnt As Entity = ObjId.GetObject(OpenMode.ForWrite, False, True)
                            CurEnt.LayerId = DesEnt.LayerId
                        Next
                        Xtn.Commit()
                    End Using
                Else
                    RepLop = True
                End If
            End While
        End If
    End Sub

    ' get layer from selected object and set it as current
    Public Sub SetCurrent()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim Pne As New PromptEntityOptions(vbCrLf & "DS> Pick Object on Desired Layer:")
        Pne.AllowObjectOnLockedLayer = True
        Pne.SetRejectMessage(vbCrLf & "Select An Object")
        Dim Res As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(Pne)
        If Res.Status = PromptStatus.OK Then
            Using Xtn As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim CurEnt As Entity = Res.ObjectId.GetObject(OpenMode.ForRead)
                Dim CurLay As LayerTableRecord = CurEnt.LayerId.GetObject(OpenMode.ForWrite)
                ' The layer is thawed, unlocked and turned on before it becomes Clayer, so the new
                ' current layer can be seen and edited.
                CurLay.IsFrozen = False : CurLay.IsLocked = False : CurLay.IsOff = False
                SupExtDatabase.ActDbs.Clayer = CurLay.ObjectId
                SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Current Layer [" + CurLay.Name + "]", True)
                Xtn.Commit()
            End Using
        End If
    End Sub

    ' select all elements in the layer
    Public Sub SelectObjects()
        Dim CurEnt As Entity : SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim Pne As New PromptEntityOptions(vbCrLf & "DS> Pick Object on Desired Layer:")
        Pne.SetRejectMessage(vbCrLf & "Select An Object")
        Dim Res As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(Pne)
        If Res.Status = PromptStatus.OK Then
            Using Xtn As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                CurEnt = Res.ObjectId.GetObject(OpenMode.ForRead)
                Dim Lay As LayerTableRecord = CurEnt.LayerId.GetObject(OpenMode.ForWrite)
                Dim ObjLst As List(Of ObjectId) = SupExtLayer.GetObjects(Lay)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Total of (" & ObjLst.Count & ") objects on layer [" & Lay.Name & "]", True)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Regard objects as Previous Selection Set !!!", True)
                ' The layer's objects become the implied (pickfirst) selection, so the next
                ' command that accepts a selection can use them.
                SupExtEditor.ActEdt.SetImpliedSelection(ObjLst.ToArray)
                Xtn.Commit()
            End Using
        End If
    End Sub


    ''' <summary>
    ''' process selection table values
    ''' </summary>
    ''' <param name="UseOpt">Layer Types
    ''' 1 -> Locked Layers
    ''' 2 -> Frozen Layers
    ''' 3 -> OFF Layers
    ''' </param>
    Public Sub TableProcess(UseOpt As Integer)
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim QuitLoop As Boolean = False
        Dim LayIdLst As New List(Of Handle)
        ' The highlight setting is read once per call, so changing it during the pick loop has no
        ' effect until the next call.
        Dim CurLaySta As Boolean = AppDefault.LayLitObj
        Dim CurDic As New Dictionary(Of String, List(Of Handle))

        ' Values outside 1 to 3 leave CurDic as the local new dictionary. Picked layers are then
        ' listed without any state change, and the list is kept nowhere the other routines can
        ' reach.
        Select Case UseOpt
            Case 1 : CurDic = LayLokDic
            Case 2 : CurDic = LayFrzDic
            Case 3 : CurDic = LayOffDic
            Case Else : Exit Select
        End Select
        While Not QuitLoop
            ' Pick Object to Add
            Dim Pne As New PromptEntityOptions(vbCrLf & "DS> Pick Object on Layer to Add:")
            Pne.SetRejectMessage(vbCrLf & "Select An Object")
            Dim Res As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(Pne)
            If Res.Status = PromptStatus.OK Then
                Using Xtn As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim CurEnt As Entity = Res.ObjectId.GetObject(OpenMode.ForRead)
                    Dim CurID As ObjectId = CurEnt.LayerId
                    ' Picking another object on a layer already handled in this run is ignored, so
                    ' each layer's handle appears once in the list.
                    If Not LayIdLst.Contains(CurID.Handle) Then
                        Dim CurLay As LayerTableRecord = CurEnt.LayerId.GetObject(OpenMode.ForWrite)
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Adding Layer [" + CurLay.Name + "] to List", True)
                        Select Case UseOpt
                            Case 1 : CurLay.IsLocked = True
                            ' The current layer is not frozen, but its handle is still added
                            ' below. A later restore therefore just sets IsFrozen to False on it.
                            Case 2 : If CurID <> SupExtDatabase.ActDbs.Clayer Then CurLay.IsFrozen = True
                            Case 3 : CurLay.IsOff = True
                        End Select
                        ' Highlight selected layer for confirmation
                        If CurLaySta Then SupExtLayer.Highlight(CurLay)
                        LayIdLst.Add(CurID.Handle)
                    End If
                    Xtn.Commit()
                End Using
            Else
                QuitLoop = True
            End If
        End While
        ' An empty run (the first pick cancelled) stores nothing and leaves any earlier list for
        ' this drawing untouched.
        If LayIdLst.Count > 0 Then
            If Not CurDic.ContainsKey(SupExtDatabase.ActDbs.FingerprintGuid) Then
                CurDic.Add(SupExtDatabase.ActDbs.FingerprintGuid, LayIdLst)
            ElseIf CurDic.ContainsKey(SupExtDatabase.ActDbs.FingerprintGuid) Then
                ' A non-empty run replaces the stored list instead of extending it. Example: run
                ' one locks A and B, run two locks C; a restore then unlocks only C, and A and B
                ' stay locked.
                CurDic.Item(SupExtDatabase.ActDbs.FingerprintGuid) = LayIdLst
            End If
        End If
    End Sub


    ''' <summary>
    ''' restore layer to their previous condition for each selection table
    ''' </summary>
    ''' <param name="UseOpt">Layer Types
    ''' 1 -> Locked Layers
    ''' 2 -> Frozen Layers
    ''' 3 -> OFF Layers
    ''' </param>
    Public Sub TableRestore(UseOpt As Integer)
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim CurDic As New Dictionary(Of String, List(Of Handle))

        Select Case UseOpt
            Case 1 : CurDic = LayLokDic
            Case 2 : CurDic = LayFrzDic
            Case 3 : CurDic = LayOffDic
        End Select

        ' If nothing is stored for this drawing and option, the call does nothing. Each drawing is
        ' matched by its FingerprintGuid.
        If CurDic.ContainsKey(SupExtDatabase.ActDbs.FingerprintGuid) Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing Previous Layers ...", True)
            Dim IdLay As List(Of Handle) = CurDic(SupExtDatabase.ActDbs.FingerprintGuid)
            Using Xtn As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                For Each IdObj As Handle In IdLay
                    ' GetObjectId with createIfNotFound False resolves the stored handle in the
                    ' active database. The trailing zero is the reserved argument.
                    Dim CurObj As LayerTableRecord = SupExtDatabase.ActDbs.GetObjectId(False, IdObj, 0).GetObject(OpenMode.ForWrite)
                    Select Case UseOpt
                        Case 1 : CurObj.IsLocked = False
                        Case 2 : CurObj.IsFrozen = False
                        Case 3 : CurObj.IsOff = False
                    End Select
                Next
                Xtn.Commit()
            End Using
            ' The entry is removed only after the commit succeeds, so a second restore for the
            ' same option does nothing until TableProcess stores a new list.
            CurDic.Remove(SupExtDatabase.ActDbs.FingerprintGuid)
        End If


    End Sub

End Module
