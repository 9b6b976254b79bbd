' Helpers that create, query, render, export and purge block definitions in the active drawing's
' block table, plus two converters between AutoCAD color objects and a single Long. Most methods
' start their own transaction on the active document's database, look up a block table record by
' name, and read it or change it. GetBlockRecordX and the four-argument BlockPurgeX instead work
' inside a transaction the caller passes in. BlockImageX calls BlockExtentsX first to get the area
' it zooms to. BlockPurgeX's overload relies on OidCollectionCloneX so that the list it returns
' stays apart from the one Purge narrows. Color2Value and Value2Color share one encoding: zero for
' by-block, negative numbers for color indexes, and VB RGB packing for true colors.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Module GenOther

    '=== Functions from GenBlocks ==============================================================================

    Public Function GetBlockRecordX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal SpcNam As String, Optional ByVal OpnMod As OpenMode = OpenMode.ForWrite) As BlockTableRecord
        '-----------------------------------------------------------------------#
        '  Returns the block record of a space, layout or block by name.        #
        '-----------------------------------------------------------------------#
        '
        Dim BlkTbl As BlockTable
        ' Stays ObjectId.Null unless a branch below finds a record, and a null id makes the
        ' function return Nothing.
        Dim UseOid As ObjectId
        '
        BlkTbl = DatBas.BlockTableId.GetObject(OpenMode.ForRead, False)
        UseOid = ObjectId.Null
        '
        Select Case SpcNam
            ' The keywords "Model" and "Paper" are compared exactly, so "model" in lower case
            ' drops into the name search instead.
            Case "Model"
                UseOid = SymbolUtilityServices.GetBlockModelSpaceId(DatBas)
            Case "Paper"
                UseOid = SymbolUtilityServices.GetBlockPaperSpaceId(DatBas)
            ' An empty name means the same as "Current": the space that is active in this
            ' database.
            Case "Current", ""
                UseOid = DatBas.CurrentSpaceId
            Case Else
                ' Layout records are matched by their layout name, such as the one shown on a
                ' layout tab, while ordinary blocks are matched by block name; both comparisons
                ' ignore case. The first match ends the loop.
                For Each BlkOid As ObjectId In BlkTbl
                    Dim BlkRec As BlockTableRecord = TrnAct.GetObject(BlkOid, OpenMode.ForRead)
                    If Not BlkRec.IsLayout Then
                        If BlkRec.Name.ToUpper = SpcNam.ToUpper Then
                            UseOid = BlkRec.ObjectId
                            Exit For
                        End If
                    Else
                        ' The record's own name is not compared here, so a layout can only be
                        ' found by its layout name.
                        If CType(TrnAct.GetObject(BlkRec.LayoutId, OpenMode.ForRead), Layout).LayoutName.ToUpper = SpcNam.ToUpper Then
                            UseOid = BlkRec.ObjectId
                            Exit For
                        End If
                    End If
                Next
        End Select
        '
        If UseOid.IsNull Then Return Nothing
        ' Only the found record is opened in the caller's mode, which is ForWrite by default, so
        ' the caller's transaction must still be open.
        Return TrnAct.GetObject(UseOid, OpnMod)
    End Function
    ''' <summary>
    ''' BlockPurgeX uses this copy so it can remove purged ids from its result while Purge narrows
    ''' the caller's collection in place.
    ''' </summary>
    Public Function OidCollectionCloneX(ByVal OidCol As ObjectIdCollection) As ObjectIdCollection
        '-----------------------------------------------------------------------#
        '  Returns a copy of an object id collection.                           #
        '-----------------------------------------------------------------------#
        '
        Dim NewCol As New ObjectIdCollection
        For Each UseOid As ObjectId In OidCol
            NewCol.Add(UseOid)
        Next
        Return NewCol
    End Function
    ''' <summary>
    ''' Returns True only when a new record was created. If the name already exists, the transaction
    ''' is disposed without a commit and the result is False.
    ''' </summary>
    Public Function BlockAddX(ByVal BlkNam As String) As Boolean
        '-----------------------------------------------------------------------#
        '  Adds an empty block definition if it does not exist.                 #
        '-----------------------------------------------------------------------#
        '
        Dim BlkAdd As Boolean = False
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()
            ' BlockTableId.GetObject opens the table through the top transaction, which is the one
            ' just started.
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
            If Not BlkTbl.Has(BlkNam) Then
                Using BlkRec As New BlockTableRecord
                    BlkRec.Name = BlkNam
                    BlkTbl.Add(BlkRec)
                    ' Registering the record with the transaction makes the commit write it. The
                    ' commit comes before the return inside the Using blocks, so it happens before
                    ' disposal.
                    TrnAct.AddNewlyCreatedDBObject(BlkRec, True)
                    TrnAct.Commit()
                    BlkAdd = True
                    Return BlkAdd
                End Using
            End If
        End Using
        ' This return is reached only when the name was already in the table.
        Return BlkAdd
    End Function
    ''' <summary>
    ''' The placeholder name "*U" makes the block table assign a unique anonymous name when the
    ''' record is added. The caller gets that assigned name back, not "*U".
    ''' </summary>
    Public Function BlockAddAnonX() As String
        '-----------------------------------------------------------------------#
        '  Adds an anonymous block definition and returns its name.             #
        '-----------------------------------------------------------------------#
        '
        Dim BlkNam As String = ""
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
            Using BlkRec As New BlockTableRecord
                BlkRec.Name = "*U"
                BlkTbl.Add(BlkRec)
                TrnAct.AddNewlyCreatedDBObject(BlkRec, True)
                ' The name is read after Add because that is when the generated name exists.
                BlkNam = BlkRec.Name
                TrnAct.Commit()
                Return BlkNam
            End Using
        End Using
        Return BlkNam
    End Function
    ''' <summary>
    ''' Tags are upper-cased and listed in definition order, and duplicates are kept. The name must
    ''' exist, because the block table indexer fails on an unknown key.
    ''' </summary>
    Public Function BlockAttrTagsX(ByVal SrcBlk As String) As List(Of String)
        '-----------------------------------------------------------------------#
        '  Returns the attribute tags of a block definition.                    #
        '-----------------------------------------------------------------------#
        '
        Dim TagLst As New List(Of String)
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()
            Dim BlkTbl As BlockTable
            Dim BlkRec As BlockTableRecord
            BlkTbl = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            BlkRec = TrnAct.GetObject(BlkTbl(SrcBlk), OpenMode.ForRead)
            ' Only AttributeDefinition entities count; other entities in the definition are
            ' skipped.
            For Each EntOid As ObjectId In BlkRec
                Dim UseEnt As Entity = TrnAct.GetObject(EntOid, OpenMode.ForRead)
                If TypeOf UseEnt Is AttributeDefinition Then
                    Dim AttDef As AttributeDefinition = UseEnt
                    TagLst.Add(AttDef.Tag.ToUpper)
                End If
            Next
            Return TagLst
        End Using
        Return TagLst
    End Function
    ''' <summary>
    ''' The tag match ignores case. If several definitions carry the tag, the last one wins; if none
    ''' does, an empty string is returned.
    ''' </summary>
    Public Function BlockAttrDefaultX(ByVal SrcBlk As String, ByVal TagNam As String) As String
        '-----------------------------------------------------------------------#
        '  Returns the default value of an attribute in a block definition.     #
        '-----------------------------------------------------------------------#
        '
        Dim DefVal As String = ""
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()
            Dim BlkTbl As BlockTable
            Dim BlkRec As BlockTableRecord
            BlkTbl = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            BlkRec = TrnAct.GetObject(BlkTbl(SrcBlk), OpenMode.ForRead)
            For Each EntOid As ObjectId In BlkRec
                Dim UseEnt As Entity = TrnAct.GetObject(EntOid, OpenMode.ForRead)
                If TypeOf UseEnt Is AttributeDefinition Then
                    Using AttDef As AttributeDefinition = UseEnt
                        If AttDef.Tag.ToUpper = TagNam.ToUpper Then
                            DefVal = AttDef.TextString
                        End If
                    End Using
                End If
            Next
            Return DefVal
        End Using
        Return DefVal
    End Function
    ''' <summary>
    ''' Unlike the other lookups here, an unknown name is checked with Has and yields an empty
    ''' string instead of failing.
    ''' </summary>
    Public Function BlockDescGetX(ByVal SrcBlk As String) As String
        '-----------------------------------------------------------------------#
        '  Returns the description of a block definition.                       #
        '-----------------------------------------------------------------------#
        '
        Dim BlkDsc As String = ""
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            If BlkTbl.Has(SrcBlk) Then
                BlkDsc = CType(TrnAct.GetObject(BlkTbl(SrcBlk), OpenMode.ForRead), BlockTableRecord).Comments
            End If
        End Using
        Return BlkDsc
    End Function
    ''' <summary>
    ''' Returns a two-item list: the lower-left corner, then the upper-right corner. Only X and Y
    ''' are gathered; Z is left at its default.
    ''' </summary>
    Public Function BlockExtentsX(ByVal BlkNam As String) As List(Of GenTypeDef.PointXYZ)
        '-----------------------------------------------------------------------#
        '  Returns the lower left and upper right extents of a block.           #
        '-----------------------------------------------------------------------#
        '
        Dim ExtLst As New List(Of GenTypeDef.PointXYZ)
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim BlkTbl As BlockTable
        Dim BlkRec As BlockTableRecord
        Dim MinExt, MaxExt, BoxMin, BoxMax As GenTypeDef.PointXYZ
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()
            BlkTbl = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            BlkRec = TrnAct.GetObject(BlkTbl(BlkNam), OpenMode.ForRead, False)
            ' The starting values are the opposite extremes, so the first entity's box replaces
            ' them. A block with no entities returns these starting values unchanged.
            MinExt.X = Double.MaxValue
            MaxExt.X = Double.MinValue
            MinExt.Y = Double.MaxValue
            MaxExt.Y = Double.MinValue
            For Each EntOid As ObjectId In BlkRec
                ' ObjBoundingBoxX gets the entity's handle value and fills BoxMin and BoxMax,
                ' which widen the running extents below.
                ObjBoundingBoxX(EntOid.Handle.Value, BoxMin, BoxMax)
                MinExt.X = Math.Min(MinExt.X, BoxMin.X)
                MaxExt.X = Math.Max(MaxExt.X, BoxMax.X)
                MinExt.Y = Math.Min(MinExt.Y, BoxMin.Y)
                MaxExt.Y = Math.Max(MaxExt.Y, BoxMax.Y)
            Next
            ExtLst.Add(MinExt)
            ExtLst.Add(MaxExt)
        End Using
        Return ExtLst
    End Function
    ''' <summary>
    ''' Renders the definition off screen at UseWid by UseHgt pixels. The view is fitted to the
    ''' block's extents and then scaled by ZomFac, which defaults to 0.95.
    ''' </summary>
    Public Function BlockImageX(ByVal BlkNam As String, ByVal UseWid As Integer, ByVal UseHgt As Integer, Optional ByVal ZomFac As Double = 0.95) As System.Drawing.Bitmap
        '-----------------------------------------------------------------------#
        '  Renders an image of a block definition.                              #
        '-----------------------------------------------------------------------#
        '
        Dim UseImg As New System.Drawing.Bitmap(1, 1)
        ' The extents come from a separate transaction opened before this one, so the block must
        ' already exist when BlockExtentsX runs.
        Dim BlkExt As List(Of GenTypeDef.PointXYZ) = BlockExtentsX(BlkNam)
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim BlkRec As BlockTableRecord = TrnAct.GetObject(BlkTbl(BlkNam), OpenMode.ForRead)
            Dim ImgRec As New System.Drawing.Rectangle(0, 0, UseWid, UseHgt)
            Dim GrfMgr As Autodesk.AutoCAD.GraphicsSystem.Manager = Core.Application.DocumentManager.MdiActiveDocument.GraphicsManager
            Dim KrnDsc As New Autodesk.AutoCAD.GraphicsSystem.KernelDescriptor
            ' The kernel is acquired with the "3D Drawing" requirement, and the off-screen device,
            ' model and view are all created from it.
            KrnDsc.addRequirement(Autodesk.AutoCAD.UniqueString.Intern("3D Drawing"))
            Dim GrfKrn As Autodesk.AutoCAD.GraphicsSystem.GraphicsKernel = Autodesk.AutoCAD.GraphicsSystem.Manager.AcquireGraphicsKernel(KrnDsc)
            Dim GrfDev As Autodesk.AutoCAD.GraphicsSystem.Device = GrfMgr.CreateAutoCADOffScreenDevice(GrfKrn)
            Dim GrfMod As Autodesk.AutoCAD.GraphicsSystem.Model = GrfMgr.CreateAutoCADModel(GrfKrn)
            Using GrfVew As Autodesk.AutoCAD.GraphicsSystem.View = GrfMgr.CreateAutoCADView(GrfKrn, BlkRec)
                ' The device is sized one pixel larger in each direction than the rectangle the
                ' snapshot is taken from.
                GrfDev.OnSize(New System.Drawing.Size(UseWid + 1, UseHgt + 1))
                GrfDev.Add(GrfVew)
                ' The device is updated after the view is added and before the block is placed in
                ' the view. Zooming happens only once the block is in the view.
                GrfDev.Update()
                GrfVew.Add(BlkRec, GrfMod)
                ' BlkExt(0) is the lower-left corner and BlkExt(1) the upper-right, as
                ' BlockExtentsX builds them. The points are converted to Point3d for the view.
                GrfVew.ZoomExtents(GenTypeDef.XYZ2P3D(BlkExt(0)), GenTypeDef.XYZ2P3D(BlkExt(1)))
                GrfVew.Zoom(ZomFac)
                UseImg = GrfVew.GetSnapshot(ImgRec)
                ' The view is emptied and detached from the device before the Using block disposes
                ' it. After that, the model, device and kernel are disposed in turn.
                GrfVew.EraseAll()
                GrfDev.Erase(GrfVew)
            End Using
            GrfMod.Dispose()
            GrfDev.Dispose()
            GrfKrn.Dispose()
            TrnAct.Commit()
        End Using
        Return UseImg
    End Function
    ''' <summary>
    ''' Lists block names that pass every filter below; layout records are never listed. IncXrf
    ''' keeps external and overlay references, and AttReq keeps only blocks that have attribute
    ''' definitions.
    ''' </summary>
    Public Function BlockListX(ByVal IncXrf As Boolean, Optional ByVal AttReq As Boolean = False) As List(Of String)
        '-----------------------------------------------------------------------#
        '  Returns the names of the usable block definitions.                   #
        '-----------------------------------------------------------------------#
        '
        Dim BlkLst As New List(Of String)
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()
            Dim BlkTbl As BlockTable
            BlkTbl = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            For Each BlkOid As ObjectId In BlkTbl
                Dim BlkRec As BlockTableRecord = TrnAct.GetObject(BlkOid, OpenMode.ForRead)
                If Not BlkRec.IsLayout Then
                    Dim UseBlk As Boolean = True
                    ' Names starting with "A$C" and the exact name "ADCADD_ZZ" are always dropped,
                    ' whatever the case.
                    If BlkRec.Name.ToUpper.StartsWith("A$C") Then
                        UseBlk = False
                    ElseIf BlkRec.Name.ToUpper = "ADCADD_ZZ" Then
                        UseBlk = False
                    ElseIf BlkRec.Name.StartsWith("*") AndAlso Not BlkRec.IsDynamicBlock Then
                        UseBlk = False
                    ElseIf Not IncXrf AndAlso BlkRec.IsFromExternalReference Then
                        UseBlk = False
                    ElseIf Not IncXrf AndAlso BlkRec.IsFromOverlayReference Then
                        UseBlk = False
                    ElseIf AttReq AndAlso Not BlkRec.HasAttributeDefinitions Then
                        UseBlk = False
                    End If
                    If UseBlk Then
                        BlkLst.Add(BlkRec.Name)
                    End If
                End If
            Next
            Return BlkLst
        End Using
        Return BlkLst
    End Function
    ''' <summary>
    ''' Returns True once the commit has run, whether or not the record was erased. A name that
    ''' fails SupExtStrings.IsValid returns False without opening a transaction.
    ''' </summary>
    Public Function BlockPurgeX(ByVal BlkNam As String) As Boolean
        '-----------------------------------------------------------------------#
        '  Renames and purges a block definition.                               #
        '-----------------------------------------------------------------------#
        '
        Dim PurDon As Boolean = False
        If SupExtStrings.IsValid(BlkNam) Then
            Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
            Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()
                Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
                Dim BlkRec As BlockTableRecord = TrnAct.GetObject(BlkTbl(BlkNam), OpenMode.ForWrite)
                ' The record is renamed before the purge test, and the commit keeps the new name
                ' even when the block is still in use and is not erased.
                BlkRec.Name = SupExtDateTime.DateTimeKey(Nothing)
                Dim OidCol As New ObjectIdCollection
                OidCol.Add(BlkRec.ObjectId)
                ' Purge removes from OidCol every id that is still referenced, so one remaining
                ' entry means the record can be erased.
                DatBas.Purge(OidCol)
                If OidCol.Count = 1 Then
                    BlkRec.Erase()
                End If
                TrnAct.Commit()
                PurDon = True
            End Using
        End If
        Return PurDon
    End Function
    ''' <summary>
    ''' Works in the caller's transaction, and the caller must commit it. OidCol is narrowed in
    ''' place by Purge, so on return it holds the erased records. The returned copy holds the ids
    ''' that were not purged.
    ''' </summary>
    Public Function BlockPurgeX(ByVal DatBas As Database, ByVal TrnAct As Transaction, ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) As ObjectIdCollection
        '-----------------------------------------------------------------------#
        '  Purges block definitions, returns the ones that were not purged.     #
        '-----------------------------------------------------------------------#
        '
        Dim RetCol As ObjectIdCollection = OidCollectionCloneX(OidCol)
        Dim BlkTbl As BlockTable
        Dim BlkRec As BlockTableRecord
        Dim BlkRef As BlockReference
        '
        If UseLev > 2 Then
            BlkTbl = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)
            For Each BlkOid As ObjectId In BlkTbl
                ' The last argument opens erased objects too, so references inside erased records
                ' are also visited.
                BlkRec = TrnAct.GetObject(BlkOid, OpenMode.ForRead, False, True)
                For Each EntOid As ObjectId In BlkRec
                    Using UseEnt As Entity = TrnAct.GetObject(EntOid, OpenMode.ForRead, False, True)
                        If TypeOf UseEnt Is BlockReference Then
                            BlkRef = EntOid.GetObject(OpenMode.ForRead, False, True)
                            If OidCol.Contains(BlkRef.BlockTableRecord) Then
                                ' References are opened for read and upgraded to write only when
                                ' they will be erased.
                                BlkRef.UpgradeOpen()
                                BlkRef.Erase()
                            End If
                        End If
                    End Using
                Next
            Next
        End If
        '
        DatBas.Purge(OidCol)
        ' Each id left after Purge is erased and removed from the copy. For example, three ids
        ' where one is still referenced return a collection holding just that one.
        For Each PurOid As ObjectId In OidCol
            CType(TrnAct.GetObject(PurOid, OpenMode.ForWrite), BlockTableRecord).Erase()
            RetCol.Remove(PurOid)
        Next
        Return RetCol
    End Function
    ''' <summary>
    ''' Returns a 1 by 1 blank bitmap when the definition has no preview icon. The name must exist.
    ''' </summary>
    Public Function BlockThumbX(ByVal BlkNam As String) As System.Drawing.Bitmap
        '-----------------------------------------------------------------------#
        '  Returns the preview icon of a block definition.                      #
        '-----------------------------------------------------------------------#
        '
        Dim UseImg As New System.Drawing.Bitmap(1, 1)
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim BlkRec As BlockTableRecord = TrnAct.GetObject(BlkTbl(BlkNam), OpenMode.ForRead)
            If BlkRec.PreviewIcon IsNot Nothing Then
                UseImg = BlkRec.PreviewIcon
            End If
        End Using
        Return UseImg
    End Function
    ''' <summary>
    ''' Wblock copies the definition into a new database, which is saved to FilNam in the AC1032
    ''' format. The source transaction is never committed, so nothing changes in the active drawing.
    ''' </summary>
    Public Function BlockWriteX(ByVal BlkNam As String, ByVal FilNam As String) As Boolean
        '-----------------------------------------------------------------------#
        '  Writes a block definition out to a drawing file.                     #
        '-----------------------------------------------------------------------#
        '
        Dim WrtDon As Boolean = False
        If SupExtStrings.IsValid(BlkNam) AndAlso SupExtStrings.IsValid(FilNam) Then
            Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
            Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()
                Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
                Dim BlkRec As BlockTableRecord = TrnAct.GetObject(BlkTbl(BlkNam), OpenMode.ForWrite)
                Using WblDat As Database = DatBas.Wblock(BlkRec.ObjectId)
                    ' The block's preview icon becomes the new file's thumbnail when there is one.
                    ' The new database is then zoomed to its extents before saving.
                    If BlkRec.PreviewIcon IsNot Nothing Then
                        WblDat.ThumbnailBitmap = BlkRec.PreviewIcon
                    End If
                    GenDrawObjs.DbZoomExtents(WblDat)
                    WblDat.SaveAs(FilNam, DwgVersion.AC1032)
                End Using
                ' True means SaveAs returned without throwing. Invalid block or file names skip
                ' all of this and return False.
                WrtDon = True
            End Using
        End If
        Return WrtDon
    End Function

    '=== Functions from GenColor.vb ============================================================================

    Public Function Color2Value(ByVal ColObj As Autodesk.AutoCAD.Colors.Color) As Long
        '-----------------------------------------------------------------------#
        '  Builds single number value to represent a color object (full RGB).   #
        '-----------------------------------------------------------------------#
        '
        Select Case ColObj.ColorMethod
            ' By-layer colors are stored as 256.
            Case Autodesk.AutoCAD.Colors.ColorMethod.ByLayer
                Color2Value = 256
            Case Autodesk.AutoCAD.Colors.ColorMethod.ByBlock
                Color2Value = 0
            ' Color indexes are stored as negative numbers, so index 1 becomes -1 and index 255
            ' becomes -255.
            Case Autodesk.AutoCAD.Colors.ColorMethod.ByAci
                Color2Value = -1 * ColObj.ColorIndex
            Case Else
                ' RGB packs red into the low byte, green into the middle byte and blue into the
                ' top byte. For example, 10, 20, 30 becomes 10 + 20*256 + 30*65536 = 1971210.
                Color2Value = RGB(ColObj.Red, ColObj.Green, ColObj.Blue)
        End Select
    End Function
    ''' <summary>
    ''' Decodes numbers in the form Color2Value builds. Zero is handled first, then -1 through -255
    ''' become color indexes. Every other value goes to the RGB branch as an absolute value.
    ''' </summary>
    Public Function Value2Color(ByVal ColNum As Long) As Autodesk.AutoCAD.Colors.Color
        '-----------------------------------------------------------------------#
        '  Splits single number value into color parts (full RGB or AutoCAD).   #
        '-----------------------------------------------------------------------#
        '
        Dim UseByt, UseMid, UseEtx As Byte
        '
        Value2Color = New Autodesk.AutoCAD.Colors.Color
        '
        If ColNum = 0 Then
            '
            '  Color is BYBLOCK.
            '
            Value2Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByBlock, 0)
        ElseIf ColNum = 0 Then
            '
            '  Color is BYLAYER.
            '
            Value2Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 0)
        ElseIf ColNum = 256 Then
            '
            '  Color is BYENTITY.
            '
            Value2Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 256)
        ElseIf ColNum > -256 And ColNum < 0 Then
            '
            '  Color is an AutoCAD color index number.
            '
            Value2Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, Math.Abs(ColNum))
        Else
            '
            '  Color is a full RGB number.
            '
            ColNum = Math.Abs(ColNum)
            ' Each Mod 256 peels off one byte and each integer division shifts the next byte down.
            ' 1971210 gives 10, then 7700; 7700 gives 20, then 30; and 30 gives 30.
            UseByt = ColNum Mod 256
            ColNum = ColNum \ 256
            UseMid = ColNum Mod 256
            ColNum = ColNum \ 256
            ' Mod keeps this byte in the 0 to 255 range, so any bits above the third byte are
            ' dropped.
            UseEtx = ColNum Mod 256
            ' The bytes go back in the order RGB packed them: red, green, blue.
            Value2Color = Autodesk.AutoCAD.Colors.Color.FromRgb(UseByt, UseMid, UseEtx)
        End If
    End Function

    '=== Variables from GenOther.vb ===========================================================================

    Private BakDat As ResultBuffer

End Module
