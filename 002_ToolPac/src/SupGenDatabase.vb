''' <summary>
''' Reads dBase tables directly and hands other database work to the external dsdbsjet.exe program
''' in the application folder. DbfOpenRead, then DbfGetDic or DbfGetRec, then DbfClose must be
''' called in that order. The open call stores the file number, header and field descriptors in
''' module fields that the record readers use, so only one dbf file can be read at a time. The other
''' reading and writing functions start dsdbsjet.exe with a switch such as /GetTables and wait for
''' it to exit. They then take its result from standard output or from fixed-name files in the temp
''' folder. DbExtFilter and DbPurgeEmptyRows do not start the program.
''' </summary>
Public Module SupGenDatabase
    Private ChrEnc As String
    ''' <summary>
    ''' File number from FreeFile, opened by DbfOpenRead and kept open for the record readers until
    ''' DbfClose.
    ''' </summary>
    Private FilHnd As Integer
    ''' <summary>
    ''' Field count derived from the header in DbfOpenRead; it sizes FldRec and bounds every record
    ''' loop.
    ''' </summary>
    Private NumFds As Integer
    Private FilHdr As dBHeader
    ''' <summary>
    ''' Field sizes of 1+3+4+2+2+20 bytes add up to 32, so one FileGet fills the whole fixed dbf
    ''' header and puts NumRec, HdrByt and RecByt at byte offsets 4, 8 and 10.
    ''' </summary>
    Private Structure dBHeader
        <VBFixedString(1)> Public FilVer As String
        <VBFixedString(3)> Public LstUpd As String
        Dim NumRec As Integer
        Dim HdrByt As Short
        Dim RecByt As Short
        <VBFixedString(20)> Public FldTrs As String
    End Structure
    ''' <summary>
    ''' One 32-byte field descriptor (11+1+4+1+1+14); FldLen is a single character whose Asc value
    ''' is used as the field's width in each record.
    ''' </summary>
    Private Structure dBFields
        <VBFixedString(11)> Public FldNam As String
        <VBFixedString(1)> Public FldTyp As String
        <VBFixedString(4)> Public DatAdd As String
        <VBFixedString(1)> Public FldLen As String
        <VBFixedString(1)> Public DecCnt As String
        <VBFixedString(14)> Public FldTrs As String
    End Structure
    Private FldRec() As dBFields

    ''' <summary>
    ''' Returns False with nothing open when the file is missing. On success the file stays open,
    ''' FldArr receives the field names in file order, and DbfClose must be called afterwards.
    ''' </summary>
    Public Function DbfOpenRead(FilNam As String, ByRef FldArr() As String, ByRef NumRec As Long) As Boolean
        'Open dbf read only
        DbfOpenRead = False
        If IO.File.Exists(FilNam) = True Then
            FilHnd = FreeFile()
            FileOpen(FilHnd, FilNam, OpenMode.Binary, OpenAccess.Read)
            FileGet(FilHnd, FilHdr)
            ' Only these two version bytes are accepted; any other closes the file and returns
            ' False.
            If FilHdr.FilVer = Chr(3) Or FilHdr.FilVer = Chr(131) Then
                ' The header block is 32 bytes, each field descriptor is 32 bytes, and one
                ' terminator byte follows: a HdrByt of 97 gives 97 \ 32 - 1 = 2 fields.
                NumFds = (FilHdr.HdrByt \ 32) - 1 'one for record terminator
                NumRec = FilHdr.NumRec
                ReDim FldArr(0 To NumFds - 1)
                ReDim FldRec(0 To NumFds - 1)
                For Indx As Integer = 1 To NumFds
                    ' FileGet positions are 1-based, so descriptor n starts at 32 * n + 1, right
                    ' after the 32-byte header.
                    FileGet(FilHnd, FldRec(Indx - 1), 32 * Indx + 1)
                    FldArr(Indx - 1) = SupExtStrings.StripTerminator(FldRec(Indx - 1).FldNam)
                Next Indx
                DbfOpenRead = True
            Else
                FileClose(FilHnd)
            End If
        End If
    End Function
    ''' <summary>
    ''' Maps each field name to trimmed text for record RecNum, counted from 1. A record whose first
    ''' character is "*" gives an empty dictionary, and when two fields share a name the first value
    ''' is kept.
    ''' </summary>
    Public Function DbfGetDic(RecNum As Long) As Dictionary(Of String, String)
        Dim SpcNam As String
        DbfGetDic = New Dictionary(Of String, String)
        Dim StrVal As String
        ' Byte 1 of each record is the deletion flag, so the first field starts at position 2, and
        ' Substring uses FldPos - 1 as its zero-based index.
        Dim FldPos As Short = 2
        ' Example: HdrByt 97 and RecByt 21 put record 3 at position 97 + 21 * 2 + 1 = 140.
        Dim FilPos As Long = FilHdr.HdrByt + (FilHdr.RecByt * (RecNum - 1)) + 1
        Seek(FilHnd, FilPos)
        ' The buffer is filled to RecByt characters first so the read takes exactly one record.
        Dim RecTxt As String = StrDup(FilHdr.RecByt, " ")
        FileGet(FilHnd, RecTxt, , False)
        For Indx As Short = 0 To NumFds - 1
            StrVal = ""
            If RecTxt.StartsWith("*") = False Then
                SpcNam = SupExtStrings.StripTerminator(FldRec(Indx).FldNam)
                StrVal = RecTxt.Substring(FldPos - 1, Asc(FldRec(Indx).FldLen)).Trim
                FldPos = FldPos + Asc(FldRec(Indx).FldLen)
                If DbfGetDic.ContainsKey(SpcNam) = False Then 'avoid dupes in empty fields
                    DbfGetDic.Add(SpcNam, StrVal)
                End If
            End If
        Next Indx
    End Function
    ''' <summary>
    ''' Fills ValArr with one string per field, converted by the field's type letter, and returns
    ''' True once it completes; a record marked with "*" leaves every entry empty.
    ''' </summary>
    Public Function DbfGetRec(RecNum As Long, ByRef ValArr() As String) As Boolean
        Dim FldPos As Short = 2
        ReDim ValArr(0 To NumFds - 1)
        Dim RecTxt As String
        Dim StrVal As String
        Dim DblVal As Double
        Dim FilPos As Long = FilHdr.HdrByt + (FilHdr.RecByt * (RecNum - 1)) + 1
        Seek(FilHnd, FilPos)
        RecTxt = StrDup(FilHdr.RecByt, " ")
        FileGet(FilHnd, RecTxt, , False)
        For Indx As Short = 0 To NumFds - 1
            ' Types not matched in the Select keep this empty string.
            ValArr(Indx) = ""
            If RecTxt.StartsWith("*") = False Then
                StrVal = RecTxt.Substring(FldPos - 1, Asc(FldRec(Indx).FldLen))
                Select Case FldRec(Indx).FldTyp
                    Case "D" 'date
                        ValArr(Indx) = StrVal.Trim
                    Case "C" 'text
                        ' Character fields are not trimmed, unlike date and numeric fields.
                        ValArr(Indx) = SupExtStrings.StripTerminator(StrVal)
                    Case "F"
                        DblVal = Val(StrVal)
                        ' ValArr holds strings, so the number is stored as its text in the current
                        ' culture, for example 12.5 as "12.5".
                        ValArr(Indx) = DblVal
                    Case "N"
                        StrVal = StrVal.Trim
                        If FldRec(Indx).DecCnt <> " " Then
                            DblVal = Val(StrVal) / 10 ^ Val(FldRec(Indx).DecCnt)
                        Else
                            DblVal = Val(StrVal)
                        End If
                        ValArr(Indx) = DblVal
                    Case "L"
                        ValArr(Indx) = False
                        ' The raw one-character value is compared, so only "T" or "Y" give True;
                        ' anything else is stored as "False".
                        If StrVal = "T" Or StrVal = "Y" Then
                            ValArr(Indx) = True
                        End If
                    Case "M"
                        'Unknown so far so stays as string
                End Select
                ' The offset advances by each field's width, so fields must be read in descriptor
                ' order.
                FldPos = FldPos + Asc(FldRec(Indx).FldLen)
            End If
        Next Indx
        DbfGetRec = True
    End Function
    Public Function DbfClose() As Boolean
        FileClose(FilHnd)
        DbfClose = True
    End Function

    ''' <summary>
    ''' Pipe-separated pairs of description and wildcard pattern, the layout a file dialog Filter
    ''' expects.
    ''' </summary>
    Public Function DbExtFilter() As String
        DbExtFilter = ""
        DbExtFilter &= "All Supported Formats|*.mdb;*.xls|"
        DbExtFilter &= "Access Databases (*.mdb)|*.mdb|"
        DbExtFilter &= "Comma Delimited Ascii (*.csv)|*.csv|"
        DbExtFilter &= "dBase Flat Files (*.dbf)|*.dbf|"
        DbExtFilter &= "Excel Spreadsheets (*.xls)|*.xls"
    End Function
    ''' <summary>
    ''' Returns an empty table when dsdbsjet.exe writes no schema file. The temp files are deleted
    ''' first so a failed run cannot return data left by an earlier one. Reading the schema before
    ''' the data gives the columns their types before the rows load.
    ''' </summary>
    Public Function DbGetDataTable(FilNam As String, TblNam As String) As System.Data.DataTable
        DbGetDataTable = New System.Data.DataTable
        Dim TmpFil As String = System.IO.Path.GetTempPath & "tempfile.xsd"
        Dim TmpDat As String = System.IO.Path.GetTempPath & "tempfile.xml"
        IO.File.Delete(TmpFil)
        IO.File.Delete(TmpDat)
        Using ActPrc As New System.Diagnostics.Process
            With ActPrc
                .StartInfo.UseShellExecute = False
                .StartInfo.RedirectStandardOutput = True
                .StartInfo.CreateNoWindow = True
                .StartInfo.Arguments = "/GetDataTable" & " " & SupExtStrings.InQuotes(FilNam, """") & " " & SupExtStrings.InQuotes(TblNam, """") & " " & SupExtStrings.InQuotes(TmpFil, """") & " " & SupExtStrings.InQuotes(TmpDat, """")
                .StartInfo.FileName = My.Application.Info.DirectoryPath & "\dsdbsjet.exe"
                .Start()
                .WaitForExit() ' Waits here for the process to exit.
            End With
        End Using
        If IO.File.Exists(TmpFil) Then
            DbGetDataTable.ReadXmlSchema(TmpFil)
            DbGetDataTable.ReadXml(TmpDat)
            IO.File.Delete(TmpFil)
            IO.File.Delete(TmpDat)
        End If
    End Function
    ''' <summary>
    ''' Reading standard output to its end before WaitForExit keeps the child from blocking on a
    ''' full output pipe. The output holds one field name per line: "A\r\nB\r\n" loses its last two
    ''' characters and splits on CR into "A" and "\nB". Removing the LF then gives A and B.
    ''' </summary>
    Public Function DbGetFieldList(FilNam As String, TblNam As String) As List(Of String)
        DbGetFieldList = New List(Of String)
        Dim TxtOut As String
        Using ActPrc As New System.Diagnostics.Process
            With ActPrc
                .StartInfo.UseShellExecute = False
                .StartInfo.RedirectStandardOutput = True
                .StartInfo.CreateNoWindow = True
                .StartInfo.Arguments = "/GetFields" & " " & SupExtStrings.InQuotes(FilNam, """") & " " & SupExtStrings.InQuotes(TblNam, """")
                .StartInfo.FileName = My.Application.Info.DirectoryPath & "\dsdbsjet.exe"
                .Start()
                TxtOut = .StandardOutput.ReadToEnd
                .WaitForExit() ' Waits here for the process to exit.
            End With
        End Using
        If SupExtStrings.IsValid(TxtOut) = True Then
            TxtOut = TxtOut.Substring(0, TxtOut.Length - 2) 'to strip cr/lf at end
            For Each ChkVal As String In TxtOut.Split(vbCr)
                DbGetFieldList.Add(ChkVal.Replace(vbLf, ""))
            Next
        End If
    End Function
    ''' <summary>
    ''' Uses the same output parsing as DbGetFieldList, with only the file name passed.
    ''' </summary>
    Public Function DbGetTableList(FilNam As String) As List(Of String)
        DbGetTableList = New List(Of String)
        Dim TxtOut As String
        Using ActPrc As New System.Diagnostics.Process
            With ActPrc
                .StartInfo.UseShellExecute = False
                .StartInfo.RedirectStandardOutput = True
                .StartInfo.CreateNoWindow = True
                .StartInfo.Arguments = "/GetTables" & " " & SupExtStrings.InQuotes(FilNam, """")
                .StartInfo.FileName = My.Application.Info.DirectoryPath & "\dsdbsjet.exe"
                .Start()
                TxtOut = .StandardOutput.ReadToEnd
                .WaitForExit() ' Waits here for the process to exit.
            End With
        End Using
        If SupExtStrings.IsValid(TxtOut) = True Then
            TxtOut = TxtOut.Substring(0, TxtOut.Length - 2) 'to strip cr/lf at end
            For Each ChkVal As String In TxtOut.Split(vbCr)
                DbGetTableList.Add(ChkVal.Replace(vbLf, ""))
            Next
        End If
    End Function
    ''' <summary>
    ''' A row counts as empty when every cell's ToString is empty; DBNull cells give an empty
    ''' string, so they count as empty too.
    ''' </summary>
    Public Sub DbPurgeEmptyRows(ByRef DatTbl As System.Data.DataTable)
        Dim DelLst As New List(Of Integer)
        For RowNum As Integer = 0 To DatTbl.Rows.Count - 1
            Dim CanDel As Boolean = True
            For ColNum As Integer = 0 To DatTbl.Columns.Count - 1
                If String.IsNullOrEmpty(DatTbl.Rows(RowNum)(ColNum).ToString) = False Then
                    CanDel = False
                    Exit For
                End If
            Next
            If CanDel = True Then
                DelLst.Add(RowNum)
            End If
        Next
        ' Delete removes added, not yet accepted rows at once, which shifts later indexes, so
        ' working from the highest index keeps the stored indexes valid.
        DelLst.Reverse() 'to delete from the end
        For Each ChkNum As Integer In DelLst
            DatTbl.Rows(ChkNum).Delete()
        Next
    End Sub
    ''' <summary>
    ''' For a .dbf target, column names are rewritten in place on the caller's DataTable before
    ''' export. A column gets a SUBST name when, after StripSpecial, its name is over 10 characters
    ''' long, already used, in NatLst, or equal to another column's current name. The first such
    ''' column becomes SUBST00001 and the next SUBST00002, each exactly 10 characters.
    ''' </summary>
    Public Function DbPutDataTable(DatTbl As System.Data.DataTable, FilNam As String, TblNam As String) As Boolean
        If IO.Path.GetExtension(FilNam).ToUpper = ".DBF" Then
            Dim NumSub As Integer = 1
            Dim ColLst As New List(Of String)
            Dim NatLst As New List(Of String)({"NAME", "SOURCE", "NATURAL"}) 'strictly you can use them but it ensures select queries need brackets
            For Each ChkCol As System.Data.DataColumn In DatTbl.Columns
                Dim NewNam As String = SupExtStrings.StripSpecial(ChkCol.ColumnName, "")
                Dim DoSub As Boolean = False
                If NewNam.Length > 10 Then
                    DoSub = True
                ElseIf ColLst.Contains(NewNam) Then 'no duplicates
                    DoSub = True
                ElseIf NatLst.Contains(NewNam) Then
                    DoSub = True
                ElseIf DatTbl.Columns.Contains(NewNam) AndAlso DatTbl.Columns(NewNam) IsNot ChkCol Then
                    DoSub = True
                End If
                If DoSub = True Then
                    NewNam = "SUBST" & Format(NumSub, "00000")
                    NumSub = NumSub + 1 'to guarantee uniqueness
                End If
                ChkCol.ColumnName = NewNam
                ColLst.Add(ChkCol.ColumnName)
            Next ChkCol
            ColLst.Clear()
        End If

        Dim TmpFil As String = System.IO.Path.GetTempPath & "tempfile.xsd"
        Dim TmpDat As String = System.IO.Path.GetTempPath & "tempfile.xml"
        DatTbl.WriteXmlSchema(TmpFil)
        DatTbl.WriteXml(TmpDat)
        ' The target is deleted before the run so the final File.Exists reports only what
        ' dsdbsjet.exe wrote.
        IO.File.Delete(FilNam)

        Using ActPrc As New System.Diagnostics.Process
            With ActPrc
                .StartInfo.UseShellExecute = False
                .StartInfo.RedirectStandardOutput = True
                .StartInfo.CreateNoWindow = True
                .StartInfo.Arguments = "/PutDataTable" & " " & SupExtStrings.InQuotes(TmpFil, """") & " " & SupExtStrings.InQuotes(TmpDat, """") & " " & SupExtStrings.InQuotes(FilNam, """") & " " & SupExtStrings.InQuotes(TblNam, """")
                ' Only this call sets the working directory to the application folder.
                .StartInfo.WorkingDirectory = My.Application.Info.DirectoryPath
                .StartInfo.FileName = My.Application.Info.DirectoryPath & "\dsdbsjet.exe"
                .Start()
                .WaitForExit() ' Waits here for the process to exit.
            End With
        End Using
        If Debugger.IsAttached = False Then
            IO.File.Delete(TmpFil)
            IO.File.Delete(TmpDat)
        End If
        DbPutDataTable = IO.File.Exists(FilNam)
    End Function
    ''' <summary>
    ''' Returns Nothing when no data file is produced, otherwise a row-by-column string array. After
    ''' dropping the last two characters and every LF, the text splits into rows on CR, and each row
    ''' splits on "¦". The first row sets the column count, so "a¦b\r\nc¦d\r\n" gives a 2 by 2
    ''' array. Extra parts in later rows are ignored, and a shorter row raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function DbGetAllData(FilNam As String, TblNam As String) As String(,)
        DbGetAllData = Nothing
        Dim TmpDat As String = System.IO.Path.GetTempPath & "tempfile.dat"
        IO.File.Delete(TmpDat)
        Using ActPrc As New System.Diagnostics.Process
            With ActPrc
                .StartInfo.UseShellExecute = False
                .StartInfo.RedirectStandardOutput = True
                .StartInfo.CreateNoWindow = True
                .StartInfo.Arguments = "/GetAllData" & " " & SupExtStrings.InQuotes(FilNam, """") & " " & SupExtStrings.InQuotes(TblNam, """") & " " & SupExtStrings.InQuotes(TmpDat, """")
                .StartInfo.FileName = My.Application.Info.DirectoryPath & "\dsdbsjet.exe"
                .Start()
                .WaitForExit() ' Waits here for the process to exit.
            End With
        End Using
        If IO.File.Exists(TmpDat) Then
            Dim NewTxt As String = System.IO.File.ReadAllText(TmpDat, System.Text.Encoding.Default)
            NewTxt = NewTxt.Substring(0, NewTxt.Length - 2)
            NewTxt = NewTxt.Replace(vbLf, "")
            Dim RowArr As String() = NewTxt.Split(vbCr)
            Dim NumRow As Integer = RowArr.Length
            Dim NumCol As Integer = RowArr(0).Split("¦").Length
            Dim RetArr(NumRow - 1, NumCol - 1) As String
            For RowNum As Integer = 0 To NumRow - 1
                Dim ColArr As String() = RowArr(RowNum).Split("¦")
                For ColNum As Integer = 0 To NumCol - 1
                    RetArr(RowNum, ColNum) = ColArr(ColNum)
                Next ColNum
            Next RowNum
            DbGetAllData = RetArr
        End If
    End Function
End Module
