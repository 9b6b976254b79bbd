' Creates drawing entities inside a BlockTableRecord, and moves, measures, images, counts and
' exports the entities of such a record. Most Add… creators follow the same steps: build the
' entity, apply database defaults, set its geometry, append it to the given record, then register
' it with the top transaction of the database from SupExtDatabase.ActDbs. A transaction must
' therefore already be open and the record open for write before any of them is called. The region
' builders register through SupExtEditor.ActTrn instead, while BlockNames and LoadBlock start
' their own transaction. Center, Corner and SetOrigin all read the bounding box from Extents
' before moving entities or the base point.
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Imports Bricscad.ApplicationServices
Imports Bricscad.GraphicsSystem
Imports Bricscad.GraphicsInterface

''' <summary>
''' Members can be called without qualification; the ones marked Extension can also be called as
''' methods on a BlockTableRecord.
''' </summary>
Public Module SupExtBlockRec

#Region "Block Entity Creation"

    ''' <summary>
    ''' Angles are in radians, counterclockwise from the X axis about the fixed Z normal; start 0
    ''' and end π/2 give the quarter arc from CenPnt+(r,0) to CenPnt+(0,r).
    ''' </summary>
    Public Function AddArc(ByVal SpcRec As BlockTableRecord, CenPnt As Point3d, RadVal As Double,
                           BegAng As Double, EndAng As Double) As Arc
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        ' TopTransaction is Nothing when no transaction is open, so the AddNewlyCreatedDBObject
        ' call below depends on the caller having started one on this database.
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim AC1 As New Arc
        AC1.SetDatabaseDefaults()
        AC1.Center = CenPnt
        AC1.Radius = RadVal
        AC1.StartAngle = BegAng
        AC1.EndAngle = EndAng
        AC1.Normal = Vector3d.ZAxis
        ' The entity is appended to its owner first, so it has an ObjectId and a database before
        ' it is registered with the transaction.
        SpcRec.AppendEntity(AC1)
        TR1.AddNewlyCreatedDBObject(AC1, True)
        AddArc = AC1
    End Function

    ''' <summary>
    ''' Same steps as AddArc; the circle lies in the XY plane through its center.
    ''' </summary>
    Public Function AddCircle(ByVal SpcRec As BlockTableRecord, CenPnt As Point3d, RadVal As Double) As Circle
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim CI1 As New Circle
        CI1.SetDatabaseDefaults()
        CI1.Center = CenPnt
        CI1.Radius = RadVal
        CI1.Normal = New Vector3d(0.0, 0.0, 1.0)
        SpcRec.AppendEntity(CI1)
        TR1.AddNewlyCreatedDBObject(CI1, True)
        AddCircle = CI1
    End Function

    ''' <summary>
    ''' DimLinePoint equals the first extension point, so the dimension line runs through BegPnt
    ''' with no offset. The text is placed halfway between the points, and ConStr replaces the
    ''' measured text, where "&lt;&gt;" stands for the measured value.
    ''' </summary>
    Public Function AddDimAli(SpcRec As BlockTableRecord,
                              BegPnt As Point3d, EndPnt As Point3d, ConStr As String) As AlignedDimension
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim AD1 As New AlignedDimension
        AD1.SetDatabaseDefaults()
        AD1.XLine1Point = BegPnt
        AD1.XLine2Point = EndPnt
        AD1.DimLinePoint = BegPnt
        AD1.TextPosition = SupExtPoint3d.HalfWayTo(BegPnt, EndPnt)
        AD1.DimensionText = ConStr
        SpcRec.AppendEntity(AD1)
        TR1.AddNewlyCreatedDBObject(AD1, True)
        ' Dimscale is taken from the database once the dimension is resident, so the new dimension
        ' uses the drawing's current value.
        AD1.Dimscale = SupExtDatabase.ActDbs().Dimscale
        AddDimAli = AD1
    End Function

    ''' <summary>
    ''' Origin and defining point are both BegPnt, so the measured ordinate is zero and the leader
    ''' runs to EndPnt; the visible text comes from ConStr.
    ''' </summary>
    Public Function AddDimOrd(SpcRec As BlockTableRecord,
                              BegPnt As Point3d, EndPnt As Point3d, ConStr As String) As OrdinateDimension
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim OD1 As New OrdinateDimension
        OD1.SetDatabaseDefaults()
        OD1.UsingXAxis = False
        OD1.Origin = BegPnt
        OD1.DefiningPoint = BegPnt
        OD1.LeaderEndPoint = EndPnt
        OD1.DimensionText = ConStr
        SpcRec.AppendEntity(OD1)
        TR1.AddNewlyCreatedDBObject(OD1, True)
        OD1.Dimscale = SupExtDatabase.ActDbs().Dimscale
        AddDimOrd = OD1
    End Function

    ''' <summary>
    ''' AspRat is the minor-to-major ratio, so MajAxi (4,0,0) with 0.5 gives an ellipse 8 wide and 4
    ''' high. The normal is fixed to Z, so MajAxi must lie in the XY plane.
    ''' </summary>
    Public Function AddEllipse(ByVal SpcRec As BlockTableRecord, CenPnt As Point3d, MajAxi As Vector3d, AspRat As Double) As Ellipse
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim NVecVal As New Vector3d(0.0, 0.0, 1.0)
        Dim EL1 As New Ellipse(CenPnt, NVecVal, MajAxi, AspRat, 0.0, 0.0)
        EL1.SetDatabaseDefaults()
        SpcRec.AppendEntity(EL1)
        TR1.AddNewlyCreatedDBObject(EL1, True)
        AddEllipse = EL1
    End Function

    ''' <summary>
    ''' Vertices 0 to 3 are set in the order given; passing the same point as P3 and P4 gives a
    ''' triangular face.
    ''' </summary>
    Public Function AddFace(ByVal SpcRec As BlockTableRecord, P1 As Point3d, P2 As Point3d, P3 As Point3d,
                            P4 As Point3d) As Face
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim AC1 As New Face
        AC1.SetDatabaseDefaults()
        AC1.SetVertexAt(0, P1)
        AC1.SetVertexAt(1, P2)
        AC1.SetVertexAt(2, P3)
        AC1.SetVertexAt(3, P4)
        SpcRec.AppendEntity(AC1)
        TR1.AddNewlyCreatedDBObject(AC1, True)
        AddFace = AC1
    End Function

    ''' <summary>
    ''' Uses the single existing object SngOid as the only boundary loop, so it must be a closed
    ''' boundary the hatch can evaluate; the hatch stays associative with it.
    ''' </summary>
    Public Function AddHatch(SpcRec As BlockTableRecord, SngOid As ObjectId, UsePat As String,
                             UseScl As Double) As Hatch
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim AcHat As New Hatch
        AcHat.SetDatabaseDefaults()
        AcHat.SetHatchPattern(HatchPatternType.PreDefined, UsePat)
        ' A solid fill has no pattern scale, so UseScl is applied only to other patterns and only
        ' when positive; zero or negative keeps the default scale.
        If UsePat <> "SOLID" Then
            If UseScl > 0 Then AcHat.PatternScale = UseScl
        End If
        ' The pattern is set again after the scale change so the pattern lines are rebuilt at the
        ' new scale.
        AcHat.SetHatchPattern(HatchPatternType.PreDefined, UsePat)
        SpcRec.AppendEntity(AcHat)
        TR1.AddNewlyCreatedDBObject(AcHat, True)
        ' Associativity and the boundary loop are set only after the hatch is database-resident,
        ' because the link to the boundary needs the hatch's ObjectId.
        AcHat.Associative = True
        AcHat.AppendLoop(HatchLoopTypes.Default, SupExtObjectId.ToCollection(SngOid))
        ' Unlike the point-list overload, an evaluation failure here is not caught and reaches the
        ' caller.
        AcHat.EvaluateHatch(True)
        AddHatch = AcHat
    End Function

    ''' <summary>
    ''' Builds a closed lightweight polyline from the X and Y of each point, uses it as the hatch
    ''' boundary, then erases it unless RetPln is True. Z is dropped and the polyline sits at the
    ''' default elevation. RetPln therefore decides both whether the boundary survives and whether
    ''' the hatch stays associative with it.
    ''' </summary>
    Public Function AddHatch(ByVal SpcRec As BlockTableRecord, PntLst As List(Of Point3d), UsePat As String, UseScl As Double,
                             UseAng As Double, UseDbl As Boolean, Optional RetPln As Boolean = False) As Hatch
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim AcPla As New Polyline(PntLst.Count)
        AcPla.SetDatabaseDefaults()
        ' The Closed flag adds the final edge, so the list need not repeat its first point at the
        ' end.
        For VerInd As Integer = 0 To PntLst.Count - 1 Step 1
            AcPla.AddVertexAt(VerInd, New Point2d(PntLst(VerInd).X, PntLst(VerInd).Y), 0.0, 0.0, 0.0)
        Next
        AcPla.Closed = True
        SpcRec.AppendEntity(AcPla)
        TR1.AddNewlyCreatedDBObject(AcPla, True)
        Dim AcHat As New Hatch
        AcHat.SetDatabaseDefaults()
        AcHat.SetHatchPattern(HatchPatternType.PreDefined, UsePat)
        ' UseAng is given in degrees and passed through SupGenDouble.ToRadians, so 45 becomes π/4;
        ' PatternDouble adds the crossing set of lines for patterns that support it.
        AcHat.PatternAngle = SupGenDouble.ToRadians(UseAng)
        AcHat.PatternDouble = UseDbl
        If UsePat <> "SOLID" Then
            If UseScl > 0 Then AcHat.PatternScale = UseScl
        End If
        AcHat.SetHatchPattern(HatchPatternType.PreDefined, UsePat)
        SpcRec.AppendEntity(AcHat)
        TR1.AddNewlyCreatedDBObject(AcHat, True)
        AcHat.Associative = RetPln
        AcHat.AppendLoop(HatchLoopTypes.Default, SupExtObjectId.ToCollection(AcPla.ObjectId))
        ' Evaluation errors are swallowed, so a hatch is returned even when its fill could not be
        ' computed, and the erase below still runs.
        Try
            AcHat.EvaluateHatch(True)
        Catch ex As System.Exception
        End Try
        ' The boundary is erased only after evaluation because the fill is computed from it; with
        ' RetPln False the hatch was left non-associative, so it does not depend on the erased
        ' polyline.
        If RetPln = False Then AcPla.Erase()
        AddHatch = AcHat
    End Function

    ''' <summary>
    ''' UseWid and UseHgt are the full width and height in drawing units, carried by the
    ''' orientation's U and V vectors, with InsPnt as the image's base corner.
    ''' </summary>
    Public Function AddImage(ByVal BlkRec As BlockTableRecord, ImgDef As RasterImageDef, InsPnt As Point3d,
                             UseWid As Double, UseHgt As Double) As RasterImage
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim AcImg As New RasterImage
        AcImg.SetDatabaseDefaults(SupExtDatabase.ActDbs())
        AcImg.ImageDefId = ImgDef.ObjectId
        AcImg.Orientation = New CoordinateSystem3d(InsPnt, New Vector3d(UseWid, 0.0, 0.0),
                                                   New Vector3d(0.0, UseHgt, 0.0))
        BlkRec.AppendEntity(AcImg)
        TR1.AddNewlyCreatedDBObject(AcImg, True)
        ' The raster definition is associated only after the image has an ObjectId in the
        ' database.
        AcImg.AssociateRasterDef(ImgDef)
        ' Show together with ShowUnAligned keeps the image drawn when it is rotated or not aligned
        ' with the screen.
        AcImg.DisplayOptions = ImageDisplayOptions.Show Or ImageDisplayOptions.ShowUnAligned
        AcImg.ShowImage = True
        AddImage = AcImg
    End Function

    ''' <summary>
    ''' Sizes the image from its pixel count and resolution instead of explicit drawing units;
    ''' otherwise the steps match the width and height overload.
    ''' </summary>
    Public Function AddImage(ByVal BlkRec As BlockTableRecord, ImgDef As RasterImageDef, InsPnt As Point3d,
                             SclFac As Double) As RasterImage
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim AcImg As New RasterImage
        AcImg.SetDatabaseDefaults(SupExtDatabase.ActDbs())
        AcImg.ImageDefId = ImgDef.ObjectId
        ' 25.4 divided by millimetres per pixel is pixels per inch, so the size is the image's
        ' length in inches times SclFac. For example, 1000 pixels at 0.254 mm per pixel is 100
        ' pixels per inch, giving a width of 10 × SclFac. A resolution of 0 gives an infinite
        ' divisor and a zero width.
        Dim UseWid As Double = ImgDef.Size.X / (25.4 / ImgDef.ResolutionMMPerPixel.X) * SclFac
        Dim UseHgt As Double = ImgDef.Size.Y / (25.4 / ImgDef.ResolutionMMPerPixel.Y) * SclFac
        AcImg.Orientation = New CoordinateSystem3d(InsPnt, New Vector3d(UseWid, 0.0, 0.0),
                                                   New Vector3d(0.0, UseHgt, 0.0))
        BlkRec.AppendEntity(AcImg)
        TR1.AddNewlyCreatedDBObject(AcImg, True)
        AcImg.AssociateRasterDef(ImgDef)
        AcImg.DisplayOptions = ImageDisplayOptions.Show Or ImageDisplayOptions.ShowUnAligned
        AcImg.ShowImage = True
        Return AcImg
    End Function

    ''' <summary>
    ''' Add Image Object with World File
    ''' </summary>
    ''' <returns></returns>
    Public Function AddImage(ByVal BlkRec As BlockTableRecord, ImgDef As RasterImageDef, WldLst As List(Of String)) As RasterImage
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        '''
        ''' Get world file values.
        '''
        Dim EW As Double = SupExtStrings.ToDouble(WldLst(0).Trim)
        ' Together with EW above, the lines follow the world-file order: pixel size in X, rotation
        ' term, rotation term, pixel size in Y, and the X and Y of the upper-left pixel's center.
        Dim RW As Double = SupExtStrings.ToDouble(WldLst(1).Trim)
        Dim RN As Double = SupExtStrings.ToDouble(WldLst(2).Trim)
        Dim NS As Double = SupExtStrings.ToDouble(WldLst(3).Trim)
        Dim WE As Double = SupExtStrings.ToDouble(WldLst(4).Trim)
        Dim SN As Double = SupExtStrings.ToDouble(WldLst(5).Trim)
        '''
        ''' Create RasterImage object.
        '''
        Dim AcImg As New RasterImage
        AcImg.ImageDefId = ImgDef.ObjectId
        ''' Rotation and scale.
        If RN > 0 Then
            ' Both rotation terms here are negated, with zero staying zero. The usual negative Y
            ' pixel size such as -0.5 becomes +0.5, so the V vector below points up in drawing Y.
            RN = -RN
        Else
            RN = Math.Abs(RN)
        End If
        If NS > 0 Then
            NS = -NS
        Else
            NS = Math.Abs(NS)
        End If
        '''
        ''' Make sure the Image Coverage is from LL to UR
        '''
        Dim LLPntTmp = New Point3d(WE, SN, 0)
        ' U spans the whole width as the per-column step times the column count, and V does the
        ' same for rows. With EW 0.5, RW 0 and 100 columns, U is (50,0,0).
        Dim AcVecU As New Vector3d(EW * ImgDef.Size.X, RW * ImgDef.Size.X, 0.0)
        Dim AcVecV As New Vector3d(RN * ImgDef.Size.Y, NS * ImgDef.Size.Y, 0.0)
        ' This first orientation is provisional. It puts the base corner on the world-file
        ' reference (WE,SN) only so SupExtRasterRef.Corners can report the corners of an image
        ' with the right size and direction.
        AcImg.Orientation = New CoordinateSystem3d(LLPntTmp, AcVecU, AcVecV)
        '''
        ''' Corrected insertion point.
        '''
        Dim AcCor As List(Of Point3d) = SupExtRasterRef.Corners(AcImg)
        Dim LLPnt As New Point3d
        ' LLPnt starts at corner 1 and moves half a column step along the direction from corner 2
        ' to corner 1, which is past corner 1. UseSid is half the length of (EW,RW), so 0.25 for
        ' EW 0.5.
        Dim UseAng1 As Double = AngleFromX(AcCor(2), AcCor(1))
        Dim UseSid As Double = New Vector2d(EW, RW).Length * 0.5
        LLPnt = PntPolarX(AcCor(1), UseAng1, UseSid)
        Dim AcLin As New LineSegment3d(AcCor(1), AcCor(0))
        Dim UseAng2 As Double = AngleFromX(AcCor(1), AcCor(0))
        ' The second move runs along the direction from corner 1 to corner 0 by twice that edge's
        ' length less half a row step (UseUnd). For an edge of 100 and NS 0.5 this is 200 - 0.25 =
        ' 199.75.
        Dim UseUnd As Double = New Vector2d(NS, RN).Length * 0.5
        LLPnt = PntPolarX(LLPnt, UseAng2, AcLin.Length * 2 - UseUnd)
        '''
        ''' Set the image at the new insertion.
        '''
        AcImg.Orientation = New CoordinateSystem3d(LLPnt, AcVecU, AcVecV)
        '''
        ''' Add to the database
        '''
        BlkRec.AppendEntity(AcImg)
        TR1.AddNewlyCreatedDBObject(AcImg, True)
        AcImg.AssociateRasterDef(ImgDef)
        AcImg.DisplayOptions = ImageDisplayOptions.Show Or ImageDisplayOptions.ShowUnAligned
        AcImg.ShowImage = True
        Return AcImg
    End Function

    ''' <summary>
    ''' Inserts InsRec at InsPnt with uniform scale SclFac and RotAng in radians. It builds one
    ''' AttributeReference for each AttributeDefinition found in InsRec.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function AddInsert(ByVal SpcRec As BlockTableRecord, InsRec As BlockTableRecord, InsPnt As Point3d, SclFac As Double,
                 RotAng As Double, Optional AttDic As Dictionary(Of String, String) = Nothing) As BlockReference
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim AcIns As New BlockReference(InsPnt, InsRec.ObjectId)
        AcIns.SetDatabaseDefaults()
        AcIns.Rotation = RotAng
        AcIns.ColorIndex = ColorByBlock
        AcIns.ScaleFactors = New Scale3d(SclFac, SclFac, SclFac)
        AcIns.Normal = Vector3d.ZAxis
        SpcRec.AppendEntity(AcIns)
        TR1.AddNewlyCreatedDBObject(AcIns, True)
        ' Only records flagged as having attribute definitions are scanned; entities of other
        ' types are read and skipped.
        If InsRec.HasAttributeDefinitions = True Then
            For Each AttOid As ObjectId In InsRec
                Dim OscEnt As Entity = TR1.GetObject(AttOid, OpenMode.ForRead)
                If TypeOf OscEnt Is AttributeDefinition Then
                    Dim AcAtt As AttributeDefinition = OscEnt
                    Dim AcAtr As New AttributeReference
                    AcAtr.SetDatabaseDefaults(SupExtDatabase.ActDbs())
                    ' SetAttributeFromBlock positions the attribute through the reference's
                    ' BlockTransform, so insertion point, scale and rotation must already be set
                    ' on AcIns at this point.
                    AcAtr.SetAttributeFromBlock(AcAtt, AcIns.BlockTransform)
                    If AttDic IsNot Nothing Then
                        ' Tags are looked up in upper case, so AttDic keys must be upper case
                        ' unless the dictionary was built with a case-insensitive comparer. A key
                        ' whose value is Nothing keeps the definition's default text.
                        If AttDic.ContainsKey(AcAtr.Tag.ToUpper) = True Then
                            If AttDic(AcAtr.Tag.ToUpper) IsNot Nothing Then
                                AcAtr.TextString = AttDic(AcAtr.Tag.ToUpper)
                            End If
                        End If
                    End If
                    ' The attribute is owned by the reference before it is registered, following
                    ' the same owner-first order as the entities.
                    AcIns.AttributeCollection.AppendAttribute(AcAtr)
                    TR1.AddNewlyCreatedDBObject(AcAtr, True)
                    ' SupExtAttributeRef.FieldUpdate receives the reference's id after both
                    ' objects are database-resident.
                    SupExtAttributeRef.FieldUpdate(AcAtr, AcIns.ObjectId)
                End If
            Next
        End If
        AddInsert = AcIns
    End Function

    ''' <summary>
    ''' Creates an MText beside EndPnt and a two-vertex leader with an arrowhead from BegPnt to
    ''' EndPnt, then links the text as the leader's annotation. When EndPnt lies right of BegPnt the
    ''' text is attached middle-left; otherwise it is attached middle-right.
    ''' </summary>
    Public Function AddLeader(ByVal SpcRec As BlockTableRecord, BegPnt As Point3d, EndPnt As Point3d, ConStr As String) As Leader
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim AcTxt As New MText
        AcTxt.SetDatabaseDefaults()
        If EndPnt.X > BegPnt.X Then
            AcTxt.Attachment = AttachmentPoint.MiddleLeft
            ' The text location is offset from EndPnt by half the default text height set by
            ' SetDatabaseDefaults; the angle argument is 0.0 here and 270.0 in the other branch.
            AcTxt.Location = SupGenMath.PntPolar(EndPnt, 0.0, AcTxt.TextHeight * 0.5, Double.MinValue)
        Else
            AcTxt.Attachment = AttachmentPoint.MiddleRight
            AcTxt.Location = SupGenMath.PntPolar(EndPnt, 270.0, AcTxt.TextHeight * 0.5, Double.MinValue)
        End If
        SupExtText.SetContents(AcTxt, ConStr)
        ' A width of 0 lets each line run without wrapping.
        AcTxt.Width = 0.0
        SpcRec.AppendEntity(AcTxt)
        TR1.AddNewlyCreatedDBObject(AcTxt, True)
        Dim AcLea As New Leader
        AcLea.SetDatabaseDefaults()
        AcLea.Dimscale = SupExtDatabase.ActDbs().Dimscale
        AcLea.AppendVertex(BegPnt)
        AcLea.AppendVertex(EndPnt)
        AcLea.HasArrowHead = True
        SpcRec.AppendEntity(AcLea)
        TR1.AddNewlyCreatedDBObject(AcLea, True)
        ' Linking the annotation needs both objects in the database; EvaluateLeader then
        ' recomputes the leader geometry against the attached text.
        AcLea.Annotation = AcTxt.ObjectId
        AcLea.EvaluateLeader()
        AddLeader = AcLea
    End Function

    ''' <summary>
    ''' Convenience overload that builds both points at Z 0 and delegates to the point overload.
    ''' </summary>
    Public Function AddLine(ByVal SpcRec As BlockTableRecord, X1 As Double, Y1 As Double, X2 As Double, Y2 As Double) As Line
        AddLine = AddLine(SpcRec, New Point3d(X1, Y1, 0.0), New Point3d(X2, Y2, 0.0))
    End Function

    Public Function AddLine(ByVal SpcRec As BlockTableRecord, BegPnt As Point3d, EndPnt As Point3d) As Line
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim AcLin As New Line(BegPnt, EndPnt)
        AcLin.SetDatabaseDefaults()
        SpcRec.AppendEntity(AcLin)
        TR1.AddNewlyCreatedDBObject(AcLin, True)
        AddLine = AcLin
    End Function

    Public Function AddMtext(ByVal SpcRec As BlockTableRecord, InsPnt As Point3d, ConStr As String) As MText
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim AcTxt As New MText
        AcTxt.SetDatabaseDefaults()
        AcTxt.Location = InsPnt
        ' Content starting with the RTF header is imported through SetContentsRtf; any other
        ' string goes through SupExtText.SetContents.
        If ConStr.StartsWith("{\rtf1") Then
            AcTxt.SetContentsRtf(ConStr)
        Else
            SupExtText.SetContents(AcTxt, ConStr)
        End If

        SpcRec.AppendEntity(AcTxt)
        TR1.AddNewlyCreatedDBObject(AcTxt, True)
        AddMtext = AcTxt
    End Function

    ''' <summary>
    ''' RotAng is in radians, and AttPnt selects which point of the text box sits on InsPnt.
    ''' </summary>
    Public Function AddMtext(ByVal SpcRec As BlockTableRecord, InsPnt As Point3d, RotAng As Double, AttPnt As AttachmentPoint,
                             ConStr As String) As MText
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim AcTxt As New MText
        AcTxt.SetDatabaseDefaults()
        AcTxt.Location = InsPnt
        AcTxt.Rotation = RotAng
        AcTxt.Attachment = AttPnt
        SupExtText.SetContents(AcTxt, ConStr)
        SpcRec.AppendEntity(AcTxt)
        TR1.AddNewlyCreatedDBObject(AcTxt, True)
        AddMtext = AcTxt
    End Function

    ''' <summary>
    ''' Builds a multileader with one leader line from BegPnt to EndPnt, scaled by the MLEADERSCALE
    ''' system variable, with MText content only when ConStr is valid.
    ''' </summary>
    Public Function AddMleader(SpcRec As BlockTableRecord,
                               BegPnt As Point3d, EndPnt As Point3d, ConStr As String) As MLeader
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim MLeader As New MLeader
        MLeader.SetDatabaseDefaults()
        Dim MScale As Double = Bricscad.ApplicationServices.Application.GetSystemVariable("MLEADERSCALE")
        ' The scaling is applied about BegPnt to the still empty multileader, before any leader or
        ' vertex exists, so it changes its sizes rather than moving later geometry.
        Call MLeader.TransformBy(Matrix3d.Scaling(MScale, BegPnt))
        Dim LeaderInd As Integer = MLeader.AddLeader
        Dim LineInd As Integer = MLeader.AddLeaderLine(LeaderInd)
        Dim DogLen = MLeader.DoglegLength + MLeader.LandingGap
        ' The dogleg points along +X when EndPnt lies right of BegPnt and along -X otherwise; the
        ' text attaches at its middle on the matching side.
        If BegPnt.X < EndPnt.X Then
            MLeader.SetDogleg(LeaderInd, Vector3d.XAxis)
            MLeader.SetTextAttachmentType(TextAttachmentType.TextAttachmentMiddle, LeaderDirectionType.LeaderLeft)
        Else
            MLeader.SetDogleg(LeaderInd, Vector3d.XAxis.MultiplyBy(-1))
            MLeader.SetTextAttachmentType(TextAttachmentType.TextAttachmentMiddle, LeaderDirectionType.LeaderRight)
        End If
        '''
        ''' Set Point
        '''
        MLeader.AddFirstVertex(LineInd, BegPnt)
        MLeader.AddLastVertex(LineInd, EndPnt)
        '''
        ''' Add MText
        '''
        If SupExtStrings.IsValid(ConStr) = True Then
            MLeader.ContentType = ContentType.MTextContent
            Dim AcTxt As New MText
            AcTxt.SetDatabaseDefaults()
            SupExtText.SetContents(AcTxt, ConStr)
            ' The MText is only a template for the content; it is never added to the database, so
            ' it is disposed once assigned.
            MLeader.MText = AcTxt
            AcTxt.Dispose()
        End If
        SpcRec.AppendEntity(MLeader)
        TR1.AddNewlyCreatedDBObject(MLeader, True)
        AddMleader = MLeader
    End Function

    ''' <summary>
    ''' A last point equal to the first is removed from the caller's list and makes the multiline
    ''' closed, so the list passed in is changed. An empty list fails on PntLst(0). Style, scale and
    ''' justification come from the database's current CMLSTYLE, CMLSCALE and CMLJUST values.
    ''' </summary>
    Public Function AddMline(ByVal SpcRec As BlockTableRecord, PntLst As List(Of Point3d)) As Mline
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim IsClosed As Boolean = False
        If PntLst(0).Equals(PntLst(PntLst.Count - 1)) = True Then
            PntLst.RemoveAt(PntLst.Count - 1)
            IsClosed = True
        End If
        Dim McEnt As New Mline
        McEnt.SetDatabaseDefaults()
        McEnt.Style = SupExtDatabase.ActDbs().CmlstyleID
        McEnt.Scale = SupExtDatabase.ActDbs().Cmlscale
        McEnt.Normal = Vector3d.ZAxis
        McEnt.Justification = SupExtDatabase.ActDbs().Cmljust
        For LooInd As Integer = 0 To PntLst.Count - 1 Step 1
            McEnt.AppendSegment(PntLst(LooInd))
        Next
        McEnt.IsClosed = IsClosed
        SpcRec.AppendEntity(McEnt)
        TR1.AddNewlyCreatedDBObject(McEnt, True)
        AddMline = McEnt
    End Function

    ''' <summary>
    ''' Display style and size of the point follow the drawing's PDMODE and PDSIZE settings.
    ''' </summary>
    Public Function AddPoint(ByVal SpcRec As BlockTableRecord, InsPnt As Point3d) As DBPoint
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim NorVec As New Vector3d(0.0, 0.0, 1.0)
        Dim DBP1 As New DBPoint(InsPnt)
        DBP1.SetDatabaseDefaults()
        SpcRec.AppendEntity(DBP1)
        TR1.AddNewlyCreatedDBObject(DBP1, True)
        AddPoint = DBP1
    End Function

    ''' <summary>
    ''' Returns a lightweight polyline when both Z values are equal and a 3D polyline otherwise, so
    ''' callers must check the returned type before casting. PlnWid applies only in the 2D case.
    ''' </summary>
    Public Function AddPolyline(ByVal SpcRec As BlockTableRecord, BegPnt As Point3d, EndPnt As Point3d,
                                Optional PlnWid As Double = 0.0) As Entity
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        '''
        ''' Make a polyline.
        '''
        If BegPnt.Z.Equals(EndPnt.Z) = True Then
            Dim AcPla As New Polyline(2)
            AcPla.SetDatabaseDefaults()
            AcPla.AddVertexAt(0, SupExtPoint3d.To2D(BegPnt), 0.0, 0.0, 0.0)
            AcPla.AddVertexAt(1, SupExtPoint3d.To2D(EndPnt), 0.0, 0.0, 0.0)
            AcPla.ConstantWidth = PlnWid
            ' Lightweight vertices are 2D, so the shared Z is kept as the polyline's elevation.
            AcPla.Elevation = BegPnt.Z
            ' Plinegen makes the linetype pattern run continuously across vertices instead of
            ' restarting at each one.
            AcPla.Plinegen = True
            SpcRec.AppendEntity(AcPla)
            TR1.AddNewlyCreatedDBObject(AcPla, True)
            AddPolyline = AcPla
        Else
            '''
            ''' Make a 3D polyline.
            '''
            Dim PntLst As New List(Of Point3d)
            PntLst.Add(BegPnt)
            PntLst.Add(EndPnt)
            Dim AcPlX As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntLst), False)
            AcPlX.SetDatabaseDefaults()
            SpcRec.AppendEntity(AcPlX)
            TR1.AddNewlyCreatedDBObject(AcPlX, True)
            AddPolyline = AcPlX
        End If
    End Function

    ''' <summary>
    ''' Chooses between the two polyline kinds for any number of points. A closing duplicate point
    ''' is first stripped from the caller's list and sets the closed flag. SupExtPoint3d.IsFlat then
    ''' decides between a bulged lightweight polyline and a 3D polyline, which ignores BulLst.
    ''' </summary>
    Public Function AddPolylineX(ByVal SpcRec As BlockTableRecord, PntLst As List(Of Point3d),
                                Optional BulLst As List(Of Double) = Nothing) As Entity
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim IsClosed As Boolean = False
        If PntLst(0).Equals(PntLst(PntLst.Count - 1)) = True Then
            PntLst.RemoveAt(PntLst.Count - 1)
            IsClosed = True
        End If
        '''
        ''' Make a polyline.
        '''
        If SupExtPoint3d.IsFlat(PntLst, -1) = True Then
            ' A missing or empty bulge list is handed to SupGenDouble.SetValues with the point
            ' count and 0.0, so the loop can read one straight-segment bulge per vertex. A
            ' non-empty list must hold at least as many values as there are points.
            If BulLst Is Nothing = True Then
                SupGenDouble.SetValues(BulLst, PntLst.Count, 0.0)
            ElseIf BulLst.Count = 0 Then
                SupGenDouble.SetValues(BulLst, PntLst.Count, 0.0)
            End If
            Dim AcPla As New Polyline(PntLst.Count)
            AcPla.SetDatabaseDefaults()
            For VerInd As Integer = 0 To PntLst.Count - 1 Step 1
                AcPla.AddVertexAt(VerInd, SupExtPoint3d.To2D(PntLst(VerInd)), BulLst(VerInd), 0.0, 0.0)
            Next
            AcPla.Closed = IsClosed
            ' Every vertex takes the first point's Z through the elevation; the flatness test
            ' above is what justifies dropping the others.
            AcPla.Elevation = PntLst(0).Z
            AcPla.Plinegen = True
            SpcRec.AppendEntity(AcPla)
            TR1.AddNewlyCreatedDBObject(AcPla, True)
            AddPolylineX = AcPla
        Else
            '''
            ''' Make a 3D polyline.
            '''
            Dim AcPlX As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntLst), IsClosed)
            AcPlX.SetDatabaseDefaults()
            SpcRec.AppendEntity(AcPlX)
            TR1.AddNewlyCreatedDBObject(AcPlX, True)
            AddPolylineX = AcPlX
        End If
    End Function

    ''' <summary>
    ''' Always builds straight 3D segments. A repeated closing point is removed from the caller's
    ''' list and closes the polyline instead.
    ''' </summary>
    Public Function Add3dPolyline(ByVal SpcRec As BlockTableRecord, PntLst As List(Of Point3d)) As Polyline3d
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim IsClosed As Boolean = False
        If PntLst(0).Equals(PntLst(PntLst.Count - 1)) = True Then
            PntLst.RemoveAt(PntLst.Count - 1)
            IsClosed = True
        End If
        Dim AcPlX As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntLst), IsClosed)
        AcPlX.SetDatabaseDefaults()
        SpcRec.AppendEntity(AcPlX)
        TR1.AddNewlyCreatedDBObject(AcPlX, True)
        Add3dPolyline = AcPlX
    End Function

    ''' <summary>
    ''' Always builds a lightweight polyline, so every Z after the first is dropped and the shape
    ''' sits at the first point's elevation. Bulges work as in AddPolylineX: points (0,0),(10,0)
    ''' with bulges 1,0 give a half circle of diameter 10 over that segment.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function AddLwPolyline(ByVal SpcRec As BlockTableRecord, PntLst As List(Of Point3d),
                                  Optional BulLst As List(Of Double) = Nothing) As Polyline
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim IsClosed As Boolean = False
        If PntLst(0).Equals(PntLst(PntLst.Count - 1)) = True Then
            PntLst.RemoveAt(PntLst.Count - 1)
            IsClosed = True
        End If
        If BulLst Is Nothing = True Then
            SupGenDouble.SetValues(BulLst, PntLst.Count, 0.0)
        ElseIf BulLst.Count = 0 Then
            SupGenDouble.SetValues(BulLst, PntLst.Count, 0.0)
        End If
        Dim AcPla As New Polyline(PntLst.Count)
        AcPla.SetDatabaseDefaults()
        For VerInd As Integer = 0 To PntLst.Count - 1 Step 1
            AcPla.AddVertexAt(VerInd, SupExtPoint3d.To2D(PntLst(VerInd)), BulLst(VerInd), 0.0, 0.0)
        Next
        AcPla.Closed = IsClosed
        AcPla.Elevation = PntLst(0).Z
        AcPla.Plinegen = True
        SpcRec.AppendEntity(AcPla)
        TR1.AddNewlyCreatedDBObject(AcPla, True)
        AddLwPolyline = AcPla
    End Function

    ''' <summary>
    ''' Add region
    ''' </summary>
    ''' <param name="SpcRec"></param>
    ''' <param name="OidLst"></param>
    ''' <returns></returns>
    Public Function AddRegion(ByRef SpcRec As BlockTableRecord, OidLst As List(Of ObjectId)) As Teigha.DatabaseServices.Region
        ' Reads each listed curve and lets Region.CreateFromCurves build regions from the closed
        ' loops they form, then unites all of them into the first. The source curves stay in the
        ' drawing. If no closed loop results, RegCol(0) fails.
        Dim DbcLst As New Teigha.DatabaseServices.DBObjectCollection
        For Each OscOid As ObjectId In OidLst
            Dim OscEnt As Entity = OscOid.GetObject(OpenMode.ForRead)
            DbcLst.Add(OscEnt)
        Next
        Dim RegCol As DBObjectCollection = Teigha.DatabaseServices.Region.CreateFromCurves(DbcLst)
        Dim RegOut As Teigha.DatabaseServices.Region = CType(RegCol(0), Teigha.DatabaseServices.Region)
        RegOut.SetDatabaseDefaults()
        For RegInd As Integer = 1 To RegCol.Count - 1 Step 1
            RegOut.BooleanOperation(BooleanOperationType.BoolUnite, CType(RegCol(RegInd), Teigha.DatabaseServices.Region))
            ' Each united region is disposed because it is never added to the database; only
            ' RegOut is.
            RegCol(RegInd).Dispose()
        Next
        SpcRec.AppendEntity(RegOut)
        ' Registration uses the transaction from SupExtEditor.ActTrn rather than the database's
        ' top transaction used by the other creators.
        SupExtEditor.ActTrn().AddNewlyCreatedDBObject(RegOut, True)
        Return RegOut
    End Function


    ''' <summary>
    ''' Add region
    ''' </summary>
    ''' <param name="BlkRec"></param>
    ''' <param name="OutLst"></param>
    ''' <param name="InnLst"></param>
    ''' <returns></returns>
    Public Function AddRegion(ByRef BlkRec As BlockTableRecord, OutLst As List(Of ObjectId),
                    InnLst As List(Of ObjectId)) As Teigha.DatabaseServices.Region
        ' Turns the outer and the inner curve lists into one united region each, then subtracts
        ' the inner from the outer. A 10 by 10 outer square with a 4 by 4 square inside it gives a
        ' region of area 100 - 16 = 84.
        Dim DbcOut As New DBObjectCollection
        For Each OscOid As ObjectId In OutLst
            Dim OscEnt As Entity = OscOid.GetObject(OpenMode.ForRead)
            DbcOut.Add(OscEnt)
        Next
        Dim DbcInn As New DBObjectCollection
        For Each OscOid As ObjectId In InnLst
            Dim OscEnt As Entity = OscOid.GetObject(OpenMode.ForRead)
            DbcInn.Add(OscEnt)
        Next
        Dim RegCol As DBObjectCollection = Teigha.DatabaseServices.Region.CreateFromCurves(DbcOut)
        Dim RegCut As DBObjectCollection = Teigha.DatabaseServices.Region.CreateFromCurves(DbcInn)
        Dim RegOut As Teigha.DatabaseServices.Region = CType(RegCol(0), Teigha.DatabaseServices.Region)
        Dim RegInn As Teigha.DatabaseServices.Region = CType(RegCut(0), Teigha.DatabaseServices.Region)
        RegOut.SetDatabaseDefaults()
        RegInn.SetDatabaseDefaults()
        For RegInd As Integer = 1 To RegCol.Count - 1 Step 1
            RegOut.BooleanOperation(BooleanOperationType.BoolUnite, CType(RegCol(RegInd), Teigha.DatabaseServices.Region))
            RegCol(RegInd).Dispose()
        Next
        For RegInd As Integer = 1 To RegCut.Count - 1 Step 1
            RegInn.BooleanOperation(BooleanOperationType.BoolUnite, CType(RegCut(RegInd), Teigha.DatabaseServices.Region))
            RegCut(RegInd).Dispose()
        Next
        ' After the subtraction only RegOut is appended and registered; RegInn is not.
        RegOut.BooleanOperation(BooleanOperationType.BoolSubtract, RegInn)
        BlkRec.AppendEntity(RegOut)
        SupExtEditor.ActTrn().AddNewlyCreatedDBObject(RegOut, True)
        AddRegion = RegOut
    End Function

    ''' <summary>
    ''' Takes the corners in order around the outline, while the solid entity expects its third and
    ''' fourth corners in zigzag order, so items 3 and 2 are passed swapped. The square
    ''' (0,0),(1,0),(1,1),(0,1) thus becomes (0,0),(1,0),(0,1),(1,1) and is filled whole rather than
    ''' as a bow tie.
    ''' </summary>
    Public Function AddSolid(ByVal SpcRec As BlockTableRecord, PntLst As List(Of Point3d)) As Solid
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        ' A three-point list gets its first point appended, which also changes the caller's list;
        ' the fourth corner then equals the first, giving a triangle.
        If PntLst.Count = 3 Then PntLst.Add(PntLst(0))
        Dim AcSol As New Solid(PntLst(0), PntLst(1), PntLst(3), PntLst(2))
        AcSol.SetDatabaseDefaults()
        SpcRec.AppendEntity(AcSol)
        TR1.AddNewlyCreatedDBObject(AcSol, True)
        AddSolid = AcSol
    End Function

    ''' <summary>
    ''' Fits a degree 3 spline through the points with chord-length parameterization and zero fit
    ''' tolerance, so it passes through every point. A closing duplicate point is removed from the
    ''' caller's list and closes the spline.
    ''' </summary>
    Public Function AddSpline(ByVal SpcRec As BlockTableRecord, PntLst As List(Of Point3d)) As Spline
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        Dim IsClosed As Boolean = False
        If PntLst(0).Equals(PntLst(PntLst.Count - 1)) = True Then
            PntLst.RemoveAt(PntLst.Count - 1)
            IsClosed = True
        End If
        Dim SplEnt As New Spline(SupExtPntCollection.ToCollection(PntLst), IsClosed, KnotParameterizationEnum.Chord, 3, 0.0)
        SplEnt.SetDatabaseDefaults()
        If IsClosed = True Then Dim NurDat As NurbsData = SplEnt.NurbsData
        SpcRec.AppendEntity(SplEnt)
        TR1.AddNewlyCreatedDBObject(SplEnt, True)
        AddSpline = SplEnt
    End Function

    ''' <summary>
    ''' Decodes each comma-separated string into one entity by the two-letter code in field 0, with
    ''' field 1 holding the color index in every case; strings with other codes are skipped. Point
    ''' fields go through Visual Basic's implicit string conversion, which follows the current
    ''' culture's number format. Returns the ObjectIds of the created entities in input order.
    ''' </summary>
    Public Function AddStrings(ByVal SpcRec As BlockTableRecord, DrwLst As List(Of String)) As List(Of ObjectId)
        Dim AcXet As New List(Of ObjectId)
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        For Each DwgStr As String In DrwLst
            ' Fields are split on every comma, so no field value can contain a comma.
            Dim SubItm As New List(Of String)(DwgStr.Split(","c))
            Select Case SubItm(0)
                Case "DO"
                    ' DO (donut) uses fields 2-3 as center, 4 as inner diameter and 5 as outer
                    ' diameter. Two vertices with bulge tan(π/4) = 1 form two half circles, the
                    ' width is half the diameter difference, and the vertices lie on the middle
                    ' radius. Inner 2 and outer 6 give width 2 with vertices 2 above and below the
                    ' center, so the band covers radii 1 to 3.
                    Dim AcTan As Double = Math.Tan(Math.PI / 4)
                    Dim AcBeg As New Point3d(SubItm(2), SubItm(3), 0.0)
                    Dim AcWid As Double = (CDbl(SubItm(5)) - CDbl(SubItm(4))) * 0.5
                    Dim AcPla As New Polyline(2)
                    Try
                        AcPla.SetDatabaseDefaults()
                        AcPla.AddVertexAt(0, New Point2d(AcBeg.X, AcBeg.Y - (CDbl(SubItm(4)) * 0.5 + AcWid * 0.5)), AcTan, 0.0, 0.0)
                        ' Inserting at index 0 again puts this upper vertex ahead of the lower
                        ' one.
                        AcPla.AddVertexAt(0, New Point2d(AcBeg.X, AcBeg.Y + (CDbl(SubItm(4)) * 0.5 + AcWid * 0.5)), AcTan, 0.0, 0.0)
                        AcPla.ConstantWidth = AcWid
                        AcPla.ColorIndex = SupExtStrings.ToInteger(SubItm(1))
                        AcPla.Closed = True
                        SpcRec.AppendEntity(AcPla)
                        TR1.AddNewlyCreatedDBObject(AcPla, True)
                        AcXet.Add(AcPla.ObjectId)
                    Finally
                        ' The wrapper is disposed after its entity is registered; its ObjectId has
                        ' already been recorded in the result list.
                        If AcPla IsNot Nothing Then AcPla.Dispose()
                    End Try
                Case "LA"
                    Dim AcCon As New Point3d(SubItm(2), SubItm(3), 0.0)
                    ' LA (arc) uses fields 2-3 as center and 4 as radius. Fields 5 and 6 are start
                    ' and end azimuths, converted by SupGenMath.Azimuth2Math before the arc is
                    ' built.
                    Dim AcBeg As Double = SupGenMath.Azimuth2Math(CDbl(SubItm(5)))
                    Dim AcEnd As Double = SupGenMath.Azimuth2Math(CDbl(SubItm(6)))
                    Dim AcArc As New Arc(AcCon, CDbl(SubItm(4)), AcBeg, AcEnd)
                    Try
                        AcArc.SetDatabaseDefaults()
                        AcArc.ColorIndex = SupExtStrings.ToInteger(SubItm(1))
                        SpcRec.AppendEntity(AcArc)
                        TR1.AddNewlyCreatedDBObject(AcArc, True)
                        AcXet.Add(AcArc.ObjectId)
                    Finally
                        If AcArc IsNot Nothing Then AcArc.Dispose()
                    End Try
                Case "LC"
                    ' LC (circle) uses fields 2-3 as center and 4 as radius, in the XY plane.
                    Dim NorVec As New Vector3d(0.0, 0.0, 1.0)
                    Dim AcCon As New Point3d(SubItm(2), SubItm(3), 0.0)
                    Dim AcRad As Double = SupExtStrings.ToDouble(SubItm(4))
                    Dim AcCir As New Circle(AcCon, NorVec, AcRad)
                    Try
                        AcCir.SetDatabaseDefaults()
                        AcCir.ColorIndex = SupExtStrings.ToInteger(SubItm(1))
                        SpcRec.AppendEntity(AcCir)
                        TR1.AddNewlyCreatedDBObject(AcCir, True)
                        AcXet.Add(AcCir.ObjectId)
                    Finally
                        If AcCir IsNot Nothing Then AcCir.Dispose()
                    End Try
                Case "LL"
                    Dim AcBeg As New Point3d(SubItm(2), SubItm(3), 0.0)
                    Dim AcEnd As New Point3d(SubItm(4), SubItm(5), 0.0)
                    ' LL with exactly six fields gives a plain line from fields 2-3 to 4-5; any
                    ' other count builds a two-vertex polyline whose constant width is field 6.
                    If SubItm.Count = 6 Then
                        Dim AcLin As New Line(AcBeg, AcEnd)
                        Try
                            AcLin.SetDatabaseDefaults()
                            AcLin.ColorIndex = SupExtStrings.ToInteger(SubItm(1))
                            SpcRec.AppendEntity(AcLin)
                            TR1.AddNewlyCreatedDBObject(AcLin, True)
                            AcXet.Add(AcLin.ObjectId)
                        Finally
                            If AcLin IsNot Nothing Then AcLin.Dispose()
                        End Try
                    Else
                        Dim AcPla As New Polyline(2)
                        Try
                            AcPla.SetDatabaseDefaults()
                            AcPla.AddVertexAt(0, SupExtPoint3d.To2D(AcBeg), 0.0, 0.0, 0.0)
                            AcPla.AddVertexAt(1, SupExtPoint3d.To2D(AcEnd), 0.0, 0.0, 0.0)
                            AcPla.ColorIndex = SupExtStrings.ToInteger(SubItm(1))
                            AcPla.ConstantWidth = SupExtStrings.ToDouble(SubItm(6))
                            SpcRec.AppendEntity(AcPla)
                            TR1.AddNewlyCreatedDBObject(AcPla, True)
                            AcXet.Add(AcPla.ObjectId)
                        Finally
                            If AcPla IsNot Nothing Then AcPla.Dispose()
                        End Try
                    End If
                Case "PL"
                    ' PL uses field 2 as width, 3 as the closed flag, then X,Y pairs from field 4
                    ' on. Each vertex is inserted at index 0, so the vertices end up in reverse
                    ' string order. An odd trailing field makes the pair read fail.
                    Dim LooBeg As Integer = 4
                    Dim AcPla As New Polyline
                    Try
                        AcPla.SetDatabaseDefaults()
                        For RowInd As Integer = LooBeg To SubItm.Count - 1 Step 2
                            AcPla.AddVertexAt(0, New Point2d(SubItm(RowInd + 0), SubItm(RowInd + 1)), 0.0, 0.0, 0.0)
                        Next
                        AcPla.ColorIndex = SupExtStrings.ToInteger(SubItm(1))
                        AcPla.ConstantWidth = SupExtStrings.ToDouble(SubItm(2))
                        AcPla.Closed = SupExtStrings.ToBoolean(SubItm(3))
                        SpcRec.AppendEntity(AcPla)
                        TR1.AddNewlyCreatedDBObject(AcPla, True)
                        AcXet.Add(AcPla.ObjectId)
                    Finally
                        If AcPla IsNot Nothing Then AcPla.Dispose()
                    End Try
                Case "PO"
                    ' PO places a point at fields 2-3.
                    Dim AcInp As New Point3d(SubItm(2), SubItm(3), 0.0)
                    Dim AcPoi As New DBPoint(AcInp)
                    Try
                        AcPoi.SetDatabaseDefaults()
                        AcPoi.ColorIndex = SupExtStrings.ToInteger(SubItm(1))
                        SpcRec.AppendEntity(AcPoi)
                        TR1.AddNewlyCreatedDBObject(AcPoi, True)
                        AcXet.Add(AcPoi.ObjectId)
                    Finally
                        If AcPoi IsNot Nothing Then AcPoi.Dispose()
                    End Try
                Case "SO"
                    Dim AcCo1 As New Point3d(SubItm(2), SubItm(3), 0.0)
                    Dim AcCo2 As New Point3d(SubItm(4), SubItm(5), 0.0)
                    Dim AcCo3 As New Point3d(SubItm(6), SubItm(7), 0.0)
                    Dim AcCo4 As Point3d = AcCo1
                    ' SO uses three corners from fields 2-7 and takes a fourth from fields 8-9
                    ' only when there are exactly ten fields; otherwise the fourth repeats the
                    ' first, giving a triangle. Unlike AddSolid, the corners are passed in the
                    ' order given.
                    If SubItm.Count = 10 Then AcCo4 = New Point3d(SubItm(8), SubItm(9), 0.0)
                    Dim AcSol As New Solid(AcCo1, AcCo2, AcCo3, AcCo4)
                    Try
                        AcSol.SetDatabaseDefaults()
                        AcSol.ColorIndex = SupExtStrings.ToInteger(SubItm(1))
                        SpcRec.AppendEntity(AcSol)
                        TR1.AddNewlyCreatedDBObject(AcSol, True)
                        AcXet.Add(AcSol.ObjectId)
                    Finally
                        If AcSol IsNot Nothing Then AcSol.Dispose()
                    End Try
                Case "TA"
                    ' TA (attribute definition) uses fields 2-3 as position, 4 as tag and 5 as
                    ' height. Field 6 is an alignment code of a vertical letter B, M or T followed
                    ' by a horizontal L, C or R. Fields 7 (visibility) and 8 (multiline flag) are
                    ' optional.
                    Dim AcAli As New Point3d(SubItm(2), SubItm(3), 0.0)
                    Dim AcAtd As New AttributeDefinition
                    Try
                        AcAtd.SetDatabaseDefaults()
                        AcAtd.ColorIndex = SupExtStrings.ToInteger(SubItm(1))
                        AcAtd.Position = AcAli
                        AcAtd.Tag = SubItm(4)
                        AcAtd.Height = SupExtStrings.ToDouble(SubItm(5))
                        ' BL is the base-left alignment, which is placed by Position alone; any
                        ' other code also needs AlignmentPoint, set to the same point. A letter
                        ' not listed leaves that mode at its default.
                        If SubItm(6) <> "BL" Then
                            Select Case SubItm(6).Substring(0, 1)
                                Case "B"
                                    AcAtd.VerticalMode = TextVerticalMode.TextBase
                                Case "M"
                                    AcAtd.VerticalMode = TextVerticalMode.TextVerticalMid
                                Case "T"
                                    AcAtd.VerticalMode = TextVerticalMode.TextTop
                            End Select
                            Select Case SubItm(6).Substring(1, 1)
                                Case "L"
                                    AcAtd.HorizontalMode = TextHorizontalMode.TextLeft
                                Case "C"
                                    AcAtd.HorizontalMode = TextHorizontalMode.TextCenter
                                Case "R"
                                    AcAtd.HorizontalMode = TextHorizontalMode.TextRight
                            End Select
                            AcAtd.AlignmentPoint = AcAli
                        End If
                        If SubItm.Count >= 8 Then AcAtd.Visible = SupExtStrings.ToBoolean(SubItm(7))
                        If SubItm.Count >= 9 Then
                            AcAtd.IsMTextAttributeDefinition = SupExtStrings.ToBoolean(SubItm(8))
                            AcAtd.AlignmentPoint = AcAli
                        End If
                        SpcRec.AppendEntity(AcAtd)
                        TR1.AddNewlyCreatedDBObject(AcAtd, True)
                        AcXet.Add(AcAtd.ObjectId)
                    Finally
                        If AcAtd IsNot Nothing Then AcAtd.Dispose()
                    End Try
                Case "TL"
                    ' TL (mtext) uses field 2 as an AttachmentPoint number, 3 as height, 4 as
                    ' width, 5 as rotation, 6-7 as location and 8 as contents. Since the line is
                    ' split on commas, the contents end at the first comma.
                    Dim AcMte As New MText
                    Try
                        AcMte.SetDatabaseDefaults()
                        AcMte.Location = New Point3d(SubItm(6), SubItm(7), 0.0)
                        AcMte.Rotation = SupExtStrings.ToDouble(SubItm(5))
                        ' The attachment field is parsed as a number and cast to the enumeration,
                        ' so "5" gives AttachmentPoint.MiddleCenter.
                        AcMte.Attachment = CType(CInt(SupExtStrings.ToDouble(SubItm(2))), AttachmentPoint)
                        AcMte.ColorIndex = SupExtStrings.ToInteger(SubItm(1))
                        AcMte.TextHeight = SupExtStrings.ToDouble(SubItm(3))
                        AcMte.Width = SupExtStrings.ToDouble(SubItm(4))
                        SupExtText.SetContents(AcMte, SubItm(8))
                        SpcRec.AppendEntity(AcMte)
                        TR1.AddNewlyCreatedDBObject(AcMte, True)
                        AcXet.Add(AcMte.ObjectId)
                    Finally
                        If AcMte IsNot Nothing Then AcMte.Dispose()
                    End Try
            End Select
        Next
        AddStrings = AcXet
    End Function

    ''' <summary>
    ''' Add a Tile Block to the Block
    ''' </summary>
    ''' <param name="BlkRec">Block Object</param>
    ''' <param name="BoxExt">Box Extents</param>
    ''' <param name="ConStr">Content String</param>
    ''' <returns></returns>
    Public Function AddTile(ByVal BlkRec As BlockTableRecord, BoxExt As Extents3d, ConStr As String,
                 Optional PlnWid As Double = 0.0) As List(Of ObjectId)
        ' Draws a closed rectangle over the XY span of BoxExt and a centered MText fitted to the
        ' box width, then gathers both into a new anonymous group. Returns the ids of the
        ' rectangle and the text, in that order.
        Dim OscLst As New List(Of ObjectId)
        Dim DB1 As Database = SupExtDatabase.ActDbs()
        Dim TR1 As Transaction = DB1.TransactionManager.TopTransaction
        '''
        ''' Make Box
        '''
        Dim LLPnt As Point3d = BoxExt.MinPoint
        Dim URPnt As Point3d = BoxExt.MaxPoint
        Dim AcPla As New Polyline(4)
        Call AcPla.SetDatabaseDefaults()
        AcPla.AddVertexAt(0, New Point2d(LLPnt.X, LLPnt.Y), 0.0, 0.0, 0.0)
        AcPla.AddVertexAt(1, New Point2d(LLPnt.X, URPnt.Y), 0.0, 0.0, 0.0)
        AcPla.AddVertexAt(2, New Point2d(URPnt.X, URPnt.Y), 0.0, 0.0, 0.0)
        AcPla.AddVertexAt(3, New Point2d(URPnt.X, LLPnt.Y), 0.0, 0.0, 0.0)
        ' The rectangle sits at the top Z, and its negative thickness extrudes it down to the
        ' bottom Z; for Z from 0 to 5 the elevation is 5 and the thickness -5.
        AcPla.Elevation = URPnt.Z
        AcPla.Thickness = -(URPnt.Z - LLPnt.Z)
        AcPla.ConstantWidth = PlnWid
        AcPla.Closed = True
        BlkRec.AppendEntity(AcPla)
        TR1.AddNewlyCreatedDBObject(AcPla, True)
        OscLst.Add(AcPla.ObjectId)
        '''
        ''' Make text
        '''
        Dim AcTxt As New MText
        Call AcTxt.SetDatabaseDefaults()
        AcTxt.Attachment = AttachmentPoint.MiddleCenter
        Dim UseY As Double = LLPnt.Y + (URPnt.Y - LLPnt.Y) * 0.5
        Dim UseX As Double = LLPnt.X + (URPnt.X - LLPnt.X) * 0.5
        Dim UseZ As Double = LLPnt.Z + (URPnt.Z - LLPnt.Z) * 0.5
        AcTxt.Location = New Point3d(UseX, UseY, UseZ)
        ' CRLF line breaks become the MText paragraph code \P.
        AcTxt.Contents = ConStr.Replace(vbCrLf, "\P")
        BlkRec.AppendEntity(AcTxt)
        TR1.AddNewlyCreatedDBObject(AcTxt, True)
        ' ActualWidth is read once the text is in the database, and the factor makes the text span
        ' 75% of the box width. A box 40 wide with text 10 wide gives factor 3 and a 30-wide text.
        ' The box height is not considered, and an empty string has ActualWidth 0, making the
        ' factor infinite.
        Dim AcFac As Double = ((URPnt.X - LLPnt.X) / AcTxt.ActualWidth) * 0.75
        ' Scaling about the text's own location keeps it centered in the box.
        Call AcTxt.TransformBy(Matrix3d.Scaling(AcFac, AcTxt.Location))
        OscLst.Add(AcTxt.ObjectId)
        '''
        ''' Associated Objects to a Group
        '''
        Dim DiaGrp As DBDictionary = SupExtDatabase.ActDbs().GroupDictionaryId.GetObject(OpenMode.ForWrite)
        Using GrpObj As New Group
            ' The group is stored under a key from SupExtDateTime.DateTimeKey, then made
            ' anonymous; the Using block disposes the wrapper after the group is registered and
            ' filled.
            DiaGrp.SetAt(SupExtDateTime.DateTimeKey(Nothing), GrpObj)
            TR1.AddNewlyCreatedDBObject(GrpObj, True)
            GrpObj.Append(SupExtObjectId.ToCollection(OscLst))
            GrpObj.SetAnonymous()
        End Using
        AddTile = OscLst
    End Function

#End Region

#Region "Block Entity Setting"

    ''' <summary>
    ''' Center the Entities of the Block in the Writing Area
    ''' </summary>
    ''' <param name="BlkRec">Block Object</param>
    Public Sub Center(ByRef BlkRec As BlockTableRecord)
        ' Moves every entity so the center of the record's extents lands on (0,0,0). Extents from
        ' (2,2,0) to (6,4,0) have center (4,3,0), so each entity moves by (-4,-3,0). Entities are
        ' opened for write, so an open transaction is needed.
        Dim BoxExt As Extents3d = Extents(BlkRec)
        '''
        ''' Find location.
        '''
        Dim UseCen As Point3d = SupExtExtents3d.Center(BoxExt)
        Dim CenVec As Vector3d = UseCen.GetVectorTo(New Point3d)
        '''
        ''' Apply to entities
        '''
        For Each SenOid As ObjectId In BlkRec
            Dim SenEnt As Entity = SenOid.GetObject(OpenMode.ForWrite)
            Call SenEnt.TransformBy(Matrix3d.Displacement(CenVec))
        Next
    End Sub

    ''' <summary>
    ''' Same translation as Center, but it brings the chosen corner of the extents to (0,0,0).
    ''' BoxPosition.Center matches no case here, so CenVec stays zero and nothing moves.
    ''' </summary>
    Public Sub Corner(ByRef BlkRec As BlockTableRecord, Optional CorNum As BoxPosition = BoxPosition.UpperLeft)
        Dim BoxExt As Extents3d = Extents(BlkRec)
        '''
        ''' Find location.
        '''
        Dim UseCom As Point3d
        Dim CenVec As New Vector3d
        Select Case CorNum
            Case BoxPosition.LowerLeft
                UseCom = SupExtExtents3d.LowerLeft(BoxExt)
                CenVec = UseCom.GetVectorTo(New Point3d)
            Case BoxPosition.UpperLeft
                UseCom = SupExtExtents3d.UpperLeft(BoxExt)
                CenVec = UseCom.GetVectorTo(New Point3d)
            Case BoxPosition.UpperRight
                UseCom = SupExtExtents3d.UpperRight(BoxExt)
                CenVec = UseCom.GetVectorTo(New Point3d)
            Case BoxPosition.LowerRight
                UseCom = SupExtExtents3d.LowerRight(BoxExt)
                CenVec = UseCom.GetVectorTo(New Point3d)
        End Select
        '''
        ''' Apply to entities
        '''
        For Each SenOid As ObjectId In BlkRec
            Dim SenEnt As Entity = SenOid.GetObject(OpenMode.ForWrite)
            Call SenEnt.TransformBy(Matrix3d.Displacement(CenVec))
        Next
    End Sub

    ''' <summary>
    ''' Erase the Contents of a Block Table
    ''' </summary>
    ''' <param name="BlkRec">Block Object</param>
    ''' <param name="MatTyp">Entity Name List</param>
    Public Sub EmptyContents(ByRef BlkRec As BlockTableRecord, Optional MatTyp As List(Of String) = Nothing)
        '''
        ''' Erase each entity.
        '''
        Dim UseMat As Boolean
        ' MatTyp holds .NET class names as returned by GetType.Name, such as "Line" or "Circle";
        ' Nothing erases every entity. Each entity is opened for write even when it is kept.
        For Each SenOid As ObjectId In BlkRec
            UseMat = True
            Dim SenEnt As Entity = SenOid.GetObject(OpenMode.ForWrite)
            If MatTyp IsNot Nothing Then
                If MatTyp.Contains(SenEnt.GetType.Name) = False Then UseMat = False
            End If
            '''
            ''' Erase the type matched entities.
            '''
            If UseMat = True Then
                SenEnt.Erase()
                SenEnt.Dispose()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Get Extents
    ''' </summary>
    ''' <param name="BlkRec">Block Record</param>
    ''' <returns></returns>
    Public Function Extents(BlkRec As BlockTableRecord) As Extents3d
        ' Rays and construction lines are unbounded, so their base and second points are added in
        ' place of geometric extents. Entities whose extents cannot be computed are skipped. An
        ' empty record, or one with only skipped entities, returns the default Extents3d.
        Dim AcExt As New Extents3d()
        For Each VerOid As ObjectId In BlkRec
            Dim VerEnt As Entity = VerOid.GetObject(OpenMode.ForRead)
            If TypeOf VerEnt Is Ray Then
                Dim AcRay As Ray = VerEnt
                AcExt.AddPoint(AcRay.BasePoint)
                AcExt.AddPoint(AcRay.SecondPoint)
            ElseIf TypeOf VerEnt Is Xline Then
                Dim AcXln As Xline = VerEnt
                AcExt.AddPoint(AcXln.BasePoint)
                AcExt.AddPoint(AcXln.SecondPoint)
            Else
                Try
                    AcExt.AddExtents(VerEnt.GeometricExtents)
                Catch ex As System.Exception
                End Try
            End If
        Next
        Extents = AcExt
    End Function

    ''' <summary>
    ''' Set the Origin of the Block
    ''' </summary>
    ''' <param name="BlkRec"></param>
    ''' <param name="CorNum"></param>
    Public Sub SetOrigin(ByRef BlkRec As BlockTableRecord, Optional CorNum As BoxPosition = BoxPosition.UpperLeft)
        ' Only the block's base point changes; the entities stay in place, so existing inserts of
        ' this block shift relative to their insertion points. Unlike Corner, this routine handles
        ' Center.
        Dim AcExt As Extents3d = Extents(BlkRec)
        Select Case CorNum
            Case BoxPosition.LowerLeft
                BlkRec.Origin = SupExtExtents3d.LowerLeft(AcExt)
            Case BoxPosition.UpperLeft
                BlkRec.Origin = SupExtExtents3d.UpperLeft(AcExt)
            Case BoxPosition.UpperRight
                BlkRec.Origin = SupExtExtents3d.UpperRight(AcExt)
            Case BoxPosition.LowerRight
                BlkRec.Origin = SupExtExtents3d.LowerRight(AcExt)
            Case BoxPosition.Center
                BlkRec.Origin = SupExtExtents3d.Center(AcExt)
        End Select
    End Sub

    ''' <summary>
    ''' Scale the Entities of the Block
    ''' </summary>
    ''' <param name="BlkRec">Block Object</param>
    ''' <param name="SclFac">Scale Factor</param>
    Public Sub Scale(ByVal BlkRec As BlockTableRecord, SclFac As Double)
        ' Scales each entity about the record's (0,0,0), so with SclFac 2 a point at (3,1,0) moves
        ' to (6,2,0).
        Dim BoxExt As New Extents3d
        For Each VerOid As ObjectId In BlkRec
            Dim VerEnt As Entity = VerOid.GetObject(OpenMode.ForWrite)
            Call VerEnt.TransformBy(Matrix3d.Scaling(SclFac, New Point3d))
        Next
    End Sub

#End Region

#Region "Block Table Tests"

    ''' <summary>
    ''' Get the Block Names from a Dynamic Block
    ''' </summary>
    ''' <param name="BlkNam">Block Name</param>
    ''' <returns></returns>
    Public Function BlockNames(BlkNam As String) As String
        ' Returns BlkNam, plus ",`" and a name for each anonymous block of a dynamic block, as in
        ' "DOOR,`*U12,`*U13". In wildcard patterns a back quote makes the next character literal,
        ' so the leading * of anonymous names is matched as text.
        Dim UseBlk As String = BlkNam
        Using TR1 As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
            '''
            ''' Get the Block Table.
            '''
            Dim BLT1 As BlockTable
            ' Runs in its own transaction; a name missing from the table makes the BlockTable
            ' indexer below fail.
            BLT1 = SupExtDatabase.ActDbs().BlockTableId.GetObject(OpenMode.ForRead)
            '''
            ''' Get the Block Name.
            '''
            Dim BTR1 As BlockTableRecord = BLT1(BlkNam).GetObject(OpenMode.ForRead)
            '''
            ''' Check for an DynamicBlock.
            '''
            If BTR1.IsDynamicBlock = True Then
                '''
                ''' Get the dynamic block name.
                '''
                Dim BlkOid As ObjectIdCollection = BTR1.GetAnonymousBlockIds()
                For Each ObjOid As ObjectId In BlkOid
                    Dim BTR2 As BlockTableRecord = ObjOid.GetObject(OpenMode.ForRead)
                    UseBlk = UseBlk & ",`" & BTR2.Name
                Next
            End If
            TR1.Commit()
        End Using
        BlockNames = UseBlk
    End Function

    ''' <summary>
    ''' Get the Tags in the Block
    ''' </summary>
    ''' <param name="BlkRec">Block Object</param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension> Public Function TagList(BlkRec As BlockTableRecord) As List(Of String)
        ' Tags are upper-cased, matching the upper-case lookup in AddInsert; duplicate tags are
        ' kept.
        Dim OutLst As New List(Of String)
        For Each OscOid As ObjectId In BlkRec
            Dim OscEnt As Entity = OscOid.GetObject(OpenMode.ForRead)
            If TypeOf OscEnt Is AttributeDefinition Then
                Dim AttDef As AttributeDefinition = OscEnt
                OutLst.Add(AttDef.Tag.ToUpper)
            End If
        Next
        TagList = OutLst
    End Function

#End Region

#Region "Views"


    ''' <summary>
    ''' Get the bitmap image of the block
    ''' </summary>
    Public Function ImageCapture(BlkRec As BlockTableRecord, UseWid As Integer, UseHgt As Integer,
                                 Optional ZomFac As Double = 0.95) As System.Drawing.Bitmap
        ' Renders the record into an off-screen device and returns a snapshot of UseWid by UseHgt
        ' pixels. The view is zoomed to the record's extents, then by ZomFac, so the default 0.95
        ' leaves a small margin. The 1 by 1 placeholder is replaced by the snapshot, and the model
        ' and device are disposed in Finally even when rendering fails.
        Dim BlkBmp As New System.Drawing.Bitmap(1, 1)
        Dim BoxExt As Extents3d = SupExtBlockRec.Extents(BlkRec)
        Dim BoxRec As New System.Drawing.Rectangle(0, 0, UseWid, UseHgt)
        Dim BmpDev As Teigha.GraphicsSystem.Device
        Dim BlkMod As Teigha.GraphicsSystem.Model
        Dim AcGph As Manager = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.GraphicsManager
        BmpDev = AcGph.CreateAutoCADOffScreenDevice()
        BlkMod = AcGph.CreateAutoCADModel()
        Try
        Using BlkVie As Teigha.GraphicsSystem.View = AcGph.CreateAutoCADView(BlkRec)
            ' The device is one pixel larger in each direction than the snapshot rectangle.
            BmpDev.OnSize(New System.Drawing.Size(UseWid + 1, UseHgt + 1))
            BmpDev.Add(BlkVie)
            BmpDev.Update()
            BlkVie.Add(BlkRec, BlkMod)
            BlkVie.ZoomExtents(BoxExt.MinPoint, BoxExt.MaxPoint)
            BlkVie.Zoom(ZomFac)
            BlkBmp.Dispose()
            BlkBmp = BlkVie.GetSnapshot(BoxRec)
            ' The view is cleared and removed from the device before the Using block disposes it.
            BlkVie.EraseAll()
            BmpDev.Erase(BlkVie)
        End Using
        Finally
            BlkMod.Dispose()
            BmpDev.Dispose()
        End Try
        Return BlkBmp
    End Function

#End Region

#Region "Block Inserts"

    ''' <summary>
    ''' Get the Insert Counts
    ''' </summary>
    ''' <param name="BlkRec">Block Object</param>
    ''' <returns></returns>
    Public Function InsertCounts(ByRef BlkRec As BlockTableRecord) As Dictionary(Of String, Integer)
        ' Counts the block references placed directly in the record by block name, skipping names
        ' that start with *, which are anonymous blocks. References nested in other blocks are not
        ' counted. The SortedDictionary orders the names, which are then copied into the returned
        ' Dictionary in that order.
        Dim DocDic As New SortedDictionary(Of String, Integer)
        For Each SenOid As ObjectId In BlkRec
            Dim SenEnt As Entity = SenOid.GetObject(OpenMode.ForRead)
            ' Only entities whose type string, as cut by SupExtStrings.SplitLast, equals
            ' "BlockReference" are counted.
            If SupExtStrings.SplitLast(SenEnt.GetType.ToString, "") = "BlockReference" Then
                Dim SenIns As BlockReference = SenEnt
                If SenIns.Name.StartsWith("*") = False Then
                    If DocDic.ContainsKey(SenIns.Name) = False Then
                        DocDic.Add(SenIns.Name, 1)
                    Else
                        DocDic(SenIns.Name) += 1
                    End If
                End If
            End If
        Next
        Dim OutDic As New Dictionary(Of String, Integer)
        For Each KvpInt As KeyValuePair(Of String, Integer) In DocDic
            OutDic.Add(KvpInt.Key, KvpInt.Value)
        Next
        InsertCounts = OutDic
    End Function

    ''' <summary>
    ''' Returns True when BlkNam is already defined. Otherwise it loads DefFol/BlkNam.dwg through
    ''' SupExtDatabase.BlockLoad and returns that result. The transaction is committed only after a
    ''' load attempt; the other branch changes nothing.
    ''' </summary>
    Public Function LoadBlock(ByVal DefFol As String, ByVal BlkNam As String) As Boolean
        LoadBlock = False
        Using TR1 As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
            Dim BlkTbl As BlockTable = SupExtDatabase.ActDbs().BlockTableId.GetObject(OpenMode.ForRead, False)
            If BlkTbl.Has(BlkNam) = False Then
                LoadBlock = SupExtDatabase.BlockLoad(SupExtDatabase.ActDbs, DefFol & "/" & BlkNam & ".dwg", BlkNam)
                TR1.Commit()
            Else
                LoadBlock = True
            End If
        End Using
    End Function

#End Region

#Region "Draw Order"

    ''' <summary>
    ''' Draws the given entity beneath the others in this record's draw order; the draw order table
    ''' is opened for write, so a transaction must be open.
    ''' </summary>
    Public Sub MoveToBottom(ByRef BlkRec As BlockTableRecord, ObjOid As ObjectId)
        Dim DoeTbl As DrawOrderTable = BlkRec.DrawOrderTableId.GetObject(OpenMode.ForWrite)
        DoeTbl.MoveToBottom(SupExtObjectId.ToCollection(ObjOid))
    End Sub

    ''' <summary>
    ''' List form of the same move, handling all ids in one call.
    ''' </summary>
    Public Sub MoveToBottom(ByRef BlkRec As BlockTableRecord, OidLst As List(Of ObjectId))
        Dim DoeTbl As DrawOrderTable = BlkRec.DrawOrderTableId.GetObject(OpenMode.ForWrite)
        DoeTbl.MoveToBottom(SupExtObjectId.ToCollection(OidLst))
    End Sub

    ''' <summary>
    ''' Draws the listed entities above the others in this record.
    ''' </summary>
    Public Sub MoveToTop(ByRef BlkRec As BlockTableRecord, OidLst As List(Of ObjectId))
        Dim DoeTbl As DrawOrderTable = BlkRec.DrawOrderTableId.GetObject(OpenMode.ForWrite)
        DoeTbl.MoveToTop(SupExtObjectId.ToCollection(OidLst))
    End Sub

#End Region

#Region "Modify"

    ''' <summary>
    ''' Copies general properties such as layer, color, linetype and lineweight from RefEnt onto
    ''' every entity of the record.
    ''' </summary>
    Public Sub SetProperties(ByRef BlkRec As BlockTableRecord, RefEnt As Entity)
        For Each MdlOid As ObjectId In BlkRec
            Dim MdlEnt As Entity = MdlOid.GetObject(OpenMode.ForWrite)
            MdlEnt.SetPropertiesFrom(RefEnt)
        Next
    End Sub

#End Region

#Region "Support Arguments"

    ''' <summary>
    ''' Selects the point of the extents box used by Corner and SetOrigin; Corner has no case for
    ''' Center.
    ''' </summary>
    Public Enum BoxPosition
        LowerLeft
        UpperLeft
        UpperRight
        LowerRight
        Center
    End Enum

#End Region

#Region "Write"

    ''' <summary>
    ''' Write the block to a new drawing
    ''' </summary>
    ''' <param name="BlkRec">Block Record</param>
    ''' <param name="FilNam">File Name</param>
    Public Sub Write(BlkRec As BlockTableRecord, FilNam As String)
        ' Wblock copies the record's contents into a new database, which is saved to FilNam in the
        ' current DWG format. A preview icon, when present, becomes the file's thumbnail, and the
        ' Using block disposes the new database.
        Using NewDwg As Database = SupExtDatabase.ActDbs().Wblock(BlkRec.ObjectId)
            If BlkRec.PreviewIcon IsNot Nothing Then NewDwg.ThumbnailBitmap = BlkRec.PreviewIcon
            NewDwg.SaveAs(FilNam, DwgVersion.Current)
        End Using
    End Sub

#End Region

#Region "Support Arguments"

    ''' <summary>
    ''' Get the angle of a plane to the X axis.
    ''' </summary>
    ''' <param name="BegPnt">Base Point</param>
    ''' <param name="EndPnt">End Point</param>
    ''' <returns>Angle in radians positive or negative</returns>
    Private Function AngleFromX(BegPnt As Point3d, EndPnt As Point3d) As Double
        ' Measures the vector from BegPnt to EndPnt as projected onto the XY plane, from the X
        ' axis; (0,0,0) to (0,1,0) gives π/2.
        Dim AcVec As Vector3d
        Dim AcPln As New Plane(New Point3d(0, 0, 0), New Vector3d(0, 0, 1))
        AcVec = EndPnt - BegPnt
        Return AcVec.AngleOnPlane(AcPln)
    End Function

    ''' <summary>
    ''' Returns a point using an angle in the X direction, a given distance.
    ''' </summary>
    ''' <param name="BasPnt">Base Point</param>
    ''' <param name="UseAng">Angle from the X Axis</param>
    ''' <param name="HorDis">X Distance</param>
    ''' <returns></returns>
    Private Function PntPolarX(BasPnt As Point3d, UseAng As Double, HorDis As Double) As Point3d
        ' Moves HorDis along direction UseAng in the XY plane and keeps the Z of BasPnt; from
        ' (1,1,5) at angle π/2 with distance 2 the result is (1,3,5).
        Dim XDis As Double
        Dim VerDis As Double
        XDis = HorDis * Math.Cos(UseAng)
        VerDis = HorDis * Math.Sin(UseAng)
        Return New Point3d(BasPnt.X + XDis, BasPnt.Y + VerDis, BasPnt.Z)
    End Function

#End Region

End Module
