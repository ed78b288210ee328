Namespace FTPDownload
Partial Class SettingsControl
    Inherits TorteTo.SettingsControlBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents TabControl1 As Crownwood.Magic.Controls.TabControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DrpFiles As System.Windows.Forms.ComboBox
    Friend WithEvents TxtFileFilter As System.Windows.Forms.TextBox
    Friend WithEvents LblFileFilter As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ChkSubDirectories As System.Windows.Forms.CheckBox
    Friend WithEvents TabFTP As Crownwood.Magic.Controls.TabPage
    Friend WithEvents TabSource As Crownwood.Magic.Controls.TabPage
    Friend WithEvents TabDestination As Crownwood.Magic.Controls.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BtnBrowseDestination As System.Windows.Forms.Button
    Friend WithEvents TxtDestinationDirectory As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DrpOverwrite As System.Windows.Forms.ComboBox
    Friend WithEvents BtnTestFiles As System.Windows.Forms.Button
    Friend WithEvents BtnRegExLibrary As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ChkSynchronizeDeletions As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents FtpDetails As TorteTo.TransferInterface.SettingsControls.FTPDetailsControl
    Friend WithEvents PnlExcludeFilter As System.Windows.Forms.Panel
    Friend WithEvents RadExcludeFilter As System.Windows.Forms.RadioButton
    Friend WithEvents RadIncludeFilter As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingsControl))
        Me.TabControl1 = New Crownwood.Magic.Controls.TabControl
        Me.TabDestination = New Crownwood.Magic.Controls.TabPage
        Me.Label6 = New System.Windows.Forms.Label
        Me.DrpOverwrite = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.BtnBrowseDestination = New System.Windows.Forms.Button
        Me.TxtDestinationDirectory = New System.Windows.Forms.TextBox
        Me.TabFTP = New Crownwood.Magic.Controls.TabPage
        Me.FtpDetails = New TorteTo.TransferInterface.SettingsControls.FTPDetailsControl
        Me.Label5 = New System.Windows.Forms.Label
        Me.TabSource = New Crownwood.Magic.Controls.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PnlExcludeFilter = New System.Windows.Forms.Panel
        Me.RadExcludeFilter = New System.Windows.Forms.RadioButton
        Me.RadIncludeFilter = New System.Windows.Forms.RadioButton
        Me.DrpFiles = New System.Windows.Forms.ComboBox
        Me.BtnRegExLibrary = New System.Windows.Forms.Button
        Me.BtnTestFiles = New System.Windows.Forms.Button
        Me.ChkSubDirectories = New System.Windows.Forms.CheckBox
        Me.TxtFileFilter = New System.Windows.Forms.TextBox
        Me.LblFileFilter = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.ChkSynchronizeDeletions = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabDestination.SuspendLayout()
        Me.TabFTP.SuspendLayout()
        Me.TabSource.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.PnlExcludeFilter.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.HideTabsMode = Crownwood.Magic.Controls.TabControl.HideTabsModes.ShowAlways
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 1
        Me.TabControl1.SelectedTab = Me.TabSource
        Me.TabControl1.Size = New System.Drawing.Size(424, 288)
        Me.TabControl1.TabIndex = 1
        Me.TabControl1.TabPages.AddRange(New Crownwood.Magic.Controls.TabPage() {Me.TabFTP, Me.TabSource, Me.TabDestination})
        '
        'TabDestination
        '
        Me.TabDestination.Controls.Add(Me.Label6)
        Me.TabDestination.Controls.Add(Me.DrpOverwrite)
        Me.TabDestination.Controls.Add(Me.Label4)
        Me.TabDestination.Controls.Add(Me.Label2)
        Me.TabDestination.Controls.Add(Me.BtnBrowseDestination)
        Me.TabDestination.Controls.Add(Me.TxtDestinationDirectory)
        Me.TabDestination.Location = New System.Drawing.Point(0, 0)
        Me.TabDestination.Name = "TabDestination"
        Me.TabDestination.Selected = False
        Me.TabDestination.Size = New System.Drawing.Size(424, 263)
        Me.TabDestination.TabIndex = 2
        Me.TabDestination.Title = "Destination"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(4, 56)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(55, 13)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Overwrite"
        Me.Label6.Visible = False
        '
        'DrpOverwrite
        '
        Me.DrpOverwrite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpOverwrite.Location = New System.Drawing.Point(68, 56)
        Me.DrpOverwrite.Name = "DrpOverwrite"
        Me.DrpOverwrite.Size = New System.Drawing.Size(168, 21)
        Me.DrpOverwrite.TabIndex = 16
        Me.DrpOverwrite.Visible = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(4, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(304, 23)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Where would you like to save the files you download?"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 23)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Directory"
        '
        'BtnBrowseDestination
        '
        Me.BtnBrowseDestination.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBrowseDestination.Location = New System.Drawing.Point(396, 28)
        Me.BtnBrowseDestination.Name = "BtnBrowseDestination"
        Me.BtnBrowseDestination.Size = New System.Drawing.Size(24, 20)
        Me.BtnBrowseDestination.TabIndex = 11
        Me.BtnBrowseDestination.Text = "..."
        '
        'TxtDestinationDirectory
        '
        Me.TxtDestinationDirectory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtDestinationDirectory.Location = New System.Drawing.Point(68, 28)
        Me.TxtDestinationDirectory.Name = "TxtDestinationDirectory"
        Me.TxtDestinationDirectory.Size = New System.Drawing.Size(324, 21)
        Me.TxtDestinationDirectory.TabIndex = 10
        '
        'TabFTP
        '
        Me.TabFTP.Controls.Add(Me.FtpDetails)
        Me.TabFTP.Controls.Add(Me.Label5)
        Me.TabFTP.Location = New System.Drawing.Point(0, 0)
        Me.TabFTP.Name = "TabFTP"
        Me.TabFTP.Selected = False
        Me.TabFTP.Size = New System.Drawing.Size(424, 263)
        Me.TabFTP.TabIndex = 1
        Me.TabFTP.Title = "FTP"
        '
        'FtpDetails
        '
        Me.FtpDetails.Location = New System.Drawing.Point(4, 28)
        Me.FtpDetails.Name = "FtpDetails"
        Me.FtpDetails.Size = New System.Drawing.Size(412, 116)
        Me.FtpDetails.TabIndex = 13
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(4, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(384, 23)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Please how indicate how you would like to connect to your FTP server"
        '
        'TabSource
        '
        Me.TabSource.Controls.Add(Me.GroupBox1)
        Me.TabSource.Controls.Add(Me.GroupBox4)
        Me.TabSource.Controls.Add(Me.Label1)
        Me.TabSource.Location = New System.Drawing.Point(0, 0)
        Me.TabSource.Name = "TabSource"
        Me.TabSource.Size = New System.Drawing.Size(424, 263)
        Me.TabSource.TabIndex = 0
        Me.TabSource.Title = "Source"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.PnlExcludeFilter)
        Me.GroupBox1.Controls.Add(Me.DrpFiles)
        Me.GroupBox1.Controls.Add(Me.BtnRegExLibrary)
        Me.GroupBox1.Controls.Add(Me.BtnTestFiles)
        Me.GroupBox1.Controls.Add(Me.ChkSubDirectories)
        Me.GroupBox1.Controls.Add(Me.TxtFileFilter)
        Me.GroupBox1.Controls.Add(Me.LblFileFilter)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 24)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(412, 152)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Files"
        '
        'PnlExcludeFilter
        '
        Me.PnlExcludeFilter.Controls.Add(Me.RadExcludeFilter)
        Me.PnlExcludeFilter.Controls.Add(Me.RadIncludeFilter)
        Me.PnlExcludeFilter.Location = New System.Drawing.Point(4, 88)
        Me.PnlExcludeFilter.Name = "PnlExcludeFilter"
        Me.PnlExcludeFilter.Size = New System.Drawing.Size(404, 20)
        Me.PnlExcludeFilter.TabIndex = 18
        '
        'RadExcludeFilter
        '
        Me.RadExcludeFilter.AutoSize = True
        Me.RadExcludeFilter.ForeColor = System.Drawing.Color.DarkRed
        Me.RadExcludeFilter.Location = New System.Drawing.Point(194, 0)
        Me.RadExcludeFilter.Name = "RadExcludeFilter"
        Me.RadExcludeFilter.Size = New System.Drawing.Size(168, 17)
        Me.RadExcludeFilter.TabIndex = 1
        Me.RadExcludeFilter.Text = "Get files which DO NOT match"
        '
        'RadIncludeFilter
        '
        Me.RadIncludeFilter.AutoSize = True
        Me.RadIncludeFilter.ForeColor = System.Drawing.Color.Green
        Me.RadIncludeFilter.Location = New System.Drawing.Point(4, 0)
        Me.RadIncludeFilter.Name = "RadIncludeFilter"
        Me.RadIncludeFilter.Size = New System.Drawing.Size(171, 17)
        Me.RadIncludeFilter.TabIndex = 0
        Me.RadIncludeFilter.Text = "Get files which match this filter"
        '
        'DrpFiles
        '
        Me.DrpFiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpFiles.Location = New System.Drawing.Point(8, 20)
        Me.DrpFiles.Name = "DrpFiles"
        Me.DrpFiles.Size = New System.Drawing.Size(280, 21)
        Me.DrpFiles.TabIndex = 11
        '
        'BtnRegExLibrary
        '
        Me.BtnRegExLibrary.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnRegExLibrary.Location = New System.Drawing.Point(384, 64)
        Me.BtnRegExLibrary.Name = "BtnRegExLibrary"
        Me.BtnRegExLibrary.Size = New System.Drawing.Size(24, 22)
        Me.BtnRegExLibrary.TabIndex = 17
        Me.BtnRegExLibrary.Text = "..."
        Me.ToolTip1.SetToolTip(Me.BtnRegExLibrary, "Load regular expression from library")
        '
        'BtnTestFiles
        '
        Me.BtnTestFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnTestFiles.Location = New System.Drawing.Point(292, 20)
        Me.BtnTestFiles.Name = "BtnTestFiles"
        Me.BtnTestFiles.Size = New System.Drawing.Size(116, 22)
        Me.BtnTestFiles.TabIndex = 16
        Me.BtnTestFiles.Text = "View Selected Files"
        Me.ToolTip1.SetToolTip(Me.BtnTestFiles, "Click here to view all the files which your selected filter will transfer")
        '
        'ChkSubDirectories
        '
        Me.ChkSubDirectories.AutoSize = True
        Me.ChkSubDirectories.Location = New System.Drawing.Point(8, 46)
        Me.ChkSubDirectories.Name = "ChkSubDirectories"
        Me.ChkSubDirectories.Size = New System.Drawing.Size(134, 17)
        Me.ChkSubDirectories.TabIndex = 15
        Me.ChkSubDirectories.Text = "Include sub directories"
        '
        'TxtFileFilter
        '
        Me.TxtFileFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtFileFilter.Location = New System.Drawing.Point(8, 64)
        Me.TxtFileFilter.Name = "TxtFileFilter"
        Me.TxtFileFilter.Size = New System.Drawing.Size(372, 21)
        Me.TxtFileFilter.TabIndex = 12
        '
        'LblFileFilter
        '
        Me.LblFileFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblFileFilter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFileFilter.Location = New System.Drawing.Point(12, 112)
        Me.LblFileFilter.Name = "LblFileFilter"
        Me.LblFileFilter.Size = New System.Drawing.Size(392, 36)
        Me.LblFileFilter.TabIndex = 13
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.ChkSynchronizeDeletions)
        Me.GroupBox4.Location = New System.Drawing.Point(4, 176)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(412, 84)
        Me.GroupBox4.TabIndex = 20
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Deleted Files"
        '
        'Label7
        '
        Me.Label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(8, 18)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(404, 44)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = resources.GetString("Label7.Text")
        '
        'ChkSynchronizeDeletions
        '
        Me.ChkSynchronizeDeletions.AutoSize = True
        Me.ChkSynchronizeDeletions.BackColor = System.Drawing.Color.Transparent
        Me.ChkSynchronizeDeletions.Location = New System.Drawing.Point(11, 60)
        Me.ChkSynchronizeDeletions.Name = "ChkSynchronizeDeletions"
        Me.ChkSynchronizeDeletions.Size = New System.Drawing.Size(153, 17)
        Me.ChkSynchronizeDeletions.TabIndex = 16
        Me.ChkSynchronizeDeletions.Text = "Yes, synchronize deletions"
        Me.ChkSynchronizeDeletions.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(304, 23)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Please specify the files you would like to copy"
        '
        'SettingsControl
        '
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "SettingsControl"
        Me.Size = New System.Drawing.Size(432, 296)
        Me.TabDestination.ResumeLayout(False)
        Me.TabDestination.PerformLayout()
        Me.TabFTP.ResumeLayout(False)
        Me.TabSource.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.PnlExcludeFilter.ResumeLayout(False)
        Me.PnlExcludeFilter.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
