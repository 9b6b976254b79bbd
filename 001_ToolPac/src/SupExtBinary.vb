Imports System.Runtime.CompilerServices
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Math


''' <summary>
''' Extension methods on BinaryReader and BinaryWriter. Only ReadDouble, ReadInt16, ReadInt32 and
''' ReadSingle can reverse bytes on read, and only WriteInt16 and WriteInt32 can on write. Values
''' written by the other writers always come out little-endian.
''' </summary>
Public Module SupExtBinary

    ''' <summary>
    ''' Gets double (raw class value) from BinaryReader with possible byte reordering.
    ''' </summary>
    ''' <param name="BinRed">The BinaryReader to read from.</param>
    ''' <param name="RevByt">If true, read bytes in reverse order.</param>
    ''' <returns>Double value</returns>
    <Extension()>
    Public Function ReadDouble(BinRed As BinaryReader, RevByt As Boolean) As Double
        ' BinaryReader always reads little-endian. The reversed path flips the bytes before
        ' BitConverter, which uses the host byte order. On a little-endian host this reads a
        ' big-endian value.
        If Not RevByt Then
            Return BinRed.ReadDouble
        Else
            ' If fewer than 8 bytes remain, ReadBytes returns a short array, and BitConverter then
            ' throws an ArgumentException-derived error. The unreversed path throws
            ' EndOfStreamException instead.
            Dim Bytes() As Byte = BinRed.ReadBytes(8)
            Array.Reverse(Bytes)
            Return BitConverter.ToDouble(Bytes, 0)
        End If
    End Function


    ''' <summary>
    ''' Gets Int16 value from BinaryReader with possible byte reordering.
    ''' </summary>
    ''' <param name="BinRed">The BinaryReader to read from.</param>
    ''' <param name="RevByt">If true, read bytes in reverse order.</param>
    ''' <returns>Int16 value</returns>
    <Extension()>
    Public Function ReadInt16(BinRed As BinaryReader, RevByt As Boolean) As Int16
        If Not RevByt Then
            Return BinRed.ReadInt16
        Else
            Dim Bytes() As Byte = BinRed.ReadBytes(2)
            Array.Reverse(Bytes)
            Return BitConverter.ToInt16(Bytes, 0)
        End If
    End Function


    ''' <summary>
    ''' Gets Int32 value from BinaryReader with possible byte reordering.
    ''' </summary>
    ''' <param name="BinRed">The BinaryReader to read from.</param>
    ''' <param name="RevByt">If true, read bytes in reverse order.</param>
    ''' <returns>Int32 value</returns>
    <Extension()>
    Public Function ReadInt32(BinRed As BinaryReader, RevByt As Boolean) As Int32
        If Not RevByt Then
            Return BinRed.ReadInt32
        Else
            Dim Bytes() As Byte = BinRed.ReadBytes(4)
            Array.Reverse(Bytes)
            Return BitConverter.ToInt32(Bytes, 0)
        End If
    End Function

    ''' <summary>
    ''' Gets single value from BinaryReader with possible byte reordering.
    ''' </summary>
    ''' <param name="BinRed">The BinaryReader to read from.</param>
    ''' <param name="RevByt">If true, read bytes in reverse order.</param>
    ''' <returns>Single value</returns>
    <Extension()>
    Public Function ReadSingle(BinRed As BinaryReader, RevByt As Boolean) As Single
        If Not RevByt Then
            Return BinRed.ReadSingle
        Else
            Dim Bytes() As Byte = BinRed.ReadBytes(4)
            Array.Reverse(Bytes)
            Return BitConverter.ToSingle(Bytes, 0)
        End If
    End Function


    ''' <summary>
    ''' Gets string value from BinaryReader.
    ''' </summary>
    ''' <param name="BinRed">The BinaryReader to read from.</param>
    ''' <param name="StrLen">The length of the string to fetch.</param>
    ''' <param name="TrmEnd">If true, null character at end of string is not returned.</param>
    ''' <returns>String value.</returns>
    ''' <remarks>No string reversal is performed.</remarks>
    <Extension()>
    Public Function ReadString(BinRed As BinaryReader, StrLen As Integer, Optional TrmEnd As Boolean = True) As String
        ' StrLen counts characters, not bytes, decoded with the reader's encoding. Near the end of
        ' the stream fewer characters may come back.
        Dim Ret As String = BinRed.ReadChars(StrLen)
        If TrmEnd Then
            ' The cut is at the first null, not only a trailing one, so "AB", null, "CD" returns
            ' "AB".
            Dim StrInd As Integer = Ret.IndexOf(ControlChars.NullChar)
            If StrInd > -1 Then Ret = Ret.Substring(0, StrInd)
        End If
        Return Ret
    End Function

    ''' <summary>
    ''' Writes one or more byte entries to BinaryWriter.
    ''' </summary>
    ''' <param name="BinWrt">BinaryWriter to write to.</param>
    ''' <param name="WrtVal">Value to write out.</param>
    ''' <param name="RepCnt">Number of times to write out byte.</param>
    <Extension()>
    Public Sub WriteByte(BinWrt As BinaryWriter, WrtVal As Byte, Optional RepCnt As Integer = 1)
        ' A RepCnt of zero or below leaves the loop body unrun, so nothing is written. The same
        ' holds for every repeat loop in this module.
        For Ndx = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next
    End Sub


    ''' <summary>
    ''' Writes one or more double (or generic class value) entries to BinaryWriter.
    ''' </summary>
    ''' <param name="BinWrt">BinaryWriter to write to.</param>
    ''' <param name="WrtVal">Value to write out.</param>
    ''' <param name="RepCnt">Number of times to write out value.</param>
    ''' <remarks>No byte reversal is performed.</remarks>
    <Extension()>
    Public Sub WriteDouble(BinWrt As BinaryWriter, WrtVal As Double, Optional RepCnt As Integer = 1)
        For Ndx = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next
    End Sub

    ''' <summary>
    ''' Writes one or more 16-bit integer (or short) entries to BinaryWriter, with possible byte reordering.
    ''' </summary>
    ''' <param name="BinWrt">BinaryWriter to write to.</param>
    ''' <param name="WrtVal">Value to write out.</param>
    ''' <param name="RepCnt">Number of times to write out value.</param>
    ''' <remarks>If RepCnt = -1, perform byte reversal and do not repeat.</remarks>
    <Extension()>
    Public Sub WriteInt16(BinWrt As BinaryWriter, WrtVal As Int16, Optional RepCnt As Integer = 1)
        ' -1 is a flag, not a count. The bytes are swapped and converted back, so BinaryWriter's
        ' little-endian write puts them out in reverse. On a little-endian host, 0x1234 is written
        ' as 12 34 instead of 34 12. Any other count of zero or below writes nothing.
        If RepCnt = -1 Then
            Dim Bytes() As Byte = BitConverter.GetBytes(WrtVal)
            Array.Reverse(Bytes)
            WrtVal = BitConverter.ToInt16(Bytes, 0)
            BinWrt.Write(WrtVal)
        Else
            For Ndx = 1 To RepCnt
                BinWrt.Write(WrtVal)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes one or more 32-bit integer entries to BinaryWriter, with possible byte reordering.
    ''' </summary>
    ''' <param name="BinWrt">BinaryWriter to write to.</param>
    ''' <param name="WrtVal">Value to write out.</param>
    ''' <param name="RepCnt">Number of times to write out value.</param>
    ''' <remarks>If RepCnt = -1, perform byte reversal and do not repeat.</remarks>
    <Extension()>
    Public Sub WriteInt32(BinWrt As BinaryWriter, WrtVal As Int32, Optional RepCnt As Integer = 1)
        ' -1 is a flag, not a count. The swapped value is written once, so on a little-endian host
        ' 0x01020304 is written as 01 02 03 04. Any other count of zero or below writes nothing.
        If RepCnt = -1 Then
            Dim Bytes() As Byte = BitConverter.GetBytes(WrtVal)
            Array.Reverse(Bytes)
            WrtVal = BitConverter.ToInt32(Bytes, 0)
            BinWrt.Write(WrtVal)
        Else
            For Ndx = 1 To RepCnt
                BinWrt.Write(WrtVal)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes one or more 64-bit integer (or long) entries to BinaryWriter.
    ''' </summary>
    ''' <param name="BinWrt">BinaryWriter to write to.</param>
    ''' <param name="WrtVal">Value to write out.</param>
    ''' <param name="RepCnt">Number of times to write out value.</param>
    ''' <remarks>No byte reversal is performed.</remarks>
    <Extension()>
    Public Sub WriteInt64(BinWrt As BinaryWriter, WrtVal As Int64, Optional RepCnt As Integer = 1)
        For Ndx = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next
    End Sub


    ''' <summary>
    ''' Writes one or more 16-bit integer (or short) entries to BinaryWriter (with sign).
    ''' </summary>
    ''' <param name="BinWrt">BinaryWriter to write to.</param>
    ''' <param name="WrtVal">Value to write out.</param>
    ''' <param name="RepCnt">Number of times to write out value.</param>
    ''' <remarks>No byte reversal is performed.</remarks>
    <Extension()>
    Public Sub WriteShort(BinWrt As BinaryWriter, WrtVal As Int16, Optional RepCnt As Integer = 1)
        For Ndx = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next
    End Sub


    ''' <summary>
    ''' Writes one or more single entries to BinaryWriter.
    ''' </summary>
    ''' <param name="BinWrt">BinaryWriter to write to.</param>
    ''' <param name="WrtVal">Value to write out.</param>
    ''' <param name="RepCnt">Number of times to write out value.</param>
    ''' <remarks>No byte reversal is performed.</remarks>
    <Extension()>
    Public Sub WriteSingle(BinWrt As BinaryWriter, WrtVal As Single, Optional RepCnt As Integer = 1)
        For Ndx = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next
    End Sub


    ''' <summary>
    ''' Writes string to BinaryWriter.
    ''' </summary>
    ''' <param name="BinWrt">BinaryWriter to write to.</param>
    ''' <param name="WrtStr">String to write out.</param>
    ''' <param name="TotLen">Total length of string written out, including trailing padding or trailing null character.</param>
    ''' <param name="StrTrm">If True, string is padded with blank spaces to TotLen - 1 characters and ended with a null character.  Otherwise, it is padded with blank spaces.</param>
    <Extension()>
    Public Sub WriteString(BinWrt As BinaryWriter, WrtStr As String, Optional TotLen As Integer = 0, Optional StrTrm As Boolean = False)
        ' Padding happens only when TotLen exceeds the string length. A string of TotLen
        ' characters or more is written whole, without truncation and without a trailing null.
        ' With the default TotLen of 0, the string is written exactly as given.
        If TotLen > WrtStr.Length Then
            If Not StrTrm Then
                WrtStr = WrtStr.PadRight(TotLen)
            Else
                ' The total stays at TotLen characters: "AB" with TotLen 5 becomes "AB", three
                ' spaces, then a null.
                WrtStr = WrtStr.PadRight(TotLen - 1) & ControlChars.NullChar
            End If
        End If
        ' Char arrays are written through the writer's encoding with no length prefix. The byte
        ' count equals TotLen only when every character encodes to one byte.
        BinWrt.Write(WrtStr.ToCharArray)
    End Sub

    ''' <summary>
    ''' Writes one or more unsigned 16-bit integer entries to BinaryWriter.
    ''' </summary>
    ''' <param name="BinWrt">BinaryWriter to write to.</param>
    ''' <param name="WrtVal">Value to write out.</param>
    ''' <param name="RepCnt">Number of times to write out value.</param>
    ''' <remarks>No byte reversal is performed.</remarks>
    <Extension()>
    Public Sub WriteUInt16(BinWrt As BinaryWriter, WrtVal As UInt16, Optional RepCnt As Integer = 1)
        For Ndx = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next
    End Sub

    ''' <summary>
    ''' Writes one or more unsigned 32-bit integer entries to BinaryWriter.
    ''' </summary>
    ''' <param name="BinWrt">BinaryWriter to write to.</param>
    ''' <param name="WrtVal">Value to write out.</param>
    ''' <param name="RepCnt">Number of times to write out value.</param>
    ''' <remarks>No byte reversal is performed.</remarks>
    <Extension()>
    Public Sub WriteUInt32(BinWrt As BinaryWriter, WrtVal As UInt32, Optional RepCnt As Integer = 1)
        For Ndx = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next
    End Sub

    ''' <summary>
    ''' Writes one or more unsigned 64-bit integer (or unsigned long) entries to BinaryWriter.
    ''' </summary>
    ''' <param name="BinWrt">BinaryWriter to write to.</param>
    ''' <param name="WrtVal">Value to write out.</param>
    ''' <param name="RepCnt">Number of times to write out value.</param>
    ''' <remarks>No byte reversal is performed.</remarks>
    <Extension()>
    Public Sub WriteUInt64(BinWrt As BinaryWriter, WrtVal As UInt64, Optional RepCnt As Integer = 1)
        For Ndx = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next
    End Sub

    ''' <summary>
    ''' Writes one or more unsigned long entries to BinaryWriter.
    ''' </summary>
    ''' <param name="BinWrt">BinaryWriter to write to.</param>
    ''' <param name="WrtVal">Value to write out.</param>
    ''' <param name="RepCnt">Number of times to write out value.</param>
    ''' <remarks>No byte reversal is performed.</remarks>
    <Extension()>
    Public Sub WriteULong(BinWrt As BinaryWriter, WrtVal As UInt64, Optional RepCnt As Integer = 1)
        For Ndx = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next
    End Sub

    ''' <summary>
    ''' Writes one or more unsigned short entries to BinaryWriter.
    ''' </summary>
    ''' <param name="BinWrt">BinaryWriter to write to.</param>
    ''' <param name="WrtVal">Value to write out.</param>
    ''' <param name="RepCnt">Number of times to write out value.</param>
    ''' <remarks>No byte reversal is performed.</remarks>
    <Extension()>
    Public Sub WriteUShort(BinWrt As BinaryWriter, WrtVal As UInt16, Optional RepCnt As Integer = 1)
        For Ndx = 1 To RepCnt
            BinWrt.Write(WrtVal)
        Next
    End Sub

End Module
