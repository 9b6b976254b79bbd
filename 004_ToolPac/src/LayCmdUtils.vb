Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD

''' <summary>
''' Layer Utilities
''' </summary>
Public Module LayCmdUtils

#Region "Layer Variables"
    ''' <summary>
    ''' Each state dictionary is keyed by the drawing's FingerprintGuid and holds the layer handles one
    ''' TableProcess run changed. That lets TableRestore undo them per drawing. The entries live
    ''' only in this module, so they last for the session.
    ''' </summary>
    Private LayLokDic As New Generic.Dictionary(Of String, Generic.List(Of Handle))
    Private LayFrzDic As New Generic.Dictionary(Of String, Generic.List(Of Handle))
    Private LayOffDic As New Generic.Dictionary(Of String, Generic.List(Of Handle))
#End Region

#Region "Erase All Objects on Layer"

    '***
    'Erases all objects on Layer
    Public Sub EraseObjects()
        'News
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        ' The whole layer is erased, including the picked object, with no confirmation beyond this
        ' warning. The layer record itself stays. Picks on locked layers are rejected because
        ' AllowObjectOnLockedLayer is left at its default.
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), vbLf & "DS> Warning ... Erases all objects on selected layer !!!", True)
        'Ask user to select an object on the desired layer
        Dim LayObjOpt As PromptEntityOptions = New PromptEntityOptions(vbCrLf & "DS> Pick Object on Layer to Erase:"), LayObjResult As PromptEntityResult
        'Adjust Prompt Options
        LayObjOpt.SetRejectMessage(vbCrLf & "Select An Object")
        'Ask Prompt
        LayObjResult = SupExtEditor.ActEdt().GetEntity(LayObjOpt)
        'If ETEST > OK then ...
        If LayObjResult.Status = PromptStatus.OK Then
            'Create Database Transaction
            Using DbsTrans As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                'Find Layer Object
                Dim LayID As ObjectId = LayObjResult.ObjectId
                'Modify Layer ID
                LayID = CType(LayID.GetObject(OpenMode.ForRead), Entity).LayerId
                'Get Layer definition
                Dim LayTblRec As LayerTableRecord = CType(LayID.GetObject(OpenMode.ForWrite), LayerTableRecord)
                'Erase all objects on desired layer
                Dim Objects As Generic.List(Of ObjectId)
                'Display Layer On Layer
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), vbLf & "DS> Removing all objects on layer [" & LayTblRec.Name & "]", True)
                'Get Layer Objects
                Objects = SupExtLayer.GetObjects(LayTblRec)
                'Erase All Objects
                SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs(), Objects)
                'End Transaction
                DbsTrans.Commit()
            End Using
        End If
    End Sub

#End Region

#Region "Lay Join"

    '***
    'Joins a layer to another layer
    Public Sub MoveObjects()

        ' A cancelled or failed destination pick ends the command before any transaction is
        ' started.
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        'Lay One
        Dim LayOneOpt As PromptEntityOptions = New PromptEntityOptions(vbCrLf & "DS> Pick Object on Destination Layer:"), LayOneRes As PromptEntityResult
        'Adjust Options
        LayOneOpt.AllowObjectOnLockedLayer = True
        ' Only the destination's layer id is used. It is re-read from this first pick in every
        ' transaction below.
        LayOneOpt.SetRejectMessage(vbCrLf & "Select An Object")
        'Make Selection
        LayOneRes = SupExtEditor.ActEdt().GetEntity(LayOneOpt)
        'If Pick Okay then ...
        If LayOneRes.Status = PromptStatus.OK Then
            'Lay Two
            Dim LayTwoOpt As PromptEntityOptions, LayTwoRes As PromptEntityResult
            'Flag
            Dim LayCancelled As Boolean = False
            'Loop thru Tables ...
            Do While LayCancelled = False
                'Test
                LayTwoOpt = New PromptEntityOptions(vbCrLf & "DS> Pick Object on Layer to Join:")
                'Adjust Options
                LayTwoOpt.AllowObjectOnLockedLayer = True
                ' The loop lets several layers be merged into the one destination until a pick is
                ' cancelled or fails. Each layer is committed in its own transaction, so earlier
                ' moves stay if a later pick is cancelled.
                LayTwoOpt.SetRejectMessage(vbCrLf & "Select An Object")
                'Make Selection
                LayTwoRes = SupExtEditor.ActEdt().GetEntity(LayTwoOpt)
                'If Pick Okay then ...
                If LayTwoRes.Status = PromptStatus.OK Then
                    'New Transaction
                    Using Dbs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                        'DeclareVariables
                        Dim TestObject As Entity, Layer As Entity
                        'Assign Variables
                        TestObject = CType(LayTwoRes.ObjectId.GetObject(OpenMode.ForRead), Entity)
                        ' The destination is read from the first pick, not from a stored id, so it
                        ' is still valid after earlier loop passes.
                        Layer = CType(LayOneRes.ObjectId.GetObject(OpenMode.ForRead), Entity)
                        'Deliver Message
                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), vbLf & "DS> Moving layer [" & TestObject.Layer & "] to [" & Layer.Layer & "]", True)
                        'Get Current Objects on Layer
                        Dim LayTbl As LayerTableRecord = CType((TestObject.LayerId).GetObject(OpenMode.ForRead), LayerTableRecord)
                        'Get List of Objects on same Layer as First Chosen Object
                        Dim LstObj As Generic.List(Of ObjectId) = SupExtLayer.GetObjects(LayTbl)
                        'After Creating List of Objects on Layer, Cycle thru All Objects on Layer and Change Layer Id
                        For Each Obj As ObjectId In LstObj
                            ' Only LayerId changes, and the emptied source layer record is kept.
                            ' Picking an object already on the destination layer re-assigns its
                            ' objects to the same layer.
                            CType((Obj).GetObject(OpenMode.ForWrite, False, True), Entity).LayerId = Layer.LayerId
                        Next
                        'End Transaction
                        Dbs.Commit()
                    End Using
                Else
                    'Exit Loop
                    LayCancelled = True
                End If
            Loop
        Else
            'Exit Sub
            Return
        End If
    End Sub

#End Region

#Region "Set Current"

    '***
    'Sets Layer of Picked Object as Current Layer
    Public Sub SetCurrent()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        'Ask user to select an object on the desired layer
        Dim LayRes As PromptEntityResult, LayObjOpt As PromptEntityOptions = New PromptEntityOptions(vbCrLf & "DS> Pick Object on Desired Layer:")
        'Adjust Options
        LayObjOpt.AllowObjectOnLockedLayer = True
        ' Locked layers are accepted because making a layer current does not modify its objects.
        LayObjOpt.SetRejectMessage(vbCrLf & "Select An Object")
        'Ask Prompt
        LayRes = SupExtEditor.ActEdt().GetEntity(LayObjOpt)
        'If ETEST > OK then ...
        If LayRes.Status = PromptStatus.OK Then
            'Create Database Transaction
            Using Dbs As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                'Get Layer Object
                Dim LayID As ObjectId = LayRes.ObjectId
                'Modify Layer ID
                LayID = CType(LayID.GetObject(OpenMode.ForRead), Entity).LayerId
                'Get Layer Table
                Dim LayTableRec As LayerTableRecord = CType(LayID.GetObject(OpenMode.ForWrite), LayerTableRecord)
                'Thaw, Unlock and Turn On Layer
                LayTableRec.IsFrozen = False
                ' IsFrozen is cleared above because a frozen layer cannot be made the current
                ' layer. Lock and off are cleared too, so the layer can be drawn on and seen.
                LayTableRec.IsLocked = False
                LayTableRec.IsOff = False
                'Make Layer Current
                SupExtDatabase.ActDbs().Clayer = LayTableRec.ObjectId
                'Confirm
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), vbLf & "DS> Current Layer [" & LayTableRec.Name & "]", True)
                'End Transaction
                Dbs.Commit()
            End Using
        End If
    End Sub

#End Region

#Region "Lay Select"

    '***
    'Calls all entities on pre-selected layer
    Public Sub SelectObjects()
        'News
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        'Ask user to select an object on the desired layer
        Dim LayRes As PromptEntityResult, LayObjOpt As PromptEntityOptions
        'Make Selection
        LayObjOpt = New PromptEntityOptions(vbCrLf & "DS> Pick Object on Desired Layer:")
        'Adjust Options
        LayObjOpt.SetRejectMessage(vbCrLf & "Select An Object")
        'Make Selection
        LayRes = SupExtEditor.ActEdt().GetEntity(LayObjOpt)
        'If Pick Okay then ...
        If LayRes.Status = PromptStatus.OK Then
            'New Transaction
            Using Dbs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                'Get Layer of Chosen Object
                Dim LayID As ObjectId = LayRes.ObjectId
                'Modify Layer Id
                LayID = CType(LayID.GetObject(OpenMode.ForRead), Entity).LayerId
                'Digress to Obtain Layer Table Record
                Dim LayTblRec As LayerTableRecord = CType(LayID.GetObject(OpenMode.ForWrite), LayerTableRecord)
                'Get Objects on Layer
                Dim LayObjs As Generic.List(Of ObjectId) = SupExtLayer.GetObjects(LayTblRec)
                'Confirm Code
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), vbLf & "DS> Total of (" & LayObjs.Count & ") objects on layer [" & LayTblRec.Name & "]", True)
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), vbLf & "DS> Regard objects as Previous Selection Set !!!", True)
                ' The ids become the editor's implied (pickfirst) selection, so the next command
                ' that accepts a preselection acts on them.
                SupExtEditor.ActEdt().SetImpliedSelection(LayObjs.ToArray)
                'End Transaction
                Dbs.Commit()
            End Using
        End If
    End Sub

#End Region

#Region " Table Process"

    '***
    'Creates Layer List then either Freezes or locks it
    Public Sub TableProcess(ByVal UseOpt As Integer)
        'News
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        'Dims
        Dim LayCancelled As Boolean = False
        ' This holds the layer ids picked in this run. Picking a second object on the same layer
        ' is skipped, so each layer is changed and listed once.
        Dim NewKeyObjDic As New Generic.List(Of Handle)
        ' Lock and allow-on-locked options are left at default, so picks on locked layers are
        ' rejected here.
        Dim LayObjOpt As PromptEntityOptions, LayObjRes As PromptEntityResult
        'Adjust Code
        Dim HiLit As Boolean = AppDefault.LayLitObj
        'Set
        Dim ChgLayDic As New Generic.Dictionary(Of String, Generic.List(Of Handle))
        ' UseOpt picks the state: 1 lock, 2 freeze, 3 off. Assigning a module dictionary shares it
        ' by reference, so the save below updates that dictionary. Any other value changes no
        ' layer and saves nothing TableRestore can find.
        Select Case UseOpt
            Case 1
                ChgLayDic = LayLokDic
            Case 2
                ChgLayDic = LayFrzDic
            Case 3
                ChgLayDic = LayOffDic
        End Select
        'Loop thru Tables ...
        Do While LayCancelled = False
            'Test
            LayObjOpt = New PromptEntityOptions(vbCrLf & "DS> Pick Object on Layer to Add:")
            'Adjust Options
            LayObjOpt.SetRejectMessage(vbCrLf & "Select An Object")
            'Make Selection
            LayObjRes = SupExtEditor.ActEdt().GetEntity(LayObjOpt)
            'If Pick Okay then ...
            If LayObjRes.Status = PromptStatus.OK Then
                'New Transaction
                Using Dbs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                    'Assign Layer Object
                    Dim LayEnt As Entity = CType(LayObjRes.ObjectId.GetObject(OpenMode.ForRead), Entity)
                    'Identify Layer
                    Dim LayID As ObjectId = LayEnt.LayerId
                    'Test that Layer of Pick is not already in list
                    If NewKeyObjDic.Contains(LayID.Handle) = False Then
                        'Get Layer Table Record
                        Dim LayTbl As LayerTableRecord = CType(LayEnt.LayerId.GetObject(OpenMode.ForWrite), LayerTableRecord)
                        'Get Layer Objects
                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Adding Layer [" & LayTbl.Name & "] to List", True)
                        'Perform Locking or Freezing
                        Select Case UseOpt
                            Case 1
                                LayTbl.IsLocked = True
                            Case 2
                                If LayID <> SupExtDatabase.ActDbs().Clayer Then LayTbl.IsFrozen = True
                            Case 3
                                LayTbl.IsOff = True
                        End Select
                        'If Highlight then ...
                        If HiLit = True Then SupExtLayer.Highlight(LayTbl)
                        'Add New Entity to List
                        NewKeyObjDic.Add(LayID.Handle)
                    End If
                    'End Transaction
                    Dbs.Commit()
                End Using
            Else
                'Exit Loop
                LayCancelled = True
            End If
        Loop
        'Now Save the Configuration
        If NewKeyObjDic.Count > 0 Then
            'Key Test
            If ChgLayDic.ContainsKey(SupExtDatabase.ActDbs().FingerprintGuid) = False Then
                ' This saves this run's layers as the restore list for the current drawing.
                ChgLayDic.Add(SupExtDatabase.ActDbs().FingerprintGuid, NewKeyObjDic)
            Else
                ' An existing entry is replaced, not merged. Layers changed by an earlier run that
                ' was never restored drop out, and TableRestore will not reset them.
                If ChgLayDic.ContainsKey(SupExtDatabase.ActDbs().FingerprintGuid) = True Then ChgLayDic.Item(SupExtDatabase.ActDbs().FingerprintGuid) = NewKeyObjDic
            End If
        Else
            'Exit Sub
            Exit Sub
        End If
    End Sub

#End Region

#Region "Table Restore"

    '***
    'Restores layers locked by Table Process
    Public Sub TableRestore(ByVal UseOpt As Integer)

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim LayObjDic As New Generic.Dictionary(Of String, Generic.List(Of Handle))
        ' UseOpt must match the value TableProcess used. Only that one flag is cleared, so a layer
        ' both locked (1) and frozen (2) needs both restores.
        Select Case UseOpt
            Case 1
                LayObjDic = LayLokDic
            Case 2
                LayObjDic = LayFrzDic
            Case 3
                LayObjDic = LayOffDic
        End Select
        ' If nothing was saved for this drawing, the restore does nothing.
        If LayObjDic.ContainsKey(SupExtDatabase.ActDbs().FingerprintGuid) = True Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Processing Previous Layers ...", True)
            ' After the commit, the entry is removed, so a second restore with the same UseOpt
            ' does nothing until TableProcess runs again.
            Dim LayLokList As Generic.List(Of Handle) = LayObjDic.Item(SupExtDatabase.ActDbs().FingerprintGuid)
            Using Dbs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                'Go thru list of layers
                For Each AppLay As Handle In LayLokList
                    'Get layer table record
                    Dim LayTbl As LayerTableRecord = CType(SupExtDatabase.ActDbs().GetObjectId(False, AppLay, 0).GetObject(OpenMode.ForWrite), LayerTableRecord)
                    'Unlock it
                    Select Case UseOpt
                        Case 1
                            LayTbl.IsLocked = False
                        Case 2
                            LayTbl.IsFrozen = False
                        Case 3
                            LayTbl.IsOff = False
                    End Select
                Next
                'End Transaction
                Dbs.Commit()
            End Using
            'Once finished processing, remove Layer Fingerprint
            LayObjDic.Remove(SupExtDatabase.ActDbs().FingerprintGuid)
        End If
    End Sub

#End Region

End Module
