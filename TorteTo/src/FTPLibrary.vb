Imports TorteTo.TransferInterface
Imports System.String

''' <summary>
''' Stores functions associated with the FTP class.
''' </summary>
Public Module FTPLibrary

    ''' <summary>
    ''' Sets up the working directory for an FTP connection, based on a direct setting
    ''' </summary>
    ''' <param name="FTP"></param>
    ''' <param name="DestinationFile"></param>
    Public Sub SetFTPWorkingDirectory(ByRef FTP As EnterpriseDT.Net.Ftp.FTPConnection, ByVal DestinationFile As String, ByVal FTPStartDirectory As String, ByVal CreateDirectoryIfNotExist As Boolean)
        ' Both separators are accepted. The last component is taken as the file name, so
        ' "a/b/c.txt" moves into a and then into b.
        Dim FileComponents As String() = DestinationFile.Split(New Char() {"\"c, "/"c})

        ' Move to our start directory
        Dim FTPCurrentDirectory As String = FTPStartDirectory
        Try
            FTP.ChangeWorkingDirectory(FTPCurrentDirectory)
        Catch ex As Exception
            ' Reply code 550 is detected from the message text and turned into a hint about
            ' the leading slash. Any other failure is rethrown unchanged.
            If ex.Message.IndexOf("code=550") >= 0 Then
                If FTPCurrentDirectory.StartsWith("\") Or FTPCurrentDirectory.StartsWith("/") Then
                    Throw New Exception("Could not connect to start directory '" & FTPCurrentDirectory & "'. Try removing the blackslash from the start")
                Else
                    Throw New Exception("Could not connect to start directory '" & FTPCurrentDirectory & "'. Try adding a blackslash to the start")
                End If
            Else
                Throw
            End If
        End Try

        If FileComponents.Length > 1 Then
            For LoopCount As Integer = 0 To FileComponents.Length - 2
                Dim Component As String = FileComponents(LoopCount)

                ' Empty components, which come from leading, trailing or doubled separators,
                ' are skipped.
                If Component <> "" Then
                    ' Check if the current component has been created. If not, create it.
                    If CreateDirectoryIfNotExist Then
                        Dim IsFound As Boolean = False
                        For Each FTPFile As String In FTP.GetFiles
                            If Not Component.StartsWith("./") Then
                                ' Listing entries prefixed with "./" are stripped before
                                ' comparing, unless the component itself carries that prefix.
                                If FTPFile.StartsWith("./") Then FTPFile = FTPFile.Substring(2)
                            End If
                            ' The match ignores case, so a folder that differs only in case
                            ' counts as existing and is not created again.
                            If Component.ToLower = FTPFile.ToLower Then IsFound = True : Exit For
                        Next

                        If Not IsFound Then
                            ' Create it if it was not there before
                            Trace.WriteLine("Creating directory at " & FTP.GetWorkingDirectory & "\" & Component)
                            FTP.CreateDirectory(Component)
                        End If
                    End If

                    ' The move into each folder happens even when creation is off, so a
                    ' missing folder makes this call fail.
                    FTP.ChangeWorkingDirectory(Component)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Generates an FTP Connection from an FTP
    ''' </summary>
    Public Function CreateFTPConnection(ByVal Synch As TransferInterface.IFtpServerUser) As EnterpriseDT.Net.Ftp.FTPConnection
        If Synch.Server = "" Then Throw New Exception("No FTP server has been specified")
        Dim FTP As New EnterpriseDT.Net.Ftp.FTPConnection
        FTP.ServerAddress = Synch.Server
        FTP.ServerPort = Synch.Port
        FTP.UserName = Synch.Username
        FTP.Password = Synch.Password
        Trace.WriteLine("Connecting to FTP server " & Synch.Server & ":" & CStr(Synch.Port))
        FTP.Connect()

        ' Use a custom directory
        If Synch.StartingDirectory <> "" Then
            Dim FTPStartDirectory As String = Synch.StartingDirectory
            Try
                Trace.WriteLine("Connecting to start directory '" & FTPStartDirectory & "'")
                ' The destination is empty, so no folders follow the start directory and the
                ' create flag has no effect here. Only the start directory is entered.
                SetFTPWorkingDirectory(FTP, "", FTPStartDirectory, True)
            Catch ex As Exception
                FTP.Dispose()
                Throw New Exception("The specified starting directory '" & FTPStartDirectory & "' could not be connected to (" & ex.Message & "). Please ensure that the directory exists on the server")
            End Try
        Else
            ' Assume the current directory to the root of the transfer
            Synch.StartingDirectory = FTP.GetWorkingDirectory()
        End If

        Return FTP
    End Function
End Module
