Public Module SupExtBoolean
    ''' <summary>
    ''' Inveted boolean
    ''' </summary>
    ''' <param name="BooVal">boolean</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Inverted(ByVal BooVal As Boolean) As Boolean
        Return Not BooVal
    End Function
    ''' <summary>
    ''' Get byte for boollean
    ''' </summary>
    ''' <param name="BooVal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToByte(ByVal BooVal As Boolean) As Byte
        ' IIf returns Object, so the 1 or 0 is converted to Byte on return.
        Return IIf(BooVal, 1, 0)
    End Function
    ''' <summary>
    ''' Get integer for boollean
    ''' </summary>
    ''' <param name="BooVal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToInteger(ByVal BooVal As Boolean) As Integer
        Return IIf(BooVal, 1, 0)
    End Function
    ''' <summary>
    ''' get a string acording to boolean value and a correponding string separated by a single character (may be , ; or |
    ''' </summary>
    ''' <param name="BooVal"></param>
    ''' <param name="UseStr">String with both values separated by the spliting character</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToString(ByVal BooVal As Boolean, ByVal UseStr As String) As String
        Dim xSpl As String = SplitChar(UseStr)
        Dim spl As New List(Of String)(UseStr.Split(xSpl))
        ' IIf evaluates both branches, so UseStr must split into at least two parts even when
        ' BooVal is True. For example "Yes,No" gives "Yes" for True and "No" for False.
        Return IIf(BooVal, spl(0), spl(1))
    End Function
    ''' <summary>
    ''' Returns True when all elements of the list are false
    ''' </summary>
    ''' <param name="ChkLst"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function AllFalse(ByVal ChkLst As List(Of Boolean)) As Boolean
        ' An empty list counts as all false, and the loop stops at the first True.
        AllFalse = True
        For Each Elem In ChkLst
            If Elem Then
                AllFalse = False
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns True when all elements of the list are True
    ''' </summary>
    ''' <param name="ChkLst">List of booleans</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function AllTrue(ByVal ChkLst As List(Of Boolean)) As Boolean
        ' An empty list counts as all true, and the loop stops at the first False.
        AllTrue = True
        For Each Elem In ChkLst
            If Not Elem Then
                AllTrue = False
                Exit For
            End If
        Next
    End Function
End Module
