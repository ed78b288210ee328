Namespace TransferInterface.SettingsControls
    Partial Class FTPDetailsControl
        Inherits SettingsControlBase

        'UserControl overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        Friend WithEvents TxtFTPUser As System.Windows.Forms.TextBox
        Friend WithEvents TxtFTPPort As System.Windows.Forms.TextBox
        Friend WithEvents Label10 As System.Windows.Forms.Label
        Friend WithEvents Label9 As System.Windows.Forms.Label
        Friend WithEvents TxtFTPServer As System.Windows.Forms.TextBox
        Friend WithEvents TxtFTPStartingDir As System.Windows.Forms.TextBox
        Friend WithEvents Label13 As System.Windows.Forms.Label
        Friend WithEvents TxtFTPPassword As System.Windows.Forms.TextBox
        Friend WithEvents Label11 As System.Windows.Forms.Label
        Friend WithEvents Label12 As System.Windows.Forms.Label
        Friend WithEvents Label1 As System.Windows.Forms.Label
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.TxtFTPUser = New System.Windows.Forms.TextBox
            Me.TxtFTPPort = New System.Windows.Forms.TextBox
            Me.Label10 = New System.Windows.Forms.Label
            Me.Label9 = New System.Windows.Forms.Label
            Me.TxtFTPServer = New System.Windows.Forms.TextBox
            Me.TxtFTPStartingDir = New System.Windows.Forms.TextBox
            Me.Label13 = New System.Windows.Forms.Label
            Me.TxtFTPPassword = New System.Windows.Forms.TextBox
            Me.Label11 = New System.Windows.Forms.Label
            Me.Label12 = New System.Windows.Forms.Label
            Me.Label1 = New System.Windows.Forms.Label
            Me.SuspendLayout()
            '
            'TxtFTPUser
            '
            Me.TxtFTPUser.Location = New System.Drawing.Point(96, 32)
            Me.TxtFTPUser.Name = "TxtFTPUser"
            Me.TxtFTPUser.Size = New System.Drawing.Size(124, 20)
            Me.TxtFTPUser.TabIndex = 2
            '
            'TxtFTPPort
            '
            Me.TxtFTPPort.Location = New System.Drawing.Point(288, 4)
            Me.TxtFTPPort.Name = "TxtFTPPort"
            Me.TxtFTPPort.Size = New System.Drawing.Size(112, 20)
            Me.TxtFTPPort.TabIndex = 1
            Me.TxtFTPPort.Text = "21"
            '
            'Label10
            '
            Me.Label10.Location = New System.Drawing.Point(228, 4)
            Me.Label10.Name = "Label10"
            Me.Label10.Size = New System.Drawing.Size(48, 23)
            Me.Label10.TabIndex = 36
            Me.Label10.Text = "Port"
            Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Label9
            '
            Me.Label9.Location = New System.Drawing.Point(4, 4)
            Me.Label9.Name = "Label9"
            Me.Label9.Size = New System.Drawing.Size(90, 23)
            Me.Label9.TabIndex = 35
            Me.Label9.Text = "Server address"
            Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'TxtFTPServer
            '
            Me.TxtFTPServer.Location = New System.Drawing.Point(96, 4)
            Me.TxtFTPServer.Name = "TxtFTPServer"
            Me.TxtFTPServer.Size = New System.Drawing.Size(124, 20)
            Me.TxtFTPServer.TabIndex = 0
            '
            'TxtFTPStartingDir
            '
            Me.TxtFTPStartingDir.Location = New System.Drawing.Point(96, 60)
            Me.TxtFTPStartingDir.Name = "TxtFTPStartingDir"
            Me.TxtFTPStartingDir.Size = New System.Drawing.Size(124, 20)
            Me.TxtFTPStartingDir.TabIndex = 4
            '
            'Label13
            '
            Me.Label13.Location = New System.Drawing.Point(4, 60)
            Me.Label13.Name = "Label13"
            Me.Label13.Size = New System.Drawing.Size(100, 23)
            Me.Label13.TabIndex = 39
            Me.Label13.Text = "Starting directory"
            Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'TxtFTPPassword
            '
            Me.TxtFTPPassword.Location = New System.Drawing.Point(288, 32)
            Me.TxtFTPPassword.Name = "TxtFTPPassword"
            Me.TxtFTPPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
            Me.TxtFTPPassword.Size = New System.Drawing.Size(112, 20)
            Me.TxtFTPPassword.TabIndex = 3
            '
            'Label11
            '
            Me.Label11.Location = New System.Drawing.Point(228, 32)
            Me.Label11.Name = "Label11"
            Me.Label11.Size = New System.Drawing.Size(72, 23)
            Me.Label11.TabIndex = 38
            Me.Label11.Text = "Password"
            Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Label12
            '
            Me.Label12.Location = New System.Drawing.Point(4, 32)
            Me.Label12.Name = "Label12"
            Me.Label12.Size = New System.Drawing.Size(56, 23)
            Me.Label12.TabIndex = 37
            Me.Label12.Text = "User ID"
            Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Label1
            '
            Me.Label1.ForeColor = System.Drawing.Color.Firebrick
            Me.Label1.Location = New System.Drawing.Point(4, 84)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(396, 28)
            Me.Label1.TabIndex = 40
            Me.Label1.Text = "Depending on the server address, your starting address may need to be prefixed wi" & _
            "th a backslash"
            Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'FTPDetailsControl
            '
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.TxtFTPUser)
            Me.Controls.Add(Me.TxtFTPPort)
            Me.Controls.Add(Me.Label10)
            Me.Controls.Add(Me.Label9)
            Me.Controls.Add(Me.TxtFTPServer)
            Me.Controls.Add(Me.TxtFTPStartingDir)
            Me.Controls.Add(Me.Label13)
            Me.Controls.Add(Me.TxtFTPPassword)
            Me.Controls.Add(Me.Label11)
            Me.Controls.Add(Me.Label12)
            Me.Name = "FTPDetailsControl"
            Me.Size = New System.Drawing.Size(404, 112)
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

    End Class
End Namespace
