Partial Class SettingsControl

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then

			'	objects
			If Not components Is Nothing Then
				components.Dispose()
			End If
			Try
				If FrmEditMapping IsNot Nothing Then FrmEditMapping.Dispose()
			Catch
			End Try

		End If
		MyBase.Dispose(disposing)
	End Sub

#Region "Windows Form Designer generated code"

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents TabControl1 As Crownwood.Magic.Controls.TabControl
	Friend WithEvents TabPage2 As Crownwood.Magic.Controls.TabPage
	Friend WithEvents TxtSource As System.Windows.Forms.TextBox
	Friend WithEvents LblSource As System.Windows.Forms.Label
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents TxtPassword As System.Windows.Forms.TextBox
	Friend WithEvents TabPage4 As Crownwood.Magic.Controls.TabPage
	Friend WithEvents BtnNewMapping As System.Windows.Forms.Button
	Friend WithEvents PnlMappings As System.Windows.Forms.Panel
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents BtnBrowseMDB As System.Windows.Forms.Button
	Friend WithEvents TabSource As Crownwood.Magic.Controls.TabPage
	Friend WithEvents ServerDetails As TorteTo.TransferInterface.SettingsControls.TransferDetailsControl
	Friend WithEvents CMMappings As System.Windows.Forms.ContextMenu
	Friend WithEvents MINewMapping As System.Windows.Forms.MenuItem
	Friend WithEvents MIFromTemplate As System.Windows.Forms.MenuItem
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.TabControl1 = New Crownwood.Magic.Controls.TabControl()
		Me.TabPage4 = New Crownwood.Magic.Controls.TabPage()
		Me.PnlMappings = New System.Windows.Forms.Panel()
		Me.BtnNewMapping = New System.Windows.Forms.Button()
		Me.TabSource = New Crownwood.Magic.Controls.TabPage()
		Me.BtnBrowseMDB = New System.Windows.Forms.Button()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.TxtPassword = New System.Windows.Forms.TextBox()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.TxtSource = New System.Windows.Forms.TextBox()
		Me.LblSource = New System.Windows.Forms.Label()
		Me.TabPage2 = New Crownwood.Magic.Controls.TabPage()
		Me.ServerDetails = New TorteTo.TransferInterface.SettingsControls.TransferDetailsControl()
		Me.CMMappings = New System.Windows.Forms.ContextMenu()
		Me.MINewMapping = New System.Windows.Forms.MenuItem()
		Me.MIFromTemplate = New System.Windows.Forms.MenuItem()
		Me.TabPage4.SuspendLayout()
		Me.TabSource.SuspendLayout()
		Me.TabPage2.SuspendLayout()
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
		Me.TabControl1.SelectedIndex = 1
		Me.TabControl1.SelectedTab = Me.TabPage4
		Me.TabControl1.Size = New System.Drawing.Size(424, 216)
		Me.TabControl1.TabIndex = 0
		Me.TabControl1.TabPages.AddRange(New Crownwood.Magic.Controls.TabPage() {Me.TabSource, Me.TabPage4, Me.TabPage2})
		'
		'TabPage4
		'
		Me.TabPage4.Controls.Add(Me.PnlMappings)
		Me.TabPage4.Controls.Add(Me.BtnNewMapping)
		Me.TabPage4.Location = New System.Drawing.Point(0, 0)
		Me.TabPage4.Name = "TabPage4"
		Me.TabPage4.Size = New System.Drawing.Size(424, 191)
		Me.TabPage4.TabIndex = 3
		Me.TabPage4.Title = "Data to Transfer"
		'
		'PnlMappings
		'
		Me.PnlMappings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			 Or System.Windows.Forms.AnchorStyles.Left) _
			 Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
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
		'TabSource
		'
		Me.TabSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			 Or System.Windows.Forms.AnchorStyles.Left) _
			 Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.TabSource.Controls.Add(Me.BtnBrowseMDB)
		Me.TabSource.Controls.Add(Me.Label1)
		Me.TabSource.Controls.Add(Me.TxtPassword)
		Me.TabSource.Controls.Add(Me.Label6)
		Me.TabSource.Controls.Add(Me.TxtSource)
		Me.TabSource.Controls.Add(Me.LblSource)
		Me.TabSource.Location = New System.Drawing.Point(0, 0)
		Me.TabSource.Name = "TabSource"
		Me.TabSource.Selected = False
		Me.TabSource.Size = New System.Drawing.Size(424, 191)
		Me.TabSource.TabIndex = 2
		Me.TabSource.Title = "QuickBooks"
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
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 52)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(72, 23)
		Me.Label1.TabIndex = 9
		Me.Label1.Text = "Company File"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'TxtPassword
		'
		Me.TxtPassword.Location = New System.Drawing.Point(88, 80)
		Me.TxtPassword.Name = "TxtPassword"
		Me.TxtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.TxtPassword.Size = New System.Drawing.Size(128, 21)
		Me.TxtPassword.TabIndex = 4
		Me.TxtPassword.Text = ""
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(8, 80)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(64, 23)
		Me.Label6.TabIndex = 8
		Me.Label6.Text = "Password"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'TxtSource
		'
		Me.TxtSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			 Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TxtSource.Location = New System.Drawing.Point(88, 52)
		Me.TxtSource.Name = "TxtSource"
		Me.TxtSource.Size = New System.Drawing.Size(304, 21)
		Me.TxtSource.TabIndex = 2
		Me.TxtSource.Text = ""
		'
		'LblSource
		'
		Me.LblSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			 Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.LblSource.Location = New System.Drawing.Point(8, 4)
		Me.LblSource.Name = "LblSource"
		Me.LblSource.Size = New System.Drawing.Size(412, 36)
		Me.LblSource.TabIndex = 3
		Me.LblSource.Text = "Please specify the path to your QuickBooks Company file.  This will likely be in " & _
		 "the location where you installed QuickBooks"
		'
		'TabPage2
		'
		Me.TabPage2.Controls.Add(Me.ServerDetails)
		Me.TabPage2.Location = New System.Drawing.Point(0, 0)
		Me.TabPage2.Name = "TabPage2"
		Me.TabPage2.Selected = False
		Me.TabPage2.Size = New System.Drawing.Size(424, 191)
		Me.TabPage2.TabIndex = 1
		Me.TabPage2.Title = "Transfer Destination"
		'
		'ServerDetails
		'
		Me.ServerDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			 Or System.Windows.Forms.AnchorStyles.Left) _
			 Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ServerDetails.Location = New System.Drawing.Point(8, 4)
		Me.ServerDetails.Name = "ServerDetails"
		Me.ServerDetails.Size = New System.Drawing.Size(404, 180)
		Me.ServerDetails.TabIndex = 28
		'
		'CMMappings
		'
		Me.CMMappings.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MINewMapping, Me.MIFromTemplate})
		'
		'MINewMapping
		'
		Me.MINewMapping.Index = 0
		Me.MINewMapping.Text = "&New mapping"
		'
		'MIFromTemplate
		'
		Me.MIFromTemplate.Index = 1
		Me.MIFromTemplate.Text = "From &template"
		'
		'SettingsControl
		'
		Me.BackColor = System.Drawing.Color.Gainsboro
		Me.Controls.Add(Me.TabControl1)
		Me.Font = New System.Drawing.Font("Century Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Name = "SettingsControl"
		Me.Size = New System.Drawing.Size(432, 224)
		Me.TabPage4.ResumeLayout(False)
		Me.TabSource.ResumeLayout(False)
		Me.TabPage2.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class
