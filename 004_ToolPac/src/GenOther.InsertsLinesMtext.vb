' Reads, edits and creates block references, lines and MText in the active drawing's database, and
' converts single-line text to MText. Each public operation keyed by a Long handle resolves the
' handle to an ObjectId, opens its own transaction and commits it when it writes. Most of them
' delegate to an overload that takes a caller's Database and Transaction, so several edits can
' share one transaction. Entity values are carried in and out through the DsInsertX, DsLineX and
' DsMtextX records. Attribute values travel in a dictionary keyed by upper-cased tag.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Core = Autodesk.AutoCAD.ApplicationServices.Core

Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Module GenOther

#Region "Insert"

    ''' <summary>
    ''' Fills WrkDat from a block reference and returns True only when the reference's record has
    ''' the exact runtime type name "BlockTableRecord". Otherwise it returns False and leaves WrkDat
    ''' and AttCol untouched. The reference is opened even on a locked layer, because the fourth
    ''' GetObject argument forces the open. AttCol is replaced only when the block has attributes,
    ''' so callers must not assume it was reset.
    ''' </summary>
    Public Function InsertGetX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal InsOid As ObjectId, ByRef WrkDat As DsInsertX, Optional ByRef AttCol As Dictionary(Of String, String) = Nothing) As Boolean
        Dim RetGet As Boolean = False

        Dim ObjIns As BlockReference = TrnAct.GetObject(InsOid, OpenMode.ForRead, False, True)
        Dim BtrRec As BlockTableRecord = TrnAct.GetObject(ObjIns.BlockTableRecord, OpenMode.ForRead, False)

        If BtrRec.GetType.Name = "BlockTableRecord" Then
            Dim AnoRec As BlockTableRecord
            ' For a dynamic block, BtrRec is the anonymous record for the current state, so the
            ' definition's name goes to BlkNam and the anonymous name goes to AnoNam.
            If ObjIns.IsDynamicBlock Then
                AnoRec = TrnAct.GetObject(ObjIns.DynamicBlockTableRecord, OpenMode.ForRead, False)
                WrkDat.BlkNam = AnoRec.Name
                WrkDat.AnoNam = BtrRec.Name
            Else
                WrkDat.BlkNam = BtrRec.Name
                WrkDat.AnoNam = ""
            End If

            WrkDat.Color = Color2Value(ObjIns.Color)
            WrkDat.InsPnt.X = ObjIns.Position.X
            WrkDat.InsPnt.Y = ObjIns.Position.Y
            WrkDat.InsPnt.Z = ObjIns.Position.Z
            WrkDat.Layer = ObjIns.Layer
            WrkDat.Scale.X = ObjIns.ScaleFactors.X
            WrkDat.Scale.Y = ObjIns.ScaleFactors.Y
            WrkDat.Scale.Z = ObjIns.ScaleFactors.Z
            WrkDat.Rotate = ObjIns.Rotation
            WrkDat.HasAtt = IIf(ObjIns.AttributeCollection.Count > 0, True, False)
            WrkDat.Handle = InsOid.Handle.Value

            If ObjIns.AttributeCollection.Count > 0 Then
                AttCol = New Dictionary(Of String, String)
                ' Tags are upper-cased, so tags that differ only in case, or repeated tags, share
                ' one key. Their text is concatenated in collection order; for example "A" then
                ' "B" gives "AB".
                For Each ObjId As ObjectId In ObjIns.AttributeCollection
                    Dim AttRef As AttributeReference = TrnAct.GetObject(ObjId, OpenMode.ForRead)
                    If AttCol.ContainsKey(AttRef.Tag.ToUpper) Then
                        AttCol(AttRef.Tag.ToUpper) += AttRef.TextString
                    Else
                        AttCol.Add(AttRef.Tag.ToUpper, AttRef.TextString)
                    End If
                Next
            End If
            RetGet = True
        End If

        Return RetGet
    End Function
    ''' <summary>
    ''' Returns the name of the reference's own block record, which is the anonymous name for a
    ''' dynamic block, or "" when the record type name does not match. The transaction is never
    ''' committed because nothing is written. GetObjectId is called with createIfNotFound False.
    ''' </summary>
    Public Function InsertNameX(ByVal ObjHnd As Long) As String
        Dim RtnStr As String = ""
        Dim DwgDat As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnDcd As Transaction = DwgDat.TransactionManager.StartTransaction
            Dim DcdOid As ObjectId = DwgDat.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim ObjIns As BlockReference = DcdOid.GetObject(OpenMode.ForRead)
            Dim AnoRec As BlockTableRecord = TrnDcd.GetObject(ObjIns.BlockTableRecord, OpenMode.ForRead)

            If AnoRec.GetType.Name = "BlockTableRecord" Then
                RtnStr = AnoRec.Name
            End If
        End Using

        Return RtnStr
    End Function
    ''' <summary>
    ''' Converts the dynamic block reference at the handle into a static one, then commits so the
    ''' change persists.
    ''' </summary>
    Public Sub InsertMakeStaticX(ByVal ObjHnd As Long)
        Dim DwgDat As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnDcd As Transaction = DwgDat.TransactionManager.StartTransaction
            Dim DcdOid As ObjectId = DwgDat.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim ObjIns As BlockReference = DcdOid.GetObject(OpenMode.ForWrite)

            ObjIns.ConvertToStaticBlock()

            TrnDcd.Commit()
        End Using

    End Sub
    ''' <summary>
    ''' Opens and commits a transaction around the transaction-based overload. The commit runs even
    ''' when that overload returns False, which it does only before making any change.
    ''' </summary>
    Public Function InsertUpdateX(ByVal ObjHnd As Long, WrkDat As DsInsertX, Optional AttCol As Dictionary(Of String, String) = Nothing, Optional AttOnl As Boolean = False) As Boolean
        Dim RetUpd As Boolean = False
        Dim DwgDat As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

        Using TrnDcd As Transaction = DwgDat.TransactionManager.StartTransaction
            Dim PrcOid As ObjectId = DwgDat.GetObjectId(False, New Handle(ObjHnd), 0)
            RetUpd = InsertUpdateX(DwgDat, TrnDcd, PrcOid, WrkDat, AttCol, AttOnl)
            TrnDcd.Commit()
        End Using

        Return RetUpd
    End Function
    ''' <summary>
    ''' Returns False without touching anything when the reference's layer is locked or is missing
    ''' from the layer table. Otherwise it applies WrkDat and any attribute values, then returns
    ''' True, even if no tag matched.
    ''' </summary>
    Public Function InsertUpdateX(ByRef DatBas As Database, ByRef TrnAct As Transaction, PrcOid As ObjectId, WrkDat As DsInsertX, Optional AttCol As Dictionary(Of String, String) = Nothing, Optional AttOnl As Boolean = False) As Boolean
        Dim RetUpd As Boolean = False
        Dim ObjIns As BlockReference = TrnAct.GetObject(PrcOid, OpenMode.ForRead)

        Dim LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
        If LayTbl.Has(ObjIns.Layer) Then
            Dim LayDef As LayerTableRecord = TrnAct.GetObject(LayTbl(ObjIns.Layer), OpenMode.ForRead)
            If LayDef.IsLocked Then Return RetUpd
        Else
            Return RetUpd
        End If

        ' The upgrade to write comes only after the lock check, so a locked layer never causes a
        ' write open.
        ObjIns.UpgradeOpen()

        ' AttOnl skips position, scale, layer, colour and rotation, so only attribute text
        ' changes.
        If Not AttOnl Then
            Dim PntIns As PointXYZ = P3D2XYZ(ObjIns.Position)
            ' The move runs first, so the later scaling and rotation pivot on the new position.
            ' Differences within 1e-8 are ignored.
            If Not PntEqualX(PntIns, WrkDat.InsPnt, True, 0.00000001) Then
                Dim FmePnt As Point3d = XYZ2P3D(PntIns)
                Dim ToPnt As Point3d = XYZ2P3D(WrkDat.InsPnt)
                Dim VctPnt As Vector3d = FmePnt.GetVectorTo(ToPnt)
                Dim MtxMov As Matrix3d = Matrix3d.Displacement(VctPnt)
                ObjIns.TransformBy(MtxMov)
            End If

            ' Only X and Y are compared, so a change that touches only Z is not applied.
            If Not WrkDat.Scale.X = ObjIns.ScaleFactors.X Or Not WrkDat.Scale.Y = ObjIns.ScaleFactors.Y Then
                ' A uniform target scale is applied as a relative transform about the insertion
                ' point. For example, a current X of 2 and a requested X of 3 give a factor of
                ' 1.5. A non-uniform target instead sets all three factors directly.
                If WrkDat.Scale.X = WrkDat.Scale.Y Then
                    Dim NumSca As Double = WrkDat.Scale.X / ObjIns.ScaleFactors.X
                    ObjIns.TransformBy(Matrix3d.Scaling(NumSca, ObjIns.Position))
                Else
                    ObjIns.ScaleFactors = New Scale3d(WrkDat.Scale.X, WrkDat.Scale.Y, WrkDat.Scale.Z)
                End If
            End If
            ' The layer name comes from LayerCheckAddX rather than directly from WrkDat.
            ObjIns.Layer = LayerCheckAddX(WrkDat.Layer)
            ObjIns.Color = Value2Color(WrkDat.Color)
            ' Rotation is applied as the difference about the world Z axis through the insertion
            ' point. For example, a current angle of 0.5 and a requested angle of 1.5 rotate by
            ' 1.0 radian. Differences within 0.0001 are skipped.
            If Not FuzzEqual(ObjIns.Rotation, WrkDat.Rotate, 0.0001) Then
                Dim NumRot As Double = WrkDat.Rotate - ObjIns.Rotation
                ObjIns.TransformBy(Matrix3d.Rotation(NumRot, New Vector3d(0.0, 0.0, 1.0), ObjIns.Position))
            End If
        End If

        If AttCol IsNot Nothing Then
            Dim AttCln As AttributeCollection = ObjIns.AttributeCollection
            For Each ObjId As ObjectId In AttCln
                Dim ObjAtt As AttributeReference = ObjId.GetObject(OpenMode.ForWrite)

                ' Only attributes whose upper-cased tag is in AttCol are touched.
                If AttCol.ContainsKey(ObjAtt.Tag.ToUpper) Then
                    ' An attribute that holds a field keeps its field: the field stored under
                    ' ACAD_FIELD/TEXT in its extension dictionary is re-evaluated, and the
                    ' dictionary value is not written.
                    If Not ObjAtt.HasFields Then
                        ObjAtt.TextString = AttCol(ObjAtt.Tag.ToUpper)
                    Else
                        Dim DctExt As DBDictionary = TrnAct.GetObject(ObjAtt.ExtensionDictionary, OpenMode.ForRead)
                        Dim DctFld As DBDictionary = TrnAct.GetObject(DctExt.GetAt("ACAD_FIELD"), OpenMode.ForRead)
                        Dim FldUpd As Field = TrnAct.GetObject(DctFld.GetAt("TEXT"), OpenMode.ForWrite)
                        FldUpd.Evaluate()
                    End If
                End If
            Next
        End If

        RetUpd = True

        Return RetUpd
    End Function

#End Region

#Region "Line"

    ''' <summary>
    ''' Returns the handle value of the new line. DrwSpc names the block record that GetBlockRecordX
    ''' opens for write.
    ''' </summary>
    Public Function LineAddX(ByVal DrwSpc As String, WrkDat As DsLineX) As Long
        Dim RetAdd As Long = -1

        Dim DwgDat As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnDcd As Transaction = DwgDat.TransactionManager.StartTransaction
            Dim BlkRec As BlockTableRecord = GetBlockRecordX(DwgDat, TrnDcd, DrwSpc, OpenMode.ForWrite)
            RetAdd = LineAddX(DwgDat, TrnDcd, BlkRec, WrkDat).Handle.Value
            TrnDcd.Commit()
        End Using

        Return RetAdd
    End Function
    ''' <summary>
    ''' Creates a line in BlkRec inside the caller's transaction and returns its ObjectId.
    ''' SetDatabaseDefaults runs first so the layer, colour and linetype set afterwards override the
    ''' database defaults.
    ''' </summary>
    Public Function LineAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, WrkDat As DsLineX) As ObjectId
        Dim RetAdd As ObjectId = ObjectId.Null

        Dim BegP3d As Point3d = New Point3d(WrkDat.BegPnt.X, WrkDat.BegPnt.Y, WrkDat.BegPnt.Z)
        Dim EndP3d As Point3d = New Point3d(WrkDat.EndPnt.X, WrkDat.EndPnt.Y, WrkDat.EndPnt.Z)
        ' The Using block disposes the wrapper after the line has joined the transaction, so the
        ' ObjectId is read inside the block.
        Using NewLin As Line = New Line(BegP3d, EndP3d)
            NewLin.SetDatabaseDefaults(DatBas)
            NewLin.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
            NewLin.Color = Value2Color(WrkDat.Color)
            NewLin.LinetypeId = LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)
            BlkRec.AppendEntity(NewLin)
            TrnAct.AddNewlyCreatedDBObject(NewLin, True)
            RetAdd = NewLin.ObjectId
        End Using

        Return RetAdd
    End Function
    ''' <summary>
    ''' Fills WrkDat from the entity at the handle and always returns True. The handle is echoed
    ''' back unchanged. Nothing is written, so the transaction is left uncommitted.
    ''' </summary>
    Public Function LineGetX(ByVal ObjHnd As Long, ByRef WrkDat As DsLineX) As Boolean
        Dim DwgDat As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnDcd As Transaction = DwgDat.TransactionManager.StartTransaction
            Dim ObjOid As ObjectId = DwgDat.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim ObjRec As Line = TrnDcd.GetObject(ObjOid, OpenMode.ForRead)
            WrkDat.BegPnt = XYZ2PNT(ObjRec.StartPoint.X, ObjRec.StartPoint.Y, ObjRec.StartPoint.Z)
            WrkDat.EndPnt = XYZ2PNT(ObjRec.EndPoint.X, ObjRec.EndPoint.Y, ObjRec.EndPoint.Z)
            WrkDat.Layer = ObjRec.Layer
            WrkDat.Color = Color2Value(ObjRec.Color)
            WrkDat.Linetype = ObjRec.Linetype
            WrkDat.Thickness = ObjRec.Thickness
            WrkDat.Handle = ObjHnd
        End Using

        Return True
    End Function

#End Region

#Region "MText"

    ''' <summary>
    ''' Returns the handle value of the new MText. It mirrors LineAddX for MText.
    ''' </summary>
    Public Function MtextAddX(ByVal DrwSpc As String, WrkDat As DsMtextX) As Long
        Dim RetAdd As Long = -1

        Dim DwgDat As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnDcd As Transaction = DwgDat.TransactionManager.StartTransaction
            Dim BlkRec As BlockTableRecord = GetBlockRecordX(DwgDat, TrnDcd, DrwSpc, OpenMode.ForWrite)
            RetAdd = MtextAddX(DwgDat, TrnDcd, BlkRec, WrkDat).Handle.Value
            TrnDcd.Commit()
        End Using

        Return RetAdd
    End Function
    ''' <summary>
    ''' Builds an MText from WrkDat in the caller's transaction and returns its ObjectId. A missing
    ''' attachment defaults to TopLeft. A height of zero or less defaults to 1.0. A non-zero
    ''' rotation is taken as degrees and converted to radians.
    ''' </summary>
    Public Function MtextAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, WrkDat As DsMtextX) As ObjectId
        Dim RetAdd As ObjectId = ObjectId.Null

        Using NewMtx As MText = New MText
            NewMtx.SetDatabaseDefaults(DatBas)
            NewMtx.Location = New Point3d(WrkDat.InsPnt.X, WrkDat.InsPnt.Y, WrkDat.InsPnt.Z)
            NewMtx.Attachment = IIf(WrkDat.Attach > 0, WrkDat.Attach, AttachmentPoint.TopLeft)
            NewMtx.TextHeight = IIf(WrkDat.Height > 0.0, WrkDat.Height, 1.0)
            NewMtx.Width = WrkDat.Width
            If Not WrkDat.Rotation = 0 Then NewMtx.Rotation = Deg2Rad(WrkDat.Rotation)
            WrkDat.Prefix = IIf(WrkDat.Prefix Is Nothing, "", WrkDat.Prefix)
            ' Carriage-return/line-feed pairs become the MText paragraph code \P. WrkDat is its
            ' own copy of the caller's record here, so the caller's record is not changed.
            WrkDat.Text = WrkDat.Text.Replace(vbCrLf, "\P")
            ' RTF input is loaded through SetContentsRtf and the prefix is not applied. The Remove
            ' helper is then called on the \H and \C format codes with ";" as the end marker, so
            ' the entity's own height and colour apply.
            If WrkDat.Text.StartsWith("{\rtf") Then
                NewMtx.SetContentsRtf(WrkDat.Text)
                NewMtx.Contents = NewMtx.Contents.Remove("\H", ";", False)
                NewMtx.Contents = NewMtx.Contents.Remove("\C", ";", False)
            Else
                NewMtx.Contents = WrkDat.Prefix + WrkDat.Text
            End If
            ' Contents naming an object property become a field. The field is evaluated first, and
            ' "???" sits as the placeholder text before SetField attaches the field.
            If NewMtx.Contents.Contains("AcObjProp") Then
                Dim NewFld As Field = New Field(NewMtx.Contents)
                NewFld.Evaluate()
                NewMtx.Contents = "???"
                NewMtx.SetField(NewFld)
            End If
            NewMtx.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
            NewMtx.Color = Value2Color(WrkDat.Color)
            ' A style is applied only when IsValid accepts the name and the table has it. "{\f"
            ' font codes are removed so the style's font shows.
            If IsValid(WrkDat.Style) Then
                Dim TxtTbl As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
                If TxtTbl.Has(WrkDat.Style) Then
                    Dim TxtRcd As TextStyleTableRecord = TrnAct.GetObject(TxtTbl(WrkDat.Style), OpenMode.ForRead)
                    Dim WrkTxt As String = NewMtx.Contents
                    WrkTxt = WrkTxt.Remove("{\f", ";", False)
                    NewMtx.Contents = WrkTxt
                    NewMtx.TextStyleId = TxtRcd.ObjectId
                    ' A style text size replaces the height only when WrkDat.Height is exactly 0.
                    ' For example, Height 0 with a style size of 2.5 changes 1.0 to 2.5. A
                    ' negative height keeps 1.0.
                    If TxtRcd.TextSize > 0.0 AndAlso WrkDat.Height = 0.0 Then
                        NewMtx.TextHeight = TxtRcd.TextSize
                    End If
                End If
            End If

            BlkRec.AppendEntity(NewMtx)
            TrnAct.AddNewlyCreatedDBObject(NewMtx, True)
            RetAdd = NewMtx.ObjectId
        End Using

        Return RetAdd
    End Function

    ''' <summary>
    ''' Copies a single-line text's colour, contents, layer, height and style onto an existing
    ''' MText. The text's rotation becomes the Direction vector, and Width 0 leaves the MText
    ''' unwrapped. The vertical and horizontal modes are then mapped to an attachment point.
    ''' </summary>
    Public Sub MtextFromTextX(ByVal TxtObj As DBText, ByRef MtxObj As MText)
        MtxObj.Color = TxtObj.Color
        MtxObj.Contents = TxtObj.TextString
        MtxObj.Layer = TxtObj.Layer
        MtxObj.Location = TxtObj.Position

        Dim AngRot As Double = TxtObj.Rotation
        MtxObj.Direction = New Vector3d(Math.Cos(AngRot), Math.Sin(AngRot), 0.0)

        MtxObj.TextHeight = TxtObj.Height
        MtxObj.TextStyleId = TxtObj.TextStyleId
        MtxObj.Width = 0.0

        Dim LenLow As Double = 0.0
        ' Middle, top and other vertical modes map to Middle, Top and Bottom attachments.
        ' Horizontal modes not listed leave the attachment as it was.
        Select Case TxtObj.VerticalMode
            Case TextVerticalMode.TextVerticalMid
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft
                        MtxObj.Attachment = AttachmentPoint.MiddleLeft
                        MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextCenter
                        MtxObj.Attachment = AttachmentPoint.MiddleCenter
                        MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextRight
                        MtxObj.Attachment = AttachmentPoint.MiddleRight
                        MtxObj.Location = TxtObj.AlignmentPoint
                End Select
                ' Middle attachments are also shifted by an eighth of the height. For example, an
                ' ActualHeight of 2.0 gives LenLow = -0.25, applied below at azimuth direction
                ' plus 270.
                LenLow = -MtxObj.ActualHeight * 0.125
            Case TextVerticalMode.TextTop
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft
                        MtxObj.Attachment = AttachmentPoint.TopLeft
                        MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextCenter
                        MtxObj.Attachment = AttachmentPoint.TopCenter
                        MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextRight
                        MtxObj.Attachment = AttachmentPoint.TopRight
                        MtxObj.Location = TxtObj.AlignmentPoint
                End Select
                ' Any top alignment takes the alignment point, whatever the horizontal mode.
                MtxObj.Location = TxtObj.AlignmentPoint
            Case Else
                Select Case TxtObj.HorizontalMode
                    ' A baseline or bottom left text keeps its Position, because only the other
                    ' horizontal cases switch to the alignment point.
                    Case TextHorizontalMode.TextLeft
                        MtxObj.Attachment = AttachmentPoint.BottomLeft
                    Case TextHorizontalMode.TextCenter
                        MtxObj.Attachment = AttachmentPoint.BottomCenter
                        MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextRight
                        MtxObj.Attachment = AttachmentPoint.BottomRight
                        MtxObj.Location = TxtObj.AlignmentPoint
                End Select
        End Select

        ' The offset is applied only when set. The MText direction is converted with Math2Azimuth
        ' before the polar step.
        If Not LenLow = 0 Then
            Dim InsPnt As PointXYZ = P3D2XYZ(MtxObj.Location)
            Dim AngDir As Double = Math2Azimuth(MtxObj.Direction.AngleOnPlane(New Plane))
            InsPnt = PntPolarX(InsPnt, AngDir + 270.0, LenLow)
            MtxObj.Location = XYZ2P3D(InsPnt)
        End If

        Return
    End Sub
    ''' <summary>
    ''' Returns four corner points of the MText's extents, walked from one corner by ActualHeight
    ''' and ActualWidth steps at the text direction plus 270, 0 and 90.
    ''' </summary>
    Public Function MtextRectangleX(ByVal MtxObj As MText) As List(Of PointXYZ)
        Dim RetSqr As List(Of PointXYZ) = New List(Of PointXYZ)
        Dim AngDir As Double = Math2Azimuth(MtxObj.Direction.AngleOnPlane(New Plane))

        Dim PntCrn As PointXYZ = P3D2XYZ(MtxObj.Location)
        ' Each attachment case first offsets Location by a full or half height at direction plus
        ' 90, and a full or half width at plus 180, to reach the starting corner. An attachment
        ' not listed, such as BottomLeft, starts from Location unchanged.
        Select Case MtxObj.Attachment
            Case AttachmentPoint.TopLeft
                PntCrn = PntPolarX(PntCrn, AngDir + 90.0, MtxObj.ActualHeight)
            Case AttachmentPoint.TopCenter
                PntCrn = PntPolarX(PntCrn, AngDir + 90.0, MtxObj.ActualHeight)
                PntCrn = PntPolarX(PntCrn, AngDir + 180.0, MtxObj.ActualWidth * 0.5)
            Case AttachmentPoint.TopRight
                PntCrn = PntPolarX(PntCrn, AngDir + 90.0, MtxObj.ActualHeight)
                PntCrn = PntPolarX(PntCrn, AngDir + 180.0, MtxObj.ActualWidth)
            Case AttachmentPoint.MiddleLeft
                PntCrn = PntPolarX(PntCrn, AngDir + 90.0, MtxObj.ActualHeight * 0.5)
            Case AttachmentPoint.MiddleCenter
                PntCrn = PntPolarX(PntCrn, AngDir + 90.0, MtxObj.ActualHeight * 0.5)
                PntCrn = PntPolarX(PntCrn, AngDir + 180.0, MtxObj.ActualWidth * 0.5)
            Case AttachmentPoint.MiddleRight
                PntCrn = PntPolarX(PntCrn, AngDir + 90.0, MtxObj.ActualHeight * 0.5)
                PntCrn = PntPolarX(PntCrn, AngDir + 180.0, MtxObj.ActualWidth)
            Case AttachmentPoint.BottomCenter
                PntCrn = PntPolarX(PntCrn, AngDir + 180.0, MtxObj.ActualWidth * 0.5)
            Case AttachmentPoint.BottomRight
                PntCrn = PntPolarX(PntCrn, AngDir + 180.0, MtxObj.ActualWidth)
        End Select
        ' The starting corner is always the first point, and each later point is built from the
        ' one before, so the list keeps a fixed walking order.
        RetSqr.Add(PntCrn)
        PntCrn = PntPolarX(PntCrn, AngDir + 270.0, MtxObj.ActualHeight)
        RetSqr.Add(PntCrn)
        PntCrn = PntPolarX(PntCrn, AngDir, MtxObj.ActualWidth)
        RetSqr.Add(PntCrn)
        PntCrn = PntPolarX(PntCrn, AngDir + 90.0, MtxObj.ActualHeight)
        RetSqr.Add(PntCrn)

        Return RetSqr
    End Function

#End Region

End Module
