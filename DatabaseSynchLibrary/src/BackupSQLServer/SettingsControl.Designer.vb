Namespace BackupSQLServer
Partial Class SettingsControl
    Inherits TorteTo.SettingsControlBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabControl1 As Crownwood.Magic.Controls.TabControl
    Friend WithEvents TabConnection As Crownwood.Magic.Controls.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtServer As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtDatabase As System.Windows.Forms.TextBox
    Friend WithEvents TxtSqlConn As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TxtUserName As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents BtnBrowseSaveToPath As System.Windows.Forms.Button
    Friend WithEvents TxtSaveToPath As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DrpBackupType As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TxtTimeout As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControl1 = New Crownwood.Magic.Controls.TabControl
        Me.TabConnection = New Crownwood.Magic.Controls.TabPage
        Me.DrpBackupType = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.BtnBrowseSaveToPath = New System.Windows.Forms.Button
        Me.TxtSaveToPath = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.TxtPassword = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TxtUserName = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TxtDatabase = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TxtServer = New System.Windows.Forms.TextBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TxtSqlConn = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.TxtTimeout = New System.Windows.Forms.TextBox
        Me.TabConnection.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.HideTabsMode = Crownwood.Magic.Controls.TabControl.HideTabsModes.ShowAlways
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.SelectedTab = Me.TabConnection
        Me.TabControl1.Size = New System.Drawing.Size(405, 226)
        Me.TabControl1.TabIndex = 22
        Me.TabControl1.TabPages.AddRange(New Crownwood.Magic.Controls.TabPage() {Me.TabConnection})
        '
        'TabConnection
        '
        Me.TabConnection.Controls.Add(Me.Label8)
        Me.TabConnection.Controls.Add(Me.TxtTimeout)
        Me.TabConnection.Controls.Add(Me.DrpBackupType)
        Me.TabConnection.Controls.Add(Me.Label7)
        Me.TabConnection.Controls.Add(Me.BtnBrowseSaveToPath)
        Me.TabConnection.Controls.Add(Me.TxtSaveToPath)
        Me.TabConnection.Controls.Add(Me.Label6)
        Me.TabConnection.Controls.Add(Me.Label5)
        Me.TabConnection.Controls.Add(Me.Label3)
        Me.TabConnection.Controls.Add(Me.TxtPassword)
        Me.TabConnection.Controls.Add(Me.Label4)
        Me.TabConnection.Controls.Add(Me.TxtUserName)
        Me.TabConnection.Controls.Add(Me.Label1)
        Me.TabConnection.Controls.Add(Me.TxtDatabase)
        Me.TabConnection.Controls.Add(Me.Label2)
        Me.TabConnection.Controls.Add(Me.TxtServer)
        Me.TabConnection.Location = New System.Drawing.Point(0, 0)
        Me.TabConnection.Name = "TabConnection"
        Me.TabConnection.Size = New System.Drawing.Size(405, 201)
        Me.TabConnection.TabIndex = 0
        Me.TabConnection.Title = "Connection"
        '
        'DrpBackupType
        '
        Me.DrpBackupType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpBackupType.FormattingEnabled = True
        Me.DrpBackupType.Items.AddRange(New Object() {"Full", "Differential"})
        Me.DrpBackupType.Location = New System.Drawing.Point(87, 168)
        Me.DrpBackupType.Name = "DrpBackupType"
        Me.DrpBackupType.Size = New System.Drawing.Size(112, 23)
        Me.DrpBackupType.TabIndex = 15
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 171)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(33, 15)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Type"
        '
        'BtnBrowseSaveToPath
        '
        Me.BtnBrowseSaveToPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBrowseSaveToPath.Location = New System.Drawing.Point(375, 136)
        Me.BtnBrowseSaveToPath.Name = "BtnBrowseSaveToPath"
        Me.BtnBrowseSaveToPath.Size = New System.Drawing.Size(24, 23)
        Me.BtnBrowseSaveToPath.TabIndex = 13
        Me.BtnBrowseSaveToPath.Text = "..."
        Me.BtnBrowseSaveToPath.UseVisualStyleBackColor = True
        '
        'TxtSaveToPath
        '
        Me.TxtSaveToPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtSaveToPath.Location = New System.Drawing.Point(87, 137)
        Me.TxtSaveToPath.Name = "TxtSaveToPath"
        Me.TxtSaveToPath.Size = New System.Drawing.Size(286, 23)
        Me.TxtSaveToPath.TabIndex = 12
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 140)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(45, 15)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Save to"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(391, 54)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Please enter the connection settings for the database that you wish to backup.  If you leave the username and password blank, trusted security will be used"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(208, 99)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 15)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Password"
        '
        'TxtPassword
        '
        Me.TxtPassword.Location = New System.Drawing.Point(287, 96)
        Me.TxtPassword.Name = "TxtPassword"
        Me.TxtPassword.PasswordChar = "*"c
        Me.TxtPassword.Size = New System.Drawing.Size(112, 23)
        Me.TxtPassword.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(208, 70)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 15)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Username"
        '
        'TxtUserName
        '
        Me.TxtUserName.Location = New System.Drawing.Point(287, 67)
        Me.TxtUserName.Name = "TxtUserName"
        Me.TxtUserName.Size = New System.Drawing.Size(112, 23)
        Me.TxtUserName.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 99)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 15)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Database"
        '
        'TxtDatabase
        '
        Me.TxtDatabase.Location = New System.Drawing.Point(87, 96)
        Me.TxtDatabase.Name = "TxtDatabase"
        Me.TxtDatabase.Size = New System.Drawing.Size(112, 23)
        Me.TxtDatabase.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Server"
        '
        'TxtServer
        '
        Me.TxtServer.Location = New System.Drawing.Point(87, 67)
        Me.TxtServer.Name = "TxtServer"
        Me.TxtServer.Size = New System.Drawing.Size(112, 23)
        Me.TxtServer.TabIndex = 3
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(220, 66)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(68, 20)
        Me.TextBox1.TabIndex = 9
        '
        'TxtSqlConn
        '
        Me.TxtSqlConn.Location = New System.Drawing.Point(87, 5)
        Me.TxtSqlConn.Name = "TxtSqlConn"
        Me.TxtSqlConn.Size = New System.Drawing.Size(112, 20)
        Me.TxtSqlConn.TabIndex = 3
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(87, 34)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(112, 20)
        Me.TextBox2.TabIndex = 5
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(208, 171)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(68, 15)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "Timeout (s)"
        '
        'TxtTimeout
        '
        Me.TxtTimeout.Location = New System.Drawing.Point(287, 168)
        Me.TxtTimeout.Name = "TxtTimeout"
        Me.TxtTimeout.Size = New System.Drawing.Size(112, 23)
        Me.TxtTimeout.TabIndex = 17
        Me.TxtTimeout.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SettingsControl
        '
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "SettingsControl"
        Me.Size = New System.Drawing.Size(417, 233)
        Me.TabConnection.ResumeLayout(False)
        Me.TabConnection.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
