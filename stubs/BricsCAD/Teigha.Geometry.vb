' Stand-in for the host's geometry API (Teigha.Geometry, plus Extents3d/Extents2d): points, vectors, matrices, planes, collections, with real math.
Imports System.Globalization

Namespace Teigha.Geometry

    ''' <summary>
    ''' Point, vector and extents comparisons here always use these fixed bounds. The library's
    ''' IsEqualTo reads an adjustable global tolerance and also accepts a tolerance argument, which
    ''' this stub does not.
    ''' </summary>
    Friend Module GeTol
        Public Const EqualPoint As Double = 0.0000000001
        Public Const EqualVector As Double = 0.000000000001
        Public Function Num(v As Double) As String
            Return v.ToString(CultureInfo.InvariantCulture)
        End Function
    End Module

    Partial Public Structure Point2d
        Private ReadOnly mX, mY As Double
        Public Sub New(x As Double, y As Double)
            mX = x : mY = y
        End Sub
        Public ReadOnly Property X As Double
            Get
                Return mX
            End Get
        End Property
        Public ReadOnly Property Y As Double
            Get
                Return mY
            End Get
        End Property
        ''' A coordinate by index: 0 X, 1 Y.
        Default Public ReadOnly Property Item(index As Integer) As Double
            Get
                Return {mX, mY}(index)
            End Get
        End Property
        Public Function GetDistanceTo(p As Point2d) As Double
            Return GetVectorTo(p).Length
        End Function
        Public Function GetVectorTo(p As Point2d) As Vector2d
            Return New Vector2d(p.X - mX, p.Y - mY)
        End Function
        Public Function Add(v As Vector2d) As Point2d
            Return New Point2d(mX + v.X, mY + v.Y)
        End Function
        Public Function Subtract(v As Vector2d) As Point2d
            Return New Point2d(mX - v.X, mY - v.Y)
        End Function
        Public Function IsEqualTo(p As Point2d) As Boolean
            Return GetDistanceTo(p) <= GeTol.EqualPoint
        End Function
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Point2d AndAlso IsEqualTo(CType(obj, Point2d))
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return mX.GetHashCode() Xor (mY.GetHashCode() << 1)
        End Function
        Public Overrides Function ToString() As String
            Return "(" & Num(mX) & "," & Num(mY) & ")"
        End Function
        Public Shared Operator =(a As Point2d, b As Point2d) As Boolean
            Return a.IsEqualTo(b)
        End Operator
        Public Shared Operator <>(a As Point2d, b As Point2d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator
        Public Shared Operator +(p As Point2d, v As Vector2d) As Point2d
            Return p.Add(v)
        End Operator
        Public Shared Operator -(p As Point2d, v As Vector2d) As Point2d
            Return p.Subtract(v)
        End Operator
        Public Shared Operator -(a As Point2d, b As Point2d) As Vector2d
            Return b.GetVectorTo(a)
        End Operator
    End Structure

    Partial Public Structure Vector2d
        Private ReadOnly mX, mY As Double
        Public Sub New(x As Double, y As Double)
            mX = x : mY = y
        End Sub
        Public ReadOnly Property X As Double
            Get
                Return mX
            End Get
        End Property
        Public ReadOnly Property Y As Double
            Get
                Return mY
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(mX * mX + mY * mY)
            End Get
        End Property
        ' Angle from the X axis, counterclockwise, in [0, 2pi).
        Public ReadOnly Property Angle As Double
            Get
                Dim a As Double = Math.Atan2(mY, mX)
                If a < 0 Then a += 2 * Math.PI
                Return a
            End Get
        End Property
        Public Function GetNormal() As Vector2d
            Dim l As Double = Length
            Return If(l = 0, Me, New Vector2d(mX / l, mY / l))
        End Function
        Public Function IsEqualTo(v As Vector2d) As Boolean
            Return New Vector2d(v.X - mX, v.Y - mY).Length <= GeTol.EqualVector
        End Function
        Public Function IsPerpendicularTo(v As Vector2d) As Boolean
            Return Math.Abs(GetNormal().X * v.GetNormal().X + GetNormal().Y * v.GetNormal().Y) <= GeTol.EqualVector
        End Function
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Vector2d AndAlso IsEqualTo(CType(obj, Vector2d))
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return mX.GetHashCode() Xor (mY.GetHashCode() << 1)
        End Function
        Public Overrides Function ToString() As String
            Return "(" & Num(mX) & "," & Num(mY) & ")"
        End Function
        Public Shared Operator =(a As Vector2d, b As Vector2d) As Boolean
            Return a.IsEqualTo(b)
        End Operator
        Public Shared Operator <>(a As Vector2d, b As Vector2d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator
        Public Shared Operator +(a As Vector2d, b As Vector2d) As Vector2d
            Return New Vector2d(a.X + b.X, a.Y + b.Y)
        End Operator
        Public Shared Operator -(a As Vector2d, b As Vector2d) As Vector2d
            Return New Vector2d(a.X - b.X, a.Y - b.Y)
        End Operator
        Public Shared Operator -(a As Vector2d) As Vector2d
            Return New Vector2d(-a.X, -a.Y)
        End Operator
        Public Shared Operator *(a As Vector2d, f As Double) As Vector2d
            Return New Vector2d(a.X * f, a.Y * f)
        End Operator
        Public Shared Operator *(f As Double, a As Vector2d) As Vector2d
            Return New Vector2d(a.X * f, a.Y * f)
        End Operator
        Public Shared Operator /(a As Vector2d, f As Double) As Vector2d
            Return New Vector2d(a.X / f, a.Y / f)
        End Operator
    End Structure

    Partial Public Structure Point3d
        Private ReadOnly mX, mY, mZ As Double
        Public Sub New(x As Double, y As Double, z As Double)
            mX = x : mY = y : mZ = z
        End Sub
        Public ReadOnly Property X As Double
            Get
                Return mX
            End Get
        End Property
        Public ReadOnly Property Y As Double
            Get
                Return mY
            End Get
        End Property
        Public ReadOnly Property Z As Double
            Get
                Return mZ
            End Get
        End Property
        ''' A coordinate by index: 0 X, 1 Y, 2 Z.
        Default Public ReadOnly Property Item(index As Integer) As Double
            Get
                Return {mX, mY, mZ}(index)
            End Get
        End Property
        Public Shared ReadOnly Property Origin As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property
        Public Function DistanceTo(p As Point3d) As Double
            Return GetVectorTo(p).Length
        End Function
        Public Function GetVectorTo(p As Point3d) As Vector3d
            Return New Vector3d(p.X - mX, p.Y - mY, p.Z - mZ)
        End Function
        Public Function GetAsVector() As Vector3d
            Return New Vector3d(mX, mY, mZ)
        End Function
        Public Function Add(v As Vector3d) As Point3d
            Return New Point3d(mX + v.X, mY + v.Y, mZ + v.Z)
        End Function
        Public Function Subtract(v As Vector3d) As Point3d
            Return New Point3d(mX - v.X, mY - v.Y, mZ - v.Z)
        End Function
        Public Function MultiplyBy(f As Double) As Point3d
            Return New Point3d(mX * f, mY * f, mZ * f)
        End Function
        Public Function ScaleBy(factor As Double, center As Point3d) As Point3d
            Return center + center.GetVectorTo(Me) * factor
        End Function
        Public Function TransformBy(m As Matrix3d) As Point3d
            Return m.Apply(mX, mY, mZ, 1)
        End Function
        ' Coordinates of the point in the plane's own system (origin, U and V axes).
        Public Function Convert2d(pl As Plane) As Point2d
            Dim v As Vector3d = pl.PointOnPlane.GetVectorTo(Me)
            Return New Point2d(v.DotProduct(pl.UAxis), v.DotProduct(pl.VAxis))
        End Function
        Public Function IsEqualTo(p As Point3d) As Boolean
            Return DistanceTo(p) <= GeTol.EqualPoint
        End Function
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Point3d AndAlso IsEqualTo(CType(obj, Point3d))
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return mX.GetHashCode() Xor (mY.GetHashCode() << 1) Xor (mZ.GetHashCode() << 2)
        End Function
        Public Overrides Function ToString() As String
            Return "(" & Num(mX) & "," & Num(mY) & "," & Num(mZ) & ")"
        End Function
        Public Shared Operator =(a As Point3d, b As Point3d) As Boolean
            Return a.IsEqualTo(b)
        End Operator
        Public Shared Operator <>(a As Point3d, b As Point3d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator
        Public Shared Operator +(p As Point3d, v As Vector3d) As Point3d
            Return p.Add(v)
        End Operator
        Public Shared Operator -(p As Point3d, v As Vector3d) As Point3d
            Return p.Subtract(v)
        End Operator
        Public Shared Operator -(a As Point3d, b As Point3d) As Vector3d
            Return b.GetVectorTo(a)
        End Operator
        Public Shared Operator *(p As Point3d, f As Double) As Point3d
            Return p.MultiplyBy(f)
        End Operator
        Public Shared Operator *(m As Matrix3d, p As Point3d) As Point3d
            Return p.TransformBy(m)
        End Operator
    End Structure

    Partial Public Structure Vector3d
        Private ReadOnly mX, mY, mZ As Double
        Public Sub New(x As Double, y As Double, z As Double)
            mX = x : mY = y : mZ = z
        End Sub
        Public ReadOnly Property X As Double
            Get
                Return mX
            End Get
        End Property
        Public ReadOnly Property Y As Double
            Get
                Return mY
            End Get
        End Property
        Public ReadOnly Property Z As Double
            Get
                Return mZ
            End Get
        End Property
        Public Shared ReadOnly Property XAxis As Vector3d
            Get
                Return New Vector3d(1, 0, 0)
            End Get
        End Property
        Public Shared ReadOnly Property YAxis As Vector3d
            Get
                Return New Vector3d(0, 1, 0)
            End Get
        End Property
        Public Shared ReadOnly Property ZAxis As Vector3d
            Get
                Return New Vector3d(0, 0, 1)
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(mX * mX + mY * mY + mZ * mZ)
            End Get
        End Property
        Public Function GetNormal() As Vector3d
            Dim l As Double = Length
            Return If(l = 0, Me, New Vector3d(mX / l, mY / l, mZ / l))
        End Function
        Public Function Negate() As Vector3d
            Return New Vector3d(-mX, -mY, -mZ)
        End Function
        Public Function MultiplyBy(f As Double) As Vector3d
            Return New Vector3d(mX * f, mY * f, mZ * f)
        End Function
        Public Function DivideBy(f As Double) As Vector3d
            Return New Vector3d(mX / f, mY / f, mZ / f)
        End Function
        Public Function DotProduct(v As Vector3d) As Double
            Return mX * v.X + mY * v.Y + mZ * v.Z
        End Function
        Public Function CrossProduct(v As Vector3d) As Vector3d
            Return New Vector3d(mY * v.Z - mZ * v.Y, mZ * v.X - mX * v.Z, mX * v.Y - mY * v.X)
        End Function
        ' Angle between the two vectors, in [0, pi].
        Public Function GetAngleTo(v As Vector3d) As Double
            Return Math.Atan2(CrossProduct(v).Length, DotProduct(v))
        End Function
        ' Angle from this vector to v turning about refAxis, in [0, 2pi).
        Public Function GetAngleTo(v As Vector3d, refAxis As Vector3d) As Double
            Dim a As Double = GetAngleTo(v)
            If CrossProduct(v).DotProduct(refAxis) < 0 Then a = 2 * Math.PI - a
            Return If(a >= 2 * Math.PI, 0, a)
        End Function
        ' Angle of the projection into the plane, measured from the plane's U axis about its normal, in [0, 2pi).
        Public Function AngleOnPlane(pl As Plane) As Double
            Dim a As Double = Math.Atan2(DotProduct(pl.VAxis), DotProduct(pl.UAxis))
            If a < 0 Then a += 2 * Math.PI
            Return a
        End Function
        ' Arbitrary axis algorithm: a unit vector perpendicular to this one.
        Public Function GetPerpendicularVector() As Vector3d
            Dim n As Vector3d = GetNormal()
            If Math.Abs(n.X) < 1.0 / 64 AndAlso Math.Abs(n.Y) < 1.0 / 64 Then
                Return YAxis.CrossProduct(n).GetNormal()
            End If
            Return ZAxis.CrossProduct(n).GetNormal()
        End Function
        Public Function TransformBy(m As Matrix3d) As Vector3d
            Dim p As Point3d = m.Apply(mX, mY, mZ, 0)
            Return New Vector3d(p.X, p.Y, p.Z)
        End Function
        Public Function IsEqualTo(v As Vector3d) As Boolean
            Return (Me - v).Length <= GeTol.EqualVector
        End Function
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Vector3d AndAlso IsEqualTo(CType(obj, Vector3d))
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return mX.GetHashCode() Xor (mY.GetHashCode() << 1) Xor (mZ.GetHashCode() << 2)
        End Function
        Public Overrides Function ToString() As String
            Return "(" & Num(mX) & "," & Num(mY) & "," & Num(mZ) & ")"
        End Function
        Public Shared Operator =(a As Vector3d, b As Vector3d) As Boolean
            Return a.IsEqualTo(b)
        End Operator
        Public Shared Operator <>(a As Vector3d, b As Vector3d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator
        Public Shared Operator +(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator
        Public Shared Operator -(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator
        Public Shared Operator -(a As Vector3d) As Vector3d
            Return a.Negate()
        End Operator
        Public Shared Operator *(a As Vector3d, f As Double) As Vector3d
            Return a.MultiplyBy(f)
        End Operator
        Public Shared Operator *(f As Double, a As Vector3d) As Vector3d
            Return a.MultiplyBy(f)
        End Operator
        Public Shared Operator *(m As Matrix3d, v As Vector3d) As Vector3d
            Return v.TransformBy(m)
        End Operator
        Public Shared Operator /(a As Vector3d, f As Double) As Vector3d
            Return a.DivideBy(f)
        End Operator
    End Structure

    Partial Public Structure Scale3d
        Private ReadOnly mX, mY, mZ As Double
        Public Sub New(x As Double, y As Double, z As Double)
            mX = x : mY = y : mZ = z
        End Sub
        Public ReadOnly Property X As Double
            Get
                Return mX
            End Get
        End Property
        Public ReadOnly Property Y As Double
            Get
                Return mY
            End Get
        End Property
        Public ReadOnly Property Z As Double
            Get
                Return mZ
            End Get
        End Property
        Public Shared Operator *(a As Scale3d, b As Scale3d) As Scale3d
            Return New Scale3d(a.mX * b.mX, a.mY * b.mY, a.mZ * b.mZ)
        End Operator
        Public Overrides Function ToString() As String
            Return "(" & Num(mX) & "," & Num(mY) & "," & Num(mZ) & ")"
        End Function
    End Structure

    ' 4x4 matrix, row-major; points are column vectors (p' = M * p). A default (unset) matrix is all zeros, as in the host.
    Partial Public Structure Matrix3d
        Private ReadOnly m() As Double

        Public Sub New(values() As Double)
            m = CType(values.Clone(), Double())
        End Sub

        Default Public ReadOnly Property Item(row As Integer, col As Integer) As Double
            Get
                Return If(m Is Nothing, 0.0, m(row * 4 + col))
            End Get
        End Property

        Public Overrides Function Equals(obj As Object) As Boolean
            If Not TypeOf obj Is Matrix3d Then Return False
            Dim o As Matrix3d = CType(obj, Matrix3d)
            For i = 0 To 15
                If Me(i \ 4, i Mod 4) <> o(i \ 4, i Mod 4) Then Return False
            Next
            Return True
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Me(0, 0).GetHashCode() Xor Me(1, 1).GetHashCode() Xor Me(2, 2).GetHashCode() Xor Me(0, 3).GetHashCode()
        End Function

        Friend Function Apply(x As Double, y As Double, z As Double, w As Double) As Point3d
            Dim rx As Double = Me(0, 0) * x + Me(0, 1) * y + Me(0, 2) * z + Me(0, 3) * w
            Dim ry As Double = Me(1, 0) * x + Me(1, 1) * y + Me(1, 2) * z + Me(1, 3) * w
            Dim rz As Double = Me(2, 0) * x + Me(2, 1) * y + Me(2, 2) * z + Me(2, 3) * w
            If w <> 0 Then
                Dim rw As Double = Me(3, 0) * x + Me(3, 1) * y + Me(3, 2) * z + Me(3, 3) * w
                If rw <> 0 AndAlso rw <> 1 Then Return New Point3d(rx / rw, ry / rw, rz / rw)
            End If
            Return New Point3d(rx, ry, rz)
        End Function

        ' Matrix whose columns are the axes and whose translation is the origin.
        Private Shared Function FromAxes(o As Point3d, x As Vector3d, y As Vector3d, z As Vector3d) As Matrix3d
            Return New Matrix3d(New Double() {x.X, y.X, z.X, o.X, x.Y, y.Y, z.Y, o.Y, x.Z, y.Z, z.Z, o.Z, 0, 0, 0, 1})
        End Function

        Public Shared ReadOnly Property Identity As Matrix3d
            Get
                Return New Matrix3d(New Double() {1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1})
            End Get
        End Property

        Public Shared Function Displacement(v As Vector3d) As Matrix3d
            Return New Matrix3d(New Double() {1, 0, 0, v.X, 0, 1, 0, v.Y, 0, 0, 1, v.Z, 0, 0, 0, 1})
        End Function

        Public Shared Function Scaling(factor As Double, center As Point3d) As Matrix3d
            Dim k As Double = 1 - factor
            Return New Matrix3d(New Double() {factor, 0, 0, center.X * k, 0, factor, 0, center.Y * k, 0, 0, factor, center.Z * k, 0, 0, 0, 1})
        End Function

        ' Rotation by angle (radians, right-handed) about axis through center.
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim u As Vector3d = axis.GetNormal()
            Dim c As Double = Math.Cos(angle), s As Double = Math.Sin(angle), t As Double = 1 - c
            Dim r00 = t * u.X * u.X + c, r01 = t * u.X * u.Y - s * u.Z, r02 = t * u.X * u.Z + s * u.Y
            Dim r10 = t * u.X * u.Y + s * u.Z, r11 = t * u.Y * u.Y + c, r12 = t * u.Y * u.Z - s * u.X
            Dim r20 = t * u.X * u.Z - s * u.Y, r21 = t * u.Y * u.Z + s * u.X, r22 = t * u.Z * u.Z + c
            Dim cx = center.X, cy = center.Y, cz = center.Z
            Return New Matrix3d(New Double() {
                r00, r01, r02, cx - (r00 * cx + r01 * cy + r02 * cz),
                r10, r11, r12, cy - (r10 * cx + r11 * cy + r12 * cz),
                r20, r21, r22, cz - (r20 * cx + r21 * cy + r22 * cz),
                0, 0, 0, 1})
        End Function

        ' Maps plane coordinates (U, V, normal) to world coordinates.
        Public Shared Function PlaneToWorld(pl As Plane) As Matrix3d
            Return FromAxes(pl.PointOnPlane, pl.UAxis, pl.VAxis, pl.Normal)
        End Function
        Public Shared Function PlaneToWorld(normal As Vector3d) As Matrix3d
            Return PlaneToWorld(New Plane(Point3d.Origin, normal))
        End Function

        ' Maps the "from" coordinate system onto the "to" coordinate system.
        Public Shared Function AlignCoordinateSystem(fromOrigin As Point3d, fromXAxis As Vector3d, fromYAxis As Vector3d, fromZAxis As Vector3d,
                                                     toOrigin As Point3d, toXAxis As Vector3d, toYAxis As Vector3d, toZAxis As Vector3d) As Matrix3d
            Return FromAxes(toOrigin, toXAxis, toYAxis, toZAxis) * FromAxes(fromOrigin, fromXAxis, fromYAxis, fromZAxis).Inverse()
        End Function

        Public Function Inverse() As Matrix3d
            Dim a(3, 7) As Double
            For r As Integer = 0 To 3
                For c As Integer = 0 To 3
                    a(r, c) = Me(r, c)
                Next
                a(r, 4 + r) = 1
            Next
            For c As Integer = 0 To 3
                Dim piv As Integer = c
                For r As Integer = c + 1 To 3
                    If Math.Abs(a(r, c)) > Math.Abs(a(piv, c)) Then piv = r
                Next
                If a(piv, c) = 0 Then Throw New InvalidOperationException("Matrix is singular")
                For k As Integer = 0 To 7
                    Dim tmp As Double = a(c, k) : a(c, k) = a(piv, k) : a(piv, k) = tmp
                Next
                Dim d As Double = a(c, c)
                For k As Integer = 0 To 7
                    a(c, k) /= d
                Next
                For r As Integer = 0 To 3
                    If r <> c AndAlso a(r, c) <> 0 Then
                        Dim f As Double = a(r, c)
                        For k As Integer = 0 To 7
                            a(r, k) -= f * a(c, k)
                        Next
                    End If
                Next
            Next
            Dim res(15) As Double
            For r As Integer = 0 To 3
                For c As Integer = 0 To 3
                    res(r * 4 + c) = a(r, 4 + c)
                Next
            Next
            Return New Matrix3d(res)
        End Function

        ' leftSide * Me
        Public Function PreMultiplyBy(leftSide As Matrix3d) As Matrix3d
            Return leftSide * Me
        End Function

        ' Me * rightSide
        Public Function PostMultiplyBy(rightSide As Matrix3d) As Matrix3d
            Return Me * rightSide
        End Function

        Public Shared Operator *(a As Matrix3d, b As Matrix3d) As Matrix3d
            Dim res(15) As Double
            For r As Integer = 0 To 3
                For c As Integer = 0 To 3
                    Dim s As Double = 0
                    For k As Integer = 0 To 3
                        s += a(r, k) * b(k, c)
                    Next
                    res(r * 4 + c) = s
                Next
            Next
            Return New Matrix3d(res)
        End Operator

        Public Overrides Function ToString() As String
            Dim parts As New List(Of String)
            For r As Integer = 0 To 3
                parts.Add("(" & Num(Me(r, 0)) & "," & Num(Me(r, 1)) & "," & Num(Me(r, 2)) & "," & Num(Me(r, 3)) & ")")
            Next
            Return "(" & String.Join(",", parts) & ")"
        End Function
    End Structure

    Partial Public Structure CoordinateSystem3d
        Private ReadOnly mOrigin As Point3d
        Private ReadOnly mX, mY As Vector3d
        Public Sub New(origin As Point3d, xAxis As Vector3d, yAxis As Vector3d)
            mOrigin = origin : mX = xAxis : mY = yAxis
        End Sub
        Public ReadOnly Property Origin As Point3d
            Get
                Return mOrigin
            End Get
        End Property
        Public ReadOnly Property Xaxis As Vector3d
            Get
                Return mX
            End Get
        End Property
        Public ReadOnly Property Yaxis As Vector3d
            Get
                Return mY
            End Get
        End Property
        Public ReadOnly Property Zaxis As Vector3d
            Get
                Return mX.CrossProduct(mY)
            End Get
        End Property
    End Structure

    Partial Public Structure Matrix3d
        ' The coordinate system the matrix maps the world axes to: its translation and its first two columns.
        Public ReadOnly Property CoordinateSystem3d As CoordinateSystem3d
            Get
                Return New CoordinateSystem3d(New Point3d(Me(0, 3), Me(1, 3), Me(2, 3)), New Vector3d(Me(0, 0), Me(1, 0), Me(2, 0)), New Vector3d(Me(0, 1), Me(1, 1), Me(2, 1)))
            End Get
        End Property
    End Structure

    Partial Public MustInherit Class Entity3d
        Implements IDisposable
        ''' <summary>
        ''' Dispose is empty in this stub. The library's geometry entities wrap a native object that
        ''' Dispose releases.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Partial Public MustInherit Class Entity2d
        Implements IDisposable
        ''' <summary>
        ''' Dispose is empty here too, unlike the library, where it frees the native 2d entity.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ' Plane through a point with a normal; New Plane() is the world XY plane.
    ' Its U axis comes from the normal by the arbitrary axis algorithm, V = normal x U.
    Partial Public Class Plane
        Inherits Entity3d
        Private ReadOnly mOrigin As Point3d
        Private ReadOnly mNormal As Vector3d
        Public Sub New()
            Me.New(Point3d.Origin, Vector3d.ZAxis)
        End Sub
        Public Sub New(origin As Point3d, normal As Vector3d)
            mOrigin = origin
            mNormal = normal.GetNormal()
        End Sub
        Public ReadOnly Property PointOnPlane As Point3d
            Get
                Return mOrigin
            End Get
        End Property
        Public ReadOnly Property Normal As Vector3d
            Get
                Return mNormal
            End Get
        End Property
        Friend ReadOnly Property UAxis As Vector3d
            Get
                Return mNormal.GetPerpendicularVector()
            End Get
        End Property
        Friend ReadOnly Property VAxis As Vector3d
            Get
                Return mNormal.CrossProduct(UAxis)
            End Get
        End Property
    End Class

    Partial Public Class Point2dCollection
        Inherits System.Collections.ObjectModel.Collection(Of Point2d)
        Implements IDisposable
        Public Sub New()
        End Sub
        Public Sub New(values() As Point2d)
            MyBase.New(New List(Of Point2d)(values))
        End Sub
        Public Function ToArray() As Point2d()
            Return Items.ToArray()
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Partial Public Class Point3dCollection
        Inherits System.Collections.ObjectModel.Collection(Of Point3d)
        Implements IDisposable
        Public Sub New()
        End Sub
        Public Sub New(values() As Point3d)
            MyBase.New(New List(Of Point3d)(values))
        End Sub
        Public Function ToArray() As Point3d()
            Return Items.ToArray()
        End Function
        ''' <summary>
        ''' Dispose on this and the other collections in this stub does nothing, since the items
        ''' live in a managed list. The library's collection wraps a native array that Dispose
        ''' frees.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Partial Public Class DoubleCollection
        Inherits System.Collections.ObjectModel.Collection(Of Double)
        Implements IDisposable
        Public Sub New()
        End Sub
        Public Sub New(values() As Double)
            MyBase.New(New List(Of Double)(values))
        End Sub
        Public Function ToArray() As Double()
            Return Items.ToArray()
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Partial Public Class IntegerCollection
        Inherits System.Collections.ObjectModel.Collection(Of Integer)
        Implements IDisposable
        Public Sub New()
        End Sub
        Public Sub New(values() As Integer)
            MyBase.New(New List(Of Integer)(values))
        End Sub
        Public Function ToArray() As Integer()
            Return Items.ToArray()
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Partial Public Class Int32Collection
        Inherits System.Collections.ObjectModel.Collection(Of Integer)
        Implements IDisposable
        Public Sub New()
        End Sub
        Public Sub New(capacity As Integer)
            MyBase.New(New List(Of Integer)(capacity))
        End Sub
        Public Sub New(values() As Integer)
            MyBase.New(New List(Of Integer)(values))
        End Sub
        Public Function ToArray() As Integer()
            Return Items.ToArray()
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace Teigha.DatabaseServices

    Partial Public Structure Extents3d
        Private mMin, mMax As Teigha.Geometry.Point3d
        ' A default-constructed Extents3d is empty: its first added point sets both corners.
        Private mSet As Boolean
        Public Sub New(min As Teigha.Geometry.Point3d, max As Teigha.Geometry.Point3d)
            mMin = min : mMax = max : mSet = True
        End Sub
        Public ReadOnly Property MinPoint As Teigha.Geometry.Point3d
            Get
                Return mMin
            End Get
        End Property
        Public ReadOnly Property MaxPoint As Teigha.Geometry.Point3d
            Get
                Return mMax
            End Get
        End Property
        Public Sub [Set](min As Teigha.Geometry.Point3d, max As Teigha.Geometry.Point3d)
            mMin = min : mMax = max : mSet = True
        End Sub
        Public Sub AddPoint(p As Teigha.Geometry.Point3d)
            If Not mSet Then
                mMin = p : mMax = p : mSet = True
                Return
            End If
            mMin = New Teigha.Geometry.Point3d(Math.Min(mMin.X, p.X), Math.Min(mMin.Y, p.Y), Math.Min(mMin.Z, p.Z))
            mMax = New Teigha.Geometry.Point3d(Math.Max(mMax.X, p.X), Math.Max(mMax.Y, p.Y), Math.Max(mMax.Z, p.Z))
        End Sub
        Public Sub AddExtents(e As Extents3d)
            AddPoint(e.MinPoint)
            AddPoint(e.MaxPoint)
        End Sub
        ' Adds the two corners moved by v.
        Public Sub ExpandBy(v As Teigha.Geometry.Vector3d)
            Dim a As Teigha.Geometry.Point3d = mMin + v, b As Teigha.Geometry.Point3d = mMax + v
            AddPoint(a)
            AddPoint(b)
        End Sub
        ' The box around the eight transformed corners.
        Public Sub TransformBy(m As Teigha.Geometry.Matrix3d)
            Dim lo As Teigha.Geometry.Point3d = mMin, hi As Teigha.Geometry.Point3d = mMax
            Dim first As Boolean = True
            For i As Integer = 0 To 7
                Dim p As New Teigha.Geometry.Point3d(If((i And 1) = 0, lo.X, hi.X), If((i And 2) = 0, lo.Y, hi.Y), If((i And 4) = 0, lo.Z, hi.Z))
                p = p.TransformBy(m)
                If first Then
                    mMin = p : mMax = p : first = False
                Else
                    AddPoint(p)
                End If
            Next
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & mMin.ToString() & "," & mMax.ToString() & ")"
        End Function
    End Structure

    Partial Public Structure Extents2d
        Private mMin, mMax As Teigha.Geometry.Point2d
        Public Sub New(min As Teigha.Geometry.Point2d, max As Teigha.Geometry.Point2d)
            mMin = min : mMax = max
        End Sub
        Public Sub New(minX As Double, minY As Double, maxX As Double, maxY As Double)
            mMin = New Teigha.Geometry.Point2d(minX, minY) : mMax = New Teigha.Geometry.Point2d(maxX, maxY)
        End Sub
        Public ReadOnly Property MinPoint As Teigha.Geometry.Point2d
            Get
                Return mMin
            End Get
        End Property
        Public ReadOnly Property MaxPoint As Teigha.Geometry.Point2d
            Get
                Return mMax
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return "(" & mMin.ToString() & "," & mMax.ToString() & ")"
        End Function
    End Structure

End Namespace
