' Reuses the DSN-based source unchanged and overrides only the display name, the description and
' the flag that asks the base class to trim primary key fields when it queries the source
' database.
Imports SydaRa.DB
Imports DatabaseSynchLibrary.synchronizeDatabase
Imports SydaRa

Namespace SynchronizeFoxPro

    Public Class SynchronizeFoxPro : Inherits SynchronizeDSN.SynchronizeDSN

        'Foxpro uses the SynchronizeDSN

        Public Overrides ReadOnly Property SynchName() As String
            Get
                Return "FoxPro Database (ODBC)"
            End Get
        End Property

        Public Overrides ReadOnly Property SynchDescription() As String
            Get
                Return "Transfers data from a specified FoxPro database"
            End Get
        End Property

        Protected Overrides ReadOnly Property TrimPrimaryKeyFieldsWhenQueryingSourceDatabase() As Boolean
            Get
                ' Returning True here is the only behavioural difference from the DSN class.
                Return True     'FoxPro requires space padded keys, while most other databases are not
            End Get
        End Property

    End Class

End Namespace
