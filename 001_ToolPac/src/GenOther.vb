' Provides helpers for the active drawing's block table, colour conversion and raster image
' definitions. Most functions open their own transaction on the current document's database and
' return a plain value, list or bitmap. GetBlockRecordX and the collection overload of BlockPurgeX
' work inside the caller's transaction instead. BlockImageX gets its zoom window from
' BlockExtentsX, and the collection purge copies its input with OidCollectionCloneX. Colours pass
' between Teigha colour objects, a signed Long and text: a negative number is a colour index, and
' any other number is packed RGB.
Imports Teigha.DatabaseServices
Imports Teigha.BoundaryRepresentation
Imports Teigha.Colors
Imports Teigha.Geometry
Imports Teigha.GraphicsInterface
Imports Teigha.GraphicsSystem
Imports Teigha.LayerManager
Imports Teigha.MenuSystem
Imports Teigha.Runtime

Partial Public Module GenOther
    '
    Private BakDat As ResultBuffer
    '
#Region "Block"
    ''' <summary>
    ''' Resolves a space name to its block record, opened in OpnMod (write by default) through the
    ''' caller's transaction. Returns Nothing when no block or layout matches.
    ''' </summary>
    Public Function GetBlockRecordX(ByRef DatBas As Database,
                                    ByRef TrnAct As Transaction,
                                    ByVal SpcNam As String,
                                     Optional ByVal OpnMod As OpenMode = OpenMode.ForWrite) As BlockTableRecord
        '
        '   Returns the block record based on the required space name - if it exists
        '
        GetBlockRecordX = Nothing
        '
        Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead, False)
        Dim ObjBlk As BlockTableRecord
        Dim ObjLay As Teigha.DatabaseServices.Layout
        Dim OidRcd As ObjectId
        '
        Dim BlkOid As ObjectId = ObjectId.Null
        ' The special names "Model", "Paper", "Current" and "" are matched case-sensitively. So
        ' "model" goes to the loop below, where it still matches the model-space layout by its
        ' layout name.
        Select Case SpcNam
            Case "Model" : BlkOid = SymbolUtilityServices.GetBlockModelSpaceId(DatBas)
            Case "Paper" : BlkOid = SymbolUtilityServices.GetBlockPaperSpaceId(DatBas)
            Case "Current", "" : BlkOid = DatBas.CurrentSpaceId
            Case Else
                ' The first record whose name matches without regard to case wins. Ordinary blocks
                ' are compared by block name, and layout blocks by the name of their layout.
                For Each OidRcd In BlkTbl
                    ObjBlk = TrnAct.GetObject(OidRcd, OpenMode.ForRead)
                    '
                    If Not ObjBlk.IsLayout Then
                        If ObjBlk.Name.ToUpper <> SpcNam.ToUpper Then Continue For
                        BlkOid = ObjBlk.ObjectId
                        Exit For
                    Else
                        ' For a layout block the layout's own name is used, so "Layout1" finds the
                        ' paper-space record behind that layout rather than a record called
                        ' "*Paper_Space0".
                        ObjLay = TrnAct.GetObject(ObjBlk.LayoutId, OpenMode.ForRead)
                        If ObjLay.LayoutName.ToUpper <> SpcNam.ToUpper Then Continue For
                        BlkOid = ObjBlk.ObjectId
                        Exit For
                    End If
                Next
        End Select
        '
        If Not BlkOid.IsNull Then GetBlockRecordX = TrnAct.GetObject(BlkOid, OpnMod)
        '
    End Function
    ''' <summary>
    ''' Builds a separate collection with the same ids, so that adding to or removing from the copy
    ''' leaves OidCol as it was. BlockPurgeX relies on this because Purge shrinks the collection it
    ''' is given.
    ''' </summary>
    Public Function OidCollectionCloneX(ByVal OidCol As ObjectIdCollection) As ObjectIdCollection
        '
        Dim ResCol As New ObjectIdCollection
        '
        For Each ObjOid As ObjectId In OidCol
            ResCol.Add(ObjOid)
        Next
        '
        Return ResCol
        '
    End Function
    ''' <summary>
    ''' Returns True only when the name was not already in the table and the new empty record was
    ''' committed. An existing name leaves the drawing untouched and returns False.
    ''' </summary>
    Public Function BlockAddX(ByVal BlkNam As String) As Boolean
        '
        '   Add a new blank block with the specified name
        '
        BlockAddX = False
        '
        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
        '
        Using (TrnAct)
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
            Dim BlkRcd As BlockTableRecord
            If Not BlkTbl.Has(BlkNam) Then
                BlkRcd = New BlockTableRecord
                Using BlkRcd
                    BlkRcd.Name = BlkNam
                    BlkTbl.Add(BlkRcd)
                    TrnAct.AddNewlyCreatedDBObject(BlkRcd, True)
                    ' The commit is inside the Has branch, so when the name already exists the
                    ' transaction is disposed without a commit.
                    TrnAct.Commit()
                    BlockAddX = True
                End Using
            End If
        End Using
        '
    End Function
    ''' <summary>
    ''' Adds an empty block named with the anonymous "*U" prefix. Returns the name the record
    ''' carries after being added to the table.
    ''' </summary>
    Public Function BlockAddAnonX() As String
        '
        '   Adds a new anonymous block to the block table and returns its name
        '
        BlockAddAnonX = ""
        '
        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
        '
        Using TrnAct
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
            Using BlkRcd As New BlockTableRecord
                BlkRcd.Name = "*U"
                BlkTbl.Add(BlkRcd)
                TrnAct.AddNewlyCreatedDBObject(BlkRcd, True)
                ' The name is read back after Add rather than returning "*U", so the caller gets
                ' the name the block table now holds.
                BlockAddAnonX = BlkRcd.Name
                TrnAct.Commit()
            End Using
        End Using
        '
        Exit Function
        '
    End Function
    ''' <summary>
    ''' Collects the tag of every attribute definition in the named block's definition, upper-cased,
    ''' in definition order. Entities that are not attribute definitions are skipped.
    ''' </summary>
    Public Function BlockAttrTagsX(ByVal SrcBlk As String) As List(Of String)
        '
        '   Returns a list of tag names of a specified block
        '
        BlockAttrTagsX = New List(Of String)
        '
        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
        '
        Using TrnAct
            '
            '   get the block
            '
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim BlkTblRcd As BlockTableRecord = TrnAct.GetObject(BlkTbl(SrcBlk), OpenMode.ForRead)
            '
            For Each Oid As ObjectId In BlkTblRcd
                Dim Obj As Entity = TrnAct.GetObject(Oid, OpenMode.ForRead)
                If TypeOf Obj Is AttributeDefinition Then
                    Dim AttDef As AttributeDefinition = Obj
                    ' Tags are upper-cased, so callers must compare against upper-case text. A tag
                    ' defined twice appears twice.
                    BlockAttrTagsX.Add(AttDef.Tag.ToUpper)
                End If
            Next
        End Using
        '
    End Function
    ''' <summary>
    ''' Finds the attribute definition whose tag matches TagNam without regard to case and returns
    ''' its default text. Returns "" when no definition matches.
    ''' </summary>
    Public Function BlockAttrDefaultX(ByVal SrcBlk As String, ByVal TagNam As String) As String
        '
        '   Returns the default value of the attribute within a named block
        '
        BlockAttrDefaultX = ""
        '
        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
        '
        Using TrnAct
            '
            '   get the block
            '
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim BlkTblRcd As BlockTableRecord = TrnAct.GetObject(BlkTbl(SrcBlk), OpenMode.ForRead)
            '
            For Each Oid As ObjectId In BlkTblRcd
                Dim Obj As Entity = TrnAct.GetObject(Oid, OpenMode.ForRead)
                If TypeOf Obj Is AttributeDefinition Then
                    ' The loop does not stop at the first match, so if two definitions share the
                    ' tag, the text of the last one read is returned.
                    Using AttDef As AttributeDefinition = Obj
                        If AttDef.Tag.ToUpper = TagNam.ToUpper Then BlockAttrDefaultX = AttDef.TextString
                    End Using
                End If
            Next
        End Using
        '
    End Function
    Public Function BlockDescGetX(ByVal SrcBlk As String) As String
        '
        '   Returns the description of the specified block's definition
        '
        BlockDescGetX = ""
        '
        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
        '
        Using TrnAct
            '
            '   get the block
            '
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim BlkTblRcd As BlockTableRecord
            ' Has is checked first, so an unknown block name returns "" rather than looking up a
            ' missing record.
            If BlkTbl.Has(SrcBlk) Then
                BlkTblRcd = TrnAct.GetObject(BlkTbl(SrcBlk), OpenMode.ForRead)
                BlockDescGetX = BlkTblRcd.Comments
            End If
            '
        End Using
    End Function
    ''' <summary>
    ''' Builds the 2D box around a block's contents by merging the box of each entity, found through
    ''' its handle by ObjBoundingBoxX. Index 0 of the result is the lower-left corner and index 1 is
    ''' the upper-right corner. BlockImageX depends on that order. Z is not set.
    ''' </summary>
    Public Function BlockExtentsX(ByVal BlkNam As String) As List(Of GenTypeDef.PointXYZ)
        '
        '   Returns a list of points corresponding to the bottom left and top right corners of the
        '   smallest box that surrounds the content of the defined block.
        '
        BlockExtentsX = New List(Of GenTypeDef.PointXYZ)
        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        '
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim BlkTblRcd As BlockTableRecord = TrnAct.GetObject(BlkTbl(BlkNam), OpenMode.ForRead, False)
            ' The maximum starts at Double.MinValue and the minimum at Double.MaxValue, so the
            ' first entity's box replaces both. An empty block returns these starting values
            ' unchanged, with the "lower-left" point larger than the "upper-right" one.
            Dim MaxPnt As New GenTypeDef.PointXYZ With {.X = Double.MinValue, .Y = Double.MinValue}
            Dim MinPnt As New GenTypeDef.PointXYZ With {.X = Double.MaxValue, .Y = Double.MaxValue}
            Dim LwrLft As New GenTypeDef.PointXYZ
            Dim UpRght As New GenTypeDef.PointXYZ
            ' Example: entity boxes (0,0)-(2,1) and (1,-1)-(3,0) merge to the corners (0,-1) and
            ' (3,1).
            For Each ObjOid As ObjectId In BlkTblRcd
                '
                ObjBoundingBoxX(ObjOid.Handle.Value, LwrLft, UpRght)
                '
                MinPnt.X = Math.Min(MinPnt.X, LwrLft.X)
                MaxPnt.X = Math.Max(MaxPnt.X, UpRght.X)
                MinPnt.Y = Math.Min(MinPnt.Y, LwrLft.Y)
                MaxPnt.Y = Math.Max(MaxPnt.Y, UpRght.Y)
                '
            Next
            '
            BlockExtentsX.Add(MinPnt)
            BlockExtentsX.Add(MaxPnt)
            '
        End Using
    End Function
    ''' <summary>
    ''' Renders the block off-screen into a UseWid by UseHgt bitmap. The view is zoomed to the
    ''' block's extents and then by ZomFac, so a factor below 1 leaves a margin around the drawing.
    ''' </summary>
    Public Function BlockImageX(ByVal BlkNam As String, ByVal UseWid As Integer, ByVal UseHgt As Integer,
                                Optional ByVal ZomFac As Double = 0.95) As System.Drawing.Bitmap
        '
        '   Take the given Block and update thumbnail, having fitted it into rectangle
        '   UseWid and UseHgt. If ZomFac is specified, then zoom to that fraction to avoid
        '   the side of the work being flush with the edge of the image
        '
        BlockImageX = New System.Drawing.Bitmap(1, 1)
        ' The extents are taken before this method's transaction starts, because BlockExtentsX
        ' opens and closes its own transaction.
        Dim BlkRng As List(Of GenTypeDef.PointXYZ) = BlockExtentsX(BlkNam)
        '
        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
        '
        Using TrnAct
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim BlkRcd As BlockTableRecord = TrnAct.GetObject(BlkTbl(BlkNam), OpenMode.ForRead)
            '
            '   Calculate rectangle definition
            '
            Dim ImgSiz As New System.Drawing.Rectangle(0, 0, UseWid, UseHgt)
            Dim GrfMgr As Bricscad.GraphicsSystem.Manager = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.GraphicsManager
            '
            '   Currently set up to support Bricscad
            '
            Using GrfDev As Device = GrfMgr.CreateAutoCADOffScreenDevice
            Using GrfMod As Teigha.GraphicsSystem.Model = GrfMgr.CreateAutoCADModel
            '
            Using GrfVew As Teigha.GraphicsSystem.View = GrfMgr.CreateAutoCADView(BlkRcd)
                ' The device is sized one pixel larger in each direction than the snapshot
                ' rectangle ImgSiz.
                GrfDev.OnSize(New System.Drawing.Size(UseWid + 1, UseHgt + 1))
                GrfDev.Add(GrfVew)
                GrfDev.Update()
                '
                GrfVew.Add(BlkRcd, GrfMod)
                ' Zooms to the corners from BlockExtentsX, which rests on index 0 being lower-left
                ' and index 1 upper-right.
                GrfVew.ZoomExtents(GenTypeDef.XYZ2P3D(BlkRng(0)), GenTypeDef.XYZ2P3D(BlkRng(1)))
                '
                '   Zoom out a touch
                '
                GrfVew.Zoom(ZomFac)
                ' The returned bitmap replaces the 1x1 placeholder made at the start.
                BlockImageX = GrfVew.GetSnapshot(ImgSiz)
                ' The view is emptied and detached from the device before the Using blocks dispose
                ' the view, model and device.
                GrfVew.EraseAll()
                GrfDev.Erase(GrfVew)
            End Using
            End Using
            End Using
            '
            TrnAct.Commit()
        End Using
        '
    End Function
    ''' <summary>
    ''' Walks every non-layout block record and keeps its name unless one of the exclusion rules
    ''' below applies. Names are returned in block-table order.
    ''' </summary>
    Public Function BlockListX(ByVal IncXrf As Boolean,
                               Optional ByVal AttReq As Boolean = False) As List(Of String)
        '
        '   Returns a list of the names of the blocks in the drawing. If IncXrf is set to true
        '   then the returned list will include external and overlay references. If AttReq is set
        '   to true, then only those blocks that have attributes will be returned.
        '
        BlockListX = New List(Of String)
        '
        '   get access to the drawing's block table
        '
        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
        Using TrnAct
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim BlkRcd As BlockTableRecord
            Dim DoAdd As Boolean
            '
            For Each Oid As ObjectId In BlkTbl
                '
                '   get the next block
                '
                BlkRcd = TrnAct.GetObject(Oid, OpenMode.ForRead)
                If Not BlkRcd.IsLayout Then
                    DoAdd = True
                    ' Each test only sets DoAdd to False, so the first rule that matches decides.
                    ' For example, "*U5" is dropped unless it is a dynamic block, while an xref is
                    ' dropped only when IncXrf is False.
                    If BlkRcd.Name.ToUpper.StartsWith("A$C") Then
                        '
                        '   anonymous blocks to exclude
                        '
                        DoAdd = False
                    ElseIf BlkRcd.Name.ToUpper = "ADCADD_ZZ" Then
                        '
                        '   Bricscad hidden block
                        '
                        DoAdd = False
                    ElseIf BlkRcd.Name.StartsWith("*") AndAlso Not BlkRcd.IsDynamicBlock Then
                        '
                        '   anonymous blocks
                        '
                        DoAdd = False
                    ElseIf Not IncXrf AndAlso BlkRcd.IsFromExternalReference Then
                        '
                        '   xrefs if they are not wanted
                        '
                        DoAdd = False
                    ElseIf Not IncXrf AndAlso BlkRcd.IsFromOverlayReference Then
                        '
                        '   overlays if they are not wanted
                        '
                        DoAdd = False
                    ElseIf AttReq AndAlso Not BlkRcd.HasAttributeDefinitions Then
                        '
                        ' must have attributes
                        '
                        DoAdd = False
                    End If
                    '
                    '   add it if it is OK
                    '
                    If DoAdd Then BlockListX.Add(BlkRcd.Name)
                End If
            Next
        End Using
    End Function
    ''' <summary>
    ''' Purges one named block. Returns True only when the purge kept the record and it was erased
    ''' and committed. Otherwise the result is False.
    ''' </summary>
    Public Function BlockPurgeX(ByVal BlkNam As String) As Boolean
        '
        '   Purges the specified block from the drawing, if it is there and it can be purged
        '
        BlockPurgeX = Nothing
        ' Names that fail SupExtStrings.IsValid skip all work, and the result stays False.
        If SupExtStrings.IsValid(BlkNam) Then
            Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Using TrnAct
                Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
                Dim BlkRcd As BlockTableRecord = TrnAct.GetObject(BlkTbl(BlkNam), OpenMode.ForWrite)
                '
                '   Change the block name so purge comes back with it
                '
                BlkRcd.Name = DateTimeKey(Nothing)
                '
                '   include the new name and purge
                '
                Dim BlkLst As New ObjectIdCollection
                BlkLst.Add(BlkRcd.ObjectId)
                ' Database.Purge removes from BlkLst any id that cannot be purged. A count still
                ' at 1 therefore means the renamed block is free to erase.
                DatBas.Purge(BlkLst)
                ' When the block is still referenced, no commit happens, so disposing the
                ' transaction also undoes the rename above.
                If BlkLst.Count = 1 Then
                    BlkRcd.Erase()
                    TrnAct.Commit()
                    BlockPurgeX = True
                End If
            End Using
            '
        End If
    End Function
    ''' <summary>
    ''' Works inside the caller's transaction and does not commit. OidCol is shrunk in place by
    ''' Purge, and the returned copy holds the ids that were not purged. Example: given A, B and C,
    ''' where Purge leaves A and C, then A and C are erased and only B is returned.
    ''' </summary>
    Public Function BlockPurgeX(ByVal DatBas As Database,
                                ByVal TrnAct As Transaction,
                                ByVal OidCol As ObjectIdCollection,
                                ByVal UseLev As Integer) As ObjectIdCollection
        '
        '   purges the specified collection of block table records from the specified
        '   database. If the purge level is set above 2 then any references to these
        '   blocks - visible and otherwise - are erased prior to purging.
        '
        '   An updated collection will be returned, without the blocks that were purged.
        '
        '   First, copy the collection of objects to be purged
        '
        Dim ResCol As ObjectIdCollection = OidCollectionCloneX(OidCol)
        '
        '   Now we check to see if we should erase any references to the blocks
        '
        If UseLev > 2 Then
            ' At levels above 2, every block reference whose definition is in OidCol is erased
            ' first, in every block record including the layout spaces. This lets Purge treat
            ' those definitions as unused.
            Dim BlkTbl As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)
            Dim BlkRcd As BlockTableRecord
            Dim ObjOid As ObjectId
            Dim ObjEnt As Entity
            Dim InsBlk As BlockReference
            Dim BlkOid As ObjectId
            For Each BlkOid In BlkTbl
                ' The last True argument opens erased records and entities as well, so erased
                ' items are included in the scan.
                BlkRcd = TrnAct.GetObject(BlkOid, OpenMode.ForRead, False, True)
                For Each ObjOid In BlkRcd
                    ObjEnt = TrnAct.GetObject(ObjOid, OpenMode.ForRead, False, True)
                    Using ObjEnt
                        If TypeOf ObjEnt Is BlockReference Then
                            InsBlk = ObjOid.GetObject(OpenMode.ForRead, False, True)
                            ' The test uses the whole OidCol, before Purge has removed anything
                            ' from it.
                            If OidCol.Contains(InsBlk.BlockTableRecord) Then
                                InsBlk.UpgradeOpen()
                                InsBlk.Erase()
                            End If
                        End If
                    End Using
                Next
            Next
        End If
        '
        '   Do the purge - note that agian we have to go around the sitter for the 
        '   purge collection
        '
        Dim PrgOid As ObjectId
        ' After this call OidCol holds only the purgeable ids. It is the caller's own collection,
        ' which is why ResCol was copied first.
        DatBas.Purge(OidCol)
        ' Each id left by Purge is erased and removed from ResCol, so ResCol ends up holding only
        ' the blocks that could not be purged.
        For Each PrgOid In OidCol
            Dim PrgBlk As BlockTableRecord = TrnAct.GetObject(PrgOid, OpenMode.ForWrite)
            PrgBlk.Erase()
            ResCol.Remove(PrgOid)
        Next
        '
        Return ResCol
        '
    End Function
    ''' <summary>
    ''' Returns the block's preview icon, or a 1x1 bitmap when the record has no icon.
    ''' </summary>
    Public Function BlockThumbX(ByVal BlkNam As String) As System.Drawing.Bitmap
        '
        '   Returns the thumbnail from a block as a bitmap
        '
        BlockThumbX = New System.Drawing.Bitmap(1, 1)
        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
        Using TrnAct
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim BlkRcd As BlockTableRecord = TrnAct.GetObject(BlkTbl(BlkNam), OpenMode.ForRead)
            ' A missing icon leaves the 1x1 placeholder in place, so callers never receive Nothing
            ' from this check.
            If BlkRcd.PreviewIcon IsNot Nothing Then BlockThumbX = BlkRcd.PreviewIcon
        End Using
    End Function
    ''' <summary>
    ''' Writes the named block out as a separate drawing file in the current DWG format, carrying
    ''' over its preview icon as the file's thumbnail. Returns False when either name fails
    ''' SupExtStrings.IsValid.
    ''' </summary>
    Public Function BlockWriteX(ByVal BlkNam As String, ByVal FilNam As String) As Boolean
        '
        '   Copies the thumbnail of the given block, then saves that block as a file of the
        '   given name. If the names are not valid, the function returns FALSE, otherwise
        '   if it completes succesfully, it returns TRUE.
        '
        BlockWriteX = Nothing
        '
        '   Nothing to do if we do not have useful data
        '
        If SupExtStrings.IsValid(BlkNam) AndAlso SupExtStrings.IsValid(FilNam) Then
            Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Using TrnAct
                Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
                ' Wblock with the record's id gives a new in-memory database holding that block's
                ' contents.
                Dim BlkRcd As BlockTableRecord = TrnAct.GetObject(BlkTbl(BlkNam), OpenMode.ForWrite)
                '
                '   Start a new drawing
                '
                Dim NewBas As Database = DatBas.Wblock(BlkRcd.ObjectId)
                '
                Using NewBas
                    ' The thumbnail is copied before DbZoomExtents and SaveAs, so the saved file
                    ' includes it.
                    If BlkRcd.PreviewIcon IsNot Nothing Then NewBas.ThumbnailBitmap = BlkRcd.PreviewIcon
                    DbZoomExtents(NewBas)
                    NewBas.SaveAs(FilNam, DwgVersion.Current)
                End Using
                '
                BlockWriteX = True
                '
            End Using
        End If
    End Function
#End Region
    '
#Region "Colour"
    ''' <summary>
    ''' Packs a Teigha colour into one Long. By-layer and by-block map to the module constants
    ''' ColorByLayer and ColorByBlock.
    ''' </summary>
    Public Function Color2Value(ByVal ColObj As Teigha.Colors.Color) As Long
        '
        '   Returns the integer value of the supplied color object
        '
        Select Case ColObj.ColorMethod
            Case ColorMethod.ByLayer : Return ColorByLayer
            Case ColorMethod.ByBlock : Return ColorByBlock
            ' Index colours are stored negated, so index 1 becomes -1. Value2Color reads any value
            ' from -255 to -1 back as an index.
            Case ColorMethod.ByAci : Return -ColObj.ColorIndex
            ' RGB() puts red in the lowest byte, so red 255, green 128, blue 0 becomes 255 +
            ' 128*256 = 33023.
            Case Else : Return RGB(ColObj.Red, ColObj.Green, ColObj.Blue)
        End Select
    End Function
    ''' <summary>
    ''' Converts a Long from Color2Value back into a Teigha colour: 0 becomes by-block, -1 to -255
    ''' become index colours, and everything else is read as packed RGB.
    ''' </summary>
    Public Function Value2Color(ByVal ColNum As Long) As Teigha.Colors.Color
        '
        '   Returns the color object value of the supplied longinteger
        '
        Value2Color = New Teigha.Colors.Color
        '
        If ColNum = 0 Then
            ' Zero is taken as by-block, with index 0.
            Value2Color = Teigha.Colors.Color.FromColorIndex(ColorMethod.ByBlock, 0)
        ElseIf ColNum = 0 Then
            Value2Color = Teigha.Colors.Color.FromColorIndex(ColorMethod.ByAci, 0)
        ElseIf ColNum = ColorByLayer Then
            Value2Color = Teigha.Colors.Color.FromColorIndex(ColorMethod.ByAci, ColorByLayer)
        ElseIf ColNum > -256 AndAlso ColNum < 0 Then
            ' Example: -5 becomes colour index 5.
            Value2Color = Teigha.Colors.Color.FromColorIndex(ColorMethod.ByAci, CShort(Math.Abs(ColNum)))
        Else
            ' Other values are made positive first, so -256 is read as 256. That gives 0 in the
            ' lowest byte, 1 in the next byte and 0 in the third.
            Dim TmpNum As Long = Math.Abs(ColNum)
            Dim BluVal As Byte = CByte(TmpNum Mod CLng(256))
            TmpNum = TmpNum \ CLng(256)
            Dim GrnVal As Byte = CByte(TmpNum Mod CLng(256))
            TmpNum = TmpNum \ CLng(256)
            Dim RedVal As Byte = CByte(TmpNum Mod CLng(256))
            ' The lowest byte goes in as FromRgb's first argument, which is where RGB() put red.
            ' Example: 33023 gives 255, 128 and 0, so the colour round-trips from Color2Value.
            Value2Color = Teigha.Colors.Color.FromRgb(BluVal, GrnVal, RedVal)
        End If
        '
        Exit Function
        '
    End Function
    ''' <summary>
    ''' Same decoding as Value2Color, but returns a System.Drawing colour. Here 0 maps to index
    ''' colour 7 instead of by-block.
    ''' </summary>
    Public Function Value2System(ByVal ColNum As Long) As System.Drawing.Color
        '
        '   Returns the color value of the supplied longinteger ion terms of the .net Drawing namespace
        '
        Value2System = New System.Drawing.Color
        '
        If ColNum = 0 Then
            ' Zero is shown as colour index 7 and not as by-block, because a System.Drawing colour
            ' cannot say "by block".
            Value2System = Teigha.Colors.Color.FromColorIndex(ColorMethod.ByAci, 7).ColorValue
        ElseIf ColNum = 0 Then
            Value2System = Teigha.Colors.Color.FromColorIndex(ColorMethod.ByAci, 0).ColorValue
        ElseIf ColNum = ColorByLayer Then
            Value2System = Teigha.Colors.Color.FromColorIndex(ColorMethod.ByAci, ColorByLayer).ColorValue
        ElseIf ColNum > -256 AndAlso ColNum < 0 Then
            Value2System = Teigha.Colors.Color.FromColorIndex(ColorMethod.ByAci, CShort(Math.Abs(ColNum))).ColorValue
        Else
            Dim TmpNum As Long = Math.Abs(ColNum)
            Dim BluVal As Byte = CByte(TmpNum Mod CLng(256))
            TmpNum = TmpNum \ CLng(256)
            Dim GrnVal As Byte = CByte(TmpNum Mod CLng(256))
            TmpNum = TmpNum \ CLng(256)
            Dim RedVal As Byte = CByte(TmpNum Mod CLng(256))
            ' FromArgb with three values takes red, green and blue, so the lowest byte again
            ' becomes red. Example: 33023 gives red 255, green 128, blue 0.
            Value2System = System.Drawing.Color.FromArgb(BluVal, GrnVal, RedVal)
        End If
        '
        Exit Function
        '
    End Function
    ''' <summary>
    ''' Turns the packed Long into text. Index colours become their number, and RGB values become
    ''' "RGB:" followed by three zero-padded components.
    ''' </summary>
    Public Function Value2String(ByVal ColNum As Long) As String
        '
        '   Returns the natural text value of the supplied longinteger
        '
        If ColNum = 0 Then
            ' Zero is written as "7", matching Value2System's choice of index 7.
            Value2String = "7"
        ElseIf ColNum = 0 Then
            Value2String = "0"
        ElseIf ColNum = ColorByLayer Then
            Value2String = "256"
        ElseIf ColNum > -256 AndAlso ColNum < 0 Then
            Value2String = CStr(Math.Abs(ColNum))
        Else
            Dim TmpNum As Long = Math.Abs(ColNum)
            Dim BluVal As Byte = CByte(TmpNum Mod CLng(256))
            TmpNum = TmpNum \ CLng(256)
            Dim GrnVal As Byte = CByte(TmpNum Mod CLng(256))
            TmpNum = TmpNum \ CLng(256)
            Dim RedVal As Byte = CByte(TmpNum Mod CLng(256))
            ' The components are written lowest byte first, which is red for RGB() values.
            ' Example: 33023 gives "RGB:255,128,000".
            Value2String = "RGB:" _
                           & Format(BluVal, "000") & "," _
                           & Format(GrnVal, "000") & "," _
                           & Format(RedVal, "000")
        End If
        '
        Exit Function
        '
    End Function
#End Region
    '
#Region "Images"
    ''' <summary>
    ''' Returns the names under which raster image definitions are stored in the drawing's image
    ''' dictionary, in dictionary order.
    ''' </summary>
    Public Function RasterListX(ByVal IncXrf As Boolean) As List(Of String)
        '
        RasterListX = New List(Of String)
        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        '
        Dim ImgDefOid As ObjectId
        Dim ImgDictXX As DBDictionary
        '
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            ' GetImageDictionary gives a null id when the drawing has no image dictionary, and the
            ' list then stays empty.
            ImgDefOid = Teigha.DatabaseServices.RasterImageDef.GetImageDictionary(DatBas)
            If Not ImgDefOid.IsNull Then
                ImgDictXX = TrnAct.GetObject(ImgDefOid, OpenMode.ForRead)
                If ImgDictXX.Count > 0 Then
                    ' Each key is the name that image definition is stored under in the
                    ' dictionary.
                    For Each DicEnt As System.Collections.DictionaryEntry In ImgDictXX
                        RasterListX.Add(DicEnt.Key.ToString)
                    Next
                End If
            End If
        End Using
        '
        Exit Function
        '
    End Function
#End Region
    '
End Module
