' Edits a SynchronizeDSN job's source database details, server details and list of table mappings.
' On load it copies the job's values into the text boxes and checkbox, passes the job to
' ServerDetails, and builds one DBMappingControl per mapping in PnlMappings. Editing or creating a
' mapping goes through EditMapping, which first writes the connection fields back to the job so
' the mapping forms are built from the current source database. The job's Mappings collection is
' the shared state: adding, editing or deleting a mapping rebuilds the panel from it. Save writes
' the fields back and reports any exception in a message box instead of passing it on.
Imports TorteTo
Imports SydaRa.IO
Imports TorteTo.TransferInterface
Namespace SynchronizeDSN
Public Class SettingsControl
    Inherits TorteTo.SettingsControlBase

#Region "Local variables used"

    Private FrmEditMapping As synchronizeDatabase.EditDatabaseMappingForm
    Private FrmEditMappingManual As synchronizeDatabase.EditDatabaseMappingManualForm

#End Region

#Region "Constructor and settings"

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.TabControl1.SelectedTab = Me.TabSource

    End Sub

    ''' <summary>
    ''' All reads and writes in this control go through this cast of SynchToEdit, so the base must
    ''' hold a SynchronizeDSN or CType throws InvalidCastException.
    ''' </summary>
    Private ReadOnly Property Synch() As SynchronizeDSN
        Get
            Return CType(Me.SynchToEdit, SynchronizeDSN)
        End Get
    End Property

    Private Sub SettingsControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Populate settings

        ''Load the source details
        Me.TxtSource.Text = Synch.SourceDSN
        Me.TxtUserName.Text = Synch.SourceDBUsername
        Me.TxtPassword.Text = Synch.SourceDBPassword

        'Load connection string settings
        Me.TxtConnectionString.Text = Synch.ConnectionString
        Me.ChkUseDSNConnection.Checked = Synch.UseDSNConnectionString
        ' Called directly because setting Checked raises CheckedChanged only when the value
        ' changes, so loading an unchanged value would otherwise leave the panels' visibility
        ' unsynchronised.
        ChkUseDSNConnection_CheckedChanged(Nothing, Nothing)

        'Bind the data on server tabs
        ServerDetails.BindData(Synch)

        'Bind all the mappings
        Me.BindMappings()
    End Sub

    Private Sub BindMappings()
        'Load mappings
        For i As Integer = Me.PnlMappings.Controls.Count - 1 To 0 Step -1
            Me.PnlMappings.Controls(i).Dispose()
        Next
        Me.PnlMappings.Controls.Clear()

        ' With no mappings, the loop below adds nothing, so this label is the panel's only
        ' content.
        If Synch.Mappings.Count = 0 Then
            'Add a label to say "Please create new"
            Dim HintLabel As New Label
            HintLabel.Text = "Please click the button below to create your first mapping"
            HintLabel.Anchor = AnchorStyles.Right Or AnchorStyles.Left Or AnchorStyles.Top
            HintLabel.Width = PnlMappings.Width - 15
            PnlMappings.Controls.Add(HintLabel)
        End If

        ' Controls are stacked by adding each height to Top: two controls 40 pixels high get tops
        ' 0 and 40, and a third would start at 80.
        Dim Top As Integer = 0
        Dim MyControl As synchronizeDatabase.DBMappingControl
        For Each MyMapping As synchronizeDatabase.DBMapping In Synch.Mappings
            'Create a control for this mapping
            MyControl = New synchronizeDatabase.DBMappingControl(MyMapping)
            AddHandler MyControl.EditMapping, AddressOf OnEditMapping
            AddHandler MyControl.DeleteMapping, AddressOf OnDeleteMapping
            MyControl.Anchor = AnchorStyles.Right Or AnchorStyles.Left Or AnchorStyles.Top
            MyControl.Width = PnlMappings.Width - 15
            MyControl.Top = Top
            MyControl.Left = 0
            Top += MyControl.Height
            PnlMappings.Controls.Add(MyControl)
        Next

    End Sub

    Private Sub OnDeleteMapping(ByVal Map As DatabaseSynchLibrary.synchronizeDatabase.DBMapping)
        Me.Synch.Mappings.Remove(Map)
        Me.BindMappings()
    End Sub

    ''' <summary>
    ''' The panel is rebuilt whether or not the edit dialog changed anything.
    ''' </summary>
    Private Sub OnEditMapping(ByVal Map As DatabaseSynchLibrary.synchronizeDatabase.DBMapping)
        'Edit this mapping
        Me.EditMapping(Map)
        Me.BindMappings()
    End Sub

    ''' <summary>
    ''' Exceptions are caught and shown, not rethrown, so the caller continues as though the save
    ''' succeeded.
    ''' </summary>
    Public Overrides Sub Save()

        'Save settings
        Try
            Me.SaveDatabaseDetails()
            Me.ServerDetails.Save(Synch)
        Catch ex As Exception
            MsgBox("Your settings could not be processed: " & ex.Message, , "Transport")
        End Try

    End Sub

    ''' <summary>
    ''' ResetDatabaseConnection runs after every field is written, so it sees the complete new set
    ''' of values.
    ''' </summary>
    Private Sub SaveDatabaseDetails()
        'Set database details
        Me.Synch.ConnectionString = Me.TxtConnectionString.Text.Trim
        Me.Synch.UseDSNConnectionString = Me.ChkUseDSNConnection.Checked

        Me.Synch.SourceDBPassword = Me.TxtPassword.Text.Trim
        Me.Synch.SourceDBUsername = Me.TxtUserName.Text.Trim
        Me.Synch.SourceDSN = Me.TxtSource.Text.Trim
        Me.Synch.ResetDatabaseConnection()
    End Sub

    ''' <summary>
    ''' Returns MappingAdded from whichever form opens. If the first form throws, the manual form is
    ''' tried with the same mapping. If both fail, or the settings cannot be saved, it returns
    ''' False, the default value of a Boolean function.
    ''' </summary>
    Private Function EditMapping(ByVal Mapping As synchronizeDatabase.DBMapping) As Boolean
        'First save database settings
        Try
            Me.SaveDatabaseDetails()
        Catch ex As Exception
            MsgBox("The source database could not be connected to (" & ex.Message & ")", , "Settings")
            Exit Function
        End Try

        'Fires up a new form
        Try
            FrmEditMapping = New synchronizeDatabase.EditDatabaseMappingForm(Synch.SourceDB, Mapping)
            FrmEditMapping.ShowDialog()
            Return FrmEditMapping.MappingAdded
        Catch ex As Exception
            'The form could not be opened
            Trace.WriteLine("The source database could not be connected to: " & ex.Message, "info")
        Finally
            If Not FrmEditMapping Is Nothing Then FrmEditMapping.Dispose()
        End Try

        'Alternatively,
        'Fires up the manual form
        Try
            FrmEditMappingManual = New synchronizeDatabase.EditDatabaseMappingManualForm(Synch.SourceDB, Mapping)
            FrmEditMappingManual.ShowDialog()
            Return FrmEditMappingManual.MappingAdded
        Catch ex As Exception
            'The form could not be opened
            Trace.WriteLine("The source database could not be connected to: " & ex.Message, "info")
        Finally
            If Not FrmEditMappingManual Is Nothing Then FrmEditMappingManual.Dispose()
        End Try

        MsgBox("Your mapping could not be modified")
    End Function

    ''' <summary>
    ''' The new mapping joins Synch.Mappings only when EditMapping reports it was added; otherwise
    ''' it is discarded.
    ''' </summary>
    Private Sub BtnNewMapping_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNewMapping.Click
        'Create a new mapping
        Dim MyNew As New synchronizeDatabase.DBMapping
        'Edit the mapping

        If EditMapping(MyNew) = True Then
            Synch.Mappings.Add(MyNew)
            'Reload the mappings
            BindMappings()
        End If
    End Sub

    ''' <summary>
    ''' Exactly one of the two panels is visible at a time: DSN settings when checked, a raw
    ''' connection string otherwise.
    ''' </summary>
    Private Sub ChkUseDSNConnection_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkUseDSNConnection.CheckedChanged
        'Hide or show the panel
        Me.PnlConnectionString.Visible = Not Me.ChkUseDSNConnection.Checked
        Me.PnlDSNSettings.Visible = Me.ChkUseDSNConnection.Checked
    End Sub

#End Region

End Class
End Namespace
