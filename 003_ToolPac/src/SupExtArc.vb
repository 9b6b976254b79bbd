Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Public Module SupExtArc

  ''' <summary>
  ''' Gets an arc's bulge value
  ''' </summary>
  ''' <param name="ArcObj">The arc to be evaluated</param>
  ''' <returns>The arc bulge</returns>

  <System.Runtime.CompilerServices.Extension()> _
  Public Function Bulge(ByVal ArcObj As Arc) As Double
    ' Bulge is the tangent of a quarter of the included angle, so a half circle (TotalAngle = pi)
    ' gives tan(pi/4) = 1.
    Bulge = Math.Tan(ArcObj.TotalAngle * 0.25)
  End Function

  ''' <summary>
  ''' Gets an arc's clockwise property
  ''' </summary>
  ''' <param name="ArcObj">The arc to be evaluated</param>
  ''' <returns>True - the arc is clockwise, False otherwise</returns>

  <System.Runtime.CompilerServices.Extension()> _
  Public Function Clockwise(ByVal ArcObj As Arc) As Boolean
    Dim L_Pnt3ds() As Point3d = New Point3d() {ArcObj.StartPoint, MidPoint(ArcObj), ArcObj.EndPoint}
    ' Direction is judged from the order start, mid, end passed to SupExtPoint3d.Clockwise.
    Clockwise = SupExtPoint3d.Clockwise(New List(Of Point3d)(L_Pnt3ds))
  End Function

  ''' <summary>
  ''' Returns the arc's midpoint
  ''' </summary>
  ''' <param name="ArcObj">The arc to be evaluated</param>
  ''' <returns>The arc's midpoint</returns>

  <System.Runtime.CompilerServices.Extension()> _
  Public Function MidPoint(ByVal ArcObj As Arc) As Point3d
    ' Takes the point halfway between the start and end parameters, not the mean of the two end
    ' points.
    MidPoint = ArcObj.GetPointAtParameter(0.5 * (ArcObj.StartParam + ArcObj.EndParam))
  End Function

  ''' <summary>
  ''' Creates a 2D polyline from an existing arc
  ''' </summary>
  ''' <param name="ArcObj">The arc to be evaluated</param>
  ''' <returns>The equivalent 2D polyline</returns>

  <System.Runtime.CompilerServices.Extension()> _
  Public Function ToPolyline(ByVal ArcObj As Arc) As Polyline
    ToPolyline = New Polyline()
    ' Copies the arc's entity properties before any vertex is added.
    ToPolyline.SetPropertiesFrom(ArcObj)
    Dim L_Wcs2Ocs As Matrix3d = Matrix3d.WorldToPlane(ArcObj.Normal)
    ToPolyline.Normal = ArcObj.Normal
    ToPolyline.Elevation = ArcObj.Center.TransformBy(L_Wcs2Ocs).Z

    Dim L_Bulge As Double = Bulge(ArcObj)
    ' The bulge belongs on the start vertex because it shapes the segment to the next vertex. The
    ' end vertex gets 0 since no segment follows it.
    ToPolyline.AddVertexAt(0, SupExtPoint3d.To2D(ArcObj.StartPoint.TransformBy(L_Wcs2Ocs)), L_Bulge, 0.0, 0.0)
    ToPolyline.AddVertexAt(1, SupExtPoint3d.To2D(ArcObj.EndPoint.TransformBy(L_Wcs2Ocs)), 0.0, 0.0, 0.0)
  End Function

End Module
