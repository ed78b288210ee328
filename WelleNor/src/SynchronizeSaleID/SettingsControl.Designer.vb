Namespace SynchronizeSaleID
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsControl
    Inherits TorteTo.SettingsControlBase

    'Component overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtMYOBConn As System.Windows.Forms.TextBox

    Friend WithEvents TabControl1 As Crownwood.Magic.Controls.TabControl
    Friend WithEvents TabConnection As Crownwood.Magic.Controls.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtSqlConn As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtInvoiceSuffix As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TxtInvoicePrefix As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ChkMissingInvoicesAreError As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.TxtMYOBConn = New System.Windows.Forms.TextBox
        Me.TabControl1 = New Crownwood.Magic.Controls.TabControl
        Me.TabConnection = New Crownwood.Magic.Controls.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TxtInvoiceSuffix = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.TxtInvoicePrefix = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TxtSqlConn = New System.Windows.Forms.TextBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.ChkMissingInvoicesAreError = New System.Windows.Forms.CheckBox
        Me.TabConnection.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "MYOB"
        '
        'TxtMYOBConn
        '
        Me.TxtMYOBConn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtMYOBConn.Location = New System.Drawing.Point(68, 4)
        Me.TxtMYOBConn.Name = "TxtMYOBConn"
        Me.TxtMYOBConn.Size = New System.Drawing.Size(380, 23)
        Me.TxtMYOBConn.TabIndex = 1
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.HideTabsMode = Crownwood.Magic.Controls.TabControl.HideTabsModes.ShowAlways
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.SelectedTab = Me.TabConnection
        Me.TabControl1.Size = New System.Drawing.Size(452, 226)
        Me.TabControl1.TabIndex = 22
        Me.TabControl1.TabPages.AddRange(New Crownwood.Magic.Controls.TabPage() {Me.TabConnection})
        '
        'TabConnection
        '
        Me.TabConnection.Controls.Add(Me.ChkMissingInvoicesAreError)
        Me.TabConnection.Controls.Add(Me.GroupBox1)
        Me.TabConnection.Controls.Add(Me.Label2)
        Me.TabConnection.Controls.Add(Me.TxtSqlConn)
        Me.TabConnection.Controls.Add(Me.Label1)
        Me.TabConnection.Controls.Add(Me.TxtMYOBConn)
        Me.TabConnection.Location = New System.Drawing.Point(0, 0)
        Me.TabConnection.Name = "TabConnection"
        Me.TabConnection.Size = New System.Drawing.Size(452, 201)
        Me.TabConnection.TabIndex = 0
        Me.TabConnection.Title = "Connections"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TxtInvoiceSuffix)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.TxtInvoicePrefix)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 85)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(424, 102)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Invoice Numbers"
        '
        'TxtInvoiceSuffix
        '
        Me.TxtInvoiceSuffix.Location = New System.Drawing.Point(220, 73)
        Me.TxtInvoiceSuffix.Name = "TxtInvoiceSuffix"
        Me.TxtInvoiceSuffix.Size = New System.Drawing.Size(68, 23)
        Me.TxtInvoiceSuffix.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(169, 76)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 23)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Suffix"
        '
        'TxtInvoicePrefix
        '
        Me.TxtInvoicePrefix.Location = New System.Drawing.Point(57, 73)
        Me.TxtInvoicePrefix.Name = "TxtInvoicePrefix"
        Me.TxtInvoicePrefix.Size = New System.Drawing.Size(68, 23)
        Me.TxtInvoicePrefix.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(6, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 23)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Prefix"
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(6, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(418, 50)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "The transfer system will automatically create ascending invoice numbers for you, h" & _
            "owever you may also elect to prefix your invoice numbers with a particular code"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 23)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "SQL"
        '
        'TxtSqlConn
        '
        Me.TxtSqlConn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtSqlConn.Location = New System.Drawing.Point(68, 28)
        Me.TxtSqlConn.Name = "TxtSqlConn"
        Me.TxtSqlConn.Size = New System.Drawing.Size(380, 23)
        Me.TxtSqlConn.TabIndex = 3
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(220, 66)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(68, 20)
        Me.TextBox1.TabIndex = 9
        '
        'ChkMissingInvoicesAreError
        '
        Me.ChkMissingInvoicesAreError.AutoSize = True
        Me.ChkMissingInvoicesAreError.Location = New System.Drawing.Point(11, 60)
        Me.ChkMissingInvoicesAreError.Name = "ChkMissingInvoicesAreError"
        Me.ChkMissingInvoicesAreError.Size = New System.Drawing.Size(201, 19)
        Me.ChkMissingInvoicesAreError.TabIndex = 8
        Me.ChkMissingInvoicesAreError.Text = "Treat missing invoices as an error"
        Me.ChkMissingInvoicesAreError.UseVisualStyleBackColor = True
        '
        'SettingsControl
        '
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "SettingsControl"
        Me.Size = New System.Drawing.Size(464, 233)
        Me.TabConnection.ResumeLayout(False)
        Me.TabConnection.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
