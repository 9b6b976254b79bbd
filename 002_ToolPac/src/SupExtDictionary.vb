' Dictionary helpers: key copies, lookup by position, key renaming, conversion of sorted
' dictionaries and plain-text persistence. WriteCsvFile and ReadCsvFile share a layout of one
' key,value per line. WriteIniFile and ReadIniFile share a layout of a header line followed by
' alternating key and value lines, so each writer produces what its reader loads. Both readers add
' only keys not already present, so existing entries are never overwritten.
Imports System.IO
Imports Teigha.DatabaseServices

Public Module SupExtDictionary
    '
    Public Function KeyArray(ByVal PrcDic As IDictionary) As String()
        Return New List(Of String)(PrcDic.Keys).ToArray
    End Function
    '
    Public Function KeyList(ByVal PrcDic As IDictionary) As List(Of String)
        Return New List(Of String)(PrcDic.Keys)
    End Function
    '
    Public Function Record(ByVal PrcDic As IDictionary, ByVal IndVal As Integer) As Object
        ' IndVal is zero-based: MoveNext runs IndVal + 1 times, so 0 returns the first entry in
        ' enumeration order, as the entry object rather than just its value.
        Dim ObjEnr As IEnumerator = PrcDic.GetEnumerator
        For IdxOne As Integer = 0 To IndVal
            ObjEnr.MoveNext()
        Next
        Return ObjEnr.Current
    End Function
    '
    Public Function Rename(ByVal PrcDic As IDictionary, ByVal OldKey As String, ByVal NewKey As String) As Boolean
        Rename = False
        If PrcDic.Contains(OldKey) AndAlso Not PrcDic.Contains(NewKey) Then
            ' The value is added under NewKey before OldKey is removed. When OldKey is missing or
            ' NewKey is taken, nothing changes and False is returned.
            PrcDic.Add(NewKey, PrcDic.Item(OldKey))
            PrcDic.Remove(OldKey)
            Rename = True
        End If
    End Function
    '
    Public Function ToDictionary(ByVal PrcDic As SortedDictionary(Of String, ObjectId)) As Dictionary(Of String, ObjectId)
        ToDictionary = New Dictionary(Of String, ObjectId)
        '
        For Each KvpOne As KeyValuePair(Of String, ObjectId) In PrcDic
            ' Keys from a SortedDictionary are already unique, so Add cannot meet a duplicate.
            ToDictionary.Add(KvpOne.Key, KvpOne.Value)
        Next
        '
    End Function
    '
    Public Function ToDictionary(ByVal PrcDic As SortedDictionary(Of String, String)) As Dictionary(Of String, String)
        ToDictionary = New Dictionary(Of String, String)
        '
        For Each KvpOne As KeyValuePair(Of String, String) In PrcDic
            ToDictionary.Add(KvpOne.Key, KvpOne.Value)
        Next
        '
    End Function
    '
    Public Sub ReadCsvFile(ByVal PrcDic As Dictionary(Of String, String), ByVal FilNam As String)
        '
        If File.Exists(FilNam) Then
            ' A missing file leaves PrcDic untouched. The system default encoding matches the one
            ' the writers use.
            Using SrmRdr As StreamReader = New StreamReader(FilNam, System.Text.Encoding.Default)
                '
                While SrmRdr.Peek >= 0
                    '
                    Dim PrcArr As New List(Of String)(SrmRdr.ReadLine.Split(","c))
                    '
                    If PrcArr.Count > 1 AndAlso Not PrcDic.ContainsKey(PrcArr(0)) Then
                        ' Field 0 is the key and field 1 the value. Lines without a comma are
                        ' skipped and fields after the second are dropped, so a value containing a
                        ' comma keeps only its first part. The first occurrence of a key wins.
                        PrcDic.Add(PrcArr(0), PrcArr(1))
                    End If
                    '
                End While
                '
                SrmRdr.Close()
                '
            End Using
        End If
        '
    End Sub
    '
    Public Sub ReadIniFile(ByVal PrcDic As Dictionary(Of String, String), ByVal FilNam As String, ByVal ReqHdr As String)
        '
        If File.Exists(FilNam) Then
            ' The first line must equal ReqHdr ignoring case; otherwise nothing is loaded.
            Using SrmRdr As StreamReader = New StreamReader(FilNam, System.Text.Encoding.Default)
                '
                If SrmRdr.ReadLine.ToUpper.Equals(ReqHdr.ToUpper) Then
                    ' Lines are taken two at a time as key then value. With an odd number of lines
                    ' the last ReadLine returns Nothing, which becomes the final key's value.
                    Do Until SrmRdr.EndOfStream
                        '
                        Dim KeyVal As String = SrmRdr.ReadLine
                        Dim DatVal As String = SrmRdr.ReadLine
                        '
                        If Not PrcDic.ContainsKey(KeyVal) Then PrcDic.Add(KeyVal, DatVal)
                        '
                    Loop
                    '
                End If
                '
                SrmRdr.Close()
                '
            End Using                                 'MAKE SURE THAT THE STREAM READER IS CLOSED
        End If
        '
    End Sub
    '
    Public Sub WriteCsvFile(ByVal PrcDic As Dictionary(Of String, String), ByVal FilNam As String)
        '
        If PrcDic.Count > 0 Then
            ' An empty dictionary writes nothing and leaves any existing file alone. Otherwise the
            ' old file is deleted and fully rewritten.
            File.Delete(FilNam)
            '
            Using SrmWtr As StreamWriter = New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                '
                For Each KvpOne As KeyValuePair(Of String, String) In PrcDic
                    SrmWtr.WriteLine(String.Format("{0},{1}", KvpOne.Key, KvpOne.Value))
                Next
                '
                SrmWtr.Close()
            End Using
        End If
        '
    End Sub
    '
    Public Sub WriteIniFile(ByVal PrcDic As Dictionary(Of String, String), ByVal FilNam As String, ByVal ReqHdr As String)
        '
        If PrcDic.Count > 0 Then
            '
            File.Delete(FilNam)
            '
            Using SrmWtr As StreamWriter = New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                '
                SrmWtr.WriteLine(ReqHdr)
                '
                For Each KvpOne As KeyValuePair(Of String, String) In PrcDic
                    '
                    SrmWtr.WriteLine(KvpOne.Key)
                    ' Each entry takes two lines, key then value, the pairing ReadIniFile reads
                    ' back after the header.
                    SrmWtr.WriteLine(KvpOne.Value)
                    '
                Next
                '
                SrmWtr.Close()
                '
            End Using
        End If
        '
    End Sub
    '
End Module
