Imports System.Data.Common
Imports System.Globalization

Namespace SydaRa.DB
    ''' <summary>
    ''' A Microsoft Access (.mdb) file through the Jet engine over OLE DB where the platform has it
    ''' (Windows). Elsewhere the Jet engine stand-in (stubs/Jet, JetStandIn) opens the file with the same
    ''' connection string and takes the same Jet SQL.
    ''' </summary>
    Public Class MSAccess
        Inherits BaseDatabase

        Public Sub New()
        End Sub

        Public Sub New(Path As String)
            Me.New(Path, "", "", "")
        End Sub

        ''' <summary>
        ''' With a workgroup file (.mdw), the user and password are those of the workgroup.
        ''' </summary>
        Public Sub New(Path As String, Workgroup As String, User As String, Password As String)
            Dim B As New DbConnectionStringBuilder
            B("Provider") = "Microsoft.Jet.OLEDB.4.0"
            B("Data Source") = Path
            If Workgroup <> "" Then B("Jet OLEDB:System database") = Workgroup
            If User <> "" Then
                B("User ID") = User
                B("Password") = Password
            End If
            ConnectionString = B.ConnectionString
        End Sub

        Private Shared ReadOnly Property HasJet As Boolean
            Get
                Return Environment.OSVersion.Platform = PlatformID.Win32NT
            End Get
        End Property

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Microsoft Access"
            End Get
        End Property

        Protected Overrides Function CreateConnection() As IDbConnection
            If HasJet Then Return New OleDb.OleDbConnection
            Return New JetStandIn.JetConnection
        End Function

        Protected Overrides Function CreateDataAdapter(Cmd As IDbCommand) As DbDataAdapter
            If HasJet Then Return New OleDb.OleDbDataAdapter(CType(Cmd, OleDb.OleDbCommand))
            Return New JetStandIn.JetDataAdapter(CType(Cmd, JetStandIn.JetCommand))
        End Function

        ''' <summary>
        ''' Access has no owners: the owner is not used.
        ''' </summary>
        Public Overrides Function FormatTableName(TableName As String, Optional Owner As String = "") As String
            Return FormatColumnName(TableName)
        End Function

        Public Overrides Function FormatColumnName(ColumnName As String) As String
            Return "[" & Unquote(ColumnName) & "]"
        End Function

        Protected Overrides Function FormatDate(Value As Date) As String
            Return "#" & Value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "#"
        End Function

        Protected Overrides Function FormatBoolean(Value As Boolean) As String
            Return If(Value, "True", "False")
        End Function

        Public Overrides Function db_GetTables() As DataTable
            OpenConnection()
            Dim Ret As New DataTable
            Ret.Columns.Add("owner")
            Ret.Columns.Add("tablename")
            Dim Tables As DataRow() = CType(DBConn, DbConnection).GetSchema("Tables").Select("TABLE_TYPE='TABLE'", "TABLE_NAME")
            For Each Row As DataRow In Tables
                Ret.Rows.Add("", Row("TABLE_NAME"))
            Next
            Return Ret
        End Function

    End Class
End Namespace
