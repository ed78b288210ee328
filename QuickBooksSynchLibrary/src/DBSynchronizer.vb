' Keeps a mapping table in MappingDB in step with rows of a source DataTable, so that changed, new
' and vanished source rows can be found for upload or deletion. SynchronizeTable hashes each
' source row and compares it with the DBSynch_CRC stored under the same primary key; on a
' difference it writes the new hash and sets DBSynch_WhenLastSynch to MappingLoader.EMPTY_DATE.
' GetRecordsForUpload later picks the rows still carrying that date, and MarkAsSynchronized stamps
' them with the current time once handled. Rows whose DBSynch_DeletedFromSource flag stays True
' are what GetRecordsForDeletion returns, and RemoveFromMappingTable drops mapping rows.
Option Strict On
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports SydaRa.b1p
Imports SydaRa.Conversion
Imports SydaRa.DB
Imports TorteTo
Imports SydaRa.Forms
Imports SydaRa.Text
Imports SydaRaDBSynchInterface

Public Class DBSynchronizer

    ''' <summary>
    ''' Date format used whenever a date is written into SQL or compared there, so stored and
    ''' queried dates match as text.
    ''' </summary>
    Const SQL_DATE_FORMAT_STRING As String = "yyyy MM dd"
    Public MappingDB As MSAccess
    ''' <summary>
    ''' Number of mapping rows whose keys go into one row filter in GetRecordsForUpload; each such
    ''' batch becomes its own table in the result.
    ''' </summary>
    Public BatchSize As Integer = 100
    ''' <summary>
    ''' Checked once per row in SynchronizeTable; it can be set from UI code while
    ''' Application.DoEvents lets events run.
    ''' </summary>
    Public AbortRequested As Boolean = False
    Private Property SourceDB() As MSAccess
        Get
            Throw New Exception("kill sourcedb")
        End Get
        Set(ByVal value As MSAccess)
        End Set
    End Property


    Delegate Sub StatusChangedEventHandler(ByVal Msg As String)
    Event StatusChanged As StatusChangedEventHandler

    ''' <summary>
    ''' Stamps DBSynch_WhenLastSynch with the current time for every row of DT, which takes those
    ''' rows out of GetRecordsForUpload's selection. Each row's key columns are joined with "and",
    ''' and rows are joined with "or" into one update per batch. BatchCount is tested with "&gt;",
    ''' so the first update runs on the 101st row, and any remainder is flushed after the loop.
    ''' </summary>
    Public Sub MarkAsSynchronized(ByVal DT As DataTable, ByVal PrimaryKeys As ArrayList)
        Dim BatchCount As Integer
        Const MAX_BATCH_SIZE As Integer = 100
        Dim SB As New StringBuilder(" or ")
        Dim WhereSB As StringBuilder
        Dim DBU1 As New DBUpdater(MappingDB.FormatTableName(DT.TableName), "", "#")
        ' The field list is built once; only the where clause changes between batches.
        DBU1.AddField("DBSynch_WhenLastSynch", Date.Now, SQL_DATE_FORMAT_STRING)
        For Each DR As DataRow In DT.Rows
            WhereSB = New StringBuilder(" and ")
            For Each DBC1 As DBInspector.DBEntities.Column In PrimaryKeys
                WhereSB.Append("(" & MappingDB.FormatColumnName(DBC1.Name) & "=" & MappingDB.FormatFieldValue(CStr(DR(DBC1.Name))) & ")")
            Next
            SB.Append(WhereSB.ToString)
            BatchCount += 1
            If BatchCount > MAX_BATCH_SIZE Then
                DBU1.WhereClause = SB.ToString
                MappingDB.RunSQL(DBU1.UpdateSQL)
                SB = New StringBuilder(" or ")
                BatchCount = 0
            End If
        Next
        If BatchCount > 0 Then
            DBU1.WhereClause = SB.ToString
            MappingDB.RunSQL(DBU1.UpdateSQL)
        End If
    End Sub
    ''' <summary>
    ''' Deletes the mapping rows matching DT's primary key values, batching the same way as
    ''' MarkAsSynchronized, with one delete statement per batch.
    ''' </summary>
    Public Sub RemoveFromMappingTable(ByVal DT As DataTable, ByVal PrimaryKeys As ArrayList)
        Dim BatchCount As Integer
        Const MAX_BATCH_SIZE As Integer = 100
        Dim SB As New StringBuilder(" or ")
        Dim WhereSB As StringBuilder
        For Each DR As DataRow In DT.Rows
            WhereSB = New StringBuilder(" and ")
            For Each DBC1 As DBInspector.DBEntities.Column In PrimaryKeys
                WhereSB.Append("(" & MappingDB.FormatColumnName(DBC1.Name) & "=" & MappingDB.FormatFieldValue(CStr(DR(DBC1.Name))) & ")")
            Next
            SB.Append(WhereSB.ToString)
            BatchCount += 1
            If BatchCount > MAX_BATCH_SIZE Then
                Dim strSQL = "delete from " & MappingDB.FormatTableName(DT.TableName) & " where " & SB.ToString
                MappingDB.RunSQL(strSQL)
                SB = New StringBuilder(" or ")
                BatchCount = 0
            End If
        Next
        If BatchCount > 0 Then
            Dim strSQL = "delete from " & MappingDB.FormatTableName(DT.TableName) & " where " & SB.ToString
            MappingDB.RunSQL(strSQL)
        End If
    End Sub
    ''' <summary>
    ''' Sets DBSynch_DeletedFromSource on every row of the table, since no where clause is given.
    ''' The error is logged and then rethrown, so a caller such as SynchronizeTable's row handler
    ''' stops its loop.
    ''' </summary>
    Public Sub ResetTableToDeleted(ByVal TableName As String, ByVal Deleted As Boolean)
        Try
            Dim strSQL As String = "update " & MappingDB.FormatTableName(TableName) & " set DBSynch_DeletedFromSource=" & _
                                        MappingDB.FormatFieldValue(Deleted.ToString, DBInspector.DBEntities.ColumnTypes.DBBoolean)
            MappingDB.RunSQL(strSQL)
        Catch ex As Exception
            Trace.WriteLine("Table " & TableName & " could not clear its deletion flags (" & ex.Message & ")", "error")
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Walks SourceDT.DefaultView, so any RowFilter left on that view would skip rows; CopyTable
    ''' clears its filter for this reason. A row whose hash differs from the stored one, or which
    ''' has no mapping row, gets a fresh hash, the empty date and DeletedFromSource=False. A row
    ''' whose hash matches has only its deletion flag cleared, so source rows never seen here keep
    ''' their earlier flag value.
    ''' </summary>
    Public Sub SynchronizeTable(ByVal SourceDT As DataTable, ByVal TableName As String, ByVal PrimaryKeys As ArrayList, ByVal DisplayName As String)
        Dim TotalRowsChanged As Integer
        Dim ctr As Integer
        Dim SQL As String
        Dim RowCount As Long = SourceDT.Rows.Count
        Trace.WriteLine("Synchronizing " & DisplayName & " (" & RowCount & " rows)", "info")
        Try
            For Each DRV As DataRowView In SourceDT.DefaultView
                ctr += 1
                ' Example: the 3rd of 12 rows gives 3/12*100 = 25 percent; a zero row count would
                ' give 100.
                Dim PercentComplete As Integer = CInt(IIf(RowCount <> 0, (ctr / RowCount) * 100, 100))
                RaiseEvent StatusChanged("Synchronizing " & TableName & " (" & PercentComplete.ToString("0") & "%)")
                If AbortRequested Then
                    Trace.WriteLine("Aborting transport")
                    ' Clearing all flags means no rows are reported as deleted after an
                    ' interrupted pass, since unvisited rows would otherwise look deleted.
                    ResetTableToDeleted(TableName, False)
                    Trace.WriteLine("Because your transport has been aborted, all records in this table have been marked as valid. To scan this table for deleted records, please run the Synchronize function again without stopping it", "info")
                    Exit For
                End If

                Application.DoEvents()
                Try
                    SQL = ""
                    ' The hash covers every column of the row in column order.
                    Dim CRC64 As Long = CalculateCRC(DRV, SourceDT.Columns.Count)
                    'we found a record. Now we need to see if there are any 
                    'changes
                    Dim sb As New StringBuilder(" and ")
                    ' Key values are formatted as strings here, whatever their column type.
                    SQL = "select " & MappingDB.FormatColumnName("DBSynch_CRC") & " from " & MappingDB.FormatTableName(TableName) & " where "
                    For Each DBC1 As DBInspector.DBEntities.Column In PrimaryKeys
                        Dim strClause = MappingDB.FormatColumnName(DBC1.Name) & "=" & MappingDB.FormatFieldValue(CStr(DRV(DBC1.Name)), DBInspector.DBEntities.ColumnTypes.DBString)
                        sb.Append(strClause)
                    Next
                    SQL &= sb.ToString
                    Dim CRCExists As Boolean
                    Dim DB_CRC64 As Long
                    Using DRX As IDataReader = MappingDB.GetDR(SQL)
                        If DRX.Read Then
                            CRCExists = True
                            ' The hash is stored as text (see the insert below), so it is read
                            ' back through CStr before conversion.
                            DB_CRC64 = CLng(CStr(DRX("DBSynch_CRC")))
                        Else
                            CRCExists = False
                            DB_CRC64 = 0
                        End If
                    End Using
                    Dim DBU As New DBUpdater(MappingDB.FormatTableName(TableName), "", "#")
                    For Each DBC1 As DBInspector.DBEntities.Column In PrimaryKeys
                        DBU.AddField(MappingDB.FormatColumnName(DBC1.Name), CStr(DRV(DBC1.Name)))
                    Next
                    ' A missing mapping row leaves DB_CRC64 at 0, so new rows normally take this
                    ' branch and are inserted.
                    If DB_CRC64 <> CRC64 Then
                        TotalRowsChanged += 1
                        DBU.AddField("DBSynch_CRC", CRC64.ToString)
                        ' The empty date is the marker GetRecordsForUpload looks for.
                        DBU.AddField("DBSynch_WhenLastSynch", MappingLoader.EMPTY_DATE, SQL_DATE_FORMAT_STRING)
                        DBU.AddField("DBSynch_DeletedFromSource", False)
                        If CRCExists Then
                            'run an update statement 
                            DBU.WhereClause = sb.ToString
                            SQL = DBU.UpdateSQL
                        Else
                            'run an insert statement
                            SQL = DBU.InsertSQL
                        End If
                        MappingDB.RunSQL(SQL)
                    Else
                        'no changes. But if we found a record, then reset its DBSynch_DeletedFromSource flag
                        If CRCExists Then
                            DBU.AddField("DBSynch_DeletedFromSource", False)
                            DBU.WhereClause = sb.ToString
                            SQL = DBU.UpdateSQL
                            MappingDB.RunSQL(SQL)
                        End If
                    End If
                Catch ex As Exception
                    ' If the flag reset below itself throws, the exception leaves the loop; the
                    ' Finally still logs the totals.
                    Trace.WriteLine("Row " & ctr & " of " & TableName & " failed (" & ex.Message & "). SQL: " & SQL, "error")
                    ' The row's flag may still be set, so none is left to report a deletion.
                    ResetTableToDeleted(TableName, False)
                End Try
            Next
        Finally
            Trace.WriteLine(TotalRowsChanged & "/" & ctr & " records have changed")
        End Try
    End Sub
    ''' <summary>
    ''' Reads every mapping row still marked for upload, turns each row's keys into a DataView
    ''' filter clause, and copies the matching source rows into a new table per batch of BatchSize
    ''' keys. With BatchSize 100 and 250 pending rows, the result holds tables of up to 100, 100 and
    ''' 50 rows; batches matching nothing are left out. Errors are logged and the tables gathered so
    ''' far are returned.
    ''' </summary>
    Public Function GetRecordsForUpload(ByVal SourceDT As DataTable, ByVal Tablename As String, ByVal Keys As ArrayList, ByVal Fields As String) As DataSet
        ' Used only to format column names and values for the row filter, which applies to the
        ' in-memory source table rather than to MappingDB.
        Dim MDB As New MSAccess("")
        Dim ExtraSQLWhereSB As New StringBuilder(" or ", 100, True)
        Dim Results As New DataSet
        Dim FieldSB As New StringBuilder(",", 100, True)
        For Each strField In Fields.Split(","c)
            If strField <> "" Then
                FieldSB.Append(MDB.FormatColumnName(strField))
            End If
        Next
        Fields = FieldSB.ToString
        Dim SQL As String = "select * from " & MappingDB.FormatTableName(Tablename) & " where " & _
                        "DBSynch_WhenLastSynch=" & MappingDB.FormatFieldValue(MappingLoader.EMPTY_DATE.ToString(SQL_DATE_FORMAT_STRING))
        ' Rows whose date was never set count as pending too.
        SQL &= " or DBSynch_WhenLastSynch is NULL"
        Try
            Using DR As IDataReader = MappingDB.GetDR(SQL)
                Dim KeysInBatch As Integer
                While DR.Read
                    Application.DoEvents()
                    Dim RecordSB As New StringBuilder(" and ", 100, True)
                    For Each DBC1 As DBInspector.DBEntities.Column In Keys
                        Dim ColumnValue = CStr(DR(DBC1.Name))
                        ' Unlike SynchronizeTable, values are formatted by each key column's own
                        ' type.
                        Dim strKeyClause = MDB.FormatColumnName(DBC1.Name) & "=" & MDB.FormatFieldValue(ColumnValue, DBC1.SQLColumnType)
                        RecordSB.Append(strKeyClause)
                    Next
                    ExtraSQLWhereSB.Append("(" & RecordSB.ToString & ")")
                    KeysInBatch += 1
                    If KeysInBatch >= BatchSize Then
                        Dim DT As DataTable = CopyTable(SourceDT, ExtraSQLWhereSB.ToString)
                        If DT.Rows.Count > 0 Then Results.Tables.Add(DT)
                        ExtraSQLWhereSB = New StringBuilder(" or ", 100, True)
                        KeysInBatch = 0
                    End If
                End While
                If KeysInBatch > 0 Then
                    Dim DT As DataTable = CopyTable(SourceDT, ExtraSQLWhereSB.ToString)
                    If DT.Rows.Count > 0 Then Results.Tables.Add(DT)
                End If
            End Using
        Catch ex As Exception
            Trace.WriteLine("The required rows for table '" & Tablename & "' could not be loaded: " & ex.Message, "error")
        End Try
        Return Results
    End Function
    ''' <summary>
    ''' Clone copies only the schema; rows are imported from the filtered default view.
    ''' </summary>
    Private Function CopyTable(ByVal SourceDT As DataTable, ByVal Filter As String) As DataTable
        Dim NewDT As DataTable = SourceDT.Clone
        ' An empty name lets DataSet.Tables.Add assign a default unique name, so several batch
        ' tables can sit in one DataSet without a name clash.
        NewDT.TableName = ""
        SourceDT.DefaultView.RowFilter = Filter
        For Each DRV As DataRowView In SourceDT.DefaultView
            NewDT.ImportRow(DRV.Row)
        Next
        ' Resets the shared view so later passes over SourceDT.DefaultView see all rows.
        SourceDT.DefaultView.RowFilter = ""
        Return NewDT
    End Function
    Public Function GetRecordsForDeletion(ByVal Tablename As String) As DataSet
        ' Rows SynchronizeTable did not clear keep this flag True and are returned here.
        Dim SQL = "select * from " & MappingDB.FormatTableName(Tablename) & " where DBSynch_DeletedFromSource=True"
        Return MappingDB.GetDS(SQL)
    End Function
    ''' <summary>
    ''' Concatenates the text form of each column, with no separator, and returns the hash of that
    ''' string as a Long.
    ''' </summary>
    Private Function CalculateCRC(ByVal DR As DataRowView, ByVal ColumnCount As Integer) As Long
        Dim PackageSB As New System.Text.StringBuilder(1000)
        For ctr As Integer = 0 To ColumnCount - 1
            PackageSB.Append(ToText(DR(ctr)))
        Next
        Dim CRC64 As New Fesersoft.Hashing.crc32
        Return CRC64.CRC(PackageSB.ToString)
    End Function
End Class
