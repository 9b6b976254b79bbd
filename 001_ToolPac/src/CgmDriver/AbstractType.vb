' Base for values decoded from a binary stream; subclasses read as many bits as the shared
' DataTypeConfiguration precisions specify. The configuration must be assigned before
' ReadFromStream or Octets is called.
Imports ToolPac.CgmDriver.DataTypeConfiguration

Namespace CgmDriver
    Public MustInherit Class AbstractType

        Private config As DataTypeConfiguration
        Public MustOverride Function ReadFromStream(ByVal s As IO.Stream) As Integer
        Public MustOverride Function Octets() As Integer
        Public MustOverride Overrides Function ToString() As String

        ''' <summary>
        ''' This and the Configuration setter write the same field, so either can be used.
        ''' </summary>
        Public Sub ApplyConfiguration(Configuration As DataTypeConfiguration)
            config = Configuration
        End Sub

        Public Property Configuration As DataTypeConfiguration
            Get
                Return config
            End Get
            Set(value As DataTypeConfiguration)
                config = value
            End Set
        End Property
    End Class
End Namespace
