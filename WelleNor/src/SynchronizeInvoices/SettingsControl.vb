Namespace SynchronizeInvoices
Public Class SettingsControl
    Inherits TorteTo.SettingsControlBase

#Region " Constructors "
    Public Sub New(ByVal Synch As TorteTo.SynchronizeBase)
        ' Keeps the synchronizer being edited so that Load can read its settings and Save can
        ' write them back through the Synch property.
        SynchToEdit = Synch
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
#End Region

    Private ReadOnly Property Synch() As SynchronizeInvoices
        Get
            ' Reads the stored synchronizer as a SynchronizeInvoices, so the constructor must be
            ' given an instance of that type.
            Return SynchToEdit
        End Get
    End Property

    ''' <summary>
    ''' Copies each setting into its control when the control loads. Save does the reverse with the
    ''' same fields, so a new setting needs a line in both.
    ''' </summary>
    Private Sub SettingsControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TxtMYOBConn.Text = Me.Synch.MYOBConnectionString
        Me.TxtSqlConn.Text = Me.Synch.SqlConnectionString
        Me.ChkAbortOnWarning.Checked = Me.Synch.AbortOnWarning
        Me.ChkSynchronizeSaleID.Checked = Me.Synch.SynchronizeSaleID
        Me.TxtInvoicePrefix.Text = Me.Synch.InvoiceNumberPrefix
        Me.TxtInvoiceSuffix.Text = Me.Synch.InvoiceNumberSuffix
        Me.ChkAllowDuplicates.Checked = Me.Synch.AllowDuplicates
    End Sub

    Public Overrides Sub Save()
        Me.Synch.MYOBConnectionString = Me.TxtMYOBConn.Text
        Me.Synch.SqlConnectionString = Me.TxtSqlConn.Text
        Me.Synch.AbortOnWarning = Me.ChkAbortOnWarning.Checked
        Me.Synch.SynchronizeSaleID = Me.ChkSynchronizeSaleID.Checked
        ' Only the prefix and suffix are trimmed, so " INV- " is saved as "INV-". Connection
        ' strings are saved exactly as typed.
        Me.Synch.InvoiceNumberPrefix = Me.TxtInvoicePrefix.Text.Trim
        Me.Synch.InvoiceNumberSuffix = Me.TxtInvoiceSuffix.Text.Trim
        Me.Synch.AllowDuplicates = Me.ChkAllowDuplicates.Checked
    End Sub

End Class
End Namespace
