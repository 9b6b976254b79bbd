Namespace CgmDriver
    Public Class ConfigurationHelper
        Public Sub New(ByVal Configuration As DataTypeConfiguration)
            config = Configuration
        End Sub
        Private config As DataTypeConfiguration

        ''' <summary>
        ''' CMYK colours take four components; RGB, CIELAB, CIELUV, RGB-related and any
        ''' unrecognised model take three.
        ''' </summary>
        Public ReadOnly Property ColorSegmentCount As Integer
            Get
                Select Case config.ColorModel
                    Case DataTypeConfiguration.ColorModels.CIELAB : Return 3
                    Case DataTypeConfiguration.ColorModels.CIELUV : Return 3
                    Case DataTypeConfiguration.ColorModels.CMYK : Return 4
                    Case Else : Return 3
                End Select
            End Get
        End Property
    End Class
End Namespace
