Imports System.Data.Common
Imports System.Globalization
Imports SydaRa.DB.DBInspector.DBEntities

Namespace SydaRa.DB
    ''' <summary>
    ''' A database of one kind (Access, SQL Server, ODBC) behind one connection. The connection opens on
    ''' OpenConnection or on the first command and stays open until CloseConnection. Each kind writes
    ''' names and values in its own dialect.
    ''' </summary>
    Public MustInherit Class BaseDatabase
        Implements IDisposable

        Private _ConnectionString As String = ""
        Private _DBConn As IDbConnection

        ''' <summary>
        ''' Seconds a command may run; 0 waits without limit.
        ''' </summary>
        Public Property CommandTimeout As Integer = 30

        ''' <summary>
        ''' The kind of database, as the user sees it.
        ''' </summary>
        Public MustOverride ReadOnly Property Description As String

        Protected MustOverride Function CreateConnection() As IDbConnection
        Protected MustOverride Function CreateDataAdapter(Cmd As IDbCommand) As DbDataAdapter
        Public MustOverride Function FormatTableName(TableName As String, Optional Owner As String = "") As String
        Public MustOverride Function FormatColumnName(ColumnName As String) As String
        Protected MustOverride Function FormatDate(Value As Date) As String
        Protected MustOverride Function FormatBoolean(Value As Boolean) As String

        Public Property ConnectionString As String
            Get
                Return _ConnectionString
            End Get
            Set(value As String)
                _ConnectionString = value
                If _DBConn IsNot Nothing Then
                    CloseConnection()
                    _DBConn.ConnectionString = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The connection itself, created on first use with the ConnectionString.
        ''' </summary>
        Public ReadOnly Property DBConn As IDbConnection
            Get
                If _DBConn Is Nothing Then
                    _DBConn = CreateConnection()
                    _DBConn.ConnectionString = _ConnectionString
                End If
                Return _DBConn
            End Get
        End Property

        Public Sub OpenConnection()
            If DBConn.State = ConnectionState.Broken Then DBConn.Close()
            If DBConn.State = ConnectionState.Closed Then DBConn.Open()
        End Sub

        Public Sub CloseConnection()
            If _DBConn IsNot Nothing AndAlso _DBConn.State <> ConnectionState.Closed Then _DBConn.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            CloseConnection()
            If _DBConn IsNot Nothing Then _DBConn.Dispose()
            _DBConn = Nothing
        End Sub

#Region "Commands"
        ''' <summary>
        ''' A command for the SQL on the open connection.
        ''' </summary>
        Public Function GetCmd(SQL As String) As IDbCommand
            OpenConnection()
            Dim Cmd As IDbCommand = DBConn.CreateCommand
            Cmd.CommandText = SQL
            Cmd.CommandTimeout = CommandTimeout
            Return Cmd
        End Function

        ''' <summary>
        ''' Runs the SQL and gives the number of rows it changed. A failing statement throws.
        ''' </summary>
        Public Function RunSQL(SQL As String) As Integer
            Using Cmd As IDbCommand = GetCmd(SQL)
                Return Cmd.ExecuteNonQuery
            End Using
        End Function

        Public Function GetDR(SQL As String) As IDataReader
            Return GetCmd(SQL).ExecuteReader
        End Function

        Public Function GetScalar(SQL As String) As Object
            Using Cmd As IDbCommand = GetCmd(SQL)
                Return Cmd.ExecuteScalar
            End Using
        End Function

        ''' <summary>
        ''' The rows of the SQL in a DataTable of its own. With CloseAfterwards, the connection is closed
        ''' once they are read.
        ''' </summary>
        Public Function GetDT(SQL As String, Optional CloseAfterwards As Boolean = False) As DataTable
            Dim DT As New DataTable
            Using Cmd As IDbCommand = GetCmd(SQL)
                CreateDataAdapter(Cmd).Fill(DT)
            End Using
            If CloseAfterwards Then CloseConnection()
            Return DT
        End Function

        ''' <summary>
        ''' One DataTable for each result set of the SQL.
        ''' </summary>
        Public Function GetDS(SQL As String) As DataSet
            Dim DS As New DataSet
            Using Cmd As IDbCommand = GetCmd(SQL)
                CreateDataAdapter(Cmd).Fill(DS)
            End Using
            Return DS
        End Function
#End Region

#Region "Dialect"
        ''' <summary>
        ''' A name without the quotes of any dialect: [x], "x" or `x` give x.
        ''' </summary>
        Protected Shared Function Unquote(Name As String) As String
            Name = Name.Trim
            If Name.Length >= 2 Then
                If Name.StartsWith("[") AndAlso Name.EndsWith("]") Then Return Name.Substring(1, Name.Length - 2).Replace("]]", "]")
                If Name.StartsWith("""") AndAlso Name.EndsWith("""") Then Return Name.Substring(1, Name.Length - 2).Replace("""""", """")
                If Name.StartsWith("`") AndAlso Name.EndsWith("`") Then Return Name.Substring(1, Name.Length - 2)
            End If
            Return Name
        End Function

        ''' <summary>
        ''' The value as a literal of this dialect for a column of the given type: quoted text, a date, a
        ''' boolean or a number. An empty date or number is NULL. A date that cannot be read stays text.
        ''' </summary>
        Public Overridable Function FormatFieldValue(Value As String, Optional Type As ColumnTypes = ColumnTypes.dbString) As String
            If Value Is Nothing Then Value = ""
            Select Case Type
                Case ColumnTypes.dbDateTime, ColumnTypes.dbDate, ColumnTypes.Date
                    If Value.Trim = "" Then Return "NULL"
                    Dim D As Date
                    If ReadDate(Value, D) Then Return FormatDate(D)
                Case ColumnTypes.dbBOOL, ColumnTypes.dbBit, ColumnTypes.DBBoolean, ColumnTypes.Boolean
                    Return FormatBoolean(Conversion.ToBoolean(Value))
                Case ColumnTypes.dbInteger, ColumnTypes.dbDouble
                    If Value.Trim = "" Then Return "NULL"
                    Dim N As Double
                    If Double.TryParse(Value, NumberStyles.Any, CultureInfo.CurrentCulture, N) Then Return N.ToString("R", CultureInfo.InvariantCulture)
            End Select
            Return "'" & Value.Replace("'", "''") & "'"
        End Function

        ''' <summary>
        ''' The fixed forms the parts write ("yyyy MM dd", "yyyy MM d HH:mm:ss", ISO) first, then the
        ''' current culture's, as CStr writes a date.
        ''' </summary>
        Protected Shared Function ReadDate(Value As String, ByRef Result As Date) As Boolean
            Dim Forms As String() = {"yyyy MM d", "yyyy MM d HH:mm:ss", "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-ddTHH:mm:ss"}
            Return Date.TryParseExact(Value.Trim, Forms, CultureInfo.InvariantCulture, DateTimeStyles.None, Result) _
                OrElse Date.TryParse(Value, CultureInfo.CurrentCulture, DateTimeStyles.None, Result)
        End Function
#End Region

#Region "Schema"
        ''' <summary>
        ''' The tables of the database: "owner" and "tablename" (at ordinal 1), by name.
        ''' </summary>
        Public Overridable Function db_GetTables() As DataTable
            Return GetDT("select TABLE_SCHEMA as owner, TABLE_NAME as tablename from INFORMATION_SCHEMA.TABLES " & _
                         "where TABLE_TYPE='BASE TABLE' and TABLE_SCHEMA not in ('information_schema', 'pg_catalog') order by TABLE_NAME", False)
        End Function

        ''' <summary>
        ''' The columns of a table (all, or those of a comma-separated field list) as Column objects, read
        ''' from the schema of an empty result.
        ''' </summary>
        Public Function db_GetColumns(TableName As String, Optional Owner As String = "", Optional Fields As String = "") As ArrayList
            Dim Ret As New ArrayList
            Dim SQL As String = "select " & If(Fields.Trim = "", "*", Fields) & " from " & FormatTableName(TableName, Owner) & " where 1=0"
            Using Cmd As IDbCommand = GetCmd(SQL)
                Using R As IDataReader = Cmd.ExecuteReader(CommandBehavior.KeyInfo)
                    For Each Row As DataRow In R.GetSchemaTable.Rows
                        If Row.Table.Columns.Contains("IsHidden") AndAlso Conversion.ToBoolean(Row("IsHidden")) Then Continue For
                        Dim C As New Column(Conversion.ToText(Row("ColumnName")), ToColumnType(TryCast(Row("DataType"), Type)), Conversion.ToBoolean(Row("IsKey")))
                        C.MaxLength = Conversion.ToInteger(Row("ColumnSize"))
                        C.IsNullable = Conversion.ToBoolean(Row("AllowDBNull"))
                        Ret.Add(C)
                    Next
                End Using
            End Using
            Return Ret
        End Function

        Private Shared Function ToColumnType(T As Type) As ColumnTypes
            Select Case Type.GetTypeCode(T)
                Case TypeCode.String
                    Return ColumnTypes.dbString
                Case TypeCode.Char
                    Return ColumnTypes.dbChar
                Case TypeCode.DateTime
                    Return ColumnTypes.dbDateTime
                Case TypeCode.Boolean
                    Return ColumnTypes.dbBit
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64
                    Return ColumnTypes.dbInteger
                Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    Return ColumnTypes.dbDouble
            End Select
            Return ColumnTypes.UnknownType
        End Function
#End Region

#Region "Kinds"
        ''' <summary>
        ''' One instance of each kind of database.
        ''' </summary>
        Public Shared Function GetAvailableTypes() As List(Of BaseDatabase)
            Dim Ret As New List(Of BaseDatabase)
            For Each T As Type In GetType(BaseDatabase).Assembly.GetTypes
                If T.IsSubclassOf(GetType(BaseDatabase)) AndAlso Not T.IsAbstract Then Ret.Add(CType(Activator.CreateInstance(T), BaseDatabase))
            Next
            Ret.Sort(Function(A, B) String.Compare(A.Description, B.Description))
            Return Ret
        End Function

        ''' <summary>
        ''' A new database of the kind with this full type name, or Nothing when there is no such kind.
        ''' </summary>
        Public Shared Function CreateInstance(FullTypeName As String) As BaseDatabase
            Dim T As Type = GetType(BaseDatabase).Assembly.GetType(FullTypeName, False)
            If T Is Nothing OrElse Not T.IsSubclassOf(GetType(BaseDatabase)) OrElse T.IsAbstract Then Return Nothing
            Return CType(Activator.CreateInstance(T), BaseDatabase)
        End Function
#End Region

    End Class
End Namespace
