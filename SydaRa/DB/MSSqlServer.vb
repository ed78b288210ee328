Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Globalization

Namespace SydaRa.DB
    ''' <summary>
    ''' A Microsoft SQL Server database over System.Data.SqlClient.
    ''' </summary>
    Public Class MSSqlServer
        Inherits BaseDatabase

        ''' <summary>
        ''' Activator.CreateInstance in GetAvailableTypes and CreateInstance needs this
        ''' parameterless constructor.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ConnectionString As String)
            ' The string is only stored here; it reaches a SqlConnection when DBConn is first
            ' read.
            Me.ConnectionString = ConnectionString
        End Sub

        ''' <summary>
        ''' Without a user name the connection uses Windows (trusted) security.
        ''' </summary>
        Public Sub New(Server As String, Database As String, User As String, Password As String, ApplicationName As String)
            Dim B As New SqlConnectionStringBuilder
            B.DataSource = Server
            B.InitialCatalog = Database
            ' In VB, Nothing equals "", so a missing user also selects trusted security and the
            ' password is ignored.
            If User = "" Then
                B.IntegratedSecurity = True
            Else
                B.UserID = User
                B.Password = Password
            End If
            B.ApplicationName = ApplicationName
            ConnectionString = B.ConnectionString
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Microsoft SQL Server"
            End Get
        End Property

        ''' <summary>
        ''' Shadows gives callers typed as MSSqlServer the SqlConnection; through BaseDatabase the
        ''' same connection is seen as IDbConnection.
        ''' </summary>
        Public Shadows ReadOnly Property DBConn As SqlConnection
            Get
                Return CType(MyBase.DBConn, SqlConnection)
            End Get
        End Property

        Protected Overrides Function CreateConnection() As IDbConnection
            Return New SqlConnection
        End Function

        Protected Overrides Function CreateDataAdapter(Cmd As IDbCommand) As DbDataAdapter
            Return New SqlDataAdapter(CType(Cmd, SqlCommand))
        End Function

        Public Overrides Function FormatTableName(TableName As String, Optional Owner As String = "") As String
            ' Owner "dbo" and table "Orders" give [dbo].[Orders]; a blank owner gives [Orders].
            If Owner Is Nothing OrElse Owner.Trim = "" Then Return FormatColumnName(TableName)
            Return FormatColumnName(Owner) & "." & FormatColumnName(TableName)
        End Function

        Public Overrides Function FormatColumnName(ColumnName As String) As String
            ' Quoting is stripped first, then each closing bracket is doubled: "[a]]b]" unquotes
            ' to a]b and comes back as [a]]b].
            Return "[" & Unquote(ColumnName).Replace("]", "]]") & "]"
        End Function

        Protected Overrides Function FormatDate(Value As Date) As String
            ' The ISO form with a T is read the same whatever the server's language or date format
            ' setting.
            Return "'" & Value.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture) & "'"
        End Function

        Protected Overrides Function FormatBoolean(Value As Boolean) As String
            ' Booleans are written as the bit literals 1 and 0.
            Return If(Value, "1", "0")
        End Function

    End Class
End Namespace
