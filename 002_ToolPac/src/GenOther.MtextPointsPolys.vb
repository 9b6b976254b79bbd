' Reads and creates drawing entities in the active document's database. Lines and polylines are
' read by handle into DsLineX and DsPolylineX records, and MText, points and polylines are built
' from DsMtextX, DsPointX and DsPolylineX records. Each add and PolyGetX comes as a pair: a
' Long-handle overload opens a transaction, resolves what it needs, calls the overload that takes
' an open database and transaction, and commits where it writes. The inner overloads never commit,
' so callers can batch several entities in one transaction. MtextFromTextX and MtextRectangleX
' work only on entities already in memory: the first maps single-line text justification to an
' MText attachment, and the second computes an MText's outline corners.
Imports Teigha
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports GenLib.GenTypeDef
Imports IntelliCAD.ApplicationServices.Core
Partial Public Module GenOther
#Region "Line"
    ''' <summary>
    ''' Looks up the Line by handle and copies its end points and display properties into WrkDat.
    ''' The transaction is never committed because nothing is written, and the function has no path
    ''' that returns False.
    ''' </summary>
    Public Function LineGetX(ByVal ObjHnd As Long, ByRef WrkDat As DsLineX) As Boolean
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            ' The first argument False asks for an existing object only, so no id is created for
            ' an unknown handle.
            Dim OidObj As ObjectId = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim LinObj As Line = TrnAct.GetObject(OidObj, OpenMode.ForRead)
            WrkDat.BegPnt = XYZ2PNT(LinObj.StartPoint.X, LinObj.StartPoint.Y, LinObj.StartPoint.Z)
            WrkDat.EndPnt = XYZ2PNT(LinObj.EndPoint.X, LinObj.EndPoint.Y, LinObj.EndPoint.Z)
            WrkDat.Layer = LinObj.Layer
            ' The value from Color2Value is narrowed with CInt to fit the record's Integer Color
            ' field.
            WrkDat.Color = CInt(Color2Value(LinObj.Color))
            WrkDat.Linetype = LinObj.Linetype
            WrkDat.Thickness = LinObj.Thickness
            WrkDat.Handle = ObjHnd
        End Using
        Return True
    End Function
#End Region
#Region "Mtext"
    Public Function MtextAddX(ByVal DrwSpc As String, ByVal WrkDat As DsMtextX) As Long
        Dim NewIdx As Long = -1
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim BlkRec As BlockTableRecord = GetBlockRecordX(DatBas, TrnAct, DrwSpc, OpenMode.ForWrite)
            ' Handle.Value turns the new ObjectId into the Long that callers later pass to
            ' handle-based routines such as MtextUpdateX.
            NewIdx = MtextAddX(DatBas, TrnAct, BlkRec, WrkDat).Handle.Value
            TrnAct.Commit()
        End Using
        Return NewIdx
    End Function

    Public Function MtextAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction,
                              ByRef BlkRec As BlockTableRecord, ByVal WrkDat As DsMtextX) As ObjectId
        Dim NewOid As ObjectId = ObjectId.Null
        Using MtxObj As New MText
            MtxObj.SetDatabaseDefaults(DatBas)
            MtxObj.Location = New Geometry.Point3d(WrkDat.InsPnt.X, WrkDat.InsPnt.Y, WrkDat.InsPnt.Z)
            ' Attach values of 0 or below fall back to TopLeft. Any positive value is cast
            ' straight to an attachment, so it must be one of the AttachmentPoint values.
            MtxObj.Attachment = CInt(IIf(WrkDat.Attach > 0, WrkDat.Attach, AttachmentPoint.TopLeft))
            ' A Height of 0 or less becomes 1.0 here. A text style's TextSize may replace it
            ' further down, but only when Height is exactly 0.
            MtxObj.TextHeight = IIf(WrkDat.Height > 0, WrkDat.Height, 1.0)
            MtxObj.Width = WrkDat.Width
            If WrkDat.Rotation <> 0 Then MtxObj.Rotation = Deg2Rad(WrkDat.Rotation)
            ' Prefix is normalised before the concatenation below. The RTF branch ignores Prefix
            ' entirely.
            WrkDat.Prefix = IIf(WrkDat.Prefix Is Nothing, "", WrkDat.Prefix)
            ' Windows line breaks become the MText paragraph code \P. For example, "A" & vbCrLf &
            ' "B" is stored as A\PB.
            WrkDat.Text = WrkDat.Text.Replace(vbCrLf, "\P")
            ' RTF input is converted by SetContentsRtf. The \H (height) and \C (color) format
            ' codes, each ending at ';', are then stripped so that the TextHeight and Color set on
            ' the entity are not overridden inline.
            If WrkDat.Text.StartsWith("{\rtf") Then
                MtxObj.SetContentsRtf(WrkDat.Text)
                MtxObj.Contents = Remove(MtxObj.Contents, "\H", ";", False)
                MtxObj.Contents = Remove(MtxObj.Contents, "\C", ";", False)
                'remove Color
            Else
                MtxObj.Contents = WrkDat.Prefix & WrkDat.Text
            End If
            ' Contents holding an AcObjProp field expression are turned into a Field object. The
            ' field is evaluated, the plain contents are swapped for a placeholder, and SetField
            ' attaches the field to the MText.
            If MtxObj.Contents.Contains("AcObjProp") Then
                Dim MtxFld As New Field(MtxObj.Contents)
                MtxFld.Evaluate()
                MtxObj.Contents = "???"
                MtxObj.SetField(MtxFld)
                'Happens in runtime
            End If
            ' LayerCheckOidX resolves the layer name to an id inside the same transaction.
            MtxObj.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
            MtxObj.Color = Value2Color(WrkDat.Color)
            If IsValid(WrkDat.Style) Then
                Dim TxsTbl As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
                If TxsTbl.Has(WrkDat.Style) Then
                    Dim TxsRec As TextStyleTableRecord = TrnAct.GetObject(TxsTbl(WrkDat.Style), OpenMode.ForRead)
                    Dim MtxCon As String = MtxObj.Contents
                    ' Inline font switches, which open with {\f and close at ';', are stripped so
                    ' the chosen style's font applies.
                    MtxCon = Remove(MtxCon, "{\f", ";", False) 'remove font : x font
                    MtxObj.Contents = MtxCon
                    MtxObj.TextStyleId = TxsRec.ObjectId
                    ' Worked example: Height 0 with a style TextSize of 2.5 gives 1.0 above and
                    ' then 2.5 here. Height -1 also gives 1.0 but keeps it, because this test
                    ' needs exactly 0. A style TextSize of 0 leaves 1.0.
                    If TxsRec.TextSize > 0 AndAlso WrkDat.Height = 0 Then MtxObj.TextHeight = TxsRec.TextSize
                End If
            End If
            ' The entity is appended and registered with the transaction before its ObjectId is
            ' read, and all of this happens inside the Using block.
            BlkRec.AppendEntity(MtxObj)
            TrnAct.AddNewlyCreatedDBObject(MtxObj, True)
            NewOid = MtxObj.ObjectId
        End Using
        Return NewOid
    End Function

    ''' <summary>
    ''' Copies a DBText's text, colour, layer, height, style and rotation into an existing MText and
    ''' maps the text justification to an MText attachment. Rotation becomes a direction vector; for
    ''' example, a rotation of π/2 gives (0, 1, 0).
    ''' </summary>
    Public Sub MtextFromTextX(ByVal TxtObj As DBText, ByRef MtxObj As MText)
        MtxObj.Color = TxtObj.Color
        MtxObj.Contents = TxtObj.TextString
        MtxObj.Layer = TxtObj.Layer
        MtxObj.Location = TxtObj.Position
        Dim TxtAng As Double = TxtObj.Rotation
        MtxObj.Direction = New Vector3d(Math.Cos(TxtAng), Math.Sin(TxtAng), 0)
        MtxObj.TextHeight = TxtObj.Height
        MtxObj.TextStyleId = TxtObj.TextStyleId
        ' A Width of 0 means the MText does not wrap its lines.
        MtxObj.Width = 0
        Dim Ofstmm As Double = 0
        ' Top and middle justifications anchor at AlignmentPoint. For bottom or baseline text,
        ' only Center and Right move to AlignmentPoint; Left keeps the Position copied above,
        ' because a left-justified DBText is placed by its Position.
        Select Case TxtObj.VerticalMode
            Case TextVerticalMode.TextTop
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft : MtxObj.Attachment = AttachmentPoint.TopLeft : MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextCenter : MtxObj.Attachment = AttachmentPoint.TopCenter : MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextRight : MtxObj.Attachment = AttachmentPoint.TopRight : MtxObj.Location = TxtObj.AlignmentPoint
                End Select
                MtxObj.Location = TxtObj.AlignmentPoint
            Case TextVerticalMode.TextVerticalMid
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft : MtxObj.Attachment = AttachmentPoint.MiddleLeft : MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextCenter : MtxObj.Attachment = AttachmentPoint.MiddleCenter : MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextRight : MtxObj.Attachment = AttachmentPoint.MiddleRight : MtxObj.Location = TxtObj.AlignmentPoint
                End Select
                ' Middle-justified text gets an offset of one eighth of ActualHeight. That height
                ' is read after Contents and TextHeight are set, so ActualHeight 4 gives an Ofstmm
                ' of -0.5.
                Ofstmm = -MtxObj.ActualHeight * 0.125
            Case Else
                Select Case TxtObj.HorizontalMode 'TextBottom or TextBase
                    Case TextHorizontalMode.TextLeft : MtxObj.Attachment = AttachmentPoint.BottomLeft
                    Case TextHorizontalMode.TextCenter : MtxObj.Attachment = AttachmentPoint.BottomCenter : MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextRight : MtxObj.Attachment = AttachmentPoint.BottomRight : MtxObj.Location = TxtObj.AlignmentPoint
                End Select
        End Select
        ' Only middle justification sets a nonzero offset. The point is then moved by Ofstmm
        ' through PntPolarX, along the direction's azimuth plus 270.
        If Ofstmm <> 0 Then
            Dim TxtPos As PointXYZ = P3D2XYZ(MtxObj.Location)
            Dim ObjAzm As Double = Math2Azimuth(MtxObj.Direction.AngleOnPlane(New Geometry.Plane))
            TxtPos = PntPolarX(TxtPos, ObjAzm + 270, Ofstmm)
            MtxObj.Location = XYZ2P3D(TxtPos)
        End If
    End Sub
    ''' <summary>
    ''' Builds the four corners of the MText's ActualWidth by ActualHeight box. The attachment
    ''' decides how far Location is first moved along azimuth + 90 (a full, half or no ActualHeight)
    ''' and along azimuth + 180 (a full, half or no ActualWidth), so every listed attachment reaches
    ''' the same starting corner. BottomLeft and any unlisted value start at Location.
    ''' </summary>
    Public Function MtextRectangleX(ByVal MtxObj As MText) As List(Of PointXYZ)
        Dim CrnPnt As New List(Of PointXYZ)
        Dim VtxAzm As Double = Math2Azimuth(MtxObj.Direction.AngleOnPlane(New Geometry.Plane))
        Dim VtxPnt As PointXYZ = P3D2XYZ(MtxObj.Location)
        Select Case MtxObj.Attachment
            Case AttachmentPoint.TopLeft : VtxPnt = PntPolarX(VtxPnt, VtxAzm + 90, MtxObj.ActualHeight)
            Case AttachmentPoint.TopCenter : VtxPnt = PntPolarX(VtxPnt, VtxAzm + 90, MtxObj.ActualHeight)
                VtxPnt = PntPolarX(VtxPnt, VtxAzm + 180, MtxObj.ActualWidth * 0.5)
            Case AttachmentPoint.TopRight : VtxPnt = PntPolarX(VtxPnt, VtxAzm + 90, MtxObj.ActualHeight)
                VtxPnt = PntPolarX(VtxPnt, VtxAzm + 180, MtxObj.ActualWidth)
            Case AttachmentPoint.MiddleLeft : VtxPnt = PntPolarX(VtxPnt, VtxAzm + 90, MtxObj.ActualHeight * 0.5)
            Case AttachmentPoint.MiddleCenter : VtxPnt = PntPolarX(VtxPnt, VtxAzm + 90, MtxObj.ActualHeight * 0.5)
                VtxPnt = PntPolarX(VtxPnt, VtxAzm + 180, MtxObj.ActualWidth * 0.5)
            Case AttachmentPoint.MiddleRight : VtxPnt = PntPolarX(VtxPnt, VtxAzm + 90, MtxObj.ActualHeight * 0.5)
                VtxPnt = PntPolarX(VtxPnt, VtxAzm + 180, MtxObj.ActualWidth)
            Case AttachmentPoint.BottomCenter : VtxPnt = PntPolarX(VtxPnt, VtxAzm + 180, MtxObj.ActualWidth * 0.5)
            Case AttachmentPoint.BottomRight : VtxPnt = PntPolarX(VtxPnt, VtxAzm + 180, MtxObj.ActualWidth)
            Case Else
        End Select
        ' From the start corner the walk goes ActualHeight along azimuth + 270, then ActualWidth
        ' along the azimuth, then ActualHeight along azimuth + 90. The list holds four corners and
        ' does not repeat the first. Example: TopCenter with width 10 and height 2 starts 2 along
        ' +90 and 5 along +180 from Location; the remaining corners then follow steps of 2, 10 and
        ' 2.
        CrnPnt.Add(VtxPnt)
        VtxPnt = PntPolarX(VtxPnt, VtxAzm + 270, MtxObj.ActualHeight)
        CrnPnt.Add(VtxPnt)
        VtxPnt = PntPolarX(VtxPnt, VtxAzm, MtxObj.ActualWidth)
        CrnPnt.Add(VtxPnt)
        VtxPnt = PntPolarX(VtxPnt, VtxAzm + 90, MtxObj.ActualHeight)
        CrnPnt.Add(VtxPnt)
        Return CrnPnt
    End Function

    ''' <summary>
    ''' Rewrites an existing MText found by handle. With ConOnl True only the contents change;
    ''' otherwise position, attachment, height, layer, colour, rotation and style are reapplied with
    ''' the same defaults as MtextAddX. Unlike MtextAddX, the text is not converted from vbCrLf, no
    ''' field is created and font codes are kept when a style is set.
    ''' </summary>
    Public Sub MtextUpdateX(ByVal ObjHnd As Long, ByVal WrkDat As DsMtextX, Optional ByVal ConOnl As Boolean = False)
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim OidObj As ObjectId = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim MtxObj As MText = TrnAct.GetObject(OidObj, OpenMode.ForWrite)
            If WrkDat.Text.StartsWith("{\rtf") Then
                MtxObj.SetContentsRtf(WrkDat.Text)
                MtxObj.Contents = Remove(MtxObj.Contents, "\H", ";", False)
                MtxObj.Contents = Remove(MtxObj.Contents, "\C", ";", False)
                'remove Color
            Else
                MtxObj.Contents = WrkDat.Prefix & WrkDat.Text
            End If
            If Not ConOnl Then
                MtxObj.Location = New Geometry.Point3d(WrkDat.InsPnt.X, WrkDat.InsPnt.Y, WrkDat.InsPnt.Z)
                MtxObj.Attachment = CInt(IIf(WrkDat.Attach > 0, WrkDat.Attach, AttachmentPoint.TopLeft))
                MtxObj.TextHeight = IIf(WrkDat.Height > 0, WrkDat.Height, 1.0)
                ' LayerCheckAddX takes the layer name, and its result is assigned to the Layer
                ' name property rather than to LayerId.
                MtxObj.Layer = LayerCheckAddX(WrkDat.Layer)
                MtxObj.Color = Value2Color(WrkDat.Color)
                ' Rotation is set even when it is 0, so a zero here resets any existing rotation.
                MtxObj.Rotation = Deg2Rad(WrkDat.Rotation)
                If IsValid(WrkDat.Style) Then
                    Dim TxsTbl As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
                    If TxsTbl.Has(WrkDat.Style) Then
                        Dim TxsRec As TextStyleTableRecord = TrnAct.GetObject(TxsTbl(WrkDat.Style), OpenMode.ForRead)
                        MtxObj.TextStyleId = TxsRec.ObjectId
                        If TxsRec.TextSize > 0 AndAlso WrkDat.Height = 0 Then MtxObj.TextHeight = TxsRec.TextSize
                    End If
                End If
            End If
            TrnAct.Commit()
        End Using
    End Sub
#End Region
#Region "Point"
    Public Function PointAddX(ByVal DrwSpc As String, ByVal WrkDat As DsPointX) As Long
        Dim NewOid As Long = -1
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim BlkRec As BlockTableRecord = GetBlockRecordX(DatBas, TrnAct, DrwSpc, OpenMode.ForWrite)
            NewOid = PointAddX(DatBas, TrnAct, BlkRec, WrkDat).Handle.Value
            TrnAct.Commit()
        End Using
        Return NewOid
    End Function

    ''' <summary>
    ''' Creates a DBPoint at WrkDat.NodPnt, applies database defaults and then the record's colour
    ''' and layer. The new id is returned without committing.
    ''' </summary>
    Public Function PointAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction,
                              ByRef BlkRec As BlockTableRecord, ByVal WrkDat As DsPointX) As ObjectId
        Dim NewOid As ObjectId = ObjectId.Null
        Dim NodExt As New Vector3d(0, 0, 1)
        Dim NodPnt As New Geometry.Point3d(WrkDat.NodPnt.X, WrkDat.NodPnt.Y, WrkDat.NodPnt.Z)
        Using DbpObj As New DBPoint(NodPnt)
            DbpObj.SetDatabaseDefaults(DatBas)
            DbpObj.Color = Value2Color(WrkDat.Color)
            DbpObj.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
            BlkRec.AppendEntity(DbpObj)
            TrnAct.AddNewlyCreatedDBObject(DbpObj, True)
            NewOid = DbpObj.ObjectId
        End Using
        Return NewOid
    End Function
#End Region
#Region "Polyline"
    Public Function PolyAddX(ByVal DrwSpc As String, ByVal WrkDat As DsPolylineX) As Long
        Dim NewIdx As Long = -1
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim BlkRec As BlockTableRecord = GetBlockRecordX(DatBas, TrnAct, DrwSpc, OpenMode.ForWrite)
            NewIdx = PolyAddX(DatBas, TrnAct, BlkRec, WrkDat).Handle.Value
            TrnAct.Commit()
        End Using
        Return NewIdx
    End Function

    ''' <summary>
    ''' Chooses the polyline kind from WrkDat.Type: 0 builds a lightweight Polyline, 1 a fit-curve
    ''' Polyline2d, 2 a simple Polyline2d and 3 a simple Polyline3d. Types 1 to 3 use only vertex
    ''' positions and Closed; bulges, widths, thickness and linetype generation apply to type 0
    ''' alone.
    ''' </summary>
    Public Function PolyAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction,
                             ByRef BlkRec As BlockTableRecord, ByVal WrkDat As DsPolylineX) As ObjectId
        Dim NewOid As ObjectId = ObjectId.Null
        Dim PlnObj As Entity = Nothing
        ' A type 0 request whose vertices PntIsFlatX rejects is promoted to type 3, because a
        ' lightweight Polyline holds only one elevation.
        If WrkDat.Type = 0 AndAlso Not PntIsFlatX(WrkDat.VtxPts) Then WrkDat.Type = 3
        If WrkDat.Type = 0 Then
            ' VtxPts sets the vertex count, so HorBul, WidBeg and WidEnd need at least that many
            ' entries, one per vertex.
            Dim VtxCnt = WrkDat.VtxPts.GetUpperBound(0) + 1
            Dim Plin2 As New Polyline(VtxCnt)
            Plin2.SetDatabaseDefaults(DatBas)
            For Vtx As Integer = 0 To VtxCnt - 1
                Plin2.AddVertexAt(Vtx, New Geometry.Point2d(WrkDat.VtxPts(Vtx).X, WrkDat.VtxPts(Vtx).Y), WrkDat.HorBul(Vtx), WrkDat.WidBeg(Vtx), WrkDat.WidEnd(Vtx))
            Next
            ' ConstantWidth is set only for a positive Width, and it overrides the per-vertex
            ' widths. A Width of 0 keeps those widths.
            If WrkDat.Width > 0 Then Plin2.ConstantWidth = WrkDat.Width
            Plin2.Closed = WrkDat.Closed
            Plin2.Thickness = WrkDat.Thickness
            ' Elevation comes from the first vertex's Z, so vertices at Z 5 give a polyline at
            ' elevation 5.
            Plin2.Elevation = WrkDat.VtxPts(0).Z
            Plin2.Plinegen = WrkDat.LtypeGen
            PlnObj = Plin2
        ElseIf WrkDat.Type = 1 Then
            Dim VtxCol As New Geometry.Point3dCollection
            Dim EleVtx As Double = WrkDat.VtxPts(0).Z
            For Each VtxPnt As PointXYZ In WrkDat.VtxPts : VtxCol.Add(New Geometry.Point3d(VtxPnt.X, VtxPnt.Y, VtxPnt.Z)) : Next
            ' The points are passed with the first vertex's Z as elevation and with zero start and
            ' end widths.
            Dim Plin2d As New Polyline2d(Poly2dType.FitCurvePoly, VtxCol, EleVtx, WrkDat.Closed, 0.0, 0.0, Nothing)
            Plin2d.SetDatabaseDefaults(DatBas)
            PlnObj = Plin2d
        ElseIf WrkDat.Type = 2 Then
            Dim VtxCol As New Geometry.Point3dCollection
            Dim EleVtx As Double = WrkDat.VtxPts(0).Z
            For Each VtxPnt As PointXYZ In WrkDat.VtxPts : VtxCol.Add(New Geometry.Point3d(VtxPnt.X, VtxPnt.Y, VtxPnt.Z)) : Next
            Dim Plin2d As New Polyline2d(Poly2dType.SimplePoly, VtxCol, EleVtx, WrkDat.Closed, 0.0, 0.0, Nothing)
            Plin2d.SetDatabaseDefaults(DatBas)
            PlnObj = Plin2d
        ElseIf WrkDat.Type = 3 Then
            Dim VtxCol As New Geometry.Point3dCollection
            For Each VtxPnt As PointXYZ In WrkDat.VtxPts : VtxCol.Add(New Geometry.Point3d(VtxPnt.X, VtxPnt.Y, VtxPnt.Z)) : Next
            Dim Plin3d As New Polyline3d(Poly3dType.SimplePoly, VtxCol, WrkDat.Closed)
            Plin3d.SetDatabaseDefaults(DatBas)
            Plin3d.Closed = WrkDat.Closed
            PlnObj = Plin3d
        End If
        ' Layer, colour and linetype are applied the same way to every kind. LtypeCheckOidX
        ' resolves the linetype name to an id within the transaction.
        PlnObj.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
        PlnObj.Color = Value2Color(WrkDat.Color)
        PlnObj.LinetypeId = LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)
        BlkRec.AppendEntity(PlnObj)
        TrnAct.AddNewlyCreatedDBObject(PlnObj, True)
        ' The ObjectId is taken before Dispose, after the entity has been appended and registered
        ' with the transaction.
        NewOid = PlnObj.ObjectId
        PlnObj.Dispose()
        Return NewOid
    End Function
    ''' <summary>
    ''' Reads in a transaction that is never committed and returns the inner overload's result.
    ''' </summary>
    Public Function PolyGetX(ByVal ObjHnd As Long, ByRef WrkDat As DsPolylineX) As Boolean
        Dim Reply As Boolean = False
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Reply = PolyGetX(DatBas, TrnAct, ObjHnd, WrkDat)
        End Using
        Return Reply
    End Function
    ''' <summary>
    ''' Fills WrkDat from a Polyline, Polyline2d or Polyline3d. For any other entity it returns
    ''' False and sets only Handle. The two True flags also open erased entities and entities on
    ''' locked layers.
    ''' </summary>
    Public Function PolyGetX(ByRef DatBas As Database, ByRef TrnAct As Transaction,
                             ByVal ObjHnd As Long, ByRef WrkDat As DsPolylineX) As Boolean
        Dim Reply As Boolean = False
        Dim PlnObj As ObjectId = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
        Dim Entry As Entity = TrnAct.GetObject(PlnObj, OpenMode.ForRead, True, True)
        If TypeOf Entry Is Polyline Then
            Dim PlinObj As Polyline = Entry
            ' The four arrays are resized to the vertex count and filled in vertex order, the same
            ' layout PolyAddX reads for type 0.
            ReDim WrkDat.VtxPts(PlinObj.NumberOfVertices - 1)
            ReDim WrkDat.HorBul(PlinObj.NumberOfVertices - 1)
            ReDim WrkDat.WidBeg(PlinObj.NumberOfVertices - 1)
            ReDim WrkDat.WidEnd(PlinObj.NumberOfVertices - 1)
            For Vtx As Integer = 0 To PlinObj.NumberOfVertices - 1
                WrkDat.VtxPts(Vtx) = P3D2XYZ(PlinObj.GetPoint3dAt(Vtx))
                WrkDat.HorBul(Vtx) = PlinObj.GetBulgeAt(Vtx)
                WrkDat.WidBeg(Vtx) = PlinObj.GetStartWidthAt(Vtx)
                WrkDat.WidEnd(Vtx) = PlinObj.GetEndWidthAt(Vtx)
            Next
            WrkDat.Closed = PlinObj.Closed
            WrkDat.Layer = PlinObj.Layer
            WrkDat.Color = CInt(Color2Value(PlinObj.Color))
            WrkDat.Linetype = PlinObj.Linetype
            WrkDat.LtypeGen = PlinObj.Plinegen
            WrkDat.Thickness = PlinObj.Thickness
            WrkDat.Type = 0
            ' If reading ConstantWidth raises a Teigha exception, the exception is swallowed and
            ' Width keeps whatever value WrkDat already held.
            Try
                If PlinObj.ConstantWidth < Integer.MaxValue Then
                    WrkDat.Width = PlinObj.ConstantWidth
                End If
            Catch Excep As Teigha.Runtime.Exception

            End Try
            Reply = True
        ElseIf TypeOf Entry Is Polyline2d Then
            Dim PlinObj As Polyline2d = Entry
            Dim VtxLst As New List(Of PointXYZ)
            ' Vertices are read by enumerating the polyline's vertex ids and skipping erased ones;
            ' only positions are kept.
            For Each VtxId As ObjectId In PlinObj
                If Not VtxId.IsErased Then
                    Using VtxObj As Vertex2d = TrnAct.GetObject(VtxId, OpenMode.ForRead, False, True)
                        VtxLst.Add(P3D2XYZ(VtxObj.Position))
                    End Using
                End If
            Next
            WrkDat.VtxPts = VtxLst.ToArray
            ' The bulge and width arrays are sized to match but stay zero. Type is reported as 2
            ' whatever the Polyline2d's curve type, and no vertices yields empty arrays.
            ReDim WrkDat.HorBul(VtxLst.Count - 1)
            ReDim WrkDat.WidBeg(VtxLst.Count - 1)
            ReDim WrkDat.WidEnd(VtxLst.Count - 1)
            WrkDat.Closed = PlinObj.Closed
            WrkDat.Layer = PlinObj.Layer
            WrkDat.Color = CInt(Color2Value(PlinObj.Color))
            WrkDat.Linetype = PlinObj.Linetype
            WrkDat.LtypeGen = False
            WrkDat.Thickness = 0.0
            WrkDat.Width = 0.0
            WrkDat.Type = 2
            Reply = True
        ElseIf TypeOf Entry Is Polyline3d Then
            Dim PlinObj As Polyline3d = Entry
            Dim VtxLst As New List(Of PointXYZ)
            For Each VtxId As ObjectId In PlinObj
                If Not VtxId.IsErased Then
                    Using VtxObj As PolylineVertex3d = TrnAct.GetObject(VtxId, OpenMode.ForRead, False, True)
                        VtxLst.Add(P3D2XYZ(VtxObj.Position))
                    End Using
                End If
            Next
            ' Same steps as the Polyline2d branch, but the result is reported as Type 3.
            WrkDat.VtxPts = VtxLst.ToArray
            ReDim WrkDat.HorBul(VtxLst.Count - 1)
            ReDim WrkDat.WidBeg(VtxLst.Count - 1)
            ReDim WrkDat.WidEnd(VtxLst.Count - 1)
            WrkDat.Closed = PlinObj.Closed
            WrkDat.Layer = PlinObj.Layer
            WrkDat.Color = CInt(Color2Value(PlinObj.Color))
            WrkDat.Linetype = PlinObj.Linetype
            WrkDat.LtypeGen = False
            WrkDat.Thickness = 0.0
            WrkDat.Width = 0.0
            WrkDat.Type = 3
            Reply = True
        End If
        ' Handle is set on every path, including when the entity is not a polyline.
        WrkDat.Handle = ObjHnd
        Return Reply
    End Function

#End Region
End Module
