' Provides block-reference commands for the active drawing: breaking linear objects at insert
' points, moving a definition's base point, counting, converting dynamic inserts, inserting,
' setting layers from attributes, exploding minserts, reinserting, redefining, replacing, rotating
' and scaling. Every routine calls SetCommandHelp first. All of them then prompt through the
' editor and database exposed by SupExtEditor and SupExtDatabase. Some routines work with
' ObjectIds inside transactions started here. Others receive handle values as Long from the Pmt
' and X-suffixed helpers and turn them back into ObjectIds with GetObjectId and New Handle. In the
' transaction-based routines, a prompt cancelled before Commit leaves the drawing as it was.
Imports System.Windows
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime

''' <summary>
''' Each command is a public Sub with no parameters or return value, so the routines share nothing
''' but the drawing itself.
''' </summary>
Public Module BlkCmdUtils

    ''' <summary>
    ''' Function to break inserts
    ''' </summary>
    ''' <remarks>Inserts Only, Copy, Move by base</remarks>
    Public Sub BreatAtPoint()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' The filter limits the first selection to block references; DxfCode.Start is group code
        ' 0, the entity type name.
        Dim atFltr As List(Of TypedValue) = New List(Of TypedValue)
        With atFltr
            .Add(New TypedValue(CInt(DxfCode.Start), "INSERT"))
        End With
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Breaking Inserts ...", True)
        Dim selFltr As SelectionFilter = New SelectionFilter(atFltr.ToArray())
        Dim res As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(selFltr)
        If res.Status = PromptStatus.OK Then
            ' Copying the selection into a list lets the loop below walk the ids while each insert
            ' gets a transaction of its own.
            Dim oIDs As List(Of ObjectId) = New List(Of ObjectId)(res.Value.GetObjectIds())
            ' HOST STEPS = Take Insert Position 
            ' 1 = If Any Break Point On Insert Point = Brake 
            ' Else = No Break 
            For Each scObjId As ObjectId In oIDs
                ' One transaction per insert means each break is committed before the next insert
                ' is processed.
                Using oTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim scBref As BlockReference = CType(scObjId.GetObject(OpenMode.ForWrite), BlockReference)
                    ' The two corners span a 0.2 by 0.2 square centred on the insertion point,
                    ' with Z forced to 0. For an insert at (100, 50, 7) the window runs from
                    ' (99.9, 49.9, 0) to (100.1, 50.1, 0).
                    Dim selPt1 As Point3d = New Point3d(scBref.Position.X - 0.1, scBref.Position.Y - 0.1, 0)
                    Dim selPt2 As Point3d = New Point3d(scBref.Position.X + 0.1, scBref.Position.Y + 0.1, 0)
                    ' Setup crossing selordset 
                    Dim selFilter As SelectionFilter
                    Dim slFilter As List(Of TypedValue) = New List(Of TypedValue)
                    With slFilter
                        ' The type list comes from GenOther.ObjPointsLinear, so only the object
                        ' types named there are candidates for breaking.
                        .Add(New TypedValue(CInt(DxfCode.Start), GenOther.ObjPointsLinear))
                    End With
                    selFilter = New SelectionFilter(slFilter.ToArray())
                    ' A crossing window takes objects that pass through or lie inside the small
                    ' square. A line running under the insertion point is therefore caught even
                    ' when neither of its ends is near it.
                    Dim selRES As PromptSelectionResult = SupExtEditor.ActEdt.SelectCrossingWindow(selPt1, selPt2, selFilter)
                    If selRES.Status = PromptStatus.OK Then
                        Dim slPnts As New List(Of Point3d)(New Point3d() {scBref.Position})
                        ' Only the first id of the crossing result is broken; other objects found
                        ' at the same spot are left as they are.
                        Dim oId As ObjectId = selRES.Value.GetObjectIds()(0)
                        Dim ePnt As Entity = CType(oId.GetObject(OpenMode.ForWrite), Entity)
                        ' The break points form a one-element list holding the exact insertion
                        ' point, not the window corners.
                        Dim eList As List(Of ObjectId) = SupExtEntity.Break(ePnt, slPnts, False)
                        ' The source entity is erased only when Break reports new pieces, so an
                        ' object that was not split stays in the drawing.
                        If eList.Count > 0 Then ePnt.Erase()
                    End If
                    ' Commit runs whether or not anything was found, closing the insert that was
                    ' opened for write.
                    oTrx.Commit()
                End Using
            Next
        End If
    End Sub

    ''' <summary>
    ''' Function to change insert base point
    ''' </summary>
    ''' <remarks>Same insert bases may not be moved but copy</remarks>
    Public Sub ChangeBase()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' The allowed class limits picking to BlockReference and types derived from it (the True
        ' argument), and the reject message is shown for anything else.
        Dim perOpt As PromptEntityOptions = New PromptEntityOptions(vbCrLf + "DS> Select Block Reference:")
        perOpt.SetRejectMessage(vbCrLf + "Select an INSERT object !")
        perOpt.AddAllowedClass(GetType(BlockReference), True)
        Dim perRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(perOpt)
        ' editDb serves both the transaction and the block table walk further down.
        Dim editDb As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        If perRes.Status = PromptStatus.OK Then
            Using oTrx As Transaction = editDb.TransactionManager.StartTransaction
                ' The reference is opened for write inside a transaction that stays open through
                ' the following prompts. Cancelling any later prompt disposes the transaction
                ' without committing.
                Dim blk As BlockReference = DirectCast(oTrx.GetObject(perRes.ObjectId, OpenMode.ForWrite), BlockReference)
                Dim ppOpt As PromptPointOptions = New PromptPointOptions(vbCrLf + "DS> Pick New Base Point:")
                ' Setting the insert's position as base point draws a rubber band from it while
                ' the new base is picked.
                ppOpt.BasePoint = blk.Position
                ppOpt.UseBasePoint = True
                Dim ppRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(ppOpt)
                If ppRes.Status = PromptStatus.OK Then
                    Dim strKeys As String = "Yes No"
                    ' Replace turns "Yes No" into "Yes/No" for the bracketed prompt text, while
                    ' the space-separated string itself is passed as the keyword list.
                    Dim pkOpt As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf + "DS> Maintain Positions: [" + Replace(strKeys, " ", "/", Compare:=CompareMethod.Binary) + "] : ", strKeys)
                    pkOpt.AllowNone = True
                    ' Yes is the default keyword; the later test compares StringResult with "Yes"
                    ' exactly.
                    pkOpt.Keywords.Default = "Yes"
                    Dim pkRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(pkOpt)
                    If pkRes.Status = PromptStatus.OK Then
                        Dim vx, vy, vz As Double
                        Dim vx1, vy1, vz1 As Double
                        ' v is the world offset from the current insertion point to the picked
                        ' point, and v1 is its negative. For example, an insert at (10, 5, 0) with
                        ' a pick at (12, 8, 0) gives v = (2, 3, 0) and v1 = (-2, -3, 0).
                        vx = ppRes.Value.X - blk.Position.X
                        vy = ppRes.Value.Y - blk.Position.Y
                        vz = ppRes.Value.Z - blk.Position.Z
                        vx1 = blk.Position.X - ppRes.Value.X
                        vy1 = blk.Position.Y - ppRes.Value.Y
                        vz1 = blk.Position.Z - ppRes.Value.Z
                        ' Apply to virtual 
                        Dim btr As BlockTableRecord = DirectCast(oTrx.GetObject(blk.BlockTableRecord, OpenMode.ForWrite, False), BlockTableRecord)
                        Dim eMove As Matrix3d
                        Dim dVector As Vector3d
                        For Each oId As ObjectId In btr
                            ' The fourth argument also opens entities on locked layers, so
                            ' geometry on a locked layer is shifted with the rest.
                            Dim eNti As Entity = DirectCast(oTrx.GetObject(oId, OpenMode.ForWrite, False, True), Entity)
                            ' The world shift is turned into the definition's own coordinates.
                            dVector = New Vector3d(vx1, vy1, vz1).TransformBy(blk.BlockTransform.Inverse())
                            ' Moving the contents by v1 brings the geometry that sat at the picked
                            ' point onto the definition origin. For an unrotated insert at scale
                            ' 1, the example above moves each entity by (-2, -3, 0).
                            eMove = Matrix3d.Displacement(dVector)
                            eNti.TransformBy(eMove)
                        Next
                        ' Select all inserts 
                        If pkRes.StringResult = "Yes" Then
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Updating Inserts Across Layouts ... ", False)
                            ' The block table is walked so that references in each layout record
                            ' are found. References placed inside other block definitions are not
                            ' scanned, because only records with IsLayout set are entered.
                            Dim bTable As BlockTable = CType(oTrx.GetObject(editDb.BlockTableId, OpenMode.ForRead), BlockTable)
                            For Each btrId As ObjectId In bTable
                                Dim bTblRec As BlockTableRecord = CType(oTrx.GetObject(btrId, OpenMode.ForWrite), BlockTableRecord)
                                If bTblRec.IsLayout Then
                                    For Each oId As ObjectId In bTblRec
                                        Dim nti As Entity = DirectCast(oTrx.GetObject(oId, OpenMode.ForWrite, False, True), Entity)
                                        If TypeOf (nti) Is BlockReference Then
                                            Dim bBref As BlockReference = CType(nti, BlockReference)
                                            ' Only references whose BlockTableRecord id equals the
                                            ' picked insert's are shifted, which is the same set
                                            ' whose appearance the definition change affects.
                                            If bBref.BlockTableRecord = blk.BlockTableRecord Then
                                                dVector = New Vector3d(vx, vy, vz)
                                                eMove = Matrix3d.Displacement(dVector)
                                                ' Each matching reference is transformed by its Ecs
                                                ' post-multiplied by the displacement built from v.
                                                ' With an identity Ecs this is a plain move by v, so
                                                ' the example insert goes from (10, 5, 0) to (12, 8,
                                                ' 0).
                                                bBref.TransformBy(bBref.Ecs.PostMultiplyBy(eMove))
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Updating Inserts Across Layouts ... Done.", True)
                        End If
                        ' The name is read before Commit, because btr can no longer be used once
                        ' the transaction has ended.
                        Dim btrName As String = btr.Name
                        oTrx.Commit()
                        ' Regen redraws the references so the shifted definition shows before the
                        ' attributes are synchronised.
                        SupExtEditor.ActEdt.Regen()
                        ' Command echo is turned off while the scripted command runs, then set
                        ' back afterwards.
                        Dim EchMde As Object = Bricscad.ApplicationServices.Application.GetSystemVariable("CMDECHO")
                        Bricscad.ApplicationServices.Application.SetSystemVariable("CMDECHO", 0)
                        Using rBuf As ResultBuffer = New ResultBuffer()
                            ' The buffer spells out _ATTSYNC, _N and the block name. The
                            ' underscore prefixes select the English command and option names, and
                            ' the Name option lets ATTSYNC update attributes on that block's
                            ' references.
                            rBuf.Add(New TypedValue(CInt(LispDataType.Text), "_ATTSYNC"))
                            rBuf.Add(New TypedValue(CInt(LispDataType.Text), "_N"))
                            rBuf.Add(New TypedValue(CInt(LispDataType.Text), btrName))
                            SupExtEditor.RunCommand(rBuf)
                        End Using
                        Bricscad.ApplicationServices.Application.SetSystemVariable("CMDECHO", EchMde)
                    End If
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Counts the references of one picked block. Static blocks are counted through a selection
    ''' filter on the name; dynamic ones by comparing each reference's reported name.
    ''' </summary>
    Public Sub CountInserts()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' entID receives the picked object's handle as a Long, and the counting block runs only
        ' when PmtGetObject returns True.
        Dim entID As Long = 0
        Dim strMsg As String
        strMsg = "DS> Select Block to Count: "
        If PmtGetObject(strMsg, entID, New PointXYZ, "INSERT", "") Then
            ' Get block name
            Dim dicObject As Dictionary(Of String, String) = ObjPropertiesX(entID)
            Dim Count As UInteger = 0
            Dim strName As String = dicObject("Name")
            Dim bolIsDy As Boolean = CType(dicObject("IsDynamic"), Boolean)

            ' NON Dynamic
            If Not bolIsDy Then
                ' Dim shtSet(1) declares two elements, indexes 0 and 1, so the filter pairs type
                ' INSERT with the block-name group code set to strName.
                Dim shtSet(1) As Int16
                Dim strSet(1) As String
                shtSet(0) = CType(DxfCode.Start, Int16) ' Entity Type
                strSet(0) = "INSERT" ' INSERT
                shtSet(1) = CType(DxfCode.BlockName, Int16)
                strSet(1) = strName
                ' The count is simply the number of handles GetSelectSetX returns for that filter.
                Dim selSet As List(Of Long) = GetSelectSetX(shtSet, strSet, "", Nothing)
                Count = CType(selSet.Count, UInteger)
            Else
                ' For dynamic blocks the name filter is dropped. References whose dynamic
                ' properties differ from the defaults point to anonymous definitions, so a filter
                ' on the block name would not match them.
                Dim shtSet(0) As Int16
                Dim strSet(0) As String
                shtSet(0) = CType(DxfCode.Start, Int16) ' Entity Type
                strSet(0) = "INSERT" ' INSERT
                Dim selSet As List(Of Long) = GetSelectSetX(shtSet, strSet, "", Nothing)
                ' Get all anonymous
                For Each lngId As Long In selSet
                    dicObject = ObjPropertiesX(lngId)
                    Dim strNme As String = dicObject("Name")
                    If strNme.ToUpper = strName.ToUpper Then Count += 1
                Next
            End If
            ' The report shows the final count and the block name.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" + Count.ToString + "] Occurences of block [" + strName + "] found", True)
        End If
    End Sub

    ''' <summary>
    ''' Converts the selected inserts one handle at a time through InsertMakeStaticX, with no
    ''' transaction opened in this routine.
    ''' </summary>
    Public Sub DynToStatic()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' The filter arrays pair group code 0 with "INSERT", so only block references enter the
        ' set, and an empty set ends the routine without action.
        Dim selSet As List(Of Long) = PmtGetSelection("DS> Select Inserts...", New Int16() {0}, New String() {"INSERT"})
        If selSet.Count > 0 Then
            Dim pntNew As List(Of PointXYZ) = New List(Of PointXYZ)
            For Each oId As Long In selSet
                InsertMakeStaticX(oId)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Replaces one dynamic insert with a plain reference to a new named definition, built from the
    ''' geometry the insert currently shows.
    ''' </summary>
    Public Sub DynVisToStd()
        ' Selects block ref.
        ' Get current visibility 
        ' Copy block def 
        ' Name def: visibility
        ' If not defined make static insert
        ' Erase source 
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim lngId As Long
        Dim pntDum As New PointXYZ
        Dim strMsg As String = "DS> Select Insert: "
        ' lngId receives the picked object's handle value, which is turned back into an ObjectId
        ' below through GetObjectId.
        If PmtGetObject(strMsg, lngId, pntDum, "INSERT", "") Then
            ' Get dyn insert 
            Dim editDb As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            Using oTransAction As Transaction = editDb.TransactionManager.StartTransaction

                ' GetObject on the id works through the top transaction, which here is
                ' oTransAction, so the insert is still covered by its Commit.
                Dim myInsert As BlockReference = DirectCast(editDb.GetObjectId(False, New Handle(lngId), 0).GetObject(OpenMode.ForWrite), BlockReference)

                If myInsert.IsDynamicBlock Then
                    ' btr is the dynamic block's main definition and supplies the base of the
                    ' proposed name. btr1 is the record the insert currently uses, and its
                    ' entities are the ones copied.
                    Dim btr As BlockTableRecord = DirectCast(oTransAction.GetObject(myInsert.DynamicBlockTableRecord, OpenMode.ForRead, False), BlockTableRecord)
                    Dim btr1 As BlockTableRecord = DirectCast(oTransAction.GetObject(myInsert.BlockTableRecord, OpenMode.ForRead, False), BlockTableRecord)
                    ' The proposed name is the main definition name plus a DateTimeKey suffix.
                    ' When a property named VISIBILITY (in any case) exists, its current value
                    ' replaces the suffix: definition "Valve" with visibility "Open" proposes
                    ' "ValveOpen". If several properties match, the last one wins.
                    Dim btrName As String = btr.Name + SupExtDateTime.DateTimeKey(Nothing)
                    Dim dynRP As DynamicBlockReferencePropertyCollection = myInsert.DynamicBlockReferencePropertyCollection
                    For Each dynRef As DynamicBlockReferenceProperty In dynRP
                        If dynRef.PropertyName.ToUpper = "VISIBILITY" Then
                            btrName = btr.Name + dynRef.Value.ToString
                        End If
                    Next
                    ' Defined a unique block name
                    Dim newName As String = GenInputMod.InputWindow("Enter the new unique block name to use.", "Block Name", btrName)
                    ' When IsValid rejects the entry nothing is converted, yet the transaction
                    ' below is still committed with no changes.
                    If SupExtStrings.IsValid(newName) Then
                        Dim bTable As BlockTable = CType(editDb.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
                        ' The insert is converted only when the name is free. When the name
                        ' exists, it is left as it was.
                        If Not bTable.Has(newName) Then
                            ' btr1 was read before this call, so it still refers to the record the
                            ' insert used beforehand, and that record is the one copied below.
                            myInsert.ConvertToStaticBlock()
                            Using nbtr As New BlockTableRecord()
                                nbtr.Name = newName
                                ' Adding the record to the table and registering it with the
                                ' transaction gives it the ObjectId that DeepCloneObjects needs as
                                ' the owner.
                                bTable.Add(nbtr)
                                oTransAction.AddNewlyCreatedDBObject(nbtr, True)
                                Using oRelIds As ObjectIdCollection = New ObjectIdCollection()
                                    Using idMap As IdMapping = New IdMapping()
                                        ' Every entity id in btr1 is gathered, so the whole shown
                                        ' state is copied.
                                        For Each oId As ObjectId In btr1
                                            oRelIds.Add(oId)
                                        Next
                                        ' DeepCloneObjects copies the entities into the new
                                        ' record, leaving the source definition intact.
                                        editDb.DeepCloneObjects(oRelIds, nbtr.ObjectId, idMap, False)
                                    End Using
                                End Using
                            End Using
                            ' The replacement goes into the current space, which need not be the
                            ' space holding the picked insert.
                            Using btrSpace As BlockTableRecord = CType(oTransAction.GetObject(editDb.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                                ' bTable(newName) looks up the id of the record just added. The
                                ' new reference copies position, scale factors, layer, color and
                                ' rotation from the old insert; its other properties keep their
                                ' defaults.
                                Using myRef As BlockReference = New BlockReference(myInsert.Position, bTable(newName))
                                    myRef.ScaleFactors = myInsert.ScaleFactors
                                    myRef.Layer = myInsert.Layer
                                    myRef.Color = myInsert.Color
                                    myRef.Rotation = myInsert.Rotation
                                    btrSpace.AppendEntity(myRef)
                                    oTransAction.AddNewlyCreatedDBObject(myRef, True)
                                End Using
                            End Using
                            ' The source insert is erased only after the replacement has been
                            ' appended.
                            myInsert.Erase()
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Designated Name Already Exists!", True)
                        End If
                    End If
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Insert Was Not Dynamic!", True)
                End If
                ' Commit runs on every branch, including those that only print a message about a
                ' non-dynamic insert or a taken name.
                oTransAction.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Function to insert multiple blocks
    ''' </summary>
    ''' <remarks>Must Select Block Names</remarks>
    Public Sub InsertMulti()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim dicBlocks As Dictionary(Of String, String)
        Using oTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' The block names are read in a short transaction that is committed at once, so none
            ' stays open during the selection dialog and the point prompts.
            dicBlocks = SupExtDatabase.BlockDictionary(SupExtDatabase.ActDbs, False, False)
            oTrx.Commit()
        End Using
        If dicBlocks.Count > 0 Then
            Dim bName As String = GenSelectMod.SelectItem("Select Blocks", dicBlocks, True)
            If SupExtStrings.IsValid(bName) Then
                ' The selection result is split on '¦', so several chosen names arrive together in
                ' one string.
                Dim slsBlks As List(Of String) = New List(Of String)(bName.Split("¦"c))
                For Each svBlock As String In slsBlks
                    ' Each chosen block gets exactly one point prompt, in the order of the split
                    ' string.
                    Dim pPno As PromptPointOptions = New PromptPointOptions(vbCrLf + "DS> [" + svBlock + "] Insertion:")
                    Dim pPns As PromptPointResult = SupExtEditor.ActEdt.GetPoint(pPno)
                    If pPns.Status = PromptStatus.OK Then
                        Using oTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim btBlck As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, svBlock, OpenMode.ForWrite)
                            ' AddInsert receives scale 1, rotation 0 and Nothing for attribute
                            ' values.
                            Dim sBlock As BlockReference = SupExtBlockRec.AddInsert(SupExtEditor.ActSpc, btBlck, pPns.Value, 1, 0, Nothing)
                            oTrx.Commit()
                        End Using
                    Else
                        ' A point result other than OK ends the loop, and the remaining names are
                        ' not placed. Inserts already made stay, since each was committed in its
                        ' own transaction.
                        Exit For
                    End If
                Next
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Blocks Defined !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Function to insert continuous single blocks
    ''' </summary>
    ''' <remarks>Select Block Name Once - Insert Sequence</remarks>
    Public Sub InsertSingle()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim dicBlocks As Dictionary(Of String, String)
        Using oTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            dicBlocks = SupExtDatabase.BlockDictionary(SupExtDatabase.ActDbs, False, False)
            oTrx.Commit()
        End Using
        If dicBlocks.Count > 0 Then
            ' One name is chosen here and reused for every insertion in the loop.
            Dim bName As String = GenSelectMod.SelectItem("Select Block", dicBlocks, False)
            If SupExtStrings.IsValid(bName) Then
                ' prvEffect turns True on the first point result other than OK, which ends the
                ' loop.
                Dim prvEffect As Boolean = False
                Do While prvEffect = False
                    Dim pPno As PromptPointOptions = New PromptPointOptions(vbCrLf + "DS> Insertion Point:")
                    ' AllowNone lets Enter return a None status, which ends the loop the same way
                    ' a cancel does.
                    pPno.AllowNone = True
                    Dim pPns As PromptPointResult = SupExtEditor.ActEdt.GetPoint(pPno)
                    If pPns.Status = PromptStatus.OK Then
                        ' Each point gets its own transaction, so every insert is committed as
                        ' soon as it is placed and a later cancel does not undo it.
                        Using oTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim btBlck As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, bName, OpenMode.ForWrite)
                            Dim sBlock As BlockReference = SupExtBlockRec.AddInsert(SupExtEditor.ActSpc, btBlck, pPns.Value, 1, 0, Nothing)
                            oTrx.Commit()
                        End Using
                    Else
                        prvEffect = True
                    End If
                Loop
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Blocks Defined !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Moves each selected insert to a layer named by the value of one chosen attribute tag,
    ''' creating the layer when it is missing.
    ''' </summary>
    Public Sub LayerByAttr()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim selSet As List(Of Long) = PmtGetSelection("DS> Select Inserts to Process...", New Int16() {0}, New String() {"INSERT"})
        If selSet.Count > 0 Then
            ' oLayList collects the distinct attribute tags, upper-cased, of all selected inserts.
            Dim oLayList As List(Of String) = New List(Of String)
            Dim editDb As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            Using oTransAction As Transaction = editDb.TransactionManager.StartTransaction
                For Each blkId As Long In selSet
                    Dim blNe As BlockReference = CType(editDb.GetObjectId(False, New Handle(blkId), 0).GetObject(OpenMode.ForRead, False), BlockReference)
                    For Each oId As ObjectId In blNe.AttributeCollection
                        Dim attRef As AttributeReference = CType(oId.GetObject(OpenMode.ForRead), AttributeReference)
                        ' Upper-casing before Contains merges tags that differ only in case, so
                        ' "Room" and "ROOM" give one entry.
                        If Not oLayList.Contains(attRef.Tag.ToUpper) Then oLayList.Add(attRef.Tag.ToUpper)
                    Next
                Next
                ' Sorting orders the tag list offered in the chooser.
                oLayList.Sort()
                Dim strAttr As String = GenSelectMod.SelectItem("Select Tag", SupExtStrings.ToDictionary(oLayList, ""), False)
                If SupExtStrings.IsValid(strAttr) Then
                    For Each rIns As Long In selSet
                        Dim strVal As String = ""
                        Dim blNe As BlockReference = CType(editDb.GetObjectId(False, New Handle(rIns), 0).GetObject(OpenMode.ForRead, False), BlockReference)
                        For Each oId As ObjectId In blNe.AttributeCollection
                            Dim attRef As AttributeReference = CType(oId.GetObject(OpenMode.ForRead), AttributeReference)
                            ' The chosen tag is compared with upper-cased tags; the first matching
                            ' attribute supplies the value, and Exit For stops the scan.
                            If attRef.Tag.ToUpper = strAttr Then
                                ' AttributeReference derives from DBText, so the cast reads the
                                ' attribute's TextString.
                                strVal = CType(attRef, DBText).TextString
                                Exit For
                            End If
                        Next

                        ' Inserts lacking the tag or holding an empty value or one that is not a
                        ' valid layer name keep their layer.
                        If SupExtStrings.IsValid(strVal) AndAlso SupExtEditor.ValidName(SupExtEditor.ActEdt, strVal) Then

                            Dim ObjId As ObjectId = ObjectId.Null
                            '' Use layer table.
                            Dim lt As LayerTable = CType(editDb.LayerTableId.GetObject(OpenMode.ForWrite), LayerTable)
                            ' Check the layer name.
                            If Not lt.Has(strVal) Then
                                ' A missing layer is created with default settings and registered
                                ' with the transaction, so the lookup by name below finds it.
                                Using ltr As LayerTableRecord = New LayerTableRecord()
                                    ltr.Name = strVal
                                    lt.Add(ltr)
                                    oTransAction.AddNewlyCreatedDBObject(ltr, True)
                                    ObjId = ltr.ObjectId
                                End Using
                            End If
                            ' The reference was opened for read in this loop, so UpgradeOpen is
                            ' needed before LayerId can be set.
                            blNe.UpgradeOpen()
                            ' lt(strVal) resolves the name to an id whether the layer existed or
                            ' was just added. For example, tag ROOM with value "R101" puts the
                            ' insert on layer R101.
                            blNe.LayerId = lt(strVal)

                        End If
                    Next
                End If
                oTransAction.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Gathers the selected objects into a new anonymous block and replaces them with one reference
    ''' at a picked point.
    ''' </summary>
    Public Sub MakeAnonymous()
        ' Select Objects -> Read Coordinates -> Shift to relative 00 -> Make Block 
        ' Replace objects with anonymous + break all
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' Always get new selection
        Dim atFltr As List(Of TypedValue) = New List(Of TypedValue)
        With atFltr
            ' "*" as the type filter admits every entity type.
            .Add(New TypedValue(CInt(DxfCode.Start), "*"))
        End With
        Dim selFltr As SelectionFilter = New SelectionFilter(atFltr.ToArray())
        Dim res As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(selFltr)
        If res.Status = PromptStatus.OK Then
            Dim perOpt As PromptPointOptions = New PromptPointOptions(vbCrLf + "DS> Insertion Point:")
            ' The picked point serves both as the anonymous definition's origin and as the
            ' insertion point.
            Dim perRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(perOpt)
            If perRes.Status = PromptStatus.OK Then
                Dim oIDs As List(Of ObjectId) = New List(Of ObjectId)(res.Value.GetObjectIds())
                Using oTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim btRec As BlockTableRecord = SupExtDatabase.BlockAddAnon(SupExtDatabase.ActDbs)
                    ' Because the origin equals the insertion point, clones keep their world
                    ' coordinates and the reference shows them in place. An entity at (15, 10)
                    ' with a pick at (10, 10) lies 5 units from the origin and appears again at
                    ' (15, 10).
                    btRec.Origin = perRes.Value
                    For Each oId As ObjectId In oIDs
                        Dim eNtX As Entity = CType(oId.GetObject(OpenMode.ForWrite), Entity)
                        ' Clone returns an unowned copy, which must be appended to the record and
                        ' added to the transaction before it belongs to the database.
                        Dim eX As Entity = CType(eNtX.Clone, Entity)
                        btRec.AppendEntity(eX)
                        oTrx.AddNewlyCreatedDBObject(eX, True)
                        ' The original is erased only after its copy is in the record.
                        eNtX.Erase()
                    Next
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Inserting One Instance ... ", True)
                    ' One reference is added at scale 1, with rotation 0 and no attribute values.
                    Dim blkRef As BlockReference = SupExtBlockRec.AddInsert(SupExtEditor.ActSpc, btRec, perRes.Value, 1, 0, Nothing)
                    oTrx.Commit()
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Function to explode matrix insert
    ''' </summary>
    ''' <remarks>One at a time</remarks>
    Public Sub Minsert()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim perOpt As PromptEntityOptions = New PromptEntityOptions(vbCrLf + "DS> Select Minsert to Explode:")
        perOpt.SetRejectMessage(vbCrLf + "Select an INSERT object !")
        ' Only MInsertBlock objects can be picked; ordinary inserts are rejected with the message
        ' above.
        perOpt.AddAllowedClass(GetType(MInsertBlock), True)
        Dim perRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(perOpt)
        If perRes.Status = PromptStatus.OK Then
            Dim cInst As Integer = 0
            Using oTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim bInsert As MInsertBlock = CType(perRes.ObjectId.GetObject(OpenMode.ForWrite), MInsertBlock)
                Dim btRec As BlockTableRecord = CType(bInsert.BlockTableRecord.GetObject(OpenMode.ForRead), BlockTableRecord)
                ' Rows and columns are clamped to at least 1, so a stored 0 still yields one row
                ' or column.
                Dim iRows As Integer = Math.Max(CInt(bInsert.Rows), 1)
                Dim iCols As Integer = Math.Max(CInt(bInsert.Columns), 1)
                ' The rotation is turned into an azimuth for PntPolar. Columns step along that
                ' azimuth, and rows along the azimuth plus 270.
                Dim azBlk As Double = SupGenMath.Math2Azimuth(bInsert.Rotation)
                For i As Integer = 0 To iRows - 1
                    ' Row i starts RowSpacing times i from the minsert's position, and column j
                    ' then steps ColumnSpacing times j from that row start.
                    Dim pntBase As Point3d = SupGenMath.PntPolar(bInsert.Position, azBlk + 270, bInsert.RowSpacing * i, Double.MinValue)
                    For j As Integer = 0 To iCols - 1
                        Dim pntStep As Point3d = SupGenMath.PntPolar(pntBase, azBlk, bInsert.ColumnSpacing * j, Double.MinValue)
                        ' Each piece references the same definition, with the minsert's rotation
                        ' and a single scale value that Average2d derives from its scale factors.
                        Dim myRef As BlockReference = SupExtBlockRec.AddInsert(SupExtEditor.ActSpc, btRec, pntStep, SupExtScale3d.Average2d(bInsert.ScaleFactors), bInsert.Rotation, Nothing)
                        ' SetPropertiesFrom copies the common entity properties, such as layer and
                        ' color, from the minsert to the piece.
                        myRef.SetPropertiesFrom(bInsert)
                        ' cInst ends at rows times columns, so a 2 by 3 minsert yields 6.
                        cInst += 1
                    Next
                Next
                ' The minsert is erased in the same transaction, so the pieces and the erasure are
                ' committed together.
                bInsert.Erase()
                oTrx.Commit()
            End Using
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & cInst & ") Inserts Created", True)
        End If
    End Sub

    ''' <summary>
    ''' Lists the properties of an object picked inside a block or xref.
    ''' </summary>
    Public Sub NesteList()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim bBreak As Boolean = False
        Dim pEntO As PromptNestedEntityOptions = New PromptNestedEntityOptions(vbCrLf & "DS> Pick Object in Block/Xref:")
        Dim pEntR As PromptNestedEntityResult = SupExtEditor.ActEdt.GetNestedEntity(pEntO)
        If pEntR.Status = PromptStatus.OK Then
            Using oTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                ' GetContainers gives the references that hold the picked object. The listing runs
                ' only when there is exactly one, so objects nested two or more levels deep
                ' produce no output.
                Dim oCnts As ObjectIdCollection = New ObjectIdCollection(pEntR.GetContainers)
                If oCnts.Count = 1 Then
                    Dim entB As Entity = CType(pEntR.ObjectId.GetObject(OpenMode.ForRead), Entity)
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, vbCrLf, True)
                    ' List writes the entity's properties to the command line, after the echoed
                    ' line break.
                    entB.List()
                End If
                oTrx.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Replaces each selected insert with a newly added one that carries the same data and xdata.
    ''' </summary>
    Public Sub ReInsert()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim selSet As List(Of Long) = PmtGetSelection("DS> Select Inserts to Reinsert...", New Int16() {0}, New String() {"INSERT"})
        If selSet.Count > 0 Then
            Dim oInsert As DsInsertX = Nothing
            Dim oDynVis As Dictionary(Of String, String) = New Dictionary(Of String, String)
            ' CTAB gives the current layout name, so every reinserted block goes into the current
            ' layout, whatever layout held the original.
            Dim strTab As String = CType(Bricscad.ApplicationServices.Application.GetSystemVariable("CTAB"), String)
            For Each oId As Long In selSet
                ' Inserts for which InsertGetX returns False are skipped untouched. Xdata is
                ' backed up before the delete and restored only after InsertAddX returns the
                ' handle of the new insert, which replaces oId for the restore. oInsert and
                ' oDynVis are reused from one pass to the next.
                If InsertGetX(oId, oInsert, oDynVis) Then
                    ' Backup its xdata
                    ObjXdataBackupX(oId)
                    ' Delete 
                    ObjDeleteX(oId)
                    ' Add new block 
                    oId = InsertAddX(strTab, oInsert, oDynVis)
                    ' Restore its xdata
                    ObjXdataRestoreX(oId)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reloads chosen block definitions from drawing files found on the search path.
    ''' </summary>
    Public Sub Redfine()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim dicBlocks As Dictionary(Of String, String)
        ' This transaction stays open through the selection dialog and all of the loads, and is
        ' committed once at the end.
        Using oTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            dicBlocks = SupExtDatabase.BlockDictionary(SupExtDatabase.ActDbs, False, False)
            If dicBlocks.Count > 0 Then
                Dim intBlks As Integer = 0
                Dim bName As String = GenSelectMod.SelectItem("Select Blocks", dicBlocks, True)
                If SupExtStrings.IsValid(bName) Then
                    ' The selection result is split on '¦' into the individual block names.
                    Dim slsBlks As List(Of String) = New List(Of String)(bName.Split("¦"c))
                    For Each svBlock As String In slsBlks
                        ' Each name is looked up as the name plus ".dwg"; when no file is found,
                        ' the name is skipped without a message.
                        Dim bFile As String = SupExtEditor.FindInPath(SupExtEditor.ActEdt, svBlock + ".dwg", True)
                        If SupExtStrings.IsValid(bFile) Then
                            ' Only loads reported as successful print a message and increase
                            ' intBlks.
                            If SupExtDatabase.BlockLoad(SupExtDatabase.ActDbs, bFile, svBlock) Then
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Block [" + bFile + "] Redefined.", True)
                                intBlks += 1
                            End If
                        End If
                    Next
                    ' The total and the Regen happen only when at least one definition was
                    ' reloaded.
                    If intBlks > 0 Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" + intBlks.ToString + ") Blocks Redefined", True)
                        SupExtEditor.ActEdt.Regen()
                    End If
                End If
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Blocks Defined !!!", True)
            End If
            oTrx.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Function to replace all selected blocks with the same 
    ''' </summary>
    ''' <remarks>Attributes are maintained in the process.Snap and Grip are not considered</remarks>
    Public Sub Replacement()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim dicBlocks As Dictionary(Of String, String)
        Using oTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            dicBlocks = SupExtDatabase.BlockDictionary(SupExtDatabase.ActDbs, False, False)
            oTrx.Commit()
        End Using
        If dicBlocks.Count > 0 Then
            Dim bName As String = GenSelectMod.SelectItem("Replacement Block", dicBlocks, False)
            If SupExtStrings.IsValid(bName) Then
                Dim atFltr As List(Of TypedValue) = New List(Of TypedValue)
                With atFltr
                    .Add(New TypedValue(CInt(DxfCode.Start), "INSERT"))
                End With
                SupExtEditor.ActEdt.WriteMessage(vbLf + "DS> Select Inserts to Replace ...")
                Dim selFltr As SelectionFilter = New SelectionFilter(atFltr.ToArray())
                Dim res As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(selFltr)
                If res.Status = PromptStatus.OK Then
                    Dim oIDs As List(Of ObjectId) = New List(Of ObjectId)(res.Value.GetObjectIds())
                    Using oTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        ' The replacement definition is opened once and shared by every new
                        ' insert.
                        Dim btBlck As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, bName, OpenMode.ForWrite)
                        ' Retrieve asoc blk attributes
                        For Each scObjId As ObjectId In oIDs
                            Dim oldInst As BlockReference = CType(scObjId.GetObject(OpenMode.ForWrite), BlockReference)
                            ' The old insert's attribute values are read into a dictionary and
                            ' handed to AddInsert for the new insert.
                            Dim attRefs As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(oldInst)
                            ' The new insert takes the old position and rotation, plus a single
                            ' scale that Average2d derives from the old scale factors.
                            Dim brkInst As BlockReference = SupExtBlockRec.AddInsert(SupExtEditor.ActSpc, btBlck, oldInst.Position, SupExtScale3d.Average2d(oldInst.ScaleFactors), oldInst.Rotation, attRefs)
                            brkInst.SetPropertiesFrom(oldInst)
                            ' SwapIdWith exchanges ObjectIds and handles, so the new reference
                            ' takes over the old one's identity. The two True arguments also swap
                            ' xdata and extension dictionaries. oldInst ends up with the other id
                            ' and is the object erased next.
                            oldInst.SwapIdWith(brkInst.ObjectId, True, True)
                            oldInst.Erase()
                        Next
                        oTrx.Commit()
                    End Using
                End If
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Blocks Defined !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Function to mass rotate inserts
    ''' </summary>
    ''' <remarks>All rotateable</remarks>
    Public Sub Rotate()
        ' For each block rotate
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim selSet As List(Of Long) = PmtGetSelection("Select Inserts to Rotate ...", New Int16() {0}, New String() {"INSERT"})
        If selSet.Count > 0 Then
            ' rotA starts at 0 and is offered as the default; an angle of 0 ends the routine
            ' without changes.
            Dim rotA As Double = 0
            If PmtGetReal("DS> Rotation Angle", rotA, rotA) Then
                If rotA <> 0 Then
                    Dim editDB As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
                    Using oTransAction As Transaction = editDB.TransactionManager.StartTransaction
                        ' The progress bar is sized to the selection count and advanced once per
                        ' insert.
                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", selSet.Count)
                        For Each oId As Long In selSet
                            Dim oObjId As ObjectId = editDB.GetObjectId(False, New Handle(oId), 0)
                            ' The last argument also opens inserts on locked layers, so they are
                            ' rotated too.
                            Dim oInsert As BlockReference = DirectCast(oObjId.GetObject(OpenMode.ForWrite, False, True), BlockReference)
                            ' The angle is in degrees and converted to radians. Each insert turns
                            ' about the Z axis through its own insertion point, so 90 gives each
                            ' selected insert a quarter turn in place.
                            oInsert.TransformBy(Matrix3d.Rotation(SupGenMath.Deg2Rad(rotA), New Vector3d(0, 0, 1), oInsert.Position))
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        Next
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                        oTransAction.Commit()
                    End Using
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Function to mass scale inserts
    ''' </summary>
    ''' <remarks>All scalable</remarks>
    Public Sub Scale()
        ' For each block scale
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim selSet As List(Of Long) = PmtGetSelection("Select Inserts to Scale ...", New Int16() {0}, New String() {"INSERT"})
        If selSet.Count > 0 Then
            ' scaFac starts at 1 and is offered as the default; a factor of 1 ends the routine
            ' without changes.
            Dim scaFac As Double = 1
            If PmtGetReal("DS> Scale Factor", scaFac, scaFac) Then
                If scaFac <> 1 Then
                    Dim editDB As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
                    Using oTransAction As Transaction = editDB.TransactionManager.StartTransaction
                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", selSet.Count)
                        For Each oId As Long In selSet
                            Dim oObjId As ObjectId = editDB.GetObjectId(False, New Handle(oId), 0)
                            Dim oInsert As BlockReference = DirectCast(oObjId.GetObject(OpenMode.ForWrite, False, True), BlockReference)
                            ' Scaling about the insertion point keeps each insert's base where it
                            ' was. A factor of 2 doubles the insert's size and the distance of its
                            ' geometry from that point.
                            oInsert.TransformBy(Matrix3d.Scaling(scaFac, oInsert.Position))
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        Next
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                        oTransAction.Commit()
                    End Using
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the scale of one source insert onto each selected insert, leaving their other
    ''' properties unchanged.
    ''' </summary>
    Public Sub ScaleCopy()
        ' Read source Block
        ' Select targets 
        ' Loop select 
        ' Modify Scale
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim lngId As Long = 0
        Dim strMsg As String = "DS> Select Source Insert: "
        If PmtGetObject(strMsg, lngId, New PointXYZ, "INSERT", "") Then
            Dim shtSet() As Int16 = New Int16(0) {}
            Dim strSet() As String = New String(0) {}
            shtSet(0) = CType(DxfCode.Start, Int16) ' Entity Type
            strSet(0) = "INSERT" ' INSERT
            ' An empty target set ends the routine before the source insert is read.
            Dim selSet As List(Of Long) = PmtGetSelection("DS> Select Inserts to Modify ...", New Int16() {0}, New String() {"INSERT"})
            If selSet.Count > 0 Then
                Dim oInsSrc As DsInsertX = Nothing
                ' The source is read once, before the loop, and its Scale is the value copied to
                ' every target.
                InsertGetX(lngId, oInsSrc, Nothing)
                For Each chkId As Long In selSet
                    ' Get properties
                    Dim oInsert As DsInsertX = Nothing
                    ' Each target is read into its own DsInsertX, gets only its Scale replaced,
                    ' and is written back through GenOther.InsertUpdateX with its other values
                    ' unchanged.
                    InsertGetX(chkId, oInsert, Nothing)
                    ' Copy SCALE only 
                    oInsert.Scale = oInsSrc.Scale
                    ' Update
                    ZalvaVio.GenOther.InsertUpdateX(chkId, oInsert, Nothing, False)
                Next
            End If
        End If
    End Sub

End Module
