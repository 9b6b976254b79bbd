' Holds the colour model and the bit precisions that decoders such as CCO read with. GetHelper
' wraps this same instance, so helper results follow any later changes.
Namespace CgmDriver
    Public Class DataTypeConfiguration
        Public Sub New()

        End Sub

        Public Function GetHelper() As ConfigurationHelper
            Return New ConfigurationHelper(Me)
        End Function

        Public Enum ColorModels
            RGB = 1
            CIELAB = 2
            CIELUV = 3
            CMYK = 4
            RGBRelated = 5
        End Enum


        ''' <summary>
        ''' This is an Integer that is compared with ColorModels values; unset, it is 0, which the
        ''' helper treats as three components.
        ''' </summary>
        Public Property ColorModel As Integer

        Public Property ColorIndexPrecision() As Integer

        Public Property DirectColorPrecision As Integer

        Public Property IndexPrecision As Integer

        Public Property FixedPrecision As Integer

        Public Property RealPrecision As Integer

        Public Property VDCIntegerPrecision As Integer

        Public Property NamePrecision As Integer

    End Class
End Namespace
