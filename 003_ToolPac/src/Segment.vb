' Holds a straight or bulged span between two 3D points, which can carry vertex indices, an
' ObjectId and a spare Double tag. The three Compare methods return 1 when both ends match in the
' same order, -1 when they match reversed and 0 otherwise. They differ only in what they compare:
' XY only, full 3D points, or indices. Normalize and Reverse reorder the ends in place and negate
' the bulge, while Reversed leaves this segment alone and builds a new one. Lengths, slope,
' midpoint and intersection come from shared helper functions.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class Segment
    ''' <summary>
    ''' -1 means no vertex index was given; only the four-argument constructor sets BegInd and
    ''' EndInd.
    ''' </summary>
    Public Property BegInd As Integer = -1
    Public Property BegPnt As Point3d = Nothing
    Public Property BulFac As Double = 0
    Public Property EndInd As Integer = -1
    Public Property EndPnt As Point3d = Nothing
    Public Property TagDbl As Double
    Public Property TagOid As ObjectId

    Public Sub New()

    End Sub

    Public Sub New(BegPnt As Point3d, EndPnt As Point3d)

        Me.BegPnt = BegPnt
        Me.EndPnt = EndPnt

    End Sub

    Public Sub New(BegPnt As Point3d, EndPnt As Point3d, BulFac As Double)

        Me.BegPnt = BegPnt
        Me.EndPnt = EndPnt
        Me.BulFac = BulFac

    End Sub

    Public Sub New(BegPnt As Point3d, EndPnt As Point3d, BegInd As Integer, EndInd As Integer)

        Me.BegPnt = BegPnt
        Me.EndPnt = EndPnt
        Me.BegInd = BegInd
        Me.EndInd = EndInd

    End Sub

    Public Function Angle() As Double

        Return SupGenMath.AngleMath(BegPnt, EndPnt)

    End Function

    ''' <summary>
    ''' Points are projected through To2D first, so two segments that differ only in Z still match.
    ''' </summary>
    Public Function Compare2d(CmpSeg As Segment) As Integer

        If To2D(Me.BegPnt).Equals(To2D(CmpSeg.BegPnt)) Then
            If To2D(Me.EndPnt).Equals(To2D(CmpSeg.EndPnt)) Then Return 1
        End If

        If To2D(Me.BegPnt).Equals(To2D(CmpSeg.EndPnt)) Then
            If To2D(Me.EndPnt).Equals(To2D(CmpSeg.BegPnt)) Then Return -1
        End If

        Return 0

    End Function

    Public Function Compare3d(CmpSeg As Segment) As Integer

        If Me.BegPnt.Equals(CmpSeg.BegPnt) Then
            If Me.EndPnt.Equals(CmpSeg.EndPnt) Then Return 1
        End If

        If Me.BegPnt.Equals(CmpSeg.EndPnt) Then
            If Me.EndPnt.Equals(CmpSeg.BegPnt) Then Return -1
        End If

        Return 0

    End Function

    ''' <summary>
    ''' Two segments built without indices both hold -1 on each end, so they compare as 1.
    ''' </summary>
    Public Function CompareId(CmpSeg As Segment) As Integer

        If Me.BegInd.Equals(CmpSeg.BegInd) Then
            If Me.EndInd.Equals(CmpSeg.EndInd) Then Return 1
        End If

        If Me.BegInd.Equals(CmpSeg.EndInd) Then
            If Me.EndInd.Equals(CmpSeg.BegInd) Then Return -1
        End If

        Return 0

    End Function

    ''' <summary>
    ''' The segment counts as intersecting only when PntIntDirDir reports exactly one intersection;
    ''' the computed point itself is discarded.
    ''' </summary>
    Public Function Intersects(CmpSeg As Segment) As Boolean

        Dim IntPnt As Point3d = Nothing
        Dim NumInt As Integer = PntIntDirDir(Me.BegPnt, Me.EndPnt, CmpSeg.BegPnt, CmpSeg.EndPnt, IntPnt)

        Return (NumInt = 1)

    End Function

    Public Function IsFlat() As Boolean

        ' Double equality is used, so Z values that differ only by rounding noise are not flat.
        Return Me.BegPnt.Z.Equals(Me.EndPnt.Z)

    End Function

    Public Function IsUphill() As Boolean

        Return Me.BegPnt.Z < Me.EndPnt.Z

    End Function

    ''' <summary>
    ''' A bulged segment (nonzero BulFac) reports 0 rather than an arc length.
    ''' </summary>
    Public ReadOnly Property Length2D As Double

        Get

            If Me.BulFac.Equals(0) Then
                Return DistanceTo(Me._BegPnt, Me._EndPnt, False)
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property Length3D As Double

        Get

            If Me.BulFac.Equals(0) Then
                Return DistanceTo(Me._BegPnt, Me._EndPnt, True)
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Puts the smaller X first, or the smaller Y when X ties; e.g. (5,2)-&gt;(1,7) becomes
    ''' (1,7)-&gt;(5,2), and (3,9)-&gt;(3,4) becomes (3,4)-&gt;(3,9).
    ''' </summary>
    Public Sub Normalize()

        If Me._EndPnt.X < Me._BegPnt.X Then
            Call Me.Reverse()
        ElseIf Me._EndPnt.X.Equals(Me._BegPnt.X) AndAlso Me._EndPnt.Y < Me._BegPnt.Y Then
            Call Me.Reverse()
        End If

    End Sub

    Public ReadOnly Property MidPnt As Point3d

        Get
            Return HalfWayTo(Me._BegPnt, Me._EndPnt)
        End Get

    End Property

    ''' <summary>
    ''' Negating BulFac when the ends swap keeps an arc bulging to the same side.
    ''' </summary>
    Public Sub Reverse()

        SwapWith(Me._BegPnt, Me._EndPnt)
        BulFac = -BulFac

    End Sub

    ''' <summary>
    ''' Only the points and the negated bulge are copied; indices and tags stay at their defaults.
    ''' </summary>
    Public Function Reversed() As Segment

        Return New Segment(Me._EndPnt, Me._BegPnt, -Me._BulFac)

    End Function

    ''' <summary>
    ''' Rounding to DecPlc decimals (default 2) can make nearly equal endpoints compare equal in
    ''' Compare3d and in endpoint matching.
    ''' </summary>
    Public Sub RoundTo(Optional DecPlc As Integer = 2)

        Me._BegPnt = Rounded(Me._BegPnt, DecPlc)
        Me._EndPnt = Rounded(Me._EndPnt, DecPlc)

    End Sub

    Public ReadOnly Property Slope As Double

        Get
            Return SlopeTo(Me._BegPnt, Me._EndPnt)
        End Get

    End Property


End Class
