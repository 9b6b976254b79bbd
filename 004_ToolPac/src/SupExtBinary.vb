Option Explicit On
Option Infer On
Option Strict On

Imports System.Runtime.CompilerServices

''' <summary>  Binary (file) View Extension Routines </summary>
Public Module SupExtBinary

    ''' <summary>  Reads a Double from file </summary>
    ''' <param name="BinRed">  The System.IO.BinaryReader filehandle to read </param>
    ''' <param name="RevByt">  if true reverse the bytes before extracting the double value </param>
    ''' <returns>  The read double value </returns>
    ''' <remarks>  if RevByt = True the Array containing the bytes is reversed before converting to a value. </remarks>
    <Extension>
    Public Function ReadDouble(ByVal BinRed As System.IO.BinaryReader,
                               ByVal RevByt As Boolean) As Double
        ' With False the bytes are taken in BinaryReader's own order, which is always
        ' little-endian.
        If Not RevByt Then
            Return BinRed.ReadDouble
        End If
        '<-Reverse array before giving back value is required
        Dim B() As Byte = BinRed.ReadBytes(8)
        ' Reversing the eight bytes converts the opposite byte order into the host order
        ' BitConverter uses. On a little-endian host, stored 3F F0 00 00 00 00 00 00 gives
        ' 1.0.
        Array.Reverse(B)
        ' Near the end of the stream ReadBytes returns fewer than 8 bytes, and BitConverter
        ' then throws ArgumentException instead of giving a partial value.
        Return BitConverter.ToDouble(B, 0)

    End Function

    ''' <summary>  Reads an Short (Int16 value) from file </summary>
    ''' <param name="BinRed">  The System.IO.BinaryReader filehandle to read </param>
    ''' <param name="RevByt">  if true reverse the bytes before extracting the integer value </param>
    ''' <returns>  The read short (Int16) value </returns>
    ''' <remarks>  if RevByt = True the Array containing the bytes is reversed before converting to a value. </remarks>
    <Extension>
    Public Function ReadInt16(ByVal BinRed As System.IO.BinaryReader,
                              ByVal RevByt As Boolean) As Short
        If Not RevByt Then
            Return BinRed.ReadInt16
        End If
        ' On a little-endian host, stored bytes 01 02 give 258 when reversed and 513 when not.
        Dim B() As Byte = BinRed.ReadBytes(2)
        Array.Reverse(B)
        Return BitConverter.ToInt16(B, 0)

    End Function

    ''' <summary>  Reads an Integer (Int32 value) from file </summary>
    ''' <param name="BinRed">  The System.IO.BinaryReader filehandle to read </param>
    ''' <param name="RevByt">  if true reverse the bytes before extracting the integer value </param>
    ''' <returns>  The read integer (Int32) value </returns>
    ''' <remarks>  if RevByt = True the Array containing the bytes is reversed before converting to a value. </remarks>
    <Extension>
    Public Function ReadInt32(ByVal BinRed As System.IO.BinaryReader,
                              ByVal RevByt As Boolean) As Integer
        If Not RevByt Then
            Return BinRed.ReadInt32
        End If
        ' This is the same swap over four bytes, and a short read at the end of the stream
        ' makes BitConverter throw.
        Dim B() As Byte = BinRed.ReadBytes(4)
        Array.Reverse(B)
        Return BitConverter.ToInt32(B, 0)

    End Function

    ''' <summary>  Reads a Single value from file </summary>
    ''' <param name="BinRed">  The System.IO.BinaryReader filehandle to read </param>
    ''' <param name="RevByt">  if true reverse the bytes before extracting the integer value </param>
    ''' <returns>  The read single value </returns>
    ''' <remarks>  if RevByt = True the Array containing the bytes is reversed before converting to a value. </remarks>
    <Extension>
    Public Function ReadSingle(ByVal BinRed As System.IO.BinaryReader,
                               ByVal RevByt As Boolean) As Single
        If Not RevByt Then
            Return BinRed.ReadSingle
        End If
        ' This is the same four-byte swap as ReadInt32, applied to the bits of a Single.
        Dim B() As Byte = BinRed.ReadBytes(4)
        Array.Reverse(B)
        Return BitConverter.ToSingle(B, 0)

    End Function

    ''' <summary>  Reads a string value from binaryfile </summary>
    ''' <param name="BinRed">  The System.IO.BinaryReader filehandle to read </param>
    ''' <param name="StrLen"> Lenght of the string </param>
    ''' <param name="TrmEnd"> If true, removes any trailing nulls, defaults is true </param>
    ''' <returns>  The read string value </returns>
    <Extension>
    Public Function ReadString(ByVal BinRed As System.IO.BinaryReader,
                               ByVal StrLen As Integer,
                               Optional ByVal TrmEnd As Boolean = True) As String
        ' StrLen counts characters, not bytes. ReadChars decodes with the reader's encoding
        ' (UTF-8 unless one was given), so multi-byte text uses more than StrLen bytes. At the
        ' end of the stream fewer characters come back.
        Dim ReaStr As String = New String(BinRed.ReadChars(StrLen))

        If TrmEnd Then
            'May contain trailing nulls.
            Dim indx As Integer = ReaStr.IndexOf(ControlChars.NullChar)
            ' The string is cut at the first null, not the last, so any text after an embedded
            ' null is dropped too. Without a null the whole read is returned.
            If indx > -1 Then
                ReaStr = ReaStr.Substring(0, indx)
            End If

        End If

        Return ReaStr
    End Function

    ''' <summary> Write a byte or line of bytes to file </summary>
    ''' <param name="BinWrt"> File Handle BinaryWriter </param>
    ''' <param name="WrtVal"> Value to write (to file) </param>
    ''' <param name="RepCnt"> Optional - defaults to 1 </param>
    <Extension>
    Public Sub WriteByte(ByVal BinWrt As System.IO.BinaryWriter,
                           ByVal WrtVal As Byte,
                           Optional ByVal RepCnt As Integer = 1)

        ' The loop runs RepCnt times, so RepCnt 4 writes four identical bytes and 0 or any
        ' negative writes nothing. The other plain write loops below follow the same rule.
        For IntCnt As Integer = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next

    End Sub

    ''' <summary> Write a double or line of doubles to file </summary>
    ''' <param name="BinWrt"> File Handle BinaryWriter </param>
    ''' <param name="WrtVal"> Value to write (to file) </param>
    ''' <param name="RepCnt"> Optional - defaults to 1 </param>
    <Extension>
    Public Sub WriteDouble(ByVal BinWrt As System.IO.BinaryWriter,
                           ByVal WrtVal As Double,
                           Optional ByVal RepCnt As Integer = 1)

        For IntCnt As Integer = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next

    End Sub

    ''' <summary> Write a short (Int16) or line of shorts to file </summary>
    ''' <param name="BinWrt"> File Handle BinaryWriter </param>
    ''' <param name="WrtVal"> Value to write (to file) </param>
    ''' <param name="RepCnt"> If greateror equal 1 repeat value, - 1 is write reverse bytes once, defaults to 1 </param>
    ''' <remarks> In combination with a filehandle from <see cref="System.IO.FileStream"/>
    ''' and <see cref="System.IO.BinaryWriter"/>  If RepCnt = -1 it reverses the bytes.
    ''' This facility is provided whene the endian architecture on the file differs from
    ''' the receiving architecture </remarks>
    <Extension>
    Public Sub WriteInt16(ByVal BinWrt As System.IO.BinaryWriter,
                          ByVal WrtVal As Short,
                          Optional ByVal RepCnt As Integer = 1)

        ' Only exactly -1 swaps, and it writes the value once. Other negatives and 0 write
        ' nothing.
        If RepCnt = -1 Then
            ' BinaryWriter always writes little-endian, so reversing first puts the bytes in
            ' the file big-endian on a little-endian host. 258 (0x0102) lands as 01 02 instead
            ' of 02 01.
            Dim B() As Byte = BitConverter.GetBytes(WrtVal)
            Array.Reverse(B)
            WrtVal = BitConverter.ToInt16(B, 0)
            BinWrt.Write(WrtVal)
        Else
            For IntCnt As Integer = 1 To RepCnt
                BinWrt.Write(WrtVal)
            Next
        End If

    End Sub

    ''' <summary> Write an integer (Int32) or line of integers to file </summary>
    ''' <param name="BinWrt"> File Handle BinaryWriter </param>
    ''' <param name="WrtVal"> Value to write (to file) </param>
    ''' <param name="RepCnt"> If greateror equal 1 repeat value, - 1 is write reverse bytes once, defaults to 1 </param>
    ''' <remarks> In combination with a filehandle from <see cref="System.IO.FileStream"/>
    ''' and <see cref="System.IO.BinaryWriter"/> if RepCnt = -1 it reverses the bytes.
    ''' This facility is provided whene the endian architecture on the file differs from
    ''' the receiving architecture. </remarks>
    <Extension>
    Public Sub WriteInt32(ByVal BinWrt As System.IO.BinaryWriter,
                          ByVal WrtVal As Integer,
                          Optional ByVal RepCnt As Integer = 1)

        ' This is the same swap over four bytes: 1 lands as 00 00 00 01 instead of 01 00 00 00
        ' on a little-endian host.
        If RepCnt = -1 Then
            Dim B() As Byte = BitConverter.GetBytes(WrtVal)
            Array.Reverse(B)
            WrtVal = BitConverter.ToInt32(B, 0)
            BinWrt.Write(WrtVal)
        Else
            For IntCnt As Integer = 1 To RepCnt
                BinWrt.Write(WrtVal)
            Next
        End If

    End Sub

    ''' <summary> Write an integer (Int64) or line of integers to file </summary>
    ''' <param name="BinWrt"> File Handle BinaryWriter </param>
    ''' <param name="WrtVal"> Value to write (to file) </param>
    ''' <param name="RepCnt"> Optional - defaults to 1 </param>
    <Extension>
    Public Sub WriteInt64(ByVal BinWrt As System.IO.BinaryWriter,
                          ByVal WrtVal As Long,
                          Optional ByVal RepCnt As Integer = 1)

        ' There is no swap option here, so -1 writes nothing, unlike WriteInt16 and
        ' WriteInt32.
        For IntCnt As Integer = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next

    End Sub

    ''' <summary> Write an integer (Int16) or line of integers to file </summary>
    ''' <param name="BinWrt"> File Handle BinaryWriter </param>
    ''' <param name="WrtVal"> Value to write (to file) </param>
    ''' <param name="RepCnt"> Optional - defaults to 1 </param>
    ''' <remarks> In combination with a filehandle from <see cref="System.IO.FileStream"/>
    ''' and <see cref="System.IO.BinaryWriter"/> </remarks>
    <Extension>
    Public Sub WriteShort(ByVal BinWrt As System.IO.BinaryWriter,
                          ByVal WrtVal As Short,
                          Optional ByVal RepCnt As Integer = 1)
        ' This matches WriteInt16 without the -1 swap, so -1 writes nothing here.
        For IntCnt As Integer = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next

    End Sub

    ''' <summary> Write a single or line of singles to file </summary>
    ''' <param name="BinWrt"> File Handle BinaryWriter </param>
    ''' <param name="WrtVal"> Value to write (to file) </param>
    ''' <param name="RepCnt"> Optional - defaults to 1 </param>
    ''' <remarks> In combination with a filehandle from <see cref="System.IO.FileStream"/>
    ''' and <see cref="System.IO.BinaryWriter"/> </remarks>
    <Extension>
    Public Sub WriteSingle(ByVal BinWrt As System.IO.BinaryWriter,
                           ByVal WrtVal As Single,
                           Optional ByVal RepCnt As Integer = 1)

        For IntCnt As Integer = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next

    End Sub

    ''' <summary> Write string to file </summary>
    ''' <param name="BinWrt"> File Handle BinaryWriter </param>
    ''' <param name="WrtStr"> String to write (to file) </param>
    ''' <param name="TotLen">
    ''' Optional - defaults to 0
    ''' If given, the string is right padded with spaces or a null character
    ''' to the the length TotLen
    ''' </param>
    ''' <param name="StrTrm">
    ''' False (default): the string is right padded with spaces (ASCII 32)
    ''' True:            the string is first padded with spaces and the last position,
    ''' ie. TotLen - 1, is is padded with a null character.
    ''' </param>
    ''' <remarks> In combination with a filehandle from <see cref="System.IO.FileStream"/>
    ''' and <see cref="System.IO.BinaryWriter"/> </remarks>
    <Extension>
    Public Sub WriteString(ByVal BinWrt As System.IO.BinaryWriter,
                           ByVal WrtStr As String,
                           Optional ByVal TotLen As Integer = 0,
                           Optional ByVal StrTrm As Boolean = False)

        ' Writing a char array instead of the String leaves out BinaryWriter's length prefix,
        ' so the file gets only the encoded characters. Padding happens only when TotLen
        ' exceeds the length. A string of equal or greater length is written whole, not cut. A
        ' null WrtStr throws here.
        If TotLen > WrtStr.Length Then
            ' With StrTrm, "AB" and TotLen 5 give "AB", two spaces and a null, five characters
            ' in all. TotLen - 1 is never below the length in this branch, so PadRight cannot
            ' throw.
            If Not StrTrm Then
                'Pad the string right with spaces to TotLen
                WrtStr = WrtStr.PadRight(TotLen)
            Else
                'Pad the string right with spaces but leave place to add a terminating null
                WrtStr = WrtStr.PadRight(TotLen - 1) & vbNullChar
            End If
        End If
        'Write the string to file.
        BinWrt.Write(WrtStr.ToCharArray())

    End Sub

    ''' <summary> Write an unsigned short (UInt16) or line of unsigned shorts to file </summary>
    ''' <param name="BinWrt"> File Handle BinaryWriter </param>
    ''' <param name="WrtVal"> Value to write (to file) </param>
    ''' <param name="RepCnt"> Optional - defaults to 1 </param>
    ''' <remarks> In combination with a filehandle from <see cref="System.IO.FileStream"/>
    ''' and <see cref="System.IO.BinaryWriter"/> </remarks>
    <Extension>
    Public Sub WriteUInt16(ByVal BinWrt As System.IO.BinaryWriter,
                           ByVal WrtVal As UInt16,
                           Optional ByVal RepCnt As Integer = 1)

        ' This follows the WriteByte repeat rule: 0 or less writes nothing.
        For IntCnt As Integer = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next

    End Sub

    ''' <summary> Write an unsigned integer (UInt32) or line of unsigned integers to file </summary>
    ''' <param name="BinWrt"> File Handle BinaryWriter </param>
    ''' <param name="WrtVal"> Value to write (to file) </param>
    ''' <param name="RepCnt"> Optional - defaults to 1 </param>
    ''' <remarks> In combination with a filehandle from <see cref="System.IO.FileStream"/>
    ''' and <see cref="System.IO.BinaryWriter"/> </remarks>
    <Extension>
    Public Sub WriteUInt32(ByVal BinWrt As System.IO.BinaryWriter,
                           ByVal WrtVal As UInt32,
                           Optional ByVal RepCnt As Integer = 1)

        ' This follows the WriteByte repeat rule: 0 or less writes nothing.
        For IntCnt As Integer = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next

    End Sub

    ''' <summary> Write an unsigned integer (64bit) or line of unsigned integers to file </summary>
    ''' <param name="BinWrt"> File Handle BinaryWriter </param>
    ''' <param name="WrtVal"> Value to write (to file) </param>
    ''' <param name="RepCnt"> Optional - defaults to 1 </param>
    ''' <remarks> In combination with a filehandle from <see cref="System.IO.FileStream"/>
    ''' and <see cref="System.IO.BinaryWriter"/> </remarks>
    <Extension>
    Public Sub WriteUInt64(ByVal BinWrt As System.IO.BinaryWriter,
                           ByVal WrtVal As UInt64,
                           Optional ByVal RepCnt As Integer = 1)

        ' This follows the WriteByte repeat rule. Each value takes eight little-endian bytes.
        For IntCnt As Integer = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next

    End Sub

    ''' <summary> Write an unsigned integer (64bit) or line of unsigned integers
    ''' to file </summary>
    ''' <param name="BinWrt"> File Handle BinaryWriter </param>
    ''' <param name="WrtVal"> Value to write (to file) </param>
    ''' <param name="RepCnt"> Optional - defaults to 1 </param>
    ''' <remarks> If RepCnt = 1 (default value), the function simply writes a unsigned integer (Uint64) to file.</remarks>
    <Extension>
    Public Sub WriteULong(ByVal BinWrt As System.IO.BinaryWriter,
                          ByVal WrtVal As ULong,
                          Optional ByVal RepCnt As Integer = 1)

        ' ULong and UInt64 are the same type, so the output is identical to WriteUInt64.
        For IntCnt As Integer = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next

    End Sub

    ''' <summary> Write a unsigned short (Uint16) or line of unsigned short  to file </summary>
    ''' <param name="BinWrt"> File Handle BinaryWriter </param>
    ''' <param name="WrtVal"> Value to write (to file) </param>
    ''' <param name="RepCnt"> Optional - defaults to 1 </param>
    ''' <remarks> In combination with a filehandle from <see cref="System.IO.FileStream"/>
    ''' and <see cref="System.IO.BinaryWriter"/> </remarks>
    <Extension>
    Public Sub WriteUShort(ByVal BinWrt As System.IO.BinaryWriter,
                           ByVal WrtVal As UShort,
                           Optional ByVal RepCnt As Integer = 1)
        ' UShort and UInt16 are the same type, so the output is identical to WriteUInt16.
        For IntCnt As Integer = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next

    End Sub

End Module
