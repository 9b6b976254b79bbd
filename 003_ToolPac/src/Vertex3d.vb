' Holds one polyline vertex: a 3D point, a bulge factor and an integer type, set through the
' constructors or the auto-implemented properties.
Imports Autodesk.AutoCAD.Geometry
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD.EditorInput

#Region "Vertex3d"
Public Class Vertex3d


#Region "Constructors"


  ''' <summary>
  ''' Leaves Point at the default Point3d, with Bulge and Type at 0.
  ''' </summary>
  Public Sub New()
  End Sub

  Public Sub New(ByVal PntLoc As Point3d)
    _Point = PntLoc
  End Sub

  Public Sub New(ByVal PntLoc As Point3d, ByVal BulFac As Double)
    _Point = PntLoc
    _Bulge = BulFac
  End Sub

  Public Sub New(ByVal PntLoc As Point3d, ByVal BulFac As Double, ByVal VtxTyp As Integer)
    _Point = PntLoc
    _Bulge = BulFac
    _Type = VtxTyp
  End Sub

#End Region

#Region "Properties"

  Public Property Bulge() As Double

  Public Property Point() As Point3d

  Public Property Type() As Integer

#End Region


End Class
#End Region
