Partial Class EditMappingForm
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

    Friend WithEvents TxtSource As System.Windows.Forms.RichTextBox
    Friend WithEvents DGResult As System.Windows.Forms.DataGrid
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtName As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As Crownwood.Magic.Controls.TabControl
    Friend WithEvents TabQuickBooks As Crownwood.Magic.Controls.TabPage
    Friend WithEvents TabPreview As Crownwood.Magic.Controls.TabPage
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents BtnSaveAsTemplate As System.Windows.Forms.Button
    Friend WithEvents GBData As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents DrpTables As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtWhere As System.Windows.Forms.TextBox
    Friend WithEvents GBPrimaryKeys As System.Windows.Forms.GroupBox
    Friend WithEvents DrpPrimaryType3 As System.Windows.Forms.ComboBox
    Friend WithEvents DrpPrimary3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents DrpPrimaryType2 As System.Windows.Forms.ComboBox
    Friend WithEvents DrpPrimary2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DrpPrimaryType1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents DrpPrimary1 As System.Windows.Forms.ComboBox
    Friend WithEvents BtnReloadData As System.Windows.Forms.LinkLabel
    Friend WithEvents TxtResult As System.Windows.Forms.RichTextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DrpCustomFormatter As System.Windows.Forms.ComboBox
    Friend WithEvents DTPQueryMonthlyFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ChkQueryMonthly As System.Windows.Forms.CheckBox
    Friend WithEvents BtnXMLGrid As System.Windows.Forms.LinkLabel
    Friend WithEvents BtnXMLRaw As System.Windows.Forms.LinkLabel

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditMappingForm))
        Me.TxtSource = New System.Windows.Forms.RichTextBox
        Me.DGResult = New System.Windows.Forms.DataGrid
        Me.BtnSave = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.TxtName = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.TabControl1 = New Crownwood.Magic.Controls.TabControl
        Me.TabQuickBooks = New Crownwood.Magic.Controls.TabPage
        Me.DrpCustomFormatter = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.GBData = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.DrpTables = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TxtWhere = New System.Windows.Forms.TextBox
        Me.GBPrimaryKeys = New System.Windows.Forms.GroupBox
        Me.DrpPrimaryType3 = New System.Windows.Forms.ComboBox
        Me.DrpPrimary3 = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.DrpPrimaryType2 = New System.Windows.Forms.ComboBox
        Me.DrpPrimary2 = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.DrpPrimaryType1 = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.DrpPrimary1 = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.DTPQueryMonthlyFrom = New System.Windows.Forms.DateTimePicker
        Me.ChkQueryMonthly = New System.Windows.Forms.CheckBox
        Me.TabPreview = New Crownwood.Magic.Controls.TabPage
        Me.BtnXMLRaw = New System.Windows.Forms.LinkLabel
        Me.BtnXMLGrid = New System.Windows.Forms.LinkLabel
        Me.BtnReloadData = New System.Windows.Forms.LinkLabel
        Me.TxtResult = New System.Windows.Forms.RichTextBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.BtnSaveAsTemplate = New System.Windows.Forms.Button
        CType(Me.DGResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabQuickBooks.SuspendLayout()
        Me.GBData.SuspendLayout()
        Me.GBPrimaryKeys.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPreview.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TxtSource
        '
        Me.TxtSource.AcceptsTab = True
        Me.TxtSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TxtSource.Location = New System.Drawing.Point(96, 36)
        Me.TxtSource.Name = "TxtSource"
        Me.TxtSource.Size = New System.Drawing.Size(252, 284)
        Me.TxtSource.TabIndex = 1
        Me.TxtSource.Text = ""
        '
        'DGResult
        '
        Me.DGResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.DGResult.DataMember = ""
        Me.DGResult.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DGResult.Location = New System.Drawing.Point(8, 8)
        Me.DGResult.Name = "DGResult"
        Me.DGResult.Size = New System.Drawing.Size(712, 316)
        Me.DGResult.TabIndex = 6
        Me.DGResult.Visible = False
        '
        'BtnSave
        '
        Me.BtnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSave.Location = New System.Drawing.Point(576, 460)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(75, 23)
        Me.BtnSave.TabIndex = 1
        Me.BtnSave.Text = "Save"
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(660, 460)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 23)
        Me.BtnCancel.TabIndex = 2
        Me.BtnCancel.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 23)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Name"
        '
        'TxtName
        '
        Me.TxtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtName.Location = New System.Drawing.Point(96, 8)
        Me.TxtName.Name = "TxtName"
        Me.TxtName.Size = New System.Drawing.Size(252, 21)
        Me.TxtName.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 36)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 23)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "QuickBooks XML"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.HideTabsMode = Crownwood.Magic.Controls.TabControl.HideTabsModes.ShowAlways
        Me.TabControl1.Location = New System.Drawing.Point(8, 72)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.SelectedTab = Me.TabQuickBooks
        Me.TabControl1.Size = New System.Drawing.Size(728, 380)
        Me.TabControl1.TabIndex = 1
        Me.TabControl1.TabPages.AddRange(New Crownwood.Magic.Controls.TabPage() {Me.TabQuickBooks, Me.TabPreview})
        '
        'TabQuickBooks
        '
        Me.TabQuickBooks.Controls.Add(Me.DrpCustomFormatter)
        Me.TabQuickBooks.Controls.Add(Me.Label2)
        Me.TabQuickBooks.Controls.Add(Me.GBData)
        Me.TabQuickBooks.Controls.Add(Me.Label1)
        Me.TabQuickBooks.Controls.Add(Me.TxtName)
        Me.TabQuickBooks.Controls.Add(Me.TxtSource)
        Me.TabQuickBooks.Controls.Add(Me.Label8)
        Me.TabQuickBooks.Location = New System.Drawing.Point(0, 0)
        Me.TabQuickBooks.Name = "TabQuickBooks"
        Me.TabQuickBooks.Size = New System.Drawing.Size(728, 355)
        Me.TabQuickBooks.TabIndex = 0
        Me.TabQuickBooks.Title = "Transfer Info"
        '
        'DrpCustomFormatter
        '
        Me.DrpCustomFormatter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpCustomFormatter.DisplayMember = "Text"
        Me.DrpCustomFormatter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpCustomFormatter.ItemHeight = 13
        Me.DrpCustomFormatter.Location = New System.Drawing.Point(96, 324)
        Me.DrpCustomFormatter.Name = "DrpCustomFormatter"
        Me.DrpCustomFormatter.Size = New System.Drawing.Size(256, 21)
        Me.DrpCustomFormatter.TabIndex = 23
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(4, 324)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 23)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Custom Formatter"
        '
        'GBData
        '
        Me.GBData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GBData.Controls.Add(Me.Label9)
        Me.GBData.Controls.Add(Me.DrpTables)
        Me.GBData.Controls.Add(Me.Label3)
        Me.GBData.Controls.Add(Me.TxtWhere)
        Me.GBData.Controls.Add(Me.GBPrimaryKeys)
        Me.GBData.Controls.Add(Me.GroupBox1)
        Me.GBData.Location = New System.Drawing.Point(352, 7)
        Me.GBData.Name = "GBData"
        Me.GBData.Size = New System.Drawing.Size(372, 341)
        Me.GBData.TabIndex = 21
        Me.GBData.TabStop = False
        Me.GBData.Text = "Data to Transfer"
        Me.GBData.Visible = False
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 20)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(44, 23)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "Table"
        '
        'DrpTables
        '
        Me.DrpTables.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpTables.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpTables.ItemHeight = 13
        Me.DrpTables.Location = New System.Drawing.Point(84, 16)
        Me.DrpTables.Name = "DrpTables"
        Me.DrpTables.Size = New System.Drawing.Size(284, 21)
        Me.DrpTables.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(328, 28)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Enter an optional SQL-formatted WHERE clause to assist in filtering the records f" & _
            "rom this table"
        '
        'TxtWhere
        '
        Me.TxtWhere.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtWhere.Location = New System.Drawing.Point(8, 84)
        Me.TxtWhere.Name = "TxtWhere"
        Me.TxtWhere.Size = New System.Drawing.Size(356, 21)
        Me.TxtWhere.TabIndex = 1
        '
        'GBPrimaryKeys
        '
        Me.GBPrimaryKeys.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GBPrimaryKeys.BackColor = System.Drawing.Color.Transparent
        Me.GBPrimaryKeys.Controls.Add(Me.DrpPrimaryType3)
        Me.GBPrimaryKeys.Controls.Add(Me.DrpPrimary3)
        Me.GBPrimaryKeys.Controls.Add(Me.Label7)
        Me.GBPrimaryKeys.Controls.Add(Me.DrpPrimaryType2)
        Me.GBPrimaryKeys.Controls.Add(Me.DrpPrimary2)
        Me.GBPrimaryKeys.Controls.Add(Me.Label6)
        Me.GBPrimaryKeys.Controls.Add(Me.DrpPrimaryType1)
        Me.GBPrimaryKeys.Controls.Add(Me.Label4)
        Me.GBPrimaryKeys.Controls.Add(Me.Label5)
        Me.GBPrimaryKeys.Controls.Add(Me.DrpPrimary1)
        Me.GBPrimaryKeys.Location = New System.Drawing.Point(8, 116)
        Me.GBPrimaryKeys.Name = "GBPrimaryKeys"
        Me.GBPrimaryKeys.Size = New System.Drawing.Size(360, 153)
        Me.GBPrimaryKeys.TabIndex = 15
        Me.GBPrimaryKeys.TabStop = False
        Me.GBPrimaryKeys.Text = "Unique Identifier"
        '
        'DrpPrimaryType3
        '
        Me.DrpPrimaryType3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpPrimaryType3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpPrimaryType3.Location = New System.Drawing.Point(220, 122)
        Me.DrpPrimaryType3.Name = "DrpPrimaryType3"
        Me.DrpPrimaryType3.Size = New System.Drawing.Size(132, 21)
        Me.DrpPrimaryType3.TabIndex = 5
        '
        'DrpPrimary3
        '
        Me.DrpPrimary3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpPrimary3.Location = New System.Drawing.Point(92, 122)
        Me.DrpPrimary3.Name = "DrpPrimary3"
        Me.DrpPrimary3.Size = New System.Drawing.Size(128, 21)
        Me.DrpPrimary3.TabIndex = 4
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
        Me.DrpPrimaryType2.Location = New System.Drawing.Point(220, 98)
        Me.DrpPrimaryType2.Name = "DrpPrimaryType2"
        Me.DrpPrimaryType2.Size = New System.Drawing.Size(132, 21)
        Me.DrpPrimaryType2.TabIndex = 3
        '
        'DrpPrimary2
        '
        Me.DrpPrimary2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpPrimary2.Location = New System.Drawing.Point(92, 98)
        Me.DrpPrimary2.Name = "DrpPrimary2"
        Me.DrpPrimary2.Size = New System.Drawing.Size(128, 21)
        Me.DrpPrimary2.TabIndex = 2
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
        Me.DrpPrimaryType1.Location = New System.Drawing.Point(220, 74)
        Me.DrpPrimaryType1.Name = "DrpPrimaryType1"
        Me.DrpPrimaryType1.Size = New System.Drawing.Size(132, 21)
        Me.DrpPrimaryType1.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(4, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(352, 44)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Please indicate the columns which uniquely identify your records (primary key). Th" & _
            "e column type must be specified in order to dynamically create SQL later"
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
        Me.DrpPrimary1.Location = New System.Drawing.Point(92, 74)
        Me.DrpPrimary1.Name = "DrpPrimary1"
        Me.DrpPrimary1.Size = New System.Drawing.Size(128, 21)
        Me.DrpPrimary1.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.DTPQueryMonthlyFrom)
        Me.GroupBox1.Controls.Add(Me.ChkQueryMonthly)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 272)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(360, 64)
        Me.GroupBox1.TabIndex = 26
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Advanced"
        '
        'DTPQueryMonthlyFrom
        '
        Me.DTPQueryMonthlyFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DTPQueryMonthlyFrom.CustomFormat = "MMMM yyyy"
        Me.DTPQueryMonthlyFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTPQueryMonthlyFrom.Location = New System.Drawing.Point(220, 24)
        Me.DTPQueryMonthlyFrom.Name = "DTPQueryMonthlyFrom"
        Me.DTPQueryMonthlyFrom.Size = New System.Drawing.Size(132, 21)
        Me.DTPQueryMonthlyFrom.TabIndex = 25
        '
        'ChkQueryMonthly
        '
        Me.ChkQueryMonthly.Location = New System.Drawing.Point(8, 24)
        Me.ChkQueryMonthly.Name = "ChkQueryMonthly"
        Me.ChkQueryMonthly.Size = New System.Drawing.Size(220, 24)
        Me.ChkQueryMonthly.TabIndex = 0
        Me.ChkQueryMonthly.Text = "Request this data for each month from"
        '
        'TabPreview
        '
        Me.TabPreview.Controls.Add(Me.BtnXMLRaw)
        Me.TabPreview.Controls.Add(Me.BtnXMLGrid)
        Me.TabPreview.Controls.Add(Me.BtnReloadData)
        Me.TabPreview.Controls.Add(Me.DGResult)
        Me.TabPreview.Controls.Add(Me.TxtResult)
        Me.TabPreview.Location = New System.Drawing.Point(0, 0)
        Me.TabPreview.Name = "TabPreview"
        Me.TabPreview.Selected = False
        Me.TabPreview.Size = New System.Drawing.Size(728, 355)
        Me.TabPreview.TabIndex = 2
        Me.TabPreview.Title = "Data Preview"
        '
        'BtnXMLRaw
        '
        Me.BtnXMLRaw.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnXMLRaw.BackColor = System.Drawing.Color.Transparent
        Me.BtnXMLRaw.Location = New System.Drawing.Point(124, 328)
        Me.BtnXMLRaw.Name = "BtnXMLRaw"
        Me.BtnXMLRaw.Size = New System.Drawing.Size(100, 23)
        Me.BtnXMLRaw.TabIndex = 9
        Me.BtnXMLRaw.TabStop = True
        Me.BtnXMLRaw.Text = "Show raw xml"
        Me.BtnXMLRaw.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnXMLGrid
        '
        Me.BtnXMLGrid.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnXMLGrid.BackColor = System.Drawing.Color.Transparent
        Me.BtnXMLGrid.Location = New System.Drawing.Point(12, 328)
        Me.BtnXMLGrid.Name = "BtnXMLGrid"
        Me.BtnXMLGrid.Size = New System.Drawing.Size(100, 23)
        Me.BtnXMLGrid.TabIndex = 8
        Me.BtnXMLGrid.TabStop = True
        Me.BtnXMLGrid.Text = "Show data in grid"
        Me.BtnXMLGrid.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnReloadData
        '
        Me.BtnReloadData.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnReloadData.BackColor = System.Drawing.Color.Transparent
        Me.BtnReloadData.Location = New System.Drawing.Point(548, 328)
        Me.BtnReloadData.Name = "BtnReloadData"
        Me.BtnReloadData.Size = New System.Drawing.Size(168, 23)
        Me.BtnReloadData.TabIndex = 0
        Me.BtnReloadData.TabStop = True
        Me.BtnReloadData.Text = "Reload data from QuickBooks"
        Me.BtnReloadData.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TxtResult
        '
        Me.TxtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TxtResult.Location = New System.Drawing.Point(8, 8)
        Me.TxtResult.Name = "TxtResult"
        Me.TxtResult.Size = New System.Drawing.Size(712, 316)
        Me.TxtResult.TabIndex = 7
        Me.TxtResult.Text = ""
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(-4, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(748, 66)
        Me.PictureBox1.TabIndex = 21
        Me.PictureBox1.TabStop = False
        '
        'BtnSaveAsTemplate
        '
        Me.BtnSaveAsTemplate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnSaveAsTemplate.Location = New System.Drawing.Point(8, 460)
        Me.BtnSaveAsTemplate.Name = "BtnSaveAsTemplate"
        Me.BtnSaveAsTemplate.Size = New System.Drawing.Size(100, 23)
        Me.BtnSaveAsTemplate.TabIndex = 0
        Me.BtnSaveAsTemplate.Text = "Save as template"
        '
        'EditMappingForm
        '
        Me.AcceptButton = Me.BtnSave
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(744, 502)
        Me.Controls.Add(Me.BtnSaveAsTemplate)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnSave)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(752, 428)
        Me.Name = "EditMappingForm"
        Me.Text = "Edit QuickBooks Data Retrieval"
        CType(Me.DGResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabQuickBooks.ResumeLayout(False)
        Me.TabQuickBooks.PerformLayout()
        Me.GBData.ResumeLayout(False)
        Me.GBData.PerformLayout()
        Me.GBPrimaryKeys.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPreview.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
