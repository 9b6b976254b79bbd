Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Geometry helpers for AutoCAD Line entities: a length from Distance(start, end, False), a
''' midpoint found by curve parameter, and the projection of a point onto the line's infinite
''' extension. The projection takes X and Y from 2D perpendicular math and then interpolates Z from
''' the distance along the line.
''' </summary>
Public Module SupExtLine

    <System.Runtime.CompilerServices.Extension()>
    Public Function Length2D(ByVal LinObj As Line) As Double

        Return Distance(LinObj.StartPoint, LinObj.EndPoint, False)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function MidPoint(ByVal LinObj As Line) As Point3d

        ' The midpoint is found by parameter and assumes the start parameter is 0, so half of
        ' EndParam lands halfway.
        Return LinObj.GetPointAtParameter(LinObj.EndParam * 0.5)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function SnapPoint(ByVal LinObj As Line, ByVal PrjPnt As Point3d) As Point3d

        'Given line and point, project point onto the line.

        Dim u As Double = ((LinObj.EndPoint.Y - LinObj.StartPoint.Y) * (PrjPnt.X - LinObj.StartPoint.X) - (LinObj.EndPoint.X - LinObj.StartPoint.X) * (PrjPnt.Y - LinObj.StartPoint.Y)) _
            / (((LinObj.EndPoint.Y - LinObj.StartPoint.Y) ^ 2) + ((LinObj.EndPoint.X - LinObj.StartPoint.X) ^ 2))

        ' u scales the perpendicular offset. For a start of (0,0), an end of (10,0) and a point of
        ' (3,4): u = (0·3 − 10·4)/100 = −0.4, so x = 3 and y = 4 + (−0.4·10) = 0, giving (3,0).
        Dim xPrj As Object = PrjPnt.X - (u * (LinObj.EndPoint.Y - LinObj.StartPoint.Y))
        Dim yPrj As Object = PrjPnt.Y + (u * (LinObj.EndPoint.X - LinObj.StartPoint.X))

        ' The dot product divided by the length gives the distance from the start, 3 in the
        ' example. Z is then interpolated as 3/10 of the Z rise. Results are not clamped, so
        ' points past either end project beyond it, and a zero-length line divides by zero.
        Dim SnaDst As Double = ((xPrj - LinObj.StartPoint.X) * (LinObj.EndPoint.X - LinObj.StartPoint.X) + (yPrj - LinObj.StartPoint.Y) * (LinObj.EndPoint.Y - LinObj.StartPoint.Y)) _
            / Distance(LinObj.StartPoint, LinObj.EndPoint, False)
        Dim LinLen As Double = Distance(LinObj.StartPoint, LinObj.EndPoint, False)
        Dim zPrj As Object = LinObj.StartPoint.Z + ((SnaDst / LinLen) * (LinObj.EndPoint.Z - LinObj.StartPoint.Z))

        Return New Point3d(xPrj, yPrj, zPrj)

    End Function

End Module
