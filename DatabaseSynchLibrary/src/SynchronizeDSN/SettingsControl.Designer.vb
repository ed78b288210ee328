Namespace SynchronizeDSN
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsControl
    Inherits TorteTo.SettingsControlBase

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TabControl1 As Crownwood.Magic.Controls.TabControl
    Friend WithEvents TabPage2 As Crownwood.Magic.Controls.TabPage
    Friend WithEvents TxtSource As System.Windows.Forms.TextBox
    Friend WithEvents LblSource As System.Windows.Forms.Label
    Friend WithEvents TxtUserName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TxtPassword As System.Windows.Forms.TextBox
    Friend WithEvents TabPage4 As Crownwood.Magic.Controls.TabPage
    Friend WithEvents BtnNewMapping As System.Windows.Forms.Button
    Friend WithEvents PnlMappings As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabSource As Crownwood.Magic.Controls.TabPage
    Friend WithEvents ServerDetails As TorteTo.TransferInterface.SettingsControls.TransferDetailsControl
    Friend WithEvents ChkUseDSNConnection As System.Windows.Forms.CheckBox
    Friend WithEvents PnlDSNSettings As System.Windows.Forms.Panel
    Friend WithEvents PnlConnectionString As System.Windows.Forms.Panel
    Friend WithEvents TxtConnectionString As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabControl1 = New Crownwood.Magic.Controls.TabControl()
        Me.TabPage2 = New Crownwood.Magic.Controls.TabPage()
        Me.ServerDetails = New TorteTo.TransferInterface.SettingsControls.TransferDetailsControl()
        Me.TabSource = New Crownwood.Magic.Controls.TabPage()
        Me.PnlDSNSettings = New System.Windows.Forms.Panel()
        Me.TxtUserName = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxtSource = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtPassword = New System.Windows.Forms.TextBox()
        Me.ChkUseDSNConnection = New System.Windows.Forms.CheckBox()
        Me.LblSource = New System.Windows.Forms.Label()
        Me.PnlConnectionString = New System.Windows.Forms.Panel()
        Me.TxtConnectionString = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TabPage4 = New Crownwood.Magic.Controls.TabPage()
        Me.PnlMappings = New System.Windows.Forms.Panel()
        Me.BtnNewMapping = New System.Windows.Forms.Button()
        Me.TabPage2.SuspendLayout()
        Me.TabSource.SuspendLayout()
        Me.PnlDSNSettings.SuspendLayout()
        Me.PnlConnectionString.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.HideTabsMode = Crownwood.Magic.Controls.TabControl.HideTabsModes.ShowAlways
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.SelectedTab = Me.TabSource
        Me.TabControl1.Size = New System.Drawing.Size(424, 208)
        Me.TabControl1.TabIndex = 0
        Me.TabControl1.TabPages.AddRange(New Crownwood.Magic.Controls.TabPage() {Me.TabSource, Me.TabPage4, Me.TabPage2})
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ServerDetails)
        Me.TabPage2.Location = New System.Drawing.Point(0, 0)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Selected = False
        Me.TabPage2.Size = New System.Drawing.Size(424, 183)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Title = "Server"
        '
        'ServerDetails
        '
        Me.ServerDetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ServerDetails.Location = New System.Drawing.Point(8, 4)
        Me.ServerDetails.Name = "ServerDetails"
        Me.ServerDetails.Size = New System.Drawing.Size(408, 176)
        Me.ServerDetails.TabIndex = 18
        '
        'TabSource
        '
        Me.TabSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabSource.Controls.Add(Me.ChkUseDSNConnection)
        Me.TabSource.Controls.Add(Me.LblSource)
        Me.TabSource.Controls.Add(Me.PnlDSNSettings)
        Me.TabSource.Controls.Add(Me.PnlConnectionString)
        Me.TabSource.Location = New System.Drawing.Point(0, 0)
        Me.TabSource.Name = "TabSource"
        Me.TabSource.Size = New System.Drawing.Size(424, 183)
        Me.TabSource.TabIndex = 2
        Me.TabSource.Title = "Source"
        '
        'PnlDSNSettings
        '
        Me.PnlDSNSettings.Controls.Add(Me.TxtUserName)
        Me.PnlDSNSettings.Controls.Add(Me.Label6)
        Me.PnlDSNSettings.Controls.Add(Me.Label5)
        Me.PnlDSNSettings.Controls.Add(Me.TxtSource)
        Me.PnlDSNSettings.Controls.Add(Me.Label1)
        Me.PnlDSNSettings.Controls.Add(Me.TxtPassword)
        Me.PnlDSNSettings.Location = New System.Drawing.Point(20, 80)
        Me.PnlDSNSettings.Name = "PnlDSNSettings"
        Me.PnlDSNSettings.Size = New System.Drawing.Size(400, 60)
        Me.PnlDSNSettings.TabIndex = 11
        '
        'TxtUserName
        '
        Me.TxtUserName.Location = New System.Drawing.Point(67, 32)
        Me.TxtUserName.Name = "TxtUserName"
        Me.TxtUserName.Size = New System.Drawing.Size(128, 23)
        Me.TxtUserName.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(204, 32)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 23)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Password"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(4, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 23)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Username"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtSource
        '
        Me.TxtSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtSource.Location = New System.Drawing.Point(67, 4)
        Me.TxtSource.Name = "TxtSource"
        Me.TxtSource.Size = New System.Drawing.Size(325, 23)
        Me.TxtSource.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 23)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "DSN"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtPassword
        '
        Me.TxtPassword.Location = New System.Drawing.Point(264, 32)
        Me.TxtPassword.Name = "TxtPassword"
        Me.TxtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtPassword.Size = New System.Drawing.Size(128, 23)
        Me.TxtPassword.TabIndex = 2
        '
        'ChkUseDSNConnection
        '
        Me.ChkUseDSNConnection.Location = New System.Drawing.Point(8, 56)
        Me.ChkUseDSNConnection.Name = "ChkUseDSNConnection"
        Me.ChkUseDSNConnection.Size = New System.Drawing.Size(384, 24)
        Me.ChkUseDSNConnection.TabIndex = 10
        Me.ChkUseDSNConnection.Text = "Connect to a registered DSN connection"
        '
        'LblSource
        '
        Me.LblSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblSource.Location = New System.Drawing.Point(8, 4)
        Me.LblSource.Name = "LblSource"
        Me.LblSource.Size = New System.Drawing.Size(408, 48)
        Me.LblSource.TabIndex = 3
        Me.LblSource.Text = "Please specify the name of the ODBC data connection you would like to use. The con" & _
            "nection must be previously created using the Windows Data Sources (ODBC) function" & _
            "ality."
        '
        'PnlConnectionString
        '
        Me.PnlConnectionString.Controls.Add(Me.TxtConnectionString)
        Me.PnlConnectionString.Controls.Add(Me.Label4)
        Me.PnlConnectionString.Location = New System.Drawing.Point(20, 80)
        Me.PnlConnectionString.Name = "PnlConnectionString"
        Me.PnlConnectionString.Size = New System.Drawing.Size(400, 60)
        Me.PnlConnectionString.TabIndex = 12
        '
        'TxtConnectionString
        '
        Me.TxtConnectionString.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtConnectionString.Location = New System.Drawing.Point(112, 4)
        Me.TxtConnectionString.Name = "TxtConnectionString"
        Me.TxtConnectionString.Size = New System.Drawing.Size(280, 23)
        Me.TxtConnectionString.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(102, 15)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Connection string"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.PnlMappings)
        Me.TabPage4.Controls.Add(Me.BtnNewMapping)
        Me.TabPage4.Location = New System.Drawing.Point(0, 0)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Selected = False
        Me.TabPage4.Size = New System.Drawing.Size(424, 183)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Title = "Mappings"
        '
        'PnlMappings
        '
        Me.PnlMappings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PnlMappings.AutoScroll = True
        Me.PnlMappings.Location = New System.Drawing.Point(4, 4)
        Me.PnlMappings.Name = "PnlMappings"
        Me.PnlMappings.Size = New System.Drawing.Size(416, 144)
        Me.PnlMappings.TabIndex = 1
        '
        'BtnNewMapping
        '
        Me.BtnNewMapping.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnNewMapping.Location = New System.Drawing.Point(304, 156)
        Me.BtnNewMapping.Name = "BtnNewMapping"
        Me.BtnNewMapping.Size = New System.Drawing.Size(112, 23)
        Me.BtnNewMapping.TabIndex = 0
        Me.BtnNewMapping.Text = "Add New Mapping"
        '
        'SettingsControl
        '
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Century Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "SettingsControl"
        Me.Size = New System.Drawing.Size(432, 216)
        Me.TabPage2.ResumeLayout(False)
        Me.TabSource.ResumeLayout(False)
        Me.PnlDSNSettings.ResumeLayout(False)
        Me.PnlDSNSettings.PerformLayout()
        Me.PnlConnectionString.ResumeLayout(False)
        Me.PnlConnectionString.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
