Option Strict Off
Option Explicit On

Public Module SupExtSingle
    ''' <summary>
    ''' Converts a Single value to an Integer.
    ''' </summary>
    ''' <param name="ChkVal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function ToInteger(ByVal ChkVal As Single) As Integer
        ' Convert.ToInt32 rounds halves to even: 2.5 gives 2, 3.5 gives 4. NaN or values outside
        ' the Int32 range throw OverflowException.
        Return System.Convert.ToInt32(ChkVal)
    End Function
    ''' <summary>
    ''' Converts a Single value to a Double.
    ''' </summary>
    ''' <param name="ChkVal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function ToDouble(ByVal ChkVal As Single) As Double
        ' The widening is exact, so a Single's binary error shows: 0.1F becomes 0.100000001490116.
        Return System.Convert.ToDouble(ChkVal)
    End Function
End Module
