' Holds one direct colour component, read as an unsigned integer of DirectColorPrecision bits. The
' constructors assign the configuration before any read because ReadFromStream depends on it.
Namespace CgmDriver
    Class CCO : Inherits AbstractType
        Private m_val As Integer

        Sub New(ByVal Configuration As DataTypeConfiguration)
            Me.Configuration = Configuration
        End Sub

        Sub New(ByVal Configuration As DataTypeConfiguration, ByVal s As IO.Stream)
            Me.Configuration = Configuration
            ReadFromStream(s)
        End Sub

        ''' <summary>
        ''' Returns the number of bits consumed, not octets; Octets gives the byte count, so 24 bits
        ''' give 3.
        ''' </summary>
        Public Overrides Function ReadFromStream(s As IO.Stream) As Integer
            m_val = BinaryUtil.ReadUI(s, Configuration.DirectColorPrecision)
            Return Configuration.DirectColorPrecision
        End Function

        Public Overrides Function Octets() As Integer
            Return Configuration.DirectColorPrecision / 8
        End Function

        Public Overrides Function ToString() As String
            Return "CCO"
        End Function

        Public Property Val() As Integer
            Set(ByVal value As Integer)
                m_val = value
            End Set
            Get
                Return m_val
            End Get
        End Property


    End Class
End Namespace
