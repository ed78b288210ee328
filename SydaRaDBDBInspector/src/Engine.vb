' Compares two databases for the current profile and produces SQL scripts from the results.
' Connect builds a source inspector, a destination inspector and an unconnected "structure"
' inspector for each, chosen by profile type. It must run first, because every other method uses
' those fields. LoadSource and LoadDestination inspect one database each and diff it against its
' structure inspector. Compare diffs source against destination and adds data-mirroring commands
' for mapped tables. The ApplyRules* and Script* methods then rewrite the pending commands using
' the profile's rules and write the selected commands to a file.
Imports System.Windows.Forms

Public Class Engine
    Implements IDisposable

    ''' <summary>
    ''' Raised after each non-empty statement line that ScriptSql writes, so a host can keep its
    ''' interface responsive during long scripts.
    ''' </summary>
    Public Event DoEvents()

    ''' <summary>
    ''' Inspector1 and Inspector2 hold live connections built from the profile's source and
    ''' destination settings. The two structure inspectors are built with no connection arguments
    ''' and are only ever used as the second side of a comparison.
    ''' </summary>
    Public Inspector1 As BaseInspector
    Public Inspector2 As BaseInspector
    Public Inspector1Structure As BaseInspector
    Public Inspector2Structure As BaseInspector
    Public CurrentProfile As Profile

    ''' <summary>
    ''' True only when both connected inspectors exist. The structure inspectors are not checked.
    ''' </summary>
    Public ReadOnly Property SqlIsLoaded() As Boolean
        Get
            Return ((Me.Inspector1 IsNot Nothing) And (Me.Inspector2 IsNot Nothing))
        End Get
    End Property

    ''' <summary>
    ''' Each field is null-checked, so Dispose is harmless before Connect has created anything.
    ''' </summary>
    Sub Dispose() Implements IDisposable.Dispose
        If Me.Inspector1 IsNot Nothing Then Me.Inspector1.Dispose()
        If Me.Inspector2 IsNot Nothing Then Me.Inspector2.Dispose()
        If Me.Inspector1Structure IsNot Nothing Then Me.Inspector1Structure.Dispose()
        If Me.Inspector2Structure IsNot Nothing Then Me.Inspector2Structure.Dispose()
    End Sub

#Region " RequestAbort() "

    ''' <summary>
    ''' Forwards the abort to every existing inspector. The polling loops below stop when IsFinished
    ''' becomes true and then check WasAborted to skip their remaining steps.
    ''' </summary>
    Sub RequestAbort()
        If Me.Inspector1 IsNot Nothing Then Me.Inspector1.RequestAbort()
        If Me.Inspector2 IsNot Nothing Then Me.Inspector2.RequestAbort()
        If Me.Inspector1Structure IsNot Nothing Then Me.Inspector1Structure.RequestAbort()
        If Me.Inspector2Structure IsNot Nothing Then Me.Inspector2Structure.RequestAbort()
    End Sub

#End Region

#Region " Compare() "
    ''' <summary>
    ''' Both connections are opened because LoadDifference reads both databases through
    ''' GetConnection when building mapped-table commands. Errors are only traced, never rethrown,
    ''' and the Finally block closes both connections whichever step failed.
    ''' </summary>
    Sub Compare(ByVal IncludeAdvanced As Boolean)
        Try

            Me.Inspector1.OpenConnection()
            Me.Inspector2.OpenConnection()
            Me.LoadDifference(Me.Inspector1, Me.Inspector2, IncludeAdvanced)
        Catch ex As Exception
            Trace.WriteLine("The mapped tables could not be synchronized: " & ex.Message, "error")
        Finally
            Me.Inspector1.CloseConnection()
            Me.Inspector2.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Runs a threaded comparison of SourceDB against DestinationDB. The code reads its results
    ''' from DestinationDB.PendingSql, and appends mapped-table mirror commands to that same list.
    ''' </summary>
    Private Sub LoadDifference(ByVal SourceDB As BaseInspector, ByVal DestinationDB As BaseInspector, ByVal IncludeAdvanced As Boolean)
        ' OnInspectorComplete does nothing, so completion is detected only by polling IsFinished
        ' below.
        Dim CompleteDelegate As New BaseInspector.CompleteDelegate(AddressOf Me.OnInspectorComplete)

        Trace.WriteLine("Comparing databases")

        ' The third flag is always True; the other four follow IncludeAdvanced, so a basic compare
        ' passes False for all four of them.
        SourceDB.CompareThreaded(DestinationDB, IncludeAdvanced, True, IncludeAdvanced, IncludeAdvanced, IncludeAdvanced, CompleteDelegate)

        ' Application.DoEvents pumps the Windows message queue while the worker runs, so the form
        ' keeps redrawing and can still deliver an abort request.
        Do Until SourceDB.IsFinished
            Application.DoEvents()
        Loop

        ' After an abort, mapped tables are not loaded and no backups are taken.
        If SourceDB.WasAborted Then Return


        Trace.WriteLine("Loading mapping tables")

        ' Requires CurrentProfile to be set; Connect enforces this.
        Me.CreateSqlCmdsForMappedTables(Me.CurrentProfile.MappingTables, SourceDB, DestinationDB)

        Dim Stmt As DBEntities.SqlCommand
        ' Runs after the mirror commands have been appended, so they are backed up too. ApplyRules
        ' later calls RestoreOriginalSql on every pending command before each rules pass.
        For Each Stmt In DestinationDB.PendingSql
            Stmt.BackupSql()
        Next
    End Sub

    Private Sub OnInspectorComplete(ByVal Success As Boolean)
        'Inspector is complete
    End Sub
#End Region

#Region " ScriptSource"
    ''' <summary>
    ''' Writes the commands from diffing the source against its empty structure inspector, as filled
    ''' in by LoadSource.
    ''' </summary>
    Sub ScriptSource(ByVal FileName As String)
        Me.ScriptSql(Me.Inspector1Structure, FileName)
    End Sub
#End Region

#Region " ScriptDestination "
    ''' <summary>
    ''' Same as ScriptSource, but for the destination side filled in by LoadDestination.
    ''' </summary>
    Sub ScriptDestination(ByVal FileName As String)
        Me.ScriptSql(Me.Inspector2Structure, FileName)
    End Sub
#End Region

#Region " ScriptDifference "
    ''' <summary>
    ''' Uses Inspector2, where Compare's results and the mapped-table commands are collected.
    ''' </summary>
    Sub ScriptDifference(ByVal FileName As String)
        Me.ScriptSql(Inspector2, FileName)
    End Sub
#End Region

#Region " ScriptSql() "
    ''' <summary>
    ''' Writes the inspector's SelectedSql (not PendingSql) to FileName, replacing any existing
    ''' file. Each command is followed by a blank line and a GO batch separator.
    ''' </summary>
    Private Sub ScriptSql(ByVal Inspector As BaseInspector, ByVal FileName As String)
        Dim Writer As System.IO.StreamWriter

        'First ensure that the path exists

        Dim Path As String

        Try
            ' For a bare file name GetDirectoryName returns an empty string, so no directory is
            ' created and the file goes to the current directory. Any failure is rethrown with a
            ' message naming the path, and the original exception is dropped.
            Path = System.IO.Path.GetDirectoryName(FileName)
            If Path <> "" AndAlso Not System.IO.Directory.Exists(Path) Then
                System.IO.Directory.CreateDirectory(Path)
            End If
        Catch ex As Exception
            'Maybe they don't have permission to create a new directory
            Throw New Exception("The path '" & Path & "' could not be created. Please try creating manually, then return to the Script Wizard")
        End Try

        Dim Comment As String = ""
        Dim CommentTerminator As String = ""
        ' A header is written only for SQL Server profiles. Other profile types get no header, but
        ' the GO separators after each command are still written.
        Select Case Me.CurrentProfile.Type
            Case ConnectionSettings.ProfileTypes.SqlServer
                Comment = "/*"
                CommentTerminator = "*/"
            Case Else
                'Not supported
        End Select

        Try

            Writer = System.IO.File.CreateText(FileName)


            If Comment <> "" Then
                Writer.WriteLine(Comment)
                ' Profile name on one line, then the current time: day without a leading zero,
                ' abbreviated month, four-digit year, and 12-hour time with an AM/PM designator.
                Writer.WriteLine(Me.CurrentProfile.Name & vbCrLf & DateTime.Now.ToString("d MMM yyyy, h:mm tt"))
                Writer.WriteLine(CommentTerminator)
                Writer.WriteLine("GO" & vbCrLf)
            End If

            Dim Stmts As System.Collections.ArrayList = Inspector.SelectedSql
            Dim Count As Integer = Stmts.Count
            Dim CurrentCounter As Integer = 0
            Dim Stmt As DBEntities.SqlCommand
            Dim SubStmt As String

            For Each Stmt In Stmts
                CurrentCounter += 1
                ' Progress is CurrentCounter / Count formatted as a percentage, e.g. the 3rd of 8
                ' commands gives 0.375, shown as 37.50 % in most cultures. Count is never zero
                ' here, because the loop body only runs when there are commands.
                Trace.WriteLine("Scripting..." & (CurrentCounter / Count).ToString("P"))
                ' A command's SQL is a list of lines. Empty entries are skipped so they add no
                ' blank lines.
                For Each SubStmt In Stmt.SQL
                    If SubStmt <> "" Then
                        Writer.WriteLine(SubStmt)
                        RaiseEvent DoEvents()
                    End If
                Next
                'Write two enters and a GO
                Writer.WriteLine(vbCrLf)
                Writer.WriteLine("GO" & vbCrLf)
            Next

            Trace.WriteLine("Script saved to " & FileName, "info")

        Catch ex As Exception
            ' Any write error is rethrown with a generic prefix; the Finally block still flushes
            ' and closes what was written.
            Throw New Exception("There was an unexpected error: " & ex.Message)
        Finally
            ' Writer is Nothing when CreateText itself failed.
            If Writer IsNot Nothing Then
                Writer.Flush()
                Writer.Close()
            End If
        End Try

    End Sub
#End Region

#Region " LoadSource() "
    ''' <summary>
    ''' Returns False only when the connection cannot be opened. Failures during inspection are
    ''' traced, but the function still returns True.
    ''' </summary>
    Function LoadSource() As Boolean
        Dim ConnectToSource As Boolean = True
        Try
            Me.Inspector1.OpenConnection()
        Catch ex As Exception
            ConnectToSource = False
            Trace.WriteLine("Connection to source aborted (" & ex.Message & ")", "error")
        End Try


        If Not ConnectToSource Then Return False

        Try
            Dim CompleteDelegate As New BaseInspector.CompleteDelegate(AddressOf Me.OnInspectorComplete)
            ' Loads the source schema on a worker thread, polled the same way as in
            ' LoadDifference.
            Me.Inspector1.LoadThreaded(CompleteDelegate)
            Do Until Me.Inspector1.IsFinished
                Application.DoEvents()
            Loop
            ' The source is diffed against the empty Inspector1Structure with advanced options on,
            ' which fills the structure inspector's pending list for ScriptSource and
            ' ApplyRulesToSource.
            If Not Me.Inspector1.WasAborted Then
                '2) Source and Destination Structure - just because that's the first that comes to mind...
                Me.LoadDifference(Me.Inspector1, Me.Inspector1Structure, True)

            End If
        Catch ex As Exception
            Trace.WriteLine("The source database could not be inspected: " & ex.Message, "error")
        Finally
            ' Closes the connection even if loading or diffing threw.
            Me.Inspector1.CloseConnection()
        End Try

        Return ConnectToSource
    End Function
#End Region

#Region " LoadDestination() "
    ''' <summary>
    ''' Mirrors LoadSource for the destination: False only when the connection fails to open.
    ''' </summary>
    Function LoadDestination() As Boolean
        Dim ConnectToDestination As Boolean = True
        Try
            Me.Inspector2.OpenConnection()
        Catch ex As Exception
            ConnectToDestination = False
            Trace.WriteLine("Connection to destination aborted (" & ex.Message & ")", "error")
        End Try
        If Not ConnectToDestination Then Return False

        Try
            ' Passing AddressOf directly is converted to the delegate type, just like the explicit
            ' delegate in LoadSource.
            Me.Inspector2.LoadThreaded(AddressOf Me.OnInspectorComplete)
            Do Until Me.Inspector2.IsFinished
                Application.DoEvents()
            Loop
            If Not Me.Inspector2.WasAborted Then
                Me.LoadDifference(Me.Inspector2, Me.Inspector2Structure, True)
            End If

        Catch ex As Exception
            Trace.WriteLine("The destination database could not be inspected: " & ex.Message, "error")
        Finally
            Me.Inspector2.CloseConnection()
        End Try

        Return ConnectToDestination
    End Function

#End Region

#Region " Connect() "

    ''' <summary>
    ''' Either throws or returns True, including for profile types that match no Case, where no
    ''' inspectors are created. Only the sides whose Reset flag is True are disposed and rebuilt.
    ''' </summary>
    Function Connect(ByVal ResetSource As Boolean, ByVal ResetDestination As Boolean) As Boolean

        If CurrentProfile Is Nothing Then Throw New Exception("No CurrentProfile has been set for the Inspector Engine")

        ' Inspector1 and Inspector1Structure are always created together below, so disposing both
        ' when Inspector1 exists keeps the pair consistent.
        If ResetSource = True AndAlso Me.Inspector1 IsNot Nothing Then
            Me.Inspector1.Dispose()
            Me.Inspector1Structure.Dispose()
        End If

        If ResetDestination = True AndAlso Me.Inspector2 IsNot Nothing Then
            Me.Inspector2.Dispose()
            Me.Inspector2Structure.Dispose()
        End If

        Select Case Me.CurrentProfile.Type
            Case ConnectionSettings.ProfileTypes.MSAccess

                'Check for workgroup information. If none is provided, then see if one exists in the default location
                If Me.CurrentProfile.Source.MsAccessWorkgroup = "" Then
                    ' The default workgroup path is written back into the profile, so later
                    ' connections reuse it. If that file does not exist, Connect throws. Both
                    ' sides are checked even when only one is being reset.
                    Me.CurrentProfile.Source.MsAccessWorkgroup = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Microsoft\Access\System.mdw")
                    If Not System.IO.File.Exists(Me.CurrentProfile.Source.MsAccessWorkgroup) Then
                        Throw New Exception("Please specify the path to your Microsoft Access Workgroup file (*.mdw) using the '-sourceworkgroup' switch")
                    Else
                        Trace.WriteLine("No workgroup file has been specified - using default at " & Me.CurrentProfile.Source.MsAccessWorkgroup, "info")
                    End If
                End If

                If Me.CurrentProfile.Destination.MsAccessWorkgroup = "" Then
                    Me.CurrentProfile.Destination.MsAccessWorkgroup = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Microsoft\Access\System.mdw")
                    If Not System.IO.File.Exists(Me.CurrentProfile.Destination.MsAccessWorkgroup) Then
                        Throw New Exception("Please specify the path to your Microsoft Access Workgroup file (*.mdw) using the '-destinationworkgroup' switch")
                    Else
                        Trace.WriteLine("No workgroup file has been specified - using default at " & Me.CurrentProfile.Destination.MsAccessWorkgroup, "info")
                    End If
                End If

                'If necessary
                If ResetSource = True Then
                    'Load the inspectors
                    If Me.CurrentProfile.Source.LoadFromSerializedFilePath Then
                        ' The source can be deserialized from disk instead of inspected live; the
                        ' destination is always built from connection settings.
                        Me.Inspector1 = LoadFromFile(Me.CurrentProfile.Source.SerializedFilePath, GetType(MSAccessInspector))
                    Else
                        Me.Inspector1 = New MSAccessInspector(New MSAccess(Me.CurrentProfile.Source.MsAccessFile, Me.CurrentProfile.Source.MsAccessWorkgroup, Me.CurrentProfile.Source.MsAccessUsername, Me.CurrentProfile.Source.MsAccessPassword))
                    End If

                    ' Built with a parameterless MSAccess so it can act as the empty comparison
                    ' target for LoadSource.
                    Me.Inspector1Structure = New MSAccessInspector(New MSAccess)
                End If

                'If necessary
                If ResetDestination = True Then
                    Me.Inspector2 = New MSAccessInspector(New MSAccess(Me.CurrentProfile.Destination.MsAccessFile, Me.CurrentProfile.Destination.MsAccessWorkgroup, Me.CurrentProfile.Destination.MsAccessUsername, Me.CurrentProfile.Destination.MsAccessPassword))
                    Me.Inspector2Structure = New MSAccessInspector(New MSAccess)
                End If


            Case ConnectionSettings.ProfileTypes.SqlServer

                'If necessary
                If ResetSource = True Then
                    'Load the inspectors
                    If Me.CurrentProfile.Source.LoadFromSerializedFilePath Then
                        Me.Inspector1 = LoadFromFile(Me.CurrentProfile.Source.SerializedFilePath, GetType(MSSqlInspector))
                    Else
                        ' The profile name is passed as the last argument, for both source and
                        ' destination.
                        Me.Inspector1 = New MSSqlInspector(New MSSqlServer(Me.CurrentProfile.Source.MsSqlServer, Me.CurrentProfile.Source.MsSqlDatabase, Me.CurrentProfile.Source.MsSqlUsername, Me.CurrentProfile.Source.MsSqlPassword, Me.CurrentProfile.Name))
                    End If

                    Me.Inspector1Structure = New MSSqlInspector(New MSSqlServer)
                End If

                'If necessary
                If ResetDestination = True Then
                    Me.Inspector2 = New MSSqlInspector(New MSSqlServer(Me.CurrentProfile.Destination.MsSqlServer, Me.CurrentProfile.Destination.MsSqlDatabase, Me.CurrentProfile.Destination.MsSqlUsername, Me.CurrentProfile.Destination.MsSqlPassword, Me.CurrentProfile.Name))

                    ' Same empty-target role as the Access structure inspectors.
                    Me.Inspector2Structure = New MSSqlInspector(New MSSqlServer)
                End If

            Case Else
                'Not recognised or supported
        End Select

        Return True

    End Function

    Private Function LoadFromFile(ByVal FileName As String, ByVal T As Type) As BaseInspector
        ' The deserialized object is cast to BaseInspector, so a file holding any other type fails
        ' with an invalid cast.
        Return CType(SydaRa.Objects.Serialization.LoadObjectFromDisk(T, FileName, "data"), BaseInspector)
    End Function
#End Region

#Region " ApplyRulesToDifference() "
    Sub ApplyRulesToDifference(ByVal MaximumRules As Integer, ByRef SqlCommandCount As Hashtable, ByRef RulesApplied As Integer, ByRef IgnoredItems As Integer)
        ' Targets Inspector2, the same list that ScriptDifference writes.
        Me.ApplyRules(Me.Inspector2, MaximumRules, SqlCommandCount, RulesApplied, IgnoredItems)
    End Sub
#End Region

#Region " ApplyRulesToSource() "
    Sub ApplyRulesToSource(ByVal MaximumRules As Integer, ByRef SqlCommandCount As Hashtable, ByRef RulesApplied As Integer, ByRef IgnoredItems As Integer)
        ' Targets the source structure inspector that ScriptSource writes.
        Me.ApplyRules(Me.Inspector1Structure, MaximumRules, SqlCommandCount, RulesApplied, IgnoredItems)
    End Sub
#End Region

#Region " ApplyRulesToDestination() "
    Sub ApplyRulesToDestination(ByVal MaximumRules As Integer, ByRef SqlCommandCount As Hashtable, ByRef RulesApplied As Integer, ByRef IgnoredItems As Integer)
        ' Targets the destination structure inspector that ScriptDestination writes.
        Me.ApplyRules(Me.Inspector2Structure, MaximumRules, SqlCommandCount, RulesApplied, IgnoredItems)
    End Sub
#End Region

#Region " ApplyRules() "
    ''' <summary>
    ''' The ByRef counters are added to and never reset here, so the caller's starting values carry
    ''' into the totals and into the summary trace. SqlCommandCount is keyed by command type. A
    ''' missing key reads as Nothing, which CType turns into 0, so the first command of a type
    ''' stores 1.
    ''' </summary>
    Private Sub ApplyRules(ByVal Inspector As BaseInspector, ByVal MaximumRules As Integer, ByRef SqlCommandCount As Hashtable, ByRef RulesApplied As Integer, ByRef IgnoredItems As Integer)
        If Inspector Is Nothing Then Exit Sub
        If Me.CurrentProfile Is Nothing Then Exit Sub

        Dim NewSql As DBEntities.SqlCommand

        For Each NewSql In Inspector.PendingSql
            Try
                ' Each command is reset before the rules run: a fresh message buffer, Ignore
                ' cleared, and the SQL restored to the copy LoadDifference backed up. Running the
                ' rules twice therefore does not compound their edits.
                NewSql.ReplaceTextRuleMsg = New Text.StringBuilder(vbCrLf, 100, True)
                NewSql.Ignore = False
                NewSql.RestoreOriginalSql()
                'Apply the rules
                Dim Counter As Integer = 0
                Dim Rule As Rules.BaseRule
                For Each Rule In CurrentProfile.Rules
                    ' MaximumRules caps the rules tried per command. With 2 allowed and 3 rules,
                    ' the first two run and then the error is traced, once for every command. With
                    ' 0 allowed, no rule runs.
                    If MaximumRules > Counter Then
                        ' RulesApplied counts applications, not distinct rules. For example, 2
                        ' rules that each succeed on 5 commands add 10.
                        If Rule.Apply(NewSql) = True Then
                            RulesApplied += 1
                        End If
                        Counter += 1
                    Else
                        Trace.WriteLine("The Rules Wizard has aborted as the number of rules exceeds that allowed by your license", "error")
                        Exit For
                    End If
                Next
                ' Ignore is set only by a rule. Ignored commands are counted apart and left out of
                ' the per-type counts.
                If NewSql.Ignore = False Then
                    'Update the SqlCommandCount hashtable
                    SqlCommandCount(NewSql.Type) = CType(SqlCommandCount(NewSql.Type), Integer) + 1
                Else
                    IgnoredItems += 1
                End If
            Catch ex As Exception
                ' A failure skips the counting for that one command; the remaining commands are
                ' still processed.
                Trace.WriteLine("The rule could not be applied: " & ex.Message, "error")
            End Try
        Next

        Select Case RulesApplied
            Case 0
                Trace.WriteLine("No rules were applied")
            Case 1
                Trace.WriteLine("One rule was applied to the result set")
            Case Else
                Trace.WriteLine(RulesApplied & " rules were applied to the result set")
        End Select

    End Sub

#End Region

#Region "  CreateSqlCmdsForMappedTables()"
    ''' <summary>
    ''' Builds insert statements for the source rows and for the destination rows of each mapped
    ''' table. If any source statement has no identical string in the destination set, a delete
    ''' followed by every source insert is queued on DestinationDB.PendingSql. Extra destination
    ''' rows alone do not trigger this: source rows A,B against destination rows A,B,C queue
    ''' nothing.
    ''' </summary>
    Private Sub CreateSqlCmdsForMappedTables(ByVal MappedTables As ArrayList, ByVal SourceDB As BaseInspector, ByVal DestinationDB As BaseInspector)
        Dim T As Profile.MappedTable
        Dim DestinationSqlCmd As DBEntities.SqlCommand

        For Each T In MappedTables
            Try
                ' Source rows are formatted with the destination's formatting, so both sets can be
                ' compared as plain strings.
                Dim SourceSqlCmd As DBEntities.SqlCommand = Me.GetRowsForMappedTable(T, SourceDB.GetConnection, DestinationDB.GetConnection)
                DestinationSqlCmd = Nothing
                Try
                    ' If the destination rows cannot be read, DestinationSqlCmd stays Nothing and
                    ' the table is mirrored.
                    DestinationSqlCmd = Me.GetRowsForMappedTable(T, DestinationDB.GetConnection, DestinationDB.GetConnection)
                Catch ex As Exception
                    'Ignore
                End Try

                Dim MirrorNeeded As Boolean = False

                If SourceSqlCmd IsNot Nothing Then
                    If DestinationSqlCmd IsNot Nothing Then
                        'If every SQL in the source SqlCmd is in the destination, then all is well.

                        Dim Counter1 As Integer
                        ' The check stops at the first source statement without an exact match.
                        For Counter1 = 0 To SourceSqlCmd.SQL.Count - 1
                            Dim SourceStmt As String = CType(SourceSqlCmd.SQL(Counter1), String)
                            Dim Found As Boolean = False

                            Dim DestinationStmt As String
                            For Each DestinationStmt In DestinationSqlCmd.SQL
                                If SourceStmt = DestinationStmt Then
                                    Found = True
                                    Exit For
                                End If
                            Next

                            If Found = False Then
                                MirrorNeeded = True
                                Exit For
                            End If

                        Next
                    Else
                        MirrorNeeded = True
                    End If
                End If

                ' An empty source table never queues a command, even when destination rows could
                ' not be read.
                If MirrorNeeded AndAlso SourceSqlCmd.SQL.Count > 0 Then
                    'Add a delete stmt to the start of the delta
                    SourceSqlCmd.SQL.Insert(0, "delete from " & DestinationDB.GetConnection.FormatTableName(T.Name, T.Owner))
                    SourceSqlCmd.DescriptionOfCurrentObject.Append("Any data currently in this table will be deleted from the destination database")
                    SourceSqlCmd.UserComment.Append("Warning: running this SQL will clear all existing data from the destination table. Proceed with caution")
                    DestinationDB.PendingSql.Add(SourceSqlCmd)
                End If
            Catch ex As Exception
                ' A failure on one table is traced, and the remaining tables are still checked.
                Trace.WriteLine("Could not check mapped table '" & T.Name & "': " & ex.Message, "error")
            End Try
        Next

    End Sub

#End Region

#Region " GetRowsForMappedTable()"
    ''' <summary>
    ''' Reads every row through SourceDB and takes column types from SourceDB's metadata. Names and
    ''' values are formatted for DestinationDB, producing one insert statement per row.
    ''' </summary>
    Private Function GetRowsForMappedTable(ByVal T As Profile.MappedTable, ByVal SourceDB As BaseDatabase, ByVal DestinationDB As BaseDatabase) As DBEntities.SqlCommand

        'Add each row in the table
        Dim SqlCmd As New DBEntities.SqlCommand(DBEntities.SqlCommand.SqlCommandTypes.MirrorData, "Mirror data in " & T.Name & " table", "Mirror data in " & T.Name & " table", "")
        Dim SourceDT As DataTable = SourceDB.GetDT("select * from " & SourceDB.FormatTableName(T.Name, T.Owner), False)

        'Get the column types
        Dim Columns As ArrayList = SourceDB.db_GetColumns(T.Name, T.Owner, "")

        'Now create an insert statement for each row
        Dim DataRow As DataRow
        For Each DataRow In SourceDT.Rows
            ' No commas are appended in the loop; the ", " passed to each builder is the only
            ' separator this code supplies.
            Dim ColumnNames As New Text.StringBuilder(", ", 100, True)
            Dim ColumnValues As New Text.StringBuilder(", ", 100, True)
            Dim Counter As Integer

            For Counter = 0 To SourceDT.Columns.Count - 1

                Dim c As DataColumn = SourceDT.Columns(Counter)
                ' The lowercased name is used both to look up the column type and as the column
                ' name written into the insert.
                Dim ColumnName As String = c.ColumnName.ToLower
                Dim ColumnType As DBEntities.ColumnTypes = DBEntities.ColumnTypes.none

                '(the column name is not the fully qualified name)
                Dim c2 As DBEntities.Column
                ' Matches on names compared in lowercase; the first match wins.
                For Each c2 In Columns
                    'It should be safe to do a ToLower here because it's
                    'only the Column *name* that needs to be converted
                    If c2.Name(False).ToLower = ColumnName Then
                        ColumnType = c2.SQLColumnType
                        Exit For
                    End If
                Next

                ' One column without a known type aborts the whole table; the caller traces the
                ' error.
                If ColumnType = DBEntities.ColumnTypes.none Then
                    Throw New Exception("The mapped data could not be added because no column type could be found for column '" & ColumnName & "'")
                End If

                ColumnNames.Append(DestinationDB.FormatColumnName(ColumnName))
                ' Nulls become the literal null. Other values are converted to a string and
                ' formatted according to the column's type.
                If DataRow.IsNull(Counter) Then
                    ColumnValues.Append("null")
                Else
                    Dim Value As String = CType(DataRow(Counter), String)
                    ColumnValues.Append(DestinationDB.FormatFieldValue(Value, ColumnType))
                End If

            Next

            ' For example, columns id and name with the row (1, null) give insert into
            ' <table>(<id>, <name>) values (<formatted 1>, null), with each part formatted by
            ' DestinationDB.
            Dim SqlStmt As String = "insert into " & DestinationDB.FormatTableName(T.Name, T.Owner) & "(" & ColumnNames.ToString & ") values (" & ColumnValues.ToString & ")"
            SqlCmd.SQL.Add(SqlStmt)

        Next

        Return SqlCmd

    End Function

#End Region

End Class
