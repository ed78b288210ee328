Namespace TransferInterface.SettingsControls
	Partial Class FileDetailsControl
		Inherits SettingsControlBase

		'Component overrides dispose to clean up the component list.
		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		'Required by the Windows Form Designer
		Private components As System.ComponentModel.IContainer

		Friend WithEvents PnlServerDetails As System.Windows.Forms.Panel
		Friend WithEvents Label7 As System.Windows.Forms.Label
		Friend WithEvents TxtDirectory As System.Windows.Forms.TextBox
		Friend WithEvents BtnBrowseDir As System.Windows.Forms.Button

		'NOTE: The following procedure is required by the Windows Form Designer
		'It can be modified using the Windows Form Designer.  
		'Do not modify it using the code editor.
		<System.Diagnostics.DebuggerStepThrough()> _
		Private Sub InitializeComponent()
            Me.PnlServerDetails = New System.Windows.Forms.Panel
            Me.BtnBrowseDir = New System.Windows.Forms.Button
            Me.TxtDirectory = New System.Windows.Forms.TextBox
            Me.Label7 = New System.Windows.Forms.Label
            Me.PnlServerDetails.SuspendLayout()
            Me.SuspendLayout()
            '
            'PnlServerDetails
            '
            Me.PnlServerDetails.Controls.Add(Me.BtnBrowseDir)
            Me.PnlServerDetails.Controls.Add(Me.TxtDirectory)
            Me.PnlServerDetails.Controls.Add(Me.Label7)
            Me.PnlServerDetails.Location = New System.Drawing.Point(0, -4)
            Me.PnlServerDetails.Name = "PnlServerDetails"
            Me.PnlServerDetails.Size = New System.Drawing.Size(404, 92)
            Me.PnlServerDetails.TabIndex = 31
            '
            'BtnBrowseDir
            '
            Me.BtnBrowseDir.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.BtnBrowseDir.Location = New System.Drawing.Point(376, 8)
            Me.BtnBrowseDir.Name = "BtnBrowseDir"
            Me.BtnBrowseDir.Size = New System.Drawing.Size(24, 23)
            Me.BtnBrowseDir.TabIndex = 27
            Me.BtnBrowseDir.Text = "..."
            '
            'TxtDirectory
            '
            Me.TxtDirectory.Location = New System.Drawing.Point(96, 8)
            Me.TxtDirectory.Name = "TxtDirectory"
            Me.TxtDirectory.Size = New System.Drawing.Size(276, 20)
            Me.TxtDirectory.TabIndex = 0
            '
            'Label7
            '
            Me.Label7.Location = New System.Drawing.Point(4, 8)
            Me.Label7.Name = "Label7"
            Me.Label7.Size = New System.Drawing.Size(80, 23)
            Me.Label7.TabIndex = 23
            Me.Label7.Text = "Directory"
            Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'FileDetailsControl
            '
            Me.Controls.Add(Me.PnlServerDetails)
            Me.Name = "FileDetailsControl"
            Me.Size = New System.Drawing.Size(408, 96)
            Me.PnlServerDetails.ResumeLayout(False)
            Me.PnlServerDetails.PerformLayout()
            Me.ResumeLayout(False)

        End Sub
    End Class
End Namespace
