' Adapts the shared file-synchronization base class for FTP uploads by setting its transfer type
' to FTP and supplying a display name and description.
Namespace FTPUpload
Public Class FTPUpload
    Inherits FileSynchLibrary.synchronizeFiles.SynchronizeFiles

    ''' <summary>
    ''' Only stores and returns the _AbortRequested field, with no checks of its own.
    ''' </summary>
    Public Overrides Property AbortRequested() As Boolean
        Get
            Return _AbortRequested
        End Get
        Set(ByVal Value As Boolean)
            _AbortRequested = Value
        End Set
    End Property

    Public Sub New()
        ' Set in the constructor so that each instance reports FTP as its transfer type from
        ' creation.
        TransferType = FileSynchLibrary.synchronizeFiles.SynchronizeFiles.TransferTypes.FTP
    End Sub

    Public Overrides ReadOnly Property SynchName() As String
        Get
            SynchName = "FTP Upload"
        End Get
    End Property

    Public Overrides ReadOnly Property SynchDescription() As String
        Get
            SynchDescription = "Uploads files to the specified FTP server"
        End Get
    End Property
End Class
End Namespace
