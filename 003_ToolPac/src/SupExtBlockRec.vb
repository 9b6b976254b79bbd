' Builds AutoCAD entities and appends them to a caller-supplied BlockTableRecord, and offers
' helpers that work on every entity a record holds: extents, moving, scaling, erasing, draw order,
' attribute tags and preview images. Most Add functions follow one path: read the innermost
' running transaction of the database held in ActDbs, create the entity, apply database defaults,
' set its geometry, append it to the record, then register it with that transaction. The caller
' must therefore already have a transaction open, and the new objects are committed or aborted
' with it. The AddRegion functions register through ActTrn, while BlockNames and LoadBlock start
' and commit their own transactions. Center, Corner and SetOrigin all rely on Extents, and
' AddStrings turns comma-delimited text records into entities through a single Select Case.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsSystem

''' <summary>
''' Holds no module-level state: each call reads ActDbs afresh, so the functions always act on
''' whatever database that value refers to at the moment of the call.
''' </summary>
Public Module SupExtBlockRec


    '=======================================================================================================================================
    Public Function AddArc(SpcRec As BlockTableRecord, CenPnt As Point3d, RadVal As Double, BegAng As Double, EndAng As Double) As Arc

        ' The arc is registered with TopTransaction, so it is only saved if the caller's outermost
        ' transaction is committed; with no transaction running the later AddNewlyCreatedDBObject
        ' call has no transaction to use.
        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction

        ThsTrn = TrnMgr.TopTransaction
        Dim AcrObj As New Arc()
        AcrObj.SetDatabaseDefaults()
        AcrObj.Center = CenPnt
        AcrObj.Radius = RadVal
        ' Angles are in radians, counter-clockwise from the X axis of the arc's plane; for example
        ' BegAng 0 and EndAng Math.PI / 2 give a quarter arc running from +X round to +Y about
        ' CenPnt.
        AcrObj.StartAngle = BegAng
        AcrObj.EndAngle = EndAng
        ' A Z-axis normal keeps the arc in a plane parallel to the world XY plane, at the Z of
        ' CenPnt.
        AcrObj.Normal = Vector3d.ZAxis
        ' The entity must be owned by the record before the transaction can track it, so
        ' AppendEntity always comes before AddNewlyCreatedDBObject here and in the functions
        ' below.
        SpcRec.AppendEntity(AcrObj)
        ThsTrn.AddNewlyCreatedDBObject(AcrObj, True)

        Return AcrObj

    End Function
    '=======================================================================================================================================
    Public Function AddCircle(SpcRec As BlockTableRecord, CenPnt As Point3d, RadVal As Double) As Circle

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction

        ThsTrn = TrnMgr.TopTransaction
        Dim CirObj As New Circle()
        CirObj.SetDatabaseDefaults()
        CirObj.Center = CenPnt
        CirObj.Radius = RadVal
        ' The single-precision literals widen to Double, so this normal is exactly the world Z
        ' axis, the same as Vector3d.ZAxis used in AddArc.
        CirObj.Normal = New Vector3d(0.0F, 0.0F, 1.0F)
        SpcRec.AppendEntity(CirObj)
        ThsTrn.AddNewlyCreatedDBObject(CirObj, True)

        Return CirObj

    End Function

    '=======================================================================================================================================
    Public Function AddDimAli(SpcRec As BlockTableRecord, BegPnt As Point3d, EndPnt As Point3d, ConStr As String) As AlignedDimension

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction
        ThsTrn = TrnMgr.TopTransaction

        Dim DimRef As New AlignedDimension()
        DimRef.SetDatabaseDefaults()
        DimRef.XLine1Point = BegPnt
        DimRef.XLine2Point = EndPnt
        ' Putting the dimension line point on BegPnt places the dimension line through the first
        ' extension line origin, with no offset from the measured edge.
        DimRef.DimLinePoint = BegPnt
        ' The text is placed at the point HalfWayTo returns for the two measured ends.
        DimRef.TextPosition = HalfWayTo(BegPnt, EndPnt)
        ' DimensionText replaces the measured value with ConStr as the displayed text.
        DimRef.DimensionText = ConStr
        SpcRec.AppendEntity(DimRef)
        ThsTrn.AddNewlyCreatedDBObject(DimRef, True)
        ' The dimension scale is copied from the database after the dimension is in the
        ' transaction, so it follows the drawing's current DIMSCALE rather than the style default.
        DimRef.Dimscale = ActDbs.Dimscale

        Return DimRef

    End Function

    '=======================================================================================================================================
    Public Function AddDimOrd(SpcRec As BlockTableRecord, BegPnt As Point3d, EndPnt As Point3d, ConStr As String) As OrdinateDimension

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction
        ThsTrn = TrnMgr.TopTransaction

        Dim DimRef As New OrdinateDimension()
        DimRef.SetDatabaseDefaults()
        ' With UsingXAxis False the ordinate measures along the Y axis of the drawing relative to
        ' Origin.
        DimRef.UsingXAxis = False
        DimRef.Origin = BegPnt
        ' Origin and DefiningPoint are the same point, so the measured ordinate is zero and the
        ' visible text comes from ConStr; EndPnt only sets where the leader ends.
        DimRef.DefiningPoint = BegPnt
        DimRef.LeaderEndPoint = EndPnt
        DimRef.DimensionText = ConStr
        SpcRec.AppendEntity(DimRef)
        ThsTrn.AddNewlyCreatedDBObject(DimRef, True)
        DimRef.Dimscale = ActDbs.Dimscale

        Return DimRef

    End Function

    '=======================================================================================================================================
    Public Function AddEllipse(SpcRec As BlockTableRecord, CenPnt As Point3d, MajAxi As Vector3d, AspRat As Double) As Ellipse

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction

        Dim NorVec As New Vector3d(0.0F, 0.0F, 1.0F)
        ThsTrn = TrnMgr.TopTransaction
        ' The major axis vector gives both direction and semi-major length, and AspRat is minor
        ' over major; start and end parameters of 0 give a full, closed ellipse. Example: MajAxi
        ' (10,0,0) with AspRat 0.5 gives semi-axes 10 along X and 5 along Y.
        Dim EllObj As New Ellipse(CenPnt, NorVec, MajAxi, AspRat, 0, 0)
        EllObj.SetDatabaseDefaults()
        SpcRec.AppendEntity(EllObj)
        ThsTrn.AddNewlyCreatedDBObject(EllObj, True)

        Return EllObj

    End Function

    '=======================================================================================================================================
    Public Function AddFace(SpcRec As BlockTableRecord, P1 As Point3d, P2 As Point3d, P3 As Point3d, P4 As Point3d) As Face

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction
        ThsTrn = TrnMgr.TopTransaction

        Dim FacObj As New Face()
        FacObj.SetDatabaseDefaults()
        ' Vertices are stored in the order given, indexes 0 to 3; passing the same point as P3 and
        ' P4 gives a triangular face.
        FacObj.SetVertexAt(0, P1)
        FacObj.SetVertexAt(1, P2)
        FacObj.SetVertexAt(2, P3)
        FacObj.SetVertexAt(3, P4)
        SpcRec.AppendEntity(FacObj)
        ThsTrn.AddNewlyCreatedDBObject(FacObj, True)

        Return FacObj

    End Function

    '=======================================================================================================================================
    Public Function AddHatch(SpcRec As BlockTableRecord, SngOid As ObjectId, UsePat As String, UseScl As Double) As Hatch
        '_________________________________________________________________________________Get AutoCAD objects


        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction
        ThsTrn = TrnMgr.TopTransaction

        ' This overload hatches inside an existing closed boundary given by SngOid and keeps the
        ' hatch associative with it.
        Dim HatObj As New Hatch

        HatObj.SetDatabaseDefaults()
        HatObj.SetHatchPattern(HatchPatternType.PreDefined, UsePat)
        ' The scale is only applied to non-SOLID patterns and only when positive; zero or a
        ' negative UseScl keeps the default pattern scale.
        If UsePat <> "SOLID" Then If UseScl > 0 Then HatObj.PatternScale = UseScl

        ' The pattern is applied again after the scale change so the pattern lines are rebuilt at
        ' the new scale.
        HatObj.SetHatchPattern(HatchPatternType.PreDefined, UsePat)

        SpcRec.AppendEntity(HatObj)
        ThsTrn.AddNewlyCreatedDBObject(HatObj, True)

        ' Associativity and the boundary loop are set only after the hatch is database-resident,
        ' because both link the hatch to another database object.
        HatObj.Associative = True
        HatObj.AppendLoop(HatchLoopTypes.Default, SupExtObjectId.ToCollection(SngOid))
        ' EvaluateHatch computes the fill from the loop; a boundary it cannot evaluate throws
        ' straight to the caller, unlike the point-list overload below.
        HatObj.EvaluateHatch(True)

        Return HatObj

    End Function

    '=======================================================================================================================================
    Public Function AddHatch(SpcRec As BlockTableRecord, PntLst As List(Of Point3d), UsePat As String, UseScl As Double, UseAng As Double, UseDbl As Boolean, Optional RetPln As Boolean = False) As Hatch
        '_________________________________________________________________________________Get AutoCAD objects


        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction
        ThsTrn = TrnMgr.TopTransaction

        ' A temporary closed lightweight polyline is built from the points to serve as the hatch
        ' boundary; only X and Y are used and the elevation stays at the default, so any Z in
        ' PntLst is ignored.
        Dim PlnObj As New Polyline(PntLst.Count)
        PlnObj.SetDatabaseDefaults()
        For PtrVal = 0 To PntLst.Count - 1
            ' A bulge of 0 makes every boundary segment straight; the polyline is closed below, so
            ' the last point need not repeat the first.
            PlnObj.AddVertexAt(PtrVal, New Point2d(PntLst(PtrVal).X, PntLst(PtrVal).Y), 0.0F, 0.0F, 0.0F)
        Next
        PlnObj.Closed = True
        SpcRec.AppendEntity(PlnObj)
        ThsTrn.AddNewlyCreatedDBObject(PlnObj, True)

        Dim HatObj As New Hatch

        HatObj.SetDatabaseDefaults()
        HatObj.SetHatchPattern(HatchPatternType.PreDefined, UsePat)
        ' UseAng goes through ToRadians before it becomes the pattern angle, while UseDbl is
        ' passed on as the PatternDouble flag.
        HatObj.PatternAngle = ToRadians(UseAng)
        HatObj.PatternDouble = UseDbl
        If UsePat <> "SOLID" Then If UseScl > 0 Then HatObj.PatternScale = UseScl

        ' The pattern is set again after angle, double and scale have changed so the pattern is
        ' rebuilt with those values.
        HatObj.SetHatchPattern(HatchPatternType.PreDefined, UsePat)

        SpcRec.AppendEntity(HatObj)
        ThsTrn.AddNewlyCreatedDBObject(HatObj, True)

        ' The hatch stays associative only when the boundary polyline is kept; when RetPln is
        ' False the boundary is erased below, so no association to it is made.
        HatObj.Associative = RetPln
        HatObj.AppendLoop(HatchLoopTypes.Default, SupExtObjectId.ToCollection(PlnObj.ObjectId))
        ' Any exception from evaluation is swallowed, so the hatch is returned even if its fill
        ' could not be computed.
        Try
            HatObj.EvaluateHatch(True)
        Catch ex As Exception

        End Try

        ' The hatch keeps its own copy of the loop geometry, so erasing the temporary boundary
        ' leaves the fill in place; only the hatch is returned, whichever way RetPln is set.
        If Not RetPln Then PlnObj.Erase()

        Return HatObj

    End Function

    '=======================================================================================================================================
    Public Function AddImage(BlkRec As BlockTableRecord, ImgDef As RasterImageDef, InsPnt As Point3d, UseWid As Double, UseHgt As Double) As RasterImage

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction
        ThsTrn = TrnMgr.TopTransaction


        Dim ImgRef As New RasterImage()
        ' ImgDef must already be in the database, since the image refers to it through its
        ' ObjectId.
        ImgRef.SetDatabaseDefaults(ActDbs)

        ImgRef.ImageDefId = ImgDef.ObjectId
        ' The insertion point is the lower-left corner and the U and V vectors set both size and
        ' direction: an unrotated image exactly UseWid wide and UseHgt high in drawing units.
        ImgRef.Orientation = New CoordinateSystem3d(InsPnt, New Vector3d(UseWid, 0, 0), New Vector3d(0, UseHgt, 0))

        BlkRec.AppendEntity(ImgRef)
        ThsTrn.AddNewlyCreatedDBObject(ImgRef, True)
        ' AssociateRasterDef runs after the image is database-resident so the definition and image
        ' are linked through a reactor, which lets the image follow changes to the definition.
        ImgRef.AssociateRasterDef(ImgDef)

        Return ImgRef

    End Function

    '=======================================================================================================================================
    Public Function AddImage(BlkRec As BlockTableRecord, ImgDef As RasterImageDef, InsPnt As Point3d, SclFac As Double) As RasterImage

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction
        ThsTrn = TrnMgr.TopTransaction


        Dim ImgRef As New RasterImage()
        ImgRef.SetDatabaseDefaults(ActDbs)

        ImgRef.ImageDefId = ImgDef.ObjectId

        ' Pixel count divided by pixels per inch gives inches, which is then multiplied by SclFac.
        ' Example: 1000 pixels at 0.254 mm per pixel is 100 pixels per inch, giving 10 inches, so
        ' a SclFac of 25.4 makes the image 254 units wide.
        Dim VtpWid As Double = ImgDef.Size.X / (25.4 / ImgDef.ResolutionMMPerPixel.X) * SclFac
        Dim VtpHgt As Double = ImgDef.Size.Y / (25.4 / ImgDef.ResolutionMMPerPixel.Y) * SclFac
        ImgRef.Orientation = New CoordinateSystem3d(InsPnt, New Vector3d(VtpWid, 0, 0), New Vector3d(0, VtpHgt, 0))

        BlkRec.AppendEntity(ImgRef)
        ThsTrn.AddNewlyCreatedDBObject(ImgRef, True)
        ImgRef.AssociateRasterDef(ImgDef)

        Return ImgRef

    End Function

    '=======================================================================================================================================
    Public Function AddImage(BlkRec As BlockTableRecord, ImgDef As RasterImageDef, WldLst As List(Of String)) As RasterImage

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction
        ThsTrn = TrnMgr.TopTransaction

        Dim AngXax As Double

        '____________________________________________________________________________________________Get World File Values
        Dim VtpWid As Double = SupExtStrings.ToDouble(WldLst(0).Trim)
        ' The six entries are read in world-file order: X pixel size, the two rotation terms, Y
        ' pixel size, then X and Y of the upper-left pixel centre; WldLst needs at least six
        ' entries or the indexing throws.
        Dim HelXpc As Double = SupExtStrings.ToDouble(WldLst(1).Trim)
        Dim HelYpc As Double = SupExtStrings.ToDouble(WldLst(2).Trim)
        Dim VtpHgt As Double = SupExtStrings.ToDouble(WldLst(3).Trim)
        Dim HelXvc As Double = SupExtStrings.ToDouble(WldLst(4).Trim)
        Dim HelYvc As Double = SupExtStrings.ToDouble(WldLst(5).Trim)

        '___________________________________________________________________________________Update Raster Image Values
        Dim ImgRef As New RasterImage()
        ImgRef.ImageDefId = ImgDef.ObjectId
        ' Both signs are flipped: a positive value becomes negative, and a negative or zero value
        ' becomes its absolute value. A world file's usual negative Y pixel size, such as -0.5,
        ' becomes 0.5.
        If HelYpc > 0 Then HelYpc = -HelYpc Else HelYpc = Math.Abs(HelYpc)
        If VtpHgt > 0 Then VtpHgt = -VtpHgt Else VtpHgt = Math.Abs(VtpHgt)
        ' The world-file coordinates of the upper-left pixel centre are used as a provisional
        ' origin; the final origin is worked out from the corners below.
        Dim OrgPnt As New Point3d(HelXvc, HelYvc, 0)
        ' The U vector spans the full image width: the per-pixel X step (X size and rotation term)
        ' times the pixel count. With a pixel size of 2, no rotation and 100 columns it is (200,
        ' 0, 0).
        Dim XvcVec As New Vector3d(VtpWid * ImgDef.Size.X, HelXpc * ImgDef.Size.X, 0)
        ' The V vector is built the same way from the flipped terms and the row count, so a
        ' flipped Y size of 0.5 with 80 rows gives (0, 40, 0).
        Dim YvcVec As New Vector3d(HelYpc * ImgDef.Size.Y, VtpHgt * ImgDef.Size.Y, 0)

        ' A provisional orientation is applied only so that SupExtRasterRef.Corners can report the
        ' corners for these vectors.
        ImgRef.Orientation = New CoordinateSystem3d(OrgPnt, XvcVec, YvcVec)
        Dim ImgCor As List(Of Point3d) = SupExtRasterRef.Corners(ImgRef)
        ' MinLen is half the length of one pixel step along the image X direction; a pixel size of
        ' 2 with no rotation gives 1. The first move goes from corner 1 along the direction from
        ' corner 2 to corner 1 by that amount.
        Dim GetPnt As New Point3d : AngXax = AngleFromX(ImgCor(2), ImgCor(1)) : Dim MinLen As Double = (New Vector2d(VtpWid, HelXpc)).Length / 2
        GetPnt = PntPolarX(ImgCor(1), AngXax, MinLen)
        Dim LinSeg As LineSegment3d = New LineSegment3d(ImgCor(1), ImgCor(0))
        Dim AngYax As Double = AngleFromX(ImgCor(1), ImgCor(0))
        ' MinWid is likewise half of one pixel step along the image Y direction, using the flipped
        ' values.
        Dim MinWid As Double = ((New Vector2d(VtpHgt, HelYpc)).Length / 2)
        ' The second move goes from the shifted point along the direction from corner 1 toward
        ' corner 0, by twice the length of that edge less MinWid.
        GetPnt = PntPolarX(GetPnt, AngYax, LinSeg.Length * 2 - MinWid)
        ' Only the origin changes: the U and V vectors stay the same, so size and rotation are
        ' kept and the image is just translated to the computed point.
        ImgRef.Orientation = New CoordinateSystem3d(GetPnt, XvcVec, YvcVec)

        BlkRec.AppendEntity(ImgRef)
        ThsTrn.AddNewlyCreatedDBObject(ImgRef, True)
        ImgRef.AssociateRasterDef(ImgDef)

        Return ImgRef

    End Function

    '=======================================================================================================================================
    Public Function AddInsert(SpcRec As BlockTableRecord, InsRec As BlockTableRecord, InsPnt As Point3d, SclFac As Double, RotAng As Double, Optional AttDic As Dictionary(Of String, String) = Nothing) As BlockReference

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction

        '_______________________________________________________________________________Open tables and records
        ThsTrn = TrnMgr.TopTransaction
        ' The reference points to InsRec by ObjectId, so InsRec must already be a record in the
        ' block table.
        Dim BlkRef As New BlockReference(InsPnt, InsRec.ObjectId)
        BlkRef.SetDatabaseDefaults()
        ' RotAng is in radians; the scale is uniform in X, Y and Z.
        BlkRef.Rotation = RotAng
        ' Colour index 0 is AutoCAD's ByBlock colour.
        BlkRef.ColorIndex = 0
        BlkRef.ScaleFactors = New Scale3d(SclFac, SclFac, SclFac)
        BlkRef.Normal = Vector3d.ZAxis

        SpcRec.AppendEntity(BlkRef)
        ThsTrn.AddNewlyCreatedDBObject(BlkRef, True)

        ' Adding a BlockReference does not create its attributes by itself, so one
        ' AttributeReference is built here for each AttributeDefinition found in the block
        ' definition.
        If InsRec.HasAttributeDefinitions Then
            For Each ObjID As ObjectId In InsRec
                Dim Ent As Entity = DirectCast(ThsTrn.GetObject(ObjID, OpenMode.ForRead), Entity)
                If TypeOf Ent Is AttributeDefinition Then
                    Dim AttDef As AttributeDefinition = DirectCast(Ent, AttributeDefinition)
                    Dim AttRef As New AttributeReference
                    AttRef.SetDatabaseDefaults(ActDbs)
                    ' Applying the reference's BlockTransform places each attribute with the
                    ' insert's position, rotation and scale.
                    AttRef.SetAttributeFromBlock(AttDef, BlkRef.BlockTransform)
                    ' The lookup uses the upper-cased tag, so AttDic keys must be upper case. For
                    ' example AttDic("TITLE") = "Plan" fills a definition tagged Title, while a
                    ' key "Title" would never match; a missing key or a Nothing value keeps the
                    ' definition's default text.
                    If AttDic IsNot Nothing Then If AttDic.ContainsKey(AttRef.Tag.ToUpper) Then If AttDic(AttRef.Tag.ToUpper) IsNot Nothing Then AttRef.TextString = AttDic(AttRef.Tag.ToUpper)
                    ' The attribute is appended to the reference before it is registered with the
                    ' transaction, following the same owner-first order as the entities.
                    BlkRef.AttributeCollection.AppendAttribute(AttRef)
                    ThsTrn.AddNewlyCreatedDBObject(AttRef, True)
                    ' FieldUpdate is only called once the attribute is in the database, and it is
                    ' passed the owning reference's ObjectId.
                    FieldUpdate(AttRef, BlkRef.ObjectId)
                End If
            Next
        End If

        Return BlkRef

    End Function

    '=======================================================================================================================================
    Public Function AddLeader(SpcRec As BlockTableRecord, BegPnt As Point3d, EndPnt As Point3d, ConStr As String) As Leader

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction

        ThsTrn = TrnMgr.TopTransaction
        Dim TxtObj As New MText
        ' The text height read below is the default applied by SetDatabaseDefaults.
        TxtObj.SetDatabaseDefaults()
        ' The text side follows the leader direction. Example: BegPnt (0,0) with EndPnt (10,5)
        ' attaches the text middle-left, offset from EndPnt at angle 0 by half the text height; a
        ' leader pointing left attaches it middle-right, offset at angle Math.PI / 2.
        If EndPnt.X > BegPnt.X Then
            TxtObj.Attachment = AttachmentPoint.MiddleLeft
            TxtObj.Location = PntPolar(EndPnt, 0, TxtObj.TextHeight * 0.5)
        Else
            TxtObj.Attachment = AttachmentPoint.MiddleRight
            TxtObj.Location = PntPolar(EndPnt, Math.PI / 2, TxtObj.TextHeight * 0.5)
        End If
        SupExtText.SetContents(TxtObj, ConStr)
        ' A width of 0 turns off wrapping, so the text stays on the lines ConStr gives it.
        TxtObj.Width = 0
        SpcRec.AppendEntity(TxtObj)
        ThsTrn.AddNewlyCreatedDBObject(TxtObj, True)

        Dim LdrObj As New Leader
        LdrObj.SetDatabaseDefaults()
        ' The leader takes the database's DIMSCALE so its arrowhead size matches the drawing's
        ' dimensions.
        LdrObj.Dimscale = ActDbs.Dimscale
        LdrObj.AppendVertex(BegPnt)
        LdrObj.AppendVertex(EndPnt)
        LdrObj.HasArrowHead = True
        SpcRec.AppendEntity(LdrObj)
        ThsTrn.AddNewlyCreatedDBObject(LdrObj, True)
        ' The annotation can only be linked once both objects are database-resident;
        ' EvaluateLeader then recomputes the leader geometry against the attached text.
        LdrObj.Annotation = TxtObj.ObjectId
        LdrObj.EvaluateLeader()

        Return LdrObj

    End Function

    '=======================================================================================================================================
    Public Function AddLine(SpcRec As BlockTableRecord, X1 As Double, Y1 As Double, X2 As Double, Y2 As Double) As Line

        ' Convenience overload: both ends are placed at Z 0 before the Point3d overload does the
        ' work.
        Return AddLine(SpcRec, New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))

    End Function

    '=======================================================================================================================================
    Public Function AddLine(SpcRec As BlockTableRecord, BegPnt As Point3d, EndPnt As Point3d) As Line

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction

        ThsTrn = TrnMgr.TopTransaction
        Dim LinObj As New Line(BegPnt, EndPnt)
        LinObj.SetDatabaseDefaults()
        SpcRec.AppendEntity(LinObj)
        ThsTrn.AddNewlyCreatedDBObject(LinObj, True)

        Return LinObj

    End Function

    '=======================================================================================================================================
    Public Function AddMtext(SpcRec As BlockTableRecord, InsPnt As Point3d, ConStr As String) As MText

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction

        ThsTrn = TrnMgr.TopTransaction
        Dim TxtObj As New MText
        TxtObj.SetDatabaseDefaults()
        TxtObj.Location = InsPnt
        ' Contents that begin exactly with the RTF header, which is case-sensitive and must be at
        ' position 0, go through the RTF loader; anything else goes through
        ' SupExtText.SetContents.
        If ConStr.StartsWith("{\rtf1") Then TxtObj.SetContentsRtf(ConStr) Else SupExtText.SetContents(TxtObj, ConStr)
        SpcRec.AppendEntity(TxtObj)
        ThsTrn.AddNewlyCreatedDBObject(TxtObj, True)

        Return TxtObj

    End Function

    '=======================================================================================================================================
    Public Function AddMtext(SpcRec As BlockTableRecord, InsPnt As Point3d, RotAng As Double, AttPnt As AttachmentPoint, ConStr As String) As MText

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction

        ThsTrn = TrnMgr.TopTransaction
        Dim TxtObj As New MText
        TxtObj.SetDatabaseDefaults()
        TxtObj.Location = InsPnt
        ' RotAng is in radians, and the attachment point decides which part of the text box sits
        ' on InsPnt.
        TxtObj.Rotation = RotAng
        TxtObj.Attachment = AttPnt
        SupExtText.SetContents(TxtObj, ConStr)
        SpcRec.AppendEntity(TxtObj)
        ThsTrn.AddNewlyCreatedDBObject(TxtObj, True)

        Return TxtObj

    End Function

    '=======================================================================================================================================
    Public Function AddMleader(SpcRec As BlockTableRecord, BegPnt As Point3d, EndPnt As Point3d, ConStr As String) As MLeader

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction

        ThsTrn = TrnMgr.TopTransaction()
        Dim ObjMln As New MLeader
        ObjMln.SetDatabaseDefaults()
        ' The current MLEADERSCALE system variable is applied as a scaling about BegPnt before any
        ' leader line is added, so the arrow and landing sizes follow the drawing's scale setting.
        Dim SysVal As Double = CDbl(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("MLEADERSCALE"))
        ObjMln.TransformBy(Matrix3d.Scaling(SysVal, BegPnt))
        ' AddLeader returns the index of a new leader cluster, and AddLeaderLine adds a line to
        ' that cluster and returns the line's index; both indexes are needed for the vertex calls
        ' below.
        Dim LdrIdx As Integer = ObjMln.AddLeader
        Dim LinIdx As Integer = ObjMln.AddLeaderLine(LdrIdx)
        Dim Dogleg As Double = ObjMln.DoglegLength + ObjMln.LandingGap
        ' When the leader runs to the right (BegPnt left of EndPnt), the dogleg points along +X
        ' and the text attaches as for a left leader; otherwise the dogleg points along -X and the
        ' text attaches as for a right leader.
        If BegPnt.X < EndPnt.X Then
            ObjMln.SetDogleg(LdrIdx, Vector3d.XAxis)
            ObjMln.SetTextAttachmentType(TextAttachmentType.AttachmentMiddle, LeaderDirectionType.LeftLeader)
        Else
            ObjMln.SetDogleg(LdrIdx, Vector3d.XAxis.MultiplyBy(-1))
            ObjMln.SetTextAttachmentType(TextAttachmentType.AttachmentMiddle, LeaderDirectionType.RightLeader)
        End If
        ' The first vertex is the arrow end at BegPnt and the last is where the landing starts at
        ' EndPnt.
        ObjMln.AddFirstVertex(LinIdx, BegPnt)
        ObjMln.AddLastVertex(LinIdx, EndPnt)
        ' Text content is only set when IsValid accepts ConStr; otherwise the multileader keeps
        ' its default content type.
        If IsValid(ConStr) Then
            ObjMln.ContentType = ContentType.MTextContent
            Dim TxtObj As New Autodesk.AutoCAD.DatabaseServices.MText()
            TxtObj.SetDatabaseDefaults()
            SupExtText.SetContents(TxtObj, ConStr)
            ' The temporary MText is never added to the database; it is disposed once it has been
            ' assigned to the multileader.
            ObjMln.MText = TxtObj
            TxtObj.Dispose()
        End If

        ' Unlike most Add functions, the multileader is appended only after it is fully
        ' configured.
        SpcRec.AppendEntity(ObjMln)
        ThsTrn.AddNewlyCreatedDBObject(ObjMln, True)

        Return ObjMln

    End Function

    '=======================================================================================================================================
    Public Function AddMline(SpcRec As BlockTableRecord, PntLst As List(Of Point3d)) As Mline

        Dim ClsPln As Boolean

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction

        ThsTrn = TrnMgr.TopTransaction

        '________________________________________________________________________Check if equal begin/end vertices
        ClsPln = False
        ' A closing point equal to the first is removed from the caller's own list and turned into
        ' a closed flag. For example five points with the last equal to the first leave four
        ' vertices and a closed mline; an empty list throws at index 0.
        If PntLst(0).Equals(PntLst(PntLst.Count - 1)) Then
            PntLst.RemoveAt(PntLst.Count - 1)
            ClsPln = True
        End If

        '__________________________________________________________________________________________Make mline object

        Dim MliObj As New Mline
        MliObj.SetDatabaseDefaults()
        ' Style, scale and justification all come from the database's current mline settings, so
        ' the result matches what the MLINE command would draw at that moment.
        MliObj.Style = ActDbs.CmlstyleID
        MliObj.Scale = ActDbs.Cmlscale
        MliObj.Normal = Vector3d.ZAxis
        ' The stored justification value is cast straight to MlineJustification.
        MliObj.Justification = CType(ActDbs.Cmljust, MlineJustification)

        For VtxVal = 0 To PntLst.Count - 1
            MliObj.AppendSegment(PntLst(VtxVal))
        Next

        MliObj.IsClosed = ClsPln
        SpcRec.AppendEntity(MliObj)
        ThsTrn.AddNewlyCreatedDBObject(MliObj, True)

        Return MliObj

    End Function

    '=======================================================================================================================================
    Public Function AddPoint(SpcRec As BlockTableRecord, InsPnt As Point3d) As DBPoint

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction

        '_______________________________________________________________________________Open tables and records
        Dim NorVec As New Vector3d(0.0F, 0.0F, 1.0F)
        ThsTrn = TrnMgr.TopTransaction
        ' Only the location is set; the point's on-screen style comes from the drawing settings.
        Dim PntObj As New DBPoint(InsPnt)
        PntObj.SetDatabaseDefaults()
        SpcRec.AppendEntity(PntObj)
        ThsTrn.AddNewlyCreatedDBObject(PntObj, True)

        Return PntObj

    End Function

    '=======================================================================================================================================
    Public Function AddPolyline(SpcRec As BlockTableRecord, BegPnt As Point3d, EndPnt As Point3d, Optional PlnWid As Double = 0) As Entity

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction

        ThsTrn = TrnMgr.TopTransaction

        ' The Z values are compared for exact equality. (0,0,5)-(10,0,5) gives a lightweight
        ' polyline at elevation 5, while (0,0,0)-(10,0,3) gives a Polyline3d. The return type is
        ' Entity, so callers must check which type they got.
        If BegPnt.Z.Equals(EndPnt.Z) Then
            Dim PlnObj As New Polyline(2)
            PlnObj.SetDatabaseDefaults()
            PlnObj.AddVertexAt(0, SupExtPoint3d.To2D(BegPnt), 0.0F, 0.0F, 0.0F)
            PlnObj.AddVertexAt(1, SupExtPoint3d.To2D(EndPnt), 0.0F, 0.0F, 0.0F)
            ' The width is applied along the whole polyline; the default of 0 draws a thin line.
            PlnObj.ConstantWidth = PlnWid
            PlnObj.Elevation = BegPnt.Z
            ' Plinegen runs the linetype pattern continuously across vertices instead of
            ' restarting it at each vertex.
            PlnObj.Plinegen = True
            SpcRec.AppendEntity(PlnObj)
            ThsTrn.AddNewlyCreatedDBObject(PlnObj, True)
            Return PlnObj
        Else
            Dim PntLst As New List(Of Point3d), PlnObj3d As Polyline3d
            PntLst.Add(BegPnt) : PntLst.Add(EndPnt)
            ' The 3D branch is always open and takes no width.
            PlnObj3d = New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntLst), False)
            PlnObj3d.SetDatabaseDefaults()
            SpcRec.AppendEntity(PlnObj3d)
            ThsTrn.AddNewlyCreatedDBObject(PlnObj3d, True)
            Return PlnObj3d
        End If

    End Function

    '=======================================================================================================================================
    Public Function AddPolylineX(SpcRec As BlockTableRecord, PntLst As List(Of Point3d), Optional BulLst As List(Of Double) = Nothing) As Entity

        Dim ClsPln As Boolean

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction

        ThsTrn = TrnMgr.TopTransaction

        '________________________________________________________________________Check if equal begin/end vertices
        ClsPln = False
        ' As in AddMline, an equal closing point is removed from the caller's list and turned into
        ' a closed flag.
        If PntLst(0).Equals(PntLst(PntLst.Count - 1)) Then
            PntLst.RemoveAt(PntLst.Count - 1)
            ClsPln = True
        End If

        '_______________________________________________________________________________Check if flat 3D polyline
        If SupExtPoint3d.IsFlat(PntLst, -1) Then
            '___________________________________________________________________________Create polyline structure
            If BulLst Is Nothing Then
                ' A missing or empty bulge list is passed to SupGenDouble.SetValues with the point
                ' count and 0 before it is indexed per vertex; a list given with entries must hold
                ' at least one bulge per point.
                SupGenDouble.SetValues(BulLst, PntLst.Count, 0)
            Else
                If BulLst.Count = 0 Then SupGenDouble.SetValues(BulLst, PntLst.Count, 0)
            End If
            Dim PlnObj As New Polyline(PntLst.Count)
            PlnObj.SetDatabaseDefaults()
            For PtrVal = 0 To PntLst.Count - 1
                ' The bulge at vertex i shapes the segment from i to i+1 and equals the tangent of
                ' a quarter of the arc's included angle, so 1 gives a semicircle and 0 a straight
                ' segment.
                PlnObj.AddVertexAt(PtrVal, SupExtPoint3d.To2D(PntLst(PtrVal)), BulLst(PtrVal), 0.0F, 0.0F)
            Next
            PlnObj.Closed = ClsPln
            PlnObj.Elevation = PntLst(0).Z
            PlnObj.Plinegen = True
            SpcRec.AppendEntity(PlnObj)
            ThsTrn.AddNewlyCreatedDBObject(PlnObj, True)

            Return PlnObj
        Else
            ' The 3D polyline keeps every point's Z and uses the closed flag worked out above.
            Dim PlnObj3d As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntLst), ClsPln)
            PlnObj3d.SetDatabaseDefaults()
            SpcRec.AppendEntity(PlnObj3d)
            ThsTrn.AddNewlyCreatedDBObject(PlnObj3d, True)
            Return PlnObj3d
        End If

    End Function

    '=======================================================================================================================================
    Public Function Add3dPolyline(SpcRec As BlockTableRecord, PntLst As List(Of Point3d)) As Polyline3d

        Dim ClsPln As Boolean

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction

        ThsTrn = TrnMgr.TopTransaction

        '________________________________________________________________________Check if equal begin/end vertices
        ClsPln = False
        ' Same closing rule as the other point-list builders: an equal last point is removed from
        ' PntLst and the polyline is closed.
        If PntLst(0).Equals(PntLst(PntLst.Count - 1)) Then
            PntLst.RemoveAt(PntLst.Count - 1)
            ClsPln = True
        End If

        '___________________________________________________________________________Create polyline 3d structure
        Dim PlnObj3d As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntLst), ClsPln)
        PlnObj3d.SetDatabaseDefaults()
        SpcRec.AppendEntity(PlnObj3d)
        ThsTrn.AddNewlyCreatedDBObject(PlnObj3d, True)

        Return PlnObj3d

    End Function

    '=======================================================================================================================================
    Public Function AddLwPolyline(SpcRec As BlockTableRecord, PntLst As List(Of Point3d), Optional BulLst As List(Of Double) = Nothing) As Polyline

        Dim ClsPln As Boolean

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction

        ThsTrn = TrnMgr.TopTransaction

        '________________________________________________________________________Check if equal begin/end vertices
        ClsPln = False
        ' An equal closing point is removed from the caller's list, giving a closed polyline with
        ' one vertex fewer.
        If PntLst(0).Equals(PntLst(PntLst.Count - 1)) Then
            PntLst.RemoveAt(PntLst.Count - 1)
            ClsPln = True
        End If

        '___________________________________________________________________________Create polyline structure
        If BulLst Is Nothing Then
            ' Bulges follow the same rule as in AddPolylineX: a missing or empty list goes through
            ' SupGenDouble.SetValues before indexing.
            SupGenDouble.SetValues(BulLst, PntLst.Count, 0)
        Else
            If BulLst.Count = 0 Then SupGenDouble.SetValues(BulLst, PntLst.Count, 0)
        End If
        Dim PlnObj As New Polyline(PntLst.Count)
        PlnObj.SetDatabaseDefaults()
        For PtrVal = 0 To PntLst.Count - 1
            PlnObj.AddVertexAt(PtrVal, SupExtPoint3d.To2D(PntLst(PtrVal)), BulLst(PtrVal), 0.0F, 0.0F)
        Next
        PlnObj.Closed = ClsPln
        ' This always builds a 2D polyline; only the first point's Z is kept as the elevation and
        ' the Z of every other point is dropped.
        PlnObj.Elevation = PntLst(0).Z
        PlnObj.Plinegen = True
        SpcRec.AppendEntity(PlnObj)
        ThsTrn.AddNewlyCreatedDBObject(PlnObj, True)

        Return PlnObj

    End Function

    '=======================================================================================================================================
    Public Function AddRegion(ByRef SpcRec As BlockTableRecord, OidLst As List(Of ObjectId)) As Region

        '________________________________________________________________________________Initiate transaction type
        Dim ObjCol As New DBObjectCollection()
        Dim RegCol As DBObjectCollection
        Dim OutRgn As Region

        '_________________________________________________________________________________________Add entities to collection
        For Each EntOid As ObjectId In OidLst
            ' ObjectId.GetObject opens through the top transaction, so a transaction must already
            ' be running; the ids should be curves that form closed loops.
            Dim GetEdg As Entity = EntOid.GetObject(OpenMode.ForRead)
            ObjCol.Add(CType(GetEdg, DBObject))
        Next

        '________________________________________________________________________________________________________________Add region entities 
        RegCol = Region.CreateFromCurves(ObjCol)

        '______________________________________________________________________________Add first entity of the region collect
        OutRgn = CType(RegCol.Item(0), Region)
        OutRgn.SetDatabaseDefaults()

        ' Every further region is united into the first and then disposed, since it was never
        ' added to the database. Two overlapping squares, for example, become one region covering
        ' their combined area.
        For RegIdx As Integer = 1 To RegCol.Count - 1
            OutRgn.BooleanOperation(BooleanOperationType.BoolUnite, CType(RegCol.Item(RegIdx), Region))
            CType(RegCol.Item(RegIdx), IDisposable).Dispose()
        Next

        '_______________________________________________________________________________________________Append the entity
        SpcRec.AppendEntity(OutRgn)
        ' Registration goes through ActTrn rather than the top transaction used by the other Add
        ' functions.
        ActTrn.AddNewlyCreatedDBObject(OutRgn, True)

        Return OutRgn

    End Function

    '=======================================================================================================================================
    Public Function AddRegion(ByRef BlkRec As BlockTableRecord, OutLst As List(Of ObjectId), InnLst As List(Of ObjectId)) As Region

        ' The outer and inner curve lists are turned into regions separately, and each list needs
        ' at least one closed loop, otherwise Item(0) throws below.
        Dim ObjCol As New DBObjectCollection()
        For Each OutOid As ObjectId In OutLst
            Dim OutEnt As Entity = OutOid.GetObject(OpenMode.ForRead)
            ObjCol.Add(CType(OutEnt, DBObject))
        Next
        Dim HolCol As New DBObjectCollection()
        For Each InnOid As ObjectId In InnLst
            Dim InnEnt As Entity = InnOid.GetObject(OpenMode.ForRead)
            HolCol.Add(CType(InnEnt, DBObject))
        Next

        Dim DbjCol As DBObjectCollection = Region.CreateFromCurves(ObjCol)
        Dim HolObj As DBObjectCollection = Region.CreateFromCurves(HolCol)

        Dim OutRgn As Region = CType(DbjCol.Item(0), Region)
        Dim InnRgn As Region = CType(HolObj.Item(0), Region)

        OutRgn.SetDatabaseDefaults()
        InnRgn.SetDatabaseDefaults()

        ' All outer regions are united into one, all inner regions into another, and the merged-in
        ' pieces are disposed since they never enter the database.
        For RegIdx As Integer = 1 To DbjCol.Count - 1
            OutRgn.BooleanOperation(BooleanOperationType.BoolUnite, CType(DbjCol.Item(RegIdx), Region))
            CType(DbjCol.Item(RegIdx), IDisposable).Dispose()
        Next
        For RegIdx As Integer = 1 To HolObj.Count - 1
            InnRgn.BooleanOperation(BooleanOperationType.BoolUnite, CType(HolObj.Item(RegIdx), Region))
            CType(HolObj.Item(RegIdx), IDisposable).Dispose()
        Next
        ' Subtracting the united inner region cuts the holes out. Example: a 10 by 10 outer square
        ' minus a circle of radius 2 leaves an area of 100 - 4π, about 87.43.
        OutRgn.BooleanOperation(BooleanOperationType.BoolSubtract, InnRgn)

        BlkRec.AppendEntity(OutRgn)
        ActTrn.AddNewlyCreatedDBObject(OutRgn, True)

        Return OutRgn

    End Function

    '=======================================================================================================================================
    Public Function AddSolid(SpcRec As BlockTableRecord, PntLst As List(Of Point3d)) As Solid

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction

        '_______________________________________________________________________________Open tables and records
        ThsTrn = TrnMgr.TopTransaction
        ' With three points the first is appended to the caller's list, making a triangle; fewer
        ' than three points, or any other count below four, throws when PntLst(3) is read.
        If PntLst.Count = 3 Then PntLst.Add(PntLst(0))
        ' A Solid's third and fourth corners are crossed, so passing 0, 1, 3, 2 lets callers list
        ' corners around the outline. The square (0,0),(1,0),(1,1),(0,1) becomes
        ' Solid((0,0),(1,0),(0,1),(1,1)), which fills the square.
        Dim SldObj As New Solid(PntLst(0), PntLst(1), PntLst(3), PntLst(2))
        SldObj.SetDatabaseDefaults()
        SpcRec.AppendEntity(SldObj)
        ThsTrn.AddNewlyCreatedDBObject(SldObj, True)

        Return SldObj

    End Function

    '=======================================================================================================================================
    Public Function AddSpline(SpcRec As BlockTableRecord, PntLst As List(Of Point3d)) As Spline

        Dim ClsPln As Boolean

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction

        ThsTrn = TrnMgr.TopTransaction

        '________________________________________________________________________Check if equal begin/end vertices
        ClsPln = False
        ' An equal closing point is removed from PntLst and the spline is made closed.
        If PntLst(0).Equals(PntLst(PntLst.Count - 1)) Then
            PntLst.RemoveAt(PntLst.Count - 1)
            ClsPln = True
        End If

        '_______________________________________________________________________________________________Add spline
        Dim SplObj As New Spline(SupExtPntCollection.ToCollection(PntLst), ClsPln, KnotParameterizationEnum.Chord, 3, 0)
        SplObj.SetDatabaseDefaults()
        If ClsPln Then
            Dim NurSpl As NurbsData = SplObj.NurbsData
        End If
        SpcRec.AppendEntity(SplObj)
        ThsTrn.AddNewlyCreatedDBObject(SplObj, True)

        Return SplObj

    End Function

    '=======================================================================================================================================
    Public Function AddStrings(SpcRec As BlockTableRecord, DrwLst As List(Of String)) As List(Of ObjectId)

        '________________________________________________________________________________Adds string list to drawing
        Dim OidLst As New List(Of ObjectId)
        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction
        ThsTrn = TrnMgr.TopTransaction

        '_______________________________________________________________________________Open tables and records

        For Each DrwStr As String In DrwLst
            ' Each record is a comma-separated line: field 0 is the record code and field 1 the
            ' colour index. Numeric fields convert implicitly from String using the current
            ' culture, and records with an unknown code produce nothing.
            Dim CmpLst As List(Of String) = New List(Of String)(DrwStr.Split(","c))

            Select Case CmpLst(0)

                Case "DO"
                    '_______________________________________________________________________Add donought (filled circle)
                    Dim TanQtr As Double = Math.Tan(Math.PI / 4), BasPnt As New Point3d(CmpLst(2), CmpLst(3), 0), HdwAvg As Double = (CmpLst(5) - CmpLst(4)) * 0.5
                    Using PlnObj As New Polyline(2)
                        PlnObj.SetDatabaseDefaults()
                        PlnObj.AddVertexAt(0, New Point2d(BasPnt.X, BasPnt.Y - (CmpLst(4) - HdwAvg * 0.5)), TanQtr, 0.0F, 0.0F)
                        ' Both vertices are inserted at index 0, so this second vertex ends up
                        ' first.
                        PlnObj.AddVertexAt(0, New Point2d(BasPnt.X, BasPnt.Y + (CmpLst(4) - HdwAvg * 0.5)), TanQtr, 0.0F, 0.0F)
                        PlnObj.ConstantWidth = HdwAvg
                        PlnObj.ColorIndex = CmpLst(1)
                        PlnObj.Closed = True

                        SpcRec.AppendEntity(PlnObj)
                        ThsTrn.AddNewlyCreatedDBObject(PlnObj, True)
                        ' The ObjectId is recorded inside the Using block, before the wrapper is
                        ' disposed at End Using.
                        OidLst.Add(PlnObj.ObjectId)
                    End Using

                Case "LA"
                    '_________________________________________________________________________________Add circular arc
                    Dim BasPnt As New Point3d(CmpLst(2), CmpLst(3), 0),
                        BegAng As Double = Azimuth2Math(DegRad(CmpLst(5))),
                        EndAng As Double = Azimuth2Math(DegRad(CmpLst(6)))
                    Using AcrObj As New Arc(BasPnt, CmpLst(4), BegAng, EndAng)
                        AcrObj.SetDatabaseDefaults()
                        AcrObj.ColorIndex = CmpLst(1)
                        SpcRec.AppendEntity(AcrObj)
                        ThsTrn.AddNewlyCreatedDBObject(AcrObj, True)
                        OidLst.Add(AcrObj.ObjectId)
                    End Using

                Case "LC"
                    '_______________________________________________________________________________Add circular circle
                    Dim BasPnt As New Point3d(CmpLst(2), CmpLst(3), 0), NorVec As New Vector3d(0.0F, 0.0F, 1.0F), BasRad As Double = CmpLst(4)
                    Using CirObj As New Circle(BasPnt, NorVec, BasRad)
                        CirObj.SetDatabaseDefaults()
                        CirObj.ColorIndex = CmpLst(1)
                        SpcRec.AppendEntity(CirObj)
                        ThsTrn.AddNewlyCreatedDBObject(CirObj, True)
                        OidLst.Add(CirObj.ObjectId)
                    End Using

                Case "LL"
                    '___________________________________________________________________________________________Add Line
                    Dim BasPnt As New Point3d(CmpLst(2), CmpLst(3), 0), EndPnt As New Point3d(CmpLst(4), CmpLst(5), 0)
                    ' Exactly six fields give a plain line; a seventh field, which is a width,
                    ' gives a two-vertex polyline instead. "LL,1,0,0,10,0" is a line, and
                    ' "LL,1,0,0,10,0,0.5" is a polyline 0.5 wide.
                    If CmpLst.Count = 6 Then
                        Using LinObj As New Line(BasPnt, EndPnt)
                            LinObj.SetDatabaseDefaults()
                            LinObj.ColorIndex = CmpLst(1)
                            SpcRec.AppendEntity(LinObj)
                            ThsTrn.AddNewlyCreatedDBObject(LinObj, True)
                            OidLst.Add(LinObj.ObjectId)
                        End Using
                    Else
                        Using PlnObj As New Polyline(2)
                            PlnObj.SetDatabaseDefaults()
                            PlnObj.AddVertexAt(0, SupExtPoint3d.To2D(BasPnt), 0.0F, 0.0F, 0.0F)
                            PlnObj.AddVertexAt(1, SupExtPoint3d.To2D(EndPnt), 0.0F, 0.0F, 0.0F)
                            PlnObj.ColorIndex = CmpLst(1)
                            PlnObj.ConstantWidth = CmpLst(6)
                            SpcRec.AppendEntity(PlnObj)
                            ThsTrn.AddNewlyCreatedDBObject(PlnObj, True)
                            OidLst.Add(PlnObj.ObjectId)
                        End Using
                    End If

                Case "PL"
                    '_______________________________________________________________________________________________Add Polyline
                    Dim PntNum As Integer = 4
                    Using PlnObj As New Polyline
                        PlnObj.SetDatabaseDefaults()
                        For VtxNdx As Integer = 4 To CmpLst.Count - 1 Step 2
                            ' Each vertex is inserted at index 0, so the polyline holds the pairs
                            ' in reverse order. "PL,7,0,True,0,0,10,0,10,5" gives vertices (10,5),
                            ' (10,0), (0,0).
                            PlnObj.AddVertexAt(0, New Point2d(CmpLst(VtxNdx + 0), CmpLst(VtxNdx + 1)), 0.0F, 0.0F, 0.0F)
                        Next
                        PlnObj.ColorIndex = CmpLst(1)
                        PlnObj.ConstantWidth = CmpLst(2)
                        ' The closed flag converts from text, such as "True" or "False", to
                        ' Boolean.
                        PlnObj.Closed = CmpLst(3)
                        SpcRec.AppendEntity(PlnObj)
                        ThsTrn.AddNewlyCreatedDBObject(PlnObj, True)
                        OidLst.Add(PlnObj.ObjectId)
                    End Using

                Case "PO"
                    '________________________________________________________________________________________________Add Point
                    Dim BasPnt As New Point3d(CmpLst(2), CmpLst(3), 0)
                    Using PntObj As New DBPoint(BasPnt)
                        PntObj.SetDatabaseDefaults()
                        PntObj.ColorIndex = CmpLst(1)
                        SpcRec.AppendEntity(PntObj)
                        ThsTrn.AddNewlyCreatedDBObject(PntObj, True)
                        OidLst.Add(PntObj.ObjectId)
                    End Using

                Case "SO"
                    '________________________________________________________________________________________________Add Solid
                    Dim LftUpr As New Point3d(CmpLst(2), CmpLst(3), 0), RgtUpr As New Point3d(CmpLst(4), CmpLst(5), 0), LftLwr As New Point3d(CmpLst(6), CmpLst(7), 0),
                        RgtLwr As New Point3d(CmpLst(6), CmpLst(7), 0)
                    If CmpLst.Count = 10 Then RgtLwr = New Point3d(CmpLst(8), CmpLst(9), 0)
                    Using SldObj As New Solid(LftUpr, RgtUpr, LftLwr, RgtLwr)
                        SldObj.SetDatabaseDefaults()
                        SldObj.ColorIndex = CmpLst(1)
                        SpcRec.AppendEntity(SldObj)
                        ThsTrn.AddNewlyCreatedDBObject(SldObj, True)
                        OidLst.Add(SldObj.ObjectId)
                    End Using

                Case "TA"
                    '________________________________________________________________________________Add attribute definition
                    Dim AtdPnt As New Point3d(CmpLst(2), CmpLst(3), 0)
                    Using AtdObj As New AttributeDefinition

                        AtdObj.SetDatabaseDefaults()
                        AtdObj.ColorIndex = CmpLst(1)
                        AtdObj.Position = AtdPnt
                        AtdObj.Tag = CmpLst(4)
                        AtdObj.Height = CmpLst(5)
                        ' "BL" keeps the default left-baseline placement. Any other code is read
                        ' as vertical letter B, M or T followed by horizontal letter L, C or R,
                        ' for example "MC" for middle centre; unknown letters leave that mode
                        ' unchanged, and a code shorter than two characters throws.
                        If CmpLst(6) <> "BL" Then
                            Select Case CmpLst(6).Substring(0, 1)
                                Case "B" : AtdObj.VerticalMode = TextVerticalMode.TextBase
                                Case "M" : AtdObj.VerticalMode = TextVerticalMode.TextVerticalMid
                                Case "T" : AtdObj.VerticalMode = TextVerticalMode.TextTop
                            End Select
                            Select Case CmpLst(6).Substring(1, 1)
                                Case "L" : AtdObj.HorizontalMode = TextHorizontalMode.TextLeft
                                Case "C" : AtdObj.HorizontalMode = TextHorizontalMode.TextCenter
                                Case "R" : AtdObj.HorizontalMode = TextHorizontalMode.TextRight
                            End Select
                            ' With a justification other than left-baseline, the text is placed by
                            ' its alignment point, so that point is set to the same position.
                            AtdObj.AlignmentPoint = AtdPnt
                        End If
                        If CmpLst.Count >= 8 Then
                            AtdObj.Visible = CmpLst(7)
                        End If
                        If CmpLst.Count >= 9 Then
                            ' When field 8 is present, the multiline flag is set from it and the
                            ' alignment point is set to the position again.
                            AtdObj.IsMTextAttributeDefinition = CType(CmpLst(8), Boolean)
                            AtdObj.AlignmentPoint = AtdPnt
                        End If

                        SpcRec.AppendEntity(AtdObj)
                        ThsTrn.AddNewlyCreatedDBObject(AtdObj, True)
                        OidLst.Add(AtdObj.ObjectId)
                    End Using

                Case "TL"
                    '___________________________________________________________________________________________________Add Text
                    Using TxtObj As New MText
                        TxtObj.SetDatabaseDefaults()
                        ' Field 2 is the numeric AttachmentPoint value, 3 the height, 4 the wrap
                        ' width, 5 the rotation in radians, 6 and 7 the location and 8 the
                        ' contents; any text after a further comma is split off and dropped.
                        TxtObj.Location = New Point3d(CmpLst(6), CmpLst(7), 0)
                        TxtObj.Rotation = CmpLst(5)
                        TxtObj.Attachment = CType(SupExtStrings.ToDouble(CmpLst(2)), AttachmentPoint)
                        TxtObj.ColorIndex = CmpLst(1)
                        TxtObj.TextHeight = CmpLst(3)
                        TxtObj.Width = CmpLst(4)
                        SupExtText.SetContents(TxtObj, CmpLst(8))
                        SpcRec.AppendEntity(TxtObj)
                        ThsTrn.AddNewlyCreatedDBObject(TxtObj, True)
                        OidLst.Add((TxtObj.ObjectId))
                    End Using

            End Select

        Next
        ' The ids come back in record order, one for each recognised record.
        Return OidLst

    End Function

    '=======================================================================================================================================
    Public Function AddTile(BlkRec As BlockTableRecord, BoxExt As Extents3d, ConStr As String, Optional PlnWid As Double = 0) As List(Of ObjectId)
        '________________________________________________________________________________Point array for first block

        Dim TrnMgr As TransactionManager = ActDbs.TransactionManager
        Dim ThsTrn As Transaction

        '_______________________________________________________________________________Open tables and records
        ThsTrn = TrnMgr.TopTransaction

        ' The box is drawn from the extents' min and max corners; their Z values are used for
        ' elevation and thickness.
        Dim LwrLft As Point3d, UprRgt As Point3d : LwrLft = BoxExt.MinPoint : UprRgt = BoxExt.MaxPoint

        Dim PlnObj As New Polyline(4)
        Dim ContObj As MText
        Dim XcoPos As Double
        Dim YcoPos As Double
        Dim ZcoPos As Double
        Dim ScaXyz As Double
        Dim GrpDic As DBDictionary
        Dim OidLst As New List(Of ObjectId)

        PlnObj.SetDatabaseDefaults()
        ' The vertices run lower-left, upper-left, upper-right, lower-right, and the polyline is
        ' closed below.
        PlnObj.AddVertexAt(0, New Point2d(LwrLft.X, LwrLft.Y), 0.0F, 0.0F, 0.0F)
        PlnObj.AddVertexAt(1, New Point2d(LwrLft.X, UprRgt.Y), 0.0F, 0.0F, 0.0F)
        PlnObj.AddVertexAt(2, New Point2d(UprRgt.X, UprRgt.Y), 0.0F, 0.0F, 0.0F)
        PlnObj.AddVertexAt(3, New Point2d(UprRgt.X, LwrLft.Y), 0.0F, 0.0F, 0.0F)
        ' The outline sits at the top Z and has a negative thickness equal to the box height, so
        ' it extrudes down to the bottom Z. For Z from 0 to 3 the elevation is 3 and the thickness
        ' -3.
        PlnObj.Elevation = UprRgt.Z
        PlnObj.Thickness = -(UprRgt.Z - LwrLft.Z)
        PlnObj.ConstantWidth = PlnWid

        PlnObj.Closed = True
        BlkRec.AppendEntity(PlnObj)
        ThsTrn.AddNewlyCreatedDBObject(PlnObj, True)
        OidLst.Add(PlnObj.ObjectId)

        '____________________________________________________________________________________Add main scale text
        ContObj = New MText
        ContObj.SetDatabaseDefaults()
        ContObj.Attachment = AttachmentPoint.MiddleCenter
        ' The text is centred on the box in X, Y and Z, with a middle-centre attachment.
        YcoPos = LwrLft.Y + (UprRgt.Y - LwrLft.Y) * 0.5
        XcoPos = LwrLft.X + (UprRgt.X - LwrLft.X) * 0.5
        ZcoPos = LwrLft.Z + (UprRgt.Z - LwrLft.Z) * 0.5
        ContObj.Location = New Point3d(XcoPos, YcoPos, ZcoPos)
        ' Windows line breaks become MText paragraph codes.
        ContObj.Contents = ConStr.Replace(vbCrLf, "\P")
        BlkRec.AppendEntity(ContObj)
        ThsTrn.AddNewlyCreatedDBObject(ContObj, True)
        ' ActualWidth is only measured once the text is in the database. The text is then scaled
        ' about its own location so that it spans 75% of the box width: a box 100 wide with text
        ' 20 wide gives a scale of 3.75, or 75 units.
        ScaXyz = (UprRgt.X - LwrLft.X) / ContObj.ActualWidth * 0.75
        ContObj.TransformBy(Matrix3d.Scaling(ScaXyz, ContObj.Location))
        OidLst.Add((ContObj.ObjectId))

        '_________________________________________________________________________________________________Make group
        GrpDic = CType(ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite), DBDictionary)
        Using TxtGrp As New Group
            ' The group is named in the dictionary before it is registered with the transaction,
            ' and is only filled and made anonymous after that; the name comes from
            ' SupExtDateTime.DateTimeKey.
            GrpDic.SetAt(SupExtDateTime.DateTimeKey, TxtGrp)
            ThsTrn.AddNewlyCreatedDBObject(TxtGrp, True)
            TxtGrp.Append(SupExtObjectId.ToCollection(OidLst))
            TxtGrp.SetAnonymous()
        End Using

        ' The list holds the outline's id followed by the text's id, the same ids that went into
        ' the group.
        Return OidLst

    End Function

    '=======================================================================================================================================
    Public Sub Center(ByRef BlkRec As BlockTableRecord)

        ' Nothing for a Point3d is the origin, so the displacement runs from the extents' centre
        ' to (0,0,0). A centre of (5,5,0) moves every entity by (-5,-5,0).
        Dim BlkExt As Extents3d = Extents(BlkRec)
        Dim Disply As Vector3d = SupExtExtents3d.Center(BlkExt).GetVectorTo(Nothing)
        For Each TblOid As ObjectId In BlkRec
            ' Every entity is opened for write through the running transaction and moved by the
            ' same vector, so the layout stays the same relative to itself.
            Dim AnyEnt As Entity = TblOid.GetObject(OpenMode.ForWrite)
            AnyEnt.TransformBy(Matrix3d.Displacement(Disply))
        Next

    End Sub

    '=======================================================================================================================================
    Public Sub Corner(ByRef BlkRec As BlockTableRecord, Optional CorNum As BoxPosition = BoxPosition.UpperLeft)

        Dim BlkExt As Extents3d = Extents(BlkRec)
        Dim Disply As Vector3d = Nothing
        ' The chosen corner of the extents is moved to the origin; BoxPosition.Center matches no
        ' case here, so the vector stays zero and nothing moves.
        Select Case CorNum
            Case BoxPosition.LowerLeft : Disply = SupExtExtents3d.LowerLeft(BlkExt).GetVectorTo(Nothing)
            Case BoxPosition.UpperLeft : Disply = SupExtExtents3d.UpperLeft(BlkExt).GetVectorTo(Nothing)
            Case BoxPosition.UpperRight : Disply = SupExtExtents3d.UpperRight(BlkExt).GetVectorTo(Nothing)
            Case BoxPosition.LowerRight : Disply = SupExtExtents3d.LowerRight(BlkExt).GetVectorTo(Nothing)
        End Select

        For Each TblOid As ObjectId In BlkRec
            Dim AnyEnt As Entity = TblOid.GetObject(OpenMode.ForWrite)
            AnyEnt.TransformBy(Matrix3d.Displacement(Disply))
        Next

    End Sub

    '=======================================================================================================================================
    Public Sub EmptyContents(ByRef BlkRec As BlockTableRecord, Optional MatTyp As List(Of String) = Nothing)
        '___________________________________________________________________________________Cycle through block records

        Dim AddEnt As Boolean


        ' With no MatTyp every entity is erased. Otherwise only entities whose runtime type name,
        ' such as "Line" or "Circle", appears in the list are erased; the match is case-sensitive.
        For Each BlkOid As ObjectId In BlkRec

            AddEnt = True

            '______________________________________________________________________________________________Filter by type
            Dim AnyEnt As Entity = BlkOid.GetObject(OpenMode.ForWrite)
            If MatTyp IsNot Nothing AndAlso Not MatTyp.Contains(AnyEnt.GetType.Name) Then AddEnt = False

            '__________________________________________________________________________________Add qualified objects id
            If AddEnt Then AnyEnt.Erase() : AnyEnt.Dispose()

        Next

    End Sub

    '=======================================================================================================================================
    Public Function Extents(BlkRec As BlockTableRecord) As Extents3d

        Dim BlkExt As New Extents3d
        For Each TblOid As ObjectId In BlkRec
            Dim AnyEnt As Entity = TblOid.GetObject(OpenMode.ForRead)
            ' Rays and xlines are infinite, so only their two defining points are added to the
            ' box.
            If TypeOf AnyEnt Is Ray Then
                Dim AnyRay As Ray = CType(AnyEnt, Ray)
                BlkExt.AddPoint(AnyRay.BasePoint) : BlkExt.AddPoint(AnyRay.SecondPoint)
            ElseIf TypeOf AnyEnt Is Xline Then
                Dim AnyRay As Xline = CType(AnyEnt, Xline)
                BlkExt.AddPoint(AnyRay.BasePoint) : BlkExt.AddPoint(AnyRay.SecondPoint)
            Else
                ' Entities whose geometric extents cannot be computed throw; the exception is
                ' swallowed and they are left out of the result.
                Try
                    BlkExt.AddExtents(AnyEnt.GeometricExtents)
                Catch ex As Exception

                End Try
            End If
        Next
        Return BlkExt

    End Function

    '=======================================================================================================================================
    Public Sub SetOrigin(ByRef BlkRec As BlockTableRecord, Optional CorNum As BoxPosition = BoxPosition.UpperLeft)
        '___________________________________________________________________________________________Get block extents
        Dim BlkExt As Extents3d = Extents(BlkRec)

        '________________________________________________________________________________Select corner for starting

        Select Case CorNum

            Case BoxPosition.LowerLeft
                BlkRec.Origin = SupExtExtents3d.LowerLeft(BlkExt)

            Case BoxPosition.UpperLeft
                BlkRec.Origin = SupExtExtents3d.UpperLeft(BlkExt)

            Case BoxPosition.UpperRight
                BlkRec.Origin = SupExtExtents3d.UpperRight(BlkExt)

            Case BoxPosition.LowerRight
                BlkRec.Origin = SupExtExtents3d.LowerRight(BlkExt)

            Case BoxPosition.Center
                BlkRec.Origin = SupExtExtents3d.Center(BlkExt)

        End Select

    End Sub

    '=======================================================================================================================================
    Public Sub Scale(BlkRec As BlockTableRecord, SclFac As Double)
        '_________________________________________________________________________________________________________________Create extents
        Dim BlkExt As New Extents3d()

        '___________________________________________________________________________________Cycle through block records
        For Each BlkOid As ObjectId In BlkRec

            ' Each entity is scaled about the origin, since Nothing is (0,0,0): a factor of 2
            ' moves a point at (3,4) to (6,8).
            Dim AnyEnt As Entity = BlkOid.GetObject(OpenMode.ForWrite)

            AnyEnt.TransformBy(Matrix3d.Scaling(SclFac, Nothing))

        Next

    End Sub

    '=======================================================================================================================================
    Public Function BlockNames(BlkNam As String) As String

        '__________________________________________________________________________________________Block is dynamic block

        BlockNames = BlkNam
        ' Opens its own transaction and commits it; the indexer throws if BlkNam is not in the
        ' block table.
        Dim AncBlk As BlockTableRecord, BlkTbl As BlockTable, Collect As ObjectIdCollection
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            BlkTbl = CType(ActDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            AncBlk = CType(BlkTbl(BlkNam).GetObject(OpenMode.ForRead), BlockTableRecord)
            ' For a dynamic block each anonymous representation name is appended with a backquote,
            ' which escapes the leading asterisk in AutoCAD wildcard matching. The result reads
            ' like "Door,`*U12,`*U15", a pattern that matches the named block and its anonymous
            ' copies.
            If AncBlk.IsDynamicBlock Then

                '___________________________________________________________________________________________Cycle through objects
                Collect = AncBlk.GetAnonymousBlockIds
                For Each IdxVal As ObjectId In Collect
                    Dim BlkRec As BlockTableRecord = IdxVal.GetObject(OpenMode.ForRead)
                    BlockNames = BlockNames & ",`" & BlkRec.Name
                Next

            End If
            Trans.Commit()
        End Using

    End Function

    '=======================================================================================================================================
    Public Function TagList(BlkRec As BlockTableRecord) As List(Of String)
        '_________________________________________________________________________________Get AutoCAD objects

        '___________________________________________________________________________Step through attribute definitions
        TagList = New List(Of String)
        ' Tags are upper-cased and kept in the record's order; duplicates are not removed.
        For Each AtbOid As ObjectId In BlkRec
            Dim AnyEnt As Entity = AtbOid.GetObject(OpenMode.ForRead)
            If TypeOf AnyEnt Is AttributeDefinition Then
                Dim AnyAtd As AttributeDefinition = DirectCast(AnyEnt, AttributeDefinition)
                TagList.Add(AnyAtd.Tag.ToUpper)
            End If
        Next

    End Function

    '=======================================================================================================================================
    Public Function ImageCapture(BlkRec As BlockTableRecord, UseWid As Integer, UseHgt As Integer, Optional ZomFac As Double = 0.95) As System.Drawing.Bitmap

        '_____________________________________________________________________________________________Return empty image
        ImageCapture = New System.Drawing.Bitmap(1, 1)

        '_______________________________________________________________________________________________Make drawing view
        Dim WrkExt As Extents3d = Extents(BlkRec)
        ' The snapshot rectangle is exactly UseWid by UseHgt, while the off-screen device is sized
        ' one pixel larger in each direction.
        Dim ImpRec As New System.Drawing.Rectangle(0, 0, UseWid, UseHgt)
        ' The graphics manager comes from the active document, so a document must be open.
        Dim GrcMgr As Autodesk.AutoCAD.GraphicsSystem.Manager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GraphicsManager
        Dim OfsDev As Device = GrcMgr.CreateAutoCADOffScreenDevice
        Dim BlkMod As Model = GrcMgr.CreateAutoCADModel
        Dim BlkView As Autodesk.AutoCAD.GraphicsSystem.View = GrcMgr.CreateAutoCADView(BlkRec)

        OfsDev.OnSize(New System.Drawing.Size(UseWid + 1, UseHgt + 1))
        OfsDev.Add(BlkView)
        OfsDev.Update()

        '______________________________________________________________________________________________Position drawing
        BlkView.Add(BlkRec, BlkMod)
        BlkView.ZoomExtents(WrkExt.MinPoint, WrkExt.MaxPoint)
        BlkView.Zoom(ZomFac)

        ImageCapture = BlkView.GetSnapshot(ImpRec)

        '_________________________________________________________________________________Remove entities from view
        BlkView.EraseAll()
        OfsDev.Erase(BlkView)
        BlkView.Dispose()

    End Function

    '=======================================================================================================================================
    Public Function InsertCounts(ByRef BlkRec As BlockTableRecord) As Dictionary(Of String, Integer)

        '_______________________________________________________________________________________Step through all entities

        Dim SrtDic As SortedDictionary(Of String, Integer) = New SortedDictionary(Of String, Integer)
        For Each EntOid As ObjectId In BlkRec
            Dim AnyEnt As Entity = EntOid.GetObject(OpenMode.ForRead)
            '____________________________________________________________________________________________________Get insert
            If SplitLast(AnyEnt.GetType.ToString) = "BlockReference" Then
                Dim BlkRef As BlockReference = DirectCast(AnyEnt, BlockReference)
                If Not BlkRef.Name.StartsWith("*") Then
                    '________________________________________________________________________________Tabulate dynamic block
                    If Not SrtDic.ContainsKey(BlkRef.Name) Then
                        SrtDic.Add(BlkRef.Name, 1)
                    Else
                        SrtDic(BlkRef.Name) += 1
                    End If
                End If
            End If
        Next
        '___________________________________________________________________________________________________Save sorted
        InsertCounts = New Dictionary(Of String, Integer)
        ' The sorted dictionary is copied in ascending key order, so three inserts of "Door" and
        ' one of "Chair" are added as Chair 1, then Door 3.
        For Each BlkVal As KeyValuePair(Of String, Integer) In SrtDic
            InsertCounts.Add(BlkVal.Key, BlkVal.Value)
        Next

    End Function

    '=======================================================================================================================================
    Public Function LoadBlock(DefFol As String, BlkNam As String) As Boolean
        '____________________________________________________________________________Set default return value to fail

        LoadBlock = False
        Using BlkTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim BlkTbl As BlockTable
            BlkTbl = CType(ActDbs.BlockTableId.GetObject(OpenMode.ForRead, False), BlockTable)
            ' A block already in the table returns True without loading. Otherwise the result of
            ' BlockLoad on DefFol\BlkNam.dwg is returned and the transaction is committed; Exit
            ' Function still disposes the Using block.
            If Not BlkTbl.Has(BlkNam) Then LoadBlock = ActDbs.BlockLoad(DefFol & "\" & BlkNam & ".dwg", BlkNam) : BlkTrn.Commit() : Exit Function
            ' This path ends without Commit, so the transaction is aborted on dispose; it only
            ' read the table.
            LoadBlock = True
        End Using

    End Function

    '=======================================================================================================================================
    Public Sub MoveToBottom(ByRef BlkRec As BlockTableRecord, ObjOid As ObjectId)

        ' The ids must belong to this record, since each block record has its own draw order
        ' table.
        Dim DrwOdr As DrawOrderTable = CType(BlkRec.DrawOrderTableId.GetObject(OpenMode.ForWrite), DrawOrderTable)
        DrwOdr.MoveToBottom(SupExtObjectId.ToCollection(ObjOid))

    End Sub

    '=======================================================================================================================================
    Public Sub MoveToBottom(ByRef BlkRec As BlockTableRecord, OidLst As List(Of ObjectId))

        Dim DrwOdr As DrawOrderTable = CType(BlkRec.DrawOrderTableId.GetObject(OpenMode.ForWrite), DrawOrderTable)
        ' The whole list is moved to the bottom in one call.
        DrwOdr.MoveToBottom(SupExtObjectId.ToCollection(OidLst))

    End Sub

    '=======================================================================================================================================
    Public Sub MoveToTop(ByRef BlkRec As BlockTableRecord, OidLst As List(Of ObjectId))

        Dim DrwOdr As DrawOrderTable = CType(BlkRec.DrawOrderTableId.GetObject(OpenMode.ForWrite), DrawOrderTable)
        ' The whole list is moved to the top of the record's draw order in one call.
        DrwOdr.MoveToTop(SupExtObjectId.ToCollection(OidLst))

    End Sub

    '=======================================================================================================================================
    Public Sub SetProperties(ByRef BlkRec As BlockTableRecord, RefEnt As Entity)

        ' Common entity properties such as layer, colour and linetype are copied from RefEnt onto
        ' every entity, each opened for write.
        For Each BlkOid As ObjectId In BlkRec
            Dim AnyEnt As Entity = BlkOid.GetObject(OpenMode.ForWrite)
            AnyEnt.SetPropertiesFrom(RefEnt)
        Next

    End Sub

    '=======================================================================================================================================
    Public Sub Write(BlkRec As BlockTableRecord, FilNam As String)

        ' Wblock copies the record's content into a new database, which the Using block disposes
        ' after saving.
        Using BlkDrw As Database = ActDbs.Wblock(BlkRec.ObjectId)
            ' The block's preview icon, when it has one, becomes the saved drawing's thumbnail.
            If BlkRec.PreviewIcon IsNot Nothing Then BlkDrw.ThumbnailBitmap = BlkRec.PreviewIcon
            BlkDrw.SaveAs(FilNam, DwgVersion.Current)
        End Using

    End Sub

    '=======================================================================================================================================
    Public Enum BoxPosition
        ''' <summary>
        ''' Corner handles only the four corners, while SetOrigin also handles Center.
        ''' </summary>
        LowerLeft = 0
        UpperLeft = 1
        UpperRight = 2
        LowerRight = 3
        Center = 4
    End Enum

    '=======================================================================================================================================
    Private Function AngleFromX(BegPnt As Point3d, EndPnt As Point3d) As Double

        ' The vector from BegPnt to EndPnt is measured on the world XY plane, counter-clockwise
        ' from +X, from 0 up to 2π: (0,0) to (0,1) gives π/2.
        Dim RefZro As Point3d = New Point3d(0, 0, 0), RefPln As Plane = New Plane(RefZro, New Vector3d(0, 0, 1)), BotVec As Vector3d = EndPnt - BegPnt
        AngleFromX = BotVec.AngleOnPlane(RefPln)

    End Function

    '=======================================================================================================================================
    Private Function PntPolarX(BasPnt As Point3d, UseAng As Double, HorDis As Double) As Point3d

        ' HorDis is split into X and Y by the angle in radians, and Z is kept: (1,1,0) at π/2 with
        ' distance 2 gives (1,3,0).
        Dim AddXcy As Double = HorDis * Math.Cos(UseAng), AddYcy As Double = HorDis * Math.Sin(UseAng)

        Return New Point3d(BasPnt.X + AddXcy, BasPnt.Y + AddYcy, BasPnt.Z)

    End Function

End Module
