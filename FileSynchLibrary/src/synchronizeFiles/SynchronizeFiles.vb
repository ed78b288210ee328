' Keeps a destination folder or FTP server in step with a source directory, using a QueuedFiles
' table in MappingDB as the record of each source file's state. _Synchronize scans the source tree
' and merges it with the table. It marks files that vanished as deleted and resets the timestamp
' of new or changed files to EMPTY_DATE, which queues them. _Transport then deletes the flagged
' files at the destination and sends the queued ones, either one by one (CopyFilesRaw) or as one
' zip archive (CopyFilesCompressed), and stamps each sent row so the next scan can compare against
' it. The transport therefore depends on a synchronize having run first, and Initialize must
' create the table before either step.
Imports TorteTo
Imports TorteTo.TransferInterface
Imports TorteTo.Compression
Imports SydaRa.DB

Namespace synchronizeFiles
''' <summary>
''' The FTP properties below exist so the instance itself can be handed to
''' FTPLibrary.CreateFTPConnection(Me) as its connection settings.
''' </summary>
Public Class SynchronizeFiles
  Inherits TorteTo.SynchronizeBase
  Implements IFtpServerUser
  Implements TorteTo.Compression.ICompressableSynch
  Implements TorteTo.IPreviewable

  ''' <summary>
  ''' Passed straight to ZipOutputStream.SetLevel, so it follows SharpZipLib's 0 to 9 scale.
  ''' </summary>
  Private _CompressionLevel As Integer = 6
  Private _Compress As Boolean = False
  Private _AddTimeStampSuffix As String = ""
  ''' <summary>
  ''' With the default True, a compressed transport archives every source file whenever at least one
  ''' file is queued.
  ''' </summary>
  Private _CopyAllFilesIntoArchive As Boolean = True
  ''' <summary>
  ''' Filled lazily by the CompressedFileName getter, which may also add ".zip" to it;
  ''' _ResetProperties empties it again.
  ''' </summary>
  Private _CompressedFileName As String = ""

  Private _FTPPassword As String = ""
  Private _FTPPort As Integer = 21
  Private _FTPServer As String = ""
  Private _FTPStartingDirectory As String = ""
  Private _FTPUsername As String = ""

  ''' <summary>
  ''' Column names of the QueuedFiles table created in CreateMappingDatabaseStructure; every query
  ''' in this class builds on them.
  ''' </summary>
  Public Const TIMESTAMP_FIELD_NAME As String = "DBSynch_WhenLastSynch"
  Public Const DELETED_FIELD_NAME As String = "DBSynch_DeletedFromSource"
  ''' <summary>
  ''' A row whose timestamp equals this value is pending transfer; GetModifiedFiles selects on it,
  ''' and inserts and resets write it.
  ''' </summary>
  Public Shared EMPTY_DATE As Date
  Public Const FILENAME_FIELD_NAME As String = "FileName"
  Public Const TABLE_NAME As String = "QueuedFiles"

  ''' <summary>
  ''' When set, each scan first marks all rows deleted and clears the mark only for files it finds,
  ''' so the rows still marked are the files that disappeared.
  ''' </summary>
  Public SynchronizeDeletedFilesFromSource As Boolean = False
  Public IncludeSubDirectories As Boolean = True
  Public DestinationDirectory As String = ""
  Public SourceDirectory As String = ""
  Public FileFilterType As FileFilterTypes = FileFilterTypes.All_files
  Public FileFilterString As String = ""
  Public ExcludeFilteredFiles As Boolean = False
  Public OverwriteType As OverwriteTypes = OverwriteTypes.Always_overwrite
  Public TransferType As TransferTypes = TransferTypes.NetworkCopy

  ''' <summary>
  ''' Reset at the start of each _Transport and read by the notification text and
  ''' ResultsAreSignificant.
  ''' </summary>
  Private TransferCount As Integer = 0
  Private DeletedCount As Integer = 0

  ''' <summary>
  ''' Builds the preview from the queue state after a synchronize, listing what the next transport
  ''' would delete and what it would send.
  ''' </summary>
  Public Sub ShowPreview() Implements IPreviewable.ShowPreview
    Dim Frm As TransferPreviewForm
    Dim DeletedFiles As DataTable
    Dim ModifiedFiles As DataTable
    Try
      ' Synchronize runs before the table is read, so the preview shows whatever state that call
      ' leaves in QueuedFiles.
      Synchronize()
      Cursor.Current = Cursors.WaitCursor
      Frm = New TransferPreviewForm
      Try
        ' The connection is closed before the modal dialog opens, so it is not held while the user
        ' looks at the preview.
        MappingDB.OpenConnection()
        DeletedFiles = GetDeletedFiles()
        ModifiedFiles = GetModifiedFiles()
      Finally
        MappingDB.CloseConnection()
      End Try
      DeletedFiles.Columns(FILENAME_FIELD_NAME).ColumnName = FILENAME_FIELD_NAME
      ModifiedFiles.Columns(FILENAME_FIELD_NAME).ColumnName = FILENAME_FIELD_NAME
      Frm.BindFiles(DeletedFiles, ModifiedFiles)
      Frm.ShowDialog()
    Catch ex As Exception
      MsgBox(ex.Message, , "Preview Failed")
    Finally
      Cursor.Current = Cursors.Default
      If Not Frm Is Nothing Then Frm.Dispose()
    End Try
  End Sub

  Property CompressionLevel() As Integer Implements ICompressableSynch.CompressionLevel
    Get
      Return _CompressionLevel
    End Get
    Set(ByVal Value As Integer)
      _CompressionLevel = Value
    End Set
  End Property

  Property Compress() As Boolean Implements ICompressableSynch.Compress
    Get
      Return _Compress
    End Get
    Set(ByVal Value As Boolean)
      _Compress = Value
    End Set
  End Property

  '<summary>Format string for base file name, if specified.</summary>
  Property AddTimeStampSuffix() As String Implements ICompressableSynch.AddTimeStampSuffix
    Get
      Return _AddTimeStampSuffix
    End Get
    Set(ByVal Value As String)
      _AddTimeStampSuffix = Value
    End Set
  End Property

  '<summary>If true, all files will be included in the archive even if they have not been modified;
  'otherwise, only modified files will be included.</summary>
  Property CopyAllFilesIntoArchive() As Boolean Implements ICompressableSynch.CopyAllFilesIntoArchive
    Get
      Return _CopyAllFilesIntoArchive
    End Get
    Set(ByVal Value As Boolean)
      _CopyAllFilesIntoArchive = Value
    End Set
  End Property

  ''' <summary>
  ''' Returns the archive name, optionally with a time stamp before the extension; for example, with
  ''' Name "Backup" and suffix format "HHmm" at 9:05 it returns "Backup 0905.zip".
  ''' </summary>
  Property CompressedFileName(Optional ByVal IncludeTimeStamp As Boolean = False) As String Implements ICompressableSynch.CompressedFileName
    Get
      ' Falls back to Name and stores the result, so later calls reuse it; if Name is also empty,
      ' the empty string is returned and no extension is added.
      If _CompressedFileName = "" Then _CompressedFileName = Name
      If _CompressedFileName = "" Then Return _CompressedFileName

      ' The check ignores case, so "Archive.ZIP" is kept as is; the added extension is stored in
      ' the field, so it is appended once only.
      If Not _CompressedFileName.ToLower.EndsWith(".zip") Then
        _CompressedFileName &= ".zip"
      End If

      ' Inserted before the last dot, which is the one before "zip"; the a.m./p.m. replacements
      ' shorten designators that some cultures write with periods.
      If IncludeTimeStamp AndAlso AddTimeStampSuffix <> "" Then
        Return _CompressedFileName.Insert(_CompressedFileName.LastIndexOf("."c), " " & _
                                          Date.Now.ToString(AddTimeStampSuffix).Replace("p.m.", "pm") _
                                                                               .Replace("a.m.", "am"))
      Else
        Return _CompressedFileName
      End If

    End Get
    Set(ByVal Value As String)
      _CompressedFileName = Value
    End Set
  End Property

#Region "IFtpServerUser implementation"

  Property Password() As String Implements IFtpServerUser.Password
    Get
      Return _FTPPassword
    End Get
    Set(ByVal Value As String)
      _FTPPassword = Value
    End Set
  End Property

  Property Port() As Integer Implements IFtpServerUser.Port
    Get
      Return _FTPPort
    End Get
    Set(ByVal Value As Integer)
      _FTPPort = Value
    End Set
  End Property

  Property Server() As String Implements IFtpServerUser.Server
    Get
      Return _FTPServer
    End Get
    Set(ByVal Value As String)
      _FTPServer = Value
    End Set
  End Property

  Property StartingDirectory() As String Implements IFtpServerUser.StartingDirectory
    Get
      Return _FTPStartingDirectory
    End Get
    Set(ByVal Value As String)
      _FTPStartingDirectory = Value
    End Set
  End Property

  Property Username() As String Implements IFtpServerUser.Username
    Get
      Return _FTPUsername
    End Get
    Set(ByVal Value As String)
      _FTPUsername = Value
    End Set
  End Property

#End Region

  ''' <summary>
  ''' Stored in the base class's _AbortRequested; the scan, compress, copy and delete loops poll it
  ''' once per item.
  ''' </summary>
  Public Overrides Property AbortRequested() As Boolean
    Get
      Return _AbortRequested
    End Get
    Set(ByVal Value As Boolean)
      _AbortRequested = Value
    End Set
  End Property

  ''' <summary>
  ''' Orders FileInfo objects by full path with String.Compare, so source files come out in the path
  ''' order the merge in _Synchronize walks through.
  ''' </summary>
  Private Class FileInfoComparer
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                       Implements IComparer.Compare
      Return String.Compare(DirectCast(x, IO.FileInfo).FullName, _
                            DirectCast(y, IO.FileInfo).FullName)
    End Function
  End Class

  ''' <summary>
  ''' Sets NetworkCopy again after the base constructor has run.
  ''' </summary>
  Sub New()
    MyBase.New()
    TransferType = TransferTypes.NetworkCopy
  End Sub

  ''' <summary>
  ''' Starts the recursive scan at SourceDirectory and returns FileInfo objects in directory-walk
  ''' order; callers sort them if they need an order.
  ''' </summary>
  Public Function GetSourceFiles() As ArrayList
    Return GetSourceFiles(SourceDirectory)
  End Function

  ''' <summary>
  ''' Returns an empty list rather than throwing when the directory is malformed or missing; only an
  ''' invalid regular expression raises an error.
  ''' </summary>
  Private Function GetSourceFiles(ByVal DirectoryName As String) As ArrayList
    Dim Dir As IO.DirectoryInfo
    Dim Matches As ArrayList = New ArrayList
    Dim Regex As System.Text.RegularExpressions.Regex
    Dim Files As IO.FileInfo()
    Dim ex As Exception

    ' DirectoryInfo's constructor throws on malformed paths, and that case is treated the same as
    ' a missing directory.
    Try
      Dir = New IO.DirectoryInfo(DirectoryName)
    Catch ex
    End Try
    If Dir Is Nothing OrElse Not Dir.Exists Then
      Return Matches
    End If

    Select Case FileFilterType
      Case FileFilterTypes.Wildcard_Match
        ' The wildcard is applied inside each directory; subdirectories are always recursed into
        ' whatever the pattern is.
        Files = Dir.GetFiles(FileFilterString)

      Case FileFilterTypes.All_files
        Files = Dir.GetFiles

      Case FileFilterTypes.Regular_expression_match
        Files = Dir.GetFiles
        Try
          ' Built once per directory level and case-insensitive; ExcludeFilteredFiles only changes
          ' the regular-expression mode.
          Regex = New System.Text.RegularExpressions.Regex(FileFilterString, _
                                                           System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Catch ex
          Throw New Exception(FileFilterString & " is not a valid regular expression")
        End Try
    End Select

    Dim Fi As IO.FileInfo
    For Each Fi In Files
      Select Case FileFilterType
        Case FileFilterTypes.All_files, FileFilterTypes.Wildcard_Match
          Matches.Add(Fi)

        Case FileFilterTypes.Regular_expression_match
          If ExcludeFilteredFiles Then
            If Not Regex.IsMatch(Fi.FullName) Then Matches.Add(Fi)
          Else
            ' Matching runs on FullName, so the pattern can select by folder as well as by file
            ' name; "\\logs\\" matches every file under any logs folder.
            If Regex.IsMatch(Fi.FullName) Then Matches.Add(Fi)
          End If
      End Select
    Next

    ' Each subdirectory's matches are appended after the current folder's files, giving a
    ' depth-first list.
    If IncludeSubDirectories Then
      Dim Sub1 As IO.DirectoryInfo
      For Each Sub1 In Dir.GetDirectories
        Matches.AddRange(GetSourceFiles(Sub1.FullName))
      Next
    End If
    Return Matches
  End Function

  ''' <summary>
  ''' Sets the deleted flag on every row at once; a failure is only traced, so the scan carries on
  ''' with the flags in whatever state they were left.
  ''' </summary>
  Private Sub ResetTableToDeleted(ByVal Deleted As Boolean)
    Try
      Dim s As String = "update " & MappingDB.FormatTableName(TABLE_NAME, "") & _
                        " set " & DELETED_FIELD_NAME & "=" & _
                        MappingDB.FormatFieldValue(Deleted.ToString, DBInspector.DBEntities.ColumnTypes.dbBit)
      MappingDB.RunSQL(s)
    Catch ex As Exception
      Trace.WriteLine("The deletion flags could not be cleared (" & _
        ex.Message & ")", "error")
    End Try
  End Sub

  ''' <summary>
  ''' Creates QueuedFiles if it is missing; a file name column of free-length text, a last-synch
  ''' datetime and a deleted bit are all the state this class keeps per file.
  ''' </summary>
  Private Sub CreateMappingDatabaseStructure()
    Dim SQL As String
    Dim ResultReader As IDataReader

    Try
      Try
        MappingDB.OpenConnection()
        SQL = "select * from " & MappingDB.FormatTableName(TABLE_NAME, "")
        Dim TableExists As Boolean = False
        ' Any exception from the probe query is taken to mean the table does not exist, and the
        ' reader is closed whichever way it ends.
        Try
          ResultReader = MappingDB.GetDR(SQL)
          TableExists = True
        Catch
        Finally
          If Not ResultReader Is Nothing Then ResultReader.Close()
        End Try

        If Not TableExists Then
          SQL = "create table " & TABLE_NAME & " ("
          SQL &= "FileName memo, "
          SQL &= TIMESTAMP_FIELD_NAME & " datetime, "
          SQL &= DELETED_FIELD_NAME & " bit"
          SQL &= ")"
          MappingDB.RunSQL(SQL)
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

#Region "Abstract method implementations"

  Protected Overrides Sub _ResetProperties()
    ' Forces the archive name to be derived again from Name on the next read.
    _CompressedFileName = ""
  End Sub

  Protected Overrides Sub _Dispose()
    If Not MappingDB Is Nothing Then MappingDB.Dispose()
  End Sub

  Public Overrides ReadOnly Property SynchName() As String
    Get
      Return "File Transfer/Backup"
    End Get
  End Property

  Public Overrides ReadOnly Property SynchDescription() As String
    Get
      Return "Transfers files between two locations"
    End Get
  End Property

  ''' <summary>
  ''' Adds the same sentence that GetHtmlForPopup returns to the end of the mail body.
  ''' </summary>
  Public Overrides Sub AppendNotification(ByRef Msg As System.Net.Mail.MailMessage)
    'Override to include information on the files moved
    Msg.Body &= GetTransferCountDescription()
  End Sub

  Public Overrides Function GetHtmlForPopup() As String
    Return GetTransferCountDescription()
  End Function

  ''' <summary>
  ''' Builds the count sentence; TransferCount 0 with DeletedCount 2 gives "No items were
  ''' synchronized and 2 items were deleted", and the deletion clause is left out when nothing was
  ''' deleted.
  ''' </summary>
  Private Function GetTransferCountDescription() As String
    Dim Segments As String = ""

    Select Case TransferCount
      Case 0
        Segments = "No items were synchronized"
      Case 1
        Segments = "One item was synchronized"
      Case Else
        Segments = TransferCount & " items were synchronized"
    End Select

    If DeletedCount = 1 Then
      Segments &= " and one item was deleted"
    ElseIf DeletedCount > 1 Then
      Segments &= " and " & DeletedCount & " items were deleted"
    End If

    Return Segments
  End Function

  ''' <summary>
  ''' Reconciles the source tree with QueuedFiles without moving any files: each found file is
  ''' inserted or updated, and its timestamp is reset to EMPTY_DATE when it needs sending.
  ''' </summary>
  Protected Overrides Sub _Synchronize()
    If SourceDirectory = "" Then
      Trace.WriteLine("No source directory has been specified", "error")
      Return
    End If

    Try
      MappingDB.OpenConnection()
      ' Must come before the loop, because the loop clears the flag only on rows it visits; rows
      ' left untouched keep True and become GetDeletedFiles' result.
      If SynchronizeDeletedFilesFromSource Then
        ResetTableToDeleted(True)
      End If
      Status = "Loading source files"
      Trace.WriteLine("Loading source files")
      Dim SourceFiles As ArrayList = GetSourceFiles()
      SourceFiles.Sort(New FileInfoComparer)
      Dim SQL As String = "select * from QueuedFiles order by FileName"

      ' Both lists are in file name order, so one forward pass with DRPosition merges them without
      ' searching the table for each file.
      Dim Mappings As DataTable = MappingDB.GetDT(SQL, False)
      'Check for deleted files
      Dim DRPosition As Integer = 0, i As Integer
      For i = 0 To SourceFiles.Count - 1
        If Me.AbortRequested Then
          Trace.WriteLine("Aborting transport")
          If Me.SynchronizeDeletedFilesFromSource Then
            ResetTableToDeleted(False)
            Trace.WriteLine("Because your transport has been aborted, all files in this transport have " & _
                            "been marked as existing. To scan for deleted records, please run the Synchronize function again without stopping it", "info")
          End If
          Return
        End If
        Dim Fi As IO.FileInfo = DirectCast(SourceFiles(i), IO.FileInfo)
        Dim FullDataFileName As String = Fi.FullName
        Dim Located As Boolean = False
        Dim DR As DataRow = Nothing
        ' DRPosition only moves forward, so rows for paths that sort between two source files are
        ' skipped and keep their deleted flag.
        While DRPosition < Mappings.Rows.Count
          DR = Mappings.Rows(DRPosition)
          Dim CompResult As Integer
          Dim DBFileName As String = SydaRa.Conversion.ToText(DR(FILENAME_FIELD_NAME))

          CompResult = String.Compare(FullDataFileName.ToLower, DBFileName.ToLower)
          ' A positive result means the row's name sorts before the file's, so that row has no
          ' source file and is stepped past.
          If CompResult > 0 Then
            'DB record comes before file info; keep looking for it
            DRPosition += 1
          ElseIf CompResult = 0 Then
            'Found it
            Located = True
            DRPosition += 1
            Exit While
          ElseIf CompResult < 0 Then
            'Passed it
            Located = False
            Exit While
          End If
        End While

        Dim FileExistsOnDestination As Boolean = False
        ' A plain network copy checks the real destination file; without this check a file removed
        ' only from the destination would never be sent again.
        If TransferType <> TransferTypes.FTP And Not Compress Then
          Try
            Dim DestinationFile As New IO.FileInfo(GetDestinationPath(Fi.FullName))
            FileExistsOnDestination = DestinationFile.Exists
          Catch
            FileExistsOnDestination = False
          End Try
        Else
          'FTP or compress - never create new records
          FileExistsOnDestination = True
        End If

        'Add/Update file into the Mappings database
        Dim Updater As New DBUpdater(TABLE_NAME, "", "#", False)
        SQL = ""
        If Not Located Then
          'Add
          Updater.AddField(FILENAME_FIELD_NAME, Fi.FullName)
          Updater.AddField(TIMESTAMP_FIELD_NAME, EMPTY_DATE, "yyyy MM d HH:mm:ss")
          Updater.AddField(DELETED_FIELD_NAME, False)
          SQL = Updater.InsertSQL
        Else
          'Update
          Updater.AddField(DELETED_FIELD_NAME, False)
          Dim TS_WhenLastSynch As Date = SydaRa.Conversion.ToDate(DR(TIMESTAMP_FIELD_NAME))
          ' Stored stamps keep no milliseconds, and the file time is cut to whole seconds below;
          ' without this, a stored 10:00:05.000 against a file time of 10:00:05.400 would queue an
          ' unchanged file.
          If TS_WhenLastSynch <> EMPTY_DATE Then TS_WhenLastSynch = TS_WhenLastSynch.AddMilliseconds(-TS_WhenLastSynch.Millisecond)
          Dim FileLastModified As Date = Fi.LastWriteTime
          FileLastModified = New Date(FileLastModified.Year, FileLastModified.Month, FileLastModified.Day, _
            FileLastModified.Hour, FileLastModified.Minute, FileLastModified.Second)
          ' The file is queued when it is missing at the destination or when its stored stamp is
          ' older. For example, stored 10:00:05 with a file time of 10:00:07 queues it, while
          ' equal times do not. A row that already holds EMPTY_DATE stays queued because its stamp
          ' is simply not written.
          If Not FileExistsOnDestination Or (TS_WhenLastSynch <> EMPTY_DATE AndAlso TS_WhenLastSynch < FileLastModified) Then
            'The file is missing at the destination or has been updated to a newer version
            Updater.AddField(TIMESTAMP_FIELD_NAME, EMPTY_DATE, "yyyy MM d HH:mm:ss")
          End If
          ' Rows are keyed by full source path, the same value written on insert.
          Updater.WhereClause = FILENAME_FIELD_NAME & "=" & MappingDB.FormatFieldValue(Fi.FullName, DBInspector.DBEntities.ColumnTypes.dbText)
          SQL = Updater.UpdateSQL
        End If
        If SQL <> "" Then MappingDB.RunSQL(SQL)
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
  ''' Removes SourceDirectory from the path and trims leading slashes. For example,
  ''' "C:\Data\Sub\a.txt" with SourceDirectory "C:\Data" becomes "Sub\a.txt". A network copy then
  ''' joins this to DestinationDirectory, while FTP uses it relative to the starting directory.
  ''' </summary>
  Private Function GetDestinationPath(ByVal SourcePath As String) As String
    Dim Relative As String
    Try
      Relative = Text.RegularExpressions.Regex.Replace(SourcePath, Text.RegularExpressions.Regex.Escape(SourceDirectory), "").TrimStart("\"c, "/"c)
    Catch ex As Exception
      Trace.WriteLine("The system could not remove '" & SourceDirectory & "' from '" & SourcePath & _
        "' and your file names may have their capitalization removed. Please advise the software developers", "error")
      ' Fallback that matches the source directory regardless of case but returns the whole path
      ' in lower case.
      Relative = SourcePath.ToLower.Replace(SourceDirectory.ToLower, "").TrimStart("\")
    End Try

    Select Case TransferType
      Case TransferTypes.NetworkCopy
        Return IO.Path.Combine(DestinationDirectory, Relative)
      Case TransferTypes.FTP
        Return Relative
    End Select
  End Function

  ''' <summary>
  ''' Zips the given files into a temporary archive, stamps each zipped row with the current time,
  ''' and then uploads or copies the archive. It returns how many files it attempted, including one
  ''' that failed.
  ''' </summary>
  Private Function CopyFilesCompressed(ByVal Files As ArrayList) As Integer
    Dim Zipped As ICSharpCode.SharpZipLib.Zip.ZipOutputStream
    ' The "~" prefix keeps the temporary file apart from a real archive of the same name in
    ' StorageFolderOnDisk.
    Dim TemporaryFilePath As String = IO.Path.Combine(StorageFolderOnDisk, "~" & CompressedFileName(True))
    Dim Ftp As EnterpriseDT.Net.Ftp.FTPConnection

    Trace.WriteLine("Creating temporary zip file at " & TemporaryFilePath)

    Dim NoProblems As Boolean = True, FilesZipped As Integer = 0
    Try
      Zipped = New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(IO.File.Create(TemporaryFilePath))
      Zipped.SetLevel(CompressionLevel)
      Dim f As IO.FileInfo
      For Each f In Files
        If Me.AbortRequested Then Exit Function
        FilesZipped += 1
        Trace.WriteLine("Compressing " & f.FullName)
        ' VB's "/" divides as floating point and the result is rounded on assignment; the 1st of 3
        ' files shows 33%.
        Dim Percentage As Integer = (FilesZipped / Files.Count) * 100
        Status = "Compressing files (" & Percentage.ToString("0") & "%)"
        Try
          AddFileToZip(Zipped, f.FullName, f.FullName)
          Dim Updater As New DBUpdater(TABLE_NAME, "", "#", False)
          ' The row is stamped with the current time, not the file's write time, so it counts as
          ' synchronized until the file is written again.
          Updater.AddField(TIMESTAMP_FIELD_NAME, Date.Now, "yyyy MM d HH:mm:ss")
          Updater.WhereClause = FILENAME_FIELD_NAME & "=" & _
            MappingDB.FormatFieldValue(f.FullName, DBInspector.DBEntities.ColumnTypes.dbText)
          Dim SQL As String = Updater.UpdateSQL
          MappingDB.RunSQL(SQL)
        Catch ex As Exception
          Trace.WriteLine("The file could not be zipped (" & ex.Message & ")", "error")
          Trace.WriteLine("Because the file could not be zipped, the compressed file will be incomplete and so this transport will abort", "info")
          NoProblems = False
          Exit For
        End Try
      Next
    Finally
      If Not Zipped Is Nothing Then
        ' Finish writes the zip's closing directory; without it the archive would not open.
        Zipped.Finish()
        Zipped.Close()
      End If
    End Try

    Try
      If NoProblems Then
        ' From here on the flag records whether the archive reached its destination.
        NoProblems = False 'We are going to prove otherwise now
        If TransferType = TransferTypes.FTP Then
          Try
            Trace.WriteLine("Uploading zip file")
            Ftp = FTPLibrary.CreateFTPConnection(Me)
            Ftp.UploadFile(TemporaryFilePath, CompressedFileName(True), False)
            NoProblems = True
          Catch ex As Exception
            Trace.WriteLine("The zip file could not be uploaded (" & ex.Message & ")", "error")
          Finally
            If Not Ftp Is Nothing Then
              If Ftp.IsConnected Then Ftp.Close()
              Ftp.Dispose()
            End If
          End Try
        Else
          Dim ZipPath As String = IO.Path.Combine(DestinationDirectory, CompressedFileName(True))
          Trace.WriteLine("Copying zip file to " & ZipPath)
          Try
            IO.File.Copy(TemporaryFilePath, ZipPath, True)
            NoProblems = True
          Catch ex As Exception
            Trace.WriteLine(ex.Message, "error")
          End Try
        End If
      End If
    Finally
      ' The temporary archive is deleted whether or not delivery succeeded.
      IO.File.Delete(TemporaryFilePath)
    End Try

    ' _ClearCache deletes every row not flagged deleted, so the next scan re-inserts those files
    ' with EMPTY_DATE and they are all queued again, even though their rows were already stamped
    ' above.
    If Not NoProblems Then
      Trace.WriteLine("Because the compressed file failed to copy, all files in this transport will be reset to ensure a transport is attempted next time", "info")
      ClearCache()
    End If

    Return FilesZipped
  End Function

  ''' <summary>
  ''' Reads the whole file into memory, computes its CRC, and writes it as one entry named by its
  ''' path relative to SourceDirectory.
  ''' </summary>
  Private Sub AddFileToZip(ByRef Zip As ICSharpCode.SharpZipLib.Zip.ZipOutputStream, _
     ByVal SourceFileName As String, _
     ByVal ZippedFileName As String)

    'Compress file and add to zip
    Dim Crc As New ICSharpCode.SharpZipLib.Checksum.Crc32
    Dim FZipEntry As ICSharpCode.SharpZipLib.Zip.ZipEntry
    Dim binaryData() As Byte
    Dim FStream As IO.FileStream

    FStream = IO.File.OpenRead(SourceFileName)
    ' For an empty file the array bound is -1, which gives a zero-length buffer and an empty
    ' entry.
    ReDim binaryData(FStream.Length - 1)
    Try
      ' Same relative-name rule as GetDestinationPath; if it fails, the entry keeps its full path.
      ZippedFileName = Text.RegularExpressions.Regex.Replace(ZippedFileName, Text.RegularExpressions.Regex.Escape(SourceDirectory), "").TrimStart("\"c, "/"c)
    Catch ex As Exception
      Trace.WriteLine("The file name '" & ZippedFileName & "' could not be parsed for the zip file and will be added with its full directory reference. Please advise the developer.", "error")
    End Try
    FZipEntry = New ICSharpCode.SharpZipLib.Zip.ZipEntry(ZippedFileName)
    Try
      FStream.Read(binaryData, 0, binaryData.Length)
      FZipEntry.DateTime = Date.Now
      FZipEntry.Size = FStream.Length
    Finally
      FStream.Close()
    End Try
    ' The CRC and size are set on the entry before PutNextEntry, so they are written in the entry
    ' header.
    Crc.Reset()
    Crc.Update(binaryData)
    FZipEntry.Crc = Crc.Value
    Zip.PutNextEntry(FZipEntry)
    Zip.Write(binaryData, 0, binaryData.Length)
  End Sub

  ''' <summary>
  ''' Sends each queued row on its own and stamps it only when the copy or upload succeeded, so
  ''' failed files stay queued for the next transport.
  ''' </summary>
  Private Function CopyFilesRaw(ByVal Files As DataTable) As Integer
    Dim SQL As String = "", FilesCopied As Integer = 0
    Dim Ftp As EnterpriseDT.Net.Ftp.FTPConnection

    ' A single FTP connection serves every row and is closed and disposed after the loop.
    If TransferType = TransferTypes.FTP Then
      Ftp = FTPLibrary.CreateFTPConnection(Me)
    End If

    Dim DR As DataRow
    For Each DR In Files.Rows
      If Me.AbortRequested Then Exit Function
      FilesCopied += 1
      Dim Percentage As Integer = (FilesCopied / Files.Rows.Count) * 100
      Status = "Transferring files (" & Percentage.ToString("0") & "%)"
      Dim SourceFile As New IO.FileInfo(SydaRa.Conversion.ToText(DR(FILENAME_FIELD_NAME)))
      Dim DestinationPath As String = GetDestinationPath(SourceFile.FullName)
      ' A queued file that has vanished is dropped from the table instead of being sent.
      If Not SourceFile.Exists Then
        Trace.WriteLine("The mapped file '" & SourceFile.FullName & "' does not exist and will be removed from the mappings", "info")
        SQL = "delete from QueuedFiles where " & FILENAME_FIELD_NAME & "=" & _
          MappingDB.FormatFieldValue(SydaRa.Conversion.ToText(DR(FILENAME_FIELD_NAME)), DBInspector.DBEntities.ColumnTypes.dbText)
        MappingDB.RunSQL(SQL)
      Else
        Dim FileLastModified As Date = SourceFile.LastWriteTime, TransportOK As Boolean = False
        Select Case TransferType
          Case TransferTypes.NetworkCopy
            Dim DestinationFolder As New IO.DirectoryInfo(IO.Path.GetDirectoryName(DestinationPath))
            If Not DestinationFolder.Exists Then DestinationFolder.Create()
            Dim DestinationFile As New IO.FileInfo(DestinationPath)
            Dim DoCopy As Boolean = True
            ' With Overwrite_if_newer, a destination that is newer than the source counts as a
            ' success without copying, so the row is not queued again.
            If DestinationFile.Exists AndAlso _
            OverwriteType = OverwriteTypes.Overwrite_if_newer AndAlso _
              DestinationFile.LastWriteTime > SourceFile.LastWriteTime Then
              DoCopy = False
              TransportOK = True
              Trace.WriteLine(SourceFile.FullName & " will not be copied as there is a newer version at the destination. To avoid seeing this message, select 'Always Overwrite' from the settings", "info")
              ' The destination's time is stored so that the next scan's stored-older-than-file
              ' test stays false until the source changes again.
              FileLastModified = DestinationFile.LastWriteTime
            End If

            If DoCopy Then
              Trace.WriteLine("Copying " & SourceFile.FullName)
              Try
                IO.File.Copy(SourceFile.FullName, DestinationFile.FullName, True)
                TransportOK = True
              Catch ex As Exception
                Trace.WriteLine(ex.Message, "error")
              End Try
            End If

          Case TransferTypes.FTP
            Try
              ' The working directory is set from the relative destination path, and the upload
              ' then uses only the bare file name.
              FTPLibrary.SetFTPWorkingDirectory(Ftp, DestinationPath, StartingDirectory, True)
              Trace.WriteLine("Copying " & SourceFile.FullName)
              Dim FileName As String = IO.Path.GetFileName(DestinationPath)
              Ftp.UploadFile(SourceFile.FullName, FileName, False)
              TransportOK = True
            Catch ex As Exception
              Trace.WriteLine(ex.Message, "error")
            End Try
        End Select

        If TransportOK Then
          Dim Updater As New DBUpdater(TABLE_NAME, "", "#", False)
          ' Storing the source's write time instead of the current time lets the next scan queue
          ' the file only when its write time moves past this value.
          Updater.AddField(TIMESTAMP_FIELD_NAME, FileLastModified, "yyyy MM d HH:mm:ss")
          Updater.WhereClause = FILENAME_FIELD_NAME & "=" & _
            MappingDB.FormatFieldValue(SydaRa.Conversion.ToText(DR(FILENAME_FIELD_NAME)), DBInspector.DBEntities.ColumnTypes.dbText)
          SQL = Updater.UpdateSQL
          MappingDB.RunSQL(SQL)
        End If
      End If

    Next

    If Not Ftp Is Nothing Then
      Try
        If Ftp.IsConnected Then Ftp.Close()
      Catch ex As Exception
        Trace.WriteLine("The FTP connection could not be closed (" & ex.Message & ")", "info")
      End Try
      Try
        Ftp.Dispose()
      Catch ex As Exception
        Trace.WriteLine("The FTP connection could not be disposed (" & ex.Message & ")", "info")
      End Try
    End If
    Return FilesCopied
  End Function

  ''' <summary>
  ''' Sends pending work in a fixed order: it checks the destination, handles deletions flagged by
  ''' the last scan, then sends the queued files. Times are reported at the end.
  ''' </summary>
  Protected Overrides Sub _Transport()
    Dim Start As Date = Date.Now, Finish As Date
    Dim Seconds As Long
    Dim Ftp As EnterpriseDT.Net.Ftp.FTPConnection

    TransferCount = 0
    DeletedCount = 0

    ' Only network copies need a local destination folder, and it is created here if it is
    ' missing.
    If TransferType = TransferTypes.NetworkCopy Then
      If DestinationDirectory = "" Then
        Trace.WriteLine("No destination directory has been specified", "error")
        Return
      End If
      Try
        Dim DestinationFolder As New IO.DirectoryInfo(DestinationDirectory)
        If Not DestinationFolder.Exists Then
          Try
            Trace.WriteLine("Creating destination directory '" & DestinationDirectory & "'", "info")
            DestinationFolder.Create()
          Catch ex As Exception
            Trace.WriteLine("The destination directory '" & DestinationDirectory & _
              "' could not be created (" & ex.Message & ")", "error")
            Return
          End Try
        End If
      Catch ex As Exception
        Trace.WriteLine("The destination directory '" & DestinationDirectory & _
          "' is invalid", "error")
        Return
      End Try
    End If

    Try
      Dim ASQL As String
      MappingDB.OpenConnection()

      'Handle deleted files
      If SynchronizeDeletedFilesFromSource Then
        If TransferType = TransferTypes.FTP Then
          Ftp = FTPLibrary.CreateFTPConnection(Me)
        End If
        Dim DeletedFiles As DataTable = GetDeletedFiles()
        Dim DeletedDR As DataRow, DestinationFileName As String
        Dim Processed As Integer = 0, Percentage As Integer
        ' Each flagged file is deleted at the destination, and its row is always removed
        ' afterwards, even when the delete failed.
        For Each DeletedDR In DeletedFiles.Rows
          ' Returning here still runs the Finally below, which closes the connection.
          If Me.AbortRequested Then Return
          Processed += 1
          Percentage = (Processed / DeletedFiles.Rows.Count) * 100
          Status = "Deleting files (" & Percentage.ToString("0") & "%)"
          Dim DeletedFileName As String = SydaRa.Conversion.ToText(DeletedDR(FILENAME_FIELD_NAME))
          DestinationFileName = GetDestinationPath(DeletedFileName)
          Select Case TransferType
            Case TransferTypes.NetworkCopy
              Try
                Dim Fi As New IO.FileInfo(DestinationFileName)
                If Fi.Exists Then
                  Trace.WriteLine("Deleting " & Fi.FullName)
                  Fi.Delete()
                  DeletedCount += 1
                Else
                  Trace.WriteLine("File " & Fi.FullName & " has already been removed from the destination", "info")
                End If
              Catch ex As Exception
                Trace.WriteLine("Could not delete " & DestinationFileName & " (" & ex.Message & ")", "error")
              End Try

            Case TransferTypes.FTP
              Try
                FTPLibrary.SetFTPWorkingDirectory(Ftp, DestinationFileName, StartingDirectory, True)
                Dim DestinationFile As String = IO.Path.GetFileName(DestinationFileName)
                Trace.WriteLine("Deleting " & DestinationFileName)
                Ftp.DeleteFile(DestinationFile)
                DeletedCount += 1
              Catch ex As Exception
                ' FTP reply 550 means the file is unavailable, so a missing remote file is logged
                ' as information, not as an error.
                If ex.ToString.IndexOf("code=550") <> -1 Then
                  Trace.WriteLine("File " & DestinationFileName & " was not deleted from the destination, as it has already been removed (or access is denied)", "info")
                Else
                  Trace.WriteLine("Could not delete " & DestinationFileName & " (" & ex.Message & ")", "error")
                End If
              End Try
          End Select

          'Remove the FileName item from the mappings dB

          ASQL = "delete from QueuedFiles where FileName=" & MappingDB.FormatFieldValue(DeletedFileName, DBInspector.DBEntities.ColumnTypes.dbChar)
          MappingDB.RunSQL(ASQL)
        Next
      End If

      Status = "Loading pending files"
      ' Only rows holding EMPTY_DATE and not flagged deleted are returned, which is exactly what
      ' _Synchronize queued.
      Dim Files As DataTable = GetModifiedFiles()

      If Files.Rows.Count = 0 Then
        Trace.WriteLine("No files have changed since the last synchronization", "info")
      Else
        Dim TransportDescription As String = ""
        If Files.Rows.Count = 1 Then
          TransportDescription = "One file has changed since the last synchronization"
        Else
          TransportDescription = Files.Rows.Count & " files have changed since the last synchronization"
        End If
        ' The queued count is still reported, but a full archive is built from a fresh scan and
        ' not from the queue.
        If Compress And CopyAllFilesIntoArchive Then
          TransportDescription &= ", but all files will be re-compressed into your archive. For change-only archives, " & _
                                  "use a non-compressed transport or change the 'full copy' property in your settings."
        End If
        Trace.WriteLine(TransportDescription, "info")

        If Me.Compress Then
          If Me.CopyAllFilesIntoArchive Then
            'Get everything regardless of whether it has changed
            Dim AllFiles As ArrayList = GetSourceFiles()
            Me.TransferCount = CopyFilesCompressed(AllFiles)
          Else
            'Convert each row into a file reference
            Dim FileInfos As ArrayList = New ArrayList
            Dim DR As DataRow
            For Each DR In Files.Rows
              FileInfos.Add(New IO.FileInfo(SydaRa.Conversion.ToText(DR(FILENAME_FIELD_NAME))))
            Next
            Me.TransferCount = CopyFilesCompressed(FileInfos)
          End If
        Else
          Me.TransferCount = CopyFilesRaw(Files)
        End If
      End If

    Finally
      MappingDB.CloseConnection()
      If Not Ftp Is Nothing Then Ftp.Dispose()
    End Try


    Finish = Date.Now
    ' Below 60 seconds the seconds are shown; below 120 "one minute"; otherwise minutes rounded
    ' up, so 125 seconds reports 3 minutes.
    Seconds = DateDiff(DateInterval.Second, Start, Finish)
    If Seconds < 60 Then
      Trace.WriteLine("Transport complete (" & Seconds & " seconds)")
    ElseIf Seconds < 120 Then
      Trace.WriteLine("Transport complete (one minute)")
    Else
      Trace.WriteLine("Transport complete (" & SydaRa.Conversion.ToInteger(Math.Ceiling(Seconds / 60)) & " minutes)")
    End If
  End Sub

  ''' <summary>
  ''' Rows flagged by the last scan as no longer present in the source.
  ''' </summary>
  Private Function GetDeletedFiles() As DataTable
    Dim SQL As String

    SQL = "select * from " & TABLE_NAME & _
      " where " & DELETED_FIELD_NAME & "=" & _
      MappingDB.FormatFieldValue("True", DBInspector.DBEntities.ColumnTypes.dbBit)
    Return MappingDB.GetDT(SQL, False)
  End Function

  ''' <summary>
  ''' Rows whose timestamp equals EMPTY_DATE and whose deleted flag is False.
  ''' </summary>
  Private Function GetModifiedFiles() As DataTable
    Dim SQL As String
    SQL = "select * from " & TABLE_NAME & " where " & _
          TIMESTAMP_FIELD_NAME & "=" & _
          MappingDB.FormatFieldValue(EMPTY_DATE.ToString("yyyy MM dd"), DBInspector.DBEntities.ColumnTypes.dbDate) & _
          " and " & _
          DELETED_FIELD_NAME & "=" & _
          MappingDB.FormatFieldValue("False", DBInspector.DBEntities.ColumnTypes.dbBit)
    Return MappingDB.GetDT(SQL, False)
  End Function

  ''' <summary>
  ''' Collects every problem found into one message instead of stopping at the first. It also
  ''' creates a missing destination folder as a side effect.
  ''' </summary>
  Overrides Function CheckSettings() As String
    Dim Dir As IO.DirectoryInfo, msg As New SydaRa.Text.StringBuilder("" & vbCrLf, 100, True)
    Try
      Dir = New IO.DirectoryInfo(Me.SourceDirectory)
    Catch ex As Exception

    End Try

    If Dir Is Nothing OrElse Not Dir.Exists Then
      msg.Append("The source directory is invalid")
    End If

    Select Case FileFilterType
      Case FileFilterTypes.Regular_expression_match
        If FileFilterString = "" Then
          msg.Append("Please enter an expression for your regular expression file match")
        End If
      Case FileFilterTypes.Wildcard_Match
        If FileFilterString = "" Then
          msg.Append("Please enter an expression for your wild card file match")
        End If
    End Select

    Select Case Me.TransferType
      Case TransferTypes.NetworkCopy
        Try
          Dir = New IO.DirectoryInfo(Me.DestinationDirectory)
        Catch ex As Exception

        End Try
        ' Only a malformed path leaves Dir as Nothing; a valid but missing folder is created here.
        If Dir Is Nothing Then
          msg.Append("The destination directory is invalid")
        ElseIf Not Dir.Exists Then
          Try
            Dir.Create()
          Catch ex As Exception
            msg.Append("The destination directory could not be created")
          End Try
        End If

      Case TransferTypes.FTP
        ' Only the server is checked; the port, user name and starting directory are not
        ' validated.
        If Me.Server = "" Then
          msg.Append("Please specify an FTP server")
        End If
    End Select

    Return msg.ToString
  End Function

  Public Overrides Sub Initialize()
    ' The table has to exist before any synchronize, transport or preview queries it.
    CreateMappingDatabaseStructure()
  End Sub

  ''' <summary>
  ''' Rows flagged deleted are kept, so pending remote deletions survive a cache clear; all others
  ''' are removed and get re-queued by the next scan.
  ''' </summary>
  Protected Overrides Sub _ClearCache()
    Try
      MappingDB.OpenConnection()
      MappingDB.RunSQL("delete from QueuedFiles where " & _
        MappingDB.FormatColumnName(DELETED_FIELD_NAME) & "=" & _
        MappingDB.FormatFieldValue("False", DBInspector.DBEntities.ColumnTypes.dbBit))
    Catch ex As Exception
      Throw New Exception("The cache could not be cleared: " & ex.Message)
    Finally
      MappingDB.CloseConnection()
    End Try
  End Sub

  Public Overrides Function GetSettingsControl() As TorteTo.SettingsControlBase
    Return New SettingsControl(Me)
  End Function

  Public Overrides Function ResultsAreSignificant() As Boolean
    ' Deletions alone do not count as a significant result.
    Return TransferCount > 0
  End Function

#End Region

  Public Enum FileFilterTypes As Integer
    All_files = 0
    Wildcard_Match = 1
    Regular_expression_match = 2
  End Enum

  ''' <summary>
  ''' Checked only by network copies in CopyFilesRaw; FTP uploads always overwrite.
  ''' </summary>
  Public Enum OverwriteTypes As Integer
    Always_overwrite = 0
    Overwrite_if_newer = 1
  End Enum

  Public Enum TransferTypes As Integer
    FTP = 0
    NetworkCopy = 1
  End Enum

End Class
End Namespace
