Imports Teigha
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.EditorInput
Imports Application = IntelliCAD.ApplicationServices.Core.Application

Public Module BlkCmdUtils


   ''' <summary>
   ''' Breaks linear objects at the insertion points of the selected inserts
   '''
   ''' Version 19.0.3.0 - 07/30/2019
   '''
   ''' </summary>
   ''' 
   Public Sub BreatAtPoint()

       ' Sets command help
       SetCommandHelp(ActEdt, "")

       ' Initializes your selection criteria
       Dim lstTypedValues As New List(Of TypedValue)
       lstTypedValues.Add(New TypedValue(DxfCode.Start, "INSERT"))

       ' Prompts you to "Select objects".  It filters that selection according to
       ' your specified filtering criteria in lstTypedValues.
       EchoString(ActEdt, "DS> Select Breaking Inserts ...", True)
       Dim typValues As SelectionFilter = New SelectionFilter(lstTypedValues.ToArray)
       Dim prSelResults As PromptSelectionResult = ActEdt.GetSelection(typValues)

       ' Checks results...continues if it's good.
       If prSelResults.Status <> PromptStatus.OK Then
           Exit Sub
       End If

       ' Add the object ID's from the selection set to the object ID list.
       Dim lngObjIds As List(Of ObjectId) = New List(Of ObjectId)(prSelResults.Value.GetObjectIds)

       ' Loops through each enitity, processing each one
       For Each idEntity As ObjectId In lngObjIds

           ' Begin a transaction and ask for a read [notice you are passing the result of the SelectionSet] 
           Using tx As Transaction = ActDbs.TransactionManager.StartTransaction

               ' ******************************************************
               ' Step 1 -- Select region area for intersecting entities
               ' ******************************************************

               ' Open the insert and get its insert point
               Dim acBlkRef As BlockReference = DirectCast(idEntity.GetObject(OpenMode.ForWrite), BlockReference)
               Dim ptCenter As Geometry.Point3d = acBlkRef.Position

               ' Define a point +/- 0.1 from the insertion point of the insert
               Dim ptLowerLeft As Geometry.Point3d = New Geometry.Point3d(ptCenter.X - 0.1, ptCenter.Y - 0.1, 0)
               ' The window is a 0.2 by 0.2 square with Z dropped to 0. For example, an insert at
               ' (100,50) gives a window from (99.9,49.9) to (100.1,50.1).
               Dim ptUpperRight As Geometry.Point3d = New Geometry.Point3d(ptCenter.X + 0.1, ptCenter.Y + 0.1, 0)

               ' Initializes your selection criteria
               Dim lstTypedValuesX As New List(Of TypedValue)
               ' The type list for this filter comes from ObjPointsLinear.
               lstTypedValuesX.Add(New TypedValue(DxfCode.Start, ObjPointsLinear))

               ' Selects the linear objects crossing the region
               Dim typValuesX As SelectionFilter = New SelectionFilter(lstTypedValuesX.ToArray)
               ' Anything that crosses or lies inside the small square is picked.
               Dim prSelResultsX As PromptSelectionResult = ActEdt.SelectCrossingWindow(ptLowerLeft, ptUpperRight, typValuesX)

               ' Checks results...continues if it's good.
               If prSelResultsX.Status = PromptStatus.OK Then

                   ' **********************************************************************
                   ' Step 2 -- Break the linear objects at the insertion point of the block
                   ' **********************************************************************

                   ' Add insertion point to list
                   Dim lstInsPoint As List(Of Geometry.Point3d) = New List(Of Geometry.Point3d)({acBlkRef.Position})

                   ' Gets the first entity found and breaks it
                   Dim idEntityResultsX As ObjectId = prSelResultsX.Value.GetObjectIds()(0)
                   ' Only the first object found is broken. Other linear objects crossing the
                   ' same point are left whole for this insert.
                   Dim acEntity As Entity = idEntityResultsX.GetObject(OpenMode.ForWrite)
                   ' Break returns the new pieces. The original is erased only when at least one
                   ' piece came back, and otherwise it stays unchanged.
                   If SupExtEntity.Break(acEntity, lstInsPoint, False).Count > 0 Then
                       acEntity.Erase()
                   End If

               End If

               ' Each insert commits separately. A later insert's window search therefore runs
               ' against the pieces already created, not the erased original.
               tx.Commit()

           End Using

       Next

   End Sub

   ''' <summary>
   ''' Changes the base point (insertion point) of a block reference and
   ''' relocates internal entities so they appear in same position
   ''' optionally apply to all occurences of the block as well
   ''' </summary>
   Public Sub ChangeBase()

       ' Sets command help
       SetCommandHelp(ActEdt, "")

       Dim oPro As PromptEntityOptions = New PromptEntityOptions(vbCrLf & "DS> Select Block Reference:")
       oPro.SetRejectMessage(vbCrLf & "Select an INSERT object !")
       ' True requires an exact class match, so MInsertBlock and other BlockReference subclasses
       ' are rejected.
       oPro.AddAllowedClass(GetType(BlockReference), True)
       Dim oRes As PromptEntityResult = ActEdt.GetEntity(oPro)
       If oRes.Status <> PromptStatus.OK Then Exit Sub

       Dim dbsTemp As Database = Application.DocumentManager.MdiActiveDocument.Database
       Using tsxTemp As Transaction = dbsTemp.TransactionManager.StartTransaction

           ' Open the selected block reference
           Dim obrTemp As BlockReference =
           DirectCast(tsxTemp.GetObject(oRes.ObjectId, OpenMode.ForWrite), BlockReference)
           Dim oPri As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Pick New Base Point:")
           ' The rubber-band line starts at the current insertion point.
           oPri.BasePoint = obrTemp.Position
           oPri.UseBasePoint = True
           Dim oRis As PromptPointResult = ActEdt.GetPoint(oPri)
           If oRis.Status = PromptStatus.OK Then

               ' The keywords are space-separated. The prompt shows them as [Yes/No], and with
               ' AllowNone and a default, Enter takes "Yes".
               Dim strKey As String = "Yes No"
               Dim oPrk As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Maintain Positions: [" & Replace(strKey, " ", "/") & "] : ", strKey)
               oPrk.AllowNone = True
               oPrk.Keywords.Default = "Yes"
               Dim oRik As PromptResult = ActEdt.GetKeywords(oPrk)
               If oRik.Status = PromptStatus.OK Then

                   ' Calculate the change in the new base point
                   Dim dblDeltaX As Double = oRis.Value.X - obrTemp.Position.X
                   Dim dblDeltaY As Double = oRis.Value.Y - obrTemp.Position.Y
                   Dim dblDeltaZ As Double = oRis.Value.Z - obrTemp.Position.Z
                   ' The shift is the delta negated. For example, an insert at (10,5,0) with a
                   ' pick at (12,7,0) gives a delta of (2,2,0) and a shift of (-2,-2,0).
                   Dim dblShiftX As Double = obrTemp.Position.X - oRis.Value.X
                   Dim dblShiftY As Double = obrTemp.Position.Y - oRis.Value.Y
                   Dim dblShiftZ As Double = obrTemp.Position.Z - oRis.Value.Z

                   ' Need to move each entity in the block definition as well
                   Dim acBlkTblRec As BlockTableRecord =
                       tsxTemp.GetObject(obrTemp.BlockTableRecord, OpenMode.ForWrite, False)
                   ' Moving every entity of the definition by the shift changes all inserts of
                   ' this block, not only the selected one.
                   For Each idEntity As ObjectId In acBlkTblRec

                       ' Open the entity for write
                       Dim acEnt As Entity = tsxTemp.GetObject(idEntity, OpenMode.ForWrite, False, True)

                       ' And transform it back so it doesn't move
                       Dim acTrans As Matrix3d = Matrix3d.Displacement(New Geometry.Vector3d(dblShiftX, dblShiftY, dblShiftZ).TransformBy(obrTemp.BlockTransform.Inverse()))
                       acEnt.TransformBy(acTrans)

                   Next

                   ' Now update all the other references to this block
                   If oRik.StringResult = "Yes" Then

                       EchoString(ActEdt, "DS> Updating Inserts Across Layouts ... ", False)

                       ' Step through every layout in the drawing
                       Dim acBlkTbl As BlockTable = DirectCast(tsxTemp.GetObject(dbsTemp.BlockTableId, OpenMode.ForRead), BlockTable)
                       ' Only layout records are walked, so inserts of this block nested inside
                       ' other block definitions keep their old position.
                       For Each idLay As ObjectId In acBlkTbl

                           ' Get a reference to a layout's BlockTableRecord object.
                           Dim acBlkTblOutRec As BlockTableRecord = DirectCast(tsxTemp.GetObject(idLay, OpenMode.ForWrite), BlockTableRecord)
                           If acBlkTblOutRec.IsLayout Then

                               ' Step through every entity in the layout
                               ' This is the entity for write
                               For Each idEntity As ObjectId In acBlkTblOutRec
                                   ' The last True opens entities on locked layers, so locked
                                   ' inserts are updated as well.
                                   Dim acEnt As Entity = tsxTemp.GetObject(idEntity, OpenMode.ForWrite, False, True)

                                   ' Process if it's a block reference
                                   If TypeOf (acEnt) Is BlockReference Then

                                       ' Check if the block is the one we changed
                                       Dim acBlkRef As BlockReference = DirectCast(acEnt, BlockReference)
                                       ' Matching is by definition id. An insert that refers to a
                                       ' different record, such as an anonymous copy of a dynamic
                                       ' block, is not moved.
                                       If acBlkRef.BlockTableRecord = obrTemp.BlockTableRecord Then

                                           Dim acTrans As Matrix3d = Matrix3d.Displacement(New Geometry.Vector3d(dblDeltaX, dblDeltaY, dblDeltaZ))
                                           ' Moving each insert by the delta cancels the shift
                                           ' applied to the definition, so the contents stay
                                           ' where they were while the insertion point lands on
                                           ' the pick.
                                           acBlkRef.TransformBy(acBlkRef.Ecs.PostMultiplyBy(acTrans))

                                       End If

                                   End If

                               Next

                           End If

                       Next

                       EchoString(ActEdt, "DS> Updating Inserts Across Layouts ... Done.", True)

                   End If

                   ' ATTSYNC runs as a separate command, so the definition changes are committed
                   ' before it is sent.
                   Dim strBlkName As String = acBlkTblRec.Name
                   tsxTemp.Commit()
                   ActEdt.Regen()
                   ' Echo is turned off so the ATTSYNC prompts do not show on the command line,
                   ' and it is set back to 1 afterward.
                   Application.SetSystemVariable("CMDECHO", 0)
                   Using strscReturn As New ResultBuffer
                       ' Type code 5005 is a string entry. The leading underscores give
                       ' non-localized command and option names, and "_N" picks the Name option
                       ' followed by this block's name.
                       strscReturn.Add(New TypedValue(5005, "_ATTSYNC"))
                       strscReturn.Add(New TypedValue(5005, "_N"))
                       strscReturn.Add(New TypedValue(5005, strBlkName))
                       RunCommand(strscReturn)
                   End Using
                   Application.SetSystemVariable("CMDECHO", 1)

               End If

           End If

       End Using

   End Sub

   ''' <summary>
   ''' Counts occurrences of block inserts
   '''
   ''' </summary>
   Public Sub CountInserts()

       ' Sets command help
       SetCommandHelp(ActEdt, "")

       ' Variables
       Dim iInsertCount As Long = 0
       Dim pInsert As GenTypeDef.PointXYZ

       Dim strMessage As String = "DS> Select Block to Count: "
       pInsert = New GenTypeDef.PointXYZ
       Dim strFilter As String = "INSERT"
       Dim strException As String = ""

       ' PmtGetObject fills iInsertCount with the picked object, and ObjPropertiesX then reads
       ' that object.
       If AcdApp.PmtGetObject(strMessage, iInsertCount, pInsert, strFilter, strException) = True Then

           ' Set up for loop to count instances of same block
           Dim dctInsertProperty As Dictionary(Of String, String) = ObjPropertiesX(iInsertCount)
           ' This total counts matches from both branches, not only static inserts.
           Dim iStaticInserts As UInt32 = 0
           Dim strBlock As String = dctInsertProperty("Name")
           ' Static inserts are counted with a filter on group code 0 (type) and group code 2
           ' (block name).
           If CBool(dctInsertProperty("IsDynamic")) = False Then
               iStaticInserts = CType(AcdApp.GetSelectSetX({0, 2}, {"INSERT", strBlock}, "", Nothing), List(Of Long)).Count
           Else
               ' Dynamic inserts can refer to anonymous definitions whose names differ from the
               ' block's, so a name filter would miss them. Every insert is read instead, and its
               ' Name from ObjPropertiesX is compared without regard to case.
               For Each iInsert As Long In AcdApp.GetSelectSetX({0}, {"INSERT"}, "", Nothing)
                   If ObjPropertiesX(iInsert)("Name").ToUpper = strBlock.ToUpper Then iStaticInserts += 1
               Next
           End If

           ' Report the count
           EchoString(ActEdt, "DS> [" & iStaticInserts.ToString() & "] Occurences of block [" & strBlock & "] found", True)

       End If

   End Sub

   ''' <summary>
   ''' Converts a Dynmic Block Reference to a static block reference
   '''
   ''' Version 19.0.0.0 - 04/29/2019
   '''
   ''' </summary>
   Public Sub DynToStatic()

       ' Sets command help
       SetCommandHelp(ActEdt, "")

       Dim lstINSERT As List(Of Long)
       lstINSERT = AcdApp.PmtGetSelection("DS> Select Inserts...", {0}, {"INSERT"})

       If lstINSERT.Count > 0 Then

           ' Loop
           For Each iObject As Long In lstINSERT
               InsertMakeStaticX(iObject)
           Next

       End If

   End Sub

   ''' <summary>
   ''' Converts a Dynmic Block Reference to a static block reference
   '''
   ''' Version 15.3.40.0 - 02/27/2016
   '''
   ''' </summary>
   Public Sub DynVisToStd()

       ' Sets command help
       SetCommandHelp(ActEdt, "")

       Dim iInsert As Long
       Dim pInsert As GenTypeDef.PointXYZ

       Dim strMessage As String = "DS> Select Insert: "
       pInsert = New GenTypeDef.PointXYZ
       Dim strFilter As String = "INSERT"
       Dim strException As String = ""

       If AcdApp.PmtGetObject(strMessage, iInsert, pInsert, strFilter, strException) = True Then
           Dim dbsTemp As Database = Application.DocumentManager.MdiActiveDocument.Database
           Using tsxTemp As Transaction = dbsTemp.TransactionManager.StartTransaction

               ' Open the selected insert
               Dim oidTemp As ObjectId = dbsTemp.GetObjectId(False, New Handle(iInsert), 0)
               Dim obrTemp As BlockReference = DirectCast(oidTemp.GetObject(OpenMode.ForWrite), BlockReference)
               If obrTemp.IsDynamicBlock Then

                   ' Initialize variables for dynamic block processing
                   Dim obtrDynamic As BlockTableRecord = DirectCast(tsxTemp.GetObject(obrTemp.DynamicBlockTableRecord, OpenMode.ForRead, False), BlockTableRecord)
                   ' This is read before ConvertToStaticBlock, so it keeps pointing at the
                   ' definition the insert used before conversion. The entities are taken from
                   ' that definition.
                   Dim obtrAnonymous As BlockTableRecord = DirectCast(tsxTemp.GetObject(obrTemp.BlockTableRecord, OpenMode.ForRead, False), BlockTableRecord)
                   ' This is the default name offered in the input window. A Visibility property,
                   ' if present, replaces it below.
                   Dim strBlock As String = obtrDynamic.Name & DateTimeKey(Nothing)
                   Dim obdcTemp As DynamicBlockReferencePropertyCollection = obrTemp.DynamicBlockReferencePropertyCollection
                   For Each item As DynamicBlockReferenceProperty In obdcTemp
                       ' If more than one property matches, the last match wins.
                       If item.PropertyName.ToUpper = "VISIBILITY" Then strBlock = obtrDynamic.Name & item.Value.ToString
                   Next

                   Dim strTemp As String = InputWindow("Enter the new unique block name to use.", "Block Name", strBlock)
                   If IsValid(strTemp) Then
                       ' Conversion happens only after the name check. If the name is already
                       ' taken, the insert is left as it was.

                       ' New block table contains a single block def symbol record
                       Dim btrTemp As BlockTable = DirectCast(dbsTemp.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
                       If Not btrTemp.Has(strTemp) Then
                           obrTemp.ConvertToStaticBlock()

                           ' Copy the anonymous block's contents into the new block
                           Using obtrTemp As BlockTableRecord = New BlockTableRecord

                               ' Set the block table record properties
                               obtrTemp.Name = strTemp

                               ' Add the new block table record and add it to the transaction
                               btrTemp.Add(obtrTemp)
                               tsxTemp.AddNewlyCreatedDBObject(obtrTemp, True)

                               Using oicTemp As ObjectIdCollection = New ObjectIdCollection()
                                   Using idmTemp As IdMapping = New IdMapping()
                                       For Each obidTemp As ObjectId In obtrAnonymous
                                           oicTemp.Add(obidTemp)
                                       Next
                                       ' DeepCloneObjects copies the entities, so the definition
                                       ' read before conversion keeps its contents.
                                       dbsTemp.DeepCloneObjects(oicTemp, obtrTemp.ObjectId, idmTemp, False)
                                   End Using
                               End Using

                           End Using

                           ' Add a block reference to current space 
                           Using obtrTemp As BlockTableRecord = DirectCast(tsxTemp.GetObject(dbsTemp.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                               ' New block reference takes the properties of the original insert
                               Using obrNew As BlockReference = New BlockReference(obrTemp.Position, btrTemp(strTemp))
                                   ' Only scale, layer, color and rotation carry over. Attributes
                                   ' are not recreated on the new insert.
                                   obrNew.ScaleFactors = obrTemp.ScaleFactors
                                   obrNew.Layer = obrTemp.Layer
                                   obrNew.Color = obrTemp.Color
                                   obrNew.Rotation = obrTemp.Rotation
                                   obtrTemp.AppendEntity(obrNew)
                                   tsxTemp.AddNewlyCreatedDBObject(obrNew, True)
                               End Using

                           End Using

                           ' Erase the original block
                           obrTemp.Erase()

                       Else
                           EchoString(ActEdt, "DS> Designated Name Already Exists!", True)
                       End If

                   End If

               Else
                   EchoString(ActEdt, "DS> Selected Insert Was Not Dynamic!", True)
               End If

               ' Commit the transaction
               tsxTemp.Commit()

           End Using
       End If
   End Sub

   ''' <summary>
   ''' Inserts multiple blocks
   '''
   ''' Version 19.0.3.0 - 08/01/2019
   '''
   ''' </summary>
   ''' 
   Public Sub InsertMulti()

       ' Sets command help
       SetCommandHelp(ActEdt, "")

       Dim dctAllBlk As Dictionary(Of String, String)

       Using tx As Transaction = ActDbs.TransactionManager.StartTransaction
           dctAllBlk = BlockDictionary(ActDbs, False, False)
           tx.Commit()
       End Using

       Dim strBlock As String

       If dctAllBlk.Count > 0 Then
           strBlock = SelectItem("Select Blocks", dctAllBlk, True)
           If IsValid(strBlock) Then
               ' With multiple selection, SelectItem joins the chosen names with "¦".
               Dim lstBlocks As List(Of String) = New List(Of String)(strBlock.Split({"¦"c}))
               For Each strTemp As String In lstBlocks

                   ' Get insertion point
                   Dim oPos As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> [" & strTemp & "] Insertion:")
                   Dim oRes As PromptPointResult = ActEdt.GetPoint(oPos)
                   ' Cancelling a point prompt stops the remaining blocks. Blocks placed earlier
                   ' are already committed in their own transactions.
                   If oRes.Status <> PromptStatus.OK Then Exit For

                   ' Do it
                   Using tx As Transaction = ActDbs.TransactionManager.StartTransaction
                       Dim obrBlk As BlockTableRecord = BlockRecByName(ActDbs, strTemp, OpenMode.ForWrite)
                       ' Inserts are placed at scale 1 and rotation 0 with no attribute values.
                       AddInsert(ActSpc, obrBlk, oRes.Value, 1, 0, Nothing)
                       tx.Commit()
                   End Using

               Next
           End If

       Else
           EchoString(ActEdt, "DS> No Blocks Defined !!!", True)
       End If

   End Sub

   ''' <summary>
   ''' Inserts single blocks
   '''
   ''' Version 19.0.3.0 - 08/01/2019
   '''
   ''' </summary>
   ''' 
   Public Sub InsertSingle()

       ' Sets command help
       SetCommandHelp(ActEdt, "")

       Dim dctAllBlk As Dictionary(Of String, String)

       Using tx As Transaction = ActDbs.TransactionManager.StartTransaction
           dctAllBlk = BlockDictionary(ActDbs, False, False)
           tx.Commit()
       End Using

       Dim strBlock As String

       If dctAllBlk.Count > 0 Then
           strBlock = SelectItem("Select Block", dctAllBlk, False)
           If IsValid(strBlock) Then
               Dim blnDone As Boolean
               blnDone = False
               While Not blnDone
                   ' Get insertion point
                   Dim oPos As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Insertion Point:")
                   ' AllowNone lets Enter end the loop. Any status other than OK ends it,
                   ' including Esc.
                   oPos.AllowNone = True
                   Dim oRes As PromptPointResult = ActEdt.GetPoint(oPos)
                   If oRes.Status = PromptStatus.OK Then

                       ' Do it
                       Using tx As Transaction = ActDbs.TransactionManager.StartTransaction
                           Dim obrBlk As BlockTableRecord = BlockRecByName(ActDbs, strBlock, OpenMode.ForWrite)
                           AddInsert(ActSpc, obrBlk, oRes.Value, 1, 0, Nothing)
                           tx.Commit()
                       End Using

                   Else
                       blnDone = True
                   End If
               End While
           End If

       Else
           EchoString(ActEdt, "DS> No Blocks Defined !!!", True)
       End If

   End Sub

   Public Sub LayerByAttr()

       ' Sets command help
       SetCommandHelp(ActEdt, "")

       Dim strTemp As String = ""
       Dim lstINSERT As List(Of Long)
       Dim lstAttTag As List(Of String)

       lstINSERT = AcdApp.PmtGetSelection("DS> Select Inserts to Process...", {0}, {"INSERT"})

       If lstINSERT.Count > 0 Then
           lstAttTag = New List(Of String)

           Dim dbsTemp As Database = Application.DocumentManager.MdiActiveDocument.Database
           Using tsxTemp As Transaction = dbsTemp.TransactionManager.StartTransaction

               Dim oidTemp As ObjectId
               Dim obrTemp As BlockReference
               ' The first pass only gathers tag names to offer in the list. Layers are changed
               ' in the second pass.
               For Each obpTemp As Long In lstINSERT

                   oidTemp = dbsTemp.GetObjectId(False, New Handle(obpTemp), 0)
                   obrTemp = DirectCast(oidTemp.GetObject(OpenMode.ForRead, False), BlockReference)

                   ' Check the block's attribute references
                   For Each obj As Object In obrTemp.AttributeCollection
                       Dim attDef As AttributeReference =
                   DirectCast(CType(obj, ObjectId).GetObject(OpenMode.ForRead), AttributeReference)
                       ' Tags are collected upper-cased and without duplicates across all
                       ' selected inserts.
                       If Not lstAttTag.Contains(attDef.Tag.ToUpper) Then lstAttTag.Add(attDef.Tag.ToUpper)
                   Next

               Next

               ' Sort the list and display it to the user
               lstAttTag.Sort()
               strTemp = SelectItem("Select Tag", ToDictionary(lstAttTag, ""), False)
               If IsValid(strTemp) Then

                   For Each obpTemp As Long In lstINSERT

                       Dim strLayer As String = ""

                       oidTemp = dbsTemp.GetObjectId(False, New Handle(obpTemp), 0)
                       obrTemp = DirectCast(oidTemp.GetObject(OpenMode.ForRead, False), BlockReference)
                       For Each obj As Object In obrTemp.AttributeCollection
                           Dim attDef As AttributeReference =
                           DirectCast(CType(obj, ObjectId).GetObject(OpenMode.ForRead),
                                      AttributeReference)
                           ' Tags were stored upper-cased, so this comparison ignores case. It
                           ' needs the selected string to come back in that same case. The first
                           ' matching tag wins.
                           If attDef.Tag.ToUpper = strTemp Then
                               strLayer = attDef.TextString
                               Exit For
                           End If
                       Next

                       ' Add layer if not preset
                       If IsValid(strLayer) Then

                           ' Get the layer table from the drawing         
                           Dim obtTemp As LayerTable = DirectCast(dbsTemp.LayerTableId.GetObject(OpenMode.ForWrite), LayerTable)
                           ' The Has check means a layer is created only once, even when many
                           ' inserts carry the same value.
                           If Not obtTemp.Has(strLayer) Then
                               Using obtrTemp As LayerTableRecord = New LayerTableRecord
                                   ' Set the name of the layer table record
                                   obtrTemp.Name = strLayer
                                   ' Add the new layer table record and add it to the transaction
                                   obtTemp.Add(obtrTemp)
                                   tsxTemp.AddNewlyCreatedDBObject(obtrTemp, True)
                               End Using
                           End If

                           ' Assign layer to the insert
                           obrTemp.UpgradeOpen()
                           obrTemp.LayerId = obtTemp(strLayer)

                       End If

                   Next

               End If

               tsxTemp.Commit()

           End Using
       End If

   End Sub

   ''' <summary>
   ''' Make anonomous
   '''
   ''' Version 7.0.20.0 - 4/17/2010
   '''
   ''' </summary>
   ''' 
   Public Sub MakeAnonymous()

       ' Sets command help
       SetCommandHelp(ActEdt, "")

       ' Initializes your selection criteria
       Dim lstTypedValues As New List(Of TypedValue)
       ' "*" accepts every entity type.
       lstTypedValues.Add(New TypedValue(DxfCode.Start, "*"))

       ' Prompts you to "Select objects".  It filters that selection according to
       ' your specified filtering criteria in lstTypedValues.
       Dim typValues As SelectionFilter = New SelectionFilter(lstTypedValues.ToArray)
       Dim prSelResults As PromptSelectionResult = ActEdt.GetSelection(typValues)

       ' Checks results...continues if it's good.
       If prSelResults.Status = PromptStatus.OK Then

           ' Set the insertion point
           Dim acPromptPointOptions As New PromptPointOptions(vbCrLf & "DS> Insertion Point:")

           ' Get the insertion point
           Dim acPromptPointResult As PromptPointResult
           acPromptPointResult = ActEdt.GetPoint(acPromptPointOptions)
           If acPromptPointResult.Status = PromptStatus.OK Then

               ' Add the object ID's from the selection set to the object ID list.
               Dim lngObjIds As List(Of ObjectId) = New List(Of ObjectId)(prSelResults.Value.GetObjectIds)

               ' Begin a transaction and ask for a read [notice you are passing the result of the SelectionSet]
               ' Next we will create the insert
               Using tx As Transaction = ActDbs.TransactionManager.StartTransaction

                   ' Add the new block table record and set its base point
                   Dim acBlkTblRec As BlockTableRecord = BlockAddAnon(ActDbs)
                   ' The definition origin is the picked point. Because the insert is placed at
                   ' that same point with scale 1 and rotation 0, the contents appear where the
                   ' originals were.
                   acBlkTblRec.Origin = acPromptPointResult.Value

                   ' Loops through each enitity, processing each one
                   For Each idEntity As ObjectId In lngObjIds

                       ' Get the original object (You must be sure to erase
                       ' the original after making your copy)
                       Dim acEnt As Entity = idEntity.GetObject(OpenMode.ForWrite)

                       ' Make a copy of it and add the copy to the block table record
                       Dim acCloEnt As Entity = acEnt.Clone
                       ' Clones go into the definition and the originals are erased, so the
                       ' selected objects leave the drawing and exist only inside the block.
                       acBlkTblRec.AppendEntity(acCloEnt)
                       tx.AddNewlyCreatedDBObject(acCloEnt, True)

                       ' Erase the original entity
                       acEnt.Erase()

                   Next

                   EchoString(ActEdt, "DS> Inserting One Instance ... ", True)
                   AddInsert(ActSpc, acBlkTblRec, acPromptPointResult.Value, 1, 0, Nothing)

                   ' Accept changes
                   tx.Commit()

               End Using

           End If

       End If

   End Sub

   ''' <summary>
   ''' Explodes MInsert into multiple Inserts
   '''
   ''' Version 7.6.10.0 - 11/18/2010
   '''
   ''' </summary>
   ''' 
   Public Sub Minsert()

       ' Sets command help
       SetCommandHelp(ActEdt, "")

       Dim acEntOption As PromptEntityOptions = New PromptEntityOptions(vbCrLf & "DS> Select Minsert to Explode:")
       acEntOption.SetRejectMessage(vbCrLf & "Select an INSERT object !")
       ' Only MInsertBlock objects are accepted, not plain inserts.
       acEntOption.AddAllowedClass(GetType(MInsertBlock), True)
       Dim acEntSelect As PromptEntityResult = ActEdt.GetEntity(acEntOption)
       If acEntSelect.Status = PromptStatus.OK Then

           Dim acOnsertCount As Integer = 0

           ' Begin a transaction and ask for a read [notice you are passing the result of the SelectionSet] 
           Using tx As Transaction = ActDbs.TransactionManager.StartTransaction

               ' Read the object
               Dim acMinsert As MInsertBlock =
                   DirectCast(acEntSelect.ObjectId.GetObject(OpenMode.ForWrite), MInsertBlock)

               ' Get block refernce of the block table record the minsert references
               Dim blkRef As BlockTableRecord =
                   DirectCast(acMinsert.BlockTableRecord.GetObject(OpenMode.ForRead), BlockTableRecord)

               ' Find number of iterations required based on number of rows and columns
               Dim intRows As Integer = Math.Max(CInt(acMinsert.Rows), 1)
               Dim intCols As Integer = Math.Max(CInt(acMinsert.Columns), 1)
               ' The converted angle is used only for the offsets. AddInsert below receives the
               ' raw Rotation.
               Dim dblAngle As Double = Math2Azimuth(acMinsert.Rotation)

               ' Initial position of the block
               For r As Integer = 0 To intRows - 1

                   ' Get row offset
                   Dim ptNewRow As Geometry.Point3d =
                       PntPolar(acMinsert.Position, dblAngle + 270, acMinsert.RowSpacing * r, Double.MinValue)

                   ' Go across col
                   For c As Integer = 0 To intCols - 1

                       ' Get column offset
                       Dim ptNewPos As Geometry.Point3d =
                           PntPolar(ptNewRow, dblAngle, acMinsert.ColumnSpacing * c, Double.MinValue)

                       ' Add an insert
                       Dim InsertNew As BlockReference =
                           AddInsert(ActSpc, blkRef, ptNewPos,
                                     Average2d(acMinsert.ScaleFactors), acMinsert.Rotation, Nothing)

                       ' Set the properties
                       InsertNew.SetPropertiesFrom(acMinsert)

                       ' Add to counter
                       acOnsertCount += 1

                   Next

               Next

               ' Erase the MInsert
               acMinsert.Erase()

               ' Accept changes
               tx.Commit()

           End Using

           ' Advise the user
           EchoString(ActEdt, "DS> Total of (" & acOnsertCount & ") Inserts Created", True)

       End If

   End Sub

   ''' <summary>
   ''' Lists entity nested within a block
   '''
   ''' Version 29.0.0.0 - 07/09/2018
   '''
   ''' </summary>
   ''' 
   Public Sub NesteList()

       ' Sets command help
       SetCommandHelp(ActEdt, "")

       Dim prpTemp As PromptNestedEntityOptions = New PromptNestedEntityOptions(vbCrLf & "DS> Pick Object in Block/Xref:")
       Dim prrTemp As PromptNestedEntityResult = ActEdt.GetNestedEntity(prpTemp)
       If prrTemp.Status <> PromptStatus.OK Then Exit Sub
       Using tsxTemp As Transaction = ActDbs.TransactionManager.StartTransaction

           Dim ridTemp As New ObjectIdCollection(prrTemp.GetContainers())
           ' The listing is shown only when there is exactly one container, that is, the object
           ' sits directly in a block referenced from a layout. Deeper nesting is silently
           ' skipped.
           If ridTemp.Count = 1 Then
               Dim entTemp As Entity = DirectCast(prrTemp.ObjectId.GetObject(OpenMode.ForRead), Entity)
               EchoString(ActEdt, vbCrLf, True)
               ' List writes the entity's properties to the command line, after the blank line
               ' echoed above.
               entTemp.List()
           End If
           tsxTemp.Commit()

       End Using

   End Sub

   ''' <summary>
   ''' Reinserts inserts by deleting the object and regenerating it
   ''' at its exact same postion with the same rotation, scale factors,
   ''' normals and attributes
   '''
   ''' Version 19.0.3.1 - 08/20/2019
   '''
   ''' </summary>
   Public Sub ReInsert()

       ' Sets command help
       SetCommandHelp(ActEdt, "")

       ' Variables
       Dim lstInsert As List(Of Long)
       Dim pInsert As GenTypeDef.DsInsertX
       Dim dctInsert As Dictionary(Of String, String)
       Dim strLayout As String

       lstInsert = AcdApp.PmtGetSelection("DS> Select Inserts to Reinsert...", {0}, {"INSERT"})
       If lstInsert.Count > 0 Then
           pInsert = New GenTypeDef.DsInsertX
           dctInsert = New Dictionary(Of String, String)
           ' The layout name from CTAB is read once and used for every reinserted insert.
           strLayout = CStr(Application.GetSystemVariable("CTAB"))
           For Each iInsert As Long In lstInsert
               ' pInsert and dctInsert are reused, and InsertGetX refills them for each insert.
               If InsertGetX(iInsert, pInsert, dctInsert) = True Then
                   ' Xdata is saved before the delete and restored onto the new handle that
                   ' InsertAddX returns. Changing this order would lose the xdata.
                   ObjXdataBackupX(iInsert)
                   ObjDeleteX(iInsert)
                   iInsert = InsertAddX(strLayout, pInsert, dctInsert)
                   ObjXdataRestoreX(iInsert)
               End If
           Next
       End If

   End Sub

   ''' <summary>
   ''' ReDefines block that match file name
   '''
   ''' Version 7.0.20.8 - 5/23/2010
   '''
   ''' </summary>
   ''' 
   Public Sub Redfine()

       ' Sets command help
       SetCommandHelp(ActEdt, "")
       Dim dctAllBlk As Dictionary(Of String, String)

       Using tx As Transaction = ActDbs.TransactionManager.StartTransaction
           dctAllBlk = BlockDictionary(ActDbs, False, False)
           If dctAllBlk.Count > 0 Then
               Dim iCountor As Integer = 0
               Dim strBlock As String
               strBlock = SelectItem("Select Blocks", dctAllBlk, True)
               If IsValid(strBlock) Then
                   Dim lstBlocks As List(Of String) = New List(Of String)(strBlock.Split({"¦"c}))
                   For Each strTemp As String In lstBlocks
                       ' Check to see if block file exists
                       Dim strFileTemp As String = FindInPath(ActEdt, strTemp & ".dwg", True)
                       If IsValid(strFileTemp) Then

                           ' If it does load file
                           If BlockLoad(ActDbs, strFileTemp, strTemp) Then
                               ' Increment counter
                               EchoString(ActEdt, "DS> Block [" & strFileTemp & "] Redefined.", True)
                               iCountor = iCountor + 1
                           End If
                       End If
                   Next
                   ' Write final message
                   If iCountor > 0 Then
                       EchoString(ActEdt, "DS> Total of (" & iCountor & ") Blocks Redefined", True)
                       ' The regen runs only when at least one block was redefined.
                       ActEdt.Regen()
                   End If
               End If
           Else
               EchoString(ActEdt, "DS> No Blocks Defined !!!", True)
           End If
           tx.Commit()
       End Using

   End Sub

   ''' <summary>
   ''' Replaces a set of selected blocks with another
   ''' untransfered but common paramters
   '''
   ''' Version 19.0.3.0 - 08/01/2019
   '''
   ''' </summary>
   Public Sub Replacement()

       ' Sets command help
       SetCommandHelp(ActEdt, "")

       Dim dctAllBlk As Dictionary(Of String, String)

       Using tx As Transaction = ActDbs.TransactionManager.StartTransaction
           dctAllBlk = BlockDictionary(ActDbs, False, False)
           tx.Commit()
       End Using

       Dim strBlock As String
       Dim strArtBlk As String
       Dim lstTypedValues As List(Of TypedValue)
       Dim objFilter As SelectionFilter
       Dim objResults As PromptSelectionResult
       Dim lngObjIds As List(Of ObjectId)
       Dim objBlkTblRec As BlockTableRecord

       If dctAllBlk.Count > 0 Then
           strArtBlk = "Replacement Block"
           strBlock = SelectItem(strArtBlk, dctAllBlk, False)
           If IsValid(strBlock) Then
               ' Initialize criteria
               lstTypedValues = New List(Of TypedValue)
               lstTypedValues.Add(New TypedValue(DxfCode.Start, "INSERT"))

               ' Prompt for selection
               ActEdt.WriteMessage(vbLf & "DS> Select Inserts to Replace ...")
               objFilter = New SelectionFilter(lstTypedValues.ToArray)
               objResults = ActEdt.GetSelection(objFilter)

               If objResults.Status = PromptStatus.OK Then
                   ' Transfer object ids to List and take a trip
                   lngObjIds = New List(Of ObjectId)(objResults.Value.GetObjectIds)
                   Using tx As Transaction = ActDbs.TransactionManager.StartTransaction
                       objBlkTblRec = BlockRecByName(ActDbs, strBlock, OpenMode.ForWrite)
                       For Each obj As ObjectId In lngObjIds
                           Dim objBlkRef As BlockReference = obj.GetObject(OpenMode.ForWrite)
                           ' The old insert's attribute values are passed to the new insert, so
                           ' they carry over to the replacement block.
                           Dim dctTemp As Dictionary(Of String, String) = GetAttributes(objBlkRef)
                           Dim objBlkAdd As BlockReference =
                           AddInsert(ActSpc, objBlkTblRec,
                                      objBlkRef.Position, Average2d(objBlkRef.ScaleFactors),
                                      objBlkRef.Rotation, dctTemp)
                           ' Layer, color and other common properties come from the insert being
                           ' replaced.
                           objBlkAdd.SetPropertiesFrom(objBlkRef)
                           ' SwapIdWith hands the old insert's ObjectId and handle to the new
                           ' insert, and the two True arguments also swap xdata and extension
                           ' dictionaries. Anything that held the old id now finds the
                           ' replacement. The Erase on the next line removes the old entity under
                           ' the id it received in the swap.
                           objBlkRef.SwapIdWith(objBlkAdd.ObjectId, True, True)
                           objBlkRef.Erase()
                       Next
                       tx.Commit()
                   End Using
               End If
           End If
       Else
           EchoString(ActEdt, "DS> No Blocks Defined !!!", True)
       End If

   End Sub

   ''' <summary>
   ''' Rotates inserts by a given angle
   '''
   ''' Version 29.0.0.0 - 09/24/2018
   '''
   ''' </summary>
   ''' 
   Public Sub Rotate()

       ' Sets command help
       SetCommandHelp(ActEdt, "")

       Dim lstSelectSet As List(Of Long) = AcdApp.PmtGetSelection("Select Inserts to Rotate ...", {0}, {"INSERT"})
       If lstSelectSet.Count > 0 Then

           ' Get the rotation factor
           Dim dblScaleFactor As Double = 0.0
           ' A cancelled prompt or an angle of 0 does nothing. The angle is in degrees.
           If AcdApp.PmtGetReal("DS> Rotation Angle", dblScaleFactor, dblScaleFactor) AndAlso dblScaleFactor <> 0.0 Then

               ' Begin a transaction and ask for a read [notice you are passing the result of the SelectionSet] 
               Dim dbsTemp As Database = Application.DocumentManager.MdiActiveDocument.Database
               Using tsxTemp As Transaction = dbsTemp.TransactionManager.StartTransaction

                   ' Write Status Message
                   ProgressInit(ActEdt, "Processing:", lstSelectSet.Count)

                   Dim oidTemp As ObjectId
                   Dim obrTemp As BlockReference
                   For Each obpTemp As Long In lstSelectSet

                       ' Get ObjectId for the selected object pointer
                       oidTemp = dbsTemp.GetObjectId(False, New Handle(obpTemp), 0)

                       ' Rotate the entity
                       obrTemp = DirectCast(oidTemp.GetObject(OpenMode.ForWrite, False, True), BlockReference)
                       ' Each insert turns about its own insertion point around the world Z axis.
                       Dim ortTemp As Matrix3d = Matrix3d.Rotation(Deg2Rad(dblScaleFactor), New Geometry.Vector3d(0, 0, 1), obrTemp.Position)
                       obrTemp.TransformBy(ortTemp)

                       ' Increment
                       ProgressBump(ActEdt)

                   Next
                   ' Write Status Message
                   ProgressStop(ActEdt)

                   ' End Loop
                   tsxTemp.Commit()

               End Using

           End If
       End If

   End Sub

   ''' <summary>
   ''' Scales inserts
   '''
   ''' Version 29.0.0.0 - 09/24/2018
   '''
   ''' </summary>
   ''' 
   Public Sub Scale()

       ' Sets command help
       SetCommandHelp(ActEdt, "")

       Dim lstSelectSet As List(Of Long) = AcdApp.PmtGetSelection("Select Inserts to Scale ...", {0}, {"INSERT"})
       If lstSelectSet.Count > 0 Then

           ' Get the scale factor
           Dim dblScaleFactor As Double = 1.0
           ' A cancelled prompt or a factor of 1.0 does nothing.
           If AcdApp.PmtGetReal("DS> Scale Factor", dblScaleFactor, dblScaleFactor) AndAlso dblScaleFactor <> 1.0 Then

               ' Begin a transaction and ask for a read [notice you are passing the result of the SelectionSet] 
               Dim dbsTemp As Database = Application.DocumentManager.MdiActiveDocument.Database
               Using tsxTemp As Transaction = dbsTemp.TransactionManager.StartTransaction

                   ' Write Status Message
                   ProgressInit(ActEdt, "Processing:", lstSelectSet.Count)

                   Dim oidTemp As ObjectId
                   Dim obrTemp As BlockReference
                   For Each obpTemp As Long In lstSelectSet

                       ' Get ObjectId for the selected object pointer
                       oidTemp = dbsTemp.GetObjectId(False, New Handle(obpTemp), 0)

                       ' Scale the entity
                       obrTemp = DirectCast(oidTemp.GetObject(OpenMode.ForWrite, False, True), BlockReference)
                       ' Each insert scales about its own insertion point.
                       Dim ortTemp As Matrix3d = Matrix3d.Scaling(dblScaleFactor, obrTemp.Position)
                       obrTemp.TransformBy(ortTemp)

                       ' Increment
                       ProgressBump(ActEdt)

                   Next

                   ' Write Status Message
                   ProgressStop(ActEdt)

                   ' End Loop
                   tsxTemp.Commit()

               End Using

           End If
       End If

   End Sub
   ''' <summary>
   ''' Scales to insert scale factor by example
   '''
   ''' Version 29.0.0.0 - 09/24/2018
   '''
   ''' </summary>
   Public Sub ScaleCopy()

       ' Sets command help
       SetCommandHelp(ActEdt, "")

       ' Define variables
       Dim id As Long = 0
       Dim pt As GenTypeDef.PointXYZ
       Dim items As List(Of Long)
       Dim insx As GenTypeDef.DsInsertX
       Dim attr As Dictionary(Of String, String)

       If AcdApp.PmtGetObject("DS> Select Source Insert: ", id, pt, "INSERT", "") Then
           items = AcdApp.PmtGetSelection("DS> Select Inserts to Modify ...", {0}, {"INSERT"})
           If items.Count > 0 Then
               insx = New GenTypeDef.DsInsertX
               attr = Nothing
               ' The source insert is read once, and only its Scale is used.
               GenOther.InsertGetX(id, insx, attr)
               For Each item As Long In items
                   Dim insxx As New GenTypeDef.DsInsertX
                   ' attr is reset on each pass so that no attribute values carry over from the
                   ' previous insert.
                   attr = Nothing
                   GenOther.InsertGetX(item, insxx, attr)
                   ' Only the scale changes. Every other value comes from the target insert's own
                   ' data.
                   insxx.Scale = insx.Scale
                   InsertUpdateX(item, insxx, Nothing, False)
               Next
           End If
       End If

   End Sub
End Module
