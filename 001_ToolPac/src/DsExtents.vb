' Keeps an axis-aligned 3D bounding box as running minimum and maximum X, Y and Z values. The
' minimums start at Double.MaxValue and the maximums at Double.MinValue, so the first point
' applied sets both corners. Apply widens the box from a point, a point list or another box, and
' Width, Height and Thickness report the spans.
Imports System.Collections.Generic
Imports System.Linq

Public Class DsExtents

  Private X1 As Double = Double.MaxValue
  Private Y1 As Double = Double.MaxValue
  Private Z1 As Double = Double.MaxValue
  Private X2 As Double = Double.MinValue
  Private Y2 As Double = Double.MinValue
  Private Z2 As Double = Double.MinValue

  Public Sub Apply(ByVal NewPnt As PointXYZ)

    X1 = Math.Min(X1, NewPnt.X)
    Y1 = Math.Min(Y1, NewPnt.Y)
    Z1 = Math.Min(Z1, NewPnt.Z)

    X2 = Math.Max(X2, NewPnt.X)
    Y2 = Math.Max(Y2, NewPnt.Y)
    Z2 = Math.Max(Z2, NewPnt.Z)

  End Sub

  ''' <summary>
  ''' Merges through the other box's corners; an untouched other box still holds its start values,
  ''' so it changes nothing.
  ''' </summary>
  Public Sub Apply(ByVal ExtObj As DsExtents)

    X1 = Math.Min(X1, ExtObj.MinPnt.X)
    Y1 = Math.Min(Y1, ExtObj.MinPnt.Y)
    Z1 = Math.Min(Z1, ExtObj.MinPnt.Z)

    X2 = Math.Max(X2, ExtObj.MaxPnt.X)
    Y2 = Math.Max(Y2, ExtObj.MaxPnt.Y)
    Z2 = Math.Max(Z2, ExtObj.MaxPnt.Z)

  End Sub

  Public Sub Apply(ByVal PntLst As List(Of PointXYZ))

    For Each CurPnt In PntLst
      Me.Apply(CurPnt)
    Next

  End Sub

  ''' <summary>
  ''' Double.MinValue is the negative of MaxValue, so one Abs test catches either start value; this
  ''' stays False until a point is applied.
  ''' </summary>
  Public ReadOnly Property IsValid() As Boolean

    Get
      Dim RetVal As Boolean = True
      If Math.Abs(X1) = Double.MaxValue Then RetVal = False
      If Math.Abs(Y1) = Double.MaxValue Then RetVal = False
      If Math.Abs(Z1) = Double.MaxValue Then RetVal = False

      If Math.Abs(X2) = Double.MaxValue Then RetVal = False
      If Math.Abs(Y2) = Double.MaxValue Then RetVal = False
      If Math.Abs(Z2) = Double.MaxValue Then RetVal = False

      Return RetVal
    End Get

  End Property

  ''' <summary>
  ''' For points (1,2,0) and (4,7,3), Width is 3, Height is 5 and Thickness is 3.
  ''' </summary>
  Public ReadOnly Property Height() As Double
    Get
      Return Y2 - Y1
    End Get
  End Property

  Public ReadOnly Property MinPnt() As PointXYZ
    Get
      Dim RetPnt As PointXYZ
      RetPnt.X = X1
      RetPnt.Y = Y1
      RetPnt.Z = Z1
      Return RetPnt
    End Get
  End Property

  Public ReadOnly Property MaxPnt() As PointXYZ
    Get
      Dim RetPnt As PointXYZ
      RetPnt.X = X2
      RetPnt.Y = Y2
      RetPnt.Z = Z2
      Return RetPnt
    End Get
  End Property

  Public Sub New()
  End Sub

  ''' <summary>
  ''' P1 is stored as the minimum corner and P2 as the maximum, without any reordering.
  ''' </summary>
  Public Sub New(ByVal P1 As PointXYZ, ByVal P2 As PointXYZ)
    X1 = P1.X
    Y1 = P1.Y
    Z1 = P1.Z
    X2 = P2.X
    Y2 = P2.Y
    Z2 = P2.Z
  End Sub

  Public Sub New(ByVal PntLst As List(Of PointXYZ))
    ' Runs first so the start values are in place before the list is applied.
    Me.New()
    Me.Apply(PntLst)
  End Sub

  Public ReadOnly Property Thickness() As Double
    Get
      Return Z2 - Z1
    End Get
  End Property

  Public ReadOnly Property Width() As Double
    Get
      Return X2 - X1
    End Get
  End Property

End Class
