' Stand-in for the edtFTPnet FTP client (namespace EnterpriseDT.Net.Ftp), which no package registry
' serves. It has only the members that FTPLibrary, XMLFile, FTPDownload and SynchronizeFiles call,
' and does the work over the FluentFTP package.
Imports FluentFTP
Imports FluentFTP.Exceptions

Namespace EnterpriseDT.Net.Ftp

    ''' <summary>
    ''' A failed FTP command. When the server refused it, the message ends with the reply code, as
    ''' in "Can't change directory (code=550)", which FTPLibrary and SynchronizeFiles look for.
    ''' </summary>
    Public Class FTPException
        Inherits Exception

        Public Sub New(ByVal Message As String, ByVal Inner As Exception)
            MyBase.New(Message, Inner)
        End Sub
    End Class

    ''' <summary>
    ''' One entry of a remote directory listing.
    ''' </summary>
    Public Class FTPFile
        Private ReadOnly _Name As String
        Private ReadOnly _Dir As Boolean
        Private ReadOnly _LastModified As Date

        Friend Sub New(ByVal Item As FtpListItem)
            _Name = Item.Name
            _Dir = Item.Type = FtpObjectType.Directory
            ' Whole seconds, as a listing shows them: the callers store the time to the second and
            ' compare it with the next listing.
            _LastModified = New Date(Item.Modified.Ticks - Item.Modified.Ticks Mod TimeSpan.TicksPerSecond)
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property

        ''' <summary>True for a directory.</summary>
        Public ReadOnly Property Dir() As Boolean
            Get
                Return _Dir
            End Get
        End Property

        ''' <summary>The modification time as the server lists it.</summary>
        Public ReadOnly Property LastModified() As Date
            Get
                Return _LastModified
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A connection to one FTP server. Set the server, port and login, then Connect. Relative paths
    ''' are taken from the current working directory on the server.
    ''' </summary>
    Public Class FTPConnection
        Implements IDisposable

        Private Client As FtpClient

        Public Property ServerAddress As String = ""
        Public Property ServerPort As Integer = 21
        Public Property UserName As String = ""
        Public Property Password As String = ""

        Public Sub Connect()
            If Client IsNot Nothing Then Client.Dispose()
            Client = New FtpClient(ServerAddress, UserName, Password, ServerPort)
            Run(Sub() Client.Connect())
        End Sub

        Public ReadOnly Property IsConnected() As Boolean
            Get
                Return Client IsNot Nothing AndAlso Client.IsConnected
            End Get
        End Property

        Public Sub Close()
            If Client IsNot Nothing Then Run(Sub() Client.Disconnect())
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Client IsNot Nothing Then
                Client.Dispose()
                Client = Nothing
            End If
        End Sub

        Public Sub ChangeWorkingDirectory(ByVal Directory As String)
            Run(Sub() Client.SetWorkingDirectory(Directory))
        End Sub

        ''' <summary>Moves to the parent of the working directory.</summary>
        Public Sub ChangeWorkingDirectoryUp()
            Run(Sub()
                    Dim Current As String = Client.GetWorkingDirectory().TrimEnd("/"c)
                    Dim Parent As String = Current.Substring(0, Math.Max(Current.LastIndexOf("/"c), 0))
                    Client.SetWorkingDirectory(If(Parent = "", "/", Parent))
                End Sub)
        End Sub

        Public Function GetWorkingDirectory() As String
            Return Run(Function() Client.GetWorkingDirectory())
        End Function

        ''' <summary>The names of the entries in the working directory.</summary>
        Public Function GetFiles() As String()
            Return Array.ConvertAll(GetFileInfos(), Function(F) F.Name)
        End Function

        ''' <summary>The entries of the working directory, without "." and "..".</summary>
        Public Function GetFileInfos() As FTPFile()
            Dim Items As FtpListItem() = Run(Function() Client.GetListing())
            Dim Results As New List(Of FTPFile)
            For Each Item As FtpListItem In Items
                If Item.Name <> "." AndAlso Item.Name <> ".." Then Results.Add(New FTPFile(Item))
            Next
            Return Results.ToArray()
        End Function

        Public Sub CreateDirectory(ByVal Directory As String)
            Run(Sub() CheckReply(Client.Execute("MKD " & Directory)))
        End Sub

        ''' <summary>Uploads a local file, replacing any remote file of that name.</summary>
        Public Sub UploadFile(ByVal LocalPath As String, ByVal RemoteFile As String)
            UploadFile(LocalPath, RemoteFile, False)
        End Sub

        ''' <summary>Uploads a local file; with Append it is added to the end of the remote file.</summary>
        Public Sub UploadFile(ByVal LocalPath As String, ByVal RemoteFile As String, ByVal Append As Boolean)
            Dim Mode As FtpRemoteExists = If(Append, FtpRemoteExists.AddToEnd, FtpRemoteExists.OverwriteInPlace)
            CheckStatus(Run(Function() Client.UploadFile(LocalPath, RemoteFile, Mode)), "upload " & LocalPath & " to " & RemoteFile)
        End Sub

        ''' <summary>Downloads a remote file, replacing any local file of that name.</summary>
        Public Sub DownloadFile(ByVal LocalPath As String, ByVal RemoteFile As String)
            CheckStatus(Run(Function() Client.DownloadFile(LocalPath, RemoteFile, FtpLocalExists.Overwrite)), "download " & RemoteFile & " to " & LocalPath)
        End Sub

        Public Sub DeleteFile(ByVal RemoteFile As String)
            Run(Sub() CheckReply(Client.Execute("DELE " & RemoteFile)))
        End Sub

        Private Shared Sub CheckStatus(ByVal Status As FtpStatus, ByVal What As String)
            If Status = FtpStatus.Failed Then Throw New FTPException("Could not " & What, Nothing)
        End Sub

        Private Shared Sub CheckReply(ByVal Reply As FtpReply)
            If Not Reply.Success Then Throw New FtpCommandException(Reply)
        End Sub

        Private Sub Run(ByVal Action As Action)
            Run(Function()
                    Action()
                    Return True
                End Function)
        End Sub

        ''' <summary>
        ''' Runs a FluentFTP call and turns its errors into FTPException, with the server's reply
        ''' code in the message when the server refused the command. (Its own FtpException is
        ''' named in full: VB names ignore case, and FTPException here would hide it.)
        ''' </summary>
        Private Function Run(Of T)(ByVal Call_ As Func(Of T)) As T
            If Client Is Nothing Then Throw New FTPException("The FTP connection has not been opened", Nothing)
            Try
                Return Call_()
            Catch ex As FluentFTP.Exceptions.FtpException
                Dim Refused As Exception = ex
                While Refused IsNot Nothing AndAlso Not TypeOf Refused Is FtpCommandException
                    Refused = Refused.InnerException
                End While
                If Refused IsNot Nothing Then
                    Throw New FTPException(Refused.Message & " (code=" & DirectCast(Refused, FtpCommandException).CompletionCode & ")", ex)
                End If
                Throw New FTPException(ex.Message, ex)
            End Try
        End Function
    End Class

End Namespace
