Imports Brx = Bricscad.ApplicationServices.Application
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Bricscad.EditorInput
Imports Bricscad.ApplicationServices

Public Module SupExtScale3d

    ''' <summary>Returns the average value of the scale</summary>
    ''' <param name="SclFac">Scale factor Scale3d</param>
    ''' <returns></returns> 
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension>
    Public Function Average(SclFac As Scale3d) As Double
        'ensures 2D answer if Z value is zero.

        If SclFac.Z.Equals(0) Then
            Return (SclFac.X + SclFac.Y) * 0.5
        Else
            ' Divides the sum by three. For example, (3, 3, 3) gives 3.
            Return (SclFac.X + SclFac.Y + SclFac.Z) / 3.0
        End If
    End Function


    ''' <summary>Returns the 2D average value of the scale</summary>
    ''' <param name="SclFac">Scale factor Scale3d</param>
    ''' <returns>Double</returns> 
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension>
    Public Function Average2d(SclFac As Scale3d) As Double
        Return (SclFac.X + SclFac.Y) * 0.5
    End Function


    ''' <summary>tests if x & y & z scale factor values are all the same</summary>
    ''' <param name="SclFac">Scale factor Scale3d</param>
    ''' <returns>Boolean</returns> 
    <Runtime.CompilerServices.Extension>
    Public Function AllEqual(SclFac As Scale3d) As Boolean
        ' Exact comparison with no tolerance.
        Return SclFac.X.Equals(SclFac.Y) AndAlso SclFac.Y.Equals(SclFac.Z)
    End Function


    ''' <summary>tests if x & y & z scale factor values are all the same</summary>
    ''' <param name="SclFac">Scale factor Teigha3d.scale3d</param>
    ''' <returns>Boolean</returns> 
    '''<remarks>added here [20/5/22]</remarks>
    <Runtime.CompilerServices.Extension>
    Public Function Equal(SclFac As Scale3d, NumDec As Integer) As Boolean
        Dim RtnBol As Boolean
        Dim SclX As Double
        RtnBol = False
        ' Each factor is rounded to NumDec places before comparing. For example, with NumDec
        ' 2, X = 1.001 and Y = 1.004 both round to 1.00 and count as equal.
        SclX = SupGenDouble.RoundTo(Sclfac.X, NumDec)
        If SclX.Equals(SupGenDouble.RoundTo(Sclfac.Y, NumDec)) Then
            If SupGenDouble.RoundTo(Sclfac.Y, NumDec).Equals(SupGenDouble.RoundTo(Sclfac.Z, NumDec)) Then
                RtnBol = True
            End If
        End If
        Return RtnBol
    End Function

End Module
