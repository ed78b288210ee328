' Builds the ODBC source database for a synchronization either from a DSN name plus the inherited
' source credentials or from a full connection string, with UseDSNConnectionString choosing
' between the two. CreateSourceDatabase and CheckSettings use the same choice, so the settings
' check reports exactly the case in which source creation would throw for a missing value.
Imports SydaRa.DB
Imports DatabaseSynchLibrary.synchronizeDatabase
Imports SydaRa

Namespace SynchronizeDSN

    Public Class SynchronizeDSN : Inherits synchronizeDatabase.SynchronizeDatabase

        Public SourceDSN As String = ""
        Public UseDSNConnectionString As Boolean = True    'True to use the dsn connection string, false to use the defined connection string. In most cases, the DSN connection string will be the more accurate. 
        ''' <summary>
        ''' Read only when UseDSNConnectionString is False, in which case SourceDSN is ignored.
        ''' </summary>
        Public ConnectionString As String = ""

        Protected Overrides Sub CreateSourceDatabase()
            If UseDSNConnectionString = True Then
                If SourceDSN <> "" Then
                    ' With SourceDSN "Sales" and username "admin", this gives
                    ' "Dsn=Sales;Uid=admin;Pwd=" followed by the password, with each value
                    ' inserted as it stands.
                    Dim DSNConnectionString = "Dsn=" & SourceDSN & ";Uid=" & SourceDBUsername & ";Pwd=" & SourceDBPassword
                    _SourceDB = New ODBCDatabase(DSNConnectionString)
                Else
                    ' An empty DSN throws here rather than leaving _SourceDB unset, even if
                    ' ConnectionString holds a value.
                    Throw New Exception("No DSN has been specified")
                End If
            Else
                If ConnectionString <> "" Then
                    _SourceDB = New ODBCDatabase(ConnectionString)
                Else
                    Throw New Exception("No connection string has been specified")
                End If
            End If

        End Sub

        Private Sub CreateMappingDatabaseStructure()
            Try
                Dim ml As New synchronizeDatabase.MappingLoader
                MappingDB.OpenConnection()
                ' The connection is opened first because the loader writes the mappings through
                ' MappingDB. The Finally closes it whether or not that succeeds, and failures are
                ' only traced, never rethrown.
                ml.CreateMappingsInDatabase(MappingDB, Me)
                Trace.WriteLine("The transport data structure is valid")
            Catch ex As Exception
                Trace.WriteLine("The transport data may not have been loaded: " & ex.Message, "error")
            Finally
                MappingDB.CloseConnection()
            End Try
        End Sub

        Public Overrides ReadOnly Property SynchName() As String
            Get
                Return "DSN Database"
            End Get
        End Property

        Public Overrides ReadOnly Property SynchDescription() As String
            Get
                Return "Transfers data from a specified DSN connection"
            End Get
        End Property

        Public Overrides Function GetSettingsControl() As TorteTo.SettingsControlBase
            ' The control is given this instance as the synchronization it edits.
            Dim sc As New SettingsControl
            sc.SynchToEdit = Me
            Return sc
        End Function

        Public Overrides Function CheckSettings() As String
            Dim sb As New SydaRa.Text.StringBuilder(vbCrLf, 100, True)
            sb.Append(CheckCommonSettings)

            ' A missing source is reported when the value that UseDSNConnectionString selects is
            ' empty.
            If (UseDSNConnectionString AndAlso SourceDSN = "") OrElse (Not UseDSNConnectionString AndAlso ConnectionString = "") Then
                sb.Append("Please specify a source database")
            End If

            Return sb.ToString

        End Function

    End Class

End Namespace
