<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsForm
    Inherits BaseForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingsForm))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabGeneral = New Crownwood.Magic.Controls.TabPage
        Me.TxtName = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.PnlSynchAutomatically = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me.TxtMaxSynchs = New System.Windows.Forms.TextBox
        Me.ChkRestrictNumberOfSynchs = New System.Windows.Forms.CheckBox
        Me.TxtInterval = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TxtHours = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TxtMinutes = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.RadDaily = New System.Windows.Forms.RadioButton
        Me.RadInterval = New System.Windows.Forms.RadioButton
        Me.ChkSynchAutomatically = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.TxtRecipientEmails = New System.Windows.Forms.TextBox
        Me.ChkSendEmails = New System.Windows.Forms.CheckBox
        Me.PHEmailDetails = New System.Windows.Forms.Panel
        Me.RadSendGroupEmail = New System.Windows.Forms.RadioButton
        Me.RadSendSeperateEmail = New System.Windows.Forms.RadioButton
        Me.Label6 = New System.Windows.Forms.Label
        Me.TxtEmailSuffix = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.TxtEmailPrefix = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ChkOnlySendNotificationIfResults = New System.Windows.Forms.CheckBox
        Me.BtnSave = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.PnlSynchSettings = New System.Windows.Forms.Panel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.LblName = New System.Windows.Forms.Label
        Me.TabControl1 = New Crownwood.Magic.Controls.TabControl
        Me.TabNotifications = New Crownwood.Magic.Controls.TabPage
        Me.ChkShowPopup = New System.Windows.Forms.CheckBox
        Me.PHNotificationDetails = New System.Windows.Forms.Panel
        Me.ChkUserMustAcknowledgeNotification = New System.Windows.Forms.CheckBox
        Me.ChkPopupDimensions = New System.Windows.Forms.CheckBox
        Me.PnlPopupDimensions = New System.Windows.Forms.Panel
        Me.Label10 = New System.Windows.Forms.Label
        Me.TxtPopupHeight = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.TxtPopupWidth = New System.Windows.Forms.TextBox
        Me.TabTransfer = New Crownwood.Magic.Controls.TabPage
        Me.TabLog = New Crownwood.Magic.Controls.TabPage
        Me.LogDetails = New AxSHDocVw.AxWebBrowser
        Me.DrpLogFiles = New System.Windows.Forms.ComboBox
        Me.BtnEmailLog = New System.Windows.Forms.Button
        Me.BtnCopyLogToClipboard = New System.Windows.Forms.Button
        Me.BtnClearLog = New System.Windows.Forms.Button
        Me.TabAdmin = New Crownwood.Magic.Controls.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.BtnForceUnlock = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.CMClearMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MIClearLog = New System.Windows.Forms.ToolStripMenuItem
        Me.MIClearAllLogs = New System.Windows.Forms.ToolStripMenuItem
        Me.TabGeneral.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.PnlSynchAutomatically.SuspendLayout()
        Me.PHEmailDetails.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabNotifications.SuspendLayout()
        Me.PHNotificationDetails.SuspendLayout()
        Me.PnlPopupDimensions.SuspendLayout()
        Me.TabLog.SuspendLayout()
        Me.TabAdmin.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.CMClearMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabGeneral
        '
        Me.TabGeneral.Controls.Add(Me.TxtName)
        Me.TabGeneral.Controls.Add(Me.GroupBox1)
        Me.TabGeneral.Controls.Add(Me.Label5)
        Me.TabGeneral.Location = New System.Drawing.Point(0, 0)
        Me.TabGeneral.Name = "TabGeneral"
        Me.TabGeneral.Selected = False
        Me.TabGeneral.Size = New System.Drawing.Size(444, 339)
        Me.TabGeneral.TabIndex = 0
        Me.TabGeneral.Title = "General"
        Me.ToolTip1.SetToolTip(Me.TabGeneral, "General settings for this item")
        '
        'TxtName
        '
        Me.TxtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtName.Location = New System.Drawing.Point(64, 8)
        Me.TxtName.Name = "TxtName"
        Me.TxtName.Size = New System.Drawing.Size(372, 21)
        Me.TxtName.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.PnlSynchAutomatically)
        Me.GroupBox1.Controls.Add(Me.ChkSynchAutomatically)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(428, 172)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Synchronization Interval"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(420, 32)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Your transport may be synchronized automatically, or leave the checkbox blank to " & _
            "synchronize manually as required"
        '
        'PnlSynchAutomatically
        '
        Me.PnlSynchAutomatically.Controls.Add(Me.Label7)
        Me.PnlSynchAutomatically.Controls.Add(Me.TxtMaxSynchs)
        Me.PnlSynchAutomatically.Controls.Add(Me.ChkRestrictNumberOfSynchs)
        Me.PnlSynchAutomatically.Controls.Add(Me.TxtInterval)
        Me.PnlSynchAutomatically.Controls.Add(Me.Label3)
        Me.PnlSynchAutomatically.Controls.Add(Me.TxtHours)
        Me.PnlSynchAutomatically.Controls.Add(Me.Label1)
        Me.PnlSynchAutomatically.Controls.Add(Me.TxtMinutes)
        Me.PnlSynchAutomatically.Controls.Add(Me.Label9)
        Me.PnlSynchAutomatically.Controls.Add(Me.RadDaily)
        Me.PnlSynchAutomatically.Controls.Add(Me.RadInterval)
        Me.PnlSynchAutomatically.Location = New System.Drawing.Point(24, 68)
        Me.PnlSynchAutomatically.Name = "PnlSynchAutomatically"
        Me.PnlSynchAutomatically.Size = New System.Drawing.Size(400, 92)
        Me.PnlSynchAutomatically.TabIndex = 10
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(274, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 23)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "times"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtMaxSynchs
        '
        Me.TxtMaxSynchs.Location = New System.Drawing.Point(218, 48)
        Me.TxtMaxSynchs.Name = "TxtMaxSynchs"
        Me.TxtMaxSynchs.Size = New System.Drawing.Size(48, 21)
        Me.TxtMaxSynchs.TabIndex = 15
        Me.TxtMaxSynchs.Text = "1"
        Me.TxtMaxSynchs.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ChkRestrictNumberOfSynchs
        '
        Me.ChkRestrictNumberOfSynchs.AutoSize = True
        Me.ChkRestrictNumberOfSynchs.Location = New System.Drawing.Point(0, 48)
        Me.ChkRestrictNumberOfSynchs.Name = "ChkRestrictNumberOfSynchs"
        Me.ChkRestrictNumberOfSynchs.Size = New System.Drawing.Size(203, 17)
        Me.ChkRestrictNumberOfSynchs.TabIndex = 14
        Me.ChkRestrictNumberOfSynchs.Text = "Stop after the item has synchronized"
        '
        'TxtInterval
        '
        Me.TxtInterval.Location = New System.Drawing.Point(56, 24)
        Me.TxtInterval.Name = "TxtInterval"
        Me.TxtInterval.Size = New System.Drawing.Size(48, 21)
        Me.TxtInterval.TabIndex = 4
        Me.TxtInterval.Text = "180"
        Me.TxtInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(112, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 23)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "minutes"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtHours
        '
        Me.TxtHours.Location = New System.Drawing.Point(88, 0)
        Me.TxtHours.Name = "TxtHours"
        Me.TxtHours.Size = New System.Drawing.Size(32, 21)
        Me.TxtHours.TabIndex = 1
        Me.TxtHours.Text = "00"
        Me.TxtHours.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(120, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(8, 23)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = ":"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtMinutes
        '
        Me.TxtMinutes.Location = New System.Drawing.Point(128, 0)
        Me.TxtMinutes.Name = "TxtMinutes"
        Me.TxtMinutes.Size = New System.Drawing.Size(32, 21)
        Me.TxtMinutes.TabIndex = 1
        Me.TxtMinutes.Text = "00"
        Me.TxtMinutes.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(168, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(52, 23)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "(hh:mm)"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RadDaily
        '
        Me.RadDaily.Location = New System.Drawing.Point(0, 0)
        Me.RadDaily.Name = "RadDaily"
        Me.RadDaily.Size = New System.Drawing.Size(120, 24)
        Me.RadDaily.TabIndex = 0
        Me.RadDaily.Text = "Every day at"
        '
        'RadInterval
        '
        Me.RadInterval.Location = New System.Drawing.Point(0, 24)
        Me.RadInterval.Name = "RadInterval"
        Me.RadInterval.Size = New System.Drawing.Size(64, 24)
        Me.RadInterval.TabIndex = 3
        Me.RadInterval.Text = "Every"
        '
        'ChkSynchAutomatically
        '
        Me.ChkSynchAutomatically.AutoSize = True
        Me.ChkSynchAutomatically.Location = New System.Drawing.Point(8, 48)
        Me.ChkSynchAutomatically.Name = "ChkSynchAutomatically"
        Me.ChkSynchAutomatically.Size = New System.Drawing.Size(150, 17)
        Me.ChkSynchAutomatically.TabIndex = 0
        Me.ChkSynchAutomatically.Text = "Synchronize automatically"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(12, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 23)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Name"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtRecipientEmails
        '
        Me.TxtRecipientEmails.Location = New System.Drawing.Point(128, 4)
        Me.TxtRecipientEmails.Name = "TxtRecipientEmails"
        Me.TxtRecipientEmails.Size = New System.Drawing.Size(276, 21)
        Me.TxtRecipientEmails.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.TxtRecipientEmails, "Enter the email address to notify when this item completes.  Seperate multiple ema" & _
                "il addresses with a semi-colon")
        '
        'ChkSendEmails
        '
        Me.ChkSendEmails.AutoSize = True
        Me.ChkSendEmails.Location = New System.Drawing.Point(12, 48)
        Me.ChkSendEmails.Name = "ChkSendEmails"
        Me.ChkSendEmails.Size = New System.Drawing.Size(284, 17)
        Me.ChkSendEmails.TabIndex = 1
        Me.ChkSendEmails.Text = "Send a notification email when this transfer completes"
        '
        'PHEmailDetails
        '
        Me.PHEmailDetails.Controls.Add(Me.RadSendGroupEmail)
        Me.PHEmailDetails.Controls.Add(Me.RadSendSeperateEmail)
        Me.PHEmailDetails.Controls.Add(Me.Label6)
        Me.PHEmailDetails.Controls.Add(Me.TxtRecipientEmails)
        Me.PHEmailDetails.Location = New System.Drawing.Point(12, 72)
        Me.PHEmailDetails.Name = "PHEmailDetails"
        Me.PHEmailDetails.Size = New System.Drawing.Size(412, 76)
        Me.PHEmailDetails.TabIndex = 2
        '
        'RadSendGroupEmail
        '
        Me.RadSendGroupEmail.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.RadSendGroupEmail.Location = New System.Drawing.Point(20, 42)
        Me.RadSendGroupEmail.Name = "RadSendGroupEmail"
        Me.RadSendGroupEmail.Size = New System.Drawing.Size(380, 34)
        Me.RadSendGroupEmail.TabIndex = 12
        Me.RadSendGroupEmail.Text = "Merge the details of this email with all other transport items which send notific" & _
            "ations to this address"
        Me.RadSendGroupEmail.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'RadSendSeperateEmail
        '
        Me.RadSendSeperateEmail.AutoSize = True
        Me.RadSendSeperateEmail.Location = New System.Drawing.Point(20, 24)
        Me.RadSendSeperateEmail.Name = "RadSendSeperateEmail"
        Me.RadSendSeperateEmail.Size = New System.Drawing.Size(241, 17)
        Me.RadSendSeperateEmail.TabIndex = 11
        Me.RadSendSeperateEmail.Text = "Always send a seperate email to this address"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(20, 4)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 24)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Recipient email(s)"
        '
        'TxtEmailSuffix
        '
        Me.TxtEmailSuffix.AcceptsReturn = True
        Me.TxtEmailSuffix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtEmailSuffix.Location = New System.Drawing.Point(4, 140)
        Me.TxtEmailSuffix.Multiline = True
        Me.TxtEmailSuffix.Name = "TxtEmailSuffix"
        Me.TxtEmailSuffix.Size = New System.Drawing.Size(400, 48)
        Me.TxtEmailSuffix.TabIndex = 17
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(4, 124)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(380, 23)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "End notifications with the following HTML:"
        '
        'TxtEmailPrefix
        '
        Me.TxtEmailPrefix.AcceptsReturn = True
        Me.TxtEmailPrefix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtEmailPrefix.Location = New System.Drawing.Point(4, 68)
        Me.TxtEmailPrefix.Multiline = True
        Me.TxtEmailPrefix.Name = "TxtEmailPrefix"
        Me.TxtEmailPrefix.Size = New System.Drawing.Size(400, 48)
        Me.TxtEmailPrefix.TabIndex = 15
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(380, 23)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Prefix notifications with the following HTML:"
        '
        'ChkOnlySendNotificationIfResults
        '
        Me.ChkOnlySendNotificationIfResults.AutoSize = True
        Me.ChkOnlySendNotificationIfResults.Location = New System.Drawing.Point(4, 4)
        Me.ChkOnlySendNotificationIfResults.Name = "ChkOnlySendNotificationIfResults"
        Me.ChkOnlySendNotificationIfResults.Size = New System.Drawing.Size(358, 17)
        Me.ChkOnlySendNotificationIfResults.TabIndex = 13
        Me.ChkOnlySendNotificationIfResults.Text = "Only send when there are significant results or the data has changed"
        '
        'BtnSave
        '
        Me.BtnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSave.BackColor = System.Drawing.SystemColors.Control
        Me.BtnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnSave.Location = New System.Drawing.Point(284, 444)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(75, 23)
        Me.BtnSave.TabIndex = 2
        Me.BtnSave.Text = "Save"
        Me.BtnSave.UseVisualStyleBackColor = False
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnCancel.Location = New System.Drawing.Point(364, 444)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 23)
        Me.BtnCancel.TabIndex = 3
        Me.BtnCancel.Text = "Close"
        Me.BtnCancel.UseVisualStyleBackColor = False
        '
        'PnlSynchSettings
        '
        Me.PnlSynchSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PnlSynchSettings.BackColor = System.Drawing.SystemColors.Control
        Me.PnlSynchSettings.Location = New System.Drawing.Point(12, 448)
        Me.PnlSynchSettings.Name = "PnlSynchSettings"
        Me.PnlSynchSettings.Size = New System.Drawing.Size(28, 28)
        Me.PnlSynchSettings.TabIndex = 1
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(460, 66)
        Me.PictureBox1.TabIndex = 10
        Me.PictureBox1.TabStop = False
        '
        'LblName
        '
        Me.LblName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblName.BackColor = System.Drawing.Color.White
        Me.LblName.Location = New System.Drawing.Point(80, 32)
        Me.LblName.Name = "LblName"
        Me.LblName.Size = New System.Drawing.Size(332, 24)
        Me.LblName.TabIndex = 11
        Me.LblName.Text = "Please use the form below to adjust the settings for this item"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.HideTabsMode = Crownwood.Magic.Controls.TabControl.HideTabsModes.ShowAlways
        Me.TabControl1.Location = New System.Drawing.Point(4, 72)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.PositionTop = True
        Me.TabControl1.SelectedIndex = 4
        Me.TabControl1.SelectedTab = Me.TabAdmin
        Me.TabControl1.Size = New System.Drawing.Size(444, 364)
        Me.TabControl1.TabIndex = 12
        Me.TabControl1.TabPages.AddRange(New Crownwood.Magic.Controls.TabPage() {Me.TabGeneral, Me.TabNotifications, Me.TabTransfer, Me.TabLog, Me.TabAdmin})
        '
        'TabNotifications
        '
        Me.TabNotifications.Controls.Add(Me.PnlPopupDimensions)
        Me.TabNotifications.Controls.Add(Me.ChkShowPopup)
        Me.TabNotifications.Controls.Add(Me.ChkSendEmails)
        Me.TabNotifications.Controls.Add(Me.PHEmailDetails)
        Me.TabNotifications.Controls.Add(Me.PHNotificationDetails)
        Me.TabNotifications.Controls.Add(Me.ChkPopupDimensions)
        Me.TabNotifications.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabNotifications.Location = New System.Drawing.Point(0, 0)
        Me.TabNotifications.Name = "TabNotifications"
        Me.TabNotifications.Selected = False
        Me.TabNotifications.Size = New System.Drawing.Size(444, 339)
        Me.TabNotifications.TabIndex = 2
        Me.TabNotifications.Title = "Notifications"
        '
        'ChkShowPopup
        '
        Me.ChkShowPopup.AutoSize = True
        Me.ChkShowPopup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkShowPopup.Location = New System.Drawing.Point(12, 4)
        Me.ChkShowPopup.Name = "ChkShowPopup"
        Me.ChkShowPopup.Size = New System.Drawing.Size(380, 17)
        Me.ChkShowPopup.TabIndex = 3
        Me.ChkShowPopup.Text = "Show a popup notification in my system tray when this transfer completes"
        '
        'PHNotificationDetails
        '
        Me.PHNotificationDetails.Controls.Add(Me.ChkUserMustAcknowledgeNotification)
        Me.PHNotificationDetails.Controls.Add(Me.TxtEmailSuffix)
        Me.PHNotificationDetails.Controls.Add(Me.TxtEmailPrefix)
        Me.PHNotificationDetails.Controls.Add(Me.Label2)
        Me.PHNotificationDetails.Controls.Add(Me.ChkOnlySendNotificationIfResults)
        Me.PHNotificationDetails.Controls.Add(Me.Label8)
        Me.PHNotificationDetails.Location = New System.Drawing.Point(8, 144)
        Me.PHNotificationDetails.Name = "PHNotificationDetails"
        Me.PHNotificationDetails.Size = New System.Drawing.Size(432, 192)
        Me.PHNotificationDetails.TabIndex = 4
        '
        'ChkUserMustAcknowledgeNotification
        '
        Me.ChkUserMustAcknowledgeNotification.AutoSize = True
        Me.ChkUserMustAcknowledgeNotification.Location = New System.Drawing.Point(20, 24)
        Me.ChkUserMustAcknowledgeNotification.Name = "ChkUserMustAcknowledgeNotification"
        Me.ChkUserMustAcknowledgeNotification.Size = New System.Drawing.Size(307, 17)
        Me.ChkUserMustAcknowledgeNotification.TabIndex = 5
        Me.ChkUserMustAcknowledgeNotification.Text = "Continue to show the popup until the user acknowledges it"
        '
        'ChkPopupDimensions
        '
        Me.ChkPopupDimensions.AutoSize = True
        Me.ChkPopupDimensions.BackColor = System.Drawing.Color.Transparent
        Me.ChkPopupDimensions.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkPopupDimensions.Location = New System.Drawing.Point(35, 24)
        Me.ChkPopupDimensions.Name = "ChkPopupDimensions"
        Me.ChkPopupDimensions.Size = New System.Drawing.Size(162, 17)
        Me.ChkPopupDimensions.TabIndex = 14
        Me.ChkPopupDimensions.Text = "Force popup size to (pixels):"
        Me.ChkPopupDimensions.UseVisualStyleBackColor = False
        '
        'PnlPopupDimensions
        '
        Me.PnlPopupDimensions.BackColor = System.Drawing.Color.Transparent
        Me.PnlPopupDimensions.Controls.Add(Me.Label10)
        Me.PnlPopupDimensions.Controls.Add(Me.TxtPopupHeight)
        Me.PnlPopupDimensions.Controls.Add(Me.Label11)
        Me.PnlPopupDimensions.Controls.Add(Me.TxtPopupWidth)
        Me.PnlPopupDimensions.Location = New System.Drawing.Point(204, 21)
        Me.PnlPopupDimensions.Name = "PnlPopupDimensions"
        Me.PnlPopupDimensions.Size = New System.Drawing.Size(204, 28)
        Me.PnlPopupDimensions.TabIndex = 13
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(4, 4)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(35, 13)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Width"
        '
        'TxtPopupHeight
        '
        Me.TxtPopupHeight.Location = New System.Drawing.Point(140, 0)
        Me.TxtPopupHeight.Name = "TxtPopupHeight"
        Me.TxtPopupHeight.Size = New System.Drawing.Size(36, 21)
        Me.TxtPopupHeight.TabIndex = 15
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(96, 4)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(38, 13)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "Height"
        '
        'TxtPopupWidth
        '
        Me.TxtPopupWidth.Location = New System.Drawing.Point(43, 0)
        Me.TxtPopupWidth.Name = "TxtPopupWidth"
        Me.TxtPopupWidth.Size = New System.Drawing.Size(36, 21)
        Me.TxtPopupWidth.TabIndex = 11
        '
        'TabTransfer
        '
        Me.TabTransfer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabTransfer.Location = New System.Drawing.Point(0, 0)
        Me.TabTransfer.Name = "TabTransfer"
        Me.TabTransfer.Selected = False
        Me.TabTransfer.Size = New System.Drawing.Size(444, 339)
        Me.TabTransfer.TabIndex = 1
        Me.TabTransfer.Title = "Transfer Settings"
        '
        'TabLog
        '
        Me.TabLog.Controls.Add(Me.LogDetails)
        Me.TabLog.Controls.Add(Me.DrpLogFiles)
        Me.TabLog.Controls.Add(Me.BtnEmailLog)
        Me.TabLog.Controls.Add(Me.BtnCopyLogToClipboard)
        Me.TabLog.Controls.Add(Me.BtnClearLog)
        Me.TabLog.Location = New System.Drawing.Point(0, 0)
        Me.TabLog.Name = "TabLog"
        Me.TabLog.Size = New System.Drawing.Size(444, 339)
        Me.TabLog.TabIndex = 3
        Me.TabLog.Title = "Activity Log"
        '
        'LogDetails
        '
        Me.LogDetails.AllowWebBrowserDrop = False
        Me.LogDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LogDetails.Location = New System.Drawing.Point(0, 32)
        Me.LogDetails.MinimumSize = New System.Drawing.Size(20, 20)
        Me.LogDetails.Name = "LogDetails"
        Me.LogDetails.Size = New System.Drawing.Size(440, 274)
        Me.LogDetails.TabIndex = 19
        '
        'DrpLogFiles
        '
        Me.DrpLogFiles.FormattingEnabled = True
        Me.DrpLogFiles.Location = New System.Drawing.Point(4, 3)
        Me.DrpLogFiles.Name = "DrpLogFiles"
        Me.DrpLogFiles.Size = New System.Drawing.Size(436, 21)
        Me.DrpLogFiles.TabIndex = 18
        '
        'BtnEmailLog
        '
        Me.BtnEmailLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnEmailLog.Location = New System.Drawing.Point(214, 312)
        Me.BtnEmailLog.Name = "BtnEmailLog"
        Me.BtnEmailLog.Size = New System.Drawing.Size(142, 23)
        Me.BtnEmailLog.TabIndex = 17
        Me.BtnEmailLog.Text = "Email administrator"
        '
        'BtnCopyLogToClipboard
        '
        Me.BtnCopyLogToClipboard.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnCopyLogToClipboard.Location = New System.Drawing.Point(85, 312)
        Me.BtnCopyLogToClipboard.Name = "BtnCopyLogToClipboard"
        Me.BtnCopyLogToClipboard.Size = New System.Drawing.Size(123, 23)
        Me.BtnCopyLogToClipboard.TabIndex = 16
        Me.BtnCopyLogToClipboard.Text = "Copy to clipboard"
        '
        'BtnClearLog
        '
        Me.BtnClearLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnClearLog.Location = New System.Drawing.Point(5, 312)
        Me.BtnClearLog.Name = "BtnClearLog"
        Me.BtnClearLog.Size = New System.Drawing.Size(75, 23)
        Me.BtnClearLog.TabIndex = 15
        Me.BtnClearLog.Text = "Clear Log"
        '
        'TabAdmin
        '
        Me.TabAdmin.Controls.Add(Me.GroupBox2)
        Me.TabAdmin.Location = New System.Drawing.Point(0, 0)
        Me.TabAdmin.Name = "TabAdmin"
        Me.TabAdmin.Selected = False
        Me.TabAdmin.Size = New System.Drawing.Size(444, 339)
        Me.TabAdmin.TabIndex = 4
        Me.TabAdmin.Title = "Admin"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.BtnForceUnlock)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(428, 125)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Locking"
        '
        'BtnForceUnlock
        '
        Me.BtnForceUnlock.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnForceUnlock.Location = New System.Drawing.Point(8, 94)
        Me.BtnForceUnlock.Name = "BtnForceUnlock"
        Me.BtnForceUnlock.Size = New System.Drawing.Size(412, 23)
        Me.BtnForceUnlock.TabIndex = 1
        Me.BtnForceUnlock.Text = "This item is currently locked - click here to force an unlock"
        '
        'Label12
        '
        Me.Label12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.Location = New System.Drawing.Point(8, 24)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(412, 67)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = resources.GetString("Label12.Text")
        '
        'CMClearMenu
        '
        Me.CMClearMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MIClearLog, Me.MIClearAllLogs})
        Me.CMClearMenu.Name = "CMClearMenu"
        Me.CMClearMenu.Size = New System.Drawing.Size(206, 48)
        '
        'MIClearLog
        '
        Me.MIClearLog.Name = "MIClearLog"
        Me.MIClearLog.Size = New System.Drawing.Size(205, 22)
        Me.MIClearLog.Text = "Clear just this log"
        '
        'MIClearAllLogs
        '
        Me.MIClearAllLogs.Name = "MIClearAllLogs"
        Me.MIClearAllLogs.Size = New System.Drawing.Size(205, 22)
        Me.MIClearAllLogs.Text = "Clear all logs for this item"
        '
        'SettingsForm
        '
        Me.AcceptButton = Me.BtnSave
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(454, 484)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnSave)
        Me.Controls.Add(Me.LblName)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.PnlSynchSettings)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SettingsForm"
        Me.Text = "Settings"
        Me.TabGeneral.ResumeLayout(False)
        Me.TabGeneral.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.PnlSynchAutomatically.ResumeLayout(False)
        Me.PnlSynchAutomatically.PerformLayout()
        Me.PHEmailDetails.ResumeLayout(False)
        Me.PHEmailDetails.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabNotifications.ResumeLayout(False)
        Me.TabNotifications.PerformLayout()
        Me.PHNotificationDetails.ResumeLayout(False)
        Me.PHNotificationDetails.PerformLayout()
        Me.PnlPopupDimensions.ResumeLayout(False)
        Me.PnlPopupDimensions.PerformLayout()
        Me.TabLog.ResumeLayout(False)
        Me.TabAdmin.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.CMClearMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtnEmailLog As System.Windows.Forms.Button
    Friend WithEvents DrpLogFiles As System.Windows.Forms.ComboBox
    Friend WithEvents CMClearMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MIClearLog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MIClearAllLogs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LogDetails As AxSHDocVw.AxWebBrowser
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents PnlSynchSettings As System.Windows.Forms.Panel
    Friend WithEvents TxtName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TxtMinutes As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtHours As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtInterval As System.Windows.Forms.TextBox
    Friend WithEvents RadInterval As System.Windows.Forms.RadioButton
    Friend WithEvents RadDaily As System.Windows.Forms.RadioButton
    Friend WithEvents ChkSynchAutomatically As System.Windows.Forms.CheckBox
    Friend WithEvents PnlSynchAutomatically As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TabControl1 As Crownwood.Magic.Controls.TabControl
    Friend WithEvents TabGeneral As Crownwood.Magic.Controls.TabPage
    Friend WithEvents TabTransfer As Crownwood.Magic.Controls.TabPage
    Friend WithEvents ChkSendEmails As System.Windows.Forms.CheckBox
    Friend WithEvents TxtRecipientEmails As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PHEmailDetails As System.Windows.Forms.Panel
    Friend WithEvents RadSendSeperateEmail As System.Windows.Forms.RadioButton
    Friend WithEvents RadSendGroupEmail As System.Windows.Forms.RadioButton
    Friend WithEvents TabNotifications As Crownwood.Magic.Controls.TabPage
    Friend WithEvents ChkRestrictNumberOfSynchs As System.Windows.Forms.CheckBox
    Friend WithEvents TxtMaxSynchs As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LblName As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtEmailPrefix As System.Windows.Forms.TextBox
    Friend WithEvents TxtEmailSuffix As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ChkShowPopup As System.Windows.Forms.CheckBox
    Friend WithEvents ChkOnlySendNotificationIfResults As System.Windows.Forms.CheckBox
    Friend WithEvents PHNotificationDetails As System.Windows.Forms.Panel
    Friend WithEvents ChkUserMustAcknowledgeNotification As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TxtPopupWidth As System.Windows.Forms.TextBox
    Friend WithEvents PnlPopupDimensions As System.Windows.Forms.Panel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TxtPopupHeight As System.Windows.Forms.TextBox
    Friend WithEvents ChkPopupDimensions As System.Windows.Forms.CheckBox
    Friend WithEvents TabLog As Crownwood.Magic.Controls.TabPage
    Friend WithEvents BtnClearLog As System.Windows.Forms.Button
    Friend WithEvents BtnCopyLogToClipboard As System.Windows.Forms.Button
    Friend WithEvents TabAdmin As Crownwood.Magic.Controls.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents BtnForceUnlock As System.Windows.Forms.Button

End Class
