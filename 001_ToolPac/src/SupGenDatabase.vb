' Reads dBase files directly, and exchanges tables with other database files through an external
' helper, dsdbsjet.exe, run from the application folder. The DBF reader keeps one open file in
' module state. DbfOpenRead loads the header and field descriptors into FilHnd, FilHdr, NumFds and
' FldRec; DbfGetRec or DbfGetDic then read records by number from those; DbfClose releases the
' handle. Only one DBF can be open at a time, and calls must follow that order. The helper methods
' get results back on standard output or through fixed temp-folder files, which DbGetDataTable,
' DbPutDataTable and DbGetAllData share, so their calls must not overlap.
Option Explicit On
Imports System.IO
Imports System.Text
Public Module SupGenDatabase
	'DBF file access variable definitions
	Private ChrEnc As String
	Private FilHnd As Integer
	Private NumFds As Integer
	Private FilHdr As dBHeader
	Private FldRec() As dBFields
	'DBF table structure definitions
	Private Structure dBHeader
		<VBFixedString(1)> Public FilVer As String      'File version
		<VBFixedString(3)> Public LstUpd As String      'Date file updated (YMD)
		Public NumRec As Integer                        'Number of records
		Public HdrByt As Short                          'Number of bytes in header
		Public RecByt As Short                          'Number of bytes in each record
		<VBFixedString(20)> Public FldTrs As String     'Reserved field terminators
	End Structure
	Private Structure dBFields
		<VBFixedString(11)> Public FldNam As String     'Field name
		<VBFixedString(1)> Public FldTyp As String      'Field type
		<VBFixedString(4)> Public DatAdd As String      'Data address
		<VBFixedString(1)> Public FldLen As String      'Field length
		<VBFixedString(1)> Public DecCnt As String      'Decimal count
		<VBFixedString(14)> Public FldTrs As String     'Reserved field terminators
	End Structure
	Public Function DbfOpenRead(ByVal FilNam As String, ByRef FldArr As String(), ByRef NumRec As Long) As Boolean
		Dim DbOpn As Boolean = False
		If IO.File.Exists(FilNam) Then
			FilHnd = FreeFile()
			FileOpen(FilHnd, FilNam, OpenMode.Binary, OpenAccess.Read)
			FileGet(FilHnd, FilHdr)
			If FilHdr.FilVer = ChrW(3) Or FilHdr.FilVer = Chr(131) Then
				' The header block and each field descriptor are 32 bytes, so integer division
				' counts the blocks and the -1 drops the header; e.g. HdrByt 161 gives 161 \ 32 -
				' 1 = 4 fields.
				NumFds = FilHdr.HdrByt \ 32 - 1
				NumRec = FilHdr.NumRec
				ReDim FldArr(NumFds - 1)
				ReDim FldRec(NumFds - 1)
				For i As Integer = 1 To NumFds
					' File positions are 1-based, so descriptor i starts at byte 32 * i + 1, right
					' after the 32-byte header for i = 1.
					FileGet(FilHnd, FldRec(i - 1), 32 * i + 1)
					FldArr(i - 1) = StripTerminator(FldRec(i - 1).FldNam)
				Next
				DbOpn = True
			Else
				' Any other version byte closes the handle and returns False, leaving NumRec,
				' FldArr, NumFds and FldRec unchanged.
				FileClose(FilHnd)
			End If
		End If
		Return DbOpn
	End Function
	Public Function DbfGetDic(ByVal RecNum As Long) As Dictionary(Of String, String)
		Dim FldNam As String
		Dim FldAbg As String
		Dim RecOff As Long
		Dim RecBeg As Short
		Dim RecVal As String
		Dim RecDic As New Dictionary(Of String, String)
		' Records are numbered from 1 and stored back to back after the header; with HdrByt 161,
		' RecByt 50 and RecNum 3 the record starts at 161 + 50 * 2 + 1 = 262, the +1 again for
		' 1-based positions.
		RecOff = FilHdr.HdrByt + FilHdr.RecByt * (RecNum - 1) + 1
		Seek(FilHnd, RecOff)
		' The buffer is pre-filled to RecByt characters because in binary mode FileGet reads as
		' many characters as the string already holds.
		RecVal = StrDup(FilHdr.RecByt, " ")
		FileGet(FilHnd, RecVal, , False)
		' Character 1 is the record's flag, so the first field starts at character 2; a record
		' flagged '*' yields an empty dictionary.
		RecBeg = 2
		For i As Short = 0 To CShort(NumFds - 1)
			FldAbg = ""
			If RecVal.StartsWith("*") = False Then
				FldNam = StripTerminator(FldRec(i).FldNam)
				' Each field's width is the character code of its one-character FldLen, and values
				' are trimmed but left as text whatever the field type.
				FldAbg = RecVal.Substring(RecBeg - 1, Asc(FldRec(i).FldLen)).Trim
				RecBeg += Asc(FldRec(i).FldLen)
				' When two descriptors strip to the same name, the first value is kept.
				If Not RecDic.ContainsKey(FldNam) Then
					RecDic.Add(FldNam, FldAbg)
				End If
			End If
		Next
		Return RecDic
	End Function
	Public Function DbfGetRec(ByVal RecNum As Long, ByRef ValArr As String()) As Boolean
		Dim FldAbg As String
		Dim RecVal As String
		Dim FldVal As Double
		Dim RecOff As Long
		Dim RecBeg As Short
		Dim DbfRed As Boolean = False
		' ValArr gets one slot per field, so a record flagged '*' comes back as NumFds empty
		' strings.
		ReDim ValArr(NumFds - 1)
		RecOff = FilHdr.HdrByt + FilHdr.RecByt * (RecNum - 1) + 1
		Seek(FilHnd, RecOff)
		RecVal = StrDup(FilHdr.RecByt, " ")
		FileGet(FilHnd, RecVal, , False)
		RecBeg = 2
		For i As Short = 0 To CShort(NumFds - 1)
			ValArr(i) = ""
			If RecVal.StartsWith("*") = False Then
				FldAbg = RecVal.Substring(RecBeg - 1, Asc(FldRec(i).FldLen))
				' Values are converted by type letter: dates are only trimmed, character fields go
				' through StripTerminator, and numeric fields go through Val and back to text.
				Select Case FldRec(i).FldTyp
					Case "D"
						ValArr(i) = FldAbg.Trim
					Case "C"
						ValArr(i) = StripTerminator(FldAbg)
					Case "F"
						FldVal = Val(FldAbg)
						ValArr(i) = CStr(FldVal)
					Case "N"
						FldAbg = FldAbg.Trim
						If FldRec(i).DecCnt <> " " Then
							' When DecCnt is not a space, the value is divided by 10 raised to
							' Val(DecCnt); e.g. text 12345 with DecCnt "2" gives 123.45.
							FldVal = Val(FldAbg) / 10 ^ Val(FldRec(i).DecCnt)
						Else
							FldVal = Val(FldAbg)
						End If
						ValArr(i) = CStr(FldVal)
					Case "L"
						ValArr(i) = CStr(False)
						' The field is not trimmed, so only an exact one-character T or Y gives
						' True.
						If FldAbg = "T" Or FldAbg = "Y" Then
							ValArr(i) = CStr(True)
						End If
					Case "M"
						'**Not currently supported**
				End Select
				' Every field's width is added whatever its type, so the fields after it stay
				' aligned.
				RecBeg += Asc(FldRec(i).FldLen)
			End If
		Next
		' The function returns True whenever it gets this far.
		DbfRed = True
		Return DbfRed
	End Function
	Public Function DbfClose() As Boolean
		FileClose(FilHnd)
		Return True
	End Function
	''' <summary>
	''' Builds a file-dialog filter of alternating description and pattern parts separated by '|'.
	''' </summary>
	Public Function DbExtFilter() As String
		Dim ExtFil As String = ""
		ExtFil &= "All Supported Formats|*.mdb;*.xls|"
		ExtFil &= "Access Databases (*.mdb)|*.mdb|"
		ExtFil &= "Comma Delimited Ascii (*.csv)|*.csv|"
		ExtFil &= "dBase Flat Files (*.dbf)|*.dbf|"
		ExtFil &= "Excel Spreadsheets (*.xls)|*.xls"
		Return ExtFil
	End Function
	Public Function DbGetDataTable(ByVal FilNam As String, ByVal TblNam As String) As DataTable
		Dim tmpDat As New DataTable
		Dim tmpXml As String = System.IO.Path.GetTempPath & "tempfile.xml"
		Dim tmpXsd As String = System.IO.Path.GetTempPath & "tempfile.xsd"
		' Old output is removed first, so the existence test after the helper exits reflects only
		' this run; if no schema file appears, an empty DataTable is returned.
		File.Delete(tmpXsd)
		File.Delete(tmpXml)
		Using AppPrc As New Process
			With AppPrc
				.StartInfo.UseShellExecute = False
				.StartInfo.RedirectStandardOutput = True
				.StartInfo.CreateNoWindow = True
				.StartInfo.Arguments = "/GetDataTable " & InQuotes(FilNam, """") & " " & InQuotes(TblNam, """") & " " & InQuotes(tmpXsd, """") & " " & InQuotes(tmpXml, """")
				.StartInfo.FileName = My.Application.Info.DirectoryPath & "/dsdbsjet.exe"
				.Start()
				.WaitForExit()
			End With
		End Using
		If IO.File.Exists(tmpXsd) Then
			' The schema is loaded before the data so that the columns take the definitions the
			' helper wrote.
			tmpDat.ReadXmlSchema(tmpXsd)
			tmpDat.ReadXml(tmpXml)
			IO.File.Delete(tmpXsd)
			IO.File.Delete(tmpXml)
		End If
		Return tmpDat
	End Function
	Public Function DbGetFieldList(ByVal FilNam As String, ByVal TblNam As String) As List(Of String)
		Dim FldNam As String
		Dim FldLst As New List(Of String)
		Dim appPrc As New Process
		With appPrc
			.StartInfo.UseShellExecute = False
			.StartInfo.RedirectStandardOutput = True
			.StartInfo.CreateNoWindow = True
			.StartInfo.Arguments = "/GetFields " & InQuotes(FilNam, """") & " " & InQuotes(TblNam, """")
			.StartInfo.FileName = My.Application.Info.DirectoryPath & "/dsdbsjet.exe"
			.Start()
		End With
		' The output is read before the wait, so a helper with more to write than the pipe holds still ends.
		Dim AppRes As String = appPrc.StandardOutput.ReadToEnd
		appPrc.WaitForExit()
		appPrc.Dispose()
		If SupExtStrings.IsValid(AppRes) = True Then
			' The output holds one name per line ending in CR LF. The last two characters are
			' dropped, the text is split at carriage returns, and the leftover line feeds are
			' removed, so "A" CR LF "B" CR LF gives A and B.
			AppRes = AppRes.Substring(0, AppRes.Length - 2) 'strip off terminating chr(13) & chr(10)
			Dim SpaArr() As String = AppRes.Split(ChrW(13))
			For Each FldNam In SpaArr
				FldLst.Add(FldNam.Replace(ChrW(&HA), ""))
			Next
		End If
		Return FldLst
	End Function
	Public Function DbGetTableList(ByVal FilNam As String) As List(Of String)
		Dim TblNam As String
		Dim TblLst As New List(Of String)
		Dim AppPrc As New Process
		With AppPrc
			.StartInfo.UseShellExecute = False
			.StartInfo.RedirectStandardOutput = True
			.StartInfo.CreateNoWindow = True
			.StartInfo.Arguments = "/GetTables " & InQuotes(FilNam, """")
			.StartInfo.FileName = My.Application.Info.DirectoryPath & "/dsdbsjet.exe"
			.Start()
		End With
		Dim AppRes As String = AppPrc.StandardOutput.ReadToEnd
		AppPrc.WaitForExit()
		AppPrc.Dispose()
		' Parsed the same way as in DbGetFieldList, one table name per output line.
		If SupExtStrings.IsValid(AppRes) = True Then
			AppRes = AppRes.Substring(0, AppRes.Length - 2) 'strip off terminating chr(13) & chr(10)
			Dim SpaArr() As String = AppRes.Split(ChrW(13))
			For Each TblNam In SpaArr
				TblLst.Add(TblNam.Replace(ChrW(&HA), ""))
			Next
		End If
		Return TblLst
	End Function
	Public Sub DbPurgeEmptyRows(ByRef DatTbl As DataTable)
		Dim EmpRow As Boolean
		Dim EmpLst As New List(Of Integer)
		' A row counts as empty only when every column's value prints as an empty string, which
		' includes DBNull.
		For RowCnt As Integer = 0 To DatTbl.Rows.Count - 1
			EmpRow = True
			For ColCnt As Integer = 0 To DatTbl.Columns.Count - 1
				If String.IsNullOrEmpty(DatTbl.Rows(RowCnt)(ColCnt).ToString()) = False Then
					EmpRow = False
					Exit For
				End If
			Next
			If EmpRow = True Then
				EmpLst.Add(RowCnt)
			End If
		Next
		' Deleting from the highest index down keeps the collected indices valid, since Delete
		' removes newly added rows at once and shifts the rows after them.
		EmpLst.Reverse()
		For Each EmpIdx As Integer In EmpLst
			DatTbl.Rows(EmpIdx).Delete()
		Next
	End Sub
	Public Function DbPutDataTable(ByVal DatTbl As DataTable, ByVal FilNam As String, ByVal TblNam As String) As Boolean
		' DBF column names are rewritten in place on the caller's table. A name that is longer
		' than 10 characters after StripSpecial, that an earlier column already got, that is NAME,
		' SOURCE or NATURAL, or that a different column holds becomes SUBST plus a five-digit
		' counter, e.g. SUBST00001, then SUBST00002.
		If Path.GetExtension(FilNam).ToUpper = ".DBF" Then
			Dim ColCnt As Integer = 1
			Dim ColDon As Boolean
			Dim ColLst As New List(Of String)
			Dim RstLst As New List(Of String)({"NAME", "SOURCE", "NATURAL"})
			For Each DatCol As DataColumn In DatTbl.Columns
				Dim ColNam As String = StripSpecial(DatCol.ColumnName, "")
				ColDon = False
				If ColNam.Length > 10 Then
					ColDon = True
				ElseIf ColLst.Contains(ColNam) Then
					ColDon = True
				ElseIf RstLst.Contains(ColNam) Then
					ColDon = True
				ElseIf DatTbl.Columns.Contains(ColNam) AndAlso DatTbl.Columns(ColNam) IsNot DatCol Then
					ColDon = True
				End If
				If ColDon = True Then
					ColNam = "SUBST" & Format(ColCnt, "00000")
					ColCnt += 1
				End If
				DatCol.ColumnName = ColNam
				ColLst.Add(DatCol.ColumnName)
			Next
			ColLst.Clear()
		End If
		Dim tmpXsd As String = System.IO.Path.GetTempPath & "tempfile.xsd"
		Dim tmpXml As String = System.IO.Path.GetTempPath & "tempfile.xml"
		DatTbl.WriteXmlSchema(tmpXsd)
		DatTbl.WriteXml(tmpXml)
		' The target is deleted before the helper runs, so the final File.Exists reports whether
		' the helper created it.
		File.Delete(FilNam)
		Using AppPrc As New Process
			With AppPrc
				.StartInfo.UseShellExecute = False
				.StartInfo.RedirectStandardOutput = True
				.StartInfo.CreateNoWindow = True
				.StartInfo.Arguments = "/PutDataTable " & InQuotes(tmpXsd, """") & " " & InQuotes(tmpXml, """") & " " & InQuotes(FilNam, """") & " " & InQuotes(TblNam, """")
				.StartInfo.WorkingDirectory = My.Application.Info.DirectoryPath
				.StartInfo.FileName = My.Application.Info.DirectoryPath & "/dsdbsjet.exe"
				.Start()
				.WaitForExit()
			End With
		End Using
		' With a debugger attached, the temp schema and data files are left in place.
		If Debugger.IsAttached = False Then
			IO.File.Delete(tmpXsd)
			IO.File.Delete(tmpXml)
		End If
		Return File.Exists(FilNam)
	End Function
	Public Function DbGetAllData(ByVal FilNam As String, ByVal TblNam As String) As String(,)
		Dim colCnt As Integer
		Dim rowArr() As String
		Dim rowTxt As String
		Dim fldArr() As String
		Dim rowCnt As Integer
		Dim tblArr As String(,) = Nothing
		Dim tmpDat As String = System.IO.Path.GetTempPath & "tempfile.dat"
		IO.File.Delete(tmpDat)
		Using AppPrc As New Process
			With AppPrc
				.StartInfo.UseShellExecute = False
				.StartInfo.RedirectStandardOutput = True
				.StartInfo.CreateNoWindow = True
				.StartInfo.Arguments = "/GetAllData " & InQuotes(FilNam, """") & " " & InQuotes(TblNam, """") & " " & InQuotes(tmpDat, """")
				.StartInfo.FileName = My.Application.Info.DirectoryPath & "/dsdbsjet.exe"
				.Start()
				.WaitForExit()
			End With
		End Using
		If IO.File.Exists(tmpDat) Then
			' The helper writes rows separated by CR LF and fields separated by ChrW(&HA6). The
			' last CR LF is dropped, line feeds are removed, and the text is split at carriage
			' returns.
			rowTxt = IO.File.ReadAllText(tmpDat, System.Text.Encoding.Default)
			rowTxt = rowTxt.Substring(0, rowTxt.Length - 2) 'strip off terminating chr(13) & chr(10)
			rowTxt = rowTxt.Replace(ChrW(&HA), "")
			rowArr = rowTxt.Split(ChrW(&HD))
			rowCnt = rowArr.Length
			' The column count comes from the first row and sizes the array; if the helper wrote
			' no file, Nothing is returned.
			colCnt = rowArr(0).Split(ChrW(&HA6)).Length
			ReDim tblArr(rowCnt - 1, colCnt - 1)
			For rowIdx As Integer = 0 To rowCnt - 1
				fldArr = rowArr(rowIdx).Split(ChrW(&HA6))
				For colIdx As Integer = 0 To colCnt - 1
					tblArr(rowIdx, colIdx) = fldArr(colIdx)
				Next
			Next
		End If
		Return tblArr
	End Function
End Module
