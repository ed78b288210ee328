' Keeps a mapping database table in step with a source database table by storing, per source row,
' its primary key values, a CRC of selected columns, a last-synch time and a deleted-from-source
' flag. SynchronizeTable flags every mapping row of the table as deleted, then reads the source
' rows, clears the flag for each row it reads, and inserts or updates the mapping row with
' EMPTY_DATE as its last-synch time whenever the CRC differs. GetRecordsForUpload then fetches
' from the source the rows whose mapping entry carries that empty date or a null, and
' MarkAsSynchronized stamps matching mapping rows with the current time. Rows still flagged after
' a complete pass are returned by GetRecordsForDeletion and can be dropped from the mapping with
' RemoveFromMappingTable.
Option Strict Off
Option Explicit On


Namespace synchronizeDatabase
Public Class DBSynchronizer
    ''' <summary>
    ''' Day-level format used only to write EMPTY_DATE as a literal in GetRecordsForUpload, so no
    ''' time of day is part of that comparison value.
    ''' </summary>
    Private Const SQL_DATE_FORMAT_STRING As String = "yyyy MM dd"

    Public MappingDB As SydaRa.DB.MSAccess
    Public SourceDB As SydaRa.DB.BaseDatabase
    ''' <summary>
    ''' Maximum number of mapping rows whose source rows are fetched by one query in
    ''' GetRecordsForUpload; MarkAsSynchronized and RemoveFromMappingTable use their own fixed batch
    ''' of 11 rows.
    ''' </summary>
    Public BatchSize As Integer = 100
    ''' <summary>
    ''' Read once per source row in SynchronizeTable, so setting it from a UI handler stops the run
    ''' at the next row; nothing here sets it back to False.
    ''' </summary>
    Public AbortRequested As Boolean = False
    Public Event StatusChanged(ByVal Msg As String)
    ''' <summary>
    ''' When True, GetRecordsForUpload compares trim() of each source key column with the key value
    ''' instead of the bare column.
    ''' </summary>
    Public TrimPrimaryKeyValue As Boolean = False

    ''' <summary>
    ''' Sets DBSynch_WhenLastSynch to the current time on the mapping rows that match each row of DT
    ''' by its primary key columns, which takes them out of the set GetRecordsForUpload selects;
    ''' DT.TableName names the mapping table and key values are compared as strings.
    ''' </summary>
    Public Sub MarkAsSynchronized(ByVal DT As DataTable, ByVal PrimaryKeys As System.Collections.ArrayList)
        Dim RecordsPerBatch As Integer

        Dim t As New SydaRa.Text.StringBuilder(" or ", 100, True)
        ' One update statement serves every batch; only its WHERE clause is replaced before each
        ' run.
        Dim Updater As New SydaRa.DB.DBUpdater(MappingDB.FormatTableName(DT.TableName, ""), "", "#", False)

        Updater.AddField("DBSynch_WhenLastSynch", Date.Now, "yyyy MM d HH:mm:ss")


        'conditions
        Dim DR As DataRow
        For Each DR In DT.Rows
            ' Holds one row's key match, e.g. keys A and B give (A='1') and (B='x'); the rows'
            ' matches are then joined with or.
            Dim u As New SydaRa.Text.StringBuilder(" and ", 100, True)
            'get the primary key values
            Dim E2 As SydaRa.DB.DBInspector.DBEntities.Column
            For Each E2 In PrimaryKeys
                u.Append("(" & MappingDB.FormatColumnName(E2.Name(False)) & "=" & MappingDB.FormatFieldValue(SydaRa.Conversion.ToText(DR(E2.Name(False))), SydaRa.DB.DBInspector.DBEntities.ColumnTypes.dbString) & ")")
            Next

            t.Append(u.ToString())

            RecordsPerBatch += 1
            ' The count is tested after incrementing, so a batch is sent at the 11th row; 25 rows
            ' give updates for 11, 11 and then 3 rows in the final block below.
            If RecordsPerBatch > 10 Then
                Updater.WhereClause = t.ToString
                MappingDB.RunSQL(Updater.UpdateSQL())

                t = New SydaRa.Text.StringBuilder(" or ", 100, True)
                RecordsPerBatch = 0
            End If
        Next DR
        ' Sends the leftover rows; an empty DT issues no statement at all.
        If RecordsPerBatch > 0 Then
            Updater.WhereClause = t.ToString
            MappingDB.RunSQL(Updater.UpdateSQL())
        End If

    End Sub

    ''' <summary>
    ''' Deletes the mapping rows matching each row of DT by primary key, in the same 11-row
    ''' or-joined batches as MarkAsSynchronized, with DT.TableName naming the mapping table.
    ''' </summary>
    Public Sub RemoveFromMappingTable(ByVal DT As DataTable, ByVal PrimaryKeys As System.Collections.ArrayList)
        Dim RecordsPerBatch As Integer

        Dim t As New SydaRa.Text.StringBuilder(" or ", 100, True)

        'conditions
        Dim DR As DataRow
        For Each DR In DT.Rows
            Dim u As New SydaRa.Text.StringBuilder(" and ", 100, True)
            'get the primary key values
            Dim E2 As SydaRa.DB.DBInspector.DBEntities.Column
            For Each E2 In PrimaryKeys
                u.Append("(" & MappingDB.FormatColumnName(E2.Name(False)) & "=" & MappingDB.FormatFieldValue(SydaRa.Conversion.ToText(DR(E2.Name(False))), SydaRa.DB.DBInspector.DBEntities.ColumnTypes.dbString) & ")")
            Next
            t.Append(u.ToString())

            RecordsPerBatch += 1
            If RecordsPerBatch > 10 Then
                Dim SQL As String = "delete from " & MappingDB.FormatTableName(DT.TableName, "") & " where " & t.ToString

                MappingDB.RunSQL(SQL)

                t = New SydaRa.Text.StringBuilder(" or ", 100, True)
                RecordsPerBatch = 0
            End If
        Next DR
        If RecordsPerBatch > 0 Then
            Dim SQL As String = "delete from " & MappingDB.FormatTableName(DT.TableName, "") & " where " & t.ToString
            MappingDB.RunSQL(SQL)
        End If
    End Sub

    ''' <summary>
    ''' Sets DBSynch_DeletedFromSource on every mapping row of the table in one statement; a failure
    ''' is only traced, so callers carry on with the flags left as they were.
    ''' </summary>
    Private Sub ResetTableToDeleted(ByVal TableName As String, ByVal Deleted As Boolean)

        Try
            Dim SQL As String = "update " & MappingDB.FormatTableName(TableName, "") & " set DBSynch_DeletedFromSource=" & MappingDB.FormatFieldValue(Deleted.ToString, SydaRa.DB.DBInspector.DBEntities.ColumnTypes.dbBOOL)
            MappingDB.RunSQL(SQL)

        Catch ex As Exception
            Trace.WriteLine("Table " & TableName & " could not clear its deletion flags (" & ex.Message & ")", "error")
        End Try

    End Sub
    ''' <summary>
    ''' Fields is a comma-separated list of source columns that feeds the CRC, and every primary key
    ''' column must be in it because key values are read from the same reader; source rows outside
    ''' WhereClauseString are never read, so they stay flagged as deleted after a complete pass.
    ''' </summary>
    Public Sub SynchronizeTable(ByVal TableName As String, ByVal PrimaryKeys As ArrayList, ByVal Fields As String, ByVal WhereClauseString As String)
        'first delete all records that are in the Mapping, but don't exist in the source (Based on CRC)
        'Since we reuse the SK for different tables, we first need to remove all records that are not legit anymore.
        'the DBSynch_Deleted_From_Source flag makes sure we don't lose them all together though
        ResetTableToDeleted(TableName, True)

        'create the source SELECT sql statement

        'create the fields and SELECT statement
        Dim Fields_StringBuilder As New SydaRa.Text.StringBuilder(",", 100, True)
        ' Empty entries are skipped, so "a,,b," selects two columns; names are passed on
        ' untrimmed.
        For Each DirtyField As String In Fields.Split(CType(",", Char))
            If DirtyField <> "" Then
                Fields_StringBuilder.Append(SourceDB.FormatColumnName(DirtyField))
            End If
        Next
        Fields = Fields_StringBuilder.ToString

        'check the whereclause
        If WhereClauseString <> "" Then
            ' Accepts either "id>5" or "WHERE id>5"; both end with a leading space so the clause
            ' can follow the table name directly.
            If Not WhereClauseString.ToLower.StartsWith("where") Then
                WhereClauseString = " WHERE " & WhereClauseString
            End If
            If Not WhereClauseString.StartsWith(" ") Then
                WhereClauseString = " " & WhereClauseString
            End If
        End If


        Dim SQL As String

        'first run the select count to get the number of records
        Dim RecordCount As Long = 0
        ' The count only drives the progress percentage; if the query fails, RecordCount stays 0
        ' and progress reports 100% for every row.
        Try
            SQL = "select count(*) from " & SourceDB.FormatTableName(TableName, "") & WhereClauseString
            RecordCount = SourceDB.GetScalar(SQL)

            Trace.WriteLine("Synchronizing " & TableName & " (" & RecordCount & " rows)", "info")
        Catch ex As Exception

        End Try




        SQL = "select " & Fields & " from " & SourceDB.FormatTableName(TableName, "") & WhereClauseString
        Dim Cmd As System.Data.IDbCommand
        Dim DR As IDataReader
        Dim RecordsSynchronized As Integer
        Try
            Cmd = SourceDB.GetCmd(SQL)
            DR = Cmd.ExecuteReader
            Dim RecordsDone As Integer = 0
            Do While DR.Read
                RecordsDone += 1
                ' E.g. row 50 of 200 reports 25%.
                Dim Progress As Integer = SydaRa.Conversion.ToInteger(IIf(RecordCount <> 0, RecordsDone / RecordCount * 100, 100))
                RaiseEvent StatusChanged("Synchronizing " & TableName & " (" & Progress.ToString("0") & "%)")

                If AbortRequested = True Then
                    Trace.WriteLine("Aborting transport")
                    'if the user aborted the run, don't worry about the remaining rows
                    'but finish the current transaction so any table that is still marked as deleted
                    ResetTableToDeleted(TableName, False)
                    Trace.WriteLine("Because your transport has been aborted, all records in this table have been marked as valid. To scan this table for deleted records, please run the Synchronize function again without stopping it", "info")
                    ' Exit Sub still runs the Finally block, so the count is logged and the reader
                    ' and command are closed.
                    Exit Sub
                End If

                ' Lets pending UI messages run between rows, which is how AbortRequested can
                ' change while this loop runs.
                System.Windows.Forms.Application.DoEvents()

                'Synchronize this record
                RecordsSynchronized += 1
                Try
                    ' Hash of every column selected in Fields, in the order given there.
                    Dim CRC_Current As Long = CalculateCRC(DR)

                    'check if the record exists in the Mapping table
                    Dim Conditions As New SydaRa.Text.StringBuilder(" and ", 100, True)
                    Dim DB_CRC As Long
                    Dim Exists As Boolean

                    ' Looks up the stored CRC by primary key; key values are compared as text
                    ' here.
                    SQL = "select " & MappingDB.FormatColumnName("DBSynch_CRC") & " from " & MappingDB.FormatTableName(TableName, "") & " where "
                    Dim E2 As SydaRa.DB.DBInspector.DBEntities.Column
                    For Each E2 In PrimaryKeys
                        Dim tmpPK As String = MappingDB.FormatColumnName(E2.Name(False)) & "=" & MappingDB.FormatFieldValue(SydaRa.Conversion.ToText(DR(E2.Name(False))), SydaRa.DB.DBInspector.DBEntities.ColumnTypes.dbText)
                        Conditions.Append(tmpPK)
                    Next

                    SQL = SQL & Conditions.ToString

                    Dim DR2 As IDataReader

                    Try
                        DR2 = MappingDB.GetDR(SQL)
                        If DR2.Read Then
                            Exists = True
                            ' A missing row leaves DB_CRC at 0, so a new row whose CRC is not 0
                            ' takes the insert path below.
                            DB_CRC = CLng(SydaRa.Conversion.ToText(DR2("DBSynch_CRC")))
                        Else
                            Exists = False
                            DB_CRC = 0
                        End If
                    Finally
                        If Not DR2 Is Nothing Then DR2.Close()
                    End Try

                    ' Key columns are set for inserts and updates alike, so an update writes them
                    ' back with the same values.
                    Dim MappingUpdater As New SydaRa.DB.DBUpdater(MappingDB.FormatTableName(TableName, ""), "", "#", False)
                    For Each E3 As SydaRa.DB.DBInspector.DBEntities.Column In PrimaryKeys
                        MappingUpdater.AddField(MappingDB.FormatColumnName(E3.Name(False)), SydaRa.Conversion.ToText(DR(E3.Name(False))))
                    Next


                    'check if the record is different. If so, update the record
                    If DB_CRC <> CRC_Current Then

                        MappingUpdater.AddField("DBSynch_CRC", CRC_Current.ToString)
                        ' EMPTY_DATE marks the row as new or changed; GetRecordsForUpload selects
                        ' on exactly this value.
                        MappingUpdater.AddField("DBSynch_WhenLastSynch", MappingLoader.EMPTY_DATE, "yyyy MM d HH:mm:ss")
                        MappingUpdater.AddField("DBSynch_DeletedFromSource", False)


                        If Exists = True Then
                            MappingUpdater.WhereClause = Conditions.ToString
                            SQL = MappingUpdater.UpdateSQL()
                        Else
                            SQL = MappingUpdater.InsertSQL()
                        End If
                        MappingDB.RunSQL(SQL)
                    Else


                        'update the record
                        If Exists = True Then
                            ' Unchanged rows only lose their deletion flag; their last-synch time
                            ' is kept.
                            MappingUpdater.AddField("DBSynch_DeletedFromSource", False)
                            MappingUpdater.WhereClause = Conditions.ToString
                            SQL = MappingUpdater.UpdateSQL()
                            MappingDB.RunSQL(SQL)
                        End If
                    End If

                Catch ex As Exception
                    'there was an error synchronizing this row
                    Trace.WriteLine("SQL failed: " & SQL, "error")
                    ' Keeps the final count to rows that went through without an error; the loop
                    ' then goes on with the next row.
                    RecordsSynchronized -= 1
                    ' The row's flag may still be set, so none is left to report a deletion.
                    ResetTableToDeleted(TableName, False)
                End Try

            Loop

        Catch
            ' Rows not yet read are still flagged, so none is left to report a deletion.
            ResetTableToDeleted(TableName, False)
            ' Rethrows the original error once the flags are cleared; the Finally block still logs
            ' the count and closes the reader.
            Throw
        Finally

            Dim Msg As String
            ' RecordsSynchronized counts every row that was synchronized without an error.
            If RecordsSynchronized = 0 Then
                Msg = "No records were"
            ElseIf RecordsSynchronized = 1 Then
                Msg = "One record was"
            Else
                Msg = RecordsSynchronized & " records were"
            End If
            Trace.WriteLine(Msg & " synchronized")


            ' Cmd is disposed whenever it was obtained.
            If Not DR Is Nothing Then
                DR.Close()
            End If
            If Not Cmd Is Nothing Then Cmd.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Returns, as one DataTable per batch, the current source values of rows whose mapping entry
    ''' has DBSynch_WhenLastSynch equal to EMPTY_DATE or null, which SynchronizeTable sets on new
    ''' and changed rows; Keys gives the key columns with their SQL types for the source lookup, and
    ''' on an error it traces and returns the tables gathered so far.
    ''' </summary>
    Public Function GetRecordsForUpload(ByVal Tablename As String, ByVal Keys As ArrayList, ByVal Fields As String) As DataSet
        Dim RecordsThisBatch As Integer = 0
        Dim Conditions As New SydaRa.Text.StringBuilder(" or ", 100, True)

        Dim DS As New DataSet

        'conditions
        'SELECT * FROM people WHERE id=5
        Dim Fields_StringBuilder As New SydaRa.Text.StringBuilder(",", 100, True)
        For Each DirtyField As String In Fields.Split(CType(",", Char))
            If DirtyField <> "" Then
                Fields_StringBuilder.Append(SourceDB.FormatColumnName(DirtyField))
            End If
        Next
        Fields = Fields_StringBuilder.ToString


        'if we add a new record to the source, then  DBSynch_WhenLastSynch is null, 
        'else it is the date on which we last synched the record
        Dim SQL As String = "select * from " & MappingDB.FormatTableName(Tablename, "") & " where DBSynch_WhenLastSynch" & "=" & MappingDB.FormatFieldValue(MappingLoader.EMPTY_DATE.ToString(SQL_DATE_FORMAT_STRING), SydaRa.DB.DBInspector.DBEntities.ColumnTypes.dbDateTime)
        SQL = SQL & " or DBSynch_WhenLastSynch is NULL"
        Dim DR As IDataReader
        Try
            DR = MappingDB.GetDR(SQL)

            While DR.Read


                System.Windows.Forms.Application.DoEvents()


                Dim Condition As New SydaRa.Text.StringBuilder(" and ", 100, True)
                Dim K As SydaRa.DB.DBInspector.DBEntities.Column
                For Each K In Keys
                    Dim V As String = SydaRa.Conversion.ToText(DR(K.Name(False)))
                    Dim tmpC As String
                    If TrimPrimaryKeyValue = True Then
                        ' Each key becomes column=value using the column's own SQL type, and the
                        ' keys of one row are joined with and.
                        tmpC = "trim(" & SourceDB.FormatColumnName(K.Name(False)) & ") = " & SourceDB.FormatFieldValue(V, K.SQLColumnType)
                    Else
                        tmpC = SourceDB.FormatColumnName(K.Name(False)) & "=" & SourceDB.FormatFieldValue(V, K.SQLColumnType)
                    End If

                    Condition.Append(tmpC)
                Next

                Conditions.Append("(" & Condition.ToString & ")")

                'get the records from the source
                RecordsThisBatch += 1
                ' A batch is sent once BatchSize rows are collected or the or-joined condition
                ' text exceeds 300 characters, whichever comes first.
                If RecordsThisBatch >= BatchSize Or Conditions.Length() > 300 Then

                    SQL = "select " & Fields & " from " & SourceDB.FormatTableName(Tablename, "") & " where " & Conditions.ToString
                    Dim DT As DataTable = SourceDB.GetDT(SQL, False)
                    ' Each batch adds a separate table, so callers must walk every table in the
                    ' returned DataSet.
                    DS.Tables.Add(DT)
                    Conditions = New SydaRa.Text.StringBuilder(" or ", 100, True)

                    RecordsThisBatch = 0
                End If
            End While

            ' Fetches the last partial batch; with no pending rows the DataSet may contain no
            ' tables.
            If RecordsThisBatch > 0 Then
                SQL = "select " & Fields & " from " & SourceDB.FormatTableName(Tablename, "") & " where " & Conditions.ToString
                Dim DT As DataTable = SourceDB.GetDT(SQL, False)
                DS.Tables.Add(DT)
            End If
        Catch ex As Exception
            Trace.WriteLine("The required rows for table '" & Tablename & "' could not be loaded: " & ex.Message, "error")
        Finally
            If Not DR Is Nothing Then DR.Close()
        End Try
        Return DS
    End Function

    ''' <summary>
    ''' Joins the given column names, formatted for the source database, with ", " and passes them,
    ''' with the table name prefixed by "dbo.", to the source database's db_GetColumns, returning
    ''' its result.
    ''' </summary>
    Public Function GetTableStructure(ByVal Tablename As String, ByVal Columns As ArrayList) As ArrayList
        Dim t As New SydaRa.Text.StringBuilder(", ", 100, True)
        For Each C As SydaRa.DB.DBInspector.DBEntities.Column In Columns
            t.Append(SourceDB.FormatColumnName(C.Name(False)))
        Next
        Return SourceDB.db_GetColumns(Tablename, "dbo." & Tablename, t.ToString)
    End Function

    Public Function GetRecordsForDeletion(ByVal Tablename As String) As DataSet
        Dim SQL As String

        ' Rows still flagged after a complete SynchronizeTable run, i.e. keys that the last full
        ' read of the source did not return.
        SQL = "select * from " & MappingDB.FormatTableName(Tablename, "") & " where DBSynch_DeletedFromSource=True"
        Return MappingDB.GetDS(SQL)
    End Function

    ''' <summary>
    ''' Concatenates the text form of every field in reader order and hashes it with CRC-32, so a
    ''' changed value in any selected column normally changes the result; reordering Fields changes
    ''' every CRC and makes all rows look modified on the next run.
    ''' </summary>
    Private Function CalculateCRC(ByVal DR As IDataReader) As Long
        Dim SB As New System.Text.StringBuilder(1000)
        For I As Integer = 0 To DR.FieldCount - 1
            SB.Append(SydaRa.Conversion.ToText(DR(I)))
        Next

        Dim CRC As New Fesersoft.Hashing.crc32
        CalculateCRC = CRC.CRC(SB.ToString)

    End Function


End Class
End Namespace
