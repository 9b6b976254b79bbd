' Derives the number of colour components from a configuration's ColorModel.
Namespace CgmDriver
    Public Class ConfigurationHelper

        ReadOnly Property ColorSegmentCount() As Integer
            Get
                ' ColorModel is read on every access through the stored reference, so later
                ' changes to the configuration show up; CMYK gives 4, and every other value,
                ' including RGB and unknown ones, gives 3.
                Select Case config.ColorModel
                    Case DataTypeConfiguration.ColorModels.CIELAB
                        Return 3
                    Case DataTypeConfiguration.ColorModels.CIELUV
                        Return 3
                    Case DataTypeConfiguration.ColorModels.CMYK
                        Return 4
                    Case Else
                        Return 3
                End Select
            End Get
        End Property

        Private config As DataTypeConfiguration
        Public Sub New(ByVal Configuration As DataTypeConfiguration)
            config = Configuration
        End Sub

    End Class
End Namespace
