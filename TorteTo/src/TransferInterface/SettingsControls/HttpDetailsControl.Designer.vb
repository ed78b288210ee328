Namespace TransferInterface.SettingsControls
    Partial Class HttpDetailsControl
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
        Friend WithEvents PnlServerDetails As System.Windows.Forms.Panel
        Friend WithEvents TxtWSPassword As System.Windows.Forms.TextBox
        Friend WithEvents TxtURL As System.Windows.Forms.TextBox
        Friend WithEvents TxtWSUser As System.Windows.Forms.TextBox
        Friend WithEvents Label8 As System.Windows.Forms.Label
        Friend WithEvents Label7 As System.Windows.Forms.Label
        Friend WithEvents Label3 As System.Windows.Forms.Label
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.PnlServerDetails = New System.Windows.Forms.Panel
            Me.TxtWSPassword = New System.Windows.Forms.TextBox
            Me.TxtURL = New System.Windows.Forms.TextBox
            Me.TxtWSUser = New System.Windows.Forms.TextBox
            Me.Label8 = New System.Windows.Forms.Label
            Me.Label7 = New System.Windows.Forms.Label
            Me.Label3 = New System.Windows.Forms.Label
            Me.PnlServerDetails.SuspendLayout()
            Me.SuspendLayout()
            '
            'PnlServerDetails
            '
            Me.PnlServerDetails.Controls.Add(Me.TxtWSPassword)
            Me.PnlServerDetails.Controls.Add(Me.TxtURL)
            Me.PnlServerDetails.Controls.Add(Me.TxtWSUser)
            Me.PnlServerDetails.Controls.Add(Me.Label8)
            Me.PnlServerDetails.Controls.Add(Me.Label7)
            Me.PnlServerDetails.Controls.Add(Me.Label3)
            Me.PnlServerDetails.Location = New System.Drawing.Point(0, -4)
            Me.PnlServerDetails.Name = "PnlServerDetails"
            Me.PnlServerDetails.Size = New System.Drawing.Size(404, 92)
            Me.PnlServerDetails.TabIndex = 31
            '
            'TxtWSPassword
            '
            Me.TxtWSPassword.Location = New System.Drawing.Point(288, 36)
            Me.TxtWSPassword.Name = "TxtWSPassword"
            Me.TxtWSPassword.Size = New System.Drawing.Size(112, 20)
            Me.TxtWSPassword.TabIndex = 2
            Me.TxtWSPassword.Text = ""
            '
            'TxtURL
            '
            Me.TxtURL.Location = New System.Drawing.Point(96, 8)
            Me.TxtURL.Name = "TxtURL"
            Me.TxtURL.Size = New System.Drawing.Size(304, 20)
            Me.TxtURL.TabIndex = 0
            Me.TxtURL.Text = ""
            '
            'TxtWSUser
            '
            Me.TxtWSUser.Location = New System.Drawing.Point(96, 36)
            Me.TxtWSUser.Name = "TxtWSUser"
            Me.TxtWSUser.Size = New System.Drawing.Size(124, 20)
            Me.TxtWSUser.TabIndex = 1
            Me.TxtWSUser.Text = ""
            '
            'Label8
            '
            Me.Label8.Location = New System.Drawing.Point(4, 36)
            Me.Label8.Name = "Label8"
            Me.Label8.Size = New System.Drawing.Size(80, 23)
            Me.Label8.TabIndex = 24
            Me.Label8.Text = "User ID"
            Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Label7
            '
            Me.Label7.Location = New System.Drawing.Point(4, 8)
            Me.Label7.Name = "Label7"
            Me.Label7.Size = New System.Drawing.Size(80, 23)
            Me.Label7.TabIndex = 23
            Me.Label7.Text = "URL"
            Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Label3
            '
            Me.Label3.Location = New System.Drawing.Point(228, 36)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(60, 23)
            Me.Label3.TabIndex = 26
            Me.Label3.Text = "Password"
            Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'HttpDetailsControl
            '
            Me.Controls.Add(Me.PnlServerDetails)
            Me.Name = "HttpDetailsControl"
            Me.Size = New System.Drawing.Size(408, 96)
            Me.PnlServerDetails.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
