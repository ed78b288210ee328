Namespace SynchronizeMSAccess
Partial Class SettingsControl
    Inherits TorteTo.SettingsControlBase

    'Control overrides dispose to clean up the component list.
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
    Friend WithEvents BtnBrowseMDB As System.Windows.Forms.Button
    Friend WithEvents BtnBrowseMDW As System.Windows.Forms.Button
    Friend WithEvents LblWorkgroup As System.Windows.Forms.Label
    Friend WithEvents TxtWorkgroup As System.Windows.Forms.TextBox
    Friend WithEvents TabSource As Crownwood.Magic.Controls.TabPage
    Friend WithEvents ServerDetails As TorteTo.TransferInterface.SettingsControls.TransferDetailsControl
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabControl1 = New Crownwood.Magic.Controls.TabControl
        Me.TabPage2 = New Crownwood.Magic.Controls.TabPage
        Me.ServerDetails = New TorteTo.TransferInterface.SettingsControls.TransferDetailsControl
        Me.TabSource = New Crownwood.Magic.Controls.TabPage
        Me.BtnBrowseMDW = New System.Windows.Forms.Button
        Me.BtnBrowseMDB = New System.Windows.Forms.Button
        Me.LblWorkgroup = New System.Windows.Forms.Label
        Me.TxtWorkgroup = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TxtPassword = New System.Windows.Forms.TextBox
        Me.TxtUserName = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.TxtSource = New System.Windows.Forms.TextBox
        Me.LblSource = New System.Windows.Forms.Label
        Me.TabPage4 = New Crownwood.Magic.Controls.TabPage
        Me.PnlMappings = New System.Windows.Forms.Panel
        Me.BtnNewMapping = New System.Windows.Forms.Button
        Me.TabPage2.SuspendLayout()
        Me.TabSource.SuspendLayout()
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
        Me.TabControl1.Size = New System.Drawing.Size(424, 216)
        Me.TabControl1.TabIndex = 0
        Me.TabControl1.TabPages.AddRange(New Crownwood.Magic.Controls.TabPage() {Me.TabSource, Me.TabPage4, Me.TabPage2})
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ServerDetails)
        Me.TabPage2.Location = New System.Drawing.Point(0, 0)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Selected = False
        Me.TabPage2.Size = New System.Drawing.Size(424, 191)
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
        Me.ServerDetails.Size = New System.Drawing.Size(404, 180)
        Me.ServerDetails.TabIndex = 28
        '
        'TabSource
        '
        Me.TabSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabSource.Controls.Add(Me.BtnBrowseMDW)
        Me.TabSource.Controls.Add(Me.BtnBrowseMDB)
        Me.TabSource.Controls.Add(Me.LblWorkgroup)
        Me.TabSource.Controls.Add(Me.TxtWorkgroup)
        Me.TabSource.Controls.Add(Me.Label1)
        Me.TabSource.Controls.Add(Me.TxtPassword)
        Me.TabSource.Controls.Add(Me.TxtUserName)
        Me.TabSource.Controls.Add(Me.Label6)
        Me.TabSource.Controls.Add(Me.Label5)
        Me.TabSource.Controls.Add(Me.TxtSource)
        Me.TabSource.Controls.Add(Me.LblSource)
        Me.TabSource.Location = New System.Drawing.Point(0, 0)
        Me.TabSource.Name = "TabSource"
        Me.TabSource.Size = New System.Drawing.Size(424, 191)
        Me.TabSource.TabIndex = 2
        Me.TabSource.Title = "Source"
        '
        'BtnBrowseMDW
        '
        Me.BtnBrowseMDW.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBrowseMDW.Location = New System.Drawing.Point(396, 80)
        Me.BtnBrowseMDW.Name = "BtnBrowseMDW"
        Me.BtnBrowseMDW.Size = New System.Drawing.Size(24, 23)
        Me.BtnBrowseMDW.TabIndex = 13
        Me.BtnBrowseMDW.Text = "..."
        '
        'BtnBrowseMDB
        '
        Me.BtnBrowseMDB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBrowseMDB.Location = New System.Drawing.Point(396, 52)
        Me.BtnBrowseMDB.Name = "BtnBrowseMDB"
        Me.BtnBrowseMDB.Size = New System.Drawing.Size(24, 23)
        Me.BtnBrowseMDB.TabIndex = 12
        Me.BtnBrowseMDB.Text = "..."
        '
        'LblWorkgroup
        '
        Me.LblWorkgroup.AutoSize = True
        Me.LblWorkgroup.Location = New System.Drawing.Point(8, 80)
        Me.LblWorkgroup.Name = "LblWorkgroup"
        Me.LblWorkgroup.Size = New System.Drawing.Size(67, 15)
        Me.LblWorkgroup.TabIndex = 11
        Me.LblWorkgroup.Text = "Workgroup"
        Me.LblWorkgroup.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtWorkgroup
        '
        Me.TxtWorkgroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtWorkgroup.Location = New System.Drawing.Point(74, 80)
        Me.TxtWorkgroup.Name = "TxtWorkgroup"
        Me.TxtWorkgroup.Size = New System.Drawing.Size(318, 23)
        Me.TxtWorkgroup.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 23)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Database"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtPassword
        '
        Me.TxtPassword.Location = New System.Drawing.Point(292, 108)
        Me.TxtPassword.Name = "TxtPassword"
        Me.TxtPassword.PasswordChar = "*"c
        Me.TxtPassword.Size = New System.Drawing.Size(128, 23)
        Me.TxtPassword.TabIndex = 4
        '
        'TxtUserName
        '
        Me.TxtUserName.Location = New System.Drawing.Point(74, 108)
        Me.TxtUserName.Name = "TxtUserName"
        Me.TxtUserName.Size = New System.Drawing.Size(128, 23)
        Me.TxtUserName.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(232, 108)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 23)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Password"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 108)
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
        Me.TxtSource.Location = New System.Drawing.Point(74, 52)
        Me.TxtSource.Name = "TxtSource"
        Me.TxtSource.Size = New System.Drawing.Size(318, 23)
        Me.TxtSource.TabIndex = 2
        '
        'LblSource
        '
        Me.LblSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblSource.Location = New System.Drawing.Point(8, 4)
        Me.LblSource.Name = "LblSource"
        Me.LblSource.Size = New System.Drawing.Size(412, 36)
        Me.LblSource.TabIndex = 3
        Me.LblSource.Text = "Please specify the path to your database. To use the Mappings Wizard, you must al" & _
            "so specify the path to your Access Workgroup (mdw) file"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.PnlMappings)
        Me.TabPage4.Controls.Add(Me.BtnNewMapping)
        Me.TabPage4.Location = New System.Drawing.Point(0, 0)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Selected = False
        Me.TabPage4.Size = New System.Drawing.Size(424, 191)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Title = "Mappings"
        '
        'PnlMappings
        '
        Me.PnlMappings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlMappings.AutoScroll = True
        Me.PnlMappings.Location = New System.Drawing.Point(4, 4)
        Me.PnlMappings.Name = "PnlMappings"
        Me.PnlMappings.Size = New System.Drawing.Size(416, 152)
        Me.PnlMappings.TabIndex = 1
        '
        'BtnNewMapping
        '
        Me.BtnNewMapping.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnNewMapping.Location = New System.Drawing.Point(304, 164)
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
        Me.Size = New System.Drawing.Size(432, 224)
        Me.TabPage2.ResumeLayout(False)
        Me.TabSource.ResumeLayout(False)
        Me.TabSource.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
