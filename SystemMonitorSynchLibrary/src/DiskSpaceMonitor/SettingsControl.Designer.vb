Namespace DiskSpaceMonitor

    Partial Class SettingsControl
        Inherits TorteTo.SettingsControlBase

#Region " Windows Form Designer generated code "

        'Form overrides dispose to clean up the component list.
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
        Friend WithEvents TabControl1 As Crownwood.Magic.Controls.TabControl
        Friend WithEvents TabDetails As Crownwood.Magic.Controls.TabPage
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents ChkSendAlert As System.Windows.Forms.CheckBox
        Friend WithEvents TxtRemainingMB As System.Windows.Forms.TextBox
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents DrpDrives As System.Windows.Forms.ComboBox
        Friend WithEvents PnlSendAlert As System.Windows.Forms.Panel
        Friend WithEvents RadAlertSize As System.Windows.Forms.RadioButton
        Friend WithEvents Label3 As System.Windows.Forms.Label
        Friend WithEvents TxtRemainingPercentage As System.Windows.Forms.TextBox
        Friend WithEvents RadAlertPercentage As System.Windows.Forms.RadioButton
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.TabControl1 = New Crownwood.Magic.Controls.TabControl()
            Me.TabDetails = New Crownwood.Magic.Controls.TabPage()
            Me.PnlSendAlert = New System.Windows.Forms.Panel()
            Me.TxtRemainingPercentage = New System.Windows.Forms.TextBox()
            Me.RadAlertPercentage = New System.Windows.Forms.RadioButton()
            Me.Label3 = New System.Windows.Forms.Label()
            Me.TxtRemainingMB = New System.Windows.Forms.TextBox()
            Me.RadAlertSize = New System.Windows.Forms.RadioButton()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.DrpDrives = New System.Windows.Forms.ComboBox()
            Me.ChkSendAlert = New System.Windows.Forms.CheckBox()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.TabDetails.SuspendLayout()
            Me.PnlSendAlert.SuspendLayout()
            Me.SuspendLayout()
            '
            'TabControl1
            '
            Me.TabControl1.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right)
            Me.TabControl1.HideTabsMode = Crownwood.Magic.Controls.TabControl.HideTabsModes.ShowAlways
            Me.TabControl1.Location = New System.Drawing.Point(4, 4)
            Me.TabControl1.Name = "TabControl1"
            Me.TabControl1.SelectedIndex = 0
            Me.TabControl1.SelectedTab = Me.TabDetails
            Me.TabControl1.Size = New System.Drawing.Size(372, 476)
            Me.TabControl1.TabIndex = 22
            Me.TabControl1.TabPages.AddRange(New Crownwood.Magic.Controls.TabPage() {Me.TabDetails})
            '
            'TabDetails
            '
            Me.TabDetails.Controls.Add(Me.PnlSendAlert)
            Me.TabDetails.Controls.Add(Me.DrpDrives)
            Me.TabDetails.Controls.Add(Me.ChkSendAlert)
            Me.TabDetails.Controls.Add(Me.Label1)
            Me.TabDetails.Location = New System.Drawing.Point(0, 0)
            Me.TabDetails.Name = "TabDetails"
            Me.TabDetails.Size = New System.Drawing.Size(372, 451)
            Me.TabDetails.TabIndex = 0
            Me.TabDetails.Title = "Details"
            '
            'PnlSendAlert
            '
            Me.PnlSendAlert.Controls.Add(Me.TxtRemainingPercentage)
            Me.PnlSendAlert.Controls.Add(Me.RadAlertPercentage)
            Me.PnlSendAlert.Controls.Add(Me.Label3)
            Me.PnlSendAlert.Controls.Add(Me.TxtRemainingMB)
            Me.PnlSendAlert.Controls.Add(Me.RadAlertSize)
            Me.PnlSendAlert.Controls.Add(Me.Label2)
            Me.PnlSendAlert.Location = New System.Drawing.Point(20, 52)
            Me.PnlSendAlert.Name = "PnlSendAlert"
            Me.PnlSendAlert.Size = New System.Drawing.Size(348, 52)
            Me.PnlSendAlert.TabIndex = 6
            '
            'TxtRemainingPercentage
            '
            Me.TxtRemainingPercentage.Location = New System.Drawing.Point(216, 20)
            Me.TxtRemainingPercentage.Name = "TxtRemainingPercentage"
            Me.TxtRemainingPercentage.Size = New System.Drawing.Size(64, 21)
            Me.TxtRemainingPercentage.TabIndex = 6
            Me.TxtRemainingPercentage.Text = ""
            Me.TxtRemainingPercentage.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
            '
            'RadAlertPercentage
            '
            Me.RadAlertPercentage.Location = New System.Drawing.Point(4, 20)
            Me.RadAlertPercentage.Name = "RadAlertPercentage"
            Me.RadAlertPercentage.Size = New System.Drawing.Size(220, 24)
            Me.RadAlertPercentage.TabIndex = 5
            Me.RadAlertPercentage.Text = "When the remaining space drops below"
            '
            'Label3
            '
            Me.Label3.Location = New System.Drawing.Point(284, 20)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(28, 23)
            Me.Label3.TabIndex = 7
            Me.Label3.Text = "%"
            Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'TxtRemainingMB
            '
            Me.TxtRemainingMB.Location = New System.Drawing.Point(216, 0)
            Me.TxtRemainingMB.Name = "TxtRemainingMB"
            Me.TxtRemainingMB.Size = New System.Drawing.Size(64, 21)
            Me.TxtRemainingMB.TabIndex = 3
            Me.TxtRemainingMB.Text = ""
            Me.TxtRemainingMB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
            '
            'RadAlertSize
            '
            Me.RadAlertSize.Location = New System.Drawing.Point(4, 0)
            Me.RadAlertSize.Name = "RadAlertSize"
            Me.RadAlertSize.Size = New System.Drawing.Size(220, 24)
            Me.RadAlertSize.TabIndex = 0
            Me.RadAlertSize.Text = "When the remaining space drops below"
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(284, 0)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(28, 23)
            Me.Label2.TabIndex = 4
            Me.Label2.Text = "MB"
            Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'DrpDrives
            '
            Me.DrpDrives.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.DrpDrives.Location = New System.Drawing.Point(48, 4)
            Me.DrpDrives.Name = "DrpDrives"
            Me.DrpDrives.Size = New System.Drawing.Size(320, 21)
            Me.DrpDrives.TabIndex = 5
            '
            'ChkSendAlert
            '
            Me.ChkSendAlert.Location = New System.Drawing.Point(8, 32)
            Me.ChkSendAlert.Name = "ChkSendAlert"
            Me.ChkSendAlert.Size = New System.Drawing.Size(348, 24)
            Me.ChkSendAlert.TabIndex = 2
            Me.ChkSendAlert.Text = "Send an alert (if specified in the Notifications tab)"
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(8, 8)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(44, 23)
            Me.Label1.TabIndex = 0
            Me.Label1.Text = "Drive"
            '
            'SettingsControl
            '
            Me.Controls.Add(Me.TabControl1)
            Me.Name = "SettingsControl"
            Me.Size = New System.Drawing.Size(380, 484)
            Me.TabDetails.ResumeLayout(False)
            Me.PnlSendAlert.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class

End Namespace
