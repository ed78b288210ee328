' Sets up the DSN-based synchronization for an accounting system reached through its own ODBC
' drivers. Only the display name and description differ, so source creation and the settings
' checks come unchanged from the DSN class.
Imports SydaRa.DB
Imports DatabaseSynchLibrary.synchronizeDatabase
Imports SydaRa

Namespace SynchronizeMYOB

    Public Class SynchronizeMYOB : Inherits SynchronizeDSN.SynchronizeDSN

        'MYOB uses the SynchronizeDSN

        Public Overrides ReadOnly Property SynchName() As String
            Get
                Return "MYOB Accounting via ODBC"
            End Get
        End Property

        Public Overrides ReadOnly Property SynchDescription() As String
            Get
                Return "Transfers data from MYOB using the supplied ODBC drivers"
            End Get
        End Property

    End Class

End Namespace
