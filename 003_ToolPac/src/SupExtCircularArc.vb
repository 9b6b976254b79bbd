Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Geometry
Partial Public Module SupExtCircularArc
	''' <summary>
	''' Returns Arc length.
	''' </summary>
	''' <param name="CirArc"></param>
	''' <returns></returns>
	Public Function ArcLength(ByVal CirArc As Geometry.CircularArc2d) As Double
		' This formula returns the perimeter of the arc. Seems to be a bug in the framework.
		Return CirArc.EndAngle * CirArc.Radius
	End Function

	''' <summary>
	''' The start, end and centre are lifted to 3D so the shared point-list Clockwise test can judge
	''' their turn, and it reads them in the order start, end, centre.
	''' </summary>
	Public Function Clockwise(ByVal CirArc As Geometry.CircularArc2d) As Boolean
		Return SupExtPoint3d.Clockwise(New List(Of Geometry.Point3d)({SupExtPoint2d.To3D(CirArc.StartPoint), SupExtPoint2d.To3D(CirArc.EndPoint), SupExtPoint2d.To3D(CirArc.Center)}))
	End Function
End Module
