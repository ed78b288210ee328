' Copies FTP connection settings between a synchronizer that implements IFtpServerUser and this
' panel's text boxes. BindData fills the boxes from the synchronizer, and Save writes the edited
' values back. Both methods return without change when the synchronizer lacks that interface. Save
' also tidies the starting directory first.
Imports SydaRa

Namespace TransferInterface.SettingsControls
    Public Class FTPDetailsControl

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

        Public Overrides Sub BindData(ByVal Synch As SynchronizeBase)

            ' GetInterface returns Nothing when the type does not implement IFtpServerUser, so
            ' synchronizers of other kinds leave the boxes untouched.
            If Synch.GetType.GetInterface(GetType(IFtpServerUser).ToString) Is Nothing Then Exit Sub

            With DirectCast(Synch, IFtpServerUser)
                TxtFTPPassword.Text = .Password
                TxtFTPPort.Text = CStr(.Port)
                TxtFTPServer.Text = .Server
                TxtFTPStartingDir.Text = .StartingDirectory
                TxtFTPUser.Text = .Username
            End With

        End Sub

        Public Overrides Sub Save(ByRef Synch As SynchronizeBase)

            If Synch.GetType.GetInterface(GetType(IFtpServerUser).ToString) Is Nothing Then Exit Sub
            ' The trimmed values are written back into the boxes, so the user sees what was
            ' stored.
            TxtFTPStartingDir.Text = Trim(TxtFTPStartingDir.Text)
            TxtFTPServer.Text = Trim(TxtFTPServer.Text)

            ' The comparison ignores case. For example, server "Host" with starting dir
            ' "host/data" stores "/data". An empty server matches everything, and Substring(0)
            ' leaves the directory unchanged.
            If TxtFTPStartingDir.Text.ToLower.StartsWith(TxtFTPServer.Text.ToLower) Then
                TxtFTPStartingDir.Text = TxtFTPStartingDir.Text.Substring(TxtFTPServer.Text.Length)
            End If

            With DirectCast(Synch, IFtpServerUser)
                .Username = TxtFTPUser.Text
                .StartingDirectory = TxtFTPStartingDir.Text
                .Server = TxtFTPServer.Text
                .Port = SydaRa.Conversion.ToInteger(TxtFTPPort.Text)
                .Password = TxtFTPPassword.Text
            End With

        End Sub

    End Class
End Namespace
