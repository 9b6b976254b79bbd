Imports System.Runtime.CompilerServices

Public Module SupExtInteger
''' <summary>Structure containing a pair of Integer values</summary>
Public Structure IntegerPair
    ''' <summary>
    ''' Integer is Int32, so IntegerPair and Int32Pair share the same layout.
    ''' </summary>
    Public Item1 As Integer
    Public Item2 As Integer
End Structure

''' <summary>Structure containing a pair of Integer32 (int) values</summary>
Public Structure Int32Pair
    Public Item1 As Int32
    Public Item2 As Int32
End Structure

''' <summary>Structure containing a pair of Integer16 (short) values</summary>
Public Structure Int16Pair
    Public Item1 As Int16
    Public Item2 As Int16
End Structure
#Region "Support"
    ''' <summary>Adds an Integer value to a List of Integer value</summary>
    ''' <param name="ChkLst">List of integer values</param>
    ''' <param name="ChkInt">Integer value to Add</param>
    <Extension()> _
    Public Sub CheckAdd(ByRef ChkLst As List(Of Integer), ChkInt As Integer)
        ' Linear search keeps the list free of duplicates.
        If ChkLst.IndexOf(ChkInt) = -1 Then ChkLst.Add(ChkInt)
    End Sub

    ''' <returns>Returns the Last Entry of a List(Of Integer)</returns>
    ''' <param name="ChkLst">List of Integer values</param>
    ''' <remarks>Returns Zero if ChkLst is Empty</remarks>
    <Extension()> _
    Public Function Last(ByRef ChkLst As List(Of Integer)) As Integer
        ' An empty list returns 0, which cannot be told apart from a stored 0.
        If ChkLst.Count > 0 Then
            Return ChkLst(ChkLst.Count - 1)
        Else
            Return 0
        End If
    End Function
#End Region

#Region "Math"
    ' https://en.wikipedia.org/wiki/Integer

    ''' <summary>Adds two integers A + B</summary>
    <Extension()> _
    Public Function Add(ChkVal As Integer, AddVal As Integer) As Integer
        Return ChkVal + AddVal
    End Function

    ''' <returns>Tests if ChkVal is Between ValOne and ValTwo</returns>
    <Extension()> _
    Public Function Between(ChkVal As Integer, ValOne As Integer, ValTwo As Integer) As Boolean
        If Not ValTwo = ValOne Then
            If Not ChkVal < ValOne AndAlso Not ChkVal > ValTwo Then Return True
            If Not ChkVal < ValTwo AndAlso Not ChkVal > ValOne Then Return True
        Else
            Return ChkVal = ValOne
        End If
        Return False
    End Function

    <Extension()> _
    Public Function IsEven(ChkVal As Integer) As Boolean
        Return ChkVal Mod 2 = 0
    End Function

    <Extension()> _
    Public Function IsOdd(ChkVal As Integer) As Boolean
        ' Tests <> 0 because a negative odd value gives -1, for example -3 Mod 2 = -1.
        Return ChkVal Mod 2 <> 0
    End Function

    <Extension()> _
    Public Function IsZero(ChkVal As Integer) As Boolean
        Return ChkVal = 0
    End Function

    ''' <returns>Subtract two integers A - B</returns>
    <Extension()> _
    Public Function Subtract(ChkVal As Integer, SubVal As Integer) As Integer
        Return ChkVal - SubVal
    End Function

#Region "Conversions"
    <Extension()> _
    Public Function ToDouble(ChkVal As Integer) As Double
        Return Convert.ToDouble(ChkVal)
    End Function

    <Extension()> _
    Public Function ToSingle(ChkVal As Integer) As Single
        ' Single holds 24 mantissa bits, so values above 16,777,216 can round. For example,
        ' 16,777,217 becomes 16,777,216.
        Return Convert.ToSingle(ChkVal)
    End Function
#End Region
#End Region
End Module
