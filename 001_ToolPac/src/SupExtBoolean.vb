Imports System.Runtime.InteropServices
Imports Teigha

''' <summary>
''' Extensions For Booleans values
''' </summary>
''' <remarks></remarks>
Public Module SupExtBoolean

    ''' <summary>
    '''inverted value
    ''' </summary>
    ''' <param name="BooVal">boolean</param>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function Inverted(BooVal As Boolean) As Boolean
        Return Not BooVal
    End Function
    ''' <summary>
    ''' Convert Boolean to Byte (0 for False and 1 for True)
    ''' </summary>
    ''' <param name="BooVal">boolean</param>
    ''' <returns>0 or 1</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToByte(BooVal As Boolean) As Byte
        ' IIf returns Object, which is narrowed to Byte on return.
        Return IIf(BooVal, 1, 0)
    End Function
    ''' <summary>
    ''' Convert Boolean to Integer (0 for False and 1 for True)
    ''' </summary>
    ''' <param name="BooVal">boolean</param>
    ''' <returns>0 or 1</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToInteger(BooVal As Boolean) As Integer
        Return IIf(BooVal, 1, 0)
    End Function
    ''' <summary>
    ''' replace True or False with first or second string
    ''' </summary>
    ''' <param name="BooVal">true or false</param>
    ''' <param name="UseStr">string if false and string if true separated with sepatator (example: "no§yes")</param>
    ''' <returns>different string</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToString(BooVal As Boolean, UseStr As String) As String
        ' The separator is whatever SplitChar picks from UseStr. Only its first character is used
        ' to split.
        Dim AppStr As String = SupExtStrings.SplitChar(UseStr)
        Dim StrSep As New List(Of String)(UseStr.Split(CChar(AppStr)))
        ' False returns the first part and True the second. IIf evaluates both, so text with fewer
        ' than two parts throws even for False.
        Return IIf(BooVal, StrSep.Item(1), StrSep.Item(0))
    End Function

    ''' <summary>
    ''' True if all objects in the list are false
    ''' </summary>
    ''' <param name="ChkLst">list of boolean</param>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function AllFalse(ByVal ChkLst As List(Of Boolean)) As Boolean
        ' An empty list gives True.
        Dim RetVal As Boolean = True
        For Each BooVal As Boolean In ChkLst
            If BooVal Then
                RetVal = False
                Exit For
            End If
        Next
        Return RetVal
    End Function
    ''' <summary>
    ''' True if all objects in the list are true
    ''' </summary>
    ''' <param name="ChkLst">list of boolean</param>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function AllTrue(ByVal ChkLst As List(Of Boolean)) As Boolean
        ' An empty list gives True, so AllTrue and AllFalse both hold on an empty list.
        Dim RetVal As Boolean = True
        For Each BooVal As Boolean In ChkLst
            If Not BooVal Then
                RetVal = False
                Exit For
            End If
        Next
        Return RetVal
    End Function
End Module
