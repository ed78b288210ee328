Imports TorteTo.TransferInterface.ServiceTypes
Namespace TransferInterface.SettingsControls
Partial Class TransferDetailsControl
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose([disposing] As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DrpServerType As System.Windows.Forms.ComboBox
    Friend WithEvents FTPDetails As TorteTo.TransferInterface.SettingsControls.FTPDetailsControl
    Friend WithEvents HttpDetails As TorteTo.TransferInterface.SettingsControls.HttpDetailsControl
    Friend WithEvents TxtBatchSize As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FileDetails As TorteTo.TransferInterface.SettingsControls.FileDetailsControl
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.DrpServerType = New System.Windows.Forms.ComboBox
        Me.FTPDetails = New TorteTo.TransferInterface.SettingsControls.FTPDetailsControl
        Me.HttpDetails = New TorteTo.TransferInterface.SettingsControls.HttpDetailsControl
        Me.TxtBatchSize = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.FileDetails = New TorteTo.TransferInterface.SettingsControls.FileDetailsControl
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 23)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Service Type"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DrpServerType
        '
        Me.DrpServerType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpServerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpServerType.Location = New System.Drawing.Point(96, 0)
        Me.DrpServerType.Name = "DrpServerType"
        Me.DrpServerType.Size = New System.Drawing.Size(304, 21)
        Me.DrpServerType.TabIndex = 0
        '
        'FTPDetails
        '
        Me.FTPDetails.Location = New System.Drawing.Point(0, 24)
        Me.FTPDetails.Name = "FTPDetails"
        Me.FTPDetails.Size = New System.Drawing.Size(400, 112)
        Me.FTPDetails.TabIndex = 2
        '
        'HttpDetails
        '
        Me.HttpDetails.Location = New System.Drawing.Point(0, 32)
        Me.HttpDetails.Name = "HttpDetails"
        Me.HttpDetails.Size = New System.Drawing.Size(400, 88)
        Me.HttpDetails.TabIndex = 1
        '
        'TxtBatchSize
        '
        Me.TxtBatchSize.Location = New System.Drawing.Point(234, 132)
        Me.TxtBatchSize.Name = "TxtBatchSize"
        Me.TxtBatchSize.Size = New System.Drawing.Size(48, 20)
        Me.TxtBatchSize.TabIndex = 3
        Me.TxtBatchSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 132)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(248, 23)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "Number of records per uploaded consignment"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FileDetails
        '
        Me.FileDetails.Location = New System.Drawing.Point(0, 24)
        Me.FileDetails.Name = "FileDetails"
        Me.FileDetails.Size = New System.Drawing.Size(408, 108)
        Me.FileDetails.TabIndex = 35
        '
        'TransferDetailsControl
        '
        Me.Controls.Add(Me.FileDetails)
        Me.Controls.Add(Me.TxtBatchSize)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DrpServerType)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.FTPDetails)
        Me.Controls.Add(Me.HttpDetails)
        Me.Name = "TransferDetailsControl"
        Me.Size = New System.Drawing.Size(404, 158)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
