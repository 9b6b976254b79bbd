' Extension routines for dictionaries: copying keys into an array or list, reaching an entry by
' position through enumeration, renaming a key, and copying sorted dictionaries into plain ones.
' They also save and load string pairs, either as comma-separated lines or as a header line
' followed by alternating key and value lines. Each writer produces the layout its matching reader
' expects. Readers only add keys not already present, and writers replace the whole file when they
' have pairs to write.
Imports System.IO
Imports System.Text
Imports Teigha.DatabaseServices

Public Module SupExtDictionary
#Region "Key Array Routine"
    <Runtime.CompilerServices.Extension()> _
    Public Function KeyArray(ByVal PrcDic As IDictionary) As String()
        ' Keys come out in the dictionary's own enumeration order.
        Dim KeyLst As List(Of String) = New List(Of String)(PrcDic.Keys)
        KeyArray = KeyLst.ToArray
    End Function
#End Region

#Region "Key List Routine"
    <Runtime.CompilerServices.Extension()> _
    Public Function KeyList(ByVal PrcDic As IDictionary) As List(Of String)
        Return New List(Of String)(PrcDic.Keys)
    End Function
#End Region

#Region "Record Routine"
    <Runtime.CompilerServices.Extension()> _
    Public Function Record(ByVal PrcDic As IDictionary, ByVal IndVal As Integer) As Object
        Dim PrcEnm As IEnumerator = PrcDic.GetEnumerator
        ' MoveNext runs IndVal + 1 times, so index 0 yields the first entry. Each call walks from
        ' the start, and Current is the whole entry rather than only its value.
        For IntCnt As Integer = 0 To IndVal
            PrcEnm.MoveNext()
        Next
        Record = PrcEnm.Current
    End Function
#End Region

#Region "Rename Routine"
    <Runtime.CompilerServices.Extension()> _
    Public Function Rename(ByVal PrcDic As IDictionary, ByVal OldKey As String, ByVal NewKey As String) As Boolean
        Rename = False
        ' Nothing changes and False is returned when OldKey is missing or NewKey already exists,
        ' so no entry is overwritten. The value is added under the new key before the old key is
        ' removed.
        If PrcDic.Contains(OldKey) AndAlso Not PrcDic.Contains(NewKey) Then
            PrcDic.Add(NewKey, PrcDic(OldKey))
            PrcDic.Remove(OldKey)
            Rename = True
        End If
    End Function
#End Region

#Region "To Dictionary Routines"
    <Runtime.CompilerServices.Extension()> _
    Public Function ToDictionary(ByVal PrcDic As SortedDictionary(Of String, ObjectId)) As Dictionary(Of String, ObjectId)
        ToDictionary = New Dictionary(Of String, ObjectId)
        ' Keys are unique in the sorted source, so Add cannot collide.
        For Each kvp As KeyValuePair(Of String, ObjectId) In PrcDic
            ToDictionary.Add(kvp.Key, kvp.Value)
        Next
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function ToDictionary(ByVal PrcDic As SortedDictionary(Of String, String)) As Dictionary(Of String, String)
        ToDictionary = New Dictionary(Of String, String)
        For Each kvp As KeyValuePair(Of String, String) In PrcDic
            ToDictionary.Add(kvp.Key, kvp.Value)
        Next
    End Function
#End Region

#Region "Read Routines"
    <Runtime.CompilerServices.Extension()> _
    Public Sub ReadCsvFile(ByVal PrcDic As Dictionary(Of String, String), ByVal FilNam As String)
        ' A missing file leaves the dictionary unchanged without error.
        If File.Exists(FilNam) Then
            Using LodRdr As StreamReader = New StreamReader(FilNam, Encoding.Default)

                'read in line by line, comma delimited
                Do While LodRdr.Peek() >= 0
                    Dim HldStr As String = LodRdr.ReadLine()
                    Dim StrCol As List(Of String) = New List(Of String)(HldStr.Split(","c))
                    ' Split breaks at every comma and only the first two fields are kept, so
                    ' "a,b,c" stores key a with value b. Lines without a comma are skipped, and a
                    ' key already present keeps its earlier value.
                    If StrCol.Count > 1 AndAlso Not PrcDic.ContainsKey(StrCol(0)) Then PrcDic.Add(StrCol(0), StrCol(1))
                Loop
                LodRdr.Close()
            End Using
        End If
    End Sub

    <Runtime.CompilerServices.Extension()> _
    Public Sub ReadIniFile(ByVal PrcDic As Dictionary(Of String, String), ByVal FilNam As String, ByVal ReqHdr As String)
        If File.Exists(FilNam) Then
            Using LodRdr As StreamReader = New StreamReader(FilNam, Encoding.Default)

                'read required header
                Dim HdrStr As String = LodRdr.ReadLine()
                ' The first line must match ReqHdr ignoring case, or nothing is loaded.
                If HdrStr IsNot Nothing AndAlso HdrStr.ToUpper.Equals(ReqHdr.ToUpper) Then
                    Do Until LodRdr.EndOfStream
                        ' Keys and values sit on alternating lines, so one extra or missing line
                        ' swaps their roles for the rest of the file. With an odd line count, the
                        ' last key gets Nothing as its value.
                        Dim KeyStr As String = LodRdr.ReadLine()
                        Dim ValStr As String = LodRdr.ReadLine()
                        If Not PrcDic.ContainsKey(KeyStr) Then PrcDic.Add(KeyStr, ValStr)
                    Loop
                End If
                LodRdr.Close()
            End Using
        End If
    End Sub

#End Region

#Region "Write Routines"
    <Runtime.CompilerServices.Extension()> _
    Public Sub WriteCsvFile(ByVal PrcDic As Dictionary(Of String, String), ByVal FilNam As String)
        ' An empty dictionary leaves any existing file untouched; otherwise the file is deleted
        ' and written afresh.
        If PrcDic.Count > 0 Then
            File.Delete(FilNam)
            Using WrtWtr As StreamWriter = New StreamWriter(FilNam, False, Encoding.Default)

                'write in key, value pairs comma delimited
                For Each kvp As KeyValuePair(Of String, String) In PrcDic
                    ' ReadCsvFile reads a pair back intact only when neither key nor value holds a
                    ' comma.
                    WrtWtr.WriteLine(String.Format("{0},{1}", kvp.Key, kvp.Value))
                Next
                WrtWtr.Close()
            End Using
        End If
    End Sub

    <Runtime.CompilerServices.Extension()> _
    Public Sub WriteIniFile(ByVal PrcDic As Dictionary(Of String, String), ByVal FilNam As String, ByVal ReqHdr As String)
        If PrcDic.Count > 0 Then
            File.Delete(FilNam)
            Using WrtWtr As StreamWriter = New StreamWriter(FilNam, False, Encoding.Default)

                'write required header and key value pairs
                WrtWtr.WriteLine(ReqHdr)
                ' Each pair takes two lines, key then value, in the order ReadIniFile reads them.
                For Each kvp As KeyValuePair(Of String, String) In PrcDic
                    WrtWtr.WriteLine(kvp.Key)
                    WrtWtr.WriteLine(kvp.Value)
                Next
                WrtWtr.Close()
            End Using
        End If
    End Sub

#End Region

End Module
