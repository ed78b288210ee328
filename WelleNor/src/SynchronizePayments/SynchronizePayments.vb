' Gives payment synchronization its name and description; all other behaviour is inherited from
' SynchronizeDSN, and no member of it is overridden here.
Imports DatabaseSynchLibrary.SynchronizeDSN

Namespace SynchronizePayments

    Public Class SynchronizePayments
        Inherits SynchronizeDSN

        Public Overrides ReadOnly Property SynchDescription() As String
            Get
                Return "Synchronizes payment information from MYOB back to the BRITEVIA Client Management and Invoicing System"
            End Get
        End Property

        Public Overrides ReadOnly Property SynchName() As String
            Get
                Return "MYOB-BRITEVIA Payment Synchronization"
            End Get
        End Property

    End Class

End Namespace
