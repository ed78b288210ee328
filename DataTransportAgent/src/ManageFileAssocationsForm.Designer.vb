Partial Class ManageFileAssocationsForm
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
    Friend WithEvents txtextension As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btncreate As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtfiletype As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents btnaddopenverb As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtextension = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btncreate = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtfiletype = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.btnaddopenverb = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtextension
        '
        Me.txtextension.Location = New System.Drawing.Point(164, 12)
        Me.txtextension.Name = "txtextension"
        Me.txtextension.TabIndex = 0
        Me.txtextension.Text = ".123"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "extension"
        '
        'btncreate
        '
        Me.btncreate.Location = New System.Drawing.Point(212, 80)
        Me.btncreate.Name = "btncreate"
        Me.btncreate.TabIndex = 2
        Me.btncreate.Text = "create"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "filetype"
        '
        'txtfiletype
        '
        Me.txtfiletype.Location = New System.Drawing.Point(164, 40)
        Me.txtfiletype.Name = "txtfiletype"
        Me.txtfiletype.TabIndex = 3
        Me.txtfiletype.Text = ""
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(208, 124)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(108, 23)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "set description"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(204, 164)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(108, 23)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "set description"
        '
        'btnaddopenverb
        '
        Me.btnaddopenverb.Location = New System.Drawing.Point(204, 200)
        Me.btnaddopenverb.Name = "btnaddopenverb"
        Me.btnaddopenverb.Size = New System.Drawing.Size(108, 23)
        Me.btnaddopenverb.TabIndex = 7
        Me.btnaddopenverb.Text = "set open command"
        '
        'ManageFileAssocationsForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(420, 266)
        Me.Controls.Add(Me.btnaddopenverb)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtfiletype)
        Me.Controls.Add(Me.btncreate)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtextension)
        Me.Name = "ManageFileAssocationsForm"
        Me.Text = "ManageFileAssocationsForm"
        Me.ResumeLayout(False)

    End Sub

End Class
