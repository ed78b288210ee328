' Ensures that each mapped table exists in the target database with one string column per key
' column, plus three bookkeeping columns for a CRC, a last-synch time and a deleted flag.
' CreateMappingsInDatabase stores the database on the instance, then checks each mapping. It uses
' TableIsValid to probe whether the table exists and StructureValid to probe its columns. A
' missing table is created, and a table lacking any expected column is dropped and recreated. The
' private helpers rely on the DB field, so CreateMappingsInDatabase must run first.
Imports SydaRa.DB
Imports SydaRa.DB.DBInspector.DBEntities
Imports SydaRa

Namespace synchronizeDatabase
    Public Class MappingLoader
        ''' <summary>
        ''' Set only by CreateMappingsInDatabase, and read by every private helper.
        ''' </summary>
        Private DB As SydaRa.DB.BaseDatabase
        Public Const CRC_FIELD_NAME = "DBSynch_CRC"
        Public Const TIMESTAMP_FIELD_NAME = "DBSynch_WhenLastSynch"
        Public Const DELETED_FIELD_NAME = "DBSynch_DeletedFromSource"
        Public Shared EMPTY_DATE As DateTime

        Sub CreateMappingsInDatabase(ByVal DB As BaseDatabase, ByVal Synch As SynchronizeDatabase)
            Dim C As DBMapping
            Me.DB = DB
            For Each C In Synch.Mappings
                ' The throw stops the loop, so tables already created or rebuilt for earlier
                ' mappings stay changed.
                If C.Fields = "" Then Throw New Exception("No fields have been specified for table " & C.TableName)
                If Not TableIsValid(C.TableName) Then
                    'Create table from scratch
                    CreateStructure(C.TableName, C.PrimaryKeys, False)
                ElseIf Not StructureValid(C.TableName, C.PrimaryKeys) Then
                    'Create table and drop anything that is in the way
                    CreateStructure(C.TableName, C.PrimaryKeys, True)
                End If
            Next
        End Sub

        Private Sub CreateStructure(ByVal TableName As String, ByVal Columns As ArrayList, ByVal DropTable As Boolean)
            Trace.WriteLine("Creating table " & TableName)
            Dim C As Column
            Dim SQL As String

            ' A failed drop is only traced, so the create below then meets an existing table; that
            ' failure is traced too.
            If DropTable Then
                SQL = "drop table " & DB.FormatTableName(TableName, "")
                Try
                    DB.RunSQL(SQL)
                Catch Ex As Exception
                    Trace.WriteLine("Could not drop table '" & TableName & "': " & Ex.Message, "error")
                End Try
            End If

            SQL = "create table " & DB.FormatTableName(TableName, "") & " ("
            ' Only the key columns become table columns, each typed as string.
            For Each C In Columns
                SQL = SQL & DB.FormatColumnName(C.Name(False)) & " string,"  'This happens to work on all databases.
            Next
            ' The bookkeeping names are appended without FormatColumnName, unlike the key columns.
            SQL = SQL & CRC_FIELD_NAME & " string, "
            SQL = SQL & TIMESTAMP_FIELD_NAME & " datetime, "
            SQL = SQL & DELETED_FIELD_NAME & " bit"
            SQL = SQL & ")"
            Try
                DB.RunSQL(SQL)
            Catch EX2 As Exception
                Trace.WriteLine("SQL failed (" & SQL & "): " & EX2.Message, "error")
            End Try
        End Sub

        Private Function TableIsValid(ByVal TableName As String) As Boolean
            ' Any exception counts as a missing table, including connection or permission errors.
            Dim SQL As String = "select top 1 * from " & DB.FormatTableName(TableName, "")
            Try
                DB.RunSQL(SQL)
                Return True     'Table exists, and in SOME form, DBSynch has access to it!
            Catch Ex As Exception
                Return False    'Table does not exist
            End Try
        End Function

        Private Function StructureValid(ByVal TableName As String, ByVal Columns As ArrayList) As Boolean
            Dim Fields As String
            Dim C As Column
            Dim SQL As String

            ' Fields starts as Nothing, which VB concatenation treats as an empty string.
            For Each C In Columns
                Fields = Fields & DB.FormatColumnName(C.Name(False)) & ","
            Next
            Fields = Fields & CRC_FIELD_NAME & "," & TIMESTAMP_FIELD_NAME & ", " & DELETED_FIELD_NAME
            ' Naming every expected column makes the select fail when any one of them is missing.
            SQL = "select top 1 " & Fields & " from " & DB.FormatTableName(TableName, "")
            Try
                DB.RunSQL(SQL)
                Return True
            Catch Ex As Exception
                ' Missing columns leave the plain table probe working; if it fails as well, the
                ' table could not be reached, so the error is passed on rather than read as invalid.
                If Not TableIsValid(TableName) Then Throw
                Return False
            End Try
        End Function
    End Class
End Namespace
