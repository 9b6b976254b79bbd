' Holds the colour model and the bit precisions that decoders consult while reading values. Types
' such as CCO keep a reference to one instance and read it at decode time. GetHelper wraps the
' instance to derive values such as the colour component count.
Namespace CgmDriver
    Public Class DataTypeConfiguration

        ''' <summary>
        ''' Creates a new helper bound to this instance on each call; the helper holds no copy, so
        ''' it reflects later property changes.
        ''' </summary>
        Public Function GetHelper() As ConfigurationHelper
            Return New ConfigurationHelper(Me)
        End Function

        ''' <summary>
        ''' Stored as a plain Integer and compared against ColorModels by ConfigurationHelper;
        ''' values outside 1 to 5 are accepted and counted as 3 components.
        ''' </summary>
        Private m_colorModel As Integer
        Public Property ColorModel() As Integer
            Get
                Return m_colorModel
            End Get
            Set(ByVal value As Integer)
                m_colorModel = value
            End Set
        End Property

        Private m_colorIndexPrecision As Integer
        Public Property ColorIndexPrecision() As Integer
            Get
                Return m_colorIndexPrecision
            End Get
            Set(ByVal value As Integer)
                m_colorIndexPrecision = value
            End Set
        End Property

        ''' <summary>
        ''' Width in bits of a direct colour component, passed to BinaryUtil.ReadUI by CCO; left
        ''' unset it is 0, so a read consumes nothing and yields 0.
        ''' </summary>
        Private m_directColorPrecision As Integer
        Public Property DirectColorPrecision() As Integer
            Get
                Return m_directColorPrecision
            End Get
            Set(ByVal value As Integer)
                m_directColorPrecision = value
            End Set
        End Property

        Private m_indexPrecision As Integer
        Public Property IndexPrecision() As Integer
            Get
                Return m_indexPrecision
            End Get
            Set(ByVal value As Integer)
                m_indexPrecision = value
            End Set
        End Property

        Private m_fixedPrecision As Integer
        Public Property FixedPrecision() As Integer
            Get
                Return m_fixedPrecision
            End Get
            Set(ByVal value As Integer)
                m_fixedPrecision = value
            End Set
        End Property

        Private m_realPrecision As Integer
        Public Property RealPrecision() As Integer
            Get
                Return m_realPrecision
            End Get
            Set(ByVal value As Integer)
                m_realPrecision = value
            End Set
        End Property

        Private m_vdcIntegerPrecision As Integer
        Public Property VDCIntegerPrecision() As Integer
            Get
                Return m_vdcIntegerPrecision
            End Get
            Set(ByVal value As Integer)
                m_vdcIntegerPrecision = value
            End Set
        End Property

        Private m_namePrecision As Integer
        Public Property NamePrecision() As Integer
            Get
                Return m_namePrecision
            End Get
            Set(ByVal value As Integer)
                m_namePrecision = value
            End Set
        End Property

        ''' <summary>
        ''' Numbering starts at 1, so an unset ColorModel of 0 matches none of these.
        ''' </summary>
        Public Enum ColorModels
            RGB = 1
            CIELAB = 2
            CIELUV = 3
            CMYK = 4
            RGBRelated = 5
        End Enum

    End Class
End Namespace
