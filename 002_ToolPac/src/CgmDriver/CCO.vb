' Holds one direct colour component, read as an unsigned integer whose width is the
' configuration's DirectColorPrecision.
Imports System.IO

Namespace CgmDriver
    Friend Class CCO
        Inherits AbstractType

        Dim m_val As Integer

        Public Sub New(ByVal Configuration As DataTypeConfiguration)
            MyBase.Configuration = Configuration
        End Sub

        ''' <summary>
        ''' The configuration is stored before reading because ReadFromStream takes its width from
        ''' it.
        ''' </summary>
        Public Sub New(ByVal Configuration As DataTypeConfiguration, ByVal s As Stream)
            MyBase.Configuration = Configuration
            ReadFromStream(s)
        End Sub

        Public Overrides Function ReadFromStream(ByVal s As System.IO.Stream) As Integer
            m_val = BinaryUtil.ReadUI(s, Configuration.DirectColorPrecision)
            ' Returns the number of bits consumed, unlike Octets, which reports bytes: precision
            ' 24 gives 24 here and 3 there.
            Return Configuration.DirectColorPrecision
        End Function

        Public Overrides Function Octets() As Integer
            ' / is floating division and CInt rounds the result, which is exact for the multiples
            ' of 8 that ReadUI reads.
            Return CInt(Configuration.DirectColorPrecision / 8)
        End Function

        Public Overrides Function ToString() As String
            Return "CCO"
        End Function

        Public Property Val() As Integer
            Get
                Return m_val
            End Get
            Set(ByVal value As Integer)
                m_val = value
            End Set
        End Property

    End Class
End Namespace
