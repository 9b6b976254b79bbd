''' <summary>
''' Keeps drawing block inserts and database tables in step, using records stored under the
''' DSTP_DATABLOCK dictionary. Each record gives a block name, the attribute that acts as the key, a
''' table name and an OLE DB connection string. UpdateAllBlocks pulls values from the table into the
''' attributes of every insert of that block. UpdateDataSource does the reverse and writes attribute
''' values back into the table. Both match an insert to table rows by its key attribute's value, and
''' both pass table and column names through QuoteName before building SQL.
''' </summary>
Public Module BlkDataLinkSup
    Private Const DicNam As String = "DSTP_DATABLOCK"

    Public Sub UpdateAllBlocks()
        Dim KeyList As List(Of String) = GenOther.XRecordKeysX(DicNam)
        ' An empty key list ends the call before any progress message is echoed.
        If KeyList.Count <= 0 Then
            Exit Sub
        End If
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Updating Data Linked Blocks ...", False)
        For Each akey As String In KeyList
            Dim vals() As Object
            Dim types() As Short
            ' A record that cannot be read is skipped, and the remaining records still run.
            If Not GenOther.XRecordGetX(DicNam, akey, types, vals) Then
                Continue For
            End If
            ' Record values are read by position: 1 is the block name, 2 the key attribute, 3 the
            ' table and 4 the connection string.
            Dim blkNam As String = vals(1)
            Dim blkCol As String = vals(2)
            Dim tabNam As String = vals(3)
            Dim connString As String = vals(4)
            Using connection As New Data.OleDb.OleDbConnection(connString)
                Dim cmdString As String = "SELECT * FROM " & QuoteName(tabNam)
                Using adapter As New Data.OleDb.OleDbDataAdapter(cmdString, connection)
                    Using table As New Data.DataTable
                        ' Fill opens the closed connection itself and loads the whole table into
                        ' memory, so each insert below is matched without another query.
                        adapter.Fill(table)
                        Dim blkSelSet As List(Of Long) = AcdApp.GetSelectSetX( ' Get Selection Set ----->
                                {0, 2}, {"INSERT", blkNam}, "", Nothing)
                        If blkSelSet.Count > 0 Then
                            Dim rsInsert As GenTypeDef.DsInsertX
                            ' The same record object and dictionary are reused for every insert in
                            ' the loop.
                            rsInsert = New GenTypeDef.DsInsertX
                            Dim dicInsert As New Dictionary(Of String, String)
                            For Each entID As Long In blkSelSet
                                If GenOther.InsertGetX(entID, rsInsert, dicInsert) Then
                                    If dicInsert.ContainsKey(blkCol.ToUpper) Then
                                        ' Single quotes are doubled to build a DataTable.Select
                                        ' literal, so O'Brien becomes KEY = 'O''Brien'.
                                        Dim srchStr As String = blkCol.ToUpper & " = '" & Replace(dicInsert(blkCol.ToUpper), "'", "''") & "'"
                                        Dim rows() As Data.DataRow = table.Select(srchStr)
                                        If rows.Length > 0 Then
                                            ' If several rows share the key, only the first one
                                            ' found is used.
                                            Dim row As Data.DataRow = rows(0)
                                            For Each col As Data.DataColumn In table.Columns
                                                If dicInsert.ContainsKey(col.ColumnName.ToUpper) Then
                                                    ' Only attributes whose uppercased name matches a
                                                    ' column are overwritten, and a database null
                                                    ' becomes an empty string.
                                                    dicInsert(col.ColumnName.ToUpper) = If(row.IsNull(col), "", CStr(row(col)))
                                                End If
                                            Next
                                            GenOther.InsertUpdateX(entID, Nothing, dicInsert, True)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End Using
                End Using
                connection.Close()
            End Using
        Next
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Updating Data Linked Blocks ... Done", True)
    End Sub

    Public Sub UpdateDataSource()
        Dim KeyList As List(Of String) = GenOther.XRecordKeysX(DicNam)
        If KeyList.Count <= 0 Then
            Exit Sub
        End If
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Updating Data Source(s) ...", False)
        For Each akey As String In KeyList
            Dim vals() As Object
            Dim types() As Short
            If GenOther.XRecordGetX(DicNam, akey, types, vals) Then
                Dim blkNam As String = vals(1)
                Dim blkCol As String = vals(2)
                Dim tabNam As String = vals(3)
                Dim connString As String = vals(4)
                Using connection As New Data.OleDb.OleDbConnection(connString)
                    Using command As New Data.OleDb.OleDbCommand
                        ' The connection is opened here because ExecuteReader, unlike the
                        ' adapter's Fill, needs an open connection.
                        connection.Open()
                        command.Connection = connection
                        Dim blkSelSet As List(Of Long) = AcdApp.GetSelectSetX( ' Get Selection Set ----->
                             {0, 2}, {"INSERT", blkNam}, "", Nothing)

                        If blkSelSet.Count > 0 Then

                            Dim rsInsert As GenTypeDef.DsInsertX
                            rsInsert = New GenTypeDef.DsInsertX
                            Dim DicInsert As New Dictionary(Of String, String)
                            ' Reads the table's column names once, so attributes without a
                            ' column are skipped, and notes whether the key column holds text.
                            Dim colNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                            Dim keyIsText As Boolean = False
                            command.CommandText = "SELECT * FROM " & QuoteName(tabNam)
                            ' SchemaOnly returns column names and types without reading any rows.
                            Using reader As Data.OleDb.OleDbDataReader = command.ExecuteReader(Data.CommandBehavior.SchemaOnly)
                                For i As Integer = 0 To reader.FieldCount - 1
                                    colNames.Add(reader.GetName(i))
                                    If String.Equals(reader.GetName(i), blkCol, StringComparison.OrdinalIgnoreCase) Then
                                        ' The key column's type is recorded so that a
                                        ' numeric-looking key is not sent as a number to a text
                                        ' column.
                                        keyIsText = reader.GetFieldType(i) Is GetType(String)
                                    End If
                                Next
                            End Using

                            For Each entID As Long In blkSelSet
                                If GenOther.InsertGetX(entID, rsInsert, DicInsert) Then
                                    If DicInsert.ContainsKey(blkCol.ToUpper) Then
                                        For Each kvp As KeyValuePair(Of String, String) In DicInsert
                                            Dim attNam As String = kvp.Key
                                            Dim AttVal As String = kvp.Value
                                            ' The key attribute is never written back, because it
                                            ' picks out the row.
                                            If attNam.ToUpper = blkCol.ToUpper Then 'No need to change Key
                                            ElseIf Not colNames.Contains(attNam) Then 'No column to write
                                            Else
                                                Dim CmdStr As String = ""
                                                CmdStr = CmdStr & "update " & QuoteName(tabNam) & " "
                                                ' The command object is shared by every update, so
                                                ' parameters from the previous attribute must be
                                                ' removed first.
                                                command.Parameters.Clear()
                                                CmdStr = CmdStr & " set " & QuoteName(attNam) & " = ?"
                                                ' A numeric-looking value such as "12.5" is sent as
                                                ' the Double 12.5, while "A1" stays a string.
                                                If IsNumeric(AttVal) Then
                                                    command.Parameters.AddWithValue("@val", CDbl(AttVal))
                                                Else
                                                    command.Parameters.AddWithValue("@val", If(AttVal, ""))
                                                End If
                                                Dim keyValue As String = DicInsert(blkCol.ToUpper)
                                                ' Every row whose key equals the value is updated,
                                                ' not just the first one.
                                                CmdStr = CmdStr & " where " & QuoteName(blkCol.ToUpper) & " = ?"
                                                ' OLE DB parameters bind by position, so @val must
                                                ' be added before @key to match the order of the two
                                                ' placeholders. A key of "007" in a text column
                                                ' stays "007" instead of turning into 7.
                                                If IsNumeric(keyValue) AndAlso Not keyIsText Then
                                                    command.Parameters.AddWithValue("@key", CDbl(keyValue))
                                                Else
                                                    command.Parameters.AddWithValue("@key", If(keyValue, ""))
                                                End If
                                                command.CommandText = CmdStr
                                                command.ExecuteNonQuery()
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    End Using
                    connection.Close()
                End Using
            End If
        Next
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Updating Data Source(s) ... Done.", True)
    End Sub

    Private Function QuoteName(ByVal name As String) As String
        ' A closing bracket is doubled, so a]b becomes [a]]b], and Nothing becomes [].
        Return "[" & If(name, "").Replace("]", "]]") & "]"
    End Function

End Module
