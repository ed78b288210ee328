' Shared helpers that run a command and return its results. The SQL Server overloads always run
' their command as a stored procedure, while the ODBC overload runs plain SQL text inside a
' transaction the caller supplies.
Imports System.Data.SqlClient

Public Class Database
    Public Shared Function GetDT(ByVal Cmd As SqlCommand) As DataTable
        Cmd.CommandType = CommandType.StoredProcedure
        Dim Adapter As New SqlDataAdapter(Cmd)
        Dim Res As New DataTable
        Adapter.Fill(Res)
        Return Res
    End Function

    ''' <summary>
    ''' The command is enlisted in the given transaction because ADO.NET rejects commands on a
    ''' connection with a pending transaction unless they are enlisted.
    ''' </summary>
    Public Shared Function GetDT(ByVal SQL As String, ByVal Transaction As System.Data.Odbc.OdbcTransaction) As DataTable
        Dim Cmd As New System.Data.Odbc.OdbcCommand(SQL, Transaction.Connection)
        Cmd.Transaction = Transaction
        Dim Adapter As New System.Data.Odbc.OdbcDataAdapter(Cmd)
        Dim Res As New DataTable
        Adapter.Fill(Res)
        Return Res
    End Function

    Public Shared Function GetDS(ByVal Cmd As SqlCommand) As DataSet
        Cmd.CommandType = CommandType.StoredProcedure
        Dim Adapter As New SqlDataAdapter(Cmd)
        Dim Res As New DataSet
        Adapter.Fill(Res)
        Return Res
    End Function

    ''' <summary>
    ''' Unlike the adapter methods, ExecuteReader needs an already open connection, and the caller
    ''' must close the returned reader.
    ''' </summary>
    Public Shared Function GetDR(ByVal Cmd As SqlCommand) As SqlDataReader
        Cmd.CommandType = CommandType.StoredProcedure
        Return Cmd.ExecuteReader
    End Function

End Class
