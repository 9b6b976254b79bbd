Option Strict Off
Option Explicit On

Imports TD = Teigha.Geometry
Public Module SupExtScale3d
    ''' <summary>
    ''' Returns True if all the elements X, Y, and Z are equal. 
    ''' </summary>
    ''' <param name="SclFac"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function AllEqual(ByVal SclFac As TD.Scale3d) As Boolean
        ' Exact Double comparison, so 1.0 and 0.9999999 count as different; Equal with a decimal
        ' count compares after rounding.
        Return SclFac.X.Equals(SclFac.Y) AndAlso SclFac.Y.Equals(SclFac.Z)
    End Function
    ''' <summary>
    ''' Returns the average of the Scale3d (X, Y, and Z) values, or in case Z = 0, then average of X and Y.
    ''' </summary>
    ''' <param name="SclFac"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function Average(ByVal SclFac As TD.Scale3d) As Double
        ' A Z of exactly zero is taken as a 2D scale: (2, 4, 0) averages to 3, not 2.
        If SclFac.Z.Equals(0.0) Then
            Return (SclFac.X + SclFac.Y) * 0.5   'Returns the Average of the X and Y scale only
        Else
            ' Divides the sum by 3, so (3, 3,
            ' 3) gives exactly 3.
            Return (SclFac.X + SclFac.Y + SclFac.Z) / 3.0   'Returns the Average of All three scales (X, Y, and Z)
        End If
    End Function
    ''' <summary>
    ''' Returns the average of the Scale3d X & Y components.
    ''' </summary>
    ''' <param name="SclFac"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function Average2d(ByVal SclFac As TD.Scale3d) As Double
        Return (SclFac.X + SclFac.Y) * 0.5   'Returns the Average of the X and Y scale only
    End Function
    ''' <summary>
    ''' Returns a bool indicating whether the scale factors X, Y and Z are equal. 
    ''' </summary>
    ''' <param name="SclFac"></param>
    ''' <param name="NumDec">Scale factors are rounded to the number of decimals defined before making comparison. </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function Equal(ByVal SclFac As TD.Scale3d, ByVal NumDec As Integer) As Boolean
        Equal = False
        ' Equal stays False unless both rounded pairs match; X and Z are never compared directly,
        ' but equality of both pairs implies it.
        If SupGenDouble.RoundTo(SclFac.X, NumDec).Equals(SupGenDouble.RoundTo(SclFac.Y, NumDec)) Then
            If SupGenDouble.RoundTo(SclFac.Y, NumDec).Equals(SupGenDouble.RoundTo(SclFac.Z, NumDec)) Then
                Equal = True
            End If
        End If
    End Function
End Module
