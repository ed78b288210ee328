' Stand-in for the Microsoft Jet engine (Access .mdb files) where the platform has none (Mono on Linux).
' JetConnection takes the same OLE DB connection string as Jet ("Data Source", "Jet OLEDB:System database",
' "User ID", "Password") and opens the file with SQLite (Mono.Data.Sqlite). As with Jet, the file must exist (an
' empty file is an empty database) and so must a workgroup file that is named. The stand-in has no user security:
' the user and password are not checked. Commands go through JetSql.Translate.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Public Class JetConnection
    Inherits DbConnection

    Private _ConnectionString As String = ""
    Friend Inner As SqliteConnection

    Shared Sub New()
        SqliteFunction.RegisterFunction(GetType(JetTextCollation))
    End Sub

    Public Sub New()
    End Sub

    Public Sub New(ConnectionString As String)
        _ConnectionString = ConnectionString
    End Sub

    Public Overrides Property ConnectionString As String
        Get
            Return _ConnectionString
        End Get
        Set(value As String)
            _ConnectionString = value
        End Set
    End Property

    Private Function Setting(Name As String) As String
        Dim B As New DbConnectionStringBuilder With {.ConnectionString = _ConnectionString}
        If Not B.ContainsKey(Name) Then Return ""
        Dim Value As String = CStr(B(Name))
        ' Jet paths are Windows paths; the native library does not see MONO_IOMAP.
        If IO.Path.DirectorySeparatorChar = "/"c Then Value = Value.Replace("\"c, "/"c)
        Return Value
    End Function

    Public Overrides ReadOnly Property DataSource As String
        Get
            Return Setting("Data Source")
        End Get
    End Property

    Public Overrides ReadOnly Property Database As String
        Get
            Return ""
        End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion As String
        Get
            Return "04.00.0000"
        End Get
    End Property

    Public Overrides ReadOnly Property State As ConnectionState
        Get
            If Inner Is Nothing Then Return ConnectionState.Closed
            Return Inner.State
        End Get
    End Property

    Public Overrides Sub Open()
        Dim Path As String = DataSource
        If Path = "" OrElse Not IO.File.Exists(Path) Then Throw New IO.FileNotFoundException("Could not find file '" & Path & "'.", Path)
        Dim Workgroup As String = Setting("Jet OLEDB:System database")
        If Workgroup <> "" AndAlso Not IO.File.Exists(Workgroup) Then Throw New Exception("The workgroup information file is missing or opened exclusively by another user.")
        Close()
        Inner = New SqliteConnection("Data Source=" & Path)
        Inner.Open()
    End Sub

    Public Overrides Sub Close()
        If Inner IsNot Nothing Then
            Inner.Dispose()
            Inner = Nothing
        End If
    End Sub

    Public Overrides Sub ChangeDatabase(databaseName As String)
        Throw New NotSupportedException("A Jet database is one file; open another connection instead.")
    End Sub

    Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
        Return Inner.BeginTransaction(isolationLevel)
    End Function

    Protected Overrides Function CreateDbCommand() As DbCommand
        Return New JetCommand With {.Connection = Me}
    End Function

    ''' <summary>
    ''' "Tables" as Jet's OLE DB provider gives it: TABLE_NAME and TABLE_TYPE ("TABLE" for user tables).
    ''' </summary>
    Public Overrides Function GetSchema(collectionName As String) As DataTable
        If Not String.Equals(collectionName, "Tables", StringComparison.OrdinalIgnoreCase) Then Throw New NotSupportedException("The schema collection '" & collectionName & "' is not available.")
        Dim Ret As New DataTable("Tables")
        Ret.Columns.Add("TABLE_NAME")
        Ret.Columns.Add("TABLE_TYPE")
        Using Cmd As New SqliteCommand("select name from sqlite_master where type='table' and name not like 'sqlite\_%' escape '\' order by name", Inner)
            Using R As SqliteDataReader = Cmd.ExecuteReader
                While R.Read
                    Ret.Rows.Add(R.GetString(0), "TABLE")
                End While
            End Using
        End Using
        Return Ret
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then Close()
        MyBase.Dispose(disposing)
    End Sub

End Class

Public Class JetCommand
    Inherits DbCommand

    Private ReadOnly Inner As New SqliteCommand
    Private _Connection As JetConnection

    Public Overrides Property CommandText As String = ""

    Public Overrides Property CommandTimeout As Integer
        Get
            Return Inner.CommandTimeout
        End Get
        Set(value As Integer)
            Inner.CommandTimeout = value
        End Set
    End Property

    Public Overrides Property CommandType As CommandType = CommandType.Text
    Public Overrides Property DesignTimeVisible As Boolean
    Public Overrides Property UpdatedRowSource As UpdateRowSource

    Protected Overrides Property DbConnection As DbConnection
        Get
            Return _Connection
        End Get
        Set(value As DbConnection)
            _Connection = CType(value, JetConnection)
        End Set
    End Property

    Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
        Get
            Return Inner.Parameters
        End Get
    End Property

    Protected Overrides Property DbTransaction As DbTransaction
        Get
            Return Inner.Transaction
        End Get
        Set(value As DbTransaction)
            Inner.Transaction = CType(value, SqliteTransaction)
        End Set
    End Property

    Public Overrides Sub Cancel()
        Inner.Cancel()
    End Sub

    Protected Overrides Function CreateDbParameter() As DbParameter
        Return Inner.CreateParameter
    End Function

    Public Overrides Sub Prepare()
        If _Connection Is Nothing OrElse _Connection.State <> ConnectionState.Open Then Throw New InvalidOperationException("The connection is not open.")
        Inner.Connection = _Connection.Inner
        Inner.CommandText = JetSql.Translate(CommandText)
    End Sub

    Public Overrides Function ExecuteNonQuery() As Integer
        Prepare()
        Return Inner.ExecuteNonQuery
    End Function

    Public Overrides Function ExecuteScalar() As Object
        Prepare()
        Return Inner.ExecuteScalar
    End Function

    Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
        Prepare()
        Return Inner.ExecuteReader(behavior)
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then Inner.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class

Public Class JetDataAdapter
    Inherits DbDataAdapter

    Public Sub New(SelectCommand As JetCommand)
        Me.SelectCommand = SelectCommand
    End Sub

End Class

''' <summary>
''' Jet compares and sorts text without case. This orders text as String.Compare of the lower-cased values,
''' the comparison the parts use when they merge sorted rows with their own lists.
''' </summary>
<SqliteFunction(Name:="JETTEXT", FuncType:=FunctionType.Collation)>
Public Class JetTextCollation
    Inherits SqliteFunction

    Public Overrides Function Compare(param1 As String, param2 As String) As Integer
        Return String.Compare(param1.ToLower, param2.ToLower)
    End Function

End Class
