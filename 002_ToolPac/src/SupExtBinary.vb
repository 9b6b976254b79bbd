' Reads and writes fixed-size binary fields through a BinaryReader or BinaryWriter that the caller
' owns, with no state kept between calls. Each call moves the stream on by the bytes it reads or
' writes. When their flag is False, the read helpers use BinaryReader's own little-endian reads.
' When it is True, they take raw bytes, reverse them and decode them with BitConverter, which on a
' little-endian host reads big-endian data. The write helpers emit a value RepCnt times to fill
' repeated fields, and only WriteInt16 and WriteInt32 take RepCnt -1 to mean one byte-reversed
' write. WriteString pads fixed-length character fields and ReadString cuts them at the first
' null, so a padded, null-ended field written by one reads back through the other.
Option Strict Off
Option Explicit On
Imports System
Imports System.IO


Public Module SupExtBinary


      ''' <summary>
      ''' RevByt True decodes the 8 bytes in the reverse of the order BinaryReader.ReadDouble would
      ''' use.
      ''' </summary>
      Public Function ReadDouble(ByVal BinRed As System.IO.BinaryReader, ByVal RevByt As Boolean) As Double
            '****************************************************************************************************
            '*        Read a Double                                                                             *
            '****************************************************************************************************
            '**** check if needs conversion
            If Not RevByt Then
                  Return BinRed.ReadDouble
            End If
            '**** Read and reverse the byte array
            Dim ByAry = BinRed.ReadBytes(8) ' a Double is 8 bytes
            ' Near the end of the stream ReadBytes can return fewer than 8 bytes, and then
            ' BitConverter throws instead of the EndOfStreamException that the unreversed path
            ' raises.
            Array.Reverse(ByAry)
            '**** convert the array to Double and return
            Return BitConverter.ToDouble(ByAry, 0) ' convert back to double
      End Function
      ''' <summary>
      ''' Same scheme as ReadDouble over 2 bytes. For example, stream bytes 01 02 read as 513 with
      ''' RevByt False and as 258 with RevByt True on a little-endian host.
      ''' </summary>
      Public Function ReadInt16(ByVal BinRed As System.IO.BinaryReader, ByVal RevByt As Boolean) As Int16
            '****************************************************************************************************
            '*        Read 16 bit integer                                                                       *
            '****************************************************************************************************
            '**** check if needs conversion
            If Not RevByt Then
                  Return BinRed.ReadInt16
            End If
            '**** Read and reverse the byte array
            Dim ByAry = BinRed.ReadBytes(2) ' a short is 2 bytes
            Array.Reverse(ByAry)
            '**** convert the array to Short and return
            Return BitConverter.ToInt16(ByAry, 0) ' convert back to short
      End Function
      ''' <summary>
      ''' Same scheme as ReadDouble over 4 bytes.
      ''' </summary>
      Public Function ReadInt32(ByVal BinRed As System.IO.BinaryReader, ByVal RevByt As Boolean) As Int32
            '****************************************************************************************************
            '*        Read 32 bit integer                                                                       *
            '****************************************************************************************************
            '**** check if needs conversion
            If Not RevByt Then
                  Return BinRed.ReadInt32
            End If
            '**** Read and reverse the byte array
            Dim ByAry = BinRed.ReadBytes(4) ' On Win32 machines, an Int is 4 bytes
            Array.Reverse(ByAry)
            '**** convert the array to Integer and return
            Return BitConverter.ToInt32(ByAry, 0) ' convert back to integer
      End Function
      ''' <summary>
      ''' Same scheme as ReadDouble over 4 bytes of an IEEE single.
      ''' </summary>
      Public Function ReadSingle(ByVal BinRed As System.IO.BinaryReader, ByVal RevByt As Boolean) As Single
            '****************************************************************************************************
            '*        Read a single float                                                                       *
            '****************************************************************************************************
            '**** check if needs conversion
            If Not RevByt Then
                  Return BinRed.ReadSingle
            End If
            '**** Read and reverse the byte array
            Dim ByAry = BinRed.ReadBytes(4) ' a Single is 4 bytes
            Array.Reverse(ByAry)
            '**** convert the array to Single and return
            Return BitConverter.ToSingle(ByAry, 0) ' convert back to single
      End Function
      ''' <summary>
      ''' StrLen counts characters decoded with the reader's encoding, not bytes, so the bytes
      ''' consumed match StrLen only for a single-byte encoding. The Char array from ReadChars
      ''' becomes a String implicitly under Option Strict Off, and it can be shorter than StrLen at
      ''' the end of the stream.
      ''' </summary>
      Public Function ReadString(ByVal BinRed As System.IO.BinaryReader, ByVal StrLen As Int32, Optional ByVal TrmEnd As Boolean = True) As String
            '****************************************************************************************************
            '*        Read a fixed length string                                                                *
            '****************************************************************************************************
            Dim StrVal As String = BinRed.ReadChars(StrLen)
            '**** if trim requested, look for first null
            If TrmEnd Then
                  ' Example: the characters A, B, null, x, y give fi = 2, so "AB" is returned and
                  ' everything from the first null on is dropped.
                  Dim fi As Int32 = StrVal.IndexOf(ChrW(0))
                  ' With no null present the whole field is returned, including any space padding
                  ' that WriteString added without StrTrm.
                  If fi > -1 Then '**** we have a short string
                        StrVal = StrVal.Substring(0, fi)
                  End If
            End If
            Return StrVal
      End Function
      ''' <summary>
      ''' The loop runs from 1 to RepCnt, so a RepCnt of 0 or less writes nothing; the same holds
      ''' for every repeating writer below.
      ''' </summary>
      Public Sub WriteByte(ByVal BinWrt As System.IO.BinaryWriter, ByVal WrtVal As Byte, Optional ByVal RepCnt As Integer = 1)
            '****************************************************************************************************
            '*        Write a Byte                                                                              *
            '****************************************************************************************************
            For LoopCtr As Integer = 1 To RepCnt
                  BinWrt.Write(WrtVal)
            Next
      End Sub
      ''' <summary>
      ''' Always written little-endian, with no reversed form; a RepCnt of -1 writes nothing here.
      ''' </summary>
      Public Sub WriteDouble(ByVal BinWrt As System.IO.BinaryWriter, ByVal WrtVal As Double, Optional ByVal RepCnt As Integer = 1)
            '****************************************************************************************************
            '*        Write a Double                                                                             *
            '****************************************************************************************************
            For LoopCtr As Integer = 1 To RepCnt
                  BinWrt.Write(WrtVal)
            Next
      End Sub
      ''' <summary>
      ''' RepCnt doubles as a mode flag: -1 writes the value once with its bytes reversed, any other
      ''' value below 1 writes nothing, and a positive value writes plain copies.
      ''' </summary>
      Public Sub WriteInt16(ByVal BinWrt As System.IO.BinaryWriter, ByVal WrtVal As Int16, Optional ByVal RepCnt As Integer = 1)
            '****************************************************************************************************
            '*        Write a short integer                                                                     *
            '****************************************************************************************************
            If RepCnt = -1 Then '**** need to write reversed bytes
                  ' Example on a little-endian host: 258 gives bytes 02 01 and, reversed, 01 02,
                  ' which BitConverter reads as 513. BinaryWriter then writes 513 as 01 02, the
                  ' big-endian form of 258.
                  Dim ByAry = BitConverter.GetBytes(WrtVal) ' convert to a byte array
                  Array.Reverse(ByAry)                 ' reverse the array
                  WrtVal = BitConverter.ToInt16(ByAry, 0) ' convert back to short
                  BinWrt.Write(WrtVal)
                  ' Returning here keeps the reversed value from also going through the repeat
                  ' loop.
                  Exit Sub
            End If
            For LoopCtr As Integer = 1 To RepCnt
                  BinWrt.Write(WrtVal)
            Next


      End Sub
      ''' <summary>
      ''' Uses the same RepCnt convention as WriteInt16: -1 means one reversed write.
      ''' </summary>
      Public Sub WriteInt32(ByVal BinWrt As System.IO.BinaryWriter, ByVal WrtVal As Int32, Optional ByVal RepCnt As Integer = 1)
            '****************************************************************************************************
            '*        Write a 32 bit integer                                                                    *
            '****************************************************************************************************
            If RepCnt = -1 Then '**** need to write reversed bytes
                  Dim ByAry = BitConverter.GetBytes(WrtVal) ' convert to a byte array
                  Array.Reverse(ByAry)                 ' reverse the array
                  ' Example: 1 gives 01 00 00 00, reversed to 00 00 00 01, which reads as
                  ' 16777216. Writing that little-endian puts 00 00 00 01 on the stream, the
                  ' big-endian form of 1.
                  WrtVal = BitConverter.ToInt32(ByAry, 0) ' convert back to integer
                  BinWrt.Write(WrtVal)
                  Exit Sub
            End If
            For LoopCtr As Integer = 1 To RepCnt
                  BinWrt.Write(WrtVal)
            Next
      End Sub
      ''' <summary>
      ''' Eight little-endian bytes per copy, with no reversed mode.
      ''' </summary>
      Public Sub WriteInt64(ByVal BinWrt As System.IO.BinaryWriter, ByVal WrtVal As Int64, Optional ByVal RepCnt As Integer = 1)
            For LoopCtr As Integer = 1 To RepCnt
                  BinWrt.Write(WrtVal)
            Next
      End Sub
      ''' <summary>
      ''' Does the same as WriteInt16 for positive RepCnt but has no -1 reversed mode, so a RepCnt
      ''' of -1 writes nothing here.
      ''' </summary>
      Public Sub WriteShort(ByVal BinWrt As System.IO.BinaryWriter, ByVal WrtVal As Int16, Optional ByVal RepCnt As Integer = 1)
            '****************************************************************************************************
            '*        Write a short integer                                                                     *
            '****************************************************************************************************
            For LoopCtr As Integer = 1 To RepCnt
                  BinWrt.Write(WrtVal)
            Next
      End Sub
      ''' <summary>
      ''' Four little-endian bytes per copy, with no reversed mode.
      ''' </summary>
      Public Sub WriteSingle(ByVal BinWrt As System.IO.BinaryWriter, ByVal WrtVal As Single, Optional ByVal RepCnt As Integer = 1)
            '****************************************************************************************************
            '*        Write a single                                                                            *
            '****************************************************************************************************
            For LoopCtr As Integer = 1 To RepCnt
                  BinWrt.Write(WrtVal)
            Next

      End Sub

      ''' <summary>
      ''' The characters go out as a Char array, so no length prefix is written as
      ''' BinaryWriter.Write(String) would add, and readers must know the field length. A null
      ''' WrtStr fails when its Length is read.
      ''' </summary>
      Public Sub WriteString(ByVal BinWrt As System.IO.BinaryWriter, ByVal WrtStr As String, Optional ByVal TotLen As Int32 = 0, Optional ByVal StrTrm As Boolean = False)
            '****************************************************************************************************
            '*        Write  a fixed length string. User many specify the field length for padding              *
            '****************************************************************************************************
            If TotLen > WrtStr.Length Then
                  ' Padding happens only when TotLen is larger than the string. A string already
                  ' at or past TotLen is written whole, with no truncation and no null even if
                  ' StrTrm is set, and the default TotLen of 0 writes it as is.
                  If Not StrTrm Then
                        ' Pads with spaces, so ReadString will not trim this padding.
                        WrtStr = WrtStr.PadRight(TotLen)
                  Else
                        ' Example: "AB" with TotLen 5 becomes "AB", two spaces and a null, still 5
                        ' characters, and ReadString with TrmEnd returns "AB".
                        WrtStr = WrtStr.PadRight(TotLen - 1) & ChrW(0)
                  End If
            End If
            '**** buffer the characters
            BinWrt.Write(WrtStr.ToCharArray)
      End Sub
      ''' <summary>
      ''' Two little-endian bytes per copy.
      ''' </summary>
      Public Sub WriteUInt16(ByVal BinWrt As System.IO.BinaryWriter, ByVal WrtVal As UInt16, Optional ByVal RepCnt As Integer = 1)
            '****************************************************************************************************
            '*        Write an unsigned 16 bit                                                                  *
            '****************************************************************************************************
            For LoopCtr As Integer = 1 To RepCnt
                  BinWrt.Write(WrtVal)
            Next
      End Sub
      ''' <summary>
      ''' Four little-endian bytes per copy.
      ''' </summary>
      Public Sub WriteUInt32(ByVal BinWrt As System.IO.BinaryWriter, ByVal WrtVal As UInt32, Optional ByVal RepCnt As Integer = 1)
            '****************************************************************************************************
            '*        Write an unsigned Long 4 bytes                                                            *
            '****************************************************************************************************
            For LoopCtr As Integer = 1 To RepCnt
                  BinWrt.Write(WrtVal)
            Next
      End Sub
      ''' <summary>
      ''' Eight little-endian bytes per copy.
      ''' </summary>
      Public Sub WriteUInt64(ByVal BinWrt As System.IO.BinaryWriter, ByVal WrtVal As UInt64, Optional ByVal RepCnt As Integer = 1)
            '****************************************************************************************************
            '*        Write an unsigned Long 8 bytes                                                            *
            '****************************************************************************************************
            For LoopCtr As Integer = 1 To RepCnt
                  BinWrt.Write(WrtVal)
            Next
      End Sub
      ''' <summary>
      ''' Takes the same UInt64 and gives the same output as WriteUInt64.
      ''' </summary>
      Public Sub WriteULong(ByVal BinWrt As System.IO.BinaryWriter, ByVal WrtVal As UInt64, Optional ByVal RepCnt As Integer = 1)
            For LoopCtr As Integer = 1 To RepCnt
                  BinWrt.Write(WrtVal)
            Next
      End Sub
      ''' <summary>
      ''' Takes the same UInt16 and gives the same output as WriteUInt16.
      ''' </summary>
      Public Sub WriteUShort(ByVal BinWrt As System.IO.BinaryWriter, ByVal WrtVal As UInt16, Optional ByVal RepCnt As Integer = 1)
            For LoopCtr As Integer = 1 To RepCnt
                  BinWrt.Write(WrtVal)
            Next

      End Sub
End Module
