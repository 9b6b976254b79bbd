' Holds one vertex of a polyline: a 3D point, a bulge factor and an integer type, with bulge and
' type defaulting to zero when a constructor omits them.
Option Explicit On
Option Infer Off
Option Strict Off
Imports Teigha.Geometry

Public Class Vertex3d
    Public Property Point As Point3d
    Public Property Bulge As Double
    Public Property Type As Integer
    ''' <summary>
    ''' The constructors write the auto-property backing fields directly instead of going through
    ''' the setters.
    ''' </summary>
    Public Sub New()
        _Point = New Point3d()
        _Bulge = 0.0
        _Type = 0
    End Sub
    Public Sub New(ByVal PntLoc As Point3d)
        _Point = PntLoc
        _Bulge = 0.0
        _Type = 0
    End Sub
    Public Sub New(ByVal PntLoc As Point3d, ByVal BulFac As Double)
        _Point = PntLoc
        _Bulge = BulFac
        _Type = 0
    End Sub
    Public Sub New(ByVal PntLoc As Point3d, ByVal BulFac As Double, ByVal VtxTyp As Integer)
        _Point = PntLoc
        _Bulge = BulFac
        _Type = VtxTyp
    End Sub
End Class
