' Extends Boolean with negation, 1-or-0 conversion to Byte or Integer, a pick between two texts
' from one delimited string, and all-False or all-True checks over a list.
#Region " Imports "

#End Region 'Imports

#Region " Module SupExtBoolean "
Public Module SupExtBoolean

#Region " Function Inverted "
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Inverted(ByVal BooVal As Boolean) As Boolean
        Return Not (BooVal)
    End Function
#End Region 'Inverted

#Region " Function ToByte "
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToByte(ByVal BooVal As Boolean) As Byte
        ' IIf returns Object, so the 1 or 0 is cast back to Byte.
        Return CType(IIf(BooVal, 1, 0), Byte)
    End Function
#End Region 'ToByte

#Region " Function ToInteger "
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToInteger(ByVal BooVal As Boolean) As Integer
        Return CType(IIf(BooVal, 1, 0), Integer)
    End Function
#End Region 'ToInteger

#Region " Function ToString "
    ''' <summary>
    ''' Returns a String, according to a String passed in parameters, representing the Boolean value. 
    ''' </summary>
    ''' <param name="BooVal">Boolean to convert.</param>
    ''' <param name="UseStr">A String, that can be separated using Char like ",".</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToString(ByVal BooVal As Boolean, ByVal UseStr As String) As String
        Dim SpltChr As String = SplitChar(UseStr)
        ' CChar keeps only the first separator character; piece 0 is the True text and piece 1 the
        ' False text, and because IIf evaluates both, UseStr needs two pieces even for True.
        Dim SpltLst As New List(Of String)(UseStr.Split(CChar(SpltChr)))
        Return CStr(IIf(BooVal, SpltLst(0), SpltLst(1)))
    End Function
#End Region 'ToString

#Region " Function AllFalse "
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AllFalse(ByVal ChkLst As List(Of Boolean)) As Boolean
        ' Starting True makes an empty list count as all False; the loop stops at the first True.
        Dim BRet As Boolean = True

        For Each ChkVal As Boolean In ChkLst
            If ChkVal Then
                BRet = False
                Exit For
            End If
        Next

        Return BRet
    End Function
#End Region 'AllFalse

#Region " Function AllTrue "
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AllTrue(ByVal ChkLst As List(Of Boolean)) As Boolean
        ' An empty list likewise counts as all True.
        Dim BRet As Boolean = True

        For Each ChkVal As Boolean In ChkLst
            If Not ChkVal Then
                BRet = False
                Exit For
            End If
        Next

        Return BRet
    End Function
#End Region 'AllTrue

End Module
#End Region 'Module SupExtBoolean
