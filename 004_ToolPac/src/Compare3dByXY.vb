' Orders AutoCAD 3D points by X and then by Y, ignoring Z. Coordinates are compared exactly, with
' no tolerance.
Imports Autodesk.AutoCAD.Geometry

Public Class Compare3dByXY
    Implements IComparer(Of Point3d)

    Public Function Compare(ByVal PntOne As Point3d, ByVal PntTwo As Point3d) As Integer Implements IComparer(Of Point3d).Compare
        If PntOne.X.Equals(PntTwo.X) Then
            If PntOne.Y.Equals(PntTwo.Y) Then
                Return 0
            End If
        End If

        ' When X is equal, Y decides, so (1,5) sorts before (1,7).
        If PntOne.X.Equals(PntTwo.X) AndAlso PntOne.Y < PntTwo.Y Then
            Return -1
        ElseIf PntOne.X < PntTwo.X Then
            Return -1
        Else
            Return 1
        End If

    End Function

End Class
