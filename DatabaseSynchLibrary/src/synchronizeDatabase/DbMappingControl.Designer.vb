Namespace synchronizeDatabase
Partial Class DBMappingControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    Friend WithEvents BtnEdit As System.Windows.Forms.Button
    Friend WithEvents BtnDelete As System.Windows.Forms.Button
    Friend WithEvents LblTable As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.BtnEdit = New System.Windows.Forms.Button
        Me.BtnDelete = New System.Windows.Forms.Button
        Me.LblTable = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'BtnEdit
        '
        Me.BtnEdit.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.BtnEdit.Location = New System.Drawing.Point(256, 4)
        Me.BtnEdit.Name = "BtnEdit"
        Me.BtnEdit.Size = New System.Drawing.Size(52, 22)
        Me.BtnEdit.TabIndex = 6
        Me.BtnEdit.Text = "Edit"
        '
        'BtnDelete
        '
        Me.BtnDelete.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.BtnDelete.Location = New System.Drawing.Point(204, 4)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.Size = New System.Drawing.Size(48, 22)
        Me.BtnDelete.TabIndex = 7
        Me.BtnDelete.Text = "Delete"
        '
        'LblTable
        '
        Me.LblTable.BackColor = System.Drawing.Color.Transparent
        Me.LblTable.Location = New System.Drawing.Point(4, 8)
        Me.LblTable.Name = "LblTable"
        Me.LblTable.Size = New System.Drawing.Size(196, 23)
        Me.LblTable.TabIndex = 0
        Me.LblTable.Text = "Table"
        '
        'DBMappingControl
        '
        Me.Controls.Add(Me.BtnDelete)
        Me.Controls.Add(Me.BtnEdit)
        Me.Controls.Add(Me.LblTable)
        Me.Name = "DBMappingControl"
        Me.Size = New System.Drawing.Size(312, 28)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
