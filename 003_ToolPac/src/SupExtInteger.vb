''' <summary>
''' Integer helper extensions: an order-free range check, parity and zero tests, add and subtract
''' wrappers, conversions to Double and Single, a no-duplicate add and a last-item read for Int32
''' lists, and three plain two-field pair structures. Every function is self-contained, so none
''' depends on another being called first.
''' </summary>
Public Module SupExtInteger

    Public Function Add(ByVal ChkVal As System.Int32, ByVal AddVal As System.Int32) As System.Int32
        Return ChkVal + AddVal
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function Between(ByVal ChkVal As System.Int32, ByVal ValOne As System.Int32, ByVal ValTwo As System.Int32) As Boolean 'Performance alter for checking between starting numbers

        ' Bounds may come in either order: Between(5, 10, 1) skips the first branch, takes this
        ' ElseIf and tests 1 to 10, giving True. Both ends count as inside.
        If ValTwo > ValOne Then
            If ChkVal >= ValOne AndAlso ChkVal <= ValTwo Then
                Return True
            End If
        ElseIf ValTwo < ValOne Then
            If ChkVal >= ValTwo AndAlso ChkVal <= ValOne Then
                Return True
            End If
        ElseIf ValTwo = ValOne Then
            ' Equal bounds match only that exact value.
            Return (ChkVal = ValOne)
        End If

        Return False

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsEven(ByVal ChkVal As System.Int32) As Boolean

        ' VB Mod keeps the sign of the dividend, so -3 Mod 2 is -1; IsOdd tests for <> 0 rather
        ' than = 1, which keeps negative odd numbers odd.
        Return (ChkVal Mod 2 = 0)

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsOdd(ByVal ChkVal As System.Int32) As Boolean

        Return (ChkVal Mod 2 <> 0)

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsZero(ByVal ChkVal As System.Int32) As Boolean

        Return (ChkVal = 0)

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function Subtract(ByVal ChkVal As System.Int32, ByVal SubVal As System.Int32) As System.Int32 'Similar to add just so ther is a matching command on every call

        Return ChkVal - SubVal

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToDouble(ByVal ChkVal As System.Int32) As Double

        Return Convert.ToDouble(ChkVal)

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToSingle(ByVal ChkVal As System.Int32) As Single

        Return Convert.ToSingle(ChkVal)

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Sub CheckAdd(ByRef ChkLst As List(Of System.Int32), ByVal ChkInt As System.Int32)

        ' IndexOf is a linear scan, so each CheckAdd costs time in proportion to the list length,
        ' and values already present are silently ignored.
        If ChkLst.IndexOf(ChkInt) = -1 Then
            ChkLst.Add(ChkInt)
        End If

    End Sub

    <System.Runtime.CompilerServices.Extension()> _
    Public Function Last(ByRef ChkLst As List(Of System.Int32)) As System.Int32

        ' An empty list gives Nothing, which for Int32 is 0, so callers cannot tell an empty list
        ' from one that ends in 0.
        If ChkLst.Count > 0 Then
            Last = ChkLst.Item(ChkLst.Count - 1)
        Else
            Last = Nothing
        End If

    End Function

    ''' <summary>
    ''' Fields start at 0 when not set; there is no check or relation between Item1 and Item2.
    ''' </summary>
    Public Structure Int16Pair
        Dim Item1 As Int16
        Dim Item2 As Int16
    End Structure

    Public Structure Int32Pair
        Dim Item1 As Int32
        Dim Item2 As Int32
    End Structure

    Public Structure IntegerPair
        Dim Item1 As Integer
        Dim Item2 As Integer
    End Structure

End Module
