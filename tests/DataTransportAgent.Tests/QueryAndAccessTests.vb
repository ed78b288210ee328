Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading.Tasks
Imports DatabaseSynchLibrary.synchronizeDatabase
Imports SydaRa.DB
Imports TorteTo.TransferInterface.ServiceTypes
Imports Xunit

<Collection("Database")>
Public Class QueryAndAccessTests

    ''' <summary>
    ''' Each query gets a new storage folder from NewTransportFolder, so the result kept from one
    ''' run cannot affect another test. By default it connects through ODBC using
    ''' PgConnectionString.
    ''' </summary>
    Private Shared Function NewQuery(SQL As String, Optional DatabaseType As String = "SydaRa.DB.ODBCDatabase") As DatabaseSynchLibrary.QueryDatabase.QueryDatabase
        Dim Q As New DatabaseSynchLibrary.QueryDatabase.QueryDatabase
        Q.StorageFolderOnDiskOverride = NewTransportFolder()
        Q.DatabaseConnectionType = DatabaseType
        Q.ConnectionString = PgConnectionString
        Q.SQL = SQL
        Return Q
    End Function

    <Fact>
    Public Sub ExecuteSqlGivesTheResultAsHtmlAndIsSignificantOnlyWhenItChanges()
        Dim People As String = NewPeopleTable("Ann", "Bob")
        Dim Q = NewQuery("select id, name from " & People & " order by id")

        ' The first run is significant because there is no earlier result. The second run returns
        ' the same rows and is not significant. After row 2 changes, the result is significant
        ' again. CleanUp is called between the runs.
        Q.Transport()
        ' Data rows alternate between a white background and #eeeeee, and the header row is bold
        ' on grey.
        Assert.Equal("2 records were returned<br/><br/>" &
            "<table cellspacing=0 style=""font-face:tahoma arial;font-size:10px""><tr style=""font-weight:bold;background-color:#cccccc"" valign=top><td>id</td><td>name</td></tr>" &
            "<tr valign=top><td style=""background-color:#ffffff"">1</td><td style=""background-color:#ffffff"">Ann</td></tr>" &
            "<tr valign=top><td style=""background-color:#eeeeee"">2</td><td style=""background-color:#eeeeee"">Bob</td></tr></table><br/><br/>", Q.GetHtmlForPopup())
        Assert.True(Q.ResultsAreSignificant())
        Q.CleanUp()

        Q.Transport()
        Assert.False(Q.ResultsAreSignificant())
        Q.CleanUp()

        ' The values are bound to the ? placeholders in order, so id 2 gets the name Bea.
        PgExec("update " & People & " set name = ? where id = ?", "Bea", 2)
        Q.Transport()
        Assert.True(Q.ResultsAreSignificant())
    End Sub

    <Fact>
    Public Sub AnUnknownDatabaseTypeIsReportedAndRunsNothing()
        Dim Q = NewQuery("select 1", "SydaRa.DB.NoSuchDatabase")
        Using Traced As New TraceCapture
            Q.Transport()
            Assert.True(Traced.Has("There is no database type matching the requested 'SydaRa.DB.NoSuchDatabase'"))
        End Using
        ' ResultDataSet staying Nothing shows that no statement was run for the unknown type.
        Assert.Null(Q.ResultDataSet)
    End Sub

    <Fact>
    Public Sub AFailingStatementIsReportedAsAnError()
        Dim Q = NewQuery("select * from no_such_table_here")
        Using Traced As New TraceCapture
            Q.Transport()
            ' The failure is traced together with the statement, and the popup then falls back to
            ' the empty-result text.
            Assert.True(Traced.Has("error: SQL failed: "))
            Assert.True(Traced.Has("The SQL was: select * from no_such_table_here"))
        End Using
        Assert.Equal("No records were returned", Q.GetHtmlForPopup())
    End Sub

    <Fact>
    Public Sub TheSqlEditorShowsOneGridForEachResultSet()
        Dim People As String = NewPeopleTable("Ann", "Bob")
        Using F As New DatabaseSynchLibrary.SQLEditorForm
            F.ConnectionString = PgConnectionString
            F.DatabaseConnectionType = GetType(ODBCDatabase).FullName
            ' Two statements separated by a semicolon are expected to give two result grids: two
            ' ids, then the name and note of row 1.
            F.SQL = "select id from " & People & "; select name, note from " & People & " where id = 1"
            F.Show()
            CType(F.Controls.Find("BtnExecute", True)(0), Button).PerformClick()

            Dim Results As TabPage = CType(F.Controls.Find("TabResults", True)(0), TabPage)
            Dim Grids = Results.Controls.OfType(Of DataGridView).Select(Function(G) CType(G.DataSource, DataTable)).ToArray()
            Assert.Equal(2, Grids.Length)
            Assert.Equal(2, Grids(0).Rows.Count)
            Assert.Equal({"name", "note"}, Grids(1).Columns.Cast(Of DataColumn).Select(Function(C) C.ColumnName).ToArray())
            ' Executing the statement must not mark the editor as saved.
            Assert.False(F.IsSaved)
        End Using
    End Sub

    <Fact>
    Public Sub BackupBuildsTheStatementForFullAndDifferentialWithTrustedOrSqlSecurity()
        ' No SQL Server runs here: this port closes each connection, so the login fails at once.
        Dim Refuser As New TcpListener(IPAddress.Loopback, 0)
        Refuser.Start()
        ' The backup targets a host,port address where every connection is closed, so Transport
        ' fails quickly. The test checks only the statement and connection string that were built.
        Dim Server As String = "127.0.0.1," & CType(Refuser.LocalEndpoint, IPEndPoint).Port
        ' The loop accepts and closes connections until Refuser.Stop makes AcceptTcpClient throw a
        ' SocketException, which ends the task.
        Dim Closing As Task = Task.Run(Sub()
                                           Try
                                               Do
                                                   Refuser.AcceptTcpClient().Close()
                                               Loop
                                           Catch ex As SocketException
                                           End Try
                                       End Sub)

        Dim Full As New DatabaseSynchLibrary.BackupSQLServer.BackupSQLServer
        Full.StorageFolderOnDiskOverride = NewTransportFolder()
        Full.ServerName = Server
        ' The ] in the database name and the ' in the path test escaping. The regex expects the ]
        ' doubled inside the [ ] quoting and the ' doubled inside N'...'.
        Full.DatabaseName = "Sales]DB"
        Full.PathOnDisk = "C:\Backups\it's.bak"
        Full.Transport()
        Assert.Matches("^BACKUP DATABASE \[Sales\]\]DB\] TO  DISK = N'C:\\Backups\\it''s\.bak' WITH NOFORMAT, NOINIT,  NAME = N'Sales\]DB - Full Backup .*', SKIP, NOREWIND, NOUNLOAD,  STATS = 10$", Full.SQL)
        ' No user name is given, so the connection is expected to use integrated security.
        Assert.Contains("Integrated Security=True", Full.ConnectionString)
        Assert.Equal("SydaRa.DB.MSSqlServer", Full.DatabaseConnectionType)

        Dim Differential As New DatabaseSynchLibrary.BackupSQLServer.BackupSQLServer
        Differential.StorageFolderOnDiskOverride = NewTransportFolder()
        Differential.ServerName = Server
        Differential.DatabaseName = "Sales"
        Differential.UserName = "sa"
        Differential.Password = "pw"
        Differential.PathOnDisk = "/backups/sales.bak"
        ' FullBackup False is expected to add DIFFERENTIAL to the WITH options and to name the
        ' backup set Differential.
        Differential.FullBackup = False
        Differential.Transport()
        Assert.EndsWith(" STATS = 10, DIFFERENTIAL", Differential.SQL)
        Assert.Contains("- Differential Backup ", Differential.SQL)
        ' With a user name and password set, the connection is expected to use SQL login instead
        ' of integrated security.
        Assert.Contains("User ID=sa", Differential.ConnectionString)
        Assert.DoesNotContain("Integrated Security", Differential.ConnectionString)
        Refuser.Stop()
    End Sub

    <Fact>
    Public Sub AnAccessSourceSendsItsRowsToXmlFiles()
        Dim Folder As String = NewTransportFolder()
        Dim SourcePath As String = Path.Combine(Folder, "source.mdb")
        File.WriteAllBytes(SourcePath, New Byte() {})
        Using Source As New MSAccess(SourcePath)
            Source.RunSQL("create table [orders] ([id] integer, [customer] text(50), [placed] datetime)")
            For Each R As Object() In {New Object() {1, "Ann", #1/2/2024#}, New Object() {2, "Bob", #3/4/2024#}}
                ' The ? placeholders are positional, so the parameters are added in the same order
                ' as the columns listed in the insert.
                Using Cmd As IDbCommand = Source.GetCmd("insert into [orders] ([id], [customer], [placed]) values (?, ?, ?)")
                    For Each V As Object In R
                        Dim P As IDbDataParameter = Cmd.CreateParameter()
                        P.Value = V
                        Cmd.Parameters.Add(P)
                    Next
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Using

        Dim S As New DatabaseSynchLibrary.SynchronizeMSAccess.SynchronizeMSAccess
        S.StorageFolderOnDiskOverride = Folder
        S.SourceMDBPath = SourcePath
        S.SourceMDBWorkGroupPath = Path.Combine(Folder, "system.mdw")
        File.WriteAllBytes(S.SourceMDBWorkGroupPath, New Byte() {})
        ' Two rows with a batch size of 20 fit into a single batch, which is why exactly one XML
        ' file is expected.
        S.BatchSize = 20
        S.ServiceType = GetType(XMLFileToDisk).FullName
        S.SaveToDirectory = Path.Combine(Folder, "out")
        S.Mappings.Add(MappingOf(New MSAccess(SourcePath), "orders", "", "id"))
        ' Initialize is called after all settings and the mapping are in place, and before
        ' SynchronizeAndUpdate.
        S.Initialize()
        S.SynchronizeAndUpdate()

        Dim Sent As DataTable = ReceivedFiles(S.SaveToDirectory, "*.xml").Single().Tables(0)
        Assert.Equal("orders", Sent.TableName)
        ' The names are sorted before comparing, so the order in which rows were written does not
        ' matter.
        Assert.Equal({"Ann", "Bob"}, Sent.Rows.Cast(Of DataRow).Select(Function(R) R("customer").ToString()).OrderBy(Function(N) N).ToArray())
        S.Dispose()
    End Sub

End Class
