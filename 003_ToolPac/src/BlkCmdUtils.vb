' Implements block-related editor commands for the active drawing: collecting entities into an
' anonymous block, exploding MInserts, inserting, breaking at inserts, relayering by attribute,
' changing base points, counting, converting dynamic to static, rotating, scaling, reinserting,
' redefining and replacing block references. Each public Sub is a self-contained command that
' first clears the command help, prompts the user, and only then touches the database. Most
' commands open their own transaction on the active database and commit once all changes are made.
' Some work with ObjectIds taken straight from Editor selections, others receive handles as Long
' values from AcdApp prompts and turn them back into ObjectIds with Database.GetObjectId. Block
' names picked through GenSelectMod.SelectItem come back as one string, split on the ¦ character
' when several can be chosen.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Module BlkCmdUtils

    ''' <summary>
    ''' Moves any selected entities into a new anonymous block whose base point is a picked point,
    ''' then places one reference to it so the drawing looks unchanged.
    ''' </summary>
    Public Sub MakeAnonymous()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim filter As SelectionFilter
        Dim fList As New List(Of TypedValue)
        ' DXF group 0 with "*" matches every entity type, so the filter accepts any object the
        ' user selects.
        fList.Add(New TypedValue(0, "*"))
        filter = New SelectionFilter(fList.ToArray)

        Dim pmtSelect As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(filter)
        '
        '[02]-------------------------------------------------
        '   Proceeds if something was found.
        '
        Dim pmtPoint As PromptPointOptions
        Dim rslPoint As PromptPointResult
        Dim sourceId As ObjectId
        Dim sourceE As Entity
        Dim cloneE As Entity
        ' Nothing happens unless both the selection and the insertion point prompt return OK; a
        ' cancel at either step leaves the drawing untouched.
        If (pmtSelect.Status = PromptStatus.OK) Then

            pmtPoint = New PromptPointOptions(vbCrLf & "DS> Insertion Point:")
            rslPoint = SupExtEditor.ActEdt.GetPoint(pmtPoint)

            If (rslPoint.Status = PromptStatus.OK) Then

                Dim sIds As New List(Of ObjectId)(pmtSelect.Value.GetObjectIds)

                Using sTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                    '[02.a]----------------------------------
                    '   Creates the Anonymous block.
                    '
                    Dim pBlkRec As BlockTableRecord = SupExtDatabase.BlockAddAnon(SupExtDatabase.ActDbs)
                    ' The block origin and the later insertion point are the same picked point, so
                    ' they cancel out and each cloned entity shows at its original world position.
                    ' For example, an entity at (15,10) with origin and insertion at (5,5) sits
                    ' 10,5 from the base and is drawn back at (15,10).
                    pBlkRec.Origin = rslPoint.Value
                    '
                    '[02.b]----------------------------------
                    '   Copy the selected entities into the
                    '   anonymous block and delete them from
                    '   the current space.
                    '
                    For Each sourceId In sIds
                        ' Each source is opened ForWrite because it is erased after being copied.
                        sourceE = sourceId.GetObject(OpenMode.ForWrite)
                        ' Entity.Clone makes an in-memory copy that belongs to no database yet;
                        ' appending it to the block record and registering it with the transaction
                        ' makes it a database-resident entity.
                        cloneE = sourceE.Clone
                        pBlkRec.AppendEntity(cloneE)
                        sTrans.AddNewlyCreatedDBObject(cloneE, True)
                        ' The original is erased only after its clone is appended, so the entity
                        ' count in the drawing stays balanced inside this one transaction.
                        sourceE.Erase()
                    Next
                    '
                    '[02.C]----------------------------------
                    '   Insert the anonymous block
                    '
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Inserting One Instance ... ", True)
                    ' The reference goes into SupExtEditor.ActSpc with scale 1, rotation 0 and no
                    ' attribute values; a scale or rotation other than these would move the block
                    ' contents away from where the originals were.
                    Dim pBlkIns As BlockReference = SupExtBlockRec.AddInsert(SupExtEditor.ActSpc, pBlkRec, rslPoint.Value, 1, 0, Nothing)
                    ' Commit makes the new block, the clones, the erasures and the insert
                    ' permanent together; leaving the Using without it discards all of them.
                    sTrans.Commit()

                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Explodes one MInsert into separate block references, one for each row and column cell, and
    ''' erases the MInsert.
    ''' </summary>
    Public Sub Minsert()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '[01]------------------------------------------
        '   Prompt for the insert to be Exploded
        '
        Dim pmtEntity As New PromptEntityOptions(vbCrLf & "DS> Select Minsert to Explode:")
        pmtEntity.SetRejectMessage(vbCrLf & "Select an INSERT object !")
        ' Only MInsertBlock objects are accepted; the True argument means exact-class match, so
        ' plain block references are rejected with the message set above.
        pmtEntity.AddAllowedClass(GetType(MInsertBlock), True)
        Dim rsltEntity As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(pmtEntity)
        '
        '[02]------------------------------------------
        '   Proceeds if somwthing was selected
        '
        Dim count As Integer = 0
        If (rsltEntity.Status = PromptStatus.OK) Then

            Using sTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                Dim pInsert As MInsertBlock = rsltEntity.ObjectId.GetObject(OpenMode.ForWrite)
                Dim pBlkRec As BlockTableRecord = pInsert.BlockTableRecord.GetObject(OpenMode.ForRead)

                ' Rows and Columns are clamped to at least 1 so an MInsert reporting 0 still
                ' produces one reference at its position.
                Dim Rows As Integer = CInt(Math.Max(pInsert.Rows, 1))
                Dim Cols As Integer = CInt(Math.Max(pInsert.Columns, 1))
                ' The MInsert rotation is converted with SupGenMath.Math2Azimuth so it can be used
                ' with PntPolar; the column direction is this angle and the row direction is this
                ' angle plus 270, so the grid turns with the MInsert.
                Dim Angle As Double = SupGenMath.Math2Azimuth(pInsert.Rotation)
                Dim row As Integer
                Dim column As Integer

                For row = 0 To Rows - 1

                    ' Each row start point is found by stepping RowSpacing * row from the base
                    ' point along the row direction. With RowSpacing 10, row 2 starts 20 units
                    ' from the position.
                    Dim pRow As Point3d = SupGenMath.PntPolar(pInsert.Position, Angle + 270, pInsert.RowSpacing * row, Double.MinValue)

                    For column = 0 To Cols - 1

                        ' Within a row, each cell is ColumnSpacing * column further along the
                        ' column direction. With 2 rows, 3 columns, RowSpacing 10 and
                        ' ColumnSpacing 5, the last cell is 10 along the row direction and 10
                        ' along the column direction, and count ends at 6.
                        Dim pColumn As Point3d = SupGenMath.PntPolar(pRow, Angle, pInsert.ColumnSpacing * column, Double.MinValue)

                        ' Every new reference gets one averaged scale from SupExtScale3d.Average2d
                        ' and the MInsert rotation; no attribute values are passed.
                        Dim pBlkIns As BlockReference = SupExtBlockRec.AddInsert(SupExtEditor.ActSpc, pBlkRec, pColumn, SupExtScale3d.Average2d(pInsert.ScaleFactors), pInsert.Rotation, Nothing)
                        ' SetPropertiesFrom copies common entity properties such as layer and
                        ' color from the MInsert onto each new reference.
                        pBlkIns.SetPropertiesFrom(pInsert)

                        count = count + 1
                    Next

                Next

                ' The MInsert is erased only after the loop, because every cell reads its
                ' position, spacing, scale and rotation.
                pInsert.Erase()

                sTrans.Commit()
            End Using

            ' The total is reported after the transaction has committed, so it matches what was
            ' actually added.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & count & ") Inserts Created", True)

        End If

    End Sub

    ''' <summary>
    ''' Inserts several blocks chosen from the drawing's block list, asking for one insertion point
    ''' per chosen name.
    ''' </summary>
    Public Sub InsertMulti()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '[01]---------------------------------------
        '   Gets the block libray
        '
        Dim bDic As Dictionary(Of String, String)

        ' The block list is read in a short transaction of its own; the resulting dictionary holds
        ' plain strings, so it stays usable after the transaction ends.
        Using sTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            bDic = SupExtDatabase.BlockDictionary(SupExtDatabase.ActDbs, False, False)
            sTrans.Commit()

        End Using
        '

        Dim bSel As String = Nothing
        Dim bList As List(Of String)
        Dim sItem As String
        Dim pPoint As PromptPointOptions
        Dim pResult As PromptPointResult
        Dim pBlkIns As BlockReference
        Dim pBlkRec As BlockTableRecord
        '
        '[02]---------------------------------------
        '   User pick a block !
        '
        If (bDic.Count > 0) Then

            ' True lets the user choose more than one name; the names come back joined by ¦.
            bSel = GenSelectMod.SelectItem("Select Blocks", bDic, True)

            If (SupExtStrings.IsValid(bSel)) Then

                bList = New List(Of String)(CStr(bSel).Split("¦"c))

                For Each sItem In bList
                    pPoint = New PromptPointOptions(vbCrLf & "DS> [" & sItem & "] Insertion:")
                    pResult = SupExtEditor.ActEdt.GetPoint(pPoint)

                    ' A cancel or any non-OK point result stops the loop, so the remaining names
                    ' are skipped but blocks already placed stay.
                    If (Not (pResult.Status = PromptStatus.OK)) Then Exit For

                    ' Each insert has its own transaction, so every placed block is committed at
                    ' once and a later cancel does not undo it.
                    Using sTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                        pBlkRec = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, sItem, OpenMode.ForWrite)
                        ' Blocks are placed with scale 1, rotation 0 and no attribute values in
                        ' SupExtEditor.ActSpc.
                        pBlkIns = SupExtBlockRec.AddInsert(SupExtEditor.ActSpc, pBlkRec, pResult.Value, 1, 0, Nothing)

                        sTrans.Commit()
                    End Using
                Next
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Blocks Defined !!!", True)
        End If

    End Sub

    ''' <summary>
    ''' Inserts one chosen block repeatedly at picked points until the user stops.
    ''' </summary>
    Public Sub InsertSingle()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '[01]---------------------------------------
        '   Gets the block libray
        '
        Dim bDic As Dictionary(Of String, String)

        Using sTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            bDic = SupExtDatabase.BlockDictionary(SupExtDatabase.ActDbs, False, False)
            sTrans.Commit()

        End Using
        '
        '[01]---------------------------------------
        '   User pick a block !
        '
        If (bDic.Count > 0) Then

            Dim pPoint As PromptPointOptions
            Dim pResult As PromptPointResult
            Dim pBlkIns As BlockReference
            Dim pBlkRec As BlockTableRecord
            Dim bSel As String = Nothing
            Dim bExit As Boolean = False

            ' False limits the picker to a single block name.
            bSel = GenSelectMod.SelectItem("Select Block", bDic, False)

            If (SupExtStrings.IsValid(bSel)) Then

                Do Until bExit = True

                    pPoint = New PromptPointOptions(vbCrLf & "DS> Insertion Point:")
                    ' AllowNone lets the user press Enter at the point prompt, which returns a
                    ' non-OK status and ends the loop the same way Escape does.
                    pPoint.AllowNone = True
                    pResult = SupExtEditor.ActEdt.GetPoint(pPoint)

                    If (pResult.Status = PromptStatus.OK) Then
                        Using sTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                            ' The block record is looked up by name for every insert because each
                            ' pass uses a fresh transaction.
                            pBlkRec = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, bSel, OpenMode.ForWrite)
                            pBlkIns = SupExtBlockRec.AddInsert(SupExtEditor.ActSpc, pBlkRec, pResult.Value, 1, 0, Nothing)

                            sTrans.Commit()
                        End Using
                    Else
                        ' Any status other than OK ends the loop, so Enter, Escape and an empty
                        ' pick all finish the command.
                        bExit = True
                    End If
                Loop

            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Blocks Defined !!!", True)
        End If

    End Sub

    ''' <summary>
    ''' For each selected block reference, finds a linear object crossing its insertion point and
    ''' breaks that object at the point.
    ''' </summary>
    Public Sub BreatAtPoint()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim filter As SelectionFilter
        Dim fList As New List(Of TypedValue)
        Dim pmtSelect As PromptSelectionResult
        Dim sList As List(Of ObjectId)
        Dim sId As ObjectId
        Dim pInsert As BlockReference
        Dim ptMax, ptMin As Point3d
        Dim bFilter As SelectionFilter
        Dim bList As List(Of TypedValue)
        Dim bSelect As PromptSelectionResult
        Dim pList As List(Of Point3d)
        Dim pEntity As Entity
        Dim rList As List(Of ObjectId)
        Dim eId As ObjectId

        ' The selection is limited to INSERT objects, which supply the break points.
        fList.Add(New TypedValue(0, "INSERT"))
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Breaking Inserts ...", True)
        filter = New SelectionFilter(fList.ToArray)
        pmtSelect = SupExtEditor.ActEdt.GetSelection(filter)

        If (pmtSelect.Status = PromptStatus.OK) Then

            sList = New List(Of ObjectId)(pmtSelect.Value.GetObjectIds)

            For Each sId In sList
                ' Each insert is processed in its own transaction, so an object broken for one
                ' insert is committed before the next search.
                Using sTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                    pInsert = sId.GetObject(OpenMode.ForWrite)
                    ' A square window 0.2 units wide is built around the insertion point in X and
                    ' Y, with Z set to 0.
                    ptMin = New Point3d(pInsert.Position.X - 0.1, pInsert.Position.Y - 0.1, 0)
                    ptMax = New Point3d(pInsert.Position.X + 0.1, pInsert.Position.Y + 0.1, 0)

                    bList = New List(Of TypedValue)
                    ' ObjPointsLinear supplies the type filter value for group 0, limiting the
                    ' crossing search to the object types it names.
                    bList.Add(New TypedValue(0, ObjPointsLinear()))
                    bFilter = New SelectionFilter(bList.ToArray)
                    ' SelectCrossingWindow uses the editor's screen view, so objects outside the
                    ' visible area are not found.
                    bSelect = SupExtEditor.ActEdt.SelectCrossingWindow(ptMin, ptMax, bFilter)

                    If (bSelect.Status = PromptStatus.OK) Then
                        pList = New List(Of Point3d)({pInsert.Position})
                        ' Only the first object found in the window is broken; any other object
                        ' crossing the same point is left alone.
                        eId = bSelect.Value.GetObjectIds()(0)
                        pEntity = eId.GetObject(OpenMode.ForWrite)
                        ' SupExtEntity.Break is given the single insertion point and returns the
                        ' ids of the resulting pieces.
                        rList = SupExtEntity.Break(pEntity, pList, False)
                        ' The source object is erased only when Break returned pieces, so an
                        ' object that could not be broken is kept.
                        If (rList.Count > 0) Then
                            pEntity.Erase()
                        End If
                    End If

                    sTrans.Commit()
                End Using
            Next
        End If

    End Sub

    ''' <summary>
    ''' Moves each selected block reference onto a layer named by the value of an attribute tag that
    ''' the user picks from the tags found on the selection.
    ''' </summary>
    Public Sub LayerByAttr()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' PmtGetSelection returns handles as Long values, which are turned back into ObjectIds
        ' below with Database.GetObjectId.
        Dim pSet As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Inserts to Process...", {0}, {"INSERT"})

        If (pSet.Count > 0) Then

            '[01]-------------------------------------------
            '   Getthe AttributeTags into a list
            '
            Dim aList As New List(Of String)
            Dim hDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
            Using sTrans As Transaction = hDbs.TransactionManager.StartTransaction

                Dim rItem As String
                Dim itemInsert As BlockReference
                Dim objId As ObjectId
                Dim oRefId As ObjectId
                Dim aRef As AttributeReference

                For Each item As Long In pSet
                    objId = hDbs.GetObjectId(False, New Handle(item), 0)
                    itemInsert = objId.GetObject(OpenMode.ForRead, False)
                    For Each oRefId In itemInsert.AttributeCollection
                        aRef = oRefId.GetObject(OpenMode.ForRead)

                        ' Tags are stored upper-cased and only once, so "Room" and "ROOM" become
                        ' one choice.
                        If Not (aList.Contains(aRef.Tag.ToUpper)) Then
                            aList.Add(aRef.Tag.ToUpper)
                        End If

                    Next
                Next

                ' The list is sorted so the picker shows the tags alphabetically.
                aList.Sort()
                ' Each tag becomes a dictionary key with an empty value for the picker.
                rItem = GenSelectMod.SelectItem("Select Tag", SupExtStrings.ToDictionary(aList, ""), False)

                If (SupExtStrings.IsValid(rItem)) Then
                    '
                    '[02]-------------------------------------------
                    '   Proceeds to change the Layer of each Insert
                    '   here selected to the layer reference on the
                    '   Attribute Tag
                    '
                    Dim lName As String
                    For Each item As Long In pSet
                        ' lName is reset for each insert so a value from the previous insert is
                        ' never reused.
                        lName = ""

                        objId = hDbs.GetObjectId(False, New Handle(item), 0)
                        itemInsert = objId.GetObject(OpenMode.ForRead, False)
                        For Each oRefId In itemInsert.AttributeCollection
                            aRef = oRefId.GetObject(OpenMode.ForRead)

                            ' rItem is already upper-case because it came from the upper-cased
                            ' list, so comparing it with the upper-cased tag matches regardless of
                            ' case. The first matching attribute wins.
                            If (aRef.Tag.ToUpper = rItem) Then
                                lName = aRef.TextString
                                Exit For
                            End If

                        Next

                        ' An insert without the tag, or whose attribute text is empty, keeps its
                        ' current layer.
                        If (SupExtStrings.IsValid(lName)) Then
                            Dim lID As ObjectId = ObjectId.Null
                            Dim pLayer As LayerTable
                            pLayer = hDbs.LayerTableId.GetObject(OpenMode.ForWrite)
                            ' A missing layer is created with default settings and registered with
                            ' the transaction before the insert refers to it.
                            If (Not pLayer.Has(lName)) Then
                                Using pLayerRec As New LayerTableRecord
                                    pLayerRec.Name = lName
                                    pLayer.Add(pLayerRec)
                                    sTrans.AddNewlyCreatedDBObject(pLayerRec, True)
                                    lID = pLayerRec.ObjectId
                                End Using
                            End If

                            ' The insert was opened ForRead, so it is upgraded to write before its
                            ' layer is changed.
                            itemInsert.UpgradeOpen()
                            ' The layer id is read back from the table by name, which covers both
                            ' an existing layer and the one just added.
                            itemInsert.LayerId = pLayer.Item(lName)
                        End If

                    Next
                End If

                sTrans.Commit()
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Moves the base point of a block definition to a picked point by shifting every entity in the
    ''' definition, and can shift all references in the layouts the opposite way so they keep their
    ''' look.
    ''' </summary>
    Public Sub ChangeBase()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '[01]---------------------------------------------
        '   Gets the insert to changed its base point
        '
        Dim pmtEntity As New PromptEntityOptions(vbCrLf & "DS> Select Block Reference:")
        pmtEntity.SetRejectMessage(vbCrLf & "Select an INSERT object !")
        pmtEntity.AddAllowedClass(GetType(BlockReference), True)
        Dim rsltPick As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(pmtEntity)
        '
        '[02]---------------------------------------------
        '   Get the base point
        '
        If (rsltPick.Status = PromptStatus.OK) Then

            Dim hDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
            Using tr As Transaction = hDbs.TransactionManager.StartTransaction()

                ' Gets the selected Block Reference
                Dim hBInsert As BlockReference = tr.GetObject(rsltPick.ObjectId, OpenMode.ForWrite)

                ' Here we ask the user for a new base point.
                ' Notice how we use the current Block Reference
                ' to offer a better base point selection
                Dim ptOptBase As New PromptPointOptions(vbCrLf & "DS> Pick New Base Point:")
                ' Using the insert position as base point draws a rubber-band line from it while
                ' the user picks.
                ptOptBase.BasePoint = hBInsert.Position
                ptOptBase.UseBasePoint = True
                Dim ptResBase As PromptPointResult = SupExtEditor.ActEdt.GetPoint(ptOptBase)

                ' We also offer to keep the Block Reference in the same place?
                If ptResBase.Status = PromptStatus.OK Then

                    Dim sKeys As String = "Yes No"
                    Dim mOptions As New PromptKeywordOptions(vbCrLf & "DS> Maintain Positions: [" & Replace(sKeys, " ", "/") & "] : ", sKeys)
                    mOptions.AllowNone = True
                    mOptions.Keywords.Default = "Yes"
                    Dim mResult As PromptResult = SupExtEditor.ActEdt.GetKeywords(mOptions)

                    If mResult.Status = PromptStatus.OK Then

                        ' dBase is the vector from the current insertion point to the new base
                        ' point; dMove is the same vector reversed. Picking (12,5,0) for an insert
                        ' at (10,5,0) gives dBase (2,0,0) and dMove (-2,0,0).
                        Dim dBasex As Double = (ptResBase.Value.X - hBInsert.Position.X)
                        Dim dBasey As Double = (ptResBase.Value.Y - hBInsert.Position.Y)
                        Dim dBasez As Double = (ptResBase.Value.Z - hBInsert.Position.Z)

                        Dim dMovex As Double = (hBInsert.Position.X - ptResBase.Value.X)
                        Dim dMovey As Double = (hBInsert.Position.Y - ptResBase.Value.Y)
                        Dim dMovez As Double = (hBInsert.Position.Z - ptResBase.Value.Z)

                        ' Open the block reference
                        Dim hBlockDef As BlockTableRecord = tr.GetObject(hBInsert.BlockTableRecord, OpenMode.ForWrite, False)

                        ' And retrieves its objects
                        For Each objId As ObjectId In hBlockDef
                            ' The fourth argument forces entities on locked layers to open for
                            ' write as well.
                            Dim hObjectOfBlock As Entity = tr.GetObject(objId, OpenMode.ForWrite, False, True)

                            ' The move is actually a simple displacement...
                            Dim mtBlockMove As Matrix3d = Matrix3d.Displacement(New Vector3d(dMovex, dMovey, dMovez))
                            ' Every entity of the definition moves by dMove, so the picked point
                            ' becomes the definition's origin; this changes all references to the
                            ' block, not just the selected one.
                            hObjectOfBlock.TransformBy(hObjectOfBlock.Ecs.PostMultiplyBy(mtBlockMove))
                        Next

                        ' Only with "Yes" are the references moved; with any other answer the
                        ' definition still changes and references keep their positions, so the
                        ' geometry appears to move by dMove.
                        If (mResult.StringResult = "Yes") Then

                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Updating Inserts Across Layouts ... ", False)

                            Dim bt As BlockTable = tr.GetObject(hDbs.BlockTableId, OpenMode.ForRead)
                            ' All block table records are scanned, but only layout records (model
                            ' space and paper spaces) are searched, so references nested inside
                            ' other blocks are not moved.
                            For Each oId As ObjectId In bt
                                '
                                '[02.a]---------------------------------------------
                                '   Gets the Block Table Record for the given Layout
                                '
                                Dim pLayout As BlockTableRecord = tr.GetObject(oId, OpenMode.ForWrite)
                                If (pLayout.IsLayout) Then

                                    For Each pentity As ObjectId In pLayout
                                        Dim exist As Entity = CType(tr.GetObject(pentity, OpenMode.ForWrite, False, True), Entity)

                                        If (TypeOf exist Is BlockReference) Then
                                            Dim iBlockRef As BlockReference = exist
                                            ' Matching is by the reference's BlockTableRecord id,
                                            ' which includes the selected insert itself.
                                            If (iBlockRef.BlockTableRecord = hBInsert.BlockTableRecord) Then
                                                ' The move is actually a simple displacement...
                                                Dim mtBlockMove As Matrix3d = Matrix3d.Displacement(New Vector3d(dBasex, dBasey, dBasez))
                                                ' Each matching reference moves by dBase. For an
                                                ' insert with scale 1 and no rotation, this exactly
                                                ' offsets the definition shift; in the example above
                                                ' the reference goes to (12,5,0) and its contents
                                                ' stay where they were.
                                                iBlockRef.TransformBy(iBlockRef.Ecs.PostMultiplyBy(mtBlockMove))
                                            End If
                                        End If
                                    Next

                                End If
                            Next

                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Updating Inserts Across Layouts ... Done.", True)

                        End If

                        ' The block name is read before Commit because hBlockDef is only usable
                        ' while the transaction is open.
                        Dim sBlockName As String = hBlockDef.Name
                        tr.Commit()
                        ' A regen redraws every reference so the new definition geometry shows.
                        SupExtEditor.ActEdt.Regen()

                        '
                        '[99]--------------------------------------
                        '	Execute ATTSYNC command as automated !
                        '
                        Core.Application.SetSystemVariable("CMDECHO", 0)
                        Using oCmd As ResultBuffer = New ResultBuffer()

                            ' The buffer holds the command and its answers in order: ATTSYNC, the
                            ' N option, then the block name, so attributes of all references of
                            ' this block are synced after the base change.
                            oCmd.Add(New TypedValue(LispDataType.Text, "_ATTSYNC"))
                            oCmd.Add(New TypedValue(LispDataType.Text, "_N"))
                            oCmd.Add(New TypedValue(LispDataType.Text, sBlockName))

                            SupExtEditor.RunCommand(oCmd)

                        End Using
                        Core.Application.SetSystemVariable("CMDECHO", 1)
                    End If
                End If
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Lists the properties of an object picked inside a block or xref, but only when it sits one
    ''' level deep.
    ''' </summary>
    Public Sub NesteList()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim updated As Boolean = False
        Dim pNested As New PromptNestedEntityOptions(vbCrLf & "DS> Pick Object in Block/Xref:")
        Dim nestedResult As PromptNestedEntityResult = SupExtEditor.ActEdt.GetNestedEntity(pNested)

        ' Make sure something was picked
        If nestedResult.Status = PromptStatus.OK Then

            Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                ' Gets the containers of the picked object
                Dim colContainers As New ObjectIdCollection(
            nestedResult.GetContainers()
            )

                ' A container count of 1 means the picked object is directly inside one outer
                ' reference; deeper nested picks are ignored without a message.
                If colContainers.Count = 1 Then

                    ' Open the entity in the outermost block...
                    Dim pEntity As Entity = nestedResult.ObjectId.GetObject(OpenMode.ForRead)

                    ' ...and list it
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, vbCrLf, True)
                    ' Entity.List writes the object's properties to the command line.
                    pEntity.List()

                End If

                ' Commit the transaction

                acTrans.Commit()

            End Using


        End If

    End Sub

    ''' <summary>
    ''' Passes every selected block reference handle to InsertMakeStaticX one at a time.
    ''' </summary>
    Public Sub DynToStatic()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim pSet As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Inserts...", {0}, {"INSERT"})

        If (pSet.Count > 0) Then

            Dim pList As New List(Of PointXYZ)
            For Each pId As Long In pSet
                InsertMakeStaticX(pId)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Counts the block references in the drawing that have the same block name as one picked
    ''' reference.
    ''' </summary>
    Public Sub CountInserts()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim objId As Long = 0
        Dim OK As Boolean = AcdApp.PmtGetObject("DS> Select Block to Count: ", objId, Nothing, "INSERT", "")

        If (Not OK) Then Exit Sub

        ' ObjPropertiesX returns the picked object's properties as strings, including the keys
        ' "Name" and "IsDynamic" used here.
        Dim rProperties As Dictionary(Of String, String) = ObjPropertiesX(objId)
        Dim dTotal As UInt32 = 0
        Dim bName As String = rProperties("Name")
        ' The "IsDynamic" string is converted to Boolean by the assignment.
        Dim bDynam As Boolean = rProperties.Item("IsDynamic")
        '
        '   Fast track for non dynamic Blocks
        '
        If (Not bDynam) Then
            ' For a non-dynamic block, a selection filtered on type INSERT and group 2 equal to
            ' the name gives the count directly.
            dTotal = AcdApp.GetSelectSetX({0, 2}, {"INSERT", bName}, "", Nothing).Count
        Else
            ' A reference to a dynamic block can use an anonymous definition whose group 2 name
            ' differs, so every INSERT is read and its reported name compared without regard to
            ' case.
            Dim pList As List(Of Long) = AcdApp.GetSelectSetX({0}, {"INSERT"}, "", Nothing)
            For Each objId In pList
                rProperties = ObjPropertiesX(objId)
                If (rProperties("Name").ToUpper = bName.ToUpper) Then dTotal += 1
            Next
        End If

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & dTotal.ToString & "] Occurences of block [" & bName & "] found", True)

    End Sub

    ''' <summary>
    ''' Turns one dynamic block reference into a reference to a new named block that holds the
    ''' geometry of its current state, and erases the original.
    ''' </summary>
    Public Sub DynVisToStd()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim objId As Long = 0
        Dim OK As Boolean = AcdApp.PmtGetObject("DS> Select Insert: ", objId, Nothing, "INSERT", "")

        If (OK) Then

            Dim hDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
            Using sTrans As Transaction = hDbs.TransactionManager.StartTransaction

                Dim objIdI As ObjectId = hDbs.GetObjectId(False, New Handle(objId), 0)
                Dim hInsert As BlockReference = objIdI.GetObject(OpenMode.ForWrite)

                If (hInsert.IsDynamicBlock) Then

                    Dim btrDyn As BlockTableRecord = sTrans.GetObject(hInsert.DynamicBlockTableRecord, OpenMode.ForRead, False)
                    Dim btrSta As BlockTableRecord = sTrans.GetObject(hInsert.BlockTableRecord, OpenMode.ForRead, False)
                    ' The suggested name defaults to the dynamic block name plus a date-time key,
                    ' so it differs each time.
                    Dim pAttName As String = btrDyn.Name & SupExtDateTime.DateTimeKey(Nothing)

                    Dim item As DynamicBlockReferenceProperty
                    For Each item In hInsert.DynamicBlockReferencePropertyCollection
                        ' When a Visibility parameter exists, the suggestion becomes the block
                        ' name plus the current visibility value. A block "Door" in state "Single"
                        ' suggests "DoorSingle".
                        If (item.PropertyName.ToUpper = "VISIBILITY") Then
                            pAttName = btrDyn.Name & (item.Value).ToString
                        End If
                    Next

                    ' The user may edit the suggestion; an empty or invalid answer ends the
                    ' command without changes.
                    Dim bName As String = InputWindow("Enter the new unique block name to use.", "Block Name", pAttName)
                    If (SupExtStrings.IsValid(bName)) Then

                        ' The conversion happens only after the name check. If the name is
                        ' already taken, the insert is left as it was and only the message is
                        ' shown.

                        Dim bTable As BlockTable = hDbs.BlockTableId.GetObject(OpenMode.ForWrite)

                        If Not (bTable.Has(bName)) Then
                            ' The insert is converted only once the name is known to be free.
                            hInsert.ConvertToStaticBlock()

                            Using addBlk As New BlockTableRecord

                                addBlk.Name = bName
                                ' The new record must be added to the table and the transaction
                                ' first so it has an ObjectId that DeepCloneObjects can use as the
                                ' owner.
                                bTable.Add(addBlk)
                                sTrans.AddNewlyCreatedDBObject(addBlk, True)

                                Using idColl As New ObjectIdCollection
                                    Using idMap As New IdMapping

                                        ' The ids of all entities in the insert's current
                                        ' definition are gathered so they can be cloned together
                                        ' in one call.
                                        For Each oId As ObjectId In btrSta
                                            idColl.Add(oId)
                                        Next

                                        ' DeepCloneObjects copies the entities into the new
                                        ' block, so the static definition keeps its own.
                                        hDbs.DeepCloneObjects(idColl, addBlk.ObjectId, idMap, False)

                                    End Using
                                End Using
                            End Using

                            Using pBlockRec As BlockTableRecord = sTrans.GetObject(hDbs.CurrentSpaceId, OpenMode.ForWrite)
                                ' The new reference is placed at the original position with the
                                ' same scale factors, layer, color and rotation, in the current
                                ' space.
                                Using pBlockIns As New BlockReference(hInsert.Position, bTable.Item(bName))

                                    pBlockIns.ScaleFactors = hInsert.ScaleFactors
                                    pBlockIns.Layer = hInsert.Layer
                                    pBlockIns.Color = hInsert.Color

                                    pBlockIns.Rotation = hInsert.Rotation

                                    pBlockRec.AppendEntity(pBlockIns)
                                    sTrans.AddNewlyCreatedDBObject(pBlockIns, True)

                                End Using
                            End Using

                            ' The original insert is erased only after its replacement has been
                            ' added, since the new reference reads its position and properties.
                            hInsert.Erase()
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Designated Name Already Exists!", True)
                        End If
                    End If
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Insert Was Not Dynamic!", True)
                End If
                ' The transaction is committed on every path, including when the name exists or
                ' the insert is not dynamic, where nothing was changed.
                sTrans.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Rotates each selected block reference about its own insertion point by an angle the user
    ''' enters.
    ''' </summary>
    Public Sub Rotate()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim set01 As List(Of Long) = AcdApp.PmtGetSelection("Select Inserts to Rotate ...", {0}, {"INSERT"})

        If (set01.Count > 0) Then

            Dim dRot As Double = 0

            If (AcdApp.PmtGetReal("DS> Rotation Angle", dRot, dRot)) Then

                ' An angle of 0 changes nothing, so the transaction is skipped.
                If Not (dRot = 0) Then

                    Dim hDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
                    Using sTrans As Transaction = hDbs.TransactionManager.StartTransaction

                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", set01.Count)

                        For Each objId As Long In set01

                            Dim objIdItem As ObjectId = hDbs.GetObjectId(False, New Handle(objId), 0)
                            Dim pInsert As BlockReference = objIdItem.GetObject(OpenMode.ForWrite, False, True)

                            ' The angle entered is in degrees and is converted to radians; the
                            ' rotation axis is world Z through each insert's own position, so 90
                            ' turns each insert a quarter turn in place without moving it.
                            pInsert.TransformBy(
                            Matrix3d.Rotation(
                                SupGenMath.Deg2Rad(dRot),
                                New Vector3d(0, 0, 1),
                                pInsert.Position))

                            ' The progress meter is bumped once per insert, matching the count
                            ' given to ProgressInit.
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        Next
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                        sTrans.Commit()

                    End Using

                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Scales each selected block reference about its own insertion point by one factor.
    ''' </summary>
    Public Sub Scale()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim set01 As List(Of Long) = AcdApp.PmtGetSelection("Select Inserts to Scale ...", {0}, {"INSERT"})

        If (set01.Count > 0) Then

            Dim dFactor As Double = 1

            If (AcdApp.PmtGetReal("DS> Scale Factor", dFactor, dFactor)) Then

                ' A factor of 1 changes nothing, so the transaction is skipped.
                If Not (dFactor = 1) Then

                    Dim hDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
                    Using sTrans As Transaction = hDbs.TransactionManager.StartTransaction

                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", set01.Count)

                        For Each objId As Long In set01

                            Dim objIdItem As ObjectId = hDbs.GetObjectId(False, New Handle(objId), 0)
                            Dim pInsert As BlockReference = objIdItem.GetObject(OpenMode.ForWrite, False, True)

                            ' Scaling is uniform about the insert position, so the insertion point
                            ' stays fixed; a factor of 2 doubles each scale factor and the
                            ' reference's size.
                            pInsert.TransformBy(
                                Matrix3d.Scaling(
                                    dFactor,
                                    pInsert.Position
                                ))

                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        Next
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                        sTrans.Commit()

                    End Using

                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Copies the scale of one source block reference onto every selected reference.
    ''' </summary>
    Public Sub ScaleCopy()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim srcId As Long = 0
        Dim OK As Boolean = AcdApp.PmtGetObject("DS> Select Source Insert: ", srcId, Nothing, "INSERT", "")

        If (OK) Then

            Dim set01 As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Inserts to Modify ...", {0}, {"INSERT"})

            If (set01.Count > 0) Then

                Dim srcRec As New DsInsertX
                ' The source is read once into a DsInsertX record; only its Scale is used.
                InsertGetX(srcId, srcRec, Nothing)

                For Each pId As Long In set01

                    Dim pTrg As New DsInsertX
                    InsertGetX(pId, pTrg, Nothing)

                    ' Only Scale is replaced; every other value read from the target is written
                    ' back as it was.
                    pTrg.Scale = srcRec.Scale

                    InsertUpdateX(pId, pTrg, Nothing, False)

                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Deletes each selected block reference and inserts it again from its saved data, carrying its
    ''' extended data across.
    ''' </summary>
    Public Sub ReInsert()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim pSet As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Inserts to Reinsert...", {0}, {"INSERT"})

        If (pSet.Count > 0) Then

            Dim rIns As New DsInsertX
            Dim rCol As New Dictionary(Of String, String)
            ' CTAB holds the current layout name, so every new insert goes into that layout.
            Dim cTab As String = Core.Application.GetSystemVariable("CTAB")

            For Each objId As Long In pSet
                ' Inserts that InsertGetX cannot read are skipped and left in place.
                If (InsertGetX(objId, rIns, rCol)) Then
                    ' Extended data is backed up before the delete, because it is gone once the
                    ' object is removed.
                    ObjXdataBackupX(objId)
                    ObjDeleteX(objId)
                    ' objId is replaced with the handle of the new insert so the restore goes onto
                    ' the new object.
                    objId = InsertAddX(cTab, rIns, rCol)
                    ObjXdataRestoreX(objId)
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Reloads chosen block definitions from drawing files of the same name found on the search
    ''' path.
    ''' </summary>
    Public Sub Redfine()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Using sTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim bDic As Dictionary(Of String, String) = SupExtDatabase.BlockDictionary(SupExtDatabase.ActDbs, False, False)

            If (bDic.Count > 0) Then

                Dim bSel As String
                Dim cRedef As Integer = 0
                bSel = GenSelectMod.SelectItem("Select Blocks", bDic, True)

                If (SupExtStrings.IsValid(bSel)) Then

                    ' Several names can be chosen; they come back joined by ¦.
                    Dim bList As List(Of String) = New List(Of String)(CStr(bSel).Split("¦"c))

                    For Each item As String In bList

                        ' Each block is looked up as "<name>.dwg"; names with no file found are
                        ' skipped without a message.
                        Dim bPath As String = SupExtEditor.FindInPath(SupExtEditor.ActEdt, item & ".dwg", True)
                        If (SupExtStrings.IsValid(bPath)) Then
                            If (SupExtDatabase.BlockLoad(SupExtDatabase.ActDbs, bPath, item)) Then
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Block [" & bPath & "] Redefined.", True)
                                cRedef = cRedef + 1
                            End If
                        End If
                    Next

                    ' Only when at least one block was reloaded is the total shown and the drawing
                    ' regenerated.
                    If (cRedef > 0) Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & cRedef & ") Blocks Redefined", True)
                        SupExtEditor.ActEdt.Regen()
                    End If

                End If

            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Blocks Defined !!!", True)
            End If

            sTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Replaces each selected block reference with a reference to a chosen block, keeping position,
    ''' scale, rotation, attribute values and common properties.
    ''' </summary>
    Public Sub Replacement()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '[01]-----------------------------------------------------------
        '   Gets all Blocks from Library to proceeds
        '
        Dim bDic As Dictionary(Of String, String)
        Using Snapshot As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            bDic = SupExtDatabase.BlockDictionary(SupExtDatabase.ActDbs, False, False)
            Snapshot.Commit()
        End Using
        '
        '[02]-----------------------------------------------------------
        '   Select a Block from the dictionary
        '
        If (bDic.Count > 0) Then
            ' False limits the choice to one replacement block.
            Dim bSel As String = GenSelectMod.SelectItem("Replacement Block", bDic, False)

            If (SupExtStrings.IsValid(bSel)) Then

                '[02.a]-------------------------------------------------------
                '   Makes up the filter for select source inserts
                '
                Dim filter As SelectionFilter
                Dim fList As New List(Of TypedValue)

                fList.Add(New TypedValue(0, "INSERT"))
                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Inserts to Replace ...")
                filter = New SelectionFilter(fList.ToArray)

                Dim pmtSelect As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(filter)
                '
                '[02.b]-------------------------------------------------------
                '   Proceeds if something was found.
                '
                If (pmtSelect.Status = PromptStatus.OK) Then

                    Dim sList As List(Of ObjectId) = New List(Of ObjectId)(pmtSelect.Value.GetObjectIds)

                    Using sTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                        Dim injId As ObjectId
                        Dim sResBlkRec As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, bSel, OpenMode.ForWrite)

                        For Each injId In sList
                            Dim sourInsert As BlockReference = injId.GetObject(OpenMode.ForWrite)
                            ' The source's attribute values are read before the source is changed,
                            ' so the new insert can be filled with them.
                            Dim sourDic As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(sourInsert)
                            ' The new insert gets the source position, one averaged scale value
                            ' and the source rotation.
                            Dim resInsert As BlockReference = SupExtBlockRec.AddInsert(SupExtEditor.ActSpc, sResBlkRec, sourInsert.Position, SupExtScale3d.Average2d(sourInsert.ScaleFactors), sourInsert.Rotation, sourDic)
                            resInsert.SetPropertiesFrom(sourInsert)
                            ' SwapIdWith exchanges the object identities of the two inserts, with
                            ' extended data and extension dictionaries swapped too, so anything
                            ' referring to the old id now reaches the new insert.
                            sourInsert.SwapIdWith(resInsert.ObjectId, True, True)
                            ' After the swap, sourInsert holds the new id, so erasing it removes
                            ' the old geometry while the old id stays alive on the replacement.
                            sourInsert.Erase()
                        Next
                        sTrans.Commit()
                    End Using
                End If
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Blocks Defined !!!", True)
        End If

    End Sub

End Module
