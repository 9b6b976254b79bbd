' Reads one element record: the header word gives the class, ID and parameter length, and the
' parameter bytes are copied into a MemoryStream exposed as Parameters.
Imports System.IO

Namespace CgmDriver
    Public Class Command

        Public Sub New()

        End Sub

        Public Sub New(ByVal s As Stream)
            LoadRecord(s)
        End Sub

        Private m_elementClass As Integer
        Public Property ElementClass() As Integer
            Get
                Return m_elementClass
            End Get
            Set(ByVal value As Integer)
                m_elementClass = value
            End Set
        End Property

        Private m_elementID As Integer
        Public Property ElementID() As Integer
            Get
                Return m_elementID
            End Get
            Set(ByVal value As Integer)
                m_elementID = value
            End Set
        End Property

        Private m_parameters As New MemoryStream
        Public ReadOnly Property Parameters() As Stream
            Get
                Return m_parameters
            End Get
        End Property

        Public Function LoadRecord(ByVal s As Stream) As Boolean

            Try
                Dim rawInt As Integer = BinaryUtil.ReadWord(s)
                ' The top 4 bits are the class, the next 7 the ID and the low 5 the length: header
                ' 0x0022 gives class 0, ID 1 and length 2.
                m_elementClass = rawInt >> 12
                m_elementID = (rawInt >> 5) And &H7F
                Dim paramLen As Integer = rawInt And &H1F
                ' A length field of 31 means the real length follows in the next word, whose top
                ' bit is discarded.
                If paramLen = &H1F Then
                    paramLen = BinaryUtil.ReadWord(s)
                    paramLen = paramLen And &H7FFF
                End If

                ' An odd length is padded by one byte so the source stream stays on a word
                ' boundary for the next header.
                If Not paramLen Mod 2 = 0 Then
                    paramLen += 1
                End If

                For i As Integer = 0 To paramLen - 1
                    m_parameters.WriteByte(s.ReadByte)
                Next

                ' Rewound so that readers of Parameters start at the first parameter byte.
                m_parameters.Seek(0, SeekOrigin.Begin)

            Catch ex As Exception
                Return False
            End Try

            Return True

        End Function

    End Class
End Namespace
