Imports Teigha.DatabaseServices
Imports Teigha.Geometry

#Region "Teigha.DatabaseServices.Line"

''' <summary>
''' Line class supplemental methods
''' </summary>
Public Module SupExtLine

    ''' <summary>
    ''' Returns line's length flattened to 2D (X and Y values). 
    ''' </summary>
    ''' <param name="LinObj">Given Line</param>
    ''' <returns>2D Cartesian XY length of line.</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function Length2D(ByVal LinObj As Line) As Double
        Return Distance(LinObj.StartPoint, LinObj.EndPoint, False)
    End Function

    ''' <summary>
    ''' Returns line's Mid Point without need to calculate (avoiding translation to second projection point)
    ''' </summary>
    ''' <param name="LinObj">Given Line</param>
    ''' <returns>Mid point of given Line</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function MidPoint(LinObj As Line) As Point3d
        ' A Line's parameter runs from 0 at the start point to EndParam at the end point. Half of
        ' EndParam is therefore the midpoint; for example, parameter 5 on a line of length 10.
        Return LinObj.GetPointAtParameter(LinObj.EndParam * 0.5)
    End Function

    ''' <summary>
    ''' Snaps a given point onto the Line, with a resultant perpendicular point relative to given point.
    ''' </summary>
    ''' <param name="LinObj">Given Line</param>
    ''' <param name="PrjPnt">Given Point to be validated.</param>
    ''' <returns>Nearest point on line to the given point.</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function SnapPoint(LinObj As Line, PrjPnt As Point3d) As Point3d

        'Line's two end points: (x1,y1) and (x2,y2) ... the point we want to project on the line: (xp,yp) ...
        'Then the coordinates sought (xn,yn) are given by (assuming the line is infinite):
        Dim D As Double = (LinObj.EndPoint.Y - LinObj.StartPoint.Y) * (PrjPnt.X - LinObj.StartPoint.X) - (LinObj.EndPoint.X - LinObj.StartPoint.X) * (PrjPnt.Y - LinObj.StartPoint.Y)
        ' U is the squared XY length of the line. When start and end share X and Y, U is 0 and the
        ' result becomes NaN or infinity.
        Dim U As Double = Math.Pow(LinObj.EndPoint.Y - LinObj.StartPoint.Y, 2) + Math.Pow(LinObj.EndPoint.X - LinObj.StartPoint.X, 2)
        Dim Dist As Double = D / U
        ' Example: line (0,0)-(10,0) with point (3,4) gives D = -40, U = 100 and Dist = -0.4, so
        ' the result is (3,0). A point beyond either end is then held at that end.
        Dim Xn = PrjPnt.X - Dist * (LinObj.EndPoint.Y - LinObj.StartPoint.Y) : Dim Yn = PrjPnt.Y + Dist * (LinObj.EndPoint.X - LinObj.StartPoint.X)
        Dim ProjPoint3d As New Point3d(Xn, Yn, 0)

        'Remaining is just a simple interpolation, at least where you have the 3D space
        Dim Length1 As Double = Distance(LinObj.StartPoint, ProjPoint3d, False) * Math.Sign((Xn - LinObj.StartPoint.X) * (LinObj.EndPoint.X - LinObj.StartPoint.X) + (Yn - LinObj.StartPoint.Y) * (LinObj.EndPoint.Y - LinObj.StartPoint.Y))
        Dim Length2 As Double = Distance(LinObj.StartPoint, LinObj.EndPoint, False)
        Length1 = Math.Max(0.0, Math.Min(Length2, Length1))
        Xn = LinObj.StartPoint.X + (Length1 / Length2) * (LinObj.EndPoint.X - LinObj.StartPoint.X) : Yn = LinObj.StartPoint.Y + (Length1 / Length2) * (LinObj.EndPoint.Y - LinObj.StartPoint.Y)
        ' Z is interpolated by the XY distance ratio. For example, start Z 0, end Z 10 and a
        ' projected point 3 along a line of length 10 give Z = 3.
        Dim Z = LinObj.StartPoint.Z + ((Length1 / Length2) * (LinObj.EndPoint.Z - LinObj.StartPoint.Z))
        Return New Point3d(Xn, Yn, Z)

    End Function

End Module

#End Region
