<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectRegexForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DrpExpressions As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TxtExpression As System.Windows.Forms.TextBox
    Friend WithEvents TxtDescription As System.Windows.Forms.TextBox
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnEdit As System.Windows.Forms.Button
    Friend WithEvents BtnNew As System.Windows.Forms.Button
    Friend WithEvents BtnDelete As System.Windows.Forms.Button
    Friend WithEvents PHSelect As System.Windows.Forms.Panel
    Friend WithEvents PHCreate As System.Windows.Forms.Panel
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents LblReplace As System.Windows.Forms.Label
    Friend WithEvents TxtReplace As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelectRegexForm))
        Me.BtnDelete = New System.Windows.Forms.Button
        Me.BtnNew = New System.Windows.Forms.Button
        Me.BtnEdit = New System.Windows.Forms.Button
        Me.DrpExpressions = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.BtnSave = New System.Windows.Forms.Button
        Me.TxtDescription = New System.Windows.Forms.TextBox
        Me.TxtExpression = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.PHSelect = New System.Windows.Forms.Panel
        Me.BtnClose = New System.Windows.Forms.Button
        Me.PHCreate = New System.Windows.Forms.Panel
        Me.LblReplace = New System.Windows.Forms.Label
        Me.TxtReplace = New System.Windows.Forms.TextBox
        Me.PHSelect.SuspendLayout()
        Me.PHCreate.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnDelete
        '
        Me.BtnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnDelete.Location = New System.Drawing.Point(164, 68)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.Size = New System.Drawing.Size(75, 23)
        Me.BtnDelete.TabIndex = 3
        Me.BtnDelete.Text = "Delete"
        '
        'BtnNew
        '
        Me.BtnNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnNew.Location = New System.Drawing.Point(4, 68)
        Me.BtnNew.Name = "BtnNew"
        Me.BtnNew.Size = New System.Drawing.Size(75, 23)
        Me.BtnNew.TabIndex = 1
        Me.BtnNew.Text = "New"
        '
        'BtnEdit
        '
        Me.BtnEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnEdit.Location = New System.Drawing.Point(84, 68)
        Me.BtnEdit.Name = "BtnEdit"
        Me.BtnEdit.Size = New System.Drawing.Size(75, 23)
        Me.BtnEdit.TabIndex = 2
        Me.BtnEdit.Text = "Edit"
        '
        'DrpExpressions
        '
        Me.DrpExpressions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DrpExpressions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpExpressions.Location = New System.Drawing.Point(4, 36)
        Me.DrpExpressions.Name = "DrpExpressions"
        Me.DrpExpressions.Size = New System.Drawing.Size(332, 21)
        Me.DrpExpressions.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(4, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(296, 22)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Select the regular expression you would like to insert"
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnCancel.Location = New System.Drawing.Point(260, 128)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 23)
        Me.BtnCancel.TabIndex = 4
        Me.BtnCancel.Text = "Cancel"
        '
        'BtnSave
        '
        Me.BtnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnSave.Location = New System.Drawing.Point(180, 128)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(75, 23)
        Me.BtnSave.TabIndex = 3
        Me.BtnSave.Text = "Save"
        '
        'TxtDescription
        '
        Me.TxtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtDescription.Location = New System.Drawing.Point(72, 40)
        Me.TxtDescription.Name = "TxtDescription"
        Me.TxtDescription.Size = New System.Drawing.Size(264, 21)
        Me.TxtDescription.TabIndex = 0
        '
        'TxtExpression
        '
        Me.TxtExpression.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtExpression.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtExpression.Location = New System.Drawing.Point(72, 68)
        Me.TxtExpression.Name = "TxtExpression"
        Me.TxtExpression.Size = New System.Drawing.Size(264, 21)
        Me.TxtExpression.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(4, 44)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 22)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Description"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(4, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 22)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Expression"
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(4, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(328, 32)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Please edit your regular expression below then press Save to save to the library"
        '
        'PHSelect
        '
        Me.PHSelect.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PHSelect.Controls.Add(Me.BtnClose)
        Me.PHSelect.Controls.Add(Me.BtnDelete)
        Me.PHSelect.Controls.Add(Me.BtnNew)
        Me.PHSelect.Controls.Add(Me.BtnEdit)
        Me.PHSelect.Controls.Add(Me.DrpExpressions)
        Me.PHSelect.Controls.Add(Me.Label1)
        Me.PHSelect.Location = New System.Drawing.Point(4, 4)
        Me.PHSelect.Name = "PHSelect"
        Me.PHSelect.Size = New System.Drawing.Size(340, 160)
        Me.PHSelect.TabIndex = 1
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnClose.Location = New System.Drawing.Point(260, 132)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(75, 23)
        Me.BtnClose.TabIndex = 4
        Me.BtnClose.Text = "Finish"
        '
        'PHCreate
        '
        Me.PHCreate.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PHCreate.Controls.Add(Me.LblReplace)
        Me.PHCreate.Controls.Add(Me.TxtReplace)
        Me.PHCreate.Controls.Add(Me.BtnCancel)
        Me.PHCreate.Controls.Add(Me.BtnSave)
        Me.PHCreate.Controls.Add(Me.TxtDescription)
        Me.PHCreate.Controls.Add(Me.Label3)
        Me.PHCreate.Controls.Add(Me.TxtExpression)
        Me.PHCreate.Controls.Add(Me.Label4)
        Me.PHCreate.Controls.Add(Me.Label2)
        Me.PHCreate.Location = New System.Drawing.Point(4, 4)
        Me.PHCreate.Name = "PHCreate"
        Me.PHCreate.Size = New System.Drawing.Size(340, 156)
        Me.PHCreate.TabIndex = 2
        '
        'LblReplace
        '
        Me.LblReplace.Location = New System.Drawing.Point(4, 100)
        Me.LblReplace.Name = "LblReplace"
        Me.LblReplace.Size = New System.Drawing.Size(64, 36)
        Me.LblReplace.TabIndex = 15
        Me.LblReplace.Text = "Replace (optional)"
        '
        'TxtReplace
        '
        Me.TxtReplace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtReplace.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtReplace.Location = New System.Drawing.Point(72, 96)
        Me.TxtReplace.Name = "TxtReplace"
        Me.TxtReplace.Size = New System.Drawing.Size(264, 21)
        Me.TxtReplace.TabIndex = 2
        '
        'SelectRegexForm
        '
        Me.AcceptButton = Me.BtnClose
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.BtnClose
        Me.ClientSize = New System.Drawing.Size(346, 160)
        Me.Controls.Add(Me.PHSelect)
        Me.Controls.Add(Me.PHCreate)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(616, 184)
        Me.MinimumSize = New System.Drawing.Size(352, 184)
        Me.Name = "SelectRegexForm"
        Me.Text = "Regular Expression Library"
        Me.PHSelect.ResumeLayout(False)
        Me.PHCreate.ResumeLayout(False)
        Me.PHCreate.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
