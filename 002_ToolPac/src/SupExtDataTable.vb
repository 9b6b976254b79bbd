' Moves tables between DataTable form and several outside forms: dBase files read and written byte
' by byte, comma-separated files, tab-separated clipboard text, a grid control, XML with an .xsd
' schema beside it, a zip holding a fixed-name schema and data pair, and HTML output. DataField
' carries one field's name, dBase type code, width and decimals. FieldAnalyze and ColumnData build
' DataField lists from text values or table contents. SaveDBF lays out its records from
' ColumnData's list, while LoadDBF and DbfFields read that layout back from a file header. The
' Load routines add to, clear and refill, or replace the caller's table, and every Save routine
' returns True once it finishes.
Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic.FileIO
Imports TD = Teigha.DatabaseServices
Public Module SupExtDataTable
    ''' <summary>
    ''' One dBase field descriptor: FldTyp holds a one-letter type code as FieldName maps them,
    ''' FldLen the width in characters and FldDec the digits after the decimal separator.
    ''' </summary>
    Public Structure DataField
        Public FldNam As String
        Public FldTyp As String
        Public FldLen As Integer
        Public FldDec As Integer
    End Structure
    ''' <summary>
    ''' Reads only the field descriptors of a dBase file, which is opened with FileShare.ReadWrite
    ''' so a file held open elsewhere can still be read; a missing file gives an empty list. NumRec
    ''' and RecLen are read only to move the reader past them.
    ''' </summary>
    Public Function DbfFields(ByVal DbfFil As String) As List(Of DataField)
        Dim Lst As New List(Of DataField)
        If File.Exists(DbfFil) Then
            Using ByrObj As BinaryReader = New BinaryReader(File.Open(DbfFil, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                ' Offset 4 holds the record count, followed by the header length and record length
                ' as 16-bit values; skipping 20 more bytes lands on offset 32, where the 32-byte
                ' field descriptors start.
                ByrObj.BaseStream.Seek(4, SeekOrigin.Begin)
                Dim NumRec As Integer = CInt(ByrObj.ReadUInt32())
                Dim Header As Short = CShort(ByrObj.ReadUInt16())
                Dim RecLen As Short = CShort(ByrObj.ReadUInt16())
                ByrObj.BaseStream.Seek(20, SeekOrigin.Current)
                ' The header is 32 bytes, then 32 per field, then one terminator byte, so integer
                ' division by 32 minus one gives the field count: three fields give a header of
                ' 129, 129 \ 32 = 4, minus one is 3.
                For CurClm As Integer = 1 To CInt(Header \ 32) - 1
                    Dim Fld As New DataField
                    Fld.FldNam = ReadString(ByrObj, 11, True)
                    Fld.FldTyp = ReadString(ByrObj, 1, True)
                    ' Each descriptor is 11 name bytes, 1 type byte, 4 skipped, length, decimal
                    ' count and 14 skipped, 32 in all, which keeps the reader aligned on the next
                    ' field.
                    ByrObj.BaseStream.Seek(4, SeekOrigin.Current)
                    Fld.FldLen = CInt(ByrObj.ReadByte())
                    Fld.FldDec = CInt(ByrObj.ReadByte())
                    ByrObj.BaseStream.Seek(14, SeekOrigin.Current)
                    Lst.Add(Fld)
                Next
                ByrObj.Close()
            End Using
        End If
        Return Lst
    End Function
    ''' <summary>
    ''' Infers one DataField per key from its text values. Width is the longest value passing
    ''' IsValid, and values failing IsValid neither widen the field nor change its type. Any
    ''' non-numeric value makes the field C with no decimals; otherwise it is F if some value holds
    ''' DecimalCharacter, else N. For example "12.5" and "3" give F, width 4, 1 decimal, while "abc"
    ''' and "1.25" give C, width 4, 0 decimals; a key with no valid values ends as N with width 0.
    ''' </summary>
    Public Function FieldAnalyze(ByVal StrDic As Dictionary(Of String, List(Of String))) As List(Of DataField)
        Dim FldLst As New List(Of DataField)
        For Each Kvp As KeyValuePair(Of String, List(Of String)) In StrDic
            Dim Mxdec As String = ""
            Dim Flag As Boolean = True
            Dim Chkdec As Boolean = False
            Dim Fld As New DataField
            Fld.FldNam = Kvp.Key
            For Each Vlu As String In Kvp.Value
                If Vlu.IsValid Then
                    Fld.FldLen = Math.Max(Fld.FldLen, Vlu.Length)
                    If IsNumeric(Vlu) Then
                        If Vlu.Contains(DecimalCharacter) Then
                            ' Digits after the first separator are counted, so "3.125" contributes
                            ' 3 to FldDec.
                            Mxdec = Vlu.Substring(Vlu.IndexOf(DecimalCharacter) + 1)
                            Fld.FldDec = Math.Max(Fld.FldDec, Mxdec.Length)
                            Chkdec = True
                        End If
                    Else
                        Flag = False
                    End If
                End If
            Next
            If Not Flag Then
                Fld.FldTyp = "C"
                Fld.FldDec = 0
            Else
                Fld.FldTyp = CStr(IIf(Chkdec, "F", "N"))
            End If
            FldLst.Add(Fld)
        Next
        Return FldLst
    End Function
    ''' <summary>
    ''' Translates a one-letter type code into its display name; any other code yields an empty
    ''' string. The return type is undeclared, so callers receive an Object.
    ''' </summary>
    Public Function FieldName(ByVal FldCod As String)
        Dim Nam As String = ""
        Select Case FldCod
            Case "C" : Nam = "Character"
            Case "D" : Nam = "Date"
            Case "F" : Nam = "Floating"
            Case "L" : Nam = "Logical"
            Case "M" : Nam = "Memo"
            Case "N" : Nam = "Numeric"
        End Select
        Return Nam
    End Function
    ''' <summary>
    ''' Fills the passed table from clipboard text laid out as tab-separated cells and
    ''' line-separated rows, with the first row supplying column names. Returns True whether or not
    ''' the clipboard held text.
    ''' </summary>
    Public Function LoadClip(ByRef DatTbl As DataTable) As Boolean
        If My.Computer.Clipboard.ContainsText() Then
            Dim NumCol As Integer = 0
            Dim ClpTxt As String = My.Computer.Clipboard.GetText
            ' Dropping one trailing CrLf stops the split from producing an empty last row; lines
            ' are split on Cr only, so each later line starts with the Lf that is stripped from
            ' titles and cells further on.
            If ClpTxt.EndsWith(vbCrLf) Then ClpTxt = ClpTxt.Substring(0, ClpTxt.Length - 2)
            Dim TxtRow() As String = ClpTxt.Split(New Char() {vbCr})
            Dim NumRow As Integer = TxtRow.Length
            For CurRow As Integer = 0 To NumRow - 1
                Dim TxtCol() As String = TxtRow(CurRow).Split(New Char() {vbTab})
                ' NumCol ends as the widest row's cell count, so a header shorter than some data
                ' row still gets enough columns.
                NumCol = Math.Max(NumCol, TxtCol.Length)
            Next
            Dim TitCol() As String = TxtRow(0).Split(New Char() {vbTab})
            ' These characters are removed from header titles before they become column names; two
            ' titles that are equal after cleaning make Columns.Add throw a duplicate name
            ' exception.
            Dim BadCrt As New List(Of String)(New String() {"<", ">", "\", "/", """", ":", ";", "?", "*", "|", ",", "=", "`"})
            For Each TitTxt As String In TitCol
                TitTxt = TitTxt.Replace(vbLf, "")
                For Each Bad As String In BadCrt
                    TitTxt = TitTxt.Replace(Bad, "")
                Next
                DatTbl.Columns.Add(TitTxt, GetType(String))
            Next
            ' Columns added here take the DataTable's default names, giving every cell of a row
            ' wider than the header a place.
            Do While DatTbl.Columns.Count < NumCol
                DatTbl.Columns.Add()
            Loop
            ' Cells fill columns by position from 0, so on a table that already had columns the
            ' values land in those earlier columns first.
            For CurRow As Integer = 1 To NumRow - 1
                Dim NxtRow() As String = TxtRow(CurRow).Split(New Char() {vbTab})
                Dim DatRow As DataRow = DatTbl.Rows.Add()
                For CurCell As Integer = 0 To NxtRow.Length - 1
                    If NxtRow(CurCell).StartsWith(vbLf) Then NxtRow(CurCell) = NxtRow(CurCell).Substring(1)
                    ' A cell wrapped in double quotes loses only the outer pair, then every
                    ' remaining Lf is removed, joining multi-line cell text onto one line.
                    If NxtRow(CurCell).StartsWith("""") And NxtRow(CurCell).EndsWith("""") Then NxtRow(CurCell) = NxtRow(CurCell).Substring(1, NxtRow(CurCell).Length - 2)
                    DatRow(CurCell) = NxtRow(CurCell).Replace(vbLf, "")
                Next
            Next
            If DatTbl.TableName.IsInvalid Then DatTbl.TableName = "Clipboard"
        End If
        Return True
    End Function
    ''' <summary>
    ''' Reads a comma-separated file through TextFieldParser, which handles quoted fields holding
    ''' commas and trims surrounding spaces; the table is named after the file without its
    ''' extension, and every column is typed String.
    ''' </summary>
    Public Function LoadCSV(ByVal DatTbl As DataTable, ByVal FilNam As String) As Boolean
        DatTbl.TableName = Path.GetFileNameWithoutExtension(FilNam)
        Using TxtObj As New Microsoft.VisualBasic.FileIO.TextFieldParser(FilNam)
            TxtObj.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            TxtObj.SetDelimiters({","})
            TxtObj.HasFieldsEnclosedInQuotes = True
            TxtObj.TrimWhiteSpace = True
            While Not TxtObj.EndOfData
                Dim Fields() As String = TxtObj.ReadFields()
                ' The first record, read while the table has no columns yet, supplies the column
                ' names.
                If DatTbl.Columns.Count = 0 Then
                    For Each Fld As String In Fields
                        DatTbl.Columns.Add(Fld, GetType(String))
                    Next
                Else
                    ' Short records leave their trailing columns null and fields beyond the column
                    ' count are dropped, so ragged files still load.
                    Dim Row As DataRow = DatTbl.NewRow()
                    For CurCol As Integer = 0 To DatTbl.Columns.Count - 1
                        If CurCol < Fields.Length Then Row(CurCol) = Fields(CurCol)
                    Next
                    DatTbl.Rows.Add(Row)
                End If
            End While
            TxtObj.Close()
        End Using
        Return True
    End Function
    ''' <summary>
    ''' Reads the zipped form written by SaveData: the archive is extracted into a new temporary
    ''' folder named from DateTimeKey and must contain datafile.xsd and datafile.xml. Returns False
    ''' when the file or either entry is missing.
    ''' </summary>
    Public Function LoadData(ByRef DatTbl As DataTable, ByVal FilNam As String) As Boolean
        Dim Flag As Boolean = False
        If File.Exists(FilNam) Then
            Dim TmpDir As String = Path.GetTempPath() & DateTimeKey(Nothing)
            Directory.CreateDirectory(TmpDir)
            Try
                GenCompression.DecompressZip(FilNam, TmpDir)
                Dim XsdFil As String = TmpDir & "\datafile.xsd"
                Dim XmlFil As String = TmpDir & "\datafile.xml"
                If File.Exists(XsdFil) AndAlso File.Exists(XmlFil) Then
                    ' The schema is read before the data so the columns exist with their saved
                    ' types when ReadXml fills the rows.
                    DatTbl.ReadXmlSchema(XsdFil)
                    DatTbl.ReadXml(XmlFil)
                    Flag = True
                End If
            Finally
                ' Removal sits in Finally, so the temporary folder goes even when extraction or
                ' reading throws; the exception still reaches the caller.
                Directory.Delete(TmpDir, True)
            End Try
        End If
        Return Flag
    End Function
    ''' <summary>
    ''' Replaces the table's columns and rows with a dBase file's contents. C becomes String capped
    ''' at the field width, D becomes Date and L becomes Boolean; N and F become Double with
    ''' decimals, Long when wider than 5 and Integer otherwise. Any other type code gets no column.
    ''' Returns False only when the file is missing.
    ''' </summary>
    Public Function LoadDBF(ByRef DatTbl As DataTable, ByVal FilNam As String) As Boolean
        Dim Flag As Boolean = False
        If File.Exists(FilNam) Then
            Using ByrObj As BinaryReader = New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                DatTbl.Rows.Clear()
                DatTbl.Columns.Clear()
                Dim FldDic As New Dictionary(Of String, Integer)
                ByrObj.BaseStream.Seek(4, SeekOrigin.Begin)
                Dim NumRec As Integer = CInt(ByrObj.ReadUInt32())
                Dim Header As Short = CShort(ByrObj.ReadUInt16())
                Dim RecLen As Short = CShort(ByrObj.ReadUInt16())
                '  Skip the reserved bytes in the header.
                ByrObj.BaseStream.Seek(20, SeekOrigin.Current)
                '  Read all the fields.
                For CurClm As Integer = 1 To CInt(Header \ 32) - 1
                    Dim FldNam As String = ReadString(ByrObj, 11, True)
                    Dim FldTyp As String = ReadString(ByrObj, 1, True)
                    ByrObj.BaseStream.Seek(4, SeekOrigin.Current)
                    Dim FldLen As Byte = ByrObj.ReadByte()
                    Dim FldDec As Byte = ByrObj.ReadByte()
                    ByrObj.BaseStream.Seek(14, SeekOrigin.Current)
                    Select Case FldTyp
                        Case "C" : DatTbl.Columns.Add(FldNam, GetType(String)) : DatTbl.Columns(FldNam).MaxLength = CInt(FldLen)
                        Case "D" : DatTbl.Columns.Add(FldNam, GetType(Date))
                        Case "L" : DatTbl.Columns.Add(FldNam, GetType(Boolean))
                        ' A numeric field of width 8 with 2 decimals becomes Double, width 9 with
                        ' none becomes Long, and width 4 with none becomes Integer.
                        Case "N", "F"
                            If FldDec > 0 Then
                                DatTbl.Columns.Add(FldNam, GetType(Double))
                            ElseIf FldLen > 5 Then
                                DatTbl.Columns.Add(FldNam, GetType(Long))
                            Else
                                DatTbl.Columns.Add(FldNam, GetType(Integer))
                            End If
                    End Select
                    ' Every field is recorded with its width, including types that got no column,
                    ' because the record still spends those bytes; a repeated field name makes Add
                    ' throw.
                    FldDic.Add(FldNam, CInt(FldLen))
                Next
                ' Skips the header's terminator byte so the reader sits on the first record.
                ByrObj.BaseStream.Seek(1, SeekOrigin.Current)
                For CurRec As Integer = 1 To NumRec
                    Dim Row As DataRow = DatTbl.Rows.Add()
                    '  The first byte of the record is the deletion flag.
                    Dim StrRow As String = ReadString(ByrObj, RecLen, False).Substring(1)
                    ' Str is the running offset into the record text: fields of width 10 then 8
                    ' are sliced from 0 for 10 characters and from 10 for 8.
                    Dim Str As Integer = 0
                    For Each Kvp As KeyValuePair(Of String, Integer) In FldDic
                        Dim Col As DataColumn = DatTbl.Columns(Kvp.Key)
                        Dim Data As String = StrRow.Substring(Str, Kvp.Value)
                        ' Null and Lf bytes become spaces before trimming, so padding of either
                        ' kind leaves an empty value.
                        Data = Data.Replace(vbNullChar, " ").Replace(vbLf, " ").Trim
                        ' Col is Nothing for fields whose type got no column, so their bytes are
                        ' passed over while Str still advances.
                        If Data.IsValid AndAlso Col IsNot Nothing Then
                            If Col.DataType Is GetType(Boolean) Then
                                Row(Kvp.Key) = Data.ToBoolean
                            ElseIf Col.DataType Is GetType(Date) Then
                                Row(Kvp.Key) = StringDate(Data)
                            Else
                                ' Numeric text is assigned as a string and converted by the column
                                ' to its Integer, Long or Double type.
                                Row(Kvp.Key) = Data.Trim
                            End If
                        End If
                        Str += Kvp.Value
                    Next
                Next
                ByrObj.Close()
            End Using
            DatTbl.TableName = Path.GetFileNameWithoutExtension(FilNam)
            Flag = True
        End If
        Return Flag
    End Function
    ''' <summary>
    ''' Copies a grid's cell values into a new table and points the caller's variable at it, leaving
    ''' the earlier table object untouched. A column Tag naming one of the four types in Assign
    ''' fixes that column's type; otherwise the type is inferred from the cells. Each grid column
    ''' yields one table column, so table and grid column indexes line up during the copy.
    ''' </summary>
    Public Function LoadGrid(ByRef DatTbl As DataTable, ByVal SrcGrd As DataGridView) As Boolean
        Dim TmpTbl As New DataTable()
        Dim Assign As New List(Of String)(New String() {"Integer", "String", "Double", "Long"})
        ' When users may add rows, the last grid row is the empty placeholder for a new row and is
        ' excluded.
        Dim NumRow As Integer = CInt(IIf(SrcGrd.AllowUserToAddRows, SrcGrd.RowCount - 1, SrcGrd.RowCount))
        For Each Clm As DataGridViewColumn In SrcGrd.Columns
            Dim Typ As String = ""
            If Clm.Tag IsNot Nothing AndAlso Assign.Contains(Clm.Tag.ToString) Then Typ = CStr(Clm.Tag)
            ' Any non-empty non-numeric cell makes the column String, a decimal separator makes it Double, and
            ' otherwise it is Long, including all-empty columns.
            If Typ = "" Then
                Dim Flag As Boolean = True
                Dim Decmal As Boolean = False
                For CurRow As Integer = 0 To NumRow - 1
                    Dim Str As String = ""
                    Dim Val As Object = SrcGrd(Clm.Name, CurRow).Value
                    ' Nothing and DBNull both read as empty text.
                    If Val IsNot Nothing Then If Not IsDBNull(Val) Then Str = CStr(Val)
                    If IsNumeric(Str) Then
                        If Str.Contains(DecimalCharacter) Then Decmal = True
                    Else
                        If Str.IsValid Then Flag = False : Exit For
                    End If
                Next
                If Not Flag Then
                    Typ = "String"
                Else
                    If Decmal Then
                        Typ = "Double"
                    Else
                        Typ = "Long"
                    End If
                End If
            End If
            Select Case Typ
                Case "Double" : TmpTbl.Columns.Add(Clm.Name, GetType(Double))
                Case "Integer" : TmpTbl.Columns.Add(Clm.Name, GetType(Integer))
                Case "Long" : TmpTbl.Columns.Add(Clm.Name, GetType(Long))
                Case "String" : TmpTbl.Columns.Add(Clm.Name, GetType(String))
            End Select
        Next
        If NumRow > 0 Then
            For CurRow As Integer = 0 To NumRow - 1
                Dim Row As DataRow = TmpTbl.NewRow
                For CurCol As Integer = 0 To SrcGrd.ColumnCount - 1
                    Dim Rows As String = ""
                    Dim Rou As Object = SrcGrd(CurCol, CurRow).Value
                    ' In numeric columns, text that fails IsNumeric leaves the cell null rather
                    ' than raising a conversion error; String columns take the text as is, empty
                    ' for missing cells.
                    If Rou IsNot Nothing Then If Not IsDBNull(Rou) Then Rows = CStr(Rou)
                    If TmpTbl.Columns(CurCol).DataType Is GetType(Double) Then
                        If IsNumeric(Rows) Then Row(CurCol) = CDbl(Rows)
                    ElseIf TmpTbl.Columns(CurCol).DataType Is GetType(Integer) Then
                        If IsNumeric(Rows) Then Row(CurCol) = CInt(Rows)
                    ElseIf TmpTbl.Columns(CurCol).DataType Is GetType(Long) Then
                        If IsNumeric(Rows) Then Row(CurCol) = CDbl(Rows)
                    ElseIf TmpTbl.Columns(CurCol).DataType Is GetType(String) Then
                        Row(CurCol) = Rows
                    End If
                Next
                TmpTbl.Rows.Add(Row)
            Next
        End If
        ' Assigning through ByRef replaces the caller's table reference, not its contents.
        DatTbl = TmpTbl
        Return True
    End Function
    ''' <summary>
    ''' Loads a table written by SaveXml, which needs the schema beside the data file under the same
    ''' name with an .xsd extension; when either file is absent nothing is read and False is
    ''' returned.
    ''' </summary>
    Public Function LoadXML(ByRef DatTbl As DataTable, ByVal FilNam As String) As Boolean
        Dim Flag As Boolean = False
        If File.Exists(FilNam) Then
            Dim XsdFil As String = Path.ChangeExtension(FilNam, ".xsd")
            If File.Exists(XsdFil) Then
                DatTbl.ReadXmlSchema(XsdFil)
                DatTbl.ReadXml(FilNam)
                Flag = True
            End If
        End If
        Return Flag
    End Function
    ''' <summary>
    ''' Puts the table on the clipboard as tab-separated text, header line first and one CrLf-ended
    ''' line per row, the layout LoadClip reads back; null cells append as empty text.
    ''' </summary>
    Public Function SaveClip(ByVal DatTbl As DataTable) As Boolean
        Dim Sb As New StringBuilder
        For ColCnt As Integer = 0 To DatTbl.Columns.Count - 1
            Sb.Append(DatTbl.Columns(ColCnt).ColumnName)
            Sb.Append(IIf(ColCnt < DatTbl.Columns.Count - 1, vbTab, ""))
        Next
        Sb.AppendLine()
        For Each Row As DataRow In DatTbl.Rows
            For ColCnt As Integer = 0 To DatTbl.Columns.Count - 1
                Sb.Append(Row.Item(ColCnt))
                Sb.Append(IIf(ColCnt < DatTbl.Columns.Count - 1, vbTab, ""))
            Next
            Sb.AppendLine()
        Next
        Clipboard.Clear()
        Clipboard.SetText(Sb.ToString)
        Return True
    End Function
    ''' <summary>
    ''' Writes a header line of column names and one line per row. Commas inside values become
    ''' semicolons and values are trimmed, so no field needs quoting; column names are written
    ''' unchanged.
    ''' </summary>
    Public Function SaveCSV(ByVal DatTbl As DataTable, ByVal FilNam As String) As Boolean
        ' UTF-8 with a byte-order mark, which LoadCSV's parser reads back.
        Using StmWrt As New StreamWriter(FilNam, False, System.Text.Encoding.UTF8)
            For ColCnt As Integer = 0 To DatTbl.Columns.Count - 1
                StmWrt.Write(DatTbl.Columns(ColCnt).ColumnName)
                StmWrt.Write(IIf(ColCnt < DatTbl.Columns.Count - 1, ",", ""))
            Next
            StmWrt.WriteLine()
            For Each Row As DataRow In DatTbl.Rows
                For ColCnt As Integer = 0 To DatTbl.Columns.Count - 1
                    StmWrt.Write(Row.Item(ColCnt).ToString.Replace(",", ";").Trim)
                    StmWrt.Write(IIf(ColCnt < DatTbl.Columns.Count - 1, ",", ""))
                Next
                StmWrt.WriteLine()
            Next
            StmWrt.Close()
        End Using
        Return True
    End Function
    ''' <summary>
    ''' Writes the schema and data under the fixed names LoadData looks for into a temporary folder
    ''' named from DateTimeKey, zips that folder into FilNam and deletes it.
    ''' </summary>
    Public Function SaveData(ByVal DatTbl As DataTable, ByVal FilNam As String) As Boolean
        Dim TmpDir As String = Path.GetTempPath() & DateTimeKey(Nothing)
        Directory.CreateDirectory(TmpDir)
        Dim XsdFil As String = TmpDir & "\datafile.xsd"
        Dim XmlFil As String = TmpDir & "\datafile.xml"
        DatTbl.WriteXmlSchema(XsdFil)
        DatTbl.WriteXml(XmlFil)
        GenCompression.CompressZip(TmpDir, FilNam)
        Directory.Delete(TmpDir, True)
        Return True
    End Function
    ''' <summary>
    ''' Writes the table as a dBase file whose field widths, types and decimals come from
    ''' ColumnData, so each field is as wide as the longest text in its column. The header is 32
    ''' bytes, plus 32 per column, plus the terminator, so two columns give 97; the record length is
    ''' the sum of widths plus one, so widths 10 and 6 give 17.
    ''' </summary>
    Public Function SaveDBF(ByVal DatTbl As DataTable, ByVal FilNam As String) As Boolean
        Dim FldLst As List(Of DataField) = ColumnData(DatTbl)
        Using BwrObj As BinaryWriter = New BinaryWriter(File.Open(FilNam, FileMode.Create))
            ' Version
            WriteByte(BwrObj, 3, 1)
            ' Last Update
            WriteString(BwrObj, Chr(&H75), 0, False)
            WriteString(BwrObj, Chr(&H8), 0, False)
            WriteString(BwrObj, Chr(&H1D), 0, False)
            ' Number of Records
            WriteInt32(BwrObj, CInt(DatTbl.Rows.Count), 1)
            ' Header
            WriteInt16(BwrObj, CShort(DatTbl.Columns.Count * 32 + 33), 1)
            ' Record Length
            Dim DbfLen As Integer = 0
            For Each Fld As DataField In FldLst
                DbfLen = DbfLen + Fld.FldLen
            Next
            ' The extra byte holds each record's deletion flag, written as a space before the
            ' field text.
            DbfLen = DbfLen + 1
            WriteInt16(BwrObj, CShort(DbfLen), 1)
            ' 20 Reserved Bytes
            WriteByte(BwrObj, 0, 20)
            ' Column Information
            For Each Fld As DataField In FldLst
                ' Column Name
                WriteString(BwrObj, Fld.FldNam.PadRight(11, Chr(0)).Substring(0, 11), 0, False)
                ' Column Type
                WriteString(BwrObj, Fld.FldTyp.Substring(0, 1), 0, False)
                ' 4 Reserved Bytes
                WriteByte(BwrObj, 0, 4)
                ' Column Length
                WriteByte(BwrObj, CByte(Fld.FldLen), 1)
                ' Column Decimals
                WriteByte(BwrObj, CByte(Fld.FldDec), 1)
                ' 14 Reserved Bytes
                WriteByte(BwrObj, 0, 14)
            Next
            ' End of Header
            WriteString(BwrObj, Chr(&HD), 0, False)
            ' Records
            For Each Row As DataRow In DatTbl.Rows
                ' Each record is built in the table's column order, finding the matching field by
                ' case-insensitive name; ColumnData lists fields in that same order, so the
                ' offsets agree with the header.
                Dim DbfStr As String = ""
                For Each Col As DataColumn In DatTbl.Columns
                    For Each Fld As DataField In FldLst
                        If Col.ColumnName.ToUpper = Fld.FldNam.ToUpper Then
                            Dim Vlu As String = ""
                            ' Fmt, from FormatStr and the field's decimal count, is applied only
                            ' to numeric fields with decimals; a null numeric cell gives empty
                            ' text, which the padding below turns into blanks.
                            Dim Fmt As String = CStr(FormatStr(Fld.FldDec, False))
                            Select Case Fld.FldTyp
                                Case "C" : Vlu = Row.Item(Col.ColumnName).ToString.Trim
                                Case "N", "F"
                                    If Fld.FldDec = 0 OrElse IsDBNull(Row.Item(Col.ColumnName)) Then
                                        Vlu = Row.Item(Col.ColumnName).ToString
                                    Else
                                        Vlu = CDbl(Row.Item(Col.ColumnName)).ToString(Fmt)
                                    End If
                                Case Else
                                    Vlu = Row.Item(Col.ColumnName).ToString.Trim
                            End Select
                            ' Values are forced to the exact field width: longer ones are cut,
                            ' shorter ones padded with spaces on the right for C and on the left
                            ' otherwise, so "42" in a width-5 N field becomes "   42".
                            If Vlu.Length > Fld.FldLen Then
                                Vlu = Vlu.Substring(0, Fld.FldLen)
                            ElseIf Vlu.Length < Fld.FldLen Then
                                Dim Blank As String = StrDup(Fld.FldLen - Vlu.Length, " ")
                                Vlu = CStr(IIf(Fld.FldTyp = "C", Vlu & Blank, Blank & Vlu))
                            End If
                            DbfStr = DbfStr & Vlu
                            Exit For
                        End If
                    Next
                Next
                ' This space is the not-deleted flag that LoadDBF strips with Substring(1).
                WriteString(BwrObj, " ", 0, False)
                ' The length argument is the record length without its flag byte.
                WriteString(BwrObj, DbfStr, DbfLen - 1, False)
            Next
            ' End of File
            WriteByte(BwrObj, 26, 1)
            BwrObj.Close()
        End Using
        Return True
    End Function
    ''' <summary>
    ''' Writes a bare HTML table with header cells and one row per line, HTML-encoding names and
    ''' trimmed values, in the system's default encoding.
    ''' </summary>
    Public Function SaveHTML(ByVal DatTbl As DataTable, ByVal FilNam As String) As Boolean
        Using StmWrt As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
            StmWrt.Write("<table>")
            StmWrt.Write("<tr>")
            For ColCnt As Integer = 0 To DatTbl.Columns.Count - 1
                StmWrt.Write("<th>" & System.Net.WebUtility.HtmlEncode(DatTbl.Columns(ColCnt).ColumnName) & "</th>")
            Next
            StmWrt.WriteLine("</tr>")
            For Each Row As DataRow In DatTbl.Rows
                StmWrt.Write("<tr>")
                For ColCnt As Integer = 0 To DatTbl.Columns.Count - 1
                    StmWrt.Write("<td>" & System.Net.WebUtility.HtmlEncode(Row.Item(ColCnt).ToString.Trim) & "</td>")
                Next
                StmWrt.Write("</tr>")
                StmWrt.WriteLine()
            Next
            StmWrt.Write("</table>")
            StmWrt.Close()
        End Using
        Return True
    End Function
    ''' <summary>
    ''' The schema goes beside the data file with an .xsd extension, the pair LoadXML requires.
    ''' </summary>
    Public Function SaveXml(ByVal DatTbl As DataTable, ByVal FilNam As String) As Boolean
        DatTbl.WriteXmlSchema(Path.ChangeExtension(FilNam, ".xsd"))
        DatTbl.WriteXml(FilNam)
        Return True
    End Function
    ''' <summary>
    ''' Returns the table as comma-separated text with a header line, replacing commas in values
    ''' with semicolons but not trimming them; a table with no rows returns only the header line.
    ''' </summary>
    Public Function ToString(ByVal SrcDat As DataTable) As String
        Dim Sb As New StringBuilder
        Dim Hdr As String = ""
        For Each Col As DataColumn In SrcDat.Columns
            Hdr &= IIf(Hdr.IsValid, ",", "") : Hdr &= Col.ColumnName
        Next
        Sb.AppendLine(Hdr)
        If SrcDat.Rows.Count > 0 Then
            For CurRow As Integer = 0 To SrcDat.Rows.Count - 1
                Dim Str As String = ""
                For CurCol As Integer = 0 To SrcDat.Columns.Count - 1
                    Str &= IIf(CurCol > 0, ",", "") : Str &= SrcDat.Rows(CurRow)(CurCol).ToString.Replace(",", ";")
                Next
                Sb.AppendLine(Str)
            Next
        End If
        Return Sb.ToString
    End Function
    ''' <summary>
    ''' Adds the column only when no column of that name exists; an existing one keeps its type even
    ''' when ColTyp differs.
    ''' </summary>
    Public Sub ColumnCheckAdd(ByRef DatTbl As DataTable, ByVal ColNam As String, ByVal ColTyp As Type)
        If Not DatTbl.Columns.Contains(ColNam) Then DatTbl.Columns.Add(ColNam, ColTyp)
    End Sub
    ''' <summary>
    ''' Derives dBase field descriptors from a table: width is the longest cell text in the column,
    ''' Double columns become F with decimals from the longest fractional part, Integer and Long
    ''' become N, and String becomes C.
    ''' </summary>
    Public Function ColumnData(ByRef DatTbl As DataTable) As List(Of DataField)
        Dim FldLst As New List(Of DataField)
        For Each Clm As DataColumn In DatTbl.Columns
            Dim Fld As New DataField
            Fld.FldNam = Clm.ColumnName
            For Each Row As DataRow In DatTbl.Rows
                ' Null cells count as empty text.
                Dim Str As String = Row.Item(Clm).ToString
                Fld.FldLen = Math.Max(Fld.FldLen, Str.Length)
                If Clm.DataType Is GetType(Double) Then
                    If Str.Contains(DecimalCharacter) Then
                        ' The kept part excludes the separator, so "12.345" gives FldDec 3.
                        Dim Sub2 As String = Str.Substring(Str.IndexOf(DecimalCharacter) + 1)
                        Fld.FldDec = Math.Max(Fld.FldDec, Sub2.Length)
                    End If
                    Fld.FldTyp = "F"
                ElseIf Clm.DataType Is GetType(Integer) Then
                    Fld.FldTyp = "N"
                ElseIf Clm.DataType Is GetType(Long) Then
                    Fld.FldTyp = "N"
                ElseIf Clm.DataType Is GetType(String) Then
                    Fld.FldTyp = "C"
                End If
            Next
            ' The type is set inside the row loop, so a column with no rows, or of any other data
            ' type such as Date, falls back to C here, with width 0 when empty.
            If Fld.FldTyp Is Nothing Then Fld.FldTyp = "C"
            FldLst.Add(Fld)
        Next
        Return FldLst
    End Function
    ''' <summary>
    ''' Gathers the DSMW_XDATA values that GetExtended returns for each entity, opened for read, and
    ''' groups them by key regardless of case before FieldAnalyze infers the fields.
    ''' </summary>
    Public Function ExtendedFields(ByVal OidLst As List(Of TD.ObjectId)) As List(Of DataField)
        Dim StrDic As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
        For Each Oid As TD.ObjectId In OidLst
            Dim InpDic As Dictionary(Of String, String) = GetExtended(CType(Oid.GetObject(TD.OpenMode.ForRead), TD.Entity), "DSMW_XDATA")
            For Each Kvp As KeyValuePair(Of String, String) In InpDic
                If StrDic.ContainsKey(Kvp.Key) Then
                    ' The dictionary ignores case, so the uppercased key reaches the same entry;
                    ' the first value of a key is split on commas into the list, while later ones
                    ' are appended whole.
                    Dim Buf As List(Of String) = StrDic.Item(Kvp.Key.ToUpper)
                    Buf.Add(Kvp.Value)
                    StrDic.Item(Kvp.Key.ToUpper) = Buf
                Else
                    StrDic.Add(Kvp.Key, Kvp.Value.ToList(","))
                End If
            Next
        Next
        Return FieldAnalyze(StrDic)
    End Function
    ''' <summary>
    ''' Returns the index of the first column whose uppercased name starts with SrcStr, or -1 when
    ''' none does; SrcStr itself is not uppercased, so a prefix with lowercase letters matches
    ''' nothing.
    ''' </summary>
    Public Function FindColumn(ByVal DatTbl As DataTable, ByVal SrcStr As String) As Integer
        Dim ColPos As Integer = -1
        For ColCnt As Integer = 0 To DatTbl.Columns.Count - 1
            If DatTbl.Columns(ColCnt).ColumnName.ToUpper.StartsWith(SrcStr) Then
                ColPos = ColCnt
                Exit For
            End If
        Next
        Return ColPos
    End Function
    ''' <summary>
    ''' Deletes rows in which every cell renders as empty text, null cells included.
    ''' </summary>
    Public Sub PurgeEmptyRows(ByRef DatTbl As DataTable)
        Dim RemoveLst As New List(Of Integer)()
        For CurRow As Integer = 0 To DatTbl.Rows.Count - 1
            Dim Flag As Boolean = True
            For CurCol As Integer = 0 To DatTbl.Columns.Count - 1
                If Not String.IsNullOrEmpty(DatTbl.Rows(CurRow)(CurCol).ToString()) Then
                    Flag = False
                    Exit For
                End If
            Next
            If Flag Then RemoveLst.Add(CurRow)
        Next
        ' Deleting from the highest index down keeps the remaining collected indexes valid, since
        ' deleting a newly added row removes it at once and shifts the rows after it.
        RemoveLst.Reverse()
        For Each Vlu As Integer In RemoveLst
            DatTbl.Rows(Vlu).Delete()
        Next
    End Sub
End Module
