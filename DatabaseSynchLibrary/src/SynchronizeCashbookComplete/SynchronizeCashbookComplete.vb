' Adds a Cashbook Complete synchronization that reuses the MS Access synchronizer's behaviour
' unchanged, supplying only its own display name and description.
Namespace SynchronizeCashbookComplete
    Public Class SynchronizeCashbookComplete
        Inherits Global.DatabaseSynchLibrary.SynchronizeMSAccess.SynchronizeMSAccess

        Public Overrides ReadOnly Property SynchName() As String
            Get
                Return "Cashbook Complete"
            End Get
        End Property

        Public Overrides ReadOnly Property SynchDescription() As String
            Get
                Return "Transfers data from your Cashbook Complete accounting software"
            End Get
        End Property


    End Class
End Namespace
