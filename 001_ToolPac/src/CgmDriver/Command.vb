' Reads one command record: a header word split into class, ID and parameter length, then the
' parameter bytes, which are copied into an in-memory stream and rewound. Long parameter lists may
' span several partitions, each with its own length word, and all are appended to the same stream.
Namespace CgmDriver
    Public Class Command
        ' REQUIRED FIELDS
        Private m_elementClass As Integer
        Private m_elementID As Integer
        ''' <summary>
        ''' Holds the parameter bytes of every partition, pad bytes included; calling LoadRecord
        ''' again appends to it.
        ''' </summary>
        Private m_parameters As New IO.MemoryStream

        Sub New()

        End Sub

        Sub New(ByVal s As IO.Stream)
            If Not LoadRecord(s) Then Throw New IO.InvalidDataException("Command record could not be read.")
        End Sub

        Public Property ElementClass() As Integer
            Get
                Return m_elementClass
            End Get
            Set(ByVal value As Integer)
                m_elementClass = value
            End Set
        End Property

        Public Property ElementID() As Integer
            Get
                Return m_elementID
            End Get
            Set(ByVal value As Integer)
                m_elementID = value
            End Set
        End Property

        Public ReadOnly Property Parameters() As IO.Stream
            Get
                Return m_parameters
            End Get
        End Property

        Public Function LoadRecord(ByVal s As IO.Stream) As Boolean
            Dim PartitionedBitField As Integer
            Dim MoreFlag As Boolean = False
            Dim ParaListLen As Integer

            Try
                PartitionedBitField = BinaryUtil.ReadWord(s)
                ' From high to low, the header holds a 4-bit class, a 7-bit ID and a 5-bit length,
                ' so 0x1023 gives class 1, ID 1 and length 3.
                m_elementClass = PartitionedBitField >> 12
                m_elementID = (PartitionedBitField >> 5) And Int((2 ^ 7) - 1)
                ParaListLen = PartitionedBitField And Int((2 ^ 5) - 1)

                ' A length of 31 means the real length is in the next word, whose top bit flags
                ' further partitions.
                If ParaListLen = 31 Then
                    ParaListLen = BinaryUtil.ReadWord(s)
                    If ParaListLen >> 15 = 1 Then MoreFlag = True
                    ParaListLen = ParaListLen And Int((2 ^ 15) - 1)
                End If

                Do
                    ' Parameter data is padded to an even byte count, so a length of 3 copies 4
                    ' bytes.
                    If ParaListLen Mod 2 = 1 Then ParaListLen += 1

                    For i As Integer = 0 To ParaListLen - 1
                        m_parameters.WriteByte(s.ReadByte)
                    Next i

                    ' A set continuation flag means another partition follows, preceded by its own
                    ' flag and length word.
                    If Not MoreFlag Then Exit Do
                    ParaListLen = BinaryUtil.ReadWord(s)
                    MoreFlag = (ParaListLen >> 15 = 1)
                    ParaListLen = ParaListLen And Int((2 ^ 15) - 1)
                Loop

                m_parameters.Seek(0, IO.SeekOrigin.Begin)
            Catch ex As Exception
                Return False
            End Try

            Return True
        End Function
    End Class
End Namespace
