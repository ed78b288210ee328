' Edits the settings of an FTPDownload synchronization in a tabbed control. On load, the dropdowns
' are filled from the enum names, with underscores shown as spaces, and each control is set from
' the edited object. Save reverses this: it turns the dropdown text back into underscores, parses
' it into enum values, writes every field, and then passes the FTP connection details to
' FtpDetails. The underscore and space conversion must be done the same way in both directions, or
' Enum.Parse fails. The test button saves first and then lists the source files that the current
' settings select.
Imports TorteTo
Imports TorteTo.TransferInterface

Namespace FTPDownload
    Public Class SettingsControl
        Inherits SettingsControlBase

        ''' <summary>
        ''' The cast throws InvalidCastException if the base class's SynchToEdit is not an
        ''' FTPDownload.
        ''' </summary>
        Private ReadOnly Property Synch() As FTPDownload
            Get
                Return DirectCast(SynchToEdit, FTPDownload)
            End Get
        End Property
        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            TabControl1.SelectedTab = TabFTP

        End Sub

        Private Sub SettingsControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' The dropdowns must be filled before the selections are set below, because IndexOf
            ' searches the items they hold.
            BindFileFilterTypes()
            BindOverwriteTypes()
            TxtDestinationDirectory.Text = Synch.DestinationDirectory
            TxtFileFilter.Text = Synch.FileFilterString
            ChkSubDirectories.Checked = Synch.IncludeSubDirectories
            ChkSynchronizeDeletions.Checked = Synch.SynchronizeDeletedFilesFromSource
            If Synch.ExcludeFilteredFiles Then
                RadExcludeFilter.Checked = True
            Else
                RadIncludeFilter.Checked = True
            End If
            ' This is called directly because setting Checked on a radio button that is already
            ' checked raises no CheckedChanged, which would leave the filter colour unset.
            RadFilter_CheckedChanged(Nothing, Nothing)
            ' For example, All_files becomes "All files" and matches its item. Setting
            ' SelectedIndex raises DrpFiles_SelectedIndexChanged, which shows or hides the filter
            ' controls. If no item matches, IndexOf gives -1 and nothing is selected.
            DrpFiles.SelectedIndex = DrpFiles.Items.IndexOf(Synch.FileFilterType.ToString.Replace("_", " "))
            DrpOverwrite.SelectedIndex = DrpOverwrite.Items.IndexOf(Synch.OverwriteType.ToString.Replace("_", " "))
            FtpDetails.BindData(Synch)
        End Sub

        Private Sub BindOverwriteTypes()
            DrpOverwrite.Items.Clear()
            For Each S As String In System.Enum.GetNames(GetType(FTPDownload.OverwriteTypes))
                DrpOverwrite.Items.Add(S.Replace("_", " "))
            Next
        End Sub
        Private Sub BindFileFilterTypes()
            DrpFiles.Items.Clear()
            For Each S As String In System.Enum.GetNames(GetType(FTPDownload.FileFilterTypes))
                DrpFiles.Items.Add(S.Replace("_", " "))
            Next
        End Sub

        Public Overrides Sub Save()
            ' Enum.Parse throws ArgumentException if the text is not an enum name. Because this
            ' runs first, that failure leaves Synch unchanged, while a failure at the overwrite
            ' parse leaves the fields written before it already changed.
            Synch.FileFilterType = CType([Enum].Parse(GetType(FTPDownload.FileFilterTypes), DrpFiles.Text.Replace(" ", "_")), FTPDownload.FileFilterTypes)
            Synch.DestinationDirectory = TxtDestinationDirectory.Text
            Synch.FileFilterString = TxtFileFilter.Text
            Synch.IncludeSubDirectories = ChkSubDirectories.Checked
            Synch.OverwriteType = CType([Enum].Parse(GetType(FTPDownload.OverwriteTypes), DrpOverwrite.Text.Replace(" ", "_")), FTPDownload.OverwriteTypes)
            Synch.SynchronizeDeletedFilesFromSource = ChkSynchronizeDeletions.Checked
            Synch.ExcludeFilteredFiles = RadExcludeFilter.Checked

            FtpDetails.Save(Synch)
        End Sub

        Private Sub DrpFiles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrpFiles.SelectedIndexChanged
            ' Only these two cases change the filter controls; any other value leaves them as they
            ' were.
            Select Case CType([Enum].Parse(GetType(FTPDownload.FileFilterTypes), DrpFiles.Text.Replace(" ", "_")), FTPDownload.FileFilterTypes)
                Case FTPDownload.FileFilterTypes.All_files
                    LblFileFilter.Text = ""
                    BtnRegExLibrary.Visible = False
                    TxtFileFilter.Visible = False
                    PnlExcludeFilter.Visible = False
                Case FTPDownload.FileFilterTypes.Regular_expression_match
                    LblFileFilter.Text = "Enter a regular expression in the provided textbox. File names matching this regular expression will be synchronized"
                    TxtFileFilter.Visible = True
                    BtnRegExLibrary.Visible = True
                    PnlExcludeFilter.Visible = True
            End Select

        End Sub

        Private Sub BtnBrowseDestination_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowseDestination.Click
            Dim F As System.Windows.Forms.FolderBrowserDialog
            Try
                F = New System.Windows.Forms.FolderBrowserDialog
                If F.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    TxtDestinationDirectory.Text = F.SelectedPath
                End If
            Catch ex As Exception
                MsgBox("Your folder could not be loaded. Please type it in manually", MsgBoxStyle.OkOnly, "Settings")
            Finally
                F.Dispose()
            End Try
        End Sub

        Private Sub BtnTestFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTestFiles.Click
            Dim F As FileListForm
            Try
                ' Saving first makes GetSourceFiles use what is on screen. If Save fails, its
                ' message is shown and no listing is attempted.
                Save()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Settings")
                Exit Sub
            End Try

            Try
                ' The wait cursor covers GetSourceFiles, which may take a while, and the finally
                ' block always restores it.
                Cursor.Current = Cursors.WaitCursor
                F = New FileListForm()
                F.BindFiles(Synch.GetSourceFiles)
                F.ShowDialog()
            Catch ex As Exception
                MsgBox(ex.Message)
            Finally
                Cursor.Current = Cursors.Default
                ' F stays Nothing if the form's constructor threw, so it is checked before
                ' Dispose.
                If Not F Is Nothing Then
                    F.Dispose()
                End If
            End Try
        End Sub

        Private Sub BtnRegExLibrary_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnRegExLibrary.Click
            ' The selection form is modeless and hands back the chosen item through
            ' OnRegExSelected. Making the parent form its owner keeps it above that form.
            Dim F As New SelectRegexForm(AddressOf OnRegExSelected, RegexLibraryItem.RegexTypes.FileNameRecognition)
            ParentForm.AddOwnedForm(F)
            F.Show()
        End Sub

        Private Sub OnRegExSelected(ByVal R As RegexLibraryItem)
            TxtFileFilter.Text = R.Expression
        End Sub

        Private Sub RadFilter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadIncludeFilter.CheckedChanged, RadExcludeFilter.CheckedChanged
            If RadIncludeFilter.Checked Then
                ' The filter text takes the ForeColor of the checked radio button, so its colour
                ' shows whether matches are included or excluded.
                TxtFileFilter.ForeColor = RadIncludeFilter.ForeColor
            Else
                TxtFileFilter.ForeColor = RadExcludeFilter.ForeColor
            End If
        End Sub
    End Class
End Namespace
