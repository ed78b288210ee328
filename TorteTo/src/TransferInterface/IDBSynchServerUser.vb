' Connection settings for three kinds of transfer destination: an FTP server, an HTTP web service,
' or a directory. A service type names one of these interfaces to choose which settings panel
' edits it.
Namespace TransferInterface
    Public Interface IFtpServerUser
        Property Server As String
        Property Username As String
        Property Password As String
        Property Port As Integer
        Property StartingDirectory As String
    End Interface
    Public Interface IHttpSynchServerUser
        Property WebServiceURL As String
        Property WebServiceUserID As String
        Property WebServicePassword As String
    End Interface
    Public Interface IFileServerUser
        Property SaveToDirectory As String
    End Interface
End Namespace
