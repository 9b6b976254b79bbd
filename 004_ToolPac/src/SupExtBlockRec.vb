' Builds AutoCAD entities inside a given block table record and reworks whole block definitions.
' Each Add function creates an entity, applies database defaults, appends it to the record and
' registers it with the top transaction of the active database, so a transaction must already be
' running when they are called; AddRegion registers through ActTrn instead. The record-wide
' routines Center, Corner, Scale, SetOrigin, EmptyContents and SetProperties walk every entity of
' the record, and Center, Corner and SetOrigin first call Extents for the bounding box. The
' remaining helpers count inserts, list attribute tags, load or write block files, change drawing
' order and render a record to a bitmap.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsSystem
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.Colors


''' <summary>
''' Holds only shared routines with no stored state, so every call works on whatever database ActDbs
''' returns at that moment.
''' </summary>
Public Module SupExtBlockRec

#Region " Public Function AddArc etc. "

    ''' <summary>
    ''' Angles are in radians, as the Arc API expects, and the normal is forced to world Z, so the
    ''' arc lies parallel to the XY plane at CenPnt's Z. Example: BegAng 0 and EndAng Math.PI give
    ''' the upper half circle, swept counterclockwise.
    ''' </summary>
    Public Function AddArc(SpcRec As BlockTableRecord, CenPnt As Point3d, RadVal As Double, BegAng As Double,
                           EndAng As Double) As Arc
        ' TopTransaction is Nothing when no transaction is open, and AddNewlyCreatedDBObject then
        ' fails on it; every Add function that reads TopTrn shares this precondition.
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim Arcobj As New Arc
        Arcobj.SetDatabaseDefaults()
        Arcobj.Center = CenPnt
        Arcobj.Radius = RadVal
        Arcobj.StartAngle = BegAng
        Arcobj.EndAngle = EndAng
        Arcobj.Normal = Vector3d.ZAxis
        SpcRec.AppendEntity(Arcobj)
        TopTrn.AddNewlyCreatedDBObject(Arcobj, True)
        Return Arcobj
    End Function
    ''' <summary>
    ''' Follows the same steps as AddArc: create, set defaults, append to SpcRec, then register with
    ''' the top transaction.
    ''' </summary>
    Public Function AddCircle(SpcRec As BlockTableRecord, CenPnt As Point3d, RadVal As Double) As Circle
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim CirObj As New Circle
        CirObj.SetDatabaseDefaults()
        CirObj.Center = CenPnt
        CirObj.Radius = RadVal
        CirObj.Normal = New Vector3d(0, 0, 1)
        SpcRec.AppendEntity(CirObj)
        TopTrn.AddNewlyCreatedDBObject(CirObj, True)
        Return CirObj
    End Function
    ''' <summary>
    ''' The dimension line point is BegPnt itself, so the dimension line runs through the first
    ''' measured point with no offset. The text sits at the midpoint from HalfWayTo and shows ConStr
    ''' instead of the measured length.
    ''' </summary>
    Public Function AddDimAli(SpcRec As BlockTableRecord, BegPnt As Point3d, EndPnt As Point3d, ConStr As String) As AlignedDimension
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim AliObj As New AlignedDimension
        AliObj.SetDatabaseDefaults()
        AliObj.XLine1Point = BegPnt
        AliObj.XLine2Point = EndPnt
        AliObj.DimLinePoint = BegPnt
        AliObj.TextPosition = HalfWayTo(BegPnt, EndPnt)
        AliObj.DimensionText = ConStr
        SpcRec.AppendEntity(AliObj)
        TopTrn.AddNewlyCreatedDBObject(AliObj, True)
        ' Dimscale is copied from the active database after registration, so the drawing's current
        ' DIMSCALE replaces the value the defaults gave.
        AliObj.Dimscale = ActDbs.Dimscale
        Return AliObj
    End Function
    Public Function AddDimOrd(SpcRec As BlockTableRecord, BegPnt As Point3d, EndPnt As Point3d, ConStr As String) _
        As OrdinateDimension
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim OrdObj As New OrdinateDimension
        OrdObj.SetDatabaseDefaults()
        OrdObj.UsingXAxis = False       'Y-Ordinate
        ' Origin and DefiningPoint are the same point, so the leader runs from BegPnt to EndPnt
        ' and the displayed value comes from ConStr.
        OrdObj.Origin = BegPnt
        OrdObj.DefiningPoint = BegPnt
        OrdObj.LeaderEndPoint = EndPnt
        OrdObj.DimensionText = ConStr
        SpcRec.AppendEntity(OrdObj)
        TopTrn.AddNewlyCreatedDBObject(OrdObj, True)
        OrdObj.Dimscale = ActDbs.Dimscale
        Return OrdObj
    End Function
    ''' <summary>
    ''' MajAxi gives both the direction and the half-length of the major axis, and AspRat is the
    ''' minor-to-major ratio. Example: MajAxi (4,0,0) with AspRat 0.5 gives a minor half-axis of 2,
    ''' in a plane with world Z normal.
    ''' </summary>
    Public Function AddEllipse(SpcRec As BlockTableRecord, CenPnt As Point3d, MajAxi As Vector3d,
                               AspRat As Double) As Ellipse
        Dim ZUnit As New Vector3d(0, 0, 1)
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim EllObj As New Ellipse(CenPnt, ZUnit, MajAxi, AspRat, 0.0, 0.0)
        EllObj.SetDatabaseDefaults()
        SpcRec.AppendEntity(EllObj)
        TopTrn.AddNewlyCreatedDBObject(EllObj, True)
        Return EllObj
    End Function
    ''' <summary>
    ''' Vertices are set in the order given; for a three-sided face pass P4 equal to P3.
    ''' </summary>
    Public Function AddFace(SpcRec As BlockTableRecord, P1 As Point3d, P2 As Point3d, P3 As Point3d,
                             P4 As Point3d) As Face
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim FacObj As New Face
        FacObj.SetDatabaseDefaults()
        FacObj.SetVertexAt(0, P1)
        FacObj.SetVertexAt(1, P2)
        FacObj.SetVertexAt(2, P3)
        FacObj.SetVertexAt(3, P4)
        SpcRec.AppendEntity(FacObj)
        TopTrn.AddNewlyCreatedDBObject(FacObj, True)
        Return FacObj
    End Function
    ''' <summary>
    ''' Hatches the area bounded by the single closed object SngOid and keeps the hatch associative
    ''' to it.
    ''' </summary>
    Public Function AddHatch(SpcRec As BlockTableRecord, SngOid As ObjectId, UsePat As String,
                             UseScl As Double) As Hatch
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim HchObj As New Hatch
        HchObj.SetDatabaseDefaults()
        HchObj.SetHatchPattern(HatchPatternType.PreDefined, UsePat)
        ' Scale is applied only to patterns other than SOLID and only when positive; zero or
        ' negative keeps the default scale. The pattern is set again afterwards so that it is
        ' rebuilt with the new scale.
        If UsePat <> "SOLID" AndAlso UseScl > 0.0 Then HchObj.PatternScale = UseScl
        HchObj.SetHatchPattern(HatchPatternType.PreDefined, UsePat)
        ' The hatch is appended and registered before Associative is set and the loop appended, so
        ' it is already in the database when it is tied to its boundary.
        SpcRec.AppendEntity(HchObj)
        TopTrn.AddNewlyCreatedDBObject(HchObj, True)
        HchObj.Associative = True
        HchObj.AppendLoop(HatchLoopTypes.Default, SupExtObjectId.ToCollection(SngOid))
        ' Unlike the point-list overload, any exception from EvaluateHatch here reaches the
        ' caller.
        HchObj.EvaluateHatch(True)          '20130322
        Return HchObj
    End Function
    ''' <summary>
    ''' Builds a temporary closed lightweight polyline from the X and Y of each point in PntLst,
    ''' dropping Z, and hatches it. The polyline is erased afterwards unless RetPln is True. UseAng
    ''' is passed through ToRadians, and UseDbl sets PatternDouble.
    ''' </summary>
    Public Function AddHatch(SpcRec As BlockTableRecord, PntLst As List(Of Point3d), UsePat As String,
                             UseScl As Double, UseAng As Double, UseDbl As Boolean,
                             Optional RetPln As Boolean = False) As Hatch
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim PlnObj As New Polyline(PntLst.Count)
        PlnObj.SetDatabaseDefaults()
        For P1 As Integer = 0 To PntLst.Count - 1
            PlnObj.AddVertexAt(P1, New Point2d(PntLst(P1).X, PntLst(P1).Y), 0.0, 0.0, 0.0)
        Next
        PlnObj.Closed = True
        SpcRec.AppendEntity(PlnObj)
        TopTrn.AddNewlyCreatedDBObject(PlnObj, True)
        Dim HchObj As New Hatch
        HchObj.SetDatabaseDefaults()
        HchObj.SetHatchPattern(HatchPatternType.PreDefined, UsePat)
        HchObj.PatternAngle = ToRadians(UseAng)
        HchObj.PatternDouble = UseDbl
        If UsePat <> "SOLID" AndAlso UseScl > 0.0 Then HchObj.PatternScale = UseScl
        HchObj.SetHatchPattern(HatchPatternType.PreDefined, UsePat)
        SpcRec.AppendEntity(HchObj)
        TopTrn.AddNewlyCreatedDBObject(HchObj, True)
        ' Associative follows RetPln, so the hatch is tied to its boundary only when that boundary
        ' is kept.
        HchObj.Associative = RetPln
        HchObj.AppendLoop(HatchLoopTypes.Default, SupExtObjectId.ToCollection(PlnObj.ObjectId))
        ' Evaluation errors are swallowed, so a degenerate or self-crossing point list still
        ' returns the Hatch object without raising.
        Try
            HchObj.EvaluateHatch(True)      '20130322
        Catch ex As Exception
        End Try
        ' Erasing happens after evaluation, so the hatch has already taken its geometry from the
        ' polyline.
        If RetPln = False Then PlnObj.Erase()
        Return HchObj
    End Function

    ''' <summary>
    ''' The orientation vectors hold the full width along world X and the full height along world Y
    ''' in drawing units, so the image is placed at InsPnt without rotation.
    ''' </summary>
    Public Function AddImage(BlkRec As BlockTableRecord, ImgDef As RasterImageDef, InsPnt As Point3d,
                             UseWid As Double, UseHgt As Double) As RasterImage

        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim ImgObj As New RasterImage()
        ImgObj.SetDatabaseDefaults(ActDbs)
        ImgObj.ImageDefId = ImgDef.ObjectId
        Dim Xuni As New CoordinateSystem3d(InsPnt, New Vector3d(UseWid, 0, 0), New Vector3d(0, UseHgt, 0))
        ImgObj.Orientation = Xuni
        BlkRec.AppendEntity(ImgObj)
        TopTrn.AddNewlyCreatedDBObject(ImgObj, True)
        ' AssociateRasterDef comes after the append and registration, when the image already has
        ' its ObjectId.
        ImgObj.AssociateRasterDef(ImgDef)
        Return ImgObj
    End Function

    Public Function AddImage(BlkRec As BlockTableRecord, ImgDef As RasterImageDef, InsPnt As Point3d,
                             SclFac As Double) As RasterImage
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim ImgObj As New RasterImage()
        ImgObj.SetDatabaseDefaults(ActDbs)
        ImgObj.ImageDefId = ImgDef.ObjectId
        ' Pixel count divided by pixels per inch (25.4 divided by millimetres per pixel) gives
        ' inches, which is then scaled. Example: 1000 pixels at 0.254 mm per pixel gives 100
        ' pixels per inch, so 10 units wide at SclFac 1.
        Dim UseWid As Double = ImgDef.Size.X / (25.4 / ImgDef.ResolutionMMPerPixel.X) * SclFac
        Dim UseHgt As Double = ImgDef.Size.Y / (25.4 / ImgDef.ResolutionMMPerPixel.Y) * SclFac
        Dim Xuni As New CoordinateSystem3d(InsPnt, New Vector3d(UseWid, 0, 0), New Vector3d(0, UseHgt, 0))
        ImgObj.Orientation = Xuni
        BlkRec.AppendEntity(ImgObj)
        TopTrn.AddNewlyCreatedDBObject(ImgObj, True)
        ImgObj.AssociateRasterDef(ImgDef)
        Return ImgObj
    End Function
    Public Function AddImage(BlkRec As BlockTableRecord, ImgDef As RasterImageDef, WldLst As List(Of String)) _
        As RasterImage

        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim Ax As Double = ToDouble(WldLst.Item(0).Trim)
        Dim Ay As Double = ToDouble(WldLst.Item(1).Trim)
        Dim Bx As Double = ToDouble(WldLst.Item(2).Trim)
        Dim By As Double = ToDouble(WldLst.Item(3).Trim)
        Dim Cx As Double = ToDouble(WldLst.Item(4).Trim)
        Dim Cy As Double = ToDouble(WldLst.Item(5).Trim)

        Dim RasObj As New RasterImage
        RasObj.ImageDefId = ImgDef.ObjectId
        ' Flips the sign of each Y component: a positive value becomes negative, and a negative or
        ' zero value becomes its absolute value. Example: By -0.5 becomes 0.5 and Bx 0 stays 0, so
        ' with a 200 by 100 pixel image and Ax 0.5, Ay 0, the axes are (100,0) and (0,50).
        If Bx > 0.0 Then Bx = -Bx Else Bx = Math.Abs(Bx)
        If By > 0.0 Then By = -By Else By = Math.Abs(By)
        Dim InsPnt As New Point3d(Cx, Cy, 0)
        Dim RotXdr As New Vector3d(Ax * ImgDef.Size.X, Ay * ImgDef.Size.X, 0)
        Dim RotYdr As New Vector3d(Bx * ImgDef.Size.Y, By * ImgDef.Size.Y, 0)
        RasObj.Orientation = New CoordinateSystem3d(InsPnt, RotXdr, RotYdr)
        ' The temporary orientation is used only to get the corner points; the origin is then
        ' moved along the edge from corner 2 to corner 1 by half of the per-pixel X length, and
        ' along the edge from corner 1 to corner 0.
        Dim CrnLst As List(Of Point3d) = Corners(RasObj)    'SupExtRasterRef
        Dim NewOri As Point3d = Nothing
        Dim Ang1 As Double = AngleFromX(CrnLst(2), CrnLst(1))
        Dim Dis1 As Double = New Vector2d(Ax, Ay).Length * 0.5
        NewOri = PntPolarX(CrnLst(1), Ang1, Dis1)
        Dim B1 As New LineSegment3d(CrnLst(1), CrnLst(0))
        Dim Ang2 As Double = AngleFromX(CrnLst(1), CrnLst(0))
        Dim Dis2 As Double = New Vector2d(By, Bx).Length * 0.5
        ' The second move is twice that edge's length less half the per-pixel Y length. In the 0.5
        ' example above, both half-lengths are 0.25.
        NewOri = PntPolarX(NewOri, Ang2, B1.Length * 2.0 - (Dis2))
        ' The axes stay the same, so only the insertion point changes between the two Orientation
        ' assignments.
        RasObj.Orientation = New CoordinateSystem3d(NewOri, RotXdr, RotYdr)
        BlkRec.AppendEntity(RasObj)
        TopTrn.AddNewlyCreatedDBObject(RasObj, True)
        RasObj.AssociateRasterDef(ImgDef)
        Return RasObj
    End Function

    ''' <summary>
    ''' Inserts InsRec into SpcRec with uniform scale SclFac and rotation RotAng in radians, then
    ''' adds an attribute reference for each attribute definition in the block. AttDic supplies text
    ''' by upper-case tag.
    ''' </summary>
    Public Function AddInsert(SpcRec As BlockTableRecord, InsRec As BlockTableRecord, InsPnt As Point3d,
                              SclFac As Double, RotAng As Double,
                              Optional AttDic As Dictionary(Of String, String) = Nothing) As BlockReference
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim BlkRef As New BlockReference(InsPnt, InsRec.ObjectId)
        BlkRef.SetDatabaseDefaults()
        BlkRef.Rotation = RotAng
        BlkRef.ColorIndex = ColorByBlock
        BlkRef.ScaleFactors = New Scale3d(SclFac, SclFac, SclFac)
        BlkRef.Normal = Vector3d.ZAxis
        SpcRec.AppendEntity(BlkRef)
        TopTrn.AddNewlyCreatedDBObject(BlkRef, True)
        ' Only attribute definitions produce attribute references. Every entity in InsRec is
        ' opened for read.
        If InsRec.HasAttributeDefinitions Then
            For Each AttOid As ObjectId In InsRec
                Dim AttObj As Entity = TopTrn.GetObject(AttOid, OpenMode.ForRead)
                If TypeOf AttObj Is AttributeDefinition Then
                    Dim AttNew As AttributeDefinition = AttObj
                    Dim AttRef As New AttributeReference()
                    AttRef.SetDatabaseDefaults(ActDbs)
                    ' SetAttributeFromBlock uses the insert's BlockTransform, so insertion point,
                    ' rotation and scale must already be set on BlkRef before this loop runs.
                    AttRef.SetAttributeFromBlock(AttNew, BlkRef.BlockTransform)
                    ' The lookup uses the upper-cased tag, so dictionary keys must be upper case
                    ' to match. A missing key or a Nothing value leaves the definition's default
                    ' text.
                    If AttDic IsNot Nothing AndAlso AttDic.ContainsKey(AttRef.Tag.ToUpper) _
                        AndAlso AttDic(AttRef.Tag.ToUpper) IsNot Nothing Then
                        AttRef.TextString = AttDic(AttRef.Tag.ToUpper)
                    End If
                    BlkRef.AttributeCollection.AppendAttribute(AttRef)
                    TopTrn.AddNewlyCreatedDBObject(AttRef, True)
                    ' FieldUpdate runs after the attribute is registered and receives BlkRef's
                    ' ObjectId, which exists because the insert was appended first.
                    Call SupExtAttributeRef.FieldUpdate(AttRef, BlkRef.ObjectId)
                End If
            Next
        End If
        Return BlkRef
    End Function

    ''' <summary>
    ''' Creates an MText at EndPnt and a two-vertex leader from BegPnt to EndPnt with an arrowhead,
    ''' then links the leader to the text as its annotation.
    ''' </summary>
    Public Function AddLeader(SpcRec As BlockTableRecord, BegPnt As Point3d, EndPnt As Point3d,
                              ConStr As String) As Leader
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim MttObj As New MText
        MttObj.SetDatabaseDefaults()
        ' The text goes on the side the leader points to. If the end lies right of the start, the
        ' text attaches middle-left and is offset by half the text height with angle 0; otherwise
        ' it attaches middle-right with angle 270 passed to PntPolar.
        If EndPnt.X > BegPnt.X Then
            MttObj.Attachment = AttachmentPoint.MiddleLeft
            MttObj.Location = PntPolar(EndPnt, 0.0, MttObj.TextHeight * 0.5, Double.MinValue)
        Else
            MttObj.Attachment = AttachmentPoint.MiddleRight
            MttObj.Location = PntPolar(EndPnt, 270.0, MttObj.TextHeight * 0.5, Double.MinValue)
        End If
        SetContents(MttObj, ConStr)
        ' A width of 0 leaves the MText unwrapped, so each paragraph stays on one line.
        MttObj.Width = 0.0
        SpcRec.AppendEntity(MttObj)
        TopTrn.AddNewlyCreatedDBObject(MttObj, True)
        Dim Lndr As New Leader
        Lndr.SetDatabaseDefaults()
        Lndr.Dimscale = ActDbs.Dimscale  '20210329
        Lndr.AppendVertex(BegPnt)
        Lndr.AppendVertex(EndPnt)
        Lndr.HasArrowHead = True
        SpcRec.AppendEntity(Lndr)
        TopTrn.AddNewlyCreatedDBObject(Lndr, True)
        ' Annotation needs MttObj's ObjectId, so both objects are appended before they are linked.
        ' EvaluateLeader then recomputes the leader together with its text.
        Lndr.Annotation = MttObj.ObjectId
        Lndr.EvaluateLeader()
        Return Lndr
    End Function

    ''' <summary>
    ''' Builds the end points at Z 0 and delegates to the Point3d overload.
    ''' </summary>
    Public Function AddLine(SpcRec As BlockTableRecord, X1 As Double, Y1 As Double, X2 As Double,
                            Y2 As Double) As Line
        Return AddLine(SpcRec, New Point3d(X1, Y1, 0.0), New Point3d(X2, Y2, 0.0))
    End Function
    Public Function AddLine(SpcRec As BlockTableRecord, BegPnt As Point3d, EndPnt As Point3d) As Line
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim LinObj As New Line(BegPnt, EndPnt)
        LinObj.SetDatabaseDefaults()
        SpcRec.AppendEntity(LinObj)
        TopTrn.AddNewlyCreatedDBObject(LinObj, True)
        Return LinObj
    End Function
    ''' <summary>
    ''' A string beginning with the RTF header {\rtf1 is loaded as RTF; any other string goes
    ''' through SetContents.
    ''' </summary>
    Public Function AddMtext(SpcRec As BlockTableRecord, InsPnt As Point3d, ConStr As String) As MText
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim MttObj As New MText
        MttObj.SetDatabaseDefaults()
        MttObj.Location = InsPnt
        If ConStr.StartsWith("{\rtf1") Then
            MttObj.SetContentsRtf(ConStr)
        Else
            SetContents(MttObj, ConStr)
        End If
        SpcRec.AppendEntity(MttObj)
        TopTrn.AddNewlyCreatedDBObject(MttObj, True)
        Return MttObj
    End Function
    ''' <summary>
    ''' RotAng is in radians, and AttPnt decides which point of the text box sits at InsPnt.
    ''' </summary>
    Public Function AddMtext(SpcRec As BlockTableRecord, InsPnt As Point3d, RotAng As Double,
                             AttPnt As AttachmentPoint, ConStr As String) As MText
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim MttObj As New MText
        MttObj.SetDatabaseDefaults()
        MttObj.Location = InsPnt
        MttObj.Rotation = RotAng
        MttObj.Attachment = AttPnt
        SetContents(MttObj, ConStr)
        SpcRec.AppendEntity(MttObj)
        TopTrn.AddNewlyCreatedDBObject(MttObj, True)
        Return MttObj
    End Function
    ''' <summary>
    ''' Builds a multileader with one leader line from BegPnt to EndPnt, scaled by MLEADERSCALE,
    ''' with a dogleg facing away from the start. Text is added only when ConStr is valid.
    ''' </summary>
    Public Function AddMleader(SpcRec As BlockTableRecord, BegPnt As Point3d, EndPnt As Point3d,
                               ConStr As String) As MLeader
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim Mlnd As New MLeader
        Mlnd.SetDatabaseDefaults()
        ' The MLEADERSCALE factor is applied by scaling the still-empty MLeader about BegPnt,
        ' before any leader exists.
        Dim MldScl As Double = CDbl(Core.Application.GetSystemVariable("MLEADERSCALE"))
        Mlnd.TransformBy(Matrix3d.Scaling(MldScl, BegPnt))
        ' AddLeader returns the cluster index and AddLeaderLine the line index within it; both are
        ' needed for the dogleg and vertex calls below.
        Dim Leno As Integer = Mlnd.AddLeader
        Dim Lini As Integer = Mlnd.AddLeaderLine(Leno)
        Dim DogLen As Double = Mlnd.DoglegLength
        Dim LndGap As Double = Mlnd.LandingGap
        ' When the start lies left of the end, the dogleg points +X and text attaches for a left
        ' leader; otherwise the dogleg points -X. Example: BegPnt X 0 and EndPnt X 10 give the +X
        ' case.
        If BegPnt.X < EndPnt.X Then
            Mlnd.SetDogleg(Leno, Vector3d.XAxis)
            Mlnd.SetTextAttachmentType(TextAttachmentType.AttachmentBottomOfTop,
                                       LeaderDirectionType.LeftLeader)
        Else
            Mlnd.SetDogleg(Leno, Vector3d.XAxis.MultiplyBy(-1.0))
            Mlnd.SetTextAttachmentType(TextAttachmentType.AttachmentBottomOfTop,
                                       LeaderDirectionType.RightLeader)
        End If
        Mlnd.AddFirstVertex(Lini, BegPnt)
        Mlnd.AddLastVertex(Lini, EndPnt)
        ' Without valid text, ContentType is left at its default and no MText is attached.
        If ConStr.IsValid Then
            Mlnd.ContentType = ContentType.MTextContent
            Dim Mttx As New MText
            Mttx.SetDatabaseDefaults()
            SetContents(Mttx, ConStr)
            Mlnd.MText = Mttx
            Mttx.Dispose()
        End If
        SpcRec.AppendEntity(Mlnd)
        TopTrn.AddNewlyCreatedDBObject(Mlnd, True)
        Return Mlnd
    End Function
    ''' <summary>
    ''' Creates a multiline through PntLst using the drawing's current multiline style, scale and
    ''' justification.
    ''' </summary>
    Public Function AddMline(SpcRec As BlockTableRecord, PntLst As List(Of Point3d)) As Mline
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim ClsBol As Boolean = False
        ' A list whose last point equals its first is treated as closed: the duplicate is removed
        ' from the caller's own list and IsClosed is set instead. Other functions below use the
        ' same convention.
        If PntLst(0).Equals(PntLst(PntLst.Count - 1)) Then
            PntLst.RemoveAt(PntLst.Count - 1)
            ClsBol = True
        End If
        Dim MlnObj As New Mline
        MlnObj.SetDatabaseDefaults()
        ' Style, scale and justification come from the CMLSTYLE, CMLSCALE and CMLJUST settings of
        ' the active database.
        MlnObj.Style = ActDbs.CmlstyleID
        MlnObj.Scale = ActDbs.Cmlscale
        MlnObj.Normal = Vector3d.ZAxis
        MlnObj.Justification = ActDbs.Cmljust
        For X As Integer = 0 To PntLst.Count - 1
            MlnObj.AppendSegment(PntLst(X))
        Next
        MlnObj.IsClosed = ClsBol
        SpcRec.AppendEntity(MlnObj)
        TopTrn.AddNewlyCreatedDBObject(MlnObj, True)
        Return MlnObj
    End Function
    Public Function AddPoint(SpcRec As BlockTableRecord, InsPnt As Point3d) As DBPoint
        Dim ZUnit As New Vector3d(0, 0, 1)
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        ' The point keeps InsPnt's full 3D position.
        Dim PntObj As New DBPoint(InsPnt)
        PntObj.SetDatabaseDefaults()
        SpcRec.AppendEntity(PntObj)
        TopTrn.AddNewlyCreatedDBObject(PntObj, True)
        Return PntObj
    End Function

    ''' <summary>
    ''' Returns an Entity because the concrete type depends on the Z values of the two points.
    ''' </summary>
    Public Function AddPolyline(SpcRec As BlockTableRecord, BegPnt As Point3d, EndPnt As Point3d,
                                Optional PlnWid As Double = 0.0) As Entity
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction
        ' Equal Z values give a lightweight Polyline at that elevation carrying PlnWid. Any Z
        ' difference gives a Polyline3d, which does not use PlnWid.
        If BegPnt.Z.Equals(EndPnt.Z) Then
            Dim PlyObj As New Polyline(2)
            PlyObj.SetDatabaseDefaults()
            PlyObj.AddVertexAt(0, To2D(BegPnt), 0.0, 0.0, 0.0)
            PlyObj.AddVertexAt(1, To2D(EndPnt), 0.0, 0.0, 0.0)
            PlyObj.ConstantWidth = PlnWid
            PlyObj.Elevation = BegPnt.Z
            ' Plinegen makes the linetype pattern run continuously across vertices instead of
            ' restarting at each one.
            PlyObj.Plinegen = True
            SpcRec.AppendEntity(PlyObj)
            TopTrn.AddNewlyCreatedDBObject(PlyObj, True)
            Return PlyObj
        End If
        Dim PntCol As New List(Of Point3d)
        PntCol.Add(BegPnt)
        PntCol.Add(EndPnt)
        Dim Ply3 As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntCol), False)
        Ply3.SetDatabaseDefaults()
        SpcRec.AppendEntity(Ply3)
        TopTrn.AddNewlyCreatedDBObject(Ply3, True)
        Return Ply3
    End Function

    ''' <summary>
    ''' Builds one polyline through PntLst with optional bulges, choosing the lightweight or the 3D
    ''' form from the points' flatness.
    ''' </summary>
    Public Function AddPolylineX(SpcRec As BlockTableRecord, PntLst As List(Of Point3d),
                                 Optional BulLst As List(Of Double) = Nothing) As Entity
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim ClsBol As Boolean = False
        If PntLst(0).Equals(PntLst(PntLst.Count - 1)) Then
            PntLst.RemoveAt(PntLst.Count - 1)
            ClsBol = True
        End If
        ' IsFlat runs after any closing duplicate is removed and chooses the form; bulges apply
        ' only to the lightweight case and are ignored for Polyline3d.
        If IsFlat(PntLst, -1) Then
            ' A missing or empty bulge list is filled by SetValues with PntLst.Count zeros. A
            ' supplied list needs at least one entry per remaining point, since BulLst(X) is read
            ' for each vertex.
            If BulLst Is Nothing Then
                SetValues(BulLst, PntLst.Count, 0)
            ElseIf BulLst.Count = 0 Then
                SetValues(BulLst, PntLst.Count, 0)
            End If
            Dim PlyObj As New Polyline(PntLst.Count)
            PlyObj.SetDatabaseDefaults()
            For X As Integer = 0 To PntLst.Count - 1
                PlyObj.AddVertexAt(X, To2D(PntLst.Item(X)), BulLst(X), 0.0, 0.0)
            Next
            PlyObj.Closed = ClsBol
            ' Elevation comes from the first point, so the polyline sits at PntLst(0).Z.
            PlyObj.Elevation = PntLst(0).Z
            PlyObj.Plinegen = True
            SpcRec.AppendEntity(PlyObj)
            TopTrn.AddNewlyCreatedDBObject(PlyObj, True)
            Return PlyObj
        Else
            Dim Ply3 As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntLst), ClsBol)
            Ply3.SetDatabaseDefaults()
            SpcRec.AppendEntity(Ply3)
            TopTrn.AddNewlyCreatedDBObject(Ply3, True)
            Return Ply3
        End If
    End Function

    ''' <summary>
    ''' Always builds a simple 3D polyline, keeping every Z, and closes it when the first and last
    ''' points match.
    ''' </summary>
    Public Function Add3dPolyline(SpcRec As BlockTableRecord, PntLst As List(Of Point3d)) As Polyline3d
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim ClsBol As Boolean = False
        If PntLst(0).Equals(PntLst(PntLst.Count - 1)) Then
            PntLst.RemoveAt(PntLst.Count - 1)
            ClsBol = True
        End If
        Dim Ply3 As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntLst), ClsBol)
        Ply3.SetDatabaseDefaults()
        SpcRec.AppendEntity(Ply3)
        TopTrn.AddNewlyCreatedDBObject(Ply3, True)
        Return Ply3
    End Function
    ''' <summary>
    ''' Always builds a lightweight polyline. Z values after the first are discarded, because only
    ''' PntLst(0).Z becomes the elevation.
    ''' </summary>
    Public Function AddLwPolyline(SpcRec As BlockTableRecord, PntLst As List(Of Point3d),
                                  Optional BulLst As List(Of Double) = Nothing) As Polyline
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim ClsBol As Boolean = False
        If PntLst(0).Equals(PntLst(PntLst.Count - 1)) Then
            PntLst.RemoveAt(PntLst.Count - 1)
            ClsBol = True
        End If
        If BulLst Is Nothing Then
            SetValues(BulLst, PntLst.Count, 0)
        ElseIf BulLst.Count = 0 Then
            SetValues(BulLst, PntLst.Count, 0)
        End If
        Dim PlyObj As New Polyline(PntLst.Count)
        PlyObj.SetDatabaseDefaults()
        For X As Integer = 0 To PntLst.Count - 1
            PlyObj.AddVertexAt(X, To2D(PntLst(X)), BulLst(X), 0.0, 0.0)
        Next
        PlyObj.Closed = ClsBol
        PlyObj.Elevation = PntLst(0).Z
        PlyObj.Plinegen = True
        SpcRec.AppendEntity(PlyObj)
        TopTrn.AddNewlyCreatedDBObject(PlyObj, True)
        Return PlyObj
    End Function
    ''' <summary>
    ''' Opens each curve in OidLst for read and passes them to Region.CreateFromCurves, which gives
    ''' one region per closed loop found. The first region is kept, and each other one is united
    ''' into it and disposed.
    ''' </summary>
    Public Function AddRegion(ByRef SpcRec As BlockTableRecord, OidLst As List(Of ObjectId)) As Region
        Dim CrvDbc As New DBObjectCollection
        For Each Oid As ObjectId In OidLst
            Dim ObjEnt As Entity = Oid.GetObject(OpenMode.ForRead)
            CrvDbc.Add(ObjEnt)
        Next
        Dim RgsDbc As DBObjectCollection = Region.CreateFromCurves(CrvDbc)
        ' At least one closed loop is required; an empty result collection makes RgsDbc(0) throw.
        Dim RgsRgn As Region = RgsDbc(0)
        RgsRgn.SetDatabaseDefaults()
        For X As Integer = 1 To RgsDbc.Count - 1
            RgsRgn.BooleanOperation(BooleanOperationType.BoolUnite, RgsDbc(X))
            RgsDbc(X).Dispose()
        Next
        SpcRec.AppendEntity(RgsRgn)
        ' Registration goes through ActTrn rather than the TopTransaction read by the other Add
        ' functions.
        ActTrn.AddNewlyCreatedDBObject(RgsRgn, True)
        Return RgsRgn
    End Function

    ''' <summary>
    ''' Unites the regions from the outer curves, unites those from the inner curves, and subtracts
    ''' the inner result from the outer one. Overlapping inner loops therefore become holes.
    ''' </summary>
    Public Function AddRegion(ByRef BlkRec As BlockTableRecord, OutLst As List(Of ObjectId),
                              InnLst As List(Of ObjectId)) As Region
        Dim CrvDbc As New DBObjectCollection
        For Each Oid As ObjectId In OutLst
            Dim ObjEnt As Entity = Oid.GetObject(OpenMode.ForRead)
            CrvDbc.Add(ObjEnt)
        Next
        Dim InnDbc As New DBObjectCollection
        For Each Oid As ObjectId In InnLst
            Dim ObjEnt As Entity = Oid.GetObject(OpenMode.ForRead)
            InnDbc.Add(ObjEnt)
        Next
        Dim OutRgs As DBObjectCollection = Region.CreateFromCurves(CrvDbc)
        Dim InnRgs As DBObjectCollection = Region.CreateFromCurves(InnDbc)
        Dim OutRgn As Region = OutRgs(0)
        ' InnLst must also yield at least one closed loop, since InnRgs(0) is read without a
        ' check.
        Dim InnRgn As Region = InnRgs(0)
        OutRgn.SetDatabaseDefaults()
        InnRgn.SetDatabaseDefaults()
        For X As Integer = 1 To OutRgs.Count - 1
            OutRgn.BooleanOperation(BooleanOperationType.BoolUnite, OutRgs(X))
            OutRgs(X).Dispose()
        Next
        For X As Integer = 1 To InnRgs.Count - 1
            InnRgn.BooleanOperation(BooleanOperationType.BoolUnite, InnRgs(X))
            InnRgs(X).Dispose()
        Next
        OutRgn.BooleanOperation(BooleanOperationType.BoolSubtract, InnRgn)
        BlkRec.AppendEntity(OutRgn)
        ActTrn.AddNewlyCreatedDBObject(OutRgn, True)
        Return OutRgn
    End Function
    Public Function AddSolid(SpcRec As BlockTableRecord, PntLst As List(Of Point3d)) As Solid
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        ' Three points become a triangle: the first point is appended as the fourth, which also
        ' changes the caller's list.
        If PntLst.Count = 3 Then PntLst.Add(PntLst(0))
        ' Solid corners follow a zigzag order, so swapping the last two lets callers pass points
        ' around the perimeter. Example: (0,0),(1,0),(1,1),(0,1) gives a filled square rather than
        ' a bow-tie.
        Dim SolObj As New Solid(PntLst(0), PntLst(1), PntLst(3), PntLst(2))
        SolObj.SetDatabaseDefaults()
        SpcRec.AppendEntity(SolObj)
        TopTrn.AddNewlyCreatedDBObject(SolObj, True)
        Return SolObj
    End Function

    Public Function AddSpline(SpcRec As BlockTableRecord, PntLst As List(Of Point3d)) As Spline
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim ClsBol As Boolean = False
        ' A matching first and last point is removed from the caller's list and produces a closed
        ' spline.
        If PntLst(0).Equals(PntLst(PntLst.Count - 1)) Then
            PntLst.RemoveAt(PntLst.Count - 1)
            ClsBol = True
        End If
        ' Degree 3 with a fit tolerance of 0 gives a cubic spline that passes through each point.
        Dim SplObj As New Spline(SupExtPntCollection.ToCollection(PntLst), ClsBol, KnotParameterizationEnum.Chord, 3, 0)                            '2013
        SplObj.SetDatabaseDefaults()
        If ClsBol Then
            Dim NrbData As NurbsData = SplObj.NurbsData     '20130329
        End If
        SpcRec.AppendEntity(SplObj)
        TopTrn.AddNewlyCreatedDBObject(SplObj, True)
        Return SplObj
    End Function
    ''' <summary>
    ''' Each string is one comma-separated record: field 0 is a two-letter kind code and field 1 a
    ''' colour index. The remaining fields depend on the kind. Records with an unknown code are
    ''' skipped, and the returned ObjectIds follow record order.
    ''' </summary>
    Public Function AddStrings(SpcRec As BlockTableRecord, DrwLst As List(Of String)) As List(Of ObjectId)
        Dim DrwOil As New List(Of ObjectId)
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        For Each DrwStr As String In DrwLst
            ' Fields are split on every comma, so no field, text included, may contain a comma.
            Dim ObjLst As New List(Of String)(DrwStr.Split(","c))
            Select Case ObjLst(0)
                Case "DO"
                    ' Tan of a quarter pi is 1, the bulge of a semicircle, so the two vertices
                    ' joined by two semicircles form a full ring.
                    Dim SldVal As Double = Math.Tan(Math.PI / 4)
                    Dim SldPnt As New Point3d(CDbl(ObjLst(2)), CDbl(ObjLst(3)), 0.0)
                    ' Fields 4 and 5 are the inner and outer diameters. The ring's width is half
                    ' their difference, and its centreline radius is a quarter of their sum.
                    ' Example: 2 and 4 give width 1 and vertices 1.5 above and below the centre,
                    ' so the ring spans radii 1 to 2.
                    Dim SldThk As Double = (CDbl(ObjLst(5)) - CDbl(ObjLst(4))) * 0.5
                    Using PolObj As New Polyline(2)
                        PolObj.SetDatabaseDefaults()
                        PolObj.AddVertexAt(0, New Point2d(SldPnt.X, (SldPnt.Y - (CDbl(ObjLst.Item(4)) * 0.5 + SldThk * 0.5))),
                                           SldVal, 0.0, 0.0)            '20140324
                        PolObj.AddVertexAt(0, New Point2d(SldPnt.X, (SldPnt.Y + (CDbl(ObjLst.Item(4)) * 0.5 + SldThk * 0.5))),
                                           SldVal, 0.0, 0.0)            '20140324
                        PolObj.ConstantWidth = SldThk
                        PolObj.ColorIndex = ToInteger(ObjLst.Item(1))
                        PolObj.Closed = True            '20140324 
                        SpcRec.AppendEntity(PolObj)
                        TopTrn.AddNewlyCreatedDBObject(PolObj, True)
                        DrwOil.Add(PolObj.ObjectId)
                    End Using
                Case "LA"
                    Dim LabCtr As New Point3d(CDbl(ObjLst(2)), CDbl(ObjLst(3)), 0.0)
                    ' Fields 2 and 3 are the centre, 4 the radius, and 5 and 6 the start and end
                    ' values, converted by Azimuth2Math before the Arc uses them.
                    Dim LabBeg As Double = Azimuth2Math(CDbl(ObjLst(5)))
                    Dim LabEnd As Double = Azimuth2Math(CDbl(ObjLst(6)))
                    Using ArcObj As New Arc(LabCtr, CDbl(ObjLst(4)), LabBeg, LabEnd)
                        ArcObj.SetDatabaseDefaults()
                        ArcObj.ColorIndex = ToInteger(ObjLst(1))
                        SpcRec.AppendEntity(ArcObj)
                        TopTrn.AddNewlyCreatedDBObject(ArcObj, True)
                        DrwOil.Add(ArcObj.ObjectId)
                    End Using
                Case "LC"
                    Dim CirNor As New Vector3d(0.0, 0.0, 1.0)
                    Dim CirCen As New Point3d(CDbl(ObjLst(2)), CDbl(ObjLst(3)), 0.0)
                    Dim CirRad As Double = ToDouble(ObjLst(4))
                    Using CirObj As New Circle(CirCen, CirNor, CirRad)
                        CirObj.SetDatabaseDefaults()
                        CirObj.ColorIndex = ToInteger(ObjLst(1))
                        SpcRec.AppendEntity(CirObj)
                        TopTrn.AddNewlyCreatedDBObject(CirObj, True)
                        DrwOil.Add(CirObj.ObjectId)
                    End Using
                Case "LL"
                    Dim LinBeg As New Point3d(CDbl(ObjLst(2)), CDbl(ObjLst(3)), 0.0)
                    Dim LinEnd As New Point3d(CDbl(ObjLst(4)), CDbl(ObjLst(5)), 0.0)
                    ' Exactly six fields give a plain Line from fields 2,3 to 4,5. A seventh field
                    ' gives a two-vertex polyline with that constant width instead.
                    If ObjLst.Count = 6 Then
                        Using LinObj As New Line(LinBeg, LinEnd)
                            LinObj.SetDatabaseDefaults()
                            LinObj.ColorIndex = ToInteger(ObjLst(1))
                            SpcRec.AppendEntity(LinObj)
                            TopTrn.AddNewlyCreatedDBObject(LinObj, True)
                            DrwOil.Add(LinObj.ObjectId)
                        End Using
                        Exit Select
                    End If
                    Using PlnObj As New Polyline(2)
                        PlnObj.SetDatabaseDefaults()
                        PlnObj.AddVertexAt(0, To2D(LinBeg), 0, 0, 0)
                        PlnObj.AddVertexAt(1, To2D(LinEnd), 0, 0, 0)
                        PlnObj.ColorIndex = ToInteger(ObjLst(1))
                        PlnObj.ConstantWidth = ToDouble(ObjLst(6))
                        SpcRec.AppendEntity(PlnObj)
                        TopTrn.AddNewlyCreatedDBObject(PlnObj, True)
                        DrwOil.Add(PlnObj.ObjectId)
                    End Using
                Case "PL"
                    Using X3 As New Polyline
                        X3.SetDatabaseDefaults()
                        ' Field 2 is the width, field 3 the closed flag, and pairs from field 4
                        ' onward are X,Y vertices. Each vertex is inserted at index 0, so the
                        ' final order is the reverse of the record. Example:
                        ' PL,1,0,0,0,0,5,5,5,5,0 gives vertices (5,0),(5,5),(0,0).
                        For O3 As Integer = 4 To ObjLst.Count - 1 Step 2
                            X3.AddVertexAt(0, New Point2d(CDbl(ObjLst.Item(O3 + 0)), CDbl(ObjLst.Item(O3 + 1))), 0.0,
                                           0.0, 0.0)
                        Next
                        X3.ColorIndex = ToInteger(ObjLst.Item(1))
                        X3.ConstantWidth = ToDouble(ObjLst.Item(2))
                        X3.Closed = ToBoolean(ObjLst.Item(3))
                        SpcRec.AppendEntity(X3)
                        TopTrn.AddNewlyCreatedDBObject(X3, True)
                        DrwOil.Add(X3.ObjectId)
                    End Using
                Case "PO"
                    ' Fields 2 and 3 are the point's X and Y.
                    Dim PtsPnt As New Point3d(CDbl(ObjLst(2)), CDbl(ObjLst(3)), 0.0)
                    Using PtsObj As New DBPoint(PtsPnt)
                        PtsObj.SetDatabaseDefaults()
                        PtsObj.ColorIndex = ToInteger(ObjLst(1))
                        SpcRec.AppendEntity(PtsObj)
                        TopTrn.AddNewlyCreatedDBObject(PtsObj, True)
                        DrwOil.Add(PtsObj.ObjectId)
                    End Using
                ' Three corner pairs are required. With fewer than ten fields, the fourth corner
                ' repeats the first, giving a triangle; the corners go to Solid in record order,
                ' without AddSolid's swap.
                Case "SO"
                    Dim Pn1 As New Point3d(CDbl(ObjLst(2)), CDbl(ObjLst(3)), 0.0)
                    Dim Pn2 As New Point3d(CDbl(ObjLst(4)), CDbl(ObjLst(5)), 0.0)
                    Dim Pn3 As New Point3d(CDbl(ObjLst(6)), CDbl(ObjLst(7)), 0.0)
                    Dim Pn4 As Point3d = Pn1
                    If ObjLst.Count = 10 Then Pn4 = New Point3d(CDbl(ObjLst(8)), CDbl(ObjLst(9)), 0.0)
                    Using SolObj As New Solid(Pn1, Pn2, Pn3, Pn4)
                        SolObj.SetDatabaseDefaults()
                        SolObj.ColorIndex = ToInteger(ObjLst(1))
                        SpcRec.AppendEntity(SolObj)
                        TopTrn.AddNewlyCreatedDBObject(SolObj, True)
                        DrwOil.Add(SolObj.ObjectId)
                    End Using
                Case "TA"
                    ' Fields 2 and 3 position the attribute definition, field 4 is its tag and
                    ' field 5 its height. Optional field 7 sets visibility and field 8 the
                    ' multiline flag.
                    Dim Ins As New Point3d(CDbl(ObjLst(2)), CDbl(ObjLst(3)), 0.0)
                    Using TatObj As New AttributeDefinition
                        TatObj.SetDatabaseDefaults()
                        TatObj.ColorIndex = ToInteger(ObjLst(1))
                        TatObj.Position = Ins
                        TatObj.Tag = ObjLst(4)
                        TatObj.Height = ToDouble(ObjLst(5))
                        ' Field 6 is a two-letter justification: the first letter is B, M or T for
                        ' vertical mode and the second L, C or R for horizontal mode. BL keeps the
                        ' default. Any other justification also sets AlignmentPoint, since
                        ' non-default text alignment is placed by that point.
                        If ObjLst(6) <> "BL" Then
                            Select Case ObjLst.Item(6).Substring(0, 1)
                                Case "B" : TatObj.VerticalMode = TextVerticalMode.TextBase
                                Case "M" : TatObj.VerticalMode = TextVerticalMode.TextVerticalMid
                                Case "T" : TatObj.VerticalMode = TextVerticalMode.TextTop
                            End Select
                            Select Case ObjLst.Item(6).Substring(1, 1)
                                Case "L" : TatObj.HorizontalMode = TextHorizontalMode.TextLeft
                                Case "C" : TatObj.HorizontalMode = TextHorizontalMode.TextCenter
                                Case "R" : TatObj.HorizontalMode = TextHorizontalMode.TextRight
                            End Select
                            TatObj.AlignmentPoint = Ins
                        End If
                        If ObjLst.Count >= 8 Then TatObj.Visible = ToBoolean(ObjLst(7))
                        If ObjLst.Count >= 9 Then
                            TatObj.IsMTextAttributeDefinition = ToBoolean(ObjLst(8))
                            TatObj.AlignmentPoint = Ins
                        End If
                        SpcRec.AppendEntity(TatObj)
                        TopTrn.AddNewlyCreatedDBObject(TatObj, True)
                        DrwOil.Add(TatObj.ObjectId)
                    End Using
                Case "TL"
                    Using MttObj As New MText
                        MttObj.SetDatabaseDefaults()
                        ' Fields 6 and 7 locate the text, field 5 is its rotation, field 2 an
                        ' attachment number cast to AttachmentPoint, field 3 the height, field 4
                        ' the width and field 8 the contents.
                        MttObj.Location = New Point3d(CDbl(ObjLst(6)), CDbl(ObjLst(7)), 0.0)
                        MttObj.Rotation = ToDouble(ObjLst(5))
                        MttObj.Attachment = CInt(ToDouble(ObjLst(2)))
                        MttObj.ColorIndex = ToInteger(ObjLst(1))
                        MttObj.TextHeight = ToDouble(ObjLst(3))
                        MttObj.Width = ToDouble(ObjLst(4))
                        Call SupExtText.SetContents(MttObj, ObjLst(8))
                        SpcRec.AppendEntity(MttObj)
                        TopTrn.AddNewlyCreatedDBObject(MttObj, True)
                        DrwOil.Add(MttObj.ObjectId)
                    End Using
            End Select
        Next
        Return DrwOil
    End Function

    ''' <summary>
    ''' Draws a closed rectangle spanning BoxExt and an MText centred in it, then puts both in a new
    ''' anonymous group. Returns the rectangle's and the text's ObjectIds in that order.
    ''' </summary>
    Public Function AddTile(BlkRec As BlockTableRecord, BoxExt As Extents3d, ConStr As String,
                            Optional PlnWid As Double = 0.0) As List(Of ObjectId)
        Dim XCol As New List(Of ObjectId)
        Dim TopTrn As Transaction = ActDbs().TransactionManager.TopTransaction

        Dim BotLef As Point3d = BoxExt.MinPoint
        Dim TopRig As Point3d = BoxExt.MaxPoint
        Dim PlyObj As New Polyline(4)
        PlyObj.SetDatabaseDefaults()
        PlyObj.AddVertexAt(0, New Point2d(BotLef.X, BotLef.Y), 0.0, 0.0, 0.0)
        PlyObj.AddVertexAt(1, New Point2d(BotLef.X, TopRig.Y), 0.0, 0.0, 0.0)
        PlyObj.AddVertexAt(2, New Point2d(TopRig.X, TopRig.Y), 0.0, 0.0, 0.0)
        PlyObj.AddVertexAt(3, New Point2d(TopRig.X, BotLef.Y), 0.0, 0.0, 0.0)
        ' The rectangle sits at the top Z with a negative thickness equal to the box depth, so it
        ' extrudes down to the bottom Z. Example: Z from 0 to 3 gives elevation 3 and thickness
        ' -3.
        PlyObj.Elevation = TopRig.Z
        PlyObj.Thickness = -(TopRig.Z - BotLef.Z)   '20160704
        PlyObj.ConstantWidth = PlnWid
        PlyObj.Closed = True
        BlkRec.AppendEntity(PlyObj)
        TopTrn.AddNewlyCreatedDBObject(PlyObj, True)
        XCol.Add(PlyObj.ObjectId)

        Dim MttObj As New MText
        MttObj.SetDatabaseDefaults()
        MttObj.Attachment = AttachmentPoint.MiddleCenter
        Dim MidYgd As Double = BotLef.Y + ((TopRig.Y - BotLef.Y) * 0.5)                 '2014
        Dim MidXgd As Double = BotLef.X + ((TopRig.X - BotLef.X) * 0.5)                 '2014
        Dim MidZgd As Double = BotLef.Z + ((TopRig.Z - BotLef.Z) * 0.5)
        MttObj.Location = New Point3d(MidXgd, MidYgd, MidZgd)
        ' Windows line breaks become MText paragraph codes.
        MttObj.Contents = ConStr.Replace(vbCrLf, "\P")
        BlkRec.AppendEntity(MttObj)
        TopTrn.AddNewlyCreatedDBObject(MttObj, True)
        ' Scales the text about its centre so its width becomes three quarters of the box width.
        ' Example: box 10 wide and text 4 wide give factor 1.875, so the text ends up 7.5 wide.
        Dim MaxFac As Double = ((TopRig.X - BotLef.X) / MttObj.ActualWidth) * 0.75
        MttObj.TransformBy(Matrix3d.Scaling(MaxFac, MttObj.Location))
        XCol.Add(MttObj.ObjectId)
        ' The group dictionary is opened for write and the group is keyed by DateTimeKey(Nothing);
        ' it is registered before its members are appended and then made anonymous.
        Dim GrpDic As DBDictionary = ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
        Using GrpObj As New Autodesk.AutoCAD.DatabaseServices.Group
            GrpDic.SetAt(DateTimeKey(Nothing), GrpObj)
            TopTrn.AddNewlyCreatedDBObject(GrpObj, True)
            GrpObj.Append(SupExtObjectId.ToCollection(XCol))
            GrpObj.SetAnonymous()           '20130322
        End Using
        Return XCol
    End Function

    ''' <summary>
    ''' Moves every entity of the record so the centre of its extents lands on the origin.
    ''' </summary>
    Public Sub Center(ByRef BlkRec As BlockTableRecord)
        Dim BoxExt As Extents3d = Extents(BlkRec)
        Dim BoxCen As Point3d = SupExtExtents3d.Center(BoxExt)
        ' Nothing for a Point3d is the origin (0,0,0), so this vector points from the box centre
        ' to the origin. Example: extents (2,2,0)-(4,6,0) give centre (3,4,0) and move (-3,-4,0).
        Dim MovVec As Vector3d = BoxCen.GetVectorTo(Nothing)
        For Each ObjOid As ObjectId In BlkRec
            Dim ObjEnt As Entity = ObjOid.GetObject(OpenMode.ForWrite)
            ObjEnt.TransformBy(Matrix3d.Displacement(MovVec))
        Next
    End Sub

    ''' <summary>
    ''' Moves every entity so the chosen corner of the extents lands on the origin.
    ''' BoxPosition.Center has no case here, so it leaves a zero vector and nothing moves.
    ''' </summary>
    Public Sub Corner(ByRef BlkRec As BlockTableRecord, Optional CorNum As BoxPosition = BoxPosition.UpperLeft)
        Dim BoxExt As Extents3d = Extents(BlkRec)
        Dim MovVec As New Vector3d
        Select Case CorNum
            Case BoxPosition.LowerLeft
                MovVec = SupExtExtents3d.LowerLeft(BoxExt).GetVectorTo(Nothing)
            Case BoxPosition.UpperLeft
                MovVec = SupExtExtents3d.UpperLeft(BoxExt).GetVectorTo(Nothing)
            Case BoxPosition.UpperRight
                MovVec = SupExtExtents3d.UpperRight(BoxExt).GetVectorTo(Nothing)
            Case BoxPosition.LowerRight
                MovVec = SupExtExtents3d.LowerRight(BoxExt).GetVectorTo(Nothing)
        End Select
        For Each ObjOid As ObjectId In BlkRec
            Dim ObjEnt As Entity = ObjOid.GetObject(OpenMode.ForWrite)
            ObjEnt.TransformBy(Matrix3d.Displacement(MovVec))
        Next
    End Sub

    ''' <summary>
    ''' Erases every entity of the record or, when MatTyp is given, only those whose runtime type
    ''' name, such as Line or Circle, is in the list. Matching is exact and case-sensitive, and an
    ''' empty list erases nothing.
    ''' </summary>
    Public Sub EmptyContents(ByRef BlkRec As BlockTableRecord, Optional MatTyp As List(Of String) = Nothing)
        For Each EntOid As ObjectId In BlkRec
            Dim LogBol As Boolean = True
            Dim EntObj As Entity = EntOid.GetObject(OpenMode.ForWrite)
            If MatTyp IsNot Nothing Then
                If Not MatTyp.Contains(EntObj.GetType.Name) Then LogBol = False
            End If
            If LogBol Then
                EntObj.Erase()
                EntObj.Dispose()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unions the extents of every entity of the record. Rays and Xlines are infinite, so only
    ''' their two defining points are counted.
    ''' </summary>
    Public Function Extents(BlkRec As BlockTableRecord) As Extents3d
        Dim BoxExt As New Extents3d
        For Each EntOid As ObjectId In BlkRec
            Dim EntObj As Entity = EntOid.GetObject(OpenMode.ForRead)
            If TypeOf EntObj Is Ray Then
                Dim ObjRay As Ray = CType(EntObj, Ray)
                BoxExt.AddPoint(ObjRay.BasePoint)
                BoxExt.AddPoint(ObjRay.SecondPoint)
                Continue For
            End If
            If TypeOf EntObj Is Xline Then
                Dim ObjXln As Xline = CType(EntObj, Xline)
                BoxExt.AddPoint(ObjXln.BasePoint)
                BoxExt.AddPoint(ObjXln.SecondPoint)
                Continue For
            End If
            ' Entities whose GeometricExtents throws are skipped, so they add nothing to the box.
            Try
                BoxExt.AddExtents(EntObj.GeometricExtents)
            Catch ex As Exception
            End Try
        Next
        Return BoxExt
    End Function

    ''' <summary>
    ''' Moves only the block's base point to the chosen corner or the centre of the extents; the
    ''' entities themselves stay where they are.
    ''' </summary>
    Public Sub SetOrigin(ByRef BlkRec As BlockTableRecord, Optional CorNum As BoxPosition = BoxPosition.UpperLeft)
        Dim BoxExt As Extents3d = Extents(BlkRec)
        Select Case CorNum
            Case BoxPosition.LowerLeft : BlkRec.Origin = SupExtExtents3d.LowerLeft(BoxExt)
            Case BoxPosition.UpperLeft : BlkRec.Origin = SupExtExtents3d.UpperLeft(BoxExt)
            Case BoxPosition.UpperRight : BlkRec.Origin = SupExtExtents3d.UpperRight(BoxExt)
            Case BoxPosition.LowerRight : BlkRec.Origin = SupExtExtents3d.LowerRight(BoxExt)
            Case BoxPosition.Center : BlkRec.Origin = SupExtExtents3d.Center(BoxExt)
        End Select
    End Sub

    ''' <summary>
    ''' Scales every entity by SclFac about the origin, Nothing being (0,0,0) for a Point3d.
    ''' Example: a point at (2,1) moves to (4,2) with factor 2.
    ''' </summary>
    Public Sub Scale(BlkRec As BlockTableRecord, SclFac As Double)
        Dim ExtBox As New Extents3d
        For Each ObjOid As ObjectId In BlkRec
            Dim EntObj As Entity = ObjOid.GetObject(OpenMode.ForWrite)
            EntObj.TransformBy(Matrix3d.Scaling(SclFac, Nothing))
        Next
    End Sub
    ''' <summary>
    ''' Returns BlkNam, followed for a dynamic block by each of its anonymous variant names. Each
    ''' variant name is prefixed by a comma and a backquote, which makes wildcard matching treat the
    ''' leading asterisk literally. The name must exist in the block table, since the indexer is
    ''' used without a check.
    ''' </summary>
    Public Function BlockNames(BlkNam As String) As String
        Dim BloNam As String = BlkNam
        Using XTrn As Transaction = ActDbs().TransactionManager.StartTransaction
            Dim BloRng As ObjectId = ActDbs().BlockTableId()
            Dim BlkTbl As BlockTable = BloRng.GetObject(OpenMode.ForRead)
            BloRng = BlkTbl(BlkNam)
            Dim BlkRec As BlockTableRecord = BloRng.GetObject(OpenMode.ForRead)
            If BlkRec.IsDynamicBlock Then
                Dim AnoCol As ObjectIdCollection = BlkRec.GetAnonymousBlockIds()
                For Each Onj As ObjectId In AnoCol
                    Dim BtrOid As ObjectId = Onj
                    Dim BtrObj As BlockTableRecord = BtrOid.GetObject(OpenMode.ForRead)
                    BloNam += ",`" & BtrObj.Name
                Next
            End If
            XTrn.Commit()
        End Using
        Return BloNam

    End Function


    ''' <summary>
    ''' Lists the upper-cased tag of each attribute definition in the record, in record order, with
    ''' duplicates kept.
    ''' </summary>
    Public Function TagList(BlkRec As BlockTableRecord) As List(Of String)
        Dim AttStr As New List(Of String)
        For Each AttOid As ObjectId In BlkRec
            Dim AttObj As Entity = AttOid.GetObject(OpenMode.ForRead)
            If TypeOf AttObj Is AttributeDefinition Then
                Dim AttDef As AttributeDefinition = CType(AttObj, AttributeDefinition)
                AttStr.Add(AttDef.Tag.ToUpper)
            End If
        Next
        Return AttStr
    End Function

    ''' <summary>
    ''' Renders the record off screen and returns a UseWid by UseHgt bitmap. The view is zoomed to
    ''' the record's extents, then by ZomFac; the default 0.95 leaves a small margin.
    ''' </summary>
    Public Function ImageCapture(BlkRec As BlockTableRecord, UseWid As Integer, UseHgt As Integer,
                                 Optional ZomFac As Double = 0.95) As Bitmap
        Dim BlmReg As New Bitmap(1, 1)
        Dim BoxExt As Extents3d = Extents(BlkRec)
        Dim BitBox As New Rectangle(0, 0, UseWid, UseHgt)
        Dim MgrObj As Manager = Core.Application.DocumentManager.MdiActiveDocument.GraphicsManager
        Dim XDes As New KernelDescriptor
        XDes.addRequirement(Autodesk.AutoCAD.UniqueString.Intern("3D Drawing"))
        Dim GraKrn As GraphicsKernel = Manager.AcquireGraphicsKernel(XDes)              '20200307
        Dim DirDev As Device = MgrObj.CreateAutoCADOffScreenDevice(GraKrn)
        Dim ModObj As Model = MgrObj.CreateAutoCADModel(GraKrn)
        Dim BlkView As View = MgrObj.CreateAutoCADView(GraKrn, BlkRec)
        ' The device is one pixel larger each way than the snapshot rectangle that starts at 0,0.
        DirDev.OnSize(New Size(UseWid + 1, UseHgt + 1))
        DirDev.Add(BlkView)
        DirDev.Update()
        ' The view is added to the device and updated before the block and model are attached and
        ' the view zoomed, and that order is kept here.
        BlkView.Add(BlkRec, ModObj)
        BlkView.ZoomExtents(BoxExt.MinPoint, BoxExt.MaxPoint)
        BlkView.Zoom(ZomFac)
        BlmReg.Dispose()
        ' The 1 by 1 placeholder bitmap is disposed just before the snapshot replaces it.
        BlmReg = BlkView.GetSnapshot(BitBox)
        ' Cleanup runs in reverse: the view is emptied and removed from the device before the
        ' view, the model and the device are disposed.
        BlkView.EraseAll()
        DirDev.Erase(BlkView)
        BlkView.Dispose()
        ModObj.Dispose()
        DirDev.Dispose()
        Return BlmReg
    End Function

    ''' <summary>
    ''' Counts block references in the record by block name, skipping names that start with an
    ''' asterisk. Returns them in ascending name order.
    ''' </summary>
    Public Function InsertCounts(ByRef BlkRec As BlockTableRecord) As Dictionary(Of String, Integer)

        Dim BlkDic As New SortedDictionary(Of String, Integer)
        For Each BlkOid As ObjectId In BlkRec
            Dim BlkObj As Entity = BlkOid.GetObject(OpenMode.ForRead)
            ' Compares the last part of the runtime type name, so only objects whose exact type is
            ' BlockReference are counted, not types derived from it.
            If SplitLast(BlkObj.GetType.ToString, "") = "BlockReference" Then
                Dim BlkRef As BlockReference = CType(BlkObj, BlockReference)
                If Not BlkRef.Name.StartsWith("*") Then
                    If Not BlkDic.ContainsKey(BlkRef.Name) Then BlkDic.Add(BlkRef.Name, 1) _
                        Else BlkDic(BlkRef.Name) += 1
                End If
            End If
        Next
        ' The sorted counts are copied in key order into a plain Dictionary for the return type.
        Dim RtnDic As New Dictionary(Of String, Integer)
        For Each XPr As KeyValuePair(Of String, Integer) In BlkDic
            RtnDic.Add(XPr.Key, XPr.Value)
        Next
        Return RtnDic
    End Function

    ''' <summary>
    ''' Returns True at once if BlkNam already exists in the block table. Otherwise loads
    ''' DefFol\BlkNam.dwg through BlockLoad and returns its result.
    ''' </summary>
    Public Function LoadBlock(DefFol As String, BlkNam As String) As Boolean
        Using BlkTrn As Transaction = ActDbs().TransactionManager.StartTransaction
            Dim BlkRng As ObjectId = ActDbs().BlockTableId
            Dim BlkTbl As BlockTable = BlkRng.GetObject(OpenMode.ForRead, False)
            ' Returning inside Using disposes the transaction without a commit; nothing has been
            ' changed at that point.
            If BlkTbl.Has(BlkNam) Then Return True
            Dim LogBol As Boolean = BlockLoad(ActDbs, DefFol & "\" & BlkNam & ".dwg", BlkNam)
            BlkTrn.Commit()
            Return LogBol
        End Using
    End Function

    ''' <summary>
    ''' Sends one entity of the record to the back of the record's draw order.
    ''' </summary>
    Public Sub MoveToBottom(ByRef BlkRec As BlockTableRecord, ObjOid As ObjectId)
        Dim DrwTbl As DrawOrderTable = BlkRec.DrawOrderTableId.GetObject(OpenMode.ForWrite)
        DrwTbl.MoveToBottom(SupExtObjectId.ToCollection(ObjOid))
    End Sub
    ''' <summary>
    ''' Sends each listed entity to the back, keeping their order among themselves.
    ''' </summary>
    Public Sub MoveToBottom(ByRef BlkRec As BlockTableRecord, OidLst As List(Of ObjectId))
        Dim DrwTbl As DrawOrderTable = BlkRec.DrawOrderTableId.GetObject(OpenMode.ForWrite)
        DrwTbl.MoveToBottom(SupExtObjectId.ToCollection(OidLst))
    End Sub
    ''' <summary>
    ''' Brings each listed entity to the front of the record's draw order.
    ''' </summary>
    Public Sub MoveToTop(ByRef BlkRec As BlockTableRecord, OidLst As List(Of ObjectId))
        Dim DrwTbl As DrawOrderTable = BlkRec.DrawOrderTableId.GetObject(OpenMode.ForWrite)
        DrwTbl.MoveToTop(SupExtObjectId.ToCollection(OidLst))
    End Sub
    ''' <summary>
    ''' Copies common entity properties such as layer, colour and linetype from RefEnt to every
    ''' entity of the record.
    ''' </summary>
    Public Sub SetProperties(ByRef BlkRec As BlockTableRecord, RefEnt As Entity)
        For Each ObjOid As ObjectId In BlkRec
            Dim ObjEnt As Entity = ObjOid.GetObject(OpenMode.ForWrite)
            ObjEnt.SetPropertiesFrom(RefEnt)
        Next
    End Sub

    ''' <summary>
    ''' Copies the block into a new database with Wblock and uses the block's preview icon, if any,
    ''' as the file thumbnail. Saves it to FilNam in the current DWG format; Using disposes the new
    ''' database afterwards.
    ''' </summary>
    Public Sub Write(BlkRec As BlockTableRecord, FilNam As String)
        Using BasDbs As Database = ActDbs.Wblock(BlkRec.ObjectId)
            If BlkRec.PreviewIcon IsNot Nothing Then
                BasDbs.ThumbnailBitmap = BlkRec.PreviewIcon
            End If
            BasDbs.SaveAs(FilNam, DwgVersion.Current)
        End Using
    End Sub
#End Region

#Region "Private"

    ''' <summary>
    ''' Angle of the vector from BegPnt to EndPnt, measured in the world XY plane from the X axis.
    ''' Example: (0,0,0) to (0,1,0) gives half pi.
    ''' </summary>
    Private Function AngleFromX(BegPnt As Point3d, EndPnt As Point3d) As Double
        Dim Plane As New Plane(New Point3d(0, 0, 0), New Vector3d(0, 0, 1))
        Dim Vec As Vector3d = EndPnt - BegPnt
        Return Vec.AngleOnPlane(Plane)
    End Function

    ''' <summary>
    ''' Offsets BasPnt in X and Y by HorDis along UseAng in radians, keeping its Z. Example: (1,1,5)
    ''' with angle 0 and distance 2 gives (3,1,5).
    ''' </summary>
    Private Function PntPolarX(BasPnt As Point3d, UseAng As Double, HorDis As Double) As Point3d
        Dim DltX As Double = HorDis * Math.Cos(UseAng)
        Dim DltY As Double = HorDis * Math.Sin(UseAng)
        Return New Point3d(BasPnt.X + DltX, BasPnt.Y + DltY, BasPnt.Z)
    End Function


    ''' <summary>
    ''' Selects the corner or centre of an extents box. Corner and SetOrigin take it, and only
    ''' SetOrigin acts on Center.
    ''' </summary>
    Public Enum BoxPosition
        LowerLeft
        UpperLeft
        UpperRight
        LowerRight                              '20170809
        Center
    End Enum

#End Region

End Module
