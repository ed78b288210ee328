' Builds a settings panel for a SynchronizeSaleID: on Load it copies the object's connection
' strings, invoice number prefix and suffix, and missing-invoice flag into the controls, and Save
' writes the edited values back.
Imports TorteTo

Namespace SynchronizeSaleID
Public Class SettingsControl : Inherits TorteTo.SettingsControlBase
    Private ReadOnly Property Synch() As SynchronizeSaleID
        Get
            ' The cast throws if the object being edited is not a SynchronizeSaleID.
            Return CType(SynchToEdit, SynchronizeSaleID)
        End Get
    End Property

    Public Sub New(ByVal Synch As SynchronizeBase)
        MyBase.New()
        ' Load and Save both reach this object through Synch.
        SynchToEdit = Synch
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub SettingsControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TxtMYOBConn.Text = Synch.MYOBConnectionString
        TxtSqlConn.Text = Synch.SqlConnectionString
        TxtInvoicePrefix.Text = Synch.InvoiceNumberPrefix
        TxtInvoiceSuffix.Text = Synch.InvoiceNumberSuffix
        ChkMissingInvoicesAreError.Checked = Synch.TreatMissingInvoicesAsError
    End Sub
    ''' <summary>
    ''' Edits reach the object only when Save is called.
    ''' </summary>
    Public Overrides Sub Save()
        Synch.MYOBConnectionString = TxtMYOBConn.Text
        Synch.SqlConnectionString = TxtSqlConn.Text
        Synch.InvoiceNumberSuffix = TxtInvoiceSuffix.Text
        Synch.InvoiceNumberPrefix = TxtInvoicePrefix.Text
        Synch.TreatMissingInvoicesAsError = ChkMissingInvoicesAreError.Checked
    End Sub

End Class
End Namespace
