Namespace Compression
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CompressionSettingsControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
        Me.Label14 = New System.Windows.Forms.Label
        Me.DrpTimestamp = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.DrpCompressionLevel = New System.Windows.Forms.ComboBox
        Me.TxtCompressedFileName = New System.Windows.Forms.TextBox
        Me.ChkZip = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.DrpFullCopy = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(16, 112)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(64, 23)
        Me.Label14.TabIndex = 31
        Me.Label14.Text = "Time stamp"
        '
        'DrpTimestamp
        '
        Me.DrpTimestamp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpTimestamp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpTimestamp.Location = New System.Drawing.Point(80, 112)
        Me.DrpTimestamp.Name = "DrpTimestamp"
        Me.DrpTimestamp.Size = New System.Drawing.Size(328, 21)
        Me.DrpTimestamp.TabIndex = 30
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(392, 32)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "The system can automatically time stamp your compressed files, allowing you to kee" & _
            "p a record of your changes, instead of overwriting the previous zip"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 56)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(56, 23)
        Me.Label8.TabIndex = 28
        Me.Label8.Text = "Level"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 32)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 23)
        Me.Label7.TabIndex = 27
        Me.Label7.Text = "File name"
        '
        'DrpCompressionLevel
        '
        Me.DrpCompressionLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpCompressionLevel.Location = New System.Drawing.Point(80, 56)
        Me.DrpCompressionLevel.Name = "DrpCompressionLevel"
        Me.DrpCompressionLevel.Size = New System.Drawing.Size(176, 21)
        Me.DrpCompressionLevel.TabIndex = 26
        '
        'TxtCompressedFileName
        '
        Me.TxtCompressedFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtCompressedFileName.Location = New System.Drawing.Point(80, 32)
        Me.TxtCompressedFileName.Name = "TxtCompressedFileName"
        Me.TxtCompressedFileName.Size = New System.Drawing.Size(328, 20)
        Me.TxtCompressedFileName.TabIndex = 25
        '
        'ChkZip
        '
        Me.ChkZip.Location = New System.Drawing.Point(0, 8)
        Me.ChkZip.Name = "ChkZip"
        Me.ChkZip.Size = New System.Drawing.Size(400, 24)
        Me.ChkZip.TabIndex = 24
        Me.ChkZip.Text = "Compress files (Winzip)"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 136)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 23)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Full copy"
        '
        'DrpFullCopy
        '
        Me.DrpFullCopy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpFullCopy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpFullCopy.Items.AddRange(New Object() {"Copy all files into each archive", "Copy only changed files into each archive"})
        Me.DrpFullCopy.Location = New System.Drawing.Point(80, 136)
        Me.DrpFullCopy.Name = "DrpFullCopy"
        Me.DrpFullCopy.Size = New System.Drawing.Size(328, 21)
        Me.DrpFullCopy.TabIndex = 32
        '
        'CompressionSettingsControl
        '
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DrpFullCopy)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.DrpTimestamp)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.DrpCompressionLevel)
        Me.Controls.Add(Me.TxtCompressedFileName)
        Me.Controls.Add(Me.ChkZip)
        Me.Name = "CompressionSettingsControl"
        Me.Size = New System.Drawing.Size(416, 168)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents DrpTimestamp As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents DrpCompressionLevel As System.Windows.Forms.ComboBox
    Friend WithEvents TxtCompressedFileName As System.Windows.Forms.TextBox
    Friend WithEvents ChkZip As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DrpFullCopy As System.Windows.Forms.ComboBox
End Class
End Namespace
