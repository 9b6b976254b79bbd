' Converts DataTable contents to and from DBF files, comma-separated text, tab-separated clipboard
' text, XML with a sibling XSD, a zipped XML/XSD pair, HTML table fragments and DataGridView
' contents. DataField values carry DBF column layout between the members: DbfFields reads it from
' a file header, FieldAnalyze infers it from lists of strings, and ColumnData derives it from a
' table's column types and row text. SaveDBF needs ColumnData to fix each field's type, width and
' decimals before it writes anything, and LoadDBF and DbfFields read back the same 32-byte header
' and descriptor layout. ExtendedFields gathers extended entity data from drawing objects and
' passes it to FieldAnalyze. LoadData, LoadDBF and LoadXML return False when a required file is
' absent; the other loaders and savers here return True.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports Microsoft.VisualBasic.FileIO

Imports System.IO
Imports System.Text

Imports System.Windows
Imports System.Windows.Forms

Imports Teigha.DatabaseServices


Public Module SupExtDataTable
#Region "Structures"
    ''' <summary>
    ''' One DBF column: FldTyp holds a one-letter code of the kind FieldName decodes, FldLen the
    ''' width in characters and FldDec the count of decimal digits.
    ''' </summary>
    Public Structure DataField
        Public FldNam As String
        Public FldTyp As String
        Public FldLen As Integer
        Public FldDec As Integer
    End Structure
#End Region

#Region "DataTable"
    ''' <summary>
    ''' Reads only the field descriptors from a DBF header and returns an empty list when the file
    ''' does not exist. The field count is the header length \ 32 - 1, because a 32-byte file prefix
    ''' precedes the 32-byte descriptors and the single terminator byte is lost in integer division;
    ''' a header length of 97 gives 97 \ 32 - 1 = 2 fields.
    ''' </summary>
    Public Function DbfFields(DbfFil As String) As List(Of DataField)
        Dim Fld As DataField

        Dim Fls As New List(Of DataField)

        Dim Flds As Integer
        Dim BitNbr As Short

        Dim FilPos As Integer
        Dim LinLen As Short

        If File.Exists(DbfFil) Then

            Using FilStrm = File.Open(DbfFil, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using BinRdr As New BinaryReader(FilStrm)

                    ' Offset 4 steps past the version byte and the three date bytes to reach the
                    ' record count.
                    BinRdr.BaseStream.Seek(4, SeekOrigin.Begin)

                    FilPos = BinRdr.ReadUInt32     'Number of records
                    BitNbr = BinRdr.ReadUInt16     'Length of header structure
                    LinLen = BinRdr.ReadUInt16     'Length for each record
                    ' After the 20 reserved bytes the stream sits at offset 32, the start of the
                    ' first descriptor.
                    BinRdr.BaseStream.Seek(20, SeekOrigin.Current)
                    Flds = BitNbr \ 32 - 1

                    ' Each descriptor takes 11 name bytes, 1 type byte, 4 reserved, 1 length, 1
                    ' decimal count and 14 reserved, 32 bytes in all, so the seeks keep the reader
                    ' aligned on the next descriptor.
                    For k As Integer = 1 To Flds
                        Fld = New DataField
                        Fld.FldNam = SupExtBinary.ReadString(BinRdr, 11, True)
                        Fld.FldTyp = SupExtBinary.ReadString(BinRdr, 1, True)
                        BinRdr.BaseStream.Seek(4, SeekOrigin.Current)
                        Fld.FldLen = BinRdr.ReadByte
                        Fld.FldDec = BinRdr.ReadByte
                        BinRdr.BaseStream.Seek(14, SeekOrigin.Current)
                        Fls.Add(Fld)
                    Next

                    BinRdr.Close()

                End Using
            End Using

        End If

        Return Fls

    End Function
    ''' <summary>
    ''' Infers a DBF field for each dictionary key from its string values. Values that
    ''' SupExtStrings.IsValid rejects are skipped; FldLen is the longest accepted value. With "." as
    ''' the decimal character, values "12" and "3.45" give type "F", length 4 and 2 decimals, while
    ''' "12", "3.456" and "abc" give type "C", length 5 and 0 decimals.
    ''' </summary>
    Public Function FieldAnalyze(StrDic As Dictionary(Of String, List(Of String))) As List(Of DataField)
        Dim DatFld As DataField
        Dim Digits As String

        Dim DblFlg As Boolean
        Dim ValFlg As Boolean      'Any valid entries captured

        Dim DatFldLst As New List(Of DataField)

        For Each KvpStr As KeyValuePair(Of String, List(Of String)) In StrDic
            Digits = ""
            ' ValFlg only turns False on a non-numeric value, so a key whose values are all
            ' rejected ends as "N" with length 0.
            ValFlg = True
            DblFlg = False
            DatFld = New DataField
            DatFld.FldNam = KvpStr.Key
            'Character
            For Each TxtStr As String In KvpStr.Value
                If SupExtStrings.IsValid(TxtStr) Then
                    DatFld.FldLen = Math.Max(DatFld.FldLen, TxtStr.Length)
                    If IsNumeric(TxtStr) Then
                        If TxtStr.Contains(SupGenSystem.DecimalCharacter) Then
                            ' Only the digits after the first decimal character count, so "3.456"
                            ' contributes 3 to FldDec.
                            Digits = TxtStr.Substring(TxtStr.IndexOf(SupGenSystem.DecimalCharacter) + 1)
                            DatFld.FldDec = Math.Max(DatFld.FldDec, Digits.Length)
                            DblFlg = True

                        End If

                    Else
                        ValFlg = False

                    End If

                End If

            Next

            If Not ValFlg Then
                DatFld.FldTyp = "C"
                ' Decimals gathered from numeric entries are dropped once any entry forces a
                ' character field.
                DatFld.FldDec = 0

            Else
                DatFld.FldTyp = CStr(IIf(DblFlg, "F", "N"))

            End If

            DatFldLst.Add(DatFld)

        Next

        Return DatFldLst

    End Function
    ''' <summary>
    ''' Unknown codes fall through the Select and return an empty string.
    ''' </summary>
    Public Function FieldName(FldCod As String)
        Dim FldNam As String = ""

        Select Case FldCod
            Case "C"
                FldNam = "Character"
            Case "D"
                FldNam = "Date"
            Case "F"
                FldNam = "Floating"
            Case "L"
                FldNam = "Logical"
            Case "M"
                FldNam = "Memo"
            Case "N"
                FldNam = "Numeric"

        End Select

        Return FldNam

    End Function
    ''' <summary>
    ''' Reads clipboard text as rows split on carriage returns and cells split on tabs. The first
    ''' row names String columns that are added to the existing table, so a header name already
    ''' present, or repeated in the header, makes Columns.Add raise an exception. The remaining rows
    ''' become data rows. The function returns True even when the clipboard holds no text.
    ''' </summary>
    Public Function LoadClip(ByRef DatTbl As DataTable) As Boolean
        Dim RowDat() As String
        Dim SrcVal As String
        Dim CpyStr As String
        Dim ColVal As String

        Dim DatRow As DataRow

        Dim LimVal As Integer
        Dim MaxCol As Integer

        Dim ColLst As List(Of String)

        Dim RowNbr As Integer
        Dim ColNbr As Integer

        Dim StrArr() As String      'Master string array
        Dim ColArr() As String      'Column data

        If My.Computer.Clipboard.ContainsText Then
            'Line break separator - CHR(13)
            'Column break separator - CHR(09)
            'The maximum number of columns
            MaxCol = 0
            'Get the source string
            CpyStr = My.Computer.Clipboard.GetText
            'Handle the last row with terminating carriage return and line feed
            If CpyStr.EndsWith(vbCrLf) Then CpyStr = CpyStr.Substring(0, CpyStr.Length - 2)
            'Split the source on the carriage returns
            StrArr = CpyStr.Split(CChar(vbCr))
            'Length of the result array
            LimVal = StrArr.Length
            'Run thru the array to find the maximum column length
            'for the entire selection
            For RowNbr = 0 To LimVal - 1
                ColArr = StrArr(RowNbr).Split(CChar(vbTab))
                ' MaxCol is the cell count of the widest row; rows of 3, 5 and 4 cells give 5.
                MaxCol = Math.Max(MaxCol, ColArr.Length)

            Next
            'Prepare the columns
            'Source array
            RowDat = StrArr(0).Split(CChar(vbTab))
            'Create the characters to be omitted in the column name
            ColLst = New List(Of String) From {"<", ">", "\", "/", Chr(34), ":", ";", "?", "*", "|", ",", "=", "`"}
            For Each ColVal In RowDat
                ' Splitting CRLF text on CR alone leaves the LF at the start of the next piece, so
                ' it is removed from names here and from cells below.
                ColVal = ColVal.Replace(vbLf, "")
                For Each SrcVal In ColLst
                    ColVal = ColVal.Replace(SrcVal, "")

                Next
                DatTbl.Columns.Add(ColVal, GetType(String))

            Next
            ' Rows wider than the header get unnamed columns up to the widest row.
            Do While DatTbl.Columns.Count < MaxCol
                DatTbl.Columns.Add()
            Loop
            'Run thru the other rows
            For RowNbr = 1 To LimVal - 1
                'Source array
                ColArr = StrArr(RowNbr).Split(CChar(vbTab))
                'Add the new row
                DatRow = DatTbl.Rows.Add

                ' Cells are set by position, so a row with fewer cells than MaxCol keeps DBNull in
                ' its trailing columns.
                For ColNbr = 0 To ColArr.Length - 1
                    'There have been cases where a line feed has been appended
                    If ColArr(ColNbr).StartsWith(vbLf) Then ColArr(ColNbr) = ColArr(ColNbr).Substring(1)
                    'Only remove the double quotes if BOTH double quotes are present
                    If ColArr(ColNbr).StartsWith(Chr(34)) And ColArr(ColNbr).EndsWith(Chr(34)) Then
                        ' A quoted "abc" becomes abc; doubled quotes inside the value are left as
                        ' they are.
                        ColArr(ColNbr) = ColArr(ColNbr).Substring(1, ColArr(ColNbr).Length - 2)
                    End If

                    DatRow(ColNbr) = ColArr(ColNbr).Replace(vbLf, "")

                Next

            Next
            'Guarantee that the table is provided with a name
            If SupExtStrings.IsInvalid(DatTbl.TableName) Then
                DatTbl.TableName = "Clipboard"
            End If

        End If

        Return True

    End Function
    ''' <summary>
    ''' Extension that reads a CSV with quoted fields and trimmed whitespace. The first record
    ''' supplies String column names only when the table has no columns yet; otherwise every record,
    ''' the first included, is data. Fields past the last column are dropped and missing trailing
    ''' fields stay DBNull. A file named parts.csv names the table "parts".
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function LoadCSV(DatTbl As DataTable, FilNam As String) As Boolean
        DatTbl.TableName = Path.GetFileNameWithoutExtension(FilNam)

        Using CsvRdr As New TextFieldParser(FilNam)
            With CsvRdr
                .TextFieldType = FieldType.Delimited
                .SetDelimiters(",")
                .HasFieldsEnclosedInQuotes = True
                .TrimWhiteSpace = True

                While Not CsvRdr.EndOfData
                    Dim Fields = CsvRdr.ReadFields
                    'Add a column name
                    If DatTbl.Columns.Count = 0 Then
                        For Each ColumnHeader In Fields
                            DatTbl.Columns.Add(ColumnHeader, GetType(String))
                        Next

                    Else
                        Dim NewRow = DatTbl.NewRow
                        For Idx As Integer = 0 To DatTbl.Columns.Count - 1
                            If Idx < Fields.Length Then
                                NewRow(Idx) = Fields(Idx)
                            End If
                        Next

                        DatTbl.Rows.Add(NewRow)

                    End If

                End While

                CsvRdr.Close()

            End With

        End Using

        Return True

    End Function
    ''' <summary>
    ''' Reverses SaveData: it unpacks the zip into a temp folder named from DateTimeKey and loads
    ''' datafile.xsd, then datafile.xml. It returns True only when both files were present. The
    ''' Finally removes the temp folder even when unpacking or reading throws.
    ''' </summary>
    Public Function LoadData(ByRef DatTbl As DataTable, FilNam As String) As Boolean
        Dim TmpFol As String
        Dim DatPth As String
        Dim XsdPth As String

        Dim DatFlg As Boolean = False

        If File.Exists(FilNam) Then
            'Create the temp folder
            TmpFol = Path.GetTempPath & DateTimeKey(Nothing)
            Directory.CreateDirectory(TmpFol)

            Try
            'Unpack the zip folder in the temp folder
            GenCompression.DecompressZip(FilNam, TmpFol)

            XsdPth = TmpFol & "/datafile.xsd"
            DatPth = TmpFol & "/datafile.xml"

            If File.Exists(XsdPth) Then
                If File.Exists(DatPth) Then
                    ' The schema is read first so the table has its columns and types before
                    ' ReadXml fills the rows.
                    DatTbl.ReadXmlSchema(XsdPth)
                    DatTbl.ReadXml(DatPth)

                    DatFlg = True

                End If

            End If
            Finally
                Directory.Delete(TmpFol, True)
            End Try

        End If

        Return DatFlg

    End Function
    ''' <summary>
    ''' Replaces the table's columns and rows with a DBF file's contents. C fields become String
    ''' with MaxLength set to the width, D DateTime, L Boolean; N and F become Double when they have
    ''' decimals, Long when wider than 5 and Integer otherwise, so N 10,2 is Double, N 8 is Long and
    ''' N 4 is Integer. A field of any other type gets no column but stays in FldLst, so its width
    ''' is still consumed when records are sliced.
    ''' </summary>
    Public Function LoadDBF(ByRef DatTbl As DataTable, FilNam As String) As Boolean
        Dim Flds As Integer
        Dim hdrLen As Short

        Dim RecLen As Short
        Dim RecNbr As Integer

        Dim FldLen As Byte
        Dim ChrPos As Integer

        Dim FldNam As String
        Dim FldTyp As String
        Dim FldDec As Byte

        Dim NewDbf As DataRow
        Dim CurFld As DataColumn

        Dim StrVal As String
        Dim FldVal As String

        Dim FldLst As Dictionary(Of String, Integer)
        Dim DatFlg As Boolean = False

        If File.Exists(FilNam) Then
            'DBF v.4
            Using DbfRdr As New BinaryReader(New FileStream(FilNam, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                'Clear out the existing values
                DatTbl.Rows.Clear()
                ' FldLst pairs each field name with its width and drives the slicing of every
                ' record; a repeated field name would make its Add raise an exception.
                DatTbl.Columns.Clear()
                FldLst = New Dictionary(Of String, Integer)

                'File type

                'Last update (YY-MM-DD
                'Literal
                DbfRdr.BaseStream.Seek(4, SeekOrigin.Begin)
                'Number of records in file
                RecNbr = DbfRdr.ReadUInt32
                'Length of header structure
                hdrLen = DbfRdr.ReadUInt16
                'Length of record
                RecLen = DbfRdr.ReadUInt16
                'Reserved
                DbfRdr.BaseStream.Seek(20, SeekOrigin.Current)

                'Number of fields
                Flds = hdrLen \ 32 - 1
                'Extract the field structure
                For k As Integer = 1 To Flds
                    FldNam = SupExtBinary.ReadString(DbfRdr, 11, True)           'Dbf name
                    FldTyp = SupExtBinary.ReadString(DbfRdr, 1, True)           'Dbf type
                    'Reserved
                    DbfRdr.BaseStream.Seek(4, SeekOrigin.Current)
                    'Field length in binary (the number of characters in the field
                    FldLen = DbfRdr.ReadByte
                    'Field decimal count in binary
                    FldDec = DbfRdr.ReadByte
                    'Reserved
                    DbfRdr.BaseStream.Seek(14, SeekOrigin.Current)
                    'Add column to the datatable based on key
                    Select Case FldTyp
                        Case "C"
                            DatTbl.Columns.Add(FldNam, GetType(String))
                            DatTbl.Columns.Item(FldNam).MaxLength = FldLen

                        Case "D"
                            DatTbl.Columns.Add(FldNam, GetType(DateTime))

                        Case "L"
                            DatTbl.Columns.Add(FldNam, GetType(Boolean))

                        Case "N", "F"
                            If FldDec > 0 Then
                                DatTbl.Columns.Add(FldNam, GetType(Double))

                            ElseIf FldLen > 5 Then
                                DatTbl.Columns.Add(FldNam, GetType(Long))

                            Else
                                DatTbl.Columns.Add(FldNam, GetType(Integer))

                            End If

                    End Select
                    'Add both the name and length
                    FldLst.Add(FldNam, FldLen)

                Next

                ' Steps over the terminator byte after the last descriptor, which places the
                ' reader on the first record.
                DbfRdr.BaseStream.Seek(1, SeekOrigin.Current)

                'Populate the datatable
                For RowNbr As Integer = 1 To RecNbr
                    NewDbf = DatTbl.Rows.Add
                    ' The first character of each record is the deletion flag; it is removed
                    ' without being inspected, so every record becomes a row.
                    StrVal = SupExtBinary.ReadString(DbfRdr, RecLen, False).Substring(1)

                    ChrPos = 0
                    For Each FldKvp In FldLst
                        CurFld = DatTbl.Columns.Item(FldKvp.Key)
                        ' Fields are sliced by cumulative width in the order FldLst yields them;
                        ' widths 10 and 8 take characters 0 to 9 and 10 to 17 of the flag-stripped
                        ' record.
                        FldVal = StrVal.Substring(ChrPos, FldKvp.Value)
                        'Dbf's are notorious for carrying unusual characters
                        FldVal = FldVal.Replace(ControlChars.NullChar, " ").Replace(ControlChars.Lf, " ").Trim
                        ' A blank value leaves the cell DBNull, and a field without a column is
                        ' skipped; numeric text is stored as a string for the DataTable to convert
                        ' to the column type.
                        If SupExtStrings.IsValid(FldVal) AndAlso CurFld IsNot Nothing Then
                            If CurFld.DataType Is GetType(Boolean) Then
                                NewDbf.Item(FldKvp.Key) = SupExtStrings.ToBoolean(FldVal)

                            ElseIf CurFld.DataType Is GetType(DateTime) Then
                                NewDbf.Item(FldKvp.Key) = SupExtDateTime.StringDate(FldVal)

                            Else
                                NewDbf.Item(FldKvp.Key) = FldVal.Trim

                            End If

                        End If

                        ChrPos += FldKvp.Value

                    Next


                Next

                DbfRdr.Close()

            End Using

            ' The table is named after the file without its extension.
            DatTbl.TableName = Path.GetFileNameWithoutExtension(FilNam)
            DatFlg = True

        End If

        Return DatFlg

    End Function
    ''' <summary>
    ''' Builds a new table from a grid and replaces the caller's reference with it. A column whose
    ''' Tag is exactly "Integer", "String", "Double" or "Long" takes that type; any other column has
    ''' its type inferred from its cells.
    ''' </summary>
    Public Function LoadGrid(ByRef DatTbl As DataTable, SrcGrd As DataGridView) As Boolean
        'The specific columns
        Dim TmpDat As New DataTable
        Dim ColChk As Integer
        Dim ColTyp As New List(Of String) From {"Integer", "String", "Double", "Long"}

        'Loop variables
        Dim RowVal As DataRow
        Dim CelStr As String
        Dim CelObj As Object

        Dim IntFlg As Boolean
        Dim DblFlg As Boolean
        Dim ColFmt As String

        ' The blank entry row is left out; 5 visible rows with AllowUserToAddRows on give 4 data
        ' rows.
        ColChk = CInt(IIf(SrcGrd.AllowUserToAddRows, SrcGrd.RowCount - 1, SrcGrd.RowCount))

        For Each DstCol As DataGridViewColumn In SrcGrd.Columns
            'Guarantee that the code is one of the above
            ColFmt = ""

            If DstCol.Tag IsNot Nothing Then
                ' The match is case-sensitive, so a Tag of "integer" falls back to inference.
                If ColTyp.Contains(DstCol.Tag.ToString) Then
                    ColFmt = CStr(DstCol.Tag)

                End If

            End If

            If ColFmt = "" Then
                IntFlg = True
                DblFlg = False

                ' Empty cells are ignored. A non-empty non-numeric cell makes the column String. A
                ' numeric cell with a decimal separator makes it Double. Otherwise the column is
                ' Long, which also covers a column with every cell empty.
                For RowNbr As Integer = 0 To ColChk - 1
                    'Assume the string value
                    CelStr = ""
                    CelObj = SrcGrd.Item(DstCol.Name, RowNbr).Value
                    If CelObj IsNot Nothing AndAlso Not IsDBNull(CelObj) Then
                        CelStr = CStr(CelObj)

                    End If
                    'There must be one numeric value to evaluate the column
                    If IsNumeric(CelStr) Then
                        If CelStr.Contains(SupGenSystem.DecimalCharacter) Then
                            DblFlg = True

                        End If

                    Else
                        If SupExtStrings.IsValid(CelStr) Then
                            IntFlg = False
                            Exit For

                        End If

                    End If

                Next
                'Default will ALWAYS be a string
                If Not IntFlg Then
                    ColFmt = "String"

                Else
                    If DblFlg Then
                        ColFmt = "Double"
                    Else
                        ColFmt = "Long"

                    End If

                End If

            End If

            ' ColFmt always holds one of the four names here, so every grid column gets exactly
            ' one table column in the same order, and the data loop below can pair them by index.
            Select Case ColFmt
                Case "Double"
                    TmpDat.Columns.Add(DstCol.Name, GetType(Double))

                Case "Integer"
                    TmpDat.Columns.Add(DstCol.Name, GetType(Integer))

                Case "Long"
                    TmpDat.Columns.Add(DstCol.Name, GetType(Long))

                Case "String"
                    TmpDat.Columns.Add(DstCol.Name, GetType(String))

            End Select

        Next

        'Now add the data
        If ColChk > 0 Then
            For RowCnt As Integer = 0 To ColChk - 1
                RowVal = TmpDat.NewRow
                For ColCnt As Integer = 0 To SrcGrd.ColumnCount - 1
                    'Assume the string value
                    CelStr = ""
                    CelObj = SrcGrd.Item(ColCnt, RowCnt).Value
                    If CelObj IsNot Nothing AndAlso Not IsDBNull(CelObj) Then
                        ' Numeric columns are left DBNull for cells that fail IsNumeric, while
                        ' String columns receive an empty string for empty cells.
                        CelStr = CType(CelObj, String)

                    End If
                    'The destination is defined
                    If ReferenceEquals(TmpDat.Columns(ColCnt).DataType, GetType(Double)) Then
                        If IsNumeric(CelStr) Then RowVal(ColCnt) = CDbl(CelStr)

                    ElseIf ReferenceEquals(TmpDat.Columns(ColCnt).DataType, GetType(Integer)) Then
                        If IsNumeric(CelStr) Then RowVal(ColCnt) = CInt(CelStr)

                    ElseIf ReferenceEquals(TmpDat.Columns(ColCnt).DataType, GetType(Long)) Then
                        If IsNumeric(CelStr) Then RowVal(ColCnt) = CDbl(CelStr)

                    ElseIf ReferenceEquals(TmpDat.Columns(ColCnt).DataType, GetType(String)) Then
                        RowVal(ColCnt) = CelStr

                    End If

                Next

                TmpDat.Rows.Add(RowVal)

            Next

        End If

        ' Because DatTbl is ByRef, the caller now holds TmpDat and its previous table is no longer
        ' referenced through this argument.
        DatTbl = TmpDat

        Return True

    End Function
    ''' <summary>
    ''' Loads data only when the file and its namesake with the .xsd extension both exist, the pair
    ''' SaveXml writes; data.xml needs data.xsd.
    ''' </summary>
    Public Function LoadXML(ByRef DatTbl As DataTable, FilNam As String) As Boolean
        Dim XsdNam As String

        Dim DatFlg As Boolean = False

        If File.Exists(FilNam) Then
            'Get the accompanying XSD name
            XsdNam = Path.ChangeExtension(FilNam, ".xsd")
            'Both files MUST be present
            If File.Exists(XsdNam) Then
                'Read in the data
                DatTbl.ReadXmlSchema(XsdNam)
                DatTbl.ReadXml(FilNam)
                DatFlg = True

            End If

        End If

        Return DatFlg

    End Function
    ''' <summary>
    ''' Puts the table on the clipboard as tab-separated lines, column names first, in the layout
    ''' LoadClip reads. Values are written with their string form, so DBNull becomes empty; tabs or
    ''' line breaks inside a value are not escaped and would split cells when the text is read back.
    ''' </summary>
    Public Function SaveClip(DatTbl As DataTable) As Boolean
        Dim FinStr As New StringBuilder
        Dim DatRow As DataRow

        For ColNbr As Integer = 0 To DatTbl.Columns.Count - 1
            FinStr.Append(DatTbl.Columns(ColNbr).ColumnName)
            FinStr.Append(IIf(ColNbr < DatTbl.Columns.Count - 1, vbTab, ""))

        Next
        'Complete the first line
        FinStr.AppendLine()

        For Each DatRow In DatTbl.Rows
            For ColNbr As Integer = 0 To DatTbl.Columns.Count - 1
                FinStr.Append(DatRow(ColNbr))
                FinStr.Append(IIf(ColNbr < DatTbl.Columns.Count - 1, vbTab, ""))

            Next
            'Complete the line
            FinStr.AppendLine()

        Next
        'Save the result to the clipboard
        Clipboard.Clear()
        Clipboard.SetText(FinStr.ToString)

        Return True

    End Function
    ''' <summary>
    ''' Writes UTF-8 with a byte-order mark, which LoadCSV reads back. Values are not quoted.
    ''' </summary>
    Public Function SaveCSV(DatTbl As DataTable, FilNam As String) As Boolean
        'Open the text file to receive the data
        Using GenWrt As New StreamWriter(FilNam, False, Encoding.UTF8)
            'Establish the header
            For ColNbr As Integer = 0 To DatTbl.Columns.Count - 1
                ' Header names are written unchanged, while data values have commas replaced
                ' below.
                GenWrt.Write(DatTbl.Columns(ColNbr).ColumnName)
                GenWrt.Write(CStr(IIf(ColNbr < DatTbl.Columns.Count - 1, ",", "")))

            Next
            'Complete the first line
            GenWrt.WriteLine()
            'Output the datalines
            For Each itmVal As DataRow In DatTbl.Rows
                For ColNbr As Integer = 0 To DatTbl.Columns.Count - 1
                    ' Replacing commas with semicolons keeps each value a single field without
                    ' quoting; "1,5" is written as 1;5.
                    GenWrt.Write(itmVal(ColNbr).ToString.Replace(",", ";").Trim)
                    GenWrt.Write(CStr(IIf(ColNbr < DatTbl.Columns.Count - 1, ",", "")))

                Next
                'Complete the line
                GenWrt.WriteLine()

            Next

            GenWrt.Close()

        End Using

        Return True

    End Function
    ''' <summary>
    ''' Writes the schema and data as datafile.xsd and datafile.xml in a temp folder named from
    ''' DateTimeKey, then compresses that folder to FilNam in the layout LoadData expects.
    ''' WriteXmlSchema needs a non-empty TableName; LoadClip, LoadCSV and LoadDBF each set one.
    ''' </summary>
    Public Function SaveData(DatTbl As DataTable, FilNam As String) As Boolean
        Dim TmpFol As String
        Dim XsdPth As String
        Dim DatPth As String

        'Create the temp folder
        TmpFol = Path.GetTempPath & DateTimeKey(Nothing)
        Directory.CreateDirectory(TmpFol)
        'Files to contain the schema and table
        XsdPth = TmpFol & "/datafile.xsd"
        DatPth = TmpFol & "/datafile.xml"
        'Write the data
        DatTbl.WriteXmlSchema(XsdPth)
        DatTbl.WriteXml(DatPth)
        'Compress as a ziparchive
        GenCompression.CompressZip(TmpFol, FilNam)
        'Delete the temp folder
        Directory.Delete(TmpFol, True)

        Return True

    End Function
    ''' <summary>
    ''' Writes a DBF whose layout comes from ColumnData: header, field descriptors, a 0x0D
    ''' terminator, one record per row and a closing marker. Two fields of width 10 and 6 give a
    ''' header length of 2 * 32 + 33 = 97 and a record length of 17, and LoadDBF recovers the field
    ''' count as 97 \ 32 - 1 = 2.
    ''' </summary>
    Public Function SaveDBF(DatTbl As DataTable, FilNam As String) As Boolean
        Dim DbfFld As List(Of DataField) = ColumnData(DatTbl)

        Using BinWrt As New BinaryWriter(File.Open(FilNam, FileMode.Create))
            'Version number
            SupExtBinary.WriteByte(BinWrt, 3, 1)
            'YY-MM-DD
            SupExtBinary.WriteString(BinWrt, Chr("&H75"), 0, False)
            SupExtBinary.WriteString(BinWrt, Chr("&H08"), 0, False)
            SupExtBinary.WriteString(BinWrt, Chr("&H1D"), 0, False)
            'Number of records
            SupExtBinary.WriteInt32(BinWrt, DatTbl.Rows.Count, 1)
            'Length of header structure - number of fields * 32 + 33
            SupExtBinary.WriteInt16(BinWrt, DatTbl.Columns.Count * 32 + 33, 1)
            'Length of each record - add 1 to the total
            Dim FldTot As Integer = 0
            For Each Fld As DataField In DbfFld
                ' The sum of field widths plus the one-byte deletion flag gives the record length.
                FldTot += Fld.FldLen

            Next
            FldTot += 1
            SupExtBinary.WriteInt16(BinWrt, FldTot, 1)
            'Reserved
            SupExtBinary.WriteByte(BinWrt, 0, 20)

            For Each Fld As DataField In DbfFld
                ' Names are NUL-padded or cut to 11 bytes.
                SupExtBinary.WriteString(BinWrt, Fld.FldNam.PadRight(11, ControlChars.NullChar).Substring(0, 11), 0, False)
                SupExtBinary.WriteString(BinWrt, Fld.FldTyp.Substring(0, 1), 0, False)
                SupExtBinary.WriteByte(BinWrt, 0, 4)
                SupExtBinary.WriteByte(BinWrt, Fld.FldLen, 1)
                SupExtBinary.WriteByte(BinWrt, Fld.FldDec, 1)
                SupExtBinary.WriteByte(BinWrt, 0, 14)

            Next

            SupExtBinary.WriteString(BinWrt, Chr("&H0D"), 0, False)
            'Write the data
            For Each DbfRow As DataRow In DatTbl.Rows
                Dim CurRow As String = ""
                For Each iCol As DataColumn In DatTbl.Columns
                    ' Columns are matched to fields by case-insensitive name; ColumnData builds
                    ' one field per column, so a match is found and the loop exits at the first
                    ' one.
                    For Each Fld As DataField In DbfFld
                        If iCol.ColumnName.ToUpper = Fld.FldNam.ToUpper Then
                            Dim RowVal As String = ""
                            ' FmtStr is used only for non-null values of numeric fields with
                            ' decimals.
                            Dim FmtStr As String = CStr(FormatStr(Fld.FldDec, False))
                            Select Case Fld.FldTyp
                                Case "C"
                                    RowVal = DbfRow(iCol.ColumnName).ToString.Trim
                                Case "N", "F"
                                    ' Integers and DBNull use ToString; DBNull gives an empty
                                    ' string, which the padding below turns into spaces.
                                    If Fld.FldDec = 0 OrElse IsDBNull(DbfRow(iCol.ColumnName)) Then
                                        RowVal = DbfRow(iCol.ColumnName).ToString

                                    Else
                                        Dim Val As Double = CDbl(DbfRow(iCol.ColumnName))
                                        RowVal = Val.ToString(FmtStr)

                                    End If

                                Case Else
                                    RowVal = DbfRow(iCol.ColumnName).ToString.Trim

                            End Select
                            'This will work for all variable but space padded for numbers
                            If RowVal.Length > Fld.FldLen Then
                                RowVal = RowVal.Substring(0, Fld.FldLen)

                            ElseIf RowVal.Length < Fld.FldLen Then
                                Dim SpcStr As String = StrDup(Fld.FldLen - RowVal.Length, " "c)
                                RowVal = CStr(IIf(Fld.FldTyp = "C", RowVal & SpcStr, SpcStr & RowVal))

                            End If

                            CurRow += RowVal

                            Exit For

                        End If

                    Next

                Next
                'Data items MUST begin with a space
                SupExtBinary.WriteString(BinWrt, " ", 0, False)
                'Only write for columns that have been identified
                SupExtBinary.WriteString(BinWrt, CurRow, FldTot - 1, False)

            Next
            'Terminate the file with the end-of-file marker
            SupExtBinary.WriteByte(BinWrt, &H1A, 1)

            BinWrt.Close()

        End Using

        Return True

    End Function
    ''' <summary>
    ''' Writes a bare table fragment in the system default encoding. Values are trimmed and
    ''' HTML-encoded.
    ''' </summary>
    Public Function SaveHTML(DatTbl As DataTable, FilNam As String) As Boolean
        'Open the text file to receive the data
        Using HtmWrt As New StreamWriter(FilNam, False, Encoding.Default)
            'Begin the table
            HtmWrt.Write("<table>")
            'Establish the header
            For ColNbr As Integer = 0 To DatTbl.Columns.Count - 1
                HtmWrt.Write("<th>" & System.Net.WebUtility.HtmlEncode(DatTbl.Columns(ColNbr).ColumnName) & "</th>")

            Next
            'Output the datalines
            For Each itmVal As DataRow In DatTbl.Rows
                HtmWrt.Write("<tr>")
                For ColNbr As Integer = 0 To DatTbl.Columns.Count - 1
                    HtmWrt.Write("<td>" & System.Net.WebUtility.HtmlEncode(itmVal(ColNbr).ToString.Trim) & "</td>")

                Next
                HtmWrt.Write("</tr>")
                'Complete the line
                HtmWrt.WriteLine()

            Next
            'End the table
            HtmWrt.Write("</table>")

            HtmWrt.Close()

        End Using

        Return True

    End Function
    Public Function SaveXml(DatTbl As DataTable, FilNam As String) As Boolean
        'Write the schema
        DatTbl.WriteXmlSchema(Path.ChangeExtension(FilNam, ".xsd"))
        'Write the data
        DatTbl.WriteXml(FilNam)

        Return True

    End Function
    ''' <summary>
    ''' Renders the table as comma-separated text: a header line of column names, then one line per
    ''' row with commas in values replaced by semicolons. A table with no columns still yields one
    ''' empty line.
    ''' </summary>
    Public Function ToString(SrcDat As DataTable) As String
        Dim FirLin As New StringBuilder
        Dim DtaStr As String = ""

        For Each dtaCol As DataColumn In SrcDat.Columns
            DtaStr &= CStr(IIf(SupExtStrings.IsValid(DtaStr), ",", "")) & dtaCol.ColumnName
        Next
        FirLin.AppendLine(DtaStr)

        If SrcDat.Rows.Count > 0 Then
            For RowNbr As Integer = 0 To SrcDat.Rows.Count - 1
                DtaStr = ""

                For ColNbr As Integer = 0 To SrcDat.Columns.Count - 1
                    DtaStr &= CStr(IIf(ColNbr > 0, ",", "")) & SrcDat.Rows(RowNbr).Item(ColNbr).ToString.Replace(",", ";")

                Next

                FirLin.AppendLine(DtaStr)

            Next
        End If

        Return FirLin.ToString

    End Function
#End Region

#Region "DataTable Support"
    ''' <summary>
    ''' An existing column with the name keeps its current type even when ColTyp differs.
    ''' </summary>
    Public Sub ColumnCheckAdd(ByRef DatTbl As DataTable, ColNam As String, ColTyp As Type)
        If Not DatTbl.Columns.Contains(ColNam) Then DatTbl.Columns.Add(ColNam, ColTyp)

    End Sub
    ''' <summary>
    ''' FldLen is the longest string form in the column. A table with no rows, or a column of
    ''' another type, gets FldTyp "C".
    ''' </summary>
    Public Function ColumnData(ByRef DatTbl As DataTable) As List(Of DataField)
        Dim curRow As DataRow
        Dim Fld As DataField
        Dim Flds As New List(Of DataField)
        Dim SrcStr As String
        Dim Digits As String

        For Each dc As DataColumn In DatTbl.Columns
            Fld = New DataField
            Fld.FldNam = dc.ColumnName

            For Each curRow In DatTbl.Rows
                'Must be processed a string
                SrcStr = curRow(dc).ToString
                Fld.FldLen = Math.Max(Fld.FldLen, SrcStr.Length)
                ' FldTyp is set inside the row loop, so the types chosen here apply only when the
                ' table has rows. Double values 1.5 and 2.125 give FldDec 3 and FldLen 5.
                If ReferenceEquals(dc.DataType, GetType(Double)) Then
                    If SrcStr.Contains(SupGenSystem.DecimalCharacter) Then
                        Digits = SrcStr.Substring(SrcStr.IndexOf(SupGenSystem.DecimalCharacter) + 1)
                        Fld.FldDec = Math.Max(Fld.FldDec, Digits.Length)

                    End If

                    Fld.FldTyp = "F"

                ElseIf ReferenceEquals(dc.DataType, GetType(Integer)) Then
                    Fld.FldTyp = "N"

                ElseIf ReferenceEquals(dc.DataType, GetType(Long)) Then
                    Fld.FldTyp = "N"

                ElseIf ReferenceEquals(dc.DataType, GetType(String)) Then
                    Fld.FldTyp = "C"

                End If

            Next
            If Fld.FldTyp Is Nothing Then Fld.FldTyp = "C"

            Flds.Add(Fld)

        Next

        Return Flds

    End Function
    ''' <summary>
    ''' Reads the extended data stored under "DSMW_XDATA" on each object, groups the values by key
    ''' ignoring case, and hands the lists to FieldAnalyze. The first value seen for a key is passed
    ''' through SupExtStrings.ToList with a comma separator, while later values are appended whole.
    ''' </summary>
    Public Function ExtendedFields(OidLst As List(Of ObjectId)) As List(Of DataField)
        Dim ValDic As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
        Dim EntDat As Entity
        Dim ExtDat As Dictionary(Of String, String)
        Dim StrLst As List(Of String)

        For Each Oid As ObjectId In OidLst
            EntDat = CType(Oid.GetObject(OpenMode.ForRead), Entity)
            ExtDat = SupExtEntity.GetExtended(EntDat, "DSMW_XDATA")

            For Each ExtKey As KeyValuePair(Of String, String) In ExtDat
                If ValDic.ContainsKey(ExtKey.Key) Then
                    ' The dictionary ignores case, so the upper-cased key finds the entry whatever
                    ' case it was first added in; the stored key keeps its first spelling, which
                    ' becomes the field name.
                    StrLst = ValDic(ExtKey.Key.ToUpper)
                    StrLst.Add(ExtKey.Value)
                    ValDic(ExtKey.Key.ToUpper) = StrLst

                Else
                    ValDic.Add(ExtKey.Key, SupExtStrings.ToList(ExtKey.Value, ","))

                End If

            Next
        Next

        Return FieldAnalyze(ValDic)

    End Function
    ''' <summary>
    ''' Returns the index of the first column whose upper-cased name starts with SrcStr, or -1. Only
    ''' the column name is upper-cased, so "DESC" matches a column named Description but "desc" does
    ''' not; an empty SrcStr matches column 0 whenever there is one.
    ''' </summary>
    Public Function FindColumn(DatTbl As DataTable, SrcStr As String) As Integer
        Dim FndCol As Integer = -1

        Dim CmpTbl As String

        For ColIdx As Integer = 0 To DatTbl.Columns.Count - 1
            CmpTbl = DatTbl.Columns(ColIdx).ColumnName.ToUpper
            If CmpTbl.StartsWith(SrcStr) Then
                FndCol = ColIdx
                Exit For

            End If

        Next

        Return FndCol

    End Function
    ''' <summary>
    ''' A row counts as empty when every cell's string form is empty, DBNull included; a cell
    ''' holding only spaces counts as content. Empty rows are marked with Delete.
    ''' </summary>
    Public Sub PurgeEmptyRows(ByRef DatTbl As DataTable)
        'Store the indexes to delete
        Dim DelIdx As New List(Of Integer)
        'Find and purge the rows
        Dim EmptyRow As Boolean

        For RowIdx As Integer = 0 To DatTbl.Rows.Count - 1
            EmptyRow = True
            'Determine if all columns are empty
            For ColIdx As Integer = 0 To DatTbl.Columns.Count - 1
                If Not String.IsNullOrEmpty(DatTbl.Rows(RowIdx).Item(ColIdx).ToString) Then
                    EmptyRow = False
                    Exit For

                End If

            Next

            If EmptyRow Then
                DelIdx.Add(RowIdx)

            End If

        Next
        'Need to start from the bottom up to protect the deletion index
        DelIdx.Reverse()

        For Each DelVal In DelIdx
            ' Delete removes a row at once if it was added since the last AcceptChanges, shifting
            ' later indexes, so deleting from the highest index down keeps each stored index
            ' pointing at the intended row.
            DatTbl.Rows(DelVal).Delete()
        Next

    End Sub
#End Region

End Module
