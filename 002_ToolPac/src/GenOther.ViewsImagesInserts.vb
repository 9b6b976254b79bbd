' Adds, reads and edits entities in the active document's database: raster images, block
' references and lines, plus helpers that attach a named view to a layout and find the MText
' inside a dimension. Most public functions that take a drawing-space name or a Long handle open
' their own transaction, resolve the target record or ObjectId, and delegate to an overload taking
' database, transaction and target. Callers already inside a transaction can use those overloads
' directly, and the overloads never commit. Outer functions start from -1, an empty string or
' False and change that only when they get as far as their result.
Imports System.IO
Imports System.Reflection
Imports IntelliCAD.ApplicationServices.Core
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.EditorInput

Imports TVEC = Teigha.Geometry.Vector3d
Imports TPNT = Teigha.Geometry.Point3d
Imports Oid = Teigha.DatabaseServices.ObjectId

Partial Public Module GenOther

    ''' <summary>
    ''' Finds the layout whose name matches LyoNam, ignoring case, and stores its id on the named
    ''' view, then commits and returns True.
    ''' </summary>
    Public Function ViewSetLayoutX(ByVal VueNam As String, ByVal LyoNam As String) As Boolean

        Dim acDb As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using acTrx As Transaction = acDb.TransactionManager.StartTransaction()
                ' Starts as the default (null) ObjectId and stays so when no layout name matches,
                ' in which case that null id is what gets assigned to the view.
                Dim LyoTrmOid As New ObjectId
                Dim VueTab As ViewTable = acDb.ViewTableId.GetObject(OpenMode.ForWrite)
                Dim ViewRec As ViewTableRecord = acTrx.GetObject(VueTab(VueNam), OpenMode.ForWrite)
                Dim BlkTab As BlockTable = acDb.BlockTableId.GetObject(OpenMode.ForRead)
                ' Only block records flagged IsLayout own a Layout object. Exit For makes the
                ' first name match win.
                For Each BtrOid As ObjectId In BlkTab
                    Dim Btr As BlockTableRecord = acTrx.GetObject(BtrOid, OpenMode.ForRead)
                    If Btr.IsLayout = True Then
                        Dim Lyo As Teigha.DatabaseServices.Layout = acTrx.GetObject(Btr.LayoutId, OpenMode.ForRead)
                        ' Both sides are upper-cased, so a request for "layout1" matches a layout
                        ' named "Layout1".
                        If Lyo.LayoutName.ToUpper = LyoNam.ToUpper Then
                            LyoTrmOid = Lyo.ObjectId
                            Exit For
                        End If
                    End If
                Next
                ViewRec.Layout = LyoTrmOid
                acTrx.Commit()
                ViewSetLayoutX = True
            End Using

    End Function

    ''' <summary>
    ''' Turns a dimension's handle into its object, walks the block that holds the dimension's
    ''' graphics, and returns the handle of the first MText found there, or -1 when there is none.
    ''' </summary>
    Public Function DimGetMtextX(ByVal ObjHnd As Long) As Long

        DimGetMtextX = -1
        Dim acDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using acTrx As Transaction = acDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable = acTrx.GetObject(acDb.BlockTableId, OpenMode.ForRead)
            Dim Roid As ObjectId = acDb.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim Dmns As Dimension = acTrx.GetObject(Roid, OpenMode.ForRead)
            Dim tBlkRec As BlockTableRecord = acTrx.GetObject(Dmns.DimBlockId, OpenMode.ForRead)
            For Each Objid As ObjectId In tBlkRec
                Dim tObj As Entity = acTrx.GetObject(Objid, OpenMode.ForRead)
                ' The runtime type name is compared as an exact string, so only objects whose
                ' class is named exactly MText qualify.
                If tObj.GetType.Name = "MText" Then
                    DimGetMtextX = tObj.Handle.Value : Exit For
                End If
            Next
        End Using

    End Function

#Region "Image"

    ''' <summary>
    ''' Commits only when the overload returns a non-null id, which happens only when the image file
    ''' exists. Otherwise the transaction is disposed without a commit, undoing anything created,
    ''' including a new image dictionary, and -1 is returned.
    ''' </summary>
    Public Function ImageAddX(ByVal DrwSpc As String,
                              ByVal WrkDat As GenTypeDef.DsImageX) As Long

        ImageAddX = -1
        Dim acDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using acTrx As Transaction = acDb.TransactionManager.StartTransaction()
            Dim acBlkRec As BlockTableRecord = GetBlockRecordX(acDb, acTrx, DrwSpc, OpenMode.ForWrite)
            Dim ImgOid As Oid = ImageAddX(acDb, acTrx, acBlkRec, WrkDat)
            If ImgOid.IsNull = False Then
                ImageAddX = ImgOid.Handle.Value
                acTrx.Commit()
            End If
        End Using

    End Function

    ''' <summary>
    ''' Creates a raster image in BlkRec using the caller's transaction, reusing or creating the
    ''' image definition keyed by file name. It returns ObjectId.Null without touching the database
    ''' when WrkDat.ImgFil does not exist.
    ''' </summary>
    Public Function ImageAddX(ByRef DatBas As Database,
                              ByRef TrnAct As Transaction,
                              ByRef BlkRec As BlockTableRecord,
                              ByVal WrkDat As GenTypeDef.DsImageX) As Oid

        ImageAddX = ObjectId.Null
        If System.IO.File.Exists(WrkDat.ImgFil) = True Then

            ' The drawing's image dictionary is created on first use when the database has none
            ' yet.
            Dim imgDctOid As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
            If imgDctOid.IsNull = True Then imgDctOid = RasterImageDef.CreateImageDictionary(DatBas)
            Dim imgDct As DBDictionary = TrnAct.GetObject(imgDctOid, OpenMode.ForWrite)
            ' Keys are the upper-cased file name without folder or extension, so "C:\a\Logo.png"
            ' and "D:\b\logo.jpg" share key "LOGO", and the second call reuses the first call's
            ' definition.
            Dim imgNam As String = UCase(IO.Path.GetFileNameWithoutExtension(WrkDat.ImgFil))

            Dim imgDef As RasterImageDef = Nothing
            Dim imgDefOid As ObjectId = ObjectId.Null
            ' An existing definition is reused as is; its source file is not compared with
            ' WrkDat.ImgFil.
            If imgDct.Contains(imgNam) = True Then
                imgDefOid = imgDct.GetAt(imgNam)
                imgDef = TrnAct.GetObject(imgDefOid, OpenMode.ForWrite)
            Else
                ' SetAt files the new definition under the key and yields its id; Load reads the
                ' file so Size and ResolutionMMPerPixel are available for the scaling below.
                imgDef = New RasterImageDef
                imgDef.SourceFileName = WrkDat.ImgFil
                imgDefOid = imgDct.SetAt(imgNam, imgDef)
                imgDef.Load()
                TrnAct.AddNewlyCreatedDBObject(imgDef, True)
            End If

            Using acImg As RasterImage = New RasterImage()

                acImg.ImageDefId = imgDefOid
                ' With Scale > 0 the size comes from the picture itself: pixels divided by pixels
                ' per inch, times Scale. For 600 px at 0.254 mm per pixel, 25.4 / 0.254 = 100 px
                ' per inch, so 600 / 100 = 6, and Scale 2 gives Width 12. Otherwise the caller's
                ' Width and Height are used unchanged.
                If WrkDat.Scale > 0 Then
                    imgDef = TrnAct.GetObject(imgDefOid, OpenMode.ForRead)
                    WrkDat.Width = imgDef.Size.X / (25.4 / imgDef.ResolutionMMPerPixel.X) * WrkDat.Scale
                    WrkDat.Height = imgDef.Size.Y / (25.4 / imgDef.ResolutionMMPerPixel.Y) * WrkDat.Scale
                End If
                Dim uvec, vvec As TVEC
                Dim bpnt As New TPNT(WrkDat.InsPnt.X, WrkDat.InsPnt.Y, WrkDat.InsPnt.Z)
                ' With no rotation, the u and v vectors run along X and Y with lengths Width and
                ' Height.
                If WrkDat.Rotate = 0 Then
                    uvec = New TVEC(WrkDat.Width, 0, 0)
                    vvec = New TVEC(0, WrkDat.Height, 0)
                Else
                    ' Rotate is in degrees here. The vectors (Width, 0) and (0, Height) are turned
                    ' by the standard 2D rotation, with the "* 0" terms being their zero
                    ' components. For Rotate 90, Width 10 and Height 5, u becomes about (0, 10)
                    ' and v about (-5, 0).
                    Dim RotRad As Double = SupGenMath.Deg2Rad(WrkDat.Rotate)
                    Dim ltmp As Double
                    Dim rtmp As Double
                    ltmp = Math.Cos(RotRad) * WrkDat.Width - Math.Sin(RotRad) * 0
                    rtmp = Math.Sin(RotRad) * WrkDat.Width + Math.Cos(RotRad) * 0
                    uvec = New TVEC(ltmp, rtmp, 0)
                    ltmp = Math.Cos(RotRad) * 0 - Math.Sin(RotRad) * WrkDat.Height
                    rtmp = Math.Sin(RotRad) * 0 + Math.Cos(RotRad) * WrkDat.Height
                    vvec = New TVEC(ltmp, rtmp, 0)
                End If
                ' The origin is the insertion point at the image's lower-left corner. u spans the
                ' image width and v its height, so these vectors set both size and angle.
                acImg.Orientation = New CoordinateSystem3d(bpnt, uvec, vvec)
                acImg.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
                acImg.ImageTransparency = WrkDat.UseTrn
                ' The image is appended to the owner and registered with the transaction before it
                ' is linked to its definition and its display flags are set.
                BlkRec.AppendEntity(acImg)
                TrnAct.AddNewlyCreatedDBObject(acImg, True)
                acImg.AssociateRasterDef(imgDef)
                ' Show together with ShowUnAligned keeps the image drawn even when it is not
                ' aligned with the current view.
                acImg.DisplayOptions = ImageDisplayOptions.Show Or ImageDisplayOptions.ShowUnAligned
                acImg.ShowImage = True
                acImg.ImageTransparency = WrkDat.UseTrn
                ImageAddX = acImg.ObjectId

            End Using
        End If

    End Function

#End Region

#Region "Insert"

    ''' <summary>
    ''' Always commits and returns the new reference's handle. AttDic is passed through to fill
    ''' attribute values.
    ''' </summary>
    Public Function InsertAddX(ByVal DrwSpc As String,
                               ByVal WrkDat As GenTypeDef.DsInsertX,
                               Optional ByVal AttDic As Generic.Dictionary(Of String, String) = Nothing) As Long

        InsertAddX = -1
        Dim acDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using acTrx As Transaction = acDb.TransactionManager.StartTransaction()
            Dim acBlkRec As BlockTableRecord = GetBlockRecordX(acDb, acTrx, DrwSpc, OpenMode.ForWrite)
            InsertAddX = InsertAddX(acDb, acTrx, acBlkRec, WrkDat, AttDic).Handle.Value
            acTrx.Commit()
        End Using

    End Function

    ''' <summary>
    ''' Creates a block reference to the existing definition named WrkDat.BlkNam in BlkRec. It adds
    ''' one attribute reference for each attribute definition in that block and returns the new
    ''' reference's id. The caller must commit.
    ''' </summary>
    Public Function InsertAddX(ByRef DatBas As Database,
                               ByRef TrnAct As Transaction,
                               ByRef BlkRec As BlockTableRecord,
                               ByVal WrkDat As GenTypeDef.DsInsertX,
                               Optional ByVal AttDic As Generic.Dictionary(Of String, String) = Nothing) As Oid

        InsertAddX = ObjectId.Null
        Dim BlkTab As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead, False)
        ' The block table indexer resolves the definition by name, so the block must already exist
        ' in the drawing.
        Dim Btr As BlockTableRecord = BlkTab(WrkDat.BlkNam).GetObject(OpenMode.ForRead, False)
        Dim ipnt As New Point3d(WrkDat.InsPnt.X, WrkDat.InsPnt.Y, WrkDat.InsPnt.Z)
        Using acBlkref As BlockReference = New BlockReference(ipnt, BlkTab(WrkDat.BlkNam))
            ' Database defaults are applied first so that the scale, layer, colour and rotation
            ' set next override them.
            acBlkref.SetDatabaseDefaults(DatBas)
            acBlkref.ScaleFactors = New Scale3d(WrkDat.Scale.X, WrkDat.Scale.Y, WrkDat.Scale.Z)
            acBlkref.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
            acBlkref.Color = Value2Color(WrkDat.Color)
            ' Rotate is assigned directly, so for inserts it is taken in radians, unlike the
            ' degree value used for images.
            acBlkref.Rotation = WrkDat.Rotate
            BlkRec.AppendEntity(acBlkref)
            TrnAct.AddNewlyCreatedDBObject(acBlkref, True)
            ' Each attribute reference is placed using BlockTransform, which is why position,
            ' scale and rotation must be set before this loop: the attributes then follow the
            ' reference's placement.
            If Btr.HasAttributeDefinitions Then
                For Each Roid As ObjectId In Btr
                    Dim Enty As Entity = TrnAct.GetObject(Roid, OpenMode.ForWrite)
                    If TypeOf (Enty) Is AttributeDefinition Then
                        Using attdef As AttributeDefinition = Enty
                            Using attref As AttributeReference = New AttributeReference()
                                attref.SetDatabaseDefaults(DatBas)
                                attref.SetAttributeFromBlock(attdef, acBlkref.BlockTransform)
                                ' Tags are upper-cased before lookup, so AttDic keys must be upper
                                ' case; tag "Title" reads key "TITLE". A missing key or a Nothing
                                ' value keeps the definition's default text.
                                If AttDic IsNot Nothing Then
                                    If AttDic.ContainsKey(attref.Tag.ToUpper) Then
                                        If AttDic(attref.Tag.ToUpper) IsNot Nothing Then
                                            attref.TextString = AttDic(attref.Tag.ToUpper)
                                        End If
                                    End If
                                End If
                                acBlkref.AttributeCollection.AppendAttribute(attref)
                                TrnAct.AddNewlyCreatedDBObject(attref, True)
                            End Using
                        End Using
                    End If
                Next
            End If
            InsertAddX = acBlkref.ObjectId
        End Using

    End Function

    ''' <summary>
    ''' Erases every INSERT whose block name matches BlkNam, found by SelectAll over the whole
    ''' drawing. DXF code 0 filters on entity type and code 2 on block name. It returns True only
    ''' when the selection status is OK; any other status leaves the drawing unchanged and returns
    ''' False.
    ''' </summary>
    Public Function InsertDeleteAll(ByVal BlkNam As String) As Boolean

        InsertDeleteAll = False
        If SupExtStrings.IsValid(BlkNam) = True Then
            Using tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                Dim filterlist(1) As TypedValue
                filterlist(0) = New TypedValue(0, "INSERT")
                filterlist(1) = New TypedValue(2, BlkNam)
                Dim filter As SelectionFilter = New SelectionFilter(filterlist)
                Dim selres As PromptSelectionResult = ed.SelectAll(filter)
                If selres.Status = PromptStatus.OK Then
                    For Each Itm As ObjectId In selres.Value.GetObjectIds
                        ' Objects are opened for write with openErased set to True before each is
                        ' erased.
                        Dim ObjBlk As DBObject = tr.GetObject(Itm, OpenMode.ForWrite, True)
                        CType(ObjBlk, Entity).Erase()
                    Next
                    tr.Commit()
                    InsertDeleteAll = True
                End If
            End Using
        End If

    End Function

    ''' <summary>
    ''' Explodes the reference into the space that owns it, erases the original, commits and returns
    ''' True.
    ''' </summary>
    Public Function InsertExplodeX(ByVal ObjHnd As Long) As Boolean

        InsertExplodeX = False
        Dim acDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using acTrx As Transaction = acDb.TransactionManager.StartTransaction()
            Dim Roid As ObjectId = acDb.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim Blkref As BlockReference = Roid.GetObject(OpenMode.ForWrite)
            Blkref.ExplodeToOwnerSpace()
            Blkref.Erase()
            InsertExplodeX = True
            acTrx.Commit()
        End Using

    End Function

    ''' <summary>
    ''' Reads a reference by handle into WrkDat and AttCol. The transaction is only read from and is
    ''' never committed.
    ''' </summary>
    Public Function InsertGetX(ByVal ObjHnd As Long,
                               ByRef WrkDat As GenTypeDef.DsInsertX,
                               Optional ByRef AttCol As Generic.Dictionary(Of String, String) = Nothing) As Boolean

        InsertGetX = False
        Dim atd As New Generic.Dictionary(Of String, String)
        Dim acDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using acTrx As Transaction = acDb.TransactionManager.StartTransaction()
            Dim Roid As ObjectId = acDb.GetObjectId(False, New Handle(ObjHnd), 0)
            InsertGetX = InsertGetX(acDb, acTrx, Roid, WrkDat, AttCol)
        End Using

    End Function

    ''' <summary>
    ''' Fills WrkDat from the reference and, when it has attributes, replaces AttCol with a
    ''' tag-to-text map. It returns False, leaving WrkDat untouched, when the referenced record's
    ''' runtime type name is not exactly BlockTableRecord.
    ''' </summary>
    Public Function InsertGetX(ByRef DatBas As Database,
                               ByRef TrnAct As Transaction,
                               ByVal InsOid As ObjectId,
                               ByRef WrkDat As GenTypeDef.DsInsertX,
                               Optional ByRef AttCol As Generic.Dictionary(Of String, String) = Nothing) As Boolean

        InsertGetX = False
        ' forceOpenOnLockedLayer is True, so references on locked layers can still be read.
        Dim Blkref As BlockReference = TrnAct.GetObject(InsOid, OpenMode.ForRead, False, True)
        Dim BlkRec As BlockTableRecord = TrnAct.GetObject(Blkref.BlockTableRecord, OpenMode.ForRead, False)
        If BlkRec.GetType().Name = "BlockTableRecord" Then
            ' For a dynamic block, BlkNam receives the dynamic definition's name and AnoNam the
            ' anonymous block the reference actually points to. For other blocks, AnoNam is
            ' cleared.
            If Blkref.IsDynamicBlock Then
                Dim BlkRef1 As BlockTableRecord = TrnAct.GetObject(Blkref.DynamicBlockTableRecord, OpenMode.ForRead, False)
                WrkDat.BlkNam = BlkRef1.Name
                WrkDat.AnoNam = BlkRec.Name
            Else
                WrkDat.BlkNam = BlkRec.Name
                WrkDat.AnoNam = ""
            End If
            WrkDat.Color = CInt(Color2Value(Blkref.Color))
            WrkDat.InsPnt.X = Blkref.Position.X
            WrkDat.InsPnt.Y = Blkref.Position.Y
            WrkDat.InsPnt.Z = Blkref.Position.Z
            WrkDat.Layer = Blkref.Layer
            WrkDat.Scale.X = Blkref.ScaleFactors.X
            WrkDat.Scale.Y = Blkref.ScaleFactors.Y
            WrkDat.Scale.Z = Blkref.ScaleFactors.Z
            ' Rotation is copied in radians, matching how InsertAddX and InsertUpdateX use Rotate.
            WrkDat.Rotate = Blkref.Rotation
            WrkDat.HasAtt = IIf(Blkref.AttributeCollection.Count > 0, True, False)
            WrkDat.Handle = InsOid.Handle.Value
            ' When the reference has no attributes, AttCol keeps whatever the caller passed. When
            ' it has some, a new map is built.
            If Blkref.AttributeCollection.Count > 0 Then
                AttCol = New Generic.Dictionary(Of String, String)
                For Each AttOid As ObjectId In Blkref.AttributeCollection
                    Dim AttRef As AttributeReference = TrnAct.GetObject(AttOid, OpenMode.ForRead)
                    ' Repeated tags are concatenated: two "NOTE" attributes holding "AB" and "CD"
                    ' give "ABCD".
                    If AttCol.ContainsKey(AttRef.Tag.ToUpper) Then
                        AttCol(AttRef.Tag.ToUpper) &= AttRef.TextString
                    Else
                        AttCol.Add(AttRef.Tag.ToUpper, AttRef.TextString)
                    End If
                Next
            End If
            InsertGetX = True
        End If

    End Function

    ''' <summary>
    ''' Returns the name of the block record the reference points to. For a dynamic block variation
    ''' this is the anonymous name, unlike BlkNam from InsertGetX. It returns an empty string for
    ''' other record types.
    ''' </summary>
    Public Function InsertNameX(ByVal ObjHnd As Long) As String

        InsertNameX = ""
        Dim acDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using acTrx As Transaction = acDb.TransactionManager.StartTransaction()
            Dim Roid As ObjectId = acDb.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim Blkref As BlockReference = Roid.GetObject(OpenMode.ForRead)
            Dim BlkRec As BlockTableRecord = acTrx.GetObject(Blkref.BlockTableRecord, OpenMode.ForRead)
            If BlkRec.GetType().Name = "BlockTableRecord" Then
                InsertNameX = BlkRec.Name
            End If
        End Using

    End Function

    ''' <summary>
    ''' Converts a dynamic block reference into a static one and commits.
    ''' </summary>
    Public Sub InsertMakeStaticX(ByVal ObjHnd As Long)

        Dim acDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using acTrx As Transaction = acDb.TransactionManager.StartTransaction()
            Dim Roid As ObjectId = acDb.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim Blkref As BlockReference = Roid.GetObject(OpenMode.ForWrite)
            Blkref.ConvertToStaticBlock()
            acTrx.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Commits whether or not the overload made any change, then returns its result.
    ''' </summary>
    Public Function InsertUpdateX(ByVal ObjHnd As Long,
                                  ByVal WrkDat As GenTypeDef.DsInsertX,
                                  Optional ByVal AttCol As Generic.Dictionary(Of String, String) = Nothing,
                                  Optional ByVal AttOnl As Boolean = False) As Boolean

        InsertUpdateX = False
        Dim acDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using acTrx As Transaction = acDb.TransactionManager.StartTransaction()
            Dim Roid As ObjectId = acDb.GetObjectId(False, New Handle(ObjHnd), 0)
            InsertUpdateX = InsertUpdateX(acDb, acTrx, Roid, WrkDat, AttCol, AttOnl) : acTrx.Commit()
        End Using

    End Function

    ''' <summary>
    ''' Applies WrkDat's position, scale, layer, colour and rotation and, when AttCol is given,
    ''' attribute text. Nothing changes and False is returned when the reference's layer is missing
    ''' from the layer table or is locked.
    ''' </summary>
    Public Function InsertUpdateX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal PrcOid As Oid,
                                  ByVal WrkDat As GenTypeDef.DsInsertX,
                                  Optional ByVal AttCol As Generic.Dictionary(Of String, String) = Nothing,
                                  Optional ByVal AttOnl As Boolean = False) As Boolean

        InsertUpdateX = False
        Dim Blkref As BlockReference = TrnAct.GetObject(PrcOid, OpenMode.ForRead)
        Dim LayTab As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
        If LayTab.Has(Blkref.Layer) = True AndAlso CType(TrnAct.GetObject(LayTab(Blkref.Layer), OpenMode.ForRead), LayerTableRecord).IsLocked = False Then
            Blkref.UpgradeOpen()
            ' With AttOnl True, geometry, layer and colour are left alone and only attributes are
            ' updated.
            If AttOnl = False Then
                Dim InsXYZ As PointXYZ = P3D2XYZ(Blkref.Position)
                ' The move uses TransformBy with a displacement rather than setting Position, so
                ' attached attributes move with the block. It runs only when PntEqualX, called
                ' with tolerance 1e-8, reports the points as different.
                If PntEqualX(InsXYZ, WrkDat.InsPnt, True, 0.00000001) = False Then
                    Dim Tsrc As Point3d = XYZ2P3D(InsXYZ)
                    Dim TDst As Point3d = XYZ2P3D(WrkDat.InsPnt)
                    Dim Tmat As Matrix3d = Matrix3d.Displacement(Tsrc.GetVectorTo(TDst))
                    Blkref.TransformBy(Tmat)
                End If
                ' Only X and Y differences trigger a rescale. When both the old and the new scales
                ' are uniform, the block is scaled about its position by their ratio, so current 2
                ' and target 3 give factor 1.5 and attributes scale with it. Otherwise the three
                ' factors are assigned directly.
                If Not WrkDat.Scale.X = Blkref.ScaleFactors.X Or Not WrkDat.Scale.Y = Blkref.ScaleFactors.Y Then
                    If WrkDat.Scale.X = WrkDat.Scale.Y AndAlso Blkref.ScaleFactors.X = Blkref.ScaleFactors.Y Then
                        Dim tmp As Double = WrkDat.Scale.X / Blkref.ScaleFactors.X
                        Blkref.TransformBy(Matrix3d.Scaling(tmp, Blkref.Position))
                    Else
                        Blkref.ScaleFactors = New Scale3d(WrkDat.Scale.X, WrkDat.Scale.Y, WrkDat.Scale.Z)
                    End If
                End If
                Blkref.Layer = LayerCheckAddX(WrkDat.Layer)
                Blkref.Color = Value2Color(WrkDat.Color)
                ' The difference is applied as a rotation about the Z axis through the insertion
                ' point. For current 0.5 and target 1.5 radians the block turns by 1.0, and
                ' differences within 0.0001 are ignored.
                If FuzzEqual(Blkref.Rotation, WrkDat.Rotate, 0.0001) = False Then
                    Dim tmp As Double = WrkDat.Rotate - Blkref.Rotation
                    Blkref.TransformBy(Matrix3d.Rotation(tmp, New Vector3d(0, 0, 1), Blkref.Position))
                End If
            End If
            ' Only attributes whose upper-cased tag is in AttCol are touched. Plain attributes get
            ' the new text, while field-driven ones keep their field: the "TEXT" field under
            ' ACAD_FIELD in their extension dictionary is re-evaluated, and the AttCol value is
            ' not written.
            If AttCol IsNot Nothing Then
                Dim acAttCol As AttributeCollection = Blkref.AttributeCollection
                For Each AttOid As ObjectId In acAttCol
                    Dim AttRef As AttributeReference = AttOid.GetObject(OpenMode.ForWrite)
                    If AttCol.ContainsKey(AttRef.Tag.ToUpper) Then
                        If AttRef.HasFields = False Then
                            AttRef.TextString = AttCol(AttRef.Tag.ToUpper)
                        Else
                            Dim extDat As DBDictionary = TrnAct.GetObject(AttRef.ExtensionDictionary, OpenMode.ForRead)
                            Dim fld As DBDictionary = TrnAct.GetObject(extDat.GetAt("ACAD_FIELD"), OpenMode.ForRead)
                            Dim txtField As Field = TrnAct.GetObject(fld.GetAt("TEXT"), OpenMode.ForWrite)
                            txtField.Evaluate()
                        End If
                    End If
                Next
            End If
            InsertUpdateX = True
        End If

    End Function

#End Region

#Region "Line"

    ''' <summary>
    ''' Always commits and returns the new line's handle.
    ''' </summary>
    Public Function LineAddX(ByVal DrwSpc As String,
                             ByVal WrkDat As GenTypeDef.DsLineX) As Long

        LineAddX = -1
        Dim acDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using acTrx As Transaction = acDb.TransactionManager.StartTransaction()

            Dim acBlkRec As BlockTableRecord = GetBlockRecordX(acDb, acTrx, DrwSpc, OpenMode.ForWrite)
            LineAddX = LineAddX(acDb, acTrx, acBlkRec, WrkDat).Handle.Value
            acTrx.Commit()

        End Using

    End Function

    ''' <summary>
    ''' Creates a line between BegPnt and EndPnt in BlkRec. Database defaults are applied first,
    ''' then layer, colour and linetype from WrkDat through the check helpers, and the new id is
    ''' returned for the caller to commit.
    ''' </summary>
    Public Function LineAddX(ByRef DatBas As Database,
                             ByRef TrnAct As Transaction,
                             ByRef BlkRec As BlockTableRecord,
                             ByVal WrkDat As GenTypeDef.DsLineX) As Oid

        LineAddX = ObjectId.Null
        Dim sPnt As New Point3d(WrkDat.BegPnt.X, WrkDat.BegPnt.Y, WrkDat.BegPnt.Z)
        Dim ePnt As New Point3d(WrkDat.EndPnt.X, WrkDat.EndPnt.Y, WrkDat.EndPnt.Z)
        Using acLine As Line = New Line(sPnt, ePnt)
            acLine.SetDatabaseDefaults(DatBas)
            acLine.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
            acLine.Color = Value2Color(WrkDat.Color)
            acLine.LinetypeId = LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)
            BlkRec.AppendEntity(acLine)
            TrnAct.AddNewlyCreatedDBObject(acLine, True)
            LineAddX = acLine.ObjectId
        End Using

    End Function

#End Region

End Module
