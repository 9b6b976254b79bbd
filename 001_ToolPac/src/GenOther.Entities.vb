' Creates, reads and edits drawing entities (block inserts, lines, multiline text, points and
' three kinds of polyline) in a Teigha database through transactions. Most entity kinds come as a
' pair of overloads. One takes a space name, opens a transaction on the active document's
' database, resolves the block record with GetBlockRecordX, calls the other overload with that
' database, transaction and record, commits, and returns the new entity's handle value. The Get
' functions find an entity by handle and fill a Ds…X record passed ByRef; the Update routines
' write such a record back onto an existing entity. Layer, color and linetype values are converted
' through LayerCheckOidX or LayerCheckAddX, Value2Color and Color2Value, and LtypeCheckOidX.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Partial Public Module GenOther

#Region "Insert"

  ''' <summary>
  ''' Applies the position, scale, layer, color and rotation in WrkDat to the block reference PrcOid
  ''' and, when AttCol is given, rewrites matching attributes; with AttOnl True only the attributes
  ''' are touched. Returns False, changing nothing, when the insert's layer is missing from the
  ''' layer table or is locked, and True otherwise. The caller owns TrnAct and must commit it for
  ''' the changes to persist.
  ''' </summary>
  Public Function InsertUpdateX( _
    ByRef DatBas As Teigha.DatabaseServices.Database,
    ByRef TrnAct As Teigha.DatabaseServices.Transaction,
    ByVal PrcOid As Teigha.DatabaseServices.ObjectId,
    ByVal WrkDat As DsInsertX,
    Optional ByVal AttCol As Dictionary(Of String, String) = Nothing,
    Optional ByVal AttOnl As Boolean = False) As Boolean

    Dim sclX, rotZ As Double
    InsertUpdateX = False

    Dim Insert As BlockReference = TrnAct.GetObject(PrcOid, OpenMode.ForRead)
    Dim LayerTable As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
    ' The layer checks run while the insert is still open ForRead, so an insert on a locked layer
    ' is never opened for write.
    If Not LayerTable.Has(Insert.Layer) Then Return False
    Dim LayerRecrd As LayerTableRecord = TrnAct.GetObject(LayerTable(Insert.Layer), OpenMode.ForRead)
    If LayerRecrd.IsLocked Then Return False
    ' The object was opened ForRead above, and every step below modifies it, so it must be
    ' upgraded here.
    Insert.UpgradeOpen()

    If Not AttOnl Then

      ' The move is done as a displacement matrix from the current to the target point rather than
      ' by assigning Position; e.g. moving from (1,1,0) to (4,5,0) applies the vector (3,4,0).
      ' Points equal within the 1e-8 tolerance passed to PntEqualX are left alone.
      Dim InsPos = P3D2XYZ(Insert.Position)

      'alterar posição
      If Not PntEqualX(InsPos, WrkDat.InsPnt, True, 0.00000001) Then
        Dim resVecX = Matrix3d.Displacement(XYZ2P3D(InsPos).GetVectorTo(XYZ2P3D(WrkDat.InsPnt)))
        Insert.TransformBy(resVecX)
      End If

      'alterar escala
      If (WrkDat.Scale.X <> Insert.ScaleFactors.X) Or
         (WrkDat.Scale.Y <> Insert.ScaleFactors.Y) Then
        ' A uniform scale on a uniformly scaled insert is applied as a ratio about the insertion
        ' point. For example, a current X of 2 and a target of 3 gives a factor of 1.5. Otherwise
        ' ScaleFactors is set directly.
        If WrkDat.Scale.X = WrkDat.Scale.Y AndAlso Insert.ScaleFactors.X = Insert.ScaleFactors.Y Then
          'escala uniforme
          sclX = WrkDat.Scale.X / Insert.ScaleFactors.X
          ' Scaling is about the insert's already moved position, so the insertion point stays at
          ' WrkDat.InsPnt. Only X and Y are compared above, so a change requested in Z alone is
          ' not applied.
          Insert.TransformBy(Matrix3d.Scaling(sclX, Insert.Position))
        Else
          'escala nao uniforme
          Insert.ScaleFactors = New Scale3d(WrkDat.Scale.X, WrkDat.Scale.Y, WrkDat.Scale.Z)
        End If
      End If

      'alterar layer e cor
      Insert.Layer = LayerCheckAddX(WrkDat.Layer)
      Insert.Color = Value2Color(WrkDat.Color)

      'alterar rotação
      If Not SupGenDouble.FuzzEqual(Insert.Rotation(),
                                    WrkDat.Rotate, 0.0001) Then
        ' WrkDat.Rotate is compared directly with Rotation, so it is in the same radians. The
        ' difference is applied about the insertion point around the Z axis; e.g. current 0.5 and
        ' target 1.2 rotate by 0.7. Differences within 0.0001 are skipped.
        rotZ = WrkDat.Rotate - Insert.Rotation
        Insert.TransformBy(Matrix3d.Rotation(rotZ, New Vector3d(0, 0, 1), Insert.Position))
      End If

    End If

    'alterar atributos
    If AttCol IsNot Nothing Then
      ' Each attribute's tag is upper-cased before lookup, so AttCol keys must be upper case to
      ' match. Attributes whose tag is not a key are left unchanged.
      Dim AttObj As AttributeReference
      Dim AttCol0 As AttributeCollection = Insert.AttributeCollection
      For Each AttOid0 As ObjectId In AttCol0
        AttObj = AttOid0.GetObject(OpenMode.ForWrite)
        If AttCol.ContainsKey(AttObj.Tag().ToUpper) Then
          ' Only attributes without a field get the value from AttCol. An attribute that already
          ' holds a field is relinked instead, and its AttCol value is not written.
          If Not AttObj.HasFields Then
            AttObj.TextString = AttCol.Item(AttObj.Tag().ToUpper)
          Else
            ' The insert's object id as a pointer number, which is the form the _ObjId reference
            ' inside the child field code takes.
            Dim resVal0 = Insert.ObjectId().OldIdPtr.ToString()
            ' A parent field with one child slot becomes the attribute's TEXT field. A child field
            ' reading this insert's InsertionPoint through AcObjProp is evaluated, stored as child
            ' 0, and the child list is written back so the parent resolves through it.
            Dim attVal0 = New Field("%<\_FldIdx 0>%", True)
            AttObj.SetField("TEXT", attVal0)
            Dim attFld0 = attVal0.GetFieldCodeWithChildren()
            Dim resFld0 = New Field("\AcObjProp.16.2 Object(%<\_ObjId " & resVal0 & ">%).InsertionPoint \f ""%lu2%pt4"">%")
            resFld0.EvaluationOption = FieldEvaluationOptions.Automatic
            resFld0.Evaluate(32, DatBas)
            attFld0.Add(0, resFld0)
            attVal0.SetFieldCodeWithChildren(attFld0)
            attVal0.EvaluationOption = FieldEvaluationOptions.Automatic
            ' The parent is evaluated only after its child is attached, so the attribute shows the
            ' linked value.
            attVal0.Evaluate(32, DatBas)
          End If
        End If
      Next
    End If

    Return True

  End Function

#End Region

#Region "Line"

  ''' <summary>
  ''' Opens its own transaction on the active document, appends the line to the space named by
  ''' DrwSpc, commits, and returns the new line's handle value. A failure inside throws rather than
  ''' returning the initial -1.
  ''' </summary>
  Public Function LineAddX( _
    DrwSpc As String,
    WrkDat As DsLineX) As Long

    LineAddX = -1

    Dim TstBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    Using Tst As Transaction = TstBas.TransactionManager.StartTransaction()
      Dim BlkRcd = GetBlockRecordX(TstBas, Tst, DrwSpc, OpenMode.ForWrite)
      ' Handle.Value turns the new ObjectId into a Long that LineGetX and similar functions later
      ' turn back into an id.
      LineAddX = LineAddX(TstBas, Tst, BlkRcd, WrkDat).Handle.Value
      Tst.Commit()
    End Using

  End Function

  ''' <summary>
  ''' Builds a line between WrkDat's two points and appends it to BlkRec inside the caller's
  ''' transaction, which must be open and committed later. SetDatabaseDefaults runs first, so the
  ''' explicit layer, color and linetype that follow override the defaults.
  ''' </summary>
  Public Function LineAddX( _
    ByRef DatBas As Teigha.DatabaseServices.Database,
    ByRef TrnAct As Teigha.DatabaseServices.Transaction,
    ByRef BlkRec As Teigha.DatabaseServices.BlockTableRecord,
    WrkDat As DsLineX) As ObjectId

    LineAddX = ObjectId.Null
    Dim pt1 As New Point3d(WrkDat.BegPnt.X, WrkDat.BegPnt.Y, WrkDat.BegPnt.Z)
    Dim pt2 As New Point3d(WrkDat.EndPnt.X, WrkDat.EndPnt.Y, WrkDat.EndPnt.Z)

    Using e As New Line(pt1, pt2)
      e.SetDatabaseDefaults(DatBas)
      e.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
      e.Color = Value2Color(WrkDat.Color)
      e.LinetypeId = LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)
      BlkRec.AppendEntity(e)
      TrnAct.AddNewlyCreatedDBObject(e, True)
      ' The ObjectId is read inside the Using block, before the wrapper is disposed.
      LineAddX = e.ObjectId
    End Using

  End Function

  ''' <summary>
  ''' Reads a line by handle in a read-only transaction that is never committed, copies its points
  ''' and properties into WrkDat, and returns True on every normal exit. A handle that refers to
  ''' something other than a Line fails at the assignment with a cast exception rather than
  ''' returning False.
  ''' </summary>
  Public Function LineGetX( _
      ObjHnd As Long,
      ByRef WrkDat As DsLineX) As Boolean

    Dim TstBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    Using Tst As Transaction = TstBas.TransactionManager.StartTransaction
      ' False asks GetObjectId not to create an id for a handle it cannot find.
      Dim Line As Line = Tst.GetObject(TstBas.GetObjectId(False, New Handle(ObjHnd), 0), OpenMode.ForRead)
      WrkDat.BegPnt = XYZ2PNT(Line.StartPoint.X, Line.StartPoint.Y, Line.StartPoint.Z)
      WrkDat.EndPnt = XYZ2PNT(Line.EndPoint.X, Line.EndPoint.Y, Line.EndPoint.Z)
      WrkDat.Layer = Line.Layer
      WrkDat.Color = CInt(Color2Value(Line.Color))
      WrkDat.Linetype = Line.Linetype
      WrkDat.Thickness = Line.Thickness
      WrkDat.Handle = ObjHnd
    End Using

    Return True

  End Function

#End Region

#Region "Mtext"

  ''' <summary>
  ''' Same transaction-owning wrapper as LineAddX, for multiline text.
  ''' </summary>
  Public Function MtextAddX( _
    DrwSpc As String,
    WrkDat As DsMtextX) As Long

    MtextAddX = -1

    Dim TstBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    Using Tst As Transaction = TstBas.TransactionManager.StartTransaction
      Dim BlkRcd = GetBlockRecordX(TstBas, Tst, DrwSpc, OpenMode.ForWrite)
      MtextAddX = MtextAddX(TstBas, Tst, BlkRcd, WrkDat).Handle.Value
      Tst.Commit()
    End Using

  End Function

  ''' <summary>
  ''' Builds an MText from WrkDat and appends it to BlkRec in the caller's transaction. Plain text
  ''' is stored as Prefix followed by Text, RTF goes through SetContentsRtf, and field codes become
  ''' a real field. A named text style replaces inline font codes and can supply the height.
  ''' </summary>
  Public Function MtextAddX( _
    ByRef DatBas As Teigha.DatabaseServices.Database,
    ByRef TrnAct As Teigha.DatabaseServices.Transaction,
    ByRef BlkRec As Teigha.DatabaseServices.BlockTableRecord,
    WrkDat As DsMtextX) As Teigha.DatabaseServices.ObjectId

    MtextAddX = Teigha.DatabaseServices.ObjectId.Null

    Using MtxEnt = New MText
      MtxEnt.SetDatabaseDefaults(DatBas)
      MtxEnt.Location = New Teigha.Geometry.Point3d(WrkDat.InsPnt.X, WrkDat.InsPnt.Y, WrkDat.InsPnt.Z)
      ' Attach and Height fall back to 1 when they are zero or negative; e.g. Height 0 gives 1.0,
      ' which the style's size may replace below.
      MtxEnt.Attachment = IIf(WrkDat.Attach > 0, WrkDat.Attach, 1)
      MtxEnt.TextHeight = IIf(WrkDat.Height > 0, WrkDat.Height, 1.0)
      MtxEnt.Width = WrkDat.Width
      If WrkDat.Rotation <> 0 Then
        ' Rotation is given in degrees; 0 keeps the rotation set by the database defaults.
        MtxEnt.Rotation = Deg2Rad(WrkDat.Rotation)
      End If

      WrkDat.Prefix = IIf(WrkDat.Prefix Is Nothing, "", WrkDat.Prefix)
      ' CR-LF pairs become the MText paragraph code \P. A Text of Nothing throws here.
      WrkDat.Text = WrkDat.Text.Replace(vbCrLf, "\P")

      ' RTF input is converted by SetContentsRtf, then the height (\H) and color (\C) codes ending
      ' at ';' are stripped from the result so the entity's own TextHeight and Color apply. Prefix
      ' is not used on this path.
      If WrkDat.Text.StartsWith("{\rtf") Then
        MtxEnt.SetContentsRtf(WrkDat.Text)
        MtxEnt.Contents = SupExtStrings.Remove(MtxEnt.Contents, "\H", ";", False)
        MtxEnt.Contents = SupExtStrings.Remove(MtxEnt.Contents, "\C", ";", False)
      Else
        MtxEnt.Contents = WrkDat.Prefix & WrkDat.Text
      End If

      ' Contents mentioning AcObjProp are treated as a field code. A Field is built from them and
      ' evaluated, the contents are set to a placeholder, and SetField attaches the field in its
      ' place.
      If MtxEnt.Contents.Contains("AcObjProp") Then
        Dim oFld As New Field(MtxEnt.Contents)
        oFld.Evaluate()
        MtxEnt.Contents = "???"
        MtxEnt.SetField(oFld)
      End If

      MtxEnt.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
      MtxEnt.Color = Value2Color(WrkDat.Color)

      ' If the named style exists, font codes are stripped so the style's font shows, and the
      ' style's fixed size replaces the height only when WrkDat.Height is exactly 0. A negative
      ' Height has already become 1.0 above and keeps it. An unknown style name is silently
      ' ignored.
      If SupExtStrings.IsValid(WrkDat.Style) Then
        Dim TxtSty As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
        If TxtSty.Has(WrkDat.Style) Then
          Dim TxtObj As TextStyleTableRecord = TrnAct.GetObject(TxtSty(WrkDat.Style), OpenMode.ForRead)
          Dim NewTex As String = MtxEnt.Contents
          NewTex = SupExtStrings.Remove(NewTex, "{\f", ";", False)
          MtxEnt.Contents = NewTex
          MtxEnt.TextStyleId = TxtObj.ObjectId
          If TxtObj.TextSize > 0.0 AndAlso WrkDat.Height = 0.0 Then
            MtxEnt.TextHeight = TxtObj.TextSize
          End If
        End If
      End If

      BlkRec.AppendEntity(MtxEnt)
      TrnAct.AddNewlyCreatedDBObject(MtxEnt, True)
      MtextAddX = MtxEnt.ObjectId
    End Using

  End Function

  ''' <summary>
  ''' Always returns True when the handle resolves to an MText. Attach comes back as the entity's
  ''' AttachmentPoint value, and BoxHgt and BoxWid hold the rendered extents (ActualHeight and
  ''' ActualWidth), which MtextAddX does not read.
  ''' </summary>
  Public Function MtextGetX( _
      ObjHnd As Long,
      ByRef WrkDat As DsMtextX) As Boolean

    Dim TstBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    Using Tst As Transaction = TstBas.TransactionManager.StartTransaction
      ' Read back what MtextAddX writes: rotation in degrees, Text as the raw contents.
      Dim MtxEnt As MText = Tst.GetObject(TstBas.GetObjectId(False, New Handle(ObjHnd), 0), OpenMode.ForRead)
      WrkDat.InsPnt = XYZ2PNT(MtxEnt.Location.X, MtxEnt.Location.Y, MtxEnt.Location.Z)
      WrkDat.Attach = MtxEnt.Attachment
      WrkDat.Text = MtxEnt.Contents
      WrkDat.Layer = MtxEnt.Layer
      WrkDat.Color = CInt(Color2Value(MtxEnt.Color))
      WrkDat.Height = MtxEnt.TextHeight
      WrkDat.Width = MtxEnt.Width
      WrkDat.Rotation = SupGenConvert.Rad2Deg(MtxEnt.Rotation)
      ' The style name is read by opening the record behind TextStyleId in the same transaction.
      WrkDat.Style = CType(Tst.GetObject(MtxEnt.TextStyleId, OpenMode.ForRead), TextStyleTableRecord).Name
      WrkDat.BoxHgt = MtxEnt.ActualHeight
      WrkDat.BoxWid = MtxEnt.ActualWidth
      WrkDat.Handle = ObjHnd
    End Using

    Return True

  End Function

  ''' <summary>
  ''' Copies a single-line DBText onto an existing MText: color, contents, layer, height, style, and
  ''' a direction taken from the text's rotation. It then chooses the attachment that matches the
  ''' text's alignment. Top alignments, middle alignments with left, center or right, and
  ''' bottom-center or bottom-right take the AlignmentPoint as location. Bottom-left, and any mode
  ''' not matched in the Select blocks, keep Position. Width 0 is set, so no wrap width is fixed.
  ''' </summary>
  Public Sub MtextFromTextX( _
      ByVal TxtObj As Teigha.DatabaseServices.DBText,
      ByRef MtxObj As Teigha.DatabaseServices.MText)

    Dim DirAng As Double
    Dim DirVec As Vector3d
    Dim AliPntX As PointXYZ
    Dim AzmAng As Double
    Dim Displ As Double

    MtxObj.Color = TxtObj.Color
    MtxObj.Contents = TxtObj.TextString
    MtxObj.Layer = TxtObj.Layer

    MtxObj.Location = TxtObj.Position
    DirAng = TxtObj.Rotation
    ' The direction is the unit vector of the rotation in the XY plane; e.g. a rotation of π/2
    ' gives (0,1,0).
    MtxObj.Direction = New Vector3d(Math.Cos(DirAng), Math.Sin(DirAng), 0)
    MtxObj.TextHeight = TxtObj.Height
    MtxObj.TextStyleId = TxtObj.TextStyleId
    MtxObj.Width = 0
    Displ = 0

    Select Case TxtObj.VerticalMode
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
        MtxObj.Location = TxtObj.AlignmentPoint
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
        ' Only the middle alignments get an offset: one eighth of the MText's ActualHeight,
        ' negated. For example, an ActualHeight of 2.0 gives a Displ of -0.25.
        Displ = -MtxObj.ActualHeight * 0.125
      Case Else
        Select Case TxtObj.HorizontalMode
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

    ' The offset runs across the text direction. The direction's angle in the XY plane becomes an
    ' azimuth, and PntPolarX moves Displ along azimuth + 270.
    If Displ <> 0 Then
      AliPntX = P3D2XYZ(MtxObj.Location)
      DirVec = MtxObj.Direction
      AzmAng = Math2Azimuth(DirVec.AngleOnPlane(New Plane()))
      AliPntX = PntPolarX(AliPntX, AzmAng + 270, Displ)
      MtxObj.Location = XYZ2P3D(AliPntX)
    End If

  End Sub

  ''' <summary>
  ''' Returns the four corners of the MText's ActualWidth by ActualHeight box. Every attachment case
  ''' moves Location to the point the BottomLeft case starts from without moving, so an azimuth step
  ''' of +90 goes from the top edge toward the bottom and +180 goes backwards along the text. The
  ''' list is that corner, then up by the height, along the direction by the width, and back down.
  ''' Attachments not listed, such as baseline ones, start at Location unchanged.
  ''' </summary>
  Public Function MtextRectangleX(MtxObj As MText) As List(Of PointXYZ)

    MtextRectangleX = New List(Of PointXYZ)
    Dim LinAng, LinAzm As Double
    LinAng = MtxObj.Direction.AngleOnPlane(New Plane())
    LinAzm = Math2Azimuth(LinAng)
    Dim ExtObj = P3D2XYZ(MtxObj.Location)

    Select Case MtxObj.Attachment
      Case AttachmentPoint.TopLeft
        ExtObj = PntPolarX(ExtObj, LinAzm + 90, MtxObj.ActualHeight)
      Case AttachmentPoint.TopCenter
        ExtObj = PntPolarX(ExtObj, LinAzm + 90, MtxObj.ActualHeight)
        ExtObj = PntPolarX(ExtObj, LinAzm + 180, MtxObj.ActualWidth * 0.5)
      Case AttachmentPoint.TopRight
        ExtObj = PntPolarX(ExtObj, LinAzm + 90, MtxObj.ActualHeight)
        ExtObj = PntPolarX(ExtObj, LinAzm + 180, MtxObj.ActualWidth)
      Case AttachmentPoint.MiddleLeft
        ExtObj = PntPolarX(ExtObj, LinAzm + 90, MtxObj.ActualHeight * 0.5)
      Case AttachmentPoint.MiddleCenter
        ExtObj = PntPolarX(ExtObj, LinAzm + 90, MtxObj.ActualHeight * 0.5)
        ExtObj = PntPolarX(ExtObj, LinAzm + 180, MtxObj.ActualWidth * 0.5)
      Case AttachmentPoint.MiddleRight
        ExtObj = PntPolarX(ExtObj, LinAzm + 90, MtxObj.ActualHeight * 0.5)
        ExtObj = PntPolarX(ExtObj, LinAzm + 180, MtxObj.ActualWidth)
      Case AttachmentPoint.BottomLeft
      Case AttachmentPoint.BottomCenter
        ExtObj = PntPolarX(ExtObj, LinAzm + 180, MtxObj.ActualWidth * 0.5)
      Case AttachmentPoint.BottomRight
        ExtObj = PntPolarX(ExtObj, LinAzm + 180, MtxObj.ActualWidth)
    End Select

    MtextRectangleX.Add(ExtObj)
    ExtObj = PntPolarX(ExtObj, LinAzm + 270, MtxObj.ActualHeight)
    MtextRectangleX.Add(ExtObj)
    ExtObj = PntPolarX(ExtObj, LinAzm, MtxObj.ActualWidth)
    MtextRectangleX.Add(ExtObj)
    ExtObj = PntPolarX(ExtObj, LinAzm + 90, MtxObj.ActualHeight)
    MtextRectangleX.Add(ExtObj)

  End Function

  ''' <summary>
  ''' Rewrites an MText found by handle in its own committed transaction. RTF text is turned into
  ''' plain text through a RichTextBox, so its formatting is dropped, unlike in MtextAddX. Other
  ''' text gets Prefix prepended, with CR-LF left unconverted. With ConOnl True only the contents
  ''' change. Otherwise placement, height, layer, color, rotation and style are set much as in
  ''' MtextAddX, except that rotation is always assigned and the layer name comes from
  ''' LayerCheckAddX.
  ''' </summary>
  Public Sub MtextUpdateX( _
    ObjHnd As Long,
    WrkDat As DsMtextX,
    Optional ConOnl As Boolean = False)

    Dim TstBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    Using Tst As Transaction = TstBas.TransactionManager.StartTransaction
      Dim MtxEnt As MText = Tst.GetObject(TstBas.GetObjectId(False, New Handle(ObjHnd), 0), OpenMode.ForWrite)

      If WrkDat.Text.StartsWith("{\rtf") Then
        Using RchBox As New System.Windows.Forms.RichTextBox()
          RchBox.Rtf = WrkDat.Text
          MtxEnt.Contents = RchBox.Text
        End Using
      Else
        ' A Prefix of Nothing concatenates as an empty string with the & operator.
        MtxEnt.Contents = WrkDat.Prefix & WrkDat.Text
      End If

      If Not ConOnl Then
        MtxEnt.Location = New Teigha.Geometry.Point3d(WrkDat.InsPnt.X, WrkDat.InsPnt.Y, WrkDat.InsPnt.Z)
        MtxEnt.Attachment = IIf(WrkDat.Attach > 0, WrkDat.Attach, 1)
        MtxEnt.TextHeight = IIf(WrkDat.Height > 0, WrkDat.Height, 1.0)
        MtxEnt.Layer = LayerCheckAddX(WrkDat.Layer)
        MtxEnt.Color = Value2Color(WrkDat.Color)
        MtxEnt.Rotation = Deg2Rad(WrkDat.Rotation)

        If SupExtStrings.IsValid(WrkDat.Style) Then
          Dim TxtSty As TextStyleTable = TstBas.TextStyleTableId.GetObject(OpenMode.ForRead)
          If TxtSty.Has(WrkDat.Style) Then
            Dim TxtObj As TextStyleTableRecord = Tst.GetObject(TxtSty(WrkDat.Style), OpenMode.ForRead)
            MtxEnt.TextStyleId = TxtObj.ObjectId
            ' As in MtextAddX, the style size applies only when WrkDat.Height is exactly 0.
            If TxtObj.TextSize > 0.0 AndAlso WrkDat.Height = 0.0 Then
              MtxEnt.TextHeight = TxtObj.TextSize
            End If
          End If
        End If

      End If

      Tst.Commit()
    End Using

  End Sub


#End Region

#Region "Point"

  ''' <summary>
  ''' Same transaction-owning wrapper as LineAddX, for points.
  ''' </summary>
  Public Function PointAddX( _
    DrwSpc As String,
    WrkDat As DsPointX) As Long

    PointAddX = -1

    Dim TstBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    Using Tst As Transaction = TstBas.TransactionManager.StartTransaction
      Dim BlkRcd = GetBlockRecordX(TstBas, Tst, DrwSpc, OpenMode.ForWrite)
      PointAddX = PointAddX(TstBas, Tst, BlkRcd, WrkDat).Handle.Value
      Tst.Commit()
    End Using

  End Function

  ''' <summary>
  ''' Creates a DBPoint at NodPnt in the caller's transaction with database defaults, then the given
  ''' color and layer; no linetype is applied.
  ''' </summary>
  Public Function PointAddX( _
    ByRef DatBas As Teigha.DatabaseServices.Database,
    ByRef TrnAct As Teigha.DatabaseServices.Transaction,
    ByRef BlkRec As Teigha.DatabaseServices.BlockTableRecord,
    WrkDat As DsPointX) As Teigha.DatabaseServices.ObjectId

    PointAddX = ObjectId.Null
    Dim dirVec As New Vector3d(0, 0, 1)
    Dim pt1 As New Point3d(WrkDat.NodPnt.X, WrkDat.NodPnt.Y, WrkDat.NodPnt.Z)

    Using OutObj As New Teigha.DatabaseServices.DBPoint(pt1)
      OutObj.SetDatabaseDefaults(DatBas)
      OutObj.Color = Value2Color(WrkDat.Color)
      OutObj.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
      BlkRec.AppendEntity(OutObj)
      TrnAct.AddNewlyCreatedDBObject(OutObj, True)
      PointAddX = OutObj.ObjectId
    End Using

  End Function

#End Region

#Region "PolyLine"

  Public Function PolyAddX( _
    DrwSpc As String,
    WrkDat As DsPolylineX) As Long

    PolyAddX = -1

    Dim TstBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    Using Tst As Transaction = TstBas.TransactionManager.StartTransaction
      Dim BlkRcd = GetBlockRecordX(TstBas, Tst, DrwSpc, OpenMode.ForWrite)
      PolyAddX = PolyAddX(TstBas, Tst, BlkRcd, WrkDat).Handle.Value
      Tst.Commit()
    End Using

  End Function

  ''' <summary>
  ''' Type selects the entity: 0 is a lightweight Polyline with per-vertex bulges and widths, 1 a
  ''' fit-curve Polyline2d, 2 a simple Polyline2d, and 3 a simple Polyline3d. Any other Type leaves
  ''' PlnObj as Nothing, and the layer assignment below then throws.
  ''' </summary>
  Public Function PolyAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction,
                           ByRef BlkRec As BlockTableRecord, ByVal WrkDat As DsPolylineX) As ObjectId
    Dim NewOid As ObjectId = ObjectId.Null
    Dim PlnObj As Entity = Nothing
    ' When PntIsFlatX rejects the vertices, Type 0 is promoted to 3, because a lightweight
    ' polyline keeps only one elevation; e.g. vertices with Z values 0, 0 and 5 become a 3D
    ' polyline.
    If WrkDat.Type = 0 AndAlso Not PntIsFlatX(WrkDat.VtxPts) Then WrkDat.Type = 3
    If WrkDat.Type = 0 Then
      ' HorBul, WidBeg and WidEnd need at least as many entries as VtxPts. Only the first vertex's
      ' Z is kept, as the elevation.
      Dim VtxCnt = WrkDat.VtxPts.GetUpperBound(0) + 1
      Dim Plin2 As New Polyline(VtxCnt)
      Plin2.SetDatabaseDefaults(DatBas)
      For Vtx As Integer = 0 To VtxCnt - 1
        Plin2.AddVertexAt(Vtx, New Point2d(WrkDat.VtxPts(Vtx).X, WrkDat.VtxPts(Vtx).Y), WrkDat.HorBul(Vtx), WrkDat.WidBeg(Vtx), WrkDat.WidEnd(Vtx))
      Next
      ' A positive Width overrides the per-vertex widths as a constant width; 0 or less keeps
      ' them.
      If WrkDat.Width > 0 Then Plin2.ConstantWidth = WrkDat.Width
      Plin2.Closed = WrkDat.Closed
      Plin2.Thickness = WrkDat.Thickness
      Plin2.Elevation = WrkDat.VtxPts(0).Z
      Plin2.Plinegen = WrkDat.LtypeGen
      PlnObj = Plin2
    ElseIf WrkDat.Type = 1 Then
      Dim VtxCol As New Point3dCollection
      Dim EleVtx As Double = WrkDat.VtxPts(0).Z
      For Each VtxPnt As PointXYZ In WrkDat.VtxPts : VtxCol.Add(New Point3d(VtxPnt.X, VtxPnt.Y, VtxPnt.Z)) : Next
      ' For Types 1 and 2 the elevation is the first vertex's Z, start and end widths are 0, and
      ' HorBul and the width arrays are not used.
      Dim Plin2d As New Polyline2d(Poly2dType.FitCurvePoly, VtxCol, EleVtx, WrkDat.Closed, 0.0, 0.0, Nothing)
      Plin2d.SetDatabaseDefaults(DatBas)
      PlnObj = Plin2d
    ElseIf WrkDat.Type = 2 Then
      Dim VtxCol As New Point3dCollection
      Dim EleVtx As Double = WrkDat.VtxPts(0).Z
      For Each VtxPnt As PointXYZ In WrkDat.VtxPts : VtxCol.Add(New Point3d(VtxPnt.X, VtxPnt.Y, VtxPnt.Z)) : Next
      Dim Plin2d As New Polyline2d(Poly2dType.SimplePoly, VtxCol, EleVtx, WrkDat.Closed, 0.0, 0.0, Nothing)
      Plin2d.SetDatabaseDefaults(DatBas)
      PlnObj = Plin2d
    ElseIf WrkDat.Type = 3 Then
      Dim VtxCol As New Point3dCollection
      For Each VtxPnt As PointXYZ In WrkDat.VtxPts : VtxCol.Add(New Point3d(VtxPnt.X, VtxPnt.Y, VtxPnt.Z)) : Next
      Dim Plin3d As New Polyline3d(Poly3dType.SimplePoly, VtxCol, WrkDat.Closed)
      Plin3d.SetDatabaseDefaults(DatBas)
      Plin3d.Closed = WrkDat.Closed
      PlnObj = Plin3d
    End If
    ' The common properties are set after the type-specific construction, so all four kinds share
    ' one path to BlkRec.
    PlnObj.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
    PlnObj.Color = Value2Color(WrkDat.Color)
    PlnObj.LinetypeId = LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)
    BlkRec.AppendEntity(PlnObj)
    TrnAct.AddNewlyCreatedDBObject(PlnObj, True)
    NewOid = PlnObj.ObjectId
    ' Dispose follows AppendEntity, AddNewlyCreatedDBObject and the ObjectId read.
    PlnObj.Dispose()
    Return NewOid
  End Function

  ''' <summary>
  ''' Wraps the overload below in a read-only transaction that is never committed.
  ''' </summary>
  Public Function PolyGetX(ByVal ObjHnd As Long, ByRef WrkDat As DsPolylineX) As Boolean
    Dim Reply As Boolean = False
    Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
      Reply = PolyGetX(DatBas, TrnAct, ObjHnd, WrkDat)
    End Using
    Return Reply
  End Function
  ''' <summary>
  ''' Fills WrkDat from a lightweight, 2D or 3D polyline found by handle and returns True. Any other
  ''' entity returns False with only Handle set. The two True flags on GetObject also open erased
  ''' entities and entities on locked layers.
  ''' </summary>
  Public Function PolyGetX(ByRef DatBas As Database, ByRef TrnAct As Transaction,
                           ByVal ObjHnd As Long, ByRef WrkDat As DsPolylineX) As Boolean
    Dim Reply As Boolean = False
    Dim PlnObj As ObjectId = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
    Dim Entry As Entity = TrnAct.GetObject(PlnObj, OpenMode.ForRead, True, True)
    If TypeOf Entry Is Polyline Then
      Dim PlinObj As Polyline = Entry
      ' Each array is sized to the vertex count. GetPoint3dAt returns each vertex with the
      ' polyline's elevation as Z, which PolyAddX reads back from the first vertex.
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
      ' Type 0 makes PolyAddX recreate a lightweight polyline from this record.
      WrkDat.Type = 0
      ' If reading ConstantWidth raises a Teigha exception, it is ignored and WrkDat.Width keeps
      ' the value it already held.
      Try
        If PlinObj.ConstantWidth < Integer.MaxValue Then
          WrkDat.Width = PlinObj.ConstantWidth
        End If
      Catch Excep As Teigha.Runtime.Exception

      End Try
      Reply = True
    ElseIf TypeOf Entry Is Polyline2d Then
      Dim PlinObj As Polyline2d = Entry
      ' Vertex objects are read through the transaction, skipping erased ones. Bulges and widths
      ' come back as default-filled arrays of matching length.
      Dim VtxLst As New List(Of PointXYZ)
      For Each VtxId As ObjectId In PlinObj
        If Not VtxId.IsErased Then
          Using VtxObj As Vertex2d = TrnAct.GetObject(VtxId, OpenMode.ForRead, False, True)
            VtxLst.Add(P3D2XYZ(VtxObj.Position))
          End Using
        End If
      Next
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
      ' A 2D polyline is reported as Type 2 even when it was created as a fit-curve Type 1.
      WrkDat.Type = 2
      Reply = True
    ElseIf TypeOf Entry Is Polyline3d Then
      ' Same as the 2D branch, but reading PolylineVertex3d positions and reporting Type 3.
      Dim PlinObj As Polyline3d = Entry
      Dim VtxLst As New List(Of PointXYZ)
      For Each VtxId As ObjectId In PlinObj
        If Not VtxId.IsErased Then
          Using VtxObj As PolylineVertex3d = TrnAct.GetObject(VtxId, OpenMode.ForRead, False, True)
            VtxLst.Add(P3D2XYZ(VtxObj.Position))
          End Using
        End If
      Next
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
    WrkDat.Handle = ObjHnd
    Return Reply
  End Function

  ''' <summary> sets the elevation of a polyline </summary>
  Public Sub PolySetElevX(ByVal ObjHnd As Long, ByVal SetElv As Double)
    Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
      Dim ChkOid As ObjectId = DatBas.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
      ' Only a lightweight Polyline fits this variable; any other entity fails at the assignment
      ' with a cast exception before Commit.
      Dim PlnObj As Teigha.DatabaseServices.Polyline = TrnAct.GetObject(ChkOid, OpenMode.ForWrite)
      PlnObj.Elevation = SetElv
      TrnAct.Commit()
    End Using
  End Sub

  ''' <summary>
  ''' Replaces the vertices of a polyline found by handle and sets Closed, in its own committed
  ''' transaction. Fewer than two vertices return False before anything is opened, and an entity
  ''' that is not a polyline returns False although the transaction still commits. Layer, color,
  ''' linetype and width fields of UpdDat are not applied.
  ''' </summary>
  Public Function PolyUpdateX(ByVal ObjHnd As Long, ByVal UpdDat As DsPolylineX) As Boolean
    PolyUpdateX = False
    If Not UpdDat.VtxPts.Length > 1 Then Exit Function
    Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
      Dim ChkOid As ObjectId = DatBas.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
      Dim PlyEnt As Entity = TrnAct.GetObject(ChkOid, OpenMode.ForWrite)
      If TypeOf PlyEnt Is Teigha.DatabaseServices.Polyline Then
        Dim PlnObj As Teigha.DatabaseServices.Polyline = PlyEnt
        ' The vertex count is matched first, by removing or inserting vertices at index 0, and
        ' then every vertex is overwritten. For example, 5 existing and 3 wanted removes two; 2
        ' existing and 4 wanted inserts two placeholder vertices at (0,0).
        Dim VtxDif As Integer = PlnObj.NumberOfVertices - UpdDat.VtxPts.Length
        For I01 As Integer = 0 To Math.Abs(VtxDif) - 1
          If VtxDif > 0 Then PlnObj.RemoveVertexAt(0)
          If VtxDif < 0 Then PlnObj.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0)
        Next I01
        For I01 As Integer = 0 To UpdDat.VtxPts.Length - 1
          PlnObj.SetPointAt(I01, New Point2d(UpdDat.VtxPts(I01).X, UpdDat.VtxPts(I01).Y))
          PlnObj.SetBulgeAt(I01, UpdDat.HorBul(I01))
          PlnObj.SetStartWidthAt(I01, UpdDat.WidBeg(I01))
          PlnObj.SetEndWidthAt(I01, UpdDat.WidEnd(I01))
        Next I01
        ' The lightweight polyline's single elevation is taken from the first vertex's Z.
        PlnObj.Elevation = UpdDat.VtxPts(0).Z
        PlnObj.Closed = UpdDat.Closed
        PolyUpdateX = True
      ElseIf TypeOf PlyEnt Is Teigha.DatabaseServices.Polyline2d Then
        Using PlnObj As Teigha.DatabaseServices.Polyline2d = PlyEnt
          ' 2D and 3D polylines are rebuilt instead. Every live vertex is erased, then new
          ' vertices are appended in UpdDat order with the polyline's color, so the count always
          ' ends equal to VtxPts.Length and HorBul and the widths are ignored.
          For Each ObjVid As ObjectId In PlnObj
            If Not ObjVid.IsErased Then
              Using VtxEnt As Teigha.DatabaseServices.Vertex2d = TrnAct.GetObject(ObjVid, OpenMode.ForWrite)
                VtxEnt.Erase()
              End Using
            End If
          Next ObjVid
          For Each PtsTmp As PointXYZ In UpdDat.VtxPts
            Using PlnVtx As New Teigha.DatabaseServices.Vertex2d
              PlnVtx.Position = New Point3d(PtsTmp.X, PtsTmp.Y, PtsTmp.Z)
              PlnVtx.Color = PlnObj.Color
              PlnObj.AppendVertex(PlnVtx)
              TrnAct.AddNewlyCreatedDBObject(PlnVtx, True)
            End Using
          Next PtsTmp
          PlnObj.Closed = UpdDat.Closed
        End Using
        PolyUpdateX = True
      ElseIf TypeOf PlyEnt Is Teigha.DatabaseServices.Polyline3d Then
        Using PlnObj As Teigha.DatabaseServices.Polyline3d = PlyEnt
          For Each ObjVid As ObjectId In PlnObj
            If Not ObjVid.IsErased Then
              ' Same rebuild as the 2D branch, using PolylineVertex3d objects.
              Using VtxEnt As Teigha.DatabaseServices.PolylineVertex3d = TrnAct.GetObject(ObjVid, OpenMode.ForWrite)
                VtxEnt.Erase()
              End Using
            End If
          Next ObjVid
          For Each PtsTmp As PointXYZ In UpdDat.VtxPts
            Using PlnVtx As New Teigha.DatabaseServices.PolylineVertex3d
              PlnVtx.Position = New Point3d(PtsTmp.X, PtsTmp.Y, PtsTmp.Z)
              PlnVtx.Color = PlnObj.Color
              PlnObj.AppendVertex(PlnVtx)
              TrnAct.AddNewlyCreatedDBObject(PlnVtx, True)
            End Using
          Next PtsTmp
          PlnObj.Closed = UpdDat.Closed
        End Using
        PolyUpdateX = True
      End If
      TrnAct.Commit()
    End Using
  End Function

#End Region

End Module
