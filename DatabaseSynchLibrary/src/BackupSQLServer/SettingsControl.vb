' Edits a BackupSQLServer's settings: on load its server, credentials, backup path, timeout and
' backup type fill the controls, and Save writes the trimmed values back. A file dialog fills the
' backup path box.
Namespace BackupSQLServer
Public Class SettingsControl
    Inherits TorteTo.SettingsControlBase

    Public Sub New()
        InitializeComponent()
    End Sub

    Private ReadOnly Property Synch() As BackupSQLServer
        Get
            Return Me.SynchToEdit
        End Get
    End Property

    Private Sub SettingsControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TxtServer.Text = Synch.ServerName
        TxtDatabase.Text = Synch.DatabaseName
        TxtUserName.Text = Synch.UserName
        TxtPassword.Text = Synch.Password
        TxtSaveToPath.Text = Synch.PathOnDisk
        TxtTimeout.Text = Synch.TimeoutSeconds

        If Synch.FullBackup Then
            DrpBackupType.SelectedIndex = 0
        Else
            DrpBackupType.SelectedIndex = 1
        End If
    End Sub

	Public Overrides Sub Save()
		Synch.UserName = TxtUserName.Text.Trim
		Synch.Password = TxtPassword.Text.Trim
        Synch.ServerName = TxtServer.Text.Trim
        Synch.DatabaseName = TxtDatabase.Text.Trim
        Synch.PathOnDisk = TxtSaveToPath.Text.Trim
        ' Index 0 stores a full backup; any other selection, including none (-1), stores False.
        Synch.FullBackup = DrpBackupType.SelectedIndex = 0
        Synch.TimeoutSeconds = SydaRa.Conversion.ToInteger(TxtTimeout.Text)

        ' Negative timeouts become 30, while zero passes through unchanged: "-5" stores 30 and "0"
        ' stores 0.
        If Synch.TimeoutSeconds < 0 Then
            Synch.TimeoutSeconds = 30
        End If
	End Sub

    Private Sub BtnBrowseSaveToPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowseSaveToPath.Click
        Dim dlg As New OpenFileDialog()
        ' Allows naming a new .bak file that does not exist yet, while still requiring its folder
        ' to exist.
        dlg.CheckFileExists = False
        dlg.CheckPathExists = True
        dlg.FileName = TxtSaveToPath.Text
        dlg.Filter = "SQL Server Backup (*.bak)|*.bak|All files|*.*"

        ' The path is copied only when the user confirms, so cancelling leaves the text box as it
        ' was.
        AddHandler dlg.FileOk, AddressOf OnFileSelected
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub

    Private Sub OnFileSelected(ByVal Obj As Object, ByVal E As System.ComponentModel.CancelEventArgs)
        TxtSaveToPath.Text = CType(Obj, OpenFileDialog).FileName
    End Sub

End Class
End Namespace
