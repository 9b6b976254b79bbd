' Base for values decoded from a stream under a shared DataTypeConfiguration; subclasses do the
' decoding and report their size, reading precisions from Configuration, so it must be set before
' any read.
Namespace CgmDriver
    Public MustInherit Class AbstractType

        Dim config As DataTypeConfiguration

        Public MustOverride Function ReadFromStream(ByVal s As IO.Stream) As Integer

        Public MustOverride Function Octets() As Integer

        Public MustOverride Overrides Function ToString() As String

        Public Sub ApplyConfiguration(ByVal Configuration As DataTypeConfiguration)
            config = Configuration
        End Sub

        Public Property Configuration() As DataTypeConfiguration
            Get
                Return config
            End Get
            Set(ByVal value As DataTypeConfiguration)
                config = value
            End Set
        End Property
    End Class
End Namespace
