Partial Class TraceForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TxtTrace2 As SydaRa.IO.Trace.TraceTextBox
    Friend WithEvents BtnClose As GrayScaleButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TraceForm))
        Me.TxtTrace2 = New SydaRa.IO.Trace.TraceTextBox()
        Me.BtnClose = New DataTransportAgent.GrayScaleButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'TxtTrace2
        '
        Me.TxtTrace2.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right
        Me.TxtTrace2.BackColor = System.Drawing.Color.Black
        Me.TxtTrace2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtTrace2.ColorError = System.Drawing.Color.Red
        Me.TxtTrace2.ColorGeneral = System.Drawing.Color.GreenYellow
        Me.TxtTrace2.ColorInfo = System.Drawing.Color.WhiteSmoke
        Me.TxtTrace2.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtTrace2.Location = New System.Drawing.Point(8, 8)
        Me.TxtTrace2.Name = "TxtTrace2"
        Me.TxtTrace2.ReadOnly = True
        Me.TxtTrace2.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.TxtTrace2.Size = New System.Drawing.Size(308, 132)
        Me.TxtTrace2.TabIndex = 10
        Me.TxtTrace2.Text = ""
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.BtnClose.Border = False
        Me.BtnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnClose.Image = CType(resources.GetObject("BtnClose.Image"), System.Drawing.Image)
        Me.BtnClose.IsSelected = False
        Me.BtnClose.Location = New System.Drawing.Point(300, 8)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(17, 17)
        Me.BtnClose.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.BtnClose, "Close")
        '
        'TraceForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(324, 148)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.TxtTrace2)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "TraceForm"
        Me.Text = "Data Transport Agent"
        Me.ResumeLayout(False)

    End Sub

End Class
