' Settings panel that shows and edits the save directory of a synch object implementing
' IFileServerUser. BindData fills the text box, Save writes the value back and checks it, and the
' browse button fills the box from a folder dialog.
Imports TorteTo.TransferInterface
Imports System.Windows.Forms

Namespace TransferInterface.SettingsControls
	Public Class FileDetailsControl
		Inherits SettingsControlBase

		Public Sub New()
			InitializeComponent()
		End Sub

		Public Overrides Sub BindData(ByVal Synch As SynchronizeBase)
			' The interface is looked up by its full name; objects without it leave the control
			' unchanged, and Save skips them the same way.
			If Not Synch.GetType.GetInterface(GetType(IFileServerUser).ToString) Is Nothing Then
				With CType(Synch, TorteTo.TransferInterface.IFileServerUser)
					TxtDirectory.Text = .SaveToDirectory
				End With
			End If
		End Sub

		Public Overrides Sub Save(ByRef Synch As SynchronizeBase)
			If Not Synch.GetType.GetInterface(GetType(IFileServerUser).ToString) Is Nothing Then
				Dim ErrorMessage As New SydaRa.Text.StringBuilder(vbCrLf, 100, True)
				With CType(Synch, TorteTo.TransferInterface.IFileServerUser)

					' The text is assigned before it is checked, so Synch holds it even when Save
					' throws. Constructing DirectoryInfo checks only the form of the path; the
					' folder need not exist.
					.SaveToDirectory = TxtDirectory.Text
					If .SaveToDirectory = "" Then
						ErrorMessage.Append("Please specify the destination directory where you would like to save your data to")
					Else
						Try
							Dim D As New System.IO.DirectoryInfo(.SaveToDirectory)
						Catch ex As Exception
							ErrorMessage.Append("The directory name is improperly formatted")
						End Try
					End If

				End With
				' The callers show the message and report the settings as not processed.
				If ErrorMessage.Length > 0 Then Throw New Exception(ErrorMessage.ToString)
			End If

		End Sub

		Private Sub BtnBrowseDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowseDir.Click
			Using Dlg As New FolderBrowserDialog
				Dlg.ShowDialog()
				' An empty selected path leaves the text box unchanged.
				If Dlg.SelectedPath <> "" Then
					TxtDirectory.Text = Dlg.SelectedPath
				End If
			End Using

		End Sub

	End Class

End Namespace
