Namespace synchronizeDatabase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditDatabaseMappingForm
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DrpTables As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LstColumns As System.Windows.Forms.ListView
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ColName As System.Windows.Forms.ColumnHeader
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtWhere As System.Windows.Forms.TextBox
    Friend WithEvents DrpPrimary1 As System.Windows.Forms.ComboBox
    Friend WithEvents DrpPrimaryType1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DrpPrimaryType2 As System.Windows.Forms.ComboBox
    Friend WithEvents DrpPrimary2 As System.Windows.Forms.ComboBox
    Friend WithEvents DrpPrimaryType3 As System.Windows.Forms.ComboBox
    Friend WithEvents DrpPrimary3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TxtTable As System.Windows.Forms.TextBox
    Friend WithEvents TxtColumns As System.Windows.Forms.TextBox
    Friend WithEvents TxtPrimary1 As System.Windows.Forms.TextBox
    Friend WithEvents TxtPrimary2 As System.Windows.Forms.TextBox
    Friend WithEvents TxtPrimary3 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(EditDatabaseMappingForm))
        Me.Label1 = New System.Windows.Forms.Label
        Me.DrpTables = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.LstColumns = New System.Windows.Forms.ListView
        Me.ColName = New System.Windows.Forms.ColumnHeader
        Me.BtnClose = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.DrpPrimary1 = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.DrpPrimaryType3 = New System.Windows.Forms.ComboBox
        Me.DrpPrimary3 = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.DrpPrimaryType2 = New System.Windows.Forms.ComboBox
        Me.DrpPrimary2 = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.DrpPrimaryType1 = New System.Windows.Forms.ComboBox
        Me.TxtPrimary1 = New System.Windows.Forms.TextBox
        Me.TxtPrimary2 = New System.Windows.Forms.TextBox
        Me.TxtPrimary3 = New System.Windows.Forms.TextBox
        Me.BtnSave = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TxtWhere = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TxtTable = New System.Windows.Forms.TextBox
        Me.TxtColumns = New System.Windows.Forms.TextBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 76)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Table"
        '
        'DrpTables
        '
        Me.DrpTables.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpTables.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpTables.Location = New System.Drawing.Point(92, 72)
        Me.DrpTables.Name = "DrpTables"
        Me.DrpTables.Size = New System.Drawing.Size(272, 21)
        Me.DrpTables.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 100)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 23)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Columns"
        '
        'LstColumns
        '
        Me.LstColumns.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LstColumns.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColName})
        Me.LstColumns.FullRowSelect = True
        Me.LstColumns.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LstColumns.HideSelection = False
        Me.LstColumns.Location = New System.Drawing.Point(92, 100)
        Me.LstColumns.Name = "LstColumns"
        Me.LstColumns.Size = New System.Drawing.Size(272, 124)
        Me.LstColumns.TabIndex = 1
        Me.LstColumns.View = System.Windows.Forms.View.Details
        '
        'ColName
        '
        Me.ColName.Text = "Name"
        Me.ColName.Width = 255
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnClose.Location = New System.Drawing.Point(288, 468)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.TabIndex = 3
        Me.BtnClose.Text = "Close"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(4, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(352, 44)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Please indicate the columns which uniquely identify your records (primary key). T" & _
            "he column type must be specified in order to dynamically create SQL later"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(4, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(84, 24)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Column one"
        '
        'DrpPrimary1
        '
        Me.DrpPrimary1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpPrimary1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpPrimary1.Location = New System.Drawing.Point(92, 73)
        Me.DrpPrimary1.Name = "DrpPrimary1"
        Me.DrpPrimary1.Size = New System.Drawing.Size(128, 21)
        Me.DrpPrimary1.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.DrpPrimaryType3)
        Me.GroupBox1.Controls.Add(Me.DrpPrimary3)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.DrpPrimaryType2)
        Me.GroupBox1.Controls.Add(Me.DrpPrimary2)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.DrpPrimaryType1)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.DrpPrimary1)
        Me.GroupBox1.Controls.Add(Me.TxtPrimary1)
        Me.GroupBox1.Controls.Add(Me.TxtPrimary2)
        Me.GroupBox1.Controls.Add(Me.TxtPrimary3)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 316)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(360, 148)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Unique Identifier"
        '
        'DrpPrimaryType3
        '
        Me.DrpPrimaryType3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpPrimaryType3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpPrimaryType3.Location = New System.Drawing.Point(220, 120)
        Me.DrpPrimaryType3.Name = "DrpPrimaryType3"
        Me.DrpPrimaryType3.Size = New System.Drawing.Size(132, 21)
        Me.DrpPrimaryType3.TabIndex = 6
        '
        'DrpPrimary3
        '
        Me.DrpPrimary3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpPrimary3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpPrimary3.Location = New System.Drawing.Point(92, 120)
        Me.DrpPrimary3.Name = "DrpPrimary3"
        Me.DrpPrimary3.Size = New System.Drawing.Size(128, 21)
        Me.DrpPrimary3.TabIndex = 5
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(4, 120)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(84, 24)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Column three"
        '
        'DrpPrimaryType2
        '
        Me.DrpPrimaryType2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpPrimaryType2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpPrimaryType2.Location = New System.Drawing.Point(220, 96)
        Me.DrpPrimaryType2.Name = "DrpPrimaryType2"
        Me.DrpPrimaryType2.Size = New System.Drawing.Size(132, 21)
        Me.DrpPrimaryType2.TabIndex = 4
        '
        'DrpPrimary2
        '
        Me.DrpPrimary2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpPrimary2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpPrimary2.Location = New System.Drawing.Point(92, 96)
        Me.DrpPrimary2.Name = "DrpPrimary2"
        Me.DrpPrimary2.Size = New System.Drawing.Size(128, 21)
        Me.DrpPrimary2.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(4, 96)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(84, 24)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Column two"
        '
        'DrpPrimaryType1
        '
        Me.DrpPrimaryType1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpPrimaryType1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpPrimaryType1.Location = New System.Drawing.Point(220, 73)
        Me.DrpPrimaryType1.Name = "DrpPrimaryType1"
        Me.DrpPrimaryType1.Size = New System.Drawing.Size(132, 21)
        Me.DrpPrimaryType1.TabIndex = 2
        '
        'TxtPrimary1
        '
        Me.TxtPrimary1.Location = New System.Drawing.Point(92, 72)
        Me.TxtPrimary1.Name = "TxtPrimary1"
        Me.TxtPrimary1.Size = New System.Drawing.Size(128, 21)
        Me.TxtPrimary1.TabIndex = 1
        Me.TxtPrimary1.Text = ""
        '
        'TxtPrimary2
        '
        Me.TxtPrimary2.Location = New System.Drawing.Point(92, 96)
        Me.TxtPrimary2.Name = "TxtPrimary2"
        Me.TxtPrimary2.Size = New System.Drawing.Size(128, 21)
        Me.TxtPrimary2.TabIndex = 3
        Me.TxtPrimary2.Text = ""
        '
        'TxtPrimary3
        '
        Me.TxtPrimary3.Location = New System.Drawing.Point(92, 120)
        Me.TxtPrimary3.Name = "TxtPrimary3"
        Me.TxtPrimary3.Size = New System.Drawing.Size(128, 21)
        Me.TxtPrimary3.TabIndex = 5
        Me.TxtPrimary3.Text = ""
        '
        'BtnSave
        '
        Me.BtnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSave.Location = New System.Drawing.Point(208, 468)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.TabIndex = 2
        Me.BtnSave.Text = "Save"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.TxtWhere)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 232)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(360, 80)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Filter"
        '
        'TxtWhere
        '
        Me.TxtWhere.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtWhere.Location = New System.Drawing.Point(8, 52)
        Me.TxtWhere.Name = "TxtWhere"
        Me.TxtWhere.Size = New System.Drawing.Size(344, 21)
        Me.TxtWhere.TabIndex = 1
        Me.TxtWhere.Text = ""
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(6, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(352, 28)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Enter an optional SQL-formatted WHERE clause to assist in filtering the records f" & _
            "rom this table"
        '
        'TxtTable
        '
        Me.TxtTable.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtTable.Location = New System.Drawing.Point(92, 72)
        Me.TxtTable.Name = "TxtTable"
        Me.TxtTable.Size = New System.Drawing.Size(272, 21)
        Me.TxtTable.TabIndex = 0
        Me.TxtTable.Text = ""
        '
        'TxtColumns
        '
        Me.TxtColumns.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtColumns.Location = New System.Drawing.Point(92, 100)
        Me.TxtColumns.Multiline = True
        Me.TxtColumns.Name = "TxtColumns"
        Me.TxtColumns.Size = New System.Drawing.Size(272, 124)
        Me.TxtColumns.TabIndex = 1
        Me.TxtColumns.Text = ""
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(376, 66)
        Me.PictureBox1.TabIndex = 11
        Me.PictureBox1.TabStop = False
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(76, 36)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(288, 23)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Please specify the data you wish to upload"
        '
        'EditDatabaseMappingForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(376, 493)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BtnSave)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtColumns)
        Me.Controls.Add(Me.LstColumns)
        Me.Controls.Add(Me.TxtTable)
        Me.Controls.Add(Me.DrpTables)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "EditDatabaseMappingForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Database Mapping"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
