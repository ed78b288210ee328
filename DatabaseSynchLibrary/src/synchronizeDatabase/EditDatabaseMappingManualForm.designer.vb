Namespace synchronizeDatabase
Partial Class EditDatabaseMappingManualForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtWhere As System.Windows.Forms.TextBox
    Friend WithEvents TxtTable As System.Windows.Forms.TextBox
    Friend WithEvents TxtColumns As System.Windows.Forms.TextBox
    Friend WithEvents DrpPrimaryType1 As System.Windows.Forms.ComboBox
    Friend WithEvents TxtPrimary1 As System.Windows.Forms.TextBox
    Friend WithEvents DrpPrimaryType2 As System.Windows.Forms.ComboBox
    Friend WithEvents TxtPrimary2 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DrpPrimaryType3 As System.Windows.Forms.ComboBox
    Friend WithEvents TxtPrimary3 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(EditDatabaseMappingManualForm))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.BtnClose = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.DrpPrimaryType3 = New System.Windows.Forms.ComboBox
        Me.TxtPrimary3 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.DrpPrimaryType2 = New System.Windows.Forms.ComboBox
        Me.TxtPrimary2 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.DrpPrimaryType1 = New System.Windows.Forms.ComboBox
        Me.TxtPrimary1 = New System.Windows.Forms.TextBox
        Me.BtnSave = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TxtWhere = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TxtTable = New System.Windows.Forms.TextBox
        Me.TxtColumns = New System.Windows.Forms.TextBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Table"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 48)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Columns (one per line)"
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnClose.Location = New System.Drawing.Point(292, 396)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.TabIndex = 4
        Me.BtnClose.Text = "Close"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(4, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(352, 28)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Please indicate the columns which uniquely identify your records (primary key).  " & _
            "The type of each column is required to generate SQL later"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(4, 56)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(84, 24)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Column one"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.DrpPrimaryType3)
        Me.GroupBox1.Controls.Add(Me.TxtPrimary3)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.DrpPrimaryType2)
        Me.GroupBox1.Controls.Add(Me.TxtPrimary2)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.DrpPrimaryType1)
        Me.GroupBox1.Controls.Add(Me.TxtPrimary1)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 252)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(364, 140)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Unique Identifier"
        '
        'DrpPrimaryType3
        '
        Me.DrpPrimaryType3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpPrimaryType3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpPrimaryType3.Location = New System.Drawing.Point(236, 113)
        Me.DrpPrimaryType3.Name = "DrpPrimaryType3"
        Me.DrpPrimaryType3.TabIndex = 20
        '
        'TxtPrimary3
        '
        Me.TxtPrimary3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtPrimary3.Location = New System.Drawing.Point(88, 112)
        Me.TxtPrimary3.Name = "TxtPrimary3"
        Me.TxtPrimary3.Size = New System.Drawing.Size(140, 21)
        Me.TxtPrimary3.TabIndex = 19
        Me.TxtPrimary3.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(4, 112)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(84, 24)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Column three"
        '
        'DrpPrimaryType2
        '
        Me.DrpPrimaryType2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpPrimaryType2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpPrimaryType2.Location = New System.Drawing.Point(236, 85)
        Me.DrpPrimaryType2.Name = "DrpPrimaryType2"
        Me.DrpPrimaryType2.TabIndex = 17
        '
        'TxtPrimary2
        '
        Me.TxtPrimary2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtPrimary2.Location = New System.Drawing.Point(88, 85)
        Me.TxtPrimary2.Name = "TxtPrimary2"
        Me.TxtPrimary2.Size = New System.Drawing.Size(140, 21)
        Me.TxtPrimary2.TabIndex = 16
        Me.TxtPrimary2.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(4, 84)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(84, 24)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Column two"
        '
        'DrpPrimaryType1
        '
        Me.DrpPrimaryType1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpPrimaryType1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpPrimaryType1.Location = New System.Drawing.Point(236, 57)
        Me.DrpPrimaryType1.Name = "DrpPrimaryType1"
        Me.DrpPrimaryType1.TabIndex = 14
        '
        'TxtPrimary1
        '
        Me.TxtPrimary1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtPrimary1.Location = New System.Drawing.Point(88, 57)
        Me.TxtPrimary1.Name = "TxtPrimary1"
        Me.TxtPrimary1.Size = New System.Drawing.Size(140, 21)
        Me.TxtPrimary1.TabIndex = 13
        Me.TxtPrimary1.Text = ""
        '
        'BtnSave
        '
        Me.BtnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSave.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnSave.Location = New System.Drawing.Point(212, 396)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.TabIndex = 10
        Me.BtnSave.Text = "Save"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.TxtWhere)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 168)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(364, 80)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Filter"
        '
        'TxtWhere
        '
        Me.TxtWhere.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtWhere.Location = New System.Drawing.Point(8, 52)
        Me.TxtWhere.Name = "TxtWhere"
        Me.TxtWhere.Size = New System.Drawing.Size(348, 21)
        Me.TxtWhere.TabIndex = 8
        Me.TxtWhere.Text = ""
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(6, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(352, 28)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Enter an optional SQL-formatted WHERE clause to assist in filtering the records f" & _
            "rom this table"
        '
        'TxtTable
        '
        Me.TxtTable.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtTable.Location = New System.Drawing.Point(92, 16)
        Me.TxtTable.Name = "TxtTable"
        Me.TxtTable.Size = New System.Drawing.Size(276, 21)
        Me.TxtTable.TabIndex = 12
        Me.TxtTable.Text = ""
        '
        'TxtColumns
        '
        Me.TxtColumns.AcceptsReturn = True
        Me.TxtColumns.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtColumns.Location = New System.Drawing.Point(92, 40)
        Me.TxtColumns.Multiline = True
        Me.TxtColumns.Name = "TxtColumns"
        Me.TxtColumns.Size = New System.Drawing.Size(276, 120)
        Me.TxtColumns.TabIndex = 13
        Me.TxtColumns.Text = ""
        '
        'EditDatabaseMappingManualForm
        '
        Me.AcceptButton = Me.BtnSave
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.BtnClose
        Me.ClientSize = New System.Drawing.Size(380, 425)
        Me.Controls.Add(Me.TxtColumns)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BtnSave)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtTable)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "EditDatabaseMappingManualForm"
        Me.Text = "Edit Database Mapping"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
