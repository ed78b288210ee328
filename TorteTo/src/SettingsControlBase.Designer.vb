Partial Class SettingsControlBase
    Inherits System.Windows.Forms.UserControl

    Private Sub InitializeComponent()
        '
        'SettingsControlBase
        '
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.Name = "SettingsControlBase"

    End Sub
End Class
