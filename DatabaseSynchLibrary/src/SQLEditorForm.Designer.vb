<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SQLEditorForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SQLEditorForm))
        Me.TxtSQL = New System.Windows.Forms.RichTextBox
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.BtnSave = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.BtnExecute = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabResults = New System.Windows.Forms.TabPage
        Me.TabMessage = New System.Windows.Forms.TabPage
        Me.TxtTrace = New SydaRa.IO.Trace.TraceTextBox
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabMessage.SuspendLayout()
        Me.SuspendLayout()
        '
        'TxtSQL
        '
        Me.TxtSQL.AcceptsTab = True
        Me.TxtSQL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TxtSQL.AutoWordSelection = True
        Me.TxtSQL.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtSQL.DetectUrls = False
        Me.TxtSQL.Location = New System.Drawing.Point(3, 3)
        Me.TxtSQL.Name = "TxtSQL"
        Me.TxtSQL.ShowSelectionMargin = True
        Me.TxtSQL.Size = New System.Drawing.Size(858, 242)
        Me.TxtSQL.TabIndex = 0
        Me.TxtSQL.Text = ""
        Me.ToolTip1.SetToolTip(Me.TxtSQL, "Type your SQL into this panel")
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 5)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TxtSQL)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.BtnExecute)
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitContainer1.Size = New System.Drawing.Size(864, 496)
        Me.SplitContainer1.SplitterDistance = 248
        Me.SplitContainer1.TabIndex = 1
        '
        'BtnSave
        '
        Me.BtnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSave.Location = New System.Drawing.Point(708, 504)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(75, 23)
        Me.BtnSave.TabIndex = 2
        Me.BtnSave.Text = "Save"
        Me.ToolTip1.SetToolTip(Me.BtnSave, "Saves the current SQL and closes the editor")
        Me.BtnSave.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(789, 504)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 23)
        Me.BtnCancel.TabIndex = 3
        Me.BtnCancel.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.BtnCancel, "Closes the editor without saving the SQL")
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'BtnExecute
        '
        Me.BtnExecute.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnExecute.Location = New System.Drawing.Point(727, 4)
        Me.BtnExecute.Name = "BtnExecute"
        Me.BtnExecute.Size = New System.Drawing.Size(127, 23)
        Me.BtnExecute.TabIndex = 4
        Me.BtnExecute.Text = "Execute"
        Me.ToolTip1.SetToolTip(Me.BtnExecute, "Executes the current SQL in the editor Pane (F5 or Ctl-E)")
        Me.BtnExecute.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabResults)
        Me.TabControl1.Controls.Add(Me.TabMessage)
        Me.TabControl1.Location = New System.Drawing.Point(3, 7)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(858, 234)
        Me.TabControl1.TabIndex = 0
        '
        'TabResults
        '
        Me.TabResults.Location = New System.Drawing.Point(4, 22)
        Me.TabResults.Name = "TabResults"
        Me.TabResults.Padding = New System.Windows.Forms.Padding(3)
        Me.TabResults.Size = New System.Drawing.Size(850, 212)
        Me.TabResults.TabIndex = 0
        Me.TabResults.Text = "Result"
        Me.TabResults.UseVisualStyleBackColor = True
        '
        'TabMessage
        '
        Me.TabMessage.Controls.Add(Me.TxtTrace)
        Me.TabMessage.Location = New System.Drawing.Point(4, 22)
        Me.TabMessage.Name = "TabMessage"
        Me.TabMessage.Padding = New System.Windows.Forms.Padding(3)
        Me.TabMessage.Size = New System.Drawing.Size(850, 208)
        Me.TabMessage.TabIndex = 1
        Me.TabMessage.Text = "Messages"
        Me.TabMessage.UseVisualStyleBackColor = True
        '
        'TxtTrace
        '
        Me.TxtTrace.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtTrace.ColorError = System.Drawing.Color.Red
        Me.TxtTrace.ColorGeneral = System.Drawing.Color.Black
        Me.TxtTrace.ColorInfo = System.Drawing.Color.DarkBlue
        Me.TxtTrace.Location = New System.Drawing.Point(6, 6)
        Me.TxtTrace.Name = "TxtTrace"
        Me.TxtTrace.Size = New System.Drawing.Size(838, 196)
        Me.TxtTrace.TabIndex = 0
        Me.TxtTrace.Text = ""
        '
        'SQLEditorForm
        '
        Me.AcceptButton = Me.BtnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(869, 540)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnSave)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SQLEditorForm"
        Me.Text = "SQL Editor"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabMessage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TxtSQL As System.Windows.Forms.RichTextBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnExecute As System.Windows.Forms.Button
    Friend WithEvents BindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabResults As System.Windows.Forms.TabPage
    Friend WithEvents TabMessage As System.Windows.Forms.TabPage
    Friend WithEvents TxtTrace As SydaRa.IO.Trace.TraceTextBox
End Class
