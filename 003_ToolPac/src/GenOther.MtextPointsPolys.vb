' Creates MText, point and polyline entities in the active drawing from plain data records,
' updates an existing MText by handle, converts single-line text to MText and computes an MText's
' corner points. Each entity type has two overloads. The wrapper opens the active database, starts
' a transaction, gets the target space's block record through GetBlockRecordX, calls the worker
' overload and commits, then returns the new entity's handle as a Long. The worker takes an open
' database, transaction and block record, so a caller can create many entities inside one
' transaction it manages itself. Workers resolve layer, color and linetype through shared helpers
' before appending the entity.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Module GenOther
	Public Function MtextAddX(ByVal DrwSpc As String, ByVal WrkDat As DsMtextX) As Long
		Dim RetVal As Long = -1
		Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
		Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
			Dim BlkLax As BlockTableRecord = GetBlockRecordX(DatBas, TrnAct, DrwSpc, OpenMode.ForWrite)
			' The handle is read before Commit; AppendEntity has already given the entity its
			' handle. MtextUpdateX takes this Long to find the entity again.
			RetVal = MtextAddX(DatBas, TrnAct, BlkLax, WrkDat).Handle.Value
			TrnAct.Commit()
		End Using
		Return RetVal
	End Function

	''' <summary>
	''' The caller must pass an active transaction and a block record opened for write, because the
	''' entity is appended to it.
	''' </summary>
	Public Function MtextAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, ByVal WrkDat As DsMtextX) As ObjectId
		Dim RetVal As ObjectId = ObjectId.Null
		Using MtxNew As MText = New MText()		'erstellt einen neuen Objekttyp Mtext
			MtxNew.SetDatabaseDefaults(DatBas)
			MtxNew.Location = New Point3d(WrkDat.InsPnt.X, WrkDat.InsPnt.Y, WrkDat.InsPnt.Z)
			' An Attach value of zero or less falls back to TopLeft; a positive value is used as
			' the AttachmentPoint enum value, so 5 gives MiddleCenter.
			MtxNew.Attachment = IIf(WrkDat.Attach > 0, WrkDat.Attach, AttachmentPoint.TopLeft)
			' A height of zero or less gives 1 for now. The text style check further down may
			' replace it, but only when Height is exactly 0.
			MtxNew.TextHeight = IIf(WrkDat.Height > 0, WrkDat.Height, 1)
			MtxNew.width = WrkDat.Width
			' Rotation is given in degrees and converted to radians; zero leaves the default
			' rotation.
			If WrkDat.Rotation <> 0 Then MtxNew.Rotation = Deg2Rad(WrkDat.Rotation)	   ' Drehwinkel bearbeiten
			' A missing prefix becomes an empty string so the concatenation in the plain-text
			' branch works; the RTF branch ignores the prefix.
			WrkDat.Prefix = IIf(WrkDat.Prefix Is Nothing, "", WrkDat.Prefix)
			' Line breaks become the MText paragraph code \P. A Nothing Text throws here.
			WrkDat.Text = WrkDat.Text.Replace(ControlChars.NewLine, "\P")
			' RTF input is converted by SetContentsRtf. The height (\H) and color (\C) codes it
			' produces are then removed up to their ';' terminator, so the entity's own TextHeight
			' and Color take effect.
			If WrkDat.Text.StartsWith("{\rtf") Then
				MtxNew.SetContentsRtf(WrkDat.Text)												 ' Ansteuerung der Inhalte bei Mtext kann mit dem vorangestellten \ gesteuert werden.
				MtxNew.Contents = SupExtStrings.Remove(MtxNew.Contents, "\H", ";", False)
				MtxNew.Contents = SupExtStrings.Remove(MtxNew.Contents, "\C", ";", False)
			Else
				MtxNew.Contents = WrkDat.Prefix & WrkDat.Text
			End If
			' Contents holding an AcObjProp field expression are turned into a live Field. The
			' field is built from the text and evaluated, the contents are set to a placeholder,
			' and SetField attaches the field in its place.
			If MtxNew.Contents.Contains("AcObjProp") Then
				Dim CurFld As New Field(MtxNew.Contents) ' Autodesk.AutoCAD.DatabaseServices.Field
				CurFld.Evaluate()
				MtxNew.Contents = "???"
				MtxNew.SetField(CurFld)
			End If
			MtxNew.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)      ' Layer
			MtxNew.Color = Value2Color(WrkDat.Color)	  'vorgaben true color farbe zuweisen
			' A style is applied only if the name passes IsValid and exists in the text style
			' table; otherwise the database default style from SetDatabaseDefaults stays.
			If IsValid(WrkDat.Style) Then
				Dim TxtSty As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
				If TxtSty.Has(WrkDat.Style) Then
					Dim TxtStyRec As TextStyleTableRecord = TrnAct.GetObject(TxtSty.Item(WrkDat.Style), OpenMode.ForRead)
					Dim strCon As String = MtxNew.Contents
					' Inline font codes ({\f...;) are removed so the chosen style's font is shown.
					strCon = SupExtStrings.Remove(strCon, "{\f", ";", False)
					MtxNew.Contents = strCon
					MtxNew.TextStyleId = TxtStyRec.ObjectId
					' With Height 0 and a style size of 2.5 the text height becomes 2.5. With
					' Height 0 and a style size of 0 it stays 1.
					If TxtStyRec.textSize > 0 AndAlso WrkDat.Height = 0 Then MtxNew.TextHeight = TxtStyRec.textSize
				End If
			End If

			' The entity must be appended to the block record before AddNewlyCreatedDBObject
			' registers it with the transaction; only then does ObjectId become non-null.
			BlkRec.AppendEntity(MtxNew)
			TrnAct.AddNewlyCreatedDBObject(MtxNew, True)
			RetVal = MtxNew.ObjectId
		End Using
		Return RetVal
	End Function

	''' <summary>
	''' Copies a DBText's look onto an MText the caller supplies; the MText is only modified, never
	''' replaced. Text rotation in radians becomes a direction vector, so a rotation of pi/2 gives
	''' (0, 1, 0). Width 0 turns off word wrapping.
	''' </summary>
	Public Sub MtextFromTextX(ByVal TxtObj As DBText, ByRef MtxObj As MText)
		MtxObj.Color = TxtObj.Color
		MtxObj.Contents = TxtObj.TextString
		MtxObj.Layer = TxtObj.Layer
		MtxObj.Location = TxtObj.Position
		Dim WrkDbl As Double = TxtObj.Rotation
		MtxObj.Direction = New Vector3d(Math.Cos(WrkDbl), Math.Sin(WrkDbl), 0)
		MtxObj.TextHeight = TxtObj.Height
		MtxObj.TextStyleId = TxtObj.TextStyleId
		MtxObj.width = 0
		Dim WrkSng As Double = 0
		' Maps the text's vertical mode to the Top, Middle or Bottom row of attachment points;
		' baseline and bottom both fall into Bottom. For aligned modes the location moves to
		' AlignmentPoint, while left-bottom text keeps Position.
		Select Case TxtObj.VerticalMode
			Case TextVerticalMode.TextTop	   'top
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
				' In the top row the location becomes AlignmentPoint whatever the horizontal mode
				' is.
				MtxObj.Location = TxtObj.AlignmentPoint
			Case TextVerticalMode.TextVerticalMid		 ' middle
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
				' Middle text is shifted by one eighth of the MText's ActualHeight, which is
				' measured after contents and height were set. An ActualHeight of 2.0 gives an
				' offset of -0.25.
				WrkSng = -MtxObj.ActualHeight * 0.125
			Case Else   ' bottom / baseline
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
		' Only the middle case sets a shift. It is applied along the text direction plus 270 in
		' the azimuth convention of PntPolarX, with the negative distance reversing that
		' direction.
		If WrkSng <> 0 Then
			Dim WrkXyz As PointXYZ = P3D2XYZ(MtxObj.Location)
			Dim WrkAng As Double = Math2Azimuth(MtxObj.Direction.AngleOnPlane(New Plane))
			WrkXyz = PntPolarX(WrkXyz, WrkAng + 270, WrkSng)
			MtxObj.Location = XYZ2P3D(WrkXyz)
		End If
	End Sub

	''' <summary>
	''' Returns four corner points of the MText's actual extent. First the corner reached from
	''' Location is found according to the attachment point, then the walk goes height, width,
	''' height. The fourth point is not repeated to close the outline. All angles are offsets from
	''' the text direction converted by Math2Azimuth.
	''' </summary>
	Public Function MtextRectangleX(ByVal MtxObj As MText) As List(Of PointXYZ)
		Dim RetLst As New List(Of PointXYZ)
		Dim WrkDbl As Double = MtxObj.Direction.AngleOnPlane(New Plane())
		Dim WrkAng As Double = Math2Azimuth(WrkDbl)
		Dim WrkXyz As PointXYZ = P3D2XYZ(MtxObj.Location)
		Select Case MtxObj.Attachment
			Case AttachmentPoint.TopLeft
				WrkXyz = PntPolarX(WrkXyz, WrkAng + 90, MtxObj.ActualHeight)
			Case AttachmentPoint.TopCenter
				WrkXyz = PntPolarX(WrkXyz, WrkAng + 90, MtxObj.ActualHeight)
				WrkXyz = PntPolarX(WrkXyz, WrkAng + 180, MtxObj.ActualWidth * 0.5)
			Case AttachmentPoint.TopRight
				WrkXyz = PntPolarX(WrkXyz, WrkAng + 90, MtxObj.ActualHeight)
				WrkXyz = PntPolarX(WrkXyz, WrkAng + 180, MtxObj.ActualWidth)
			Case AttachmentPoint.MiddleLeft
				WrkXyz = PntPolarX(WrkXyz, WrkAng + 90, MtxObj.ActualHeight * 0.5)
			' Example: with ActualWidth 10 and ActualHeight 4, the start moves 2 at +90 and then 5
			' at +180.
			Case AttachmentPoint.MiddleCenter
				WrkXyz = PntPolarX(WrkXyz, WrkAng + 90, MtxObj.ActualHeight * 0.5)
				WrkXyz = PntPolarX(WrkXyz, WrkAng + 180, MtxObj.ActualWidth * 0.5)
			Case AttachmentPoint.MiddleRight
				WrkXyz = PntPolarX(WrkXyz, WrkAng + 90, MtxObj.ActualHeight * 0.5)
				WrkXyz = PntPolarX(WrkXyz, WrkAng + 180, MtxObj.ActualWidth)
			' BottomLeft starts at Location itself.
			Case AttachmentPoint.BottomLeft
			Case AttachmentPoint.BottomCenter
				WrkXyz = PntPolarX(WrkXyz, WrkAng + 180, MtxObj.ActualWidth * 0.5)
			Case AttachmentPoint.BottomRight
				WrkXyz = PntPolarX(WrkXyz, WrkAng + 180, MtxObj.ActualWidth)
		End Select
		RetLst.Add(WrkXyz)
		WrkXyz = PntPolarX(WrkXyz, WrkAng + 270, MtxObj.ActualHeight)
		RetLst.Add(WrkXyz)
		WrkXyz = PntPolarX(WrkXyz, WrkAng + 0, MtxObj.ActualWidth)
		RetLst.Add(WrkXyz)
		WrkXyz = PntPolarX(WrkXyz, WrkAng + 90, MtxObj.ActualHeight)
		RetLst.Add(WrkXyz)
		Return RetLst
	End Function

	''' <summary>
	''' Finds the MText by the Long handle from MtextAddX and overwrites it. With ConOnl True only
	''' the contents change and the GoTo jumps straight to Commit. Unlike MtextAddX, this method
	''' does not convert line breaks, handle fields or remove font codes. A Nothing prefix
	''' concatenates as an empty string.
	''' </summary>
	Public Sub MtextUpdateX(ByVal ObjHnd As Long, ByVal WrkDat As DsMtextX, Optional ByVal ConOnl As Boolean = False)
		Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
		Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
			' GetObjectId is called with createIfNotFound False, so the handle must belong to an
			' existing object. Assigning it to MText requires that object to be an MText.
			Dim MtxEnt As MText = TrnAct.GetObject(DatBas.GetObjectId(False, New Handle(ObjHnd), 0), OpenMode.ForWrite)
			If WrkDat.Text.StartsWith("{\rtf") Then
				MtxEnt.SetContentsRtf(WrkDat.Text)	  'Inhalt formatiert übertragen
				MtxEnt.Contents = SupExtStrings.Remove(MtxEnt.Contents, "\H", ";", False)	 ' Texthöhenangabe entfernen
				MtxEnt.Contents = SupExtStrings.Remove(MtxEnt.Contents, "\C", ";", False)	' Textfarbangabe entfernen
			Else
				MtxEnt.Contents = WrkDat.Prefix & WrkDat.Text
			End If
			If ConOnl = True Then GoTo GetCom
			MtxEnt.Location = New Point3d(WrkDat.InsPnt.X, WrkDat.InsPnt.Y, WrkDat.InsPnt.Z)
			MtxEnt.Attachment = IIf(WrkDat.Attach > 0, WrkDat.Attach, AttachmentPoint.TopLeft)
			MtxEnt.TextHeight = IIf(WrkDat.Height > 0, WrkDat.Height, 1)
			MtxEnt.Layer = LayerCheckAddX(WrkDat.Layer)      ' Layer
			MtxEnt.Color = Value2Color(WrkDat.Color)
			' Rotation is always written here, so 0 resets an existing rotation.
			MtxEnt.Rotation = Deg2Rad(WrkDat.Rotation)
			If IsValid(WrkDat.Style) Then
				Dim TxtSty As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
				If TxtSty.Has(WrkDat.Style) Then
					Dim TxtStyRec As TextStyleTableRecord = TrnAct.GetObject(TxtSty.Item(WrkDat.Style), OpenMode.ForRead)
					MtxEnt.TextStyleId = TxtStyRec.ObjectId
					If TxtStyRec.TextSize > 0 AndAlso WrkDat.Height = 0 Then MtxEnt.TextHeight = TxtStyRec.TextSize
				End If
			End If

GetCom:
			TrnAct.Commit()
		End Using

	End Sub

	Public Function PointAddX(ByVal DrwSpc As String, ByVal WrkDat As DsPointX) As Long
		Dim RetVal As Long = -1
		Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
		Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
			Dim BlkLax As BlockTableRecord = GetBlockRecordX(DatBas, TrnAct, DrwSpc, OpenMode.ForWrite)
			RetVal = PointAddX(DatBas, TrnAct, BlkLax, WrkDat).Handle.Value
			TrnAct.Commit()
		End Using
		Return RetVal
	End Function

	''' <summary>
	''' Creates a point at NodPnt with color and layer; it sets no linetype, unlike PolyAddX.
	''' </summary>
	Public Function PointAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, ByVal WrkDat As DsPointX) As ObjectId
		Dim RetVal As ObjectId = ObjectId.Null
		Dim WrkVct As New Vector3d(0, 0, 1)
		Dim WrkPnt As New Point3d(WrkDat.NodPnt.X, WrkDat.NodPnt.Y, WrkDat.NodPnt.Z)
		Using PntNew As DBPoint = New DBPoint(WrkPnt)
			PntNew.SetDatabaseDefaults(DatBas)
			PntNew.Color = Value2Color(WrkDat.Color)	  'vorgaben true color farbe zuweisen
			PntNew.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
			BlkRec.AppendEntity(PntNew)
			TrnAct.AddNewlyCreatedDBObject(PntNew, True)
			RetVal = PntNew.ObjectId
		End Using
		Return RetVal
	End Function

	Public Function PolyAddX(ByVal DrwSpc As String, ByVal WrkDat As DsPolylineX) As Long
		Dim RetVal As Long = -1
		Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
		Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
			Dim BlkLax As BlockTableRecord = GetBlockRecordX(DatBas, TrnAct, DrwSpc, OpenMode.ForWrite)
			RetVal = PolyAddX(DatBas, TrnAct, BlkLax, WrkDat).Handle.Value
			TrnAct.Commit()
		End Using
		Return RetVal
	End Function

	Public Function PolyAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, ByVal WrkDat As DsPolylineX) As ObjectId
		Dim RetVal As ObjectId = ObjectId.Null
		Dim EntAct As Entity = Nothing
    ' Non-flat vertices turn a lightweight Polyline request into a 3D polyline, because a
    ' lightweight polyline holds only one elevation.
    If WrkDat.Type = GenTypeDef.GcDsPolyType.Polyline AndAlso Not GenMath.PntIsFlatX(WrkDat.VtxPts) Then WrkDat.Type = GenTypeDef.GcDsPolyType.Polyline3d
    If WrkDat.Type = GenTypeDef.GcDsPolyType.Polyline Then	 ' herkömmliche Polyline nutzen
      ' The vertex count comes from VtxPts; HorBul, WidBeg and WidEnd must have at least as many
      ' entries.
      Dim VtxCnt As Integer = WrkDat.VtxPts.GetUpperBound(0) + 1
      Dim PlyAct As Polyline = New Polyline(VtxCnt)
      PlyAct.SetDatabaseDefaults(DatBas)
      For ItmCbx As Integer = 0 To VtxCnt - 1
        PlyAct.AddVertexAt(ItmCbx, New Point2d(WrkDat.VtxPts(ItmCbx).X, WrkDat.VtxPts(ItmCbx).Y), WrkDat.HorBul(ItmCbx), WrkDat.WidBeg(ItmCbx), WrkDat.WidEnd(ItmCbx))
			Next
      ' A positive Width sets ConstantWidth, which replaces the per-vertex widths added above.
      If WrkDat.Width > 0 Then
        PlyAct.ConstantWidth = WrkDat.Width
      End If
      PlyAct.Closed = WrkDat.Closed
      PlyAct.Thickness = WrkDat.Thickness
      ' Elevation comes from the first vertex; an empty VtxPts throws here.
      PlyAct.Elevation = WrkDat.VtxPts(0).Z
      PlyAct.Plinegen = WrkDat.LtypeGen
      EntAct = PlyAct
    ElseIf WrkDat.Type = GenTypeDef.GcDsPolyType.Polyline2d Then	 ' 2d-Polyline benutzen
      Dim CurVtx As PointXYZ
      Dim NodPts As New Point3dCollection
      For Each CurVtx In WrkDat.VtxPts
        NodPts.Add(New Point3d(CurVtx.X, CurVtx.Y, CurVtx.Z))
      Next
      ' The Polyline2d type builds a fit-curve 2D polyline, while Poiyine2dCubic below builds a
      ' simple one. Both take the first vertex's Z as elevation.
      Dim PlyAct2d As Polyline2d = New Polyline2d(Poly2dType.FitCurvePoly, NodPts, WrkDat.VtxPts(0).Z, WrkDat.Closed, 0, 0, Nothing)
			PlyAct2d.SetDatabaseDefaults(DatBas)
			EntAct = PlyAct2d
    ElseIf WrkDat.Type = GenTypeDef.GcDsPolyType.Poiyine2dCubic Then
      Dim CurVtx As PointXYZ
      Dim NodPts As New Point3dCollection
      For Each CurVtx In WrkDat.VtxPts
        NodPts.Add(New Point3d(CurVtx.X, CurVtx.Y, CurVtx.Z))
      Next
      Dim PlyAct2d As Polyline2d = New Polyline2d(Poly2dType.SimplePoly, NodPts, WrkDat.VtxPts(0).Z, WrkDat.Closed, 0, 0, Nothing)
			PlyAct2d.SetDatabaseDefaults(DatBas)
			EntAct = PlyAct2d
    ElseIf WrkDat.Type = GenTypeDef.GcDsPolyType.Polyline3d Then	  'nur 3d polyline aus Punktfeld erstellen
      Dim CurVtx As PointXYZ
      Dim NodPts As New Point3dCollection
      For Each CurVtx In WrkDat.VtxPts
        NodPts.Add(New Point3d(CurVtx.X, CurVtx.Y, CurVtx.Z))
      Next
      ' A 3D polyline keeps every vertex's own Z.
      Dim PlyNew As Polyline3d = New Polyline3d(Poly3dType.SimplePoly, NodPts, WrkDat.Closed)
			PlyNew.SetDatabaseDefaults(DatBas)
      PlyNew.Closed = WrkDat.Closed
      EntAct = PlyNew
		End If
		' Layer, color and linetype are set the same way for every branch before the entity is
		' appended.
		EntAct.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)      ' Layer
		EntAct.Color = Value2Color(WrkDat.Color)	  'vorgaben true color farbe zuweisen
		EntAct.LinetypeId = LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)
		BlkRec.AppendEntity(EntAct)
		TrnAct.AddNewlyCreatedDBObject(EntAct, True)
		RetVal = EntAct.ObjectId
    ' ObjectId is read before Dispose, and the transaction already holds the registered entity.
    EntAct.Dispose()
    Return RetVal
	End Function

	''' <summary>
	''' Fills WrkDat from the polyline found by handle through the worker overload. The transaction
	''' ends without Commit, so it is rolled back and any change made while reading is discarded.
	''' </summary>
	Public Function PolyGetX(ByVal ObjHnd As Long, ByRef WrkDat As DsPolylineX) As Boolean
		Dim RetBln As Boolean = False
		Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
		Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction     'wird für Pruefung benötigt 
			RetBln = PolyGetX(DatBas, TrnAct, ObjHnd, WrkDat)
		End Using
		Return RetBln
	End Function

End Module
