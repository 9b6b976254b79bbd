Imports System.Runtime.CompilerServices
Imports Teigha.Geometry
Public Module SupExtLine
#Region "Points"
    ''' <summary>
    ''' Returns the 2d Length of the Line Object
    ''' </summary>
    ''' <param name="LinObj"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function Length2D(ByVal LinObj As Teigha.DatabaseServices.Line) As Double
        Return Distance(LinObj.StartPoint, LinObj.EndPoint, False)

    End Function

    ''' <summary>
    ''' Returns the Midpoint of the Line Object
    ''' </summary>
    ''' <param name="LinObj"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function MidPoint(ByVal LinObj As Teigha.DatabaseServices.Line) As Point3d
        ' A line's parameter runs from 0 at the start to EndParam at the end, so half of EndParam
        ' is the midpoint. For example, a length-10 line has its midpoint at parameter 5.
        Return LinObj.GetPointAtParameter(LinObj.EndParam * 0.5)
    End Function
    ''' <summary>
    ''' calculates the closest point on a line to the project point
    ''' </summary>
    ''' <param name="LinObj">The Line to Project To</param>
    ''' <param name="PrjPnt">The Point to be Projected On the LineObject</param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function SnapPoint(ByVal LinObj As Teigha.DatabaseServices.Line,
                              ByVal PrjPnt As Teigha.Geometry.Point3d) As Teigha.Geometry.Point3d

        'create components of the equation for determining the x and y coordinates
        ' of the point on the given line closest to the given point
        '--------------------------------------------------------
        Dim TmpLmb As Double =
            ((LinObj.EndPoint.Y - LinObj.StartPoint.Y) * (PrjPnt.X - LinObj.StartPoint.X) -
            (LinObj.EndPoint.X - LinObj.StartPoint.X) * (PrjPnt.Y - LinObj.StartPoint.Y)) /
            ((LinObj.EndPoint.Y - LinObj.StartPoint.Y) ^ 2 + (LinObj.EndPoint.X - LinObj.StartPoint.X) ^ 2)

        Dim tmpX = PrjPnt.X - TmpLmb * (LinObj.EndPoint.Y - LinObj.StartPoint.Y)
        Dim tmpY = PrjPnt.Y + TmpLmb * (LinObj.EndPoint.X - LinObj.StartPoint.X)

        'determine the delta z ordinate of the projection from that producing the same slope
        ' as that of the line from the start point to the project point to be applied to the
        ' end point z ordinate difference from the start point
        '---------------------------------------------------
        Dim TmpSec As Double = Math.Sign((tmpX - LinObj.StartPoint.X) * (LinObj.EndPoint.X - LinObj.StartPoint.X) +
                                         (tmpY - LinObj.StartPoint.Y) * (LinObj.EndPoint.Y - LinObj.StartPoint.Y)) *
                               Distance(LinObj.StartPoint,
                                        New Point3d(tmpX, tmpY, 0), False)
        Dim TmpPrm As Double = Distance(LinObj.StartPoint, LinObj.EndPoint, False)
        ' Z is interpolated from the start Z by the signed ratio of the two distances. For
        ' example, with a ratio of 0.3, a start Z of 0 and an end Z of 5, Z is 1.5.
        Dim tmpZ = LinObj.StartPoint.Z + (TmpSec / TmpPrm) * (LinObj.EndPoint.Z - LinObj.StartPoint.Z)

        SnapPoint = New Point3d(tmpX, tmpY, tmpZ)

    End Function
#End Region

End Module
