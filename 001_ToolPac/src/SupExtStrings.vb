Imports System.IO

Public Module SupExtStrings

	''' <summary>
	''' Get the string taken from inside two words
	''' </summary>
	Public Function Extract(ByVal PrcStr As String, ByVal BegStr As String, ByVal EndStr As String) As String

		Dim BegInd As Integer
		Dim EndInd As Integer
		Dim ExtStr As String = ""

		BegInd = PrcStr.IndexOf(BegStr)

		If BegInd > -1 Then
			Dim BeginLength As Integer = BegStr.Length
			EndInd = PrcStr.IndexOf(EndStr, BegInd + BeginLength)
			If EndInd > 0 Then
				ExtStr = PrcStr.Substring(BegInd + BeginLength, EndInd - BegInd - BeginLength)
			End If
		End If

		Return ExtStr

	End Function

	''' <summary>
	''' Get the strings taken from inside two words
	''' </summary>
	Public Function ExtractList(ByVal PrcStr As String, ByVal BegStr As String, ByVal EndStr As String) As List(Of String)

		Dim BegInd As Integer
		Dim BegPos As Integer = 0
		Dim EndPos As Integer = 0

		ExtractList = New List(Of String)
		BegInd = BegStr.Length

		While BegPos > -1
			BegPos = PrcStr.IndexOf(BegStr, BegPos)
			If BegPos > -1 Then
				EndPos = PrcStr.IndexOf(EndStr, BegPos + BegInd)
				If EndPos > -1 Then
					ExtractList.Add(PrcStr.Substring(BegPos + BegInd, EndPos - BegPos - BegInd))
					BegPos = BegPos + BegInd
				Else
					BegPos = -1
				End If
			End If
		End While

	End Function

	''' <summary>
	''' Remove the sub-string innerly limited by two words
	''' </summary>
	''' <param name="RemPrm">Remove also words itself</param>
	Public Function Remove(ByVal PrcStr As String, ByVal BegStr As String, ByVal EndStr As String, Optional ByVal RemPrm As Boolean = False) As String

		Dim TmpRem As String = PrcStr.Clone
		Dim RemBeg As Integer
		Dim RemEnd As Integer

		If IsValid(EndStr) Then

			RemBeg = TmpRem.IndexOf(BegStr)
			While RemBeg > -1
				RemEnd = TmpRem.IndexOf(EndStr, RemBeg)
				If RemEnd > 0 Then
					Dim RemInd As Integer = IIf(RemPrm, RemBeg, RemBeg + BegStr.Length)
					Dim EndInd As Integer = IIf(RemPrm, RemEnd + EndStr.Length, RemEnd)
					TmpRem = TmpRem.Substring(0, RemInd) & TmpRem.Substring(EndInd)
					' The next search starts where the removed text was, so an occurrence right after it is not skipped.
					RemEnd = RemInd
				End If
				If RemEnd > -1 AndAlso TmpRem.Length > RemEnd Then
					RemBeg = TmpRem.IndexOf(BegStr, RemEnd)
				Else
					RemBeg = -1
				End If
			End While
		Else
			TmpRem = TmpRem.Replace(BegStr, "")
		End If

		Return TmpRem
	End Function

	''' <summary>
	''' Remove substring limited by BegStr, MidStr, EndStr
	''' </summary>
	Public Function Remove(ByVal PrcStr As String, ByVal BegStr As String, ByVal MidStr As String, ByVal EndStr As String) As String

		Dim StrBeg As Integer
		Dim StrEnd As Integer
		Dim StrMid As Integer

		If IsValid(MidStr) Then
			While InStr(PrcStr, BegStr)
				StrBeg = InStr(PrcStr, BegStr)
				StrEnd = InStr(StrBeg, PrcStr, EndStr)
				StrMid = InStr(StrBeg, PrcStr, MidStr)
				If StrBeg > 0 And StrEnd > 0 Then
					PrcStr = Mid(PrcStr, 1, StrBeg - 1) & Mid(PrcStr, StrMid + 1, StrEnd - StrMid - 1) & Mid(PrcStr, StrEnd + 1, Len(PrcStr) - StrEnd + 1)
				Else
					Exit While
				End If
			End While
		Else
			While InStr(PrcStr, BegStr)
				StrBeg = InStr(PrcStr, BegStr)
				StrEnd = InStr(StrBeg, PrcStr, EndStr)
				If StrEnd = 0 Then Exit While
				PrcStr = Mid(PrcStr, 1, StrBeg - 1) & Mid(PrcStr, StrBeg + Len(BegStr), StrEnd - StrBeg - Len(BegStr)) & Mid(PrcStr, StrEnd + 1, Len(PrcStr) - StrEnd + 1)
			End While
		End If

		Return PrcStr

	End Function

#Region "String"

	''' <summary>
	''' String decompression method
	''' </summary>
	''' <param name="ComStr">Compressed String</param>
	''' <returns>Uncompressed String</returns>
	Public Function Decompressed(ByVal ComStr As String) As String

		Dim CompByt As Byte()
		Dim SrcStr As Byte()
		Dim SrcLng As Int32

		CompByt = System.Convert.FromBase64String(ComStr)
		Using SrcRed As IO.MemoryStream = New IO.MemoryStream
			SrcLng = BitConverter.ToInt32(CompByt, 0)
			SrcRed.Write(CompByt, 4, CompByt.Length - 4)
			ReDim SrcStr(SrcLng - 1)
			SrcRed.Position = 0
			Using ZipStream As New IO.Compression.GZipStream(SrcRed, IO.Compression.CompressionMode.Decompress)
				Dim RedTot As Integer = 0
				Dim RedCnt As Integer
				Do
					RedCnt = ZipStream.Read(SrcStr, RedTot, SrcStr.Length - RedTot)
					RedTot += RedCnt
				Loop While RedCnt > 0 AndAlso RedTot < SrcStr.Length
			End Using
			Return Text.Encoding.Unicode.GetString(SrcStr, 0, SrcStr.Length)
		End Using

	End Function

	''' <summary>
	''' String compression method
	''' </summary>
	''' <param name="OrgStr">Original String</param>
	''' <returns>Compressed String</returns>
	Public Function Compressed(ByVal OrgStr As String) As String

		Dim SrcLng As Byte()
		Dim SrcRed As Byte()
		Dim SrcCmp As Byte()
		Dim TarGet As IO.MemoryStream
		Dim TarBig As IO.MemoryStream

		SrcLng = Text.Encoding.Unicode.GetBytes(OrgStr)
		TarGet = New IO.MemoryStream
		Using ZipStream As IO.Compression.GZipStream = New IO.Compression.GZipStream(TarGet, IO.Compression.CompressionMode.Compress, True)
			ZipStream.Write(SrcLng, 0, SrcLng.Length)
		End Using
		TarGet.Position = 0
		TarBig = New IO.MemoryStream
		ReDim SrcRed(TarGet.Length - 1)
		TarGet.Read(SrcRed, 0, SrcRed.Length)
		ReDim SrcCmp(SrcRed.Length + 3)
		System.Buffer.BlockCopy(SrcRed, 0, SrcCmp, 4, SrcRed.Length)
		System.Buffer.BlockCopy(BitConverter.GetBytes(SrcLng.Length), 0, SrcCmp, 0, 4)
		Return System.Convert.ToBase64String(SrcCmp)

	End Function

	''' <summary>
	''' String encryption method
	''' </summary>
	''' <param name="TxtStr">Original Message</param>
	''' <param name="KeyStr">Crypting Key</param>
	''' <returns>Encrypted Message</returns>
	Public Function Encrypted(ByVal TxtStr As String, ByVal KeyStr As String) As String

		Try
			Dim CryTxt As String
			Dim SrcByt As Byte()
			Dim KeyByt As Byte()
			Dim IniByt As Byte()
			Dim SrcStr As String = TxtStr.Replace(ChrW(0), "")

			SrcByt = Text.Encoding.UTF8.GetBytes(SrcStr)
			KeyByt = Text.Encoding.UTF8.GetBytes(GetHash(KeyStr))
			IniByt = New Byte() {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

			Dim RijMng As New System.Security.Cryptography.RijndaelManaged
			Dim CryStr As New System.IO.MemoryStream
			Dim CryFnc As System.Security.Cryptography.ICryptoTransform = RijMng.CreateEncryptor(KeyByt, IniByt)
			Dim CryStm As New System.Security.Cryptography.CryptoStream(CryStr, CryFnc, Security.Cryptography.CryptoStreamMode.Write)

			CryStm.Write(SrcByt, 0, SrcByt.Length)
			CryStm.FlushFinalBlock()

			CryTxt = System.Convert.ToBase64String(CryStr.ToArray)

			CryStr.Close()
			CryStm.Close()

			Return CryTxt

		Catch ex As Exception

			Return ""

		End Try

	End Function

	''' <summary>
	''' String Decryption Method
	''' </summary>
	''' <param name="EncStr">Encrypted Message</param>
	''' <param name="KeyStr">Decrypting Key</param>
	''' <returns>Decrypted Message</returns>
	Public Function Decrypted(ByVal EncStr As String, ByVal KeyStr As String) As String

		Try
			Dim EncByt As Byte()
			Dim DcrByt As Byte()
			Dim KeyByt As Byte()
			Dim IniByt As Byte()
			Dim DcrStr As String

			EncByt = System.Convert.FromBase64String(EncStr)
			KeyByt = Text.Encoding.UTF8.GetBytes(GetHash(KeyStr))
			IniByt = New Byte() {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
			ReDim DcrByt(EncByt.Length - 1)

			Dim RijMng As New System.Security.Cryptography.RijndaelManaged
			Dim DcrMem As New System.IO.MemoryStream(EncByt)
			Dim DcrFnc As System.Security.Cryptography.ICryptoTransform = RijMng.CreateDecryptor(KeyByt, IniByt)
			Dim DcrStm As New System.Security.Cryptography.CryptoStream(DcrMem, DcrFnc, Security.Cryptography.CryptoStreamMode.Read)

			Dim DcrTot As Integer = 0
			Dim DcrCnt As Integer
			Do
				DcrCnt = DcrStm.Read(DcrByt, DcrTot, DcrByt.Length - DcrTot)
				DcrTot += DcrCnt
			Loop While DcrCnt > 0 AndAlso DcrTot < DcrByt.Length
			DcrMem.Close()
			DcrStm.Close()

			DcrStr = Text.Encoding.UTF8.GetString(DcrByt)

			Return DcrStr.Replace(ChrW(0), "")

		Catch ex As Exception

			Return ""

		End Try

	End Function

	''' <summary>
	''' Takk away Bloomberg terminator
	''' </summary>
	Public Function StripTerminator(ByVal PrcStr As String) As String

		Dim TrmInd As Integer
		Dim StpStr As String = PrcStr.Clone

		TrmInd = PrcStr.IndexOf(ChrW(0))
		If TrmInd > -1 Then
			StpStr = PrcStr.Substring(0, TrmInd)
		Else
			StpStr = PrcStr.Trim
		End If

		Return StpStr

	End Function

	''' <summary>
	''' Replace a string found at the left, in the middle, at the right or as the whole string
	''' </summary>
	''' <param name="Typ">Left, Mid, Right or Whole</param>
	Public Function StrRepPos(ByVal Prc As String, ByVal Fnd As String, ByVal Rep As String, ByVal Typ As String) As String

		Dim OutStr As String = Prc
		Dim FndPos As Integer

		Select Case Typ
			Case "Left"
				If UCase(Mid(Prc, 1, Len(Fnd))) = UCase(Fnd) Then
					OutStr = Rep & Right(Prc, Len(Prc) - Len(Fnd))
				End If
			Case "Mid"
				FndPos = InStr(UCase(Prc), UCase(Fnd))
				If FndPos > 0 Then
					OutStr = Mid(Prc, 1, FndPos - 1) & Rep & Right(Prc, Len(Prc) - FndPos - Len(Fnd) + 1)
				End If
			Case "Right"
				If UCase(Right(Prc, Len(Fnd))) = UCase(Fnd) Then
					OutStr = Mid(Prc, 1, Len(Prc) - Len(Fnd)) & Rep
				End If
			Case "Whole"
				If UCase(Prc) = UCase(Fnd) Then
					OutStr = Rep
				End If
		End Select

		Return OutStr

	End Function

	''' <summary>
	''' Sum of the ascii codes of the chars
	''' </summary>
	Public Function AsciiTotal(ByVal ChrStr As String) As Integer

		Dim AscTot As Integer = 0

		For ChrInd As Integer = 0 To ChrStr.Length - 1
			AscTot = AscTot + Asc(ChrStr.Substring(ChrInd, 1))
		Next

		Return AscTot

	End Function

	''' <summary>
	''' Replace the not printable chars with a blank
	''' </summary>
	Public Function BlankSpecial(ByVal OrgStr As String) As String

		Dim OutStr As String = ""
		Dim ChrStr As String
		Dim ChrCod As Integer

		For ChrInd As Integer = 1 To OrgStr.Length
			ChrStr = OrgStr.Substring(ChrInd - 1, 1)
			ChrCod = Asc(ChrStr)
			If ChrCod >= 32 AndAlso ChrCod <= 126 Then
				OutStr += ChrStr
			Else
				OutStr += " "
			End If
		Next

		Return OutStr

	End Function

	''' <summary>
	''' Get the list of the chars
	''' </summary>
	''' <param name="AscCod">Add also the ascii code</param>
	Public Function CharList(ByVal PrcStr As String, Optional ByVal AscCod As Boolean = False) As List(Of String)

		Dim ChrLst As List(Of String) = New List(Of String)
		Dim ChrStr As String

		For ChrInd As Integer = 1 To PrcStr.Length
			ChrStr = PrcStr.Substring(ChrInd - 1, 1)
			If AscCod Then
				ChrStr = ChrStr + "(" + Asc(ChrStr).ToString + ")"
			End If
			ChrLst.Add(ChrStr)
		Next

		Return ChrLst

	End Function

	''' <summary>
	''' Count the occurrences of a char
	''' </summary>
	Public Function CharOccurs(ByVal SrcStr As String, ByVal FndStr As String) As Integer

		Dim ChrCnt As Integer = 0
		Dim ChrStr As String

		For ChrInd As Integer = 1 To SrcStr.Length
			ChrStr = Mid(SrcStr, ChrInd, 1)
			If ChrStr.ToUpper = FndStr.ToUpper Then
				ChrCnt = ChrCnt + 1
			End If
		Next

		Return ChrCnt

	End Function

	''' <summary>
	''' Replace a string when it is contained
	''' </summary>
	Public Sub ContainsReplace(ByRef PrcStr As String, ByVal FndStr As String, ByVal RepStr As String)

		If PrcStr.ToUpper.Contains(FndStr.ToUpper) Then
			PrcStr = Strings.Replace(PrcStr, FndStr, RepStr, Compare:=CompareMethod.Text)
		End If

	End Sub

	''' <summary>
	''' Get the number of decimals of a numeric string
	''' </summary>
	Public Function DecLength(ByVal ChkStr As String) As Integer

		Dim DecLen As Integer = 0

		If IsNumeric(ChkStr) AndAlso ChkStr.Contains(SupGenSystem.DecimalCharacter()) Then
			Dim DecStr As String = ChkStr.Substring(ChkStr.IndexOf(SupGenSystem.DecimalCharacter()) + 1)
			DecLen = DecStr.Length
		End If

		Return DecLen

	End Function

	''' <summary>
	''' Get the delimiter used in the string
	''' </summary>
	Public Function Delimiter(ByVal ChkStr As String) As String

		Dim DlmLst As List(Of String) = New List(Of String) From {vbTab, ",", " "}

		For Each DlmStr As String In DlmLst
			If ChkStr.Contains(DlmStr) Then Return DlmStr
		Next

		Throw New Exception("No delimiter found !")

	End Function

	''' <summary>
	''' Check if the string holds special chars
	''' </summary>
	Public Function HasSpecial(ByVal OrgStr As String) As Boolean

		Dim SpcLst As List(Of String)
		Dim HasSpc As Boolean = False

		SpcLst = New List(Of String) From {".", ",", "<", ">", ":", "?", """", "/", "{", "[", "}", "]", "`", "~", "!", "@", "#", "$", "%", "^", "&", "*", "(", ")", "_", "-", "+", "=", "|", " ", "\", "°", "'", """"}

		For Each SpcStr As String In SpcLst
			If OrgStr.Contains(SpcStr) Then
				HasSpc = True : Exit For
			End If
		Next

		Return HasSpc

	End Function

	''' <summary>
	''' Put the string in quotes
	''' </summary>
	<System.Runtime.CompilerServices.Extension> Public Function InQuotes(ByVal PrcStr As String, Optional ByVal UseStr As String = """") As String

		Return UseStr + PrcStr + UseStr

	End Function

	Public Function IsBlank(ByVal PrcStr As String) As Boolean

		Return String.IsNullOrEmpty(PrcStr)

	End Function

	Public Function IsInvalid(ByVal PrcStr As String) As Boolean

		Return String.IsNullOrEmpty(PrcStr)

	End Function

	<System.Runtime.CompilerServices.Extension> Public Function IsValid(ByVal PrcStr As String) As Boolean

		Return Not String.IsNullOrEmpty(PrcStr)

	End Function

	''' <summary>
	''' Get the left part of a string, padded if requested
	''' </summary>
	Public Function Left(ByVal PrcStr As String, ByVal StrLen As Integer, Optional ByVal PadChr As String = "") As String

		If IsValid(PadChr) Then
			PrcStr += StrDup(StrLen, PadChr)
		End If

		Return Strings.Left(PrcStr, StrLen)

	End Function

	''' <summary>
	''' Get the right part of a string, padded if requested
	''' </summary>
	Public Function Right(ByVal PrcStr As String, ByVal StrLen As Integer, Optional ByVal PadChr As String = "") As String

		If IsValid(PadChr) Then
			PrcStr = StrDup(StrLen, PadChr) + PrcStr
		End If

		Return Strings.Right(PrcStr, StrLen)

	End Function

	''' <summary>
	''' Replace a string until it is no more contained
	''' </summary>
	Public Function ReplaceAll(ByVal OrgStr As String, ByVal FndStr As String, ByVal RepStr As String) As String

		Dim RepTmp As String = OrgStr.Clone

		If RepStr.Contains(FndStr) Then Return RepTmp.Replace(FndStr, RepStr)

		While RepTmp.Contains(FndStr)
			RepTmp = RepTmp.Replace(FndStr, RepStr)
		End While

		Return RepTmp

	End Function

	''' <summary>
	''' Reverse the chars of the string
	''' </summary>
	Public Sub Reverse(ByRef PrcStr As String)

		If PrcStr.Length > 1 Then
			Dim ChrArr As Char() = PrcStr.ToCharArray
			Array.Reverse(ChrArr)
			PrcStr = New String(ChrArr)
		End If

	End Sub

	''' <summary>
	''' Get the string with the chars reversed
	''' </summary>
	Public Function Reversed(ByVal PrcStr As String) As String

		If PrcStr.Length > 1 Then
			Dim ChrArr As Char() = PrcStr.ToCharArray
			Array.Reverse(ChrArr)
			Return New String(ChrArr)
		End If

		Return PrcStr

	End Function

	''' <summary>
	''' Get the char used to split the string
	''' </summary>
	Public Function SplitChar(ByVal ChkStr As String) As String

		Dim SplLst As List(Of String)
		Dim SplStr As String = ""

		SplLst = New List(Of String) From {" ", ",", ".", "/"}

		For Each LstStr As String In SplLst
			If ChkStr.Contains(LstStr) Then
				SplStr = LstStr : Exit For
			End If
		Next

		Return SplStr

	End Function

	''' <summary>
	''' Get the first part of a split string
	''' </summary>
	Public Function SplitFirst(ByVal SrcStr As String, Optional ByVal SepChr As String = "") As String

		If SepChr.Length = 0 Then SepChr = SplitChar(SrcStr)

		Dim SplLst As List(Of String)
		SplLst = New List(Of String)(SrcStr.Split(CChar(SepChr)))

		Return SplLst(0)

	End Function

	''' <summary>
	''' Get a part of a split string
	''' </summary>
	Public Function SplitIndex(ByVal SrcStr As String, ByVal StrInd As Integer, Optional ByVal SepChr As String = "") As String

		If SepChr.Length = 0 Then SepChr = SplitChar(SrcStr)

		Dim SplLst As List(Of String)
		SplLst = New List(Of String)(SrcStr.Split(CChar(SepChr)))

		Return SplLst(StrInd)

	End Function

	''' <summary>
	''' Get the last part of a split string
	''' </summary>
	<System.Runtime.CompilerServices.Extension> Public Function SplitLast(ByVal SrcStr As String, Optional ByVal SepChr As String = "") As String

		If SepChr.Length = 0 Then SepChr = SplitChar(SrcStr)

		If IsValid(SepChr) Then
			Dim SplLst As List(Of String)
			SplLst = New List(Of String)(SrcStr.Split(CChar(SepChr)))
			Return SplLst(SplLst.Count - 1)
		End If

		Return SrcStr

	End Function

	''' <summary>
	''' Split the string in parts of the same length
	''' </summary>
	''' <param name="IncBlk">Include blank parts</param>
	Public Function SplitLength(ByVal SrcStr As String, ByVal SplLen As Integer, Optional ByVal IncBlk As Boolean = True) As List(Of String)

		Dim SplLst As List(Of String) = New List(Of String)
		Dim SplStr As String

		For ChrInd As Integer = 0 To SrcStr.Length - 1 Step SplLen
			SplStr = ""
			If SrcStr.Length >= ChrInd + SplLen Then
				SplStr = SrcStr.Substring(ChrInd, SplLen)
			Else
				SplStr = SrcStr.Substring(ChrInd)
			End If
			If IncBlk Then
				SplLst.Add(SplStr)
			ElseIf IsValid(SplStr.Trim) Then
				SplLst.Add(SplStr)
			End If
		Next

		Return SplLst

	End Function

	''' <summary>
	''' Keep only the numbers, the sign and the period
	''' </summary>
	''' <param name="KepPer">Keep the period</param>
	<System.Runtime.CompilerServices.Extension> Public Function StripAlpha(ByVal OrgStr As String, Optional ByVal KepPer As Boolean = True) As String

		Dim OutStr As String = ""

		If OrgStr.Length > 0 Then
			OutStr &= IIf(OrgStr.Substring(0, 1) = "-", "-", "")
			Dim NumLst As List(Of String)
			Dim ChrStr As String
			NumLst = New List(Of String) From {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}
			If KepPer Then NumLst.Add(".")
			For ChrInd As Integer = 1 To OrgStr.Length
				ChrStr = OrgStr.Substring(ChrInd - 1, 1)
				If NumLst.Contains(ChrStr) Then
					OutStr += ChrStr
				End If
			Next
			If OutStr.StartsWith(".") Then OutStr = OutStr.Substring(1)
			If OutStr.EndsWith(".") Then OutStr = OutStr.Substring(0, OutStr.Length - 1)
		End If

		Return OutStr

	End Function

	''' <summary>
	''' Remove all the occurrences of a string
	''' </summary>
	Public Function StripChar(ByVal OrgStr As String, ByVal StrChr As String) As String

		Dim OutStr As String = OrgStr.Clone

		While OutStr.Contains(StrChr)
			OutStr = OutStr.Replace(StrChr, "")
		End While

		Return OutStr

	End Function

	Public Function StripLeadingZeros(ByVal OrgStr As String) As String

		Dim OutStr As String = OrgStr.Clone

		While OutStr.StartsWith("0")
			OutStr = OutStr.Substring(1)
		End While

		Return OutStr

	End Function

	Public Function StripSpaces(ByVal OrgStr As String) As String

		Dim OutStr As String = OrgStr.Clone

		While OutStr.Contains(" ")
			OutStr = OutStr.Replace(" ", "")
		End While

		Return OutStr

	End Function

	''' <summary>
	''' Reduce the double spaces to single ones
	''' </summary>
	<System.Runtime.CompilerServices.Extension> Public Function StripDouble(ByVal OrgStr As String) As String

		Dim OutStr As String = OrgStr.Clone

		While OutStr.Contains("  ")
			OutStr = OutStr.Replace("  ", " ")
		End While

		Return OutStr

	End Function

	''' <summary>
	''' Remove the special chars
	''' </summary>
	''' <param name="KepChr">Special char to keep</param>
	Public Function StripSpecial(ByVal OrgStr As String, Optional ByVal KepChr As String = "") As String

		Dim SpcLst As List(Of String)
		Dim OutStr As String

		SpcLst = New List(Of String) From {".", ",", "<", ">", ":", "?", """", "/", "{", "[", "}", "]", "`", "~", "!", "@", "#", "$", "%", "^", "&", "*", "(", ")", "_", "-", "+", "=", "|", " ", "\", "°", "'"}
		OutStr = OrgStr.Clone

		If IsValid(KepChr) Then
			For Each SpcStr As String In SpcLst
				If Not SpcStr.Equals(KepChr) Then
					While OutStr.Contains(SpcStr)
						OutStr = OutStr.Replace(SpcStr, "")
					End While
				End If
			Next
		Else
			For Each SpcStr As String In SpcLst
				While OutStr.Contains(SpcStr)
					OutStr = OutStr.Replace(SpcStr, "")
				End While
			Next
		End If

		Return OutStr

	End Function

	Public Function ToBoolean(ByVal PrcStr As String) As Boolean

		Return IsValid(PrcStr) AndAlso TruLst.Contains(PrcStr.ToUpper)

	End Function

	Public Function ToByte(ByVal PrcStr As String) As Byte

		If IsValid(PrcStr) Then Return System.Convert.ToByte(PrcStr)

		Return 0

	End Function

	''' <summary>
	''' Set the case of the string
	''' </summary>
	Public Function ToCase(ByRef OrgStr As String, ByVal UseCas As CaseMethod) As String

		Dim OutStr As String = ""

		Select Case UseCas
			Case 0
				OutStr = OrgStr
			Case CaseMethod.Upper
				OutStr = OrgStr.ToUpper
			Case CaseMethod.Lower
				OutStr = OrgStr.ToLower
			Case CaseMethod.Sentence
				OutStr = OrgStr.Substring(0, 1).ToUpper + OrgStr.Substring(1).ToLower
			Case CaseMethod.Title
				OutStr = StrConv(OrgStr, VbStrConv.ProperCase)
		End Select

		Return OutStr

	End Function

	''' <summary>
	''' Get a date from a string as yyyyMMdd or yyyyMMddHHmmss
	''' </summary>
	Public Function ToDate(ByRef DatStr As String) As DateTime

		Dim DatDay As Integer
		Dim DatHou As Integer
		Dim DatMin As Integer
		Dim DatMon As Integer
		Dim DatSec As Integer
		Dim DatYea As Integer = CInt(DatStr.Substring(0, 4))

		DatMon = CInt(DatStr.Substring(4, 2))
		DatDay = CInt(DatStr.Substring(6, 2))
		If DatStr.Length = 14 Then
			DatHou = CInt(DatStr.Substring(8, 2))
			DatMin = CInt(DatStr.Substring(10, 2))
			DatSec = CInt(DatStr.Substring(12, 2))
		End If

		Return New DateTime(DatYea, DatMon, DatDay, DatHou, DatMin, DatSec)

	End Function

	<System.Runtime.CompilerServices.Extension> Public Function ToDouble(ByVal PrcStr As String) As Double

		Dim OutVal As Double = 0

		If IsValid(PrcStr) AndAlso IsNumeric(PrcStr) Then
			OutVal = System.Convert.ToDouble(PrcStr)
		End If

		Return OutVal

	End Function

	<System.Runtime.CompilerServices.Extension> Public Function ToInteger(ByVal PrcStr As String) As Integer

		If IsValid(PrcStr) Then
			If IsNumeric(PrcStr) Then
				Return CInt(PrcStr)
			End If
			Return 0
		End If

		Return 0

	End Function

	''' <summary>
	''' Split the string in a list
	''' </summary>
	Public Function ToList(ByVal PrcStr As String, Optional ByVal SplChr As String = ",") As List(Of String)

		Return New List(Of String)(PrcStr.Split(CChar(SplChr)))

	End Function

	<System.Runtime.CompilerServices.Extension> Public Function ToSingle(ByVal PrcStr As String) As Single

		Return System.Convert.ToSingle(PrcStr)

	End Function

	''' <summary>
	''' Remove the quotes around the string
	''' </summary>
	Public Function UnQuote(ByVal PrcStr As String) As String

		If PrcStr.StartsWith("""") AndAlso PrcStr.EndsWith("""") Then
			Return PrcStr.Substring(1, PrcStr.Length - 2)
		End If

		Return PrcStr

	End Function

	''' <summary>
	''' Count the occurrences of a word
	''' </summary>
	Public Function WordOccurs(ByVal SrcStr As String, ByVal FndStr As String) As Integer

		Return CInt((SrcStr.Length - SrcStr.Replace(FndStr, String.Empty).Length) / FndStr.Length)

	End Function

#End Region

	''' <summary>
	''' Try get a substring
	''' </summary>
	Public Function TrySubString(ByVal PrcStr As String, ByVal BegInd As Integer, ByVal GetLen As Integer) As String

		TrySubString = ""

		If IsValid(PrcStr) Then
			If PrcStr.Length >= BegInd + GetLen Then
				Return PrcStr.Substring(BegInd, GetLen)
			ElseIf PrcStr.Length >= BegInd Then
				Return PrcStr.Substring(BegInd)
			End If
		End If

	End Function

	''' <summary>
	''' Strip the string from chars after beginning of the string passed as a string
	''' </summary>
	Public Function StripAfter(ByVal OrgStr As String, ByVal StrChr As String) As String

		Dim StrInd As Integer
		Dim StrStr As String = OrgStr.Clone

		StrInd = OrgStr.ToUpper.IndexOf(StrChr.ToUpper)
		If StrInd > -1 Then
			StrStr = StrStr.Substring(0, StrInd)
		End If

		Return StrStr

	End Function

	''' <summary>
	''' Get the numbers inside the string
	''' </summary>
	Public Function Numbers(ByVal OrgStr As String) As String

		Dim NumStr As List(Of String)
		Dim StrChk As String
		Dim NumVal As String = ""

		NumStr = New List(Of String) From {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}

		For TmpSng = 1 To OrgStr.Length
			StrChk = OrgStr.Substring(TmpSng - 1, 1)
			If NumStr.Contains(StrChk) Then
				NumVal += StrChk
			End If
		Next

		Return NumVal
	End Function

	''' <summary>
	''' Map a string checking content against itself or with a wild char: '*'
	''' </summary>
	''' <param name="PriStr">String tested</param>
	''' <param name="SecStr">String To compare</param>
	''' <param name="FacSym">Factor Symbol</param>
	Public Function CompareAt(ByVal PriStr As String, ByVal SecStr As String, ByVal FacSym As String) As Boolean

		Dim ValTmp As Boolean = True

		If IsNumeric(PriStr) And IsNumeric(SecStr) Then

			Dim PriVal As Double = PriStr
			Dim SecVal As Double = SecStr
			Dim DifVal As Double = Math.Abs(PriVal - SecVal)

			Select Case FacSym
				Case "="									' exact
					If DifVal > 0.00000001 Then ValTmp = False
				Case "<"									' strictly less
					If PriVal >= SecVal Then ValTmp = False
				Case "<="									' less or equal than
					If PriVal > SecVal Then ValTmp = False
				Case ">"									' strictly great
					If PriVal <= SecVal Then ValTmp = False
				Case ">="									' greater or equal than
					If PriVal < SecVal Then ValTmp = False
				Case "<>"									' different
					If DifVal < 0.00000001 Then ValTmp = False
				Case "*"									' matching
					If InStr(1, PriStr, SecStr, vbTextCompare) = 0 Then ValTmp = False
				Case Else
			End Select

		Else

			Select Case FacSym
				Case "="									' exact
					If Not StrComp(PriStr, SecStr, vbTextCompare) = 0 Then ValTmp = False
				Case "<"									' strictly less
					If StrComp(PriStr, SecStr, vbTextCompare) > -1 Then ValTmp = False
				Case "<="									' less Or equal than
					If StrComp(PriStr, SecStr, vbTextCompare) > 0 Then ValTmp = False
				Case ">"									' strictly great
					If StrComp(PriStr, SecStr, vbTextCompare) < 1 Then ValTmp = False
				Case ">="									' greater or equal than
					If StrComp(PriStr, SecStr, vbTextCompare) < 0 Then ValTmp = False
				Case "<>"									' different
					If StrComp(PriStr, SecStr, vbTextCompare) = 0 Then ValTmp = False
				Case "*"									' matching
					If InStr(1, PriStr, SecStr, vbTextCompare) = 0 Then ValTmp = False
				Case Else

			End Select

		End If

		Return ValTmp

	End Function

#Region "Check"

	''' <summary>
	''' Check if a string exist into list and add it
	''' </summary>
	''' <param name="WrkLst">List to be checked</param>
	''' <param name="ChkStr">String to be checked</param>
	''' <remarks>Do Nothing if the key already exist</remarks>
	Public Sub CheckAdd(ByRef WrkLst As List(Of String), ByVal ChkStr As String)

		If WrkLst.IndexOf(ChkStr) = -1 Then WrkLst.Add(ChkStr)

	End Sub

	''' <summary>
	''' Check uncase content of the list against a string
	''' </summary>
	''' <param name="WrkLst">List source searched</param>
	''' <param name="FndStr">String searched</param>
	''' <param name="ChkUpp">Case check</param>
	Public Function Contains(ByVal WrkLst As List(Of String), ByVal FndStr As String, ByVal ChkUpp As Boolean) As Boolean

		If ChkUpp Then
			Dim UchStr As String = FndStr.ToUpper
			For Each TstStr As String In WrkLst
				If TstStr.ToUpper = UchStr Then Return True
			Next
			Return False
		Else
			Return WrkLst.Contains(FndStr)
		End If

	End Function

#End Region

#Region "Clear"

	''' <summary>
	''' Remove all the strings equal to input in list
	''' </summary>
	Public Sub RemoveAll(ByRef WrkLst As List(Of String), ByVal FndStr As String)

		Dim DstLst As List(Of Integer)

		FndStr = FndStr.ToUpper

		DstLst = New List(Of Integer)
		For TmpSng = 0 To WrkLst.Count - 1
			If WrkLst.Item(TmpSng).ToUpper = FndStr Then
				DstLst.Add(TmpSng)
			End If
		Next
		DstLst.Reverse()
		For Each TmpVal In DstLst
			WrkLst.RemoveAt(TmpVal)
		Next

	End Sub

	''' <summary>
	''' Replace all the strings equal to input in list
	''' </summary>
	Public Sub ReplaceAll(ByRef WrkLst As List(Of String), ByVal FndStr As String, ByVal RepStr As String)

		FndStr = FndStr.ToUpper

		For TmpSng = 0 To WrkLst.Count - 1
			If WrkLst.Item(TmpSng).ToUpper = FndStr Then
				WrkLst.Item(TmpSng) = RepStr
			End If
		Next

	End Sub

#End Region

#Region "Join"

	''' <summary>
	''' Join the strings of the list
	''' </summary>
	Public Function Joined(ByVal WrkLst As List(Of String), Optional ByVal SepStr As String = ",") As String

		Return Join(WrkLst.ToArray, SepStr)

	End Function

	''' <summary>
	''' Add a list inside another one
	''' </summary>
	''' <param name="AllDup">Add also duplicated string</param>
	Public Sub Merge(ByRef WrkLst As List(Of String), ByVal AddLst As List(Of String), Optional ByVal AllDup As Boolean = False)

		If AddLst.Count > 0 Then

			If Not AllDup Then
				For Each TmpStr As String In AddLst
					If Not Contains(WrkLst, TmpStr, True) Then WrkLst.Add(TmpStr)
				Next
			Else
				WrkLst.AddRange(AddLst.ToArray)
			End If

		End If

	End Sub

#End Region

#Region "Sort"

	''' <summary>
	''' Sort the list in Numeric Alpha order
	''' </summary>
	Public Sub SortNumericAlpha(ByRef WrkLst As List(Of String))

		Dim DctStr As SortedDictionary(Of String, Integer)
		Dim OrdStr As List(Of String)
		Dim SrcStr As String
		Dim AlpStr As String
		Dim NumStr As String
		Dim InNum As Boolean
		Dim SrcChr As String
		Dim CnvNum As String
		Dim NumInt As Integer
		Dim PadLen As Integer = 8

		If WrkLst.Count > 1 Then

			' Every number is padded to the longest item's length, so no digit is cut off.
			For Each SrcStr In WrkLst
				PadLen = Math.Max(PadLen, SrcStr.Length)
			Next
			DctStr = New SortedDictionary(Of String, Integer)
			For TmpSng = 0 To WrkLst.Count - 1
				AlpStr = ""
				NumStr = ""
				InNum = False
				SrcStr = WrkLst.Item(TmpSng).ToUpper + " "
				For NumInt = 0 To SrcStr.Length - 1
					SrcChr = SrcStr.Substring(NumInt, 1)
					If IsNumeric(SrcChr) Then
						NumStr += SrcChr
						InNum = True
					Else
						If InNum Then
							CnvNum = StrDup(PadLen, "0") + NumStr
							AlpStr += CnvNum.Substring(CnvNum.Length - PadLen)
							InNum = False
							NumStr = ""
						End If
						AlpStr += SrcChr
					End If
				Next
				AlpStr = AlpStr.Trim
				While DctStr.ContainsKey(AlpStr)
					AlpStr += " "
				End While
				DctStr.Add(AlpStr, TmpSng)
			Next

			OrdStr = New List(Of String)
			For Each SrcKvp As KeyValuePair(Of String, Integer) In DctStr
				OrdStr.Add(WrkLst.Item(SrcKvp.Value))
			Next

			WrkLst = OrdStr

		End If

	End Sub

#End Region

#Region "File"

	''' <summary>
	''' Save list in a file
	''' </summary>
	Public Function SaveFile(ByVal WrkLst As List(Of String), ByVal OutFil As String) As Boolean

		Using SavFle As StreamWriter = New StreamWriter(OutFil, False, System.Text.Encoding.Default)
			For Each SavStr As String In WrkLst
				SavFle.WriteLine(SavStr)
			Next
			SavFle.Close()
		End Using

		Return True

	End Function

#End Region

	''' <summary>
	''' Trim all the string in the list
	''' </summary>
	Public Function Trimmed(ByRef WrkLst As List(Of String)) As List(Of String)

		Trimmed = New List(Of String)
		For Each TmpStr As String In WrkLst
			Trimmed.Add(TmpStr.Trim)
		Next

	End Function

	''' <summary>
	''' Transform a list with an array of string in a dictionary 
	''' </summary>
	<System.Runtime.CompilerServices.Extension> Public Function ToDictionary(ByVal WrkLst As List(Of String), Optional ByVal DefStr As String = "") As Dictionary(Of String, String)

		ToDictionary = New Dictionary(Of String, String)
		For Each LstStr As String In WrkLst
			If Not ToDictionary.ContainsKey(LstStr) Then
				ToDictionary.Add(LstStr, DefStr)
			End If
		Next

	End Function

	''' <summary>
	''' Variation of String comparison with an array of words
	''' </summary>
	''' <param name="PrcStr">String to be searched</param>
	''' <param name="PrcArr">Array to search into</param>
	''' <returns>Method to compare</returns>
	''' <remarks>No wild char matching</remarks>
	Public Function Member(ByVal PrcStr As String, ByVal PrcArr As String()) As Boolean

		Dim LowInd As Long
		Dim UppInd As Long
		Dim MbrTmp As Boolean = False

		LowInd = LBound(PrcArr)
		UppInd = UBound(PrcArr)

		For ChrLng = LowInd To UppInd
			If UCase(PrcArr(ChrLng)) = UCase(PrcStr) Then
				MbrTmp = True : Exit For
			End If
		Next

		Return MbrTmp

	End Function

#Region "Extension"

	Function ExtString(ByVal UseLst As List(Of String)) As String

		Dim BegPar As Integer
		Dim EndPar As Integer
		Dim ChkStr As String = ""
		Dim OutStr As String = ""

		For Each LstVal As String In UseLst
			BegPar = LstVal.LastIndexOf("(")
			EndPar = LstVal.LastIndexOf(")")
			ChkStr = LstVal.Substring(BegPar + 1, (EndPar - BegPar - 1))
			OutStr &= IIf(IsValid(OutStr), ";", "") : OutStr += ChkStr
		Next

		Return OutStr

	End Function

	Function ExtContains(ByVal PrcLst As List(Of String), ByVal ChkExt As String) As Boolean

		For Each LstStr As String In PrcLst
			If LstStr.ToUpper.EndsWith(ChkExt.ToUpper & ")") Then Return True
		Next

		Return False

	End Function

	Function ExtFilters(ByVal PrcLst As List(Of String)) As String

		Dim BegPar As Integer
		Dim EndPar As Integer
		Dim ChkStr As String = ""
		Dim OutStr As String = "All Supported Formats|" + ExtString(PrcLst) + "|"

		For Each LstVal As String In PrcLst
			BegPar = LstVal.LastIndexOf("(")
			EndPar = LstVal.LastIndexOf(")")
			ChkStr = LstVal.Substring(BegPar + 1, (EndPar - BegPar - 1))
			OutStr += LstVal + "|" + ChkStr + "|"
		Next
		OutStr = Mid(OutStr, 1, Len(OutStr) - 1)

		Return OutStr

	End Function

#End Region

#Region "Public Enumerations"

	''' <summary>
	''' Set the case for a string
	''' </summary>
	Public Enum CaseMethod
		Upper = 1
		Lower = 2
		Sentence = 3
		Title = 4
	End Enum

	Public Function CaseString(ByVal CasNam As String) As Integer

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

#End Region

#Region "Private Functions"

	Private TruLst As List(Of String) = New List(Of String) From {"1", "Y", "T", "TRUE", "ENABLED"}

	''' <summary>
	''' Get the hash code of a string as MD5
	''' </summary>
	Private Function GetHash(ByVal plainText As String) As String

		Try
			Dim PlnStr As Byte()
			Dim HshMtv As System.Security.Cryptography.MD5CryptoServiceProvider
			Dim HshStr As Byte()

			PlnStr = Text.Encoding.UTF8.GetBytes(plainText)
			HshMtv = New System.Security.Cryptography.MD5CryptoServiceProvider
			HshStr = HshMtv.ComputeHash(PlnStr)

			Return System.BitConverter.ToString(HshStr).Replace("-", "")

		Catch ex As Exception

			Return ""

		End Try

	End Function

#End Region

End Module
