' Stand-in for the product's database helper (dsdbsjet.exe): it reads comma-delimited text tables (.csv);
' other formats (.mdb, .xls, .dbf) need the Windows Jet engine, so for them it prints and writes nothing.
Imports System.Data
Imports System.IO

Friend Module DbsJet

    ''' /GetTables "file" | /GetFields "file" "table" | /GetAllData "file" "table" "outfile" | /GetDataTable "file" "table" "xsd" "xml"
    Function Main(args As String()) As Integer
        If args.Length < 2 Then Return 1
        Dim rows = ReadCsv(args(1), If(args.Length > 2, args(2), Nothing))
        If rows Is Nothing Then Return 1
        Select Case args(0).ToUpper()
            Case "/GETTABLES"
                Console.Write(Path.GetFileNameWithoutExtension(args(1)) & vbCrLf)
            Case "/GETFIELDS"
                Console.Write(String.Concat(rows(0).Select(Function(f) f & vbCrLf)))
            Case "/GETALLDATA"
                ' Rows end in CR LF, fields are separated by ChrW(&HA6); the first row holds the field names.
                File.WriteAllText(args(3), String.Concat(rows.Select(Function(r) String.Join(ChrW(&HA6), r) & vbCrLf)), Text.Encoding.Default)
            Case "/GETDATATABLE"
                Dim tbl As New DataTable(args(2))
                For Each f In rows(0)
                    tbl.Columns.Add(f)
                Next
                For Each r In rows.Skip(1)
                    tbl.Rows.Add(r)
                Next
                tbl.WriteXmlSchema(args(3))
                tbl.WriteXml(args(4))
            Case Else
                Return 1
        End Select
        Return 0
    End Function

    ''' The rows of a .csv file (its one table is named after the file), each cut or padded to the
    ''' number of field names; Nothing for another format, a missing file or another table name.
    Private Function ReadCsv(fileName As String, table As String) As List(Of String())
        If Path.GetExtension(fileName).ToUpper() <> ".CSV" OrElse Not File.Exists(fileName) Then Return Nothing
        If table IsNot Nothing AndAlso String.Compare(table, Path.GetFileNameWithoutExtension(fileName), True) <> 0 Then Return Nothing
        Dim rows = File.ReadAllLines(fileName).Where(Function(l) l.Trim() <> "").
            Select(Function(l) l.Split(","c).Select(Function(f) f.Trim().Trim(""""c)).ToArray()).ToList()
        If rows.Count = 0 Then Return Nothing
        Dim n = rows(0).Length
        Return rows.Select(Function(r) Enumerable.Range(0, n).Select(Function(i) If(i < r.Length, r(i), "")).ToArray()).ToList()
    End Function

End Module
