Namespace DownloadHTTP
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TxtSourceURL As System.Windows.Forms.TextBox
    Friend WithEvents PnlSave As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents BtnBrowseDestination As System.Windows.Forms.Button
    Friend WithEvents TxtDestinationDirectory As System.Windows.Forms.TextBox
    Friend WithEvents ChkSaveToDisk As System.Windows.Forms.CheckBox
    Friend WithEvents CtlCompressionSettings As TorteTo.Compression.CompressionSettingsControl
    Friend WithEvents ChkTraceResponse As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl1 As Crownwood.Magic.Controls.TabControl
    Friend WithEvents TabPageDetails As Crownwood.Magic.Controls.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents RadSendEntirePage As System.Windows.Forms.RadioButton
    Friend WithEvents RadSendPartOfPage As System.Windows.Forms.RadioButton
    Friend WithEvents PnlRegexDetails As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TxtRegex As System.Windows.Forms.TextBox
    Friend WithEvents TxtReplace As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PnlSendInMessage As System.Windows.Forms.Panel
    Friend WithEvents BtnRegexLibrary As System.Windows.Forms.Button
    Friend WithEvents PHRegexOptions As System.Windows.Forms.Panel
    Friend WithEvents TabFormatting As Crownwood.Magic.Controls.TabPage
    Friend WithEvents PnlRssDetails As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TxtShowTopItems As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ChkIncludeHeader As System.Windows.Forms.CheckBox
    Friend WithEvents ChkIncludeDescription As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ChkSaveToDisk = New System.Windows.Forms.CheckBox
        Me.PnlSave = New System.Windows.Forms.Panel
        Me.CtlCompressionSettings = New TorteTo.Compression.CompressionSettingsControl
        Me.BtnBrowseDestination = New System.Windows.Forms.Button
        Me.TxtDestinationDirectory = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TxtSourceURL = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.BtnRegexLibrary = New System.Windows.Forms.Button
        Me.ChkTraceResponse = New System.Windows.Forms.CheckBox
        Me.TabControl1 = New Crownwood.Magic.Controls.TabControl
        Me.TabFormatting = New Crownwood.Magic.Controls.TabPage
        Me.Label2 = New System.Windows.Forms.Label
        Me.PnlSendInMessage = New System.Windows.Forms.Panel
        Me.PnlRssDetails = New System.Windows.Forms.Panel
        Me.ChkIncludeDescription = New System.Windows.Forms.CheckBox
        Me.ChkIncludeHeader = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.TxtShowTopItems = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.RadSendEntirePage = New System.Windows.Forms.RadioButton
        Me.RadSendPartOfPage = New System.Windows.Forms.RadioButton
        Me.PnlRegexDetails = New System.Windows.Forms.Panel
        Me.PHRegexOptions = New System.Windows.Forms.Panel
        Me.TxtReplace = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.TxtRegex = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.TabPageDetails = New Crownwood.Magic.Controls.TabPage
        Me.PnlSave.SuspendLayout()
        Me.TabFormatting.SuspendLayout()
        Me.PnlSendInMessage.SuspendLayout()
        Me.PnlRssDetails.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.PnlRegexDetails.SuspendLayout()
        Me.TabPageDetails.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChkSaveToDisk
        '
        Me.ChkSaveToDisk.Location = New System.Drawing.Point(8, 88)
        Me.ChkSaveToDisk.Name = "ChkSaveToDisk"
        Me.ChkSaveToDisk.Size = New System.Drawing.Size(404, 24)
        Me.ChkSaveToDisk.TabIndex = 2
        Me.ChkSaveToDisk.Text = "Save the downloaded web page to my computer"
        '
        'PnlSave
        '
        Me.PnlSave.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlSave.Controls.Add(Me.CtlCompressionSettings)
        Me.PnlSave.Controls.Add(Me.BtnBrowseDestination)
        Me.PnlSave.Controls.Add(Me.TxtDestinationDirectory)
        Me.PnlSave.Controls.Add(Me.Label4)
        Me.PnlSave.Location = New System.Drawing.Point(16, 112)
        Me.PnlSave.Name = "PnlSave"
        Me.PnlSave.Size = New System.Drawing.Size(408, 196)
        Me.PnlSave.TabIndex = 20
        '
        'CtlCompressionSettings
        '
        Me.CtlCompressionSettings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlCompressionSettings.Location = New System.Drawing.Point(8, 32)
        Me.CtlCompressionSettings.Name = "CtlCompressionSettings"
        Me.CtlCompressionSettings.Size = New System.Drawing.Size(400, 160)
        Me.CtlCompressionSettings.TabIndex = 2
        '
        'BtnBrowseDestination
        '
        Me.BtnBrowseDestination.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBrowseDestination.Location = New System.Drawing.Point(376, 8)
        Me.BtnBrowseDestination.Name = "BtnBrowseDestination"
        Me.BtnBrowseDestination.Size = New System.Drawing.Size(24, 20)
        Me.BtnBrowseDestination.TabIndex = 11
        Me.BtnBrowseDestination.Text = "..."
        '
        'TxtDestinationDirectory
        '
        Me.TxtDestinationDirectory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtDestinationDirectory.Location = New System.Drawing.Point(60, 8)
        Me.TxtDestinationDirectory.Name = "TxtDestinationDirectory"
        Me.TxtDestinationDirectory.Size = New System.Drawing.Size(312, 23)
        Me.TxtDestinationDirectory.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 23)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Directory"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(408, 23)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Please enter the URL of the web page you would like to download"
        '
        'TxtSourceURL
        '
        Me.TxtSourceURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtSourceURL.Location = New System.Drawing.Point(8, 29)
        Me.TxtSourceURL.Name = "TxtSourceURL"
        Me.TxtSourceURL.Size = New System.Drawing.Size(420, 23)
        Me.TxtSourceURL.TabIndex = 0
        '
        'BtnRegexLibrary
        '
        Me.BtnRegexLibrary.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnRegexLibrary.Location = New System.Drawing.Point(360, 124)
        Me.BtnRegexLibrary.Name = "BtnRegexLibrary"
        Me.BtnRegexLibrary.Size = New System.Drawing.Size(24, 24)
        Me.BtnRegexLibrary.TabIndex = 5
        Me.BtnRegexLibrary.Text = "..."
        Me.ToolTip1.SetToolTip(Me.BtnRegexLibrary, "Load a regular expression from the library")
        '
        'ChkTraceResponse
        '
        Me.ChkTraceResponse.Location = New System.Drawing.Point(8, 60)
        Me.ChkTraceResponse.Name = "ChkTraceResponse"
        Me.ChkTraceResponse.Size = New System.Drawing.Size(404, 24)
        Me.ChkTraceResponse.TabIndex = 1
        Me.ChkTraceResponse.Text = "Display the downloaded data on screen"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.HideTabsMode = Crownwood.Magic.Controls.TabControl.HideTabsModes.ShowAlways
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 1
        Me.TabControl1.SelectedTab = Me.TabFormatting
        Me.TabControl1.Size = New System.Drawing.Size(432, 448)
        Me.TabControl1.TabIndex = 21
        Me.TabControl1.TabPages.AddRange(New Crownwood.Magic.Controls.TabPage() {Me.TabPageDetails, Me.TabFormatting})
        '
        'TabFormatting
        '
        Me.TabFormatting.Controls.Add(Me.Label2)
        Me.TabFormatting.Controls.Add(Me.PnlSendInMessage)
        Me.TabFormatting.Location = New System.Drawing.Point(0, 0)
        Me.TabFormatting.Name = "TabFormatting"
        Me.TabFormatting.Size = New System.Drawing.Size(432, 423)
        Me.TabFormatting.TabIndex = 1
        Me.TabFormatting.Title = "Formatting && Parsing"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(408, 32)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Once the page has been downloaded, you may parse the information you want"
        '
        'PnlSendInMessage
        '
        Me.PnlSendInMessage.Controls.Add(Me.PnlRssDetails)
        Me.PnlSendInMessage.Controls.Add(Me.Panel2)
        Me.PnlSendInMessage.Controls.Add(Me.PnlRegexDetails)
        Me.PnlSendInMessage.Location = New System.Drawing.Point(-12, 40)
        Me.PnlSendInMessage.Name = "PnlSendInMessage"
        Me.PnlSendInMessage.Size = New System.Drawing.Size(424, 380)
        Me.PnlSendInMessage.TabIndex = 15
        '
        'PnlRssDetails
        '
        Me.PnlRssDetails.Controls.Add(Me.ChkIncludeDescription)
        Me.PnlRssDetails.Controls.Add(Me.ChkIncludeHeader)
        Me.PnlRssDetails.Controls.Add(Me.Label8)
        Me.PnlRssDetails.Controls.Add(Me.TxtShowTopItems)
        Me.PnlRssDetails.Controls.Add(Me.Label7)
        Me.PnlRssDetails.Location = New System.Drawing.Point(28, 48)
        Me.PnlRssDetails.Name = "PnlRssDetails"
        Me.PnlRssDetails.Size = New System.Drawing.Size(388, 76)
        Me.PnlRssDetails.TabIndex = 15
        '
        'ChkIncludeDescription
        '
        Me.ChkIncludeDescription.Location = New System.Drawing.Point(8, 48)
        Me.ChkIncludeDescription.Name = "ChkIncludeDescription"
        Me.ChkIncludeDescription.Size = New System.Drawing.Size(304, 24)
        Me.ChkIncludeDescription.TabIndex = 14
        Me.ChkIncludeDescription.Text = "Include description"
        '
        'ChkIncludeHeader
        '
        Me.ChkIncludeHeader.Location = New System.Drawing.Point(8, 28)
        Me.ChkIncludeHeader.Name = "ChkIncludeHeader"
        Me.ChkIncludeHeader.Size = New System.Drawing.Size(304, 24)
        Me.ChkIncludeHeader.TabIndex = 13
        Me.ChkIncludeHeader.Text = "Include heading && image (if available)"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(148, 4)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 20)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "items"
        '
        'TxtShowTopItems
        '
        Me.TxtShowTopItems.Location = New System.Drawing.Point(108, 0)
        Me.TxtShowTopItems.Name = "TxtShowTopItems"
        Me.TxtShowTopItems.Size = New System.Drawing.Size(36, 23)
        Me.TxtShowTopItems.TabIndex = 11
        Me.TxtShowTopItems.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 4)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 20)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Show only the first"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.RadSendEntirePage)
        Me.Panel2.Controls.Add(Me.RadSendPartOfPage)
        Me.Panel2.Location = New System.Drawing.Point(16, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(404, 48)
        Me.Panel2.TabIndex = 13
        '
        'RadSendEntirePage
        '
        Me.RadSendEntirePage.Location = New System.Drawing.Point(4, 0)
        Me.RadSendEntirePage.Name = "RadSendEntirePage"
        Me.RadSendEntirePage.Size = New System.Drawing.Size(408, 24)
        Me.RadSendEntirePage.TabIndex = 10
        Me.RadSendEntirePage.Text = "Keep the entire downloaded page"
        '
        'RadSendPartOfPage
        '
        Me.RadSendPartOfPage.Location = New System.Drawing.Point(4, 24)
        Me.RadSendPartOfPage.Name = "RadSendPartOfPage"
        Me.RadSendPartOfPage.Size = New System.Drawing.Size(408, 24)
        Me.RadSendPartOfPage.TabIndex = 11
        Me.RadSendPartOfPage.Text = "Keep only a portion of the downloaded content"
        '
        'PnlRegexDetails
        '
        Me.PnlRegexDetails.Controls.Add(Me.PHRegexOptions)
        Me.PnlRegexDetails.Controls.Add(Me.BtnRegexLibrary)
        Me.PnlRegexDetails.Controls.Add(Me.TxtReplace)
        Me.PnlRegexDetails.Controls.Add(Me.Label6)
        Me.PnlRegexDetails.Controls.Add(Me.TxtRegex)
        Me.PnlRegexDetails.Controls.Add(Me.Label5)
        Me.PnlRegexDetails.Controls.Add(Me.Label3)
        Me.PnlRegexDetails.Location = New System.Drawing.Point(28, 48)
        Me.PnlRegexDetails.Name = "PnlRegexDetails"
        Me.PnlRegexDetails.Size = New System.Drawing.Size(388, 324)
        Me.PnlRegexDetails.TabIndex = 14
        '
        'PHRegexOptions
        '
        Me.PHRegexOptions.Location = New System.Drawing.Point(8, 184)
        Me.PHRegexOptions.Name = "PHRegexOptions"
        Me.PHRegexOptions.Size = New System.Drawing.Size(372, 132)
        Me.PHRegexOptions.TabIndex = 6
        '
        'TxtReplace
        '
        Me.TxtReplace.AcceptsReturn = True
        Me.TxtReplace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtReplace.Location = New System.Drawing.Point(72, 124)
        Me.TxtReplace.Multiline = True
        Me.TxtReplace.Name = "TxtReplace"
        Me.TxtReplace.Size = New System.Drawing.Size(280, 60)
        Me.TxtReplace.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 124)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 32)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Replace (optional)"
        '
        'TxtRegex
        '
        Me.TxtRegex.AcceptsReturn = True
        Me.TxtRegex.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtRegex.Location = New System.Drawing.Point(72, 60)
        Me.TxtRegex.Multiline = True
        Me.TxtRegex.Name = "TxtRegex"
        Me.TxtRegex.Size = New System.Drawing.Size(312, 60)
        Me.TxtRegex.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 60)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 23)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Regex"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(392, 48)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "You may enter a regular expression with which to parse the downloaded content. Regular expressions are somewhat advanced programming constructs - more information can be found at www.google.com"
        '
        'TabPageDetails
        '
        Me.TabPageDetails.Controls.Add(Me.ChkTraceResponse)
        Me.TabPageDetails.Controls.Add(Me.Label1)
        Me.TabPageDetails.Controls.Add(Me.TxtSourceURL)
        Me.TabPageDetails.Controls.Add(Me.ChkSaveToDisk)
        Me.TabPageDetails.Controls.Add(Me.PnlSave)
        Me.TabPageDetails.Location = New System.Drawing.Point(0, 0)
        Me.TabPageDetails.Name = "TabPageDetails"
        Me.TabPageDetails.Size = New System.Drawing.Size(432, 423)
        Me.TabPageDetails.TabIndex = 0
        Me.TabPageDetails.Title = "Page Details"
        '
        'SettingsControl
        '
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "SettingsControl"
        Me.Size = New System.Drawing.Size(440, 456)
        Me.PnlSave.ResumeLayout(False)
        Me.PnlSave.PerformLayout()
        Me.TabFormatting.ResumeLayout(False)
        Me.PnlSendInMessage.ResumeLayout(False)
        Me.PnlRssDetails.ResumeLayout(False)
        Me.PnlRssDetails.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.PnlRegexDetails.ResumeLayout(False)
        Me.PnlRegexDetails.PerformLayout()
        Me.TabPageDetails.ResumeLayout(False)
        Me.TabPageDetails.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
