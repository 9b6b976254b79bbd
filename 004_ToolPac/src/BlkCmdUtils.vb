' Interactive AutoCAD commands that edit block inserts and block definitions: they move, rotate,
' scale, replace, count, re-layer and rebuild inserts, and convert between dynamic, static,
' anonymous and multi-insert forms. Each public Sub is a standalone command. It clears the command
' help, gathers input through ActEdt prompts and does its database work in its own transactions on
' ActDbs or on the active document's database. Some commands get ObjectIds straight from editor
' selections. Others get Long handles from PmtGetSelection or PmtGetObject and turn them back into
' ObjectIds with Database.GetObjectId before opening them. The module keeps no fields, so commands
' share no state; many of them hand the per-object work to GenOther, SupExtBlockRec and similar
' helpers.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Public Module BlkCmdUtils

    ''' <summary>
    ''' Breaks a linear object at the insertion point of each selected insert. The first object of
    ''' the GenOther.ObjPointsLinear types found near the insert is handed to SupExtEntity.Break
    ''' with that single point. Each insert gets its own transaction, so one that finds nothing does
    ''' not affect the others.
    ''' </summary>
    Public Sub BreatAtPoint()
        ActEdt.SetCommandHelp("")
        Dim _Filter As New List(Of TypedValue)
        _Filter.Add(New TypedValue(DxfCode.Start, "INSERT"))
        EchoString(ActEdt, "DS> Select Breaking Inserts ...", True)
        Dim _SelFilter As New SelectionFilter(_Filter.ToArray)
        Dim _Result As PromptSelectionResult = ActEdt.GetSelection(_SelFilter)
        If _Result.Status = PromptStatus.OK Then
            Dim _ObjIds As New List(Of ObjectId)(_Result.Value.GetObjectIds)
            For Each _ObjId In _ObjIds
                ' A transaction per insert commits each break before the next crossing selection
                ' runs, so later inserts see the pieces left by earlier breaks.
                Using _Tx As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim _ObjIns As BlockReference = _ObjId.GetObject(OpenMode.ForWrite)
                    ' The search window is a 0.2 by 0.2 square centred on the insert at Z = 0. For
                    ' an insert at (10, 5) it runs from (9.9, 4.9) to (10.1, 5.1).
                    Dim _pt1 As Point3d = New Point3d(_ObjIns.Position.X - 0.1, _ObjIns.Position.Y - 0.1, 0.0)
                    Dim _pt2 As Point3d = New Point3d(_ObjIns.Position.X + 0.1, _ObjIns.Position.Y + 0.1, 0.0)
                    Dim _Filter1 As New List(Of TypedValue)
                    _Filter1.Add(New TypedValue(DxfCode.Start, GenOther.ObjPointsLinear()))
                    Dim _SelFilter1 As New SelectionFilter(_Filter1.ToArray)
                    Dim _Result1 As PromptSelectionResult = ActEdt.SelectCrossingWindow(_pt1, _pt2, _SelFilter1)
                    If _Result1.Status = PromptStatus.OK Then
                        Dim _pts As New List(Of Point3d)(New Point3d() {_ObjIns.Position})
                        ' Only the first id of the crossing selection is used; any other objects
                        ' in the window are left alone.
                        Dim _ObjLin As Entity = _Result1.Value.GetObjectIds()(0).GetObject(OpenMode.ForWrite)
                        ' The original is erased only when Break reports at least one resulting
                        ' piece, so a failed break keeps the object intact.
                        If SupExtEntity.Break(_ObjLin, _pts, False).Count > 0 Then
                            _ObjLin.Erase()
                        End If
                    End If
                    _Tx.Commit()
                End Using
            Next
        End If
    End Sub

    ''' <summary>
    ''' Moves the base point of a block definition to a picked point. Every entity in the definition
    ''' is displaced by (insert position − picked point). If the user keeps positions, every
    ''' reference to that definition in any layout is displaced by the opposite vector. Attributes
    ''' are then synchronised with ATTSYNC after the changes are committed.
    ''' </summary>
    Public Sub ChangeBase()
        ActEdt.SetCommandHelp("")
        Dim _PromptEntity As New PromptEntityOptions(vbCrLf & "DS> Select Block Reference:")
        _PromptEntity.SetRejectMessage(vbCrLf & "Select an INSERT object !")
        _PromptEntity.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.BlockReference), True)
        Dim _Result As PromptEntityResult = ActEdt.GetEntity(_PromptEntity)
        If _Result.Status = PromptStatus.OK Then
            Dim _Database As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using _Transaction As Transaction = _Database.TransactionManager.StartTransaction()
                Dim _BlkRef As Autodesk.AutoCAD.DatabaseServices.BlockReference = _Transaction.GetObject(_Result.ObjectId, OpenMode.ForWrite)
                Dim _PromptPoint As New PromptPointOptions(vbCrLf & "DS> Pick New Base Point:")
                ' Rubber-banding from the insert's position lets the user see the shift being
                ' defined.
                _PromptPoint.BasePoint = _BlkRef.Position
                _PromptPoint.UseBasePoint = True
                Dim _PointRes As PromptPointResult = ActEdt.GetPoint(_PromptPoint)
                If _PointRes.Status = PromptStatus.OK Then
                    Dim _Options As String = "Yes No"
                    Dim _PromptKeywordOptions As PromptKeywordOptions = New PromptKeywordOptions(
                        vbCrLf & "DS> Maintain Positions: [" & Replace(_Options, " ", "/") & "] : ", _Options)
                    _PromptKeywordOptions.AllowNone = True
                    ' "Yes" is the default keyword, so keeping positions is the default answer.
                    _PromptKeywordOptions.Keywords.Default = "Yes"
                    Dim _PromptKeywordResult As PromptResult = ActEdt.GetKeywords(_PromptKeywordOptions)
                    If _PromptKeywordResult.Status = PromptStatus.OK Then
                        ' _Base is picked − position and _Off is position − picked. For an insert
                        ' at (10, 10, 0) with a pick at (12, 11, 0), the definition entities move
                        ' by (−2, −1, 0) and the inserts move by (2, 1, 0).
                        Dim _BaseX As Double = _PointRes.Value.X - _BlkRef.Position.X
                        Dim _BaseY As Double = _PointRes.Value.Y - _BlkRef.Position.Y
                        Dim _BaseZ As Double = _PointRes.Value.Z - _BlkRef.Position.Z
                        Dim _OffX As Double = _BlkRef.Position.X - _PointRes.Value.X
                        Dim _OffY As Double = _BlkRef.Position.Y - _PointRes.Value.Y
                        Dim _OffZ As Double = _BlkRef.Position.Z - _PointRes.Value.Z
                        Dim _BlkTblRec As BlockTableRecord = _Transaction.GetObject(_BlkRef.BlockTableRecord, OpenMode.ForWrite, False)
                        For Each _ObjId As ObjectId In _BlkTblRec
                            ' The fourth argument forces entities on locked layers open, so the
                            ' definition is shifted in full even when some of its entities sit on
                            ' locked layers.
                            Dim _Ent As Entity = _Transaction.GetObject(_ObjId, OpenMode.ForWrite, False, True)
                            Dim _Matrix3d As Matrix3d = Matrix3d.Displacement(New Vector3d(_OffX, _OffY, _OffZ))
                            ' The displacement is combined with the entity's Ecs matrix through
                            ' PostMultiplyBy before being applied.
                            _Ent.TransformBy(_Ent.Ecs.PostMultiplyBy(_Matrix3d))
                        Next
                        If _PromptKeywordResult.StringResult = "Yes" Then
                            EchoString(ActEdt, "DS> Updating Inserts Across Layouts ... ", False)
                            Dim _BlkTbl As BlockTable = _Transaction.GetObject(_Database.BlockTableId, OpenMode.ForRead)
                            ' Walking every layout block table record covers model space and all
                            ' paper space layouts, but not references nested inside other block
                            ' definitions.
                            For Each _BlkRecId As ObjectId In _BlkTbl
                                Dim _BlkTblRec1 As BlockTableRecord = _Transaction.GetObject(_BlkRecId, OpenMode.ForWrite)
                                If _BlkTblRec1.IsLayout Then
                                    For Each _Obj As ObjectId In _BlkTblRec1
                                        Dim _Ent As Entity = _Transaction.GetObject(_Obj, OpenMode.ForWrite, False, True)
                                        If TypeOf _Ent Is BlockReference Then
                                            Dim _BlkRef1 As BlockReference = _Ent
                                            ' References are matched by their BlockTableRecord id,
                                            ' so only inserts whose record is this insert's record
                                            ' are moved.
                                            If _BlkRef1.BlockTableRecord = _BlkRef.BlockTableRecord Then
                                                Dim _Matrix3d As Matrix3d = Matrix3d.Displacement(New Vector3d(_BaseX, _BaseY, _BaseZ))
                                                _BlkRef1.TransformBy(_BlkRef1.Ecs.PostMultiplyBy(_Matrix3d))
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                            EchoString(ActEdt, "DS> Updating Inserts Across Layouts ... Done.", True)
                        End If
                        ' The name is read before Commit because the objects obtained from the
                        ' transaction are not used once it ends.
                        Dim _BlkNam As String = _BlkTblRec.Name
                        ' The commit must come before the command call, so that ATTSYNC runs
                        ' against the already changed definition and the regenerated display.
                        _Transaction.Commit()
                        ActEdt.Regen()
                        ' CMDECHO is turned off while the command tokens run and is set back to 1
                        ' afterwards.
                        Application.SetSystemVariable("CMDECHO", 0)
                        Using _ResBuff As New ResultBuffer()
                            ' The buffer carries the ATTSYNC command, its _N option and the block
                            ' name as successive tokens for RunCommand.
                            _ResBuff.Add(New TypedValue(5005, "_ATTSYNC"))
                            _ResBuff.Add(New TypedValue(5005, "_N"))
                            _ResBuff.Add(New TypedValue(5005, _BlkNam))
                            RunCommand(_ResBuff)
                        End Using
                        Application.SetSystemVariable("CMDECHO", 1)
                    End If
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Counts the inserts that use the same block as a picked insert. For a plain block, a
    ''' selection filtered on type and name (group codes 0 and 2) does the work. For a dynamic
    ''' block, every INSERT is gathered and the Name reported by GenOther.ObjPropertiesX is compared
    ''' case-insensitively, because references to dynamic blocks may point at anonymous definitions
    ''' that a code 2 filter would not match.
    ''' </summary>
    Public Sub CountInserts()
        ActEdt.SetCommandHelp("")
        Dim _ObjId As Long = 0
        Dim _Count As UInteger = 0
        Dim _BlockName As String
        Dim _ObjIds As List(Of Long)
        If PmtGetObject("DS> Select Block to Count: ", _ObjId, Nothing, "INSERT", "") Then
            Dim _ObjProp As Dictionary(Of String, String) = GenOther.ObjPropertiesX(_ObjId)
            ' The block name is captured here, before the dynamic branch reuses _ObjId as its loop
            ' variable.
            _BlockName = _ObjProp("Name")
            If CType(_ObjProp("IsDynamic"), Boolean) = False Then
                _Count = GetSelectSetX(
                    New Short() {0, 2},
                    New String() {"INSERT", _BlockName}, "", Nothing).Count
            Else
                _ObjIds = GetSelectSetX(New Short() {0}, New String() {"INSERT"}, "", Nothing)
                ' For Each assigns into the existing _ObjId, overwriting the picked handle; only
                ' _BlockName is needed from this point on.
                For Each _ObjId In _ObjIds
                    If GenOther.ObjPropertiesX(_ObjId)("Name").ToUpper = _BlockName.ToUpper Then
                        _Count += 1
                    End If
                Next
            End If
            EchoString(ActEdt, "DS> [" & _Count.ToString & "] Occurences of block [" & _BlockName & "] found", True)
        End If
    End Sub

    ''' <summary>
    ''' Passes each selected insert handle to GenOther.InsertMakeStaticX, which does the per-insert
    ''' conversion. An empty selection does nothing.
    ''' </summary>
    Public Sub DynToStatic()
        ActEdt.SetCommandHelp("")
        Dim _ObjIds As List(Of Long) = PmtGetSelection(
                "DS> Select Inserts...",
                New Short() {0},
                New String() {"INSERT"})
        Dim _BlockInsertDs As List(Of GenTypeDef.PointXYZ)
        If _ObjIds.Count > 0 Then
            _BlockInsertDs = New List(Of GenTypeDef.PointXYZ)
            For Each _ObjId In _ObjIds
                GenOther.InsertMakeStaticX(_ObjId)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Replaces one dynamic insert with an insert of a new, named static block. The insert is
    ''' converted to a static block, its definition's entities are deep-cloned into a new record
    ''' under a user-confirmed name, and a new reference is created in the current space with the
    ''' old position, scale, layer, colour and rotation. The old insert is then erased.
    ''' </summary>
    Public Sub DynVisToStd() 'Dynamic Visibility To Standard
        ActEdt.SetCommandHelp("")
        Dim _ObjId As Long
        If PmtGetObject("DS> Select Insert: ", _ObjId, Nothing, "INSERT", "") Then
            Dim _Database As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using _Transaction As Transaction = _Database.TransactionManager.StartTransaction
                ' The Long from PmtGetObject is a handle value; GetObjectId turns it back into an
                ' ObjectId for this database.
                Dim _OId As ObjectId = _Database.GetObjectId(False, New Handle(_ObjId), 0)
                Dim _InsertOld As BlockReference = _OId.GetObject(OpenMode.ForWrite)
                If _InsertOld.IsDynamicBlock Then
                    Dim _BlockDyn As BlockTableRecord = _Transaction.GetObject(_InsertOld.DynamicBlockTableRecord, OpenMode.ForRead, False)
                    ' _BlockStd is read before ConvertToStaticBlock is called, and it supplies the
                    ' entities that are cloned.
                    Dim _BlockStd As BlockTableRecord = _Transaction.GetObject(_InsertOld.BlockTableRecord, OpenMode.ForRead, False)
                    ' The proposed name starts as the dynamic definition name plus a DateTimeKey.
                    ' If the insert has a Visibility property, the name plus the current
                    ' visibility value replaces it; if several match, the last one wins.
                    Dim _BlocNam As String = _BlockDyn.Name & SupExtDateTime.DateTimeKey(Nothing)
                    Dim _Props As DynamicBlockReferencePropertyCollection = _InsertOld.DynamicBlockReferencePropertyCollection
                    For Each _Prop As DynamicBlockReferenceProperty In _Props
                        If _Prop.PropertyName.ToUpper = "VISIBILITY" Then
                            _BlocNam = _BlockDyn.Name & _Prop.Value.ToString()
                        End If
                    Next
                    ' The user may edit the suggested name; an answer that IsValid rejects ends
                    ' the command with nothing changed.
                    Dim _Response As String = InputWindow("Enter the new unique block name to use.", "Block Name", _BlocNam)
                    If IsValid(_Response) Then
                        ' Conversion runs only after the name check. An existing name leaves the
                        ' insert as it was, with no new block created.
                        Dim _BlockTable As BlockTable = _Database.BlockTableId.GetObject(OpenMode.ForWrite)
                        If Not _BlockTable.Has(_Response) Then
                            _InsertOld.ConvertToStaticBlock()
                            ' Create a Block Table Record object.
                            Using _BlockTableRecord As New BlockTableRecord
                                _BlockTableRecord.Name = _Response
                                ' Add the Block Table Record to the Block Table, Transaction.
                                _BlockTable.Add(_BlockTableRecord)
                                _Transaction.AddNewlyCreatedDBObject(_BlockTableRecord, True)
                                Using _Ids As New ObjectIdCollection
                                    Using _Map As New IdMapping
                                        ' Every entity id owned by _BlockStd is collected, so the
                                        ' clone copies the whole definition.
                                        For Each _Id As ObjectId In _BlockStd
                                            _Ids.Add(_Id)
                                        Next
                                        ' DeepCloneObjects copies the entities into the new record,
                                        ' so _BlockStd keeps its own.
                                        _Database.DeepCloneObjects(_Ids, _BlockTableRecord.ObjectId, _Map, False)
                                    End Using
                                End Using
                            End Using

                            Using _BlockTableRecord As BlockTableRecord = _Transaction.GetObject(_Database.CurrentSpaceId, OpenMode.ForWrite)
                                ' Create a block reference.
                                Using _BlockRef As New BlockReference(_InsertOld.Position, _BlockTable.Item(_Response))
                                    ' Only scale, layer, colour and rotation are copied across,
                                    ' together with the position passed to the constructor.
                                    _BlockRef.ScaleFactors = _InsertOld.ScaleFactors
                                    _BlockRef.Layer = _InsertOld.Layer
                                    _BlockRef.Color = _InsertOld.Color
                                    _BlockRef.Rotation = _InsertOld.Rotation
                                    ' Add the block reference to the current space
                                    _BlockTableRecord.AppendEntity(_BlockRef)
                                    _Transaction.AddNewlyCreatedDBObject(_BlockRef, True)
                                End Using
                            End Using
                            _InsertOld.Erase()
                        Else
                            EchoString(ActEdt, "DS> Designated Name Already Exists!", True)
                        End If 'Existing Block
                    End If
                Else  'Dynamic Block
                    EchoString(ActEdt, "DS> Selected Insert Was Not Dynamic!", True)
                End If 'Dynamic
                ' The commit runs on every path, including the "not dynamic" and "name exists"
                ' messages. Those paths simply commit without having made changes.
                _Transaction.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Inserts several blocks chosen in one multi-select list, asking for one insertion point per
    ''' chosen block in list order. Each insert uses scale 1 and rotation 0 and is placed in ActSpc
    ''' in its own transaction. Cancelling a point prompt stops the remaining insertions, while the
    ''' ones already placed stay committed.
    ''' </summary>
    Public Sub InsertMulti()
        ActEdt.SetCommandHelp("")
        Dim _Block As String = ""
        Dim _Blocks As Dictionary(Of String, String)
        Using _Tx As Transaction = ActDbs.TransactionManager.StartTransaction
            ' BlockDictionary is read inside a short transaction, and the dictionary it returns is
            ' used after that transaction ends.
            _Blocks = BlockDictionary(ActDbs, False, False)
            _Tx.Commit()
        End Using
        If _Blocks.Count > 0 Then
            _Block = GenSelectMod.SelectItem("Select Blocks", _Blocks, True)
            If IsValid(_Block) Then
                ' With multi-select, SelectItem returns the chosen names joined by "¦", so
                ' splitting on it gives one entry per chosen block.
                Dim _Blocks1 As New List(Of String)(_Block.Split(CChar("¦")))
                Dim _InsertionPoint As Point3d
                For Each _Blk In _Blocks1
                    Dim PointOptions As New PromptPointOptions(vbCrLf & "DS> [" & _Blk & "] Insertion:")
                    Dim _Result As PromptPointResult = ActEdt.GetPoint(PointOptions)
                    If _Result.Status = PromptStatus.OK Then
                        _InsertionPoint = _Result.Value
                        Using _Tx As Transaction = ActDbs.TransactionManager.StartTransaction
                            Dim _BlockDef As BlockTableRecord = BlockRecByName(ActDbs, _Blk, OpenMode.ForWrite)
                            SupExtBlockRec.AddInsert(ActSpc, _BlockDef, _InsertionPoint, 1.0, 0.0, Nothing)
                            _Tx.Commit()
                        End Using
                    Else
                        Exit For
                    End If
                Next
            End If
        Else
            EchoString(ActEdt, "DS> No Blocks Defined !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Inserts one chosen block again and again until the point prompt returns anything but OK.
    ''' Each insert uses scale 1 and rotation 0 and is committed on its own.
    ''' </summary>
    Public Sub InsertSingle()
        ActEdt.SetCommandHelp("")
        Dim _Block As String
        Dim _Blocks As Dictionary(Of String, String)
        Using _Tx As Transaction = ActDbs.TransactionManager.StartTransaction
            _Blocks = BlockDictionary(ActDbs, False, False)
            _Tx.Commit()
        End Using
        If _Blocks.Count > 0 Then
            _Block = GenSelectMod.SelectItem("Select Block", _Blocks, False)
            If IsValid(_Block) Then
                Dim _Keep As Boolean = False
                Dim PntPromptOpt As PromptPointOptions
                Dim _Result As PromptPointResult
                Do Until _Keep
                    PntPromptOpt = New PromptPointOptions(vbCrLf & "DS> Insertion Point:")
                    ' AllowNone lets Enter end the loop: that gives a non-OK status and sets
                    ' _Keep.
                    PntPromptOpt.AllowNone = True
                    _Result = ActEdt.GetPoint(PntPromptOpt)
                    If _Result.Status = PromptStatus.OK Then
                        Using _Tx As Transaction = ActDbs.TransactionManager.StartTransaction
                            Dim _BlockDef As BlockTableRecord = BlockRecByName(ActDbs, _Block, OpenMode.ForWrite)
                            SupExtBlockRec.AddInsert(ActSpc, _BlockDef, _Result.Value, 1.0, 0.0, Nothing)
                            _Tx.Commit()
                        End Using
                    Else
                        _Keep = True
                    End If
                Loop
            End If
        Else
            EchoString(ActEdt, "DS> No Blocks Defined !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Moves each selected insert to a layer named by the text of one of its attributes, creating
    ''' the layer when it does not exist. A first pass gathers the distinct upper-cased tags of
    ''' every selected insert for the user to choose from. A second pass uses, per insert, the first
    ''' attribute whose tag matches.
    ''' </summary>
    Public Sub LayerByAttr()
        ActEdt.SetCommandHelp("")
        Dim _ObjIds As List(Of Long) = PmtGetSelection(
                "DS> Select Inserts to Process...",
                New Short() {0},
                New String() {"INSERT"})
        If _ObjIds.Count > 0 Then
            Dim _TagList As New List(Of String)
            Dim _Database As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using _Transaction As Transaction = _Database.TransactionManager.StartTransaction
                For Each _ObjId As Long In _ObjIds
                    Dim _OId As ObjectId = _Database.GetObjectId(False, New Handle(_ObjId), 0)
                    Dim _IdBlk As BlockReference = _OId.GetObject(OpenMode.ForRead, False)
                    For Each _OId1 As ObjectId In _IdBlk.AttributeCollection
                        Dim _IdAtr0 As Autodesk.AutoCAD.DatabaseServices.AttributeReference = _OId1.GetObject(OpenMode.ForRead)
                        ' Tags are stored upper-cased, so "Room" and "ROOM" become a single
                        ' choice, and the later comparison is case-insensitive.
                        If Not _TagList.Contains(_IdAtr0.Tag.ToUpper) Then
                            _TagList.Add(_IdAtr0.Tag.ToUpper)
                        End If
                    Next
                Next
                _TagList.Sort()
                Dim _Tag As String = GenSelectMod.SelectItem("Select Tag", SupExtStrings.ToDictionary(_TagList, ""), False)
                If IsValid(_Tag) Then
                    For Each _ObjId As Long In _ObjIds
                        Dim _Layer As String = ""
                        Dim _OId As ObjectId = _Database.GetObjectId(False, New Handle(_ObjId), 0)
                        Dim _IdBlk As BlockReference = _OId.GetObject(OpenMode.ForRead, False)
                        For Each _OId1 As ObjectId In _IdBlk.AttributeCollection
                            Dim _IdAtr0 As Autodesk.AutoCAD.DatabaseServices.AttributeReference = _OId1.GetObject(OpenMode.ForRead)
                            ' _Tag comes from the upper-cased list, so it matches against the
                            ' upper-cased tag; inserts that lack the tag keep an empty _Layer and
                            ' are skipped.
                            If _IdAtr0.Tag.ToUpper = _Tag Then
                                _Layer = _IdAtr0.TextString
                                Exit For
                            End If
                        Next
                        If IsValid(_Layer) Then
                            Dim _Id As ObjectId = ObjectId.Null
                            ' The layer table is opened for write on every insert that has a layer
                            ' name, so a missing layer can be added within the same transaction.
                            Dim _LayerTable As LayerTable = _Database.LayerTableId.GetObject(OpenMode.ForWrite)
                            If Not _LayerTable.Has(_Layer) Then
                                Using _LayerTRcd As New LayerTableRecord
                                    _LayerTRcd.Name = _Layer
                                    _LayerTable.Add(_LayerTRcd)
                                    _Transaction.AddNewlyCreatedDBObject(_LayerTRcd, True)
                                    _Id = _LayerTRcd.ObjectId
                                End Using
                            End If
                            ' The insert was opened ForRead for scanning and must be upgraded
                            ' before its LayerId is changed.
                            _IdBlk.UpgradeOpen()
                            _IdBlk.LayerId = _LayerTable(_Layer)
                        End If
                    Next
                End If
                _Transaction.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Gathers any selected entities into a new anonymous block whose origin is a picked point.
    ''' Each entity is cloned into the definition from BlockAddAnon and the original is erased. One
    ''' insert is then placed at that same point, so the geometry appears where it was. For example,
    ''' with origin (5, 5) and the insert at (5, 5), a line from (6, 5) to (8, 5) is drawn
    ''' unchanged.
    ''' </summary>
    Public Sub MakeAnonymous()
        ActEdt.SetCommandHelp("")
        Dim _Filter As New List(Of TypedValue)
        ' A "*" start filter accepts every entity type.
        _Filter.Add(New TypedValue(DxfCode.Start, "*"))
        Dim _SelFilter As New SelectionFilter(_Filter.ToArray)
        Dim _AllEntities As PromptSelectionResult = ActEdt.GetSelection(_SelFilter)
        If _AllEntities.Status = PromptStatus.OK Then
            Dim _PromptPoint As New PromptPointOptions(vbCrLf & "DS> Insertion Point:")
            Dim _ResPoint As PromptPointResult = ActEdt.GetPoint(_PromptPoint)
            If _ResPoint.Status = PromptStatus.OK Then
                Dim _ObjIds As New List(Of ObjectId)(_AllEntities.Value.GetObjectIds())
                Using _Tx As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim _BlockDef As BlockTableRecord = BlockAddAnon(ActDbs)
                    _BlockDef.Origin = _ResPoint.Value
                    For Each _ObjId As ObjectId In _ObjIds
                        Dim _Ent As Entity = _ObjId.GetObject(OpenMode.ForWrite)
                        ' Clone gives an in-memory copy, which becomes a database object once
                        ' AppendEntity and AddNewlyCreatedDBObject have run.
                        Dim _Clone As Entity = _Ent.Clone
                        _BlockDef.AppendEntity(_Clone)
                        _Tx.AddNewlyCreatedDBObject(_Clone, True)
                        _Ent.Erase()
                    Next
                    EchoString(ActEdt, "DS> Inserting One Instance ... ", True)
                    SupExtBlockRec.AddInsert(ActSpc, _BlockDef, _ResPoint.Value, 1.0, 0.0, Nothing)
                    _Tx.Commit()
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces a MINSERT with one ordinary insert per grid cell, copying the minsert's entity
    ''' properties onto each. The number of inserts created is Rows × Columns; for 2 rows and 3
    ''' columns, 6 inserts are made and reported.
    ''' </summary>
    Public Sub Minsert()
        ActEdt.SetCommandHelp("")
        Dim _PromptEntity As New PromptEntityOptions(vbCrLf & "DS> Select Minsert to Explode:")
        _PromptEntity.SetRejectMessage(vbCrLf & "Select an INSERT object !")
        _PromptEntity.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.MInsertBlock), True)
        Dim _Result As PromptEntityResult = ActEdt.GetEntity(_PromptEntity)
        If _Result.Status = PromptStatus.OK Then
            Dim _Count As Integer = 0
            Using _Tx As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim _MInsert As MInsertBlock = _Result.ObjectId.GetObject(OpenMode.ForWrite)
                Dim _BlkTblR As BlockTableRecord = _MInsert.BlockTableRecord.GetObject(OpenMode.ForRead)
                ' Math.Max forces at least one row and one column, so a zero count still yields
                ' the single base insert.
                Dim _Rows As Integer = Math.Max(_MInsert.Rows, 1)
                Dim _Cols As Integer = Math.Max(_MInsert.Columns, 1)
                Dim _Az As Double = SupGenMath.Math2Azimuth(_MInsert.Rotation)
                For _I As Integer = 0 To _Rows - 1
                    ' Each row start is offset from the minsert position by RowSpacing × row index
                    ' along _Az + 270. Within a row, each cell is offset from the row start by
                    ' ColumnSpacing × column index along _Az.
                    Dim _PtCol As Point3d = SupGenMath.PntPolar(_MInsert.Position, _Az + 270.0, _MInsert.RowSpacing * _I, Double.MinValue)
                    For _R As Integer = 0 To _Cols - 1
                        Dim _PtIns As Point3d = SupGenMath.PntPolar(_PtCol, _Az, _MInsert.ColumnSpacing * _R, Double.MinValue)
                        ' The three scale factors are reduced to a single value with
                        ' SupExtScale3d.Average2d, and SetPropertiesFrom copies the minsert's
                        ' common entity properties onto the new insert.
                        SupExtBlockRec.AddInsert(ActSpc, _BlkTblR, _PtIns, SupExtScale3d.Average2d(_MInsert.ScaleFactors), _MInsert.Rotation, Nothing).SetPropertiesFrom(_MInsert)
                        _Count += 1
                    Next
                Next
                ' The minsert is erased only after all the cell inserts are added, in the same
                ' transaction, so a failure before Commit leaves it in place.
                _MInsert.Erase()
                _Tx.Commit()
            End Using
            EchoString(ActEdt, "DS> Total of (" & _Count & ") Inserts Created", True)
        End If
    End Sub

    ''' <summary>
    ''' Lists the data of an object picked inside a block or xref. Entity.List runs only when the
    ''' pick has exactly one container, meaning the object sits directly in a single insert and not
    ''' deeper; for other picks nothing is listed.
    ''' </summary>
    Public Sub NesteList()
        ActEdt.SetCommandHelp("")
        Dim _Opts As New PromptNestedEntityOptions(vbCrLf & "DS> Pick Object in Block/Xref:")
        Dim _Pick As PromptNestedEntityResult = ActEdt.GetNestedEntity(_Opts)
        If _Pick.Status = PromptStatus.OK Then
            Using _Tx As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim _Contained As ObjectIdCollection = New ObjectIdCollection(_Pick.GetContainers)
                If _Contained.Count = 1 Then
                    Dim _Ent As Entity = _Pick.ObjectId.GetObject(OpenMode.ForRead)
                    EchoString(ActEdt, vbCrLf, True)
                    _Ent.List()
                End If
                _Tx.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds each selected insert. Its definition data and properties are read through
    ''' GenOther.InsertGetX, its xdata are backed up, the insert is deleted, a new one is added to
    ''' the layout that was current at the start, and the xdata are restored onto the new object.
    ''' </summary>
    Public Sub ReInsert()
        ActEdt.SetCommandHelp("")
        Dim _ObjIds As List(Of Long) = PmtGetSelection(
                "DS> Select Inserts to Reinsert...",
                New Short() {0},
                New String() {"INSERT"})
        If _ObjIds.Count > 0 Then
            Dim _BlockDef As New GenTypeDef.DsInsertX
            Dim _Props As New Dictionary(Of String, String)
            ' CTAB is read once, so every rebuilt insert goes to the layout that was current when
            ' the command started.
            Dim _Layout As String = CStr(Application.GetSystemVariable("CTAB"))
            For Each _ObjId In _ObjIds
                If GenOther.InsertGetX(_ObjId, _BlockDef, _Props) Then
                    ' The xdata backup has to happen before ObjDeleteX, and the restore has to use
                    ' the handle returned by InsertAddX, because the new insert is a different
                    ' object.
                    GenOther.ObjXdataBackupX(_ObjId)
                    GenOther.ObjDeleteX(_ObjId)
                    ' Assigning the new handle to the loop variable does not change which items
                    ' the For Each visits.
                    _ObjId = GenOther.InsertAddX(_Layout, _BlockDef, _Props)
                    GenOther.ObjXdataRestoreX(_ObjId)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reloads chosen block definitions from drawing files found by searching for
    ''' "&lt;name&gt;.dwg" with FindInPath. Successful loads are counted, and the drawing is
    ''' regenerated only if at least one block was redefined. All the work runs inside one
    ''' transaction opened at the start.
    ''' </summary>
    Public Sub Redfine()
        ActEdt.SetCommandHelp("")
        Using _Tx As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim _Blocks As Dictionary(Of String, String) = BlockDictionary(ActDbs, False, False)
            If _Blocks.Count > 0 Then
                Dim _Count As Integer = 0
                Dim _Block As String = GenSelectMod.SelectItem("Select Blocks", _Blocks, True)
                If IsValid(_Block) Then
                    Dim _Blocks1 As New List(Of String)(_Block.Split(CChar("¦")))
                    For Each _Blk In _Blocks1
                        ' Names with no matching file on the search path are skipped without a
                        ' message.
                        Dim _DwgPath As String = FindInPath(ActEdt, _Blk & ".dwg", True)
                        If IsValid(_DwgPath) Then
                            If BlockLoad(ActDbs, _DwgPath, _Blk) Then
                                EchoString(ActEdt, "DS> Block [" & _DwgPath & "] Redefined.", True)
                                _Count += 1
                            End If
                        End If
                    Next
                    If _Count > 0 Then
                        EchoString(ActEdt, "DS> Total of (" & _Count & ") Blocks Redefined", True)
                        ActEdt.Regen()
                    End If
                End If
            Else
                EchoString(ActEdt, "DS> No Blocks Defined !!!", True)
            End If
            _Tx.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Swaps each selected insert for an insert of a chosen block. The new insert takes the old
    ''' one's position, averaged 2D scale, rotation and attribute values, and copies its common
    ''' entity properties. SwapIdWith then hands it the original's ObjectId, so anything that refers
    ''' to the old insert by id now finds the replacement.
    ''' </summary>
    Public Sub Replacement()
        ActEdt.SetCommandHelp("")
        Dim _Blocks As Dictionary(Of String, String)
        Using _Tx As Transaction = ActDbs.TransactionManager.StartTransaction
            _Blocks = BlockDictionary(ActDbs, False, False)
            _Tx.Commit()
        End Using
        If _Blocks.Count > 0 Then
            Dim _BlkName As String = GenSelectMod.SelectItem("Replacement Block", _Blocks, False)
            If IsValid(_BlkName) Then
                Dim _Filter As New List(Of TypedValue)
                _Filter.Add(New TypedValue(DxfCode.Start, "INSERT"))
                ActEdt.WriteMessage(vbLf & "DS> Select Inserts to Replace ...")
                Dim _SelFilter As New SelectionFilter(_Filter.ToArray)
                Dim _Result As PromptSelectionResult = ActEdt.GetSelection(_SelFilter)
                If _Result.Status = PromptStatus.OK Then
                    Dim _ObjIds As New List(Of ObjectId)(_Result.Value.GetObjectIds())
                    Using _Tx As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim _BlkDef As BlockTableRecord = BlockRecByName(ActDbs, _BlkName, OpenMode.ForWrite)
                        For Each _ObjId As ObjectId In _ObjIds
                            Dim _Ent0 As BlockReference = _ObjId.GetObject(OpenMode.ForWrite)
                            ' Attribute values are read from the old insert and passed to
                            ' AddInsert, which receives them as a tag-to-text dictionary.
                            Dim _Attr As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(_Ent0)
                            Dim _Ent1 As BlockReference = SupExtBlockRec.AddInsert(ActSpc, _BlkDef, _Ent0.Position, SupExtScale3d.Average2d(_Ent0.ScaleFactors), _Ent0.Rotation, _Attr)
                            _Ent1.SetPropertiesFrom(_Ent0)
                            ' After the swap, _Ent0 still holds the old object under the new
                            ' insert's former id, so erasing it removes the old geometry and
                            ' leaves the replacement under the original id.
                            _Ent0.SwapIdWith(_Ent1.ObjectId, True, True)
                            _Ent0.Erase()
                        Next
                        _Tx.Commit()
                    End Using
                End If
            End If
        Else
            EchoString(ActEdt, "DS> No Blocks Defined !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Rotates each selected insert about its own insertion point by an angle entered in degrees,
    ''' turning about the world Z axis. An angle of 0 ends the command without opening a
    ''' transaction.
    ''' </summary>
    Public Sub Rotate()
        ActEdt.SetCommandHelp("")
        Dim _ObjIds As List(Of Long) = PmtGetSelection(
                "Select Inserts to Rotate ...",
                New Short() {0},
                New String() {"INSERT"})
        If _ObjIds.Count > 0 Then
            Dim _Angle As Double = 0.0
            If PmtGetReal("DS> Rotation Angle", _Angle, _Angle) Then
                If _Angle <> 0.0 Then
                    Dim _Database As Database = Application.DocumentManager.MdiActiveDocument.Database
                    Using _Transaction As Transaction = _Database.TransactionManager.StartTransaction
                        ProgressInit(ActEdt, "Processing:", _ObjIds.Count)
                        For Each _ObjId As Long In _ObjIds
                            Dim _OId As ObjectId = _Database.GetObjectId(False, New Handle(_ObjId), 0)
                            ' Forcing objects open on locked layers lets inserts on those layers
                            ' be rotated too.
                            Dim _Inst As BlockReference = _OId.GetObject(OpenMode.ForWrite, False, True)
                            ' SupGenMath.Deg2Rad converts the entered degrees, because
                            ' Matrix3d.Rotation takes radians; for example, 90 becomes about
                            ' 1.5708.
                            _Inst.TransformBy(Matrix3d.Rotation(SupGenMath.Deg2Rad(_Angle), New Vector3d(0.0, 0.0, 1.0), _Inst.Position))
                            ProgressBump(ActEdt)
                        Next
                        ProgressStop(ActEdt)
                        _Transaction.Commit()
                    End Using
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scales each selected insert about its own insertion point by an entered factor. The default
    ''' and no-op value is 1.0, so entering 1 changes nothing and opens no transaction.
    ''' </summary>
    Public Sub Scale()
        ActEdt.SetCommandHelp("")
        Dim _ObjIds As List(Of Long) = PmtGetSelection(
                "Select Inserts to Scale ...",
                New Short() {0},
                New String() {"INSERT"})
        If _ObjIds.Count > 0 Then
            Dim _Factor As Double = 1.0
            If PmtGetReal("DS> Scale Factor", _Factor, _Factor) Then
                If _Factor <> 1.0 Then
                    Dim _Database As Database = Application.DocumentManager.MdiActiveDocument.Database
                    Using _Transaction As Transaction = _Database.TransactionManager.StartTransaction
                        ProgressInit(ActEdt, "Processing:", _ObjIds.Count)
                        For Each _ObjId As Long In _ObjIds
                            Dim _OId As ObjectId = _Database.GetObjectId(False, New Handle(_ObjId), 0)
                            Dim _Inst As BlockReference = _OId.GetObject(OpenMode.ForWrite, False, True)
                            ' Scaling about the insert's own position keeps it in place. A factor
                            ' of 2 doubles its scale factors and leaves the position unchanged.
                            _Inst.TransformBy(Matrix3d.Scaling(_Factor, _Inst.Position))
                            ProgressBump(ActEdt)
                        Next
                        ProgressStop(ActEdt)
                        _Transaction.Commit()
                    End Using
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the Scale of one source insert onto every selected target insert. The source is read
    ''' once through GenOther.InsertGetX. Each target is then read, given that Scale, and written
    ''' back with InsertUpdateX, so its other values are the ones just read from it.
    ''' </summary>
    Public Sub ScaleCopy()
        ActEdt.SetCommandHelp("")
        Dim _ObjId As Long = 0
        Dim _BlockDef As GenTypeDef.DsInsertX
        Dim _Updated As Boolean
        If PmtGetObject("DS> Select Source Insert: ", _ObjId, Nothing, "INSERT", "") Then
            Dim _ObjIds As List(Of Long) = PmtGetSelection(
                "DS> Select Inserts to Modify ...",
                New Short() {0},
                New String() {"INSERT"})
            If _ObjIds.Count > 0 Then
                _BlockDef = Nothing
                ' _BlockDef is passed ByRef as Nothing, and InsertGetX fills it from the source
                ' handle before the loop reads its Scale.
                GenOther.InsertGetX(_ObjId, _BlockDef, Nothing)
                For Each _TargetId As Long In _ObjIds
                    ' A fresh DsInsertX per target keeps values from one target from carrying over
                    ' to the next.
                    Dim _BlockTarget As New GenTypeDef.DsInsertX
                    GenOther.InsertGetX(_TargetId, _BlockTarget, Nothing)
                    _BlockTarget.Scale = _BlockDef.Scale 'Scaling Copy
                    _Updated = GenOther.InsertUpdateX(_TargetId, _BlockTarget, Nothing, False)
                Next
            End If
        End If
    End Sub

End Module
