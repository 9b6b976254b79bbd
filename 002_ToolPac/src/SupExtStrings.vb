Imports System.Text
Imports System.IO
Imports System.Security.Cryptography

Public Module SupExtStrings

    ''' <summary>
    ''' Upper-case values that ToBoolean accepts as true. Input is upper-cased before the lookup, so
    ''' "true" and "y" match, but "Yes" and " 1" do not, because nothing is trimmed.
    ''' </summary>
    Private TruLst As New List(Of String)(New String() {"1", "Y", "T", "TRUE", "ENABLED"})

    ''' <summary>
    ''' The numbers match what CaseString returns. ToCase treats 0, which no member uses, as "leave
    ''' the text unchanged".
    ''' </summary>
    Public Enum CaseMethod

        Upper = 1
        Lower = 2
        Sentence = 3
        Title = 4

    End Enum

    ''' <summary>
    ''' Replaces Fnd in Prc only at the position Typ names ("Left", "Mid", "Right" or "Whole"). Prc
    ''' and Fnd are compared ignoring case, but Typ must match exactly. Any other Typ, or no match,
    ''' returns Prc unchanged. Example: ("abcABC", "abc", "X", "Right") compares "ABC" with "ABC"
    ''' and returns "abcX".
    ''' </summary>
    Public Function StrRepPos(Prc As String, Fnd As String, Rep As String, Typ As String) As String

        Dim Org As String = Prc
        Dim Pos As Integer

        Select Case Typ
            Case "Left"
                ' Only a prefix of Fnd's length is compared, and the rest of Prc after that prefix
                ' is kept as it is.
                If UCase(Mid(Prc, 1, Len(Fnd))) = UCase(Fnd) Then
                    Org = Rep & Right(Prc, Len(Prc) - Len(Fnd))
                End If
            Case "Mid"
                ' InStr is 1-based and finds only the first occurrence. Example: Prc "aXYb", Fnd
                ' "xy" gives Pos 2, so the result is Mid(1,1) "a", then Rep, then Right(4-2-2+1 =
                ' 1) "b".
                Pos = InStr(UCase(Prc), UCase(Fnd))
                If Pos > 0 Then
                    Org = Mid(Prc, 1, Pos - 1) & _
                          Rep & _
                          Right(Prc, Len(Prc) - Pos - Len(Fnd) + 1)
                End If
            Case "Right"
                ' The unqualified Right here resolves to this module's own Right, which with no
                ' pad character defers to Microsoft.VisualBasic.Right.
                If UCase(Right(Prc, Len(Fnd))) = UCase(Fnd) Then
                    Org = Mid(Prc, 1, Len(Prc) - Len(Fnd)) & Rep
                End If
            Case "Whole"
                ' Replaces only when the whole of Prc equals Fnd ignoring case, so the result is
                ' either Rep or the untouched input.
                If UCase(Prc) = UCase(Fnd) Then Org = Rep
        End Select

        StrRepPos = Org

    End Function

    ''' <summary>
    ''' Sums the Asc code of every character. An empty string gives 0. Example: "AB" gives 65 + 66 =
    ''' 131.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function AsciiTotal(ChrStr As String) As Integer

        AsciiTotal = 0
        For Cnt As Integer = 0 To ChrStr.Length - 1
            AsciiTotal += Asc(ChrStr.Substring(Cnt, 1))
        Next

    End Function
    ''' <summary>
    ''' Builds a copy of the same length in which every character whose Asc code lies outside
    ''' 32..126 becomes a space. Example: "a" &amp; vbTab &amp; "b" becomes "a b".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function BlankSpecial(OrgStr As String) As String

        BlankSpecial = ""
        For Cnt As Integer = 1 To OrgStr.Length
            Dim ChkCha As String = OrgStr.Substring(Cnt - 1, 1)
            Dim ChrCod As Integer = Asc(ChkCha)
            If Not (ChrCod >= 32 AndAlso ChrCod <= 126) Then
                BlankSpecial &= " "
            Else
                BlankSpecial &= ChkCha
            End If
        Next

    End Function
    ''' <summary>
    ''' Returns one entry per character. With AscCod set, each entry carries its code in
    ''' parentheses, so "A" becomes "A(65)".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function CharList(PrcStr As String, Optional AscCod As Boolean = False) As List(Of String)

        CharList = New List(Of String)
        For Cnt As Integer = 1 To PrcStr.Length
            Dim Chk As String = PrcStr.Substring(Cnt - 1, 1)
            If AscCod Then Chk &= "(" & Asc(Chk).ToString & ")"
            CharList.Add(Chk)
        Next

    End Function
    ''' <summary>
    ''' Compares each single character of SrcStr with the whole of FndStr, ignoring case. A FndStr
    ''' longer than one character therefore never matches and the count stays 0. Example: ("Banana",
    ''' "a") gives 3.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function CharOccurs(SrcStr As String, FndStr As String) As Integer

        CharOccurs = 0
        For Cnt As Integer = 1 To SrcStr.Length
            If Mid(SrcStr, Cnt, 1).ToUpper = FndStr.ToUpper Then CharOccurs += 1
        Next

    End Function
    ''' <summary>
    ''' Evaluates PriStr FacSym SecStr. When both are numeric it compares them as Doubles, otherwise
    ''' as text ignoring case. "*" means "PriStr contains SecStr" in both branches. An unknown
    ''' symbol leaves the result True. Example: "10" &lt; "9" is False numerically but would be True
    ''' as text.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function CompareAt(PriStr As String, SecStr As String, FacSym As String) As Boolean

        CompareAt = True
        If IsNumeric(PriStr) And IsNumeric(SecStr) Then
            Dim PriVal As Double = CDbl(PriStr)
            Dim SecVal As Double = CDbl(SecStr)
            Dim DifVal As Double = Math.Abs(PriVal - SecVal)
            Select Case FacSym
                Case "="
                    ' Differences up to 1e-8 count as equal, so rounding noise such as 0.1 + 0.2
                    ' against 0.3 still compares equal.
                    If DifVal > 0.00000001 Then CompareAt = False
                Case "<"
                    If PriVal >= SecVal Then CompareAt = False
                Case "<="
                    If PriVal > SecVal Then CompareAt = False
                Case ">"
                    If PriVal <= SecVal Then CompareAt = False
                Case ">="
                    If PriVal < SecVal Then CompareAt = False
                Case "<>"
                    If DifVal < 0.00000001 Then CompareAt = False
                Case "*"
                    If InStr(1, PriStr, SecStr, vbTextCompare) = 0 Then CompareAt = False
            End Select
        Else
            Select Case FacSym
                Case "="
                    If StrComp(PriStr, SecStr, CompareMethod.Text) <> 0 Then CompareAt = False
                Case "<"
                    ' StrComp returns -1, 0 or 1, so "> -1" means "not less than" and "< 1" means
                    ' "not greater than".
                    If StrComp(PriStr, SecStr, CompareMethod.Text) > -1 Then CompareAt = False
                Case "<="
                    If StrComp(PriStr, SecStr, CompareMethod.Text) > 0 Then CompareAt = False
                Case ">"
                    If StrComp(PriStr, SecStr, CompareMethod.Text) < 1 Then CompareAt = False
                Case ">="
                    If StrComp(PriStr, SecStr, CompareMethod.Text) < 0 Then CompareAt = False
                Case "<>"
                    If StrComp(PriStr, SecStr, CompareMethod.Text) = 0 Then CompareAt = False
                Case "*"
                    If InStr(1, PriStr, SecStr, vbTextCompare) = 0 Then CompareAt = False
            End Select
        End If

    End Function
    ''' <summary>
    ''' Encodes the text as UTF-16 bytes and gzips them. It then prepends the 4-byte uncompressed
    ''' byte count in machine byte order and returns the whole as Base64. Decompressed reads exactly
    ''' this layout back.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function Compressed(OrgStr As String) As String

        Dim btToCom() As Byte = System.Text.Encoding.Unicode.GetBytes(OrgStr)
        'The MemoryStream Where We Go To Compress The Url
        Dim MemStr As New MemoryStream
        ' leaveOpen is True so that MemStr survives disposal of the gzip stream. Disposal must
        ' happen first, because it writes the final gzip data before the buffer is read.
        Using GZ As New System.IO.Compression.GZipStream(MemStr, System.IO.Compression.CompressionMode.Compress, True)
            GZ.Write(btToCom, 0, btToCom.Length)
        End Using
        'Set MemStr position to the begining to be sure everything will be copied
        MemStr.Position = 0
        'The new MemoryStream Where We Will Place The Length Of The src Followed By The Compressed Data
        Dim OutStr As New MemoryStream
        ' The buffer is sized to the compressed length, and the compressed data is copied into
        ' bytes 4 onward of the result.
        Dim LenByt(MemStr.Length - 1) As Byte
        MemStr.Read(LenByt, 0, LenByt.Length)
        'Integer needs at most 32Bits to save its length so we create a 4bytes long Array
        Dim Fur(LenByt.Length + 3) As Byte
        'copy the compressed data in the array the first 4 bytes are free for the Integer to follow 
        Buffer.BlockCopy(LenByt, 0, Fur, 4, LenByt.Length)
        'Add the integer bytes to the array
        Buffer.BlockCopy(BitConverter.GetBytes(btToCom.Length), 0, Fur, 0, 4)
        'get the base64 string to atached to a url
        Compressed = System.Convert.ToBase64String(Fur)

    End Function
    ''' <summary>
    ''' The presence check ignores case but Replace is case-sensitive, so PrcStr changes only where
    ''' an exact-case match exists. Being ByRef, it rewrites the caller's variable.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Sub ContainsReplace(ByRef PrcStr As String, FndStr As String, RepStr As String)

        If PrcStr.ToUpper.Contains(FndStr.ToUpper) Then PrcStr = PrcStr.Replace(FndStr, RepStr)

    End Sub
    ''' <summary>
    ''' Reverses Compressed. It Base64-decodes the input, takes the first 4 bytes as the original
    ''' byte count and gunzips the remaining bytes into a buffer of exactly that size.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function Decompressed(ComStr As String) As String

        'the base64 string
        Dim StrByt() As Byte = System.Convert.FromBase64String(ComStr)
        Using MemStr As New MemoryStream
            Dim StrLen As Integer = BitConverter.ToInt32(StrByt, 0)
            'Write the uncompressed And compressed data In The stream after the first 4 Bytes - the lenght
            MemStr.Write(StrByt, 4, StrByt.Length - 4)
            ' A stored count of 0 gives an empty array, and the result is an empty string.
            Dim ZipBytes(StrLen - 1) As Byte
            MemStr.Position = 0
            Using GZ As New System.IO.Compression.GZipStream(MemStr, IO.Compression.CompressionMode.Decompress)
                Dim ReaTot As Integer = 0
                Dim ReaCnt As Integer = GZ.Read(ZipBytes, 0, ZipBytes.Length)
                Do While ReaCnt > 0
                    ReaTot += ReaCnt
                    ' GZipStream may return fewer bytes than asked for, so reading continues at
                    ' the running total until Read returns 0. Read also returns 0 once the buffer
                    ' is full.
                    ReaCnt = GZ.Read(ZipBytes, ReaTot, ZipBytes.Length - ReaTot)
                Loop
            End Using
            Decompressed = System.Text.Encoding.Unicode.GetString(ZipBytes, 0, ZipBytes.Length)
        End Using

    End Function
    ''' <summary>
    ''' Reverses Encrypted. The key is the UTF-8 bytes of GetHash's 32-character hex digest, which
    ''' gives a 32-byte Rijndael key. The fixed IV must equal the one in Encrypted. Any failure,
    ''' such as bad Base64 or a wrong key, returns "".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function Decrypted(EncStr As String, KeyStr As String) As String

        Try
            Dim ToDeByt() As Byte = Convert.FromBase64String(EncStr)
            Dim HasByt() As Byte = Text.Encoding.UTF8.GetBytes(GetHash(KeyStr))
            Dim ArrayIV() As Byte = {50, 199, 10, 159, 132, 55, 236, 189, 51, 243, 244, 91, 17, 136, 39, 230}
            Dim BytLen As Integer = ToDeByt.Length - 1
            ' The buffer is sized to the ciphertext length, which is never shorter than the
            ' plaintext, so padding space is left as zero bytes.
            Dim BufByt() As Byte = New Byte(BytLen) {}
            Dim CryMan As New System.Security.Cryptography.RijndaelManaged
            Dim MemStr As New System.IO.MemoryStream(ToDeByt)
            Dim DeTrn As ICryptoTransform = CryMan.CreateDecryptor(HasByt, ArrayIV)
            Dim CryStr As New CryptoStream(MemStr, DeTrn, CryptoStreamMode.Read)
            Dim ReaTot As Integer = 0
            Dim ReaCnt As Integer = CryStr.Read(BufByt, 0, BufByt.Length)
            Do While ReaCnt > 0
                ReaTot += ReaCnt
                ' CryptoStream may return partial reads, so this loop fills the buffer from the
                ' running offset until no more bytes come.
                ReaCnt = CryStr.Read(BufByt, ReaTot, BufByt.Length - ReaTot)
            Loop
            MemStr.Close()
            CryStr.Close()
            ' Unused zero bytes at the end of the buffer decode to null characters and are removed
            ' here. This is why Encrypted strips nulls from its input.
            Decrypted = Text.Encoding.UTF8.GetString(BufByt).Replace(vbNullChar, "")
        Catch
            Decrypted = ""
        End Try

    End Function
    ''' <summary>
    ''' Counts the characters after the first occurrence of DecimalCharacter(). Non-numeric input,
    ''' or input without that separator, gives 0. Example: "12.345" gives 3 when the separator is
    ''' ".".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function DecLength(ChkStr As String) As Integer

        DecLength = 0
        If IsNumeric(ChkStr) Then
            If ChkStr.Contains(DecimalCharacter()) Then
                DecLength = ChkStr.Substring(ChkStr.IndexOf(DecimalCharacter()) + 1).Length
            End If
        End If

    End Function
    ''' <summary>
    ''' Returns the first of tab, comma or space that occurs anywhere in ChkStr, checked in that
    ''' order. Example: "a, b" gives ",". It throws when none occurs.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function Delimiter(ChkStr As String) As String

        Dim DelLst As New List(Of String)(New String() {vbTab, ",", " "})

        For Each DelStr In DelLst
            If ChkStr.Contains(DelStr) Then Return DelStr
        Next
        Throw New System.Exception("No delimiter found !")

    End Function
    ''' <summary>
    ''' Strips null characters, UTF-8-encodes the text and encrypts it with the same hashed key and
    ''' fixed IV as Decrypted, then returns Base64. Any exception returns "".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function Encrypted(TxtStr As String, KeyStr As String) As String

        Try
            TxtStr = TxtStr.Replace(vbNullChar, "")
            Dim ToEnByt() As Byte = Text.Encoding.UTF8.GetBytes(TxtStr)
            Dim HasByt() As Byte = Text.Encoding.UTF8.GetBytes(GetHash(KeyStr))
            Dim ArrayIV() As Byte = {50, 199, 10, 159, 132, 55, 236, 189, 51, 243, 244, 91, 17, 136, 39, 230}
            Dim CryMan As New System.Security.Cryptography.RijndaelManaged
            Dim MemStr As New System.IO.MemoryStream
            Dim EnTrn As ICryptoTransform = CryMan.CreateEncryptor(HasByt, ArrayIV)
            Dim CryStr As New CryptoStream(MemStr, EnTrn, CryptoStreamMode.Write)
            CryStr.Write(ToEnByt, 0, ToEnByt.Length)
            ' Writes the final padded block. Without it, the last partial block would be missing
            ' from MemStr.ToArray and decryption would fail.
            CryStr.FlushFinalBlock()
            Dim TxtByt() As Byte = MemStr.ToArray
            Dim EncStr As String = Convert.ToBase64String(TxtByt)
            MemStr.Close()
            CryStr.Close()
            Encrypted = EncStr
        Catch
            Encrypted = ""
        End Try

    End Function
    ''' <summary>
    ''' Returns the text between the first BegStr and the next EndStr after it, or "" when either is
    ''' missing. Example: ("a[b]c", "[", "]") gives BegInd 1 and EndInd 3, so Substring(2, 1)
    ''' returns "b".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function Extract(PrcStr As String, BegStr As String, EndStr As String) As String

        Extract = ""
        Dim BegInd As Integer = PrcStr.IndexOf(BegStr)
        If BegInd > -1 Then
            Dim BegLen As Integer = BegStr.Length
            Dim EndInd As Integer = PrcStr.IndexOf(EndStr, BegInd + BegLen)
            If EndInd > 0 Then Extract = PrcStr.Substring(BegInd + BegLen, EndInd - BegInd - BegLen)
        End If

    End Function
    ''' <summary>
    ''' Collects the text after every BegStr up to the next EndStr. The search stops at the first
    ''' BegStr that has no EndStr after it.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function ExtractList(PrcStr As String, BegStr As String, EndStr As String) As List(Of String)

        ExtractList = New List(Of String)
        Dim BegInd As Integer = 0
        Dim EndInd As Integer = 0
        Dim BegLen As Integer = BegStr.Length
        Do Until BegInd = -1
            BegInd = PrcStr.IndexOf(BegStr, BegInd)
            If BegInd > -1 Then
                EndInd = PrcStr.IndexOf(EndStr, BegInd + BegLen)
                If EndInd > -1 Then
                    ExtractList.Add(PrcStr.Substring(BegInd + BegLen, EndInd - BegInd - BegLen))
                    ' Searching resumes just past the begin marker, not past the end marker.
                    ' Example: "[a[b]" gives "a[b" and then "b".
                    BegInd += BegLen
                Else
                    BegInd = -1
                End If
            End If
        Loop

    End Function
    ''' <summary>
    ''' True when OrgStr contains any listed punctuation mark or a space. Letters, digits, tabs and
    ''' other characters do not count.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function HasSpecial(OrgStr As String) As Boolean

        HasSpecial = False
        Dim OrgLst As New List(Of String)(New String() {".", ",", "<", ">", ":", "?", _
                                            """", "/", "{", "[", "}", "]", "`", _
                                            "~", "!", "@", "#", "$", "%", "^", _
                                            "&", "*", "(", ")", "_", "-", "+", "=", _
                                            "|", " ", "\", "°", "'", """"})
        For Each StrVal In OrgLst
            If OrgStr.Contains(StrVal) Then HasSpecial = True : Exit For
        Next

    End Function
    ''' <summary>
    ''' Wraps the text in UseStr on both sides. The default is a double quote, so abc becomes "abc".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function InQuotes(PrcStr As String, Optional UseStr As String = """") As String

        InQuotes = UseStr & PrcStr & UseStr

    End Function
    Public Function IsBlank(PrcStr As String) As Boolean

        Return String.IsNullOrEmpty(PrcStr)

    End Function
    Public Function IsInvalid(PrcStr As String) As Boolean

        Return String.IsNullOrEmpty(PrcStr)

    End Function
    ''' <summary>
    ''' Used across the module as the guard for optional string arguments. Nothing and "" both count
    ''' as not valid.
    ''' </summary>
    Public Function IsValid(PrcStr As String) As Boolean

        Return Not String.IsNullOrEmpty(PrcStr)

    End Function
    ''' <summary>
    ''' With PadChr, StrLen copies of its first character are appended before cutting, so the result
    ''' is always StrLen long. Example: ("ab", 5, "*") gives "ab*****" cut to "ab***". Without
    ''' PadChr, shorter text comes back unpadded.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function Left(PrcStr As String, StrLen As Integer, Optional PadChr As String = "") As String

        If IsValid(PadChr) Then PrcStr &= StrDup(StrLen, PadChr)
        Return Microsoft.VisualBasic.Left(PrcStr, StrLen)

    End Function
    ''' <summary>
    ''' Case-insensitive membership test over the whole array from LBound to UBound. It stops at the
    ''' first match.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function Member(PrcStr As String, PrcArr() As String) As Boolean

        Member = False
        Dim Bgn As Long = LBound(PrcArr)
        Dim Fin As Long = UBound(PrcArr)
        Dim Cnt As Long
        For Cnt = Bgn To Fin
            If UCase(PrcArr(Cnt)) = UCase(PrcStr) Then
                Member = True
                Exit Function
            End If
        Next
        Exit Function

    End Function
    ''' <summary>
    ''' Keeps only the characters 0-9 in their original order. Signs and separators are dropped, so
    ''' "-1.5" gives "15".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function Numbers(OrgStr As String) As String

        Numbers = ""
        Dim NumLst As New List(Of String)(New String() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"})
        For Cnt As Integer = 1 To OrgStr.Length
            Dim ChkCha As String = OrgStr.Substring(Cnt - 1, 1)
            If NumLst.Contains(ChkCha) Then Numbers &= ChkCha
        Next

    End Function
    ''' <summary>
    ''' Padding goes on the left, so ("7", 3, "0") gives "0007" cut to "007". The unqualified Right
    ''' calls elsewhere in this module also resolve here.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function Right(PrcStr As String, StrLen As Integer, Optional PadChr As String = "") As String

        If IsValid(PadChr) Then PrcStr = StrDup(StrLen, PadChr) & PrcStr
        Return Microsoft.VisualBasic.Right(PrcStr, StrLen)

    End Function
    ''' <summary>
    ''' Clears the text between each BegStr and the next EndStr. With RemPrm it also removes both
    ''' markers. When EndStr is empty it only deletes every BegStr. Example: "a&lt;b&gt;c&lt;d&gt;e"
    ''' with "&lt;" and "&gt;" gives "a&lt;&gt;c&lt;&gt;e", or "ace" with RemPrm.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function Remove(PrcStr As String, BegStr As String, EndStr As String, Optional RemPrm As Boolean = False) As String

        ' Remove(PrcStr, BegStr, EndStr, RemPrm)
        '
        '   PrcStr  StrString Processed
        '   BegStr  Beginning string
        '   EndStr  Ending string
        '   RemPrm  Remove also BegStr and EndStr

        Remove = PrcStr.Clone()

        If IsValid(EndStr) Then

            Dim BegInd As Integer = Remove.IndexOf(BegStr)
            Do Until BegInd = -1

                ' The end search starts at BegInd, not after BegStr. When no EndStr follows,
                ' EndInd stays -1 and the check below ends the loop.
                Dim EndInd As Integer = Remove.IndexOf(EndStr, BegInd)
                If EndInd > 0 Then
                    Dim SrtInd As Integer = IIf(RemPrm, BegInd, BegInd + BegStr.Length)
                    Dim TglInd As Integer = IIf(RemPrm, EndInd + EndStr.Length, EndInd)
                    Remove = Remove.Substring(0, SrtInd) & Remove.Substring(TglInd)
                    ' Moves the resume point past what was kept: right after the kept end marker,
                    ' or to the cut point when the markers were removed too.
                    EndInd = IIf(RemPrm, SrtInd, SrtInd + EndStr.Length)
                End If

                If EndInd > -1 AndAlso Remove.Length > EndInd Then
                    BegInd = Remove.IndexOf(BegStr, EndInd)
                Else
                    BegInd = -1
                End If

            Loop

        Else

            Remove = Remove.Replace(BegStr, "")

        End If

    End Function
    ''' <summary>
    ''' Both branches use 1-based InStr and drop one character at each found position. With MidStr,
    ''' it deletes from BegStr through the character at MidPos and the character at EndPos, keeping
    ''' what lies between them. Example: "x&lt;b&gt;y!z" with "&lt;", "&gt;" and "!" gives "xyz".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function Remove(PrcStr As String, BegStr As String, MidStr As String, EndStr As String) As String

        ' Remove(PrcStr, BegStr, MidStr, EndStr)
        '
        ' This called also to remove tags in HTML Strings.

        '   PrcStr  StrString processed
        '   BegStr  Beginning string
        '   MidStr  Middle string
        '   EndStr  Ending string

        Dim IniPos As Integer
        Dim EndPos As Integer
        Dim MidPos As Integer

        If IsValid(MidStr) Then

            ' Remove strings between BegStr and EndStr plus everything
            ' between BegStr and MidStr

            Do While InStr(PrcStr, BegStr) <> 0

                IniPos = InStr(PrcStr, BegStr)
                ' The end and middle markers are searched from the begin marker onward. The loop
                ' stops when no EndStr follows, leaving that BegStr in place.
                EndPos = InStr(IniPos, PrcStr, EndStr)
                MidPos = InStr(IniPos, PrcStr, MidStr)

                If IniPos > 0 And EndPos > 0 Then
                    PrcStr = Mid(PrcStr, 1, IniPos - 1) & _
                             Mid(PrcStr, MidPos + 1, EndPos - MidPos - 1) & _
                             Mid(PrcStr, EndPos + 1, Len(PrcStr) - EndPos + 1)
                Else
                    Exit Do
                End If
            Loop

        Else

            ' No MidStr has been sent, so only the Begining and ending
            ' strings are removed, and everything in between is kept

            Do While InStr(PrcStr, BegStr) <> 0

                ' Without MidStr, BegStr and the single character at EndPos are removed and the
                ' text between them is kept. Example: "a(b)c" with "(" and ")" gives "abc".
                IniPos = InStr(PrcStr, BegStr)
                EndPos = InStr(IniPos, PrcStr, EndStr)
                If EndPos = 0 Then Exit Do

                PrcStr = Mid(PrcStr, 1, IniPos - 1) & _
                         Mid(PrcStr, IniPos + Len(BegStr), EndPos - IniPos - Len(BegStr)) & _
                         Mid(PrcStr, EndPos + 1, Len(PrcStr) - EndPos + 1)

            Loop

        End If

        Return PrcStr

    End Function
    ''' <summary>
    ''' Repeats Replace until FndStr no longer occurs, so occurrences that a replacement recreates
    ''' are also replaced. Example: "aaaa" with "aa" to "a" gives "aa", then "a". When RepStr
    ''' contains FndStr, that loop would never end, so a single pass is done instead.
    ''' </summary>
    Public Function ReplaceAll(OrgStr As String, FndStr As String, RepStr As String) As String

        ReplaceAll = OrgStr.Clone()
        If RepStr.Contains(FndStr) Then Return ReplaceAll.Replace(FndStr, RepStr)
        Do While ReplaceAll.Contains(FndStr)
            ReplaceAll = ReplaceAll.Replace(FndStr, RepStr)
        Loop

    End Function
    ''' <summary>
    ''' Reverses the caller's variable in place by UTF-16 code units. Strings of length 0 or 1 are
    ''' left alone. Reversed returns a new string instead.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Sub Reverse(ByRef PrcStr As String)

        If PrcStr.Length > 1 Then
            Dim CharAry As Char() = PrcStr.ToCharArray()
            Array.Reverse(CharAry)
            PrcStr = New String(CharAry)
        End If

    End Sub
    <Runtime.CompilerServices.Extension> _
    Public Function Reversed(PrcStr As String) As String

        If PrcStr.Length > 1 Then
            Dim CharAry As Char() = PrcStr.ToCharArray()
            Array.Reverse(CharAry)
            Return New String(CharAry)
        Else
            Return PrcStr
        End If

    End Function
    ''' <summary>
    ''' Returns the first of space, comma, period or slash present in ChkStr, in that priority, or
    ''' "" when none is present. Example: "a.b c" gives " ".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function SplitChar(ChkStr As String) As String

        SplitChar = ""
        Dim SplLst As New List(Of String)(New String() {" ", ",", ".", "/"})

        For Each SplSym In SplLst
            If ChkStr.Contains(SplSym) Then Return SplSym
        Next

    End Function
    ''' <summary>
    ''' When SepChr is empty, the separator is picked by SplitChar. Example: "abc.def" gives "abc".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function SplitFirst(SrcStr As String, Optional SepChr As String = "") As String

        If SepChr.Length = 0 Then SepChr = SplitChar(SrcStr)
        Dim StrWrd As New List(Of String)(SrcStr.Split(SepChr))
        Return StrWrd(0)

    End Function
    ''' <summary>
    ''' StrInd is zero-based. An index past the last piece throws from the List indexer.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function SplitIndex(SrcStr As String, StrInd As Integer, Optional SepChr As String = "") As String

        If SepChr.Length = 0 Then SepChr = SplitChar(SrcStr)
        Dim StrWrd As New List(Of String)(SrcStr.Split(SepChr))
        Return StrWrd(StrInd)

    End Function
    ''' <summary>
    ''' Returns the piece after the last separator. Text without any detectable separator comes back
    ''' whole. Example: "a/b/c" gives "c".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function SplitLast(SrcStr As String, Optional SepChr As String = "") As String

        If SepChr.Length = 0 Then SepChr = SplitChar(SrcStr)
        If IsValid(SepChr) Then
            Dim StrWrd As New List(Of String)(SrcStr.Split(SepChr))
            Return StrWrd(StrWrd.Count - 1)
        Else
            Return SrcStr
        End If

    End Function
    ''' <summary>
    ''' Cuts SrcStr into SplLen-sized pieces, and the last piece may be shorter. Example:
    ''' ("abcdefg", 3) gives "abc", "def", "g". With IncBlk False, every piece that is only
    ''' whitespace is dropped, not just the last one.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function SplitLength(SrcStr As String, SplLen As Integer, Optional IncBlk As Boolean = True) As List(Of String)

        SplitLength = New List(Of String)
        Dim SrcLen As Integer = SrcStr.Length
        For StrInd As Integer = 0 To SrcLen - 1 Step SplLen
            Dim PrtStr As String = ""
            If SrcStr.Length >= StrInd + SplLen Then
                PrtStr = SrcStr.Substring(StrInd, SplLen)
            Else
                PrtStr = SrcStr.Substring(StrInd)
            End If
            If IncBlk Then ' Dictates to keep blank characters at end for clustered translations 
                SplitLength.Add(PrtStr)
            Else ' Ignore last piece if containing only blanks - Recommended for translations
                If IsValid(PrtStr.Trim) Then SplitLength.Add(PrtStr)
            End If
        Next

    End Function
    ''' <summary>
    ''' Keeps the text before the first case-insensitive occurrence of StrChr, or the whole string
    ''' when it is absent. Example: ("Report.PDF", "pdf") gives "Report.".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function StripAfter(OrgStr As String, StrChr As String) As String

        StripAfter = OrgStr.Clone()
        Dim StrPos As Integer = OrgStr.ToUpper.IndexOf(StrChr.ToUpper)
        If StrPos > -1 Then StripAfter = StripAfter.Substring(0, StrPos)

    End Function
    ''' <summary>
    ''' Keeps digits, and periods when KepPer is set, plus a minus sign when it is the very first
    ''' character. It then trims one leading and one trailing period. Example: "-$1,234.50" gives
    ''' "-1234.50", and "abc.12." gives "12".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function StripAlpha(OrgStr As String, Optional KepPer As Boolean = True) As String

        StripAlpha = ""
        If OrgStr.Length > 0 Then
            StripAlpha &= IIf(OrgStr.Substring(0, 1) = "-", "-", "")
            Dim NumLst As _
                New List(Of String)(New String() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"})
            If KepPer Then NumLst.Add(".")
            For Cnt As Integer = 1 To OrgStr.Length
                Dim ChkCha As String = OrgStr.Substring(Cnt - 1, 1)
                If NumLst.Contains(ChkCha) Then StripAlpha &= ChkCha
            Next
            If StripAlpha.StartsWith(".") Then StripAlpha = StripAlpha.Substring(1)
            If StripAlpha.EndsWith(".") Then StripAlpha = StripAlpha.Substring(0, StripAlpha.Length - 1)
        End If

    End Function
    ''' <summary>
    ''' Loops because removing StrChr can join pieces into a new occurrence. Example: "aabb" without
    ''' "ab" becomes "ab", then "".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function StripChar(OrgStr As String, StrChr As String) As String

        StripChar = OrgStr.Clone()
        Do While StripChar.Contains(StrChr)
            StripChar = StripChar.Replace(StrChr, "")
        Loop

    End Function
    ''' <summary>
    ''' Removes every leading "0", so "0070" gives "70" and "000" gives an empty string.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function StripLeadingZeros(OrgStr As String) As String

        StripLeadingZeros = OrgStr.Clone()
        Do While StripLeadingZeros.StartsWith("0")
            StripLeadingZeros = StripLeadingZeros.Substring(1)
        Loop

    End Function
    ''' <summary>
    ''' Removes only the space character. Tabs and other whitespace are kept.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function StripSpaces(OrgStr As String) As String

        StripSpaces = OrgStr.Clone()
        Do While StripSpaces.Contains(" ")
            StripSpaces = StripSpaces.Replace(" ", "")
        Loop

    End Function
    ''' <summary>
    ''' Collapses runs of spaces to single spaces by repeated halving. Example: "a    b" gives "a
    ''' b", then "a b".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function StripDouble(OrgStr As String) As String

        StripDouble = OrgStr.Clone()
        Do While StripDouble.Contains("  ")
            StripDouble = StripDouble.Replace("  ", " ")
        Loop

    End Function
    ''' <summary>
    ''' Removes every listed character. KepChr spares only the list entry exactly equal to it, so a
    ''' multi-character KepChr spares nothing. Example: "(555) 12-34" with KepChr "-" gives
    ''' "55512-34".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function StripSpecial(OrgStr As String, Optional KepChr As String = "") As String

        '    KepChr
        '    keep one specific character.

        Dim OrgLst As New List(Of String)(New String() {".", ",", "<", ">", ":", "?", _
                                            """", "/", "{", "[", "}", "]", "`", _
                                            "~", "!", "@", "#", "$", "%", "^", _
                                            "&", "*", "(", ")", "_", "-", "+", "=", _
                                            "|", " ", "\", "°", "'"})

        Dim NewStr As String = OrgStr.Clone()

        If IsValid(KepChr) Then
            For Each StrVal In OrgLst
                If Not StrVal.Equals(KepChr) Then
                    Do While NewStr.Contains(StrVal)
                        NewStr = NewStr.Replace(StrVal, "")
                    Loop
                End If
            Next
        Else
            For Each StrVal In OrgLst
                Do While NewStr.Contains(StrVal)
                    NewStr = NewStr.Replace(StrVal, "")
                Loop
            Next
        End If

        Return NewStr

    End Function
    ''' <summary>
    ''' Cuts the text at the first null character, as in a fixed-length buffer. When there is no
    ''' null it trims surrounding whitespace instead. The part kept before a null is not trimmed.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function StripTerminator(PrcStr As String) As String

        ' This is important to allow for stripping the header, made for one read operation 
        ' and do it through classes without boundaries.

        StripTerminator = PrcStr.Clone

        Dim FndPos As Integer = PrcStr.IndexOf(ControlChars.NullChar)
        If FndPos > -1 Then
            StripTerminator = PrcStr.Substring(0, FndPos)
        Else
            StripTerminator = PrcStr.Trim
        End If

    End Function
    ''' <summary>
    ''' Nothing and empty give False. Other input is upper-cased and looked up in TruLst, so "true"
    ''' gives True and "yes" gives False.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function ToBoolean(PrcStr As String) As Boolean

        If IsValid(PrcStr) Then
            ToBoolean = TruLst.Contains(PrcStr.ToUpper)
        Else
            ToBoolean = False
        End If


    End Function
    ''' <summary>
    ''' Empty input gives 0. Otherwise Convert.ToByte parses the text and throws on non-numeric text
    ''' or on values outside 0..255.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function ToByte(PrcStr As String) As Byte

        If IsValid(PrcStr) Then
            ToByte = Convert.ToByte(PrcStr)
        Else
            ToByte = 0
        End If

    End Function
    ''' <summary>
    ''' Sentence upper-cases the first character and lower-cases the rest. Title capitalises each
    ''' word through StrConv. Example: "hELLO wORLD" gives "Hello world" or "Hello World". A value
    ''' of 0 returns the text unchanged. Any value outside the enum returns "".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function ToCase(ByRef OrgStr As String, UseCas As CaseMethod) As String

        ToCase = ""
        Select Case UseCas
            Case 0
                ToCase = OrgStr
            Case CaseMethod.Upper
                ToCase = OrgStr.ToUpper
            Case CaseMethod.Lower
                ToCase = OrgStr.ToLower
            Case CaseMethod.Sentence
                ToCase = OrgStr.Substring(0, 1).ToUpper & OrgStr.Substring(1).ToLower
            Case CaseMethod.Title
                ToCase = StrConv(OrgStr, VbStrConv.ProperCase)
        End Select

    End Function
    ''' <summary>
    ''' Reads fixed positions YYYYMMDD and, only when exactly 14 characters long, hhmmss as well.
    ''' Any other length yields midnight of that day. Non-digit text or impossible values such as
    ''' month 13 throw.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function ToDate(ByRef DatStr As String) As Date

        'YYYYMMDDhhmmss
        '01234567890123

        Dim Yea As Integer = DatStr.Substring(0, 4)
        Dim Mon As Integer = DatStr.Substring(4, 2)
        Dim Dat As Integer = DatStr.Substring(6, 2)
        Dim Hor As Integer
        Dim Min As Integer
        Dim Sec As Integer
        If DatStr.Length = 14 Then
            Hor = DatStr.Substring(8, 2)
            Min = DatStr.Substring(10, 2)
            Sec = DatStr.Substring(12, 2)
        End If
        Return New Date(Yea, Mon, Dat, Hor, Min, Sec)

    End Function
    ''' <summary>
    ''' Returns 0 for Nothing, empty or non-numeric text instead of throwing.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function ToDouble(PrcStr As String) As Double

        ToDouble = 0
        If IsValid(PrcStr) Then
            If IsNumeric(PrcStr) Then ToDouble = Convert.ToDouble(PrcStr)
        End If

    End Function
    ''' <summary>
    ''' Returns 0 for Nothing, empty or non-numeric text. CInt rounds halves to even, so "2.5" gives
    ''' 2 and "3.5" gives 4. Values beyond the Integer range throw.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function ToInteger(PrcStr As String) As Integer

        If IsValid(PrcStr) Then
            If IsNumeric(PrcStr) Then
                ToInteger = CInt(PrcStr)
            Else
                ToInteger = 0
            End If
        Else
            ToInteger = 0
        End If

    End Function
    ''' <summary>
    ''' Splits on SplChr, comma by default. Adjacent separators give empty entries, so "a,,b" gives
    ''' "a", "", "b".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function ToList(PrcStr As String, Optional SplChr As String = ",") As List(Of String)

        Return New List(Of String)(PrcStr.Split(SplChr))

    End Function
    <Runtime.CompilerServices.Extension> _
    Public Function ToSingle(PrcStr As String) As Single

        Return Convert.ToSingle(PrcStr)

    End Function
    ''' <summary>
    ''' Clamps the requested range to the string. Example: ("abcde", 3, 5) gives "de", and a BegInd
    ''' at or past the end gives "".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function TrySubString(PrcStr As String, BegInd As Integer, GetLen As Integer) As String

        TrySubString = ""
        If IsValid(PrcStr) Then
            If PrcStr.Length >= BegInd + GetLen Then
                TrySubString = PrcStr.Substring(BegInd, GetLen)
            ElseIf PrcStr.Length >= BegInd Then
                TrySubString = PrcStr.Substring(BegInd)
            End If
        End If

    End Function
    ''' <summary>
    ''' Removes exactly one pair of surrounding double quotes, so "abc" in quotes becomes abc. Text
    ''' not both starting and ending with a quote is returned unchanged.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function UnQuote(PrcStr As String) As String

        If PrcStr.StartsWith("""") AndAlso PrcStr.EndsWith("""") Then
            Return PrcStr.Substring(1, PrcStr.Length - 2)
        Else
            Return PrcStr
        End If

    End Function
    ''' <summary>
    ''' Counts non-overlapping, case-sensitive occurrences from the shrinkage caused by deleting
    ''' them all. Example: ("abcabc", "bc") gives (6 - 2) / 2 = 2, and ("aaa", "aa") gives (3 - 1) /
    ''' 2 = 1.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function WordOccurs(SrcStr As String, FndStr As String) As Integer

        ' Extension to force the search into the source string.

        Return (SrcStr.Length - SrcStr.Replace(FndStr, String.Empty).Length) / FndStr.Length

    End Function
    ''' <summary>
    ''' Adds ChkStr only when no entry equals it exactly. Matching is case-sensitive.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Sub CheckAdd(ByRef WrkLst As List(Of String), ChkStr As String)

        If WrkLst.IndexOf(ChkStr) = -1 Then WrkLst.Add(ChkStr)

    End Sub
    ''' <summary>
    ''' Chosen only when the Boolean is passed, since the one-argument List.Contains wins otherwise.
    ''' With ChkUpp, entries are compared upper-cased. Without it, this is the exact List.Contains.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function Contains(WrkLst As List(Of String), FndStr As String, ChkUpp As Boolean) As Boolean

        If ChkUpp Then
            Dim UppStr As String = FndStr.ToUpper
            For Each Str As String In WrkLst
                If Str.ToUpper = UppStr Then Return True
            Next
        Else
            Return WrkLst.Contains(FndStr)
        End If
        Return False

    End Function
    ''' <summary>
    ''' Joins the entries with SepStr, comma by default. An empty list gives "".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function Joined(WrkLst As List(Of String), Optional SepStr As String = ",") As String

        Return Join(WrkLst.ToArray, SepStr)

    End Function
    ''' <summary>
    ''' Without AllDup, each item is added only if no entry matches it ignoring case. The check
    ''' includes items just added, so duplicates inside AddLst are added once. Example: {"A"} merged
    ''' with {"a", "b", "B"} gives {"A", "b"}.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Sub Merge(ByRef WrkLst As List(Of String), AddLst As List(Of String), Optional AllDup As Boolean = False)

        If AddLst.Count > 0 Then
            If Not AllDup Then
                For Each GrpStr As String In AddLst
                    If Not WrkLst.Contains(GrpStr, True) Then WrkLst.Add(GrpStr)
                Next
            Else
                WrkLst.AddRange(AddLst.ToArray)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Matching ignores case. Indices are collected first and removed from highest to lowest,
    ''' because removing a lower index first would shift the positions still to be removed.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Sub RemoveAll(ByRef WrkLst As List(Of String), FndStr As String)

        FndStr = FndStr.ToUpper
        Dim RemLst As New List(Of Integer)
        For Idx As Integer = 0 To WrkLst.Count - 1
            If WrkLst(Idx).ToUpper = FndStr Then RemLst.Add(Idx)
        Next
        RemLst.Reverse()
        For Each Idx As Integer In RemLst
            WrkLst.RemoveAt(Idx)
        Next

    End Sub
    ''' <summary>
    ''' Replaces whole entries that equal FndStr ignoring case. Text inside other entries is not
    ''' touched.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Sub ReplaceAll(ByRef WrkLst As List(Of String), FndStr As String, RepStr As String)

        FndStr = FndStr.ToUpper
        For Idx As Integer = 0 To WrkLst.Count - 1
            If WrkLst(Idx).ToUpper = FndStr Then WrkLst(Idx) = RepStr
        Next

    End Sub
    ''' <summary>
    ''' Natural sort. Each entry gets an upper-cased key in which every digit run is left-padded
    ''' with zeros, so that numbers order by value. Example: "item9" and "item10" get keys
    ''' "ITEM00000009" and "ITEM00000010", so "item9" sorts first. Entries with equal keys keep
    ''' their original order.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Sub SortNumericAlpha(ByRef WrkLst As List(Of String))

        If WrkLst.Count > 1 Then
            ' The pad width is at least 8 and at least the longest entry's length, so no digit run
            ' can exceed it and lose leading digits when cut.
            Dim PadLen As Integer = 8
            For Each WrkStr As String In WrkLst
                PadLen = Math.Max(PadLen, WrkStr.Length)
            Next
            Dim SrtDic As New SortedDictionary(Of String, List(Of Integer))
            For Idx As Integer = 0 To WrkLst.Count - 1
                Dim NewKey As String = ""
                Dim NumStr As String = ""
                Dim NumFnd As Boolean = False
                ' The appended space makes sure a digit run at the end of the entry is flushed
                ' into the key. Trim then removes that space.
                For Each Chr As String In (WrkLst(Idx).ToUpper & " ")
                    If IsNumeric(Chr) Then
                        NumStr += Chr
                        NumFnd = True
                    Else
                        If NumFnd Then
                            Dim PadStr As String = StrDup(PadLen, "0") & NumStr
                            NewKey &= PadStr.Substring(PadStr.Length - PadLen)
                            NumFnd = False
                            NumStr = ""
                        End If
                        NewKey &= Chr
                    End If
                Next
                NewKey = NewKey.Trim
                If Not SrtDic.ContainsKey(NewKey) Then SrtDic.Add(NewKey, New List(Of Integer))
                SrtDic(NewKey).Add(Idx)
            Next
            Dim SrtLst As New List(Of String)
            For Each SrtKvp In SrtDic
                For Each SrtIdx As Integer In SrtKvp.Value
                    SrtLst.Add(WrkLst(SrtIdx))
                Next
            Next
            ' WrkLst is replaced by a new list. Other references to the old list keep the old
            ' order.
            WrkLst = SrtLst
        End If

    End Sub
    ''' <summary>
    ''' Overwrites OutFil with one line per entry in the system default encoding. File errors
    ''' propagate as exceptions, so True is returned only after every line was written.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function SaveFile(WrkLst As List(Of String), OutFil As String) As Boolean

        Using SW As New System.IO.StreamWriter(OutFil, False, System.Text.Encoding.Default)
            For Each StrVal In WrkLst
                SW.WriteLine(StrVal)
            Next
            SW.Close()
        End Using
        Return True

    End Function
    ''' <summary>
    ''' Returns a new list of trimmed copies and leaves WrkLst itself unchanged.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function Trimmed(ByRef WrkLst As List(Of String)) As List(Of String)

        Trimmed = New List(Of String)
        For Each StrVal In WrkLst
            Trimmed.Add(StrVal.Trim)
        Next

    End Function
    ''' <summary>
    ''' Makes each distinct entry a key with value DefStr. For duplicate entries the first
    ''' occurrence wins, and keys are compared case-sensitively.
    ''' </summary>
    Public Function ToDictionary(WrkLst As List(Of String), Optional DefStr As String = "") As Dictionary(Of String, String)

        ToDictionary = New Dictionary(Of String, String)
        For Each StrVal As String In WrkLst
            If Not ToDictionary.ContainsKey(StrVal) Then ToDictionary.Add(StrVal, DefStr)
        Next

    End Function
    ''' <summary>
    ''' Maps a case name, ignoring case, to the CaseMethod numbers. Unknown names give 0, which
    ''' ToCase treats as "leave unchanged".
    ''' </summary>
    Public Function CaseString(CasNam As String) As Integer

        Select Case CasNam.ToUpper

            Case "UPPER"

                Return 1

            Case "LOWER"

                Return 2

            Case "SENTENCE"

                Return 3

            Case "TITLE"

                Return 4

            Case Else

                Return 0

        End Select

    End Function
    ''' <summary>
    ''' Entries are expected to end with a pattern in parentheses. Example: "Text Files (*.txt)"
    ''' matches ChkExt ".txt" because it ends with ".TXT)" ignoring case.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function ExtContains(PrcLst As List(Of String), ChkExt As String) As Boolean

        ExtContains = False
        For Each ExtVal As String In PrcLst
            If ExtVal.ToUpper.EndsWith(ChkExt.ToUpper & ")") Then Return True
        Next

    End Function
    ''' <summary>
    ''' Builds pairs separated by "|". First comes "All Supported Formats" with every pattern joined
    ''' by ";", then each entry followed by its parenthesised pattern. Example: {"Text (*.txt)",
    ''' "CSV (*.csv)"} gives "All Supported Formats|*.txt;*.csv|Text (*.txt)|*.txt|CSV
    ''' (*.csv)|*.csv".
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function ExtFilters(PrcLst As List(Of String)) As String

        ExtFilters = ""
        Dim LinInd As Integer
        Dim EndInd As Integer
        Dim NamStr As String
        Dim LinStr As String
        Dim ExtStr As String = "All Supported Formats|" & ExtString(PrcLst) & "|"
        ' Sets the filters
        For Each LinStr In PrcLst
            LinInd = LinStr.LastIndexOf("(")
            EndInd = LinStr.LastIndexOf(")")
            NamStr = LinStr.Substring(LinInd + 1, EndInd - LinInd - 1)
            ExtStr &= LinStr & "|" & NamStr & "|"
        Next
        ' Drops the trailing "|" left after the last pair.
        ExtStr = Mid(ExtStr, 1, Len(ExtStr) - 1)
        Return ExtStr

    End Function
    ''' <summary>
    ''' Joins the text inside each entry's last pair of parentheses with ";". The separator is added
    ''' only once the result is no longer empty. Every entry needs both parentheses, or Substring
    ''' throws.
    ''' </summary>
    <Runtime.CompilerServices.Extension> _
    Public Function ExtString(UseLst As List(Of String)) As String

        ExtString = ""
        Dim ExtStr As String = ""
        For Each RecStr In UseLst
            Dim BegInd As Integer = RecStr.LastIndexOf("(")
            Dim EndInd As Integer = RecStr.LastIndexOf(")")
            ExtStr = RecStr.Substring(BegInd + 1, EndInd - BegInd - 1)
            ExtString &= IIf(IsValid(ExtString), ";", "") & ExtStr
        Next

    End Function
    ''' <summary>
    ''' Returns the MD5 of the UTF-8 bytes as 32 upper-case hex characters, with BitConverter's
    ''' dashes removed. Encrypted and Decrypted use the UTF-8 bytes of this text as their 32-byte
    ''' key. Any exception returns "".
    ''' </summary>
    Private Function GetHash(plainText As String) As String

        Try
            Dim plainByt() As Byte = Text.Encoding.UTF8.GetBytes(plainText)
            Dim HasPro As New MD5CryptoServiceProvider
            GetHash = BitConverter.ToString(HasPro.ComputeHash(plainByt)).Replace("-", "")
        Catch
            GetHash = ""
        End Try

    End Function

End Module
