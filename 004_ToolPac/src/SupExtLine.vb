Imports Autodesk.AutoCAD.Colors

Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.AutoCAD.Geometry

Public Module SupExtLine
    ''' <summary>
    ''' Get 2D length of the line part in the view XY...
    ''' </summary>
    ''' <param name="LinObj">The line object</param>
    ''' <returns>The calculated x,y length of the line...</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Length2D(ByVal LinObj As Line) As Double
        Return SupGenMath.Distance(LinObj.StartPoint, LinObj.EndPoint, False)
    End Function
    ''' <summary>
    ''' Returns the 3D mid point of the line
    ''' </summary>
    ''' <param name="LinObj">The line object to be interrogated...</param>
    ''' <returns>The calculated 3D midpoint of the line...</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function MidPoint(ByVal LinObj As Line) As Point3d
        ' A Line's parameter runs from 0 at the start point to EndParam in step with length, so
        ' half of EndParam is the midpoint.
        Return LinObj.GetPointAtParameter(LinObj.EndParam * 0.5)
    End Function

    ''' <summary>
    ''' Project the point onto the the line try and snap to the extents of the
    ''' line....
    ''' </summary>
    ''' <param name="LinObj">The line object to project to</param>
    ''' <param name="PrjPnt">The point that is to  be projected on to the line</param>
    ''' <returns>The snapped point at the it's projected onto variable perpendicular 
    ''' point on the line within the extents of that line...</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function SnapPoint(ByVal LinObj As Line, ByVal PrjPnt As Point3d) As Point3d
        ' Prm is the signed perpendicular offset divided by the squared XY length. A line whose
        ' start and end share X and Y divides by zero. Example: line (0,0) to (10,0) and point
        ' (4,3) give Prm = -30 / 100 = -0.3, so CalX is 4 and CalY is 0.
        Dim Prm = ((LinObj.EndPoint.Y - LinObj.StartPoint.Y) * (PrjPnt.X - LinObj.StartPoint.X) - (LinObj.EndPoint.X - LinObj.StartPoint.X) * (PrjPnt.Y - LinObj.StartPoint.Y)) / (Math.Pow(LinObj.EndPoint.Y - LinObj.StartPoint.Y, 2) + Math.Pow(LinObj.EndPoint.X - LinObj.StartPoint.X, 2))
        Dim CalX = PrjPnt.X - Prm * (LinObj.EndPoint.Y - LinObj.StartPoint.Y)
        Dim CalY = PrjPnt.Y + Prm * (LinObj.EndPoint.X - LinObj.StartPoint.X)
        Dim Dst2 = SupGenMath.Distance(LinObj.StartPoint, LinObj.EndPoint, False)
        Dim Dst1 = Math.Max(0.0, Math.Min(Dst2, ((CalX - LinObj.StartPoint.X) * (LinObj.EndPoint.X - LinObj.StartPoint.X) + (CalY - LinObj.StartPoint.Y) * (LinObj.EndPoint.Y - LinObj.StartPoint.Y)) / Dst2))
        CalX = LinObj.StartPoint.X + (Dst1 / Dst2) * (LinObj.EndPoint.X - LinObj.StartPoint.X)
        CalY = LinObj.StartPoint.Y + (Dst1 / Dst2) * (LinObj.EndPoint.Y - LinObj.StartPoint.Y)
        ' Z is interpolated by the ratio of the distance from the start to the line length.
        Dim CalZ = LinObj.StartPoint.Z + (Dst1 / Dst2) * (LinObj.EndPoint.Z - LinObj.StartPoint.Z)
        ' The model space X, Y and Z calculated value represnet the minimum distance between the projected point 
        ' onto the line.   Return the current 3D point to X,Y,Z...
        Return New Point3d(CalX, CalY, CalZ)
    End Function
End Module
