' Decodes big-endian integers, fixed-point and floating-point numbers and characters at a
' precision given in bits. ReadWord underlies the other readers, and ReadFX combines a ReadSI
' whole part with a ReadUI fraction. ReadSI, ReadUI and ReadFP return 0 for unsupported precisions
' without reading.
Imports ToolPac.CgmDriver.DataTypeConfiguration

Namespace CgmDriver

    Public Class BinaryUtil

        Public Shared Function ReadWord(s As IO.Stream) As Integer
            ' Operands are evaluated left to right, so the first byte read is the high byte: 0x12
            ' then 0x34 give 0x1234.
            Return (s.ReadByte() << 8) Or (s.ReadByte())
        End Function

        Public Shared Function SignBit(rawInt As Long, precision As Integer) As Integer
            If rawInt >> precision - 1 = 1 Then Return -1
            Return 1
        End Function

        Public Shared Function ReadSI(s As IO.Stream, precision As Integer) As Integer
            Dim rawInt As Long, result As Integer
            Select Case precision
                ' Values are sign and magnitude: the top bit, tested by SignBit, only supplies the
                ' sign, so the 8-bit byte 0x85 gives 5 times -1, that is -5.
                Case 8 : rawInt = s.ReadByte() : result = rawInt And Int((2 ^ 7) - 1)
                Case 16 : rawInt = ReadWord(s) : result = rawInt And Int((2 ^ 15) - 1)
                Case 24 : rawInt = ReadWord(s) << 8 Or s.ReadByte() : result = rawInt And Int((2 ^ 23) - 1)
                Case 32 : rawInt = (CLng(ReadWord(s)) << 16) Or ReadWord(s) : result = rawInt And Int((2 ^ 31) - 1)
                Case Else
                    rawInt = 0 : result = 0
            End Select
            Return result * SignBit(rawInt, precision)
        End Function

        Public Shared Function ReadUI(s As IO.Stream, precision As Integer) As Integer
            Select Case precision
                Case 8 : Return s.ReadByte()
                Case 16 : Return ReadWord(s)
                Case 24 : Return (ReadWord(s) << 8) Or s.ReadByte()
                Case 32 : Return (ReadWord(s) << 16) Or ReadWord(s)
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Whole part is read signed and fraction unsigned, each at half the precision; the
        ''' fraction is divided by 2 to the power of half the precision.
        ''' </summary>
        Public Shared Function ReadFX(s As IO.Stream, precision As Integer) As Double
            Dim res As Integer, frac As Integer
            Select Case precision
                Case 16 : res = ReadSI(s, 8) : frac = ReadUI(s, 8)
                Case 32 : res = ReadSI(s, 16) : frac = ReadUI(s, 16)
                Case 64 : res = ReadSI(s, 32) : frac = ReadUI(s, 32)
                Case Else
                    res = 0 : frac = 0
            End Select
            Dim WholePart = SupExtInteger.ToDouble(res)
            ' At precision 32 the fraction is 16 bits wide, so a fraction of 0x8000 gives 32768 /
            ' 65536 = 0.5.
            Dim FractionalPart = frac / (2 ^ (precision \ 2))
            Return WholePart + FractionalPart
        End Function


        Public Shared Function ReadFP(s As IO.Stream, precision As Integer) As Double
            Dim sign As Integer, exponent As Integer, mantissa As Long
            Dim tmp As Integer
            Select Case precision
                ' The sign is in bit 15, the exponent is the next 8 bits, and the low 7 bits plus
                ' the second word form the 23-bit mantissa.
                Case 32
                    tmp = ReadWord(s)
                    sign = tmp >> 15
                    exponent = (tmp >> 7) And 255
                    mantissa = ((tmp) And 127) << 16 Or ReadWord(s)

                Case 64
                    tmp = ReadWord(s)
                    sign = tmp >> 15
                    exponent = (tmp >> 4) And 2047
                    ' CLng keeps the 48-, 32- and 16-bit shifts from overflowing Integer while the
                    ' 52-bit mantissa is built.
                    mantissa = (CLng(tmp And 15) << 48) Or (CLng(ReadWord(s)) << 32) Or (CLng(ReadWord(s)) << 16) Or ReadWord(s)

                Case Else
                    exponent = 0 : mantissa = 0 : sign = 0
            End Select

            ' An all-ones exponent returns 0 when the mantissa is non-zero, and otherwise the
            ' largest finite Double with the given sign.
            If exponent = 255 And precision = 32 Or exponent = 2047 And precision = 64 Then
                If mantissa <> 0 Then Return 0
                If sign = 0 Then Return Double.MaxValue Else Return Double.MinValue
            End If
            ' A zero exponent has no implicit leading 1, and the exponent is fixed at -126 or
            ' -1022.
            If exponent = 0 Then
                If mantissa = 0 Then Return 0
                Return If(sign = 0, 1, -1) * (mantissa / 2 ^ If(precision = 32, 23, 52)) * 2 ^ If(precision = 32, -126, -1022)
            End If
            ' Words 0x3FC0 0x0000 at 32 bits give exponent 127 and mantissa 0x400000, so the
            ' result is (0.5 + 1) * 2^0 = 1.5.
            Return If(sign = 0, 1, -1) * (mantissa / 2 ^ If(precision = 32, 23, 52) + 1) * 2 ^ (exponent - If(precision = 32, 127, 1023))
        End Function

        Public Shared Function ReadChar(s As IO.Stream, precision As Integer) As Char
            Select Case precision
                Case 8 : Return ChrW(s.ReadByte())
                Case 16 : Return ChrW(ReadWord(s))
                ' Precisions other than 8 and 16 read one byte.
                Case Else : Return ChrW(s.ReadByte())
            End Select
        End Function
    End Class
End Namespace
