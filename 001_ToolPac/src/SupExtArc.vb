' Extension methods for Teigha arcs: bulge, direction, midpoint, and conversion to a two-vertex
' lightweight polyline. ToPolyline relies on Bulge, and Clockwise relies on MidPoint.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Module SupExtArc


    <System.Runtime.CompilerServices.Extension>
    Public Function [Bulge](ByVal ArcObj As Arc) As Double
        ' Bulge is the tangent of a quarter of the swept angle. A quarter circle (π/2) gives
        ' tan(π/8) ≈ 0.414, and a half circle gives 1.
        Return Math.Tan(ArcObj.TotalAngle / 4)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function [Clockwise](ByVal ArcObj As Arc) As Boolean
        Dim PtsCol() As Point3d = {ArcObj.StartPoint, ArcObj.MidPoint, ArcObj.EndPoint}
        Return New List(Of Point3d)(PtsCol).Clockwise
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function [ToPolyline](ByVal ArcObj As Arc) As Polyline
        ToPolyline = New Polyline

        ToPolyline.SetPropertiesFrom(ArcObj)
        ' The inverse maps world points into the arc's object coordinate system, where polyline
        ' vertices and elevation are measured.
        Dim WcsOcs As Matrix3d = Matrix3d.PlaneToWorld(ArcObj.Normal).Inverse
        ToPolyline.Normal = ArcObj.Normal
        ToPolyline.Elevation = ArcObj.Center.TransformBy(WcsOcs).Z

        Dim PlBlg As Double = ArcObj.Bulge
        ToPolyline.AddVertexAt(0, ArcObj.StartPoint.TransformBy(WcsOcs).To2d, PlBlg, 0, 0)
        ToPolyline.AddVertexAt(1, ArcObj.EndPoint.TransformBy(WcsOcs).To2d, 0, 0, 0)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function [MidPoint](ByVal ArcObj As Arc) As Point3d
        Return ArcObj.GetPointAtParameter((ArcObj.StartParam + ArcObj.EndParam) / 2)
    End Function


End Module
