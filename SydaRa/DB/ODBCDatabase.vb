Imports System.Data.Common
Imports System.Data.Odbc
Imports System.Globalization

Namespace SydaRa.DB
    ''' <summary>
    ''' A database through an ODBC driver (a DSN or a driver connection string), in ANSI SQL: names in
    ''' double quotes, dates as ODBC escapes, TRUE and FALSE. Mono's OdbcConnection.GetSchema throws, so
    ''' the schema comes from INFORMATION_SCHEMA and from the reader's schema table.
    ''' </summary>
    Public Class ODBCDatabase
        Inherits BaseDatabase

        Public Sub New()
        End Sub

        Public Sub New(ConnectionString As String)
            Me.ConnectionString = ConnectionString
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return "ODBC"
            End Get
        End Property

        Public Shadows ReadOnly Property DBConn As OdbcConnection
            Get
                Return CType(MyBase.DBConn, OdbcConnection)
            End Get
        End Property

        Protected Overrides Function CreateConnection() As IDbConnection
            Return New OdbcConnection
        End Function

        Protected Overrides Function CreateDataAdapter(Cmd As IDbCommand) As DbDataAdapter
            Return New OdbcDataAdapter(CType(Cmd, OdbcCommand))
        End Function

        ''' <summary>
        ''' Tables are named as the data source sees them; the owner is not used.
        ''' </summary>
        Public Overrides Function FormatTableName(TableName As String, Optional Owner As String = "") As String
            Return FormatColumnName(TableName)
        End Function

        Public Overrides Function FormatColumnName(ColumnName As String) As String
            Return """" & Unquote(ColumnName).Replace("""", """""") & """"
        End Function

        Protected Overrides Function FormatDate(Value As Date) As String
            Return "{ts '" & Value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'}"
        End Function

        Protected Overrides Function FormatBoolean(Value As Boolean) As String
            Return If(Value, "TRUE", "FALSE")
        End Function

    End Class
End Namespace
