Namespace CommandLine

    Partial Class SettingsControl
        Inherits TorteTo.SettingsControlBase

        Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
        Friend WithEvents Label4 As System.Windows.Forms.Label
        Friend WithEvents TabControl1 As Crownwood.Magic.Controls.TabControl
        Friend WithEvents BtnBrowsePathToFile As System.Windows.Forms.Button
        Friend WithEvents TxtPathToFile As System.Windows.Forms.TextBox
        Friend WithEvents TabCommandLine As Crownwood.Magic.Controls.TabPage
        Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
        Friend WithEvents BtnAddArgument As System.Windows.Forms.Button
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents CMArgs As System.Windows.Forms.ContextMenu
        Friend WithEvents TxtArguments As System.Windows.Forms.TextBox
        Friend WithEvents ChkWaitForExit As System.Windows.Forms.CheckBox
        Friend WithEvents PnlProcessTimeout As System.Windows.Forms.Panel
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents TxtProcessTimeout As System.Windows.Forms.TextBox
        Friend WithEvents Label3 As System.Windows.Forms.Label
        Friend WithEvents TabInput As Crownwood.Magic.Controls.TabPage
        Friend WithEvents ChkOverwriteInput As System.Windows.Forms.CheckBox
        Friend WithEvents Label5 As System.Windows.Forms.Label
        Friend WithEvents TxtInput As System.Windows.Forms.TextBox
        Friend WithEvents Label6 As System.Windows.Forms.Label
        Friend WithEvents ChkOverwriteOutput As System.Windows.Forms.CheckBox
        Friend WithEvents ChkEmailOutput As System.Windows.Forms.CheckBox
        Friend WithEvents TxtSaveOutputFile As System.Windows.Forms.TextBox
        Friend WithEvents BtnBrowseOutputFile As System.Windows.Forms.Button
        Friend WithEvents ChkSaveOutputToDisk As System.Windows.Forms.CheckBox
        Friend WithEvents PnlSaveOutput As System.Windows.Forms.Panel
        Friend WithEvents ChkWaitBeforeSendingText As System.Windows.Forms.CheckBox
        Friend WithEvents TxtWaitBeforeSendingText As System.Windows.Forms.TextBox
        Friend WithEvents LblWaitBeforeSendingText As System.Windows.Forms.Label
        Friend WithEvents PnlSendInput As System.Windows.Forms.Panel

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
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Me.BtnBrowsePathToFile = New System.Windows.Forms.Button
            Me.TxtPathToFile = New System.Windows.Forms.TextBox
            Me.Label4 = New System.Windows.Forms.Label
            Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
            Me.TabControl1 = New Crownwood.Magic.Controls.TabControl
            Me.TabInput = New Crownwood.Magic.Controls.TabPage
            Me.PnlSendInput = New System.Windows.Forms.Panel
            Me.TxtInput = New System.Windows.Forms.TextBox
            Me.TxtWaitBeforeSendingText = New System.Windows.Forms.TextBox
            Me.ChkWaitBeforeSendingText = New System.Windows.Forms.CheckBox
            Me.LblWaitBeforeSendingText = New System.Windows.Forms.Label
            Me.PnlSaveOutput = New System.Windows.Forms.Panel
            Me.BtnBrowseOutputFile = New System.Windows.Forms.Button
            Me.TxtSaveOutputFile = New System.Windows.Forms.TextBox
            Me.ChkSaveOutputToDisk = New System.Windows.Forms.CheckBox
            Me.ChkEmailOutput = New System.Windows.Forms.CheckBox
            Me.ChkOverwriteOutput = New System.Windows.Forms.CheckBox
            Me.Label6 = New System.Windows.Forms.Label
            Me.Label5 = New System.Windows.Forms.Label
            Me.ChkOverwriteInput = New System.Windows.Forms.CheckBox
            Me.TabCommandLine = New Crownwood.Magic.Controls.TabPage
            Me.PnlProcessTimeout = New System.Windows.Forms.Panel
            Me.Label3 = New System.Windows.Forms.Label
            Me.TxtProcessTimeout = New System.Windows.Forms.TextBox
            Me.Label2 = New System.Windows.Forms.Label
            Me.ChkWaitForExit = New System.Windows.Forms.CheckBox
            Me.GroupBox1 = New System.Windows.Forms.GroupBox
            Me.TxtArguments = New System.Windows.Forms.TextBox
            Me.Label1 = New System.Windows.Forms.Label
            Me.BtnAddArgument = New System.Windows.Forms.Button
            Me.CMArgs = New System.Windows.Forms.ContextMenu
            Me.TabInput.SuspendLayout()
            Me.PnlSendInput.SuspendLayout()
            Me.PnlSaveOutput.SuspendLayout()
            Me.TabCommandLine.SuspendLayout()
            Me.PnlProcessTimeout.SuspendLayout()
            Me.GroupBox1.SuspendLayout()
            Me.SuspendLayout()
            '
            'BtnBrowsePathToFile
            '
            Me.BtnBrowsePathToFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.BtnBrowsePathToFile.Location = New System.Drawing.Point(400, 4)
            Me.BtnBrowsePathToFile.Name = "BtnBrowsePathToFile"
            Me.BtnBrowsePathToFile.Size = New System.Drawing.Size(24, 20)
            Me.BtnBrowsePathToFile.TabIndex = 11
            Me.BtnBrowsePathToFile.Text = "..."
            '
            'TxtPathToFile
            '
            Me.TxtPathToFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.TxtPathToFile.Location = New System.Drawing.Point(64, 4)
            Me.TxtPathToFile.Name = "TxtPathToFile"
            Me.TxtPathToFile.Size = New System.Drawing.Size(328, 21)
            Me.TxtPathToFile.TabIndex = 0
            Me.TxtPathToFile.Text = ""
            '
            'Label4
            '
            Me.Label4.Location = New System.Drawing.Point(8, 8)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(56, 23)
            Me.Label4.TabIndex = 13
            Me.Label4.Text = "File"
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
            Me.TabControl1.SelectedTab = Me.TabInput
            Me.TabControl1.Size = New System.Drawing.Size(432, 448)
            Me.TabControl1.TabIndex = 21
            Me.TabControl1.TabPages.AddRange(New Crownwood.Magic.Controls.TabPage() {Me.TabCommandLine, Me.TabInput})
            '
            'TabInput
            '
            Me.TabInput.Controls.Add(Me.PnlSendInput)
            Me.TabInput.Controls.Add(Me.PnlSaveOutput)
            Me.TabInput.Controls.Add(Me.ChkOverwriteOutput)
            Me.TabInput.Controls.Add(Me.Label6)
            Me.TabInput.Controls.Add(Me.Label5)
            Me.TabInput.Controls.Add(Me.ChkOverwriteInput)
            Me.TabInput.Location = New System.Drawing.Point(0, 0)
            Me.TabInput.Name = "TabInput"
            Me.TabInput.Size = New System.Drawing.Size(432, 423)
            Me.TabInput.TabIndex = 1
            Me.TabInput.Title = "Input"
            '
            'PnlSendInput
            '
            Me.PnlSendInput.Controls.Add(Me.TxtInput)
            Me.PnlSendInput.Controls.Add(Me.TxtWaitBeforeSendingText)
            Me.PnlSendInput.Controls.Add(Me.ChkWaitBeforeSendingText)
            Me.PnlSendInput.Controls.Add(Me.LblWaitBeforeSendingText)
            Me.PnlSendInput.Location = New System.Drawing.Point(24, 84)
            Me.PnlSendInput.Name = "PnlSendInput"
            Me.PnlSendInput.Size = New System.Drawing.Size(408, 108)
            Me.PnlSendInput.TabIndex = 26
            '
            'TxtInput
            '
            Me.TxtInput.AcceptsReturn = True
            Me.TxtInput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.TxtInput.Location = New System.Drawing.Point(0, 0)
            Me.TxtInput.Multiline = True
            Me.TxtInput.Name = "TxtInput"
            Me.TxtInput.Size = New System.Drawing.Size(400, 75)
            Me.TxtInput.TabIndex = 18
            Me.TxtInput.Text = ""
            '
            'TxtWaitBeforeSendingText
            '
            Me.TxtWaitBeforeSendingText.Location = New System.Drawing.Point(68, 76)
            Me.TxtWaitBeforeSendingText.Name = "TxtWaitBeforeSendingText"
            Me.TxtWaitBeforeSendingText.Size = New System.Drawing.Size(60, 21)
            Me.TxtWaitBeforeSendingText.TabIndex = 24
            Me.TxtWaitBeforeSendingText.Text = ""
            Me.TxtWaitBeforeSendingText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
            '
            'ChkWaitBeforeSendingText
            '
            Me.ChkWaitBeforeSendingText.Location = New System.Drawing.Point(0, 76)
            Me.ChkWaitBeforeSendingText.Name = "ChkWaitBeforeSendingText"
            Me.ChkWaitBeforeSendingText.Size = New System.Drawing.Size(68, 24)
            Me.ChkWaitBeforeSendingText.TabIndex = 22
            Me.ChkWaitBeforeSendingText.Text = "Wait for"
            '
            'LblWaitBeforeSendingText
            '
            Me.LblWaitBeforeSendingText.BackColor = System.Drawing.Color.Transparent
            Me.LblWaitBeforeSendingText.Location = New System.Drawing.Point(132, 76)
            Me.LblWaitBeforeSendingText.Name = "LblWaitBeforeSendingText"
            Me.LblWaitBeforeSendingText.Size = New System.Drawing.Size(268, 24)
            Me.LblWaitBeforeSendingText.TabIndex = 25
            Me.LblWaitBeforeSendingText.Text = "seconds before sending the input above"
            Me.LblWaitBeforeSendingText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'PnlSaveOutput
            '
            Me.PnlSaveOutput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.PnlSaveOutput.Controls.Add(Me.BtnBrowseOutputFile)
            Me.PnlSaveOutput.Controls.Add(Me.TxtSaveOutputFile)
            Me.PnlSaveOutput.Controls.Add(Me.ChkSaveOutputToDisk)
            Me.PnlSaveOutput.Controls.Add(Me.ChkEmailOutput)
            Me.PnlSaveOutput.Location = New System.Drawing.Point(20, 216)
            Me.PnlSaveOutput.Name = "PnlSaveOutput"
            Me.PnlSaveOutput.Size = New System.Drawing.Size(408, 56)
            Me.PnlSaveOutput.TabIndex = 21
            '
            'BtnBrowseOutputFile
            '
            Me.BtnBrowseOutputFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.BtnBrowseOutputFile.Location = New System.Drawing.Point(380, 28)
            Me.BtnBrowseOutputFile.Name = "BtnBrowseOutputFile"
            Me.BtnBrowseOutputFile.Size = New System.Drawing.Size(24, 23)
            Me.BtnBrowseOutputFile.TabIndex = 24
            Me.BtnBrowseOutputFile.Text = "..."
            '
            'TxtSaveOutputFile
            '
            Me.TxtSaveOutputFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.TxtSaveOutputFile.Location = New System.Drawing.Point(160, 28)
            Me.TxtSaveOutputFile.Name = "TxtSaveOutputFile"
            Me.TxtSaveOutputFile.Size = New System.Drawing.Size(216, 21)
            Me.TxtSaveOutputFile.TabIndex = 23
            Me.TxtSaveOutputFile.Text = ""
            '
            'ChkSaveOutputToDisk
            '
            Me.ChkSaveOutputToDisk.BackColor = System.Drawing.Color.Transparent
            Me.ChkSaveOutputToDisk.Location = New System.Drawing.Point(4, 28)
            Me.ChkSaveOutputToDisk.Name = "ChkSaveOutputToDisk"
            Me.ChkSaveOutputToDisk.Size = New System.Drawing.Size(152, 24)
            Me.ChkSaveOutputToDisk.TabIndex = 22
            Me.ChkSaveOutputToDisk.Text = "Save to the following file:"
            '
            'ChkEmailOutput
            '
            Me.ChkEmailOutput.BackColor = System.Drawing.Color.Transparent
            Me.ChkEmailOutput.Location = New System.Drawing.Point(4, 4)
            Me.ChkEmailOutput.Name = "ChkEmailOutput"
            Me.ChkEmailOutput.Size = New System.Drawing.Size(416, 24)
            Me.ChkEmailOutput.TabIndex = 21
            Me.ChkEmailOutput.Text = "Include in the notification email (if activated via the Notifications tab)"
            '
            'ChkOverwriteOutput
            '
            Me.ChkOverwriteOutput.BackColor = System.Drawing.Color.Transparent
            Me.ChkOverwriteOutput.Location = New System.Drawing.Point(6, 200)
            Me.ChkOverwriteOutput.Name = "ChkOverwriteOutput"
            Me.ChkOverwriteOutput.Size = New System.Drawing.Size(416, 24)
            Me.ChkOverwriteOutput.TabIndex = 20
            Me.ChkOverwriteOutput.Text = "Read the output from my process and:"
            '
            'Label6
            '
            Me.Label6.BackColor = System.Drawing.Color.Transparent
            Me.Label6.Location = New System.Drawing.Point(4, 40)
            Me.Label6.Name = "Label6"
            Me.Label6.Size = New System.Drawing.Size(400, 28)
            Me.Label6.TabIndex = 19
            Me.Label6.Text = "Note that different processes may react in different ways to this feature"
            '
            'Label5
            '
            Me.Label5.BackColor = System.Drawing.Color.Transparent
            Me.Label5.Location = New System.Drawing.Point(4, 4)
            Me.Label5.Name = "Label5"
            Me.Label5.Size = New System.Drawing.Size(420, 28)
            Me.Label5.TabIndex = 17
            Me.Label5.Text = "Once your command line has been executed, you may optionally interact with the as" & _
                "sociated process by sending and receiving text"
            '
            'ChkOverwriteInput
            '
            Me.ChkOverwriteInput.BackColor = System.Drawing.Color.Transparent
            Me.ChkOverwriteInput.Location = New System.Drawing.Point(4, 64)
            Me.ChkOverwriteInput.Name = "ChkOverwriteInput"
            Me.ChkOverwriteInput.Size = New System.Drawing.Size(416, 24)
            Me.ChkOverwriteInput.TabIndex = 16
            Me.ChkOverwriteInput.Text = "Send the following text to my running process"
            '
            'TabCommandLine
            '
            Me.TabCommandLine.BackColor = System.Drawing.Color.Transparent
            Me.TabCommandLine.Controls.Add(Me.PnlProcessTimeout)
            Me.TabCommandLine.Controls.Add(Me.ChkWaitForExit)
            Me.TabCommandLine.Controls.Add(Me.GroupBox1)
            Me.TabCommandLine.Controls.Add(Me.Label4)
            Me.TabCommandLine.Controls.Add(Me.BtnBrowsePathToFile)
            Me.TabCommandLine.Controls.Add(Me.TxtPathToFile)
            Me.TabCommandLine.Location = New System.Drawing.Point(0, 0)
            Me.TabCommandLine.Name = "TabCommandLine"
            Me.TabCommandLine.Selected = False
            Me.TabCommandLine.Size = New System.Drawing.Size(432, 423)
            Me.TabCommandLine.TabIndex = 0
            Me.TabCommandLine.Title = "Command Line"
            '
            'PnlProcessTimeout
            '
            Me.PnlProcessTimeout.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.PnlProcessTimeout.Controls.Add(Me.Label3)
            Me.PnlProcessTimeout.Controls.Add(Me.TxtProcessTimeout)
            Me.PnlProcessTimeout.Controls.Add(Me.Label2)
            Me.PnlProcessTimeout.Location = New System.Drawing.Point(24, 232)
            Me.PnlProcessTimeout.Name = "PnlProcessTimeout"
            Me.PnlProcessTimeout.Size = New System.Drawing.Size(400, 28)
            Me.PnlProcessTimeout.TabIndex = 16
            '
            'Label3
            '
            Me.Label3.Location = New System.Drawing.Point(156, 3)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(164, 23)
            Me.Label3.TabIndex = 2
            Me.Label3.Text = "seconds of inactivity"
            Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'TxtProcessTimeout
            '
            Me.TxtProcessTimeout.Location = New System.Drawing.Point(92, 4)
            Me.TxtProcessTimeout.Name = "TxtProcessTimeout"
            Me.TxtProcessTimeout.Size = New System.Drawing.Size(60, 21)
            Me.TxtProcessTimeout.TabIndex = 1
            Me.TxtProcessTimeout.Text = "120"
            Me.TxtProcessTimeout.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(4, 4)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(92, 23)
            Me.Label2.TabIndex = 0
            Me.Label2.Text = "Kill process after"
            Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'ChkWaitForExit
            '
            Me.ChkWaitForExit.BackColor = System.Drawing.Color.Transparent
            Me.ChkWaitForExit.Location = New System.Drawing.Point(8, 216)
            Me.ChkWaitForExit.Name = "ChkWaitForExit"
            Me.ChkWaitForExit.Size = New System.Drawing.Size(416, 24)
            Me.ChkWaitForExit.TabIndex = 15
            Me.ChkWaitForExit.Text = "Wait for this command line to complete before continuing"
            '
            'GroupBox1
            '
            Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.GroupBox1.Controls.Add(Me.TxtArguments)
            Me.GroupBox1.Controls.Add(Me.Label1)
            Me.GroupBox1.Controls.Add(Me.BtnAddArgument)
            Me.GroupBox1.Location = New System.Drawing.Point(8, 44)
            Me.GroupBox1.Name = "GroupBox1"
            Me.GroupBox1.Size = New System.Drawing.Size(416, 168)
            Me.GroupBox1.TabIndex = 14
            Me.GroupBox1.TabStop = False
            Me.GroupBox1.Text = "Arguments"
            '
            'TxtArguments
            '
            Me.TxtArguments.AcceptsReturn = True
            Me.TxtArguments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.TxtArguments.Location = New System.Drawing.Point(8, 59)
            Me.TxtArguments.Multiline = True
            Me.TxtArguments.Name = "TxtArguments"
            Me.TxtArguments.Size = New System.Drawing.Size(400, 73)
            Me.TxtArguments.TabIndex = 16
            Me.TxtArguments.Text = ""
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(8, 24)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(400, 28)
            Me.Label1.TabIndex = 0
            Me.Label1.Text = "If your command line has arguments, please add them in the list below"
            '
            'BtnAddArgument
            '
            Me.BtnAddArgument.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.BtnAddArgument.Location = New System.Drawing.Point(268, 140)
            Me.BtnAddArgument.Name = "BtnAddArgument"
            Me.BtnAddArgument.Size = New System.Drawing.Size(140, 23)
            Me.BtnAddArgument.TabIndex = 15
            Me.BtnAddArgument.Text = "Argument Wizard..."
            '
            'SettingsControl
            '
            Me.Controls.Add(Me.TabControl1)
            Me.Name = "SettingsControl"
            Me.Size = New System.Drawing.Size(440, 456)
            Me.TabInput.ResumeLayout(False)
            Me.PnlSendInput.ResumeLayout(False)
            Me.PnlSaveOutput.ResumeLayout(False)
            Me.TabCommandLine.ResumeLayout(False)
            Me.PnlProcessTimeout.ResumeLayout(False)
            Me.GroupBox1.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
