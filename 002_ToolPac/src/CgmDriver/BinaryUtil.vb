' Decodes big-endian integers, fixed-point numbers and characters from a stream at a bit precision
' the caller passes. ReadWord is the building block, and wider values are assembled from words and
' single bytes with the high part first. ReadSI treats the top bit as a sign and the remaining
' bits as magnitude. ReadFX joins a signed integer half and an unsigned fraction half. In ReadSI,
' ReadUI and ReadFX, a precision not listed reads nothing and yields zero.
Imports System.IO
Imports System.Math

Namespace CgmDriver
    Public Class BinaryUtil

        Public Shared Function ReadWord(ByVal s As IO.Stream) As Integer
            ' VB evaluates operands left to right, so the first byte read becomes the high byte:
            ' bytes 0x12 then 0x34 give 0x1234.
            Return (s.ReadByte << 8) Or s.ReadByte
        End Function

        Public Shared Function SignBit(ByVal rawInt As Long, ByVal precision As Integer) As Integer

            ' Returns -1 only when shifting right by precision-1 leaves exactly 1, that is, the
            ' top bit of a value of that width is set; with precision 8, 0x85 >> 7 is 1, so the
            ' sign is -1.
            If ((rawInt >> (precision - 1)) <> 1) Then
                Return 1
            Else
                Return -1
            End If
        End Function

        Public Shared Function ReadSI(ByVal s As IO.Stream, ByVal precision As Integer) As Integer
            Dim rawInt As Long
            Dim cleanInt As Integer
            Select Case precision
                Case 8
                    rawInt = s.ReadByte
                    cleanInt = rawInt And &H7F
                Case 16
                    rawInt = ReadWord(s)
                    cleanInt = rawInt And &H7FFF
                Case 24
                    rawInt = (ReadWord(s) << 8) Or s.ReadByte
                    cleanInt = rawInt And &H7FFFFF
                Case 32
                    rawInt = (CLng(ReadWord(s)) << 16) Or ReadWord(s)
                    cleanInt = rawInt And &H7FFFFFFF
                Case Else
                    rawInt = 0
                    cleanInt = 0
            End Select

            ' Magnitude from the low bits times the sign from the top bit: byte 0x85 at precision
            ' 8 gives 5 * -1 = -5.
            Return cleanInt * SignBit(rawInt, precision)
        End Function

        Public Shared Function ReadUI(ByVal s As IO.Stream, ByVal precision As Integer) As Integer
            Dim rawInt As Integer
            Select Case precision
                Case 8
                    rawInt = s.ReadByte
                Case 16
                    rawInt = ReadWord(s)
                Case 24
                    rawInt = (ReadWord(s) << 8) Or s.ReadByte
                Case 32
                    rawInt = (ReadWord(s) << 16) Or ReadWord(s)
                Case Else
                    rawInt = 0
            End Select
            Return rawInt
        End Function

        Public Shared Function ReadFX(ByVal s As IO.Stream, ByVal precision As Integer) As Double
            Dim ipart As Integer
            Dim fpart As Integer

            Select Case precision
                Case 16
                    ipart = ReadSI(s, 8)
                    fpart = ReadUI(s, 8)
                Case 32
                    ipart = ReadSI(s, 16)
                    fpart = ReadUI(s, 16)
                Case 64
                    ipart = ReadSI(s, 32)
                    fpart = ReadUI(s, 32)
                Case Else
                    ipart = 0
                    fpart = 0
            End Select

            Dim ipartDbl As Double
            Dim fpartDbl As Double

            ipartDbl = SupExtInteger.ToDouble(ipart)
            ' The fraction is scaled by 2 to the half precision: at 32 bits, fpart 0x8000 divided
            ' by 65536 adds 0.5.
            fpartDbl = fpart / Pow(2, precision \ 2)

            Return ipartDbl + fpartDbl

        End Function

        Public Shared Function ReadChar(ByVal s As IO.Stream, ByVal precision As Integer) As Char
            Select Case precision
                Case 8
                    Return ChrW(s.ReadByte)
                Case 16
                    Return ChrW(ReadWord(s))
                Case Else
                    ' Precisions other than 8 and 16 fall back to reading a single byte.
                    Return ChrW(s.ReadByte)
            End Select
        End Function

    End Class
End Namespace
