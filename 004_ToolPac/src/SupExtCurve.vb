' Extension methods for AutoCAD Curve entities that turn curves into point lists, measure plan
' lengths and areas, find points by distance or percentage, read direction, elevation and
' station/offset, build offsets, and rebuild a curve as a lightweight polyline. Most point work
' walks the curve parameter in whole or half steps, so on polylines the integer parameters are
' vertices and the halves are segment middles. Flattened makes a new curve on the XY plane at Z =
' 0; Densified, DirectionAtPoint, PointDistOffset and the PointAt methods measure on that copy,
' and most of them dispose it. Offsets needs an open top transaction on the curve's database and
' appends its results to the block that owns the source curve.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Windows
Imports Autodesk.AutoCAD.ApplicationServices

Imports BlkRefDataOpt = ToolPac.SupInsDataOpt
Imports CrcArcDataOpt = ToolPac.SupCirArcDataOpt

Public Module SupExtCurve
	''' <summary>
	''' The two name lists match except that CurveSelect holds LwPolyline where CurveTypes holds
	''' Polyline.
	''' </summary>
	Public CurveTypes As String = "Arc,Circle,Ellipse,FeatureLine,Line,Mline,Polyline,Polyline2d,Polyline3d,Ray,Spline,Xline"
	Public CurveSelect As String = "Arc,Circle,Ellipse,FeatureLine,Line,Mline,LwPolyline,Polyline2d,Polyline3d,Ray,Spline,Xline"

	<System.Runtime.CompilerServices.Extension()> _
	Public Function Area2D(ByVal CrvObj As Curve) As Double
		Area2D = 0.0
		' The direct area is used only for a planar curve whose extents have a single Z. A planar
		' but tilted curve goes to the projection branch.
		If CrvObj.IsPlanar = True AndAlso CrvObj.GeometricExtents.MinPoint.Z = CrvObj.GeometricExtents.MaxPoint.Z Then
			Area2D = CrvObj.Area
		Else
			Dim NorVec As New Vector3d(0.0, 0.0, 1.0)
			Dim OriPnt As New Point3d(0.0, 0.0, 0.0)
			Dim ObjPln As New Autodesk.AutoCAD.Geometry.Plane(OriPnt, NorVec)
			' A non-planar or sloped curve is projected along Z onto the XY plane, and the area of
			' that projection is returned.
			Using FltCrv As Curve = CrvObj.GetProjectedCurve(ObjPln, NorVec)
				Area2D = FltCrv.Area
			End Using
		End If
	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function Between(ByVal CrvObj As Curve, ByVal BegPnt As Point3d, _
	 ByVal EndPnt As Point3d) As Double
		' Each point becomes a parameter and then a distance along the curve, so both points are
		' expected to lie on the curve. The absolute value makes the argument order irrelevant.
		Dim Par1 As Double = CrvObj.GetParameterAtPoint(BegPnt)
		Dim Par2 As Double = CrvObj.GetParameterAtPoint(EndPnt)
		Dim Dis1 As Double = CrvObj.GetDistanceAtParameter(Par1)
		Dim Dis2 As Double = CrvObj.GetDistanceAtParameter(Par2)
		Return Math.Abs(SupGenDouble.Subtract(Dis2, Dis1))
	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function DeCurved(ByVal CrvObj As Curve, Optional ByVal MidOrd As Double = 0.1) As List(Of Point3d)
		DeCurved = New List(Of Point3d)
		' Any type whose name ends in "Arc" is rebuilt as a CircularArc3d through its start point,
		' its mid-parameter point and its end point.
		If CrvObj.GetType.ToString.EndsWith("Arc") Then
			DeCurved.Add(CrvObj.StartPoint)
			Dim MidPnt As Point3d = CrvObj.GetPointAtParameter((CrvObj.StartParam + CrvObj.EndParam) * 0.5)
			Using CrcArc As New CircularArc3d(CrvObj.StartPoint, MidPnt, CrvObj.EndPoint)
				DeCurved.AddRange(SupExtCircularArc.Points(CrcArc, MidOrd).ToArray)
			End Using
			DeCurved.Add(CrvObj.EndPoint)
		Else
			' Bulged polylines are walked in half-parameter steps. At x.5 the segment middle is
			' stored, and at a whole value the vertex is added, with arc points inserted first
			' when the segment bends. With EndParam 2 the values are 0.5, 1.0, 1.5, 2.0.
			If TypeOf CrvObj Is Polyline AndAlso DirectCast(CrvObj, Polyline).HasBulges Then
				DeCurved.Add(CrvObj.StartPoint)
				Dim Vertex1 As Point3d = CrvObj.StartPoint
				Dim OutPnt3d, NewPnt3d As Point3d
				Dim OutMidPnt3d As Point3d = Point3d.Origin
				Dim Bulge As Double
				Dim PlPolyline As Polyline = DirectCast(CrvObj, Polyline)
				Dim Par1 As Double = CrvObj.StartParam + 0.5
				Dim Par2 As Double = CrvObj.EndParam
				For ParVal As Double = Par1 To Par2 Step 0.5
					If SupGenDouble.Remainder(ParVal, 1.0) = 0 Then
						OutPnt3d = CrvObj.GetPointAtParameter(ParVal)

						'Perform help to double points required for keeping polylines with bulges
						NewPnt3d = DeCurved.Item(DeCurved.Count - 1)
						' A vertex that coincides with the last stored point is skipped, so
						' zero-length segments add nothing.
						If Not NewPnt3d.IsEqualTo(OutPnt3d) Then
							' An angle of 180 at the middle point means start, middle and end are
							' collinear, so the segment is straight and no arc is built.
							Dim NewAng As Double = SupGenMath.Angle3P(OutMidPnt3d, Vertex1, OutPnt3d, True)
							If Not FuzzEqual(NewAng, 180.0, 0.0001) Then
								Using NewArc As New CircularArc3d(Vertex1, OutMidPnt3d, OutPnt3d)
									If Not FuzzEqual(SupExtCircularArc.BulgeFactor(NewArc), 1.0, 0.00000001) Then
										DeCurved.AddRange(SupExtCircularArc.Points(NewArc, MidOrd).ToArray)
									End If
								End Using
							End If
							DeCurved.Add(OutPnt3d)
							Vertex1 = OutPnt3d
						End If
					Else
						' Fix of a half value gives the segment's start vertex, for example 1.5
						' gives bulge index 1.
						Bulge = PlPolyline.GetBulgeAt(Fix(ParVal))
						If Bulge.Equals(0) Then
							' A straight segment's middle is taken as the chord midpoint to the
							' next vertex, which is half a parameter ahead.
							OutPnt3d = CrvObj.GetPointAtParameter(ParVal + 0.5)
							OutMidPnt3d = SupExtPoint3d.HalfWayTo(Vertex1, OutPnt3d)
						Else
							OutMidPnt3d = CrvObj.GetPointAtParameter(ParVal)
						End If
					End If
				Next ParVal
			Else
				Dim Par1 As Double = CrvObj.StartParam
				Dim Par2 As Double = CrvObj.EndParam
				' Other curves give one point per whole parameter step from StartParam.
				For ParVal As Double = Par1 To Par2 Step 1.0
					DeCurved.Add(CrvObj.GetPointAtParameter(ParVal))
				Next ParVal
			End If
			' The end point is appended when the loop does not land on it. Contains compares
			' points exactly.
			If Not DeCurved.Contains(CrvObj.EndPoint) Then
				DeCurved.Add(CrvObj.EndPoint)
			End If
			Return DeCurved
		End If
	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function Densified(ByVal CrvObj As Curve, ByVal TarDis As Double) As List(Of Point3d)
		Densified = New List(Of Point3d)
		Dim FltCrv As Curve = CrvObj.Flattened
		Dim FltPntDic As New SortedDictionary(Of Double, Point3d)
		Dim CrvPntDic As New SortedDictionary(Of Double, Point3d)
		For ParVal As Double = FltCrv.StartParam To FltCrv.EndParam Step 1.0
			Dim FltDisVal As Double = FltCrv.GetDistanceAtParameter(ParVal)
			Dim CrvDisVal As Double = FltDisVal
			If Not FltPntDic.ContainsKey(FltDisVal) Then
				FltPntDic.Add(FltDisVal, FltCrv.GetPointAtParameter(ParVal))
			End If
			If Not CrvPntDic.ContainsKey(CrvDisVal) Then
				' The point comes from the original curve at the same parameter, so it keeps its Z
				' while its key is the plan distance.
				CrvPntDic.Add(CrvDisVal, CrvObj.GetPointAtParameter(ParVal))
			End If
		Next ParVal
		Dim AccPntDic As New Dictionary(Of Double, Point3d)
		Dim NewParVal As Double = 0.0
		Dim OldParVal As Double = -1.0
		For Each InsPar As KeyValuePair(Of Double, Point3d) In FltPntDic
			If OldParVal > -1.0 Then
				Dim NewDisVal As Double = InsPar.Key
				Dim DisDif As Double = NewDisVal - OldParVal
				' Example: a gap of 10.0 with TarDis 3 gives CInt(3.33) = 3 parts of 3.333, adding
				' points at 3.333 and 6.667 into the gap. A gap under half of TarDis rounds to 0
				' and gets no extra points.
				Dim NewCou As Integer = CInt(DisDif / TarDis)
				If NewCou > 0 Then
					Dim AddDis As Double = (NewDisVal - OldParVal) / NewCou
					' The upper bound of NewDisVal - 0.01 stops the loop before it reaches the
					' next existing vertex.
					For NewDis As Double = (OldParVal + AddDis) To (NewDisVal - 0.01) Step AddDis
						If NewDis < FltCrv.Length2D Then
							NewParVal = FltCrv.GetParameterAtDistance(NewDis)
							If Not AccPntDic.ContainsKey(NewDis) Then
								' The flattened parameter at that plan distance is looked up on
								' the original curve, so the new point keeps the original
								' elevation.
								AccPntDic.Add(NewDis, CrvObj.GetPointAtParameter(NewParVal))
							End If
						End If
					Next NewDis
				End If
			End If
			OldParVal = InsPar.Key
		Next InsPar
		For Each AccPnt As KeyValuePair(Of Double, Point3d) In AccPntDic
			' An added point whose distance matches an existing vertex key is dropped, and the
			' vertex is kept.
			If Not CrvPntDic.ContainsKey(AccPnt.Key) Then
				CrvPntDic.Add(AccPnt.Key, AccPnt.Value)
			End If
		Next AccPnt
		For Each InsPnt As KeyValuePair(Of Double, Point3d) In CrvPntDic
			Densified.Add(InsPnt.Value)
		Next InsPnt
		FltCrv.Dispose()
	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function DirectionAtPoint(ByVal CrvObj As Curve, ByVal ChkPnt As Point3d, _
	 Optional ByVal SegFac As Double = 0.01) As Double
		DirectionAtPoint = Double.NaN
		Dim FltCrv As Curve = Nothing
		If Not CrvObj.IsPlanar Then
			FltCrv = CrvObj.Flattened
			CrvObj = FltCrv
		End If
		' With extend set to False the closest point stays on the curve and is not on its
		' extension.
		Dim ClsPnt As Point3d = CrvObj.GetClosestPointTo(ChkPnt, False)
		Dim ClsPar As Double = CrvObj.GetParameterAtPoint(ClsPnt)
		' At the start the direction looks ahead from the closest point. At the end it looks back, with the
		' argument order reversed so the azimuth still follows the curve direction.
		If FuzzEqual(ClsPar, 0.0, 0.00000001) Then
			Dim BehPar As Double = ClsPar + SegFac
			Dim BehPnt As Point3d = CrvObj.GetPointAtParameter(BehPar)
			DirectionAtPoint = SupGenMath.Azimuth(ClsPnt, BehPnt)
		ElseIf FuzzEqual(ClsPar, CrvObj.EndParam, 0.00000001) Then
			Dim BefPar As Double = ClsPar - SegFac
			Dim BefPnt As Point3d = CrvObj.GetPointAtParameter(BefPar)
			DirectionAtPoint = SupGenMath.Azimuth(BefPnt, ClsPnt)
		Else
			Dim AftPar As Double = ClsPar + SegFac
			Dim AftPnt As Point3d = CrvObj.GetPointAtParameter(AftPar)
			DirectionAtPoint = SupGenMath.Azimuth(ClsPnt, AftPnt)
		End If
		' Only the temporary flattened copy is disposed. The caller's curve is left untouched.
		If FltCrv IsNot Nothing Then FltCrv.Dispose()
	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function Encloses(ByVal PriObj As Curve, ByVal SecObj As Curve) As Boolean
		Dim EncRes As List(Of Boolean)
		EncRes = New Collections.Generic.List(Of Boolean)
		Dim PriPntLst As List(Of Point3d) = PriObj.Points
		Dim SecPntLst As List(Of Point3d) = SecObj.Points
		For Each CurPnt As Point3d In SecPntLst
			EncRes.Add(SupExtPoint3d.Encloses(PriPntLst, CurPnt))
		Next
		Return EncRes.AllTrue
	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function ElevationAtPoint(ByVal CrvObj As Curve, ByVal ChkPnt As Point3d) As Double
		' Returns the Z of the curve point nearest ChkPnt. The parameter round trip reads that
		' point back from the curve itself.
		Dim ClsPnt As Point3d = CrvObj.GetClosestPointTo(ChkPnt, False)
		Dim ClsPar As Double = CrvObj.GetParameterAtPoint(ClsPnt)
		Dim OutPnt As Point3d = CrvObj.GetPointAtParameter(ClsPar)
		Return OutPnt.Z
	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function Flattened(ByVal CrvObj As Curve) As Curve
		Flattened = Nothing
		Select Case CrvObj.GetType.Name
			Case "Polyline3d"
				Dim PntLst As List(Of Point3d) = SupExtPoint3d.Flattened(CrvObj.Points, 0.0)
				Dim AccPntCol As Point3dCollection = SupExtPntCollection.ToCollection(PntLst)
				Flattened = New Polyline2d(Poly2dType.SimplePoly, AccPntCol, 0.0, CrvObj.Closed, 0.0, 0.0, Nothing)
			Case Else
				Dim CalLen As Double = SupExtExtents3d.Depth(CrvObj.GeometricExtents)
				' A curve with zero extent depth is already level, so a clone is dropped by its
				' lowest Z to sit on Z = 0.
				If CalLen.Equals(0.0) Then
					Flattened = DirectCast(CrvObj.Clone, Curve)
					If Flattened.StartPoint.Z <> 0.0 Then
						Dim TraVec As Vector3d = New Vector3d(0.0, 0.0, -CrvObj.GeometricExtents.MinPoint.Z)
						Flattened.TransformBy(Matrix3d.Displacement(TraVec))
					End If
				Else
					Dim NorVec As New Vector3d(0.0, 0.0, 1.0)
					Dim OriPnt As New Point3d(0.0, 0.0, 0.0)
					Dim ObjPln As New Autodesk.AutoCAD.Geometry.Plane(OriPnt, NorVec)
					' A lightweight polyline is converted to a Polyline2d before projection. The
					' Using disposes that temporary object once the projected copy has been
					' returned.
					If TypeOf CrvObj Is Polyline Then
						Using FltPol As Polyline2d = DirectCast(CrvObj, Polyline).ConvertTo(False)
							Return FltPol.GetProjectedCurve(ObjPln, NorVec)
						End Using
					Else
						Return CrvObj.GetOrthoProjectedCurve(ObjPln)
					End If
				End If
		End Select
	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function Length2D(ByVal CrvObj As Curve) As Double
		Length2D = 0.0
		' Uses the same level test as Area2D. The distance at EndParam is the full length along
		' the curve.
		If CrvObj.IsPlanar = True AndAlso CrvObj.GeometricExtents.MinPoint.Z = CrvObj.GeometricExtents.MaxPoint.Z Then
			Length2D = CrvObj.GetDistanceAtParameter(CrvObj.EndParam)
		Else
			Dim NorVec As New Vector3d(0.0, 0.0, 1.0)
			Dim OriPnt As New Point3d(0.0, 0.0, 0.0)
			Dim CrvPln As New Autodesk.AutoCAD.Geometry.Plane(OriPnt, NorVec)
			' A non-planar or sloped curve is measured on its projection along Z onto the XY plane.
			Using PrjCrv As Curve = CrvObj.GetProjectedCurve(CrvPln, NorVec)
				Length2D = PrjCrv.GetDistanceAtParameter(PrjCrv.EndParam)
			End Using
		End If
	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function Length3D(ByVal CrvObj As Curve) As Double
		Length3D = 0.0
		If TypeOf CrvObj Is Polyline Then
			Length3D = DirectCast(CrvObj, Polyline).Length
		ElseIf TypeOf CrvObj Is Polyline2d Then
			Length3D = DirectCast(CrvObj, Polyline2d).Length
		ElseIf TypeOf CrvObj Is Polyline3d Then
			Length3D = DirectCast(CrvObj, Polyline3d).Length
		End If
	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function MidPoints(ByVal CrvObj As Curve) As List(Of Point3d)
		MidPoints = New Collections.Generic.List(Of Point3d)
		Dim Par2 As Double = CrvObj.EndParam
		' Samples half parameters 0.5, 1.5, and so on, starting from 0.5 and not from StartParam.
		' EndParam 3 gives three points at 0.5, 1.5 and 2.5.
		For ParVal As Double = 0.5 To Par2 Step 1.0
			MidPoints.Add(CrvObj.GetPointAtParameter(ParVal))
		Next ParVal
	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function Offsets(ByVal CrvObj As Curve, ByVal FloDir As String, ByVal OfsHor As Double, ByVal OfsVer As Double) As List(Of ObjectId)
		Offsets = New Collections.Generic.List(Of ObjectId)
		Dim CurDatBas As Database = CrvObj.Database
		' The top transaction must exist, because every new entity is registered with it.
		Dim CurTopTrn As Transaction = CurDatBas.TransactionManager.TopTransaction
		Dim XOfsHor As Double
		' A flow direction starting with "R" flips the sign of the horizontal offset passed to
		' GetOffsetCurves.
		If FloDir.StartsWith("R") Then
			XOfsHor = OfsHor.Inverted
		Else
			XOfsHor = OfsHor
		End If

		Select Case CrvObj.GetType.Name.SplitLast("")
			Case "FeatureLine"

			Case "Polyline"
				Dim GeoOffCol As DBObjectCollection = CrvObj.GetOffsetCurves(XOfsHor)
				Dim GeoPntIdn As ObjectId = CrvObj.BlockId
				Dim GeoTblLyr As BlockTableRecord = DirectCast(GeoPntIdn.GetObject(OpenMode.ForWrite), BlockTableRecord)
				For Each NewObj As DBObject In GeoOffCol
					GeoTblLyr.AppendEntity(DirectCast(NewObj, Entity))
					CurTopTrn.AddNewlyCreatedDBObject(NewObj, True)
					GeoPntIdn = NewObj.ObjectId
					Dim CurEnt As Entity = DirectCast(GeoPntIdn.GetObject(OpenMode.ForWrite), Entity)
					' Each offset curve is moved by OfsVer along Z when OfsVer is not zero.
					If Not OfsVer.Equals(0.0) Then
						Dim TraVec As New Vector3d(0.0, 0.0, OfsVer)
						CurEnt.TransformBy(Matrix3d.Displacement(TraVec))
					End If
					Offsets.Add(NewObj.ObjectId)
				Next NewObj

			Case "Polyline3d"
				' A 3D polyline is offset in plan through a temporary lightweight polyline made
				' from its vertices.
				Dim AccCurCol As New DBObjectCollection
				Dim PntLst As List(Of Point3d) = CrvObj.Points
				Dim LwpQP As Polyline
				Using NewPol As New Polyline(PntLst.Count)
					For Par As Integer = 0 To PntLst.Count - 1
						NewPol.AddVertexAt(Par, PntLst.Item(Par).To2d, 0.0, 0.0, 0.0)
					Next Par
					NewPol.Closed = CrvObj.Closed

					AccCurCol = NewPol.GetOffsetCurves(XOfsHor)
				End Using
				If AccCurCol.Count > 0 Then
					Using ObjTrn As Transaction = CurDatBas.TransactionManager.StartTransaction
						Dim CurBlkTbl As BlockTableRecord = DirectCast(ObjTrn.GetObject(CrvObj.BlockId, OpenMode.ForWrite), BlockTableRecord)
						For Each CurPol As DBObject In AccCurCol
							LwpQP = DirectCast(CurPol, Polyline)
							Dim SchPnt3d As Point3d = Point3d.Origin
							Dim AdjPntLst As New List(Of Point3d)
							For Par As Integer = 0 To LwpQP.NumberOfVertices - 1
								SchPnt3d = LwpQP.GetPoint3dAt(Par)
								Dim SchDis As Double
								Dim MinDis As Double = Double.MaxValue
								For Inn As Integer = 0 To PntLst.Count - 1
									' Each offset vertex takes its Z from the original vertex
									' whose plan distance is closest to OfsHor, plus OfsVer. An
									' offset vertex 2.0 from vertex k with OfsHor 2.0 gets vertex
									' k's Z plus OfsVer.
									SchDis = System.Math.Abs(SupGenMath.Distance(SchPnt3d, PntLst.Item(Inn), False) - OfsHor)
									If SchDis < MinDis Then
										SchPnt3d.SetElevAbsolute(PntLst.Item(Inn).Z + OfsVer)
										MinDis = SchDis
									End If
								Next Inn
								AdjPntLst.Add(SchPnt3d)
							Next Par

							Using AccPolLin3d As New Polyline3d(Poly3dType.SimplePoly, AdjPntLst.ToCollection, CrvObj.Closed)
								AccPolLin3d.SetDatabaseDefaults()
								AccPolLin3d.SetPropertiesFrom(CrvObj)
								CurBlkTbl.AppendEntity(AccPolLin3d)
								CurTopTrn.AddNewlyCreatedDBObject(AccPolLin3d, True)
								Offsets.Add(AccPolLin3d.ObjectId)
							End Using
							' The offset lightweight polylines are only templates and are disposed
							' once their 3D copy is built.
							CurPol.Dispose()
						Next CurPol
						ObjTrn.Commit()
					End Using
				End If
		End Select
	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function PointAtDist(ByVal CrvObj As Curve, ByVal DisVal As Double, Optional ByVal Use3D As Boolean = True) As Point3d
		PointAtDist = New Point3d(Double.NaN, Double.NaN, Double.NaN)
		If Not Use3D And Not CrvObj.IsPlanar Then
			CrvObj = CrvObj.Flattened
		End If

		Try
			Dim Len As Double = CrvObj.GetDistanceAtParameter(CrvObj.EndParam)
			' Distances within 0.005 of either end snap to the exact start or end point. For a
			' length of 100.003 and a DisVal of 100.0 the end point is returned.
			If FuzzEqual(DisVal, 0.0, 0.005) Then
				Return CrvObj.StartPoint
			ElseIf FuzzEqual(DisVal, Len, 0.005) Then
				Return CrvObj.EndPoint
			Else
				Return CrvObj.GetPointAtDist(DisVal)
			End If
		Catch exp As System.Exception
		End Try

	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function PointsAtDist(ByVal CrvObj As Curve, ByVal DisLst As List(Of Double)) As List(Of Point3d)
		PointsAtDist = New List(Of Point3d)
		For Each OffVal As Double In DisLst
			PointsAtDist.Add(CrvObj.GetPointAtDist(OffVal))
		Next OffVal
	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function PointAtPerc(ByVal CrvObj As Curve, ByVal PerVal As Double, Optional ByVal Use3D As Boolean = True) As Point3d
		PointAtPerc = New Point3d(Double.NaN, Double.NaN, Double.NaN)
		If Not Use3D And Not CrvObj.IsPlanar Then
			CrvObj = CrvObj.Flattened
		End If
		Try
			Dim Len As Double = CrvObj.GetDistanceAtParameter(CrvObj.EndParam)
			If FuzzEqual(PerVal, 0.0, 0.001) Then
				Return CrvObj.StartPoint
			ElseIf FuzzEqual(PerVal, 100.0, 0.001) Then
				Return CrvObj.EndPoint
			Else
				Dim DisVal As Double = Len * PerVal
				Return CrvObj.GetPointAtDist(DisVal)
			End If
		Catch exp As System.Exception
		End Try
	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function PointDistOffset(ByVal CrvObj As Curve, ByVal OfsPnt As Point3d, ByRef DisRes As Double, ByRef OfsRes As Double) As Boolean
		PointDistOffset = False
		Using FltCrv As Curve = CrvObj.Flattened
			Dim ClsPnt As Point3d = FltCrv.GetClosestPointTo(SupExtPoint3d.Flattened(OfsPnt, 0.0), False)
			Dim ClsPar As Double = FltCrv.GetParameterAtPoint(ClsPnt)
			DisRes = FltCrv.GetDistanceAtParameter(ClsPar)
			OfsRes = SupGenMath.Distance(ClsPnt, OfsPnt, False)
			If ClsPar > 0.1 Then
				Dim BefPar As Double = ClsPar - 0.1
				Dim BefClsPnt As Point3d = FltCrv.GetPointAtParameter(BefPar)
				' The sign comes from WhichSide against a point 0.1 parameter behind the foot
				' point. Near the start a point ahead is used with the test reversed, which keeps
				' the same sign convention.
				If OfsPnt.WhichSide(ClsPnt, BefClsPnt) > 0 Then
					OfsRes = -OfsRes
				End If
			Else
				Dim AftPar As Double = ClsPar + 0.1
				Dim AftClsPnt As Point3d = FltCrv.GetPointAtParameter(AftPar)
				If OfsPnt.WhichSide(ClsPnt, AftClsPnt) < 0 Then
					OfsRes = -OfsRes
				End If
			End If
			Return True
		End Using
	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function Points(ByVal CrvObj As Curve) As List(Of Point3d)
		Points = New List(Of Point3d)
		Dim Par1 As Double = CrvObj.StartParam
		Dim Par2 As Double = CrvObj.EndParam
		For ParVal As Double = Par1 To Par2 Step 1.0
			Points.Add(CrvObj.GetPointAtParameter(ParVal))
		Next ParVal
	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function Segment(ByVal CrvObj As Curve, ByVal ChkPnt As Point3d) As Double
		Dim ClsPnt As Point3d
		Dim ClsPar As Double
		Dim PrjCln As Curve = Nothing
		If CrvObj.GeometricExtents.MinPoint.Z <> CrvObj.GeometricExtents.MaxPoint.Z Then
			Dim NorVec As New Vector3d(0.0, 0.0, 1.0)
			Dim OriPnt As New Point3d(0.0, 0.0, 0.0)
			Using CrvPln As New Autodesk.AutoCAD.Geometry.Plane(OriPnt, NorVec)
				Using PrjCrv As Curve = CrvObj.GetProjectedCurve(CrvPln, NorVec)
					PrjCln = DirectCast(PrjCrv.Clone, Curve)
					CrvObj = PrjCln
				End Using
			End Using

		End If
		ClsPnt = CrvObj.GetClosestPointTo(ChkPnt, False)
		ClsPar = CrvObj.GetParameterAtPoint(ClsPnt)
		If PrjCln IsNot Nothing Then PrjCln.Dispose()
		Return ClsPar
	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function SegmentKeys(ByVal CrvObj As Curve, ByVal ChkPnt As Point3d) As List(Of Integer)
		Dim SegPar As Double = CrvObj.Segment(ChkPnt)
		Dim EndPar As Integer = 0
		If Not CrvObj.IsClosed Then
			EndPar = CrvObj.EndParam.ToInteger
		Else
			EndPar = CrvObj.EndParam.Subtract(1.0).ToInteger
		End If
		Dim BefPar As Integer = Math.Floor(SegPar)
		Dim BehPar As Integer = Math.Ceiling(SegPar)
		' On a closed curve the index just past the last vertex wraps to vertex 0.
		If BehPar > EndPar Then BehPar = 0
		Dim BefBefPar, BehBehPar As Integer
		If BefPar = 0 And Not CrvObj.Closed Then
			BefBefPar = -1
		ElseIf BefPar = 0 And CrvObj.Closed Then
			BefBefPar = EndPar
		Else
			BefBefPar = BefPar - 1
		End If
		If BehPar = EndPar And Not CrvObj.IsClosed Then
			BehBehPar = -1
		ElseIf BehPar = EndPar And CrvObj.IsClosed Then
			BehBehPar = 0
		Else
			BehBehPar = BehPar + 1
		End If
		Return New List(Of Integer)({BefBefPar, BefPar, BehPar, BehBehPar})
	End Function

	<System.Runtime.CompilerServices.Extension()> _
	Public Function ToPolyline(ByVal CrvObj As Curve) As Polyline
		Dim PntLst As New List(Of Point3d)
		Dim BulLst As New List(Of Double)
		For ParVal As Double = 0.0 To CrvObj.EndParam Step 1.0
			PntLst.Add(CrvObj.GetPointAtParameter(ParVal))
		Next ParVal
		For ParVal As Double = 0.5 To CrvObj.EndParam Step 1.0
			Dim BulVal As Double = 0.0
			Dim StrPnt As Point3d = PntLst.Item(Fix(ParVal) + 0.0)
			Dim EndPnt As Point3d = PntLst.Item(Fix(ParVal) + 1.0)
			Dim MidPnt As Point3d = HalfWayTo(StrPnt, EndPnt)
			Dim MidPnt3d As Point3d = CrvObj.GetPointAtParameter(ParVal)
			If Not SupGenMath.PntEqual(MidPnt, MidPnt3d, False, 0.00000001) Then
				Dim ChdPnt As Double = SupGenMath.Distance(StrPnt, EndPnt, False)
				' Bulge is the sagitta over half the chord. A semicircle with chord 10 has its
				' middle 5 from the chord midpoint, giving 5 / 5 = 1.
				BulVal = SupGenMath.Distance(MidPnt, MidPnt3d, False) / (ChdPnt * 0.5)
				If MidPnt3d.WhichSide(StrPnt, EndPnt) < 0 Then
					BulVal = BulVal.Inverted
				End If
			End If
			BulLst.Add(BulVal)
		Next ParVal
		' The last vertex gets a zero bulge, so the bulge list matches the vertex count.
		BulLst.Add(0.0)
		Dim LwpQP As New Polyline(PntLst.Count)
		LwpQP.SetPropertiesFrom(CrvObj)
		For Par As Integer = 0 To PntLst.Count - 1
			' To2d drops Z, so the result lies in the XY plane.
			LwpQP.AddVertexAt(Par, PntLst.Item(Par).To2d, BulLst.Item(Par), 0.0, 0.0)
		Next Par
		LwpQP.Closed = CrvObj.Closed
		ToPolyline = LwpQP
	End Function

End Module
