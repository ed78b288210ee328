' Makes sure each mapping has a database table to hold its data. CreateMappingsInDatabase walks
' the mappings and probes each table twice: first with a plain select, then with a select of its
' key columns plus the three bookkeeping columns. A missing table is created, and one that fails
' the second probe is dropped and rebuilt. All probes and table changes go through the stored DB,
' which the entry method sets before any private helper runs.
Imports SydaRa.DB
Imports SydaRa.DB.DBInspector.DBEntities

Public Class MappingLoader

   Dim DB As SydaRa.DB.BaseDatabase

   Public Const CRC_FIELD_NAME As String = "DBSynch_CRC"
   Public Const TIMESTAMP_FIELD_NAME As String = "DBSynch_WhenLastSynch"
   Public Const [DELETED_FIELD_NAME] As String = "DBSynch_DeletedFromSource"
   Public Shared EMPTY_DATE As Date

   Public Sub CreateMappingsInDatabase(ByVal DB As SydaRa.DB.BaseDatabase, ByVal Synch As SynchronizeQuickBooks)
      Me.DB = DB

      Dim Mapping As QbXmlMapping
      For Each Mapping In Synch.Mappings
         ' A mapping with no Columns throws and ends the loop, so later mappings are not processed
         ' either.
         If Mapping.Fields = "" Then
            Throw New Exception("No fields have been specified for table " & Mapping.TableName)
         End If
         If Not TableIsValid(Mapping.TableName) Then
            CreateStructure(Mapping.TableName, Mapping.PrimaryKeys, False)
         ElseIf Not StructureValid(Mapping.TableName, Mapping.PrimaryKeys) Then
            CreateStructure(Mapping.TableName, Mapping.PrimaryKeys, True)
         End If
      Next
   End Sub

   ''' <summary>
   ''' Builds the table from the primary key columns only, each typed string, followed by the CRC
   ''' text, last-synch datetime and deleted bit columns.
   ''' </summary>
   Private Sub CreateStructure(ByVal TableName As String, ByVal Columns As ArrayList, ByVal DropTable As Boolean)
      Trace.WriteLine("Creating table " & TableName)

      If DropTable Then
         Dim SQL As String = "drop table " & DB.FormatTableName(TableName, "")
         ' A failed drop is logged and creation still goes ahead, so the create below may then
         ' fail against the table that remains.
         Try
            Call DB.RunSQL(SQL)
         Catch Ex As Exception
            Trace.WriteLine("Could not drop table '" & TableName & "': " & Ex.Message, "error")
         End Try
      End If

      Dim Col As Column
      Dim SQL2 As String
      SQL2 = "create table " & DB.FormatTableName(TableName, "") & " ("
      For Each Col In Columns
         SQL2 = SQL2 & DB.FormatColumnName(Col.Name(False)) & " string,"
      Next

      SQL2 = SQL2 & "DBSynch_CRC string, "
      SQL2 = SQL2 & "DBSynch_WhenLastSynch datetime, "
      SQL2 = SQL2 & "DBSynch_DeletedFromSource bit"
      SQL2 = SQL2 & ")"
      ' Creation errors are logged, not thrown, so the caller moves on to the next mapping.
      Try
         Call DB.RunSQL(SQL2)
      Catch Ex As Exception
         Trace.WriteLine("SQL failed (" & SQL2 & "): " & Ex.Message, "error")
      End Try
   End Sub

   ''' <summary>
   ''' Any exception from the probe, not just a missing table, counts as the table being absent.
   ''' </summary>
   Private Function TableIsValid(ByVal TableName As String) As Boolean
      Dim SQL As String = "select top 1 * from " & DB.FormatTableName(TableName, "")

      Try
         Call DB.RunSQL(SQL)
         Return True
      Catch Ex As Exception
         Return False
      End Try
   End Function

   ''' <summary>
   ''' Passes when every key column and the three bookkeeping columns can be selected; extra columns
   ''' in the table are not checked.
   ''' </summary>
   Private Function StructureValid(ByVal TableName As String, ByVal Columns As ArrayList) As Boolean
      Dim ColumnList As String
      Dim Col As Column
      For Each Col In Columns
         ColumnList = ColumnList & DB.FormatColumnName(Col.Name(False)) & ","
      Next
      ColumnList = ColumnList & "DBSynch_CRC,DBSynch_WhenLastSynch, DBSynch_DeletedFromSource"

      Dim SQL As String = "select top 1 " & ColumnList & " from " & DB.FormatTableName(TableName, "")

      Try
         Call DB.RunSQL(SQL)
         Return True
      Catch Ex As Exception
         Return False
      End Try
   End Function

   Public Sub New()
   End Sub

End Class
