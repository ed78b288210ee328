' Downloads one web page, decodes it as UTF-8 and either keeps the whole page or only the regex
' matches, then can write that text to an .htm file and optionally replace it with a zip archive.
' _Transport fills DownloadedHTML. ResultsAreSignificant, AppendNotification and GetHtmlForPopup
' read it, and CleanUp copies it into LastDownloadedHTML, which is the baseline the next run is
' compared against. Saving goes _Transport to CompressData to AddFileToZip, and every step finds
' the file through UncompressedSavedFileName.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace DownloadHTTP
Public Class DownloadHTTP
    Inherits TorteTo.SynchronizeBase
    Implements TorteTo.Compression.ICompressableSynch

    Private _CompressionLevel As Integer = 6
    ''' <summary>
    ''' When True and the page is saved to disk, _Transport zips the saved .htm file and then
    ''' deletes it.
    ''' </summary>
    Private _Compress As Boolean = False
    ''' <summary>
    ''' A Date format string. When it is empty, CompressedFileName(True) adds no time stamp.
    ''' </summary>
    Private _AddTimeStampSuffix As String = ""
    Private _CopyAllFilesIntoArchive As Boolean = True
    ''' <summary>
    ''' Read only through CompressedFileName, which fills it from Name and adds ".zip" the first
    ''' time it is read.
    ''' </summary>
    Private _CompressedFileName As String = ""

    Public EmailEntirePage As Boolean
    Public EmailRegexInput As String
    Public EmailRegexReplace As String

    ''' <summary>
    ''' Passed straight to the Regex constructor as its options flags. Zero means default matching.
    ''' </summary>
    Public RegexOptions As Integer
    ''' <summary>
    ''' A value of zero or less means every match is kept.
    ''' </summary>
    Public LimitRegexItems As Integer
    Public ShowHeaderInfo As Boolean
    Public ShowDescriptionInfo As Boolean
    ''' <summary>
    ''' Text from the current download, after FormatDownloadedHTML. It is empty after a failed or
    ''' matchless download.
    ''' </summary>
    Protected DownloadedHTML As String
    ''' <summary>
    ''' The previous run's text, used to decide whether the new result is significant.
    ''' </summary>
    Public LastDownloadedHTML As String
    Public SourceURL As String
    Public DestinationDirectory As String
    Public ShowResponseInDTATrace As Boolean
    Public SaveResponseToDisk As Boolean

    Public Overrides Property AbortRequested() As Boolean
        Get
            Return _AbortRequested
        End Get
        Set(ByVal value As Boolean)
            _AbortRequested = value
        End Set
    End Property

    ''' <summary>
    ''' Because this class fixes SynchName, the file is "Download Web Page.htm" inside
    ''' DestinationDirectory. CompressData and the save step must both resolve the same path.
    ''' </summary>
    Private ReadOnly Property UncompressedSavedFileName() As String
        Get
            Dim sExtension As String = ".htm"
            Return Path.Combine(DestinationDirectory, SynchName & sExtension)
        End Get
    End Property

    Public Enum TransferTypes
        FTP
        NetworkCopy
    End Enum
    Public Enum OverwriteTypes
        Always_overwrite
        Overwrite_if_newer
    End Enum
    Public Enum FileFilterTypes
        All_files
        Wildcard_Match
        Regular_expression_match
    End Enum

    Public Property CompressionLevel() As Integer Implements TorteTo.Compression.ICompressableSynch.CompressionLevel
        Get
            Return _CompressionLevel
        End Get
        Set(ByVal Value As Integer)
            _CompressionLevel = Value
        End Set
    End Property
    Public Property Compress() As Boolean Implements TorteTo.Compression.ICompressableSynch.Compress
        Get
            Return _Compress
        End Get
        Set(ByVal Value As Boolean)
            _Compress = Value
        End Set
    End Property
    Public Property AddTimeStampSuffix() As String Implements TorteTo.Compression.ICompressableSynch.AddTimeStampSuffix
        Get
            Return _AddTimeStampSuffix
        End Get
        Set(ByVal Value As String)
            _AddTimeStampSuffix = Value
        End Set
    End Property
    Public Property CopyAllFilesIntoArchive() As Boolean Implements TorteTo.Compression.ICompressableSynch.CopyAllFilesIntoArchive
        Get
            Return _CopyAllFilesIntoArchive
        End Get
        Set(ByVal Value As Boolean)
            _CopyAllFilesIntoArchive = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter changes the stored name as it goes, first defaulting it to Name and then adding
    ''' ".zip". For example, Name "Report" with a non-empty suffix format gives "Report
    ''' &lt;stamp&gt;.zip". The stamp goes before the last period, and any "a.m."/"p.m." becomes
    ''' "am"/"pm" so the extension stays last.
    ''' </summary>
    Public Property CompressedFileName(Optional ByVal IncludeTimeStamp As Boolean = False) As String Implements TorteTo.Compression.ICompressableSynch.CompressedFileName
        Get
            If _CompressedFileName = "" Then
                _CompressedFileName = Name
            End If
            If _CompressedFileName = "" Then Return _CompressedFileName
            If Not _CompressedFileName.ToLower.EndsWith(".zip") Then
                _CompressedFileName &= ".zip"
            End If

            If IncludeTimeStamp = False OrElse AddTimeStampSuffix = "" Then Return _CompressedFileName
            'Windows hates periods (.) except before file extensions
            'This statement replaces p.m. and a.m. with pm and am
            Return _CompressedFileName.Insert(_CompressedFileName.LastIndexOf("."c), " " & Date.Now.ToString(AddTimeStampSuffix).Replace("p.m.", "pm").Replace("a.m.", "am"))
        End Get
        Set(ByVal Value As String)
            _CompressedFileName = Value
        End Set
    End Property


    'END PROPERTIES

    Sub New()
        MyBase.New()
        EmailEntirePage = True : EmailRegexInput = "" : EmailRegexReplace = ""
        RegexOptions = 0
        LimitRegexItems = 0
        ShowHeaderInfo = False
        ShowDescriptionInfo = True
        DownloadedHTML = "" : LastDownloadedHTML = ""
        SourceURL = "" : DestinationDirectory = ""
        ShowResponseInDTATrace = False
        SaveResponseToDisk = False


    End Sub


    Private Sub CompressData()
        ' The archive name carries the time stamp, so repeated runs with a suffix format create
        ' separate archives.
        Dim zipTarget As String = Path.Combine(DestinationDirectory, CompressedFileName(True))
        Trace.WriteLine("Creating zip file at " & zipTarget)
        Dim zip As ICSharpCode.SharpZipLib.Zip.ZipOutputStream = Nothing


        Try

            zip = New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(File.Create(zipTarget))
            zip.SetLevel(CompressionLevel)
            ' The full path is passed as the entry name, and AddFileToZip strips
            ' DestinationDirectory from it.
            AddFileToZip(zip, UncompressedSavedFileName, UncompressedSavedFileName)

        Finally
            If Not zip Is Nothing Then
                ' Finish writes the zip's central directory and must come before Close. It also
                ' runs when adding the entry fails, so whatever was written is closed.
                zip.Finish()
                zip.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Reads the whole file into memory and computes its CRC-32 before PutNextEntry, so the entry
    ''' header already carries size and checksum when the bytes are written.
    ''' </summary>
    Private Sub AddFileToZip(ByRef Zip As ICSharpCode.SharpZipLib.Zip.ZipOutputStream, ByVal SourceFileName As String, ByVal ZippedFileName As String)
        Dim crc As New ICSharpCode.SharpZipLib.Checksum.Crc32()
        Dim item As ICSharpCode.SharpZipLib.Zip.ZipEntry
        Dim fs As FileStream = File.OpenRead(SourceFileName)

        ' The upper bound is Length - 1, so the array holds exactly Length bytes. An empty file
        ' gives a zero-length array.
        Dim buffer As Byte() = New Byte(CInt(fs.Length - 1)) {}
        Try
            ' DestinationDirectory is escaped so its backslashes match literally. For example,
            ' "C:\Out\Download Web Page.htm" with directory "C:\Out" becomes "Download Web
            ' Page.htm" once the leading backslash is trimmed.
            ZippedFileName = System.Text.RegularExpressions.Regex.Replace(ZippedFileName, System.Text.RegularExpressions.Regex.Escape(DestinationDirectory), "").TrimStart("\"c)
        Catch ex As Exception
            Trace.WriteLine("The file name '" & ZippedFileName & "' could not be parsed for the zip file and will be added with its full directory reference. Please advise the developer.", "error")
        End Try
        item = New ICSharpCode.SharpZipLib.Zip.ZipEntry(ZippedFileName)
        Try

            ' A single Read call fills the buffer.
            fs.Read(buffer, 0, buffer.Length)
            item.DateTime = Date.Now
            item.Size = fs.Length

        Finally
            fs.Close()
        End Try

        crc.Reset()
        crc.Update(buffer)

        item.Crc = crc.Value

        Zip.PutNextEntry(item)
        Zip.Write(buffer, 0, buffer.Length)


    End Sub



    Protected Overrides Sub _ResetProperties()
        ' Setting "" makes the next CompressedFileName read rebuild the name from Name.
        CompressedFileName = ""
    End Sub

    Public Overrides Sub AppendNotification(ByRef Msg As System.Net.Mail.MailMessage)
        Msg.Body &= DownloadedHTML
    End Sub
    Public Overrides Function GetHtmlForPopup() As String
        Return DownloadedHTML
    End Function

    Public Overrides Function ResultsAreSignificant() As Boolean
        ' Both operands are evaluated, because And does not short-circuit. This must be checked
        ' before CleanUp, since CleanUp makes the two fields equal.
        Return DownloadedHTML <> "" And DownloadedHTML <> LastDownloadedHTML
    End Function

    Public Overrides Sub CleanUp()
        ' An empty result leaves the baseline untouched, so a failed run does not make the next
        ' success look unchanged.
        If DownloadedHTML = "" Then Exit Sub
        ' New content clears the acknowledgement flag so the user is told again.
        If LastDownloadedHTML <> DownloadedHTML Then UserHasAcknowledgedResult = False
        LastDownloadedHTML = DownloadedHTML


    End Sub

    Public Overridable Function FormatDownloadedHTML(ByVal FullHTML As String) As String

        ' The other email settings are ignored when the whole page is wanted.
        If EmailEntirePage Then Return FullHTML
        Dim EMailHTML As String = ""

        Try
            Dim MatchesFound As Integer = 0
            Dim re As New Regex(EmailRegexInput, RegexOptions)
            ' Matches are joined with no separator. With LimitRegexItems 2 and five matches, only
            ' the first two are kept.
            For Each m As Match In re.Matches(FullHTML)
                If LimitRegexItems > 0 AndAlso MatchesFound >= LimitRegexItems Then Exit For
                MatchesFound += 1

                If EmailRegexReplace = "" Then
                    EMailHTML &= m.Value
                Else
                    ' Result expands substitution tokens such as $1 against this match.
                    EMailHTML &= m.Result(EmailRegexReplace)
                End If


            Next
            If MatchesFound = 0 Then
                Trace.WriteLine("No regular expression matches were found for expression '" & EmailRegexInput & "'", "info")
            End If

            ' With no matches this returns "", so the run counts as not significant.
            Return EMailHTML

        Catch ex As Exception
            Trace.WriteLine("The regular expression could not be parsed (" & ex.Message & "). Please adjust your settings", "error")
            ' An invalid pattern falls back to the unfiltered page rather than losing the
            ' download.
            Return FullHTML
        End Try

    End Function
    Protected Overrides Sub _Dispose()

        If Not MappingDB Is Nothing Then MappingDB.Dispose()

    End Sub
    Public Overrides ReadOnly Property SynchName() As String
        Get
            Return "Download Web Page"
        End Get
    End Property
    Public Overrides ReadOnly Property SynchDescription() As String
        Get
            Return "Calls a specified URL, and optionally saves to disk"
        End Get
    End Property
    Protected Overrides Sub _Synchronize()
        If SourceURL = "" Then Exit Sub
        Trace.WriteLine("Preparing download of web page " & SourceURL)

    End Sub

    Private Sub OnURLDownloadProgress(ByVal BytesRead As Integer, ByVal TotalBytes As Integer)
        ' Integer division here yields a Double. With TotalBytes 0, the result is NaN or Infinity,
        ' which fails the range test and shows no percentage.
        Dim PercentDone As Double = BytesRead / TotalBytes
        If PercentDone <= 1 And PercentDone > 0 Then
            Status = "Downloading..." & PercentDone.ToString("P")
        Else
            Status = "Downloading..."
        End If
    End Sub
    Protected Overrides Sub _Transport()

        ' Cleared first so every early exit below leaves an empty result.
        DownloadedHTML = ""
        If SourceURL = "" Then
            Trace.WriteLine("No web page has been specified", "error")
            Exit Sub
        End If

        Dim WebContents As SydaRa.IO.WebDownload.DownloadInfo
        Try
            Status = "Connecting to web page"
            Trace.WriteLine("Connecting to web page " & SourceURL)
            Dim wd As New SydaRa.IO.WebDownload.WebDownload
            Dim d As New SydaRa.IO.WebDownload.DownloadProgressHandler(AddressOf OnURLDownloadProgress)
            ' The handler updates Status while the data arrives.
            WebContents = wd.Download(SourceURL, d)
            If WebContents Is Nothing OrElse WebContents.DataBuffer Is Nothing Then
                Trace.WriteLine("No data could be found at " & SourceURL, "error")
                Exit Sub
            End If

        Catch ex As Exception
            Trace.Write("Connection failed (" & ex.Message & ")", "error")
            Exit Sub
        End Try

        Try
            Status = "Parsing"
            ' The bytes are always decoded as UTF-8, whatever the page declares.
            DownloadedHTML = System.Text.Encoding.UTF8.GetString(WebContents.DataBuffer)
            DownloadedHTML = FormatDownloadedHTML(DownloadedHTML)
        Catch ex As Exception
            Trace.WriteLine("The web page was downloaded, but could not be parsed to a string (" & ex.Message & ")", "error")
        End Try

        Try
            If ShowResponseInDTATrace = True Then
                Trace.WriteLine("")
                Trace.WriteLine(DownloadedHTML, "info")
                Trace.WriteLine("")
            End If
        Catch ex As Exception
            Trace.WriteLine("The web page was downloaded, but could not be traced to the screen (" & ex.Message & ")", "error")
        End Try


        Try
            If SaveResponseToDisk = True Then
                Status = "Saving to disk"
                ' The formatted text is saved, not the raw bytes, so a regex filter also shapes
                ' the file.
                Dim TargetFile As String = UncompressedSavedFileName()
                Dim fs As FileStream = Nothing
                Try
                    fs = File.Open(TargetFile, FileMode.Create)
                    Dim response As Byte() = UTF8Encoding.UTF8.GetBytes(DownloadedHTML)
                    fs.Write(response, 0, response.Length)
                Finally
                    If Not fs Is Nothing Then fs.Close()
                End Try
                If Compress = True Then
                    ' The .htm file must be closed before this point because CompressData reopens
                    ' it.
                    CompressData()
                    Try
                        ' The archive now holds the content, so the plain copy is removed.
                        System.IO.File.Delete(TargetFile)
                    Catch ex As Exception
                        ' leaving the uncompressed file here shouldn't break anything
                    End Try
                Else
                    Trace.WriteLine("File saved to " & TargetFile)
                End If
            End If


        Catch ex As Exception
            Trace.WriteLine("The web page was downloaded, but could not be saved to disk (" & ex.Message & ")", "error")
        End Try

    End Sub

    Public Overrides Function CheckSettings() As String

        Dim Msg As New SydaRa.Text.StringBuilder(vbCrLf, 100, True)

        If SourceURL = "" Then
            Msg.Append("Please specify the web page you wish to download")
        End If

        If SaveResponseToDisk Then
            ' The directory is checked only when saving is on.
            If DestinationDirectory = "" Then
                Msg.Append("Please specify the directory you would like to save the web page to")
            Else
                Try
                    Dim diResults As New DirectoryInfo(DestinationDirectory)
                    ' Messages are collected rather than returned at the first problem, so every
                    ' issue is reported together.
                    If Not diResults.Exists Then Msg.Append("The specified directory does not exist")
                Catch ex As Exception
                    Msg.Append("The destination directory is improperly formatted")
                End Try
            End If
        End If

        Return Msg.ToString
    End Function


    Public Overrides Sub Initialize()

    End Sub

    Protected Overrides Sub _ClearCache()
        ' With the baseline emptied, the next non-empty download counts as significant.
        LastDownloadedHTML = ""
    End Sub

    Public Overrides Function GetSettingsControl() As TorteTo.SettingsControlBase
        ' The control receives this instance and edits its fields directly.
        Dim uc As New SettingsControl
        uc.SynchToEdit = Me
        Return uc
    End Function

End Class

End Namespace
