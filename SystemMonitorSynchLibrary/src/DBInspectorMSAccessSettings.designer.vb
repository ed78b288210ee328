Partial Class DBInspectorMSAccessSettings
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Public WithEvents TxtWorkgroup As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents BtnBrowseSourceWorkgroup As System.Windows.Forms.Button
    Public WithEvents TxtAccess As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents BtnBrowseSourceAccess As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents TxtUsername As System.Windows.Forms.TextBox
    Public WithEvents TxtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TxtWorkgroup = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.BtnBrowseSourceWorkgroup = New System.Windows.Forms.Button
        Me.TxtAccess = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.BtnBrowseSourceAccess = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.TxtUsername = New System.Windows.Forms.TextBox
        Me.TxtPassword = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'TxtWorkgroup
        '
        Me.TxtWorkgroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtWorkgroup.Location = New System.Drawing.Point(68, 28)
        Me.TxtWorkgroup.Name = "TxtWorkgroup"
        Me.TxtWorkgroup.Size = New System.Drawing.Size(244, 21)
        Me.TxtWorkgroup.TabIndex = 15
        Me.TxtWorkgroup.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(4, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 23)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Workgroup"
        '
        'BtnBrowseSourceWorkgroup
        '
        Me.BtnBrowseSourceWorkgroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBrowseSourceWorkgroup.Location = New System.Drawing.Point(316, 28)
        Me.BtnBrowseSourceWorkgroup.Name = "BtnBrowseSourceWorkgroup"
        Me.BtnBrowseSourceWorkgroup.Size = New System.Drawing.Size(24, 23)
        Me.BtnBrowseSourceWorkgroup.TabIndex = 16
        Me.BtnBrowseSourceWorkgroup.Text = "..."
        '
        'TxtAccess
        '
        Me.TxtAccess.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtAccess.Location = New System.Drawing.Point(68, 4)
        Me.TxtAccess.Name = "TxtAccess"
        Me.TxtAccess.Size = New System.Drawing.Size(244, 21)
        Me.TxtAccess.TabIndex = 12
        Me.TxtAccess.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(4, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 23)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Access File"
        '
        'BtnBrowseSourceAccess
        '
        Me.BtnBrowseSourceAccess.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBrowseSourceAccess.Location = New System.Drawing.Point(316, 4)
        Me.BtnBrowseSourceAccess.Name = "BtnBrowseSourceAccess"
        Me.BtnBrowseSourceAccess.Size = New System.Drawing.Size(24, 23)
        Me.BtnBrowseSourceAccess.TabIndex = 13
        Me.BtnBrowseSourceAccess.Text = "..."
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 23)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Username"
        '
        'TxtUsername
        '
        Me.TxtUsername.Location = New System.Drawing.Point(68, 52)
        Me.TxtUsername.Name = "TxtUsername"
        Me.TxtUsername.Size = New System.Drawing.Size(108, 21)
        Me.TxtUsername.TabIndex = 18
        Me.TxtUsername.Text = ""
        '
        'TxtPassword
        '
        Me.TxtPassword.Location = New System.Drawing.Point(232, 52)
        Me.TxtPassword.Name = "TxtPassword"
        Me.TxtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtPassword.Size = New System.Drawing.Size(108, 21)
        Me.TxtPassword.TabIndex = 20
        Me.TxtPassword.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(176, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 23)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Password"
        '
        'DBInspectorMSAccessSettings
        '
        Me.Controls.Add(Me.TxtPassword)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtUsername)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TxtWorkgroup)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.BtnBrowseSourceWorkgroup)
        Me.Controls.Add(Me.TxtAccess)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.BtnBrowseSourceAccess)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "DBInspectorMSAccessSettings"
        Me.Size = New System.Drawing.Size(344, 76)
        Me.ResumeLayout(False)

    End Sub

End Class
