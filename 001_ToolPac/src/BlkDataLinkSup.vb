''' <summary>
''' Keeps the attribute values of block inserts in the drawing in step with rows of a database
''' table, in either direction. Each link record is read under the DSTP_DATABLOCK name and gives, at
''' Values(1) to Values(4), the block name, the key field, the table name and an OleDb connection
''' string. UpdateAllBlocks copies matching table rows into the attributes of each insert of that
''' block. UpdateDataSource writes the attribute values back to the table, one parameterised UPDATE
''' per field. Both match an insert to a row by the key attribute's value, and both use QuoteName to
''' bracket identifiers in SQL text.
''' </summary>
Public Module BlkDataLinkSup
    Const DicNam As String = "DSTP_DATABLOCK"
    Public Sub UpdateAllBlocks()
        ' With no link records the method does nothing and prints no message.
        Dim keys As List(Of String) = XRecordKeysX(DicNam)
        If keys.Count > 0 Then
            EchoString(ActEdt, "DS> Updating Data Linked Blocks ...", False)
            ' TypCods and Values are filled by XRecordGetX for each key and reused across keys;
            ' only Values(1) to Values(4) are read.
            Dim TypCods() As Short = Nothing
            Dim Values() As Object = Nothing

            For Each key In keys
                If XRecordGetX(DicNam, key, TypCods, Values) Then
                    Dim BkNam As String = Values(1)
                    Dim KeyNam As String = Values(2)
                    Dim TblNam As String = Values(3)
                    Dim ConStr As String = Values(4)
                    ' The connection is not opened here because DataAdapter.Fill opens a closed
                    ' connection itself and closes it again afterwards.
                    Using ActCon As New OleDb.OleDbConnection(ConStr)
                        ' The whole table is loaded into memory once per link record, and each
                        ' insert is then matched against it with DataTable.Select instead of a
                        ' query per insert.
                        Dim mySelectQuery As String = "SELECT * FROM " & QuoteName(TblNam)
                        Using ActDatAdp As New OleDb.OleDbDataAdapter(mySelectQuery, ActCon)
                            Using ActDatT As New DataTable
                                ActDatAdp.Fill(ActDatT)
                                '==== get blocks in drawing
                                Dim tpcods() As Short = {0, 2}
                                Dim FltVals() As String = {"INSERT", BkNam}
                                Dim InsIdsX As List(Of Long) = AcdApp.GetSelectSetX(tpcods, FltVals, "", Nothing)
                                If InsIdsX.Count > 0 Then
                                    Dim InsData As New GenTypeDef.DsInsertX
                                    Dim TblDic As New Dictionary(Of String, String)
                                    For Each insid In InsIdsX
                                        If InsertGetX(insid, InsData, TblDic) Then
                                            ' Dictionary lookups use the upper-cased key name, so
                                            ' the attribute tags in TblDic must be stored in upper
                                            ' case to match.
                                            If TblDic.ContainsKey(KeyNam.ToUpper) Then
                                                ' Single quotes are doubled for the DataTable
                                                ' expression syntax, for example a key value O'Brien
                                                ' with key PARTNO gives PARTNO = 'O''Brien'.
                                                Dim ExpStr As String = KeyNam.ToUpper & " = '" & Replace(TblDic.Item(KeyNam.ToUpper), "'", "''") & "'"
                                                Dim row() As System.Data.DataRow = ActDatT.Select(ExpStr)
                                                ' Only the first matching row is used, and an insert
                                                ' with no matching row is left unchanged.
                                                If row.Length > 0 Then
                                                    For Each col As DataColumn In ActDatT.Columns
                                                        ' Only columns that also exist as attribute tags are
                                                        ' copied, so other tags keep their current values,
                                                        ' and a DBNull cell becomes an empty string.
                                                        If TblDic.ContainsKey(col.ColumnName.ToUpper) Then
                                                            TblDic.Item(col.ColumnName.ToUpper) = If(IsDBNull(row(0)(col)), "", CStr(row(0)(col)))
                                                        End If
                                                    Next
                                                    ZalvaVio.GenOther.InsertUpdateX(insid, Nothing, TblDic, True)
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End Using
                        End Using
                        ActCon.Close()
                    End Using
                End If
            Next
            EchoString(ActEdt, "DS> Updating Data Linked Blocks ... Done", True)
        End If
    End Sub
    Public Sub UpdateDataSource()
        Dim keys As List(Of String) = XRecordKeysX(DicNam)
        If keys.Count > 0 Then
            EchoString(ActEdt, "DS> Updating Data Source(s) ...", False)
            Dim TypCods() As Short = Nothing
            Dim Values() As Object = Nothing
            For Each key In keys
                If XRecordGetX(DicNam, key, TypCods, Values) Then
                    Dim BkNam As String = Values(1)
                    Dim KeyNam As String = Values(2)
                    Dim TblNam As String = Values(3)
                    Dim ConStr As String = Values(4)
                    Using ActCon As New OleDb.OleDbConnection(ConStr)
                        '=== get update command
                        Using ConCmd As New OleDb.OleDbCommand
                            ' The connection is opened explicitly because ExecuteNonQuery, unlike
                            ' Fill, needs an open connection.
                            ActCon.Open()
                            ConCmd.Connection = ActCon
                            Dim SchTbl As New DataTable
                            Using SchAdp As New OleDb.OleDbDataAdapter("SELECT * FROM " & QuoteName(TblNam), ActCon)
                                ' FillSchema reads the column names and types without fetching
                                ' rows; they decide which tags are written and how parameters are
                                ' typed.
                                SchAdp.FillSchema(SchTbl, SchemaType.Source)
                            End Using
                            '=== get linked blocks
                            Dim tpcods() As Short = {0, 2}
                            Dim FltVals() As String = {"INSERT", BkNam}
                            Dim InsIdsX As List(Of Long) = AcdApp.GetSelectSetX(tpcods, FltVals, "", Nothing)
                            If InsIdsX.Count > 0 Then
                                Dim InsData As New GenTypeDef.DsInsertX
                                Dim TblDic As New Dictionary(Of String, String)
                                '=== run through linked bock wiht the SQL
                                For Each insid In InsIdsX
                                    If InsertGetX(insid, InsData, TblDic) Then
                                        If TblDic.ContainsKey(KeyNam.ToUpper) Then
                                            For Each kvp In TblDic
                                                Dim Fld As String = kvp.Key
                                                Dim Vlu As String = kvp.Value
                                                ' The key attribute is never written, because it is
                                                ' the WHERE criterion that finds the row.
                                                If Fld.ToUpper = KeyNam.ToUpper Then Continue For
                                                If Not SchTbl.Columns.Contains(Fld) Then Continue For
                                                Dim mstr As String = ""
                                                ' One statement is built per field per insert, for
                                                ' example field DESC on table Parts gives update
                                                ' [Parts] set [DESC] = ? where [PARTNO] = ?.
                                                mstr += "update " & QuoteName(TblNam) & " "
                                                mstr += " set " & QuoteName(Fld) & " = ?"
                                                mstr += " where " & QuoteName(KeyNam.ToUpper) & " = ?"
                                                ConCmd.CommandText = mstr
                                                ' The command is reused for every field, so its
                                                ' parameters are cleared first. OleDb parameters are
                                                ' positional, so the SET value must be added before
                                                ' the key value.
                                                ConCmd.Parameters.Clear()
                                                ' Numeric-looking text is sent as Double unless the
                                                ' column is text, and anything else as text. A
                                                ' Nothing value is sent as an empty string.
                                                If IsNumeric(Vlu) AndAlso SchTbl.Columns(Fld).DataType IsNot GetType(String) Then
                                                    ConCmd.Parameters.AddWithValue("?", CDbl(Vlu))
                                                Else
                                                    ConCmd.Parameters.AddWithValue("?", If(Vlu, ""))
                                                End If
                                                ' If the key column is not found in the schema under
                                                ' KeyNam, numeric-looking key text is sent as a
                                                ' Double.
                                                If IsNumeric(TblDic.Item(KeyNam.ToUpper)) AndAlso Not (SchTbl.Columns.Contains(KeyNam) AndAlso SchTbl.Columns(KeyNam).DataType Is GetType(String)) Then
                                                    ConCmd.Parameters.AddWithValue("?", CDbl(TblDic.Item(KeyNam.ToUpper)))
                                                Else
                                                    ConCmd.Parameters.AddWithValue("?", If(TblDic.Item(KeyNam.ToUpper), ""))
                                                End If
                                                ' No transaction is used, so each update stands on
                                                ' its own, and an exception leaves earlier updates
                                                ' in place and skips the rest.
                                                ConCmd.ExecuteNonQuery()
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        End Using
                        ActCon.Close()
                    End Using
                End If

            Next
            EchoString(ActEdt, "DS> Updating Data Source(s) ... Done.", True)
        End If
    End Sub

    Private Function QuoteName(ByVal name As String) As String
        ' Brackets the name and doubles any closing bracket inside it, for example "Order Items"
        ' gives [Order Items], a]b gives [a]]b], and Nothing gives [].
        Return "[" & Replace(If(name, ""), "]", "]]") & "]"
    End Function

End Module
