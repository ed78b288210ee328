' Settings panel for synchronising from an Access database: it loads the source database path,
' workgroup file, username and password from the edited synchroniser into text boxes, and lists
' that synchroniser's mappings as stacked controls. Edits and deletions raised by those controls
' change the mappings collection and then rebuild the list. Before any mapping editor opens, the
' text box values are written back and the connection is reset, so the editor works against the
' database currently entered. Save writes the database details first and the server details
' second.
Imports DatabaseSynchLibrary.synchronizeDatabase
Imports SydaRa.DB
Imports SydaRa.IO
Imports Fesersoft.Hashing
Imports TorteTo.TransferInterface.SettingsControls

Imports SydaRa
Imports TorteTo
Namespace SynchronizeMSAccess
Public Class SettingsControl
    Private ReadOnly Property Synch() As SynchronizeMSAccess
        Get
            Return SynchToEdit
        End Get
    End Property
    Private FrmEditMapping As EditDatabaseMappingForm
    Private FrmEditMappingManual As EditDatabaseMappingManualForm
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        TabControl1.SelectedTab = TabSource
        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Fills the fields from the synchroniser each time the control loads, so text typed earlier
    ''' and not saved is replaced.
    ''' </summary>
    Private Sub SettingsControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TxtSource.Text = Me.Synch.SourceMDBPath
        Me.TxtWorkgroup.Text = Me.Synch.SourceMDBWorkGroupPath
        Me.TxtUserName.Text = Me.Synch.SourceDBUsername
        Me.TxtPassword.Text = Me.Synch.SourceDBPassword
        Me.ServerDetails.BindData(synch)
        Me.BindMappings()
    End Sub
    Private Sub BindMappings()
        ' Disposes the old rows from last to first, then clears the panel, so a rebuild never
        ' keeps stale rows or their event handlers.
        For i As Integer = Me.PnlMappings.Controls.Count - 1 To 0 Step -1
            Me.PnlMappings.Controls(i).Dispose()
        Next
        Me.PnlMappings.Controls.Clear()
        If synch.Mappings.Count = 0 Then
            Dim Lbl As New Label()
            Lbl.Text = "Please click the button below to create your first mapping"
            Lbl.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            Lbl.Width = Me.PnlMappings.Width - 15
            Me.PnlMappings.Controls.Add(Lbl)
        End If
        ' Rows are stacked by their running height; three rows 40 high get tops of 0, 40 and 80.
        Dim Top As Integer = 0
        For Each Map As DBMapping In synch.Mappings
            Dim McTabMapping As New DBMappingControl(Map)
            AddHandler MCTabMapping.EditMapping, AddressOf OnEditMapping
            AddHandler MCTabMapping.DeleteMapping, AddressOf OnDeleteMapping
            McTabMapping.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            McTabMapping.Width = Me.PNLMappings.Width - 15
            McTabMapping.Top = Top
            McTabMapping.Left = 0
            Top += McTabMapping.Height
            Me.PnlMappings.Controls.Add(McTabMapping)
        Next
    End Sub
    Private Sub OnDeleteMapping(ByVal Map As DBMapping)
        synch.Mappings.Remove(Map)
        ' Rebuilding disposes the row that raised this event, so no code should run on it
        ' afterwards.
        Me.BindMappings()
    End Sub
    Private Sub OnEditMapping(ByVal Map As DBMapping)
        EditMapping(Map)
        Me.BindMappings()
    End Sub
    ''' <summary>
    ''' If writing the database details throws, the server details are not saved, and the error is
    ''' shown in a message box instead of being raised.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            SaveDatabaseDetails()
            ServerDetails.Save(synch)
        Catch ex As Exception
            MsgBox("Your settings could not be processed: " + ex.Message, , "Transport")
        End Try
    End Sub
    Private Sub SaveDatabaseDetails()
        synch.SourceMDBPath = Me.TxtSource.Text
        synch.SourceMDBWorkGroupPath = Me.TxtWorkgroup.Text
        Synch.SourceDBPassword = Me.TxtPassword.Text
        synch.SourceDBUsername = Me.TxtUserName.Text
        ' Runs after all four values are assigned, so the reset follows the new values.
        synch.ResetDatabaseConnection()
    End Sub
    ''' <summary>
    ''' Returns True only when an editor form reports MappingAdded. Any Exit Function, or both forms
    ''' throwing, returns the default False.
    ''' </summary>
    Private Function EditMapping(ByVal Mapping As DBMapping) As Boolean
        Dim DB As BaseDatabase
        Try
            SaveDatabaseDetails()
        Catch ex As System.Exception
            MsgBox("The source database could not be connected to (" + ex.Message + ")", , "Settings")
            Exit Function
        End Try
        ' SourceDB is read inside a Try, so a failure there stops the edit with a message instead
        ' of raising an error.
        Try
            DB = Me.Synch.SourceDB
        Catch ex As Exception
            MsgBox("Please specify a valid database connection before loading your mappings")
            Exit Function
        End Try
        ' An exception from the first editor is swallowed and the manual editor is tried next; the
        ' form is disposed either way.
        Try
            Me.FrmEditMapping = New EditDatabaseMappingForm(DB, Mapping)
            Me.FrmEditMapping.ShowDialog()
            Return FrmEditMapping.MappingAdded
        Catch ex As Exception
        Finally
            If Not (Me.FrmEditMapping Is Nothing) Then
                FrmEditMapping.Dispose()
            End If
        End Try
        Try
            FrmEditMappingManual = New EditDatabaseMappingManualForm(DB, Mapping)
            Me.FrmEditMappingManual.ShowDialog()
            Return FrmEditMappingManual.MappingAdded
        Catch ex As Exception
        Finally
            If Not (Me.FrmEditMappingManual Is Nothing) Then
                FrmEditMappingManual.Dispose()
            End If
        End Try
        ' Reached only when both editor forms threw.
        MsgBox("Your mapping could not be modified")
    End Function
    Private Sub BtnNewMapping_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNewMapping.Click
        ' The new mapping joins the collection only if the editor reports it was added.
        Dim Map As New DBMapping
        If EditMapping(Map) Then
            synch.Mappings.Add(Map)
            BindMappings()
        End If
    End Sub

    Private Sub BtnBrowseMDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowseMDB.Click
        Dim FrmOpen As New OpenFileDialog()
        ' FileOk fires only when a file is accepted, so cancelling leaves the text box unchanged.
        AddHandler FrmOpen.FileOk, AddressOf OnMDBFileSelected
        FrmOpen.ShowDialog()
        FrmOpen.Dispose()
    End Sub

    Private Sub OnMDBFileSelected(ByVal Obj As Object, ByVal E As System.ComponentModel.CancelEventArgs)
        Me.TxtSource.Text = CType(Obj, OpenFileDialog).FileName
    End Sub

    Private Sub BtnBrowseMDW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowseMDW.Click
        Dim FrmOpen As New OpenFileDialog()
        AddHandler FrmOpen.FileOk, AddressOf OnMDWFileSelected
        FrmOpen.ShowDialog()
        FrmOpen.Dispose()
    End Sub

    Private Sub OnMDWFileSelected(ByVal Obj As Object, ByVal E As System.ComponentModel.CancelEventArgs)
        Me.TxtWorkgroup.Text = CType(Obj, OpenFileDialog).FileName
    End Sub
End Class
End Namespace
