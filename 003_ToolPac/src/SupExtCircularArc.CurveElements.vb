Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Geometry
Partial Public Module SupExtCircularArc
	''' <summary>
	''' Returns Arc Cotangent.
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function ArcCotangent(ByVal CirArc As Geometry.CircularArc3d) As Double
		' EndAngle is treated as the swept angle, as it is throughout this module.
		Dim TanVal As Double = Math.Tan(CirArc.EndAngle * 0.25)
		' This equals cot(EndAngle / 2). For EndAngle = π/2, TanVal = 0.4142 and the result is
		' (2.4142 - 0.4142) / 2 = 1. A zero sweep gives positive infinity.
		Return (1 / TanVal - TanVal) / 2
	End Function

	''' <summary>
	''' Returns the distance along the arcs length for the angle.
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function ArcLength2D(ByVal CirArc As Geometry.CircularArc3d) As Double
		' The range for the angle on the arc goes from 0 to the value for EndAngle
		' By getting the poorly documentation "GetParameterOf" points and sending them to GetLength
		' I get the true distance along the arc.
		Using CurArc As New CircularArc2d(SupExtPoint3d.To2D(CirArc.StartPoint), SupExtPoint3d.To2D(ArcMidPoint(CirArc)), SupExtPoint3d.To2D(CirArc.EndPoint))
			' The 2D arc is built from 2D copies of the start, mid and end points, so this length
			' ignores Z. Slope divides the rise by it.
			Dim STPrm As Double = CurArc.GetParameterOf(CurArc.StartPoint)
			Dim ENPrm As Double = CurArc.GetParameterOf(CurArc.EndPoint)
			Return CurArc.GetLength(STPrm, ENPrm)
		End Using
	End Function

	''' <summary>
	''' Returns arc length 
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function ArcLength3D(ByVal CirArc As Geometry.CircularArc3d) As Double
		' This formula returns the perimeter of the arc. Seems to be a bug in the framework.
		Return CirArc.EndAngle * CirArc.Radius
	End Function

	''' <summary>
	''' Returns the midpoint of an arc made from a "CircularArc3d".
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function ArcMidPoint(ByVal CirArc As Geometry.CircularArc3d) As Geometry.Point3d
		' This is half of the 0 to EndAngle parameter range, so the point sits halfway along the
		' arc.
		Return CirArc.EvaluatePoint(CirArc.EndAngle * 0.5)
	End Function

	''' <summary>
	''' Returns the centerpoint to start point azimuth.
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function BeginAzimuth(ByVal CirArc As Geometry.CircularArc3d) As Double
		Return SupGenMath.Azimuth(CirArc.Center, CirArc.StartPoint)
	End Function

	''' <summary>
	''' Returns the bulge factor (Basically same as tangent structure)
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function BulgeFactor(ByVal CirArc As Geometry.CircularArc3d) As Double
		' The bulge is tan(sweep / 4), so a half circle gives tan(45°) = 1.
		Dim RetVal As Double = Math.Tan(CirArc.EndAngle * 0.25)
		' The side of the start-to-end line that the centre lies on picks between RetVal and its
		' Inverted form.
		If SupExtPoint3d.WhichSide(CirArc.Center, CirArc.StartPoint, CirArc.EndPoint) > 0 Then
			Return SupGenDouble.Inverted(RetVal)
		Else
			Return RetVal
		End If
	End Function

	''' <summary>
	''' Returns the azimuth from the start point to the end point.
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function ChordAzimuth(ByVal CirArc As Geometry.CircularArc3d) As Double
		Return SupGenMath.Azimuth(CirArc.StartPoint, CirArc.EndPoint)
	End Function

	''' <summary>
	''' Returns the straight line distance between endpoints.
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function ChordDistance(ByVal CirArc As Geometry.CircularArc3d) As Double
		' For example, radius 10 with a quarter sweep gives 2 × 10 × sin(45°) = 14.142.
		Return 2 * CirArc.Radius * Math.Sin(CirArc.EndAngle * 0.5)
	End Function

	''' <summary>
	''' Returns the midpoint between the beginning and end of the arc. 
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function ChordMidPoint(ByVal CirArc As Geometry.CircularArc3d) As Geometry.Point3d
		Return SupExtPoint3d.HalfWayTo(CirArc.StartPoint, CirArc.EndPoint)
	End Function

	''' <summary>
	''' Arc is clockwise
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function Clockwise(ByVal CirArc As Geometry.CircularArc3d) As Boolean
		Return SupExtPoint3d.Clockwise(New List(Of Geometry.Point3d)({CirArc.StartPoint, CirArc.EndPoint, CirArc.Center}))
	End Function

	''' <summary>
	''' Returns the direction of curvature.
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function CurveDirection(ByVal CirArc As Geometry.CircularArc3d) As Double
		' This points from the centre toward the arc's midpoint, the way the arc bows out.
		Return SupGenMath.Azimuth(CirArc.Center, CirArc.EvaluatePoint(CirArc.EndAngle * 0.5))
	End Function

	''' <summary>
	''' Returns the Degree of Horizontal Curve
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function DegreeOfCurve(ByVal CirArc As Geometry.CircularArc3d) As Double
		' Degree of curve by the arc definition is the angle swept by 100 units of arc. A radius
		' of 1000 gives 0.1 rad = 5.7296°.
		Return SupGenConvert.Rad2Deg(100 / CirArc.Radius)
	End Function

	''' <summary>
	''' Returns the centerpoint to end point azimuth.
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function EndAzimuth(ByVal CirArc As Geometry.CircularArc3d) As Double
		Return SupGenMath.Azimuth(CirArc.Center, CirArc.EndPoint)
	End Function

	''' <summary>
	''' Returns the distance from the midpoint on the arc to the point of intersection.
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function ExternalDistance(ByVal CirArc As Geometry.CircularArc3d) As Double
		' At a half circle the cosine below is zero, so that case returns 0 instead of dividing by
		' it.
		If SupGenDouble.FuzzEqual(CirArc.EndAngle, Math.PI, 0.00000001) Then Return 0
		' Radius 10 with a quarter sweep gives 10 × (1.4142 - 1) = 4.142.
		Return CirArc.Radius * ((1 / Math.Cos(CirArc.EndAngle * 0.5)) - 1)
	End Function


	''' <summary>
	''' Returns the interior angle of the arc.
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function InteriorAngle(ByVal CirArc As Geometry.CircularArc3d) As Double
		Return CirArc.EndAngle
	End Function

	''' <summary>
	''' Returns the middle ordinate of the arc. 
	''' (ApMO defined as the distance from the arc to the midpoint of the chord.)
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function MiddleOrdinate(ByVal CirArc As Geometry.CircularArc3d) As Double
		' Radius 10 with a quarter sweep gives 10 × (1 - 0.7071) = 2.929.
		Return CirArc.Radius * (1 - Math.Cos(CirArc.EndAngle * 0.5))
	End Function

	''' <summary>
	''' Returns a Point3d On the arc.
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function Point(ByVal CirArc As Geometry.CircularArc3d, ByVal DisPrm As Double) As Geometry.Point3d
		' DisPrm is a fraction of the sweep: 0 gives the start, 1 the end, and 0.5 the same point
		' as ArcMidPoint.
		Return CirArc.EvaluatePoint(CirArc.EndAngle * DisPrm)
	End Function

	''' <summary>
	''' Returns a list of points along the arc equally spaced.
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function Points(ByVal CirArc As Geometry.CircularArc3d, Optional ByVal MidOrd As Double = 0.1) As List(Of Geometry.Point3d)
		' MidOrd is the allowed gap between arc and chord. With radius 10 and MidOrd 0.1, ChdLen =
		' 20 × acos(0.99) = 2.831. A quarter sweep of length 15.708 then fits Fix(5.549) = 5 steps
		' of 0.31416 rad.
		Dim RetLst As New List(Of Geometry.Point3d)
		' Get chordlength connecting to endpoint allowing for an error of "tolerance"
		Dim ChdLen As Double = CirArc.Radius * 2.0 * SupGenMath.ArcCosine((CirArc.Radius - MidOrd) / CirArc.Radius)
		' Units would be radians for this calculation and represents the number of points that can be traveled for ChdLen units of distance.
		Dim ChdUnt As Double = CirArc.EndAngle / Fix(ArcLength3D(CirArc) / ChdLen)
		' The loop starts one step in and stops short of EndAngle, so only interior points are
		' returned (4 in the example above). The 1E-07 keeps the end point out despite rounding.
		' An arc shorter than ChdLen makes the step infinite, and the list comes back empty.
		For CurPrm As Double = ChdUnt To (CirArc.EndAngle - 1E-07) Step ChdUnt
			RetLst.Add(CirArc.EvaluatePoint(CurPrm))
		Next
		Return RetLst
	End Function

	Public Function PointOfIntersection(ByVal CirArc As Geometry.CircularArc3d) As Geometry.Point3d
		' Only below a half circle is the point built. Otherwise Nothing gives the default
		' Point3d, which is the origin.
		If CirArc.EndAngle < Math.PI Then
			Dim TmpPnt As Point3d
			' This is the same value ExternalDistance returns.
			Dim ExtDis As Double = CirArc.Radius * ((1 / Math.Cos(CirArc.EndAngle * 0.5)) - 1)
			TmpPnt = CirArc.EvaluatePoint(CirArc.EndAngle * 0.5)
			' The point steps out from the arc midpoint, along the centre-to-midpoint azimuth, by
			' the external distance.
			Return SupGenMath.PntPolar(TmpPnt, SupGenMath.Azimuth(CirArc.Center, TmpPnt), ExtDis, Double.MinValue)
		Else
			Return Nothing
		End If
	End Function

	''' <summary>
	''' Returns the area of the sector formed by the arc and its radii.
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function SecantArea(ByVal CirArc As Geometry.CircularArc3d) As Double
		' The sector area is R²Δ/2, so radius 10 with a quarter sweep gives 78.54.
		Return Math.Abs(CirArc.Radius * CirArc.Radius * CirArc.EndAngle / 2)
	End Function

	''' <summary>
	''' Returns the area of the shape below the arc connected at the two end points.
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function SegmentArea(ByVal CirArc As Geometry.CircularArc3d) As Double
		' This is the sector minus the triangle. Radius 10 with a quarter sweep gives 50 × (1.5708
		' - 1) = 28.54.
		Return Math.Abs(CirArc.Radius * CirArc.Radius * (CirArc.EndAngle - Math.Sin(CirArc.EndAngle)) / 2)
	End Function

	''' <summary>
	''' Returns the slope of the curve.
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function Slope(ByVal CirArc As Geometry.CircularArc3d) As Double
		Dim RetVal As Double = SupGenDouble.Subtract(CirArc.EndPoint.Z, CirArc.StartPoint.Z)
		' The slope is rise over horizontal arc length. A zero rise returns 0 without building the
		' 2D arc.
		Return IIf(RetVal.Equals(0), 0.0, RetVal / ArcLength2D(CirArc))
	End Function

	''' <summary>
	''' At least four points are needed. The first and last fix the ends, and each point between
	''' them gives one trial arc. WgtLst(n) goes with PntLst(n + 1). A False result leaves CirArc
	''' untouched.
	''' </summary>
	Public Function SetWeighted(ByRef CirArc As Geometry.CircularArc3d, ByVal PntLst As List(Of Geometry.Point3d), ByVal WgtLst As List(Of Double)) As Boolean
		SetWeighted = False
		If PntLst.Count > 3 Then
			Dim U, V As Point3d
			U = PntLst(0) : V = PntLst(PntLst.Count - 1)
			' Build int_arcs
			Dim CurArc As CircularArc3d
			Dim Int_arcs As New List(Of CircularArc3d)
			For Ndx As Integer = 1 To (PntLst.Count - 2)
				Int_arcs.Add(New CircularArc3d(U, PntLst(Ndx), V))
			Next
			' Build WgtLst
			Dim SumX, SumY, SumZ, SumW As Double
			Dim X_Avg, Y_Avg, Z_Avg, Rad_Avg As Double
			Dim Rads As New List(Of Double)
			For Ndx As Integer = 0 To Int_arcs.Count - 1
				CurArc = Int_arcs(Ndx)
				SumX += CurArc.Center.X * WgtLst(Ndx)
				SumY += CurArc.Center.Y * WgtLst(Ndx)
				SumZ += CurArc.Center.Z * WgtLst(Ndx)
				SumW += WgtLst(Ndx)
				Rads.Add(CurArc.Radius)
			Next
			' The weighted sums are divided by the total of the weights.
			Dim Count As Double = SumW
			Y_Avg = SumY / Count
			X_Avg = SumX / Count
			Z_Avg = SumZ / Count
			Dim OrgPnt As New Point3d(X_Avg, Y_Avg, Z_Avg)
			Rad_Avg = SupGenDouble.Average(Rads, WgtLst)
			Dim Int1, Int2 As Point3d : Int1 = Nothing : Int2 = Nothing
			' Circles of radius Rad_Avg around both ends give the candidate centres. If they do
			' not intersect, nothing changes.
			If SupGenMath.PntIntDisDis(U, Rad_Avg, V, Rad_Avg, Int1, Int2) Then
				Dim Dis1, Dis2 As Double
				Dis1 = SupGenMath.Distance(OrgPnt, Int1, False)
				Dis2 = SupGenMath.Distance(OrgPnt, Int2, False)
				' The candidate nearer the weighted mean centre is kept.
				OrgPnt = IIf(Dis1 < Dis2, Int1, Int2)
				Dim MidPnt As Point3d : MidPnt = SupExtPoint3d.HalfWayTo(U, V)
				Dim MidAsm As Double : MidAsm = SupGenMath.Azimuth(OrgPnt, MidPnt)
				' The new middle point lies Rad_Avg from the chosen centre, toward the chord
				' midpoint.
				Dim MidPnt2 As Point3d : MidPnt2 = SupGenMath.PntPolar(OrgPnt, MidAsm, Rad_Avg, Double.MinValue)
				SupExtPoint3d.SortByDist(PntLst, MidPnt2)
				SupExtPoint3d.SetElevOnGrade(MidPnt2, PntLst(0), PntLst(1))
				' CirArc is ByRef, so the caller's arc is replaced.
				CirArc = New CircularArc3d(U, MidPnt2, V)
				SetWeighted = True
			End If
		End If
	End Function

	''' <summary>
	''' Returns the length along a smooth curve from the starting point of tangency to the point of tangency.
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function TangentLength(ByVal CirArc As Geometry.CircularArc3d) As Double
		' Radius 10 with a quarter sweep gives 10 × tan(45°) = 10.
		Return Math.Abs(Math.Sin(CirArc.EndAngle * 0.5) / Math.Cos(CirArc.EndAngle * 0.5) * CirArc.Radius)
	End Function

	''' <summary>
	''' Converts a CircularArc3d into an Autocad Style Arc
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function ToArc(ByVal CirArc As Geometry.CircularArc3d) As DatabaseServices.Arc
		' Arc angles count from the plane's X axis, while CircularArc3d angles count from
		' ReferenceVector. Adding the reference vector's angle on the plane converts between them.
		Dim Rotation As Double : Rotation = CirArc.ReferenceVector.AngleOnPlane(New Plane(CirArc.Center, CirArc.Normal))
		Return New DatabaseServices.Arc(CirArc.Center, CirArc.Normal, CirArc.Radius, CirArc.StartAngle + Rotation, CirArc.EndAngle + Rotation)
	End Function
	
End Module
