Imports System.Data.Odbc
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports DatabaseSynchLibrary.synchronizeDatabase
Imports SydaRa.DB
Imports SydaRa.DB.DBInspector.DBEntities

''' <summary>
''' The hosts of the database tests: PostgreSQL through unixODBC (a DSN in an odbc.ini of the tests'
''' own), the stand-in DTA server, the FTP server, transport folders and the trace.
''' </summary>
Public Module DatabaseTestHosts

    Public Const PgUser As String = "dta_test"
    Public Const PgPassword As String = "dta_test_pw"
    Public Const PgDatabase As String = "dta_test"
    Public Const PgDsn As String = "DTATest"

    Private ReadOnly PgReady As New Lazy(Of Boolean)(AddressOf PreparePostgres)
    Private ReadOnly TempFolders As New List(Of String)

    ''' <summary>
    ''' A new folder name under the temp folder; the folder is deleted when the database tests end.
    ''' </summary>
    Public Function TempFolder(Prefix As String) As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), Prefix & Guid.NewGuid().ToString("N"))
        SyncLock TempFolders
            TempFolders.Add(Folder)
        End SyncLock
        Return Folder
    End Function

    Public Sub DeleteTempFolders()
        For Each F As String In TempFolders
            Try
                Directory.Delete(F, True)
            Catch ex As Exception
            End Try
        Next
    End Sub

    Public ReadOnly Property RepoRoot As String
        Get
            Dim D As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            Do Until D Is Nothing OrElse File.Exists(Path.Combine(D.FullName, "DataTransportAgent.sln"))
                D = D.Parent
            Loop
            Return D.FullName
        End Get
    End Property

    Public ReadOnly Property Python As String
        Get
            Return If(File.Exists("/usr/bin/python3"), "/usr/bin/python3", "python3")
        End Get
    End Property

    ''' <summary>
    ''' The role and database of the tests (made through psql as the postgres superuser) and the DSN
    ''' in an odbc.ini of their own. PostgreSQL must be running: without it the tests fail here.
    ''' </summary>
    Private Function PreparePostgres() As Boolean
        Dim Script As String =
            "SELECT format('CREATE ROLE %I LOGIN PASSWORD %L', :'u', :'p') WHERE NOT EXISTS (SELECT FROM pg_roles WHERE rolname = :'u') \gexec" & vbLf &
            "SELECT format('ALTER ROLE %I PASSWORD %L', :'u', :'p') \gexec" & vbLf &
            "SELECT format('CREATE DATABASE %I OWNER %I', :'d', :'u') WHERE NOT EXISTS (SELECT FROM pg_database WHERE datname = :'d') \gexec" & vbLf
        Dim Args As String = "-X -q -v ON_ERROR_STOP=1 -v u=" & PgUser & " -v p=" & PgPassword & " -v d=" & PgDatabase & " -d postgres"
        Dim P As New ProcessStartInfo(If(Environment.UserName = "root", "runuser", "psql"), If(Environment.UserName = "root", "-u postgres -- psql ", "") & Args)
        P.UseShellExecute = False
        P.RedirectStandardInput = True
        P.RedirectStandardError = True
        P.RedirectStandardOutput = True
        P.WorkingDirectory = "/tmp"
        Using Proc As Process = Process.Start(P)
            Proc.StandardInput.Write(Script)
            Proc.StandardInput.Close()
            Dim Err As String = Proc.StandardError.ReadToEnd()
            Proc.WaitForExit()
            If Proc.ExitCode <> 0 Then Throw New Exception("PostgreSQL is not reachable (start it first, e.g. pg_ctlcluster 15 main start): " & Err)
        End Using

        Dim Folder As String = TempFolder("dta-odbc-")
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Path.Combine(Folder, "odbc.ini"),
            "[" & PgDsn & "]" & vbLf & "Driver=PostgreSQL Unicode" & vbLf & "Servername=127.0.0.1" & vbLf & "Port=5432" & vbLf &
            "Database=" & PgDatabase & vbLf & "UseDeclareFetch=0" & vbLf)
        Environment.SetEnvironmentVariable("ODBCINI", Path.Combine(Folder, "odbc.ini"))
        Return True
    End Function

    Public ReadOnly Property PgConnectionString As String
        Get
            Dim Ready As Boolean = PgReady.Value
            Return "Dsn=" & PgDsn & ";Uid=" & PgUser & ";Pwd=" & PgPassword
        End Get
    End Property

    ''' <summary>
    ''' Runs SQL on the test database; the values go in as parameters.
    ''' </summary>
    Public Sub PgExec(SQL As String, ParamArray Values() As Object)
        Using C As New OdbcConnection(PgConnectionString)
            C.Open()
            Using Cmd As New OdbcCommand(SQL, C)
                For Each V As Object In Values
                    Cmd.Parameters.AddWithValue("p" & Cmd.Parameters.Count, V)
                Next
                Cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' A new table "name (id integer primary key, name text, note text)" with the given rows.
    ''' </summary>
    Public Function NewPeopleTable(ParamArray Names() As String) As String
        Dim Table As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 10)
        PgExec("create table " & Table & " (id integer primary key, name varchar(50), note varchar(50))")
        For I As Integer = 0 To Names.Length - 1
            PgExec("insert into " & Table & " (id, name, note) values (?, ?, ?)", I + 1, Names(I), "n")
        Next
        Return Table
    End Function

    ''' <summary>
    ''' A mapping as the wizard makes it: the source's own columns, with the given key columns.
    ''' </summary>
    Public Function MappingOf(Source As BaseDatabase, Table As String, Fields As String, ParamArray Keys() As String) As DBMapping
        Dim M As New DBMapping
        M.TableName = Table
        Source.OpenConnection()
        Dim Columns As ArrayList = Source.db_GetColumns(Table, "", Fields)
        Source.CloseConnection()
        For Each C As Column In Columns
            M.Columns.Add(C)
            If Array.IndexOf(Keys, C.Name(False)) >= 0 Then M.PrimaryKeys.Add(C)
        Next
        Return M
    End Function

    ''' <summary>
    ''' A transport folder X/Synchs/&lt;id&gt; with the empty mapping template in X/data.
    ''' </summary>
    Public Function NewTransportFolder() As String
        Dim Root As String = TempFolder("dta-db-")
        Directory.CreateDirectory(Path.Combine(Root, "data"))
        File.WriteAllBytes(Path.Combine(Root, "data", "DBSynchMappings_Empty.mdb"), New Byte() {})
        Dim Folder As String = Path.Combine(Root, "Synchs", Guid.NewGuid().ToString())
        Directory.CreateDirectory(Folder)
        Return Folder
    End Function

    ''' <summary>
    ''' A DSN transport on the test database with one mapping a table, sending to the given service.
    ''' </summary>
    Public Function NewDsnTransport(ServiceType As Type, ParamArray Mappings() As DBMapping) As DatabaseSynchLibrary.SynchronizeDSN.SynchronizeDSN
        Dim S As New DatabaseSynchLibrary.SynchronizeDSN.SynchronizeDSN
        S.StorageFolderOnDiskOverride = NewTransportFolder()
        S.SourceDSN = PgDsn
        S.SourceDBUsername = PgUser
        S.SourceDBPassword = PgPassword
        S.BatchSize = 20
        S.ServiceType = ServiceType.FullName
        S.Mappings.AddRange(Mappings)
        Return S
    End Function

    Public Function FreePort() As Integer
        Dim L As New TcpListener(IPAddress.Loopback, 0)
        L.Start()
        Dim Port As Integer = CType(L.LocalEndpoint, IPEndPoint).Port
        L.Stop()
        Return Port
    End Function

    ''' <summary>
    ''' The XML files in a folder, each read as a DataSet, in name order.
    ''' </summary>
    Public Function ReceivedFiles(Folder As String, Pattern As String) As List(Of DataSet)
        Dim Ret As New List(Of DataSet)
        Dim Files As String() = Directory.GetFiles(Folder, Pattern)
        Array.Sort(Files)
        For Each F As String In Files
            Dim DS As New DataSet
            DS.ReadXml(F)
            Ret.Add(DS)
        Next
        Return Ret
    End Function

    Public Function RowCount(DS As DataSet) As Integer
        Return If(DS.Tables.Count = 0, 0, DS.Tables(0).Rows.Count)
    End Function

    ''' <summary>
    ''' A server process of the tests', stopped on Dispose.
    ''' </summary>
    Public Class HostProcess
        Implements IDisposable
        Public ReadOnly Proc As Process
        Public ReadOnly Folder As String
        Public Address As String

        Public Sub New(FileName As String, Arguments As String, Folder As String)
            Me.Folder = Folder
            Dim P As New ProcessStartInfo(FileName, Arguments)
            P.UseShellExecute = False
            P.RedirectStandardOutput = True
            P.RedirectStandardError = True
            Proc = Process.Start(P)
            AddHandler Proc.ErrorDataReceived, Sub(s, e) Return
            Proc.BeginErrorReadLine()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                If Not Proc.HasExited Then Proc.Kill()
                Proc.WaitForExit(5000)
            Catch ex As Exception
            End Try
            Proc.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' The stand-in DTA web service and HTTP receiver (stubs/Server) on a free port, storing into a
    ''' folder of its own.
    ''' </summary>
    Public Function StartDtaServer(Optional ExtraArguments As String = "") As HostProcess
        Dim Folder As String = TempFolder("dta-server-")
        Dim H As New HostProcess(Python, """" & Path.Combine(RepoRoot, "stubs", "Server", "dta_server.py") & """ --folder """ & Folder & """ --user u1 --password p1 " & ExtraArguments, Folder)
        Dim Line As String = H.Proc.StandardOutput.ReadLine()
        If Line Is Nothing OrElse Not Line.StartsWith("listening on ") Then
            H.Dispose()
            Throw New Exception("The stand-in server did not start")
        End If
        H.Address = Line.Substring("listening on ".Length)
        Return H
    End Function

    ''' <summary>
    ''' Debian's pyftpdlib on a free port, with user u1 / p1 writing into a folder of its own.
    ''' </summary>
    Public Function StartFtpServer() As HostProcess
        Dim Folder As String = TempFolder("dta-ftp-")
        Directory.CreateDirectory(Folder)
        Dim Port As Integer = FreePort()
        Dim H As New HostProcess(Python, "-m pyftpdlib -i 127.0.0.1 -p " & Port & " -w -d """ & Folder & """ -u u1 -P p1", Folder)
        H.Address = Port.ToString()
        Return Listening(H, Port, "The FTP server")
    End Function

    ''' <summary>
    ''' The host once it takes connections on the port (else it is stopped and the test fails).
    ''' </summary>
    Public Function Listening(H As HostProcess, Port As Integer, What As String) As HostProcess
        For I As Integer = 1 To 100
            Try
                Using C As New TcpClient("127.0.0.1", Port)
                    Return H
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        H.Dispose()
        Throw New Exception(What & " did not start")
    End Function

    ''' <summary>
    ''' Collects what the program traces while it is in use.
    ''' </summary>
    Public Class TraceCapture
        Inherits TraceListener
        Public ReadOnly Lines As New List(Of String)

        Public Sub New()
            Trace.Listeners.Add(Me)
        End Sub

        Public Overrides Sub Write(message As String)
            SyncLock Lines
                Lines.Add(message)
            End SyncLock
        End Sub

        Public Overrides Sub WriteLine(message As String)
            Write(message)
        End Sub

        Public Overrides Sub WriteLine(message As String, category As String)
            Write(category & ": " & message)
        End Sub

        Public Function Has(Text As String) As Boolean
            SyncLock Lines
                Return Lines.Exists(Function(L) L IsNot Nothing AndAlso L.Contains(Text))
            End SyncLock
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            Trace.Listeners.Remove(Me)
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Module
