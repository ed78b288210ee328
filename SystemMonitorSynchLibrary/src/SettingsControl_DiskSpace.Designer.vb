#If Target <> "xp_service" Then
Partial Class SettingsControl_DiskSpace
    Inherits TorteTo.SettingsControlBase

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

    Friend WithEvents TabControl1 As Crownwood.Magic.Controls.TabControl
    Friend WithEvents TabDetails As Crownwood.Magic.Controls.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtDiskLetter As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtMinSpaceGigabytes As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TxtMaxUsedPercent As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ChkUseWMI As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New Crownwood.Magic.Controls.TabControl()
        Me.TabDetails = New Crownwood.Magic.Controls.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtDiskLetter = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtMinSpaceGigabytes = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxtMaxUsedPercent = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ChkUseWMI = New System.Windows.Forms.CheckBox()
        Me.TabDetails.SuspendLayout()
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
        Me.TabControl1.TabIndex = 0
        Me.TabControl1.TabPages.AddRange(New Crownwood.Magic.Controls.TabPage() {Me.TabDetails})
        '
        'TabDetails
        '
        Me.TabDetails.Controls.Add(Me.ChkUseWMI)
        Me.TabDetails.Controls.Add(Me.Label6)
        Me.TabDetails.Controls.Add(Me.TxtMaxUsedPercent)
        Me.TabDetails.Controls.Add(Me.Label5)
        Me.TabDetails.Controls.Add(Me.Label4)
        Me.TabDetails.Controls.Add(Me.TxtMinSpaceGigabytes)
        Me.TabDetails.Controls.Add(Me.Label3)
        Me.TabDetails.Controls.Add(Me.Label2)
        Me.TabDetails.Controls.Add(Me.TxtDiskLetter)
        Me.TabDetails.Controls.Add(Me.Label1)
        Me.TabDetails.Location = New System.Drawing.Point(0, 0)
        Me.TabDetails.Name = "TabDetails"
        Me.TabDetails.Size = New System.Drawing.Size(372, 451)
        Me.TabDetails.TabIndex = 0
        Me.TabDetails.Title = "Details"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Drive letter"
        '
        'TxtDiskLetter
        '
        Me.TxtDiskLetter.Location = New System.Drawing.Point(216, 4)
        Me.TxtDiskLetter.MaxLength = 2
        Me.TxtDiskLetter.Name = "TxtDiskLetter"
        Me.TxtDiskLetter.Size = New System.Drawing.Size(64, 21)
        Me.TxtDiskLetter.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(284, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 23)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "(blank for all)"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(200, 23)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Alert when the free space is at or below"
        '
        'TxtMinSpaceGigabytes
        '
        Me.TxtMinSpaceGigabytes.Location = New System.Drawing.Point(216, 32)
        Me.TxtMinSpaceGigabytes.Name = "TxtMinSpaceGigabytes"
        Me.TxtMinSpaceGigabytes.Size = New System.Drawing.Size(64, 21)
        Me.TxtMinSpaceGigabytes.TabIndex = 4
        Me.TxtMinSpaceGigabytes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(284, 36)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(28, 23)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "GB"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(200, 23)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Alert when the used space reaches"
        '
        'TxtMaxUsedPercent
        '
        Me.TxtMaxUsedPercent.Location = New System.Drawing.Point(216, 60)
        Me.TxtMaxUsedPercent.Name = "TxtMaxUsedPercent"
        Me.TxtMaxUsedPercent.Size = New System.Drawing.Size(64, 21)
        Me.TxtMaxUsedPercent.TabIndex = 7
        Me.TxtMaxUsedPercent.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(284, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(28, 23)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "%"
        '
        'ChkUseWMI
        '
        Me.ChkUseWMI.Location = New System.Drawing.Point(8, 92)
        Me.ChkUseWMI.Name = "ChkUseWMI"
        Me.ChkUseWMI.Size = New System.Drawing.Size(348, 24)
        Me.ChkUseWMI.TabIndex = 9
        Me.ChkUseWMI.Text = "Read the disks through WMI"
        '
        'SettingsControl_DiskSpace
        '
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "SettingsControl_DiskSpace"
        Me.Size = New System.Drawing.Size(380, 484)
        Me.TabDetails.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
#End If
