Namespace QueryDatabase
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

    Friend WithEvents TabControl1 As Crownwood.Magic.Controls.TabControl
    Friend WithEvents TabConnection As Crownwood.Magic.Controls.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtSqlConn As System.Windows.Forms.TextBox
    Friend WithEvents TabSQL As Crownwood.Magic.Controls.TabPage
    Friend WithEvents TxtSQL As System.Windows.Forms.RichTextBox
    Friend WithEvents BtnExecute As System.Windows.Forms.Button
    Friend WithEvents DrpDatabaseType As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtTimeout As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControl1 = New Crownwood.Magic.Controls.TabControl()
        Me.TabConnection = New Crownwood.Magic.Controls.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtTimeout = New System.Windows.Forms.TextBox()
        Me.DrpDatabaseType = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxtSqlConn = New System.Windows.Forms.TextBox()
        Me.TabSQL = New Crownwood.Magic.Controls.TabPage()
        Me.BtnExecute = New System.Windows.Forms.Button()
        Me.TxtSQL = New System.Windows.Forms.RichTextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TabConnection.SuspendLayout()
        Me.TabSQL.SuspendLayout()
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
        Me.TabControl1.SelectedTab = Me.TabConnection
        Me.TabControl1.Size = New System.Drawing.Size(452, 226)
        Me.TabControl1.TabIndex = 22
        Me.TabControl1.TabPages.AddRange(New Crownwood.Magic.Controls.TabPage() {Me.TabConnection, Me.TabSQL})
        '
        'TabConnection
        '
        Me.TabConnection.Controls.Add(Me.Label3)
        Me.TabConnection.Controls.Add(Me.TxtTimeout)
        Me.TabConnection.Controls.Add(Me.DrpDatabaseType)
        Me.TabConnection.Controls.Add(Me.Label1)
        Me.TabConnection.Controls.Add(Me.Label2)
        Me.TabConnection.Controls.Add(Me.TxtSqlConn)
        Me.TabConnection.Location = New System.Drawing.Point(0, 0)
        Me.TabConnection.Name = "TabConnection"
        Me.TabConnection.Size = New System.Drawing.Size(452, 201)
        Me.TabConnection.TabIndex = 0
        Me.TabConnection.Title = "Connection"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 128)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(283, 15)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Time out (seconds). Use zero to indicate no time out"
        '
        'TxtTimeout
        '
        Me.TxtTimeout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TxtTimeout.Location = New System.Drawing.Point(11, 148)
        Me.TxtTimeout.Name = "TxtTimeout"
        Me.TxtTimeout.Size = New System.Drawing.Size(66, 23)
        Me.TxtTimeout.TabIndex = 7
        Me.TxtTimeout.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DrpDatabaseType
        '
        Me.DrpDatabaseType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.DrpDatabaseType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpDatabaseType.FormattingEnabled = True
        Me.DrpDatabaseType.Location = New System.Drawing.Point(11, 29)
        Me.DrpDatabaseType.Name = "DrpDatabaseType"
        Me.DrpDatabaseType.Size = New System.Drawing.Size(437, 23)
        Me.DrpDatabaseType.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 15)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Database Type"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Connection String"
        '
        'TxtSqlConn
        '
        Me.TxtSqlConn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TxtSqlConn.Location = New System.Drawing.Point(11, 90)
        Me.TxtSqlConn.Name = "TxtSqlConn"
        Me.TxtSqlConn.Size = New System.Drawing.Size(437, 23)
        Me.TxtSqlConn.TabIndex = 3
        '
        'TabSQL
        '
        Me.TabSQL.Controls.Add(Me.BtnExecute)
        Me.TabSQL.Controls.Add(Me.TxtSQL)
        Me.TabSQL.Location = New System.Drawing.Point(0, 0)
        Me.TabSQL.Name = "TabSQL"
        Me.TabSQL.Selected = False
        Me.TabSQL.Size = New System.Drawing.Size(452, 201)
        Me.TabSQL.TabIndex = 1
        Me.TabSQL.Title = "SQL"
        '
        'BtnExecute
        '
        Me.BtnExecute.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnExecute.Location = New System.Drawing.Point(374, 175)
        Me.BtnExecute.Name = "BtnExecute"
        Me.BtnExecute.Size = New System.Drawing.Size(75, 23)
        Me.BtnExecute.TabIndex = 1
        Me.BtnExecute.Text = "SQL Editor"
        Me.BtnExecute.UseVisualStyleBackColor = True
        '
        'TxtSQL
        '
        Me.TxtSQL.AcceptsTab = True
        Me.TxtSQL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TxtSQL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtSQL.Location = New System.Drawing.Point(3, 3)
        Me.TxtSQL.Name = "TxtSQL"
        Me.TxtSQL.Size = New System.Drawing.Size(446, 170)
        Me.TxtSQL.TabIndex = 0
        Me.TxtSQL.Text = ""
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(220, 66)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(68, 20)
        Me.TextBox1.TabIndex = 9
        '
        'TextBox2
        '
        Me.TextBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TextBox2.Location = New System.Drawing.Point(11, 148)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(66, 20)
        Me.TextBox2.TabIndex = 7
        Me.TextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SettingsControl
        '
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "SettingsControl"
        Me.Size = New System.Drawing.Size(464, 233)
        Me.TabConnection.ResumeLayout(False)
        Me.TabConnection.PerformLayout()
        Me.TabSQL.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
