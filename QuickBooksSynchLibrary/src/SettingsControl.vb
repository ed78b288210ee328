' Settings panel for a QuickBooks synchronisation object. On load it copies the company file path
' and password into text boxes, binds the server details and builds both the template menu and the
' mapping list. Mappings can be created blank, cloned from a template, edited in a modal form or
' removed. Each change rebuilds the mapping panel from Synch.Mappings. Text box values are written
' back to the object before every edit and on Save.
Imports TorteTo
Imports SydaRa.Forms

'/ <summary>
'/ Summary description for SettingsControl.
'/ </summary>
Public Class SettingsControl
	Inherits SettingsControlBase


#Region "Fields"

	Dim FrmEditMapping As EditMappingForm

#End Region

#Region "Properties"

	''' <summary>
	''' Casts the inherited SynchToEdit on every access, so an object of another type fails here
	''' with an InvalidCastException.
	''' </summary>
	Private ReadOnly Property Synch() As SynchronizeQuickBooks
		Get
			Return CType(SynchToEdit, SynchronizeQuickBooks)
		End Get
	End Property

#End Region

#Region "Constructor, destructor"

	Public Sub New()
		'
		' Required for Windows Form Designer support
		'
		InitializeComponent()

		TabControl1.SelectedTab = TabSource

	End Sub

#End Region

#Region "Events"

	Private Sub SettingsControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

		'	do databases
		TxtSource.Text = Synch.PathToQuickBooksFile
		TxtPassword.Text = Synch.Password

		ServerDetails.BindData(Synch)

		BindMappingTemplates()
		BindMappings()

	End Sub

	''' <summary>
	''' Answering No leaves the collection and the panel untouched.
	''' </summary>
	Private Sub OnDeleteMapping(ByVal Map As QbXmlMapping)

		If MsgBox("Are you sure you wish to remove this item?", MsgBoxStyle.YesNo, "Remove Item?") = MsgBoxResult.No Then
			Exit Sub
		End If

		Synch.Mappings.Remove(Map)

		BindMappings()

	End Sub

	Private Sub OnEditMapping(ByVal Map As QbXmlMapping)

		' The Boolean result is ignored, so the panel is rebuilt whether or not the edit
		' succeeded.
		EditMapping(Map)

		BindMappings()

	End Sub

	Private Sub BindMappingTemplates()

		' Handlers are detached before the items are cleared, so discarded items no longer point
		' at this control.
		For Each MI As MenuItem In MIFromTemplate.MenuItems
			RemoveHandler MI.Click, AddressOf OnTemplateClicked
		Next

		MIFromTemplate.MenuItems.Clear()

		For Each Map As QbXmlMapping In QbXmlMapping.GetMappingTemplates()
			Dim MI As MenuItem = New MenuItem(Map.Name)
			AddHandler MI.Click, AddressOf OnTemplateClicked
			MIFromTemplate.MenuItems.Add(MI)
		Next

	End Sub

	Private Sub BindMappings()

		' Runs backwards because disposing a control removes it from its parent's collection,
		' which would shift the indices of a forward loop.
		For i As Integer = PnlMappings.Controls.Count - 1 To 0 Step -1
			PnlMappings.Controls(i).Dispose()
		Next

		PnlMappings.Controls.Clear()

		' With no mappings, only this label is shown and the loop below adds nothing.
		If Synch.Mappings.Count = 0 Then

			Dim L As System.Windows.Forms.Label = New System.Windows.Forms.Label
			L.Text = "Please click the button below to create your first mapping"
			L.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right

			L.Width = PnlMappings.Width - 15
			PnlMappings.Controls.Add(L)

		End If

		' Controls are stacked by their heights. For example, three controls 40 high sit at Y = 0,
		' 40 and 80.
		Dim Y As Integer = 0

		For Each Map As QbXmlMapping In Synch.Mappings

			Dim Con As QbXmlMappingControl = New QbXmlMappingControl(Map)
			AddHandler Con.EditMapping, AddressOf OnEditMapping
			AddHandler Con.DeleteMapping, AddressOf OnDeleteMapping

			Con.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right

			Con.Width = PnlMappings.Width - 15
			Con.Top = Y
			Con.Left = 0
			Y = Y + Con.Height

			PnlMappings.Controls.Add(Con)

			' Scrolling to each new control in turn leaves the last one in view.
			PnlMappings.ScrollControlIntoView(Con)

		Next

	End Sub

	Private Sub OnTemplateClicked(ByVal Obj As Object, ByVal E As System.EventArgs)

		' Templates are matched by the menu item's text, so if two templates share a name, the
		' first one is used.
		Dim MapName As String = CType(Obj, MenuItem).Text

		Try
			For Each Templates As QbXmlMapping In QbXmlMapping.GetMappingTemplates()
				If Templates.Name = MapName Then
					' A clone is added, so later edits don't change the template list.
					Dim MapTo As QbXmlMapping = CType(Templates.Clone, QbXmlMapping)
					Synch.Mappings.Add(MapTo)
					BindMappings()

					Highlight.ShowHighlight(Me.ParentForm, PnlMappings, Highlight.HighlightAlign.HighlightTopMiddle, "Your new mapping has been added. You may click to edit it, or leave as is", True)

					Exit For
				End If
			Next
		Catch ex As Exception
			MsgBox("Your template could not be loaded: " & ex.Message, MsgBoxStyle.OkOnly, "Template Manager")
		End Try

	End Sub

	''' <summary>
	''' Returns False if saving the details fails or the form throws. The details are saved first so
	''' the form opens with the current file path.
	''' </summary>
	Private Function EditMapping(ByVal Mapping As QbXmlMapping) As Boolean

		Try
			SaveDatabaseDetails()
		Catch ex As Exception
			MsgBox("The source database could not be connected to (" & ex.Message & ")", MsgBoxStyle.OkOnly, "Settings")
			Exit Function
		End Try

		Try
			FrmEditMapping = New EditMappingForm(Synch.PathToQuickBooksFile, Mapping)
			FrmEditMapping.ShowDialog()
			If FrmEditMapping.TemplateAdded Then BindMappingTemplates()
			Return FrmEditMapping.MappingAdded
		Catch ex As Exception
			Trace.WriteLine("Your QuickBooks mapping item could not be edited: " & ex.Message, "error")
		Finally
			' Finally runs even after the Return above.
			If FrmEditMapping IsNot Nothing Then FrmEditMapping.Dispose()
		End Try

		MsgBox("Your mapping could not be modified")

	End Function

#End Region

#Region "Mappings"

	Private Sub BtnNewMapping_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnNewMapping.Click

		' Opens the mapping menu near the button's bottom-right corner.
		CMMappings.Show(Me.BtnNewMapping, New System.Drawing.Point(BtnNewMapping.Width - 10, BtnNewMapping.Height - 10))

	End Sub

	Private Sub MINewMapping_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MINewMapping.Click

		Dim Map As QbXmlMapping = New QbXmlMapping
		' The mapping is added only when the form reports MappingAdded.
		If EditMapping(Map) Then
			Synch.Mappings.Add(Map)
			BindMappings()
		End If

	End Sub

#End Region

#Region "Save settings"

	Public Overrides Sub Save()

		Try
			SaveDatabaseDetails()
			ServerDetails.Save(Synch)

		Catch ex As Exception
			' Errors are shown to the user and not rethrown.
			MsgBox("Your settings could not be processed: " & ex.Message, MsgBoxStyle.OkOnly, "Transport")
		End Try

	End Sub

	Private Sub SaveDatabaseDetails()

		Synch.PathToQuickBooksFile = TxtSource.Text
		Synch.Password = TxtPassword.Text

	End Sub

#End Region

#Region "Source newMDB file"

	Private Sub BtnBrowseMDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnBrowseMDB.Click

		Dim dlg As OpenFileDialog = New OpenFileDialog
		dlg.Filter = "QuickBooks Company Files (*.qbw)|*.qbw|All files|*.*"
		' FileOk fires only when the user confirms a file. The chosen path reaches Synch only on
		' Save or the next edit.
		AddHandler dlg.FileOk, AddressOf OnMDBFileSelected
		dlg.ShowDialog()

		dlg.Dispose()

	End Sub

	Private Sub OnMDBFileSelected(ByVal Obj As Object, ByVal E As System.ComponentModel.CancelEventArgs)

		TxtSource.Text = CType(Obj, OpenFileDialog).FileName

	End Sub

#End Region

End Class
