Partial Class PopupForm
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents BtnClose As GrayScaleButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents WebBrowser As AxSHDocVw.AxWebBrowser
    Friend WithEvents LblHeading As System.Windows.Forms.Label
    Friend WithEvents ChkOkay As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PopupForm))
        Me.BtnClose = New GrayScaleButton
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.WebBrowser = New AxSHDocVw.AxWebBrowser
        Me.LblHeading = New System.Windows.Forms.Label
        Me.ChkOkay = New System.Windows.Forms.CheckBox
        CType(Me.WebBrowser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.BtnClose.Border = False
        Me.BtnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnClose.Image = CType(resources.GetObject("BtnClose.Image"), System.Drawing.Image)
        Me.BtnClose.IsSelected = False
        Me.BtnClose.Location = New System.Drawing.Point(232, 8)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(17, 17)
        Me.BtnClose.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.BtnClose, "Close")
        '
        'WebBrowser
        '
        Me.WebBrowser.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.WebBrowser.Enabled = True
        Me.WebBrowser.Location = New System.Drawing.Point(8, 32)
        Me.WebBrowser.OcxState = CType(resources.GetObject("WebBrowser.OcxState"), System.Windows.Forms.AxHost.State)
        Me.WebBrowser.Size = New System.Drawing.Size(240, 236)
        Me.WebBrowser.TabIndex = 12
        '
        'LblHeading
        '
        Me.LblHeading.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.LblHeading.BackColor = System.Drawing.Color.Transparent
        Me.LblHeading.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHeading.Location = New System.Drawing.Point(8, 8)
        Me.LblHeading.Name = "LblHeading"
        Me.LblHeading.Size = New System.Drawing.Size(260, 24)
        Me.LblHeading.TabIndex = 13
        Me.LblHeading.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ChkOkay
        '
        Me.ChkOkay.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.ChkOkay.BackColor = System.Drawing.Color.Transparent
        Me.ChkOkay.Location = New System.Drawing.Point(8, 268)
        Me.ChkOkay.Name = "ChkOkay"
        Me.ChkOkay.Size = New System.Drawing.Size(240, 28)
        Me.ChkOkay.TabIndex = 14
        Me.ChkOkay.Text = "Hide this alert until the data changes again"
        '
        'PopupForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(256, 296)
        Me.Controls.Add(Me.WebBrowser)
        Me.Controls.Add(Me.ChkOkay)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.LblHeading)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "PopupForm"
        Me.ShowInTaskbar = False
        Me.Text = "Data Transport Agent"
        Me.TopMost = True
        CType(Me.WebBrowser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
