Imports SydaRa.DB.DBInspector.DBEntities

''' <summary>
''' Reads the structure of one database (its tables and their columns) and compares it with another
''' inspector's. Both run on a worker thread: IsFinished tells when the work has ended, and WasAborted that it
''' stopped before its end (RequestAbort, or an error, which is traced). An abort stays requested for the life
''' of the inspector. An inspector saved with SaveObjectToDisk keeps its tables and has no connection, so it
''' opens nothing and a load leaves its tables as they were read back.
''' </summary>
Public MustInherit Class BaseInspector
    Implements IDisposable

    Public Delegate Sub CompleteDelegate(ByVal Success As Boolean)

    ''' <summary>The structure read by the last load.</summary>
    Public Tables As New List(Of Table)

    ''' <summary>
    ''' The SqlCommands that turn this inspector's database into the one compared with it.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public PendingSql As New ArrayList

    Private Database As BaseDatabase
    Private _IsFinished As Boolean = True
    Private _WasAborted As Boolean = False
    Private AbortRequested As Boolean = False

    Protected Sub New(ByVal Database As BaseDatabase)
        Me.Database = Database
    End Sub

    ''' <summary>
    ''' The type of a column as this database writes it in DDL, such as text(50).
    ''' </summary>
    Protected MustOverride Function FormatColumnType(ByVal C As Column) As String

    Protected Overridable Function AddColumnSql(ByVal TableName As String, ByVal ColumnDefinition As String) As String
        Return "alter table " & TableName & " add " & ColumnDefinition
    End Function

    Public Function GetConnection() As BaseDatabase
        Return Me.Database
    End Function

    Private ReadOnly Property HasConnection() As Boolean
        Get
            Return Me.Database.ConnectionString <> ""
        End Get
    End Property

    Public Sub OpenConnection()
        If Me.HasConnection Then Me.Database.OpenConnection()
    End Sub

    Public Sub CloseConnection()
        Me.Database.CloseConnection()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Database.Dispose()
    End Sub

    Public Sub RequestAbort()
        Me.AbortRequested = True
    End Sub

    <Xml.Serialization.XmlIgnore()> Public ReadOnly Property IsFinished() As Boolean
        Get
            Return Threading.Volatile.Read(Me._IsFinished)
        End Get
    End Property

    <Xml.Serialization.XmlIgnore()> Public ReadOnly Property WasAborted() As Boolean
        Get
            Return Me._WasAborted
        End Get
    End Property

    ''' <summary>
    ''' The pending commands that are not ignored.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public ReadOnly Property SelectedSql() As ArrayList
        Get
            Dim Ret As New ArrayList
            Dim Cmd As SqlCommand
            For Each Cmd In Me.PendingSql
                If Not Cmd.Ignore Then Ret.Add(Cmd)
            Next
            Return Ret
        End Get
    End Property

#Region " Threads "
    Public Sub LoadThreaded(ByVal OnComplete As CompleteDelegate)
        Me.Start(AddressOf Me.Load, OnComplete)
    End Sub

    ''' <summary>
    ''' Fills Destination.PendingSql with the commands that turn the destination into this database, in
    ''' script order: drop the tables the source lacks, create the tables the destination lacks (with their
    ''' columns), then in each table present on both sides add, alter and drop columns. Tables are compared
    ''' by owner and name, columns by name, both without case.
    ''' </summary>
    Public Sub CompareThreaded(ByVal Destination As BaseInspector, ByVal DropTables As Boolean, ByVal CreateTables As Boolean, ByVal AddColumns As Boolean, ByVal AlterColumns As Boolean, ByVal DropColumns As Boolean, ByVal OnComplete As CompleteDelegate)
        Me.Start(Sub() Me.Compare(Destination, DropTables, CreateTables, AddColumns, AlterColumns, DropColumns), OnComplete)
    End Sub

    Private Sub Start(ByVal Work As Action, ByVal OnComplete As CompleteDelegate)
        Me._IsFinished = False
        Dim Worker As New Threading.Thread(Sub() Me.Run(Work, OnComplete))
        Worker.IsBackground = True
        Worker.Start()
    End Sub

    Private Sub Run(ByVal Work As Action, ByVal OnComplete As CompleteDelegate)
        Dim Success As Boolean = False
        Try
            Work()
            Success = Not Me.AbortRequested
        Catch ex As Exception
            Trace.WriteLine("The database inspector stopped: " & ex.Message, "error")
        End Try
        Me._WasAborted = Not Success
        Try
            If OnComplete IsNot Nothing Then OnComplete(Success)
        Finally
            Threading.Volatile.Write(Me._IsFinished, True)
        End Try
    End Sub
#End Region

#Region " Load() "
    Private Sub Load()
        If Not Me.HasConnection Then Return

        Dim Loaded As New List(Of Table)
        Dim Row As DataRow
        For Each Row In Me.Database.db_GetTables.Rows
            If Me.AbortRequested Then Return
            Dim T As New Table
            T.Owner = CStr(Row("owner"))
            T.Name = CStr(Row("tablename"))
            Dim C As Column
            For Each C In Me.Database.db_GetColumns(T.Name, T.Owner)
                T.Columns.Add(C)
            Next
            Loaded.Add(T)
        Next
        Me.Tables = Loaded
    End Sub
#End Region

#Region " Compare() "
    Private Sub Compare(ByVal Destination As BaseInspector, ByVal DropTables As Boolean, ByVal CreateTables As Boolean, ByVal AddColumns As Boolean, ByVal AlterColumns As Boolean, ByVal DropColumns As Boolean)
        Destination.PendingSql.Clear()
        Dim Db As BaseDatabase = Destination.GetConnection
        Dim T As Table
        Dim C As Column

        If DropTables Then
            For Each T In Destination.Tables
                If Me.AbortRequested Then Return
                If FindTable(Me.Tables, T) Is Nothing Then
                    Dim Cmd As New SqlCommand(SqlCommand.SqlCommandTypes.DropTable, "Drop table " & T.Name, "The table " & T.Name & " is not in the source database", "Warning: running this SQL will delete the table and all its data from the destination database")
                    Cmd.SQL.Add("drop table " & Db.FormatTableName(T.Name, T.Owner))
                    Destination.PendingSql.Add(Cmd)
                End If
            Next
        End If

        For Each T In Me.Tables
            If Me.AbortRequested Then Return
            Dim TableName As String = Db.FormatTableName(T.Name, T.Owner)
            Dim Other As Table = FindTable(Destination.Tables, T)

            If Other Is Nothing Then
                If CreateTables Then
                    Dim Definitions As New Text.StringBuilder(", ", 100, True)
                    Dim Keys As New Text.StringBuilder(", ", 100, True)
                    For Each C In T.Columns
                        Definitions.Append(Destination.FormatColumn(C))
                        If C.PrimaryKey Then Keys.Append(Db.FormatColumnName(C.Name(False)))
                    Next
                    If Keys.Length > 0 Then Definitions.Append("constraint " & Db.FormatColumnName("PK_" & T.Name) & " primary key (" & Keys.ToString & ")")
                    Dim Cmd As New SqlCommand(SqlCommand.SqlCommandTypes.CreateTable, "Create table " & T.Name, "The table " & T.Name & " is not in the destination database", "")
                    Cmd.SQL.Add("create table " & TableName & " (" & Definitions.ToString & ")")
                    Destination.PendingSql.Add(Cmd)
                End If
                Continue For
            End If

            For Each C In T.Columns
                Dim OtherColumn As Column = Other.FindColumn(C.Name(False))
                If OtherColumn Is Nothing Then
                    If AddColumns Then
                        Dim Cmd As New SqlCommand(SqlCommand.SqlCommandTypes.AddColumn, "Add column " & C.Name(False) & " to " & T.Name, "The column " & C.Name(False) & " of table " & T.Name & " is not in the destination database", "")
                        Cmd.SQL.Add(Destination.AddColumnSql(TableName, Destination.FormatColumn(C)))
                        Destination.PendingSql.Add(Cmd)
                    End If
                ElseIf AlterColumns AndAlso Destination.FormatColumn(C) <> Destination.FormatColumn(OtherColumn) Then
                    Dim Cmd As New SqlCommand(SqlCommand.SqlCommandTypes.AlterColumn, "Alter column " & C.Name(False) & " of " & T.Name, "The column " & C.Name(False) & " of table " & T.Name & " is " & Destination.FormatColumn(OtherColumn) & " in the destination database", "Warning: values that do not fit the new type may be lost")
                    Cmd.SQL.Add("alter table " & TableName & " alter column " & Destination.FormatColumn(C))
                    Destination.PendingSql.Add(Cmd)
                End If
            Next

            If DropColumns Then
                For Each C In Other.Columns
                    If T.FindColumn(C.Name(False)) Is Nothing Then
                        Dim Cmd As New SqlCommand(SqlCommand.SqlCommandTypes.DropColumn, "Drop column " & C.Name(False) & " from " & T.Name, "The column " & C.Name(False) & " of table " & T.Name & " is not in the source database", "Warning: running this SQL will delete the column and its data from the destination database")
                        Cmd.SQL.Add("alter table " & TableName & " drop column " & Db.FormatColumnName(C.Name(False)))
                        Destination.PendingSql.Add(Cmd)
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' A column definition for DDL: name, type and, where the column takes no NULL, "not null".
    ''' </summary>
    Private Function FormatColumn(ByVal C As Column) As String
        Dim Ret As String = Me.Database.FormatColumnName(C.Name(False)) & " " & Me.FormatColumnType(C)
        If Not C.IsNullable Then Ret &= " not null"
        Return Ret
    End Function

    Private Shared Function FindTable(ByVal Tables As List(Of Table), ByVal T As Table) As Table
        Dim Candidate As Table
        For Each Candidate In Tables
            If String.Equals(Candidate.Name, T.Name, StringComparison.OrdinalIgnoreCase) AndAlso String.Equals(Candidate.Owner, T.Owner, StringComparison.OrdinalIgnoreCase) Then Return Candidate
        Next
        Return Nothing
    End Function
#End Region

End Class
