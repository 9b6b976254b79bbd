' Integer extension helpers for arithmetic, inclusive range tests, parity and zero checks,
' duplicate-free list adds, safe last-item reads and conversions to floating point, plus three
' plain pair structures. Each method stands alone with no shared state, so they can be called in
' any order.
Imports System.Collections.Generic
Imports System.Runtime.CompilerServices

Public Module SupExtInteger
    <Extension()>
    Public Function Add(ByVal ChkVal As Integer, ByVal AddVal As Integer) As Integer
        Return ChkVal + AddVal
    End Function

    <Extension()>
    Public Function Between(ByVal ChkVal As Integer, ByVal ValOne As Integer, ByVal ValTwo As Integer) As Boolean
        ' The range is inclusive at both ends and the bounds may come in either order; for
        ' example, 5.Between(10, 1) takes the second branch and returns True.
        If ValTwo > ValOne Then
            If ChkVal < ValOne Then Return False
            If ChkVal > ValTwo Then Return False
            Return True
        ElseIf ValTwo < ValOne Then
            If ChkVal < ValTwo Then Return False
            If ChkVal > ValOne Then Return False
            Return True
        ElseIf ValTwo = ValOne Then
            ' With equal bounds, only that exact value is inside the range.
            Return (ChkVal = ValOne)
        End If
        Return False
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Sub CheckAdd(ByRef ChkLst As List(Of Integer), ByVal ChkInt As Integer)
        ' IndexOf is a linear search, so the value is added only when it is absent and this call
        ' never creates a duplicate.
        If ChkLst.IndexOf(ChkInt) = -1 Then ChkLst.Add(ChkInt)
    End Sub

    ''' <summary>
    ''' check to see if the number is even
    ''' </summary>
    ''' <param name="ChkVal"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function IsEven(ByVal ChkVal As Integer) As Boolean
        Return ChkVal Mod 2 = 0
    End Function

    ''' <summary>
    ''' check to see if the number is odd
    ''' </summary>
    ''' <param name="ChkVal"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function IsOdd(ByVal ChkVal As Integer) As Boolean
        ' Testing for a nonzero remainder also catches negatives, since Mod keeps the sign of the
        ' dividend: -3 Mod 2 is -1, not 1.
        Return (ChkVal Mod 2 <> 0)
    End Function

    <Extension()>
    Public Function IsZero(ByVal ChkVal As Integer) As Boolean
        Return ChkVal = 0
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Last(ByRef ChkLst As List(Of Integer)) As Integer
        ' An empty list yields 0, which callers cannot tell apart from a stored 0.
        If ChkLst.Count > 0 Then
            Return ChkLst(ChkLst.Count - 1)
        Else
            Return 0
        End If
    End Function

    <Extension()>
    Public Function Subtract(ByVal ChkVal As Integer, ByVal SubVal As Integer) As Integer
        Return ChkVal - SubVal
    End Function

    <Extension()>
    Public Function ToDouble(ByVal ChkVal As Integer) As Double
        Return Convert.ToDouble(ChkVal)
    End Function

    <Extension()>
    Public Function ToSingle(ByVal ChkVal As Integer) As System.Single
        Return Convert.ToSingle(ChkVal)
    End Function

#Region "Structures"

    Public Structure Int16Pair
        Public Item1 As Int16
        Public Item2 As Int16
    End Structure

    ''' <summary>
    ''' Integer and Int32 are the same type in VB, so Int32Pair and IntegerPair have identical
    ''' layouts.
    ''' </summary>
    Public Structure Int32Pair
        Public Item1 As Int32
        Public Item2 As Int32
    End Structure

    Public Structure IntegerPair
        Public Item1 As Integer
        Public Item2 As Integer
    End Structure

#End Region

End Module
