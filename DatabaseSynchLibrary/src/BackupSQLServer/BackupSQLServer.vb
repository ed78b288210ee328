' Backs up a SQL Server database to a disk file by building a BACKUP DATABASE statement and
' handing it to the inherited query machinery. _Transport checks the fields, creates an
' MSSqlServer object, copies its connection string and type name into base fields, sets SQL, then
' calls the base _Transport. CheckSettings trims and validates the server and database names. The
' settings control edits this same instance.
Imports SydaRa
Imports SydaRa.DB
Namespace BackupSQLServer
Public Class BackupSQLServer
    Inherits QueryDatabase.QueryDatabase

    Public ServerName As String = ""
    Public DatabaseName As String = ""
    Public UserName As String = ""
    Public Password As String = ""
    Public PathOnDisk As String = ""
    Public FullBackup As Boolean = True

    Protected Overrides Sub _Dispose()
    End Sub

    Protected Overrides Sub _Synchronize()
    End Sub

    Protected Overrides Sub _Transport()
        Dim DatabaseRequested As MSSqlServer
        Dim AdditionalText As String
        Dim pdiinfo As System.IO.DirectoryInfo

        'Make sure we have everything
        If ServerName = "" Or DatabaseName = "" Then Throw New Exception("No connection string has been specified")
        Try
            ' Only parses the directory part of the path; any failure becomes a friendlier
            ' message, and the directory's existence is never checked.
            pdiinfo = New System.IO.DirectoryInfo(System.IO.Path.GetDirectoryName(PathOnDisk))
        Catch ex As Exception
            Throw New Exception("You must specify a valid filename to save the backup to")
        End Try

        'Create the database object
        DatabaseRequested = New MSSqlServer(ServerName, DatabaseName, UserName, Password, "Data Transport Agent")

        ' These base fields, together with SQL below, are what the inherited transport runs with.
        ConnectionString = DatabaseRequested.DBConn.ConnectionString
        DatabaseConnectionType = GetType(MSSqlServer).ToString

        ' NOINIT appends to the existing media, and STATS = 10 reports progress every ten percent.
        ' The backup name combines the database, backup type and current time, with quotes
        ' doubled, so O'Neil becomes N'O''Neil - Full Backup ...'.
        AdditionalText = "NOFORMAT, NOINIT, " & _
                " NAME = N'" & DatabaseName.Replace("'", "''") & " - " & SydaRa.Conversion.ToText(IIf(FullBackup, "Full", "Differential")) & " Backup " & _
                System.DateTime.Now.ToString("d MMM yyyy hh:mm:ss tt") & "', SKIP, NOREWIND, NOUNLOAD, " & _
                " STATS = 10"
        ' A differential backup holds only changes since the last full backup.
        If FullBackup = False Then AdditionalText &= ", DIFFERENTIAL"

        ' Closing brackets are doubled so the name stays one identifier, turning a]b into [a]]b].
        SQL = "BACKUP DATABASE [" & DatabaseName.Replace("]", "]]") & "] TO  " & _
                "DISK = N'" & PathOnDisk.Replace("'", "''") & "' " & _
                "WITH " & AdditionalText

        MyBase._Transport()
    End Sub

    Public Overrides Function CheckSettings() As String
        Dim RetVal As New Text.StringBuilder(vbCrLf, 100, True)

        ' Trimmed values are written back, so a later _Transport uses the cleaned names. A
        ' non-empty result lists the problems.
        ServerName = Trim(ServerName)
        If ServerName = "" Then RetVal.Append("Please specify a server")
        DatabaseName = Trim(DatabaseName)
        If DatabaseName = "" Then
            RetVal.Append("Please specify a database")
        End If

        Return RetVal.ToString
    End Function

    Public Overrides Function GetSettingsControl() As TorteTo.SettingsControlBase
        Dim RetVal As New SettingsControl
        RetVal.SynchToEdit = Me
        Return RetVal
    End Function

    Public Overrides Sub Initialize()
    End Sub

    Public Overrides ReadOnly Property SynchDescription() As String
        Get
            Return "Backs up the given database at the specified interval"
        End Get
    End Property

    Public Overrides ReadOnly Property SynchName() As String
        Get
            Return "Backup SQL Server"
        End Get
    End Property

    Public Overrides Sub AppendNotification(ByRef Msg As System.Net.Mail.MailMessage)
        Msg.Body &= "Database '" & DatabaseName & "' backed up at " & System.DateTime.Now.ToString("d MMM yyyy hh:mm:ss tt")
    End Sub

    Public Overrides Sub CleanUp()
    End Sub

    Public Overrides Function GetHtmlForPopup() As String
        Return "Database '" & DatabaseName & "' backed up at " & System.DateTime.Now.ToString("d MMM yyyy hh:mm:ss tt")
    End Function

    ''' <summary>
    ''' Every run counts as significant.
    ''' </summary>
    Public Overrides Function ResultsAreSignificant() As Boolean
        Return True
    End Function
End Class
End Namespace
