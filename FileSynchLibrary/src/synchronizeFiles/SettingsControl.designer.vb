Namespace synchronizeFiles
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TabControl1 = New Crownwood.Magic.Controls.TabControl()
        Me.TabPage2 = New Crownwood.Magic.Controls.TabPage()
        Me.FTPDetails = New TorteTo.TransferInterface.SettingsControls.FTPDetailsControl()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CtlCompressionSettings = New TorteTo.Compression.CompressionSettingsControl()
        Me.PnlFileCopy = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.BtnBrowseDestination = New System.Windows.Forms.Button()
        Me.TxtDestinationDirectory = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.DrpOverwrite = New System.Windows.Forms.ComboBox()
        Me.TabSource = New Crownwood.Magic.Controls.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ChkSynchronizeDeletions = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ChkSubDirectories = New System.Windows.Forms.CheckBox()
        Me.TxtSourceDirectory = New System.Windows.Forms.TextBox()
        Me.BtnBrowseSource = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PnlExcludeFilter = New System.Windows.Forms.Panel()
        Me.RadExcludeFilter = New System.Windows.Forms.RadioButton()
        Me.RadIncludeFilter = New System.Windows.Forms.RadioButton()
        Me.TxtFileFilter = New System.Windows.Forms.TextBox()
        Me.BtnTestFiles = New System.Windows.Forms.Button()
        Me.LblFileFilter = New System.Windows.Forms.Label()
        Me.BtnRegExLibrary = New System.Windows.Forms.Button()
        Me.DrpFiles = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.PnlFileCopy.SuspendLayout()
        Me.TabSource.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.PnlExcludeFilter.SuspendLayout()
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
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.SelectedTab = Me.TabSource
        Me.TabControl1.Size = New System.Drawing.Size(424, 384)
        Me.TabControl1.TabIndex = 1
        Me.TabControl1.TabPages.AddRange(New Crownwood.Magic.Controls.TabPage() {Me.TabSource, Me.TabPage2})
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.FTPDetails)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Controls.Add(Me.PnlFileCopy)
        Me.TabPage2.Location = New System.Drawing.Point(0, 0)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Selected = False
        Me.TabPage2.Size = New System.Drawing.Size(424, 359)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Title = "Destination"
        '
        'FTPDetails
        '
        Me.FTPDetails.Location = New System.Drawing.Point(4, 24)
        Me.FTPDetails.Name = "FTPDetails"
        Me.FTPDetails.Size = New System.Drawing.Size(412, 116)
        Me.FTPDetails.TabIndex = 19
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(4, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(304, 23)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Please indicate where you would like these files copied to"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.CtlCompressionSettings)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 140)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(408, 185)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Compression"
        '
        'CtlCompressionSettings
        '
        Me.CtlCompressionSettings.Location = New System.Drawing.Point(8, 18)
        Me.CtlCompressionSettings.Name = "CtlCompressionSettings"
        Me.CtlCompressionSettings.Size = New System.Drawing.Size(400, 160)
        Me.CtlCompressionSettings.TabIndex = 0
        '
        'PnlFileCopy
        '
        Me.PnlFileCopy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlFileCopy.Controls.Add(Me.Label4)
        Me.PnlFileCopy.Controls.Add(Me.BtnBrowseDestination)
        Me.PnlFileCopy.Controls.Add(Me.TxtDestinationDirectory)
        Me.PnlFileCopy.Controls.Add(Me.Label6)
        Me.PnlFileCopy.Controls.Add(Me.DrpOverwrite)
        Me.PnlFileCopy.Location = New System.Drawing.Point(4, 24)
        Me.PnlFileCopy.Name = "PnlFileCopy"
        Me.PnlFileCopy.Size = New System.Drawing.Size(416, 92)
        Me.PnlFileCopy.TabIndex = 18
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(4, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 23)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Directory"
        '
        'BtnBrowseDestination
        '
        Me.BtnBrowseDestination.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBrowseDestination.Location = New System.Drawing.Point(384, 4)
        Me.BtnBrowseDestination.Name = "BtnBrowseDestination"
        Me.BtnBrowseDestination.Size = New System.Drawing.Size(24, 20)
        Me.BtnBrowseDestination.TabIndex = 11
        Me.BtnBrowseDestination.Text = "..."
        '
        'TxtDestinationDirectory
        '
        Me.TxtDestinationDirectory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtDestinationDirectory.Location = New System.Drawing.Point(60, 4)
        Me.TxtDestinationDirectory.Name = "TxtDestinationDirectory"
        Me.TxtDestinationDirectory.Size = New System.Drawing.Size(320, 21)
        Me.TxtDestinationDirectory.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(4, 36)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 23)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Overwrite"
        '
        'DrpOverwrite
        '
        Me.DrpOverwrite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpOverwrite.Location = New System.Drawing.Point(60, 32)
        Me.DrpOverwrite.Name = "DrpOverwrite"
        Me.DrpOverwrite.Size = New System.Drawing.Size(168, 21)
        Me.DrpOverwrite.TabIndex = 1
        '
        'TabSource
        '
        Me.TabSource.Controls.Add(Me.GroupBox4)
        Me.TabSource.Controls.Add(Me.GroupBox3)
        Me.TabSource.Controls.Add(Me.GroupBox2)
        Me.TabSource.Controls.Add(Me.Label1)
        Me.TabSource.Location = New System.Drawing.Point(0, 0)
        Me.TabSource.Name = "TabSource"
        Me.TabSource.Size = New System.Drawing.Size(424, 359)
        Me.TabSource.TabIndex = 0
        Me.TabSource.Title = "Source"
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.ChkSynchronizeDeletions)
        Me.GroupBox4.Location = New System.Drawing.Point(4, 104)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(412, 68)
        Me.GroupBox4.TabIndex = 19
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Deleted Files"
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(8, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(412, 32)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Note that this function will NOT remove files from the destination directory which have not already been copied from the source"
        '
        'ChkSynchronizeDeletions
        '
        Me.ChkSynchronizeDeletions.AutoSize = True
        Me.ChkSynchronizeDeletions.BackColor = System.Drawing.Color.Transparent
        Me.ChkSynchronizeDeletions.Location = New System.Drawing.Point(10, 16)
        Me.ChkSynchronizeDeletions.Name = "ChkSynchronizeDeletions"
        Me.ChkSynchronizeDeletions.Size = New System.Drawing.Size(343, 17)
        Me.ChkSynchronizeDeletions.TabIndex = 16
        Me.ChkSynchronizeDeletions.Text = "Delete files from destination which have been deleted from source"
        Me.ChkSynchronizeDeletions.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.ChkSubDirectories)
        Me.GroupBox3.Controls.Add(Me.TxtSourceDirectory)
        Me.GroupBox3.Controls.Add(Me.BtnBrowseSource)
        Me.GroupBox3.Location = New System.Drawing.Point(4, 24)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(412, 72)
        Me.GroupBox3.TabIndex = 18
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Directory"
        '
        'ChkSubDirectories
        '
        Me.ChkSubDirectories.AutoSize = True
        Me.ChkSubDirectories.Location = New System.Drawing.Point(4, 44)
        Me.ChkSubDirectories.Name = "ChkSubDirectories"
        Me.ChkSubDirectories.Size = New System.Drawing.Size(134, 17)
        Me.ChkSubDirectories.TabIndex = 15
        Me.ChkSubDirectories.Text = "Include sub directories"
        '
        'TxtSourceDirectory
        '
        Me.TxtSourceDirectory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtSourceDirectory.Location = New System.Drawing.Point(4, 20)
        Me.TxtSourceDirectory.Name = "TxtSourceDirectory"
        Me.TxtSourceDirectory.Size = New System.Drawing.Size(372, 21)
        Me.TxtSourceDirectory.TabIndex = 6
        '
        'BtnBrowseSource
        '
        Me.BtnBrowseSource.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBrowseSource.Location = New System.Drawing.Point(380, 22)
        Me.BtnBrowseSource.Name = "BtnBrowseSource"
        Me.BtnBrowseSource.Size = New System.Drawing.Size(24, 20)
        Me.BtnBrowseSource.TabIndex = 7
        Me.BtnBrowseSource.Text = "..."
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.PnlExcludeFilter)
        Me.GroupBox2.Controls.Add(Me.TxtFileFilter)
        Me.GroupBox2.Controls.Add(Me.BtnTestFiles)
        Me.GroupBox2.Controls.Add(Me.LblFileFilter)
        Me.GroupBox2.Controls.Add(Me.BtnRegExLibrary)
        Me.GroupBox2.Controls.Add(Me.DrpFiles)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 176)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(412, 176)
        Me.GroupBox2.TabIndex = 17
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Files"
        '
        'PnlExcludeFilter
        '
        Me.PnlExcludeFilter.Controls.Add(Me.RadExcludeFilter)
        Me.PnlExcludeFilter.Controls.Add(Me.RadIncludeFilter)
        Me.PnlExcludeFilter.Location = New System.Drawing.Point(4, 104)
        Me.PnlExcludeFilter.Name = "PnlExcludeFilter"
        Me.PnlExcludeFilter.Size = New System.Drawing.Size(404, 20)
        Me.PnlExcludeFilter.TabIndex = 17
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
        'TxtFileFilter
        '
        Me.TxtFileFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtFileFilter.Location = New System.Drawing.Point(4, 48)
        Me.TxtFileFilter.Multiline = True
        Me.TxtFileFilter.Name = "TxtFileFilter"
        Me.TxtFileFilter.Size = New System.Drawing.Size(372, 52)
        Me.TxtFileFilter.TabIndex = 12
        '
        'BtnTestFiles
        '
        Me.BtnTestFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnTestFiles.Location = New System.Drawing.Point(292, 21)
        Me.BtnTestFiles.Name = "BtnTestFiles"
        Me.BtnTestFiles.Size = New System.Drawing.Size(116, 22)
        Me.BtnTestFiles.TabIndex = 14
        Me.BtnTestFiles.Text = "View Selected Files"
        Me.ToolTip1.SetToolTip(Me.BtnTestFiles, "Click here to view all the files which your selected filter will transfer")
        '
        'LblFileFilter
        '
        Me.LblFileFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblFileFilter.Location = New System.Drawing.Point(8, 127)
        Me.LblFileFilter.Name = "LblFileFilter"
        Me.LblFileFilter.Size = New System.Drawing.Size(396, 46)
        Me.LblFileFilter.TabIndex = 13
        '
        'BtnRegExLibrary
        '
        Me.BtnRegExLibrary.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnRegExLibrary.Location = New System.Drawing.Point(384, 49)
        Me.BtnRegExLibrary.Name = "BtnRegExLibrary"
        Me.BtnRegExLibrary.Size = New System.Drawing.Size(24, 22)
        Me.BtnRegExLibrary.TabIndex = 16
        Me.BtnRegExLibrary.Text = "..."
        Me.ToolTip1.SetToolTip(Me.BtnRegExLibrary, "Load regular expression from library")
        '
        'DrpFiles
        '
        Me.DrpFiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpFiles.Location = New System.Drawing.Point(4, 20)
        Me.DrpFiles.Name = "DrpFiles"
        Me.DrpFiles.Size = New System.Drawing.Size(284, 21)
        Me.DrpFiles.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(408, 20)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Please specify the files you would like to copy"
        '
        'SettingsControl
        '
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "SettingsControl"
        Me.Size = New System.Drawing.Size(432, 392)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.PnlFileCopy.ResumeLayout(False)
        Me.PnlFileCopy.PerformLayout()
        Me.TabSource.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.PnlExcludeFilter.ResumeLayout(False)
        Me.PnlExcludeFilter.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As Crownwood.Magic.Controls.TabControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DrpFiles As System.Windows.Forms.ComboBox
    Friend WithEvents TxtFileFilter As System.Windows.Forms.TextBox
    Friend WithEvents LblFileFilter As System.Windows.Forms.Label
    Friend WithEvents TxtSourceDirectory As System.Windows.Forms.TextBox
    Friend WithEvents TabPage2 As Crownwood.Magic.Controls.TabPage
    Friend WithEvents BtnTestFiles As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TxtDestinationDirectory As System.Windows.Forms.TextBox
    Friend WithEvents BtnBrowseDestination As System.Windows.Forms.Button
    Friend WithEvents BtnBrowseSource As System.Windows.Forms.Button
    Friend WithEvents ChkSubDirectories As System.Windows.Forms.CheckBox
    Friend WithEvents DrpOverwrite As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TabSource As Crownwood.Magic.Controls.TabPage
    Friend WithEvents PnlFileCopy As System.Windows.Forms.Panel
    Friend WithEvents BtnRegExLibrary As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ChkSynchronizeDeletions As System.Windows.Forms.CheckBox
    Friend WithEvents FTPDetails As TorteTo.TransferInterface.SettingsControls.FTPDetailsControl
    Friend WithEvents CtlCompressionSettings As TorteTo.Compression.CompressionSettingsControl
    Friend WithEvents PnlExcludeFilter As System.Windows.Forms.Panel
    Friend WithEvents RadIncludeFilter As System.Windows.Forms.RadioButton
    Friend WithEvents RadExcludeFilter As System.Windows.Forms.RadioButton
End Class
End Namespace
