Partial Class ViewSynchsForm
    Inherits BaseForm

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents MIEmailTrace As System.Windows.Forms.MenuItem
    Friend WithEvents BtnEdit As System.Windows.Forms.Button
    Friend WithEvents BtnDelete As System.Windows.Forms.Button
    Friend WithEvents BtnNew As System.Windows.Forms.Button
    Friend WithEvents CMSynchs As System.Windows.Forms.ContextMenu
    Friend WithEvents MIEdit As System.Windows.Forms.MenuItem
    Friend WithEvents MIDelete As System.Windows.Forms.MenuItem
    Friend WithEvents MINew As System.Windows.Forms.MenuItem
    Friend WithEvents CMSynchTypes As System.Windows.Forms.ContextMenu

    Friend WithEvents LstSynchs As SydaRa.Forms.Controls.ListView
    Friend WithEvents ColName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColType As System.Windows.Forms.ColumnHeader
    Friend WithEvents MIRunNow As System.Windows.Forms.MenuItem
    Friend WithEvents BtnRunNow As System.Windows.Forms.Button
    Friend WithEvents MIClearCache As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents ColActivity As System.Windows.Forms.ColumnHeader
    Friend WithEvents BtnSynch As System.Windows.Forms.Button
    Friend WithEvents BtnStopSynchs As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents CMTrace As System.Windows.Forms.ContextMenu
    Friend WithEvents MIClearTrace As System.Windows.Forms.MenuItem
    Friend WithEvents MITransportNow As System.Windows.Forms.MenuItem
    Friend WithEvents PnlHeader As System.Windows.Forms.Panel
    Friend WithEvents PnlBody As System.Windows.Forms.Panel
    Friend WithEvents PBLogo As System.Windows.Forms.PictureBox
    Friend WithEvents ColNextSynch As System.Windows.Forms.ColumnHeader
    Friend WithEvents BtnAbout As GrayScaleButton
    Friend WithEvents MICopySynch As System.Windows.Forms.MenuItem
    Friend WithEvents MIExportSynch As System.Windows.Forms.MenuItem

    Friend WithEvents TxtTrace As SydaRa.IO.Trace.TraceTextBox
    Friend WithEvents PnlTop As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents PnlBottom As System.Windows.Forms.Panel
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MIMoveSynchUp As System.Windows.Forms.MenuItem
    Friend WithEvents MIMoveSynchDown As System.Windows.Forms.MenuItem
    Friend WithEvents ColOrder As System.Windows.Forms.ColumnHeader
    Friend WithEvents SystemWorking1 As SydaRa.Forms.SystemWorking
    Friend WithEvents BtnStart As DataTransportAgent.GrayScaleButton
    Friend WithEvents BtnStop As DataTransportAgent.GrayScaleButton
    Friend WithEvents BtnClearSynchLog As DataTransportAgent.GrayScaleButton
    Friend WithEvents LblNextSynch As System.Windows.Forms.Label
    Friend WithEvents LblSynchStatus As System.Windows.Forms.Label
    Friend WithEvents BtnViewLog As DataTransportAgent.GrayScaleButton
    Friend WithEvents BtnErrorLog As System.Windows.Forms.Button
    Friend WithEvents BtnSettings As DataTransportAgent.GrayScaleButton
    Friend WithEvents CMSettings As System.Windows.Forms.ContextMenu
    Friend WithEvents MIEditSkins As System.Windows.Forms.MenuItem
    Friend WithEvents MIEditTransport As System.Windows.Forms.MenuItem
    Friend WithEvents MIEditGlobalSettings As System.Windows.Forms.MenuItem
    Friend WithEvents BtnReloadSynchs As System.Windows.Forms.Button
    Friend WithEvents MIPreviewItem As System.Windows.Forms.MenuItem
    Friend WithEvents DrpGroups As System.Windows.Forms.ComboBox
    Friend WithEvents PnlGroups As System.Windows.Forms.Panel
    Friend WithEvents BtnGrpClear As System.Windows.Forms.Button
    Friend WithEvents BtnGrpHelp As System.Windows.Forms.Button
    Friend WithEvents BtnGrpShow As System.Windows.Forms.Button
    Friend WithEvents BtnGrpEdit As System.Windows.Forms.Button
    Friend WithEvents BtnGrpSave As System.Windows.Forms.Button

    Friend WithEvents BtnGrpCancelEdit As System.Windows.Forms.Button
    Friend WithEvents BtnGrpNew As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ViewSynchsForm))
        Me.CMSynchs = New System.Windows.Forms.ContextMenu()
        Me.MIEdit = New System.Windows.Forms.MenuItem()
        Me.MIDelete = New System.Windows.Forms.MenuItem()
        Me.MINew = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MIRunNow = New System.Windows.Forms.MenuItem()
        Me.MITransportNow = New System.Windows.Forms.MenuItem()
        Me.MIPreviewItem = New System.Windows.Forms.MenuItem()
        Me.MIClearCache = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MICopySynch = New System.Windows.Forms.MenuItem()
        Me.MIExportSynch = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MIMoveSynchUp = New System.Windows.Forms.MenuItem()
        Me.MIMoveSynchDown = New System.Windows.Forms.MenuItem()
        Me.BtnEdit = New System.Windows.Forms.Button()
        Me.BtnDelete = New System.Windows.Forms.Button()
        Me.BtnNew = New System.Windows.Forms.Button()
        Me.CMSynchTypes = New System.Windows.Forms.ContextMenu()
        Me.LstSynchs = New SydaRa.Forms.Controls.ListView()
        Me.ColOrder = New System.Windows.Forms.ColumnHeader()
        Me.ColName = New System.Windows.Forms.ColumnHeader()
        Me.ColType = New System.Windows.Forms.ColumnHeader()
        Me.ColNextSynch = New System.Windows.Forms.ColumnHeader()
        Me.ColActivity = New System.Windows.Forms.ColumnHeader()
        Me.CMTrace = New System.Windows.Forms.ContextMenu()
        Me.MIClearTrace = New System.Windows.Forms.MenuItem()
        Me.BtnRunNow = New System.Windows.Forms.Button()
        Me.BtnSynch = New System.Windows.Forms.Button()
        Me.BtnStopSynchs = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.BtnSettings = New DataTransportAgent.GrayScaleButton()
        Me.BtnAbout = New DataTransportAgent.GrayScaleButton()
        Me.BtnStart = New DataTransportAgent.GrayScaleButton()
        Me.BtnStop = New DataTransportAgent.GrayScaleButton()
        Me.BtnClearSynchLog = New DataTransportAgent.GrayScaleButton()
        Me.BtnViewLog = New DataTransportAgent.GrayScaleButton()
        Me.BtnErrorLog = New System.Windows.Forms.Button()
        Me.PnlHeader = New System.Windows.Forms.Panel()
        Me.SystemWorking1 = New SydaRa.Forms.SystemWorking()
        Me.PBLogo = New System.Windows.Forms.PictureBox()
        Me.LblNextSynch = New System.Windows.Forms.Label()
        Me.LblSynchStatus = New System.Windows.Forms.Label()
        Me.PnlBody = New System.Windows.Forms.Panel()
        Me.PnlBottom = New System.Windows.Forms.Panel()
        Me.TxtTrace = New SydaRa.IO.Trace.TraceTextBox()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.PnlTop = New System.Windows.Forms.Panel()
        Me.BtnGrpShow = New System.Windows.Forms.Button()
        Me.PnlGroups = New System.Windows.Forms.Panel()
        Me.BtnGrpNew = New System.Windows.Forms.Button()
        Me.BtnGrpHelp = New System.Windows.Forms.Button()
        Me.BtnGrpClear = New System.Windows.Forms.Button()
        Me.DrpGroups = New System.Windows.Forms.ComboBox()
        Me.BtnGrpCancelEdit = New System.Windows.Forms.Button()
        Me.BtnGrpSave = New System.Windows.Forms.Button()
        Me.BtnGrpEdit = New System.Windows.Forms.Button()
        Me.BtnReloadSynchs = New System.Windows.Forms.Button()
        Me.CMSettings = New System.Windows.Forms.ContextMenu()
        Me.MIEditTransport = New System.Windows.Forms.MenuItem()
        Me.MIEditGlobalSettings = New System.Windows.Forms.MenuItem()
        Me.MIEditSkins = New System.Windows.Forms.MenuItem()
        Me.MIEmailTrace = New System.Windows.Forms.MenuItem()
        Me.PnlHeader.SuspendLayout()
        CType(Me.PBLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlBody.SuspendLayout()
        Me.PnlBottom.SuspendLayout()
        Me.PnlTop.SuspendLayout()
        Me.PnlGroups.SuspendLayout()
        Me.SuspendLayout()
        '
        'CMSynchs
        '
        Me.CMSynchs.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIEdit, Me.MIDelete, Me.MINew, Me.MenuItem1, Me.MIRunNow, Me.MITransportNow, Me.MIPreviewItem, Me.MIClearCache, Me.MenuItem2, Me.MICopySynch, Me.MIExportSynch, Me.MenuItem3, Me.MIMoveSynchUp, Me.MIMoveSynchDown})
        '
        'MIEdit
        '
        Me.MIEdit.DefaultItem = True
        Me.MIEdit.Index = 0
        Me.MIEdit.Shortcut = System.Windows.Forms.Shortcut.CtrlE
        Me.MIEdit.Text = "Edit"
        '
        'MIDelete
        '
        Me.MIDelete.Index = 1
        Me.MIDelete.Shortcut = System.Windows.Forms.Shortcut.Del
        Me.MIDelete.Text = "Delete"
        '
        'MINew
        '
        Me.MINew.Index = 2
        Me.MINew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.MINew.Text = "New"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 3
        Me.MenuItem1.Text = "-"
        '
        'MIRunNow
        '
        Me.MIRunNow.Index = 4
        Me.MIRunNow.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.MIRunNow.Text = "Run Now (check for modified data first)"
        '
        'MITransportNow
        '
        Me.MITransportNow.Index = 5
        Me.MITransportNow.Shortcut = System.Windows.Forms.Shortcut.CtrlT
        Me.MITransportNow.Text = "Transport Now (do not check for modified data)"
        '
        'MIPreviewItem
        '
        Me.MIPreviewItem.Index = 6
        Me.MIPreviewItem.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.MIPreviewItem.Text = "Preview Data (no data will be transported)"
        '
        'MIClearCache
        '
        Me.MIClearCache.Index = 7
        Me.MIClearCache.Shortcut = System.Windows.Forms.Shortcut.CtrlL
        Me.MIClearCache.Text = "Clear Transport Log (force transport of all items)"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 8
        Me.MenuItem2.Text = "-"
        '
        'MICopySynch
        '
        Me.MICopySynch.Index = 9
        Me.MICopySynch.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.MICopySynch.Text = "Copy"
        '
        'MIExportSynch
        '
        Me.MIExportSynch.Index = 10
        Me.MIExportSynch.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        Me.MIExportSynch.Text = "Export"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 11
        Me.MenuItem3.Text = "-"
        '
        'MIMoveSynchUp
        '
        Me.MIMoveSynchUp.Index = 12
        Me.MIMoveSynchUp.Shortcut = System.Windows.Forms.Shortcut.CtrlU
        Me.MIMoveSynchUp.Text = "Move Item Up"
        '
        'MIMoveSynchDown
        '
        Me.MIMoveSynchDown.Index = 13
        Me.MIMoveSynchDown.Shortcut = System.Windows.Forms.Shortcut.CtrlD
        Me.MIMoveSynchDown.Text = "Move Item Down"
        '
        'BtnEdit
        '
        Me.BtnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnEdit.BackColor = System.Drawing.SystemColors.Control
        Me.BtnEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnEdit.Location = New System.Drawing.Point(700, 4)
        Me.BtnEdit.Name = "BtnEdit"
        Me.BtnEdit.Size = New System.Drawing.Size(84, 23)
        Me.BtnEdit.TabIndex = 1
        Me.BtnEdit.Text = "Edit"
        Me.BtnEdit.UseVisualStyleBackColor = False
        '
        'BtnDelete
        '
        Me.BtnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDelete.BackColor = System.Drawing.SystemColors.Control
        Me.BtnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnDelete.Location = New System.Drawing.Point(700, 88)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.Size = New System.Drawing.Size(84, 23)
        Me.BtnDelete.TabIndex = 2
        Me.BtnDelete.Text = "Delete"
        Me.BtnDelete.UseVisualStyleBackColor = False
        '
        'BtnNew
        '
        Me.BtnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnNew.BackColor = System.Drawing.SystemColors.Control
        Me.BtnNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnNew.Location = New System.Drawing.Point(700, 60)
        Me.BtnNew.Name = "BtnNew"
        Me.BtnNew.Size = New System.Drawing.Size(84, 23)
        Me.BtnNew.TabIndex = 4
        Me.BtnNew.Text = "New"
        Me.BtnNew.UseVisualStyleBackColor = False
        '
        'LstSynchs
        '
        Me.LstSynchs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LstSynchs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LstSynchs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColOrder, Me.ColName, Me.ColType, Me.ColNextSynch, Me.ColActivity})
        Me.LstSynchs.ContextMenu = Me.CMSynchs
        Me.LstSynchs.FullRowSelect = True
        Me.LstSynchs.Location = New System.Drawing.Point(128, 4)
        Me.LstSynchs.Name = "LstSynchs"
        Me.LstSynchs.Size = New System.Drawing.Size(564, 200)
        Me.LstSynchs.TabIndex = 0
        Me.LstSynchs.UseCompatibleStateImageBehavior = False
        Me.LstSynchs.View = System.Windows.Forms.View.Details
        '
        'ColOrder
        '
        Me.ColOrder.Text = "Order"
        Me.ColOrder.Width = 43
        '
        'ColName
        '
        Me.ColName.Text = "Name"
        Me.ColName.Width = 164
        '
        'ColType
        '
        Me.ColType.Text = "Type"
        Me.ColType.Width = 116
        '
        'ColNextSynch
        '
        Me.ColNextSynch.Text = "Next Synch"
        Me.ColNextSynch.Width = 104
        '
        'ColActivity
        '
        Me.ColActivity.Text = ""
        Me.ColActivity.Width = 300
        '
        'CMTrace
        '
        Me.CMTrace.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIClearTrace, Me.MIEmailTrace})
        '
        'MIClearTrace
        '
        Me.MIClearTrace.Index = 0
        Me.MIClearTrace.Text = "Clear trace"
        '
        'BtnRunNow
        '
        Me.BtnRunNow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnRunNow.BackColor = System.Drawing.SystemColors.Control
        Me.BtnRunNow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnRunNow.Location = New System.Drawing.Point(700, 32)
        Me.BtnRunNow.Name = "BtnRunNow"
        Me.BtnRunNow.Size = New System.Drawing.Size(84, 23)
        Me.BtnRunNow.TabIndex = 3
        Me.BtnRunNow.Text = "Run Now"
        Me.BtnRunNow.UseVisualStyleBackColor = False
        '
        'BtnSynch
        '
        Me.BtnSynch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnSynch.BackColor = System.Drawing.Color.Honeydew
        Me.BtnSynch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnSynch.ForeColor = System.Drawing.Color.DarkGreen
        Me.BtnSynch.Image = CType(resources.GetObject("BtnSynch.Image"), System.Drawing.Image)
        Me.BtnSynch.Location = New System.Drawing.Point(4, 4)
        Me.BtnSynch.Name = "BtnSynch"
        Me.BtnSynch.Size = New System.Drawing.Size(120, 200)
        Me.BtnSynch.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.BtnSynch, "Start")
        Me.BtnSynch.UseVisualStyleBackColor = False
        '
        'BtnStopSynchs
        '
        Me.BtnStopSynchs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnStopSynchs.BackColor = System.Drawing.Color.MistyRose
        Me.BtnStopSynchs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnStopSynchs.ForeColor = System.Drawing.Color.IndianRed
        Me.BtnStopSynchs.Image = CType(resources.GetObject("BtnStopSynchs.Image"), System.Drawing.Image)
        Me.BtnStopSynchs.Location = New System.Drawing.Point(4, 4)
        Me.BtnStopSynchs.Name = "BtnStopSynchs"
        Me.BtnStopSynchs.Size = New System.Drawing.Size(120, 200)
        Me.BtnStopSynchs.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.BtnStopSynchs, "Stop")
        Me.BtnStopSynchs.UseVisualStyleBackColor = False
        '
        'BtnSettings
        '
        Me.BtnSettings.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.BtnSettings.Border = False
        Me.BtnSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnSettings.Image = CType(resources.GetObject("BtnSettings.Image"), System.Drawing.Image)
        Me.BtnSettings.IsSelected = False
        Me.BtnSettings.Location = New System.Drawing.Point(508, -1)
        Me.BtnSettings.Name = "BtnSettings"
        Me.BtnSettings.Size = New System.Drawing.Size(64, 64)
        Me.BtnSettings.TabIndex = 4
        Me.BtnSettings.Text = "Settings"
        Me.ToolTip1.SetToolTip(Me.BtnSettings, "Edit the settings of your transport")
        '
        'BtnAbout
        '
        Me.BtnAbout.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.BtnAbout.Border = False
        Me.BtnAbout.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnAbout.Image = CType(resources.GetObject("BtnAbout.Image"), System.Drawing.Image)
        Me.BtnAbout.IsSelected = False
        Me.BtnAbout.Location = New System.Drawing.Point(436, 0)
        Me.BtnAbout.Name = "BtnAbout"
        Me.BtnAbout.Size = New System.Drawing.Size(64, 64)
        Me.BtnAbout.TabIndex = 2
        Me.BtnAbout.Text = "About"
        Me.ToolTip1.SetToolTip(Me.BtnAbout, "Click here for help and support information")
        '
        'BtnStart
        '
        Me.BtnStart.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.BtnStart.Border = False
        Me.BtnStart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnStart.Image = CType(resources.GetObject("BtnStart.Image"), System.Drawing.Image)
        Me.BtnStart.IsSelected = False
        Me.BtnStart.Location = New System.Drawing.Point(292, 0)
        Me.BtnStart.Name = "BtnStart"
        Me.BtnStart.Size = New System.Drawing.Size(64, 64)
        Me.BtnStart.TabIndex = 0
        Me.BtnStart.Text = "Run Now"
        Me.ToolTip1.SetToolTip(Me.BtnStart, "Transport now")
        '
        'BtnStop
        '
        Me.BtnStop.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.BtnStop.Border = False
        Me.BtnStop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnStop.Image = CType(resources.GetObject("BtnStop.Image"), System.Drawing.Image)
        Me.BtnStop.IsSelected = False
        Me.BtnStop.Location = New System.Drawing.Point(292, 0)
        Me.BtnStop.Name = "BtnStop"
        Me.BtnStop.Size = New System.Drawing.Size(64, 64)
        Me.BtnStop.TabIndex = 5
        Me.BtnStop.Text = "Stop"
        Me.ToolTip1.SetToolTip(Me.BtnStop, "Stop the current transport")
        '
        'BtnClearSynchLog
        '
        Me.BtnClearSynchLog.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.BtnClearSynchLog.Border = False
        Me.BtnClearSynchLog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnClearSynchLog.Image = CType(resources.GetObject("BtnClearSynchLog.Image"), System.Drawing.Image)
        Me.BtnClearSynchLog.IsSelected = False
        Me.BtnClearSynchLog.Location = New System.Drawing.Point(580, 0)
        Me.BtnClearSynchLog.Name = "BtnClearSynchLog"
        Me.BtnClearSynchLog.Size = New System.Drawing.Size(64, 64)
        Me.BtnClearSynchLog.TabIndex = 6
        Me.BtnClearSynchLog.Text = "Clear Log"
        Me.ToolTip1.SetToolTip(Me.BtnClearSynchLog, "Clears the transport log, forcing a full transfer on the next activation")
        '
        'BtnViewLog
        '
        Me.BtnViewLog.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.BtnViewLog.Border = False
        Me.BtnViewLog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnViewLog.Image = CType(resources.GetObject("BtnViewLog.Image"), System.Drawing.Image)
        Me.BtnViewLog.IsSelected = False
        Me.BtnViewLog.Location = New System.Drawing.Point(544, -1)
        Me.BtnViewLog.Name = "BtnViewLog"
        Me.BtnViewLog.Size = New System.Drawing.Size(64, 64)
        Me.BtnViewLog.TabIndex = 9
        Me.BtnViewLog.Text = "History"
        Me.ToolTip1.SetToolTip(Me.BtnViewLog, "View all transport history")
        '
        'BtnErrorLog
        '
        Me.BtnErrorLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnErrorLog.BackColor = System.Drawing.SystemColors.Control
        Me.BtnErrorLog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnErrorLog.ForeColor = System.Drawing.Color.DarkRed
        Me.BtnErrorLog.Location = New System.Drawing.Point(700, 172)
        Me.BtnErrorLog.Name = "BtnErrorLog"
        Me.BtnErrorLog.Size = New System.Drawing.Size(84, 23)
        Me.BtnErrorLog.TabIndex = 15
        Me.BtnErrorLog.Text = "Error Log"
        Me.ToolTip1.SetToolTip(Me.BtnErrorLog, "View the error log")
        Me.BtnErrorLog.UseVisualStyleBackColor = False
        '
        'PnlHeader
        '
        Me.PnlHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlHeader.BackColor = System.Drawing.Color.White
        Me.PnlHeader.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlHeader.Controls.Add(Me.BtnViewLog)
        Me.PnlHeader.Controls.Add(Me.BtnClearSynchLog)
        Me.PnlHeader.Controls.Add(Me.SystemWorking1)
        Me.PnlHeader.Controls.Add(Me.PBLogo)
        Me.PnlHeader.Controls.Add(Me.BtnSettings)
        Me.PnlHeader.Controls.Add(Me.BtnAbout)
        Me.PnlHeader.Controls.Add(Me.BtnStart)
        Me.PnlHeader.Controls.Add(Me.BtnStop)
        Me.PnlHeader.Controls.Add(Me.LblNextSynch)
        Me.PnlHeader.Controls.Add(Me.LblSynchStatus)
        Me.PnlHeader.Location = New System.Drawing.Point(-4, 0)
        Me.PnlHeader.Name = "PnlHeader"
        Me.PnlHeader.Size = New System.Drawing.Size(800, 64)
        Me.PnlHeader.TabIndex = 15
        '
        'SystemWorking1
        '
        Me.SystemWorking1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SystemWorking1.BackColor = System.Drawing.Color.Transparent
        Me.SystemWorking1.Description = ""
        Me.SystemWorking1.Font = New System.Drawing.Font("Century Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SystemWorking1.Location = New System.Drawing.Point(648, 4)
        Me.SystemWorking1.Name = "SystemWorking1"
        Me.SystemWorking1.Size = New System.Drawing.Size(144, 24)
        Me.SystemWorking1.TabIndex = 3
        '
        'PBLogo
        '
        Me.PBLogo.Image = CType(resources.GetObject("PBLogo.Image"), System.Drawing.Image)
        Me.PBLogo.Location = New System.Drawing.Point(0, 0)
        Me.PBLogo.Name = "PBLogo"
        Me.PBLogo.Size = New System.Drawing.Size(284, 64)
        Me.PBLogo.TabIndex = 2
        Me.PBLogo.TabStop = False
        '
        'LblNextSynch
        '
        Me.LblNextSynch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblNextSynch.Location = New System.Drawing.Point(584, 44)
        Me.LblNextSynch.Name = "LblNextSynch"
        Me.LblNextSynch.Size = New System.Drawing.Size(208, 23)
        Me.LblNextSynch.TabIndex = 7
        Me.LblNextSynch.Text = "Next synch: 10:30pm"
        Me.LblNextSynch.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LblSynchStatus
        '
        Me.LblSynchStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblSynchStatus.Location = New System.Drawing.Point(584, 28)
        Me.LblSynchStatus.Name = "LblSynchStatus"
        Me.LblSynchStatus.Size = New System.Drawing.Size(208, 23)
        Me.LblSynchStatus.TabIndex = 8
        Me.LblSynchStatus.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PnlBody
        '
        Me.PnlBody.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlBody.BackColor = System.Drawing.Color.Transparent
        Me.PnlBody.Controls.Add(Me.PnlBottom)
        Me.PnlBody.Controls.Add(Me.Splitter2)
        Me.PnlBody.Controls.Add(Me.PnlTop)
        Me.PnlBody.Location = New System.Drawing.Point(0, 64)
        Me.PnlBody.Name = "PnlBody"
        Me.PnlBody.Size = New System.Drawing.Size(792, 385)
        Me.PnlBody.TabIndex = 16
        '
        'PnlBottom
        '
        Me.PnlBottom.Controls.Add(Me.TxtTrace)
        Me.PnlBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlBottom.Location = New System.Drawing.Point(0, 218)
        Me.PnlBottom.Name = "PnlBottom"
        Me.PnlBottom.Size = New System.Drawing.Size(792, 167)
        Me.PnlBottom.TabIndex = 19
        '
        'TxtTrace
        '
        Me.TxtTrace.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtTrace.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TxtTrace.ColorError = System.Drawing.Color.Red
        Me.TxtTrace.ColorGeneral = System.Drawing.Color.Black
        Me.TxtTrace.ColorInfo = System.Drawing.Color.MediumBlue
        Me.TxtTrace.ContextMenu = Me.CMTrace
        Me.TxtTrace.Location = New System.Drawing.Point(0, 0)
        Me.TxtTrace.Name = "TxtTrace"
        Me.TxtTrace.Size = New System.Drawing.Size(788, 167)
        Me.TxtTrace.TabIndex = 6
        Me.TxtTrace.Text = ""
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.Gainsboro
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Location = New System.Drawing.Point(0, 210)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(792, 8)
        Me.Splitter2.TabIndex = 18
        Me.Splitter2.TabStop = False
        '
        'PnlTop
        '
        Me.PnlTop.Controls.Add(Me.BtnGrpShow)
        Me.PnlTop.Controls.Add(Me.PnlGroups)
        Me.PnlTop.Controls.Add(Me.BtnReloadSynchs)
        Me.PnlTop.Controls.Add(Me.BtnErrorLog)
        Me.PnlTop.Controls.Add(Me.BtnNew)
        Me.PnlTop.Controls.Add(Me.BtnEdit)
        Me.PnlTop.Controls.Add(Me.BtnDelete)
        Me.PnlTop.Controls.Add(Me.BtnRunNow)
        Me.PnlTop.Controls.Add(Me.BtnSynch)
        Me.PnlTop.Controls.Add(Me.BtnStopSynchs)
        Me.PnlTop.Controls.Add(Me.LstSynchs)
        Me.PnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTop.Location = New System.Drawing.Point(0, 0)
        Me.PnlTop.Name = "PnlTop"
        Me.PnlTop.Size = New System.Drawing.Size(792, 210)
        Me.PnlTop.TabIndex = 16
        '
        'BtnGrpShow
        '
        Me.BtnGrpShow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnGrpShow.BackColor = System.Drawing.SystemColors.Control
        Me.BtnGrpShow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnGrpShow.Location = New System.Drawing.Point(700, 144)
        Me.BtnGrpShow.Name = "BtnGrpShow"
        Me.BtnGrpShow.Size = New System.Drawing.Size(84, 23)
        Me.BtnGrpShow.TabIndex = 19
        Me.BtnGrpShow.Text = "Show Groups"
        Me.BtnGrpShow.UseVisualStyleBackColor = False
        '
        'PnlGroups
        '
        Me.PnlGroups.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlGroups.BackColor = System.Drawing.Color.Gainsboro
        Me.PnlGroups.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlGroups.Controls.Add(Me.BtnGrpNew)
        Me.PnlGroups.Controls.Add(Me.BtnGrpHelp)
        Me.PnlGroups.Controls.Add(Me.BtnGrpClear)
        Me.PnlGroups.Controls.Add(Me.DrpGroups)
        Me.PnlGroups.Controls.Add(Me.BtnGrpCancelEdit)
        Me.PnlGroups.Controls.Add(Me.BtnGrpSave)
        Me.PnlGroups.Controls.Add(Me.BtnGrpEdit)
        Me.PnlGroups.Location = New System.Drawing.Point(128, 176)
        Me.PnlGroups.Name = "PnlGroups"
        Me.PnlGroups.Size = New System.Drawing.Size(564, 28)
        Me.PnlGroups.TabIndex = 18
        '
        'BtnGrpNew
        '
        Me.BtnGrpNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnGrpNew.Location = New System.Drawing.Point(352, 4)
        Me.BtnGrpNew.Name = "BtnGrpNew"
        Me.BtnGrpNew.Size = New System.Drawing.Size(80, 22)
        Me.BtnGrpNew.TabIndex = 23
        Me.BtnGrpNew.Text = "New Group"
        '
        'BtnGrpHelp
        '
        Me.BtnGrpHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnGrpHelp.Location = New System.Drawing.Point(436, 4)
        Me.BtnGrpHelp.Name = "BtnGrpHelp"
        Me.BtnGrpHelp.Size = New System.Drawing.Size(80, 22)
        Me.BtnGrpHelp.TabIndex = 20
        Me.BtnGrpHelp.Text = "Help"
        '
        'BtnGrpClear
        '
        Me.BtnGrpClear.Enabled = False
        Me.BtnGrpClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnGrpClear.Location = New System.Drawing.Point(268, 4)
        Me.BtnGrpClear.Name = "BtnGrpClear"
        Me.BtnGrpClear.Size = New System.Drawing.Size(80, 22)
        Me.BtnGrpClear.TabIndex = 19
        Me.BtnGrpClear.Text = "Clear Group"
        '
        'DrpGroups
        '
        Me.DrpGroups.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpGroups.Location = New System.Drawing.Point(4, 4)
        Me.DrpGroups.MaxDropDownItems = 10
        Me.DrpGroups.Name = "DrpGroups"
        Me.DrpGroups.Size = New System.Drawing.Size(176, 21)
        Me.DrpGroups.TabIndex = 17
        '
        'BtnGrpCancelEdit
        '
        Me.BtnGrpCancelEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnGrpCancelEdit.Location = New System.Drawing.Point(268, 4)
        Me.BtnGrpCancelEdit.Name = "BtnGrpCancelEdit"
        Me.BtnGrpCancelEdit.Size = New System.Drawing.Size(80, 22)
        Me.BtnGrpCancelEdit.TabIndex = 22
        Me.BtnGrpCancelEdit.Text = "Cancel"
        '
        'BtnGrpSave
        '
        Me.BtnGrpSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnGrpSave.Location = New System.Drawing.Point(184, 4)
        Me.BtnGrpSave.Name = "BtnGrpSave"
        Me.BtnGrpSave.Size = New System.Drawing.Size(80, 22)
        Me.BtnGrpSave.TabIndex = 21
        Me.BtnGrpSave.Text = "Save Group"
        '
        'BtnGrpEdit
        '
        Me.BtnGrpEdit.Enabled = False
        Me.BtnGrpEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnGrpEdit.Location = New System.Drawing.Point(184, 4)
        Me.BtnGrpEdit.Name = "BtnGrpEdit"
        Me.BtnGrpEdit.Size = New System.Drawing.Size(80, 22)
        Me.BtnGrpEdit.TabIndex = 18
        Me.BtnGrpEdit.Text = "Edit Group"
        '
        'BtnReloadSynchs
        '
        Me.BtnReloadSynchs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnReloadSynchs.BackColor = System.Drawing.SystemColors.Control
        Me.BtnReloadSynchs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnReloadSynchs.Location = New System.Drawing.Point(700, 116)
        Me.BtnReloadSynchs.Name = "BtnReloadSynchs"
        Me.BtnReloadSynchs.Size = New System.Drawing.Size(84, 23)
        Me.BtnReloadSynchs.TabIndex = 16
        Me.BtnReloadSynchs.Text = "Reload Items"
        Me.BtnReloadSynchs.UseVisualStyleBackColor = False
        '
        'CMSettings
        '
        Me.CMSettings.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIEditTransport, Me.MIEditGlobalSettings, Me.MIEditSkins})
        '
        'MIEditTransport
        '
        Me.MIEditTransport.Index = 0
        Me.MIEditTransport.Text = "Edit Transport Settings"
        '
        'MIEditGlobalSettings
        '
        Me.MIEditGlobalSettings.Index = 1
        Me.MIEditGlobalSettings.Text = "Global Configuration"
        '
        'MIEditSkins
        '
        Me.MIEditSkins.Index = 2
        Me.MIEditSkins.Text = "Edit Skin Library"
        '
        'MIEmailTrace
        '
        Me.MIEmailTrace.Index = 1
        Me.MIEmailTrace.Text = "Email this trace information..."
        '
        'ViewSynchsForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(792, 450)
        Me.Controls.Add(Me.PnlHeader)
        Me.Controls.Add(Me.PnlBody)
        Me.MinimumSize = New System.Drawing.Size(716, 428)
        Me.Name = "ViewSynchsForm"
        Me.Text = "Data Transport Agent"
        Me.PnlHeader.ResumeLayout(False)
        CType(Me.PBLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlBody.ResumeLayout(False)
        Me.PnlBottom.ResumeLayout(False)
        Me.PnlTop.ResumeLayout(False)
        Me.PnlGroups.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
