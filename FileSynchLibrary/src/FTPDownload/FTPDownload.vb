' Mirrors files from an FTP server into a local destination directory, using a QueuedFiles table
' in the mapping database to remember each remote file. A scan (_Synchronize) lists the server
' recursively from the starting directory and merges that sorted list against the table ordered by
' FileName. New files are inserted with EMPTY_DATE as their remote timestamp, changed files have
' their timestamp reset to EMPTY_DATE, and, when deletions are tracked, rows for vanished files
' stay flagged as deleted. A transport (_Transport) then deletes local copies of flagged files and
' downloads every row still holding EMPTY_DATE through CopyFilesRaw. It writes the server's
' timestamp back so each file is fetched once per change. ShowPreview calls Synchronize and shows
' the deleted and pending lists without transferring anything.
Imports SydaRa
Imports SydaRa.DB
Imports SydaRa.Forms
Imports TorteTo
Imports TorteTo.TransferInterface
Imports EnterpriseDT.Net.Ftp
Imports System.IO
Imports System.Globalization.CultureInfo
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Namespace FTPDownload

Public Class FTPDownload
  Inherits SynchronizeBase
  Implements TransferInterface.IFtpServerUser
  Implements TorteTo.IPreviewable

  ''' <summary>
  ''' Calls Synchronize, then reads the deleted and pending rows from the mapping table and shows
  ''' them in a modal form. Any failure, including one from the scan, is reported in a message box
  ''' rather than thrown.
  ''' </summary>
  Public Sub ShowPreview() Implements TorteTo.IPreviewable.ShowPreview
    Dim frmPreview As TransferPreviewForm
    Try
      Synchronize()
      Cursor.Current = Cursors.WaitCursor
      frmPreview = New TransferPreviewForm()
      Dim deletes As DataTable
      Dim modifs As DataTable
      Try
        ' GetDeletedFiles and GetModifiedFiles expect an open connection, so both queries run
        ' inside it and it is closed even if one fails.
        MappingDB.OpenConnection()
        deletes = Me.GetDeletedFiles()
        modifs = Me.GetModifiedFiles()
      Finally
        MappingDB.CloseConnection()
      End Try
      deletes.Columns(FILENAME_FIELD_NAME).ColumnName = FILENAME_FIELD_NAME
      modifs.Columns(FILENAME_FIELD_NAME).ColumnName = FILENAME_FIELD_NAME
      frmPreview.BindFiles(deletes, modifs)
      frmPreview.ShowDialog()
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Preview Failed")
    Finally
      ' Runs whether or not the preview succeeded, so the wait cursor set above never stays on
      ' screen.
      Cursor.Current = Cursors.Default
      If Not frmPreview Is Nothing Then
        frmPreview.Dispose()
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Holds the server's LastModified once a file has been downloaded, or EMPTY_DATE while the file
  ''' is still waiting to be downloaded.
  ''' </summary>
  Public Const REMOTE_TIMESTAMP_FIELD_NAME As String = "WhenLastSynchRemote"
  ''' <summary>
  ''' Set True on every row before a scan when deletions are tracked, and set back to False for each
  ''' file the scan finds, so rows still True afterwards are files gone from the server.
  ''' </summary>
  Public Const DELETED_FIELD_NAME As String = "DBSynch_DeletedFromSource"
  ''' <summary>
  ''' Marks a row as pending download. It is not assigned in this class, so it holds Date's default
  ''' value; rows are written with it and GetModifiedFiles compares against it.
  ''' </summary>
  Public Shared EMPTY_DATE As Date
  Public Const FILENAME_FIELD_NAME As String = "FileName"
  Public Const TABLE_NAME As String = "QueuedFiles"

  ''' <summary>
  ''' Set after the first offset measurement, even a failed one, so the marker upload happens at
  ''' most once until _ClearCache resets it.
  ''' </summary>
  Private HasCalculatedFTPServerTimeOffset As Boolean = False
  ''' <summary>
  ''' Seconds to subtract from a server timestamp to express it in this computer's time; stays 0 if
  ''' the measurement fails.
  ''' </summary>
  Private FTPServerSecondsAheadOfThisComputer As Long = 0
  Public SynchronizeDeletedFilesFromSource As Boolean = False
  Public IncludeSubDirectories As Boolean = True
  Public DestinationDirectory As String = ""
  Public OverwriteType As OverwriteTypes = OverwriteTypes.Always_overwrite
  Public FileFilterType As FileFilterTypes = FileFilterTypes.All_files
  Public FileFilterString As String = ""
  Public ExcludeFilteredFiles As Boolean = False
  ''' <summary>
  ''' Orders listed files by FullName so the list can be walked in step with the table rows read in
  ''' FileName order.
  ''' </summary>
  Private Class FileInfoComparer
    Implements IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
      Return String.Compare(DirectCast(x, FTPFileExtended).FullName, DirectCast(y, FTPFileExtended).FullName)
    End Function
  End Class
  Public Enum OverwriteTypes
    Always_overwrite
    Overwrite_if_newer
  End Enum
  Public Enum FileFilterTypes
    All_files
    Regular_expression_match
  End Enum

  Public Enum TransferTypes
    FTP
    NetworkCopy
  End Enum

  ''' <summary>
  ''' Opens its own connection for a one-off listing and closes it afterwards, whatever the outcome.
  ''' </summary>
  Public Function GetSourceFiles() As ArrayList
    Dim ftp As FTPConnection = Nothing
    Try
      ftp = CreateFTPConnection()
      Return GetSourceFiles(ftp)
    Finally
      If Not ftp Is Nothing Then
        If ftp.IsConnected Then
          ftp.Close()
        End If
        ftp.Dispose()
      End If
    End Try
  End Function

  ''' <summary>
  ''' Lists the current working directory and, when IncludeSubDirectories is set, descends into each
  ''' subdirectory and returns to its parent afterwards. The working directory is therefore the same
  ''' after each recursive call, which the relative-path calculation for later files in the loop
  ''' depends on. Returns FTPFileExtended items whose FullName is relative to StartingDirectory.
  ''' </summary>
  Private Function GetSourceFiles(ByVal FTP As FTPConnection) As ArrayList
    Dim Results As New ArrayList()
    Dim ex As Regex
    If FileFilterType = FileFilterTypes.Regular_expression_match Then
      Try
        ' Compiled at every directory level. A bad pattern stops the whole listing with an error
        ' that names the pattern.
        ex = New Regex(FileFilterString, RegexOptions.IgnoreCase)
      Catch ex2 As Exception
        Throw New Exception(FileFilterString & " is not a valid regular expression")
      End Try
    End If
    For Each remoteFile As EnterpriseDT.Net.Ftp.FTPFile In FTP.GetFileInfos()
      If remoteFile.Dir Then
        ' Recurse
        If Me.IncludeSubDirectories Then
          FTP.ChangeWorkingDirectory(remoteFile.Name)
          Results.AddRange(Me.GetSourceFiles(FTP))
          FTP.ChangeWorkingDirectoryUp()
        End If
      Else
        Dim cdir As String = FTP.GetWorkingDirectory
        Dim i As Integer
        ' Removes everything up to the end of StartingDirectory, case-insensitively, from the
        ' working path. For example, working directory "/pub/data/sub" with StartingDirectory
        ' "pub/data" gives i = 1 and cdir = "/sub", so file a.txt becomes "\sub\a.txt".
        i = cdir.ToLower.IndexOf(StartingDirectory.Replace("\", "/").ToLower)
        If i <> -1 Then
          cdir = cdir.Substring(i + StartingDirectory.Length)
        End If

        Select Case FileFilterType
          Case FileFilterTypes.All_files
            Results.Add(New FTPFileExtended(remoteFile, cdir))

          Case FileFilterTypes.Regular_expression_match
            Dim mFile As New FTPFileExtended(remoteFile, cdir)
            ' The pattern is matched against the relative FullName, not just the file name.
            ' ExcludeFilteredFiles flips it from keep-matches to drop-matches.
            If ExcludeFilteredFiles Then
              If Not ex.IsMatch(mFile.FullName) Then
                Results.Add(mFile)
              End If
            Else
              If ex.IsMatch(mFile.FullName) Then
                Results.Add(mFile)
              End If
            End If
        End Select
      End If
    Next
    Return Results
  End Function
  ''' <summary>
  ''' Writes the flag to every row in one statement. Failures are only traced, so a scan can
  ''' continue with flags left as they were.
  ''' </summary>
  Private Sub ResetTableToDeleted(ByVal Deleted As Boolean)
    Try
      Dim strSQL As String
      strSQL = "update " & MappingDB.FormatTableName(TABLE_NAME, "") & " set " & DELETED_FIELD_NAME & "=" & _
              MappingDB.FormatFieldValue(Deleted.ToString(), DBInspector.DBEntities.ColumnTypes.Boolean)
      MappingDB.RunSQL(strSQL)
    Catch ex As Exception
      Trace.WriteLine("The deletion flags could not be cleared (" & ex.Message & ")", "error")
    End Try
  End Sub


  ''' <summary>
  ''' Uploads a one-byte marker file into the starting directory and reads back the LastModified
  ''' that the server reports for it. The difference from this computer's clock, taken just after
  ''' the upload, is stored in seconds. For example, a local time of 12:00:00 with a reported
  ''' 12:00:30 gives an offset of 30. If the marker is not found in the listing, ReceivedDateTime
  ''' stays at Now, which gives an offset of 0.
  ''' </summary>
  Private Sub CalculateFTPServerDateTimeOffset()
    Dim tFileName As String = "_dtatimestamp.bbs"
    Dim ftp As FTPConnection = Nothing
    Try
      ftp = CreateFTPConnection()
      ' The marker is kept in the storage folder and is only created when it is missing, so later
      ' calls reuse it.
      Dim tFile As FileInfo = New FileInfo(Path.Combine(Me.StorageFolderOnDisk, tFileName))
      If Not tFile.Exists Then
        With tFile.Create()
          .WriteByte((System.Text.Encoding.ASCII.GetBytes("x"))(0))
          .Close()
        End With
      End If
      ftp.UploadFile(tFile.FullName, tFile.Name, False)
      Dim SentDateTime As Date = Date.Now
      Dim ReceivedDateTime As Date = Date.Now
      For Each f As FTPFile In ftp.GetFileInfos()
        If f.Name.ToLower = tFile.Name.ToLower Then
          ReceivedDateTime = f.LastModified
          Exit For
        End If
      Next
      Me.FTPServerSecondsAheadOfThisComputer = DateDiff(DateInterval.Second, SentDateTime, ReceivedDateTime)
      ftp.DeleteFile(tFileName)
    Catch ex As Exception
      Trace.WriteLine("Could not calculate FTP time offset (" & ex.Message & ")", "error")
    Finally
      If Not ftp Is Nothing Then
        If ftp.IsConnected Then
          ftp.Close()
        End If
        ftp.Dispose()
      End If
      ' Set in Finally so a failed measurement is not retried on every file. The offset then keeps
      ' its earlier value.
      Me.HasCalculatedFTPServerTimeOffset = True
    End Try
  End Sub
  ''' <summary>
  ''' Detects the table by trying to select from it. Any error counts as "not found", and the table
  ''' is then created with the three columns this class uses. Errors are traced, not thrown, so
  ''' Initialize does not fail.
  ''' </summary>
  Private Sub CreateMappingDatabaseStructure()
    Try
      Dim dr As IDataReader
      Try
        MappingDB.OpenConnection()
        Dim strSql As String = "select * from QueuedFiles"
        Dim TableFound As Boolean = False
        Try
          dr = MappingDB.GetDR(strSql)
          TableFound = True
        Catch
        Finally
          If Not dr Is Nothing Then dr.Close()
        End Try
        If TableFound = False Then
          strSql = "create table QueuedFiles ("
          strSql &= FILENAME_FIELD_NAME & " memo, "
          strSql &= REMOTE_TIMESTAMP_FIELD_NAME & " datetime, "
          strSql &= DELETED_FIELD_NAME & " bit"
          strSql &= ")"
          MappingDB.RunSQL(strSql)
        End If
      Catch ex As Exception
        Trace.WriteLine("The mappings could not be created (" & ex.Message & ")", "error")
      Finally
        MappingDB.CloseConnection()
      End Try
    Catch ex As Exception
      Trace.WriteLine("The transport data may not have been loaded: " & ex.Message, "error")
    Finally
      MappingDB.CloseConnection()
    End Try
  End Sub

#Region "Synchronize Methods"
  Protected Overrides Sub _Dispose()
    If Not MappingDB Is Nothing Then
      MappingDB.Dispose()
    End If
  End Sub

  Public Overrides ReadOnly Property SynchName() As String
    Get
      Return "FTP Download"
    End Get
  End Property
  Public Overrides ReadOnly Property SynchDescription() As String
    Get
      Return "Downloads files from the specified FTP server"
    End Get
  End Property

  ''' <summary>
  ''' Flags every row deleted first when deletions are tracked, then lists the server and walks the
  ''' sorted list and the FileName-ordered rows together, like a merge. Each listed file either
  ''' matches the current row, comes before it (a new file) or comes after it (the row is skipped
  ''' and stays flagged).
  ''' </summary>
  Protected Overrides Sub _Synchronize()
    Try
      Dim strSql As String
      MappingDB.OpenConnection()
      If SynchronizeDeletedFilesFromSource Then
        ResetTableToDeleted(True)
      End If
      Me.Status = "Loading source files"
      Trace.WriteLine("Loading source files")
      Dim FilesToSync As ArrayList = GetSourceFiles()
      ' Sort them
      FilesToSync.Sort(New FileInfoComparer())

      strSql = "select * from QueuedFiles order by FileName"
      Dim dt As DataTable = MappingDB.GetDT(strSql, False)
      Dim CurrentDTIndex As Integer = 0

      ' Each file issues one insert or update. Aborting part-way clears all deletion flags, so the
      ' unscanned rows are not mistaken for deleted files.
      For CurrentFileIndex As Integer = 0 To FilesToSync.Count - 1
        If Me.AbortRequested Then
          Trace.WriteLine("Aborting transport")
          If Me.SynchronizeDeletedFilesFromSource Then
            ResetTableToDeleted(False)
            Trace.WriteLine("Because your transport has been aborted, all files in this transport have been marked as existing. To scan for deleted records, please run the Synchronize function again without stopping it", "info")
          End If
          Exit For
        End If
        Dim sFileInfo As FTPFileExtended = FilesToSync(CurrentFileIndex)
        Dim FilePath As String = sFileInfo.FullName
        Dim FileExists As Boolean = False
        Dim DTRow As DataRow = Nothing
        ' Compares lower-cased paths. If the file sorts after the row, the row is not on the
        ' server and the index moves on. If they are equal, the file is known. If the file sorts
        ' before the row, it is new and the row is kept for the next file.
        While CurrentDTIndex < dt.Rows.Count
          DTRow = dt.Rows(CurrentDTIndex)
          Dim strDatabaseString As String = ToText(DTRow.Item(FILENAME_FIELD_NAME))
          Dim comparison As Integer = String.Compare(FilePath.ToLower, strDatabaseString.ToLower)
          If comparison > 0 Then
            CurrentDTIndex += 1
            Continue While
          ElseIf comparison = 0 Then
            FileExists = True
            CurrentDTIndex += 1
            Exit While
          ElseIf comparison < 0 Then
            FileExists = False
            Exit While
          End If
        End While
        Dim DestinationFileExists As Boolean = True
        Try
          ' A path that cannot be resolved, or that lies outside the destination, is treated as
          ' missing locally.
          Dim dFileInfo As New FileInfo(GetDestinationPath(FilePath))
          DestinationFileExists = dFileInfo.Exists
        Catch
          DestinationFileExists = False
        End Try

        Dim DBU As New DBUpdater(TABLE_NAME, "", "#", False)
        strSql = ""
        If Not FileExists Then
          DBU.AddField(FILENAME_FIELD_NAME, FilePath)
          ' New files enter the queue with EMPTY_DATE, which makes GetModifiedFiles pick them up.
          DBU.AddField(REMOTE_TIMESTAMP_FIELD_NAME, EMPTY_DATE, "yyyy MM d HH:mm:ss")
          DBU.AddField(DELETED_FIELD_NAME, False)
          strSql = DBU.InsertSQL()
        Else
          DBU.AddField(DELETED_FIELD_NAME, False)
          Dim StoredRemoteDate As Date = ToDate(DTRow.Item(REMOTE_TIMESTAMP_FIELD_NAME))

          ' A known file is queued again when its local copy is gone, or when the stored server
          ' date differs from the current one. For example, a stored 10:00 and a listed 10:05
          ' reset the row to EMPTY_DATE. A row already holding EMPTY_DATE is left pending as it
          ' is.
          If DestinationFileExists = False Or (StoredRemoteDate <> EMPTY_DATE AndAlso StoredRemoteDate <> sFileInfo.LastModified) Then
            DBU.AddField(REMOTE_TIMESTAMP_FIELD_NAME, EMPTY_DATE, "yyyy MM d HH:mm:ss")
          End If
          DBU.WhereClause = FILENAME_FIELD_NAME & "=" & MappingDB.FormatFieldValue(FilePath, DBInspector.DBEntities.ColumnTypes.String)
          strSql = DBU.UpdateSQL
        End If
        If strSql <> "" Then
          MappingDB.RunSQL(strSql)
        End If
      Next
    Catch ex As Exception
      ' A failed scan leaves files flagged as an aborted one would, so the flags are cleared the same way.
      If SynchronizeDeletedFilesFromSource Then ResetTableToDeleted(False)
      Throw New Exception("The files could not be synchronized (" & ex.Message & ")")
    Finally
      MappingDB.CloseConnection()
    End Try
  End Sub

  ''' <summary>
  ''' Joins a relative source path onto DestinationDirectory. The leading backslash is trimmed so
  ''' Path.Combine does not treat the path as rooted and drop the destination. For example, "C:\dl"
  ''' and "/sub/a.txt" give "C:\dl\sub\a.txt".
  ''' </summary>
  Private Function GetDestinationPath(ByVal SourcePath As String) As String
    Dim CombinedPath As String = System.IO.Path.Combine(DestinationDirectory, SourcePath.Replace("/", "\").TrimStart("\"c))
    Dim BaseDirectory As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(DestinationDirectory, "."))
    ' The trailing separator makes the prefix test below compare whole folder names, so a base of
    ' "C:\dl\" does not accept "C:\dl2\x".
    If Not BaseDirectory.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
      BaseDirectory &= System.IO.Path.DirectorySeparatorChar.ToString()
    End If
    Dim FullPath As String = System.IO.Path.GetFullPath(CombinedPath)
    ' Paths that resolve above the destination, such as "\..\x.txt", raise IOException. Callers
    ' trace or skip that file.
    If Not FullPath.StartsWith(BaseDirectory, StringComparison.OrdinalIgnoreCase) Then
      Throw New IOException("The file '" & SourcePath & "' lies outside the destination directory")
    End If
    Return CombinedPath
  End Function
  ''' <summary>
  ''' Returns a connected session already positioned in StartingDirectory. Callers must close and
  ''' dispose it.
  ''' </summary>
  Private Function CreateFTPConnection() As FTPConnection
    Dim ftp As New FTPConnection()
    ftp.ServerAddress = Me.Server
    ftp.ServerPort = Me.Port
    ftp.UserName = Me.Username
    ftp.Password = Me.Password
    Trace.WriteLine("Connecting to FTP server " & Me.Server & ":" & Me.Port)
    ftp.Connect()
    If StartingDirectory <> "" Then
      Try
        ftp.ChangeWorkingDirectory(StartingDirectory)
      Catch ex As Exception
        Throw New Exception("The specified starting directory '" & StartingDirectory & "' could not be connected to")
      End Try
    End If
    Return ftp
  End Function
  ''' <summary>
  ''' Downloads each pending row. The server is listed again first, so rows whose file has
  ''' disappeared since the scan are deleted from the table instead of downloaded.
  ''' </summary>
  Private Sub CopyFilesRaw(ByVal Files As DataTable)
    Dim strSql As String = ""
    Dim I As Integer = 0
    ' Create an FTP connection
    Dim ftp As FTPConnection = CreateFTPConnection()
    Dim SourceFiles As ArrayList = Me.GetSourceFiles(ftp)
    ' The listing above leaves the working directory where it began; this absolute change sets a
    ' known position before any download.
    ftp.ChangeWorkingDirectory("/" & StartingDirectory)
    For Each r As DataRow In Files.Rows
      If Me.AbortRequested Then Exit For
      I += 1
      ' CInt rounds halves to even, so 1 of 8 rows shows 12% and 3 of 8 shows 38%.
      Dim Percentage As Integer = CInt((I / Files.Rows.Count) * 100)
      Me.Status = "Transferring files (" & Percentage.ToString("0") & "%)"
      ' figure out if it exists
      Dim FilePath As String = ToText(r.Item(FILENAME_FIELD_NAME))
      Dim Found As Boolean = False
      Dim sFileInfo As FTPFileExtended = Nothing
      ' Linear, case-insensitive search by FullName. When Found is False, sFileInfo is not used.
      For Each sFileInfo In SourceFiles
        If sFileInfo.FullName.ToLower = FilePath.ToLower Then
          Found = True
          Exit For
        End If
      Next
      If Not Found Then
        Trace.WriteLine("The mapped file '" & FilePath & "' does not exist and will be removed from the mappings", "info")
        ' BEGIN REMOVAL
        strSql = "delete from QueuedFiles" & _
                " where " & FILENAME_FIELD_NAME & "=" & MappingDB.FormatFieldValue(ToText(r.Item(FILENAME_FIELD_NAME)), DBInspector.DBEntities.ColumnTypes.String)
        MappingDB.RunSQL(strSql)
        ' END REMOVAL
      Else
        Dim DestinationPath As String
        Try
          DestinationPath = GetDestinationPath(FilePath)
        Catch ex As Exception
          Trace.WriteLine(ex.Message, "error")
          ' The row is skipped with EMPTY_DATE kept, so it stays pending for the next transport.
          Continue For
        End Try
        Dim FileStamp As Date = sFileInfo.LastModified
        Dim fil As New System.IO.DirectoryInfo(System.IO.Path.GetDirectoryName(DestinationPath))
        If Not fil.Exists Then
          fil.Create()
        End If
        Dim dFileInfo As FileInfo = New FileInfo(DestinationPath)
        ' See if it needs to be copied
        Dim CopyFile As Boolean = True
        Dim FileChanged As Boolean = False
        ' Overwrite if newer keeps a local copy that is newer than the server's file, once the
        ' server's time is put into this computer's time.
        If OverwriteType = OverwriteTypes.Overwrite_if_newer AndAlso dFileInfo.Exists Then
          If Not HasCalculatedFTPServerTimeOffset Then CalculateFTPServerDateTimeOffset()
          ' For example, a server stamp of 12:10 with an offset of 600 seconds becomes 12:00 local
          ' time. A local file written at 12:05 is then kept.
          CopyFile = FileStamp.AddSeconds(-FTPServerSecondsAheadOfThisComputer) > dFileInfo.LastWriteTime
          If Not CopyFile Then Trace.WriteLine(sFileInfo.FullName & " will not be downloaded as there is a newer version at the destination", "info")
        End If

        If CopyFile Then
          Trace.WriteLine("Downloading " & sFileInfo.FullName)
          Try
            FTPLibrary.SetFTPWorkingDirectory(ftp, sFileInfo.FullName, StartingDirectory, False)
            ftp.DownloadFile(DestinationPath, sFileInfo.Name)
            FileChanged = True
          Catch ex As Exception
            Trace.WriteLine(ex.Message, "error")
          End Try
        End If
        ' The remote timestamp is written after a successful download, or when a newer local copy
        ' is kept. A failed file keeps EMPTY_DATE and is tried again on the next transport.
        If FileChanged Or Not CopyFile Then
          Dim DBU As New DBUpdater(TABLE_NAME, "", "#", False)
          DBU.AddField(REMOTE_TIMESTAMP_FIELD_NAME, FileStamp, "yyyy MM d HH:mm:ss")
          DBU.WhereClause = FILENAME_FIELD_NAME & "=" & MappingDB.FormatFieldValue(ToText(r.Item(FILENAME_FIELD_NAME)), DBInspector.DBEntities.ColumnTypes.String)

          strSql = DBU.UpdateSQL
          MappingDB.RunSQL(strSql)
        End If
      End If
    Next
    If Not ftp Is Nothing Then
      If ftp.IsConnected Then
        ftp.Close()
      End If
      ftp.Dispose()
    End If
  End Sub
  ''' <summary>
  ''' Runs the deletion pass before the download pass. Each deleted row is removed from the table
  ''' even if deleting its local file failed, so that deletion is not attempted again. Afterwards it
  ''' reports how long the transport took.
  ''' </summary>
  Protected Overrides Sub _Transport()
    Dim BeginTimestamp As Date = Date.Now
    Dim sSQL As String = ""
    Try
      MappingDB.OpenConnection()

      If SynchronizeDeletedFilesFromSource Then
        Dim DeletedFiles As DataTable = Me.GetDeletedFiles()
        Dim I As Integer = 0
        For Each DeletedFile As DataRow In DeletedFiles.Rows
          I += 1
          Dim Percentage As Integer = CInt((I / DeletedFiles.Rows.Count) * 100)
          Me.Status = "Deleting files (" & Percentage.ToString("0") & "%)"
          ' We will remove the file if it exists
          Dim tFilePath As String = ToText(DeletedFile.Item(FILENAME_FIELD_NAME))
          Dim strDestinationPath As String = tFilePath
          Try
            strDestinationPath = GetDestinationPath(tFilePath)
            Dim DestinationFile As New FileInfo(strDestinationPath)
            If DestinationFile.Exists Then
              Trace.WriteLine("Deleting " & DestinationFile.FullName)
              DestinationFile.Delete()
            Else
              Trace.WriteLine("File " & DestinationFile.FullName & " has already been removed from the destination", "info")
            End If
          Catch ex2 As Exception
            Trace.WriteLine("Could not delete " & strDestinationPath & " (" & ex2.Message & ")", "error")
          End Try
          ' BEGIN REMOVAL
          sSQL = "delete from QueuedFiles" & _
                  " where " & FILENAME_FIELD_NAME & "=" & MappingDB.FormatFieldValue(tFilePath, DBInspector.DBEntities.ColumnTypes.Memo)
          MappingDB.RunSQL(sSQL)
          ' END REMOVAL
        Next
      End If
      Me.Status = "Loading pending files"
      Dim ModifiedFiles As DataTable = Me.GetModifiedFiles()
      If ModifiedFiles.Rows.Count = 0 Then
        Trace.WriteLine("No files have changed since the last synchronization", "info")
      Else
        If ModifiedFiles.Rows.Count = 1 Then
          Trace.WriteLine("One file has changed since the last synchronization", "info")
        Else
          Trace.WriteLine(ModifiedFiles.Rows.Count & " files have changed since the last synchronization", "info")
        End If
        ' Perform the copy
        Me.CopyFilesRaw(ModifiedFiles)
      End If
    Finally
      MappingDB.CloseConnection()
    End Try
    ' Under 60 seconds prints seconds, 60 to 119 prints one minute, and longer rounds up, so 150
    ' seconds gives 2.5 and then "3 minutes".
    Dim TransportSeconds As Long = DateDiff(DateInterval.Second, BeginTimestamp, Date.Now)
    If TransportSeconds < 60 Then
      Trace.WriteLine("Transport complete (" & TransportSeconds & " seconds)")
    ElseIf TransportSeconds < 120 Then
      Trace.WriteLine("Transport complete (one minute)")
    Else
      Trace.WriteLine("Transport complete (" & ToInteger(Math.Ceiling(TransportSeconds / 60)) & " minutes)")
    End If
  End Sub
  ''' <summary>
  ''' Rows still flagged after a scan, meaning files no longer on the server. The caller must have
  ''' opened the connection.
  ''' </summary>
  Private Function GetDeletedFiles() As DataTable
    Dim strSql As String = "select * from QueuedFiles where " & _
            DELETED_FIELD_NAME & "=" & _
            MappingDB.FormatFieldValue(True.ToString, DBInspector.DBEntities.ColumnTypes.Boolean)
    Return MappingDB.GetDT(strSql, False)
  End Function
  ''' <summary>
  ''' Rows whose remote timestamp is still EMPTY_DATE, meaning files waiting to be downloaded. The
  ''' caller must have opened the connection.
  ''' </summary>
  Private Function GetModifiedFiles() As DataTable
    Dim strSql As String = "select * from QueuedFiles where " & _
            REMOTE_TIMESTAMP_FIELD_NAME & "=" & _
            MappingDB.FormatFieldValue(EMPTY_DATE.ToString("yyyy MM dd"), DBInspector.DBEntities.ColumnTypes.Date)
    Return MappingDB.GetDT(strSql, False)
  End Function

  ''' <summary>
  ''' Collects a message for each problem found and returns them joined together. As a side effect
  ''' it creates the destination directory when that directory is missing.
  ''' </summary>
  Public Overrides Function CheckSettings() As String
    Dim Feedback As New SydaRa.Text.StringBuilder(vbCrLf, 100, True)
    Select Case Me.FileFilterType
      Case FileFilterTypes.Regular_expression_match
        If Me.FileFilterString = "" Then
          Feedback.Append("Please enter an expression for your regular expression file match")
        End If
    End Select
    Dim TestDirectory As DirectoryInfo = Nothing
    Try
      TestDirectory = New DirectoryInfo(Me.DestinationDirectory)
    Catch ex As Exception
    End Try
    If TestDirectory Is Nothing Then
      Feedback.Append("The destination directory is invalid")
    Else
      If Not TestDirectory.Exists Then
        Try
          TestDirectory.Create()
        Catch ex As Exception
          Feedback.Append("The destination directory could not be created")
        End Try
      End If
    End If
    If Server = "" Then
      Feedback.Append("Please specify an FTP server")
    End If
    Return Feedback.ToString()
  End Function

  Public Overrides Sub Initialize()
    CreateMappingDatabaseStructure()
  End Sub

  ''' <summary>
  ''' Deletes every row not flagged as deleted, so the next scan re-inserts all files with
  ''' EMPTY_DATE and queues them for download. Flagged rows survive, so their pending deletions
  ''' still happen. The time offset is also reset so it is measured again.
  ''' </summary>
  Protected Overrides Sub _ClearCache()
    Try
      Me.MappingDB.OpenConnection()
      Me.MappingDB.RunSQL("delete from QueuedFiles where " & MappingDB.FormatColumnName(DELETED_FIELD_NAME) & "=" & _
                        MappingDB.FormatFieldValue(False.ToString, DBInspector.DBEntities.ColumnTypes.Boolean))
    Finally
      MappingDB.CloseConnection()
    End Try
    Me.FTPServerSecondsAheadOfThisComputer = 0
    Me.HasCalculatedFTPServerTimeOffset = False
  End Sub

  Public Overrides Function GetSettingsControl() As SettingsControlBase
    Dim FControl As New SettingsControl
    FControl.SynchToEdit = Me
    Return FControl
  End Function
#End Region

#Region " FTP Properties "
  Public Overrides Property AbortRequested() As Boolean
    Get
      Return MyBase._AbortRequested
    End Get
    Set(ByVal Value As Boolean)
      MyBase._AbortRequested = Value
    End Set
  End Property
  Private _FTPPassword As String = ""

  Public Property Password() As String Implements TransferInterface.IFtpServerUser.Password
    Get
      Return _FTPPassword
    End Get
    Set(ByVal Value As String)
      _FTPPassword = Value
    End Set
  End Property

  Private _FTPPort As Integer = 21
  Public Property Port() As Integer Implements TransferInterface.IFtpServerUser.Port
    Get
      Return _FTPPort
    End Get
    Set(ByVal Value As Integer)
      _FTPPort = Value
    End Set
  End Property

  Private _FTPServer As String = ""
  Public Property Server() As String Implements TransferInterface.IFtpServerUser.Server
    Get
      Return _FTPServer
    End Get
    Set(ByVal Value As String)
      _FTPServer = Value
    End Set
  End Property

  Private _FTPStartingDirectory As String = ""
  Public Property StartingDirectory() As String Implements TransferInterface.IFtpServerUser.StartingDirectory
    Get
      Return _FTPStartingDirectory
    End Get
    Set(ByVal Value As String)
      _FTPStartingDirectory = Value
    End Set
  End Property

  Private _FTPUsername As String = ""
  Public Property Username() As String Implements TransferInterface.IFtpServerUser.Username
    Get
      Return _FTPUsername
    End Get
    Set(ByVal Value As String)
      _FTPUsername = Value
    End Set
  End Property
#End Region

End Class
''' <summary>
''' Pairs a listed FTP file with its directory relative to StartingDirectory. FullName, with
''' backslashes, is the key stored in QueuedFiles and used for sorting, matching and destination
''' paths.
''' </summary>
Public Class FTPFileExtended
  Public FTPFile As FTPFile
  Public Directory As String = ""
  Public ReadOnly Property FullName() As String
    Get
      ' For example, Directory "/sub" and name "a.txt" give "\sub\a.txt".
      Return System.IO.Path.Combine(Directory, FTPFile.Name).Replace("/", "\")
    End Get
  End Property
  Public ReadOnly Property LastModified() As Date
    Get
      Return Me.FTPFile.LastModified
    End Get
  End Property
  Public ReadOnly Property Name() As String
    Get
      Return Me.FTPFile.Name
    End Get
  End Property
  Public Sub New(ByVal FTPFile As FTPFile, ByVal Directory As String)
    Me.FTPFile = FTPFile
    Me.Directory = Directory
  End Sub
End Class
End Namespace
