' Compiled only when the IC1 symbol is defined, this module holds interactive IntelliCAD drawing
' commands that work on the active drawing's Teigha database. Most public Subs follow one pattern:
' clear command help, gather points, selections, numbers or keywords through the editor, stop
' quietly when a prompt does not return OK, then open a transaction, add entities to the current
' or model space and commit. The commands share no fields. What carries between runs is the last
' keyword choice or the label prefixes read from and written to the ToolPac registry area, along
' with system values such as TEXTSIZE, DIMTAD and the editor's decimal count. BezierSpline and
' ShrinkPoints go through AcdApp and GenOther helpers that use PointXYZ values, and Traverse keeps
' a transient preview that it clears before returning.
#If IC1 Then
Imports Intellicad.EditorInput

Public Module DrawCmdUtils
	'--------------------------------------------------------------------------------------BezierSpline
	Public Sub BezierSpline()
		' Builds one cubic Bezier segment as a Spline from four picks: the start point, a
		' reference that pulls the start tangent, the end point, and a reference that pulls the
		' end tangent. Each prompt must succeed before the next is shown, so cancelling any of
		' them leaves the drawing unchanged.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		'// BEZIER SPLINE PUT/GET ORIG POINT AND ORIG POINT REF
		Dim StrMsg As String = "DS> Beginning Point: "
		Dim BegPnt As GenTypeDef.PointXYZ : Dim EndPnt As GenTypeDef.PointXYZ
		Dim PicPnt As GenTypeDef.PointXYZ
		' Each reference prompt gets its own end point (BegPnt or EndPnt) as its base, while both
		' end point prompts get PicPnt.
		If AcdApp.PmtGetPoint(StrMsg, PicPnt, BegPnt, False, False) = True Then
			StrMsg = "DS> Beginning Reference: "
			Dim BegPntRef As GenTypeDef.PointXYZ
			If AcdApp.PmtGetPoint(StrMsg, BegPnt, BegPntRef, True, False) = True Then
				'// PUT/GET DESTINATION POINT AND DESTINATION REFERENCE POINT
				StrMsg = "DS> Ending Point: "
				Dim EndPntRef As GenTypeDef.PointXYZ
				If AcdApp.PmtGetPoint(StrMsg, PicPnt, EndPnt, False, False) = True Then
					StrMsg = "DS> Ending Reference: "
					If AcdApp.PmtGetPoint(StrMsg, EndPnt, EndPntRef, True, False) = True Then
						Dim CurDoc As Teigha.DatabaseServices.Database = Intellicad.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
						Using DocTrans As Teigha.DatabaseServices.Transaction = CurDoc.TransactionManager.StartTransaction()
							Dim DBT As Teigha.DatabaseServices.BlockTable = CurDoc.BlockTableId.GetObject(Teigha.DatabaseServices.OpenMode.ForWrite)
							' Control-point order matters: start, start reference, end reference,
							' end. The curve begins at BegPnt heading toward BegPntRef and
							' finishes at EndPnt, arriving from the direction of EndPntRef.
							Dim pntColl As Teigha.Geometry.Point3dCollection = New Teigha.Geometry.Point3dCollection()
							pntColl.Add(GenTypeDef.XYZ2P3D(BegPnt))
							pntColl.Add(GenTypeDef.XYZ2P3D(BegPntRef))
							pntColl.Add(GenTypeDef.XYZ2P3D(EndPntRef))
							pntColl.Add(GenTypeDef.XYZ2P3D(EndPnt))
							' Degree 3 with 4 control points needs 4 + 3 + 1 = 8 knots. Clamping
							' with four zeros and four ones makes the spline a single Bezier span
							' that passes through the first and last control points.
							Dim knots As Teigha.Geometry.DoubleCollection = New Teigha.Geometry.DoubleCollection(New Double() {0, 0, 0, 0, 1, 1, 1, 1})
							'// Spline(int degree, bool rational, bool closed, bool periodic, Point3dCollection controlPoints, DoubleCollection knots, DoubleCollection weights, double controlPointTolerance, double knotTolerance);
							Dim spline As Teigha.DatabaseServices.Spline = New Teigha.DatabaseServices.Spline(3, False, False, False, pntColl, knots, New Teigha.Geometry.DoubleCollection(), 0.0, 0.0)
							' The spline is non-rational, so an empty weight collection is passed.
							' SetDatabaseDefaults gives it CurDoc's current layer, color and other
							' defaults before it is appended.
							spline.SetDatabaseDefaults(CurDoc)
							' The spline is owned by the space returned by SupExtEditor.ActSpc and
							' must be registered with the transaction after appending so that
							' Commit writes it; leaving the Using block without Commit would
							' discard it.
							Call SupExtEditor.ActSpc().AppendEntity(spline)
							Call DocTrans.AddNewlyCreatedDBObject(spline, True)
							Call DocTrans.Commit()
						End Using
					End If
				End If
			End If
		End If
	End Sub
	'--------------------------------------------------------------------------------------BoundBox
	Public Sub BoundBox()
		' Draws a closed rectangle on the geometric extents of every selected entity, or a solid
		' box when Cube is chosen. The keyword default is the value stored under
		' ToolPac/DrwBndBox/PriOpt, with Box passed as the fallback argument.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		Dim CmdName As String = "DrwBndBox"
		'// BOUND BOX SEL ENTITIES - 2D/3D BOX
		Dim SelFltrTyp As List(Of Teigha.DatabaseServices.TypedValue) = New List(Of Teigha.DatabaseServices.TypedValue)
		' A DxfCode.Start filter of "*" matches any entity type, so every picked object is
		' admitted.
		SelFltrTyp.Add(New Teigha.DatabaseServices.TypedValue(CInt(Teigha.DatabaseServices.DxfCode.Start), "*"))
		Dim PromptFltr As Intellicad.EditorInput.SelectionFilter = New Intellicad.EditorInput.SelectionFilter(SelFltrTyp.ToArray())
		Dim PromptSset As Intellicad.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(PromptFltr)
		If PromptSset.Status = PromptStatus.OK Then
			'// PROMPT FOR OPTIONS, DEFAULT FROM REGISTRY
			Dim Pmtoptions As PromptKeywordOptions = New Intellicad.EditorInput.PromptKeywordOptions(vbCrLf & "DS> Bounding:")
			Pmtoptions.Keywords.Add("Box")
			Pmtoptions.Keywords.Add("Cube")
			Pmtoptions.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", CmdName, "PriOpt", "Box")
			Dim PromptResult As PromptResult = SupExtEditor.ActEdt.GetKeywords(Pmtoptions)
			If PromptResult.Status = PromptStatus.OK Then
				' The answer is saved before any drawing happens, so it becomes the next default
				' even if the drawing step later throws.
				Call SupExtRegistry.RegPutValue("ToolPac", CmdName, "PriOpt", PromptResult.StringResult)
				Dim Selection As List(Of Teigha.DatabaseServices.ObjectId) = New List(Of Teigha.DatabaseServices.ObjectId)(PromptSset.Value.GetObjectIds())
				Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
					For Each Selectid As Teigha.DatabaseServices.ObjectId In Selection
						Dim Selectent As Teigha.DatabaseServices.Entity = Selectid.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
						Dim EntExtent As Teigha.DatabaseServices.Extents3d = Selectent.GeometricExtents
						' The box goes into the block record that owns the entity, opened for
						' write, so it sits beside its source.
						Dim BtrSpace As Teigha.DatabaseServices.BlockTableRecord = Selectent.BlockId.GetObject(Teigha.DatabaseServices.OpenMode.ForWrite)
						' The extents are reduced to 2D corner points and joined into a polyline.
						' Its elevation is set to the bottom Z so it lies in the plane of the
						' extents' minimum point, and SetPropertiesFrom copies layer, color and
						' similar display properties from the source entity.
						Dim BoundPoly As Teigha.DatabaseServices.Polyline = SupExtPoint3d.ToPolyline(SupExtExtents3d.Points2D(EntExtent))
						BoundPoly.SetPropertiesFrom(Selectent)
						BoundPoly.Elevation = EntExtent.MinPoint.Z
						BoundPoly.Closed = True
						BtrSpace.AppendEntity(BoundPoly)
						Docutrans.AddNewlyCreatedDBObject(BoundPoly, True)
						' Cube mode turns the rectangle into a region, extrudes it into a Solid3d
						' by the value of SupExtExtents3d.Thickness, then erases both the region
						' and the rectangle so only the solid remains. For example, extents from
						' (0,0,2) to (4,3,7) give a 4 by 3 rectangle at elevation 2 as the base of
						' that solid.
						If PromptResult.StringResult = "Cube" Then
							Dim BoundRegion As Teigha.DatabaseServices.Region = SupExtBlockRec.AddRegion(BtrSpace, SupExtObjectId.ToList(BoundPoly.ObjectId))
							Dim BoundSolid As Teigha.DatabaseServices.Solid3d = New Teigha.DatabaseServices.Solid3d()
							Call BoundSolid.Extrude(BoundRegion, SupExtExtents3d.Thickness(EntExtent), 0.0)
							BtrSpace.AppendEntity(BoundSolid)
							Call Docutrans.AddNewlyCreatedDBObject(BoundSolid, True)
							Call BoundRegion.Erase()
							Call BoundPoly.Erase()
						End If
					Next Selectid
					' One commit covers all selected entities. An exception on any entity leaves
					' the transaction uncommitted, and nothing is added.
					Call Docutrans.Commit()
				End Using
			End If
		End If
	End Sub
	'--------------------------------------------------------------------------------------BoundCenter
	Public Sub BoundCenter()
		' Places a DBPoint at the centre of each selected entity's geometric extents and gives it
		' the entity's display properties. For example, extents from (0,0,0) to (10,4,2) yield
		' (5,2,1) if Center returns the midpoint of the two corners.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		'// SELECT ENTITY - GET ENTITY EXTENT CENTER
		Dim SelFltrTyp As List(Of Teigha.DatabaseServices.TypedValue) = New List(Of Teigha.DatabaseServices.TypedValue)
		SelFltrTyp.Add(New Teigha.DatabaseServices.TypedValue(CInt(Teigha.DatabaseServices.DxfCode.Start), "*"))
		Dim PromptFltr As Intellicad.EditorInput.SelectionFilter = New Intellicad.EditorInput.SelectionFilter(SelFltrTyp.ToArray())
		Dim PromptSset As Intellicad.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(PromptFltr)
		If PromptSset.Status = PromptStatus.OK Then
			Dim Selection As List(Of Teigha.DatabaseServices.ObjectId) = New List(Of Teigha.DatabaseServices.ObjectId)(PromptSset.Value.GetObjectIds())
			Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
				For Each Selectid As Teigha.DatabaseServices.ObjectId In Selection
					Dim Selectent As Teigha.DatabaseServices.Entity = Selectid.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
					' AddPoint receives the editor's active space, not the entity's owner. It
					' returns the new DBPoint so its properties can be set inside the same
					' transaction.
					Dim CenterPoint As Teigha.DatabaseServices.DBPoint = SupExtBlockRec.AddPoint(SupExtEditor.ActSpc, SupExtExtents3d.Center(Selectent.GeometricExtents))
					CenterPoint.SetPropertiesFrom(Selectent)
				Next Selectid
				Call Docutrans.Commit()
			End Using
		End If
	End Sub
	'--------------------------------------------------------------------------------------Buffer
	Public Sub Buffer()
		' Builds a buffer outline around the vertices of the selected objects. It draws a circle
		' of the offset radius around each point and a rectangle twice the offset wide along each
		' pair of consecutive points, unites them all into one region, and writes that region back
		' as polylines.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		'// BUFFER ENTITIES
		Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Objects ...", True)
		Dim SelFltrTyp As List(Of Teigha.DatabaseServices.TypedValue) = New List(Of Teigha.DatabaseServices.TypedValue)
		SelFltrTyp.Add(New Teigha.DatabaseServices.TypedValue(CInt(Teigha.DatabaseServices.DxfCode.Start), "*"))
		Dim PromptFltr As Intellicad.EditorInput.SelectionFilter = New Intellicad.EditorInput.SelectionFilter(SelFltrTyp.ToArray())
		Dim PromptSset As Intellicad.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(PromptFltr)
		If PromptSset.Status = PromptStatus.OK Then
			'// GET OFFSET DISTANCE
			Dim PromptPtsOff As Intellicad.EditorInput.PromptDistanceOptions = New Intellicad.EditorInput.PromptDistanceOptions(vbCrLf & "DS> Offset Distance:")
			' TEXTSIZE is only the suggested default; the user may type or pick any distance.
			PromptPtsOff.DefaultValue = CDbl(Intellicad.ApplicationServices.Core.Application.GetSystemVariable("TEXTSIZE"))
			Dim PromptOffRes As Intellicad.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(PromptPtsOff)
			If PromptOffRes.Status = PromptStatus.OK Then
				Dim BuffObjs As List(Of Teigha.DatabaseServices.ObjectId) = New List(Of Teigha.DatabaseServices.ObjectId)()
				Dim CurDoc As Teigha.DatabaseServices.Database = Intellicad.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
				Using DocTrans As Teigha.DatabaseServices.Transaction = CurDoc.TransactionManager.StartTransaction()
					' Buffer pieces are always written to model space, regardless of which space
					' the selected objects are in.
					Dim Curbtr As Teigha.DatabaseServices.BlockTableRecord = DocTrans.GetObject(Teigha.DatabaseServices.SymbolUtilityServices.GetBlockModelSpaceId(CurDoc), Teigha.DatabaseServices.OpenMode.ForWrite)
					Dim ObjID As Teigha.DatabaseServices.ObjectId
					For Each ObjID In PromptSset.Value.GetObjectIds()
						' GenOther.ObjPointsGetX supplies the ordered points of one object. The
						' object is opened here only to reach its Database for that call.
						Dim GetObjPnts As Teigha.Geometry.Point3dCollection = GenOther.ObjPointsGetX(CType(DocTrans.GetObject(ObjID, Teigha.DatabaseServices.OpenMode.ForRead), Teigha.DatabaseServices.Entity).Database, DocTrans, ObjID, -1.0)
						' Declared inside the object loop, so it resets for each object and no
						' band joins the last point of one object to the first of the next.
						' HasLast marks whether a previous point exists.
						Dim LastPnt As Teigha.Geometry.Point3d = Teigha.Geometry.Point3d.Origin()
						Dim HasLast As Boolean = False
						For Each CurPnt As Teigha.Geometry.Point3d In GetObjPnts
							'// BUFFER EACH PT
							Dim BuffPntLnOff As New Teigha.DatabaseServices.Polyline(2)
							Call BuffPntLnOff.SetDatabaseDefaults()
							' Two vertices that each carry bulge 1.0 make two semicircles, so the
							' closed polyline is a full circle of radius Value around CurPnt. For
							' example, point (10,5) with offset 2 gives vertices (8,5) and (12,5),
							' a circle of radius 2 centred on (10,5).
							Call BuffPntLnOff.AddVertexAt(0, New Teigha.Geometry.Point2d(CurPnt.X - PromptOffRes.Value, CurPnt.Y), 1.0, 0, 0)
							Call BuffPntLnOff.AddVertexAt(1, New Teigha.Geometry.Point2d(CurPnt.X + PromptOffRes.Value, CurPnt.Y), 1.0, 0, 0)
							BuffPntLnOff.Closed = True
							Call Curbtr.AppendEntity(BuffPntLnOff)
							Call DocTrans.AddNewlyCreatedDBObject(BuffPntLnOff, True)
							Call BuffObjs.Add(BuffPntLnOff.ObjectId())
							'// BUFFER IF NOT FIRST POINT
							If HasLast = True Then
								Dim BuffPntLnOn As New Teigha.DatabaseServices.Polyline(4)
								Call BuffPntLnOn.SetDatabaseDefaults()
								' The azimuth from LastPnt to CurPnt, turned by 270 and by 90
								' degrees, gives the two sides of the rectangle. Corners run along
								' one side and back along the other, so the outline never crosses
								' itself. For example, last (0,0) and current (10,0) with offset 2
								' give a 10 by 4 rectangle centred on the segment.
								Dim BuffAzi As Double = GenMath.AzimuthX(GenTypeDef.P3D2XYZ(LastPnt), GenTypeDef.P3D2XYZ(CurPnt))
								Call BuffPntLnOn.AddVertexAt(0, GenTypeDef.XYZ2P2D(GenMath.PntPolarX(GenTypeDef.P3D2XYZ(LastPnt), BuffAzi + 270, PromptOffRes.Value)), 0.0, 0, 0)
								Call BuffPntLnOn.AddVertexAt(1, GenTypeDef.XYZ2P2D(GenMath.PntPolarX(GenTypeDef.P3D2XYZ(CurPnt), BuffAzi + 270, PromptOffRes.Value)), 0.0, 0, 0)
								Call BuffPntLnOn.AddVertexAt(2, GenTypeDef.XYZ2P2D(GenMath.PntPolarX(GenTypeDef.P3D2XYZ(CurPnt), BuffAzi + 90, PromptOffRes.Value)), 0.0, 0, 0)
								Call BuffPntLnOn.AddVertexAt(3, GenTypeDef.XYZ2P2D(GenMath.PntPolarX(GenTypeDef.P3D2XYZ(LastPnt), BuffAzi + 90, PromptOffRes.Value)), 0.0, 0, 0)
								BuffPntLnOn.Closed = True
								Call Curbtr.AppendEntity(BuffPntLnOn)
								Call DocTrans.AddNewlyCreatedDBObject(BuffPntLnOn, True)
								Call BuffObjs.Add(BuffPntLnOn.ObjectId())
							End If
							' LastPnt and HasLast advance after each point, so the next rectangle
							' starts where this one ended.
							LastPnt = CurPnt
							HasLast = True
						Next CurPnt
					Next ObjID
					' The temporary pieces are reopened by id and collected so that
					' Region.CreateFromCurves can turn each closed polyline into its own region.
					Dim BuffOut As Teigha.DatabaseServices.DBObjectCollection = New Teigha.DatabaseServices.DBObjectCollection()
					For Each CurObjID As Teigha.DatabaseServices.ObjectId In BuffObjs
						Dim AcadObject As Teigha.DatabaseServices.Entity = DocTrans.GetObject(CurObjID, Teigha.DatabaseServices.OpenMode.ForRead)
						Call BuffOut.Add(AcadObject)
					Next CurObjID
					Dim Regions As Teigha.DatabaseServices.DBObjectCollection = Teigha.DatabaseServices.Region.CreateFromCurves(BuffOut)
					' The first region becomes the result and each other region is united into it.
					' After the union those regions are disposed, since they are never added to
					' the database.
					Dim MainRegion As Teigha.DatabaseServices.Region = Regions(0)
					Call MainRegion.SetDatabaseDefaults()
					For CurReg As Integer = 1 To Regions.Count - 1
						Call MainRegion.BooleanOperation(Teigha.DatabaseServices.BooleanOperationType.BoolUnite, Regions(CurReg))
						Call CType(Regions(CurReg), Teigha.DatabaseServices.Region).Dispose()
					Next CurReg
					Call Curbtr.AppendEntity(MainRegion)
					Call DocTrans.AddNewlyCreatedDBObject(MainRegion, True)
					' Once the union exists, the helper circles and rectangles are erased; each is
					' reopened for write because it was last opened for read.
					For Each CurObjID As Teigha.DatabaseServices.ObjectId In BuffObjs
						Dim AcadObject As Teigha.DatabaseServices.Entity = CurObjID.GetObject(Teigha.DatabaseServices.OpenMode.ForWrite)
						Call AcadObject.Erase()
					Next CurObjID
					' SupExtRegion.ToPolylines turns the united region into polylines, and these
					' are what remain in the drawing; the region itself is erased after they are
					' added.
					Dim PolyColl As Teigha.DatabaseServices.DBObjectCollection = SupExtRegion.ToPolylines(MainRegion)
					For Each CurObj As Teigha.DatabaseServices.Entity In PolyColl
						Call Curbtr.AppendEntity(CurObj)
						Call DocTrans.AddNewlyCreatedDBObject(CurObj, True)
					Next CurObj
					Call MainRegion.Erase()
					Call DocTrans.Commit()
				End Using
			End If
		End If
	End Sub
	'--------------------------------------------------------------------------------------Complement
	Public Sub Complement()
		' Adds the other part of a picked arc's circle: a clone of the arc whose start and end
		' angles are passed to AppSupport.SwapWith. Arcs sweep counter-clockwise from start to
		' end, so with the angles exchanged the clone covers the rest of the circle. For example,
		' an arc from 0 to 90 degrees becomes one from 90 round to 0, a 270-degree sweep.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		'// COMPLEMENT AN ARC - ADDS A NEW ARC TO EXISTING ARC CENTERLINE
		Dim Pmtoptions As PromptEntityOptions = New PromptEntityOptions(vbLf & "DS> Select Existing Arc:")
		Pmtoptions.SetRejectMessage(vbLf & "DS> Selection Error !")
		' Passing True with AddAllowedClass accepts Arc entities only; any other pick shows the
		' reject message.
		Pmtoptions.AddAllowedClass(GetType(Teigha.DatabaseServices.Arc), True)
		Dim PromptResult As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(Pmtoptions)
		If PromptResult.Status = PromptStatus.OK Then
			Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
				Dim CurSpc As Teigha.DatabaseServices.BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Teigha.DatabaseServices.OpenMode.ForWrite)
				' Clone makes a new, unowned Arc. It must be appended to a space before it is
				' registered with the transaction.
				Dim NewArc As Teigha.DatabaseServices.Arc = CType(CType(PromptResult.ObjectId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead), Teigha.DatabaseServices.Arc).Clone(), Teigha.DatabaseServices.Arc)
				Call AppSupport.SwapWith(NewArc.StartAngle, NewArc.EndAngle)
				Call CurSpc.AppendEntity(NewArc)
				Call Docutrans.AddNewlyCreatedDBObject(NewArc, True)
				Call Docutrans.Commit()
			End Using
		End If
	End Sub
	'--------------------------------------------------------------------------------------Concentric
	Public Sub Concentric()
		' Draws a chosen number of circles around one centre, starting at the first radius and
		' growing by a fixed step. For example, radius 5, 3 circles and a distance of 2 draw radii
		' 5, 7 and 9.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		'// CONCENTRIC DRAWING AT INTERVALS AROUND A POINT
		Dim AcadPnt As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Center Point:")
		Dim Status1stPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(AcadPnt)
		If Status1stPnt.Status = PromptStatus.OK Then
			' The base point lets the user drag the first radius out from the centre. The step
			' prompt has no base point, so it is typed or picked as two points.
			Dim PromptDis As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Radius of First:")
			PromptDis.BasePoint = Status1stPnt.Value
			PromptDis.UseBasePoint = True
			Dim PromptRadRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(PromptDis)
			If PromptRadRes.Status = PromptStatus.OK Then
				Dim PmtOptInt As PromptIntegerOptions = New Intellicad.EditorInput.PromptIntegerOptions(vbCrLf & "DS> Number of Circles:")
				Dim ResultInt As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(PmtOptInt)
				If ResultInt.Status = PromptStatus.OK Then
					Dim PmtOptDist As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Distance Between:")
					Dim PromptDisRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(PmtOptDist)
					If PromptDisRes.Status = PromptStatus.OK Then
						Dim CurRad As Double = PromptRadRes.Value
						'// SUCCESS - DRAW THAT SHIT
						Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
							' A count of zero or less skips the loop, and only an empty
							' transaction is committed.
							For CurCir As Integer = 1 To ResultInt.Value
								Call SupExtBlockRec.AddCircle(SupExtEditor.ActSpc, Status1stPnt.Value, CurRad)
								CurRad += PromptDisRes.Value
							Next CurCir
							Call Docutrans.Commit()
						End Using
					End If
				End If
			End If
		End If
	End Sub
	'--------------------------------------------------------------------------------------CoordLabel
	Public Sub CoordLabel()
		' Writes an ordinate dimension at a picked point whose text override lists X and Y, X, Y
		' and Z, or only Z, chosen by keyword. The choice is remembered under
		' ToolPac/DrwLabXyz/PriOpt.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		'// LABEL COORDINATES - EASTING AND NORTHING
		Dim PmtOptKey As PromptKeywordOptions = New PromptKeywordOptions(vbNewLine & "DS> Label Option:")
		PmtOptKey.Keywords.Add("2dimensions")
		PmtOptKey.Keywords.Add("3dimensions")
		PmtOptKey.Keywords.Add("Elevation")
		PmtOptKey.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", "DrwLabXyz", "PriOpt", "Elevation")
		Dim PmtResult As PromptResult = SupExtEditor.ActEdt.GetKeywords(PmtOptKey)
		' Cancelling the keyword prompt exits before the registry is written, so the stored
		' default changes only on a real choice.
		If PmtResult.Status <> PromptStatus.OK Then Exit Sub
		Call SupExtRegistry.RegPutValue("ToolPac", "DrwLabXyz", "PriOpt", PmtResult.StringResult)
		Dim AcadPnt As PromptPointOptions = New PromptPointOptions(vbNewLine & "DS> Coordinate Point:")
		Dim PointStat As PromptPointResult = SupExtEditor.ActEdt.GetPoint(AcadPnt)
		If PointStat.Status <> PromptStatus.OK Then Exit Sub
		Dim PromptPnt As PromptPointOptions = New PromptPointOptions(vbNewLine & "DS> Label Point:")
		' Using the coordinate point as the base point draws a rubber band from it while the label
		' position is picked.
		PromptPnt.UseBasePoint = True
		PromptPnt.BasePoint = PointStat.Value
		Dim PntStatus As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PromptPnt)
		If PntStatus.Status <> PromptStatus.OK Then Exit Sub
		Dim AcadStr As String = ""
		' The format is "F" plus the editor's decimal count; with 2 decimals, an X of 1234.5
		' prints as 1234.50.
		Dim AcadFmt As String = ("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt).ToString())
		' Only the first character of the keyword is tested. The three keywords start with 2, 3
		' and E, so each one maps to exactly one branch.
		If PmtResult.StringResult.StartsWith("2") Then
			AcadStr = String.Format("X:{0}  Y:{1}", PointStat.Value.X.ToString(AcadFmt), PointStat.Value.Y.ToString(AcadFmt))
		ElseIf PmtResult.StringResult.StartsWith("3") Then
			AcadStr = String.Format("X:{0}  Y:{1}  Z:{2}", PointStat.Value.X.ToString(AcadFmt), PointStat.Value.Y.ToString(AcadFmt), PointStat.Value.Z.ToString(AcadFmt))
		ElseIf PmtResult.StringResult.StartsWith("E") Then
			AcadStr = String.Format("Z:{0}", PointStat.Value.Z.ToString(AcadFmt))
		End If
		Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
			' AddDimOrd receives the coordinate point, the label point and the text built above.
			Call SupExtBlockRec.AddDimOrd(SupExtEditor.ActSpc, PointStat.Value, PntStatus.Value, AcadStr)
			Call Docutrans.Commit()
		End Using
	End Sub
	'--------------------------------------------------------------------------------------Fractional
	Public Sub Fractional()
		' Draws a line from the first point toward the second that stops at numerator/denominator
		' of the way. For example, (0,0) to (8,0) with 1 and 4 gives 0.25 and, if PartWayTo
		' interpolates linearly, a line to (2,0).
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		'// FRACTIONALLY DIVIDE A LINE AT USER PROMPTED PERCENT
		Dim AcadPnt As PromptPointOptions = New PromptPointOptions(vbNewLine & "DS> First Point:")
		Dim Pnt1Status As PromptPointResult = SupExtEditor.ActEdt.GetPoint(AcadPnt)
		If Pnt1Status.Status = PromptStatus.OK Then
			Dim CorPnt As PromptPointOptions = New PromptPointOptions(vbNewLine & "DS> Second Point:")
			CorPnt.BasePoint = Pnt1Status.Value
			CorPnt.UseBasePoint = True
			Dim Pnt2Result As PromptPointResult = SupExtEditor.ActEdt.GetPoint(CorPnt)
			If Pnt2Result.Status = PromptStatus.OK Then
				Dim PromptInum As PromptIntegerOptions = New PromptIntegerOptions(vbNewLine & "DS> Integer Numerator:")
				Dim PromptInRes As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(PromptInum)
				If PromptInRes.Status = PromptStatus.OK Then
					Dim PromptInden As PromptIntegerOptions = New PromptIntegerOptions(vbNewLine & "DS> Integer Denominator:")
					Dim PromptIndRes As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(PromptInden)
					If PromptIndRes.Status = PromptStatus.OK Then
						Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
							Dim FullDist As Double = SupGenMath.Distance(Pnt1Status.Value, Pnt2Result.Value, False)
							' Both integers are converted to Double, and the division goes through
							' SupGenDouble.DivideBy, which decides what a zero denominator yields.
							Dim FracPerc As Double = SupGenDouble.DivideBy(SupExtInteger.ToDouble(PromptInRes.Value), SupExtInteger.ToDouble(PromptIndRes.Value))
							Dim FracPnt As Teigha.Geometry.Point3d = SupExtPoint3d.PartWayTo(Pnt1Status.Value, Pnt2Result.Value, FracPerc)
							Call SupExtBlockRec.AddLine(SupExtEditor.ActSpc, Pnt1Status.Value, FracPnt)
							Call Docutrans.Commit()
						End Using
					End If
				End If
			End If
		End If
	End Sub
	'--------------------------------------------------------------------------------------LabelCoord
	Public Sub LabelCoord()
		' Labels a picked point with its northing (Y) above its easting (X), as the text of an
		' ordinate dimension placed at a second pick.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		'// LABEL X AND Y COORDINATES AS TEXT
		Dim PmtPnt0 As PromptPointOptions = New PromptPointOptions(vbNewLine & "DS> Coordinate Point:")
		Dim StatPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PmtPnt0)
		If StatPnt.Status = PromptStatus.OK Then
			Dim PromptPnt As PromptPointOptions = New PromptPointOptions(vbNewLine & "DS> Label Point:")
			PromptPnt.UseBasePoint = True
			PromptPnt.BasePoint = StatPnt.Value
			Dim PromptResult As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PromptPnt)
			If PromptResult.Status <> PromptStatus.OK Then
				Exit Sub
			End If
			Dim AcadStr As String = ""
			AcadStr = AcadStr & "N:" & StatPnt.Value.Y.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
			' \P is the MText paragraph break, so N and E appear on separate lines. For example,
			' point (500.25, 1200.5) with 2 decimals reads N:1200.50, then E:500.25.
			AcadStr = AcadStr & "\P"
			AcadStr = AcadStr & "E:" & StatPnt.Value.X.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
			Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
				' Unlike CoordLabel, this command places the dimension in model space opened for
				' write, not in the editor's active space.
				Call SupExtBlockRec.AddDimOrd(SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Teigha.DatabaseServices.OpenMode.ForWrite), StatPnt.Value, PromptResult.Value, AcadStr)
				Call Docutrans.Commit()
			End Using
		End If
	End Sub
	'--------------------------------------------------------------------------------------LabelDirDis
	Public Sub LabelDirDis(ByVal LabOpt As String)
		' Labels a picked segment with two MText items rotated to the segment and centred on its
		' midpoint: its direction on one side and its length on the other. LabOpt "B" selects a
		' bearing string; any other value gives a degrees-minutes-seconds angle.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		Dim EntPnts As Teigha.Geometry.Point3d
		Dim BrnPnts As Teigha.Geometry.Point3d
		Dim EndPnts As Teigha.Geometry.Point3d
		Dim BrgAng As Double
		Dim BrgDis As Double
		Dim DimPrc As Integer
		Dim StrDms As String
		Dim StrBrn As String
		Dim StrAzi As String
		Dim TxtShx As Double
		Dim EntPoly As PromptEntityOptions = New PromptEntityOptions(vbNewLine & "DS> Select Segment to Label:")
		Dim SelePoly As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(EntPoly)
		If SelePoly.Status = PromptStatus.OK Then
			' Three object snaps from the pick give a point on the segment, then the segment's
			' midpoint and one of its endpoints.
			EntPnts = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, SelePoly.PickedPoint, "_nea", True)
			BrnPnts = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, EntPnts, "_mid", True)
			EndPnts = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, EntPnts, "_end", True)
			' Moving from the endpoint toward the midpoint for twice their separation reaches the
			' opposite end, taking PntPolar as a polar offset. For example, endpoint (0,0) and
			' midpoint (3,4) are 5 apart, so PerPnts lands 10 units along that azimuth at (6,8),
			' and BrgDis becomes 10, the full segment length.
			Dim PerPnts As Teigha.Geometry.Point3d = SupGenMath.PntPolar(EndPnts, SupGenMath.Azimuth(EndPnts, BrnPnts), (SupGenMath.Distance(EndPnts, BrnPnts, False) * 2), Double.MinValue)
			' The direction runs from the far end back to the snapped endpoint, so which end the
			' endpoint snap lands on decides the sense of the bearing.
			BrgAng = SupGenMath.Azimuth(PerPnts, EndPnts)
			BrgDis = SupGenMath.Distance(PerPnts, EndPnts, False)
			DimPrc = SupExtEditor.Decimals(SupExtEditor.ActEdt)
			StrDms = SupGenFormat.FmtDmsAng(BrgAng, 0)
			StrBrn = SupGenFormat.FmtBearing(BrgAng, 0, 0)
			' StrAzi holds the length text, formatted with the editor's decimals.
			StrAzi = BrgDis.ToString("F" & DimPrc)
			TxtShx = Intellicad.ApplicationServices.Core.Application.GetSystemVariable("TEXTSIZE")
			Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
				Dim CurSpc As Teigha.DatabaseServices.BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Teigha.DatabaseServices.OpenMode.ForWrite)
				' Both labels sit 0.35 text heights off the midpoint, one at azimuth plus 270 and
				' one at plus 90. The first is attached at bottom centre and the second at top
				' centre.
				Call SupExtBlockRec.AddMtext(CurSpc, SupGenMath.PntPolar(BrnPnts, (BrgAng + 270), (TxtShx * 0.35), Double.MinValue), SupGenMath.AngleMath(PerPnts, EndPnts), Teigha.DatabaseServices.AttachmentPoint.BottomCenter, IIf(LabOpt = "B", StrBrn, StrDms))
				Call SupExtBlockRec.AddMtext(CurSpc, SupGenMath.PntPolar(BrnPnts, (BrgAng + 90), (TxtShx * 0.35), Double.MinValue), SupGenMath.AngleMath(PerPnts, EndPnts), Teigha.DatabaseServices.AttachmentPoint.TopCenter, StrAzi)
				Call Docutrans.Commit()
			End Using
		End If
	End Sub
	'--------------------------------------------------------------------------------------LabelDisObj
	Public Sub LabelDisObj()
		' For each linear object, dimensions from the picked point to the closest point on the
		' object, extended if needed. The first line of text is the distance along the object to
		' that foot, measured to the nearest end when the foot lies beyond it; "<>" on the second
		' line is the measured offset.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		'// LABEL DISTANCE TO OBJECT - PUT/GET POINT FROM, SELECT POLYLINE, NORMAL DISTANCE TO
		Dim AcadPnt As PromptPointOptions = New PromptPointOptions(vbNewLine & "DS> Point to measure from:")
		Dim StatusPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(AcadPnt)
		If StatusPnt.Status <> PromptStatus.OK Then Exit Sub
		Dim SelFltrTyp As List(Of Teigha.DatabaseServices.TypedValue) = New List(Of Teigha.DatabaseServices.TypedValue)
		SelFltrTyp.Add(New Teigha.DatabaseServices.TypedValue(CInt(Teigha.DatabaseServices.DxfCode.Start), "*"))
		Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Linear Objects ...", True)
		Dim PromptFltr As Intellicad.EditorInput.SelectionFilter = New Intellicad.EditorInput.SelectionFilter(SelFltrTyp.ToArray())
		Dim PromptSset As Intellicad.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(PromptFltr)
		If PromptSset.Status = PromptStatus.OK Then
			Dim SseObjID As List(Of Teigha.DatabaseServices.ObjectId) = New List(Of Teigha.DatabaseServices.ObjectId)(PromptSset.Value.GetObjectIds())
			Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
				For Each CurObjID As Teigha.DatabaseServices.ObjectId In SseObjID
					Dim CurEnt As Teigha.DatabaseServices.Entity = CurObjID.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
					If SupExtEntity.IsLinear(CurEnt) = True Then
						Dim CurCur As Teigha.DatabaseServices.Curve = CurEnt
						' With extend True, the foot may fall on the curve's extension beyond an
						' end. The inner call without extension clamps that foot back onto the
						' curve, so GetDistAtPoint receives a point that actually lies on it.
						Dim OfsPnt As Teigha.Geometry.Point3d = CurCur.GetClosestPointTo(StatusPnt.Value, True)
						Dim OfsDis As Double = CurCur.GetDistAtPoint(CurCur.GetClosestPointTo(OfsPnt, False))
						' The D value is fixed at three decimals with group separators by the N3
						' format, independent of the editor's decimal setting used elsewhere.
						Dim StrAli As String = "D:" & OfsDis.ToString("N3") & "\PO:<>"
						Dim DimAli As Teigha.DatabaseServices.AlignedDimension = SupExtBlockRec.AddDimAli(SupExtEditor.ActSpc, StatusPnt.Value, OfsPnt, StrAli)
						' Dimse1 and Dimse2 suppress both extension lines, so only the dimension
						' line and text show.
						DimAli.Dimse1 = True
						DimAli.Dimse2 = True
					Else
						' A non-linear object is reported by its id string and skipped; the loop
						' continues with the remaining objects.
						Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Object [" & SupExtObjectId.AsString(CurObjID) & "] Not Linear !!!", True)
					End If
				Next CurObjID
				Call Docutrans.Commit()
			End Using
		End If
	End Sub
	'--------------------------------------------------------------------------------------LabelDisOff
	Public Sub LabelDisOff()
		'// LABEL DISTANCE FROM/AT OFFSET - SELECT POLYLINE, SELECT NODE, NORMAL DISTANCE
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		' Dimensions the offset from each selected block insertion or point to one picked linear
		' object, and labels it with the distance along the object to the foot, as LabelDisObj
		' does.
		Dim EntPoly As PromptEntityOptions = New PromptEntityOptions(vbNewLine & "DS> Select Linear Object:")
		Dim SelePoly As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(EntPoly)
		If SelePoly.Status <> PromptStatus.OK Then Exit Sub
		Dim SelFilter As List(Of Teigha.DatabaseServices.TypedValue) = New List(Of Teigha.DatabaseServices.TypedValue)
		' The filter admits only INSERT and POINT entities, so each selected object is a
		' BlockReference or a DBPoint and supplies a position below.
		SelFilter.Add(New Teigha.DatabaseServices.TypedValue(CInt(Teigha.DatabaseServices.DxfCode.Start), "INSERT,POINT"))
		Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Nodal Objects ...", True)
		Dim SelePnts As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New Intellicad.EditorInput.SelectionFilter(SelFilter.ToArray))
		If SelePnts.Status <> PromptStatus.OK Then Exit Sub
		'// SUCCESS - DO YA THANG
		Dim SseObjID As List(Of Teigha.DatabaseServices.ObjectId) = New List(Of Teigha.DatabaseServices.ObjectId)(SelePnts.Value.GetObjectIds())
		Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
			Dim CurEnt As Teigha.DatabaseServices.Entity = SelePoly.ObjectId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
			' The curve is checked only after both selections are made. If it is not linear, the
			' nodes are ignored and a message is shown, but the empty transaction still commits.
			If SupExtEntity.IsLinear(CurEnt) = True Then
				Dim CurCur As Teigha.DatabaseServices.Curve = CurEnt
				For Each CurObjID As Teigha.DatabaseServices.ObjectId In SseObjID
					' PntPick starts as a default Point3d and is replaced by the insertion point
					' or point position; SupExtPoint3d.IsValid then decides whether a dimension is
					' drawn.
					Dim PntPick As Teigha.Geometry.Point3d = Nothing
					Dim CurObj As Teigha.DatabaseServices.Entity = CurObjID.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
					If TypeOf CurObj Is Teigha.DatabaseServices.BlockReference Then
						PntPick = CType(CurObj, Teigha.DatabaseServices.BlockReference).Position
					ElseIf TypeOf CurObj Is Teigha.DatabaseServices.DBPoint Then
						PntPick = CType(CurObj, Teigha.DatabaseServices.DBPoint).Position
					End If
					If SupExtPoint3d.IsValid(PntPick) = True Then
						Dim OfsPnt As Teigha.Geometry.Point3d = CurCur.GetClosestPointTo(PntPick, True)
						Dim OfsDis As Double = CurCur.GetDistAtPoint(CurCur.GetClosestPointTo(OfsPnt, False))
						Dim StrAli As String = "D:" & OfsDis.ToString("N3") & "\PO:<>"
						Dim DimAli As Teigha.DatabaseServices.AlignedDimension = SupExtBlockRec.AddDimAli(SupExtEditor.ActSpc, PntPick, OfsPnt, StrAli)
						DimAli.Dimse1 = True
						DimAli.Dimse2 = True
					End If
				Next CurObjID
			Else
				Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Object Not Linear !!!", True)
			End If
			Call Docutrans.Commit()
		End Using
	End Sub
	'--------------------------------------------------------------------------------------LabelDistance
	Public Sub LabelDistance()
		' Places an aligned dimension across the full length of one picked segment with both
		' dimension lines and both extension lines suppressed, so only its measured text shows.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		'// LABEL SINGLE SEGMENT DISTANCE - SAME LEVEL AND SIZE AS SELECTION
		Dim DimTad As Integer = Intellicad.ApplicationServices.Core.Application.GetSystemVariable("DIMTAD")
		' The current DIMTAD is echoed as a hint; the dimension's text placement is later copied
		' from the database's Dimtad.
		Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> DIMTAD 1=Above, 4=Below, Current=" & DimTad, True)
		Dim EntPoly As PromptEntityOptions = New PromptEntityOptions(vbLf & "DS> Select Segment to Label:")
		EntPoly.SetRejectMessage(vbLf & "DS> Selection Error !")
		EntPoly.AddAllowedClass(GetType(Teigha.DatabaseServices.Line), True)
		EntPoly.AddAllowedClass(GetType(Teigha.DatabaseServices.Polyline), True)
		EntPoly.AddAllowedClass(GetType(Teigha.DatabaseServices.Polyline2d), True)
		EntPoly.AddAllowedClass(GetType(Teigha.DatabaseServices.Polyline3d), True)
		Dim SelePoly As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(EntPoly)
		If SelePoly.Status = PromptStatus.OK Then
			' Snapping the pick to END and MID gives one end and the midpoint. PartWayTo with
			' factor 2 doubles the end-to-mid vector to reach the other end; for example, end
			' (0,0) and mid (5,0) give (10,0).
			Dim EntPnts As Teigha.Geometry.Point3d = SupExtEditor.ActEdt.Snap("_END", SelePoly.PickedPoint)
			Dim BrnPnts As Teigha.Geometry.Point3d = SupExtEditor.ActEdt.Snap("_MID", SelePoly.PickedPoint)
			Dim PerPnts As Teigha.Geometry.Point3d = SupExtPoint3d.PartWayTo(EntPnts, BrnPnts, 2)
			Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
				' The text "<>" keeps the measured value as the label.
				Dim LabDims As Teigha.DatabaseServices.AlignedDimension = SupExtBlockRec.AddDimAli(SupExtEditor.ActSpc, EntPnts, PerPnts, "<>")
				LabDims.Dimsd1 = True
				LabDims.Dimsd2 = True
				LabDims.Dimse1 = True
				LabDims.Dimse2 = True
				' With Dimtih and Dimtoh False, the text stays aligned with the dimension line
				' whether it sits inside or outside the extension lines.
				LabDims.Dimtih = False
				LabDims.Dimtoh = False
				LabDims.Dimtad = SupExtDatabase.ActDbs.Dimtad
				Call Docutrans.Commit()
			End Using
		End If
	End Sub
	'--------------------------------------------------------------------------------------LeaderBasic
	Public Sub LeaderBasic()
		' Draws a multileader from the start point to the end point, with no text.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		'// BASIC LEADER DRAWING
		Dim StrMsg As String = "DS> Leader Start Point:"
		Dim PntAbs As PromptPointOptions = New PromptPointOptions(vbNewLine & StrMsg)
		Dim StatPnt1 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PntAbs)
		If StatPnt1.Status <> PromptStatus.OK Then Exit Sub
		StrMsg = "DS> Leader End Point:"
		Dim CorPnt1 As Intellicad.EditorInput.PromptPointOptions = New Intellicad.EditorInput.PromptPointOptions(vbNewLine & StrMsg)
		CorPnt1.UseBasePoint = True
		CorPnt1.BasePoint = StatPnt1.Value
		Dim StatPnt2 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(CorPnt1)
		If StatPnt2.Status <> PromptStatus.OK Then Exit Sub
		Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
			Call SupExtBlockRec.AddMleader(SupExtEditor.ActSpc, StatPnt1.Value, StatPnt2.Value, "")
			Call Docutrans.Commit()
		End Using
	End Sub
	'--------------------------------------------------------------------------------------LeaderCoordAdd
	Public Sub LeaderCoordAdd()
		' Adds a multileader from a picked point to a label point. Its text gives the point's X
		' and Y with prefixes stored under ToolPac/AppGenSet: LeaPrx for X and LeaPry for Y.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		'// LEADER LABEL COORDINATES
		Dim CurPnt0 As PromptPointOptions = New PromptPointOptions(vbNewLine & "DS> Coordinate Point:")
		Dim StatPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(CurPnt0)
		If StatPnt.Status = PromptStatus.OK Then
			Dim CurPnt1 As PromptPointOptions = New PromptPointOptions(vbNewLine & "DS> Label Point:")
			CurPnt1.UseBasePoint = True
			CurPnt1.BasePoint = StatPnt.Value
			Dim StatPnt1 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(CurPnt1)
			If StatPnt1.Status = PromptStatus.OK Then
				'// CREATE AND FORMAT COORDINATE STRING
				Dim AcadStr As String = ""
				Dim PrxStr As String = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "LeaPrx", "E:")
				Dim PryStr As String = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "LeaPry", "N:")
				' When the Y prefix starts with N and the X prefix starts with E, the northing is
				' written first; any other pair writes X first. With the fallbacks "E:" and "N:"
				' and 2 decimals, point (100, 250) gives N:250.00 above E:100.00.
				If PryStr.StartsWith("N") = True AndAlso PrxStr.StartsWith("E") = True Then
					AcadStr = AcadStr & PryStr & StatPnt.Value.Y.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
					AcadStr = AcadStr & "\P"
					AcadStr = AcadStr & PrxStr & StatPnt.Value.X.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
				Else
					AcadStr = AcadStr & PrxStr & StatPnt.Value.X.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
					AcadStr = AcadStr & "\P"
					AcadStr = AcadStr & PryStr & StatPnt.Value.Y.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
				End If
				'// PUT COORDINATE STRING ON DRAWING
				Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
					Call SupExtBlockRec.AddMleader(SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Teigha.DatabaseServices.OpenMode.ForWrite), StatPnt.Value, StatPnt1.Value, AcadStr)
					Call Docutrans.Commit()
				End Using
			End If
		End If
	End Sub
	'--------------------------------------------------------------------------------------LeaderCoordUpd
	Public Sub LeaderCoordUpd()
		' Rewrites the text of selected ordinate dimensions, leaders and multileaders with the
		' coordinates of their anchor points, using the same prefixes and ordering rule as
		' LeaderCoordAdd.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		'// LEADER UPDATE COORDINATES
		Dim SelFltrTyp As List(Of Teigha.DatabaseServices.TypedValue) = New List(Of Teigha.DatabaseServices.TypedValue)
		SelFltrTyp.Add(New Teigha.DatabaseServices.TypedValue(CInt(Teigha.DatabaseServices.DxfCode.Start), "DIMENSION,LEADER,MULTILEADER"))
		Dim CurSset As Intellicad.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New Intellicad.EditorInput.SelectionFilter(SelFltrTyp.ToArray))
		'// EVALUATE STATUS
		If CurSset.Status = PromptStatus.OK Then
			Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
				'// EVALUATE EACH OBJECT ID
				Dim SseObjID As Teigha.DatabaseServices.ObjectId
				For Each SseObjID In CurSset.Value.GetObjectIds
					Dim CurPnt As Teigha.Geometry.Point3d = Nothing
					' Each entity is opened for write because SetText changes it in place; the
					' single commit after the loop saves all the edits together.
					Dim CurEnt As Teigha.DatabaseServices.Entity = SseObjID.GetObject(Teigha.DatabaseServices.OpenMode.ForWrite)
					If TypeOf CurEnt Is Teigha.DatabaseServices.Dimension Then
						Dim CurDim As Teigha.DatabaseServices.Dimension = CurEnt
						' Among dimensions, only ordinate dimensions supply an anchor, their
						' Origin; dimensions of other types are skipped unchanged.
						If TypeOf CurDim Is Teigha.DatabaseServices.OrdinateDimension Then
							CurPnt = CType(CurDim, Teigha.DatabaseServices.OrdinateDimension).Origin
						Else
							Continue For
						End If
					ElseIf TypeOf CurEnt Is Teigha.DatabaseServices.Leader Then
						CurPnt = CType(CurEnt, Teigha.DatabaseServices.Curve).StartPoint
					ElseIf TypeOf CurEnt Is Teigha.DatabaseServices.MLeader Then
						CurPnt = CType(CurEnt, Teigha.DatabaseServices.MLeader).GetFirstVertex(0)
					End If
					'// CREATE AND FORMAT COORDINATE STRING
					Dim AcadStr As String = ""
					Dim PrxStr As String = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "LeaPrx", "E:")
					Dim PryStr As String = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "LeaPry", "N:")
					If PryStr.StartsWith("N") = True AndAlso PrxStr.StartsWith("E") = True Then
						AcadStr = AcadStr & PryStr & CurPnt.Y.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
						AcadStr = AcadStr & "\P"
						AcadStr = AcadStr & PrxStr & CurPnt.X.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
					Else
						AcadStr = AcadStr & PrxStr & CurPnt.X.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
						AcadStr = AcadStr & "\P"
						AcadStr = AcadStr & PryStr & CurPnt.Y.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
					End If
					Call SupExtEntity.SetText(CurEnt, AcadStr)
				Next SseObjID
				Call Docutrans.Commit()
			End Using
		End If
	End Sub
	'--------------------------------------------------------------------------------------LeaderDist
	Public Sub LeaderDist()
		' Labels a segment's full length on a multileader drawn from the pick point to a label
		' point. The length comes from the same snap-and-double steps used in LabelDirDis.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		'// LABEL SEGMENT DISTANCE - SELECT SEGMENT, PICK LABEL POINT, GET OFFSET VECTOR DISTANCE
		Dim EntPoly As PromptEntityOptions = New PromptEntityOptions(vbNewLine & "DS> Select Segment to Label:")
		Dim SelePoly As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(EntPoly)
		If SelePoly.Status <> PromptStatus.OK Then Exit Sub
		Dim CurPnt As PromptPointOptions = New PromptPointOptions(vbNewLine & "DS> Label Point:")
		CurPnt.UseBasePoint = True
		CurPnt.BasePoint = SelePoly.PickedPoint
		Dim PntStat As PromptPointResult = SupExtEditor.ActEdt.GetPoint(CurPnt)
		If PntStat.Status <> PromptStatus.OK Then Exit Sub
		' The snaps are taken from the original pick after the label point has been chosen; the
		' label point only positions the leader text.
		Dim EntPnts As Teigha.Geometry.Point3d = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, SelePoly.PickedPoint, "_nea", True)
		Dim BrnPnts As Teigha.Geometry.Point3d = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, EntPnts, "_mid", True)
		Dim OfsPnt As Teigha.Geometry.Point3d = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, EntPnts, "_end", True)
		' OfsPnt holds the snapped endpoint, and twice its distance to the midpoint reaches the
		' other end, so OfsDis is the segment length. For example, end (2,2) and mid (2,7) give
		' 10.
		Dim PerPnts As Teigha.Geometry.Point3d = SupGenMath.PntPolar(OfsPnt, SupGenMath.Azimuth(OfsPnt, BrnPnts), (SupGenMath.Distance(OfsPnt, BrnPnts, False) * 2), Double.MinValue)
		Dim OfsDis As Double = SupGenMath.Distance(PerPnts, OfsPnt, False)
		Dim StrOfs As String = OfsDis.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
		Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
			Call SupExtBlockRec.AddMleader(SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Teigha.DatabaseServices.OpenMode.ForWrite), SelePoly.PickedPoint, PntStat.Value, StrOfs)
			Call Docutrans.Commit()
		End Using
	End Sub
	'--------------------------------------------------------------------------------------LeaderSplined
	Public Sub LeaderSplined()
		' Uses the same prompts as LeaderText. After the multileader is created, its leader line
		' type is switched to spline within the same transaction, before the commit.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		'// LEADER SPLINED WITH TEXT
		Dim PmtBegPnt As PromptPointOptions = New PromptPointOptions(vbNewLine & "DS> Begin Point:")
		Dim StrBegPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PmtBegPnt)
		If StrBegPnt.Status <> PromptStatus.OK Then Exit Sub
		Dim PmtEndPnt As PromptPointOptions = New PromptPointOptions(vbNewLine & "DS> End Point:")
		PmtEndPnt.UseBasePoint = True
		PmtEndPnt.BasePoint = StrBegPnt.Value
		Dim StrEndPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PmtEndPnt)
		If StrEndPnt.Status <> PromptStatus.OK Then Exit Sub
		Dim PmtStrLeader As PromptStringOptions = New PromptStringOptions(vbNewLine & "DS> Leader Text:")
		Dim StrTxtStr As PromptResult = SupExtEditor.ActEdt.GetString(PmtStrLeader)
		' Any OK reply, including an empty one, produces a leader; only a non-OK status stops the
		' command.
		If StrTxtStr.Status = PromptStatus.OK Then
			Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
				Dim CurLead As Teigha.DatabaseServices.MLeader = SupExtBlockRec.AddMleader(SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Teigha.DatabaseServices.OpenMode.ForWrite), StrBegPnt.Value, StrEndPnt.Value, StrTxtStr.StringResult)
				CurLead.LeaderLineType = Teigha.DatabaseServices.LeaderType.SplineLeader
				Call Docutrans.Commit()
			End Using
		End If
	End Sub
	'--------------------------------------------------------------------------------------LeaderText
	Public Sub LeaderText()
		' Draws a straight multileader between two picks, carrying text typed by the user. The
		' text prompt comes last, so cancelling it after the points are picked discards the
		' leader.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		'// SETUP LEADER TEXT
		Dim PmtBegPnt As PromptPointOptions = New PromptPointOptions(vbNewLine & "DS> Leader Start Point:")
		Dim LeaBegPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PmtBegPnt)
		If LeaBegPnt.Status <> PromptStatus.OK Then Exit Sub
		Dim PmtEndPnt As PromptPointOptions = New PromptPointOptions(vbNewLine & "DS> Leader End Point:")
		PmtEndPnt.UseBasePoint = True
		PmtEndPnt.BasePoint = LeaBegPnt.Value
		Dim LeaEndPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PmtEndPnt)
		If LeaEndPnt.Status <> PromptStatus.OK Then Exit Sub
		Dim PmtStrLeader As PromptStringOptions = New PromptStringOptions(vbNewLine & "DS> Leader Text:")
		Dim StrTxtStr As PromptResult = SupExtEditor.ActEdt.GetString(PmtStrLeader)
		If StrTxtStr.Status = PromptStatus.OK Then
			Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
				Call SupExtBlockRec.AddMleader(SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Teigha.DatabaseServices.OpenMode.ForWrite), LeaBegPnt.Value, LeaEndPnt.Value, StrTxtStr.StringResult)
				Call Docutrans.Commit()
			End Using
		End If
	End Sub
	'--------------------------------------------------------------------------------------PointsAtPerc
	Public Sub PointsAtPerc()
		' Repeatedly asks for a percentage along one picked linear object and drops a point there,
		' echoing its coordinates. The loop ends when the percentage prompt returns any status
		' other than OK.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		Dim EntPoly As PromptEntityOptions = New PromptEntityOptions(vbNewLine & "DS> Select Linear Object:")
		Dim SelePoly As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(EntPoly)
		If SelePoly.Status = PromptStatus.OK Then
			Dim DoneFlag As Boolean = False
			While DoneFlag = False
				Dim PrmPntPrc As PromptDoubleOptions = New PromptDoubleOptions(vbNewLine & "DS> Percent Distance (0.0 to 100.0):")
				' AllowNone lets a bare Enter return a non-OK status, which sets DoneFlag and ends
				' the loop.
				PrmPntPrc.AllowNone = True
				Dim StaPntPrc As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PrmPntPrc)
				If StaPntPrc.Status = PromptStatus.OK Then
					' Each percentage runs in its own transaction and reopens the entity, so
					' points already placed stay committed even if a later entry fails.
					Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
						Dim SelEnt As Teigha.DatabaseServices.Entity = SelePoly.ObjectId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
						' A non-linear pick is not reported; the loop keeps prompting but adds
						' nothing.
						If SupExtEntity.IsLinear(SelEnt) = True Then
							' The percentage becomes a fraction, so 25 turns into 0.25.
							' Out-of-range values are left to SupExtCurve.PointAtPerc, and an
							' invalid result is skipped silently.
							Dim CurPnt As Teigha.Geometry.Point3d = SupExtCurve.PointAtPerc(SelEnt, (StaPntPrc.Value / 100), True)
							If SupExtPoint3d.IsValid(CurPnt) = True Then
								Call SupExtBlockRec.AddPoint(SupExtEditor.ActSpc, CurPnt)
								Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Point At: " & SupExtPoint3d.ToStringXYZ(CurPnt, ""), True)
							End If
						End If
						Call Docutrans.Commit()
					End Using
				Else
					DoneFlag = True
				End If
			End While
		End If
	End Sub
	'--------------------------------------------------------------------------------------ShrinkPoints
	Public Sub ShrinkPoints()
		' Wraps a set of picked nodal objects in a closed polyline by walking around them. The
		' walk starts from the point with the smallest X and repeatedly steps to the candidate
		' with the smallest angle until it returns to the start or runs out of candidates.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		'//routine to find smallest polygonal area of interest surrounding a point set
		Dim PmtTyp(0) As Short : Dim PmtVal(0) As String : PmtTyp(0) = 0 : PmtVal(0) = GenOther.ObjPointsNodal()
		Dim PntColObj As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Nodal Objects to Process ...", PmtTyp, PmtVal)
		Dim PntXYZFnd As GenTypeDef.PointXYZ = Nothing
		If PntColObj.Count > 0 Then
			Dim ObjPts As List(Of GenTypeDef.PointXYZ) : Dim PntColXyz(PntColObj.Count - 1) As GenTypeDef.PointXYZ
			Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating Nodes: ", PntColObj.Count)
			Dim SdlX As Double = Double.MaxValue
			For NewInx As Long = 0 To PntColObj.Count - 1
				' Only the first point returned for each object is used as its location. The same
				' pass tracks the smallest X, and that point becomes the start of the walk.
				ObjPts = GenOther.ObjPointsGetX(PntColObj(NewInx), -1.0)
				PntColXyz(NewInx) = ObjPts(0)
				If ObjPts(0).X < SdlX Then SdlX = ObjPts(0).X : PntXYZFnd = ObjPts(0)
				Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
			Next
			Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
			Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing ... Please Wait", True)
			Dim FndRes As Boolean = False : Dim PntResPto As New List(Of GenTypeDef.PointXYZ) : Call PntResPto.Add(PntXYZFnd)
			' The first reference point is placed one unit from the start with PntPolarX at
			' direction 0, giving the first angle test a fixed baseline; after that, the reference
			' is the previous vertex.
			Dim PntRef As GenTypeDef.PointXYZ = GenMath.PntPolarX(PntResPto(PntResPto.Count - 1), 0, 1) : Dim PntIdx As Long = 0
			While FndRes = False : PntIdx = -1 : Dim MinAng As Double = 360.0 : Dim NewAng As Double
				For PtoIdx As Long = 0 To PntColXyz.Length - 1
					' Candidates equal to the current vertex or to the reference within 1e-8 are
					' skipped, which also drops duplicates of those two points.
					If GenMath.PntEqualX(PntColXyz(PtoIdx), PntResPto(PntResPto.Count - 1), False, 1.0E-8) = False AndAlso GenMath.PntEqualX(PntColXyz(PtoIdx), PntRef, False, 1.0E-8) = False Then
						' Angle3P is evaluated for the current vertex, the reference and the
						' candidate, and the lowest value wins. Because the test is strictly less
						' than, ties keep the earlier index.
						NewAng = SupGenMath.Angle3P(GenTypeDef.XYZ2P3D(PntResPto(PntResPto.Count - 1)), GenTypeDef.XYZ2P3D(PntRef), GenTypeDef.XYZ2P3D(PntColXyz(PtoIdx)), True)
						If NewAng < MinAng Then MinAng = NewAng : PntIdx = PtoIdx
					End If
				Next
				If PntIdx > -1 Then
					' Reaching a point equal to the first vertex closes the walk. Otherwise, the
					' current vertex becomes the reference and the chosen point is appended. If no
					' candidate remains, PntIdx stays -1 and the walk stops with the vertices
					' found so far.
					If GenMath.PntEqualX(PntColXyz(PntIdx), PntResPto(0), True, 1.0E-8) = False Then
						PntRef = PntResPto(PntResPto.Count - 1) : Call PntResPto.Add(PntColXyz(PntIdx))
					Else
						FndRes = True
					End If
				Else
					FndRes = True
				End If
			End While
			' With fewer than two vertices, for example when there is only one distinct point,
			' nothing is created.
			If PntResPto.Count < 2 Then Exit Sub
			Dim NewPlu As New GenTypeDef.DsPolylineX
			NewPlu.Layer = SupExtEditor.ActiveLayer : NewPlu.Color = SupExtEditor.ActiveColor
			' The polyline record is sized to the vertex count, filled and closed, then added to
			' model space on the active layer and color through GenOther.PolyAddX.
			Call GenPolyline.PolylineResizeX(NewPlu, PntResPto.Count, True) : NewPlu.VtxPts = PntResPto.ToArray : NewPlu.Closed = True
			Call GenOther.PolyAddX("Model", NewPlu)
		End If
	End Sub
	'--------------------------------------------------------------------------------------Traverse
	Public Sub Traverse()
		' Draws a traverse interactively. From a start point, each typed or picked distance adds a
		' leg along the current heading, and keywords change the heading, undo a leg or close the
		' figure. The finished path is saved as a polyline unless the user cancels.
		Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
		Dim PmtPnts As PromptPointOptions = New PromptPointOptions(vbNewLine & "DS> Starting Point:")
		Dim PntOrig As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PmtPnts)
		If PntOrig.Status <> PromptStatus.OK Then Exit Sub
		' TraDrg is an azimuth in degrees measured clockwise from north, as the North 0, East 90,
		' South 180 and West 270 cases below set it.
		Dim TraDrg As Double = 0.0 ' initial heading
		' TraDir records how the loop ended: -1 (cancel) saves nothing, 0 (Enter or another non-OK
		' status) saves an open polyline, and 1 (Close) saves a closed one.
		Dim TraDir As Integer = -1 ' default action
		Dim DoneFlg As Boolean = False ' not done
		Dim CurPnt As Teigha.Geometry.Point3d = PntOrig.Value
		' DrawPointer marks the current point and heading on screen; it is redrawn at the end of
		' every loop pass.
		Call SupExtEditor.DrawPointer(SupExtEditor.ActEdt, CurPnt, TraDrg, 10)
		Dim TraCol As New List(Of Teigha.Geometry.Point3d) : Call TraCol.Add(CurPnt)
		Using Docutrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
			While DoneFlg = False ' LOOP UNTIL FINISHED
				Dim TraDis As PromptDistanceOptions = New PromptDistanceOptions(vbNewLine & "DS> Enter Distance or :")
				TraDis.Keywords.Add("Angle") : TraDis.Keywords.Add("Close") : TraDis.Keywords.Add("Flip") : TraDis.Keywords.Add("Left") : TraDis.Keywords.Add("Right")
				TraDis.Keywords.Add("North") : TraDis.Keywords.Add("South") : TraDis.Keywords.Add("East") : TraDis.Keywords.Add("West")
				' Undo is offered only when at least one leg exists, so removing a point never
				' empties the list and CurPnt always has a point to fall back to.
				If TraCol.Count > 1 Then TraDis.Keywords.Add("Undo")
				TraDis.AllowNone = True : Dim TraRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(TraDis)
				' After each answer the preview is cleared and every leg redrawn, since DrawClear
				' removes everything drawn so far.
				Call SupExtEditor.DrawClear(SupExtEditor.ActEdt)
				If TraCol.Count > 1 Then
					For CutLin As Integer = 0 To TraCol.Count - 2 : Call SupExtEditor.DrawLine(SupExtEditor.ActEdt, TraCol(CutLin + 0), TraCol(CutLin + 1), 1) : Next
				End If
				If TraRes.Status = PromptStatus.Keyword Then ' TEST FOR KEYWORD
					Select Case TraRes.StringResult.ToUpper()
						Case Is = "ANGLE" ' NEED ANGLE
							Dim AziAng As PromptAngleOptions = New PromptAngleOptions(vbNewLine & "DS> Enter or Pick Two Points for New Angle Direction:")
							AziAng.BasePoint = CurPnt : AziAng.UseBasePoint = True
							Dim AziRes As PromptDoubleResult = SupExtEditor.ActEdt.GetAngle(AziAng)
							' GetAngle returns a math angle, which is converted to an azimuth for
							' TraDrg; if the angle prompt is cancelled, the old heading is kept.
							If AziRes.Status = PromptStatus.OK Then TraDrg = SupGenMath.Math2Azimuth(AziRes.Value) ' MATH TO AZIMUTH
						Case Is = "CLOSE"
							DoneFlg = True : TraDir = 1 ' SET DEFAULTS
						Case Is = "EAST"
							TraDrg = 90.0
						Case Is = "FLIP"
							' Relative turns can leave the heading outside 0 to 360; the check
							' after the Select brings it back into range.
							TraDrg = TraDrg + 180
						Case Is = "LEFT"
							TraDrg = TraDrg - 90
						Case Is = "NORTH"
							TraDrg = 0.0
						Case Is = "RIGHT"
							TraDrg = TraDrg + 90
						Case Is = "SOUTH"
							TraDrg = 180.0
						Case Is = "UNDO"
							If TraCol.Count > 0 Then
								TraCol.RemoveAt(TraCol.Count - 1) : CurPnt = TraCol(TraCol.Count - 1) : Call SupExtEditor.DrawClear(SupExtEditor.ActEdt)
								If TraCol.Count > 1 Then
									For CutLin As Integer = 0 To TraCol.Count - 2 : Call SupExtEditor.DrawLine(SupExtEditor.ActEdt, TraCol(CutLin + 0), TraCol(CutLin + 1), 1) : Next
								End If
							End If
						Case Is = "WEST"
							TraDrg = 270.0
					End Select ' MATH CHECK
					If DoneFlg = False Then
						' For example, heading 0 turned Left becomes -90 and is stored as 270;
						' from 270, two Right turns give 360 and then 450, which is stored as 90.
						If TraDrg < 0.0 Then TraDrg = 360.0 - System.Math.Abs(TraDrg) Else If TraDrg > 360 Then TraDrg = TraDrg - 360
					End If
				ElseIf TraRes.Status = PromptStatus.OK Then : Dim TraDst As Double = TraRes.Value ' GET DISTANCE AND NEW POINT
					' The new point lies the given distance along TraDrg from the current point.
					' It is drawn in the preview and appended, and becomes the start of the next
					' leg.
					Dim NewPnt As Teigha.Geometry.Point3d = SupGenMath.PntPolar(CurPnt, TraDrg, TraDst, Double.MinValue) ' CALC NEW POINT
					Call SupExtEditor.DrawLine(SupExtEditor.ActEdt, CurPnt, NewPnt, 1) ' UPDATE DISPLAY
					Call TraCol.Add(NewPnt) : CurPnt = NewPnt
				ElseIf TraRes.Status = PromptStatus.Cancel Then : DoneFlg = True : TraDir = -1 ' SET DEFAULTS
				Else : DoneFlg = True : TraDir = 0 ' SET DEFAULTS
				End If
				Call SupExtEditor.DrawPointer(SupExtEditor.ActEdt, CurPnt, TraDrg, 10)
			End While
			' At least one leg is needed to save. The polyline is written in a nested transaction
			' that commits before the outer one does.
			If TraDir > -1 AndAlso TraCol.Count > 1 Then ' STORE TRAVERSE AS POLYLINE
				Dim PntNew As Teigha.DatabaseServices.ObjectId = Teigha.DatabaseServices.ObjectId.Null
				Using NewTrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
					Dim BtrSpace As Teigha.DatabaseServices.BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Teigha.DatabaseServices.OpenMode.ForWrite)
					Using TheLine As New Teigha.DatabaseServices.Polyline(TraCol.Count)
						Call TheLine.SetDatabaseDefaults()
						' Vertices are added as 2D points through To2D with zero bulge, so every
						' leg is a straight segment.
						For NewInx As Integer = 0 To TraCol.Count - 1 : Call TheLine.AddVertexAt(NewInx, SupExtPoint3d.To2D(TraCol(NewInx)), 0.0, 0, 0) : Next
						' Plinegen keeps linetype patterns continuous across vertices; Closed is
						' set only when the traverse ended with Close.
						TheLine.Plinegen = True : TheLine.Closed = IIf(TraDir = 1, True, False)
						Call BtrSpace.AppendEntity(TheLine) : Call NewTrans.AddNewlyCreatedDBObject(TheLine, True)
						PntNew = TheLine.ObjectId()
					End Using
					Call NewTrans.Commit()
				End Using
			End If
			Call Docutrans.Commit()
		End Using
		' The preview is cleared after both transactions have closed, whether the traverse was
		' saved or cancelled.
		Call SupExtEditor.DrawClear(SupExtEditor.ActEdt)
	End Sub
End Module
#End If
