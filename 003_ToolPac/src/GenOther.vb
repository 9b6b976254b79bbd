Imports System.Drawing
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Microsoft.VisualBasic.FileIO
Imports Autodesk.AutoCAD.Colors

Partial Public Module GenOther

    Private BakDat As ResultBuffer

#Region "Block"

    ''' <summary>
    ''' The record is opened in OpnMod, which is write unless the caller says otherwise.
    ''' </summary>
    Public Function GetBlockRecordX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal SpcNam As String, Optional ByVal OpnMod As OpenMode = OpenMode.ForWrite) As BlockTableRecord

        Dim BlkTabObj As BlockTable
        Dim BlkTabRecId As ObjectId
        Dim BlkTabRecObj As BlockTableRecord
        Dim BlkRecEnm As SymbolTableEnumerator

        'Layout Object
        Dim BlkLayObj As Autodesk.AutoCAD.DatabaseServices.Layout


        ' ObjectId.GetObject opens through the database's top transaction, so a transaction must
        ' be active here.
        BlkTabObj = CType(DatBas.BlockTableId.GetObject(OpenMode.ForRead, False), BlockTable)

        'space to get
        BlkTabRecId = ObjectId.Null
        ' "Current" and the empty string both give the current space. Any other name is searched
        ' in the block table.
        Select Case SpcNam
            Case "Model"
                BlkTabRecId = SymbolUtilityServices.GetBlockModelSpaceId(DatBas)
            Case "Paper"
                BlkTabRecId = SymbolUtilityServices.GetBlockPaperSpaceId(DatBas)
            Case "Current", ""
                BlkTabRecId = DatBas.CurrentSpaceId
            Case Else
                'loop through table
                BlkRecEnm = BlkTabObj.GetEnumerator
                ' The first match ends the loop. Layout records are matched by layout name and
                ' other records by block name, both ignoring case.
                While BlkRecEnm.MoveNext
                    'get use object
                    BlkTabRecObj = DirectCast(TrnAct.GetObject(BlkRecEnm.Current, OpenMode.ForRead), BlockTableRecord)
                    If BlkTabRecObj.IsLayout Then
                        BlkLayObj = DirectCast(TrnAct.GetObject(BlkTabRecObj.LayoutId, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Layout)
                        If BlkLayObj.LayoutName.ToUpper = SpcNam.ToUpper Then
                            BlkTabRecId = BlkTabRecObj.ObjectId
                            Exit While
                        End If
                    Else
                        If BlkTabRecObj.Name.ToUpper = SpcNam.ToUpper Then
                            BlkTabRecId = BlkTabRecObj.ObjectId
                            Exit While
                        End If
                    End If
                End While
                ' If nothing matched, BlkTabRecId is still ObjectId.Null and no record is
                ' returned below.
                BlkRecEnm.Dispose()
        End Select

        'get requested layout
        If BlkTabRecId.IsNull Then Return Nothing
        GetBlockRecordX = DirectCast(TrnAct.GetObject(BlkTabRecId, OpnMod), BlockTableRecord)

    End Function

    Public Function OidCollectionCloneX(ByVal OidCol As ObjectIdCollection) As ObjectIdCollection

        Dim ColOld As ObjectIdCollection
        Dim OldOid As ObjectId

        Dim ColNew As New ObjectIdCollection
        Dim NewOid As ObjectId


        'old
        ColOld = OidCol

        'start
        For Each OldOid In ColOld
            ' ObjectId is a structure, so the new collection holds the same ids. Adding to or
            ' removing from one collection leaves the other as it was.
            NewOid = OldOid
            ColNew.Add(NewOid)
        Next

        OidCollectionCloneX = ColNew

    End Function

    Public Function BlockAddX(ByVal BlkNam As String) As Boolean

        Dim DatBas As Database

        Dim BlkTabObj As BlockTable
        Dim BlkTabRecObj As BlockTableRecord


        BlockAddX = False

        DatBas = Application.DocumentManager.MdiActiveDocument.Database


        'start transaction
        Using TrnAct = DatBas.TransactionManager.StartTransaction

            'get block table for update
            BlkTabObj = CType(DatBas.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)


            'check for name, has does not work for xrefs
            If BlkTabObj.Has(BlkNam) = False Then

                'create block
                BlkTabRecObj = New BlockTableRecord

                'add name
                BlkTabRecObj.Name = BlkNam

                'add block
                BlkTabObj.Add(BlkTabRecObj)
                ' Registering the new record lets the transaction manage it. The commit happens
                ' only inside this branch, so an existing name changes nothing and returns False.
                TrnAct.AddNewlyCreatedDBObject(BlkTabRecObj, True)

                'commit
                TrnAct.Commit()

                'set flag
                BlockAddX = True

                'dispose of
                BlkTabRecObj.Dispose()

            End If

        End Using

    End Function

    ''' <summary>
    ''' Returns the generated anonymous block name; the empty start value is replaced once the
    ''' record is added.
    ''' </summary>
    Public Function BlockAddAnonX() As String

        Dim DatBas As Database

        Dim BlkTabObj As BlockTable
        Dim BlkTabRecObj As BlockTableRecord


        BlockAddAnonX = ""

        DatBas = Application.DocumentManager.MdiActiveDocument.Database


        'start transaction
        Using TrnAct = DatBas.TransactionManager.StartTransaction

            'get block table for update
            BlkTabObj = CType(DatBas.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)


            'create block
            BlkTabRecObj = New BlockTableRecord

            'add name
            BlkTabRecObj.Name = "*U"

            'add block
            BlkTabObj.Add(BlkTabRecObj)
            ' Add replaces the "*U" name with a generated anonymous name, so the name is read only
            ' after Add.
            TrnAct.AddNewlyCreatedDBObject(BlkTabRecObj, True)

            'get name
            BlockAddAnonX = BlkTabRecObj.Name

            'commit
            TrnAct.Commit()

            'dispose of
            BlkTabRecObj.Dispose()

        End Using

    End Function

    ''' <summary>
    ''' Tags are uppercased and duplicates are kept, in the block's entity order. BlockTable.Item
    ''' throws for an unknown block name.
    ''' </summary>
    Public Function BlockAttrTagsX(ByVal SrcBlk As String) As List(Of String)

        Dim DatBas As Database

        Dim BlkTabObj As BlockTable
        Dim BlkTabRecObj As BlockTableRecord
        Dim ObjOid As ObjectId
        Dim EntObj As Entity

        Dim AttDefObj As AttributeDefinition


        'create return
        BlockAttrTagsX = New List(Of String)

        'get database
        DatBas = Application.DocumentManager.MdiActiveDocument.Database


        'start transaction
        Using TrnAct = DatBas.TransactionManager.StartTransaction

            'get block table for read
            BlkTabObj = CType(DatBas.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)

            'get block for entities
            BlkTabRecObj = DirectCast(TrnAct.GetObject(BlkTabObj.Item(SrcBlk), OpenMode.ForRead), BlockTableRecord)

            'loop through all ids in block
            For Each ObjOid In BlkTabRecObj

                'grab object, is entity
                EntObj = CType(TrnAct.GetObject(ObjOid, OpenMode.ForRead), Entity)

                'is this an attribute definition
                If TypeOf EntObj Is AttributeDefinition Then

                    'attribute reference
                    AttDefObj = CType(EntObj, AttributeDefinition)

                    'add to list
                    BlockAttrTagsX.Add(AttDefObj.Tag.ToUpper)

                End If 'attribute definition

            Next 'entity

        End Using 'transaction

    End Function

    Public Function BlockAttrDefaultX(ByVal SrcBlk As String, ByVal TagNam As String) As String

        Dim DatBas As Database

        Dim BlkTabObj As BlockTable
        Dim BlkTabRecObj As BlockTableRecord
        Dim ObjOid As ObjectId
        Dim EntObj As Entity

        Dim AttDefObj As AttributeDefinition


        'create return
        BlockAttrDefaultX = ""

        'get database
        DatBas = Application.DocumentManager.MdiActiveDocument.Database


        'start transaction
        Using TrnAct = DatBas.TransactionManager.StartTransaction

            'get block table for read
            BlkTabObj = CType(DatBas.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)

            'get block for entities
            BlkTabRecObj = DirectCast(TrnAct.GetObject(BlkTabObj.Item(SrcBlk), OpenMode.ForRead), BlockTableRecord)

            'loop through all ids in block
            For Each ObjOid In BlkTabRecObj

                'grab object, is entity
                EntObj = CType(TrnAct.GetObject(ObjOid, OpenMode.ForRead), Entity)

                'is this an attribute definition
                If TypeOf EntObj Is AttributeDefinition Then

                    'attribute reference
                    AttDefObj = CType(EntObj, AttributeDefinition)

                    ' The loop does not stop at a match, so the last definition with the tag wins.
                    ' Without a match the result stays "".
                    Using AttDefObj
                        'get object attribute
                        If AttDefObj.Tag.ToUpper = TagNam.ToUpper Then BlockAttrDefaultX = AttDefObj.TextString
                    End Using

                End If 'attribute definition

            Next 'entity

        End Using 'transaction

    End Function

    ''' <summary>
    ''' The Has test makes a missing block return "" instead of throwing.
    ''' </summary>
    Public Function BlockDescGetX(ByVal SrcBlk As String) As String

        'get comment in header line of block

        Dim DatBas As Database

        Dim BlkTabObj As BlockTable
        Dim BlkTabRecObj As BlockTableRecord


        'no description
        BlockDescGetX = ""


        'current database
        DatBas = Application.DocumentManager.MdiActiveDocument.Database


        'start transaction
        Using TrnAct = DatBas.TransactionManager.StartTransaction

            'get block table for read
            BlkTabObj = CType(DatBas.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)

            'test for exist
            If BlkTabObj.Has(SrcBlk) = True Then
                'get block for entities
                BlkTabRecObj = DirectCast(TrnAct.GetObject(BlkTabObj.Item(SrcBlk), OpenMode.ForRead), BlockTableRecord)
                'get comment
                BlockDescGetX = BlkTabRecObj.Comments
            End If

        End Using 'transaction


    End Function

    ''' <summary>
    ''' Always returns two points: index 0 is the minimum corner, index 1 the maximum. Callers index
    ''' the list directly.
    ''' </summary>
    Public Function BlockExtentsX(ByVal BlkNam As String) As List(Of PointXYZ)

        Dim DatBas As Database

        'return list
        BlockExtentsX = New List(Of PointXYZ)

        DatBas = Application.DocumentManager.MdiActiveDocument.Database

        Using TrnAct = DatBas.TransactionManager.StartTransaction

            'grab block to determine if not empty
            Dim BlkTabObj As BlockTable = CType(DatBas.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            Dim BlkTabRecObj As BlockTableRecord = DirectCast(TrnAct.GetObject(BlkTabObj.Item(BlkNam), OpenMode.ForRead, False), BlockTableRecord)

            'values for extents test
            Dim PtaMax As PointXYZ
            Dim PtaMin As PointXYZ
            Dim PtbMax As PointXYZ
            Dim PtbMin As PointXYZ

            'start values
            PtbMin.X = Double.MaxValue
            ' Only X and Y are seeded, so Z stays 0 in both results. An empty block leaves the
            ' seeds, giving a minimum of Double.MaxValue and a maximum of Double.MinValue.
            PtbMax.X = Double.MinValue
            PtbMin.Y = Double.MaxValue
            PtbMax.Y = Double.MinValue

            'loop through block objects
            For Each BlockObjectId As ObjectId In BlkTabRecObj

                'get extents
                ObjBoundingBoxX(BlockObjectId.Handle.Value, PtaMin, PtaMax)

                'compare to update extents
                PtbMin.X = Math.Min(PtbMin.X, PtaMin.X)
                PtbMax.X = Math.Max(PtbMax.X, PtaMax.X)
                PtbMin.Y = Math.Min(PtbMin.Y, PtaMin.Y)
                PtbMax.Y = Math.Max(PtbMax.Y, PtaMax.Y)

            Next

            'update list
            BlockExtentsX.Add(PtbMin)
            BlockExtentsX.Add(PtbMax)

        End Using

    End Function

    ''' <summary>
    ''' The 1x1 bitmap is replaced by the snapshot. The zoom uses the two corners from
    ''' BlockExtentsX, so an empty block gives an inverted range.
    ''' </summary>
    Public Function BlockImageX(ByVal BlkNam As String, ByVal UseWid As Integer, ByVal UseHgt As Integer, Optional ByVal ZomFac As Double = 0.95) As Bitmap

        'test for failure
        BlockImageX = New Bitmap(1, 1)

        'get extents
        Dim BlkExt As List(Of PointXYZ) = BlockExtentsX(BlkNam)

        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database

        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction

            'grab block
            Dim BlkTabObj As BlockTable = CType(DatBas.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            Dim BlkTabRecObj As BlockTableRecord = DirectCast(TrnAct.GetObject(BlkTabObj.Item(BlkNam), OpenMode.ForRead), BlockTableRecord)

            'get rect
            Dim BitRec As System.Drawing.Rectangle = New Rectangle(0, 0, UseWid, UseHgt)

            'get graphics system required
            Dim GrhMgr As Autodesk.AutoCAD.GraphicsSystem.Manager = Application.DocumentManager.MdiActiveDocument.GraphicsManager
            Dim GrhDev As Autodesk.AutoCAD.GraphicsSystem.Device = GrhMgr.CreateAutoCADOffScreenDevice
            Dim GrhMod As Autodesk.AutoCAD.GraphicsSystem.Model = GrhMgr.CreateAutoCADModel
            Dim GrhVie As Autodesk.AutoCAD.GraphicsSystem.View = GrhMgr.CreateAutoCADView(BlkTabRecObj)

            ' The device is one pixel larger than the snapshot rectangle, e.g. 200x100 gives a
            ' 201x101 device and a 200x100 image.
            Using GrhVie

                'update size
                GrhDev.OnSize(New Size(UseWid + 1, UseHgt + 1))

                'add view to device
                GrhDev.Add(GrhVie)
                GrhDev.Update()

                'add block to view with model
                GrhVie.Add(BlkTabRecObj, GrhMod)

                'zoom view, must have both else default model
                GrhVie.ZoomExtents(XYZ2P3D(BlkExt(0)), XYZ2P3D(BlkExt(1)))

                'zoom with factor so not touching edge
                GrhVie.Zoom(ZomFac)

                'update bitmap
                BlockImageX = GrhVie.GetSnapshot(BitRec)

                'erase from screen
                GrhVie.EraseAll()
                ' The view is removed from the device before the Using block disposes it.
                GrhDev.Erase(GrhVie)

            End Using 'gvi

            'release graphics
            GrhDev.Dispose()
            GrhMod.Dispose()

            'done
            TrnAct.Commit()

        End Using 'manager

    End Function

    ''' <summary>
    ''' Layouts, names starting "A$C", "ADCADD_ZZ", and non-dynamic "*" names are never listed.
    ''' Xrefs and overlays are listed only with IncXrf, and AttReq keeps only blocks with attribute
    ''' definitions.
    ''' </summary>
    Public Function BlockListX(ByVal IncXrf As Boolean, Optional ByVal AttReq As Boolean = False) As List(Of String)

        Dim DatBas As Database

        'block table
        Dim BlkTabObj As BlockTable
        Dim BlkTabRecId As ObjectId
        'block table record
        Dim BlkTabRecObj As BlockTableRecord

        'evaluation
        Dim EvlSta As Boolean

        'enumerator
        Dim BlkEnm As SymbolTableEnumerator

        'create return
        BlockListX = New List(Of String)


        'get database
        DatBas = Application.DocumentManager.MdiActiveDocument.Database


        'start transaction
        Using TrnAct = DatBas.TransactionManager.StartTransaction

            'get block table for read
            BlkTabObj = CType(DatBas.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)

            'get enumerator
            BlkEnm = BlkTabObj.GetEnumerator

            'loop through all ids in table
            While BlkEnm.MoveNext

                'set block table id
                BlkTabRecId = BlkEnm.Current

                'get object
                BlkTabRecObj = DirectCast(TrnAct.GetObject(BlkTabRecId, OpenMode.ForRead), BlockTableRecord)

                'do not include layout
                If BlkTabRecObj.IsLayout = False Then

                    'evaluate
                    EvlSta = True

                    'Case 1
                    If BlkTabRecObj.Name.ToUpper.StartsWith("A$C") Then
                        EvlSta = False
                        'Case 2
                    ElseIf BlkTabRecObj.Name.ToUpper = "ADCADD_ZZ" Then
                        EvlSta = False
                        'Case 3
                    ElseIf BlkTabRecObj.Name.StartsWith("*") AndAlso BlkTabRecObj.IsDynamicBlock = False Then
                        ' Dynamic blocks are kept even when their names start with "*".
                        EvlSta = False
                        'Case 4 no external cross reference
                    ElseIf IncXrf = False AndAlso BlkTabRecObj.IsFromExternalReference = True Then
                        EvlSta = False
                    ElseIf IncXrf = False AndAlso BlkTabRecObj.IsFromOverlayReference Then
                        EvlSta = False
                    ElseIf AttReq = True AndAlso BlkTabRecObj.HasAttributeDefinitions = False Then
                        EvlSta = False
                    End If

                    'add to collection
                    If EvlSta = True Then BlockListX.Add(BlkTabRecObj.Name)
                End If

            End While

            ' The enumerator is disposed only after the loop finishes; results keep block table
            ' order.
            BlkEnm.Dispose()

        End Using 'transaction

    End Function

    Public Function BlockPurgeX(ByVal BlkNam As String) As Boolean

        'purge methods do not work with block, hidden issues, use local function

        'no failure
        If SupExtStrings.IsValid(BlkNam) = True Then

            Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction

                'get block
                Dim BlkTabObj As BlockTable = CType(DatBas.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
                Dim BlkTabRecObj As BlockTableRecord = DirectCast(TrnAct.GetObject(BlkTabObj.Item(BlkNam), OpenMode.ForWrite), BlockTableRecord)

                'rename
                BlkTabRecObj.Name = SupExtDateTime.DateTimeKey(Nothing)

                'purge, erase if ok
                Dim ColTmp As New ObjectIdCollection
                ColTmp.Add(BlkTabRecObj.ObjectId)
                ' Database.Purge removes from the collection any id that is still referenced, so a
                ' count of 1 means nothing uses the block and it can be erased.
                DatBas.Purge(ColTmp)
                If ColTmp.Count = 1 Then BlkTabRecObj.Erase() Else BlkTabRecObj.Name = BlkNam

                'done
                TrnAct.Commit()

                'ok
                BlockPurgeX = (ColTmp.Count = 1)

            End Using

        End If

    End Function

    ''' <summary>
    ''' The clone is taken before Purge trims OidCol, so the return starts with every requested id.
    ''' For example, 5 ids in with 2 still in use gives 2 ids back.
    ''' </summary>
    Public Function BlockPurgeX(ByVal DatBas As Database, ByVal TrnAct As Transaction, ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) As ObjectIdCollection

        'purge methods do not work with block, hidden issues, use local function

        'clone object, new
        BlockPurgeX = OidCollectionCloneX(OidCol)

        'delete references if level 3
        If UseLev > 2 Then
            ' Only above level 2 are inserts of the listed blocks erased first. This lets the
            ' purge below treat those blocks as unreferenced.
            Dim BlkTabObj As BlockTable
            Dim BlkTabRecObj As BlockTableRecord
            Dim BlkTabRecOid As ObjectId
            Dim BlkTabRecEnm As BlockTableRecordEnumerator
            Dim BlkEntObj As Entity
            Dim BlkRefObj As BlockReference

            'get table
            BlkTabObj = DirectCast(TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False), BlockTable)

            'loop through table
            For Each BlkTabRecOid In BlkTabObj

                'get record
                BlkTabRecObj = DirectCast(TrnAct.GetObject(BlkTabRecOid, OpenMode.ForRead, False, True), BlockTableRecord)

                'get record enumerator
                BlkTabRecEnm = BlkTabRecObj.GetEnumerator

                'loop through entities
                Using BlkTabRecEnm
                    ' Every record is scanned, layouts included, and entities are opened even on
                    ' locked layers. This means inserts on locked layers are erased too.
                    While BlkTabRecEnm.MoveNext

                        'entity
                        BlkEntObj = DirectCast(TrnAct.GetObject(BlkTabRecEnm.Current, OpenMode.ForRead, False, True), Entity)

                        'test type
                        Using BlkEntObj

                            'test case insert
                            If TypeOf BlkEntObj Is BlockReference Then

                                'insert
                                BlkRefObj = DirectCast(BlkTabRecEnm.Current.GetObject(OpenMode.ForRead, False, True), BlockReference)

                                'test if block to be erased
                                If OidCol.Contains(BlkRefObj.BlockTableRecord) Then        'erase

                                    'upgrade
                                    BlkRefObj.UpgradeOpen()

                                    'erase
                                    BlkRefObj.Erase()

                                End If 'erase BlkRefObj

                            End If 'type

                        End Using 'dispose Ent

                    End While
                End Using 'dispose BlkTabRecEnm

            Next 'BlkTabRecOid

        End If

        'purge at using threshold of level 1 or 2
        DatBas.Purge(OidCol)

        'erase and update return collection
        Dim PurRecObj As BlockTableRecord
        ' After Purge, OidCol (the caller's own collection) holds only unreferenced records. Each
        ' is erased and dropped from the clone, so the returned collection keeps the ids that
        ' could not be purged.
        For Each ObjOid As ObjectId In OidCol
            PurRecObj = DirectCast(TrnAct.GetObject(ObjOid, OpenMode.ForWrite), BlockTableRecord)
            PurRecObj.Erase()
            BlockPurgeX.Remove(ObjOid)
        Next

    End Function

    ''' <summary>
    ''' Stays a 1x1 bitmap when the block has no preview icon.
    ''' </summary>
    Public Function BlockThumbX(ByVal BlkNam As String) As Bitmap

        'no image
        BlockThumbX = New Bitmap(1, 1)

        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction

            'get block
            Dim BlkTabObj As BlockTable = CType(DatBas.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            Dim BlkTabRecObj As BlockTableRecord = DirectCast(TrnAct.GetObject(BlkTabObj.Item(BlkNam), OpenMode.ForRead), BlockTableRecord)

            'get image
            If BlkTabRecObj.PreviewIcon IsNot Nothing Then BlockThumbX = BlkTabRecObj.PreviewIcon

        End Using ' transaction

    End Function

    ''' <summary>
    ''' Returns False without touching the drawing when either name fails IsValid.
    ''' </summary>
    Public Function BlockWriteX(ByVal BlkNam As String, ByVal FilNam As String) As Boolean

        'no failure
        If SupExtStrings.IsValid(BlkNam) = True AndAlso SupExtStrings.IsValid(FilNam) = True Then

            Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction

                'get block
                Dim BlkTabObj As BlockTable = CType(DatBas.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
                ' Wblock of one record builds a new database whose model space holds that block's
                ' contents.
                Dim BlkTabRecObj As BlockTableRecord = DirectCast(TrnAct.GetObject(BlkTabObj.Item(BlkNam), OpenMode.ForWrite), BlockTableRecord)

                'write and create
                Using BlkDatBas As Database = DatBas.Wblock(BlkTabRecObj.ObjectId)

                    'get preview image
                    If BlkTabRecObj.PreviewIcon IsNot Nothing Then BlkDatBas.ThumbnailBitmap = BlkTabRecObj.PreviewIcon

                    'zoom to block extents
                    DbZoomExtents(BlkDatBas)

                    'save
                    BlkDatBas.SaveAs(FilNam, DwgVersion.Current)

                End Using

                'ok
                BlockWriteX = True

            End Using 'transaction

        End If

    End Function

#End Region

#Region "Color"

    ''' <summary>
    ''' Encodes a color as one number. ByLayer gives 256, ByBlock gives 0, ACI gives the negated
    ''' index, and any other method gives the packed RGB value.
    ''' </summary>
    Public Function Color2Value(ByVal ColObj As Autodesk.AutoCAD.Colors.Color) As Long

        'return long or encapsulated type of value

        'get type of value
        Select Case ColObj.ColorMethod
            Case ColorMethod.ByLayer
                Color2Value = 256
            Case ColorMethod.ByBlock
                Color2Value = 0
            Case ColorMethod.ByAci
                ' ACI colors come back negative so they stay apart from the RGB values; index 7
                ' gives -7.
                Color2Value = -ColObj.ColorIndex
            Case Else
                ' RGB packs red into the low byte: RGB(10, 20, 30) = 10 + 20*256 + 30*65536 =
                ' 1971210.
                Color2Value = RGB(ColObj.Red, ColObj.Green, ColObj.Blue)
        End Select

    End Function

#End Region

End Module
