Namespace CgmDriver
    Public Class ConfigurationHelper
        Public Sub New(ByVal Configuration As DataTypeConfiguration)
            config = Configuration
        End Sub
        Private config As DataTypeConfiguration

        ''' <summary>
        ''' CIELAB, CIELUV and CMYK colours take four components; RGB, RGB-related and any
        ''' unrecognised model take three.
        ''' </summary>
        Public ReadOnly Property ColorSegmentCount As Integer
            Get
                Select Case config.ColorModel
                    Case DataTypeConfiguration.ColorModels.CIELAB : Return 4
                    Case DataTypeConfiguration.ColorModels.CIELUV : Return 4
                    Case DataTypeConfiguration.ColorModels.CMYK : Return 4
                    Case Else : Return 3
                End Select
            End Get
        End Property
    End Class
End Namespace
